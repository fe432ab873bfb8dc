Imports HostLink
Public Class Form1
    Dim row As Integer
    Dim col As Integer

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Each click flips the File Menu's visibility. Button2 to Button6 follow the same pattern.
        If HostLink_1.FileMenu_ = False Then
            HostLink_1.FileMenu_ = True   'Enable File Menu visible on HostLink 
        Else
            HostLink_1.FileMenu_ = False   'Disable File Menu invisible on HostLink 
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If HostLink_1.ConnectButton_ = False Then
            HostLink_1.ConnectButton_ = True   'Enable Connect BUTTON visible on HostLink 
        Else
            HostLink_1.ConnectButton_ = False   'Disable Connect BUTTON invisible on HostLink 
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If HostLink_1.ToolStrip_ = False Then
            HostLink_1.ToolStrip_ = True   'Enable ToolStrip BUTTON visible on HostLink 
        Else
            HostLink_1.ToolStrip_ = False   'Disable ToolStrip BUTTON invisible on HostLink 
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If HostLink_1.StatusStrip_ = False Then
            HostLink_1.StatusStrip_ = True   'Enable Status BUTTON visible on HostLink 
        Else
            HostLink_1.StatusStrip_ = False   'Disable Status BUTTON invisible on HostLink 
        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If HostLink_1.TreeviewMenu_ = False Then
            HostLink_1.TreeviewMenu_ = True   'Enable Treeview BUTTON visible on HostLink 
        Else
            HostLink_1.TreeviewMenu_ = False   'Disable Treeview BUTTON invisible on HostLink 
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If HostLink_1.DataGridMenu_ = False Then
            HostLink_1.DataGridMenu_ = True   'Enable DataGrid BUTTON visible on HostLink 
        Else
            HostLink_1.DataGridMenu_ = False   'Disable DataGrid BUTTON invisible on HostLink 
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Assigning a path to LoadSettings_ loads the settings from that file.
            HostLink_1.LoadSettings_ = OpenFileDialog1.FileName 'LoadSettings ->  Load (all) settings from selected file .hst 
        End If
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            HostLink_1.SaveSettings_(SaveFileDialog1.FileName) 'SaveSettings(string file name) ->  All settings will be saved to selected file name
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        MsgBox(HostLink_1.FileName_) 'Active settings file name
    End Sub

#Region " Settings "

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If HostLink_1.AutoStart_ = False Then
            HostLink_1.AutoStart_ = True
            ' The button text names the action the next click will take.
            Button10.Text = "AutoStart Disable"

        Else
            HostLink_1.AutoStart_ = False
            Button10.Text = "AutoStart Enable"
        End If
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        TextBox1.Text = HostLink_1.Connection_ 'Check connection status
    End Sub

    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        TextBox3.Text = HostLink_1.PcBaudrate_ 'Get PC Baudrate
        '9600	14400	19200	28800	38400	57600	115200	128000	230400	256000	460800	921600
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        If IsNumeric(TextBox3.Text) Then
            ' The text is compared as a number. Only 9600 to 921600 is passed on, the span of the
            ' rates listed in Button15.
            If TextBox3.Text >= 9600 And TextBox3.Text <= 921600 Then
                HostLink_1.PcBaudrate_ = TextBox3.Text 'Set PC Baudrate
            End If
        End If
    End Sub

    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        TextBox4.Text = HostLink_1.ComPort_  'Get PC Comport
    End Sub

    Private Sub Button16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button16.Click
        HostLink_1.ComPort_ = TextBox4.Text 'Set PC Comport
    End Sub

    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        ComboBox3.SelectedItem = HostLink_1.PcParity_ 'Show PC Parity on ComboBox
        'None Even Odd
    End Sub

    Private Sub ComboBox3_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox3.DropDownClosed
        'Set PC Parity
        HostLink_1.PcParity_ = ComboBox3.SelectedItem 'SetPC Parity
    End Sub

    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        ' ComboBox4 lists "1" and "2", so the index is stop bits minus 1: 2 stop bits gives index
        ' 1.
        ComboBox4.SelectedIndex = HostLink_1.PcStopBit_ - 1  'Show PC Stop Bit
    End Sub

    Private Sub ComboBox4_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox4.DropDownClosed
        HostLink_1.PcStopBit_ = ComboBox4.SelectedIndex + 1 'Set PC Stop Bit
    End Sub

    Private Sub Button13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button13.Click
        ' ComboBox6 lists "7" and "8", so the index is data bits minus 7: 8 data bits gives index
        ' 1.
        ComboBox6.SelectedIndex = HostLink_1.PcDataBit_ - 6 - 1  'Show PC Data Bit
    End Sub

    Private Sub ComboBox6_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox6.DropDownClosed
        ' This is the reverse of Button13: index 0 gives 7 data bits, index 1 gives 8.
        HostLink_1.PcDataBit_ = ComboBox6.SelectedIndex + 6 + 1 'Set PC Data Bit
    End Sub

    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        ComboBox5.SelectedItem = HostLink_1.PcFlowCon_  'Get PC Flow Control
    End Sub

    Private Sub ComboBox5_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox5.DropDownClosed
        HostLink_1.PcFlowCon_ = ComboBox5.SelectedItem 'Set PC Flow Control
    End Sub

    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        TextBox5.Text = HostLink_1.PollTime_ 'Get poll.interval time
    End Sub

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        If IsNumeric(TextBox5.Text) Then
            ' Only 10 to 10000 is accepted; anything outside that range is silently ignored.
            If TextBox5.Text > 9 And TextBox5.Text <= 10000 Then
                HostLink_1.PollTime_ = CUShort(TextBox5.Text) 'Set poll.interval time
            End If
        End If
    End Sub

    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        TextBox9.Text = HostLink_1.TimeOutTime_ 'Get timeout time
    End Sub

    Private Sub Button28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button28.Click
        If IsNumeric(TextBox9.Text) Then
            ' Only 100 to 10000 is accepted, which fits in a UShort.
            If TextBox9.Text > 99 And TextBox9.Text <= 10000 Then
                HostLink_1.TimeOutTime_ = CUShort(TextBox9.Text) 'Set timeout time
            End If
        End If
    End Sub

