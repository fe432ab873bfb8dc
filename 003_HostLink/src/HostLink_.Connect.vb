' Builds PLC read commands from the tag grid and opens a serial link, or a TCP link when fins is
' set, to start polling. MpiConnect checks the tag rows and sizes the per-row state arrays. It
' then calls QueryYap, which merges runs of adjacent addresses into one command per block, and
' sets the serial port from the Pc* settings. It assigns rows to groups by the column 1 value,
' sends the first command and starts the poll and timeout timers. QueryYap depends on IlkSatır
' filling the shared Query array and on Checksum for the serial frame check. A runtime error
' inside MpiConnect jumps to a handler that raises GenericErr_ and calls ConOff.
#Region "Imports"

Imports System.Globalization
Imports System.ComponentModel
Imports System.Net.Sockets
Imports System.IO.Ports
Imports System.Math
Imports System.Threading.Thread

#End Region

Partial Public Class HostLink_
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Converts a byte value to a one-character string through the default code page, so it matches
    ''' the port encoding set in Acılıs; a value outside 0 to 255 throws when stored in the byte.
    ''' </summary>
    Public Function Chr(ByVal i As Integer)
        Dim bytes(0) As Byte
        bytes(0) = i
        Chr = System.Text.Encoding.Default.GetString(bytes, 0, 1)
    End Function

    ''' <summary>
    ''' Returns only the first byte the character encodes to in the default code page; Checksum uses
    ''' it to XOR the frame byte by byte.
    ''' </summary>
    Public Function Asc(ByVal c As Char)
        Dim bytes() As Byte = System.Text.Encoding.Default.GetBytes(c)
        Asc = bytes(0)
    End Function

    ''' <summary>
    ''' Giving the port the same default encoding as Chr and Asc keeps written characters and
    ''' checksummed bytes identical.
    ''' </summary>
    Private Sub Acılıs()
        SerialPort1.Encoding = System.Text.Encoding.Default

        Ayrac = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        AyracTime = CultureInfo.CurrentCulture.DateTimeFormat.TimeSeparator

        DataGridView1.RowHeadersWidth = 50
    End Sub

    ''' <summary>
    ''' A runtime error anywhere below jumps to L0, which reports a host link error and tears the
    ''' connection down through ConOff.
    ''' </summary>
    Private Sub MpiConnect()
        'Connect butonuna basıldıgında çalısacak alt program
        On Error GoTo L0

        Dim BitSay As Integer
        Dim AlanAdı As String
        Dim GenericErrStr As String

        QueryNo = 1
        Acılıs()

        ' Validating first commits a cell still being edited, so the loops below read its final
        ' value.
        Me.Validate()
        first = False

        GoodCount.Text = 0
        BadCount.Text = 0
        Status_Toolstrip.Text = ""


        If SelectNode = 2 Then GroupGotur(TreeView1.SelectedNode.Text)
        HataKontrol()

        ' An empty tag grid goes straight to L2 and ends in ConOff with the tag list empty
        ' message.
        If DataGridView2.RowCount - 1 < 0 Then GoTo L2

        ' A row with error text in column 3, 4 or 5 ends the connect silently, with no event
        ' raised and the buttons left as they were.
        For m = 0 To DataGridView2.RowCount - 1
            If DataGridView2.Rows(m).Cells(3).ErrorText <> "" Then Exit Sub
            If DataGridView2.Rows(m).Cells(4).ErrorText <> "" Then Exit Sub
            If DataGridView2.Rows(m).Cells(5).ErrorText <> "" Then Exit Sub
            '16 bit sayısını bulmak için
            If DataGridView2.Rows(m).Cells(5).Value = "Boolean" Then
                BitSay = BitSay + 1
            End If
        Next

        ' RowsErr and LastGoodValueTime get one fresh element per tag row; the bit arrays get
        ' BitSay + 1 slots because ReDim takes an upper bound.
        ReDim RowsErr(-1)
        ReDim RowsErr(DataGridView2.RowCount - 1)
        ReDim LastGoodValueTime(-1)
        ReDim LastGoodValueTime(DataGridView2.RowCount - 1)
        ReDim bit_word_list(BitSay)
        ReDim bit_word_val(BitSay)

        ''             Queryleri yap             ''
        If DataGridView2.RowCount > 0 Then
            ' QueryYap must run after bit_word_list is sized, since it fills that list with the
            ' Boolean row addresses.
            QueryYap()
            Connection_ = False
            SenkronYap()
        Else
            GoTo L2
        End If

        DisConnect.Enabled = True
        Connect.Enabled = False
        ProgressBar1.Visible = True
        NetPropertDoldur()

        GroupCycCnt = 0
        RowNo_ = 0
        TimeOutSyc = False
        BytCntOnc_ = 0
        FailRepeat = 0
        QueryWait = 0
        ' The write queue gets 100 spare slots beyond the row count, and every slot starts empty:
        ' YazVar False, YazRowNo -1, YazSıra at 0.
        ReDim YazVar(DataGridView2.RowCount + 100)
        ReDim YazRowNo(DataGridView2.RowCount + 100)
        ReDim ReadValueBlok(DataGridView2.RowCount)
        YazSıra = 0
        For i = 0 To YazVar.Length - 1
            YazVar(i) = False
            YazRowNo(i) = -1
        Next

        ''Blok okuma Değerini oluştur
        For i = 0 To ReadValueBlok.Length - 1
            ' Every ReadValueBlok entry, one more than the row count, starts True.
            ReadValueBlok(i) = True
        Next


        ' if it's not FINS fro OMRON
        If Not fins Then
            'Serial Port Ayarlarını Otomatik Yapma
            SerialPort1.PortName = PcPort
            SerialPort1.BaudRate = PcBaudrate

            ' A parity or handshake string matching none of the listed names leaves that port
            ' property at its earlier value.
            If PcParity = "Even" Then SerialPort1.Parity = Parity.Even
            If PcParity = "Mark" Then SerialPort1.Parity = Parity.Mark
            If PcParity = "None" Then SerialPort1.Parity = Parity.None
            If PcParity = "Odd" Then SerialPort1.Parity = Parity.Odd
            If PcParity = "Space" Then SerialPort1.Parity = Parity.Space

            ' PcStopBit and PcDataBit are converted implicitly, so an invalid value throws and
            ' goes to L0.
            SerialPort1.StopBits = PcStopBit
            SerialPort1.DataBits = PcDataBit

            If PcFlowCon = "None" Then SerialPort1.Handshake = Handshake.None
            If PcFlowCon = "XOnXOff" Then SerialPort1.Handshake = Handshake.XOnXOff
            If PcFlowCon = "RequestToSend" Then SerialPort1.Handshake = Handshake.RequestToSend
            If PcFlowCon = "ReqToSend XOnXOff" Then SerialPort1.Handshake = Handshake.RequestToSendXOnXOff
        End If

        ''PLC Arama Kısmı
        DataGridView1.Columns(0).ReadOnly = True
        ' While connected, the PLC list is locked against edits, its row colours are reset and the
        ' file buttons are disabled.
        DataGridView1.Columns(1).ReadOnly = True
        DataGridView1.Columns(2).ReadOnly = True
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False

        For i = 0 To DataGridView1.RowCount - 1
            DataGridView1.Rows(i).DefaultCellStyle.BackColor = Color.White
        Next

        NewButton.Enabled = False
        OpenButton.Enabled = False
        SaveButton.Enabled = False
        SaveAs.Enabled = False

        'Grup Sayısını Belirle
        GroupCnt = 0
        ' GroupCnt counts grandchildren of the root node; a root with two children holding 3 and 2
        ' nodes gives 5.
        For i = 0 To TreeView1.Nodes(0).Nodes.Count - 1
            GroupCnt = GroupCnt + TreeView1.Nodes(0).Nodes(i).Nodes.Count
        Next

        ReDim GroupCycle(GroupCnt)
        ReDim GroupFirstRow(GroupCnt)
        ' Preserve keeps any existing GroupEnable flags; Connect_Click empties the array first, so
        ' after a click every flag starts False.
        ReDim Preserve GroupEnable(GroupCnt - 1)
        ReDim GroupName(GroupCnt - 1)

        ' A new group starts whenever column 1 differs from the row above, so rows of one group
        ' must be contiguous. Values A, A, B, A give three groups. A count above the tree's count
        ' overruns GroupName and lands in L0.
        GroupCnt = 0
        For i = 0 To DataGridView2.RowCount - 1
            If AlanAdı <> DataGridView2.Rows(i).Cells(1).Value Then
                AlanAdı = DataGridView2.Rows(i).Cells(1).Value
                GroupFirstRow(GroupCnt) = i
                GroupCycle(GroupCnt) = 100
                GroupName(GroupCnt) = AlanAdı
                GroupCnt = GroupCnt + 1
            End If

        Next

        RcvStr = ""

        If fins = False Then
            SerialPort1.ReadTimeout = 0 'Mono's ReadExisting otherwise waits for a byte, and a silent PLC would never time out
            ' Row 0 always begins the first block, so QueryYap has always put a command in its
            ' column 8 to send here.
            If SerialPort1.IsOpen = False Then SerialPort1.Open()
            SerialPort1.Write(DataGridView2.Rows(0).Cells(8).Value)
            Poke.Enabled = True
        Else
            ' The TCP path hands the first command to the PokeTcp timer and runs TcpRead on a
            ' thread pool thread through the delegate's BeginInvoke, with TcpAlBitti called when
            ' it finishes.
            QueryWait = 1
            TcpNext = False
            SendTcpString = DataGridView2.Rows(0).Cells(8).Value
            PokeTcp.Interval = PollTime_
            PokeTcp.Enabled = True

            BadCountTcp = 0
            GoodCountTcp = 0
            'Tcp okuma thread‘i
            TcpRcv2 = New TcpRcv(AddressOf TcpRead)
            TcpRcv2.BeginInvoke(AddressOf TcpAlBitti, Nothing)
        End If

        ' The TimeOut timer runs for both transports.
        TimeOut.Enabled = True

        PollSyc_ = 0
        CommErr = False
        Exit Sub
