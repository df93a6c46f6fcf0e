''' <summary>
''' Helpers that let a Windows Forms UserControl behave as an ActiveX control inside a COM host.
''' </summary>
Friend Module ActiveXControlHelpers

    ' COM clients exchange colours as OLE colour integers.
    Function GetOleColorFromColor(ByVal value As Color) As Integer
        Return ColorTranslator.ToOle(value)
    End Function

    Function GetColorFromOleColor(ByVal value As Integer) As Color
        Return ColorTranslator.FromOle(value)
    End Function

    ''' <summary>
    ''' Tells the form that holds the control that the control has lost the focus, so that the form
    ''' no longer counts it as its active control and controls in other MDI windows can be activated.
    ''' Mono leaves the active control as it is when it is set to Nothing.
    ''' </summary>
    Sub HandleFocus(ByVal target As Control)
        Dim parentForm As Form = target.FindForm()

        If parentForm IsNot Nothing AndAlso Not target.ContainsFocus AndAlso parentForm.ActiveControl Is target Then
            parentForm.ActiveControl = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Hooks the handler to the LostFocus event of the control and of every control inside it.
    ''' </summary>
    Sub WireUpHandlers(ByVal target As Control, ByVal handler As EventHandler)
        AddHandler target.LostFocus, handler

        For Each child As Control In target.Controls
            WireUpHandlers(child, handler)
        Next
    End Sub

End Module
