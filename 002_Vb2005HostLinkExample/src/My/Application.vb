Namespace My

    ' Starts the program: My.MyApplication opens Form1 as the main window.
    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Vb2005HostLinkExample.Form1
        End Sub

    End Class

End Namespace
