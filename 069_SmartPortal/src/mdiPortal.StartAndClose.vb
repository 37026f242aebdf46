Imports Newtonsoft.Json
Imports TorneRel.Libraries.WebService

' The start of the main window that its parts call and that no part declared: Load, Shown and
' FormClosing, the start timer, the authorization (#109) reply, the group settings, the initial
' symbol data, the session stamp and its reply, the expiry reminder and the real-time timer.

Partial Public Class mdiPortal

#Region "Start and close"

    Private Sub mdiPortal_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        PanelLoading.Visible = True
        InitialTimerFlashRealtimeDataIn()
    End Sub

    ''' <summary>The start runs once the window is on the screen.</summary>
    Private Sub mdiPortal_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        TimerStartApplication.Start()
    End Sub

    Private Sub TimerStartApplication_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerStartApplication.Tick
        TimerStartApplication.Stop()
        StartUpApplication()
    End Sub

    Private Sub mdiPortal_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        TimerStampCookies.Stop()
        TimerIpport.Stop()
        If IpportsMain IsNot Nothing AndAlso IpportsMain.Ipports.Connected Then IpportsMain.Ipports.Disconnect()
    End Sub

    ''' <summary>The configuration could not be had: its message instead of the portal.</summary>
    Private Sub ShowConfigHasProblem(ByVal strMessage As String)
        AddErrorToLog("Configuration : " & strMessage)
        If frmConfigHasProblem Is Nothing OrElse frmConfigHasProblem.IsDisposed Then frmConfigHasProblem = New frmLoadConfigHasProblem
        frmConfigHasProblem.Show()
    End Sub

    Private Sub oWebBrowserMainConfigNew_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles oWebBrowserMainConfigNew.SendErrorMsg
        ShowConfigHasProblem(ErrorMsg)
    End Sub

#End Region

#Region "Authorization"

    ''' <summary>
    ''' The #109 reply: one record a feature the user holds, joined by "|": the FeatureType name
    ''' and its parameters "NAME=value", joined by ";". Only these fill dictPermission; the title
    ''' and package (0025) are asked then, as their reply shows Market > Analysis by dictPermission.
    ''' </summary>
    Private Sub wsAuthorize_ReturnValueCompleted(ByVal sender As Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles wsAuthorize.ReturnValueCompleted
        Try
            dictPermission.Clear()
            Dim strRecvText As String = ""
            If e.Error Is Nothing Then strRecvText = e.Result
            If strRecvText.StartsWith("WS_ERROR") Then strRecvText = ""
            For Each strRecord As String In strRecvText.Split(New Char() {"|"c}, StringSplitOptions.RemoveEmptyEntries)
                Dim arrField As String() = strRecord.Split(";"c)
                Dim oFeature As FeatureType
                If Not [Enum].TryParse(arrField(0).Trim, True, oFeature) Then Continue For
                Dim oPermission As New clsPermission With {.FeaturesType = oFeature}
                For i As Integer = 1 To arrField.Length - 1
                    Dim intPos As Integer = arrField(i).IndexOf("="c)
                    If intPos > 0 Then oPermission.ParamList.Add(New clsParameters With {.Name = arrField(i).Substring(0, intPos), .Value = arrField(i).Substring(intPos + 1)})
                Next
                dictPermission(oFeature) = oPermission
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        GetWsTitleAuthen()
        GetWsGroupConfigAuthen()
        GetWebServiceReCheckRemindUserExpired()
    End Sub

    Private Sub GetWsGroupConfigAuthen()
        Try
            If wsGroupConfigAuthen Is Nothing Then
                wsGroupConfigAuthen = New wsRef.Service
                wsGroupConfigAuthen.Url = MainConfig.WebService
                wsGroupConfigAuthen.Proxy = MainConfig.Myproxy
            End If
            intGetWsGroupConfigAuthenNumber += 1
            wsGroupConfigAuthen.ReturnValueAsync(MainConfig.KeyAuth, "0126", MainConfig.UserID)
            AddLogsTaggingGetWS("0126", wsGroupConfigAuthen.Url)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>The group's TEXT_INITIAL_DATA "FUND" starts the program on the fund data.</summary>
    Private Function CheckIsParamGetFundData(ByVal strValue As String) As Boolean
        Return strValue IsNot Nothing AndAlso strValue.Trim.ToUpper = "FUND"
    End Function

#End Region

#Region "Initial symbol data"

    ''' <summary>After the group settings: the symbol data (Cmd 0127), parsed by InitialTempData.</summary>
    Private Sub CheckStartLoadingApplication()
        Try
            wsTempValue = New wsRef.Service
            wsTempValue.Url = MainConfig.WebService
            wsTempValue.Proxy = MainConfig.Myproxy
            wsTempValue.Timeout = MainConfig.TimeoutWS
            strGetInitialDataKeyAuth = MainConfig.UserID
            wsTempValue.ReturnValueAsync(MainConfig.UserID, CheckCompressMode() & "0127", MainConfig.UserID)
            AddLogsTaggingGetWS("0127", wsTempValue.Url)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>Once the symbols are in (on the worker of the symbol data), the hot keys go to the main window.</summary>
    Private Sub LoadSpeacilesHotkey()
        Me.Invoke(New RegisterHotKeyAppHandler(AddressOf RegisterHotKey), New Object() {Me.Handle})
    End Sub

