Imports System.Diagnostics
Imports System.Reflection
Imports System.Threading

Public Module Helpers

    Public ReadOnly RepoRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../.."))

    ''' <summary>Runs the message loop until the condition holds; False when the time runs out.</summary>
    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Double = 10) As Boolean
        Dim deadline As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > deadline Then Return False
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
        Return True
    End Function

    ''' <summary>Calls a member of the control that is not public, as its own events would.</summary>
    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function

    Public Function FieldOf(ByVal target As Object, ByVal name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(target)
    End Function

    Public Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    ''' <summary>A HostLink_ docked in a shown form, as a host program places it.</summary>
    Public Function Hosted() As HostLink_
        Dim host As New Form With {.Size = New Drawing.Size(700, 450)}
        Dim c As New HostLink_ With {.Dock = DockStyle.Fill}
        host.Controls.Add(c)
        host.Show()
        Return c
    End Function

    ''' <summary>A mouse click on a tree node, through the tree's MouseUp handler.</summary>
    Public Sub ClickNode(ByVal c As HostLink_, ByVal node As TreeNode, Optional ByVal button As MouseButtons = MouseButtons.Left)
        node.EnsureVisible()
        Dim bounds As Drawing.Rectangle = node.Bounds
        CallPrivate(c, "TreeView1_MouseUp", c.TreeView1, New MouseEventArgs(button, 1, bounds.X + 2, bounds.Y + bounds.Height \ 2, 0))
    End Sub

    ''' <summary>Writes a .hst project file of the given lines and returns its path.</summary>
    Public Function ProjectFile(ByVal ParamArray lines() As String) As String
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

    ''' <summary>
    ''' Answers the next modal dialog of type T that opens: fills it, then closes it with result.
    ''' </summary>
    Public Sub Answer(Of T As Form)(ByVal fill As Action(Of T), Optional ByVal result As DialogResult = DialogResult.OK)
        Dim poll As New System.Windows.Forms.Timer With {.Interval = 20}
        AddHandler poll.Tick, Sub()
                                  Dim dialog As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                  If dialog Is Nothing Then Exit Sub
                                  poll.Stop()
                                  fill(dialog)
                                  If result <> DialogResult.None Then dialog.DialogResult = result
                              End Sub
        poll.Start()
    End Sub

    ''' <summary>Answers the next file dialog with the file name it was given, by its Open or Save button.</summary>
    Public Sub AnswerFile()
        Answer(Of Form)(Sub(dialog) Press(dialog), DialogResult.None)
    End Sub

    Private Sub Press(ByVal parent As Control)
        For Each child As Control In parent.Controls
            If TypeOf child Is Button AndAlso (child.Text = "Open" OrElse child.Text = "Save") Then
                CType(child, Button).PerformClick()
                Exit Sub
            End If
            Press(child)
        Next
    End Sub

End Module

''' <summary>
''' The stand-in PLC started through stubs/plc.sh for one link ("serial" or "fins"); Info is the
''' line that names the port path or address, Send passes a command to its standard input.
''' </summary>
Public NotInheritable Class Plc
    Implements IDisposable

    Private ReadOnly Shell As Process
    Public ReadOnly Info() As String

    Public Sub New(ByVal link As String)
        Dim start As New ProcessStartInfo("bash", """" & Path.Combine(RepoRoot, "stubs/plc.sh") & """ " & link) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Shell = Process.Start(start)
        Info = Shell.StandardOutput.ReadLine().Split(" "c)
        Do Until Shell.StandardOutput.ReadLine() = "ready"
        Loop
    End Sub

    Public Function Send(ByVal command As String) As String
        Shell.StandardInput.WriteLine(command)
        Return Shell.StandardOutput.ReadLine()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Shell.StandardInput.Close()
        Shell.WaitForExit(10000)
    End Sub

End Class

''' <summary>Closes the windows a test opened, so that none is left to Mono's finalizers.</summary>
Public MustInherit Class UiTest
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
            window.Dispose()
        Next
    End Sub

End Class
