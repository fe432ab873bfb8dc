' Edits stations and groups held in a three-level tree (networks, then stations, then groups) and
' keeps the rows of DataGridView2 in step with it. A station node's text has the form
' "name'value,value" and a group node's text has the form "name'Cycle N". The code splits this
' text on the apostrophe and the comma to read the parts back. Renames and deletions first update
' or remove the matching DataGridView2 rows: column 0 holds the station text, column 1 the group
' name and column 2 the cycle text. The tree node is changed after that, and NodeOld_ is used to
' find the rows by their previous text. Each name and address is checked by karekter and the
' Kontrol functions before it is accepted.
Partial Public Class HostLink_
    Inherits System.Windows.Forms.UserControl

    Private Sub StationPropertiesTool_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StationPropertiesTool.Click
        Me.Validate()
        ' With this in force, any statement that throws is skipped and the next one runs, so a
        ' node text that is missing its apostrophe or comma leaves the fields unfilled without
        ' stopping the handler.
        On Error Resume Next
        If (fins = False) Then
            StationProperties.NumericUpDown5.Enabled = True
        Else
            StationProperties.NumericUpDown5.Enabled = False
        End If
        StationProperties.TextBox1.BackColor = System.Drawing.Color.White
        StationProperties.NumericUpDown5.BackColor = System.Drawing.Color.White
        Dim name As String
        ' Example: the node text "Press1'3,0" gives the name "Press1", then the values 3 and 0.
        Dim name_delim_() As String = Split(TreeView1.SelectedNode.Text, "'")
        StationProperties.TextBox1.Text = name_delim_(0)
        Dim ana_delim_() As String = Split(name_delim_(1), ",")
        StationProperties.NumericUpDown5.Value = ana_delim_(0)
        StationProperties.NumericUpDown6.Value = ana_delim_(1)