#End Region

#Region "Session stamp"

    ''' <summary>The stamp page gave this start its web session: stamp it at once.</summary>
    Private Sub SmartStampSession()
        CheckStampSession()
    End Sub

    Private Sub TimerStampCookies_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerStampCookies.Tick
        CheckStampSession()
    End Sub

    ''' <summary>A session that another sign-in has taken over asks the user to log in again.</summary>
    Private Sub WsCheckStampSession_ReturnValueCompleted(ByVal sender As Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles WsCheckStampSession.ReturnValueCompleted
        Try
            If e.Error IsNot Nothing OrElse e.Result.Trim.ToUpper = "OK" Then Exit Sub
            AddErrorToLog("Check stamp session : " & e.Result)
            TimerStampCookies.Stop()
            If frmRelogin Is Nothing OrElse frmRelogin.IsDisposed Then frmRelogin = New frmPleaseLogin
            frmRelogin.Show(Me)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "Expiry reminder"

    ''' <summary>Asks (Cmd 0128) whether the user's package is about to expire, once a day.</summary>
    Public Sub GetWebServiceReCheckRemindUserExpired()
        Try
            Dim strToday As String = Date.Today.ToString("yyyyMMdd")
            If bGetWebServiceReCheckRemindUserExpired OrElse strLatestGetWebServiceReCheckRemindUserExpired = strToday Then Exit Sub
            bGetWebServiceReCheckRemindUserExpired = True
            strLatestGetWebServiceReCheckRemindUserExpired = strToday
            wsReCheckRemindUserExpired = New wsRef.Service
            wsReCheckRemindUserExpired.Url = MainConfig.WebService
            wsReCheckRemindUserExpired.Proxy = MainConfig.Myproxy
            wsReCheckRemindUserExpired.ReturnValueAsync(MainConfig.UserID, "0128", MainConfig.UserID & "|" & strPackageCode & "|" & Application.ProductVersion)
            AddLogsTaggingGetWS("0128", wsReCheckRemindUserExpired.Url)
        Catch ex As Exception
            bGetWebServiceReCheckRemindUserExpired = False
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>The reply (RemindUserExpiredItem as JSON) shows the reminder when display_notify is set.</summary>
    Private Sub wsReCheckRemindUserExpired_ReturnValueCompleted(ByVal sender As Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles wsReCheckRemindUserExpired.ReturnValueCompleted
        bGetWebServiceReCheckRemindUserExpired = False
        Try
            If e.Error IsNot Nothing OrElse Not e.Result.TrimStart.StartsWith("{") Then Exit Sub
            oRemindUserExpired = JsonConvert.DeserializeObject(Of RemindUserExpiredItem)(e.Result)
            If oRemindUserExpired Is Nothing OrElse Not oRemindUserExpired.display_notify Then Exit Sub
            Dim frm As New frmRemindUserExpiredF
            frm.frmMainRef = Me
            frm.oParamRemineUserExpired = oRemindUserExpired
            frm.InitialValue(oRemindUserExpired)
            frm.Show(Me)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "Real-time"

    ''' <summary>Every 10 s: a real-time connection that dropped is made again.</summary>
    Private Sub TimerIpport_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerIpport.Tick
        If IpportsMain Is Nothing OrElse Not IpportsMain.Ipports.Connected Then SetValueToIpport()
    End Sub

#End Region

End Class

' The main menu's window items that no handler joined. Each item's Tag holds the FeatureType of
' its window (mdiPortal.*.Designer.vb); a click opens that window on the active template.

Partial Public Class mdiPortal

    Private Sub MenuFeatureItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AccumulateNVDRRankingToolStripMenuItem1.Click, _
            AdvanceTFEXToolStripMenuItem.Click, _
            AdvanceToolStripMenuItem1.Click, _
            BestBidOfferToolStripMenuItem.Click, _
            ComoditiesToolStripMenuItem.Click, _
            ComparativeRelativeStrengthToolStripMenuItem.Click, _
            ExpandToolStripMenuItem.Click, _
            FScoreGScoreAnalysisToolStripMenuItem.Click, _
            ForeignExchangeToolStripMenuItem.Click, _
            ForeignIndexToolStripMenuItem.Click, _
            Form246ToolStripMenuItem.Click, _
            FundamentalRankingToolStripMenuItem.Click, _
            FundamentalStatusToolStripMenuItem.Click, _
            GainerToolStripMenuItem4.Click, _
            GainerToolStripMenuItem5.Click, _
            GainerToolStripMenuItem6.Click, _
            GainerToolStripMenuItem7.Click, _
            GainerToolStripMenuItem9.Click, _
            HighLowToolStripMenuItem.Click, _
            LoserToolStripMenuItem4.Click, _
            LoserToolStripMenuItem5.Click, _
            LoserToolStripMenuItem6.Click, _
            LoserToolStripMenuItem7.Click, _
            LoserToolStripMenuItem9.Click, _
            NVDRCostAverageToolStripMenuItem1.Click, _
            NetProfitMarginAnalysisToolStripMenuItem.Click, _
            NormalToolStripMenuItem.Click, _
            NormalToolStripMenuItem2.Click, _
            ObviNexTVToolStripMenuItem.Click, _
            OpenInterestToolStripMenuItem2.Click, _
            OptionToolStripMenuItem.Click, _
            PEPBVAVGAnalysisToolStripMenuItem.Click, _
            PriceTFEXNormalToolStripMenuItem1.Click, _
            RevenueAnalysisToolStripMenuItem.Click, _
            ShortFinanceialToolStripMenuItem.Click, _
            StockToolStripMenuItem.Click, _
            ToolStripMenuItem28.Click, _
            ToolStripMenuItem58.Click, _
            ToolStripMenuItem73.Click, _
            ToolStripMenuItem74.Click, _
            ToolStripMenuItem75.Click, _
            ToolStripMenuItem76.Click, _
            Top30DividendYieldToolStripMenuItem1.Click, _
            Top30PBVToolStripMenuItem.Click, _
            Top30PEToolStripMenuItem1.Click, _
            Top30WarrantToolStripMenuItem1.Click, _
            TradeLogAnalysisToolStripMenuItem1.Click, _
            TradeLogAnalysisToolStripMenuItem2.Click, _
            TradeReportSummaryToolStripMenuItem1.Click, _
            TradeToolStripMenuItem.Click, _
            ValueToolStripMenuItem3.Click, _
            ValueToolStripMenuItem4.Click, _
            ValueToolStripMenuItem5.Click, _
            ValueToolStripMenuItem6.Click, _
            ValueToolStripMenuItem7.Click, _
            ValueToolStripMenuItem8.Click, _
            VolToolStripMenuItem1.Click, _
            VolumeAnalysisToolStripMenuItem1.Click, _
            VolumeAnalysisToolStripMenuItem2.Click, _
            VolumeToolStripMenuItem4.Click, _
            VolumeToolStripMenuItem5.Click, _
            VolumeToolStripMenuItem6.Click, _
            VolumeToolStripMenuItem7.Click, _
            VolumeToolStripMenuItem8.Click, _
            VolumeToolStripMenuItem9.Click, _
            NormalToolStripMenuItem1.Click
        OpenFeature(CType(CInt(CType(sender, ToolStripItem).Tag), FeatureType))
    End Sub

    ''' <summary>Its Tag names another board; the item is the %NVDR trade value ranking.</summary>
    Private Sub NvdrRankingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NvdrRankingToolStripMenuItem.Click
        OpenFeature(FeatureType.PercentNVDRTradeRanking)
    End Sub

    ''' <summary>Price > Bid Offer > TFEX > Best Bid Offer: its Tag names the TFEX price board; the item is the TFEX bid/offer.</summary>
    Private Sub BestBidOfferTFEXToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BestBidOfferToolStripMenuItem1.Click
        OpenFeature(FeatureType.ThreeBestBidOfferTFEX)
    End Sub

    ''' <summary>Analysis > TFEX > Futures Analysis: its Tag names the TFEX consensus, which no window stands for.</summary>
    Private Sub FuturesAnalysisToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FeatureAnalysisToolStripMenuItem.Click
        OpenFeature(FeatureType.FuturesAnalysis)
    End Sub

    ''' <summary>The Graph menu has no items: a click opens a graph window.</summary>
    Private Sub GraphMenuNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GraphMenuNew.Click
        OpenGraph("")
    End Sub

End Class
