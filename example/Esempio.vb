' The front-desk program's part: makes one call of InterfacciaSky from the command line and prints its reply.
Module Esempio
    Function Main(ByVal args() As String) As Integer
        Dim sky As New SkyManager.InterfacciaSky
        If args.Length = 5 AndAlso args(0) = "checkin" Then
            Console.WriteLine(sky.EseguiCheckIn(args(1), args(2), args(3), args(4)))
        ElseIf args.Length = 5 AndAlso args(0) = "checkout" Then
            Console.WriteLine(sky.EseguiCheckOut(args(1), args(2), args(3), args(4)))
        ElseIf args.Length = 4 AndAlso args(0) = "eventi" Then
            Console.WriteLine(sky.EseguiGetEvents(args(1), args(2), args(3)))
        Else
            Console.WriteLine("Uso: Esempio checkin|checkout CodiceHotel idChiaveHotel DescStanza orario" & vbLf & "     Esempio eventi CodiceUtente CodiceHotel idChiaveHotel")
            Return 1
        End If
        Return 0
    End Function
End Module
