' Stand-in for an Omron PLC, which is a device that is not here. It holds the memory areas that
' the HostLink control addresses and answers, from that memory, Host Link frames on a serial line
' (PlcStandIn serial <pty path>) or FINS memory area read and write commands over UDP
' (PlcStandIn fins <udp port>). Lines on standard input show or change its memory:
'   set <area> <address> <hex word> [<hex word> ...]   get <area> <address>   corrupt (next FCS)
' It ends when its standard input closes. stubs/plc.sh starts it.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program

    ' Words of each area, named by the Host Link area letters: R (IR/SR), L (LR), H (HR),
    ' J (AR), D (DM), W (WR).
    Private ReadOnly Memory As New Dictionary(Of Char, UShort())
    Private ReadOnly FinsAreas As New Dictionary(Of Byte, Char) From {
        {&HB0, "R"c}, {&HB1, "W"c}, {&HB2, "H"c}, {&HB3, "J"c}, {&H82, "D"c}}
    Private CorruptNext As Boolean

    Function Main(ByVal args() As String) As Integer
        For Each area As Char In "RLHJDW"
            Memory(area) = New UShort(9999) {}
        Next
        Dim link As Thread
        If args(0) = "serial" Then
            link = New Thread(Sub() Serial(args(1)))
        Else
            Dim udp As New UdpClient(CInt(args(1)))
            link = New Thread(Sub() Fins(udp))
        End If
        link.IsBackground = True
        link.Start()
        Console.WriteLine("ready")
        Dim line As String = Console.ReadLine()
        Do While line IsNot Nothing
            Console.WriteLine(Command(line.Split(" "c)))
            line = Console.ReadLine()
        Loop
        Return 0
    End Function

    Private Function Command(ByVal words() As String) As String
        SyncLock Memory
            Select Case words(0)
                Case "set"
                    For i As Integer = 3 To words.Length - 1
                        Memory(words(1)(0))(CInt(words(2)) + i - 3) = Convert.ToUInt16(words(i), 16)
                    Next
                Case "get"
                    Return Memory(words(1)(0))(CInt(words(2))).ToString("X4")
                Case "corrupt"
                    CorruptNext = True
            End Select
        End SyncLock
        Return "ok"
    End Function

    Private Sub Serial(ByVal path As String)
        Using port As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), answer As New FileStream(path, FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
            Dim frame As New StringBuilder
            Do
                Dim b As Integer = port.ReadByte()
                If b < 0 Then Exit Do
                If b = AscW("@"c) Then frame.Clear()
                frame.Append(ChrW(b))
                If b = 13 Then
                    Dim reply() As Byte = Encoding.ASCII.GetBytes(HostLinkReply(frame.ToString()))
                    answer.Write(reply, 0, reply.Length)
                    answer.Flush()
                    frame.Clear()
                End If
            Loop
        End Using
    End Sub

    ' A frame is "@", unit (2), command (2), text, FCS (2), "*", CR. A read (R + area letter)
    ' carries address and word count, a write (W + area letter) the address and the words. The
    ' answer repeats unit and command, then the end code: 00 done, 13 FCS error, 14 format error.
    Friend Function HostLinkReply(ByVal frame As String) As String
        If frame.Length < 10 OrElse Not frame.EndsWith("*" & vbCr) Then Return HostLinkFrame("@00??14")
        Dim head As String = frame.Substring(0, 5)
        Dim body As String = frame.Substring(0, frame.Length - 4)
        If Fcs(body) <> frame.Substring(frame.Length - 4, 2) Then Return HostLinkFrame(head & "13")
        Try
            Dim words() As UShort = Memory(frame(4))
            Dim address As Integer = CInt(body.Substring(5, 4))
            SyncLock Memory
                If frame(3) = "R"c Then
                    Dim data As New StringBuilder
                    For i As Integer = 0 To CInt(body.Substring(9, 4)) - 1
                        data.Append(words(address + i).ToString("X4"))
                    Next
                    Return HostLinkFrame(head & "00" & data.ToString())
                ElseIf frame(3) = "W"c AndAlso (body.Length - 9) Mod 4 = 0 Then
                    For i As Integer = 9 To body.Length - 4 Step 4
                        words(address + (i - 9) \ 4) = Convert.ToUInt16(body.Substring(i, 4), 16)
                    Next
                    Return HostLinkFrame(head & "00")
                End If
            End SyncLock
        Catch ex As Exception
        End Try
        Return HostLinkFrame(head & "14")
    End Function

    Private Function HostLinkFrame(ByVal text As String) As String
        Dim check As String = Fcs(text)
        If CorruptNext Then
            CorruptNext = False
            check = If(check = "00", "FF", "00")
        End If
        Return text & check & "*" & vbCr
    End Function

    ' Frame check sequence: the XOR of every character, as two hex digits.
    Private Function Fcs(ByVal text As String) As String
        Dim x As Integer
        For Each c As Char In text
            x = x Xor AscW(c)
        Next
        Return x.ToString("X2")
    End Function

    Private Sub Fins(ByVal udp As UdpClient)
        Do
            Dim remote As IPEndPoint = Nothing
            Dim reply() As Byte = FinsReply(udp.Receive(remote))
            If reply IsNot Nothing Then udp.Send(reply, reply.Length, remote)
        Loop
    End Sub

    ' FINS command: a 10-byte header (ICF, RSV, GCT, destination net/node/unit, source
    ' net/node/unit, SID), the command code (01 01 memory area read, 01 02 write), the area code,
    ' a 3-byte address (word, bit), a 2-byte count, then for a write the words, all big-endian.
    ' The answer swaps destination and source, keeps SID and command, adds an end code
    ' (00 00 done, 11 01 no such area, 04 01 command not supported) and the words read.
    Friend Function FinsReply(ByVal request() As Byte) As Byte()
        If request.Length < 18 Then Return Nothing
        Dim reply As New List(Of Byte) From {
            &HC0, 0, request(2), request(6), request(7), request(8), request(3), request(4), request(5), request(9), request(10), request(11)}
        Dim address As Integer = request(13) * 256 + request(14)
        Dim count As Integer = request(16) * 256 + request(17)
        Dim area As Char
        If request(10) <> 1 OrElse (request(11) <> 1 AndAlso request(11) <> 2) Then
            reply.AddRange({4, 1})
        ElseIf Not FinsAreas.TryGetValue(request(12), area) OrElse address + count > 10000 OrElse (request(11) = 2 AndAlso request.Length < 18 + count * 2) Then
            reply.AddRange({&H11, 1})
        Else
            reply.AddRange({0, 0})
            SyncLock Memory
                For i As Integer = 0 To count - 1
                    If request(11) = 1 Then
                        reply.Add(CByte(Memory(area)(address + i) >> 8))
                        reply.Add(CByte(Memory(area)(address + i) And &HFF))
                    Else
                        Memory(area)(address + i) = CUShort(request(18 + i * 2) * 256 + request(19 + i * 2))
                    End If
                Next
            End SyncLock
        End If
        Return reply.ToArray()
    End Function

End Module
