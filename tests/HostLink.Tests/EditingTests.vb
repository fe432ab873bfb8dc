''' <summary>
''' Editing a project through the control's own tool strip, tree menu and grid, as a user does.
''' </summary>
Public Class EditingTests
    Inherits UiTest

    ''' <summary>
    ''' Drives HostLink_ through its tool strip, tree menus, dialogs and grid as a user would, then
    ''' checks the project that results. A modal dialog is answered by calling Answer or AnswerFile
    ''' before the click that opens it, because ShowDialog keeps the click from returning until the
    ''' poll timer fills and closes the dialog. Built gives a project of one network, one station
    ''' and one group to start from. ClickNode routes tree clicks through the private MouseUp
    ''' handler, and Typed routes grid entries through the private CellEndEdit handler. Messages
    ''' gathers each GenericErr_ text for the asserts.
    ''' </summary>
    Private Shared Function Messages(ByVal c As HostLink_) As List(Of String)
        Dim list As New List(Of String)
        AddHandler c.GenericErr_, Sub(sender, message) list.Add(message)
        Return list
    End Function

    ' A project of one Host Link network, one station and one group, built with the tree menu.
    Private Shared Function Built() As HostLink_
        Dim c As HostLink_ = Hosted()
        ' Queued before the click, which only returns once the dialog closes; only the port is
        ' filled, and the other settings keep their defaults.
        Answer(Of NetProperties)(Sub(d) d.ComboBox1.Text = "/dev/ttyS9")
        c.AddNet.PerformClick()
        ' The network is selected so that the new station goes under it.
        ClickNode(c, c.TreeView1.Nodes(0))
        ' The station dialog is accepted as proposed, which gives Station 1'0,2.
        Answer(Of StationProperties)(Sub(d)
                                     End Sub)
        c.AddToolStripMenuItem.PerformClick()
        ClickNode(c, c.TreeView1.Nodes(0).Nodes(0))
        ' AddGroup shows no dialog here and adds a group with the default name and cycle, Group
        ' 1'Cycle 1.
        c.AddGroup.PerformClick()
        Return c
    End Function

    <Fact>
    Public Sub ToolStripNewSaveAsOpenAndSave()
        Dim c As HostLink_ = Hosted()
        Dim errors As List(Of String) = Messages(c)
        ' With no nodes, Save only reports an error; this is the one message allowed, as the last
        ' assert skips it.
        c.SaveButton.PerformClick()
        Assert.Equal({"Project is empty!"}, errors)

        Dim source As String = ProjectFile("D¶1¶1¶1¶1¶1¶1¶", "A¶Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500", "B¶Station 1'0,2", "C¶Group 1'Cycle 1",
                                           "Tag¶Station 1'0,2¶Group 1¶Cycle 1¶DM 100¶Tag_1¶Usigned int16¶0¶")
        c.OpenFileDialog1.FileName = source
        ' AnswerFile presses the file dialog's Open button, so the preset file name is opened.
        AnswerFile()
        c.OpenButton.PerformClick()
        Assert.Equal(source, c.FileName_)
        Assert.Equal("Group 1'Cycle 1", c.TreeView1.Nodes(0).Nodes(0).Nodes(0).Text)

        ' Save As to a fresh temp path copies the file line for line, and FileName_ moves to the
        ' new path.
        Dim target As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".hst")
        c.SaveFileDialog1.FileName = target
        AnswerFile()
        c.SaveAs.PerformClick()
        Assert.Equal(target, c.FileName_)
        Assert.Equal(IO.File.ReadAllLines(source), IO.File.ReadAllLines(target))

        ' With FileName_ set, Save writes straight to that path without a dialog, so the new cycle
        ' shows in the group's line.
        c.GroupCycle_("Group 1") = 7
        c.SaveButton.PerformClick()
        Assert.Contains("C¶Group 1'Cycle 7", IO.File.ReadAllLines(target))

        ' New empties the tree and clears FileName_.
        c.NewButton.PerformClick()
        Assert.Equal(0, c.TreeView1.Nodes.Count)
        Assert.Equal("", c.FileName_)
        Assert.Empty(errors.Skip(1))
    End Sub

    <Fact>
    Public Sub NetworkAddPropertiesAndDelete()
        Dim c As HostLink_ = Hosted()
        Answer(Of NetProperties)(Sub(d)
                                     ' A new network dialog starts with RadioButton5 checked, and
                                     ' the result is a Host Link network.
                                     Assert.True(d.RadioButton5.Checked)
                                     d.ComboBox1.Text = "/dev/ttyS9"
                                     d.ComboBox2.SelectedItem = "19200"
                                     d.ComboBox3.SelectedItem = "Odd"
                                     d.RadioButton4.Checked = True
                                     d.ComboBox4.SelectedItem = "XOnXOff"
                                 End Sub)
        c.AddNet.PerformClick()
        ' The node text is the network type, a quote, then its comma-separated settings; the port,
        ' baud rate and parity are also read back through the properties.
        Assert.Equal("Host Link'/dev/ttyS9,19200,Odd,2,8,XOnXOff,100,500", c.TreeView1.Nodes(0).Text)
        Assert.Equal("/dev/ttyS9", c.ComPort_)
        Assert.Equal(19200UI, c.PcBaudrate_)
        Assert.Equal("Odd", c.PcParity_)

        ClickNode(c, c.TreeView1.Nodes(0))
        ' The properties dialog opens with the stored settings; checking RadioButton6 turns the
        ' network into FINS at the given IP address.
        Answer(Of NetProperties)(Sub(d)
                                     Assert.Equal("19200", d.ComboBox2.Text)
                                     Assert.True(d.RadioButton4.Checked)
                                     d.RadioButton6.Checked = True
                                     d.TextBox1.Text = "192.0.2.10"
                                     d.NumericUpDown3.Value = 9600
                                     d.NumericUpDown5.Value = 10
                                     d.NumericUpDown7.Value = 20
                                     d.NumericUpDown2.Value = 250
                                 End Sub)
        c.PropertiesNet.PerformClick()
        ' The boxes land in order: NumericUpDown3 gives 9600 second, NumericUpDown5 gives 10
        ' fourth, NumericUpDown2 gives 250 seventh (also PollTime_), and NumericUpDown7 gives 20
        ' last.
        Assert.Equal("Fins '192.0.2.10,9600,0,10,0,0,250,500,20", c.TreeView1.Nodes(0).Text)
        Assert.Equal(250US, c.PollTime_)

        ' Answer(Of Form) takes whatever modal form the delete shows and closes it with OK.
        Answer(Of Form)(Sub(d)
                        End Sub)
        c.DeleteNet.PerformClick()
        Assert.Equal(0, c.TreeView1.Nodes.Count)
    End Sub

    <Fact>
    Public Sub StationAddChecksPropertiesAndDelete()
        Dim c As HostLink_ = Built()
        Dim network As TreeNode = c.TreeView1.Nodes(0)
        Assert.Equal("Station 1'0,2", network.Nodes(0).Text)

        ' the next station is proposed with the next name and the lowest free address; a used
        ' name is marked and the dialog shown again
        ClickNode(c, network)
        ' Station 1 already holds address 0, so the proposal is Station 2 at address 1.
        Answer(Of StationProperties)(Sub(d)
                                         Assert.Equal("Station 2", d.TextBox1.Text)
                                         Assert.Equal(1D, d.NumericUpDown5.Value)
                                         d.TextBox1.Text = "Station 1"
                                         ' The second Answer is queued inside the first fill, so
                                         ' its poll is already running when the dialog reopens
                                         ' after the duplicate name is refused.
                                         Answer(Of StationProperties)(Sub(again)
                                                                          Assert.Equal(Drawing.Color.Salmon, again.TextBox1.BackColor)
                                                                          again.TextBox1.Text = "Press"
                                                                          again.NumericUpDown6.Value = 5
                                                                      End Sub)
                                     End Sub)
        c.AddToolStripMenuItem.PerformClick()
        ' The station keeps the proposed address 1 and gets repeat count 5 from the reopened
        ' dialog.
        Assert.Equal("Press'1,5", network.Nodes(1).Text)

        ' properties rename the station in the tree and in its tag rows
        ClickNode(c, network.Nodes(0).Nodes(0))
        ' A tag row is added under the group so that the rename can be seen in the project's tag
        ' list.
        c.DataGridView1.Rows.Add("DM 5")
        ClickNode(c, network.Nodes(0))
        Answer(Of StationProperties)(Sub(d) d.TextBox1.Text = "Oven")
        c.StationPropertiesTool.PerformClick()
        Assert.Equal("Oven'0,2", network.Nodes(0).Text)
        ' TagList_ is indexed field first, then tag: (0, 0) is the first tag's station text, which
        ' follows the rename.
        Assert.Equal("Oven'0,2", c.TagList_()(0, 0))

        Answer(Of Form)(Sub(d)
                        End Sub)
        c.DEleToolStripMenuItem.PerformClick()
        Assert.Equal({"Press'1,5"}, network.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        ' Deleting the station removes its tags too, so the tag dimension of the list is empty.
        Assert.Equal(0, CType(c.TagList_(), String(,)).GetLength(1))
    End Sub

    <Fact>
    Public Sub GroupAddRenameCycleAndDelete()
        Dim c As HostLink_ = Built()
        Dim station As TreeNode = c.TreeView1.Nodes(0).Nodes(0)
        ClickNode(c, station)
        c.AddGroup.PerformClick()
        ' On a station that already has Group 1, AddGroup names the next group Group 2.
        Assert.Equal({"Group 1'Cycle 1", "Group 2'Cycle 1"}, station.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))

        ClickNode(c, station.Nodes(0))
        c.DataGridView1.Rows.Add("DM 5")
        ' A right click on a group opens GroupMenu; its NameSec and CycleSec boxes rename the
        ' group and set its cycle.
        ClickNode(c, station.Nodes(0), MouseButtons.Right)
        ' Enter in a box, as Mono gives it: the menu closes and the box's Click comes
        c.GroupMenu.Close()
        c.NameSec.Text = "Mixer"
        c.NameSec.PerformClick()
        c.CycleSec.Text = "5000"
        c.CycleSec.PerformClick()
        Assert.Equal("Mixer'Cycle 5000", station.Nodes(0).Text)
        ' leaving the box applies a cycle in the same range
        c.CycleSec.Text = "500"
        CallPrivate(c, "CycleSec_Validated", c.CycleSec, EventArgs.Empty)
        Assert.Equal("Mixer'Cycle 500", station.Nodes(0).Text)
        ClickNode(c, station)
        ' Fields 1 and 2 of the tag list hold the group name and the cycle text of the tag added
        ' under the group.
        Assert.Equal({"Station 1'0,2", "Mixer", "Cycle 500"}, {c.TagList_()(0, 0), c.TagList_()(1, 0), c.TagList_()(2, 0)})

        ClickNode(c, station.Nodes(0))
        ' Deleting the group removes its one tag with it.
        c.DeleteGroup.PerformClick()
        Assert.Equal({"Group 2'Cycle 1"}, station.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.Equal(0, CType(c.TagList_(), String(,)).GetLength(1))

        ' the tree's last node: its station is selected and listed read-only
        ClickNode(c, station.Nodes(0))
        c.DeleteGroup.PerformClick()
        Assert.Same(station, c.TreeView1.SelectedNode)
        Assert.False(c.DataGridView1.AllowUserToAddRows)
    End Sub

    <Fact>
    Public Sub ATagTypedIntoTheNewRowIsCheckedAtOnce()
        Dim c As HostLink_ = Built()
        ClickNode(c, c.TreeView1.Nodes(0).Nodes(0).Nodes(0))
        Dim grid As DataGridView = c.DataGridView1
        ' The edit goes through the grid's real editing control on the new row, so the grid's own
        ' end-edit events run.
        grid.CurrentCell = grid.Rows(grid.NewRowIndex).Cells(0)
        grid.BeginEdit(False)
        grid.EditingControl.Text = "DM 200"
        grid.NotifyCurrentCellDirty(True)
        grid.EndEdit()
        ' DoEvents lets anything posted to the message loop run; from the address alone the row
        ' gets the name Tag_1 and the type Usigned int16.
        Application.DoEvents()
        Assert.Equal({"DM 200", "Tag_1", "Usigned int16"}, Enumerable.Range(0, 3).Select(Function(i) grid.Rows(0).Cells(i).Value))
    End Sub

    ''' <summary>
    ''' Adds a row of cells and runs CellEndEdit on its first column, as after typing; RowCount - 2
    ''' is the added row, because the last row is the grid's empty new row.
    ''' </summary>
    Private Shared Sub Typed(ByVal c As HostLink_, ByVal ParamArray cells() As String)
        c.DataGridView1.Rows.Add(cells)
        CallPrivate(c, "DataGridView1_CellEndEdit", c.DataGridView1, New DataGridViewCellEventArgs(0, c.DataGridView1.RowCount - 2))
    End Sub

    ''' <summary>
    ''' Reads one column from every row except the trailing new row.
    ''' </summary>
    Private Shared Function Column(ByVal c As HostLink_, ByVal index As Integer) As String()
        Return Enumerable.Range(0, c.DataGridView1.RowCount - 1).Select(Function(r) CStr(c.DataGridView1.Rows(r).Cells(index).Value)).ToArray()
    End Function

    ''' <summary>
    ''' The same rows as Column, but it reads each cell's ErrorText, which stays empty where the
    ''' entry passed.
    ''' </summary>
    Private Shared Function Errors(ByVal c As HostLink_, ByVal index As Integer) As String()
        Return Enumerable.Range(0, c.DataGridView1.RowCount - 1).Select(Function(r) c.DataGridView1.Rows(r).Cells(index).ErrorText).ToArray()
    End Function

    <Fact>
    Public Sub TagTableChecksNamesAndEditsRows()
        Dim c As HostLink_ = Built()
        ClickNode(c, c.TreeView1.Nodes(0).Nodes(0).Nodes(0))
        ' Addresses are normalised on entry, and a missing name and type are filled in: the bit
        ' address gets Boolean, DM gets Usigned int16 and HRD gets Usigned int32, each with the
        ' next free Tag_n.
        Typed(c, "io10.5")
        Typed(c, "dm100")
        Typed(c, "hrd 5")
        ' An unknown area only gets Wrong Adress!, and no name or type is filled in.
        Typed(c, "XX 1")
        ' A name already used, a comma in a name, and DM 9's type are each marked on the cell at
        ' fault, while the row itself stays.
        Typed(c, "DM 7", "Tag_2", "Usigned int16")
        Typed(c, "DM 8", "a,b", "Bcd")
        Typed(c, "DM 9", "Tag_9", "Floatpoint", "", "12")
        Assert.Equal({"IO 10.05", "DM 100", "HRD 5", "XX 1", "DM 7", "DM 8", "DM 9"}, Column(c, 0))
        Assert.Equal({"Tag_1", "Tag_2", "Tag_3", Nothing, "Tag_2", "a,b", "Tag_9"}, Column(c, 1))
        Assert.Equal({"Boolean", "Usigned int16", "Usigned int32", Nothing, "Usigned int16", "Bcd", "Floatpoint"}, Column(c, 2))
        Assert.Equal({"", "", "", "Wrong Adress!", "", "", ""}, Errors(c, 0))
        Assert.Equal({"", "", "", "", "Same Tag name detection!", "Illegal character!", ""}, Errors(c, 1))
        Assert.Equal({"", "", "", "", "", "", "Wrong value type!"}, Errors(c, 2))

        ' Ctrl+C on a selected row, Ctrl+V above the current row: the copy gets a free name
        c.DataGridView1.ClearSelection()
        c.DataGridView1.Rows(1).Selected = True
        ' ChrW(3), ChrW(22) and ChrW(24) are the characters Ctrl+C, Ctrl+V and Ctrl+X produce.
        CallPrivate(c, "DataGridView1_KeyPress", c.DataGridView1, New KeyPressEventArgs(ChrW(3)))
        c.DataGridView1.ClearSelection()
        c.DataGridView1.CurrentCell = c.DataGridView1.Rows(0).Cells(0)
        ' The copy is inserted above row 0; because its name Tag_2 is taken, it is named Tag_21.
        CallPrivate(c, "DataGridView1_KeyPress", c.DataGridView1, New KeyPressEventArgs(ChrW(22)))
        Assert.Equal({"DM 100", "IO 10.05", "DM 100"}, Column(c, 0).Take(3))
        Assert.Equal("Tag_21", c.DataGridView1.Rows(0).Cells(1).Value)

        ' Insert from the grid menu, then Cut (Ctrl+X) and Delete of selected rows
        c.Insert.PerformClick()
        Assert.Equal({Nothing, "DM 100", "IO 10.05"}, Column(c, 0).Take(3))
        c.DataGridView1.ClearSelection()
        ' Row 4 now holds HRD 5, because the paste and the insert each moved the rows down by one.
        c.DataGridView1.Rows(4).Selected = True
        CallPrivate(c, "DataGridView1_KeyPress", c.DataGridView1, New KeyPressEventArgs(ChrW(24)))
        c.DataGridView1.ClearSelection()
        c.DataGridView1.Rows(0).Selected = True
        c.DeleteToolStripMenuItem.PerformClick()
        ' After cutting HRD 5 and deleting the empty row, DM 100, IO 10.05, DM 100 and XX 1 lead
        ' the grid.
        Assert.Equal({"DM 100", "IO 10.05", "DM 100", "XX 1"}, Column(c, 0).Take(4))

        ' leaving the group keeps its rows in the project
        ClickNode(c, c.TreeView1.Nodes(0))
        ' Seven tags: the seven typed, plus the paste and the insert, minus the cut and the
        ' delete.
        Assert.Equal(7, CType(c.TagList_(), String(,)).GetLength(1))
    End Sub

End Class