L0:
        ' Marks the root tree node salmon so the failed connection is visible in the tree.
        TreeView1.Nodes(0).BackColor = Color.Salmon

        GenericErrStr = "Host link connection error!"
        GoTo L1

L2:
        GenericErrStr = "Tag list empty! First of all creating Tag."
L1:
        ' Both error paths raise GenericErr_, set ConFault and CommErr, and call ConOff.
        RaiseEvent GenericErr_(Me, GenericErrStr)
        ConFault = True
        CommErr = True

        ConOff()
    End Sub

    ''' <summary>
    ''' Merges runs of rows into blocks and writes one read command into column 8 of each block's
    ''' first row. Say counts the block's bytes, and a block closes at DoğruDeğil when the next row
    ''' cannot be appended.
    ''' </summary>
    Private Sub QueryYap()

        Dim BitSayısı, IlkOkumaSatır, IlkOkuma As Integer
        Dim Arac, Arac2 As String
        Dim Say, WordSayısı As Integer


        'bit sayısı bulunup kolon sayısı atılıyor.
        IlkOkumaSatır = 0

        ' Column 9 gets each row's byte width: 0 for Boolean, 2 for 16-bit types and Date, 4 for
        ' 32-bit types, Floatpoint and Time Of Day. Type text must match exactly, including
        ' "Usigned", or column 9 keeps its old value.
        For k = 0 To DataGridView2.RowCount - 1
            If DataGridView2.Rows(k).Cells(5).Value = "Boolean" Then
                DataGridView2.Rows(k).Cells(9).Value = 0

                bit_word_list(BitSayısı) = DataGridView2.Rows(k).Cells(3).Value
                bit_word_val(BitSayısı) = False
                BitSayısı = BitSayısı + 1
            End If
            If DataGridView2.Rows(k).Cells(5).Value = "Usigned int16" Then
                DataGridView2.Rows(k).Cells(9).Value = 2
            End If
            If DataGridView2.Rows(k).Cells(5).Value = "Signed int16" Then
                DataGridView2.Rows(k).Cells(9).Value = 2
            End If
            If DataGridView2.Rows(k).Cells(5).Value = "Bcd" Then
                DataGridView2.Rows(k).Cells(9).Value = 2
            End If
            If DataGridView2.Rows(k).Cells(5).Value = "Usigned int32" Then
                DataGridView2.Rows(k).Cells(9).Value = 4
            End If
            If DataGridView2.Rows(k).Cells(5).Value = "Signed int32" Then
                DataGridView2.Rows(k).Cells(9).Value = 4
            End If
            If DataGridView2.Rows(k).Cells(5).Value = "Long Bcd" Then
                DataGridView2.Rows(k).Cells(9).Value = 4
            End If
            If DataGridView2.Rows(k).Cells(5).Value = "Floatpoint" Then
                DataGridView2.Rows(k).Cells(9).Value = 4
            End If
            If DataGridView2.Rows(k).Cells(5).Value = "Time Of Day" Then
                DataGridView2.Rows(k).Cells(9).Value = 4
            End If
            If DataGridView2.Rows(k).Cells(5).Value = "Date" Then
                DataGridView2.Rows(k).Cells(9).Value = 2
            End If
        Next

        ' Reads row 0 first so Query holds the unit and area letters of the first block.
        IlkOkuma = IlkSatır(0)


        For k = 0 To DataGridView2.RowCount - 1
            ' Column 8 is cleared on every row so only block-start rows end up carrying a command.
            DataGridView2.Rows(k).Cells(8).Value = ""
            ' The last row always closes the current block; a Boolean there counts as one word (2
            ' bytes).
            If k >= DataGridView2.RowCount - 1 Then

                'Burada en son okunan adres adet olarak DataGridView2'ye yazılır.
                If DataGridView2.Rows(k).Cells(9).Value = 0 Then
                    Say = Say + 2
                Else
                    Say = Say + DataGridView2.Rows(k).Cells(9).Value
                End If

            Else

                Dim Split_(), Split_1() As String

                'ilk okunan adresin son bloga kadar ki sayısının bulunması
                Split_ = Split(DataGridView2.Rows(k).Cells(3).Value, " ")
                ' An address such as "D 100.03" splits into "100" and "03", so a second part marks
                ' a bit address and a single part a word address.
                Split_1 = Split(Split_(1), ".")

                'Say artışı atarken ilk adresin uzunlugunu
                'alıyoruz.
                Say = Say + DataGridView2.Rows(k).Cells(9).Value

                'Say + bir sonraki adresin byte sayısı 60'dan büyük
                'mü yoksa ayrı bir grup mu? sorgulanmaktadır.
                If Say + DataGridView2.Rows(k + 1).Cells(9).Value > 60 Then

                    'Eğer buraya girerse grup değişiyor demektir.
                    'Ilk okunan adres string ise otomatik olarak noktadan sonra
                    'sıfırlar tamanlanmaktadır. Bu yüzden "say" değeri
                    'bir artmaktadır.
                    If (Split_1.Length > 1) Then
                        Say = Say + 2
                    End If

                    'Grup değişme sorgulanmasında buna benzer bir mantık
                    'uygulanmaktadır.
                Else
                    ' The block also closes when the next row's column 0 or column 1 differs from
                    ' the block's first row, since these hold its unit and group.
                    If DataGridView2.Rows(IlkOkumaSatır).Cells(0).Value <> DataGridView2.Rows(k + 1).Cells(0).Value Then

                        ' Eğer buraya girerse grup değişiyor demektir.
                        ' ilk okunan adres string ise grup değişince
                        ' say değeri bir artar.
                        If (Split_1.Length > 1) Then
                            Say = Say + 2
                        End If
                    Else
                        If DataGridView2.Rows(IlkOkumaSatır).Cells(1).Value <> DataGridView2.Rows(k + 1).Cells(1).Value Then

                            'Eğer buraya girerse grup değişiyor demektir.
                            If (Split_1.Length > 1) Then
                                Say = Say + 2
                            End If

                        Else
                            Dim Split1(), Split2() As String

                            ' bir sonraki adresin split edilmesi
                            Split1 = Split(DataGridView2.Rows(k + 1).Cells(3).Value, " ")

                            'Bir sonraki adresin string olup olmadığına bakılmaktadır
                            'split edilip dizi boyutu 1 ise string demektir.
                            Split2 = Split(Split1(1), ".")

                            ' From a word row, the next address must be one higher for a 2-byte
                            ' row and two higher otherwise. A 2-byte "D 100" followed by "D 101"
                            ' continues the block, while "D 103" closes it.
                            If Split_1.Length = 1 Then
                                If DataGridView2.Rows(k).Cells(9).Value = 2 Then

                                    'Ilk okunan adres integer demektir.
                                    'Eğer bir sonraki adres ilkadresin bir fazlası olmuyorsa yanlıştır.
                                    If Split_1(0) + 1 <> Split2(0) Then
                                        GoTo DoğruDeğil
                                    Else
                                        'Eğer eriyorsa string mi yoksa integer mı kontrol edilir.
                                        'Eğer string ise integer oluncaya kadar Say değeri tutulur.
                                        If Split2.Length > 1 Then
                                            Say = Say + 2
                                        End If
                                    End If
                                Else
                                    'Eğer buraya girerse = datatype biti ayarlaması unutulmuş demektir.
                                    'Ya da double word için bir fazlasına erişiyordur.
                                    If Split_1(0) + 2 <> Split2(0) Then
                                        GoTo DoğruDeğil
                                    Else
                                        If Split2.Length > 1 Then
                                            Say = Say + 2
                                        End If
                                    End If
                                End If
                            Else
                                'Eğer bir sonraki string ise karşılaştırma string olarak yapılmaktadır.
                                If Split2.Length = 1 Then
                                    Say = Say + 2
                                    If Split_1(0) + 1 <> Split2(0) Then
                                        GoTo DoğruDeğil
                                    End If

                                Else
                                    'Eğer grup değişmiyorsa 16 bitin ikinci parçasını alan device biti
                                    'kadar saymak gerekir.
                                    If Split_1(0) <> Split2(0) Then
                                        Say = Say + 2
                                        If Split_1(0) + 1 <> Split2(0) Then
                                            GoTo DoğruDeğil
                                        End If
                                    End If
                                End If
                            End If
                            ' Device bitleri karşılaştırılıyor
                            If Mid(DataGridView2.Rows(k).Cells(3).Value, 1, 1) <> Mid(DataGridView2.Rows(k + 1).Cells(3).Value, 1, 1) Then
                                GoTo DoğruDeğil

                            Else
                                ' Jumping to Doğru skips the command building and keeps
                                ' accumulating into the same block.
                                GoTo Doğru
                            End If
                        End If
                    End If
                End If

            End If
DoğruDeğil:

            ' The start address is zero-padded to four digits after "@", the unit and the two area
            ' letters.
            Arac = IlkOkuma
            If Arac.Length < 4 Then
                Do Until Arac.Length = 4
                    Arac = "0" & Arac
                Loop
            End If
            ''Query içine @
            Arac = "@" & Query(0) & Query(1) & Query(2) & Query(3) & Arac
            ' Say is always even, since the widths are 0, 2 or 4 and the extras are 2. For
            ' example, Signed int32 rows "D 100" and "D 102" give Say 8 and WordSayısı 4. With unit
            ' "00" this builds "@00RD01000004".
            WordSayısı = Say / 2

            Arac2 = WordSayısı
            If Arac2.Length < 4 Then
                Do Until Arac2.Length = 4
                    Arac2 = "0" & Arac2
                Loop
            End If

            Arac = Arac & Arac2

            If Not fins Then
                ' Serial commands get the two-digit checksum, the "*" terminator and a carriage
                ' return; FINS commands are stored bare.
                DataGridView2.Rows(IlkOkumaSatır).Cells(8).Value = Arac & Checksum(Arac) & "*" & vbCr
            Else
                DataGridView2.Rows(IlkOkumaSatır).Cells(8).Value = Arac
            End If

            ' The block's first row now holds the byte count of the whole block, replacing its own
            ' data width.
            DataGridView2.Rows(IlkOkumaSatır).Cells(9).Value = WordSayısı * 2

            'IlkOkuma diye tutlan ve "if" le kontrol edilerek stringi olusturulan
            'adresin baslangıc adresi IlkOkuma ya yazılıyor
            'grup degistigi için say sıfırlaniyor

            IlkOkumaSatır = k + 1
            Say = 0
            ' The guard stops IlkSatır being called past the last row once the final block is
            ' closed.
            If IlkOkumaSatır < DataGridView2.RowCount Then IlkOkuma = IlkSatır(IlkOkumaSatır)
Doğru:

        Next


    End Sub


    Public Function Checksum(ByVal cmd As String)
        Dim crc16 As UInt16
        Dim Chksum As String

        ' calculate the Retain checksum
        For i As Integer = 1 To cmd.Length
            crc16 = crc16 Xor Asc(Mid(cmd, i, 1))
        Next

        Chksum = Hex(crc16)
        If Chksum.Length < 2 Then Chksum = "0" & Chksum

        Return Chksum
    End Function

    ''' <summary>
    ''' Fills the shared Query array with the unit number and area letters for StartRow and returns
    ''' that row's word address, so it must run before each command string is built.
    ''' </summary>
    Public Function IlkSatır(ByVal StartRow As Integer)
        'bit-word-type hesaplama boşluk karşılaştır
        Dim Address, Arac As String
        Dim Sonuc As Integer
        Dim Split_(), Split_1() As String

        ' The unit number is the text between the first apostrophe and the next comma in column 0;
        ' a single digit "5" becomes "0" and "5".
        Split_ = Split(DataGridView2.Rows(StartRow).Cells(0).Value, "'")
        Split_1 = Split(Split_(1), ",")
        Address = Split_1(0)

        If Address.Length < 2 Then
            Query(0) = "0"
            Query(1) = Address
        Else
            Query(0) = Mid(Address, 1, 1)
            Query(1) = Mid(Address, 2, 1)
        End If

        Split_ = Split(DataGridView2.Rows(StartRow).Cells(3).Value, " ")

        ' 3.karakter okunacak alandır.QueryLer biti dondurmuyorsa word gelmektedir.
        Query(2) = "R"

        Arac = Mid(Split_(0), 1, 1)

        If Arac = "I" Then
            Query(3) = "R"
        ElseIf Arac = "L" Then
            Query(3) = "L"
        ElseIf Arac = "H" Then
            Query(3) = "H"
        ElseIf Arac = "A" Then
            Query(3) = "J"
        ElseIf Arac = "D" Then
            Query(3) = "D"
        ElseIf Arac = "W" Then
            Query(3) = "W"
        End If

        Split_ = Split(Split_(1), ".")

        ' Only the word part before the dot is returned, so "D 100.03" gives 100.
        Sonuc = Split_(0)
        Return Sonuc

    End Function

    Private Sub Connect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Connect.Click
        ' Emptying GroupEnable here makes the Preserve in MpiConnect rebuild it with every flag
        ' False.
        ReDim GroupEnable(-1)
        MpiConnect()
    End Sub

End Class
