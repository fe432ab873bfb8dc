''' <summary>
''' End to end against the stand-in PLC: one project of two groups and tags of all ten value
''' types, read and written over Host Link (serial) and FINS (UDP).
''' </summary>
Public Class LinkTests
    Inherits UiTest

    Private Shared ReadOnly Tags As String() = {
        "DM 100¶Tag_1¶Usigned int16", "DM 101¶Tag_2¶Signed int16", "DM 102¶Tag_3¶Bcd", "DM 103¶Tag_4¶Date",
        "DMD 104¶Tag_5¶Usigned int32", "DMD 106¶Tag_6¶Signed int32", "DMD 108¶Tag_7¶Long Bcd",
        "DMD 110¶Tag_8¶Floatpoint", "DMD 112¶Tag_9¶Time Of Day",
        "IR 10.00¶Tag_10¶Boolean", "IR 10.05¶Tag_11¶Boolean", "HR 5¶Tag_12¶Usigned int16"}

    Private Shared ReadOnly DateText As String = New DateTime(1990, 1, 1).AddDays(8192).ToShortDateString()

    Friend Shared Function Project(ByVal network As String) As String
        Dim lines As New List(Of String) From {"D¶1¶1¶1¶1¶1¶1¶", "A¶" & network, "B¶Station 1'0,2", "C¶Group 1'Cycle 1", "C¶Group 2'Cycle 2"}
        For i As Integer = 0 To Tags.Length - 1
            lines.Add("Tag¶Station 1'0,2¶" & If(i < 9, "Group 1¶Cycle 1¶", "Group 2¶Cycle 2¶") & Tags(i) & "¶0¶")
        Next
        Return ProjectFile(lines.ToArray())
    End Function

    ' A pty keeps 8 data bits and no parity; Mono opens it again only with those settings.
    Friend Shared Function SerialNetwork(ByVal plc As Plc) As String
        Return "Host Link'" & plc.Info(1) & ",9600,None,2,8,None,100,500"
    End Function

    Friend Shared Sub FillMemory(ByVal plc As Plc)
        plc.Send("set D 100 FFFE FFFE 1234 2000 5678 1234 FFFF FFFF 5678 1234 0000 3FC0 2C95 02B3")
        plc.Send("set R 10 0001")
        plc.Send("set H 5 002A")
    End Sub

    Friend Shared Function Connected(ByVal c As HostLink_, ByVal values As Dictionary(Of UInteger, String)) As Boolean
        AddHandler c.ReadValue_, Sub(sender, id, value) values(id) = value
        c.Connect_ = True
        Return WaitFor(Function() values.Count = Tags.Length)
    End Function

    Private Shared Sub ReadsAndWrites(ByVal network As String, ByVal plc As Plc)
        FillMemory(plc)
        Using c As HostLink_ = Hosted()
            c.LoadSettings_ = Project(network)
            Dim values As New Dictionary(Of UInteger, String)
            Dim states As New List(Of Boolean)
            AddHandler c.Connected_, Sub(sender, status) states.Add(status)
            Dim timeouts As Integer
            AddHandler c.TimeOut_, Sub(sender, station) timeouts += 1
            Assert.True(Connected(c, values))
            Assert.Equal({"65534", "-2", "1234", DateText, "305419896", "-1", "12345678", "1.5", "12:34:56.789", "True", "False", "42"},
                         Enumerable.Range(0, Tags.Length).Select(Function(i) values(CUInt(i))))
            Assert.True(c.Connection_)
            Assert.Equal({True}, states)

            ' a change in the PLC's memory is read on the next poll
            plc.Send("set H 5 0007")
            Assert.True(WaitFor(Function() values(11) = "7"))

            ' a group switched off by name is not read, the other group still is
            c.GroupEnable_("Group 2") = False
            Assert.False(c.GroupEnable_("Group 2"))
            plc.Send("set H 5 0003")
            plc.Send("set D 100 0001")
            Assert.True(WaitFor(Function() values(0) = "1"))
            WaitFor(Function() False, 0.5)
            Assert.Equal("7", values(11))
            c.GroupEnable_("Group 2") = True
            Assert.True(WaitFor(Function() values(11) = "3"))

            ' writes of each width reach the PLC's memory and are read back
            c.Value_(1) = "-300"
            c.Value_(4) = "4000000000"
            c.Value_(7) = "-2.25"
            c.Value_(10) = "1"
            Assert.True(WaitFor(Function() values(1) = "-300" AndAlso values(4) = "4000000000" AndAlso values(7) = "-2.25" AndAlso values(10) = "True"))
            Assert.Equal("FED4", plc.Send("get D 101"))
            Assert.Equal("2800", plc.Send("get D 104"))
            Assert.Equal("EE6B", plc.Send("get D 105"))
            Assert.Equal("0021", plc.Send("get R 10"))

            ' the control's own Write Value column queues a checked value the same way
            c.DataGridView1.CurrentCell = c.DataGridView1.Rows(11).Cells(4)
            c.DataGridView1.Rows(11).Cells(4).Value = "99"
            CallPrivate(c, "DataGridView1_CellEndEdit", c.DataGridView1, New DataGridViewCellEventArgs(4, 11))
            Assert.True(WaitFor(Function() values(11) = "99"))
            Assert.Equal("0063", plc.Send("get H 5"))
            c.DataGridView1.Rows(11).Cells(4).Value = "x"
            CallPrivate(c, "DataGridView1_CellEndEdit", c.DataGridView1, New DataGridViewCellEventArgs(4, 11))
            Assert.Equal("Wrong Value!", c.DataGridView1.Rows(11).Cells(4).ErrorText)

            ' while the PLC answers, no timeout is reported, and a station marked by an earlier
            ' failure is cleared on the control's own thread (as .NET checks under a debugger)
            Control.CheckForIllegalCrossThreadCalls = True
            c.TreeView1.Nodes(0).Nodes(0).BackColor = Drawing.Color.Salmon
            WaitFor(Function() False, 1.2)
            Control.CheckForIllegalCrossThreadCalls = False
            Assert.Equal(0, timeouts)
            Assert.Equal(Drawing.Color.White, c.TreeView1.Nodes(0).Nodes(0).BackColor)

            c.Connect_ = False
            Assert.Equal({True, False}, states)
        End Using
    End Sub

    <Fact>
    Public Sub HostLinkSerialReadsAndWritesEveryType()
        Using plc As New Plc("serial")
            ReadsAndWrites(SerialNetwork(plc), plc)
        End Using
    End Sub

    <Fact>
    Public Sub LinkErrorsAreReportedRetriedAndReconnected()
        Dim plc As New Plc("serial")
        FillMemory(plc)
        Using c As New HostLink_()
            c.LoadSettings_ = Project(SerialNetwork(plc))
            Dim values As New Dictionary(Of UInteger, String)
            Assert.True(Connected(c, values))

            ' a reply with a wrong FCS raises ReadErr_, and the query is sent again
            Dim readErrors As New List(Of UInteger)
            AddHandler c.ReadErr_, Sub(sender, id) readErrors.Add(id)
            plc.Send("corrupt")
            Assert.True(WaitFor(Function() readErrors.Count > 0))
            plc.Send("set H 5 0009")
            Assert.True(WaitFor(Function() values(11) = "9"))

            ' after a drop, AutoStart_ connects again
            Dim states As New List(Of Boolean)
            AddHandler c.Connected_, Sub(sender, status) states.Add(status)
            c.AutoStart_ = True
            c.Connect_ = False
            Assert.True(WaitFor(Function() states.Count = 2))
            Assert.Equal({False, True}, states)
            c.AutoStart_ = False

            ' a PLC that no longer answers: TimeOut_ names the station, the station is marked
            Dim timeouts As New List(Of String)
            AddHandler c.TimeOut_, Sub(sender, station) timeouts.Add(station)
            plc.Dispose()
            Assert.True(WaitFor(Function() timeouts.Count >= 3))
            Assert.Equal("Station 1", timeouts(0))
            Assert.Equal("Station 1", c.PlcErrorList_()(0))
            c.Connect_ = False
        End Using
    End Sub

    <Fact>
    Public Sub APlcSilentOnAnOpenLineTimesOut()
        ' nothing answers on the PLC's end of the pair; socat closes the line after 3 s without traffic
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim line As Process = Process.Start("socat", "-T 3 pty,raw,echo=0,link=" & dir & "/plc pty,raw,echo=0,link=" & dir & "/port")
        Assert.True(WaitFor(Function() File.Exists(dir & "/port")))
        Using c As New HostLink_()
            c.LoadSettings_ = Project("Host Link'" & dir & "/port,9600,None,2,8,None,100,500")
            Dim timeouts As Integer
            AddHandler c.TimeOut_, Sub(sender, station) timeouts += 1
            c.Connect_ = True
            Assert.True(WaitFor(Function() timeouts > 0))
            Assert.False(line.HasExited)
            c.Connect_ = False
        End Using
        line.Kill()
        line.WaitForExit()
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub FinsReadsAndWritesEveryType()
        Using plc As New Plc("fins")
            ReadsAndWrites("Fins '" & plc.Info(1) & "," & plc.Info(3) & ",0,0,0,0,100,500,1", plc)
        End Using
    End Sub

End Class
