' Sostituto locale del web service SAV remoto, per usare il controllo senza il servizio reale.
' Risponde al metodo verificaConcessionari calcolando l'esito dai dati di concessionari.txt.
' Avvio: mono SavStandIn.exe http://127.0.0.1:8089/
Public Module ServizioSav

    Private Const SavNamespace As String = "urn:sav"
    Private Const FormatoData As String = "dd/MM/yyyy"

    Sub Main(ByVal args() As String)
        Avvia(args(0))
        Console.WriteLine("Servizio SAV sostitutivo in ascolto su " & args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ' Apre l'ascolto sul prefisso dato e risponde alle richieste in un thread a parte.
    Public Sub Avvia(ByVal prefisso As String)
        Dim ascoltatore As New HttpListener()
        ascoltatore.Prefixes.Add(prefisso)
        ascoltatore.Start()

        Dim servizio As New Thread(Sub()
                                       Do
                                           Rispondi(ascoltatore.GetContext())
                                       Loop
                                   End Sub)
        servizio.IsBackground = True
        servizio.Start()
    End Sub

    Private Sub Rispondi(ByVal contesto As HttpListenerContext)
        Dim richiesta As XDocument = XDocument.Load(contesto.Request.InputStream)
        Dim campo = Function(nome As String) richiesta.Descendants(XName.Get(nome, SavNamespace)).First().Value
        Dim descrizione As String = Nothing
        Dim codice As Integer = Verifica(campo("nomeUtente"), campo("password"), campo("codiceFiscale"), campo("data"), descrizione)

        Dim risposta As XElement = _
            <s:Envelope xmlns:s="http://schemas.xmlsoap.org/soap/envelope/"><s:Body>
                <verificaConcessionariResponse xmlns="urn:sav">
                    <verificaConcessionariResult><%= codice %></verificaConcessionariResult>
                    <descrizione><%= descrizione %></descrizione>
                </verificaConcessionariResponse>
            </s:Body></s:Envelope>

        contesto.Response.ContentType = "text/xml; charset=utf-8"
        Using scrittore As New StreamWriter(contesto.Response.OutputStream)
            scrittore.Write(risposta.ToString())
        End Using
    End Sub

    ' 0 = autorizzazione concessa, 10 = credenziali non valide, 11 = codice fiscale non di un
    ' concessionario, 12 = concessionario non autorizzato alla data
    Private Function Verifica(ByVal nomeUtente As String, ByVal password As String, ByVal codiceFiscale As String, _
      ByVal data As String, ByRef descrizione As String) As Integer
        Dim record = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "concessionari.txt")) _
            .Where(Function(riga) Not riga.StartsWith("#")).Select(Function(riga) riga.Split(";"c)).ToList()
        Dim giorno As Date

        If Not record.Any(Function(r) r(0) = "U" AndAlso r(1) = nomeUtente AndAlso r(2) = password) Then
            descrizione = "Credenziali non valide"
            Return 10
        End If

        Dim concessionario = record.FirstOrDefault(Function(r) r(0) = "C" AndAlso r(1) = codiceFiscale)
        If concessionario Is Nothing Then
            descrizione = "Il codice fiscale " & codiceFiscale & " non è di un concessionario"
            Return 11
        End If

        Date.TryParseExact(data, FormatoData, CultureInfo.InvariantCulture, DateTimeStyles.None, giorno)
        If giorno < Date.ParseExact(concessionario(2), FormatoData, CultureInfo.InvariantCulture) OrElse _
          giorno > Date.ParseExact(concessionario(3), FormatoData, CultureInfo.InvariantCulture) Then
            descrizione = "Concessionario non autorizzato alla data " & data
            Return 12
        End If

        descrizione = "Autorizzazione concessa"
        Return 0
    End Function

End Module
