Imports System.Net
Imports System.Net.Sockets
Imports Xunit

''' <summary>
''' Starts one stand-in server (stubs/SmartWS) in-process on free ports for every test in the
''' "SmartWS" collection, and stops it at the end. The tests find the day over: the server's feed
''' has sent the day's trades (its day opens when a client connects), which the replies answer. A
''' test that reads the feed starts a server of its own (New ServerFixture(False)) and reads it
''' while its day runs.
''' </summary>
Public Class ServerFixture
    Implements IDisposable

    Public ReadOnly Port As Integer = FreePort()
    Public ReadOnly RealtimePort As Integer = FreePort()
    Private ReadOnly oServer As SmartWS.SmartServer

    Public Sub New()
        Me.New(True)
    End Sub

    Friend Sub New(ByVal bDayOver As Boolean)
        oServer = New SmartWS.SmartServer(Port, RealtimePort)
        oServer.Feed.MinuteMilliseconds = 1000
        oServer.Start()
        If Not bDayOver Then Return
        Using oClient As New TcpClient("127.0.0.1", RealtimePort)
            Dim dtmUntil As Date = Date.Now.AddSeconds(90)
            While Not oServer.Feed.DaySent AndAlso Date.Now < dtmUntil
                Threading.Thread.Sleep(200)
            End While
        End Using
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
