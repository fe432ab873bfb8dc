<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.HostLink_1 = New HostLink.HostLink_()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Button32 = New System.Windows.Forms.Button()
        Me.Button33 = New System.Windows.Forms.Button()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Button30 = New System.Windows.Forms.Button()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Button25 = New System.Windows.Forms.Button()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Button27 = New System.Windows.Forms.Button()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Button26 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button28 = New System.Windows.Forms.Button()
        Me.Button29 = New System.Windows.Forms.Button()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.ComboBox5 = New System.Windows.Forms.ComboBox()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column6, Me.Column7, Me.Column8})
        Me.DataGridView1.Location = New System.Drawing.Point(0, 82)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(586, 215)
        Me.DataGridView1.TabIndex = 44
        '
        'Column1
        '
        Me.Column1.HeaderText = "Station"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column2
        '
        Me.Column2.HeaderText = "Group"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column3
        '
        Me.Column3.HeaderText = "Cycle"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column4
        '
        Me.Column4.HeaderText = "Adress"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column5
        '
        Me.Column5.HeaderText = "TagName"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column6
        '
        Me.Column6.HeaderText = "ValueType"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column7
        '
        Me.Column7.HeaderText = "ReadValue"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column8
        '
        Me.Column8.HeaderText = "Write Value"
        Me.Column8.Name = "Column8"
        Me.Column8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(203, 7)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.HostLink_1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ComboBox2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button32)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button33)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TextBox11)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button30)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TextBox10)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button24)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Button25)
        Me.SplitContainer1.Size = New System.Drawing.Size(586, 578)
        Me.SplitContainer1.SplitterDistance = 276
        Me.SplitContainer1.TabIndex = 83
        '
        'HostLink_1
        '
        Me.HostLink_1.ComPort_ = Nothing
        Me.HostLink_1.Connect_ = False
        Me.HostLink_1.ConnectButton_ = True
        Me.HostLink_1.DataGridMenu_ = True
        Me.HostLink_1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HostLink_1.FileMenu_ = True
        Me.HostLink_1.LoadSettings_ = Nothing
        Me.HostLink_1.Location = New System.Drawing.Point(0, 0)
        Me.HostLink_1.Name = "HostLink_1"
        Me.HostLink_1.PcBaudrate_ = CType(0UI, UInteger)
        Me.HostLink_1.PcDataBit_ = CType(0US, UShort)
        Me.HostLink_1.PcFlowCon_ = Nothing
        Me.HostLink_1.PcParity_ = Nothing
        Me.HostLink_1.PcStopBit_ = CType(0US, UShort)
        Me.HostLink_1.PollTime_ = CType(0US, UShort)
        Me.HostLink_1.Size = New System.Drawing.Size(586, 276)
        Me.HostLink_1.StatusStrip_ = True
        Me.HostLink_1.TabIndex = 1
        Me.HostLink_1.TimeOutTime_ = CType(0US, UShort)
        Me.HostLink_1.ToolStrip_ = True
        Me.HostLink_1.TreeviewMenu_ = True
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Location = New System.Drawing.Point(3, 5)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(105, 21)
        Me.ComboBox2.TabIndex = 93
        '
        'Button32
        '
        Me.Button32.Location = New System.Drawing.Point(148, 42)
        Me.Button32.Name = "Button32"
        Me.Button32.Size = New System.Drawing.Size(33, 22)
        Me.Button32.TabIndex = 92
        Me.Button32.Text = "Set"
        Me.Button32.UseVisualStyleBackColor = True
        '
        'Button33
        '
        Me.Button33.Location = New System.Drawing.Point(3, 42)
        Me.Button33.Name = "Button33"
        Me.Button33.Size = New System.Drawing.Size(105, 22)
        Me.Button33.TabIndex = 91
        Me.Button33.Text = "Fail Rp.Queries"
        Me.Button33.UseVisualStyleBackColor = True
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(114, 44)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(28, 20)
        Me.TextBox11.TabIndex = 90
        '
        'Button30
        '
        Me.Button30.Location = New System.Drawing.Point(148, 3)
        Me.Button30.Name = "Button30"
        Me.Button30.Size = New System.Drawing.Size(33, 22)
        Me.Button30.TabIndex = 89
        Me.Button30.Text = "Set"
        Me.Button30.UseVisualStyleBackColor = True
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(114, 5)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(28, 20)
        Me.TextBox10.TabIndex = 87
        '
        'Button24
        '
        Me.Button24.BackColor = System.Drawing.Color.LightGreen
        Me.Button24.Location = New System.Drawing.Point(196, 5)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(184, 71)
        Me.Button24.TabIndex = 77
        Me.Button24.Text = "Connect"
        Me.Button24.UseVisualStyleBackColor = False
        '
        'Button25
        '
        Me.Button25.BackColor = System.Drawing.Color.Salmon
        Me.Button25.Enabled = False
        Me.Button25.Location = New System.Drawing.Point(393, 5)
        Me.Button25.Name = "Button25"
        Me.Button25.Size = New System.Drawing.Size(184, 71)
        Me.Button25.TabIndex = 78
        Me.Button25.Text = "DisConnect"
        Me.Button25.UseVisualStyleBackColor = False
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(102, 563)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(28, 20)
        Me.TextBox8.TabIndex = 81
        '
        'Button27
        '
        Me.Button27.Location = New System.Drawing.Point(136, 562)
        Me.Button27.Name = "Button27"
        Me.Button27.Size = New System.Drawing.Size(61, 22)
        Me.Button27.TabIndex = 82
        Me.Button27.Text = "Set Cycle"
        Me.Button27.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(3, 563)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(93, 21)
        Me.ComboBox1.TabIndex = 80
        '
        'Button26
        '
        Me.Button26.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Button26.Location = New System.Drawing.Point(3, 534)
        Me.Button26.Name = "Button26"
        Me.Button26.Size = New System.Drawing.Size(194, 22)
        Me.Button26.TabIndex = 79
        Me.Button26.Text = "Fill Tag List ->"
        Me.Button26.UseVisualStyleBackColor = False
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(3, 399)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(105, 22)
        Me.Button21.TabIndex = 72
        Me.Button21.Text = "Stop Bit"
        Me.Button21.UseVisualStyleBackColor = True
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(3, 452)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(105, 22)
        Me.Button23.TabIndex = 75
        Me.Button23.Text = "Flow Control"
        Me.Button23.UseVisualStyleBackColor = True
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(164, 480)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(33, 22)
        Me.Button18.TabIndex = 70
        Me.Button18.Text = "Set"
        Me.Button18.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Host-Link files (*.hst)|*.hst"
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(3, 480)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(105, 22)
        Me.Button19.TabIndex = 69
        Me.Button19.Text = "Poll.Interval"
        Me.Button19.UseVisualStyleBackColor = True
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(114, 482)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(44, 20)
        Me.TextBox5.TabIndex = 68
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(164, 343)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(33, 22)
        Me.Button16.TabIndex = 67
        Me.Button16.Text = "Set"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(3, 343)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(105, 22)
        Me.Button17.TabIndex = 66
        Me.Button17.Text = "Pc Port"
        Me.Button17.UseVisualStyleBackColor = True
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(114, 345)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(44, 20)
        Me.TextBox4.TabIndex = 65
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(164, 315)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(33, 22)
        Me.Button14.TabIndex = 64
        Me.Button14.Text = "Set"
        Me.Button14.UseVisualStyleBackColor = True
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.Filter = "Host-Link files (*.hst)|*.hst"
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(3, 315)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(105, 22)
        Me.Button15.TabIndex = 63
        Me.Button15.Text = "Pc Baudrate"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(114, 317)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(44, 20)
        Me.TextBox3.TabIndex = 62
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(3, 371)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(105, 22)
        Me.Button12.TabIndex = 60
        Me.Button12.Text = "Parity"
        Me.Button12.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(136, 289)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(61, 20)
        Me.TextBox1.TabIndex = 58
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(3, 287)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(127, 22)
        Me.Button11.TabIndex = 57
        Me.Button11.Text = "Get Connection Status"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(3, 231)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(194, 22)
        Me.Button9.TabIndex = 55
        Me.Button9.Text = "Active Settings File Name"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(3, 203)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(194, 22)
        Me.Button8.TabIndex = 54
        Me.Button8.Text = "Save Settings"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(3, 175)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(194, 22)
        Me.Button7.TabIndex = 53
        Me.Button7.Text = "Load Settings"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(3, 147)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(194, 22)
        Me.Button6.TabIndex = 52
        Me.Button6.Text = "DataGrid Menu Enable"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(3, 119)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(194, 22)
        Me.Button5.TabIndex = 51
        Me.Button5.Text = "Treeview Menu Enable"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(3, 91)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(194, 22)
        Me.Button4.TabIndex = 50
        Me.Button4.Text = "StatusStrip Visible"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(3, 63)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(194, 22)
        Me.Button3.TabIndex = 49
        Me.Button3.Text = "ToolStrip Visible"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(3, 35)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(194, 22)
        Me.Button2.TabIndex = 48
        Me.Button2.Text = "Connect Button Visible"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(3, 7)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(194, 22)
        Me.Button1.TabIndex = 47
        Me.Button1.Text = "File Menu Visible"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button28
        '
        Me.Button28.Location = New System.Drawing.Point(164, 506)
        Me.Button28.Name = "Button28"
        Me.Button28.Size = New System.Drawing.Size(33, 22)
        Me.Button28.TabIndex = 86
        Me.Button28.Text = "Set"
        Me.Button28.UseVisualStyleBackColor = True
        '
        'Button29
        '
        Me.Button29.Location = New System.Drawing.Point(3, 506)
        Me.Button29.Name = "Button29"
        Me.Button29.Size = New System.Drawing.Size(105, 22)
        Me.Button29.TabIndex = 85
        Me.Button29.Text = "Time Out"
        Me.Button29.UseVisualStyleBackColor = True
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(114, 508)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(44, 20)
        Me.TextBox9.TabIndex = 84
        '
        'ComboBox3
        '
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Items.AddRange(New Object() {"Even", "Mark", "None", "Odd", "Space"})
        Me.ComboBox3.Location = New System.Drawing.Point(114, 372)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(83, 21)
        Me.ComboBox3.TabIndex = 94
        '
        'ComboBox4
        '
        Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox4.FormattingEnabled = True
        Me.ComboBox4.Items.AddRange(New Object() {"1", "2"})
        Me.ComboBox4.Location = New System.Drawing.Point(114, 400)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(83, 21)
        Me.ComboBox4.TabIndex = 95
        '
        'ComboBox5
        '
        Me.ComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox5.FormattingEnabled = True
        Me.ComboBox5.Items.AddRange(New Object() {"None", "XOnXOff", "RequestToSend", "ReqToSend XOnXOff"})
        Me.ComboBox5.Location = New System.Drawing.Point(114, 453)
        Me.ComboBox5.Name = "ComboBox5"
        Me.ComboBox5.Size = New System.Drawing.Size(83, 21)
        Me.ComboBox5.TabIndex = 96
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(3, 259)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(194, 22)
        Me.Button10.TabIndex = 98
        Me.Button10.Text = "AutoStart Enable"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(3, 425)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(105, 23)
        Me.Button13.TabIndex = 99
        Me.Button13.Text = "Data Bit"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'ComboBox6
        '
        Me.ComboBox6.FormattingEnabled = True
        Me.ComboBox6.Items.AddRange(New Object() {"7", "8"})
        Me.ComboBox6.Location = New System.Drawing.Point(114, 427)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Size = New System.Drawing.Size(83, 21)
        Me.ComboBox6.TabIndex = 100
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(792, 592)
        Me.Controls.Add(Me.ComboBox6)
        Me.Controls.Add(Me.Button13)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.ComboBox5)
        Me.Controls.Add(Me.ComboBox4)
        Me.Controls.Add(Me.ComboBox3)
        Me.Controls.Add(Me.Button27)
        Me.Controls.Add(Me.Button28)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.TextBox8)
        Me.Controls.Add(Me.Button29)
        Me.Controls.Add(Me.Button26)
        Me.Controls.Add(Me.TextBox9)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Button21)
        Me.Controls.Add(Me.Button23)
        Me.Controls.Add(Me.Button18)
        Me.Controls.Add(Me.Button19)
        Me.Controls.Add(Me.TextBox5)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Button17)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Button14)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Button12)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Name = "Form1"
        Me.Text = "Host-Link (Omron) Example     Sample Automation Systems     www.sample-automation.example"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents HostLink_1 As HostLink.HostLink_
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox

End Class
