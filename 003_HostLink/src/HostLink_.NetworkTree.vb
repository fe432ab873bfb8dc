' Runs the network, station and group tree of this control. A mouse-up selects the node under the
' cursor and builds the right-click menu for its level. It then refills DataGridView1 from the
' master rows in DataGridView2, after first writing back edits from the node shown before. Each
' tree node keeps its settings in its own text as a name, an apostrophe and comma-separated
' fields, so the dialog handlers and the name and address finders split and rebuild those strings.
' The fins flag, set when a network is created or edited, limits station adding, and NodeOld_
' carries the previously shown node from one click to the next.
Imports System.IO.Ports
Partial Public Class HostLink_
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Shadows the inherited MouseUp so the tree's mouse-up is re-raised with this control as
    ''' sender, and hosts see tree clicks as clicks on the control.
    ''' </summary>
    Public Shadows Event MouseUp As MouseUpEventHandler

    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        RaiseEvent MouseUp(Me, e)
        CycleSec.BackColor = Color.White
        NameSec.BackColor = Color.White
        ' Clicking empty space in a non-empty tree selects Nothing, so reading its Text below
        ' throws, and the catch resets SelectNode and leaves without touching the menus or grids.
        TreeView1.SelectedNode = TreeView1.GetNodeAt(e.X, e.Y)
        Dim Ns As String
        Try
            If TreeView1.Nodes.Count > 0 Then
                Ns = TreeView1.SelectedNode.Text
                ' SelectNode holds the tree depth: 0 for a network, 1 for a station, 2 for a
                ' group.
                SelectNode = TreeView1.SelectedNode.Level
            End If
        Catch ex As Exception
            SelectNode = 0
            Exit Sub
        End Try

        ' A menu is built only for a right-click while Connect is enabled. Every item is first
        ' disabled or hidden, then the block for the selected level turns back on only what that
        ' level allows.
        If e.Button = System.Windows.Forms.MouseButtons.Right And Connect.Enabled = True Then
            AddToolStripMenuItem.Enabled = False
            DEleToolStripMenuItem.Enabled = False
            StationPropertiesTool.Enabled = False
            AddGroup.Enabled = False
            CycleAc.Enabled = False
            NameAc.Enabled = False
            DeleteGroup.Enabled = False
            PropertiesNet.Enabled = False
            DeleteNet.Enabled = False
            Network.Visible = False
            StationToolStripMenuItem.Visible = False
            Group.Visible = False
            ' With an empty tree the only choice offered is adding a network.
            If TreeView1.Nodes.Count < 1 Then
                Network.Visible = True
                AddNet.Enabled = True
                If GroupMenuEnb = True Then GroupMenu.Show(MousePosition)
                Exit Sub
            Else
                AddNet.Enabled = False
            End If
            If TreeView1.SelectedNode.Level = 0 Then
                Network.Visible = True
                StationToolStripMenuItem.Visible = True
                ' Host Link networks allow up to 254 stations. With fins set, Add is enabled only
                ' while the network has no station, so it holds at most one.
                If TreeView1.Nodes(0).Nodes.Count < 255 Then
                    If fins = False Then

                        AddToolStripMenuItem.Enabled = True
                    Else
                        If TreeView1.Nodes(0).Nodes.Count < 1 Then
                            AddToolStripMenuItem.Enabled = True
                        End If

                    End If
                End If
                PropertiesNet.Enabled = True
                DeleteNet.Enabled = True
            End If
            If TreeView1.SelectedNode.Level = 1 Then
                StationToolStripMenuItem.Visible = True
                Group.Visible = True
                ' A station accepts up to 126 groups.
                If TreeView1.SelectedNode.Nodes.Count < 127 Then
                    AddGroup.Enabled = True
                End If
                DEleToolStripMenuItem.Enabled = True
                StationPropertiesTool.Enabled = True
            End If
            If TreeView1.SelectedNode.Level = 2 Then
                Group.Visible = True
                DeleteGroup.Enabled = True
                CycleAc.Enabled = True
                NameAc.Enabled = True
                ' Group text is split on the apostrophe: part 0 is the name, and part 1 loses its
                ' first six characters before going to CycleSec. For example, if ks(1) has 10
                ' characters, Mid(ks(1), 7, 4) returns characters 7 to 10.
                Dim ks() As String = Split(Ns, "'")
                CycleSec.Text = Mid(ks(1), 7, ks(1).Length - 6)
                NameSec.Text = ks(0)
            End If
            If GroupMenuEnb = True Then GroupMenu.Show(MousePosition)
        End If
        If TreeView1.Nodes.Count < 1 Then Exit Sub

        ' With Connect disabled nothing is written back; the grid is only refilled.
        If Connect.Enabled = False Then GoTo Sec

        ' Looks for the previously shown node among the group nodes. On the first match its rows
        ' go to GroupGotur, and the GoTo leaves all three loops at once.
        For i As Integer = 0 To TreeView1.Nodes.Count - 1
            For j As Integer = 0 To TreeView1.Nodes(i).Nodes.Count - 1
                For k As Integer = 0 To TreeView1.Nodes(i).Nodes(j).Nodes.Count - 1
                    If TreeView1.Nodes(i).Nodes(j).Nodes(k).Text = NodeOld_ Then
                        GroupGotur(NodeOld_)
                        GoTo Sec
                    End If
                Next
            Next
        Next

        ' Reached when the previous node was not a group, so only column 3 of the grid is copied
        ' back to the master rows.
        ValueGotur()

