' Example host for HostLinkCOM. A COM container is not at hand here, so this program does the
' container's part: it creates the control by its name, places it on a form, loads the .hst file
' given on its command line, connects, and prints the events the control forwards.
Module Program

    Private WithEvents Control As HostLink_COM.HostLinkCOM

    Sub Main(ByVal args() As String)
        Control = CType(CreateObject("HostLink_COM.HostLinkCOM"), HostLink_COM.HostLinkCOM)
        Control.Dock = DockStyle.Fill
        Dim host As New Form With {.Text = "HostLinkCOM host", .Size = New Size(640, 400)}
        host.Controls.Add(Control)
        AddHandler host.Shown, Sub()
                                   If args.Length > 0 Then Control.LoadSettings_ = args(0)
                                   Control.Connect_ = True
                               End Sub
        Application.Run(host)
    End Sub

    Private Sub Show(ByVal name As String, ByVal sender As Object, ByVal ParamArray values() As Object)
        Console.WriteLine(name & " from " & sender.GetType().Name & ": " & String.Join(", ", Array.ConvertAll(values, Function(v) v.GetType().Name & " " & CStr(v))))
    End Sub

    Private Sub Control_Connectedcom(ByVal sender As Object, ByVal Status As Boolean) Handles Control.Connectedcom
        Show("Connectedcom", sender, Status)
    End Sub

    Private Sub Control_ReadValuecom(ByVal sender As Object, ByVal TagId As Integer, ByVal Value As String) Handles Control.ReadValuecom
        Show("ReadValuecom", sender, TagId, Value)
    End Sub

    Private Sub Control_ReadErrcom(ByVal sender As Object, ByVal TagId As Integer) Handles Control.ReadErrcom
        Show("ReadErrcom", sender, TagId)
    End Sub

    Private Sub Control_SetErrcom(ByVal sender As Object, ByVal TagId As Integer) Handles Control.SetErrcom
        Show("SetErrcom", sender, TagId)
    End Sub

    Private Sub Control_TimeOutcom(ByVal sender As Object, ByVal StationName As String) Handles Control.TimeOutcom
        Show("TimeOutcom", sender, StationName)
    End Sub

    Private Sub Control_GenericErrcom(ByVal sender As Object, ByVal Message As String) Handles Control.GenericErrcom
        Show("GenericErrcom", sender, Message)
    End Sub

End Module
