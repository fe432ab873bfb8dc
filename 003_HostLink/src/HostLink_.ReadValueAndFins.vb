Partial Public Class HostLink_
    Inherits System.Windows.Forms.UserControl

    Friend Sub ReadValue()           'Okuma mesajı geldiğinde çalışır.
        Dim pinval As String
        Dim WordBytes() As Byte = {0, 0, 0, 0}
        Dim DWordBytes() As Byte = {0, 0, 0, 0}
        Dim BitStr As String
        Dim ByteRead(512) As Byte
        Dim bit_word() As String
        Dim BitsInByte As Boolean
        Dim PinBits As Collections.BitArray
        Dim PinVal16 As UInt16
        Dim PinVal16_2 As UInt16
        Dim BasDate As Date
        Dim PinValu As UInt32
        Dim ByteLastPos As Short

        If fins = False Then                  'horstlink de 1 mesajda fins gibi birden çok bilgi gelir.
            For Pos As Integer = 8 To RcvStr.Length Step 2             'aaaaaabbbbb 8 hane adress kısmı
                ByteRead((Pos - 8) / 2 + 3) = Val("&h" & Mid(RcvStr, Pos, 1) & Mid(RcvStr, Pos + 1, 1)) 'her iki karekterbir byte  
            Next
        Else
            ByteRead = RcvByte
        End If
        If Connection_ = False Then                                         'Bağlantı yok bağlantı var mesajı gönder
            RaiseEvent Connected_(Me, True)
            Connection_ = True
        End If

        QueryBytCount.Text = DataGridView2.Rows(RowNo_).Cells(9).Value.ToString 'Gelen mesajın byte uzunluğu

        ConFault = False

        Do                                                                  'row leri döngü başı fins sırasıyla hostlink te.
            BitsInByte = False

            WordBytes(3) = ByteRead(3 + ByteLastPos)        'byte array, datayı datagridview list deki row sırasına göre bölerek geri den ardına oku.             'Pic data type 0 in 1.  station 1 byte son
            WordBytes(2) = ByteRead(3 + ByteLastPos + 1)    'Pic data type 1 in 2.  station 2 byte son
            RowsErr(RowNo_) = False 'hata varsa sonra true olacak.


            If DataGridView2.Rows(RowNo_).Cells(5).Value = "Boolean" Then   'Pic datatype bool?

                PinVal16 = BitConverter.ToUInt16(WordBytes, 2)            ' array de okunan 16 bit sayı

                Dim index As Integer = Array.IndexOf(bit_word_list, DataGridView2.Rows(RowNo_).Cells(3).Value)  'Bool word ise list de ara word mü diye
                If index >= 0 Then
                    bit_word_val(index) = PinVal16    'Bir önceki preview 16 bitlik word verisini kullan
                End If

                Dim pinvalB() As Byte
                pinvalB = BitConverter.GetBytes(PinVal16) 'Array List haline çevir
                PinBits = New System.Collections.BitArray(pinvalB)          'Bit array

                bit_word = Split(DataGridView2.Rows(RowNo_).Cells(3).Value, ".")  'Bit string adres byte ver bit olarak ayır
                BitStr = bit_word(0)                                        'String bit adresi
                pinval = PinBits.Item(bit_word(1))

                If DataGridView2.RowCount - 1 < RowNo_ + 1 Then GoTo Diger1         'Aynı pinden başka bit varsa bir sonraki ile uğraşma
                bit_word = Split(DataGridView2.Rows(RowNo_ + 1).Cells(3).Value, ".")  'Önceki row sorgulayan adres ile aynımı?
                If BitStr <> bit_word(0) Then GoTo Diger1
                If DataGridView2.Rows(RowNo_ + 1).Cells(5).Value <> "Boolean" Then GoTo Diger1
                If DataGridView2.Rows(RowNo_).Cells(0).Value <> DataGridView2.Rows(RowNo_ + 1).Cells(0).Value Then GoTo Diger1
                If DataGridView2.Rows(RowNo_).Cells(1).Value <> DataGridView2.Rows(RowNo_ + 1).Cells(1).Value Then GoTo Diger1
                GoTo Diger2                                             'Sonraki bit de aynı pin ise sonrakileri de dahil et
