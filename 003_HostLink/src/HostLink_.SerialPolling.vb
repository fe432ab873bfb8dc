Imports System.ComponentModel
Imports System.Net.Sockets
Partial Public Class HostLink_
    Inherits System.Windows.Forms.UserControl

    Private Sub NetPropertDoldur()
        On Error Resume Next
        Dim portlar As String()
        ' The node text is the protocol name, a quote, then comma fields. The network layout needs
        ' 9 fields, with the PC node address after the poll and timeout values. Missing fields are
        ' skipped by On Error Resume Next and keep their old values.
        portlar = Split(TreeView1.Nodes(0).Text, "'")
        Dim ports As String() = Split(portlar(1), ",")

        If portlar(0) = "Host Link" Then

            fins = False
            PcPort = ports(0) 'Windows port name
            PcBaudrate = ports(1) 'Windows baudrate
            PcParity = ports(2) 'Windows parity
            PcStopBit = ports(3) 'Windows stopbit
            PcDataBit = ports(4) 'Windows databit
            PcFlowCon = ports(5) 'Windows FlowControl
            TreeView1.Nodes(0).BackColor = Color.White
        Else

            fins = True
            IpAdr = ports(0)
            UdpPort = ports(1)
            PlcNetAdr = ports(2)
            PlcNodeAdr = ports(3)
            PlcUnitAdr = ports(4)
            PcNetAdr = ports(5)
            PcNodeAdr = ports(8)

        End If
        PollTime = ports(6) 'Read Timer
        TimeOutTime = ports(7) 'Timeout Limit
        TimeOut.Interval = TimeOutTime

    End Sub

    Private Sub SenkronYap()
        ReDim Senkron(DataGridView2.RowCount)
        SenkronBlok = True
        Dim arka As Integer = 1
        ' With AllowUserToAddRows on, the last grid row is the empty new-row placeholder, so it is
        ' left out.
        If DataGridView1.AllowUserToAddRows = True Then arka = 2
        Dim tagadr As New ArrayList
        For i As Integer = 0 To DataGridView1.RowCount - arka
            tagadr.Add(DataGridView1.Rows(i).Cells(1).Value)
        Next

        ' Senkron(i) is the DataGridView1 row whose column 1 equals column 4 of DataGridView2 row
        ' i, or -1 when there is no match.
        For i As Integer = 0 To DataGridView2.RowCount - 1
            Senkron(i) = tagadr.IndexOf(DataGridView2.Rows(i).Cells(4).Value)
        Next
        SenkronBlok = False
    End Sub

    Private Sub DisConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisConnect.Click
        ConOff()
    End Sub

    Private Sub SerialPort1_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        TimeOutSyc = False
    End Sub

    Private Sub Poke_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Poke.Tick
        On Error Resume Next
        ' PollSyc_ grows by 10 per tick and is compared with PollTime. The clamp keeps it bounded
        ' while polling is held off.
        If PollSyc_ > 10100 Then PollSyc_ = 10100 'Timer overflow prevualent
        If TimeOutCnt <> -1 Then
            QueryCnt = QueryCnt + 1
            ' After 60000 ticks with TimeOutCnt not -1, the link is closed.
            If QueryCnt > 60000 Then 'Bağlantı koptuğu anlaşılırsa bağlantı sonlandırılır
                ConOff()
                Exit Sub
            End If
        End If
        PollSyc_ = PollSyc_ + 10 'Read interval timer start
        If PollSyc_ < PollTime Then Exit Sub 'Finish automatic query loop wait read timer
        If QueryWait > 0 Then GoTo YazIslem 'Wait time done go to read process
        ' Reading process
        RcvStr = RcvStr & SerialPort1.ReadExisting() 'Gelen veri alınıyor
        If RcvStr.Length > BytCntOnc_ Then TimeOutSyc = False 'new bytes, as SerialPort1_DataReceived would (Mono never raises it)
        ' If no new byte arrived since the previous tick and more than 4 characters are buffered,
        ' the reply is treated as stalled and counted as a read error.
        If BytCntOnc_ = RcvStr.Length And RcvStr.Length > 4 Then 'Bağlantı kopmuşsa

            RaiseEvent ReadErr_(Me, RowNo_)

            Hata()
            Exit Sub
        End If
        BytCntOnc_ = RcvStr.Length 'Bir önceki gelen byte sayısı
        'Beklenen byte sayısına ulaşılınca
        ' A read reply is complete once it holds Cells(9) * 2 + 11 characters. With Cells(9) = 2,
        ' that is 15 characters. Until then the tick exits and waits for more data.
        If DataGridView2.Rows(RowNo_).Cells(9).Value * 2 + 11 <= RcvStr.Length Then
            ' The checksum is the two characters just before the last two of the reply, checked
            ' against everything before them. For a 15-character reply, characters 12-13 are
            ' checked against characters 1-11.
            If Mid(RcvStr, RcvStr.Length - 3, 2) = Checksum(Mid(RcvStr, 1, RcvStr.Length - 4)) Then 'Checksum hesaplanıp kontrol ediliyor
                Dim sayac As Integer
                For sayac = 0 To TreeView1.Nodes(0).Nodes.Count - 1 'Veri gelince Treeview üzerindeki renk resetleniyor
                    If TreeView1.Nodes(0).Nodes(sayac).Text = DataGridView2.Rows(RowNo_).Cells(0).Value Then
                        If TreeView1.Nodes(0).Nodes(sayac).BackColor = Color.Salmon Then TreeView1.Nodes(0).Nodes(sayac).BackColor = Color.White
                    End If
                Next

                ' The first valid reply only sets the flag. Values are decoded from the next reply
                ' on.
                If first Then 'Veri gelmiş ise adresleri çöz
                    ReadValue()
                Else
                    first = True
                End If
                FailRepeat = 0 'Hata tekrar kontrol değeri sıfırlanıyor
                If GoodCount.Text < 200000 Then GoodCount.Text = Val(GoodCount.Text) + 1 Else ClearCounter()
                RcvStr = "" 'Gelen veri temizleniyor
                BytCntOnc_ = 0
                ' QueryWait 0 means a read query was sent, 1 means its reply was checked, and 2
                ' means a write was sent and is waiting for its answer.
                QueryWait = 1 'Gönderilen paket veri ile doğrulandığı sonrakine geçmesi için
                If PollTime < PollSyc_ Then PollSyc_ = 0 : Exit Sub 'Automatic query loop making
                GoTo YazIslem 'yazma işlemlerine geçiliyor
            Else 'hata var ise

                RaiseEvent ReadErr_(Me, RowNo_)

                Hata()
                Exit Sub
            End If
        Else
            Exit Sub
        End If

