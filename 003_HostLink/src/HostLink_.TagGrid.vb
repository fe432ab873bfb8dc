' Keeps the control's tag grids in step with the tree and gives DataGridView1 row editing through
' a context menu and keyboard shortcuts. TagDiz rebuilds DataGridView2 from the rows that the
' first root node's children and sub-nodes still name. Cut, copy, paste, insert and delete on
' DataGridView1 share rows through the clipboard under the "Host_Row" format, and each editing
' action ends by calling HataKontrol. Menu actions are gated by the shared Connect.Enabled,
' SelectNode and DataGridMenuEnb state. CopyTagNameKontrol and TagNameBul treat DataGridView1
' column 1, DataGridView2 column 4 and NotAvaTagName together as the set of names already taken.
Partial Public Class HostLink_
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' This keeps only the DataGridView2 rows whose cell 0 matches a child of the first root node
    ''' and whose cell 1 matches one of that child's sub-nodes. The kept rows come back in tree
    ''' order, not in their earlier grid order. A row is kept once, under the first of two
    ''' sub-nodes of one name.
    ''' </summary>
    Private Sub TagDiz()
        ' With an empty tree the grid is left as it is; otherwise it is always cleared and
        ' refilled, so rows with no match in the tree are dropped.
        If TreeView1.Nodes.Count >= 1 Then
            ' Staging buffer with one column of twelve slots per grid row; ACK is the next free
            ' column, and because Alındı lets each row be taken once, ACK never exceeds RowCount.
            Dim DeğerDiz(11, DataGridView2.RowCount - 1) As String
            Dim Alındı(DataGridView2.RowCount - 1) As Boolean
            Dim ACK As Integer
            For i = 0 To TreeView1.Nodes(0).Nodes.Count - 1
                For u = 0 To TreeView1.Nodes(0).Nodes(i).Nodes.Count - 1
                    For j = 0 To DataGridView2.RowCount - 1
                        If TreeView1.Nodes(0).Nodes(i).Text = DataGridView2.Rows(j).Cells(0).Value Then
                            ' Only the text before the first apostrophe is compared, so a sub-node
                            ' "Speed'1" matches a cell 1 value of "Speed".
                            Dim Splt_name = Split(TreeView1.Nodes(0).Nodes(i).Nodes(u).Text, "'")
                            If Splt_name(0) = DataGridView2.Rows(j).Cells(1).Value And Not Alındı(j) Then
                                Alındı(j) = True
                                DeğerDiz(0, ACK) = DataGridView2.Rows(j).Cells(0).Value
                                DeğerDiz(1, ACK) = DataGridView2.Rows(j).Cells(1).Value
                                DeğerDiz(2, ACK) = DataGridView2.Rows(j).Cells(2).Value
                                DeğerDiz(3, ACK) = DataGridView2.Rows(j).Cells(3).Value
                                DeğerDiz(4, ACK) = DataGridView2.Rows(j).Cells(4).Value
                                DeğerDiz(5, ACK) = DataGridView2.Rows(j).Cells(5).Value
                                DeğerDiz(6, ACK) = DataGridView2.Rows(j).Cells(6).Value
                                DeğerDiz(7, ACK) = DataGridView2.Rows(j).Cells(7).Value
                                ' Slots 8 to 11 keep the error texts of cells 3, 4, 5 and 7 so
                                ' their markers survive the rebuild; cell 6 has none saved.
                                DeğerDiz(8, ACK) = DataGridView2.Rows(j).Cells(3).ErrorText
                                DeğerDiz(9, ACK) = DataGridView2.Rows(j).Cells(4).ErrorText
                                DeğerDiz(10, ACK) = DataGridView2.Rows(j).Cells(5).ErrorText
                                DeğerDiz(11, ACK) = DataGridView2.Rows(j).Cells(7).ErrorText
                                ACK = ACK + 1
                            End If

                        End If
                    Next
                Next
            Next
            ' Rows are written back in the order they were kept, which follows the tree loops.
            DataGridView2.Rows.Clear()
            For i = 0 To ACK - 1
                DataGridView2.Rows.Add()
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(0).Value = DeğerDiz(0, i)
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(1).Value = DeğerDiz(1, i)
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(2).Value = DeğerDiz(2, i)
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(3).Value = DeğerDiz(3, i)
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(4).Value = DeğerDiz(4, i)
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(5).Value = DeğerDiz(5, i)
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(6).Value = DeğerDiz(6, i)
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(7).Value = DeğerDiz(7, i)
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(3).ErrorText = DeğerDiz(8, i)
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(4).ErrorText = DeğerDiz(9, i)
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(5).ErrorText = DeğerDiz(10, i)
                DataGridView2.Rows(DataGridView2.RowCount - 1).Cells(7).ErrorText = DeğerDiz(11, i)
            Next
        End If
    End Sub

    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged
        ' CurrentCellAddress gives -1 for both X and Y when no cell is current, so col and row can
        ' hold -1.
        col = DataGridView1.CurrentCellAddress.X
        row = DataGridView1.CurrentCellAddress.Y
    End Sub

    Private Sub DataGridView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Connect.Enabled Then
                If SelectNode = 2 Then

                    ' The four items start disabled so they stay off unless the check below finds
                    ' a selected row; the Paste item is not touched.
                    Insert.Enabled = False
                    CutToolStripMenuItem.Enabled = False
                    CopyToolStripMenuItem.Enabled = False
                    DeleteToolStripMenuItem.Enabled = False

                    Dim SelectedRowCount As Integer
                    ' With one row or fewer the count is skipped and the items stay disabled; a
                    ' row counts when it is selected whole or only its first cell is.
                    If DataGridView1.RowCount > 1 Then
                        For Index As Integer = 0 To DataGridView1.RowCount - 1
                            If DataGridView1.Rows(Index).Selected Or DataGridView1.Rows(Index).Cells(0).Selected Then
                                SelectedRowCount = SelectedRowCount + 1
                            End If
                        Next
                        If SelectedRowCount > 0 Then
                            Insert.Enabled = True
                            CutToolStripMenuItem.Enabled = True
                            CopyToolStripMenuItem.Enabled = True
                            DeleteToolStripMenuItem.Enabled = True
                        End If
                    End If

                    ' The enabling above happens either way; only showing the menu at the
                    ' pointer's screen position depends on DataGridMenuEnb.
                    If DataGridMenuEnb Then
                        DataGridMenu.Show(MousePosition)
                    End If

                End If
            End If
        End If
    End Sub

    Private Sub DataGridView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataGridView1.KeyPress
        If DataGridMenuEnb Then
            If Connect.Enabled Then
                If SelectNode = 2 Then

                    ' Unlike the mouse handler this only enables items and never disables them, so
                    ' they keep whatever state they had before.
                    If DataGridView1.RowCount > 1 Then
                        Dim SelectedRowCount As Integer
                        For Index As Integer = 0 To DataGridView1.RowCount - 1
                            If DataGridView1.Rows(Index).Selected Or DataGridView1.Rows(Index).Cells(0).Selected Then
                                SelectedRowCount = SelectedRowCount + 1
                            End If
                        Next
                        If SelectedRowCount > 0 Then
                            Insert.Enabled = True
                            CutToolStripMenuItem.Enabled = True
                            CopyToolStripMenuItem.Enabled = True
                            DeleteToolStripMenuItem.Enabled = True
                        End If
                    End If
                    ' 3, 24 and 22 are the control characters that Ctrl+C, Ctrl+X and Ctrl+V
                    ' produce, and each one runs the matching menu item's Click handler.
                    If Me.Asc(e.KeyChar) = "3" Then
                        CopyToolStripMenuItem.PerformClick()
                    End If
                    If Me.Asc(e.KeyChar) = "24" Then
                        CutToolStripMenuItem.PerformClick()
                    End If
                    If Me.Asc(e.KeyChar) = "22" Then
                        PasteToolStripMenuItem.PerformClick()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub Insert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Insert.Click
        ' Errors are ignored, such as Insert failing when no cell is current and Y is -1;
        ' HataKontrol still runs.
        On Error Resume Next
        DataGridView1.Rows.Insert(DataGridView1.CurrentCellAddress.Y)
        HataKontrol()
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        ' Copy has to run first, because delete removes the selected rows that copy reads.
        CopyToolStripMenuItem.PerformClick()
        DeleteToolStripMenuItem.PerformClick()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        ' Two selected rows a,b,c,d,e and f,g,h,i,j give the header, then "a" Chr(2) "b" … "e¶",
        ' then "f" … "j¶"; with nothing selected only the header is stored.
        Dim CopyData As String = "CopyRow_WinTr¶"
        ' The loop stops at RowCount - 2, so the last grid row is never copied.
        For j = 0 To DataGridView1.RowCount - 2
            If DataGridView1.Rows(j).Selected Or DataGridView1.Rows(j).Cells(0).Selected Then
                CopyData &= DataGridView1.Rows(j).Cells(0).Value & Chr(2) & DataGridView1.Rows(j).Cells(1).Value & Chr(2) & DataGridView1.Rows(j).Cells(2).Value & Chr(2) & DataGridView1.Rows(j).Cells(3).Value & Chr(2) & DataGridView1.Rows(j).Cells(4).Value & "¶"
            End If
        Next
        Clipboard.SetData("Host_Row", CopyData)
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        ' Any error jumps to Cik, so HataKontrol runs anyway and rows already inserted stay; a row
        ' string with fewer than five fields is one such error.
        On Error GoTo Cik
        Dim CopyData As String = Clipboard.GetData("Host_Row")
        Dim PastRowIndex As Integer = DataGridView1.CurrentCellAddress.Y
        ' Without "Host_Row" data GetData gives Nothing, and Split then returns a single empty
        ' string, so the header test fails and nothing is pasted.
        Dim CopyArray = Split(CopyData, "¶")
        If CopyArray(0) = "CopyRow_WinTr" Then
            ' The trailing ¶ leaves an empty last element: "H¶r1¶r2¶" splits into four parts and i
            ' runs over 1 and 2 only.
            For i = 1 To CopyArray.Length - 2
                DataGridView1.Rows.Insert(PastRowIndex)
                Dim Columnparsing() As String
                Columnparsing = Split(CopyArray(i), Chr(2))
                DataGridView1.Rows(PastRowIndex).Cells(0).Value = Columnparsing(0)
                DataGridView1.Rows(PastRowIndex).Cells(1).Value = CopyTagNameKontrol(Columnparsing(1))
                DataGridView1.Rows(PastRowIndex).Cells(2).Value = Columnparsing(2)
                DataGridView1.Rows(PastRowIndex).Cells(3).Value = Columnparsing(3)
                DataGridView1.Rows(PastRowIndex).Cells(4).Value = Columnparsing(4)
                ' Raising the index keeps pasted rows in their copied order, all above the row
                ' that was current.
                PastRowIndex = PastRowIndex + 1
            Next
        End If
