<Microsoft.VisualBasic.ComClass(InteropVerifica.ClassId, InteropVerifica.InterfaceId, InteropVerifica.EventsId)> _
Partial Public Class InteropVerifica

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "120206df-d1aa-4041-994b-60d532f53ced"
    Public Const InterfaceId As String = "30e22379-5da6-4af5-b039-ad0df5e5db10"
    Public Const EventsId As String = "384b4377-f7b8-4238-9ca1-c0b659013f86"
#End Region


#Region "COM Registration"
    ' This function is called when the assembly is registered for use from COM.
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    ' This function is called when the assembly is unregistered.
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

    ''' <summary>
    ''' COM creates the control through this public parameterless constructor, so it must not take
    ''' arguments.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()

        ' The client object must exist before any property or VerificaConcessionario is used,
        ' because they all read through it without a Nothing check.
        objVerificaConcessionari = New VerificaConcessionari.verificaConcessionari()
        ' Add any initialization after the InitializeComponent() call.
        Call OnCreateControl()
    End Sub


#Region "COM-visible events"
#Region "Mouse events"
    ''' <summary>
    ''' Shadows hides the base Click event so COM clients see a parameterless event. The handler
    ''' below re-raises it.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

#End Region
#End Region

    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles MyBase.Click

        RaiseEvent Click()
    End Sub

    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles Me.DoubleClick

        RaiseEvent DblClick()
    End Sub


#Region "COM-visible properties"
    Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Overloads Property [Enabled]() As Boolean
        Get
            Return MyBase.[Enabled]
        End Get
        Set(ByVal value As Boolean)
            MyBase.[Enabled] = value
        End Set
    End Property

    Overloads Property ForegroundColor() As Integer
        Get
            ' COM clients exchange colours as OLE colour integers, so the value is converted in
            ' both directions.
            Return ActiveXControlHelpers.GetOleColorFromColor(Me.ForeColor)
        End Get
        Set(ByVal value As Integer)
            Me.ForeColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Overloads Property BackgroundColor() As Integer
        Get
            Return ActiveXControlHelpers.GetOleColorFromColor(Me.BackColor)
        End Get
        Set(ByVal value As Integer)
            Me.BackColor = ActiveXControlHelpers.GetColorFromOleColor(value)
        End Set
    End Property

    Overloads Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not value Is Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not " + _
                  "supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            ' The base image is always cleared, even for a non-null value. Together with the
            ' getter, this means no background image is ever kept.
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

#End Region

#Region "COM-visible methods"
    Overloads Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

#End Region

    ' We need properly tell the form when the control has lost the focus
    ' so it can realize controls in other MDI windows.
    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
      Handles Me.LostFocus

        ActiveXControlHelpers.HandleFocus(Me)
    End Sub


#Region "Control efficiency code"
    '
    ' The following code is not required for this control to work correctly
    ' but is useful for performance reasons. It ensures that the form does
    ' the minimal amount of processing necessary to display the control. It
    ' also allows the control to receive appropriate messages from Windows.
    '

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, UnmanagedCode:=True)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_SETFOCUS = &H7
        Const WM_PARENTNOTIFY = &H210
        Const WM_DESTROY = &H2

        If m.Msg = WM_SETFOCUS Then
            ' Raise the Enter event
            OnEnter(New System.EventArgs())
        ElseIf m.Msg = WM_PARENTNOTIFY AndAlso (m.WParam.ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204) Then
            ' This is called when the control receives a WM_PARENTNOTIFY message
            ' informing it that the mouse has been clicked over top of it. In response
            ' to this message we ensure that the control can receive focus.

            ' Check that the control isn't the parent (aka container) of the currently
            ' focused control. This happens if the user clicks inside a UserControl
            ' that contains a textbox, then the UserControl itself would sink the 
            ' WM_PARENTNOTIFY message if we don't check.
            If Not ContainsFocus Then
                ' Raise the Enter event
                OnEnter(New System.EventArgs())
            End If
        ElseIf (m.Msg = WM_DESTROY) AndAlso _
          Not IsDisposed AndAlso Not Disposing Then
            ' We need to take care of a destroy message from outside the control's
            ' DestroyHandle code. This is necessary to prevent GDI leaks
            Dispose()
        End If

        ' The base procedure always runs, even after Dispose on WM_DESTROY. The checks above only
        ' add behaviour and never consume a message.
        MyBase.WndProc(m)
    End Sub

    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) _
      Handles Me.ControlAdded

        ' Each child added to the control is hooked to ValidationHandler, so leaving any child
        ' runs the control-level checks.
        ActiveXControlHelpers.WireUpHandlers(e.Control, AddressOf ValidationHandler)
    End Sub

    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Leaving one child for another child of this control changes nothing. Leave and
        ' validation run only when focus goes outside the control as a whole.
        If ContainsFocus = True Then
            Exit Sub
        End If

        ' Fire the leave event
        OnLeave(e)

        ' Check for the control causing validation to be fired
        If CausesValidation = True Then
            ' Validate and if necessary set the focus back to this control
            Dim c As New System.ComponentModel.CancelEventArgs
            OnValidating(c)

            ' A cancelled validation sends focus back to the active child and skips Validated. If
            ' there is no active child, the cancel has no effect and Validated still fires.
            If c.Cancel AndAlso Not ActiveControl Is Nothing Then
                ActiveControl.Focus()
                Exit Sub
            End If

            ' Fire the validated message
            OnValidated(e)
        End If
    End Sub

