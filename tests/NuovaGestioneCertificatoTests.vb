''' <summary>
''' Checks that GestisciCertificatoSky accepts SslPolicyErrors.None and rejects chain errors and
''' name mismatches, passing Nothing for the sender, certificate and chain.
''' </summary>
Public Class NuovaGestioneCertificatoTests
    <Fact>
    Public Sub AccettaSoloCertificatiSenzaErrori()
        Dim gestione As New NuovaGestioneCertificato
        Assert.True(gestione.GestisciCertificatoSky(Nothing, Nothing, Nothing, SslPolicyErrors.None))
        Assert.False(gestione.GestisciCertificatoSky(Nothing, Nothing, Nothing, SslPolicyErrors.RemoteCertificateChainErrors))
        Assert.False(gestione.GestisciCertificatoSky(Nothing, Nothing, Nothing, SslPolicyErrors.RemoteCertificateNameMismatch))
    End Sub
End Class
