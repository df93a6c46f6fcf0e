Namespace VerificaConcessionari

    ''' <summary>
    ''' Client del web service SAV, all'indirizzo della chiave appSettings SavUrl del programma host
    ''' </summary>
    <WebServiceBinding(Namespace:=verificaConcessionari.SavNamespace)> _
    Public Class verificaConcessionari
        Inherits SoapHttpClientProtocol

        Friend Const SavNamespace As String = "urn:sav"

        ' Letto prima del costruttore della classe base: dopo, Mono non legge più gli appSettings di
        ' un AppDomain secondario.
        Private Shared ReadOnly strSavUrl As String = ConfigurationManager.AppSettings("SavUrl")

        Private strEsito As String
        Private strEsitoDescrizione As String

        Public Sub New()
            ' Senza indirizzo la chiamata fallisce e restituisce 5.
            If strSavUrl IsNot Nothing Then Me.Url = strSavUrl
        End Sub

        Property NomeUtente() As String

        Property [Password]() As String

        ReadOnly Property Esito() As String
            Get
                Return strEsito
            End Get
        End Property

        ReadOnly Property EsitoDescrizione() As String
            Get
                Return strEsitoDescrizione
            End Get
        End Property

        ''' <summary>
        ''' Verifica concessionario, con la data nel formato gg/mm/aaaa
        ''' </summary>
        ''' <returns>0 = OK; 1 = nome utente, 2 = password, 3 = codice fiscale mancante, 4 = data
        ''' mancante o non valida, 5 = servizio non raggiungibile; oltre il 5 il codice del servizio.</returns>
        Function inviaVerificaConcessionario(ByVal codiceFiscale As String, ByVal data As String) As Integer
            Dim codice As Integer
            Dim dataVerifica As Date

            If NomeUtente = "" Then
                codice = 1
                strEsitoDescrizione = "Nome utente mancante"
            ElseIf Password = "" Then
                codice = 2
                strEsitoDescrizione = "Password mancante"
            ElseIf codiceFiscale = "" Then
                codice = 3
                strEsitoDescrizione = "Codice fiscale mancante"
            ElseIf Not Date.TryParseExact(data, "dd/MM/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, dataVerifica) Then
                codice = 4
                strEsitoDescrizione = "Data mancante o non valida (gg/mm/aaaa)"
            Else
                Try
                    codice = verificaConcessionari(NomeUtente, Password, codiceFiscale, data, strEsitoDescrizione)
                Catch ex As Exception
                    codice = 5
                    strEsitoDescrizione = "Servizio SAV non raggiungibile: " & ex.Message
                End Try
            End If

            strEsito = If(codice = 0, "OK", "KO")
            Return codice
        End Function

        ''' <summary>
        ''' Metodo remoto verificaConcessionari del web service SAV
        ''' </summary>
        <SoapDocumentMethod(SavNamespace & "/verificaConcessionari", RequestNamespace:=SavNamespace, ResponseNamespace:=SavNamespace)> _
        Public Function verificaConcessionari(ByVal nomeUtente As String, ByVal password As String, ByVal codiceFiscale As String, _
          ByVal data As String, <Out()> ByRef descrizione As String) As Integer
            Dim risultati() As Object = Invoke("verificaConcessionari", New Object() {nomeUtente, password, codiceFiscale, data})

            descrizione = CStr(risultati(1))
            Return CInt(risultati(0))
        End Function

    End Class

End Namespace