Cik:
        HataKontrol()
    End Sub

    ''' <summary>
    ''' Returns Orj_name, or the first Orj_name followed by 1, 2, 3 … that no DataGridView1 column 1
    ''' cell, DataGridView2 column 4 cell or NotAvaTagName entry holds.
    ''' </summary>
    Public Function CopyTagNameKontrol(ByVal Orj_name As String)
        Dim newname As Integer
        Dim Tagname As String
        Dim TRtag As New ArrayList
        Dim Hosttag As New ArrayList
        For i = 0 To DataGridView1.RowCount - 1
            TRtag.Add(DataGridView1.Rows(i).Cells(1).Value)
        Next
        For i = 0 To DataGridView2.RowCount - 1
            Hosttag.Add(DataGridView2.Rows(i).Cells(4).Value)
        Next
        Tagname = Orj_name
reset:
        ' ArrayList.IndexOf uses Equals, so the match is exact and case counts.
        If TRtag.IndexOf(Tagname) <> -1 OrElse Hosttag.IndexOf(Tagname) <> -1 OrElse Array.IndexOf(NotAvaTagName, Tagname) <> -1 Then
            newname = newname + 1
            ' The counter is appended to the original name, not the last candidate: with "Temp"
            ' and "Temp1" taken, the result is "Temp2".
            Tagname = Orj_name & newname
            GoTo reset
        End If
        Return Tagname
    End Function

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Dim Dizi(DataGridView1.RowCount) As Integer
        Dim ACK As Integer
        ' Indices are gathered in ascending order, excluding the last row as copy does.
        For i = 0 To DataGridView1.RowCount - 2
            If DataGridView1.Rows(i).Selected Or DataGridView1.Rows(i).Cells(0).Selected Then
                Dizi(ACK) = i
                ACK = ACK + 1
            End If
        Next
        ' Removing from the highest index down keeps lower indices valid: with Dizi holding 1 and
        ' 4, row 4 goes first, then row 1.
        For i = 1 To ACK
            DataGridView1.Rows.Remove(DataGridView1.Rows(Dizi(ACK - i)))
        Next
        HataKontrol()
    End Sub

    ''' <summary>
    ''' Runs HataKontrol after every edit; for the new row BeginInvoke defers it until the current
    ''' event has finished.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        ' Mono ends the edit of the new row before it appends the next new row.
        If e.RowIndex = DataGridView1.NewRowIndex Then BeginInvoke(New MethodInvoker(AddressOf HataKontrol)) Else HataKontrol()
    End Sub

    ''' <summary>
    ''' Returns "Tag_" followed by one more than the largest numeric suffix in DataGridView1 column
    ''' 1, DataGridView2 column 4 and NotAvaTagName, giving "Tag_1" when none exist.
    ''' </summary>
    Public Function TagNameBul()
        Dim sayi As String
        Dim max As Integer
        Dim HostMax As Integer
        Dim NotAvamax As Integer
        For i = 0 To DataGridView1.RowCount - 1
            ' In Visual Basic an empty value compares equal to "", so empty cells are skipped
            ' before ToString is reached.
            If DataGridView1.Rows(i).Cells(1).Value <> "" Then
                If DataGridView1.Rows(i).Cells(1).Value.ToString.StartsWith("Tag_") Then
                    If DataGridView1.Rows(i).Cells(1).Value.ToString.Length > 4 Then
                        ' Mid from position 5 takes the text after "Tag_": "Tag_12" gives "12".
                        sayi = Mid(DataGridView1.Rows(i).Cells(1).Value, 5, DataGridView1.Rows(i).Cells(1).Value.ToString.Length - 4)
                        If IsNumeric(sayi) Then
                            ' The string is compared numerically; since max starts at 0, only
                            ' suffixes above zero raise it.
                            If sayi > max Then
                                max = sayi
                            End If
                        End If
                    End If
                End If
            End If
        Next
        For i = 0 To DataGridView2.RowCount - 1
            If DataGridView2.Rows(i).Cells(4).Value <> "" Then
                If DataGridView2.Rows(i).Cells(4).Value.ToString.StartsWith("Tag_") Then
                    If DataGridView2.Rows(i).Cells(4).Value.ToString.Length > 4 Then
                        sayi = Mid(DataGridView2.Rows(i).Cells(4).Value, 5, DataGridView2.Rows(i).Cells(4).Value.ToString.Length - 4)
                        If IsNumeric(sayi) Then
                            If sayi > HostMax Then
                                HostMax = sayi
                            End If
                        End If
                    End If
                End If
            End If
        Next
        For i = 0 To NotAvaTagName.Count - 1
            If NotAvaTagName(i) <> "" Then
                If NotAvaTagName(i).StartsWith("Tag_") Then
                    If NotAvaTagName(i).Length > 4 Then
                        sayi = Mid(NotAvaTagName(i), 5, NotAvaTagName(i).Length - 4)
                        If IsNumeric(sayi) Then
                            If sayi > NotAvamax Then
                                NotAvamax = sayi
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' Ties go to the earlier list: with max 3, HostMax 7 and NotAvamax 5 the first test fails
        ' and the second returns "Tag_8".
        If max >= HostMax Then
            If max >= NotAvamax Then
                Return "Tag_" & max + 1
            End If
        End If
        If HostMax >= max Then
            If HostMax >= NotAvamax Then
                Return "Tag_" & HostMax + 1
            End If
        End If
        Return "Tag_" & NotAvamax + 1
    End Function

End Class
