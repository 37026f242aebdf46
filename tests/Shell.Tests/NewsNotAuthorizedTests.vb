Imports SmartPortal
Imports Xunit

' News opened from the menu by a user without the News feature.
Partial Public Class ModuleWindowTests

    ''' <summary>News from the menu without the feature opens "Not Authorized !", the main window stays and the window logs no error.</summary>
    <Fact>
    Public Sub NewsWithoutTheFeatureOpensNotAuthorized()
        dictPermission.Remove(FeatureType.News)
        frmLoggingWindow = New frmLogging
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        frmMainAppRef = frmMain
        If Not frmMain.Visible Then
            frmMain.Show()
            PumpUntil(Function() frmMain.TimerStartApplication.Enabled, 3000)
            frmMain.TimerStartApplication.Stop()
        End If
        frmMain.NewsMenu.PerformClick()
        PumpUntil(Function() False, 500)
        Assert.False(frmMain.IsDisposed)
        Dim oNews As News = CType(TemplateList.ActiveTemplate.Windows.Last().Form, News)
        Assert.True(oNews.pnlAuthorize.Visible)
        Assert.Equal("Not Authorized !", oNews.Label1.Text)
        Assert.DoesNotContain("SmartPortal.News,", Logs())
    End Sub

End Class