Diger1:
                ByteLastPos = ByteLastPos + 2
            ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Bcd" Then   'datatype bcd 4 karakter
                PinVal16_2 = BitConverter.ToUInt16(WordBytes, 2)         '4 karakterlik bir değer bir word
                pinval = Hex(PinVal16_2)
                ByteLastPos = ByteLastPos + 2
            ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Usigned int16" Then
                pinval = BitConverter.ToUInt16(WordBytes, 2)
                ByteLastPos = ByteLastPos + 2
            ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Signed int16" Then
                pinval = BitConverter.ToInt16(WordBytes, 2)
                ByteLastPos = ByteLastPos + 2
            ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Date" Then   'script functions in Long Integers (4 bytes) yöntemi ile Date + Time, UK Date
                BasDate = New DateTime(1990, 1, 1)      'seçilebilir basdate de olmalı
                BasDate = BasDate.AddDays(BitConverter.ToUInt16(WordBytes, 2))
                pinval = BasDate.ToShortDateString
                ByteLastPos = ByteLastPos + 2
            Else
                WordBytes(1) = ByteRead(3 + ByteLastPos + 2)   'array ye okunan datayı yaz 3.byte
                WordBytes(0) = ByteRead(3 + ByteLastPos + 3)   'array ye okunan datayı yaz 4.byte

                If DataGridView2.Rows(RowNo_).Cells(5).Value = "Usigned int32" Then
                    DWordBytes(0) = WordBytes(2)
                    DWordBytes(1) = WordBytes(3)
                    DWordBytes(2) = WordBytes(0)
                    DWordBytes(3) = WordBytes(1)
                    pinval = BitConverter.ToUInt32(DWordBytes, 0)
                    ByteLastPos = ByteLastPos + 4
                ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Signed int32" Then
                    DWordBytes(0) = WordBytes(2)
                    DWordBytes(1) = WordBytes(3)
                    DWordBytes(2) = WordBytes(0)
                    DWordBytes(3) = WordBytes(1)
                    pinval = BitConverter.ToInt32(DWordBytes, 0)
                    ByteLastPos = ByteLastPos + 4
                ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Floatpoint" Then
                    DWordBytes(0) = WordBytes(2)
                    DWordBytes(1) = WordBytes(3)
                    DWordBytes(2) = WordBytes(0)
                    DWordBytes(3) = WordBytes(1)
                    pinval = BitConverter.ToSingle(DWordBytes, 0)
                    ByteLastPos = ByteLastPos + 4

                ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Time Of Day" Then
                    DWordBytes(0) = WordBytes(2)
                    DWordBytes(1) = WordBytes(3)
                    DWordBytes(2) = WordBytes(0)
                    DWordBytes(3) = WordBytes(1)
                    pinval = TimeOfDay(BitConverter.ToUInt32(DWordBytes, 0))
                    ByteLastPos = ByteLastPos + 4
                ElseIf DataGridView2.Rows(RowNo_).Cells(5).Value = "Long Bcd" Then   'datatype bcd 4 karakter
                    DWordBytes(0) = WordBytes(2)
                    DWordBytes(1) = WordBytes(3)
                    DWordBytes(2) = WordBytes(0)
                    DWordBytes(3) = WordBytes(1)
                    PinValu = BitConverter.ToUInt32(DWordBytes, 0)         '8 karakterlik bir değer bir word
                    pinval = Hex(PinValu)
                    ByteLastPos = ByteLastPos + 4
                Else
                End If
            End If