YazIslem: 'yazılacak işlemlerin kontrolü yapılıyor
        If QueryWait = 2 Then 'Yazma işleminde okuma işlemediğini hatırlatır
            RcvStr = RcvStr & SerialPort1.ReadExisting() 'Gelen veri alınıyor
            If RcvStr.Length > BytCntOnc_ Then TimeOutSyc = False 'new bytes, as SerialPort1_DataReceived would (Mono never raises it)
            If BytCntOnc_ = RcvStr.Length And RcvStr.Length > 4 Then
                SendHata()
            End If
            BytCntOnc_ = RcvStr.Length 'Bir önceki gelen byte sayısı
            ' A write answer carries no data, so 11 characters are enough to check it.
            If 11 <= RcvStr.Length Then 'Yeterli byte geliyor ise
                If Mid(RcvStr, RcvStr.Length - 3, 2) = Checksum(Mid(RcvStr, 1, RcvStr.Length - 4)) Then 'Checksum hesaplayıp kontrol ediyor
                    If GoodCount.Text < 200000 Then GoodCount.Text = Val(GoodCount.Text) + 1 Else ClearCounter()
                    YazVar(YazSıra) = False 'Yazıla işlemi bittiğinden sıradan çıkıyor
                    YazRowNo(YazSıra) = -1
                    ' The write queue is served from slot 0 upward. It moves on only while the
                    ' next slot is flagged, and otherwise returns to slot 0.
                    If YazVar(YazSıra + 1) = True Then 'Yeni yazma var ise buna geçiliyor
                        YazSıra = YazSıra + 1
                    Else 'Yeni işlem yok ise sıra resetlenişyor ve okumaya geçiliyor
                        YazSıra = 0
                    End If
                    If YazSıra >= YazVar.Length Then YazSıra = 0
                    QueryWait = 1 'Okumaya geçilmesi için
                    RcvStr = "" 'Gelen veri temizleniyor
                    BytCntOnc_ = 0
                    If PollTime < PollSyc_ Then Exit Sub Else PollSyc_ = 0 'Automatic query loop making
                    GoTo YazIslem
                Else
                    GoTo Hata 'Hata var ise hata prosedürüne gidiliyor
                End If
            Else
                Exit Sub
            End If
        Else 'İlk yazma işlemine startı yapılıyor
            ' Reads are sent only when the current write slot is empty, so pending writes go
            ' before the next poll.
            If YazVar(YazSıra) = False Then 'Yazılacak işlem kalmamış ise okuma moduna geçiliyor
                SerialPort1.Write(DataGridView2.Rows(RowNo_).Cells(8).Value) 'Sorgu gönderiliyor
                RcvStr = "" 'Gelen veri temizleniyor
                QueryWait = 0 'Gönderilen paket veri ile doğrulandığı için yazılacak paketlerin gönderilmesine izin veriliyor
                PollSyc_ = 0
            Else 'Yazma işlemi yapılacaksa işlem yazma rutinine giderek yazma işlemini paket haline getirip yaması yapılıyor ve yazma bsayacına giriliyor
                YazValue() 'Yazma işlem rutinine gider
                QueryWait = 2 'Yazma ıslemi yapıldığını belirtir
                RcvStr = "" 'Gelen veri temizleniyor
                BytCntOnc_ = 0
                PollSyc_ = 0
            End If
        End If
        Exit Sub
