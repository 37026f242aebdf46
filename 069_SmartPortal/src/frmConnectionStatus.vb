''' <summary>
''' The real-time connection status (the OFFLINE/ONLINE button): total and last received counts
''' and the time of the last message, as mdiPortal's data counter reports them.
''' </summary>
Public Class frmConnectionStatus
    Inherits MasterForm

    Private lblStatus As New Label With {.Dock = DockStyle.Fill, .AutoSize = False}
    Private _TotalReceived As String = "0"
    ''' <summary>
    ''' Kept as a Double but shown with no decimals by ShowStatus, so a value of 12.6 displays as
    ''' 13.
    ''' </summary>
    Private _Received As Double
    Private _LastReceiveMsg As String = ""

    Public Sub New()
        pnlClient = New System.Windows.Forms.Panel
        Controls.Add(pnlClient)
        pnlClient.Controls.Add(lblStatus)
        Text = "Connection Status"
        ResizepnlClient()
    End Sub

    Public Property TotalReceived() As String
        Get
            Return _TotalReceived
        End Get
        Set(ByVal value As String)
            _TotalReceived = value
            ShowStatus()
        End Set
    End Property

    Public Property Received() As Double
        Get
            Return _Received
        End Get
        Set(ByVal value As Double)
            _Received = value
            ShowStatus()
        End Set
    End Property

    Public Sub SetLastReceiveMsg(ByVal strTime As String)
        _LastReceiveMsg = strTime
        ShowStatus()
    End Sub

    ''' <summary>
    ''' Every setter calls this, so each change rebuilds all three lines together. For example,
    ''' Received 1234567 shows as "1,234,567".
    ''' </summary>
    Private Sub ShowStatus()
        Dim strText As String = "Total received: " & _TotalReceived & vbNewLine & "Received: " & Format(_Received, "#,##0") & vbNewLine & "Last message: " & _LastReceiveMsg
        ' Setters may be called off the UI thread. The text is built first, so BeginInvoke posts a
        ' finished string and returns without waiting for the label to update.
        If lblStatus.InvokeRequired Then
            lblStatus.BeginInvoke(New Action(Sub() lblStatus.Text = strText))
        Else
            lblStatus.Text = strText
        End If
    End Sub
End Class
