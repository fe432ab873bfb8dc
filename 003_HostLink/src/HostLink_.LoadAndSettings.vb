' Loads a settings file into the control's tree and tag grid, forwards mouse and key events from
' its child controls to the host, and gives the host the tag read/write interface and the
' serial-link settings. KayitGetir reads the file line by line: it sets menu and strip visibility,
' builds the tree from A/B/C records and the tag grid from Tag records, then selects the first
' node and copies cell error texts from DataGridView1 to DataGridView2. The default Value_
' property checks a written value, stores it in the tag grid, mirrors it to DataGridView1 and
' queues the tag in the YazRowNo/YazVar slot arrays through YazYerBul. LoadSettings_ and the port
' and baud setters act only while the Connect button is enabled, and the setters rebuild the
' comma-separated text of the first tree node from the current settings.
Partial Public Class HostLink_
    Inherits System.Windows.Forms.UserControl

#Region "Events"
    Private Sub KayitGetir()

        ' A and B count the A and B records read so far; B and C records attach to the node at
        ' those counts minus one, so a B or C record before any A record has no parent node to
        ' index.
        Dim A, B, I As Integer
        Dim Konum As System.Drawing.Point

        Try
            ' Acılıs runs before the file check, so it runs even when no file exists.
            Acılıs()

            If My.Computer.FileSystem.FileExists(FileName_) Then
                Dim islem As String
                Dim Alanlar() As String
                Using DosyaG As System.IO.StreamReader = GetStreamReader()

                While DosyaG.Peek >= 0               ' dosyada okumadan geçirilmemiş başka bir değer varmı?
                    islem = DosyaG.ReadLine          ' o zaman bu değeri oku ve islem degerine aktar ve degeri "¶" e göre ayrıştır
                    ' Fields are separated by "¶"; field 0 selects the record kind (D, A, B, C or
                    ' Tag), and a line with none of these kinds is skipped.
                    Alanlar = Split(islem, "¶")
                    ' In a D record each of fields 1 to 6 is compared with 0; any other value
                    ' shows the element or enables the menu.
                    If Alanlar(0) = "D" Then                            ' menü gorunum durumları
                        If Alanlar(1) = 0 Then                          ' standart menu bar
                            NewButton.Visible = False                   ' new
                            OpenButton.Visible = False                  ' open
                            SaveButton.Visible = False                  ' save
                            SaveAs.Visible = False                      ' saveas
                            ToolStripSeparator3.Visible = False         ' separater3
                        Else
                            NewButton.Visible = True                    ' new
                            OpenButton.Visible = True                   ' open
                            SaveButton.Visible = True                   ' save
                            SaveAs.Visible = True                       ' saveas
                            ToolStripSeparator3.Visible = True          ' separater3
                        End If
                        If Alanlar(2) = 0 Then                          ' ozel menu bar
                            Connect.Visible = False                     ' connect
                            DisConnect.Visible = False                  ' disconnect
                        Else
                            Connect.Visible = True                      ' connect
                            DisConnect.Visible = True                   ' disconnect
                        End If
                        If Alanlar(3) = 0 Then                          ' tool bar
                            ToolStrip1.Visible = False
                        Else
                            ToolStrip1.Visible = True
                        End If
                        If Alanlar(4) = 0 Then                          ' status bar
                            StatusStrip1.Visible = False
                        Else
                            StatusStrip1.Visible = True
                        End If
                        ' The tool strip takes 25 pixels at the top and the status strip 22 at the
                        ' bottom. Example: with a height of 300 and both shown, the container is
                        ' 253 high at Y=25. Konum is still (0,0) in the hidden case.
                        If ToolStrip1.Visible = False Then   ' toolstrip gorunmuyorsa hostlinkin ekranda yerini düzenle
                            SplitContainer1.Location = Konum
                            If StatusStrip1.Visible Then
                                SplitContainer1.Height = Me.Height - 22
                            Else
                                SplitContainer1.Height = Me.Height
                            End If
                        Else
                            If StatusStrip1.Visible Then
                                SplitContainer1.Height = Me.Height - 25 - 22
                            Else
                                SplitContainer1.Height = Me.Height - 25
                            End If
                            Konum.Y = 25
                            SplitContainer1.Location = Konum
                        End If
                        If Alanlar(5) = 0 Then                          ' group menu
                            GroupMenuEnb = False
                        Else
                            GroupMenuEnb = True
                        End If
                        If Alanlar(6) = 0 Then                          ' datagrid menu
                            DataGridMenuEnb = False
                        Else
                            DataGridMenuEnb = True
                        End If
                    End If
                    ' An A record adds a top-level tree node whose text is field 1.
                    If Alanlar(0) = "A" Then
                        TreeView1.Nodes.Add(Alanlar(1))
                        A = A + 1
                    End If
                    ' B is not reset when a new A record arrives, so it counts every B record in
                    ' the file, not only those under the current top node.
                    If Alanlar(0) = "B" Then
                        TreeView1.Nodes(A - 1).Nodes.Add(Alanlar(1))
                        B = B + 1
                    End If
                    If Alanlar(0) = "C" Then
                        TreeView1.Nodes(A - 1).Nodes(B - 1).Nodes.Add(Alanlar(1))
                    End If
                    ' A Tag record adds one DataGridView2 row and fills columns 0 to 7 from fields
                    ' 1 to 8 in order.
                    If Alanlar(0) = "Tag" Then
                        If Alanlar.Length > 6 Then
                            DataGridView2.Rows.Add()
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(0).Value = Alanlar(1)  ' ID
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(1).Value = Alanlar(2)  ' Network No
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(2).Value = Alanlar(3)  ' Network ID No
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(3).Value = Alanlar(4)  ' PC number
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(4).Value = Alanlar(5)  ' D
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(5).Value = Alanlar(6)  ' #
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(6).Value = Alanlar(7)  ' Data
                            DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(7).Value = Alanlar(8)  ' Description
                        End If
                    End If
                End While                           '    okunabilecek değer kalmadığında 
                End Using                           '    dosyayı kapat
            End If

        Catch ex As Exception
            ' Any failure while reading is reported through GenericErr_, and the rows and nodes
            ' added before the failure stay in place.
            RaiseEvent GenericErr_(Me, "File Load Error:" & ex.Message)
        End Try
        Try
            ' File number 1 is closed in its own Try; an error from the close is ignored.
            FileClose(1)
        Catch ex As Exception
        End Try

        SelectNode = 0
        ' An empty tree skips all selection and grid set-up, so the grids keep whatever the load
        ' added.
        If TreeView1.Nodes.Count > 0 Then
            TreeView1.SelectedNode = TreeView1.Nodes(0)
            NetPropertDoldur()
            NodeOld_ = TreeView1.SelectedNode.Text
            ' The first three columns of DataGridView1 and its row adding and deleting are locked
            ' before NetworkGetir fills it.
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = True
            DataGridView1.AllowUserToAddRows = False
            DataGridView1.AllowUserToDeleteRows = False
            NetworkGetir()
            ' HataKontrol runs after NetworkGetir, so it works on the freshly filled DataGridView1
            ' rows.
            HataKontrol()
            ' Error texts move row by row between the grids: DataGridView1 columns 0, 1, 2 and 4
            ' go to DataGridView2 columns 3, 4, 5 and 7.
            For I = 0 To DataGridView1.RowCount - 1
                DataGridView2.Rows(I).Cells(3).ErrorText = DataGridView1.Rows(I).Cells(0).ErrorText
                DataGridView2.Rows(I).Cells(4).ErrorText = DataGridView1.Rows(I).Cells(1).ErrorText
                DataGridView2.Rows(I).Cells(5).ErrorText = DataGridView1.Rows(I).Cells(2).ErrorText
                DataGridView2.Rows(I).Cells(7).ErrorText = DataGridView1.Rows(I).Cells(4).ErrorText
            Next
            TreeView1.ExpandAll()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The handlers below re-raise child-control events with Me as the sender, so the host sees
    ''' this control and not the inner grid, tree or tool strip.
    ''' </summary>
    Public Event MouseDown As MouseDownEventHandler
    Public Event MouseMove As MouseMoveEventHandler
    Public Event KeyDown As KeyDownEventHandler

    Private Sub DataGridView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    Private Sub DataGridView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseUp
        RaiseEvent MouseUp(Me, e)
    End Sub

    Private Sub DataGridView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub

    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        RaiseEvent KeyDown(Me, e)
    End Sub

    Private Sub TreeView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    Private Sub TreeView1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub

    Private Sub TreeView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyDown
        RaiseEvent KeyDown(Me, e)
    End Sub

    Private Sub ToolStrip1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStrip1.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    Private Sub ToolStrip1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStrip1.MouseMove
        RaiseEvent MouseMove(Me, e)
    End Sub

    Private Sub ToolStrip1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ToolStrip1.MouseUp
        RaiseEvent MouseUp(Me, e)
    End Sub

    Private Sub ToolStrip1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStrip1.KeyDown
        RaiseEvent KeyDown(Me, e)
    End Sub


    ' -----------------------------------------------------------------------------------
    ' -----------------------------------------------------------------------------------
    '                            PROGRAMLAMA KISMI
    ' -----------------------------------------------------------------------------------
    ' -----------------------------------------------------------------------------------

    Default Public Property Value_(ByVal TagId As Integer) As String
        ' Veri okuma yazma arayüzü
        Set(ByVal value As String)
            ' While disconnected, no write is made: ReadValue_ reports the current value, then
            ' SetErr_ follows. A TagId beyond the last row raises only SetErr_.
            If Connect_ = False Then
                If TagId <= DataGridView2.RowCount - 1 Then RaiseEvent ReadValue_(Me, TagId, DataGridView2.Rows(TagId).Cells(6).Value)
            Else
                ' While connected, an empty value is a read request: the stored value in column 6
                ' is reported and nothing is written.
                If value = "" And TagId <= DataGridView2.RowCount - 1 Then          ' value boş ise okuma için kullanılır.
                    RaiseEvent ReadValue_(Me, TagId, DataGridView2.Rows(TagId).Cells(6).Value)
                    Exit Property
                End If
                If TagId <= DataGridView2.RowCount - 1 Then           ' tag ID bigger than datagrid rowcount? then give SetErr
                    ' When integer_kontrol rejects the value against column 5, the current value
                    ' is reported; with no Exit, control then reaches the SetErr_ at the end.
                    If integer_kontrol(DataGridView2.Rows(TagId).Cells(5).Value, value) = False Then
                        RaiseEvent ReadValue_(Me, TagId, DataGridView2.Rows(TagId).Cells(6).Value)
                    Else
                        ' On success, Ret_Sayi is stored in column 7 of the tag row.
                        DataGridView2.Rows(TagId).Cells(7).Value = Ret_Sayi
                        ' Unless SenkronBlok is set, a tag mapped by Senkron to a DataGridView1
                        ' row (index above -1) gets the same value in column 4 there, and
                        ' ReadValueBlok marks the tag.
                        If SenkronBlok = False Then
                            If Senkron(TagId) > -1 Then
                                DataGridView1.Rows(Senkron(TagId)).Cells(4).Value = DataGridView2.Rows(TagId).Cells(7).Value  ' write value
                                ReadValueBlok(TagId) = True
                            End If
                        End If


                        ' A tag already in a slot is not queued again, except when its only slot
                        ' is the one at YazSıra; then a later slot holding it is searched for, and
                        ' a new slot is taken if there is none. If the YazSıra slot is the last
                        ' one, nothing is added.
                        Dim RowsNo As Integer = Array.IndexOf(YazRowNo, TagId)
                        If RowsNo = -1 Then
                            YazYerBul(TagId)
                        Else
                            If RowsNo = YazSıra Then
                                If RowsNo + 1 < YazRowNo.Length Then
                                    RowsNo = Array.IndexOf(YazRowNo, TagId, RowsNo + 1)
                                    If RowsNo = -1 Then
                                        YazYerBul(TagId)
                                    End If
                                End If
                            End If
                        End If
                        If fins Then
                            ' With FINS, a poke interval of 5000 or more is cut to 1000 so the
                            ' queued write is sent sooner.
                            If PokeTcp.Interval >= 5000 Then PokeTcp.Interval = 1000
                        End If
                        ' son işlem
                        Exit Property
                    End If
                End If
            End If
            ' Reached on every path that neither reads nor writes, so a rejected value or an
            ' out-of-range TagId raises SetErr_.
            RaiseEvent SetErr_(Me, TagId)
        End Set
        Get
            ' A TagId at or beyond the row count returns an empty string instead of a cell value.
            If TagId < DataGridView2.RowCount Then
                Return DataGridView2.Rows(TagId).Cells(6).Value
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Claims a free write slot for TagId, searching first from YazSıra to the end, then from the
    ''' start. Example: with four slots, YazSıra 2 and slots 2 and 3 taken, slot 0 is used if free.
    ''' If every slot is taken, the request is dropped.
    ''' </summary>
    Public Sub YazYerBul(ByVal TagId As Integer)
        Dim RowsNo As Integer
        RowsNo = Array.IndexOf(YazVar, False, YazSıra)
        If RowsNo > -1 Then
            ' PollSyc_ is set to PollTime each time a slot is claimed.
            PollSyc_ = PollTime
            YazRowNo(RowsNo) = TagId
            YazVar(RowsNo) = True
        Else
            RowsNo = Array.IndexOf(YazVar, False)
            If RowsNo > -1 Then
                PollSyc_ = PollTime
                YazRowNo(RowsNo) = TagId
                YazVar(RowsNo) = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The setter builds a code from the owner name and compares it with the assigned value; the
    ''' getter always returns an empty string.
    ''' </summary>
    Public Property Licence_(ByVal LicenceOwner As String) As String
        ' lisans kodu üretme
        Set(ByVal value As String)
            If LicenceOwner = "" Then  ' Lisans Owner "" ise return ile çık
                Exit Property
            End If

            ' "HostLink" is appended, so the code has one group for each character of the name
            ' plus eight.
            LicenceOwner = LicenceOwner & "HostLink"
            Dim SonKod As String = ""
            Dim sayi As Integer
            Dim sonuc As String
            For yazYer As Integer = 1 To LicenceOwner.Length
                ' The shift by 3 then halving multiplies the character code by 4; the halving is
                ' exact because the shifted value is always even.
                sayi = Asc(Mid$(LicenceOwner, yazYer, 1))
                sayi = sayi << 3
                sayi = sayi / 2
                ' The square is multiplied by the 1-based position, so the same character gives
                ' different groups at different places. Example: "H" (72) at position 1 gives 288
                ' squared, 82944, minus 1111 is 81833, cut to "818".
                sayi = sayi * sayi * yazYer
                sayi = sayi - 1111
                sonuc = sayi
                If sonuc.Length > 3 Then
                    sonuc = Mid(sonuc, 1, 3)
                End If
                ' A result shorter than three characters gets a single "0" appended.
                If sonuc.Length < 3 Then
                    sonuc = sonuc & "0"
                End If
                If sonuc.Length < 2 Then
                    sonuc = sonuc & "00"
                End If
                If sonuc.Length < 1 Then
                    sonuc = sonuc & "000"
                End If
                SonKod = SonKod & sonuc & "-"
            Next
            ' Drops the trailing "-" left by the loop.
            SonKod = Mid(SonKod, 1, SonKod.Length - 1)
            ' Only a matching code changes state, setting TimeOutCnt to -1; a mismatch leaves it
            ' unchanged.
            If SonKod = value Then
                TimeOutCnt = -1
            End If
        End Set
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Only the assigned value is stored in DerlemeZaman; the Zaman argument is not used.
    ''' </summary>
    Public Property DerlemeZaman_(ByVal Zaman As Date) As Date
        Set(ByVal value As Date)
            DerlemeZaman = value
        End Set
        Get
            Return ""
        End Get
    End Property

    Public Property LoadSettings_() As String
        Get
            Return FileName_
        End Get
        Set(ByVal value As String)
            If value = "" Then
                Exit Property
            End If
            ' Loading happens only while the Connect button is enabled; otherwise the call is
            ' ignored without an error event.
            If Connect.Enabled = True Then
                ' NewButtonYrd runs before the new file name is set and before the existence
                ' check, so it runs even when the file turns out to be missing.
                NewButtonYrd()
                FileName_ = value
                If My.Computer.FileSystem.FileExists(FileName_) Then
                    KayitGetir()
                Else
                    RaiseEvent GenericErr_(Me, "File not found!")
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The file name changes even when Kaydet then fails; the failure is reported through
    ''' GenericErr_.
    ''' </summary>
    Public Sub SaveSettings_(ByVal value As String)
        If value = "" Then
            Exit Sub
        End If
        FileName_ = value
        Try
            Kaydet()
        Catch ex As Exception
            RaiseEvent GenericErr_(Me, ex.Message)
        End Try
    End Sub

    Public Property Connect_() As Boolean
        Get
            ' The connection state is read from whether the DisConnect button is enabled.
            Return DisConnect.Enabled
        End Get
        Set(ByVal value As Boolean)
            ' Each request acts only when the Connect button state matches it, so repeating
            ' Connect_ = True or Connect_ = False calls MpiConnect or ConOff at most once.
            If value = True And Connect.Enabled = True Then MpiConnect()
            If value = False And Connect.Enabled = False Then ConOff()
        End Set
    End Property

    Public Property PcBaudrate_() As UInt32
        Get
            Return PcBaudrate
        End Get
        Set(ByVal value As UInt32)
            ' Ignored while the Connect button is disabled, and ignored when the tree has no
            ' nodes.
            If Connect.Enabled = False Then Exit Property
            If TreeView1.Nodes.Count > 0 Then
                PcBaudrate = value ' baud rate
                ' The node text is rebuilt from all eight settings: "Host Link'" then port, baud,
                ' parity, stop bits, data bits, flow control, poll time and timeout,
                ' comma-separated; so after the split on commas, the poll time is field 6.
                TreeView1.Nodes(0).Text = "Host Link'" & PcPort & "," & PcBaudrate & "," & PcParity & "," & PcStopBit & "," & PcDataBit & "," & PcFlowCon & "," & PollTime & "," & TimeOutTime
            End If
        End Set
    End Property

    Public Property ComPort_() As String
        Get
            Return PcPort
        End Get
        Set(ByVal value As String)
            ' Same guards and node-text rebuild as PcBaudrate_; only the port value differs.
            If Connect.Enabled = False Then Exit Property
            If TreeView1.Nodes.Count > 0 Then
                PcPort = value ' comm port
                TreeView1.Nodes(0).Text = "Host Link'" & PcPort & "," & PcBaudrate & "," & PcParity & "," & PcStopBit & "," & PcDataBit & "," & PcFlowCon & "," & PollTime & "," & TimeOutTime
            End If
        End Set
    End Property

    Public Property PcParity_() As String
        Get
            Return PcParity
        End Get
        Set(ByVal value As String)
            ' Same guards and node-text rebuild as PcBaudrate_; only the parity value differs.
            If Connect.Enabled = False Then Exit Property
            If TreeView1.Nodes.Count > 0 Then
                PcParity = value ' parity 
                TreeView1.Nodes(0).Text = "Host Link'" & PcPort & "," & PcBaudrate & "," & PcParity & "," & PcStopBit & "," & PcDataBit & "," & PcFlowCon & "," & PollTime & "," & TimeOutTime
            End If
        End Set
    End Property

    Public Property PcStopBit_() As UInt16
        Get
            Return PcStopBit
        End Get
        Set(ByVal value As UInt16)
            ' Same guards and node-text rebuild as PcBaudrate_; only the stop bit value differs.
            If Connect.Enabled = False Then Exit Property
            If TreeView1.Nodes.Count > 0 Then
                PcStopBit = value ' stop biti
                TreeView1.Nodes(0).Text = "Host Link'" & PcPort & "," & PcBaudrate & "," & PcParity & "," & PcStopBit & "," & PcDataBit & "," & PcFlowCon & "," & PollTime & "," & TimeOutTime
            End If
        End Set
    End Property

    Public Property PcDataBit_() As UInt16
        Get
            Return PcDataBit
        End Get
        Set(ByVal value As UInt16)
            ' Same guards and node-text rebuild as PcBaudrate_; only the data bit value differs.
            If Connect.Enabled = False Then Exit Property
            If TreeView1.Nodes.Count > 0 Then
                PcDataBit = value ' data bitleri
                TreeView1.Nodes(0).Text = "Host Link'" & PcPort & "," & PcBaudrate & "," & PcParity & "," & PcStopBit & "," & PcDataBit & "," & PcFlowCon & "," & PollTime & "," & TimeOutTime
            End If
        End Set
    End Property

    Public Property PcFlowCon_() As String
        Get
            Return PcFlowCon
        End Get
        Set(ByVal value As String)
            ' Same guards and node-text rebuild as PcBaudrate_; only the flow control value
            ' differs.
            If Connect.Enabled = False Then Exit Property
            If TreeView1.Nodes.Count > 0 Then
                PcFlowCon = value
                TreeView1.Nodes(0).Text = "Host Link'" & PcPort & "," & PcBaudrate & "," & PcParity & "," & PcStopBit & "," & PcDataBit & "," & PcFlowCon & "," & PollTime & "," & TimeOutTime
            End If
        End Set
    End Property

    Public Property PollTime_() As UInt16
        Get
            Return PollTime
        End Get
        Set(ByVal value As UInt16)
            ' Unlike the port settings, the poll time may change while connected. It is still
            ' ignored when the tree is empty. Only comma field 6, on Host Link and on FINS, changes.
            If TreeView1.Nodes.Count > 0 Then
                PollTime = value ' Poll Timer
                ' Example: "Host Link'COM1,9600,E,1,7,N,100,500" with a new poll time of 250
                ' becomes "Host Link'COM1,9600,E,1,7,N,250,500".
                Dim net_delim_() As String = Split(TreeView1.Nodes(0).Text, ",")
                net_delim_(6) = PollTime
                TreeView1.Nodes(0).Text = Join(net_delim_, ",")
            End If
        End Set
    End Property

End Class