Hata: SendHata()
    End Sub

    Private Sub YazValue() 'Değişken aktif yazma sırasındaki taga yazılıyor
        On Error Resume Next
        Dim Byt() As Byte
        Dim query, address As String

        Dim adr As Integer = IlkSatır(YazRowNo(YazSıra))

        address = adr
        ' Pads the address to 4 digits, for example 12 becomes "0012".
        If address.Length < 4 Then 'Paket boyu
            Do
                address = "0" & address
            Loop Until address.Length = 4
        End If
        SendQuery = "@" & Me.Query(0) & Me.Query(1) & "W" & Me.Query(3) & address

        Byt = New Byte() {0, 0, 0, 0}

        ' Single-word types jump to TekWord and send one word. 32-bit types fall through to
        ' the two-word path.
        If DataGridView2.Rows(YazRowNo(YazSıra)).Cells(5).Value = "Boolean" Then
        ElseIf DataGridView2.Rows(YazRowNo(YazSıra)).Cells(5).Value = "Usigned int16" Then
            Dim widuint As UInt16 = DataGridView2.Rows(YazRowNo(YazSıra)).Cells(7).Value
            Byt = BitConverter.GetBytes(widuint)
            GoTo TekWord

        ElseIf DataGridView2.Rows(YazRowNo(YazSıra)).Cells(5).Value = "Signed int16" Then
            Dim windword As Int16 = DataGridView2.Rows(YazRowNo(YazSıra)).Cells(7).Value
            Byt = BitConverter.GetBytes(windword)
            GoTo TekWord

        ElseIf DataGridView2.Rows(YazRowNo(YazSıra)).Cells(5).Value = "Bcd" Then 'BCD
            ' The decimal digits are read as hex digits, so 25 becomes &H25.
            Dim windword As Int16 = Val("&H" & DataGridView2.Rows(YazRowNo(YazSıra)).Cells(7).Value)
            Byt = BitConverter.GetBytes(windword)
            GoTo TekWord

        ElseIf DataGridView2.Rows(YazRowNo(YazSıra)).Cells(5).Value = "Usigned int32" Then
            Dim widuint As UInt32 = DataGridView2.Rows(YazRowNo(YazSıra)).Cells(7).Value
            Byt = BitConverter.GetBytes(widuint)

        ElseIf DataGridView2.Rows(YazRowNo(YazSıra)).Cells(5).Value = "Signed int32" Then 'Long
            Dim widint As Int32 = DataGridView2.Rows(YazRowNo(YazSıra)).Cells(7).Value
            Byt = BitConverter.GetBytes(widint)

        ElseIf DataGridView2.Rows(YazRowNo(YazSıra)).Cells(5).Value = "Floatpoint" Then 'Single
            Dim widsingle As Single = DataGridView2.Rows(YazRowNo(YazSıra)).Cells(7).Value
            Byt = BitConverter.GetBytes(widsingle)

        ElseIf DataGridView2.Rows(YazRowNo(YazSıra)).Cells(5).Value = "Time Of Day" Then 'TOD
            Dim halfstring As String() = Split(DataGridView2.Rows(YazRowNo(YazSıra)).Cells(7).Value, AyracTime)
            ' Time of day is encoded as hours*3600000 + minutes*60000 + seconds*1000 + the part
            ' after the dot, added as written. For example, 01, 02 and 03.4 give 3723004, since
            ' ".4" adds 4.
            Dim todword As UInt32 = halfstring(0) * 3600000
            todword = todword + halfstring(1) * 60000
            Dim second As String() = Split(halfstring(2), ".")
            todword = todword + second(0) * 1000
            todword = todword + second(1)
            Byt = BitConverter.GetBytes(todword)

        ElseIf DataGridView2.Rows(YazRowNo(YazSıra)).Cells(5).Value = "Date" Then ' Date Dahili Tag word 3 
            Dim baslangıc As New DateTime(1990, 1, 1)
            Dim seçilidate As DateTime = DataGridView2.Rows(YazRowNo(YazSıra)).Cells(7).Value
            Dim aradate As TimeSpan = seçilidate - baslangıc
            ' The date is sent as a whole number of days since the base DateTime above.
            Dim datedownload As UInt16 = aradate.TotalDays
            Byt = BitConverter.GetBytes(datedownload)
            GoTo TekWord

        ElseIf DataGridView2.Rows(YazRowNo(YazSıra)).Cells(5).Value = "Long Bcd" Then 'Bcd
            ' As with Bcd, decimal digits are taken as hex: 12345678 becomes &H12345678. Values up
            ' to 9999 have their upper word cleared.
            Dim longword As Int32 = Val("&H" & DataGridView2.Rows(YazRowNo(YazSıra)).Cells(7).Value)
            Byt = BitConverter.GetBytes(longword)
            If DataGridView2.Rows(YazRowNo(YazSıra)).Cells(7).Value <= 9999 Then
                Byt(2) = 0
                Byt(3) = 0
            End If

        Else

            ' An unknown type is removed from the queue without anything being sent.
            YazVar(YazSıra) = False
            YazRowNo(YazSıra) = -1
            Exit Sub
        End If


        Dim i As Integer = -1
        If DataGridView2.Rows(YazRowNo(YazSıra)).Cells(5).Value = "Boolean" Then 'Bit için
            i = Array.IndexOf(bit_word_list, DataGridView2.Rows(YazRowNo(YazSıra)).Cells(3).Value) 'görülen adres kayıldataların hangi satırda olduğunun arraye kayıt
            If i >= 0 Then
                ' Bit writes are read-modify-write on the cached word value from bit_word_list /
                ' bit_word_val. Only the addressed bit changes.
                Dim rakam As UInt16 = bit_word_val(i)
                Dim arr() As Byte = BitConverter.GetBytes(rakam) ' word value byte arraye çevrildi
                Dim bitler As New Collections.BitArray(arr) 'byte arrayyi bitarraye çevirildi
                Dim strbit As String()
                strbit = Split(DataGridView2.Rows(YazRowNo(YazSıra)).Cells(3).Value, ".") 'görülen adresin word isminin 2 yare bölüp adım ve bitini ayırıyor
                If DataGridView2.Rows(YazRowNo(YazSıra)).Cells(7).Value = False Then 'yapılacak değişiklik false ise
                    bitler(CInt(strbit(1))) = False 'değişklik false isee bit false yapılır
                Else
                    bitler(CInt(strbit(1))) = True 'değişklik true ise bit true yapılır
                End If

                Dim yeniWord As UInt16
                Dim hesapla As Integer

                yeniWord = 0 'yeni strbit tekrardan hesaplandı
                For hesapla = 0 To 15 ' plc nun bit değiştirir binden yapılan arraydeki bitler 0 dan 15 yapılan valuye değişir
                    ' Rebuilds the word from its bits. With bits 0 and 3 set, this gives 1 + 8 =
                    ' 9.
                    yeniWord = yeniWord + Convert.ToByte(bitler(hesapla)).ToString * ((2 ^ hesapla))
                Next
                Byt = BitConverter.GetBytes(yeniWord) ' strbit olan değer byte arraye dönüştürüldü
                ' Updates the cached value for all 16 bit entries of the same word, addressed
                ' ".00" to ".15".
                For d As Integer = 0 To 15 ' listadaki bit değerlerini değiştirir
                    If d < 10 Then
                        i = Array.IndexOf(bit_word_list, strbit(0) & ".0" & d)
                    Else
                        i = Array.IndexOf(bit_word_list, strbit(0) & "." & d)
                    End If

                    If i >= 0 Then bit_word_val(i) = yeniWord
                Next
            Else
                ' A bit address that is not in the cache ends the connection.
                SendHata()
                ConOff()
                Exit Sub
            End If
