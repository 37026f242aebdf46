''' <summary>
''' Smart Alert (View > Smart Alert, SmartAlert permission): the alerts that the broadcast server
''' pushes on the Smart Alert socket, newest first. mdiPortal's TimerSmartAlert reconnects it.
''' </summary>
Public Class frmSmartAlert
    Inherits MasterForm

    Public WithEvents Ipports1 As New nsoftware.IPWorksSSL.Ipports
    Private lstAlert As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}

    Public Sub New()
        pnlClient = New System.Windows.Forms.Panel
        Controls.Add(pnlClient)
        pnlClient.Controls.Add(lstAlert)
        Text = "Smart Alert"
        Size = New Size(420, 300)
        ResizepnlClient()
        ' The socket's lines arrive on its own thread and are handed over with BeginInvoke, which
        ' needs the window's handle before the window is first shown.
        CreateHandle()
    End Sub

    ''' <summary>Connects the Smart Alert socket to the broadcast server of the configuration.</summary>
    Public Sub SetValueIPPORTSmartAlert()
        Try
            If MainConfig.BroadcastIP <> "" AndAlso IsNumeric(MainConfig.BroadcastPort) Then
                Ipports1.Connect(MainConfig.BroadcastIP, CInt(MainConfig.BroadcastPort))
            End If
        Catch ex As Exception
            AddErrorToLog("SetValueIPPORTSmartAlert " & ex.Message)
        End Try
    End Sub

    Private Sub Ipports1_OnDataIn(ByVal sender As Object, ByVal e As nsoftware.IPWorksSSL.IpportsDataInEventArgs) Handles Ipports1.OnDataIn
        BeginInvoke(New Action(Sub() lstAlert.Items.Insert(0, e.Text)))
    End Sub

    Private Sub frmSmartAlert_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
    End Sub
End Class
