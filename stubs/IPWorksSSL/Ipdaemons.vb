' Stand-in for nsoftware.IPWorksSSL.Ipdaemons (a commercial TCP server component that can't be had):
' a TCP listener over System.Net.Sockets; each client gets a ConnectionId, and OnDataIn is raised
' for each line ending in the connection's EOL (or for each read while EOL is empty).
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class IpdaemonsConnectedEventArgs
    Inherits EventArgs
    Public ReadOnly ConnectionId As Integer
    Public Sub New(connectionId As Integer)
        Me.ConnectionId = connectionId
    End Sub
End Class

Public Class IpdaemonsDisconnectedEventArgs
    Inherits IpdaemonsConnectedEventArgs
    Public Sub New(connectionId As Integer)
        MyBase.New(connectionId)
    End Sub
End Class

Public Class IpdaemonsDataInEventArgs
    Inherits IpdaemonsConnectedEventArgs
    Public ReadOnly Text As String
    Public ReadOnly TextB As Byte()
    Public Sub New(connectionId As Integer, textB As Byte())
        MyBase.New(connectionId)
        Me.TextB = textB
        Me.Text = System.Text.Encoding.Default.GetString(textB)
    End Sub
End Class

''' <summary>
''' Only plain TCP is used. Unlike the IPWorks SSL component it imitates, this stub has no SSL/TLS
''' settings and never encrypts a connection.
''' </summary>
Public Class Ipdaemons
    Public Event OnConnected(sender As Object, e As IpdaemonsConnectedEventArgs)
    Public Event OnDataIn(sender As Object, e As IpdaemonsDataInEventArgs)
    Public Event OnDisconnected(sender As Object, e As IpdaemonsDisconnectedEventArgs)

    Private m_Listener As TcpListener
    Private m_NextId As Integer = 0
    Private ReadOnly m_Clients As New Dictionary(Of Integer, TcpClient)
    Private ReadOnly m_EOL As New Dictionary(Of Integer, String)

    Public Property LocalPort As Integer

    ''' <summary>Setting True starts listening on 127.0.0.1:LocalPort (0 picks a free port and
    ''' writes it back to LocalPort); False stops listening.</summary>
    Public Property Listening As Boolean
        Get
            Return m_Listener IsNot Nothing
        End Get
        Set(value As Boolean)
            If value AndAlso m_Listener Is Nothing Then
                m_Listener = New TcpListener(IPAddress.Loopback, LocalPort)
                m_Listener.Start()
                LocalPort = CType(m_Listener.LocalEndpoint, IPEndPoint).Port
                Dim acceptor As New Thread(AddressOf AcceptClients)
                acceptor.IsBackground = True
                acceptor.Start(m_Listener)
            ElseIf Not value AndAlso m_Listener IsNot Nothing Then
                m_Listener.Stop()
                m_Listener = Nothing
            End If
        End Set
    End Property

    Public Property EOL(connectionId As Integer) As String
        Get
            SyncLock m_Clients
                Return If(m_EOL.ContainsKey(connectionId), m_EOL(connectionId), "")
            End SyncLock
        End Get
        Set(value As String)
            SyncLock m_Clients
                m_EOL(connectionId) = value
            End SyncLock
        End Set
    End Property

    ''' <summary>Writing sends the text as it is to the connection.</summary>
    Public WriteOnly Property DataToSend(connectionId As Integer) As String
        Set(value As String)
            Dim client As TcpClient = Nothing
            SyncLock m_Clients
                If Not m_Clients.TryGetValue(connectionId, client) Then Throw New ArgumentException("No connection " & connectionId)
            End SyncLock
            Dim bytes As Byte() = System.Text.Encoding.Default.GetBytes(value)
            client.GetStream().Write(bytes, 0, bytes.Length)
        End Set
    End Property

    ''' <summary>Sends the text followed by the connection's EOL (CRLF while none is set).</summary>
    Public Sub SendLine(connectionId As Integer, text As String)
        Dim lineEnd As String = EOL(connectionId)
        DataToSend(connectionId) = text & If(lineEnd = "", vbCrLf, lineEnd)
    End Sub

    Private Sub AcceptClients(state As Object)
        Dim listener As TcpListener = CType(state, TcpListener)
        Try
            Do
                Dim client As TcpClient = listener.AcceptTcpClient()
                Dim id As Integer
                SyncLock m_Clients
                    m_NextId += 1
                    id = m_NextId
                    m_Clients(id) = client
                End SyncLock
                RaiseEvent OnConnected(Me, New IpdaemonsConnectedEventArgs(id))
                Dim reader As New Thread(Sub() ReadClient(id, client))
                reader.IsBackground = True
                reader.Start()
            Loop
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
        End Try
    End Sub

    Private Sub ReadClient(id As Integer, client As TcpClient)
        Dim pending As New List(Of Byte)
        Dim buffer(4095) As Byte
        Try
            Dim stream As NetworkStream = client.GetStream()
            Do
                Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                If count <= 0 Then Exit Do
                pending.AddRange(buffer.Take(count))
                Dim lineEnd As Byte() = System.Text.Encoding.Default.GetBytes(EOL(id))
                If lineEnd.Length = 0 Then
                    RaiseEvent OnDataIn(Me, New IpdaemonsDataInEventArgs(id, pending.ToArray()))
                    pending.Clear()
                Else
                    Dim at As Integer = IndexOf(pending, lineEnd)
                    While at >= 0
                        RaiseEvent OnDataIn(Me, New IpdaemonsDataInEventArgs(id, pending.GetRange(0, at).ToArray()))
                        pending.RemoveRange(0, at + lineEnd.Length)
                        at = IndexOf(pending, lineEnd)
                    End While
                End If
            Loop
        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is ObjectDisposedException
        End Try
        SyncLock m_Clients
            m_Clients.Remove(id)
            m_EOL.Remove(id)
        End SyncLock
        client.Close()
        RaiseEvent OnDisconnected(Me, New IpdaemonsDisconnectedEventArgs(id))
    End Sub

    Private Shared Function IndexOf(data As List(Of Byte), pattern As Byte()) As Integer
        For i As Integer = 0 To data.Count - pattern.Length
            Dim j As Integer = 0
            While j < pattern.Length AndAlso data(i + j) = pattern(j)
                j += 1
            End While
            If j = pattern.Length Then Return i
        Next
        Return -1
    End Function
End Class
