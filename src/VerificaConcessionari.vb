Namespace VerificaConcessionari

    ''' <summary>
    ''' Client del web service SAV
    ''' </summary>
    ''' <remarks>Chiama il metodo remoto verificaConcessionari all'indirizzo letto dalla chiave
    ''' appSettings SavUrl della configurazione del programma host.</remarks>
    <WebServiceBinding(Namespace:=verificaConcessionari.SavNamespace)> _
    Public Class verificaConcessionari
        Inherits SoapHttpClientProtocol

        Friend Const SavNamespace As String = "urn:sav"

        Private strEsito As String
        Private strEsitoDescrizione As String

        Public Sub New()
            Me.Url = ConfigurationManager.AppSettings("SavUrl")
        End Sub

        ''' <summary>
        ''' Nome Utente web service SAV
        ''' </summary>
        Property NomeUtente() As String

        ''' <summary>
        ''' Password web service SAV
        ''' </summary>
        Property [Password]() As String

        ''' <summary>
        ''' Esito dell'ultima verifica: OK = L’autorizzazione è concessa, KO = L’autorizzazione non è concessa
        ''' </summary>
        ReadOnly Property Esito() As String
            Get
                Return strEsito
            End Get
        End Property

        ''' <summary>
        ''' Testo cortesia dell'ultima verifica
        ''' </summary>
        ReadOnly Property EsitoDescrizione() As String
            Get
                Return strEsitoDescrizione
            End Get
        End Property

        ''' <summary>
        ''' Verifica concessionario
        ''' </summary>
        ''' <param name="codiceFiscale">Codice Fiscale</param>
        ''' <param name="data">Data nel formato gg/mm/aaaa</param>
        ''' <returns>0 = OK; 1 = nome utente mancante, 2 = password mancante, 3 = codice fiscale
        ''' mancante, 4 = data mancante o non valida, 5 = servizio non raggiungibile o risposta non
        ''' valida; oltre il 5 il codice del servizio remoto.</returns>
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
