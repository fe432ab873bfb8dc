' Validates and normalizes the HostLink tag grid, and saves, creates and opens its project files.
' HataKontrol has two modes. While Connect is enabled it checks every row of DataGridView1 for
' address, name, type and values. Otherwise it checks only the edited cell at row/col, copies the
' result to the matching DataGridView2 row, and marks a free YazVar slot for that row. Kaydet
' writes a flag header, the three-level tree and the DataGridView2 rows as ¶-separated lines.
' FileName_ is shared by the file handlers, and an empty FileName_ sends Save through SaveAs.
Imports System.IO
Imports System.IO.Ports
Imports System.Text.Encoding
Imports System.Timers
Imports System.Text


Partial Public Class HostLink_
    Inherits System.Windows.Forms.UserControl

    Public Event GenericErr As GenericErr_EventHandler

    ''' <summary>
    ''' Rows that fail validation are not removed; each error is shown as the cell's ErrorText, and
    ''' fixable input is rewritten in place.
    ''' </summary>
    Private Sub HataKontrol()
        Dim i, s, satırSayısı, EK As Integer
        Dim adresTurFormat As String
        Dim word1, TopNode, hedef As String()
        Dim ValueOk As Boolean
        ' Any runtime error before the row loop, or in the edited-cell branch, jumps to label 200
        ' and ends the sub with no message. One such case is having no selected tree node.
        On Error GoTo 200

        ' Tag Count Review
        TagCount.Text = DataGridView2.RowCount


        ' Only TopNode(0), the node text before the first apostrophe, is used, in the group
        ' duplicate check below.
        TopNode = Split(TreeView1.SelectedNode.Text, "'")

        If Connect.Enabled = True Then
            EK = 1
            ' With user row adding on, the grid shows an empty new row last. Subtracting 2 keeps
            ' it out of both loops, which run to RowCount - EK inclusive.
            If DataGridView1.AllowUserToAddRows = True Then EK = 2

            ' EkranList is a snapshot of row names taken before the loop, so names filled in by
            ' TagNameBul during this pass are not in it.
            Dim EkranList As New ArrayList
            Dim TempToolList As New ArrayList
            Dim TempAdress, TempValue As String

            ' Control of Screen
            satırSayısı = DataGridView1.RowCount - EK ' added and last line protection
            For i = 0 To satırSayısı
                EkranList.Add(DataGridView1.Rows(i).Cells(1).Value)
            Next

            'load data
            For i = 0 To DataGridView2.RowCount - 1 'added and last line protection
                TempToolList.Add(DataGridView2.Rows(i).Cells(4).Value)
            Next


            ' Control of Screen
            satırSayısı = DataGridView1.RowCount - EK ' added and last line protection
            ' Per row, the address is checked first; a bad address skips the rest of that row
            ' through Continue For.
            For i = 0 To satırSayısı

                ' TempValue records the address width found below: 1 is a bit address, 2 a single
                ' word, 3 a double word. It drives both the auto-filled type and the allowed
                ' types.
                TempValue = ""
                DataGridView1.Rows(i).Cells(0).ErrorText = String.Empty
                DataGridView1.Rows(i).Cells(1).ErrorText = String.Empty
                DataGridView1.Rows(i).Cells(2).ErrorText = String.Empty
                DataGridView1.Rows(i).Cells(4).ErrorText = String.Empty

                '---- TagName test Screen
                ' Adress Test
                On Error GoTo 100
                ' Inside the address part, a runtime error such as a failed numeric conversion
                ' also lands on label 100.
                TempAdress = DataGridView1.Rows(i).Cells(0).Value
                If TempAdress = "" Or Mid(TempAdress, 1, 1) = " " Then GoTo 100

                ' I-Input Adress Conversation
                For s = 1 To TempAdress.Length
                    ' Both branches make the character uppercase; the Mid statement replaces it
                    ' inside TempAdress.
                    If Mid(TempAdress, s, 1) = "i" Then
                        Mid(TempAdress, s, 1) = "I"
                    Else
                        Mid(TempAdress, s, 1) = Mid(TempAdress, s, 1).ToUpper
                    End If
                Next

                ' The shortest address accepted is a two-letter area plus at least one more
                ' character.
                If TempAdress.Length < 3 Then GoTo 100
                adresTurFormat = Mid(TempAdress, 1, 2)

                If adresTurFormat <> "IO" And adresTurFormat <> "LR" And adresTurFormat <> "HR" And _
                    adresTurFormat <> "AR" And adresTurFormat <> "DM" And adresTurFormat <> "WR" And _
                    adresTurFormat <> "IR" Then GoTo 100

                ' A D in third place selects the double-word form, for example "DMD" followed by a
                ' number.
                If Mid(TempAdress, 3, 1) = "D" Then

                    ' Input such as "DMD100" becomes "DMD 100", so the split below yields exactly
                    ' the area and the number.
                    If Mid(TempAdress, 4, 1) <> " " Then TempAdress = Mid(TempAdress, 1, 3) & " " & Mid(TempAdress, 4, TempAdress.Length)

                    ' Duzeltmeler ayrac boluyor
                    TempValue = 3
                    word1 = Split(TempAdress, " ")
                    If word1.Length <> 2 Then GoTo 100

                    If IsNumeric(word1(1)) = False Then GoTo 100
                    If word1(1) < 0 Then GoTo 100
                    ' Each double-word limit sits below the matching single-word limit, for
                    ' example I 6142 against 6143 and D 9997 against 9999.
                    If TempAdress.StartsWith("I") = True Then
                        If word1(1) > 6142 Then GoTo 100
                    ElseIf TempAdress.StartsWith("L") = True Then
                        If word1(1) > 61 Then GoTo 100
                    ElseIf TempAdress.StartsWith("H") = True Then
                        If word1(1) > 97 Then GoTo 100
                    ElseIf TempAdress.StartsWith("A") = True Then
                        If word1(1) > 509 Then GoTo 100
                    ElseIf TempAdress.StartsWith("D") = True Then
                        If word1(1) > 9997 Then GoTo 100
                    ElseIf TempAdress.StartsWith("W") = True Then
                        If word1(1) > 510 Then GoTo 100
                    Else
                        GoTo 100
                    End If

                    ' A double-word address cannot carry a bit part, so any "." rejects it.
                    hedef = Split(word1(1), ".")
                    If hedef.Length > 1 Then GoTo 100

                Else
                    ' Input such as "dm100" has been uppercased to "DM100" and becomes "DM 100"
                    ' here.
                    If Mid(TempAdress, 3, 1) <> " " Then TempAdress = Mid(TempAdress, 1, 2) & " " & Mid(TempAdress, 3, TempAdress.Length)

                    word1 = Split(TempAdress, " ")
                    If word1.Length <> 2 Then GoTo 100

                    hedef = Split(word1(1), ".")
                    ' hedef(0) is the word number and hedef(1), if present, the bit number.
                    If IsNumeric(hedef(0)) = False Then GoTo 100
                    If hedef(0) < 0 Then GoTo 100
                    If TempAdress.StartsWith("I") = True Then
                        If hedef(0) > 6143 Then GoTo 100
                    ElseIf TempAdress.StartsWith("L") = True Then
                        If hedef(0) > 63 Then GoTo 100
                    ElseIf TempAdress.StartsWith("H") = True Then
                        If hedef(0) > 99 Then GoTo 100
                    ElseIf TempAdress.StartsWith("A") = True Then
                        If hedef(0) > 511 Then GoTo 100
                    ElseIf TempAdress.StartsWith("D") = True Then
                        If hedef(0) > 9999 Then GoTo 100
                    ElseIf TempAdress.StartsWith("W") = True Then
                        If hedef(0) > 511 Then GoTo 100
                    Else
                        GoTo 100
                    End If

                    ' With no bit part, the address is a word. For "DM 100", hedef = {"100"}, 100
                    ' ≤ 9999, so TempValue = 2.
                    If hedef.Length = 1 Then
                        TempValue = 2
                    Else
                        TempValue = 1
                        If IsNumeric(hedef(1)) = False Then GoTo 100
                        If hedef(1) < 0 Then GoTo 100
                        If hedef(1) > 15 Then GoTo 100
                        ' A one-digit bit is padded to two digits. "IO 10.5" splits into "IO 10"
                        ' and "5" and becomes "IO 10.05"; "IO 10.05" is left unchanged.
                        If hedef(1).Length < 2 Then
                            word1 = Split(TempAdress, ".")
                            TempAdress = word1(0) & ".0" & hedef(1)
                        End If
                    End If
                End If

                ' The normalized address is written back, so later passes see it already in
                ' canonical form.
                DataGridView1.Rows(i).Cells(0).Value = TempAdress
                GoTo 101

