''' <summary>
''' Windows Forms front end that configures and runs HostLink_1 through its properties and events.
''' Each button flips one of its Boolean flags, copies a setting into a text box or combo box, or
''' writes an edited value back after a range check; out-of-range input is dropped silently.
''' Per-group cycles and per-station addresses and retry counts are read and written under the name
''' picked in ComboBox1 or ComboBox2. Those two lists are filled only by Button26, which loads the
''' grid from TagList_ and takes the names from grid columns 0 and 1. After Connect_ is set, tag
''' events address grid rows by TagId, so grid order must match tag list order, and Connected_
''' switches which buttons are usable.
''' </summary>
Public Class Form1


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' Flips the flag; the other Boolean toggles below follow the same read-then-invert
        ' pattern.
        If HostLink_1.FileMenu_ = False Then
            HostLink_1.FileMenu_ = True
        Else
            HostLink_1.FileMenu_ = False
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If HostLink_1.ConnectButton_ = False Then
            HostLink_1.ConnectButton_ = True
        Else
            HostLink_1.ConnectButton_ = False
        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If HostLink_1.ToolStrip_ = False Then
            HostLink_1.ToolStrip_ = True
        Else
            HostLink_1.ToolStrip_ = False
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        If HostLink_1.StatusStrip_ = False Then
            HostLink_1.StatusStrip_ = True
        Else
            HostLink_1.StatusStrip_ = False
        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        If HostLink_1.TreeviewMenu_ = False Then
            HostLink_1.TreeviewMenu_ = True
        Else
            HostLink_1.TreeviewMenu_ = False
        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If HostLink_1.DataGridMenu_ = False Then
            HostLink_1.DataGridMenu_ = True
        Else
            HostLink_1.DataGridMenu_ = False
        End If

    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click

        ' The setting is only changed when the user confirms; a cancelled dialog leaves the loaded
        ' settings untouched.
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            HostLink_1.LoadSettings_ = OpenFileDialog1.FileName
        End If

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Unlike loading, which is a property assignment, saving is a call that takes the
            ' chosen path.
            HostLink_1.SaveSettings_(SaveFileDialog1.FileName)
        End If

    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click

        MsgBox(HostLink_1.FileName_)

    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        ' The caption always names the action the next click will take, so it reads "Disable"
        ' while AutoStart_ is on.
        If HostLink_1.AutoStart_ = False Then
            HostLink_1.AutoStart_ = True
            Button10.Text = "AutoStart Disable"
        Else
            HostLink_1.AutoStart_ = False
            Button10.Text = "AutoStart Enable"
        End If

    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click

        TextBox1.Text = HostLink_1.Connection_

    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click

        TextBox3.Text = HostLink_1.PcBaudrate_

    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click

        ' IsNumeric guards the late-bound string-to-number comparisons on the next line, which
        ' would throw on text such as "abc".
        If IsNumeric(TextBox3.Text) Then
            ' Rates from 9600 to 921600 inclusive are accepted; for example 4800 or 1000000 is
            ' ignored with no message.
            If TextBox3.Text >= 9600 And TextBox3.Text <= 921600 Then
                HostLink_1.PcBaudrate_ = TextBox3.Text
            End If
        End If

    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click

        TextBox4.Text = HostLink_1.ComPort_

    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click

        HostLink_1.ComPort_ = TextBox4.Text

    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click

        ComboBox3.SelectedItem = HostLink_1.PcParity_

    End Sub

    Private Sub ComboBox3_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.DropDownClosed

        HostLink_1.PcParity_ = ComboBox3.SelectedItem

    End Sub

    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click

        ' Combo index 0 stands for one stop bit, so a PcStopBit_ of 2 selects index 1.
        ComboBox4.SelectedIndex = HostLink_1.PcStopBit_ - 1

    End Sub

    Private Sub ComboBox4_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.DropDownClosed

        ' Inverse of the mapping in Button21: index 1 is written back as 2 stop bits.
        HostLink_1.PcStopBit_ = ComboBox4.SelectedIndex + 1

    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click

        ' The combo list starts at 7 data bits: a PcDataBit_ of 8 gives 8 - 6 - 1 = index 1, and 7
        ' gives index 0.
        ComboBox6.SelectedIndex = HostLink_1.PcDataBit_ - 6 - 1

    End Sub

    Private Sub ComboBox6_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox6.DropDownClosed

        ' Inverse mapping: index 1 becomes 1 + 6 + 1 = 8 data bits.
        HostLink_1.PcDataBit_ = ComboBox6.SelectedIndex + 6 + 1

    End Sub

    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click

        ComboBox5.SelectedItem = HostLink_1.PcFlowCon_

    End Sub

    Private Sub ComboBox5_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox5.DropDownClosed

        HostLink_1.PcFlowCon_ = ComboBox5.SelectedItem

    End Sub

    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click

        TextBox5.Text = HostLink_1.PollTime_

    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click

        If IsNumeric(TextBox5.Text) Then
            ' The lower bound is exclusive, so 10 to 10000 is accepted and 9 is ignored.
            If TextBox5.Text > 9 And TextBox5.Text <= 10000 Then
                HostLink_1.PollTime_ = TextBox5.Text
            End If
        End If

    End Sub

    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click

        TextBox9.Text = HostLink_1.TimeOutTime_

    End Sub

    Private Sub Button28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button28.Click

        If IsNumeric(TextBox9.Text) Then
            ' Accepts values above 99 up to 10000, so 100 is the smallest whole number taken.
            If TextBox9.Text > 99 And TextBox9.Text <= 10000 Then
                HostLink_1.TimeOutTime_ = TextBox9.Text
            End If
        End If

    End Sub

    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click

        Try
            Dim Taglist As Array
            Dim i As Integer
            Dim Station() As String
            Dim c As Integer


            ' TagList_ is read as a two-dimensional array with seven entries per tag in the first
            ' dimension, so Length / 7 is the tag count; with 3 tags, Length is 21 and the loop
            ' runs i = 0 to 2.
            Taglist = HostLink_1.TagList_
            ' Clearing the grid and both lists first keeps a repeated refresh from duplicating
            ' rows or names.
            DataGridView1.Rows.Clear()
            ComboBox1.Items.Clear()
            ComboBox2.Items.Clear()
            For i = 0 To CInt((Taglist.Length / 7) - 1)
                DataGridView1.Rows.Add(Taglist(0, i), Taglist(1, i), Taglist(2, i), Taglist(3, i), Taglist(4, i), Taglist(5, i), Taglist(6, i))
            Next

            For i = 0 To DataGridView1.RowCount - 1
                ' The station name is the part of column 0 before the first apostrophe; "PLC1'X"
                ' and "PLC1'Y" both give "PLC1". Text without an apostrophe is taken whole.
                Station = Split(DataGridView1.Rows(i).Cells(0).Value, "'")
                For c = 0 To ComboBox2.Items.Count - 1
                    If Station(0) = ComboBox2.Items(c).ToString Then
                        ' A name already in the list skips the Add, so each station appears only
                        ' once whatever its tag count.
                        GoTo pass
                    End If
                Next
                ComboBox2.Items.Add(Station(0))

