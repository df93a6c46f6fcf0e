''' <summary>
''' Checks the COM-facing behaviour of InteropVerifica from outside. The register and unregister
''' functions are found by reflection and run against HKEY_CLASSES_ROOT, colours are set through the
''' OLE-colour properties, and the protected click handlers are invoked directly. Focus is moved
''' across two real forms, with Application.DoEvents pumping the messages. Both focus tests share
''' EventsLeavingTheControl, which records the control's Leave, Validating and Validated events in
''' the order they fire.
''' </summary>
Public Class InteropVerificaTests

    <Fact>
    Public Sub RegisterAndUnregisterWriteAndRemoveTheControlKeys()
        Dim control As Type = GetType(InteropVerifica)
        Dim classKey As String = "CLSID\{" & InteropVerifica.ClassId.ToUpperInvariant() & "}"
        ' As regasm does: call the methods marked ComRegisterFunction and ComUnregisterFunction.
        Dim comFunction = Function(marker As Type) control.GetMethods(BindingFlags.NonPublic Or BindingFlags.Static) _
            .Single(Function(m) m.IsDefined(marker, False))

        ' Single throws unless exactly one static non-public method carries the marker, so this
        ' also fails if the register function is missing or duplicated.
        comFunction(GetType(ComRegisterFunctionAttribute)).Invoke(Nothing, {control})
        Using key As RegistryKey = Registry.ClassesRoot.OpenSubKey(classKey)
            Assert.NotNull(key.OpenSubKey("Control"))
            ' The value is the decimal text of OleMiscStatus in ComRegistration: &H20181 is 2 ×
            ' 65536 + 385 = 131457.
            Assert.Equal("131457", key.OpenSubKey("MiscStatus\1").GetValue(""))
            Assert.Equal("{5F0B8A3E-2C41-4D7A-9E63-1B7D0C4A8F25}", key.OpenSubKey("TypeLib").GetValue(""))
            ' Only Major.Minor of the assembly version is written, so any 1.0.x.x assembly gives
            ' 1.0.
            Assert.Equal("1.0", key.OpenSubKey("Version").GetValue(""))
        End Using

        comFunction(GetType(ComUnregisterFunctionAttribute)).Invoke(Nothing, {control})
        ' UnregisterControl deletes only the four subkeys and keeps the CLSID key, so the key
        ' still opens here and must be left with no subkeys.
        Assert.Empty(Registry.ClassesRoot.OpenSubKey(classKey).GetSubKeyNames())
    End Sub

    <Fact>
    Public Sub ColoursAreExchangedAsOleColours()
        Using controllo As New InteropVerifica()
            ' OLE colours are 0x00BBGGRR, so &HFF is red 255 with green and blue at 0, and
            ' Color.Blue comes back as &HFF0000.
            controllo.ForegroundColor = &HFF
            Assert.Equal(Color.Red.ToArgb(), controllo.ForeColor.ToArgb())
            controllo.BackColor = Color.Blue
            Assert.Equal(&HFF0000, controllo.BackgroundColor)
        End Using
    End Sub

    <Fact>
    Public Sub ClickAndDblClickReachTheSubscriber()
        Using controllo As New InteropVerifica()
            Dim raised As New List(Of String)
            AddHandler controllo.Click, Sub() raised.Add("Click")
            AddHandler controllo.DblClick, Sub() raised.Add("DblClick")

            For Each name As String In {"OnClick", "OnDoubleClick"}
                GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(controllo, {EventArgs.Empty})
            Next
            Assert.Equal({"Click", "DblClick"}, raised)
        End Using
    End Sub

    ' The focus moves between two text boxes in the control, then to one on another form, as it
    ' does to another window of a COM host.
    Private Function EventsLeavingTheControl(ByVal cancel As Boolean) As List(Of String)
        Dim raised As New List(Of String)
        Using host As New Form(), other As New Form()
            Dim controllo As New InteropVerifica()
            Dim first As New TextBox(), second As New TextBox(), outside As New TextBox()
            host.Controls.Add(controllo)
            controllo.Controls.Add(first)
            controllo.Controls.Add(second)
            other.Controls.Add(outside)
            AddHandler controllo.Leave, Sub() raised.Add("Leave")
            AddHandler controllo.Validating, Sub(s, e)
                                                 raised.Add("Validating")
                                                 e.Cancel = cancel
                                             End Sub
            AddHandler controllo.Validated, Sub() raised.Add("Validated")
            host.Show()
            other.Show()
            Application.DoEvents()
            ' Drops the events raised while the forms were first shown, so only the moves below
            ' are recorded.
            raised.Clear()

            For Each target As Control In {first, second, outside}
                target.FindForm().Activate()
                target.Focus()
                Application.DoEvents()
            Next
            If cancel Then raised.Add("focus back: " & second.Focused)
        End Using
        Return raised
    End Function

    <Fact>
    Public Sub LeavingTheWholeControlRaisesLeaveValidatingValidated()
        ' Moving between the two inner text boxes raises none of the three events; only the move
        ' to the other form does.
        Assert.Equal({"Leave", "Validating", "Validated"}, EventsLeavingTheControl(False))
    End Sub

    <Fact>
    Public Sub CancelledValidationSendsTheFocusBackAndSkipsValidated()
        Assert.Equal({"Leave", "Validating", "focus back: True"}, EventsLeavingTheControl(True))
    End Sub

End Class
