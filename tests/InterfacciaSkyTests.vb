' The three calls of InterfacciaSky against the stand-in HotelServices, started once on a free loopback port.
Public Class InterfacciaSkyTests
    Private Shared ReadOnly indirizzo As String = AvviaStandIn()
    Private ReadOnly sky As New InterfacciaSky

    Private Shared Function AvviaStandIn() As String
        Dim prefisso As String = PrefissoLibero()
        HotelServices.HotelServices.Avvia(prefisso)
        Return prefisso
    End Function

    ' An address on a loopback port where nothing listens.
    Private Shared Function PrefissoLibero() As String
        ' Port 0 makes the system pick a free port. It is released at once, so it can be given to
        ' HttpListener or, in NessunServerDaErrore, left with nothing on it.
        Dim porta As New TcpListener(IPAddress.Loopback, 0)
        porta.Start()
        Dim prefisso As String = "http://127.0.0.1:" & CType(porta.LocalEndpoint, IPEndPoint).Port & "/"
        porta.Stop()
        Return prefisso
    End Function

    Public Sub New()
        Punta(indirizzo)
    End Sub

    ' Under dotnet test no config file is read, so the addresses are set on the settings themselves.
    Private Shared Sub Punta(ByVal prefisso As String)
        With Global.SkyManager.My.MySettings.Default
            .Item("SkyManager_SkyCheckIn_CheckIn") = prefisso & "CheckIn"
            .Item("SkyManager_SkyCheckOut_CheckOut") = prefisso & "CheckOut"
            .Item("SkyManager_SkyGetEvents_GetEvents") = prefisso & "GetEvents"
        End With
    End Sub

    <Fact>
    Public Sub CheckInDaIlPinUnaVoltaSola()
        Dim risposta As String = sky.EseguiCheckIn("HOTEL01", "K1", "Camera 1", "2026-12-15 10:00")
        Assert.Matches("^Esito:0" & vbTab & "Check-in eseguito" & vbTab & "\d{4}$", risposta)
        Assert.Equal("Esito:" & sky.Esito & vbTab & sky.DescrizioneEsito & vbTab & sky.PinCorrente, risposta)
        Assert.StartsWith("Esito:-1" & vbTab, sky.EseguiCheckIn("HOTEL01", "K1", "Camera 1", "2026-12-15 11:00"))
    End Sub

    <Fact>
    Public Sub CheckOutSoloDiUnaCameraInCheckIn()
        sky.EseguiCheckIn("HOTEL01", "K1", "Camera 2", "2026-12-15 10:00")
        Assert.Equal("Esito:0" & vbTab & "Check-out eseguito", sky.EseguiCheckOut("HOTEL01", "K1", "Camera 2", "2026-12-16 10:00"))
        Assert.Equal("Esito:-1" & vbTab & "Camera non in check-in", sky.EseguiCheckOut("HOTEL01", "K1", "Camera 2", "2026-12-16 11:00"))
    End Sub

    <Fact>
    Public Sub EventiConsumati()
        Assert.Equal("Esito:0" & vbTab & "OK" & "| 8.00" & vbTab & "Suite 1" & vbTab & "Pacchetto" & vbTab & "2026-12-04 18:00" & vbTab & "Pacchetto cinema giornaliero",
                     sky.EseguiGetEvents("U1", "HOTEL02", "K2"))
        Assert.Equal("Suite 1", Assert.Single(sky.Eventi).descr_camera)
        ' When there are events, each one is preceded by a '|', so the Split pieces minus one
        ' count them: 4 pieces means 3 events.
        Assert.Equal(3, sky.EseguiGetEvents("U1", "HOTEL01", "K1").Split("|"c).Length - 1)
        ' A call with no events, or with -1100, leaves no events from the call before in Eventi.
        Assert.Equal("Esito:0" & vbTab & "OK| Nessun evento consumato", sky.EseguiGetEvents("U1", "HOTEL09", "K9"))
        Assert.Null(sky.Eventi)
        ' This refills Eventi, so the Null below can only come from the -1100 call.
        sky.EseguiGetEvents("U1", "HOTEL01", "K1")
        Assert.Equal("Esito:-1100" & vbTab & "Codice utente mancante", sky.EseguiGetEvents("", "HOTEL01", "K1"))
        Assert.Null(sky.Eventi)
    End Sub

    <Fact>
    Public Sub UnErroreLasciaICampiDellaChiamataPrima()
        Dim risposta As String = sky.EseguiCheckIn("HOTEL01", "K1", "Camera 3", "2026-12-15 10:00")
        Assert.Equal("Errore:Campo mancante: codice_hotel", sky.EseguiCheckIn("", "K1", "Camera 3", "2026-12-15 10:00"))
        Assert.Equal(risposta, "Esito:" & sky.Esito & vbTab & sky.DescrizioneEsito & vbTab & sky.PinCorrente)
        Assert.StartsWith("Errore:", sky.EseguiCheckOut("", "K1", "Camera 3", "2026-12-16 10:00"))
        Assert.StartsWith("Errore:", sky.EseguiGetEvents("U1", "", "K1"))
    End Sub

    <Fact>
    Public Sub NessunServerDaErrore()
        ' This points the shared settings at a port with nothing listening, so every call fails to
        ' connect; the next test's constructor points them back.
        Punta(PrefissoLibero())
        Assert.StartsWith("Errore:", sky.EseguiCheckIn("HOTEL01", "K1", "Camera 4", "2026-12-15 10:00"))
        Assert.StartsWith("Errore:", sky.EseguiCheckOut("HOTEL01", "K1", "Camera 4", "2026-12-16 10:00"))
        Assert.StartsWith("Errore:", sky.EseguiGetEvents("U1", "HOTEL01", "K1"))
    End Sub
End Class
