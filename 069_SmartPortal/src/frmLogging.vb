''' <summary>
''' The Error List window: while it is open (mdlFunctions.frmLoggingWindow), each message that
''' AddErrorToLog records is added to its list, newest last.
''' </summary>
Public Class frmLogging
    Inherits MasterForm

    Private lstLog As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False, .HorizontalScrollbar = True}

    Public Sub New()
        Text = "Error List"
        Size = New Size(600, 300)
        ' The title band and close button the theme gives the other windows (SetColorForms).
        doButtonClose = True
        If MainColor IsNot Nothing Then
            FormColor = MainColor.ActiveFormColor
            BorderColor = MainColor.BorderFormColor
            FontColor = MainColor.TitleFontColor
        End If
        TitleHeight = SizeTitleBar
        GripSize = SizeGripBorder
        pnlClient = New System.Windows.Forms.Panel
        Controls.Add(pnlClient)
        pnlClient.Controls.Add(lstLog)
        ResizepnlClient()
    End Sub

    Public Sub AddLog(ByVal str As String)
        Dim strLine As String = Now.ToString("HH:mm:ss") & " " & str
        If lstLog.InvokeRequired Then
            lstLog.BeginInvoke(New Action(Sub() lstLog.Items.Add(strLine)))
        Else
            lstLog.Items.Add(strLine)
        End If
    End Sub

    Private Sub frmLogging_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If frmLoggingWindow Is Me Then frmLoggingWindow = Nothing
    End Sub
End Class