#End Region

#Region " PC Conection "

#End Region

#Region " Tags Settings "

    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click
        Try
            Dim gettaglist As Array = HostLink_1.TagList_
            DataGridView1.Rows.Clear()
            ComboBox1.Items.Clear()
            ComboBox2.Items.Clear()
            ' TagList_ is a two-dimensional array with seven fields per tag, so Length / 7 gives
            ' the tag count. For example, 21 elements give tags 0 to 2. Only grid columns 0 to 6
            ' are filled; column 7 (Write Value) stays empty for the user to type into.
            For i As Double = 0 To (gettaglist.Length / 7) - 1
                DataGridView1.Rows.Add(gettaglist(0, i), gettaglist(1, i), gettaglist(2, i), gettaglist(3, i), gettaglist(4, i), gettaglist(5, i), gettaglist(6, i))
            Next

            For k As Integer = 0 To DataGridView1.RowCount - 1

                ' The station name is the text before the first apostrophe in the Station cell.
                ' Without an apostrophe, the whole cell text is used.
                Dim gecici() As String = Split(DataGridView1.Rows(k).Cells(0).Value, "'")

                For i As Integer = 0 To ComboBox2.Items.Count - 1
                    ' A station already in the list jumps past the Add, so ComboBox2 holds each
                    ' station once.
                    If gecici(0) = ComboBox2.Items(i).ToString Then GoTo Enough
                Next

                ComboBox2.Items.Add(gecici(0))
Enough:
            Next

            For j As Integer = 0 To DataGridView1.RowCount - 1
                For k As Integer = 0 To ComboBox1.Items.Count - 1
                    ' Same as above: each group is added to ComboBox1 only once.
                    If DataGridView1.Rows(j).Cells(1).Value = ComboBox1.Items(k).ToString Then GoTo Multiple
                Next
                ComboBox1.Items.Add(DataGridView1.Rows(j).Cells(1).Value)
Multiple:
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' With no group selected there is nothing to query.
        If ComboBox1.SelectedIndex < 0 Then Exit Sub
        TextBox8.Text = HostLink_1.GroupCycle_(ComboBox1.SelectedItem)   'Get selected group tag name group cycle time
    End Sub

    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click
        If ComboBox1.SelectedIndex = -1 Then Exit Sub
        If IsNumeric(TextBox8.Text) Then
            ' Only 1 to 100 is accepted.
            If TextBox8.Text > 0 And TextBox8.Text <= 100 Then
                HostLink_1.GroupCycle_(ComboBox1.SelectedItem) = CUShort(TextBox8.Text)  'Set selected group tag name group cycle time
            End If
        End If
    End Sub

    Private Sub ComboBox2_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.DropDown

    End Sub

    Private Sub ComboBox2_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.DropDownClosed
        TextBox10.Text = HostLink_1.StationAdress_(ComboBox2.SelectedItem) 'Get selected station adress
    End Sub

    Private Sub Button30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button30.Click
        ' With no station selected there is nothing to set.
        If ComboBox2.SelectedIndex = -1 Then Exit Sub
        If IsNumeric(TextBox10.Text) Then
            ' Only 0 to 255 is accepted.
            If TextBox10.Text >= 0 And TextBox10.Text <= 255 Then
                HostLink_1.StationAdress_(ComboBox2.SelectedItem) = CUShort(TextBox10.Text) 'Set selected station adress
            End If
        End If
    End Sub

    Private Sub Button33_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button33.Click
        If ComboBox2.SelectedIndex = -1 Then Exit Sub
        TextBox11.Text = HostLink_1.FailRepeatedQueries_(ComboBox2.SelectedItem) 'Get selected station fail.repeated.queries
    End Sub

    Private Sub Button32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button32.Click
        If ComboBox2.SelectedIndex = -1 Then Exit Sub
        If IsNumeric(TextBox11.Text) Then
            ' Only 0 to 10 is accepted.
            If TextBox11.Text >= 0 And TextBox11.Text <= 10 Then
                HostLink_1.FailRepeatedQueries_(ComboBox2.SelectedItem) = CUShort(TextBox11.Text) 'Set selected station fail.repeated.queries 
            End If
        End If
    End Sub