Diger2:
            DataGridView2.Rows(RowNo_).HeaderCell.Value = QueryNo.ToString    'Kaçıncı row query'sinde gelmiş?
            If (DataGridView2.RowCount - 1) = RowNo_ Then QueryNo = 0

            If BitsInByte = False Then                              'Değer okunabildi
                LastGoodValueTime(RowNo_) = Now                     'son alınan değer zamanı
                If DataGridView2.Rows(RowNo_).Cells(6).Value <> pinval Or ReadValueBlok(RowNo_) = True Then 'Önce set edilen set miktayında ölçülen farklıysa, ya da yenibir hata çıkınca yaz.
                    If YazVar(YazSıra) = True Then 'kuyrukta yazılacak data varsa ve row eşitse okumayı durdur yaza geç.
                        Dim Sira As Integer                                                       'Row yol varsa geç.
                        Sira = Array.IndexOf(YazRowNo, RowNo_)
                        If Sira > -1 Then
                            If YazVar(Sira) = True Then GoTo DevamGetValueYolKontrol
                            YazRowNo(Sira) = -1
                        End If
                    End If
                    DataGridView2.Rows(RowNo_).Cells(6).Value = pinval 'current değeri yaz.
                    RaiseEvent ReadValue_(Me, RowNo_, pinval)                           'data okundu gönder
                    ReadValueBlok(RowNo_) = False                                       'reading error lock
                End If
            Else                                                                        'Okuma hatası
                RaiseEvent ReadErr_(Me, RowNo_)                                         'Okuma hatası gönder
                ReadValueBlok(RowNo_) = True                                            'Hata oldu tekrar gönderme?
                ConFault = True
                If BadCount.Text < 2000000000 Then                               'Eşzamanlı bir start mı başlat.
                    BadCount.Text = Val(BadCount.Text) + 1
                Else
                    BadCount.Text = 0
                End If
            End If