100:
                ' The name, type and value checks are skipped for this row, and its column 4 is
                ' not cleared.
                DataGridView1.Rows(i).Cells(0).ErrorText = "Wrong Adress!"
                Continue For
101:

                ' TagName Check
                On Error GoTo 103

                ' A row with neither name nor type gets a generated name from TagNameBul and a
                ' type that matches its address width.
                If DataGridView1.Rows(i).Cells(1).Value = "" And DataGridView1.Rows(i).Cells(2).Value = "" Then
                    DataGridView1.Rows(i).Cells(1).Value = TagNameBul()
                    If TempValue = 1 Then
                        DataGridView1.Rows(i).Cells(2).Value = "Boolean"
                    ElseIf TempValue = 2 Then
                        DataGridView1.Rows(i).Cells(2).Value = "Usigned int16"
                    ElseIf TempValue = 3 Then
                        DataGridView1.Rows(i).Cells(2).Value = "Usigned int32"
                    End If
                End If

                If DataGridView1.Rows(i).Cells(1).Value = "" Or Mid(DataGridView1.Rows(i).Cells(1).Value, 1, 1) = " " Then
                    DataGridView1.Rows(i).Cells(1).ErrorText = "Tag Name Empty!"
                End If

                ' karekter decides which characters a tag name may contain.
                If karekter(DataGridView1.Rows(i).Cells(1).Value) = False Then
                    DataGridView1.Rows(i).Cells(1).ErrorText = "Illegal character!"
                End If

                ' Control for same tag name
                s = EkranList.IndexOf(DataGridView1.Rows(i).Cells(1).Value)
                ' IndexOf finds the first row with this name, so the first of several equal names
                ' passes and each later one is flagged.
                If s > -1 Then
                    If i <> s Then DataGridView1.Rows(i).Cells(1).ErrorText = "Same Tag name detection!"
                End If

                ' Controls in group
                If SelectNode = 2 Then
                    ' In group view, a name found in DataGridView2 column 4 counts as a duplicate
                    ' only when that tag's column 1 differs from the selected node's text.
                    s = TempToolList.IndexOf(DataGridView1.Rows(i).Cells(1).Value)
                    If s > -1 Then
                        If TopNode(0) <> DataGridView2.Rows(s).Cells(1).Value Then DataGridView1.Rows(i).Cells(1).ErrorText = "Same Tag name detection!"
                    End If
                End If

                ' Controls in project
                s = Array.IndexOf(NotAvaTagName, DataGridView1.Rows(i).Cells(1).Value)
                ' Any name listed in NotAvaTagName is also reported as a duplicate.
                If s > -1 Then DataGridView1.Rows(i).Cells(1).ErrorText = "Same Tag name detection!"


                '  value type check
                TempAdress = DataGridView1.Rows(i).Cells(2).Value

                ' TempAdress now holds the type name from column 2, not the address. A type that
                ' matches the address width jumps to 104; anything else falls through to 103.
                If TempValue = 1 Then
                    If TempAdress = "Boolean" Then
                        GoTo 104
                    End If
                ElseIf TempValue = 2 Then
                    If TempAdress = "Usigned int16" Or TempAdress = "Signed int16" Or TempAdress = "Bcd" Or TempAdress = "Date" Then
                        GoTo 104
                    End If
                ElseIf TempValue = 3 Then
                    If TempAdress = "Usigned int32" Or TempAdress = "Signed int32" Or TempAdress = "Long Bcd" Or TempAdress = "Floatpoint" Or TempAdress = "Time Of Day" Then
                        GoTo 104
                    End If
                End If

