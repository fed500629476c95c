' Stand-in for the hotel services SOAP server, which can't be had here: it answers the CheckIn,
' CheckOut and GetEvents calls of SkyManager on loopback, keeping its state in memory.
Public Module HotelServices
    Private ReadOnly soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly ns As XNamespace = "http://www.serviceintegrator.example/existbus"
    ' Rooms checked in (codice_hotel, TAB, descr_camera) and their PIN.
    Private ReadOnly camere As New Dictionary(Of String, String)
    Private ReadOnly casuale As New Random

    Sub Main(ByVal args() As String)
        Dim prefisso As String = If(args.Length > 0, args(0), "http://127.0.0.1:8088/")
        Avvia(prefisso)
        Console.WriteLine("HotelServices in ascolto su " & prefisso)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ' Starts listening on the prefix and answers the requests on a background thread.
    Public Function Avvia(ByVal prefisso As String) As HttpListener
        Dim ascoltatore As New HttpListener
        ascoltatore.Prefixes.Add(prefisso)
        ascoltatore.Start()
        Dim servizio As New Thread(Sub()
                                       While ascoltatore.IsListening
                                           Rispondi(ascoltatore.GetContext())
                                       End While
                                   End Sub)
        servizio.IsBackground = True
        servizio.Start()
        Return ascoltatore
    End Function

    Private Sub Rispondi(ByVal contesto As HttpListenerContext)
        Dim risposta As XElement
        Try
            Dim richiesta As XElement = XDocument.Load(contesto.Request.InputStream).Root.Element(soap + "Body").Elements().First()
            Select Case contesto.Request.Url.AbsolutePath
                Case "/CheckIn"
                    risposta = CheckIn(richiesta)
                Case "/CheckOut"
                    risposta = CheckOut(richiesta)
                Case "/GetEvents"
                    risposta = GetEvents(richiesta)
                Case Else
                    contesto.Response.StatusCode = 404
                    contesto.Response.Close()
                    Return
            End Select
        Catch ex As Exception
            contesto.Response.StatusCode = 500
            risposta = New XElement(soap + "Fault", New XElement("faultcode", "soap:Client"), New XElement("faultstring", ex.Message))
        End Try
        Dim dati() As Byte = Text.Encoding.UTF8.GetBytes(New XElement(soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", soap.NamespaceName), New XElement(soap + "Body", risposta)).ToString(SaveOptions.DisableFormatting))
        contesto.Response.ContentType = "text/xml; charset=utf-8"
        contesto.Response.OutputStream.Write(dati, 0, dati.Length)
        contesto.Response.Close()
    End Sub

    ' The value of a required field (codice_hotel, id_chiave_hotel, descr_camera); an empty one is a fault.
    Private Function Campo(ByVal richiesta As XElement, ByVal nome As String) As String
        Dim valore As String = CStr(richiesta.Element(ns + nome))
        If String.IsNullOrEmpty(valore) Then
            Throw New ArgumentException("Campo mancante: " & nome)
        End If
        Return valore
    End Function

    ' The hotel of a request, which names its key too.
    Private Function Hotel(ByVal richiesta As XElement) As String
        Dim codice As String = Campo(richiesta, "codice_hotel")
        Campo(richiesta, "id_chiave_hotel")
        Return codice
    End Function

    Private Function Camera(ByVal richiesta As XElement) As String
        Return Hotel(richiesta) & vbTab & Campo(richiesta, "descr_camera")
    End Function

    Private Function CheckIn(ByVal richiesta As XElement) As XElement
        Dim chiave As String = Camera(richiesta)
        SyncLock camere
            If camere.ContainsKey(chiave) Then
                Return Esito("checkinResponse", "-1", "Camera già in check-in")
            End If
            camere(chiave) = casuale.Next(10000).ToString("0000")
            Return Esito("checkinResponse", "0", "Check-in eseguito", New XElement(ns + "pin_corrente", camere(chiave)))
        End SyncLock
    End Function

    Private Function CheckOut(ByVal richiesta As XElement) As XElement
        SyncLock camere
            If camere.Remove(Camera(richiesta)) Then
                Return Esito("checkoutResponse", "0", "Check-out eseguito")
            End If
            Return Esito("checkoutResponse", "-1", "Camera non in check-in")
        End SyncLock
    End Function

    ' One Event for each line of eventi.txt (codice_hotel;descr_camera;costo;tipo_evento;data_acquisto;descrizione_evento) of the hotel.
    Private Function GetEvents(ByVal richiesta As XElement) As XElement
        Dim codice As String = Hotel(richiesta)
        If String.IsNullOrEmpty(CStr(richiesta.Element(ns + "codice_utente"))) Then
            Return New XElement(ns + "geteventsResponse", Esito("return", "-1100", "Codice utente mancante"))
        End If
        Dim eventi = From riga In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "eventi.txt"))
                     Let parti = riga.Split(";"c)
                     Where parti(0) = codice
                     Select New XElement(ns + "Event", New XElement(ns + "costo", parti(2)), New XElement(ns + "descr_camera", parti(1)),
                                         New XElement(ns + "tipo_evento", parti(3)), New XElement(ns + "data_acquisto", parti(4)), New XElement(ns + "descrizione_evento", parti(5)))
        Return New XElement(ns + "geteventsResponse", Esito("return", "0", "OK", eventi))
    End Function

    Private Function Esito(ByVal nome As String, ByVal idEsito As String, ByVal descrEsito As String, ByVal ParamArray altro() As Object) As XElement
        Return New XElement(ns + nome, New XElement(ns + "id_esito", idEsito), New XElement(ns + "descr_esito", descrEsito), altro)
    End Function
End Module