#End Region

#Region "Class objects"
    Private WithEvents objVerificaConcessionari As VerificaConcessionari.verificaConcessionari
#End Region

#Region "Property implementation"

    ''' <summary>
    ''' Nome Utente web service SAV
    ''' </summary>
    ''' <value><c>utente</c>Variabile stringa Nome Utente</value>
    ''' <returns><c>String</c></returns>
    ''' <remarks>Nome Utente web service SAV</remarks>
    Property NomeUtente() As String
        Get
            Return objVerificaConcessionari.NomeUtente
        End Get
        Set(ByVal value As String)
            ' Only the trimmed value is stored. Reading the property back can therefore differ
            ' from what was set, and Nothing is stored as an empty string.
            objVerificaConcessionari.NomeUtente = Trim(value)
        End Set
    End Property

    ''' <summary>
    ''' Password web service SAV
    ''' </summary>
    ''' <value>Variabile stringa Password</value>
    ''' <returns><c>String</c></returns>
    ''' <remarks>Password web service SAV</remarks>
    Property [Password]() As String
        Get
            Return objVerificaConcessionari.Password
        End Get
        Set(ByVal value As String)
            ' Trimmed like NomeUtente, so leading or trailing spaces in the password are never
            ' passed on.
            objVerificaConcessionari.Password = Trim(value)
        End Set
    End Property

    ''' <summary>
    ''' Esito operazione, esito della chiamata remota al metodo verificaConcessionari
    ''' </summary>
    ''' <returns><c>String</c></returns>
    ''' <remarks>OK = L’autorizzazione è concessa,KO = L’autorizzazione non è concessa</remarks>
    ReadOnly Property Esito() As String
        Get
            ' Nothing is cached here; the value is read from the client object on every get.
            Return objVerificaConcessionari.Esito
        End Get
    End Property

    ''' <summary>
    ''' Testo cortesia verifica concessionari
    ''' </summary>
    ''' <returns><c>String</c></returns>
    ''' <remarks>Testo cortesia verifica concessionari, utilizzata maggiormente nella gestione errori.</remarks>
    ReadOnly Property EsitoDescrizione() As String
        Get
            Return objVerificaConcessionari.EsitoDescrizione
        End Get
    End Property


    ''' <summary>
    ''' Verifica concessionario
    ''' </summary>
    ''' <param name="parStrCodiceFiscale">Variabile stringa Codice Fiscale</param>
    ''' <param name="parStrData">Variabile stringa Data</param>
    ''' <returns><c>Integer</c>
    ''' 0 = OK, errori compresi fra 1 e 5 sono gestiti dentro InteropVerificaConcessionari
    ''' e vanno dentro KO,
    ''' errori al di sopra del 5 sono gestiti dal servizio remoto.
    ''' </returns>
    Function VerificaConcessionario(ByVal parStrCodiceFiscale As String, ByVal parStrData As String) As Integer
        ' Both arguments are trimmed first. Trim turns Nothing into an empty string, so a missing
        ' tax code or date is sent as "" and does not fail here. The client's integer result is
        ' returned unchanged.
        VerificaConcessionario = objVerificaConcessionari.inviaVerificaConcessionario(Trim(parStrCodiceFiscale), Trim(parStrData))
    End Function

#End Region

End Class
