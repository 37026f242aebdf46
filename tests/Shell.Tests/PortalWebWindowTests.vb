Imports System.Reflection
Imports SmartPortal
Imports Xunit

''' <summary>
''' The portal's web windows opened from the menus of a started program, and
''' the start's security-protocol report on a user's second start.
''' </summary>
<Collection("SmartWS")>
Public Class PortalWebWindowTests

    Private ReadOnly oServer As ServerFixture
    Private ReadOnly oStart As ProgramStartTests

    Public Sub New(ByVal oServer As ServerFixture)
        Me.oServer = oServer
        oStart = New ProgramStartTests(oServer)
    End Sub

    <Fact>
    Public Sub SmartBrowserOpensThePortalsHomePage()
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.AddRange({"SmartBrowser"})
        SmartWS.Entitlements.SetFor("portal-web", oBought)
        ' The portal's address, as the command line's server name gives it (GetPathApplicationUri).
        MainConfig.MainWeb = "http://127.0.0.1:" & oServer.Port & "/"
        Dim frm As mdiPortal = oStart.StartAtConfigPage("portal-web", oStart.ConfigPage())
        Try
            Assert.True(PumpUntil(Function() frm.FlagReadyLoadTemplate AndAlso TemplateList.ActiveTemplate IsNot Nothing, 60000), "the start never opened its template")
            ' (The Bank Rate windows open their feature's page: BoughtFeatureWindowTests.)
            frm.SmartBrownserToolStripMenuItem.PerformClick()
            Dim oWindow As ModuleController = TemplateList.ActiveTemplate.CurrentForm
            Assert.IsType(Of SmartPortal.WebBrowser)(oWindow.Form)
            ' The page's title (data/pages/index.html) once it has come; a 404 leaves "Loading...".
            Assert.True(PumpUntil(Function() oWindow.WebTitle = "SmartPortal", 20000), oWindow.WebTitle)
        Finally
            oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>Thailand Financial Health > Offensive Strength: the session token goes in the Authorization header only; its address (the URL label) keeps the page and its package and limit.</summary>
    <Fact>
    Public Sub OffensiveStrengthSendsTheSessionTokenOnlyInItsHeader()
        Dim frm As mdiPortal = oStart.StartBought("portal-offensive", "OffensiveStrength")
        Try
            Assert.True(PumpUntil(Function() TemplateList.ActiveTemplate IsNot Nothing, 60000), "the start never opened its template")
            ' A token as the start's Cmd 0025 gives it (the stand-in's gives none).
            strJwtToken = "session-token"
            frm.OffensiveStrengthToolStripMenuItem.PerformClick()
            Dim oWindow As OffensiveStrength = CType(TemplateList.ActiveTemplate.CurrentForm.Form, OffensiveStrength)
            Assert.True(PumpUntil(Function() oWindow.bLoaded, 20000), "the page never came")
            Assert.Equal("session-token", oWindow.wcWebBrowserWebView2.CustomHeaders("Authorization"))
            Assert.Contains("/html5/STP/FinancialHealth/OffensiveStrength.asp?PackageCode=", oWindow.lblWebSiteUrl.Text)
            Assert.DoesNotContain("session-token", oWindow.lblWebSiteUrl.Text)
        Finally
            strJwtToken = ""
            oStart.Close(frm)
        End Try
    End Sub

    <Fact>
    Public Sub TheSecurityProtocolReportIsRewrittenOnASecondStart()
        ' The folders as the start sets them (GetPathApplicationUri), with the first start's report in them.
        MainConfig.LocalSecurityProtocolPath = strAppDataLocalRootPath & "\Temp"
        MainConfig.LocalCacheUserListProxyAuthen = strAppDataLocalRootPath & "\CacheProxy"
        IO.Directory.CreateDirectory(MainConfig.LocalSecurityProtocolPath)
        Dim strReport As String = IO.Path.Combine(MainConfig.LocalSecurityProtocolPath, "Connection.ini")
        IO.File.WriteAllText(strReport, "the first start's report")
        frmLoggingWindow = New frmLogging
        Dim frm As New mdiPortal
        Dim hWnd As IntPtr = frm.Handle
        Try
            ' The start's first steps (StartUpApplication): its web service, then the protocols tried.
            frm.wsAuthen = New TorneRel.Libraries.WebService.wsRef.Service With {.Url = oServer.ServiceUrl}
            GetType(mdiPortal).GetMethod("DetectSecurityProtocol", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, Nothing)
            Assert.True(PumpUntil(Function() IO.File.ReadAllText(strReport).Contains("REPORT SECURITY PROTOCOL"), 10000), ModuleWindowTests.Logs())
            Assert.DoesNotContain("the first start's report", IO.File.ReadAllText(strReport))
        Finally
            frm.Dispose()
            MainConfig = New MyConfig
        End Try
    End Sub

End Class