103:
                ' Reached either by falling through from the type check or through the On Error
                ' handler; the value check is then skipped.
                DataGridView1.Rows(i).Cells(2).ErrorText = "Wrong value type!"
                GoTo 105

104:
                ' Value Check
                If integer_kontrol(TempAdress, DataGridView1.Rows(i).Cells(3).Value) = False Then
                    ' An invalid current value is replaced by a default for its type. A Time Of
                    ' Day default uses the AyracTime separator, for example 0:0:0.0 when that
                    ' separator is ":".
                    If TempAdress = "Boolean" Then
                        DataGridView1.Rows(i).Cells(3).Value = False
                    ElseIf TempAdress = "Floatpoint" Then
                        DataGridView1.Rows(i).Cells(3).Value = "0" & Ayrac & "0"
                    ElseIf TempAdress = "Time Of Day" Then
                        DataGridView1.Rows(i).Cells(3).Value = "0" & AyracTime & "0" & AyracTime & "0.0"
                    ElseIf TempAdress = "Date" Then
                        DataGridView1.Rows(i).Cells(3).Value = Now.ToShortDateString
                    Else
                        DataGridView1.Rows(i).Cells(3).Value = 0
                    End If
                Else
                    ' On success the value is replaced by Ret_Sayi, which is read right after
                    ' integer_kontrol returns True.
                    DataGridView1.Rows(i).Cells(3).Value = Ret_Sayi
                End If

