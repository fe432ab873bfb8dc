''' <summary>Settings by name, lists and state, and display toggles of the control's public API.</summary>
Public Class SettingsTests
    Inherits UiTest

    Private Shared Function Loaded() As HostLink_
        Dim c As HostLink_ = Hosted()
        ' The two stations carry address 0 with 2 repeats and address 1 with 3 repeats, written as
        ' "name'address,repeats".
        c.LoadSettings_ = ProjectFile("D¶1¶1¶1¶1¶1¶1¶", "A¶Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500",
            "B¶Station 1'0,2", "C¶Group 1'Cycle 1", "B¶Station 2'1,3", "C¶Group 2'Cycle 4",
            "Tag¶Station 1'0,2¶Group 1¶Cycle 1¶DM 100¶Tag_1¶Usigned int16¶0¶",
            "Tag¶Station 1'0,2¶Group 1¶Cycle 1¶DM 101¶Tag_2¶Usigned int16¶0¶",
            "Tag¶Station 2'1,3¶Group 2¶Cycle 4¶HR 1¶Tag_3¶Bcd¶0¶")
        Return c
    End Function

    <Fact>
    Public Sub SettingsByNameKeepTheirLimits()
        Dim c As HostLink_ = Loaded()
        c.ComPort_ = "/dev/ttyS3"
        c.PcBaudrate_ = 19200
        c.PcParity_ = "Odd"
        c.PcStopBit_ = 1
        c.PcDataBit_ = 8
        c.PcFlowCon_ = "XOnXOff"
        c.PollTime_ = 200
        c.TimeOutTime_ = 900
        ' NetworkInfo_ joins port, baud rate, parity, stop bits, data bits, flow control, poll
        ' time and timeout in that order.
        Assert.Equal("Host Link'/dev/ttyS3,19200,Odd,1,8,XOnXOff,200,900", c.NetworkInfo_)
        Assert.Equal({"/dev/ttyS3", "19200", "Odd", "1", "8", "XOnXOff", "200", "900"},
                     {c.ComPort_, CStr(c.PcBaudrate_), c.PcParity_, CStr(c.PcStopBit_), CStr(c.PcDataBit_), c.PcFlowCon_, CStr(c.PollTime_), CStr(c.TimeOutTime_)})
        ' A value of two numbers replaces only the poll time and the timeout.
        c.NetworkInfo_ = "300,800"
        Assert.Equal("Host Link'/dev/ttyS3,19200,Odd,1,8,XOnXOff,300,800", c.NetworkInfo_)
        Assert.Equal({300US, 800US}, {c.PollTime_, c.TimeOutTime_})

        ' Neither 300 nor 1 is taken, so the address stays at its loaded 0, while 5 is accepted.
        c.StationAdress_("Station 1") = 300
        c.StationAdress_("Station 1") = 1
        Assert.Equal(0US, c.StationAdress_("Station 1"))
        c.StationAdress_("Station 1") = 5
        Assert.Equal(5US, c.StationAdress_("Station 1"))
        ' Repeats above 10 are held at 10, and the new pair shows in both the tree text and
        ' TagList_.
        c.FailRepeatedQueries_("Station 1") = 12
        Assert.Equal("Station 1'5,10", c.TreeView1.Nodes(0).Nodes(0).Text)
        Assert.Equal("Station 1'5,10", c.TagList_()(0, 1))
        Assert.Equal(3US, c.FailRepeatedQueries_("Station 2"))

        ' A cycle of 0 is raised to 1, and 20000 is held at 10000.
        c.GroupCycle_("Group 1") = 0
        Assert.Equal(1US, c.GroupCycle_("Group 1"))
        c.GroupCycle_("Group 2") = 20000
        Assert.Equal("Group 2'Cycle 10000", c.TreeView1.Nodes(0).Nodes(1).Nodes(0).Text)
        ' Field 2 of the third tag holds the cycle of Group 2.
        Assert.Equal("Cycle 10000", c.TagList_()(2, 2))

        ' on a FINS network the poll time and the timeout change only their own fields
        c.TreeView1.Nodes(0).Text = "Fins '10.9.8.7,9600,0,5,0,0,100,500,3"
        c.PollTime_ = 250
        c.TimeOutTime_ = 900
        Assert.Equal("Fins '10.9.8.7,9600,0,5,0,0,250,900,3", c.NetworkInfo_)
    End Sub

    <Fact>
    Public Sub ListsAndStateDescribeTheProject()
        Dim c As HostLink_ = Loaded()
        ' Each entry is "station,group,cycle", and the cycle values alone come from
        ' CreateGroupListValue.
        Assert.Equal({"Station 1,Group 1,1", "Station 2,Group 2,4"}, CType(c.CreateGroupList(), String()))
        Assert.Equal({1US, 4US}, CType(c.CreateGroupListValue(), UShort()))
        ' TagListErr_ is True when every address checks out; the single "XX 100" below makes it
        ' False.
        Assert.True(c.TagListErr_())
        Dim wrong As HostLink_ = Hosted()
        wrong.LoadSettings_ = ProjectFile("A¶Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500", "B¶Station 1'0,2", "C¶Group 1'Cycle 1",
            "Tag¶Station 1'0,2¶Group 1¶Cycle 1¶XX 100¶Tag_1¶Usigned int16¶0¶")
        Assert.False(wrong.TagListErr_())
        Assert.False(c.Connection_)
        Assert.False(c.Connect_)

        ' names another part of the program uses are neither generated nor accepted
        c.NotAvailableTagName({"Tag_7"})
        ' Rows 0 and 1 are the loaded Tag_1 and Tag_2, so the added rows are 2 and 3.
        ClickNode(c, c.TreeView1.Nodes(0).Nodes(0).Nodes(0))
        c.DataGridView1.Rows.Add("DM 102")
        c.DataGridView1.Rows.Add("DM 103", "Tag_7", "Usigned int16")
        CallPrivate(c, "DataGridView1_CellEndEdit", c.DataGridView1, New DataGridViewCellEventArgs(0, 3))
        ' Tag_7 is reserved, so the row given only an address is named Tag_8.
        Assert.Equal("Tag_8", c.DataGridView1.Rows(2).Cells(1).Value)
        Assert.Equal("Same Tag name detection!", c.DataGridView1.Rows(3).Cells(1).ErrorText)
    End Sub

    <Fact>
    Public Sub DisplayTogglesAndReRaisedEvents()
        Dim c As HostLink_ = Loaded()
        c.FileMenu_ = False
        c.ConnectButton_ = False
        c.StatusStrip_ = False
        c.ToolStrip_ = False
        c.TreeviewMenu_ = False
        c.DataGridMenu_ = False
        ' With the tool and status strips hidden, the split container takes the whole height from
        ' the top.
        Assert.False(c.OpenButton.Visible OrElse c.DisConnect.Visible OrElse c.StatusStrip1.Visible OrElse c.ToolStrip1.Visible)
        Assert.Equal(0, c.SplitContainer1.Top)
        Assert.Equal(c.Height, c.SplitContainer1.Height)
        ' With TreeviewMenu_ off, a right click opens no menu.
        ClickNode(c, c.TreeView1.Nodes(0), MouseButtons.Right)
        Assert.False(c.GroupMenu.Visible)

        Dim file As String = Path.GetTempFileName()
        c.SaveSettings_(file)
        ' The display flags are all 1 in the loaded file and all 0 here, and loading this file
        ' must restore them as off.
        Assert.Equal("D¶0¶0¶0¶0¶0¶0¶", IO.File.ReadAllLines(file)(0))
        Dim other As HostLink_ = Hosted()
        other.LoadSettings_ = file
        Assert.False(other.FileMenu_ OrElse other.ConnectButton_ OrElse other.ToolStrip_ OrElse other.StatusStrip_ OrElse other.TreeviewMenu_ OrElse other.DataGridMenu_)

        Dim senders As New List(Of Object)
        AddHandler c.MouseDown, Sub(sender, e) senders.Add(sender)
        AddHandler c.MouseUp, Sub(sender, e) senders.Add(sender)
        AddHandler c.KeyDown, Sub(sender, e) senders.Add(sender)
        Dim press As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        ' Events of the inner grid, tool strip and tree are raised again by the control itself, so
        ' each handler receives c as sender.
        CallPrivate(c.DataGridView1, "OnMouseDown", press)
        CallPrivate(c.ToolStrip1, "OnMouseUp", press)
        CallPrivate(c.TreeView1, "OnKeyDown", New KeyEventArgs(Keys.A))
        Assert.Equal({c, c, c}, senders)
    End Sub

End Class