' The dialog is shown again after each rejected entry, with the offending field shaded Salmon,
' until the input passes all three checks or the dialog is not closed with OK.
kontrol:
        If StationProperties.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If karekter(StationProperties.TextBox1.Text) = False Then
                StationProperties.TextBox1.BackColor = System.Drawing.Color.Salmon
                GoTo kontrol
            End If
            If StationNameKontrol(StationProperties.TextBox1.Text) = False Then
                StationProperties.TextBox1.BackColor = System.Drawing.Color.Salmon
                GoTo kontrol
            End If
            If StationAdrKontrol(StationProperties.NumericUpDown5.Value) = False Then
                StationProperties.NumericUpDown5.BackColor = System.Drawing.Color.Salmon
                GoTo kontrol
            End If
            ' The node text is rebuilt in the same "name'value,value" form that the split above
            ' and the Kontrol functions read back.
            name = StationProperties.TextBox1.Text + "'" + CStr(StationProperties.NumericUpDown5.Value) + "," + CStr(StationProperties.NumericUpDown6.Value)
            ' The grid rows are renamed before the node text changes, because IstasyonChange
            ' matches rows by NodeOld_ rather than by the new name.
            IstasyonChange(name)
            TreeView1.SelectedNode.Text = name
        End If
    End Sub

    Private Sub DEleToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DEleToolStripMenuItem.Click
        Dim i As Integer
        Dim j As Integer
        Dim sec As Boolean
        Dim sl_delete() As Integer
        sec = MsgBox("If you want to delete station press ok.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok
        If sec = True Then
            ' The array gets RowCount + 1 slots, which is room for every row to match. j starts at
            ' 0, the Integer default, and counts the matches.
            ReDim sl_delete(DataGridView2.RowCount)
            For i = 0 To DataGridView2.RowCount - 1
                sec = TreeView1.SelectedNode.Text = DataGridView2.Rows(i).Cells(0).Value
                If sec = True Then
                    sl_delete(j) = i
                    j = j + 1
                End If
            Next
            ' The rows are removed from the last match back to the first, so the indices still to
            ' be removed stay valid. Example: if rows 1 and 3 match, row 3 is removed, then row 1.
            j = j - 1
            For i = 0 To j
                DataGridView2.Rows.Remove(DataGridView2.Rows(sl_delete(j - i)))
            Next
            TreeView1.SelectedNode.Remove()
            DataGridView1.Rows.Clear()
            ' After the station is gone, the first root node is selected and reloaded through
            ' NetworkGetir, and SelectNode is set to 0 to match it.
            TreeView1.SelectedNode = TreeView1.Nodes(0)
            NetworkGetir()
            SelectNode = 0
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the name is unchanged from the selected node's own name. Otherwise it
    ''' returns False if any station in any network already has that name before its apostrophe.
    ''' </summary>
    Public Function StationNameKontrol(ByVal isim As String)
        Dim name_delim_() As String
        Dim i As Integer
        Dim j As Integer

        name_delim_ = Split(TreeView1.SelectedNode.Text, "'")
        If isim = name_delim_(0) Then
            Return True
        Else
            For i = 0 To TreeView1.Nodes.Count - 1
                For j = 0 To TreeView1.Nodes(i).Nodes.Count - 1
                    name_delim_ = Split(TreeView1.Nodes(i).Nodes(j).Text, "'")
                    If isim = name_delim_(0) Then
                        Return False
                    End If
                Next
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Compares only the first value after the apostrophe of every station except the selected one,
    ''' which is skipped by matching its full text. It returns False on the first station that has
    ''' the same value.
    ''' </summary>
    Public Function StationAdrKontrol(ByVal isim As String)
        Dim i As Integer
        Dim j As Integer
        Dim ana_delim_() As String
        Dim name_delim_() As String
        For i = 0 To TreeView1.Nodes.Count - 1
            For j = 0 To TreeView1.Nodes(i).Nodes.Count - 1
                If TreeView1.Nodes(i).Nodes(j).Text <> TreeView1.SelectedNode.Text Then
                    name_delim_ = Split(TreeView1.Nodes(i).Nodes(j).Text, "'")
                    ana_delim_ = Split(name_delim_(1), ",")
                    If isim = ana_delim_(0) Then
                        Return False
                    End If
                End If
            Next
        Next
        Return True
    End Function

    Private Sub IstasyonChange(ByVal name As String)
        Dim i As Integer
        For i = 0 To DataGridView2.RowCount - 1
            ' Rows whose first cell holds the previous station text get the new text. Rows that
            ' match nothing are left as they are.
            If NodeOld_ = DataGridView2.Rows(i).Cells(0).Value Then
                DataGridView2.Rows(i).Cells(0).Value = name
            End If
        Next
    End Sub

    Private Sub AddGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddGroup.Click
        Dim i, j As Integer
        For i = 0 To TreeView1.Nodes.Count - 1
            For j = 0 To TreeView1.Nodes(i).Nodes.Count - 1
                ' The group is added under whichever station node carries the selected node's
                ' text. Its name comes from GroupNameBul, so it does not clash with any existing
                ' group, and it starts at "Cycle 1".
                If TreeView1.SelectedNode.Text = TreeView1.Nodes(i).Nodes(j).Text Then
                    TreeView1.Nodes(i).Nodes(j).Nodes.Add(GroupNameBul() & "'Cycle 1")
                End If
            Next
        Next
        TreeView1.SelectedNode.Expand()
    End Sub
    Private Sub DeleteGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteGroup.Click
        DataGridView1.Rows.Clear()
        ' The grid is cleared and GroupGotur runs while the group node is still selected, because
        ' both rely on the current selection.
        GroupGotur(TreeView1.SelectedNode.Text)
        ' The node to fall back to is saved before the removal: the group above this one, or the
        ' station if this was the first group.
        Dim onceki_ As TreeNode = If(TreeView1.SelectedNode.PrevNode, TreeView1.SelectedNode.Parent)
        TreeView1.SelectedNode.Remove()
        ' Mono selects no node after removing the tree's last node; the one before it is taken then.
        If TreeView1.SelectedNode Is Nothing Then TreeView1.SelectedNode = onceki_
        ' When the selection falls on a station, the grid becomes read-only for its first three
        ' columns, with no rows to add or delete, and is loaded with that station's data.
        If TreeView1.SelectedNode.Level = 1 Then
            DataGridView1.Columns(0).ReadOnly = True
            DataGridView1.Columns(1).ReadOnly = True
            DataGridView1.Columns(2).ReadOnly = True
            DataGridView1.AllowUserToAddRows = False
            DataGridView1.AllowUserToDeleteRows = False
            StationGetir(TreeView1.SelectedNode.Text)
            SelectNode = 1
        End If
    End Sub

    Private Sub CycleSec_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CycleSec.Click
        CycleSec.BackColor = System.Drawing.Color.LemonChiffon
        ' Mono closes the menu on Enter in the box and raises Click instead of KeyDown.
        If GroupMenu.Visible = False Then CycleSec_KeyDown(sender, New KeyEventArgs(Keys.Enter))
    End Sub

    Private Sub CycleSec_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles CycleSec.KeyDown
        Dim ana_delim_() As String
        If Not e.KeyData = Keys.Enter Then Exit Sub
        If integer_kontrol("Usigned int16", CycleSec.Text) = False Then Exit Sub
        ' The text has already passed the unsigned 16-bit integer check, so comparing it with
        ' numbers here is safe. Example: "0" and "20000" are both rejected and shaded Salmon.
        If CycleSec.Text < 1 Or CycleSec.Text > 10000 Then
            CycleSec.BackColor = System.Drawing.Color.Salmon
            Exit Sub
        End If
        CycleSec.BackColor = System.Drawing.Color.LightGreen
        ' GroupCycChange must run before the node text is rewritten, because it finds the rows
        ' through the group name held in NodeOld_.
        GroupCycChange()
        ana_delim_ = Split(TreeView1.SelectedNode.Text, "'")
        TreeView1.SelectedNode.Text = ana_delim_(0) + "'Cycle " + CycleSec.Text
        ' NodeOld_ is set to the new text so that the next edit of this group matches the rows by
        ' its current name.
        NodeOld_ = TreeView1.SelectedNode.Text
    End Sub
    Private Sub CycleSec_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles CycleSec.Validated
        Dim ana_delim_() As String
        If integer_kontrol("Usigned int16", CycleSec.Text) = False Then Exit Sub
        ' On leaving the box the accepted cycle range is 1 to 10000, as on Enter.
        If CycleSec.Text < 1 Or CycleSec.Text > 10000 Then
            CycleSec.BackColor = System.Drawing.Color.Salmon
            Exit Sub
        End If
        CycleSec.BackColor = System.Drawing.Color.LightGreen
        GroupCycChange()
        ana_delim_ = Split(TreeView1.SelectedNode.Text, "'")
        TreeView1.SelectedNode.Text = ana_delim_(0) + "'Cycle " + CycleSec.Text
        NodeOld_ = TreeView1.SelectedNode.Text
    End Sub
    ''' <summary>
    ''' Sets the cycle column to "Cycle N" on every row whose group-name column equals the name part
    ''' of NodeOld_. Example: with NodeOld_ = "Group 2'Cycle 1" and the box holding 50, the rows for
    ''' "Group 2" get "Cycle 50".
    ''' </summary>
    Private Sub GroupCycChange()
        Dim i As Integer
        Dim ana_delim_() As String = Split(NodeOld_, "'")
        For i = 0 To DataGridView2.RowCount - 1
            If ana_delim_(0) = DataGridView2.Rows(i).Cells(1).Value Then
                DataGridView2.Rows(i).Cells(2).Value = "Cycle " + CycleSec.Text
            End If
        Next
    End Sub

    Private Sub NameSec_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NameSec.Click
        NameSec.BackColor = System.Drawing.Color.LemonChiffon
        ' Mono closes the menu on Enter in the box and raises Click instead of KeyDown.
        If GroupMenu.Visible = False Then NameSec_KeyDown(sender, New KeyEventArgs(Keys.Enter))
    End Sub

    Private Sub NameSec_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles NameSec.KeyDown
        Dim name_delim_() As String
        If Not e.KeyData = Keys.Enter Then Exit Sub
        ' An empty or illegal name is ignored without shading; karekter has already raised
        ' GenericErr_ with the offending character.
        If karekter(NameSec.Text) = False Then Exit Sub
        If GroupNameKontrol(NameSec.Text) = False Then
            NameSec.BackColor = System.Drawing.Color.Salmon
            Exit Sub
        End If
        NameSec.BackColor = System.Drawing.Color.LightGreen
        ' The grid rows are renamed first, while NodeOld_ still holds the old group name. The
        ' cycle part after the apostrophe is then kept unchanged in the node text.
        GroupNameChange()
        name_delim_ = Split(TreeView1.SelectedNode.Text, "'")
        TreeView1.SelectedNode.Text = NameSec.Text + "'" + name_delim_(1)
        NodeOld_ = TreeView1.SelectedNode.Text
    End Sub

    Private Sub NameSec_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles NameSec.Validated
        Dim name_delim_() As String
        If karekter(NameSec.Text) = False Then Exit Sub
        If GroupNameKontrol(NameSec.Text) = False Then
            NameSec.BackColor = System.Drawing.Color.Salmon
            Exit Sub
        End If
        NameSec.BackColor = System.Drawing.Color.LightGreen
        GroupNameChange()
        name_delim_ = Split(TreeView1.SelectedNode.Text, "'")
        TreeView1.SelectedNode.Text = NameSec.Text + "'" + name_delim_(1)
        NodeOld_ = TreeView1.SelectedNode.Text
    End Sub
    ''' <summary>
    ''' Sets column 1 to the new name on every row whose column 1 equals the old name taken from
    ''' NodeOld_.
    ''' </summary>
    Private Sub GroupNameChange()
        Dim i As Integer
        Dim name_delim_() As String = Split(NodeOld_, "'")
        For i = 0 To DataGridView2.RowCount - 1
            If name_delim_(0) = DataGridView2.Rows(i).Cells(1).Value Then
                DataGridView2.Rows(i).Cells(1).Value = NameSec.Text
            End If
        Next
    End Sub
    Public Function GroupNameBul()
        Dim index_ As Integer
        Dim first_name As String = "Group "
        Dim name As String
        Dim name_delim_() As String
        Dim i, j, k As Integer
again:
        ' index_ starts at 0, so "Group 1" is tried first. Each clash jumps back here to try the
        ' next number and scan the whole tree again. Example: with "Group 1" and "Group 2" in use,
        ' the result is "Group 3".
        index_ = index_ + 1
        name = first_name + CStr(index_)
        For i = 0 To TreeView1.Nodes.Count - 1 'Ağlar
            For j = 0 To TreeView1.Nodes(i).Nodes.Count - 1 'Stationlar
                For k = 0 To TreeView1.Nodes(i).Nodes(j).Nodes.Count - 1 'Groupler
                    name_delim_ = Split(TreeView1.Nodes(i).Nodes(j).Nodes(k).Text, "'")
                    If name = name_delim_(0) Then GoTo again
                Next
            Next
        Next
        Return first_name + CStr(index_)
    End Function
    ''' <summary>
    ''' Works like StationNameKontrol, but one level deeper: keeping the selected group's own name
    ''' is allowed, and any other group anywhere in the tree with the same name is a clash.
    ''' </summary>
    Public Function GroupNameKontrol(ByVal isim As String)
        Dim name_delim_() As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        name_delim_ = Split(TreeView1.SelectedNode.Text, "'")
        If isim = name_delim_(0) Then
            Return True
        Else
            For i = 0 To TreeView1.Nodes.Count - 1 'ag
                For j = 0 To TreeView1.Nodes(i).Nodes.Count - 1 'istasyon
                    For k = 0 To TreeView1.Nodes(i).Nodes(j).Nodes.Count - 1 'group
                        name_delim_ = Split(TreeView1.Nodes(i).Nodes(j).Nodes(k).Text, "'")
                        If isim = name_delim_(0) Then
                            Return False
                        End If
                    Next
                Next
            Next
        End If
        Return True
    End Function
    Public Function karekter(ByVal str As String)
        Dim i As Integer
        ' An empty name is rejected at once, without raising an error event.
        If str = "" Then Return False
        For i = 1 To str.Length
            ' The comma and the apostrophe are the separators inside node text, so a name that
            ' held either one would split wrongly later.
            If Mid(str, i, 1) = "," Then GoTo err
            If Mid(str, i, 1) = "'" Then GoTo err
            If Mid(str, i, 1) = "/" Then GoTo err
            If Mid(str, i, 1) = "\" Then GoTo err
            If Mid(str, i, 1) = Chr(2) Then GoTo err
            If Mid(str, i, 1) = "¶" Then GoTo err
        Next
        Return True
err:
        ' i still points at the first illegal character, so the message names it. Example: "A,B"
        ' stops at i = 2 and reports ", Illegal Character".
        str = Mid(str, i, 1) & " Illegal Character"
        RaiseEvent GenericErr_(Me, str)
        Return False
    End Function

End Class