105:
                '  Second Value Check 
                If DataGridView1.Rows(i).Cells(4).Value = "" Then GoTo 106
                If DataGridView1.Rows(i).Cells(4).Value = " " Then GoTo 106

                ' A non-blank new value in column 4 is checked against the row's type from column
                ' 2; a failure only sets ErrorText.
                If integer_kontrol(DataGridView1.Rows(i).Cells(2).Value, DataGridView1.Rows(i).Cells(4).Value) = True Then
                    DataGridView1.Rows(i).Cells(4).Value = Ret_Sayi
                    s = 1
                Else
                    DataGridView1.Rows(i).Cells(4).ErrorText = "Wrong Value!"
                End If

106:            ' Value Clear .. update screen

                ' Column 4 is emptied for every row that reached the name check, whether or not
                ' its new value passed.
                DataGridView1.Rows(i).Cells(4).Value = ""


            Next
            ' The full-grid pass never runs the edited-cell branch below.
            Exit Sub

        End If

        '**************************
        ' finish 
        '**************************
        If col = 4 Then
            ' The edited-cell branch runs only when the edited column is 4, the new-value column.
            DataGridView1.Rows(row).Cells(4).ErrorText = String.Empty
            If DataGridView1.Rows(row).Cells(4).Value = "" Or Mid(DataGridView1.Rows(row).Cells(4).Value, 1, 1) = " " Then
                DataGridView1.Rows(row).Cells(4).Value = ""
            ElseIf integer_kontrol(DataGridView1.Rows(row).Cells(2).Value, DataGridView1.Rows(row).Cells(4).Value) = True Then
                DataGridView1.Rows(row).Cells(4).Value = Ret_Sayi
                ValueOk = True
            Else : DataGridView1.Rows(row).Cells(4).ErrorText = "Wrong Value!"
            End If

            ' The first DataGridView2 row whose column 4 equals the edited row's name receives the
            ' result.
            For i = 0 To DataGridView2.RowCount - 1
                If DataGridView2.Rows(i).Cells(4).Value = DataGridView1.Rows(row).Cells(1).Value Then
                    If ValueOk Then
                        ' Only a valid value takes a slot. The search runs from YazSıra up to the
                        ' second-to-last slot and stops at the first free one, whether or not it
                        ' was filled.
                        For s = YazSıra To YazVar.Length - 2
                            If YazVar(s) = False Then

                                PollSyc_ = PollTime
                                ' A DataGridView2 row index already in YazRowNo is not added
                                ' again, so it holds one slot at most.
                                If Array.IndexOf(YazRowNo, i) = -1 Then
                                    YazRowNo(s) = i
                                    YazVar(s) = True
                                End If
                                Exit For
                            End If
                        Next
                    End If
                    ' The value and its error text are copied even when invalid, so DataGridView2
                    ' column 7 mirrors the edited cell.
                    DataGridView2.Rows(i).Cells(7).Value = DataGridView1.Rows(row).Cells(4).Value
                    DataGridView2.Rows(i).Cells(7).ErrorText = DataGridView1.Rows(row).Cells(4).ErrorText
                    Exit For
                End If
            Next
        End If