#End Region

    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click
        ' Connecting goes ahead only when TagListErr_ is True.
        If HostLink_1.TagListErr_ = False Then
            MsgBox("Tag table found error!")
            Exit Sub
        End If
        ' The grid is refilled before connecting so its row indexes match the tag ids sent by the
        ' read and error events.
        Button26.PerformClick()
        HostLink_1.Connect_ = True
    End Sub

    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click
        HostLink_1.Connect_ = False
        ' These are made usable again at once, matching the disconnected state in
        ' HostLink_1_Connected_.
        Button7.Enabled = True
        Button8.Enabled = True
        Button26.Enabled = True
    End Sub

    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged
        ' The current cell is kept here so CellEndEdit can tell which row and column were edited.
        row = DataGridView1.CurrentCellAddress.Y
        col = DataGridView1.CurrentCellAddress.X
    End Sub

    Private Sub DataGridView1_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit
        ' Only column 7, the Write Value column, is editable. The grid row index is passed as the
        ' tag id, so rows must stay in TagList_ order. row and col hold the last current cell, not
        ' the CellEndEdit event arguments.
        If col = 7 Then HostLink_1.Value_(row) = DataGridView1.Rows(row).Cells(7).Value 'Set tag value
    End Sub

    Private Sub HostLink_1_Connected_(ByVal sender As Object, ByVal Status As Boolean) Handles HostLink_1.Connected_
        TextBox1.Text = Status
        If Status = False Then
            Button7.Enabled = True
            Button8.Enabled = True
            Button24.Enabled = True
            Button25.Enabled = False
            Button26.Enabled = True
        Else
            ' While connected, loading, saving and refilling the tag list are blocked, so the tag
            ' table and grid rows cannot change under the link.
            Button7.Enabled = False
            Button8.Enabled = False
            Button24.Enabled = False
            Button25.Enabled = True
            Button26.Enabled = False
        End If

    End Sub

    Private Sub HostLink_1_TimeOut_(ByVal sender As Object, ByVal StationName As String) Handles HostLink_1.TimeOut_
        ' A timeout on one station drops the whole connection, not just that station.
        HostLink_1.Connect_ = False
        MsgBox(StationName + " Timeout")
    End Sub

    Private Sub HostLink_1_GenericErr_(ByVal sender As Object, ByVal Message As String) Handles HostLink_1.GenericErr_
        MsgBox(Message)
    End Sub

    Private Sub HostLink_1_ReadErr_(ByVal sender As Object, ByVal TagId As UInt32) Handles HostLink_1.ReadErr_
        ' Tag ids with no matching grid row are ignored. With an empty grid, RowCount - 1 is -1,
        ' so every id exits here.
        If TagId > DataGridView1.RowCount - 1 Then Exit Sub
        DataGridView1.Rows(TagId).DefaultCellStyle.BackColor = Color.Salmon
    End Sub

    Private Sub HostLink_1_SetErr_(ByVal sender As Object, ByVal TagId As UInt32) Handles HostLink_1.SetErr_
        If TagId > DataGridView1.RowCount - 1 Then Exit Sub
        DataGridView1.Rows(TagId).DefaultCellStyle.BackColor = Color.Salmon
    End Sub

    Private Sub HostLink_1_ReadValue_(ByVal sender As Object, ByVal TagId As UInt32, ByVal Value As String) Handles HostLink_1.ReadValue_
        If TagId > DataGridView1.RowCount - 1 Then Exit Sub
        ' Column 6 is the ReadValue column.
        DataGridView1.Rows(TagId).Cells(6).Value = Value
        ' A good read clears the Salmon mark left by a failed read or write. Rows not marked keep
        ' their colour.
        If DataGridView1.Rows(TagId).DefaultCellStyle.BackColor = Color.Salmon Then DataGridView1.Rows(TagId).DefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged

    End Sub
End Class
