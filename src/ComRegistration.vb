''' <summary>
''' Writes and removes the registry keys that mark a class registered for COM as an ActiveX
''' control, so that COM containers offer it among their controls.
''' </summary>
Friend Module ComRegistration

    ' OLEMISC_SETCLIENTSITEFIRST Or OLEMISC_ACTIVATEWHENVISIBLE Or OLEMISC_INSIDEOUT Or
    ' OLEMISC_RECOMPOSEONRESIZE
    Private Const OleMiscStatus As Integer = &H20181

    Private Function ClassKey(ByVal t As Type) As String
        Return "CLSID\" & t.GUID.ToString("B").ToUpperInvariant()
    End Function

    Private Sub SetDefaultValue(ByVal parent As RegistryKey, ByVal name As String, ByVal value As String)
        Using key As RegistryKey = parent.CreateSubKey(name)
            key.SetValue("", value)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the Control, MiscStatus, TypeLib and Version keys under HKEY_CLASSES_ROOT\CLSID\{guid}.
    ''' The type library is the one that the assembly's Guid attribute names.
    ''' </summary>
    Sub RegisterControl(ByVal t As Type)
        Dim typeLib As GuidAttribute = CType(Attribute.GetCustomAttribute(t.Assembly, GetType(GuidAttribute)), GuidAttribute)
        Dim version As Version = t.Assembly.GetName().Version

        Using clsidKey As RegistryKey = Registry.ClassesRoot.CreateSubKey(ClassKey(t))
            clsidKey.CreateSubKey("Control").Close()
            SetDefaultValue(clsidKey, "MiscStatus", "0")
            SetDefaultValue(clsidKey, "MiscStatus\1", OleMiscStatus.ToString())
            SetDefaultValue(clsidKey, "TypeLib", "{" & typeLib.Value.ToUpperInvariant() & "}")
            SetDefaultValue(clsidKey, "Version", version.Major & "." & version.Minor)
        End Using
    End Sub

    ''' <summary>
    ''' Removes the keys that RegisterControl wrote.
    ''' </summary>
    Sub UnregisterControl(ByVal t As Type)
        For Each name As String In {"Control", "MiscStatus", "TypeLib", "Version"}
            Registry.ClassesRoot.DeleteSubKeyTree(ClassKey(t) & "\" & name, False)
        Next
    End Sub

End Module