TekWord:
            query = hex_tamamla(Hex(Byt(1)), Hex(Byt(0))) 'Gelen değer 2 haneli değil ise başına 0 ekleyerek ulamasını sağlayarak döndürüyor
            SendQuery = SendQuery & query
            ' Only the serial frame gets the checksum, "*" and CR. The network path hands the bare
            ' string to SendTcpString.
            If fins = False Then
                SendQuery = SendQuery & Checksum(SendQuery) & "*" & vbCr
            End If
        Else 'Işlemler Long için

            ' Each word is sent high byte then low byte, low word first. On little-endian Windows,
            ' &H12345678 gives "5678" then "1234".
            query = hex_tamamla(Hex(Byt(1)), Hex(Byt(0))) 'Gelen değer 2 haneli değil ise başına 0 ekleyerek tamamlayarak döndürüyor
            SendQuery = SendQuery & query
            query = hex_tamamla(Hex(Byt(3)), Hex(Byt(2)))
            SendQuery = SendQuery & query
            If fins = False Then
                SendQuery = SendQuery & Checksum(SendQuery) & "*" & vbCr
            End If
        End If
        If fins = False Then
            SerialPort1.Write(SendQuery)
        Else
            SendTcpString = SendQuery ' Fins protokol için belirtilen değişkene yazılan değer atılıyor
        End If
    End Sub

    ''' <summary>
    ''' Pads each byte's hex text to two characters and joins them, so ("A", "5") becomes "0A05".
    ''' </summary>
    Public Function hex_tamamla(ByVal str1 As String, ByVal str2 As String) As Object 'Gelen byte değer kısımları toplanıp 4 rakamlı 1 değer haline getiriliyor
        Do Until str1.Length >= 2
            str1 = "0" & str1
        Loop
        Do Until str2.Length >= 2
            str2 = "0" & str2
        Loop
        Return str1 & str2
    End Function

    Private Sub SendHata(Optional ByVal timoutdan As Boolean = False)
        On Error Resume Next
        RaiseEvent SetErr_(Me, YazRowNo(YazSıra))

        ConFault = True
        ' The bad counter wraps to 0 past 2,000,000,000. The good counter is cleared at 200000.
        If BadCount.Text < 2000000000 Then BadCount.Text = Val(BadCount.Text) + 1 Else BadCount.Text = 0
        If timoutdan = True Then
            Dim sayac As Integer
            For sayac = 0 To TreeView1.Nodes(0).Nodes.Count - 1
                If TreeView1.Nodes(0).Nodes(sayac).Text = DataGridView2.Rows(RowNo_).Cells(0).Value Then TreeView1.Nodes(0).Nodes(sayac).BackColor = Color.Salmon
            Next
        Else
            ' Senkron is read only while SenkronYap is not rebuilding it. Rows with no matching
            ' tag (-1) are not colored.
            If SenkronBlok = False Then If Senkron(YazRowNo(YazSıra)) > -1 Then DataGridView1.Rows(Senkron(YazRowNo(YazSıra))).DefaultCellStyle.BackColor = Color.Salmon
        End If

        ' On serial, characters 6-7 of a reply longer than 7 are shown as the error code.
        If fins = False Then If RcvStr.Length > 7 Then Status_Toolstrip.Text = "Err. Code:" & Mid(RcvStr, 6, 2)
        Dim token As String() = Split(DataGridView2.Rows(YazRowNo(YazSıra)).Cells(0).Value, "'")
        Dim token0 As String() = Split(token(1), ",")
        ' When the retry limit is reached, the write is dropped from the queue and its row is
        ' flagged. Otherwise the same SendQuery is sent again and QueryWait stays 2.
        If token0(1) <= FailRepeat Then
            RaiseEvent ReadValue_(Me, YazRowNo(YazSıra), DataGridView2.Rows(YazRowNo(YazSıra)).Cells(6).Value)
            RowsErr(YazRowNo(YazSıra)) = True
            FailRepeat = 0
            YazVar(YazSıra) = False 'Yazıla işlemi bittiğinden sıradan çıkıyor
            YazRowNo(YazSıra) = -1
            If YazVar(YazSıra + 1) = True Then 'Yeni yazma var ise buna geçiliyor
                YazSıra = YazSıra + 1
            Else 'Yeni işlem yok ise sıra resetlenişyor ve okumaya geçiliyor
                YazSıra = 0
            End If
            If YazSıra >= YazVar.Length Then YazSıra = 0
            QueryWait = 1 'Okumaya geçilmesi için
            RcvStr = "" 'Gelen veri temizleniyor
            BytCntOnc_ = 0
            PollSyc_ = 0
        Else
            FailRepeat = FailRepeat + 1 'Hata tekrar kontrol değeri artırılıyor
            PollSyc_ = 0
            RcvStr = "" 'Gelen veri temizleniyor
            BytCntOnc_ = 0
            If fins = False Then
                SerialPort1.Write(SendQuery)
            Else
                SendTcpString = SendQuery ' Fins protokol için belirtilen değişkene yazılan değer atılıyor
            End If
            QueryWait = 2
        End If
    End Sub

    Private Sub Hata(Optional ByVal timoutdan As Boolean = False)
        On Error Resume Next
        ConFault = True
        If BadCount.Text < 2000000000 Then BadCount.Text = Val(BadCount.Text) + 1 Else BadCount.Text = 0
        If timoutdan = True Then
            Dim sayac As Integer
            For sayac = 0 To TreeView1.Nodes(0).Nodes.Count - 1
                If TreeView1.Nodes(0).Nodes(sayac).Text = DataGridView2.Rows(RowNo_).Cells(0).Value Then TreeView1.Nodes(0).Nodes(sayac).BackColor = Color.Salmon
            Next
        Else
            If SenkronBlok = False Then If Senkron(RowNo_) > -1 Then DataGridView1.Rows(Senkron(RowNo_)).DefaultCellStyle.BackColor = Color.Salmon
        End If

        If fins = False Then If RcvStr.Length > 7 Then Status_Toolstrip.Text = "Err. Code:" & Mid(RcvStr, 6, 2)
        Dim token As String() = Split(DataGridView2.Rows(RowNo_).Cells(0).Value, "'")
        Dim token0 As String() = Split(token(1), ",")
        ' The second comma field after the quote in Cells(0) is the retry limit. Once FailRepeat
        ' reaches it, the row is flagged in RowsErr and polling moves on.
        If token0(1) <= FailRepeat Then
            RowsErr(RowNo_) = True
            FailRepeat = 0
            ' Skips to the next row that has a read query in Cells(8). Rows with an empty query
            ' are never polled.
            For RowNo_ = RowNo_ + 1 To DataGridView2.RowCount - 1
                If DataGridView2.Rows(RowNo_).Cells(8).Value <> "" Then Exit For
            Next
            GroupCyc()
        Else
            FailRepeat = FailRepeat + 1 'Hata tekrar kontrol değeri artırılıyor
        End If
        PollSyc_ = 0
        RcvStr = "" 'Gelen veri temizleniyor
        BytCntOnc_ = 0
        If fins = False Then
            SerialPort1.Write(DataGridView2.Rows(RowNo_).Cells(8).Value)
        Else
            SendTcpString = DataGridView2.Rows(RowNo_).Cells(8).Value
        End If
        QueryWait = 0
    End Sub

    Private Sub TimeOut_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeOut.Tick 'Belirlenen sürede Sorgu cevabı gelmeyince hata prosedürüne git ve timout timerını durdur
        If fins = False Then
            ' On the serial line, the first tick after DataReceived only re-arms the flag. A
            ' timeout is raised only when a whole interval passes with no data. On the network
            ' path every tick counts as a timeout.
            If TimeOutSyc = False Then
                TimeOutSyc = True
                Exit Sub
            End If
        Else
            TcpNext = True
        End If
        Dim token As String() = Split(DataGridView2.Rows(RowNo_).Cells(0).Value, "'")
        ' QueryWait 2 means a write is waiting for its answer, so the failure goes to the write
        ' retry path. Any lower value goes to the read retry path.
        If QueryWait < 2 Then
            RaiseEvent TimeOut_(Me, token(0))
            Hata(True)
        Else
            SendHata(True)
        End If
    End Sub

    Private Sub ConOff()
        On Error Resume Next
        If fins = False Then If SerialPort1.IsOpen = True Then SerialPort1.Close()
        TimeOut.Enabled = False
        Poke.Enabled = False
        PokeTcp.Enabled = False
        DisConnect.Enabled = False
        Connect.Enabled = True
        ProgressBar1.Visible = False 'Connect butonu basılabilir hale getiriliyor
        NewButton.Enabled = True
        OpenButton.Enabled = True
        SaveButton.Enabled = True
        SaveAs.Enabled = True
        RaiseEvent Connected_(Me, False)
        Connection_ = False
        ' The tag grid can be edited only when SelectNode is 2. Otherwise it stays read-only after
        ' disconnecting.
        If SelectNode = 2 Then
            DataGridView1.Columns(0).ReadOnly = False
            DataGridView1.Columns(1).ReadOnly = False
            DataGridView1.Columns(2).ReadOnly = False
            DataGridView1.AllowUserToAddRows = True
            DataGridView1.AllowUserToDeleteRows = True
        Else
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = True
            DataGridView1.AllowUserToAddRows = False
            DataGridView1.AllowUserToDeleteRows = False
        End If

        ' With AutoStart_ set, the ReStart timer is armed again after every disconnect, including
        ' the 60000-tick one.
        If AutoStart_ Then ReStart.Enabled = True


    End Sub

End Class
