Imports System.Net
Imports System.Reflection
Imports System.Threading
Imports SmartPortal
Imports Xunit

''' <summary>
''' The start of the program against the stand-in server: the configuration page read
''' into MainConfig, the authorization, the group settings, the initial symbol data, the real-time
''' connection, and the messages of a start that can't go on.
''' </summary>
<Collection("SmartWS")>
Public Class ProgramStartTests

    Private ReadOnly oServer As ServerFixture

    Public Sub New(ByVal oServer As ServerFixture)
        Me.oServer = oServer
    End Sub

    Friend Function ConfigPage() As String
        Using oClient As New WebClient
            Return oClient.DownloadString("http://127.0.0.1:" & oServer.Port & "/SmartPortal/Config.asp?supportmod=true")
        End Using
    End Function

    ''' <summary>
    ''' The main window of a user named on the command line, from the moment its web view hands
    ''' it the configuration page (the page the command line's server name points at); the replies
    ''' come back through oContext where a test gives one.
    ''' </summary>
    Friend Function StartAtConfigPage(ByVal strUser As String, ByVal strPage As String, Optional ByVal oContext As SynchronizationContext = Nothing) As mdiPortal
        ' A message box of the start (none is expected) is answered.
        AddHandler oAnswerMessages.Tick, AddressOf AnswerMessage
        oAnswerMessages.Start()
        ' The replies come back on this thread's message loop, as on the program's.
        SynchronizationContext.SetSynchronizationContext(If(oContext, New WindowsFormsSynchronizationContext()))
        Dim frm As New mdiPortal
        Dim hWnd As IntPtr = frm.Handle
        MainConfig.UserID = strUser
        GetType(mdiPortal).GetMethod("ApplyConfigPage", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, New Object() {strPage})
        Return frm
    End Function

    ''' <summary>The main window of a user who bought the features, started and loaded.</summary>
    Friend Function StartBought(ByVal strUser As String, ByVal ParamArray arrFeatures As String()) As mdiPortal
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.AddRange(arrFeatures)
        SmartWS.Entitlements.SetFor(strUser, oBought)
        Dim frm As mdiPortal = StartAtConfigPage(strUser, ConfigPage())
        Assert.True(PumpUntil(Function() frm.FlagReadyLoadTemplate, 60000), "the start was not loaded")
        Return frm
    End Function

    Friend ReadOnly oAnswerMessages As New System.Windows.Forms.Timer With {.Interval = 200}

    Private Sub AnswerMessage(ByVal sender As Object, ByVal e As EventArgs)
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If oForm.Modal Then oForm.Close()
        Next
    End Sub

    Friend Sub Close(ByVal frm As mdiPortal)
        oAnswerMessages.Stop()
        If frm.IpportsMain IsNot Nothing AndAlso frm.IpportsMain.Ipports.Connected Then frm.IpportsMain.Ipports.Disconnect()
        frm.Dispose()
        ' The start's windows and its config page's settings go with it, so that the next test's
        ' main window starts from none. The start's lines that name mdiPortal made its default
        ' instance too; it goes as well: under Mono one web view disposed switches the engine off
        ' for all, so a web view not yet used can't refresh when a modal dialog disables it, and
        ' only a new web view (the next default instance's) switches it on again.
        SmartPortal.My.MyProject.Forms.mdiPortal = Nothing
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
            oForm.Dispose()
        Next
        MainConfig = New MyConfig
    End Sub

    Private Shared Function IsOpen(ByVal oType As Type) As Boolean
        Return Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType() Is oType)
    End Function

    <Fact>
    Public Sub StartReachesTheSymbolDataAndTheRealtimeLinesOfTheStandIn()
        ' A server whose day runs (the shared one's day is over), its feed's lines read during it.
        Dim oDay As New ServerFixture(False)
        Dim oStart As New ProgramStartTests(oDay)
        Dim frm As mdiPortal = oStart.StartAtConfigPage("program-start", oStart.ConfigPage())
        Try
            Assert.True(PumpUntil(Function() frm.FlagReadyLoadTemplate, 60000), "LoadingComponentSuccess was not reached")
            Assert.Equal(oDay.ServiceUrl, MainConfig.WebService)
            Assert.Equal(CStr(oDay.RealtimePort), MainConfig.BroadcastPort)
            Assert.NotEqual("", MainConfig.KeyAuth)
            ' The symbols of the stand-in's symbols.txt, warrants.txt and listed_others.txt, decoded,
            ' in their markets and indexes.
            Assert.Equal({"symbols.txt", "warrants.txt", "listed_others.txt"}.Sum(Function(f) SmartWS.DataStore.Rows(f).Count), dicSET.Count)
            Assert.Equal("ENERG", dicSET("PTT").SectorName)
            Assert.Contains("SET50", strListMarket_Symbol)
            ' The stand-in's user has bought nothing.
            Assert.Empty(dictPermission)
            ' A real-time line of the stand-in's feed reaches DataInLoopDict.
            Dim oMsg As TorneRel.Libraries.BroadcastMsg.Message = CType(GetType(mdiPortal).GetField("oMsg3P", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm), TorneRel.Libraries.BroadcastMsg.Message)
            Assert.True(PumpUntil(Function() oMsg.MsgType = "LE", 60000), "no real-time line reached DataInLoopDict")
            ' The start template (the stand-in's data/Templates/Stockquote.xml) opens with its windows.
            Assert.True(PumpUntil(Function() TemplateList.ActiveTemplate IsNot Nothing AndAlso TemplateList.ActiveTemplate.Name = "Stockquote" AndAlso TemplateList.ActiveTemplate.Windows.Cast(Of ModuleController).Count(Function(w) w.Form IsNot Nothing AndAlso Not w.Form.IsDisposed) = 3, 60000), "the start template did not open with its windows")
        Finally
            oStart.Close(frm)
            oDay.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub AFeatureNotBoughtKeepsItsWindowNotAuthorized()
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.Add("LastOddLot")
        SmartWS.Entitlements.SetFor("program-start-bought", oBought)
        Dim frm As mdiPortal = StartAtConfigPage("program-start-bought", ConfigPage())
        Try
            Assert.True(PumpUntil(Function() dictPermission.ContainsKey(FeatureType.LastOddLot), 30000), "#109 gave no permission")
            Assert.False(dictPermission.ContainsKey(FeatureType.TopActive))
            ' The window gate of CreateNewForm: a window of a feature not bought opens not authorized.
            Dim oNotBought As New ModuleController With {.FeatureTypeId = FeatureType.TopActive, .Width = 50, .Height = 50}
            oNotBought.CreateNewForm()
            Assert.False(oNotBought.Authorize)
            Dim oHeld As New ModuleController With {.FeatureTypeId = FeatureType.LastOddLot, .Width = 50, .Height = 50}
            oHeld.CreateNewForm()
            Assert.True(oHeld.Authorize)
        Finally
            Close(frm)
        End Try
    End Sub

    <Fact>
    Public Sub AStartWithoutAUserOrWithoutItsServerGivesItsMessage()
        ' The command line named no user: the launcher's sign-in is asked for.
        Dim frm As mdiPortal = StartAtConfigPage("", ConfigPage())
        Try
            Assert.True(IsOpen(GetType(frmLogineFinSmartPortalF)))
            Assert.False(frm.FlagReadyLoadTemplate)
            ' The server of the command line can't be reached: the configuration's message.
            Dim oProbe As New Sockets.TcpListener(IPAddress.Loopback, 0)
            oProbe.Start()
            Dim intClosedPort As Integer = CType(oProbe.LocalEndpoint, IPEndPoint).Port
            oProbe.Stop()
            frm.oWebBrowserMainConfigNew = New draveVo.Utillities.WebBrowser.ucWebBrowserWebView2
            frm.oWebBrowserMainConfigNew.Navigate("http://127.0.0.1:" & intClosedPort & "/SmartPortal/Config.asp")
            Assert.True(PumpUntil(Function() IsOpen(GetType(frmLoadConfigHasProblem)), 20000))
        Finally
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                If TypeOf f Is frmLogineFinSmartPortalF OrElse TypeOf f Is frmLoadConfigHasProblem Then f.Close()
            Next
            Close(frm)
        End Try
    End Sub

End Class