pass:
            Next

            For i = 0 To DataGridView1.RowCount - 1
                For c = 0 To ComboBox1.Items.Count - 1
                    ' Group names from column 1 are collected the same way, one entry per distinct
                    ' value.
                    If DataGridView1.Rows(i).Cells(1).Value = ComboBox1.Items(c).ToString Then GoTo pass2
                Next
                ComboBox1.Items.Add(DataGridView1.Rows(i).Cells(1).Value)

pass2:
            Next

        Catch ex As Exception

            ' Any failure, such as an empty or wrongly shaped TagList_, leaves the grid and lists
            ' partly filled and only shows the message.
            MsgBox(ex.Message)

        End Try

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        ' SelectedIndexChanged also fires when the Items.Clear in Button26 resets the selection to
        ' -1; this guard skips that case.
        If ComboBox1.SelectedIndex < 0 Then Exit Sub
        TextBox8.Text = HostLink_1.GroupCycle_(ComboBox1.SelectedItem)

    End Sub

    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click

        ' A group must be selected, because the cycle is stored per group name.
        If ComboBox1.SelectedIndex = -1 Then Exit Sub
        If IsNumeric(TextBox8.Text) Then
            ' Cycle values above 0 and up to 100 are accepted for the selected group.
            If TextBox8.Text > 0 And TextBox8.Text <= 100 Then
                HostLink_1.GroupCycle_(ComboBox1.SelectedItem) = TextBox8.Text
            End If
        End If

    End Sub

    Private Sub ComboBox2_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.DropDownClosed

        ' Unlike Button33 and Button30, this has no check for an empty selection, so closing the
        ' list without a pick still reads StationAdress_ with a Nothing key.
        TextBox10.Text = HostLink_1.StationAdress_(ComboBox2.SelectedItem)

    End Sub

    Private Sub Button30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button30.Click

        If ComboBox2.SelectedIndex = -1 Then Exit Sub
        If IsNumeric(TextBox10.Text) Then
            ' Station addresses are limited to 0 through 255, the range of one byte.
            If TextBox10.Text >= 0 And TextBox10.Text <= 255 Then
                HostLink_1.StationAdress_(ComboBox2.SelectedItem) = TextBox10.Text
            End If
        End If

    End Sub

    Private Sub Button33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button33.Click

        If ComboBox2.SelectedIndex = -1 Then Exit Sub
        TextBox11.Text = HostLink_1.FailRepeatedQueries_(ComboBox2.SelectedItem)

    End Sub

    Private Sub Button32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button32.Click

        If ComboBox2.SelectedIndex = -1 Then Exit Sub

        If IsNumeric(TextBox11.Text) Then
            ' Between 0 and 10 repeats per station are accepted.
            If TextBox11.Text >= 0 And TextBox11.Text <= 10 Then
                HostLink_1.FailRepeatedQueries_(ComboBox2.SelectedItem) = TextBox11.Text
            End If
        End If

    End Sub

    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click

        ' Connecting goes ahead only when TagListErr_ is True; when it is False the tag table
        ' message is shown and nothing else happens.
        If HostLink_1.TagListErr_ = False Then
            MsgBox("Tag table found error!")
            Exit Sub
        End If

        ' The grid is rebuilt first so that its row order matches the current tag list before any
        ' TagId-based events arrive.
        Button26.PerformClick()
        HostLink_1.Connect_ = True

    End Sub

    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click

        HostLink_1.Connect_ = False
        ' These buttons are enabled here directly; Button24 and Button25 are only switched by the
        ' Connected_ handler.
        Button7.Enabled = True
        Button8.Enabled = True
        Button26.Enabled = True

    End Sub
    ''' <summary>
    ''' Position of the current cell, tracked by CurrentCellChanged and read by CellEndEdit to know
    ''' which tag was edited.
    ''' </summary>
    Dim row, col As Integer
    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged

        row = DataGridView1.CurrentCellAddress.Y
        col = DataGridView1.CurrentCellAddress.X

    End Sub

    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit

        ' Only edits ending in column index 7 are sent to the device, using the grid row number as
        ' the tag index.
        If col = 7 Then HostLink_1.Value_(row) = DataGridView1.Rows(row).Cells(7).Value

    End Sub

    Private Sub HostLink_1_Connected_(ByVal sender As Object, ByVal Status As Boolean) Handles HostLink_1.Connected_
        ' The Boolean status is shown as the text "True" or "False".
        TextBox1.Text = Status

        If Status = False Then

            Button7.Enabled = True
            Button8.Enabled = True
            Button24.Enabled = True
            Button25.Enabled = False
            Button26.Enabled = True

        Else

            ' While connected, loading, saving, reconnecting and rebuilding the grid are blocked,
            ' so the tag list and row order cannot change under a live link.
            Button7.Enabled = False
            Button8.Enabled = False
            Button24.Enabled = False
            Button25.Enabled = True
            Button26.Enabled = False

        End If

    End Sub

    Private Sub HostLink_1_TimeOut_(ByVal sender As Object, ByVal StationName As String) Handles HostLink_1.TimeOut_

        ' The link is dropped before the message box is shown, because MsgBox blocks this handler
        ' until it is dismissed.
        HostLink_1.Connect_ = False
        MsgBox(StationName & " Timeout")

    End Sub

    Private Sub HostLink_1_GenericErr_(ByVal sender As Object, ByVal Message As String) Handles HostLink_1.GenericErr_

        MsgBox(Message)

    End Sub

    Private Sub HostLink_1_ReadErr_(ByVal sender As Object, ByVal TagId As UInteger) Handles HostLink_1.ReadErr_

        ' TagId is unsigned, so the comparison is widened; with an empty grid RowCount - 1 is -1
        ' and every id is ignored.
        If TagId > DataGridView1.RowCount - 1 Then Exit Sub
        ' Salmon marks a failed tag; ReadValue_ clears it again on the next good read.
        DataGridView1.Rows(TagId).DefaultCellStyle.BackColor = Color.Salmon

    End Sub

    Private Sub HostLink_1_SetErr_(ByVal sender As Object, ByVal TagId As UInteger) Handles HostLink_1.SetErr_

        If TagId > DataGridView1.RowCount - 1 Then Exit Sub
        DataGridView1.Rows(TagId).DefaultCellStyle.BackColor = Color.Salmon

    End Sub

    Private Sub HostLink_1_ReadValue_(ByVal sender As Object, ByVal TagId As UInteger, ByVal Value As String) Handles HostLink_1.ReadValue_

        If TagId > DataGridView1.RowCount - 1 Then Exit Sub
        ' The read value goes into column 6, the seventh value loaded from TagList_ for that row.
        DataGridView1.Rows(TagId).Cells(6).Value = Value
        ' Only rows marked as failed are reset to white, so any other row colour is left alone.
        If DataGridView1.Rows(TagId).DefaultCellStyle.BackColor = Color.Salmon Then DataGridView1.Rows(TagId).DefaultCellStyle.BackColor = Color.White

    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged

    End Sub

End Class