DevamGetValueYolKontrol:

            If SenkronBlok = False Then                                             ' list deki senkronizasyon
                If Senkron(RowNo_) > -1 Then
                    DataGridView1.Rows(Senkron(RowNo_)).Cells(3).Value = pinval     ' Senkron dizideki karşı listview No mesajı yaz.
                    DataGridView1.Rows(Senkron(RowNo_)).HeaderCell.Value = DataGridView2.Rows(RowNo_).HeaderCell.Value.ToString
                    If BitsInByte = False Then
                        If DataGridView1.Rows(Senkron(RowNo_)).DefaultCellStyle.BackColor = Drawing.Color.Salmon Then DataGridView1.Rows(Senkron(RowNo_)).DefaultCellStyle.BackColor = Drawing.Color.White
                    Else
                        DataGridView1.Rows(Senkron(RowNo_)).DefaultCellStyle.BackColor = Drawing.Color.Salmon
                    End If
                End If
            End If
            RowNo_ = RowNo_ + 1
            If DataGridView2.RowCount - 1 < RowNo_ Then Exit Do                     'RecNo index hatası
            If DataGridView2.Rows(RowNo_).Cells(8).Value <> "" Then Exit Do         'Query geçersiz sorgu bitti?
            If ByteLastPos >= QueryBytCount.Text Then Exit Do
        Loop
        Call GroupCyc()                                                             'Sonraki okunacak grup no lar
        QueryNo = QueryNo + 1
    End Sub

    Private Sub ClearCounter()                           'Good Counter Sıfırla
        GoodCount.Text = 0
        GoodCountTcp = 0
        If IO.File.Exists(FileName_) Then                       'Günlük dosya sıfırla
            Dim Fi As New IO.FileInfo(FileName_)
            If Fi.CreationTime < Now.AddDays(-51) Then
                If Me.GoodCount.Tag Is Nothing Then
                    If IO.File.Exists(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\WinTr.exe") Then
                        Dim FiWintr As New IO.FileInfo(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\WinTr.exe")
                        If FiWintr.LastWriteTime.AddDays(-1) > DerlemeZaman Then
                            TimeOutCnt = 0
                            AutoStart_ = False
                        End If
                    End If
                    Me.GoodCount.Tag = "0"
                End If
            End If
        End If
    End Sub

    Private Sub GroupCyc()
        Dim OncekiIf As Boolean
        Dim GroupCycling As Integer
        Dim CurrGroupName As String
        If Array.IndexOf(RowsErr, True) > -1 Then                       'ComErr hata işareti
            CommErr = True
        Else
            CommErr = False
        End If
        If RowNo_ > DataGridView2.RowCount - 1 Then RowNo_ = 0          'index hatasını engelle

        For pos As Integer = 0 To GroupCnt - 1                          'Grup başlangıç row umuda gönder.
            If RowNo_ = GroupFirstRow(pos) Then
                GroupCycCnt = GroupCycCnt + 1
                GoTo Devam
            End If
        Next pos
        Exit Sub
Devam:
        Do
            If GroupCycCnt > GroupCnt - 1 Then
                GroupCycCnt = 0
                QueryNo = 0
            End If
            CurrGroupName = DataGridView2.Rows(GroupFirstRow(GroupCycCnt)).Cells(2).Value
            If GroupCycle(GroupCycCnt) >= Mid$(CurrGroupName, 7, CurrGroupName.Length - 6) And (GroupEnable(GroupCycCnt) = False Or OncekiIf = True) Then
                GroupCycle(GroupCycCnt) = 1
                RowNo_ = GroupFirstRow(GroupCycCnt)                                          'Gruptan ilk row atanır
                Exit Do
            End If
            GroupCycle(GroupCycCnt) += 1
            GroupCycCnt = GroupCycCnt + 1
            GroupCycling = GroupCycling + 1
            If GroupCycling > GroupCnt - 1 Then OncekiIf = True
        Loop

    End Sub

    Private Sub ReStart_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReStart.Tick
        ReStart.Enabled = False
        Call MpiConnect()
    End Sub
    Private Sub TcpRead()                 'UDP receive data, 
        If Connect.Enabled = True Then Exit Sub
        Dim udp As New System.Net.Sockets.UdpClient()
        Dim ServerIp2 As String = IpAdr & ":" & UdpPort                                  'Ip address
        Try                                                                            'Fins networkta geri permission yoksa hata
            Dim snData As Byte() = StringConverter()
            Dim ServerIp As String = IpAdr
            Dim PORT As String = UdpPort
            If RedundantIpSira = True Then
                Dim Sıra As Integer
                Sıra = Array.IndexOf(ServerIpArray, ServerIp2)
                If Sıra > -1 Then
                    ServerIp2 = ServerIp2Array(Sıra)
                    Dim IpPort() As String = Split(ServerIp2, ":")
                    If IpPort.Length > 1 Then
                        ServerIp = IpPort(0)
                        PORT = IpPort(1)
                    End If
                End If
            End If

            Dim serverAddr = Net.IPAddress.Parse(ServerIp)
            Dim iPEndPoint = New Net.IPEndPoint(serverAddr, PORT)
            Dim rcvBuffer() As Byte
            udp.Client.ReceiveTimeout = TimeOutTime     'ayrıca timeout için timer var.
            udp.Client.SendTimeout = TimeOutTime
            Dim LocalIPEndPoint As New Net.IPEndPoint(Net.IPAddress.Any, PORT)
            udp.Client.Bind(LocalIPEndPoint)
            udp.Send(snData, snData.Length, iPEndPoint)
            rcvBuffer = udp.Receive(udp.Client.LocalEndPoint)
            udp.Close()

            TimeOutSyc = False
            If rcvBuffer.Length < 14 Then GoTo UdpHataVar
            If (rcvBuffer(12) + rcvBuffer(13)) <> 0 Or ServerId <> rcvBuffer(9) Then GoTo UdpHataVar
            If QueryWait = 1 Then
                For Pos As Integer = 14 To rcvBuffer.Count - 1
                    RcvByte(Pos - 11) = rcvBuffer(Pos)
                Next
            End If
            GoodCountTcp = GoodCountTcp + 1

            ' This runs on a pool thread; the tree and the grid are read and changed on the
            ' control's own thread.
            Dim Isaretle As MethodInvoker = Sub()
                                                For Pos As Integer = 0 To TreeView1.Nodes(0).Nodes.Count - 1
                                                    If TreeView1.Nodes(0).Nodes(Pos).Text = DataGridView2.Rows(RowNo_).Cells(0).Value Then
                                                        If TreeView1.Nodes(0).Nodes(Pos).BackColor = Drawing.Color.Salmon Then TreeView1.Nodes(0).Nodes(Pos).BackColor = Drawing.Color.White
                                                    End If
                                                Next
                                            End Sub
            If InvokeRequired Then Invoke(Isaretle) Else Isaretle()
            Exit Sub
        Catch ex As Exception
            Try
                udp.Close()
            Catch ex2 As Exception

            End Try
            GoTo UdpHataVar
        End Try
        Exit Sub
UdpHataVar:
        BadCountTcp = 1
        If RedundantIpSira = True Then                   'Redundant Ip sırası
            If ServerIp2Array.Length > 0 Then
                Dim Sıra As Integer                                 'Redundant list de var mı
                Sıra = Array.IndexOf(ServerIp2Array, ServerIp2)
                If Sıra > -1 Then RedundantIpSira = False
            End If
        Else
            If ServerIpArray.Length > 0 Then
                Dim Sıra As Integer                                  'List de var mı
                Sıra = Array.IndexOf(ServerIpArray, ServerIp2)
                If Sıra > -1 Then RedundantIpSira = True
            End If
        End If

        HbError = True                                      'Hata oldu
    End Sub
    Public Function StringConverter()               'Hostlink query stringi dönder
        Dim Value16() As Byte
        Dim MsgByte(17) As Byte                     'Mesaj toplamı
        MsgByte(0) = &H80 'Command 0 muhtemelen boş demek &H80 başka bir sürüm
        MsgByte(1) = 0                              'Network Add 0 karşı taraifına dokunma demek
        MsgByte(2) = &H2 ' node adress PC2- 2.node
        MsgByte(3) = PlcNetAdr                      'Sorguladığımız PLC adresleri geriye görünür.
        MsgByte(4) = PlcNodeAdr
        MsgByte(5) = PlcUnitAdr
        MsgByte(6) = PcNetAdr
        MsgByte(7) = PcNodeAdr
        MsgByte(8) = PlcUnitAdr
        If ServerId < 255 Then                          'ServerId için 0 dan 255 kadar tur atar toplı byte işlenmez
            ServerId = ServerId + 1
        Else
            ServerId = 0
        End If
        MsgByte(9) = ServerId                           'Server/Client grupunu tekilleştir
        If Mid$(SendTcpString, 4, 1) = "R" Then
            MsgByte(10) = 1                             'Read 1
            MsgByte(11) = 1                             'Memory Area (1 = PLC memory)
        Else
            MsgByte(10) = 1                       'Write 1
            MsgByte(11) = 2                       'Memory Area (1 = PLC memory)
        End If
        Dim D_adres As UInt16 = Val(Mid(SendTcpString, 6, 4))                            'Sorgu adres stringi F200 gibi.
        Value16 = BitConverter.GetBytes(D_adres)            'Byte array değişkenine çevir.
        MsgByte(13) = Value16(1)
        MsgByte(14) = Value16(0)                            '2,3 byte adres
        MsgByte(15) = 0                                     ' byte 17 ye başlayan adres
        Select Case Mid(SendTcpString, 5, 1)                'Memory area
            Case "R"
                MsgByte(12) = &HB0                  '&HB0 ='R' 'CIO bits yani direk 0x3197.00 adresine sorgu için önce word okuyacak
            Case "L"
            Case "H"
                MsgByte(12) = &HB2                  '&HB2 ='H' 'Holding bit area
            Case "J"
                MsgByte(12) = &HB3                  '&HB3 ='J' 'Auxiliary bit area
            Case "D"
                MsgByte(12) = &H82                  'DM area
            Case "W"
                MsgByte(12) = &HB1                  'WR bit area
        End Select
        If Mid$(SendTcpString, 4, 1) = "R" Then
            D_adres = Mid$(SendTcpString, 10, 4)
            Value16 = BitConverter.GetBytes(D_adres)
            MsgByte(16) = Value16(1)                 'Un byte size sorgulanacak memory area word boyutunda
            MsgByte(17) = Value16(0)
        Else
            MsgByte(16) = 0
            Dim dallanma As Integer
            dallanma = SendTcpString.Length - 9              'Set sorgu string boyuyna göre hangi tip kontrol et
            Select Case dallanma                            '8 haneli string icin word, 10 haneli için long word
                Case 4                                      'Set word tipindeki data write sorgularını yapıyor
                    ReDim Preserve MsgByte(19)
                    Dim pos As UInt16 = "&H" & Mid(SendTcpString, 10, 4)                'Bu sorgu memory word tipinde yaz olduğu
                    Dim value1() As Byte = BitConverter.GetBytes(pos)                   'üçün 5.3 değerin pin adresini hesaplıyor.
                    MsgByte(17) = &H1                                                   ' 1 büyük ise sorgudaki pin 5 in değer temsil ediypr
                    MsgByte(18) = value1(1)                                             ' yani 5 ise (dallanma - 4) * 8 +5.3 = 37.3 pointine yazıyor
                    MsgByte(19) = value1(0)                                             ' bu SYSmac yasal bir method değil artık kaldırıldı.
                Case 8
                    ReDim Preserve MsgByte(21)                                          'Word için long word sorguisu gönder. F31.5 için 
                    Dim pos As UInt32 = "&H" & Mid(SendTcpString, 10, 8)                'CIO3185,5 yani 3185 word. dallanma hesaplanıyor. 
                    Dim value1() As Byte = BitConverter.GetBytes(pos)                   'yasak işlem olduğu için direk memaery aea long word yaz
                    MsgByte(17) = &H2                                                   'F adresine doğru byte sahra formatında yaz.
                    MsgByte(18) = value1(3)
                    MsgByte(19) = value1(2)
                    MsgByte(20) = value1(1)
                    MsgByte(21) = value1(0)
                Case Else
            End Select
        End If
        Return MsgByte                                      'Mesajı geri gönder
    End Function
    Private Sub TcpAlBitti(ByVal Result As IAsyncResult)
        CType(CType(Result, Runtime.Remoting.Messaging.AsyncResult).AsyncDelegate, TcpRcv).EndInvoke(Result)
        TcpNext = True
    End Sub
    Private Sub PokeTcp_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PokeTcp.Tick
        Dim Adres_ As String()

        On Error Resume Next
        If TcpNext = False Then Exit Sub                                    'Fins networke alma bitince sonraki alınmaya kadar sorgulama yapma

        If HbError = True Then
            Adres_ = Split(DataGridView2.Rows(RowNo_).Cells(0).Value, "'")  'Sorgulanan adres
            If QueryWait < 2 Then
                RaiseEvent TimeOut_(Me, Adres_(0))                               'Okuma için timeout hatası hatası
                Call Hata(True)                                                  'Read for alarm basıld
            Else
                Call SendHata(True)                                             'Write Yanıt yok alarmı
            End If
            BadCountTcp = 1
        End If
        TimeOut.Enabled = False

        If BadCountTcp = 1 Then                                              'Udp data hata işareti
            ConFault = True
            If Val(BadCount.Text) < 2000000000 Then                          'Tcp thread yazar UDP lıj hatası
                BadCount.Text = Val(BadCount.Text) + 1
            Else
                BadCount.Text = 0
            End If
            BadCountTcp = 0
        Else
            If GoodCountTcp < 200000 Then                                    'Tcp thread yazar Udp lıj doğsr
                GoodCount.Text = GoodCountTcp
            Else
                Call ClearCounter()                                        'Good Counter Sıfırla
            End If
        End If
        TcpNext = False                                                      'tcp_receve thread çalışmasınlar

        If TimeOutCnt <> -1 Then
            QueryCnt = QueryCnt + PokeTcp.Interval
            If QueryCnt > 600000 Then                                        '10 dakikada bir comm durumunu sorgula
                Call ConOff()
                Exit Sub
            End If
        End If

        If HbError = True Then                                               'Tcp Ping hatası varsa okuma yapma
            HbError = False
            GoTo PokeBasla
        End If

        If QueryWait = 1 Then Call ReadValue()
        If QueryWait = 2 Then                                               'değer yazma isteği
            YazVar(YazSıra) = False                                         'Yazılacak adet varmı
            YazRowNo(YazSıra) = -1
            If YazVar(YazSıra + 1) = True Then
                YazSıra = YazSıra + 1 '1 artır yazma sıranı
            Else
                YazSıra = 0                                                 'Yeniden sıfırla
            End If
            If YazSıra >= YazVar.Length Then YazSıra = 0
        End If
PokeBasla:
        If YazVar(YazSıra) = False Then
            SendTcpString = DataGridView2.Rows(RowNo_).Cells(8).Value 'Sorgulanacak değeri SendTcpStringe yaz
            QueryWait = 1
        Else
            Call YazValue()         'Yazılacak değer varsa
            QueryWait = 2
        End If

        TimeOut.Enabled = True
        TcpRcv2 = New TcpRcv(AddressOf TcpRead)                              'multi thread kullanıyor.
        TcpRcv2.BeginInvoke(AddressOf TcpAlBitti, Nothing)                   'multi thread kullanıyor. Readdakinin bitmesini bekle

        If QueryWait = 2 And PollTime_ >= 5000 Then
            PokeTcp.Interval = 1000
        Else
            PokeTcp.Interval = PollTime_
        End If
    End Sub
End Class
