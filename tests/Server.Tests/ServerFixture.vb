Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' Starts one stand-in server (stubs/SmartWS) in-process on free ports for every test in the
''' "SmartWS" collection, and stops it at the end.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    Public ReadOnly Port As Integer = FreePort()
    Public ReadOnly RealtimePort As Integer = FreePort()
    Private ReadOnly oServer As SmartWS.SmartServer

    Public Sub New()
        oServer = New SmartWS.SmartServer(Port, RealtimePort)
        oServer.Start()
    End Sub

    Public ReadOnly Property ServiceUrl As String
        Get
            Return "http://127.0.0.1:" & Port & "/SmartWS/Service.asmx"
        End Get
    End Property

    ''' <summary>A 022 proxy set up the way the hosts set theirs.</summary>
    Public Function NewService() As TorneRel.Libraries.WebService.wsRef.Service
        Return New TorneRel.Libraries.WebService.wsRef.Service With {.Url = ServiceUrl, .Timeout = 10000}
    End Function

    Private Shared Function FreePort() As Integer
        Dim oProbe As New TcpListener(IPAddress.Loopback, 0)
        oProbe.Start()
        Dim intPort As Integer = CType(oProbe.LocalEndpoint, IPEndPoint).Port
        oProbe.Stop()
        Return intPort
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        oServer.Stop()
    End Sub

End Class

<CollectionDefinition("SmartWS")>
Public Class SmartWSCollection
    Implements ICollectionFixture(Of ServerFixture)
End Class
