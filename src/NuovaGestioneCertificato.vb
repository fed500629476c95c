' Supplies a certificate validation callback that accepts a server certificate only when the TLS
' handshake reported no policy errors.
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

Friend Class NuovaGestioneCertificato
    Public Function GestisciCertificatoSky(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal policyErrors As SslPolicyErrors) As Boolean
        Return policyErrors = SslPolicyErrors.None
    End Function
End Class
