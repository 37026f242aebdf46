' Stand-in for nsoftware.IPWorksSSL.Https (a commercial HTTP client component that can't be had):
' Get fetches the URL with HttpWebRequest, keeps the body in TransferredData and raises OnEndTransfer;
' a failed request raises OnError and throws.
Imports System.ComponentModel
Imports System.Net

Public Enum HttpsFirewallTypes
    fwNone = 0
End Enum

Public Class HttpsEndTransferEventArgs
    Inherits EventArgs
    Public ReadOnly Direction As Integer
    Public Sub New(direction As Integer)
        Me.Direction = direction
    End Sub
End Class

Public Class HttpsErrorEventArgs
    Inherits EventArgs
    Public ReadOnly ErrorCode As Integer
    Public ReadOnly Description As String
    Public Sub New(errorCode As Integer, description As String)
        Me.ErrorCode = errorCode
        Me.Description = description
    End Sub
End Class

Public Class Https
    Inherits Component

    Public Event OnEndTransfer(sender As Object, e As HttpsEndTransferEventArgs)
    Public Event OnError(sender As Object, e As HttpsErrorEventArgs)

    Public Sub New()
    End Sub

    Public Sub New(container As IContainer)
        container.Add(Me)
    End Sub

    Public Property About As String = ""
    ''' <summary>
    ''' Get never reads FirewallType, FirewallPort, ProxyAuthorization, SSLCertStore or
    ''' SSLCertStoreB, so setting them changes nothing in this stub, unlike the component, which
    ''' connects through the firewall set here; only ProxyServer, ProxyPort, ProxyUser and
    ''' ProxyPassword reach the request.
    ''' </summary>
    Public Property FirewallType As HttpsFirewallTypes = HttpsFirewallTypes.fwNone
    Public Property FirewallPort As Integer
    ''' <summary>When set, the events are raised on this object's thread.</summary>
    Public Property InvokeThrough As ISynchronizeInvoke
    Public Property ProxyServer As String = ""
    Public Property ProxyPort As Integer
    Public Property ProxyUser As String = ""
    Public Property ProxyPassword As String = ""
    Public Property ProxyAuthorization As String = ""
    Public Property SSLCertStore As String = ""
    Public Property SSLCertStoreB As Byte()
    Public ReadOnly Property TransferredData As String = ""

    Public Sub [Get](url As String)
        Dim request As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
        If ProxyServer <> "" Then
            request.Proxy = New WebProxy(ProxyServer, ProxyPort)
            If ProxyUser <> "" Then request.Proxy.Credentials = New NetworkCredential(ProxyUser, ProxyPassword)
        End If
        Try
            Using response As HttpWebResponse = CType(request.GetResponse(), HttpWebResponse)
                Dim encoding As System.Text.Encoding = System.Text.Encoding.UTF8
                If response.CharacterSet <> "" Then
                    Try
                        encoding = System.Text.Encoding.GetEncoding(response.CharacterSet)
                    Catch ex As ArgumentException
                    End Try
                End If
                Using reader As New IO.StreamReader(response.GetResponseStream(), encoding)
                    _TransferredData = reader.ReadToEnd()
                End Using
            End Using
        Catch ex As WebException
            Dim code As Integer = If(TypeOf ex.Response Is HttpWebResponse, CInt(CType(ex.Response, HttpWebResponse).StatusCode), CInt(ex.Status))
            Raise(Sub() RaiseEvent OnError(Me, New HttpsErrorEventArgs(code, ex.Message)))
            Throw
        End Try
        Raise(Sub() RaiseEvent OnEndTransfer(Me, New HttpsEndTransferEventArgs(1)))
    End Sub

    Private Sub Raise(action As Action)
        If InvokeThrough IsNot Nothing AndAlso InvokeThrough.InvokeRequired Then
            InvokeThrough.Invoke(action, Nothing)
        Else
            action()
        End If
    End Sub
End Class
