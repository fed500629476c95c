' Exposes check-in, check-out and event-listing calls to COM clients. Each call passes its
' arguments to a SOAP proxy and flattens the reply into one tab-separated string. Every method
' first installs a NuovaGestioneCertificato certificate check, then calls the proxy inside a Try,
' so a failure returns an "Errore:" string instead of throwing. Results also land in the public
' fields, which only a successful call overwrites.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Runtime.InteropServices
Imports SkyManager.SkyGetEvents
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates


''' <summary>
''' ComClass makes these public fields and functions visible to COM callers, and all three methods
''' share the fields as output slots.
''' </summary>
<ComClass()> _
Public Class InterfacciaSky
    ' Campi Pubblici
    Public Esito As String
    Public DescrizioneEsito As String
    Public PinCorrente As String

    Public Errori As String

    Public Eventi() As EventContent

    ' Metodi Pubblici
    Public Function EseguiCheckIn(ByVal CodiceHotel As String, ByVal idChiaveHotel As String, ByVal DescStanza As String, ByVal orario As String) As String
        Dim ObjCheckIn As SkyCheckIn.CheckIn
        ObjCheckIn = New SkyCheckIn.CheckIn
        Dim ControllaValiditaCertificato As NuovaGestioneCertificato
        ControllaValiditaCertificato = New NuovaGestioneCertificato
        ' ServerCertificateValidationCallback is a static ServicePointManager setting, so this
        ' assignment governs every HTTPS request in the process, not only this proxy; it must be
        ' in place before the call so the handshake uses it.
        ServicePointManager.ServerCertificateValidationCallback = AddressOf ControllaValiditaCertificato.GestisciCertificatoSky
        Try
            ' DescrizioneEsito and PinCorrente are passed ByRef, so the proxy writes the reply
            ' straight into them, and if the call throws all three fields keep their earlier
            ' values; e.g. id "0", description "ok", pin "12" gives "Esito:0<tab>ok<tab>12".
            Me.Esito = ObjCheckIn.checkin(CodiceHotel, idChiaveHotel, DescStanza, orario, Me.DescrizioneEsito, Me.PinCorrente)
            Return "Esito:" & Me.Esito & vbTab & Me.DescrizioneEsito & vbTab & Me.PinCorrente
        Catch ex As Exception
            Return "Errore:" & ex.Message
        End Try
    End Function

    Public Function EseguiCheckOut(ByVal CodiceHotel As String, ByVal idChiaveHotel As String, ByVal DescStanza As String, ByVal orario As String) As String
        Dim ObjCheckOut As SkyCheckOut.CheckOut
        ObjCheckOut = New SkyCheckOut.CheckOut
        Dim ControllaValiditaCertificato As NuovaGestioneCertificato
        ControllaValiditaCertificato = New NuovaGestioneCertificato
        ServicePointManager.ServerCertificateValidationCallback = AddressOf ControllaValiditaCertificato.GestisciCertificatoSky
        Try
            Me.Esito = ObjCheckOut.checkout(CodiceHotel, idChiaveHotel, DescStanza, orario, Me.DescrizioneEsito)
            Return "Esito:" & Me.Esito & vbTab & Me.DescrizioneEsito
        Catch ex As Exception
            Return "Errore:" & ex.Message
        End Try
    End Function

    Public Function EseguiGetEvents(ByVal CodiceUtente As String, ByVal CodiceHotel As String, ByVal idChiaveHotel As String) As String
        Dim ListaEventi As List
        Dim ObjGetEvents As GetEvents
        ObjGetEvents = New GetEvents
        Dim ControllaValiditaCertificato As NuovaGestioneCertificato
        ControllaValiditaCertificato = New NuovaGestioneCertificato
        ServicePointManager.ServerCertificateValidationCallback = AddressOf ControllaValiditaCertificato.GestisciCertificatoSky
        Dim StringaRitorno As String
        Try
            ListaEventi = ObjGetEvents.getevents(CodiceHotel, idChiaveHotel, CodiceUtente)
            Esito = ListaEventi.id_esito
            DescrizioneEsito = ListaEventi.descr_esito
            StringaRitorno = "Esito:" & Esito & vbTab & DescrizioneEsito
            ' Eventi holds only this call's events: Nothing when none come back or for "-1100".
            Eventi = Nothing
            ' With code "-1100" the string ends after the status part; otherwise each event
            ' appends "| " plus its five fields joined by tabs, so two events give "Esito:e<tab>d|
            ' a<tab>…| b<tab>…".
            If Esito <> "-1100" Then
                If Not (ListaEventi.[Event] Is Nothing) Then
                    Eventi = ListaEventi.[Event]
                    For Each eventoSingolo As EventContent In Me.Eventi
                        StringaRitorno &= "| " & eventoSingolo.costo & vbTab & eventoSingolo.descr_camera & vbTab & eventoSingolo.tipo_evento & vbTab & eventoSingolo.data_acquisto & vbTab & eventoSingolo.descrizione_evento
                    Next
                Else
                    StringaRitorno = StringaRitorno & "| Nessun evento consumato"
                End If
            End If
            Return StringaRitorno
        Catch ex As Exception
            Return "Errore:" & ex.Message
        End Try
    End Function
End Class
