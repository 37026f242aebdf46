' Stands in for: the vendor's data server (the SmartWS SOAP web service, the REST fund API and the
' real-time broadcast port), which can't be had. Start: SmartWS.exe HTTPPORT [REALTIMEPORT]; the
' real-time port defaults to HTTPPORT + 1. Everything listens on 127.0.0.1 only.
Module Program

    Function Main(ByVal args As String()) As Integer
        Dim intPort As Integer
        If args.Length < 1 OrElse Not Integer.TryParse(args(0), intPort) Then
            Console.WriteLine("usage: SmartWS.exe HTTPPORT [REALTIMEPORT]")
            Return 1
        End If
        Dim intRealtimePort As Integer = intPort + 1
        If args.Length > 1 Then intRealtimePort = CInt(args(1))

        Dim oServer As New SmartServer(intPort, intRealtimePort)
        oServer.Start()
        Console.WriteLine("SmartWS: http://127.0.0.1:" & intPort & "/SmartWS/Service.asmx, fund API /FundAPI/, real-time 127.0.0.1:" & intRealtimePort)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
        Return 0
    End Function

End Module
