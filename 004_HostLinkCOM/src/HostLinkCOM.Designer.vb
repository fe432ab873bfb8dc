Imports HostLink

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HostLinkCOM
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.HostLink_1 = New HostLink.HostLink_
        Me.SuspendLayout()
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
        Me.HostLink_1.PcBaudrate_ = CType(0, UInt32)
        Me.HostLink_1.PcDataBit_ = CType(0, UShort)
        Me.HostLink_1.PcFlowCon_ = Nothing
        Me.HostLink_1.PcParity_ = Nothing
        Me.HostLink_1.PcStopBit_ = CType(0, UShort)
        Me.HostLink_1.PollTime_ = CType(0, UShort)
        Me.HostLink_1.Size = New System.Drawing.Size(604, 285)
        Me.HostLink_1.StatusStrip_ = True
        Me.HostLink_1.TabIndex = 0
        Me.HostLink_1.TimeOutTime_ = CType(0, UShort)
        Me.HostLink_1.ToolStrip_ = True
        Me.HostLink_1.TreeviewMenu_ = True
        '
        'HostLinkCOM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.HostLink_1)
        Me.Name = "HostLinkCOM"
        Me.Size = New System.Drawing.Size(604, 285)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HostLink_1 As HostLink.HostLink_

End Class