200:
    End Sub

    ''' <summary>
    ''' The chosen path becomes FileName_, so later Save clicks write to it without asking.
    ''' </summary>
    Private Sub SaveAs_Click(sender As Object, _
            e As EventArgs) Handles SaveAs.Click
        ' An empty tree is reported through GenericErr_ and nothing is written.
        If TreeView1.Nodes.Count = 0 Then
            RaiseEvent GenericErr_(Me, "Project is empty!")
            Exit Sub
        End If

        If Not SaveFileDialog1.ShowDialog = DialogResult.OK Then Exit Sub
        FileName_ = SaveFileDialog1.FileName

        Kaydet()
    End Sub

    Private Sub SaveButton_Click(sender As Object, _
            e As EventArgs) Handles SaveButton.Click
        If TreeView1.Nodes.Count = 0 Then
            RaiseEvent GenericErr_(Me, "Project is empty!")
            Exit Sub
        End If

        ' With no file yet, Save is turned into Save As. That path repeats the empty check and
        ' opens the dialog.
        If FileName_ = "" Then
            SaveAs.PerformClick()
            Exit Sub
        End If

        Kaydet()
    End Sub

    Private Sub NewButton_Click(sender As Object, _
            e As EventArgs) Handles NewButton.Click
        NewButtonYrd()
    End Sub

    ''' <summary>
    ''' Clearing FileName_ makes the next Save ask for a path. Row adding and deleting are switched
    ''' off until something re-enables them.
    ''' </summary>
    Private Sub NewButtonYrd()
        DataGridView1.Rows.Clear()
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        DataGridView2.Rows.Clear()
        TreeView1.Nodes.Clear()
        FileName_ = ""
    End Sub

    Private Sub OpenButton_Click(sender As Object, _
            e As EventArgs) Handles OpenButton.Click

        ' Nothing is cleared if the dialog is cancelled. Otherwise the grids and tree are emptied
        ' before KayitGetir loads from FileName_.
        If Not OpenFileDialog1.ShowDialog = DialogResult.OK Then Exit Sub
        DataGridView1.Rows.Clear()
        DataGridView2.Rows.Clear()
        TreeView1.Nodes.Clear()
        FileName_ = OpenFileDialog1.FileName
        KayitGetir()
    End Sub


    ''' <summary>
    ''' The file is line-based with ¶ separating fields: one D header line, then tree lines, then
    ''' one Tag line per DataGridView2 row.
    ''' </summary>
    Private Sub Kaydet()
        ' Table1
        ' 0 Hl-1 Adresi 
        ' 1 Hl-1 Adı 
        ' 2 Hl-1 deger 
        ' 3 Hl-1 adres Tipi Time of day(3 alan) ,Floatpoint (2 Alan) .. bösle 
        ' 4 newi value 

        ' Table2
        ' 0 IP
        ' 1 Project nodu
        ' 2 Security nodu
        ' 3 Model
        ' 4 ProjAdress
        ' 5 SecurityAdres
        ' 6 Model Table1
        ' 7 value Table1

        Dim Yazici As StreamWriter
        Dim kayit As String
        Dim i, Satır, Sutun As Integer
        Try
            ' In group view, GroupGotur runs with the selected node text before the file is
            ' opened, so the DataGridView2 rows written below come after that call.
            If SelectNode = 2 Then GroupGotur(TreeView1.SelectedNode.Text)
            ' Passing False overwrites any existing file instead of appending.
            Yazici = My.Computer.FileSystem.OpenTextFileWriter(FileName_, False)
            If NewButton.Visible = False Then
                ' The header holds six 0/1 flags: NewButton, Connect, ToolStrip1 and StatusStrip1
                ' visibility, then GroupMenuEnb and DataGridMenuEnb. An example is
                ' "D¶1¶1¶1¶1¶0¶0¶", whose trailing ¶ leaves an empty last field.
                kayit = "D¶0¶"
            Else
                kayit = "D¶1¶"
            End If
            If Me.Connect.Visible = False Then
                kayit += "0¶"
            Else
                kayit += "1¶"
            End If
            If Me.ToolStrip1.Visible = False Then
                kayit += "0¶"
            Else
                kayit += "1¶"
            End If
            If Me.StatusStrip1.Visible = False Then
                kayit += "0¶"
            Else
                kayit += "1¶"
            End If
            If GroupMenuEnb = False Then
                kayit += "0¶"
            Else
                kayit += "1¶"
            End If
            If DataGridMenuEnb = False Then
                kayit += "0¶"
            Else
                kayit += "1¶"
            End If

            Yazici.WriteLine(kayit)

            ' The tree is written depth-first, so each B line belongs to the nearest A line above
            ' it, and each C line to the nearest B line.
            For Satır = 0 To TreeView1.Nodes.Count - 1
                kayit = "A¶" + TreeView1.Nodes.Item(Satır).Text
                Yazici.WriteLine(kayit)

                For Sutun = 0 To TreeView1.Nodes.Item(Satır).Nodes.Count - 1
                    kayit = "B¶" + TreeView1.Nodes.Item(Satır).Nodes(Sutun).Text
                    Yazici.WriteLine(kayit)

                    For i = 0 To TreeView1.Nodes.Item(Satır).Nodes(Sutun).Nodes.Count - 1
                        kayit = "C¶" + TreeView1.Nodes.Item(Satır).Nodes(Sutun).Nodes(i).Text
                        Yazici.WriteLine(kayit)
                    Next
                Next

            Next

            ' Each Tag line carries DataGridView2 columns 0 to 7 in order, with no trailing ¶,
            ' giving nine fields after a split.
            For Satır = 0 To DataGridView2.RowCount - 1
                kayit = "Tag¶" & DataGridView2.Rows(Satır).Cells(0).Value & "¶" & DataGridView2.Rows(Satır).Cells(1).Value & "¶" & DataGridView2.Rows(Satır).Cells(2).Value & "¶" & DataGridView2.Rows(Satır).Cells(3).Value & "¶"
                kayit = kayit & DataGridView2.Rows(Satır).Cells(4).Value & "¶" & DataGridView2.Rows(Satır).Cells(5).Value & "¶" & DataGridView2.Rows(Satır).Cells(6).Value & "¶" & DataGridView2.Rows(Satır).Cells(7).Value
                Yazici.WriteLine(kayit)
            Next


            Yazici.Close()
        Catch Ex As Exception
            ' Save errors are reported through GenericErr_ instead of being thrown; the file is
            ' closed first.
            If Yazici IsNot Nothing Then Yazici.Close()
            RaiseEvent GenericErr_(Me, "File Save Error:" + Ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The first line is read to choose an encoding. If it splits on ¶ into more than one field,
    ''' the file is opened with the default reader. Otherwise, or on any error in the first read, it
    ''' is reopened with Encoding.Default. An empty first line gives a one-element split and the
    ''' Encoding.Default path.
    ''' </summary>
    Public Function GetStreamReader()
        On Error GoTo AnsiOku

        Dim sr As StreamReader = My.Computer.FileSystem.OpenTextFileReader(FileName_)
        Dim Baslik As String = sr.ReadLine
        Dim Alanlar() As String = Split(Baslik, "¶")
        sr.Close()

        If Alanlar.Length > 1 Then
            Return My.Computer.FileSystem.OpenTextFileReader(FileName_)
        Else
AnsiOku:    Return My.Computer.FileSystem.OpenTextFileReader(FileName_, System.Text.Encoding.Default)
        End If
    End Function

End Class
