''' <summary>
''' The disclaimer page (View > Disclaimer, and once per version at start when fund data is used).
''' Shown automatically, closing it records that this version has shown it
''' (&lt;version&gt;_DisclaimerMS.txt, read by mdiPortal.CheckDisplayDisclaimer).
''' </summary>
Public Class frmDisclaimerF
    Inherits frmWhatsNewF

    Public bDisplayFromAuto As Boolean

    Public Sub New()
        Text = "Disclaimer"
    End Sub

    Protected Overrides Function GetUrl() As String
        Return InitialDisclaimerMorningStarUrl()
    End Function

    Private Sub frmDisclaimerF_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If Not bDisplayFromAuto Then Exit Sub
        Try
            Dim strVersion As String = Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
            IO.File.WriteAllText(MainConfig.LocalConfigPath & "\" & strVersion & "_DisclaimerMS.txt", Now.ToString("yyyy-MM-dd HH:mm:ss"))
        Catch ex As Exception
            AddErrorToLog(Me.Name & " FormClosed : " & ex.Message)
        End Try
    End Sub
End Class
