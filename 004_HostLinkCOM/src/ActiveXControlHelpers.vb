''' <summary>
''' What a Windows Forms control needs to behave as an ActiveX control: OLE colours for the COM
''' host, and focus and validation that a container's message loop does not provide.
''' </summary>
Friend Module ActiveXControlHelpers

    Friend Function GetOleColorFromColor(ByVal color As Color) As Integer
        Return ColorTranslator.ToOle(color)
    End Function

    Friend Function GetColorFromOleColor(ByVal oleColor As Integer) As Color
        Return ColorTranslator.FromOle(oleColor)
    End Function

    ''' <summary>
    ''' Once focus has left the control, its active child is released, so the child's leave runs now
    ''' and focus coming back enters the control again.
    ''' </summary>
    Friend Sub HandleFocus(ByVal control As UserControl)
        If Not control.ContainsFocus AndAlso control.ActiveControl IsNot Nothing Then
            control.ActiveControl = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Routes the focus loss of the control and of every control inside it to the handler.
    ''' </summary>
    Friend Sub WireUpHandlers(ByVal control As Control, ByVal handler As EventHandler)
        AddHandler control.LostFocus, handler
        For Each child As Control In control.Controls
            WireUpHandlers(child, handler)
        Next
    End Sub

End Module
