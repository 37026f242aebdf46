' Stand-in for nsoftware.IPWorksSSL.Ipports (a commercial TCP client component that can't be had):
' a TCP client over System.Net.Sockets that raises OnDataIn for each line it receives.
Imports System.Net.Sockets
Imports System.Threading

Public Class IpportsConnectedEventArgs
    Inherits EventArgs
    Public ReadOnly StatusCode As Integer
    Public ReadOnly Description As String
    Public Sub New(statusCode As Integer, description As String)
        Me.StatusCode = statusCode
        Me.Description = description
    End Sub
End Class

Public Class IpportsDataInEventArgs
    Inherits EventArgs
    Public ReadOnly Text As String
    Public ReadOnly TextB As Byte()
    Public Sub New(textB As Byte())
        Me.TextB = textB
        Me.Text = System.Text.Encoding.Default.GetString(textB)
    End Sub
End Class

Public Class Ipports
    Implements IDisposable

    Public Event OnConnected(sender As Object, e As IpportsConnectedEventArgs)
    Public Event OnDataIn(sender As Object, e As IpportsDataInEventArgs)

    Private m_Client As TcpClient
    Private m_AcceptData As New ManualResetEvent(True)

    ''' <summary>While False, received data waits in the socket until it is set True again.</summary>
    Public Property AcceptData As Boolean
        Get
            Return m_AcceptData.WaitOne(0)
        End Get
        Set(value As Boolean)
            If value Then m_AcceptData.Set() Else m_AcceptData.Reset()
        End Set
    End Property

    Public ReadOnly Property Connected As Boolean
        Get
            Return m_Client IsNot Nothing AndAlso m_Client.Connected
        End Get
    End Property

    ''' <summary>Connects and raises OnConnected: StatusCode 0 on success, else the socket error.</summary>
    Public Sub Connect(host As String, port As Integer)
        Disconnect()
        Dim client As New TcpClient
        Try
            client.Connect(host, port)
        Catch ex As SocketException
            client.Close()
            RaiseEvent OnConnected(Me, New IpportsConnectedEventArgs(ex.ErrorCode, ex.Message))
            Return
        End Try
        m_Client = client
        RaiseEvent OnConnected(Me, New IpportsConnectedEventArgs(0, "OK"))
        Dim reader As New Thread(Sub() ReadLines(client))
        reader.IsBackground = True
        reader.Start()
    End Sub

    Private Sub ReadLines(client As TcpClient)
        Dim line As New IO.MemoryStream
        Dim buffer(4095) As Byte
        Try
            Dim stream As NetworkStream = client.GetStream()
            Do
                m_AcceptData.WaitOne()
                Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                If count <= 0 Then Exit Do
                ' Every LF ends a line here and a CR just before it is dropped, and this stub has
                ' no EOL property to change that, unlike the component, which raises OnDataIn with
                ' data as it arrives until an EOL is set; bytes after the last LF wait in line for
                ' the next read.
                For i As Integer = 0 To count - 1
                    If buffer(i) = 10 Then
                        Dim bytes As Byte() = line.ToArray()
                        If bytes.Length > 0 AndAlso bytes(bytes.Length - 1) = 13 Then Array.Resize(bytes, bytes.Length - 1)
                        line.SetLength(0)
                        RaiseEvent OnDataIn(Me, New IpportsDataInEventArgs(bytes))
                    Else
                        line.WriteByte(buffer(i))
                    End If
                Next
            Loop
        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is ObjectDisposedException
        End Try
    End Sub

    Public Sub Disconnect()
        If m_Client IsNot Nothing Then
            m_Client.Close()
            m_Client = Nothing
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Disconnect()
    End Sub
End Class