Sec:
        ' Every path that gets past the empty-tree check lands here and rebuilds the grid for the
        ' newly selected node.
        DataGridView1.Rows.Clear()

        ' Network and station views lock columns 0 to 2 and forbid adding or deleting rows.
        ' Turning AllowUserToAddRows off here also makes EK equal 1 in the fill helpers.
        If TreeView1.SelectedNode.Level = 0 Then
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = True
            DataGridView1.AllowUserToAddRows = False
            DataGridView1.AllowUserToDeleteRows = False
            NetworkGetir()

        End If
        If TreeView1.SelectedNode.Level = 1 Then
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = True
            DataGridView1.AllowUserToAddRows = False
            DataGridView1.AllowUserToDeleteRows = False
            StationGetir(TreeView1.SelectedNode.Text)
        End If
        If TreeView1.SelectedNode.Level = 2 Then
            ' Group rows can be edited, added and deleted only while Connect is enabled.
            If Connect.Enabled = True Then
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
            GroupGetir(TreeView1.SelectedNode.Text)
        End If

        ' Stored so the next click knows which node's edits to write back.
        NodeOld_ = TreeView1.SelectedNode.Text
    End Sub
    ''' <summary>
    ''' Copies every master row: DataGridView2 columns 3 to 7 go to DataGridView1 columns 0 to 4,
    ''' together with the error texts of all but column 3.
    ''' </summary>
    Private Sub NetworkGetir()
        Dim EK As Integer = 1
        ' EK picks the row just added. With the new-row placeholder at the end, Rows.Add inserts
        ' above it. For example, 3 rows plus the placeholder give RowCount 5 after the add, and
        ' the new row sits at index 3, which is 5 minus 2.
        If DataGridView1.AllowUserToAddRows = True Then EK = 2
        For i As Integer = 0 To DataGridView2.RowCount - 1
            DataGridView1.Rows.Add()
            DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(0).Value = DataGridView2.Rows(i).Cells(3).Value
            DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(1).Value = DataGridView2.Rows(i).Cells(4).Value
            DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(2).Value = DataGridView2.Rows(i).Cells(5).Value
            DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(3).Value = DataGridView2.Rows(i).Cells(6).Value
            DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(4).Value = DataGridView2.Rows(i).Cells(7).Value
            DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(0).ErrorText = DataGridView2.Rows(i).Cells(3).ErrorText
            DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(1).ErrorText = DataGridView2.Rows(i).Cells(4).ErrorText
            DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(2).ErrorText = DataGridView2.Rows(i).Cells(5).ErrorText
            DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(4).ErrorText = DataGridView2.Rows(i).Cells(7).ErrorText
        Next
        ' When Connect is disabled the grid is synchronised right after filling.
        If Connect.Enabled = False Then SenkronYap()
    End Sub
    ''' <summary>
    ''' Same copy as NetworkGetir, limited to master rows that belong to one station.
    ''' </summary>
    Private Sub StationGetir(ByVal StationName As String)
        Dim EK As Integer = 1
        If DataGridView1.AllowUserToAddRows = True Then EK = 2
        For i As Integer = 0 To DataGridView2.RowCount - 1
            ' Matches the full station node text, apostrophe part included, against column 0 of
            ' the master row.
            If StationName = DataGridView2.Rows(i).Cells(0).Value Then

                DataGridView1.Rows.Add()
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(0).Value = DataGridView2.Rows(i).Cells(3).Value
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(1).Value = DataGridView2.Rows(i).Cells(4).Value
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(2).Value = DataGridView2.Rows(i).Cells(5).Value
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(3).Value = DataGridView2.Rows(i).Cells(6).Value
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(4).Value = DataGridView2.Rows(i).Cells(7).Value

                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(0).ErrorText = DataGridView2.Rows(i).Cells(3).ErrorText
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(1).ErrorText = DataGridView2.Rows(i).Cells(4).ErrorText
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(2).ErrorText = DataGridView2.Rows(i).Cells(5).ErrorText
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(4).ErrorText = DataGridView2.Rows(i).Cells(7).ErrorText
            End If
        Next
        If Connect.Enabled = False Then SenkronYap()
    End Sub
    ''' <summary>
    ''' Writes DataGridView1 column 3 back into DataGridView2 column 6, pairing rows by address:
    ''' grid column 1 against master column 4. This is the reverse of the mapping used when filling.
    ''' </summary>
    Private Sub ValueGotur()
        Dim LisAdress As New ArrayList
        For i As Integer = 0 To DataGridView2.RowCount - 1
            LisAdress.Add(DataGridView2.Rows(i).Cells(4).Value)
        Next
        Dim id As Integer
        For i As Integer = 0 To DataGridView1.RowCount - 1
            ' IndexOf compares with Equals and returns the first master row with that address, so
            ' when addresses repeat, only the earliest of them is updated.
            id = LisAdress.IndexOf(DataGridView1.Rows(i).Cells(1).Value)
            If id > -1 Then
                DataGridView2.Rows(id).Cells(6).Value = DataGridView1.Rows(i).Cells(3).Value

            End If
        Next
    End Sub
    Private Sub AddNet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNet.Click
        ' Acılıs runs before the dialog is reset to Host Link defaults.
        Acılıs()
        Me.Validate()
        NetProperties.RadioButton5.Checked = True
        NetProperties.ComboBox1.Items.Clear()
        ' The port list is rebuilt from the serial ports present at this moment, and the first one
        ' is preselected when any exist.
        For Each pname As String In SerialPort.GetPortNames()
            NetProperties.ComboBox1.Items.Add(pname)
        Next
        If NetProperties.ComboBox1.Items.Count > 0 Then NetProperties.ComboBox1.SelectedIndex = 0
        NetProperties.ComboBox2.SelectedIndex = 3
        NetProperties.ComboBox3.SelectedIndex = 0
        NetProperties.RadioButton1.Checked = False
        NetProperties.RadioButton2.Checked = True
        NetProperties.ComboBox4.SelectedIndex = 0
        NetProperties.NumericUpDown2.Value = 100
        NetProperties.NumericUpDown1.Value = 500
        NetProperties.RadioButton3.Checked = True
        NetProperties.RadioButton4.Checked = False
        ' Cancelling leaves the tree unchanged.
        If NetProperties.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim NetStr As String
        ' The Host Link text has eight fields after the apostrophe: port, two combo values, 1 or
        ' 2, 7 or 8, the fourth combo, then NumericUpDown2 and NumericUpDown1. PropertiesNet reads
        ' them back by these positions.
        If NetProperties.RadioButton5.Checked = True Then
            fins = False
            NetStr = "Host Link'" & NetProperties.ComboBox1.Text & "," & NetProperties.ComboBox2.Text & "," & NetProperties.ComboBox3.Text & ","

            If NetProperties.RadioButton1.Checked = True Then
                NetStr += "1,"
            Else
                NetStr += "2,"
            End If
            If NetProperties.RadioButton3.Checked = True Then
                NetStr += "7,"
            Else
                NetStr += "8,"
            End If

            NetStr &= NetProperties.ComboBox4.Text & "," & NetProperties.NumericUpDown2.Value & "," & NetProperties.NumericUpDown1.Value
        Else
            ' The Fins text has nine fields: the text box, five numeric values, then
            ' NumericUpDown2 and NumericUpDown1 at positions 6 and 7, as in Host Link, and
            ' NumericUpDown7 at position 8. A space comes before its apostrophe, so its prefix
            ' never equals "Host Link".
            fins = True
            NetStr = "Fins '" & NetProperties.TextBox1.Text & "," & NetProperties.NumericUpDown3.Value & "," & NetProperties.NumericUpDown4.Value & "," & NetProperties.NumericUpDown5.Value & "," & NetProperties.NumericUpDown6.Value & "," & NetProperties.NumericUpDown8.Value
            NetStr &= "," & NetProperties.NumericUpDown2.Value & "," & NetProperties.NumericUpDown1.Value & "," & NetProperties.NumericUpDown7.Value
        End If


        TreeView1.Nodes.Add(NetStr)
        ' The new network node is added before NetPropertDoldur runs.
        NetPropertDoldur()
    End Sub
    Private Sub DeleteNet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteNet.Click
        ' Confirming empties both grids and the whole tree, so every station and group goes with
        ' the network.
        If MsgBox("If you want to clear all tag press ok.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
            DataGridView1.Rows.Clear()
            DataGridView2.Rows.Clear()
            TreeView1.Nodes.Clear()
            SelectNode = 0
        End If
    End Sub
    Private Sub PropertiesNet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesNet.Click
        Me.Validate()
        ' Any statement that throws, such as a stored value that is outside a NumericUpDown's
        ' range, is skipped and the dialog keeps its previous value for that field.
        On Error Resume Next
        Dim NetStr As String
        ' Splits the selected network text back into its prefix and its comma fields, using the
        ' positions written by AddNet_Click.
        Dim NetStr2 As String() = Split(TreeView1.SelectedNode.Text, "'")
        Dim NetStr3 As String() = Split(NetStr2(1), ",")
        NetProperties.ComboBox1.Items.Clear()
        For Each pname As String In SerialPort.GetPortNames()
            NetProperties.ComboBox1.Items.Add(pname)
        Next
        ' Any prefix other than exactly "Host Link" is loaded as Fins.
        If NetStr2(0) = "Host Link" Then
            NetProperties.RadioButton5.Checked = True
            If NetProperties.ComboBox1.Items.Count > 0 Then NetProperties.ComboBox1.SelectedItem = NetStr3(0)
            NetProperties.ComboBox2.SelectedItem = NetStr3(1)
            NetProperties.ComboBox3.SelectedItem = NetStr3(2)
            If NetStr3(3) = "1" Then
                NetProperties.RadioButton1.Checked = True
                NetProperties.RadioButton2.Checked = False
            Else
                NetProperties.RadioButton1.Checked = False
                NetProperties.RadioButton2.Checked = True
            End If
            If NetStr3(4) = "7" Then
                NetProperties.RadioButton3.Checked = True
                NetProperties.RadioButton4.Checked = False
            Else
                NetProperties.RadioButton3.Checked = False
                NetProperties.RadioButton4.Checked = True

            End If
            NetProperties.ComboBox4.SelectedItem = NetStr3(5)

        Else
            NetProperties.RadioButton6.Checked = True
            NetProperties.TextBox1.Text = NetStr3(0)
            NetProperties.NumericUpDown3.Value = NetStr3(1)
            NetProperties.NumericUpDown4.Value = NetStr3(2)
            NetProperties.NumericUpDown5.Value = NetStr3(3)
            NetProperties.NumericUpDown6.Value = NetStr3(4)
            NetProperties.NumericUpDown8.Value = NetStr3(5)
            NetProperties.NumericUpDown7.Value = NetStr3(8)
        End If

        ' Positions 6 and 7 hold the same two values in both formats, so they are loaded once for
        ' both.
        NetProperties.NumericUpDown2.Value = NetStr3(6)
        NetProperties.NumericUpDown1.Value = NetStr3(7)

        If NetProperties.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' Rebuilds the text with the same layout as AddNet_Click and updates the fins flag to
        ' match the chosen mode.
        If NetProperties.RadioButton5.Checked = True Then
            fins = False
            NetStr = "Host Link'" & NetProperties.ComboBox1.Text & "," & NetProperties.ComboBox2.Text & "," & NetProperties.ComboBox3.Text & ","

            If NetProperties.RadioButton1.Checked = True Then
                NetStr += "1,"
            Else
                NetStr += "2,"
            End If
            If NetProperties.RadioButton3.Checked = True Then
                NetStr += "7,"
            Else
                NetStr += "8,"
            End If

            NetStr &= NetProperties.ComboBox4.Text & "," & NetProperties.NumericUpDown2.Value & "," & NetProperties.NumericUpDown1.Value
        Else
            fins = True
            NetStr = "Fins '" & NetProperties.TextBox1.Text & "," & NetProperties.NumericUpDown3.Value & "," & NetProperties.NumericUpDown4.Value & "," & NetProperties.NumericUpDown5.Value & "," & NetProperties.NumericUpDown6.Value & "," & NetProperties.NumericUpDown8.Value
            NetStr &= "," & NetProperties.NumericUpDown2.Value & "," & NetProperties.NumericUpDown1.Value & "," & NetProperties.NumericUpDown7.Value
        End If

        ' Only the node text is replaced; child stations and groups stay attached.
        TreeView1.SelectedNode.Text = NetStr

        NetPropertDoldur()
    End Sub
    Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
        Me.Validate()
        StationProperties.TextBox1.BackColor = Color.White
        StationProperties.NumericUpDown5.BackColor = Color.White

        ' Proposes the first free "Station n" name and the lowest unused address.
        StationProperties.TextBox1.Text = StationNameBul()
        StationProperties.NumericUpDown5.Value = StationAdrBul()
        StationProperties.NumericUpDown6.Value = 2
' The dialog reopens until the name passes karekter and StationNameKontrol and the address passes
' StationAdrKontrol, or until the user cancels. The first failing field is shaded salmon.
RE:
        If StationProperties.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        If karekter(StationProperties.TextBox1.Text) = False Then
            StationProperties.TextBox1.BackColor = Color.Salmon
        ElseIf StationNameKontrol(StationProperties.TextBox1.Text) = False Then
            StationProperties.TextBox1.BackColor = Color.Salmon
        ElseIf StationAdrKontrol(StationProperties.NumericUpDown5.Value) = False Then
            StationProperties.NumericUpDown5.BackColor = Color.Salmon
        Else
            GoTo Satıreklen
        End If
        GoTo RE
Satıreklen:
        ' The station text is name'address,value, and StationAdrBul later reads the address as the
        ' first comma field.
        Dim StationStr As String = StationProperties.TextBox1.Text & "'" & StationProperties.NumericUpDown5.Value & "," & StationProperties.NumericUpDown6.Value
        ' Stations are always added under the first network.
        TreeView1.Nodes(0).Nodes.Add(StationStr)

        TreeView1.SelectedNode.Expand()
    End Sub
    ''' <summary>
    ''' Tries "Station 1", "Station 2" and so on, and restarts the scan whenever a station under any
    ''' network already uses the candidate name. For example, with Station 1 and Station 3 present,
    ''' it returns "Station 2".
    ''' </summary>
    Public Function StationNameBul()
        Dim first_name As String = "Station "
        Dim Ayir() As String
        Dim YeniIsim As String
        Dim index_ As Integer
