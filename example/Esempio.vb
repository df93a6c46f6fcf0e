' Fa la parte dell'host COM: mette il controllo su un form, imposta le credenziali e verifica
' ogni coppia codice fiscale e data data sulla riga di comando.
' Uso: Esempio.exe nomeUtente password codiceFiscale data [codiceFiscale data ...]
Module Esempio

    Sub Main(ByVal args() As String)
        Dim contenitore As New Form()
        Dim controllo As New InteropVerifica()
        contenitore.Controls.Add(controllo)

        controllo.NomeUtente = args(0)
        controllo.Password = args(1)
        For i As Integer = 2 To args.Length - 2 Step 2
            Dim codice As Integer = controllo.VerificaConcessionario(args(i), args(i + 1))
            Console.WriteLine("{0} {1}: {2} {3} {4}", args(i), args(i + 1), codice, controllo.Esito, controllo.EsitoDescrizione)
        Next
    End Sub

End Module
