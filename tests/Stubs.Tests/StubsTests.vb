' Tests three networking components against real loopback endpoints: a line-reading client fed by
' a TcpListener, a daemon that sends a line to a TcpClient, and a browser control that loads a
' page from an HttpListener. In each test, an event handler sets a ManualResetEvent, and the test
' waits on it for at most the shared ten-second span, so a missing event fails an assertion
' instead of hanging the run.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports nsoftware.IPWorksSSL
Imports Xunit

Public Class StubsTests
    Private Shared ReadOnly Wait As TimeSpan = TimeSpan.FromSeconds(10)

    <Fact>
    Public Sub Ipports_RaisesOnDataInForEachLineFromTheServer()
        ' Port 0 lets the system pick a free port, which is read back from LocalEndpoint for the
        ' Connect call.
        Dim server As New TcpListener(IPAddress.Loopback, 0)
        server.Start()
        Dim lines As New List(Of String), got2 As New ManualResetEvent(False), status As Integer = -1
        Dim client As New Ipports
        AddHandler client.OnConnected, Sub(s, e) status = e.StatusCode
        ' The handler can run off the test thread, so the list is locked, and the event is set on
        ' exactly the second line because the test expects two.
        AddHandler client.OnDataIn, Sub(s, e)
                                        SyncLock lines
                                            lines.Add(e.Text)
                                            If lines.Count = 2 Then got2.Set()
                                        End SyncLock
                                    End Sub
        client.Connect("127.0.0.1", CType(server.LocalEndpoint, IPEndPoint).Port)
        Using peer As TcpClient = server.AcceptTcpClient()
            ' The first line ends in CRLF but the second gets only a lone LF byte, written
            ' separately, so both terminators and a split write must still yield whole lines.
            Dim data As Byte() = Text.Encoding.ASCII.GetBytes("LE,PTT;35.25" & vbCrLf & "IS,SET;1")
            peer.GetStream().Write(data, 0, data.Length)
            peer.GetStream().Write(New Byte() {10}, 0, 1)
            Assert.True(got2.WaitOne(Wait))
        End Using
        ' OnConnected must have reported status code 0 for the connection.
        Assert.Equal(0, status)
        Assert.Equal({"LE,PTT;35.25", "IS,SET;1"}, lines)
        client.Dispose()
        server.Stop()
    End Sub

    <Fact>
    Public Sub Ipdaemons_SendsALineToAConnectedClient()
        Dim daemon As New Ipdaemons With {.LocalPort = 0}
        Dim connection As Integer = -1, connected As New ManualResetEvent(False)
        AddHandler daemon.OnConnected, Sub(s, e)
                                           connection = e.ConnectionId
                                           connected.Set()
                                       End Sub
        daemon.Listening = True
        ' Connecting to daemon.LocalPort relies on it holding the real bound port once listening
        ' starts, not the 0 it was given.
        Using client As New TcpClient("127.0.0.1", daemon.LocalPort)
            Assert.True(connected.WaitOne(Wait))
            ' With CRLF as this connection's line ending, ReadLine returns the text without the
            ' terminator.
            daemon.EOL(connection) = vbCrLf
            daemon.SendLine(connection, "%SET#1520.5")
            Using reader As New IO.StreamReader(client.GetStream())
                Assert.Equal("%SET#1520.5", reader.ReadLine())
            End Using
        End Using
        daemon.Listening = False
    End Sub

    <Fact>
    Public Sub WebView_NavigateRaisesNavigationCompletedWithThePageContent()
        ' The probe only reserves a free port number and is stopped before the HttpListener binds
        ' it; the prefix ends in "/" as HttpListener requires.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim prefix As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        Const page As String = "<html><head><title>Config</title></head><body>MainWeb=http://127.0.0.1/;</body></html>"
        Using listener As New HttpListener
            listener.Prefixes.Add(prefix)
            listener.Start()
            ' One BeginGetContext serves a single request, which is all the one navigation makes.
            listener.BeginGetContext(Sub(result)
                                         Dim context As HttpListenerContext = listener.EndGetContext(result)
                                         Dim body As Byte() = Text.Encoding.UTF8.GetBytes(page)
                                         context.Response.ContentType = "text/html; charset=utf-8"
                                         context.Response.OutputStream.Write(body, 0, body.Length)
                                         context.Response.Close()
                                     End Sub, Nothing)
            Dim browser As New efinTools.Utillities.WebBrowser.ucWebBrowserWebView2
            Dim content As String = Nothing, done As New ManualResetEvent(False)
            AddHandler browser.NavigationCompleted, Sub(sender, e, pageContent)
                                                        content = pageContent
                                                        done.Set()
                                                    End Sub
            browser.Navigate(prefix & "Config.asp")
            ' The events come on the navigating thread's message loop, pumped while the test waits.
            Dim dtmEnd As Date = Date.Now + Wait
            ' Waiting 20 ms between DoEvents calls keeps the message loop pumped until the event
            ' arrives or the deadline passes.
            While Not done.WaitOne(20) AndAlso Date.Now < dtmEnd
                System.Windows.Forms.Application.DoEvents()
            End While
            ' WaitOne(0) only tests whether the event was set, without waiting.
            Assert.True(done.WaitOne(0))
            Assert.Equal(page, content)
            Assert.Equal(prefix & "Config.asp", browser.Url)
        End Using
    End Sub
End Class