Yeniat:
        index_ += 1
        YeniIsim = first_name & index_

        For p As Integer = 0 To TreeView1.Nodes.Count - 1
            For j As Integer = 0 To TreeView1.Nodes(p).Nodes.Count - 1
                Ayir = Split(TreeView1.Nodes(p).Nodes(j).Text, "'")

                If YeniIsim = Ayir(0) Then
                    GoTo Yeniat
                End If
            Next
        Next

        Return first_name & index_
    End Function
    ''' <summary>
    ''' Counts up from 0 and restarts the scan of all stations whenever one already has the
    ''' candidate as its address. For example, with addresses 0, 1 and 3 in use, it returns 2.
    ''' </summary>
    Public Function StationAdrBul()
        Dim Adress As Integer = -1
        Dim NetStr As String()
        Dim NetStr2 As String()
YeniAdd:
        Adress += 1
        For p As Integer = 0 To TreeView1.Nodes.Count - 1
            For j As Integer = 0 To TreeView1.Nodes(p).Nodes.Count - 1
                NetStr = Split(TreeView1.Nodes(p).Nodes(j).Text, "'")
                NetStr2 = Split(NetStr(1), ",")
                ' The address field is a string compared with an Integer, so the comparison relies
                ' on late-bound conversion of the text.
                If Adress = NetStr2(0) Then GoTo YeniAdd
            Next
        Next

        Return Adress
    End Function

End Class
