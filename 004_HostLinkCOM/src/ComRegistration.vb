Imports Microsoft.Win32

''' <summary>
''' The registry entries, beyond those of a plain COM class, that mark a class as an ActiveX
''' control for its containers: the Control and MiscStatus keys, its type library and version.
''' </summary>
Friend Module ComRegistration

    Private Function ClassKeyName(ByVal t As Type) As String
        Return "CLSID\{" & t.GUID.ToString().ToUpper() & "}"
    End Function

    Friend Sub RegisterControl(ByVal t As Type)
        Using classKey As RegistryKey = Registry.ClassesRoot.CreateSubKey(ClassKeyName(t))
            classKey.CreateSubKey("Control").Close()
            Using miscStatus As RegistryKey = classKey.CreateSubKey("MiscStatus")
                ' OLEMISC_RECOMPOSEONRESIZE, CANTLINKINSIDE, INSIDEOUT, ACTIVATEWHENVISIBLE, SETCLIENTSITEFIRST
                miscStatus.SetValue("", "131457")
            End Using
            Using typeLib As RegistryKey = classKey.CreateSubKey("TypeLib")
                Dim library As Runtime.InteropServices.GuidAttribute = CType(t.Assembly.GetCustomAttributes(GetType(Runtime.InteropServices.GuidAttribute), False)(0), Runtime.InteropServices.GuidAttribute)
                typeLib.SetValue("", "{" & library.Value.ToUpper() & "}")
            End Using
            Using version As RegistryKey = classKey.CreateSubKey("Version")
                Dim v As Version = t.Assembly.GetName().Version
                version.SetValue("", v.Major & "." & v.Minor)
            End Using
        End Using
    End Sub

    Friend Sub UnregisterControl(ByVal t As Type)
        Using classKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(ClassKeyName(t), True)
            If classKey Is Nothing Then Exit Sub
            For Each name As String In New String() {"Control", "MiscStatus", "TypeLib", "Version"}
                classKey.DeleteSubKeyTree(name, False)
            Next
        End Using
    End Sub

End Module
