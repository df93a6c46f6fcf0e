Public Class VerificaConcessionarioTests

    Shared Sub New()
        ' The stand-in SAV service listens where App.config points SavUrl.
        SavStandIn.ServizioSav.Avvia("http://127.0.0.1:8090/")
    End Sub

    <Fact>
    Public Sub VerifiesADealerThroughTheService()
        Using controllo As New InteropVerifica()
            controllo.NomeUtente = " sav "
            controllo.Password = "segreta"

            Assert.Equal(0, controllo.VerificaConcessionario("RSSMRA80A01H501U", "15/12/2026"))
            Assert.Equal("OK", controllo.Esito)
            Assert.Equal(12, controllo.VerificaConcessionario(" BNCLGU75B02F205X", "15/12/2026"))
            Assert.Equal("KO", controllo.Esito)
            Assert.Equal("Concessionario non autorizzato alla data 15/12/2026", controllo.EsitoDescrizione)
        End Using
    End Sub

    <Fact>
    Public Sub MissingFieldsGiveLocalCodesWithoutCallingTheService()
        ' Nothing listens on port 1: a call that reached the network would give 5.
        Dim client As New VerificaConcessionari.verificaConcessionari() With {.Url = "http://127.0.0.1:1/"}

        Assert.Equal(1, client.inviaVerificaConcessionario("RSSMRA80A01H501U", "15/12/2026"))
        client.NomeUtente = "sav"
        Assert.Equal(2, client.inviaVerificaConcessionario("RSSMRA80A01H501U", "15/12/2026"))
        client.Password = "segreta"
        Assert.Equal(3, client.inviaVerificaConcessionario("", "15/12/2026"))
        ' 31 February is not a real date, so TryParseExact fails and 4 is returned even though the
        ' other fields are set.
        Assert.Equal(4, client.inviaVerificaConcessionario("RSSMRA80A01H501U", "31/02/2026"))
        Assert.Equal("KO", client.Esito)
        Assert.Equal(5, client.inviaVerificaConcessionario("RSSMRA80A01H501U", "15/12/2026"))
        Assert.Equal("KO", client.Esito)
    End Sub

End Class
