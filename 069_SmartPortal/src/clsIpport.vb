' Wraps an IPWorksSSL Ipports TCP component and re-raises its events as this class's own Connected
' and DataIn events, so callers subscribe here instead of to the component. Connected fires only
' on a successful connect, and any error in that handler is logged with the method name and error
' line. Disposing disconnects an open connection before disposing the component, and later Dispose
' calls do nothing.
Imports System.Reflection.MethodBase
Public Class clsIpport
    Implements IDisposable
    Public WithEvents Ipports As New nsoftware.IPWorksSSL.Ipports
    Public Event Connected()
    Public Event DisConnected()
    Public Event DataIn(ByVal e As nsoftware.IPWorksSSL.IpportsDataInEventArgs)
    Private Sub Ipports1_OnConnected(ByVal sender As Object, ByVal e As nsoftware.IPWorksSSL.IpportsConnectedEventArgs) Handles Ipports.OnConnected
        Try
            ' A nonzero status code means the connection attempt failed, so Connected is not
            ' raised then.
            If e.StatusCode = 0 Then
                RaiseEvent Connected()
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub Ipports1_OnDataIn(ByVal sender As Object, ByVal e As nsoftware.IPWorksSSL.IpportsDataInEventArgs) Handles Ipports.OnDataIn
        RaiseEvent DataIn(e)
    End Sub
#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Disconnect only when a connection is open, then dispose the component in either
                ' case.
                If Me.Ipports.Connected Then
                    Me.Ipports.Disconnect()
                End If
                Me.Ipports.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
