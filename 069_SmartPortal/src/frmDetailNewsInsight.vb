''' <summary>
''' An insight article or attachment that a news list opens (mdiPortal.OpenNewsDetailInsight):
''' the page at Url in the web view.
''' </summary>
Public Class frmDetailNewsInsight
    Inherits frmWhatsNewF

    Public Url As String = ""

    Public Sub New()
        Text = "News"
    End Sub

    Protected Overrides Function GetUrl() As String
        Return Url
    End Function
End Class
