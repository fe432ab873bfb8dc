Imports System.Diagnostics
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

    ''' <summary>Writes a .hst project file of the given lines and returns its path.</summary>
    Public Function ProjectFile(ByVal ParamArray lines() As String) As String
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllLines(file, lines)
        Return file
    End Function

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
