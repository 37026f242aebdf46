Imports System.Threading
Imports SmartPortal
Imports Xunit

''' <summary>
''' The module windows: each opened as the program opens it, through CreateClientForm and
''' ModuleController for its FeatureType, with its control pointed at the stand-in server as
''' NewControl points it (MainConfig's user id and web-service URLs), loaded by LoadTemplate, and fed
''' real-time lines through DataInText.
''' </summary>
<Collection("SmartWS")>
Public Class ModuleWindowTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        MainConfig.UserID = "USER"
        MainConfig.WebService = oFixture.ServiceUrl
        MainConfig.WebServiceFundUrl = "http://127.0.0.1:" & oFixture.Port & "/FundAPI"
        MainConfig.TimeoutWS = 10000
        MainConfig.KeepAlive = True
        MainConfig.ProtocalVersion = Net.HttpVersion.Version11
        MainConfig.SoapVersion = Web.Services.Protocols.SoapProtocolVersion.Soap11
        If m_SET Is Nothing Then m_SET = New clsSET
        If m_MAI Is Nothing Then m_MAI = New clsMAI
        If m_TFEX Is Nothing Then m_TFEX = New clsTFEX
        If m_FOREIGN Is Nothing Then m_FOREIGN = New clsFOREIGN
        MainConfig.DateTimeServer = Date.Today.ToString("yyyy-MM-dd HH:mm:ss")
        ' The settings of a user with no saved settings (as LoadUserSetting makes them).
        If MainColor Is Nothing Then MainColor = New clsColorSetting
        If MainFont Is Nothing Then MainFont = New clsFontSetting
        If MainGeneral Is Nothing Then MainGeneral = New clsGeneralSetting
        If oEncryptDecrypt Is Nothing Then oEncryptDecrypt = New TorneRel.Libraries.EncryptCharacter.EncryptCharacter
        If arrSymbolListTfex Is Nothing Then arrSymbolListTfex = New List(Of String)
        ' The symbol lists and groups the start loads from the server, empty (this start has none).
        For Each oField As Reflection.FieldInfo In GetType(ModuleController).Assembly.GetType("SmartPortal.mdlMain").GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
            If oField.GetValue(Nothing) Is Nothing AndAlso oField.FieldType.IsGenericType AndAlso oField.FieldType.GetConstructor(Type.EmptyTypes) IsNot Nothing Then oField.SetValue(Nothing, Activator.CreateInstance(oField.FieldType))
        Next
        If TemplateList.ActiveTemplate Is Nothing Then TemplateList.ActiveTemplate = New Template With {.Name = "ModuleWindowTests"}
    End Sub

    ''' <summary>The feature held (the test's own grant), then its window opened as the menus open it.</summary>
    Friend Shared Function Open(ByVal oFeature As FeatureType, ByVal strInitialValue As String, Optional ByVal oPermission As clsPermission = Nothing) As ModuleController
        dictPermission(oFeature) = If(oPermission, New clsPermission With {.FeaturesType = oFeature})
        frmLoggingWindow = New frmLogging
        ' The main window is on the screen, as when the user opens a window from it; its start
        ' (the config page and sign-in, ProgramStartTests) is not what these tests run, so its timer stops.
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        ' The windows report to this main window, not to one that another test's start made (on
        ' its own thread, no longer pumped).
        frmMainAppRef = frmMain
        If Not frmMain.Visible Then
            frmMain.Show()
            PumpUntil(Function() frmMain.TimerStartApplication.Enabled, 3000)
            frmMain.TimerStartApplication.Stop()
        End If
        Dim oController As ModuleController = CreateClientForm(TemplateList.ActiveTemplate, oFeature, 5, 5, 60, 60, False, strInitialValue, False)
        Assert.True(oController IsNot Nothing AndAlso oController.Form IsNot Nothing, Logs())
        Assert.True(oController.Form.Authorize)
        Return oController
    End Function

    ''' <summary>A symbol as the program's menus hand it to a window.</summary>
    Private Shared Function Encoded(ByVal Symbol As String) As String
        Return CStr(oEncryptDecrypt.Encode(Symbol))
    End Function

    ''' <summary>What the program logged (AddErrorToLog) since the window was opened.</summary>
    Friend Shared Function Logs() As String
        ' A line logged on another thread is added there (the window is not shown): read again when one came in between
        ' (the list's enumerator then throws either exception), a few times at most: a list left broken by
        ' two threads adding at once is never read whole.
        For intTry As Integer = 1 To 20
            Try
                Return String.Join(vbLf, CType(FieldOf(frmLoggingWindow, "lstLog"), ListBox).Items.Cast(Of String).ToArray())
            Catch ex As Exception When TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is IndexOutOfRangeException
                Threading.Thread.Sleep(50)
            End Try
        Next
        Return "(the log could not be read)"
    End Function

    Private Shared Function Cell(ByVal oController As ModuleController, ByVal intRow As Integer, ByVal intCol As Integer) As String
        Return CStr(oController.Form.RefControl.oGridList.TextMatrix(intRow, intCol))
    End Function

    <Fact>
    Public Sub PriceBoardShowsItsSymbolsAndFollowsTheFeed()
        Dim oWindow As ModuleController = Open(FeatureType.PriceNormal, "TEST#" & Encoded("KBANK") & ";" & Encoded("TNP"))
        Assert.IsType(Of PriceSET)(oWindow.Form)
        ' data: KBANK last 149.00 on 148.00 (trades.txt).
        Assert.True(PumpUntil(Function() Cell(oWindow, 2, 1) = "KBANK" AndAlso Cell(oWindow, 2, 2) <> ""), Logs())
        Assert.Equal(149.0, CDbl(Cell(oWindow, 2, 2)))
        Assert.Equal("TNP", Cell(oWindow, 3, 1))
        ' A new best bid on the feed reaches the board through the window's queue.
        oWindow.Form.DataInText("TPB,KBANK;149.00;1500;148.50;900;148.00;700;1103;10:40:00", "TPB", "KBANK")
        ' The window shows volumes in shares (the default setting): 1,500 lots of 100.
        Assert.True(PumpUntil(Function() Cell(oWindow, 2, 5) = "150,000"), Logs())
        Assert.Equal(149.0, CDbl(Cell(oWindow, 2, 6)))
    End Sub

    <Fact>
    Public Sub RankingShowsTheDaysGainers()
        Dim oWindow As ModuleController = Open(FeatureType.MostActiveMainBoardGainer, "")
        Assert.IsType(Of Ranking)(oWindow.Form)
        ' Today (trades.txt): PTT +1.46 %, KBANK +0.68 %, DELTA +0.52 %.
        Assert.True(PumpUntil(Function() Cell(oWindow, 2, 1) <> ""), Logs())
        Assert.Equal({"PTT", "KBANK", "DELTA"}, {2, 3, 4}.Select(Function(r) Cell(oWindow, r, 1)))
    End Sub

    <Fact>
    Public Sub DividendAnalysisOpenedWithASymbolShowsItsDividends()
        Dim oWindow As ModuleController = Open(FeatureType.DividendAnalysis, Encoded("PTT") & "#5")
        Assert.IsType(Of DividendAnalysis)(oWindow.Form)
        Dim oGrid = CType(FieldOf(oWindow.Form.RefControl, "gridDividend"), DataGridView)
        ' data/dividends.txt: PTT paid twice a year.
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0), Logs())
        Assert.Equal("PTT", CStr(oWindow.Form.RefControl.SymbolList))
    End Sub

    <Fact>
    Public Sub FundBoardShowsTheNavOfItsFunds()
        Dim oWindow As ModuleController = Open(FeatureType.PriceFundNormal, "FUND;TEST;10#" & Encoded("KFSDIV") & ";" & Encoded("SCBSET"))
        Assert.IsType(Of wcFundPriceNormal)(oWindow.Form)
        ' data/funds.txt: KFSDIV NAV 18.2520.
        Assert.True(PumpUntil(Function() Cell(oWindow, 3, 1) = "SCBSET"), Logs())
        Assert.Equal("KFSDIV", Cell(oWindow, 2, TorneRel.Windows.Forms.PriceFundMultiPage.idx.Symbol))
        Assert.Equal(18.252, CDbl(Cell(oWindow, 2, TorneRel.Windows.Forms.PriceFundMultiPage.idx.NAV)))
    End Sub

    ''' <summary>A copied link whose header gives zero rows per page: the funds take the default rows.</summary>
    <Fact>
    Public Sub FundBoardLinkWithZeroRowsShowsItsFunds()
        Dim oWindow As ModuleController = Open(FeatureType.PriceFundNormal, "FUND;TEST;0#" & Encoded("KFSDIV") & ";" & Encoded("SCBSET"))
        Assert.True(PumpUntil(Function() Cell(oWindow, 3, 1) = "SCBSET"), Logs())
        Assert.Equal("KFSDIV", Cell(oWindow, 2, TorneRel.Windows.Forms.PriceFundMultiPage.idx.Symbol))
    End Sub

    <Fact>
    Public Sub NewsWindowListsTheHeadlinesOfItsSymbol()
        Dim oWindow As ModuleController = Open(FeatureType.News, "PTT")
        Assert.IsType(Of News)(oWindow.Form)
        Assert.True(oWindow.Form.RefControl IsNot Nothing, Logs())
        Dim lv = CType(FieldOf(oWindow.Form.RefControl, "ListViewNews"), ListView)
        ' data/news.txt: N1007 and N1001 name PTT.
        Assert.True(PumpUntil(Function() lv.Items.Count > 0), Logs())
        Assert.Contains("N1007", lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Name))
    End Sub

    <Fact>
    Public Sub GraphWindowLoadsTheSymbolsHistory()
        MainConfig.LocalCachePath = IO.Path.Combine(IO.Path.GetTempPath(), "ModuleWindowTests")
        Dim oWindow As ModuleController = Open(FeatureType.Graph, "KBANK")
        Assert.IsType(Of StockChart)(oWindow.Form)
        Dim oChart = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        ' data/history.txt: KBANK's daily bars, all of them in the chart, and today's (trades.txt).
        Assert.True(PumpUntil(Function() oChart.ActiveChart.Data.Count > 0 AndAlso oChart.ActiveChart.Data(0).GetRecordCount > 0), Logs())
        Assert.Equal(SmartWS.DataStore.Rows("history.txt").Where(Function(r) r(1) = "KBANK").Count() + 1, CInt(oChart.ActiveChart.Data(0).GetRecordCount))
        Assert.Equal("KBANK", oChart.SymbolList)
    End Sub

    ''' <summary>
    ''' Every FeatureType: one with a case in CreateElementClient gets its window, built without an
    ''' exception reaching ModuleController; the ids joined to another feature's window open it.
    ''' </summary>
    <Fact>
    Public Sub EveryFeatureWithACaseCreatesItsWindow()
        frmLoggingWindow = New frmLogging
        Dim lstLog = CType(FieldOf(frmLoggingWindow, "lstLog"), ListBox)
        Dim dictWindows As New Dictionary(Of FeatureType, Type)
        For Each oFeature As FeatureType In [Enum].GetValues(GetType(FeatureType)).Cast(Of FeatureType).Distinct()
            dictPermission(oFeature) = New clsPermission With {.FeaturesType = oFeature}
            Dim oController As New ModuleController With {.FeatureTypeId = oFeature, .Width = 40, .Height = 40, .Builtin = True}
            oController.CreateNewForm()
            If oController.Form IsNot Nothing Then
                dictWindows(oFeature) = oController.Form.GetType()
                oController.Form.Dispose()
            End If
        Next
        Assert.True(Not Logs().Contains("ModuleController"), Logs())
        Assert.Equal(GetType(TradeReportSummary), dictWindows(FeatureType.PutThroughSummary))
        Assert.Equal(GetType(TradeReportSummary), dictWindows(FeatureType.DealSummary))
        Assert.Equal(GetType(wcFundPriceNormal), dictWindows(FeatureType.BrokerByFund))
        Assert.Equal(GetType(PriceFundAdvance), dictWindows(FeatureType.PriceFundAdvance))
        Assert.Equal(GetType(NVDRCostAverageAnalysis), dictWindows(FeatureType.NVDRCostAverage))
        Assert.Equal(GetType(efinTradeBuySellWidgetF), dictWindows(FeatureType.efinTradeBuySellWidget))
        Assert.Equal(GetType(eInvestorChannel), dictWindows(FeatureType.SeldaraThaiTV))
        Assert.Equal(GetType(i2TradeInfo), dictWindows(FeatureType.i2TradeWindowInfo))
        Assert.False(dictWindows.ContainsKey(FeatureType.None))
    End Sub

    ''' <summary>Open With on a window's menu opens the chosen window for the symbol its control reported.</summary>
    <Fact>
    Public Sub OpenWithOpensTheChosenWindowForTheSymbol()
        Dim oWindow As ModuleController = Open(FeatureType.MostActiveMainBoardGainer, "")
        dictPermission(FeatureType.TradeLog) = New clsPermission With {.FeaturesType = FeatureType.TradeLog}
        oWindow.Form.OpenWithSymbol = "PTT"
        Dim intBefore As Integer = TemplateList.ActiveTemplate.Windows.Count
        oWindow.Form.TradeLogAnalysisToolStripMenuItem.PerformClick()
        Assert.Equal(intBefore + 1, TemplateList.ActiveTemplate.Windows.Count)
        Dim oOpened As ModuleController = TemplateList.ActiveTemplate.Windows.Last()
        Assert.Equal(FeatureType.TradeLog, oOpened.FeatureTypeId)
        Assert.Equal("PTT", oOpened.InitialValue)
        Assert.IsType(Of TradeLog)(oOpened.Form)
    End Sub

    ''' <summary>Clone on a window moved out of the main area opens a second window of its kind.</summary>
    <Fact>
    Public Sub CloneOfAWindowOutOfTheMainAreaOpensASecond()
        Dim oWindow As ModuleController = Open(FeatureType.MostActiveMainBoardGainer, "")
        Dim strPath As String = MainConfig.LocalTemplatePath
        MainConfig.LocalTemplatePath = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "clone-" & Guid.NewGuid().ToString("N"))).FullName
        Try
            oWindow.FormInOut = True
            Dim intBefore As Integer = TemplateList.ActiveTemplate.Windows.Count
            Dim oItem As ToolStripItem = oWindow.Form.ContextMenuStrip1.Items.Find(SmartPortal.My.Resources.resContextMenu.TEXT_MENU_CLONE, False).Single()
            GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oWindow.Form.ContextMenuStrip1, {New ToolStripItemClickedEventArgs(oItem)})
            Assert.True(PumpUntil(Function() TemplateList.ActiveTemplate.Windows.Count = intBefore + 1), Logs())
            Assert.Equal(FeatureType.MostActiveMainBoardGainer, TemplateList.ActiveTemplate.Windows.Last().FeatureTypeId)
        Finally
            MainConfig.LocalTemplatePath = strPath
        End Try
    End Sub

    <Fact>
    Public Sub ForeignWindowStaysOnTheBoardChosenOnItsToolbar()
        dictPermission(FeatureType.ForeignExchange) = New clsPermission With {.FeaturesType = FeatureType.ForeignExchange}
        Dim oWindow As ModuleController = Open(FeatureType.ForeignIndex, "")
        Dim oForeign As Foreign = oWindow.Form
        Assert.True(PumpUntil(Function() oForeign.wcForeign1.oGridIndex.Rows > 0), Logs())
        oForeign.ToolStripButtonForeign2.PerformClick()
        Assert.True(PumpUntil(Function() oForeign.wcForeign1.oGridExChg.Rows > 0), Logs())
        Assert.Equal(FeatureType.ForeignExchange, oWindow.FeatureTypeId)
        Assert.EndsWith(GetWindowCaption(FeatureType.ForeignExchange), oForeign.Text)
    End Sub

    Friend Shared Function FieldOf(ByVal obj As Object, ByVal strName As String) As Object
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase
        Dim oField As Reflection.FieldInfo = obj.GetType().GetField(strName, Flags)
        If oField Is Nothing Then oField = obj.GetType().GetField("_" & strName, Flags)
        Return oField.GetValue(obj)
    End Function

End Class
