Option Explicit On
Imports System
Imports System.Drawing
Imports System.Threading
Imports System.IO.Ports
Imports System.Net.Sockets


Partial Public Class HostLink_
    Inherits System.Windows.Forms.UserControl

#Region "Globals and Declarations"


    Public Delegate Sub Connected_EventHandler(ByVal sender As Object, ByVal Status As Boolean)
    Public Delegate Sub GenericErr_EventHandler(ByVal sender As Object, ByVal Message As String)
    Public Delegate Sub KeyDownEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    Public Delegate Sub MouseDownEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub MouseMoveEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub MouseUpEventHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub ReadErr_EventHandler(ByVal sender As Object, ByVal TagId As UInteger)
    Public Delegate Sub ReadValue_EventHandler(ByVal sender As Object, ByVal TagId As UInteger, ByVal Value As String)
    Public Delegate Sub SetErr_EventHandler(ByVal sender As Object, ByVal TagId As UInteger)
    Public Delegate Sub TcpRcv()
    Public Delegate Sub TimeOut_EventHandler(ByVal sender As Object, ByVal StationName As String)

#End Region

#Region "PUBLIC PROPERTIES"

    Public Property NetworkInfo_() As String
        ' Network Panelinden, Poll time ve Time out Degeri okunur.
        ' Set etmek icin Değerler sırasiyla veriliyor. Şeklinde verilmeli
        ' veri : PollTime,Time Out


        Get
            Return TreeView1.Nodes(0).Text
        End Get
        Set(ByVal Value As String)
            ' The setter does nothing when the tree has no root. The getter has no such guard and
            ' fails on an empty tree. "300,800" sets the poll time to 300 and the timeout to 800.
            If TreeView1.Nodes.Count > 0 Then
                PollTime_ = CUShort(Split(Value, ",")(0))
                TimeOutTime_ = CUShort(Split(Value, ",")(1))
            End If
        End Set
    End Property

    Public Property TimeOutTime_() As UShort
        ' Network Timeout time Degerini verir.

        Get
            Return TimeOutTime
        End Get
        Set(ByVal value As UShort)
            If TreeView1.Nodes.Count > 0 Then
                TimeOutTime = value     ''Timeout Time 
                ' Example root text: "Host Link'COM1,9600,None,1,8,None,100,500". On Host Link and
                ' on FINS the timeout is comma field 7, and only that field changes.
                Dim net_delim_() As String = Split(TreeView1.Nodes(0).Text, ",")
                net_delim_(7) = TimeOutTime
                TreeView1.Nodes(0).Text = Join(net_delim_, ",")
            End If
        End Set
    End Property

    Public Property StationAdress_(ByVal StationName As String) As UShort
        'Network'a Elemanlarından Koşula Uyanı RTU Bilgilerini verir. 
        'Parametre olarak verilen "RTU Name" sorgulanır. Eğer RTU Name, Adres Degeri verilen bir değerse 
        'Kontrol edilerek "Address" değeri RTU Name Yerine gönderilir.

        Get
            Dim RTU As String()                         'RTU Adres ve RTU Name ' i ayırmak için kullanılıyor.
            Dim StationInf() As String                  'Station Veriliyi tutar
            If (TreeView1.Nodes.Count > 0) Then
                For i As Integer = 0 To TreeView1.Nodes(0).Nodes.Count - 1       'Network Altındaki istasyon dizisi için for döngüsü
                    RTU = Split(TreeView1.Nodes(0).Nodes(i).Text, "'")          'String uc nokantadan bolundu.
                    If RTU(0) = StationName Then
                        StationInf = Split(RTU(1), ",")
                        ' Val reads the leading digits and gives 0 for text with none. An unknown
                        ' station also returns 0, so the two cases look the same to the caller.
                        Return CUShort(Val(StationInf(0)))                       'Cevrilecek string ile String' in sayisal degeri alindi
                    End If
                Next
            End If
            Return 0
        End Get

        Set(ByVal value As UShort)
            Dim RtuCopy As String                      'TreeView'da ki Istasyon String ini tutar
            Dim RTU As String()                         'RTU Adres ve RTU Name ' i ayırmak için kullanılıyor.
            Dim StationInf() As String                  'Station Veriliyi tutar

            ' Edits are accepted only while the Connect button is enabled. Otherwise the call is
            ' ignored without any error.
            If Connect.Enabled Then
                ' Values above 255 are rejected rather than clamped, so the old address stays in
                ' place.
                If value > 255 Then Exit Property                           ''Address Değeri 255 ten büyük olamaz return
                If TreeView1.Nodes.Count > 0 Then
                    ' A station node's text is "Name'Address,Retries", e.g. "PLC1'5,3". If any
                    ' other station already holds the requested address, the set is dropped
                    ' silently, which keeps addresses unique across the network.
                    For i As Integer = 0 To TreeView1.Nodes(0).Nodes.Count - 1  ' Ayni adresim kontrolu
                        RTU = Split(TreeView1.Nodes(0).Nodes(i).Text, "'")      'String ' in duzenlemesi
                        If RTU(0) <> StationName Then
                            StationInf = Split(RTU(1), ",")
                            If value = StationInf(0) Then Exit Property         ' Verilen Address bir PLC tarafindan kullanililiyor Return'
                        End If
                    Next
                End If
                If TreeView1.Nodes.Count > 0 Then                            'Network Container Enabled Control

                    For i As Integer = 0 To TreeView1.Nodes(0).Nodes.Count - 1  ' Ayni adresim kontrolu
                        RTU = Split(TreeView1.Nodes(0).Nodes(i).Text, "'")      'String ' in duzenlemesi
                        If RTU(0) = StationName Then
                            StationInf = Split(RTU(1), ",")
                            StationInf(0) = CStr(value)                          'Address deger degistirildi
                            ' Example: "PLC1'5,3" set to address 7 becomes "PLC1'7,3". The retry
                            ' count is carried over unchanged.
                            RtuCopy = RTU(0) + "'" + StationInf(0) + "," + StationInf(1)
                            ' PLC Tree View Degisikliği

                            For k As Integer = 0 To DataGridView2.RowCount - 1    'Datagrid device degistirildi. Datagrid Degistir
                                If TreeView1.Nodes(0).Nodes(i).Text = DataGridView2.Rows(k).Cells(0).Value Then   'Datagrid database degisikligi
                                    ' Cells(0) =RTU Name + Address degeri nindir
                                    DataGridView2.Rows(k).Cells(0).Value = RtuCopy
                                End If
                            Next
                            ' The node text is rewritten only after the grid loop, because that
                            ' loop finds the station's rows by comparing column 0 with the old
                            ' node text. Renaming the node first would leave every grid row
                            ' holding the stale text.
                            TreeView1.Nodes(0).Nodes(i).Text = RtuCopy
                            Exit For
                        End If
                    Next
                End If
            End If
        End Set
    End Property

    Public Property FailRepeatedQueries_(ByVal StationName As String) As UShort
        'Network'a Elemanlarından Koşula Uyanı RTU Bilgilerini verir. 

        Get
            Dim RTU As String()                         'RTU Adres ve RTU Name ' i ayırmak için kullanılıyor.
            Dim StationInf() As String                  'Station Veriliyi tutar

            If TreeView1.Nodes.Count > 0 Then
                For i As Integer = 0 To TreeView1.Nodes(0).Nodes.Count - 1       'Network Altındaki istasyon dizisi için for döngüsü
                    RTU = Split(TreeView1.Nodes(0).Nodes(i).Text, "'")          'String uc nokantadan bolundu.
                    If RTU(0) = StationName Then
                        StationInf = Split(RTU(1), ",")
                        Return CUShort(Val(StationInf(1)))                       'Cevrilecek string ile String' in sayisal degeri alindi
                    End If
                Next
            End If
            Return 0
        End Get

        Set(ByVal value As UShort)

            Dim RTU As String()                         'RTU Adres ve RTU Name ' i ayırmak için kullanılıyor.
            Dim StationInf() As String                  'Station Veriliyi tutar
            Dim RtuCopy As String                       'TreeView'da ki Istasyon String ini tutar

            If Connect.Enabled Then
                ' Unlike the address, the retry count is clamped. A value of 12 is stored as 10,
                ' so "PLC1'5,3" becomes "PLC1'5,10".
                If value > 10 Then value = 10  ' Failed Queries Max 10 olabilir

                If TreeView1.Nodes.Count > 0 Then                            'Network Container Enabled Control
                    For i As Integer = 0 To TreeView1.Nodes(0).Nodes.Count - 1 ' Ayni adresim kontrolu
                        RTU = Split(TreeView1.Nodes(0).Nodes(i).Text, "'")
                        If RTU(0) = StationName Then
                            StationInf = Split(RTU(1), ",")
                            StationInf(1) = CStr(value)  'Failed Queries degisikligi
                            RtuCopy = RTU(0) + "'" + StationInf(0) + "," + StationInf(1)
                            ' PLC Tree View Degisikliği
                            For k As Integer = 0 To DataGridView2.RowCount - 1    'Datagrid device degistirildi. Datagrid Degistir
                                If TreeView1.Nodes(0).Nodes(i).Text = DataGridView2.Rows(k).Cells(0).Value Then   'Datagrid database degisikligi
                                    ' Cells(0) =RTU Name + Address degeri nindir
                                    DataGridView2.Rows(k).Cells(0).Value = RtuCopy
                                End If
                            Next

                            ' This follows the same order as the address setter. Grid rows are
                            ' matched against the old node text, so the node must change last.
                            TreeView1.Nodes(0).Nodes(i).Text = RtuCopy
                            Exit For
                        End If
                    Next
                End If
            End If
        End Set
    End Property

    Public Function TagList_()
        'Tag Listesini veren Fonks. DataGrid bilgisini aktark Eleman dizilimini  yapar

        On Error Resume Next

        ' A group node sits at level 2, below the root and a station. When one is selected,
        ' GroupGotur runs on its text before the grid is read.
        If TreeView1.SelectedNode.Level = 2 And Connect.Enabled = True Then
            GroupGotur(TreeView1.SelectedNode.Text)
        End If

        Dim mat(,) As String


        Dim I As Integer

        ' The result is indexed (column, row): mat(c, r) holds column c of grid row r, for columns
        ' 0 through 6.
        ReDim mat(6, DataGridView2.RowCount - 1)
        For I = 0 To DataGridView2.RowCount - 1

            mat(0, I) = CStr(DataGridView2.Rows(I).Cells(0).Value())  ' RTU name RTU Address
            mat(1, I) = CStr(DataGridView2.Rows(I).Cells(1).Value())  ' Tag Name
            mat(2, I) = CStr(DataGridView2.Rows(I).Cells(2).Value())  ' Group Name
            mat(3, I) = CStr(DataGridView2.Rows(I).Cells(3).Value())  ' Data Type
            mat(4, I) = CStr(DataGridView2.Rows(I).Cells(4).Value())  ' Data Address
            mat(5, I) = CStr(DataGridView2.Rows(I).Cells(5).Value())  ' I/O Type
            mat(6, I) = CStr(DataGridView2.Rows(I).Cells(6).Value())  ' Decimal Point

        Next


        Return mat


    End Function

    Public Function TagListErr_()
        ' DataGridViewTagList Bilgilerini bulunduguu Error() durumunu döndürür

        Dim I As Integer
        On Error Resume Next
        ' While connected this returns True at once, without looking at any row.
        If Connect.Enabled = False Then
            Return True
        End If

        If TreeView1.SelectedNode.Level = 2 Then
            GroupGotur(TreeView1.SelectedNode.Text)
        End If

        ' Only columns 3, 4 and 5 are checked. The first non-empty ErrorText returns False.
        For I = 0 To DataGridView2.RowCount - 1
            If DataGridView2.Rows(I).Cells(3).ErrorText = "" Then
            Else
                Return False
            End If
            If DataGridView2.Rows(I).Cells(4).ErrorText = "" Then
            Else
                Return False
            End If
            If DataGridView2.Rows(I).Cells(5).ErrorText = "" Then
            Else
                Return False
            End If
        Next
        Return True
    End Function

    Public Sub NotAvailableTagName(ByVal TagName As Array)
        ' Not Available Tag name bilgilerini dizi olarak alır ve iletir

        NotAvaTagName = TagName
    End Sub

    Public Property GroupCycle_(ByVal GroupName As String) As UShort
        'Group Cycle listesini Datagrid Listesine göre duzenler. Grup isimleri listede aranır ve Grup Cycle döndürülür

        Get
            For i As Integer = 0 To DataGridView2.RowCount - 1      'PC Diziliminde Eksik adres Olmamalı
                If GroupName = DataGridView2.Rows(i).Cells(1).Value Then
                    ' Column 2 holds "Cycle N". Mid from position 7 drops the six characters
                    ' "Cycle ", so "Cycle 250" gives 250. Text that is not a number there makes
                    ' CUShort throw.
                    Return CUShort(Mid(CStr(DataGridView2.Rows(i).Cells(2).Value), 7))
                End If
            Next

            Return 0
        End Get

        Set(ByVal value As UShort)
            Dim GrupBilgi() As String
            Dim GroupViewDongu As Integer
            Dim GroupListeDongu As Integer

            ' The cycle is clamped to 1..10000, so 0 becomes 1 and 20000 becomes 10000.
            If value < 1 Then value = 1
            If value > 10000 Then value = 10000

            For i As Integer = 0 To DataGridView2.RowCount - 1
                If GroupName = DataGridView2.Rows(i).Cells(1).Value Then
                    DataGridView2.Rows(i).Cells(2).Value = "Cycle " & value
                End If
            Next

            If TreeView1.Nodes.Count > 0 Then
                ' Only the first group node with this name is renamed, searching station by
                ' station. The grid above is updated on every matching row.
                For GroupViewDongu = 0 To TreeView1.Nodes(0).Nodes.Count - 1
                    For GroupListeDongu = 0 To TreeView1.Nodes(0).Nodes(GroupViewDongu).Nodes.Count - 1
                        GrupBilgi = Split(TreeView1.Nodes(0).Nodes(GroupViewDongu).Nodes(GroupListeDongu).Text, "'")
                        If GroupName = GrupBilgi(0) Then
                            TreeView1.Nodes(0).Nodes(GroupViewDongu).Nodes(GroupListeDongu).Text = GroupName & "'Cycle " & value
                            Exit Property
                        End If
                    Next
                Next
            End If
        End Set
    End Property

    Public Property GroupEnable_(ByVal Name As String) As Boolean

        Get
            Dim Index As Integer           'Group Diziisndeki Lineer Index Sayisini verir
            Index = Array.IndexOf(GroupName, Name)
            If Index > -1 Then
                ' GroupEnable holds the inverse of what this property reports. True in the array
                ' reads back as False here, and the setter writes the negation. An unknown name
                ' reads as False, and setting one does nothing.
                If GroupEnable(Index) Then
                    Return False
                Else
                    Return True
                End If

            End If

            Return False

        End Get

        Set(ByVal value As Boolean)
            Dim Index As Integer           'Group Diziisndeki Lineer Index Sayisini verir
            Index = Array.IndexOf(GroupName, Name)
            If Index > -1 Then  ''Dizide eleman mevcut degilse yapılmaz
                If value Then
                    GroupEnable(Index) = False
                Else
                    GroupEnable(Index) = True
                End If
            End If
        End Set
    End Property

    Public Function CreateGroupList()
        On Error Resume Next
        Dim dizi() As String = New String() {}
        Dim SonDeger As String = ""

        For i As Integer = 0 To DataGridView2.RowCount - 1
            'Dizi() Datagridden elemanlari aktarir
            Dim CycleInf() As String = Split(CStr(DataGridView2.Rows(i).Cells(2).Value()), " ")
            Dim RTUBilgi() As String = Split(CStr(DataGridView2.Rows(i).Cells(0).Value()), "'")

            Dim SonVeri As String = RTUBilgi(0) & "," & DataGridView2.Rows(i).Cells(1).Value() & "," & CycleInf(1)

            ' A row is skipped only when it equals the previous entry, so duplicates collapse only
            ' when rows for the same station and group are adjacent. Example: two rows "PLC1'5,3"
            ' / G1 / "Cycle 100" give a single "PLC1,G1,100".
            If SonDeger = SonVeri Then Continue For
            ReDim Preserve dizi(dizi.Length)

            dizi(dizi.Length - 1) = SonVeri
            SonDeger = SonVeri
        Next
        Return dizi
    End Function

    Public Function CreateGroupListValue()
        On Error Resume Next
        Dim dizi() As UShort = New UShort() {}
        Dim SonDeger As String = ""

        For i As Integer = 0 To DataGridView2.RowCount - 1
            'Dizi() Datagridden elemanlari aktarir
            Dim SonVeri As String = DataGridView2.Rows(i).Cells(0).Value() & "," & DataGridView2.Rows(i).Cells(1).Value()

            ' The key here is the whole column-0 text plus column 1. One cycle value is kept for
            ' each run of equal adjacent keys.
            If SonDeger = SonVeri Then Continue For
            Dim CycleInf() As String = Split(CStr(DataGridView2.Rows(i).Cells(2).Value()), " ")
            ReDim Preserve dizi(dizi.Length)
            dizi(dizi.Length - 1) = CUShort(CycleInf(1))
            SonDeger = SonVeri
        Next
        Return dizi
    End Function

    Public Property FileMenu_() As Boolean
        Get
            ' Only NewButton is read back. The setter keeps all five items in step, so it stands
            ' for the whole group.
            Return NewButton.Visible
        End Get
        Set(ByVal value As Boolean)
            If value Then
                NewButton.Visible = True
                OpenButton.Visible = True
                SaveButton.Visible = True
                SaveAs.Visible = True
                ToolStripSeparator3.Visible = True
            Else
                NewButton.Visible = False
                OpenButton.Visible = False
                SaveButton.Visible = False
                SaveAs.Visible = False
                ToolStripSeparator3.Visible = False
            End If
        End Set
    End Property

    Public Property ConnectButton_() As Boolean
        Get
            ' Only Connect is read back. The setter keeps DisConnect in step with it.
            Return Connect.Visible
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Connect.Visible = True
                DisConnect.Visible = True
            Else
                Connect.Visible = False
                DisConnect.Visible = False
            End If
        End Set
    End Property

    Public Property ToolStrip_() As Boolean
        Get
            Return ToolStrip1.Visible
        End Get

        Set(ByVal value As Boolean)
            ' Konum starts at (0,0). The split container sits at the top when the tool strip is
            ' hidden and at Y = 25 when it is shown.
            Dim Konum As New System.Drawing.Point
            Me.ToolStrip1.Visible = value

            If value = False Then
                Me.SplitContainer1.Location = Konum
                If StatusStrip1.Visible Then
                    Me.SplitContainer1.Height = Me.Height - 22
                Else
                    Me.SplitContainer1.Height = Me.Height
                End If

            Else
                If StatusStrip1.Visible Then
                    ' The tool strip is taken as 25 pixels high and the status strip as 22. A
                    ' 300-pixel control with both visible leaves 253 for the split container.
                    Me.SplitContainer1.Height = Me.Height - 25 - 22
                Else
                    Me.SplitContainer1.Height = Me.Height - 25
                End If

                Konum.Y = 25
                Me.SplitContainer1.Location = Konum
            End If
            Me.Refresh()
        End Set
    End Property

    Public Property StatusStrip_() As Boolean
        Get
            Return StatusStrip1.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.StatusStrip1.Visible = value
            If value = True Then
                If ToolStrip1.Visible Then
                    ' These must use the same 25 and 22 as ToolStrip_, so toggling the two strips
                    ' in either order gives the same height.
                    Me.SplitContainer1.Height = Me.Height - 22 - 25
                Else
                    Me.SplitContainer1.Height = Me.Height - 22
                End If
            Else
                If ToolStrip1.Visible Then
                    Me.SplitContainer1.Height = Me.Height - 25
                Else
                    Me.SplitContainer1.Height = Me.Height
                End If
            End If
            Me.Refresh()
        End Set
    End Property

    Public Property TreeviewMenu_() As Boolean
        ' Group Popup menu nun enable inn disable ini ayarlar
        Get
            Return GroupMenuEnb
        End Get
        Set(ByVal value As Boolean)
            GroupMenuEnb = value
        End Set
    End Property

    Public Property DataGridMenu_() As Boolean
        ' Tag Popup menu nun enable inn disable ini ayarlar
        Get
            Return DataGridMenuEnb
        End Get
        Set(ByVal value As Boolean)
            DataGridMenuEnb = value
        End Set
    End Property

    Public Function PlcErrorList_()
        ' PLC network uzerinde HATA olan RTU name' leri dizi olarak dondurur
        On Error Resume Next
        ' The array is sized for every station but filled only from index 0 up to the number
        ' found. The remaining slots stay Nothing, so callers should stop at the first Nothing.
        Dim Dizi(TreeView1.Nodes(0).Nodes.Count - 1) As String   'Hatalı cikan Tum RTU'lar dizi
        Dim RTU As String()
        Dim i As Integer
        Dim j As Integer
        Dim Deg As String()
        ' A salmon root reports every station as failed. Otherwise only stations whose own node is
        ' salmon are listed.
        If TreeView1.Nodes(0).BackColor = Color.Salmon Then     ' servis disable durumunda RTU'lar Highlight edilecektir.
            For i = 0 To TreeView1.Nodes(0).Nodes.Count - 1
                Deg = Split(TreeView1.Nodes(0).Nodes(i).Text, "'")
                Dizi(j) = Deg(0)
                j += 1
            Next
        Else
            ' Enable ise Errorlu Plcler aranacaktir
            For i = 0 To TreeView1.Nodes(0).Nodes.Count - 1
                If TreeView1.Nodes(0).Nodes(i).BackColor = Color.Salmon Then ' Hata var mı?
                    RTU = Split(TreeView1.Nodes(0).Nodes(i).Text, "'")
                    Dizi(j) = RTU(0)
                    j += 1
                End If
            Next
        End If
        Return Dizi

    End Function

#End Region

End Class
