''' <summary>
''' What's New (View > What's New, and once after an update): the release notes page of the
''' portal site (InitialWhatsNewUrl) in the web view.
''' </summary>
Public Class frmWhatsNewF
    Inherits Form

    Protected oWebBrowser As New efinTools.Utillities.WebBrowser.ucWebBrowserWebView2 With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "What's New"
        Size = New Size(800, 600)
        StartPosition = FormStartPosition.CenterScreen
        Controls.Add(oWebBrowser)
    End Sub

    Protected Overridable Function GetUrl() As String
        Return InitialWhatsNewUrl()
    End Function

    Private Sub frmWhatsNewF_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            oWebBrowser.Navigate(GetUrl())
        Catch ex As Exception
            AddErrorToLog(Me.Name & " Load : " & ex.Message)
        End Try
    End Sub
End Class
