''' <summary>The rules the link rests on: read blocks, checksums, write and FINS frames, retries, the write queue.</summary>
Public Class LinkRuleTests
    Inherits UiTest

    ''' <summary>
    ''' Checks the link's inner rules directly on an unconnected HostLink_, reaching its private
    ''' members by reflection. Loaded reads a project, gives the word caches and per-row error flags
    ''' fresh arrays, and runs QueryYap, which writes each read block's frame into column 8 of
    ''' DataGridView2. The tests then check, in turn: those blocks, the checksum, the Host Link and
    ''' FINS write frames, the retries of Hata and SendHata, the write queue behind Value_, and the
    ''' time limit in Poke_Tick.
    ''' </summary>
    Private Shared Function Loaded(ByVal file As String) As HostLink_
        Dim c As New HostLink_()
        c.LoadSettings_ = file
        SetField(c, "bit_word_list", New String(20) {})
        SetField(c, "bit_word_val", New UShort(20) {})
        SetField(c, "RowsErr", New Boolean(c.DataGridView2.RowCount) {})
        CallPrivate(c, "QueryYap")
        Return c
    End Function

    ''' <summary>
    ''' A full Host Link frame is the command, its two-digit checksum, an asterisk and a carriage
    ''' return.
    ''' </summary>
    Private Shared Function Frame(ByVal c As HostLink_, ByVal command As String) As String
        Return command & c.Checksum(command) & "*" & vbCr
    End Function

    <Fact>
    Public Sub ReadQueriesAreSplitIntoBlocks()
        Dim lines As New List(Of String) From {"A¶Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500", "B¶Station 1'0,2", "C¶Group 1'Cycle 1", "C¶Group 2'Cycle 1", "B¶Station 2'1,2", "C¶Group 3'Cycle 1"}
        Dim tag As Func(Of String, String, String, String) = Function(station, group, address) "Tag¶" & station & "¶" & group & "¶Cycle 1¶" & address & "¶T" & lines.Count & "¶" &
            If(address.Contains("."), "Boolean", If(address.StartsWith("DMD"), "Usigned int32", "Usigned int16")) & "¶0¶"
        ' Seventeen two-word DMD tags from 0 to 32: the first block stops at 30 words (rows 0 to
        ' 14, DMD 0 to 28), and DMD 30 and 32 form a 4-word block.
        For address As Integer = 0 To 32 Step 2
            lines.Add(tag("Station 1'0,2", "Group 1", "DMD " & address))
        Next
        ' DM 102 is left out, so DM 103 starts its own one-word block after the two-word block of
        ' DM 100 and 101.
        For Each address As String In {"DM 100", "DM 101", "DM 103"}
            lines.Add(tag("Station 1'0,2", "Group 1", address))
        Next
        ' A new group and then a new station each start a block even though the addresses run on;
        ' DM 105 is read with unit 01.
        lines.Add(tag("Station 1'0,2", "Group 2", "DM 104"))
        ' The three bits lie in IR words 10 and 11, so a single two-word RR read covers them.
        For Each address As String In {"DM 105", "IR 10.00", "IR 10.05", "IR 11.03"}
            lines.Add(tag("Station 2'1,2", "Group 3", address))
        Next
        Dim c As HostLink_ = Loaded(ProjectFile(lines.ToArray()))
        Dim expected As New Dictionary(Of Integer, String) From {
            {0, "@00RD00000030"}, {15, "@00RD00300004"}, {17, "@00RD01000002"}, {19, "@00RD01030001"},
            {20, "@00RD01040001"}, {21, "@01RD01050001"}, {22, "@01RR00100002"}}
        For row As Integer = 0 To c.DataGridView2.RowCount - 1
            ' Only the first row of each block carries a frame; every other row has an empty cell
            ' 8.
            Assert.Equal(If(expected.ContainsKey(row), Frame(c, expected(row)), ""), c.DataGridView2.Rows(row).Cells(8).Value)
        Next
        ' Column 9 holds twice the block's word count: 30 words give 60.
        Assert.Equal({60, 8, 4, 2, 2, 2, 4}, expected.Keys.Select(Function(row) CInt(c.DataGridView2.Rows(row).Cells(9).Value)))
    End Sub

    <Fact>
    Public Sub ChecksumIsTheXorOfTheFrameInTwoHexDigits()
        Dim c As New HostLink_()
        ' The checksum XORs the characters: @ alone is hex 40, and @@ cancels to 00.
        Assert.Equal({"52", "47", "40", "00"}, {"@00RD01000014", "@00WR00100021", "@", "@@"}.Select(Function(t) CStr(c.Checksum(t))))
    End Sub

    <Fact>
    Public Sub WriteFramesCarryEachTypeInWords()
        Dim c As HostLink_ = Loaded(LinkTests.Project("Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500"))
        ' Puts the value into the row's write cell, sets up one pending write for that row, runs
        ' YazValue and returns the frame it built.
        Dim written = Function(row As Integer, value As String) As String
                          c.DataGridView2.Rows(row).Cells(7).Value = value
                          SetField(c, "YazRowNo", New Integer() {row, -1})
                          SetField(c, "YazVar", New Boolean() {True, False})
                          CallPrivate(c, "YazValue")
                          Return CStr(FieldOf(c, "SendQuery"))
                      End Function
        ' -300 becomes FED4, its 16-bit two's complement.
        Assert.Equal(Frame(c, "@00WD0101FED4"), written(1, "-300"))
        Assert.Equal(Frame(c, "@00WD01021234"), written(2, "1234"))
        ' The date is sent as its day count from 1 January 1990: 8192 days give 2000 hex.
        Assert.Equal(Frame(c, "@00WD01032000"), written(3, New DateTime(1990, 1, 1).AddDays(8192).ToShortDateString()))
        ' 32-bit values go low word first: 4000000000 is EE6B2800 and is sent as 2800 EE6B, and
        ' -2.25 as a single is C0100000, sent as 0000 C010.
        Assert.Equal(Frame(c, "@00WD01042800EE6B"), written(4, "4000000000"))
        Assert.Equal(Frame(c, "@00WD010800250000"), written(6, "25"))
        Assert.Equal(Frame(c, "@00WD01100000C010"), written(7, "-2.25"))
        ' A time of day is sent as milliseconds since midnight: 12:34:56.789 is 45296789, hex
        ' 02B32C95, sent as 2C95 02B3.
        Assert.Equal(Frame(c, "@00WD01122C9502B3"), written(8, "12:34:56.789"))

        ' a bit is written into the word last read, and the cached word follows
        CType(FieldOf(c, "bit_word_val"), UShort())(1) = 1
        ' With the cached word at 1, adding bit 5 gives 0021, which is written to word 0010 with
        ' WR, and the cache keeps 0021.
        Assert.Equal(Frame(c, "@00WR00100021"), written(10, "True"))
        Assert.Equal({&H21US, &H21US}, CType(FieldOf(c, "bit_word_val"), UShort()).Take(2))

        ' With fins set, the write frame is left bare, with no checksum or terminator.
        c.fins = True
        Assert.Equal("@00WD0101FED4", written(1, "-300"))
    End Sub

    <Fact>
    Public Sub FinsFramesCarryHeaderAreaAddressAndWords()
        ' StringConverter turns the Host Link command in SendTcpString into the FINS byte frame
        ' compared below.
        Dim c As New HostLink_ With {.PlcNetAdr = 1, .PlcNodeAdr = 2, .PlcUnitAdr = 0, .PcNetAdr = 0, .PcNodeAdr = 20, .ServerId = 4}
        Dim frame = Function(command As String) As Byte()
                        c.SendTcpString = command
                        Return CType(c.StringConverter(), Byte())
                    End Function
        ' The digits are carried as numbers: address 0100 becomes bytes 0, 100, and count 0020
        ' becomes 0, 20; written data such as FED4 becomes &HFE, &HD4.
        Assert.Equal(New Byte() {&H80, 0, 2, 1, 2, 0, 0, 20, 0, 5, 1, 1, &H82, 0, 100, 0, 0, 20}, frame("@00RD01000020"))
        Assert.Equal(New Byte() {&H80, 0, 2, 1, 2, 0, 0, 20, 0, 6, 1, 2, &H82, 0, 101, 0, 0, 1, &HFE, &HD4}, frame("@00WD0101FED4"))
        Assert.Equal(New Byte() {1, 2, &HB0, 0, 10, 0, 0, 2, &H28, 0, &HEE, &H6B}, frame("@00WR00102800EE6B").Skip(10))
        ' The area letter alone decides byte 12 of the frame.
        Assert.Equal({&HB2, &HB3, &HB1}, {"H", "J", "W"}.Select(Function(area) CInt(frame("@00R" & area & "00050001")(12))))
    End Sub

    <Fact>
    Public Sub ReadsAndWritesAreRetriedByTheStationsFailRepeatCount()
        Dim c As HostLink_ = Loaded(LinkTests.Project("Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500"))
        ' Under the station's retry count, the first two failed reads leave RowNo_ on the block;
        ' the third marks row 0 bad, counts it and moves on to the next block at row 9.
        CallPrivate(c, "Hata", False)
        CallPrivate(c, "Hata", False)
        Assert.Equal(0, CInt(FieldOf(c, "RowNo_")))
        CallPrivate(c, "Hata", False)
        Assert.Equal(9, CInt(FieldOf(c, "RowNo_")))
        Assert.True(CType(FieldOf(c, "RowsErr"), Boolean())(0))
        Assert.Equal("3", c.BadCount.Text)
        ' the next block gets the station's full count of retries too
        CallPrivate(c, "Hata", False)
        CallPrivate(c, "Hata", False)
        Assert.Equal(9, CInt(FieldOf(c, "RowNo_")))

        Dim answers As New List(Of String)
        AddHandler c.SetErr_, Sub(sender, id) answers.Add("SetErr " & id)
        AddHandler c.ReadValue_, Sub(sender, id, value) answers.Add("ReadValue " & id)
        ' With FailRepeat at 0, each of three failed writes raises SetErr for row 4; a ReadValue 4
        ' follows, and both queue slots end free.
        SetField(c, "FailRepeat", CByte(0))
        SetField(c, "YazRowNo", New Integer() {4, -1})
        SetField(c, "YazVar", New Boolean() {True, False})
        For i As Integer = 1 To 3
            CallPrivate(c, "SendHata", False)
        Next
        Assert.Equal({"SetErr 4", "SetErr 4", "SetErr 4", "ReadValue 4"}, answers)
        Assert.Equal({-1, -1}, CType(FieldOf(c, "YazRowNo"), Integer()))
    End Sub

    <Fact>
    Public Sub ConnectWithNoTagsSaysTheTagListIsEmpty()
        Dim c As New HostLink_()
        ' The project has a network, a station and a group, but no Tag line.
        c.LoadSettings_ = ProjectFile("A¶Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500", "B¶Station 1'0,2", "C¶Group 1'Cycle 1")
        Dim messages As New List(Of String)
        AddHandler c.GenericErr_, Sub(sender, message) messages.Add(message)
        c.Connect_ = True
        Assert.Equal({"Tag list empty! First of all creating Tag."}, messages)
        Assert.False(c.Connect_)
    End Sub

    <Fact>
    Public Sub WritesAreQueuedOnlyWhileConnectedAndChecked()
        Dim c As HostLink_ = Loaded(LinkTests.Project("Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500"))
        Dim answers As New List(Of String)
        AddHandler c.SetErr_, Sub(sender, id) answers.Add("SetErr " & id)
        AddHandler c.ReadValue_, Sub(sender, id, value) answers.Add("ReadValue " & id)
        ' While unconnected, row 0 is answered with ReadValue and then SetErr, and id 99 with
        ' SetErr.
        c.Value_(0) = "5"
        c.Value_(99) = "5"
        Assert.Equal({"ReadValue 0", "SetErr 0", "SetErr 99"}, answers)

        ' connected, as MpiConnect leaves the control
        c.DisConnect.Enabled = True
        ' Five free write slots, marked -1 in YazRowNo.
        SetField(c, "YazVar", New Boolean(4) {})
        SetField(c, "YazRowNo", New Integer() {-1, -1, -1, -1, -1})
        SetField(c, "ReadValueBlok", New Boolean(12) {})
        SetField(c, "Senkron", Enumerable.Repeat(-1, 13).ToArray())
        answers.Clear()
        ' Only row 0 and id 99 are answered. The queue ends with row 0 in two slots and row 2 in a
        ' third, and row 0's write cell keeps the last value, 7.
        c.Value_(0) = "x"
        c.Value_(0) = "5"
        c.Value_(0) = "6"
        c.Value_(0) = "7"
        c.Value_(2) = "12"
        c.Value_(99) = ""
        Assert.Equal({"ReadValue 0", "SetErr 0", "SetErr 99"}, answers)
        Assert.Equal({0, 0, 2, -1, -1}, CType(FieldOf(c, "YazRowNo"), Integer()))
        Assert.Equal("7", c.DataGridView2.Rows(0).Cells(7).Value)
    End Sub

    <Fact>
    Public Sub UnlicensedRunsEndAtTheTimeLimit()
        Dim c As HostLink_ = Loaded(LinkTests.Project("Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500"))
        ' With this licence, QueryCnt bounds the run: starting from 59999, the first tick raises
        ' nothing and the second raises Connected False.
        c.Licence_("Someone") = "000-000"
        Dim states As New List(Of Boolean)
        AddHandler c.Connected_, Sub(sender, status) states.Add(status)
        SetField(c, "QueryCnt", 59999)
        CallPrivate(c, "Poke_Tick", c.Poke, EventArgs.Empty)
        Assert.Empty(states)
        CallPrivate(c, "Poke_Tick", c.Poke, EventArgs.Empty)
        Assert.Equal({False}, states)
    End Sub

End Class
