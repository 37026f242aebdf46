Imports System.IO
Imports TorneRel.Libraries.TechnicalAnalysis

''' <summary>
''' The members of the control that its other files, its dialogs and its host call: settings,
''' the cache file names, the indicator and tool commands, the scale and panel helpers.
''' </summary>
Partial Public Class StockChart

#Region "Settings"
    Private Const IND_ZIGZAG_TORDANO As String = "IND_ZIGZAG_TORDANO"
    Public ChartPermission As New ChartPermission
    ' Set by the control's own style and period commands; the chart keeps one of its own.
    Public AutoChangePriceStyleByPeriod As Boolean = True
    Public AlwayDisplayDefaultRecord As Boolean = True

    Public ReadOnly Property AxStockChart() As AxSTOCKCHARTXLib.AxStockChartX
        Get
            Return AxStockChartX1
        End Get
    End Property

    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            m_KeyAuth = value
        End Set
    End Property

    Public Property Url() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
        End Set
    End Property

    Public Property FundUrl() As String
        Get
            Return m_FundUrl
        End Get
        Set(ByVal value As String)
            m_FundUrl = value
        End Set
    End Property

    ''' <summary>The folder of the symbol caches; kept with a closing separator.</summary>
    Public Property CachePath() As String
        Get
            Return _CachePath
        End Get
        Set(ByVal value As String)
            If Not String.IsNullOrEmpty(value) AndAlso Not value.EndsWith(Path.DirectorySeparatorChar) AndAlso Not value.EndsWith("\") Then value &= Path.DirectorySeparatorChar
            _CachePath = value
        End Set
    End Property

    Public Property ConfigPath() As String
        Get
            Return _ConfigPath
        End Get
        Set(ByVal value As String)
            _ConfigPath = value
        End Set
    End Property

    Public Property UsingCompressionTransfer() As Boolean
        Get
            Return CompressionTransfer
        End Get
        Set(ByVal value As Boolean)
            CompressionTransfer = value
        End Set
    End Property

    Public Property IsWsLoading() As Boolean
        Get
            Return _isWsLoading
        End Get
        Set(ByVal value As Boolean)
            _isWsLoading = value
        End Set
    End Property

    ''' <summary>The server's trading date (yyyy-MM-dd), shared by every chart.</summary>
    Public Property ServerDate() As String
        Get
            Return globalServerDate
        End Get
        Set(ByVal value As String)
            globalServerDate = value
            If ActiveChart IsNot Nothing Then ActiveChart.ServerDate = value
        End Set
    End Property

    Public Property SupportTradescript() As Boolean
        Get
            Return _SupportTradescript
        End Get
        Set(ByVal value As Boolean)
            _SupportTradescript = value
        End Set
    End Property

    Public Property SupportBackTest() As Boolean
        Get
            Return _SupportBackTest
        End Get
        Set(ByVal value As Boolean)
            _SupportBackTest = value
        End Set
    End Property

    Public Property AllowLogging() As Boolean
        Get
            Return _Logging
        End Get
        Set(ByVal value As Boolean)
            _Logging = value
        End Set
    End Property

    Public Property LoadingTemplate() As Boolean
        Get
            Return userLoadTemplate
        End Get
        Set(ByVal value As Boolean)
            userLoadTemplate = value
        End Set
    End Property

    Public Property NewWindowForCompare() As Boolean
        Get
            Return _NewWindowForCompare
        End Get
        Set(ByVal value As Boolean)
            _NewWindowForCompare = value
        End Set
    End Property

    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            m_AutoComplete = value
        End Set
    End Property

    ''' <summary>The chart's symbols (the compared ones after the first), comma-separated.</summary>
    Public Property SymbolList() As String
        Get
            If ActiveChart IsNot Nothing Then Return String.Join(",", ActiveChart.Symbols)
            Return m_strSymbolList
        End Get
        Set(ByVal value As String)
            m_strSymbolList = value
            ' A symbol sent from a linked window loads as one typed in the box and entered does.
            If ActiveChart IsNot Nothing AndAlso value <> "" AndAlso UCase(value.Trim) <> SymbolList Then
                ControlState = ControlStates.Idle
                m_Ws.Abort()
                EnterCommand(UCase(value.Trim), False)
            End If
        End Set
    End Property

    Public Property DarvasBox() As Boolean
        Get
            Return ActiveChart IsNot Nothing AndAlso ActiveChart.DarvasBox
        End Get
        Set(ByVal value As Boolean)
            If ActiveChart IsNot Nothing Then ActiveChart.DarvasBox = value
            AxStockChartX1.DarvasBoxes = value
        End Set
    End Property

    Public Property ChartType() As Chart.ChartViewStyleType
        Get
            Return If(ActiveChart Is Nothing, Chart.ChartViewStyleType.Candle, ActiveChart.ChartType)
        End Get
        Set(ByVal value As Chart.ChartViewStyleType)
            If ActiveChart IsNot Nothing Then ActiveChart.ChartType = value
        End Set
    End Property

    Public Property ChartPriceStyle() As Chart.ChartPriceStyleType
        Get
            Return If(ActiveChart Is Nothing, Chart.ChartPriceStyleType.Standard, ActiveChart.ChartPriceStyle)
        End Get
        Set(ByVal value As Chart.ChartPriceStyleType)
            If ActiveChart IsNot Nothing Then ActiveChart.ChartPriceStyle = value
        End Set
    End Property

    Public Property PeriodType() As Chart.Period
        Get
            Return If(ActiveChart Is Nothing, Chart.Period.Day, ActiveChart.PeriodType)
        End Get
        Set(ByVal value As Chart.Period)
            If ActiveChart IsNot Nothing Then ActiveChart.PeriodType = value
        End Set
    End Property

    Public Property PeriodIntervals() As Integer
        Get
            Return If(ActiveChart Is Nothing, 1, ActiveChart.PeriodIntervals)
        End Get
        Set(ByVal value As Integer)
            If ActiveChart IsNot Nothing Then ActiveChart.PeriodIntervals = value
        End Set
    End Property

    Public Property StartDate() As String
        Get
            Return If(ActiveChart Is Nothing, "", ActiveChart.StartDate)
        End Get
        Set(ByVal value As String)
            If ActiveChart IsNot Nothing Then ActiveChart.StartDate = value
        End Set
    End Property
#End Region

#Region "Start and errors"
    Public Sub New()
        ' Errors raised while the designer builds the control are sent through this chart.
        frmMainApp = Me
        InitializeComponent()
        ' The graph's repaint after live data (DataInMessage and UpdateTOCOM start it).
        tmUpdateGraph = New System.Timers.Timer(1000)
        ' The timer goes with the control: a closed Graph's timer would repaint a window that is gone.
        AddHandler Disposed, Sub() tmUpdateGraph.Dispose()
    End Sub

    ''' <summary>Prepares the control for its first command: the chart, the status strip, the periods and the commands.</summary>
    Public Sub Initial()
        frmMainApp = Me
        If ActiveChart Is Nothing Then ActiveChart = New Chart(ChartPermission)
        If Charts Is Nothing Then Charts = New List(Of Chart)
        If Not Charts.Contains(ActiveChart) Then Charts.Add(ActiveChart)
        ChartActiveIndex = Charts.IndexOf(ActiveChart)
        If ActiveStatus Is Nothing Then ActiveStatus = New Status
        If ActiveNavigator Is Nothing Then ActiveNavigator = New Navigator(Me) With {.AxStockChart = AxStockChartX1}
        If ChartPermission.PeriodConfigs.Count = 0 Then InitialPeriodConfig()
        If CommandList Is Nothing Then CommandList = New SysCommand
        If Not CommandList.Imported AndAlso Not String.IsNullOrEmpty(globalCommandList) Then
            CommandList.Import(globalCommandList)
            CommandList.Imported = True
        End If
        If TAGlobal Is Nothing Then TAGlobal = New GlobalTechnical
        ControlState = mdlGlobal.ControlStates.Idle
        ' The chart's loads call back through Invoke, which needs the window: a chart initialised
        ' before its host is shown completes once its handle is created.
        bInitialWaitsForHandle = Not IsHandleCreated
        If Not bInitialWaitsForHandle Then RaiseEvent InitialCompleted()
    End Sub

    Private bInitialWaitsForHandle As Boolean

    Private Sub StockChart_HandleCreated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.HandleCreated
        If Not bInitialWaitsForHandle Then Exit Sub
        bInitialWaitsForHandle = False
        RaiseEvent InitialCompleted()
    End Sub

    Public Sub SendErrorMsgToMainApp(ByVal methodName As String, ByVal ex As Exception)
        RaiseEvent SendErrorMsg(methodName, If(ex Is Nothing, "", ex.Message))
    End Sub

    Public Sub SendErrorMessage(ByVal subName As String, ByVal errorMsg As String)
        RaiseEvent SendErrorMsg(subName, errorMsg)
    End Sub

    ''' <summary>Debug mode writes timings to Debug.txt in the cache folder.</summary>
    Public Sub ApplyDebugging()
        Debugging = btnDebugging.Visible OrElse AllowLogging
        If Debugging AndAlso CachePath <> "" Then
            File.AppendAllText(CachePath & "Debug.txt", Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & ActiveChart.ActiveSymbol & vbCrLf)
        End If
    End Sub

    Private Sub SetTextSymbol(ByVal Text As String)
        cmbSymbol.Text = Text
    End Sub

    Public Sub CancelTimeout()
        tmTooltimeout.Enabled = False
        countTooltimeout = 0
    End Sub
#End Region

#Region "Cache and data"
    ''' <summary>The cache file of the active symbol and period.</summary>
    Public ReadOnly Property CacheFilename() As String
        Get
            Return CachePath & CacheActiveSymbol & "_" & CInt(ActiveChart.PeriodType) & "_" & ActiveChart.PeriodIntervals & ".xml"
        End Get
    End Property

    Public ReadOnly Property CacheActiveSymbol() As String
        Get
            If ActiveChart Is Nothing Then Return ""
            Return ActiveChart.ActiveSymbol.Replace("/", "_").Replace("\", "_").Replace(":", "_")
        End Get
    End Property

    Public Function CacheFilenameOverlay(ByVal symbol As String) As String
        Return CachePath & symbol.Replace("/", "_").Replace("\", "_").Replace(":", "_") & "_" & CInt(ActiveChart.PeriodType) & "_" & ActiveChart.PeriodIntervals & ".xml"
    End Function

    ''' <summary>An empty cache of the active symbol (version 2.0).</summary>
    Public Function GetNewProxy() As Proxy
        Dim p As New Proxy
        p.Version = "2.0"
        p.Filename = CacheFilename
        Return p
    End Function

    ''' <summary>
    ''' A queued indicator is created at once when the symbol's data is loaded and it needs no
    ''' other data; otherwise the cache check loads what is missing first.
    ''' </summary>
    Friend Sub CacheCheckingData(ByVal technical As Technical)
        If technical Is Nothing Then Exit Sub
        If ActiveChart.Data.Count > 0 AndAlso ActiveChart.Data(0) IsNot Nothing AndAlso ActiveChart.Data(0).GetRecordCount > 0 AndAlso
           Not (technical.UsingIR OrElse technical.usingUnderlyingSymbol OrElse technical.usingAccumOpentInt) Then
            ContinueLoadWaitingTechnical()
        Else
            CacheChecking()
        End If
    End Sub

    ''' <summary>The chart takes the server date known to every chart.</summary>
    Public Sub CheckSynServerDate()
        If globalServerDate = "" Then RequestServerDate()
        If ActiveChart IsNot Nothing AndAlso globalServerDate <> "" Then ActiveChart.ServerDate = globalServerDate
    End Sub

    ''' <summary>
    ''' Until the host sets ServerDate, the server's date is asked for (Cmd 200, "yyyy-MM-dd
    ''' HH:mm:ss"); without a service, or when it gives none, the machine's date stands for it.
    ''' </summary>
    Public Sub RequestServerDate()
        If globalServerDate <> "" Then Exit Sub
        If Not String.IsNullOrEmpty(Url) Then
            If Ws_SERV_DATE Is Nothing Then Ws_SERV_DATE = New TorneRel.Libraries.WebService.wsRef.Service
            Ws_SERV_DATE.Url = Url
            Try
                Dim reply As String = Ws_SERV_DATE.ReturnValue(KeyAuth, "200", "")
                If reply IsNot Nothing AndAlso reply.Length >= 10 Then globalServerDate = reply.Substring(0, 10)
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
            End Try
        End If
        If globalServerDate = "" Then globalServerDate = Now.ToString("yyyy-MM-dd")
    End Sub

    ''' <summary>The Cmd of the chart history; the stand-in server's own code (the callers name none).</summary>
    Public Const ChartHistoryCmd As String = "0056"

    ''' <summary>
    ''' Asks the web service for the active symbol's records of the range still to retrieve
    ''' ("SYMBOL|period|interval|start|end"); without a service the cached records are shown.
    ''' </summary>
    Public Sub RefreshData()
        If IsFundSymbol(ActiveChart.ActiveSymbol) AndAlso Not String.IsNullOrEmpty(FundUrl) Then
            RefreshFundData()
            Exit Sub
        End If
        If String.IsNullOrEmpty(Url) Then
            LoadProxyData()
            Exit Sub
        End If
        m_Ws.Url = Url
        IsWsLoading = True
        m_Ws.ReturnValueAsync(KeyAuth, ChartHistoryCmd, String.Join("|", ActiveChart.ActiveSymbol, CInt(ActiveChart.PeriodType), ActiveChart.PeriodIntervals, ActiveProxy.StartDateRetrieve, ActiveProxy.EndDateRetrieve))
    End Sub

    ''' <summary>The history reply of the web service; asked from the load's worker, it comes on a worker thread and loads on the control's.</summary>
    Private Sub m_Ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles m_Ws.ReturnValueCompleted
        If e.Cancelled Then IsWsLoading = False : Exit Sub
        BeginInvoke(New Action(Sub()
                                   IsWsLoading = False
                                   LoadHistoryReply(If(e.Error Is Nothing, e.Result, ""), UsingCompressionTransfer)
                               End Sub))
    End Sub

    ''' <summary>A symbol of the host's fund list (ListOfSymbolFund, dictFundSymbols).</summary>
    Public Function IsFundSymbol(ByVal symbol As String) As Boolean
        Return ListOfSymbolFund.Contains(symbol) OrElse (dictFundSymbols IsNot Nothing AndAlso dictFundSymbols.ContainsKey(symbol))
    End Function

    ''' <summary>The fund API's route of a fund's NAV history; the stand-in's own (the callers name none).</summary>
    Public Const FundHistoryRoute As String = "/GetFundNavHistory"

    ''' <summary>Asks the fund API (FundUrl) for the active fund's NAV bars of the range still to retrieve.</summary>
    Private Sub RefreshFundData()
        If m_WsFund Is Nothing Then m_WsFund = New TorneRel.Libraries.WebServiceAPI.RefAPI
        m_WsFund.Url = FundUrl
        m_WsFund.ClearParameters()
        m_WsFund.AddParameter("symbol", ActiveChart.ActiveSymbol)
        m_WsFund.AddParameter("period", CStr(CInt(ActiveChart.PeriodType)))
        m_WsFund.AddParameter("start", ActiveProxy.StartDateRetrieve)
        m_WsFund.AddParameter("end", ActiveProxy.EndDateRetrieve)
        IsWsLoading = True
        m_WsFund.GetDataValueAsync("", FundHistoryRoute)
    End Sub

    ''' <summary>
    ''' The NAV bars {date, open, high, low, nav} become records "date,open,high,low,nav,0,0" of a
    ''' fund symbol and load as the history reply does; the reply comes on a worker thread.
    ''' </summary>
    Private Sub m_WsFund_GetDataValueAsyncCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebServiceAPI.ApiCallEventArgs) Handles m_WsFund.GetDataValueAsyncCompleted
        Dim records As New List(Of String)
        If e.IsSuccess AndAlso Not String.IsNullOrEmpty(e.Data) Then
            For Each bar As Newtonsoft.Json.Linq.JToken In Newtonsoft.Json.Linq.JArray.Parse(e.Data)
                records.Add(String.Join(",", CStr(bar("date")), CStr(bar("open")), CStr(bar("high")), CStr(bar("low")), CStr(bar("nav")), "0", "0"))
            Next
        End If
        Dim reply As String = String.Join("|", records) & "#" & ActiveChart.ActiveSymbol & "##" & CInt(Chart.SymbolTypes.SymbolFund)
        BeginInvoke(New Action(Sub()
                                   IsWsLoading = False
                                   LoadHistoryReply(reply, False)
                               End Sub))
    End Sub

    ''' <summary>
    ''' A history reply read as frmDownloadManagerOverlay reads it (compressed with KeyAuth when
    ''' asked): the records merge into the cache and the chart shows the range asked for.
    ''' </summary>
    Private Sub LoadHistoryReply(ByVal text As String, ByVal compressed As Boolean)
        If text <> "" AndAlso compressed Then
            Dim oCompressString As New TorneRel.Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            oCompressString.Passphrase = KeyAuth
            oCompressString.Compressed = text
            text = oCompressString.UnCompressed
        End If
        Dim arr() As String = text.Split("#"c)
        If arr.Length > 1 AndAlso arr(1) <> "" Then ActiveChart.Title = String.Format("{0} [{1}]", arr(1), ActiveChart.PeriodTypeString)
        If arr.Length > 2 AndAlso arr(2) <> "" Then ActiveChart.ActiveSymbolBroadcastIndex = arr(2)
        If arr.Length > 3 AndAlso arr(3) <> "" Then ActiveChart.ActiveSymbolType = arr(3)
        If arr.Length > 4 AndAlso arr(4) <> "" Then ActiveChart.BoardLot = arr(4)
        If arr.Length > 5 AndAlso arr(5) <> "" Then ActiveChart.Multiplier = arr(5)
        If arr.Length > 6 AndAlso arr(6) <> "" Then ActiveChart.ConversionRatio = arr(6)
        ' A continuous contract's series (field 7), whose live trades its chart takes; none for another symbol.
        ActiveChart.ReferredSymbol = If(arr.Length > 7, arr(7), "")
        ActiveProxy.TradingDate = If(arr.Length > 11 AndAlso arr(11) <> "", arr(11), ActiveChart.ServerDate)
        If arr(0) <> "" Then
            ActiveProxy.UpdateProxyData(arr(0))
            UpdateProxyData(arr(0), True)
        End If
        PrepareProxyString(ActiveChart.StartDate, ActiveChart.EndDate)
        LoadProxyData()
    End Sub

    ''' <summary>
    ''' Turns the cached records of the active symbol (ActiveChart.ProxyString, records split by
    ''' "|" and fields by ",") into the chart's data and goes on loading the chart.
    ''' </summary>
    Private Sub LoadProxyData()
        If ActiveProxy IsNot Nothing AndAlso ActiveChart.ProxyString = "" AndAlso ActiveProxy.GetItemCount > 0 Then
            ActiveChart.ProxyString = ActiveProxy.GetProxyStringByRecords(ActiveProxy.GetItemCount, False)
        End If
        While ActiveChart.Data.Count <= ActiveChart.DataIndex
            ActiveChart.Data.Add(Nothing)
            ActiveChart.DataPChg.Add(Nothing)
            ActiveChart.DataPChgTic.Add(Nothing)
        End While
        Dim db As New Database
        If ActiveChart.ProxyString <> "" Then db.OpenDatabase(ActiveChart.ProxyString, ",")
        ' No data keeps the bars on the chart (the symbol put back goes on with its live trades).
        If db.GetRecordCount = 0 AndAlso ActiveChart.Symbols.Count <= 1 Then
            If ActiveChart.Data(ActiveChart.DataIndex) Is Nothing Then ActiveChart.Data(ActiveChart.DataIndex) = db
            OnDataNotFound()
            Exit Sub
        End If
        ActiveChart.Data(ActiveChart.DataIndex) = db
        ContinueLoadChart()
        ' A template's indicators (queued by CreateTechnicalProperty) take the first pass; the symbol's chart is drawn by the second.
        If ActiveChart.ChartState = Chart.ChartStateType.CreatingChart Then ContinueLoadChart()
    End Sub

    ''' <summary>Asks for the active symbol's data again, from the cache check on.</summary>
    Public Sub RefreshWebService()
        RaiseEvent StartGetWs(ActiveChart.ActiveSymbol, CStr(CInt(ActiveChart.ActiveSymbolType)))
        CacheChecking()
    End Sub

    ''' <summary>Sets the date range of the active chart and reloads it.</summary>
    Public Sub ChangeChartPeriod(ByVal startDate As Date, ByVal endDate As Date)
        ActiveChart.StartDate = startDate.ToString("yyyy-MM-dd")
        ActiveChart.EndDate = endDate.ToString("yyyy-MM-dd")
        ActiveChart.userChangePeriod = True
        AlwayDisplayDefaultRecord = False
        CacheChecking()
    End Sub

    ''' <summary>The record of the first bar at or after a date (1-based as the chart counts), 0 when none.</summary>
    Public Function GetRecordByDate(ByVal dateText As String, ByVal format As String) As Integer
        Dim target As Date
        If Not Date.TryParse(dateText, target) Then Return 0
        Dim items As List(Of String) = ActiveChart.Data(0).GetRecordSet.GetField("Date").Items
        For i As Integer = 0 To items.Count - 1
            Dim d As Date
            If Date.TryParse(items(i), d) AndAlso d >= target Then Return i + 1
        Next
        Return items.Count
    End Function

    ''' <summary>The date of a record (1-based), as the data holds it.</summary>
    Public Function GetDateByRecord(ByVal record As Integer) As String
        Dim items As List(Of String) = ActiveChart.Data(0).GetRecordSet.GetField("Date").Items
        If items.Count = 0 Then Return ""
        Return items(Math.Max(0, Math.Min(items.Count - 1, record - 1)))
    End Function

    ''' <summary>A field written in a column of the given width, padded on the side opposite the alignment.</summary>
    Public Function NormalizeExportField(ByVal text As String, ByVal alignment As TextAlignments, ByVal width As Integer) As String
        If text Is Nothing Then text = ""
        If text.Length >= width Then Return text.Substring(0, width)
        Return If(alignment = TextAlignments.Left, text.PadRight(width), text.PadLeft(width))
    End Function
#End Region

#Region "Symbols"
    ''' <summary>Makes a symbol the active one of the chart (in place of the active symbol), ready to load.</summary>
    Public Sub AddSymbol(ByVal symbol As String)
        If String.IsNullOrEmpty(symbol) Then Exit Sub
        If ActiveChart Is Nothing Then ActiveChart = New Chart(ChartPermission)
        If ActiveChart.Symbols.Count = 0 Then
            ActiveChart.Symbols.Add(symbol)
            ActiveChart.DataIndex = 0
        Else
            ActiveChart.PrevSymbol = ActiveChart.ActiveSymbol
            ActiveChart.Symbols(ActiveChart.DataIndex) = symbol
        End If
        ActiveChart.ActiveSymbol = symbol
    End Sub

    ''' <summary>Opens the next symbol of the symbol list after the active one.</summary>
    Public Sub GetNextSymbol()
        If String.IsNullOrEmpty(SymbolList) Then Exit Sub
        Dim symbols() As String = SymbolList.Split(","c)
        Dim i As Integer = Array.IndexOf(symbols, ActiveChart.ActiveSymbol)
        EnterCommand(symbols((i + 1) Mod symbols.Length))
    End Sub

    ''' <summary>The command box gives up the keyboard: focus goes back to the chart and the host takes the space bar again.</summary>
    Public Sub OnSpacebar()
        AxStockChartX1.Focus()
        RaiseEvent RegisSpacebar()
    End Sub

    Private Shared ReadOnly CompareColors() As Color = {Color.Blue, Color.OrangeRed, Color.Green, Color.Purple, Color.Brown, Color.DeepPink, Color.Teal, Color.Olive}

    ''' <summary>The line colour of a compared symbol.</summary>
    Public Function GetCompareColor(ByVal symbolIndex As Integer) As Color
        Return CompareColors(symbolIndex Mod CompareColors.Length)
    End Function
#End Region

#Region "Price style"
    ''' <summary>
    ''' Rebuilds the price bars of the active symbol in the current price style and, when apply
    ''' is True, puts them in the chart's price series.
    ''' </summary>
    Public Sub ChangePriceStyle(ByVal apply As Boolean)
        If ActiveChart Is Nothing OrElse ActiveChart.Data.Count <= ActiveChart.DataIndex OrElse ActiveChart.Data(ActiveChart.DataIndex) Is Nothing Then Exit Sub
        Dim db As Database = ActiveChart.Data(ActiveChart.DataIndex)
        If ActiveChart.ChartPriceStyle <> Chart.ChartPriceStyleType.Standard OrElse ActiveChart.CurrentPriceStyle.Style = PriceStyle.PriceStyles.HEIKINASHI Then
            db = ActiveChart.GetPriceStyleData(db)
        End If
        If Not apply Then Exit Sub
        Dim rs As Recordset = db.GetRecordSet
        Dim prefix As String = ActiveChart.ActiveSymbol & "."
        With AxStockChartX1
            For Each name As String In {"Open", "High", "Low", "Close"}
                .RemoveSeries(prefix & name)
            Next
            ChangeSerieTypeToChart(ActiveChart.DataIndex)
            .ResetAppendPosition()
            For i As Integer = 0 To CInt(db.GetRecordCount) - 1
                Dim julian As Double = mdlGlobal.GetDateValue(rs.GetField("Date").Items(i))
                .AppendValue(prefix & "Open", julian, CDbl(rs.GetValue("Open", i)))
                .AppendValue(prefix & "High", julian, CDbl(rs.GetValue("High", i)))
                .AppendValue(prefix & "Low", julian, CDbl(rs.GetValue("Low", i)))
                .AppendValue(prefix & "Close", julian, CDbl(rs.GetValue("Close", i)))
            Next
            .Update()
        End With
        ' A price-style command is done once its bars are drawn: the next command is taken.
        If ControlState = ControlStates.UserChangePriceStyle Then ControlState = ControlStates.Idle
    End Sub

    ''' <summary>Replaces a symbol's four price series with the series type of the chart type.</summary>
    Public Sub ChangeSerieTypeToChart(ByVal symbolIndex As Integer)
        Dim prefix As String = ActiveChart.Symbols(symbolIndex) & "."
        For Each name As String In {"High", "Low", "Open", "Close"}
            AxStockChartX1.RemoveSeries(prefix & name)
        Next
        AddSerieToChart(symbolIndex)
    End Sub

    Public Sub ChangeChartType(ByVal chartType As Chart.ChartViewStyleType)
        ActiveChart.ChartType = chartType
        For i As Integer = 0 To ActiveChart.Symbols.Count - 1
            ChangeSerieTypeToChart(i)
        Next
        ChangePriceStyle(True)
    End Sub
#End Region

#Region "Indicators"
    ''' <summary>Recalculates and redraws the active indicator (all of them with allIndicators).</summary>
    Public Sub RefreshActiveIndicator(Optional ByVal allIndicators As Boolean = False)
        If ActiveChart Is Nothing Then Exit Sub
        For Each ind As Indicator In ActiveChart.Indicators.ToArray
            If allIndicators OrElse ind Is ActiveChart.ActiveIndicator Then
                CType(ind.ObjProperty, Technical).PropertyChanged = True
                RefreshIndicator(CType(ind.ObjProperty, Technical), False, False, True, True, False)
            End If
        Next
        AxStockChartX1.Update()
        RaiseEvent UpdateIndicatorCompleted()
    End Sub

    ''' <summary>Takes an indicator and its series off the chart.</summary>
    Public Sub RemoveIndicator(ByVal index As Integer)
        If index < 0 OrElse index >= ActiveChart.Indicators.Count Then Exit Sub
        Dim ind As Indicator = ActiveChart.Indicators(index)
        For Each s As Serie In ind.Series
            AxStockChartX1.RemoveSeries(s.Name)
        Next
        ind.Deleted = True
        ActiveChart.Indicators.RemoveAt(index)
        If ActiveChart.ActiveIndicator Is ind Then ActiveChart.ActiveIndicator = Nothing
        ActiveChart.SelectedIndicatorIndex = ActiveChart.Indicators.Count - 1
        RaiseEvent RemoveIndicatorCompleted()
    End Sub

    Public Sub RemoveLastIndicator()
        RemoveIndicator(ActiveChart.Indicators.Count - 1)
        RecycleIndicator()
    End Sub

    Public Sub RemoveAllIndicator()
        For i As Integer = ActiveChart.Indicators.Count - 1 To 0 Step -1
            RemoveIndicator(i)
        Next
        RecycleIndicator()
    End Sub

    ''' <summary>Drops the panels left empty by removed indicators.</summary>
    Public Sub RecycleIndicator()
        ActiveChart.RecyclePanel()
        UpdatePanel(False)
    End Sub

    Private Sub ContextChart_RemoveIndicatorDropDown_Click(ByVal sender As Object, ByVal e As EventArgs)
        RemoveIndicator(CInt(CType(sender, ToolStripItem).Tag))
        RecycleIndicator()
    End Sub

    Private Sub ToolstripClick(ByVal sender As Object, ByVal e As EventArgs)
        EnterCommand("." & CStr(CType(sender, ToolStripItem).Tag), True)
    End Sub

    Private Sub ToolstripOverlayClick(ByVal sender As Object, ByVal e As EventArgs)
        LoadSymbol("." & CStr(CType(sender, ToolStripItem).Tag), True, "", "", True)
    End Sub

    ''' <summary>Funds open with a line of their NAV and no volume indicator.</summary>
    Public Sub CreateIndicatorDefaultForFund()
        If bCreateValueDefaultForFunds Then Exit Sub
        bCreateValueDefaultForFunds = True
        ActiveChart.SelectPriceStyle(PriceStyle.PriceStyles.Line)
    End Sub

    Private Sub QueueLevelLine(ByVal technical As Technical, ByVal level As Double, ByVal overlay As Boolean)
        technical.Parameters(0).Value = level
        technical.SymbolSourceIndex = ActiveChart.DataIndex
        technical.CreateOnActivePanel = True
        ActiveChart.TechnicalWaiting.Add(technical)
        CacheCheckingData(technical)
    End Sub

    ''' <summary>The overbought and oversold lines of an oscillator on its panel.</summary>
    Private Sub CreateOBLOSL(ByVal overbought As Double, ByVal oversold As Double, ByVal overlay As Boolean)
        QueueLevelLine(New TechnicalOBL, overbought, overlay)
        QueueLevelLine(New TechnicalOSL, oversold, overlay)
    End Sub

    Public Sub CreateOBLOSLRSI(ByVal overlay As Boolean)
        CreateOBLOSL(70, 30, overlay)
    End Sub

    Public Sub CreateOBLOSLSTO(ByVal overlay As Boolean)
        CreateOBLOSL(80, 20, overlay)
    End Sub

    Public Sub CreateOBLOSLCCI(ByVal overlay As Boolean)
        CreateOBLOSL(100, -100, overlay)
    End Sub

    Public Sub CreateOBLOSLCMO(ByVal overlay As Boolean)
        CreateOBLOSL(50, -50, overlay)
    End Sub

    Public Sub CreateOBLOSLAROON(ByVal overlay As Boolean)
        CreateOBLOSL(70, 30, overlay)
    End Sub

    Public Sub CreateOBLOSLBBPB(ByVal overlay As Boolean)
        CreateOBLOSL(1, 0, overlay)
    End Sub

    ''' <summary>The zero line of an oscillator on its panel.</summary>
    Public Sub CreateVLINEZERO(ByVal overlay As Boolean)
        QueueLevelLine(New TechnicalVLINE, 0, overlay)
    End Sub

    ''' <summary>Volume bars take the chart's up and down colours.</summary>
    Public Sub AdjustVolumeSeries()
        AxStockChartX1.UseVolumeUpDownColors = True
        AxStockChartX1.Update()
    End Sub

    Public Sub frmIndyBuilderList_ChangeFormular(ByVal fName As String)
        EnterCommand("." & fName, True)
    End Sub
#End Region

#Region "Panels and scale"
    ''' <summary>Sets the scale of the active panel and redraws it.</summary>
    Public Sub UpdateScale(ByVal max As Double, ByVal min As Double, ByVal inc As Double, ByVal majorUnit As Double, ByVal autoScale As Boolean, ByVal scaleType As Panel.UserScaleType)
        Dim p As Panel = If(ActiveChart.ActivePanel, ActiveChart.Panels(0))
        p.PanelMax = max : p.PanelMin = min : p.Inc = inc : p.MajorUnit = majorUnit
        p.AutoScale = autoScale
        Dim changedType As Boolean = p.ScaleType <> scaleType
        p.ScaleType = scaleType
        If p.Index = 0 Then ActiveChart.ScaleType = scaleType
        With AxStockChartX1
            .SetPanelProp("SCALE_TYPE", p.Index, False, 0, CLng(scaleType), "")
            .SetPanelProp("MAX_FIXED", p.Index, Not autoScale, max, 0, "")
            .SetPanelProp("MIN_FIXED", p.Index, Not autoScale, min, 0, "")
            .SetPanelProp("MINOR_UNIT", p.Index, Not autoScale, inc, 0, "")
            .SetPanelProp("MAJOR_UNIT", p.Index, Not autoScale, majorUnit, 0, "")
        End With
        If changedType AndAlso p.Index = 0 Then
            For i As Integer = 0 To ActiveChart.Symbols.Count - 1
                If scaleType = Panel.UserScaleType.PChange Then ActiveChart.CalculateScalePChg(i, True, False)
                If scaleType = Panel.UserScaleType.PChangeByTic Then ActiveChart.CalculateScalePChg(i, False, True)
            Next
        End If
        DisplayScaleType()
        AxStockChartX1.Update()
    End Sub

    Public Sub AdjustPanelScale()
        For Each p As Panel In ActiveChart.Panels
            If Not p.AutoScale Then AxStockChartX1.SetPanelProp("MAX_FIXED", p.Index, True, p.PanelMax, 0, "")
        Next
    End Sub

    Public Sub DisplayScaleType()
        pbStatus.Invalidate()
    End Sub

    Public Function GetChartPanelMax(ByVal index As Integer) As Double
        Return AxStockChartX1.GetMaxY(index)
    End Function

    Public Function GetChartPanelMin(ByVal index As Integer) As Double
        Return AxStockChartX1.GetMinY(index)
    End Function

    Public Function GetChartPanelTick(ByVal index As Integer) As Double
        Return AxStockChartX1.GetTickY(index)
    End Function

    Public Function GetChartPanelMajorTick(ByVal index As Integer) As Double
        Return AxStockChartX1.YScaleMaxTick(index)
    End Function

    ''' <summary>Keeps the chart's panel bounds and the component's in step.</summary>
    Public Sub UpdatePanel(ByVal fromChart As Boolean)
        If ActiveChart Is Nothing Then Exit Sub
        For i As Integer = 0 To Math.Min(ActiveChart.Panels.Count, AxStockChartX1.PanelCount) - 1
            If fromChart Then
                AxStockChartX1.set_PanelY1(i, CInt(ActiveChart.Panels(i).PanelY1))
                AxStockChartX1.set_PanelY2(i, CInt(ActiveChart.Panels(i).PanelY2))
            Else
                ActiveChart.Panels(i).PanelY1 = AxStockChartX1.PanelY1(i)
                ActiveChart.Panels(i).PanelY2 = AxStockChartX1.PanelY2(i)
            End If
        Next
    End Sub

    ''' <summary>Grows a panel by moving its lower edge down by n pixels.</summary>
    Public Sub ResizePanelDown(ByVal index As Integer, ByVal n As Integer)
        If index < 0 OrElse index >= ActiveChart.Panels.Count Then Exit Sub
        ActiveChart.Panels(index).PanelY2 += n
        UpdatePanel(True)
        RaiseEvent ResizePanelCompleted()
    End Sub

    ''' <summary>Shrinks a panel by moving its lower edge up by n pixels.</summary>
    Public Sub ResizePanelUp(ByVal index As Integer, ByVal n As Integer)
        If index < 0 OrElse index >= ActiveChart.Panels.Count Then Exit Sub
        ActiveChart.Panels(index).PanelY2 = Math.Max(ActiveChart.Panels(index).PanelY1 + 10, ActiveChart.Panels(index).PanelY2 - n)
        UpdatePanel(True)
        RaiseEvent ResizePanelCompleted()
    End Sub

    ''' <summary>Panel titles follow the first serie of each panel.</summary>
    Public Sub UpdatePanelTitle(ByVal display As Boolean)
        For Each p As Panel In ActiveChart.Panels
            p.DisplayPanelTitle = display
            If p.Index = 0 Then p.Title = ActiveChart.Title
        Next
        For Each ind As Indicator In ActiveChart.Indicators
            If ind.Series.Count > 0 AndAlso ind.Series(0).Panel IsNot Nothing AndAlso ind.Series(0).Panel.Index > 0 Then ind.Series(0).Panel.Title = ind.Name
        Next
    End Sub
#End Region

#Region "View"
    Public Sub ResetZoom()
        AxStockChartX1.ResetZoom()
        ActiveChart.FirstVisibleRecord = AxStockChartX1.FirstVisibleRecord
        ActiveChart.LastVisibleRecord = AxStockChartX1.LastVisibleRecord
    End Sub

    ''' <summary>Shows a quarter fewer records, keeping the last one in view.</summary>
    Public Sub ZoomIn()
        Dim first As Integer = AxStockChartX1.FirstVisibleRecord, last As Integer = AxStockChartX1.LastVisibleRecord
        Dim shown As Integer = last - first
        If shown < 8 Then Exit Sub
        AxStockChartX1.FirstVisibleRecord = first + shown \ 4
        ActiveChart.FirstVisibleRecord = AxStockChartX1.FirstVisibleRecord
    End Sub

    ''' <summary>Shows a third more records, down to the first one.</summary>
    Public Sub ZoomOut()
        Dim first As Integer = AxStockChartX1.FirstVisibleRecord, last As Integer = AxStockChartX1.LastVisibleRecord
        AxStockChartX1.FirstVisibleRecord = Math.Max(0, first - Math.Max(1, (last - first) \ 3))
        ActiveChart.FirstVisibleRecord = AxStockChartX1.FirstVisibleRecord
    End Sub

    ''' <summary>Shows the period's default number of records.</summary>
    Public Sub DisplayDefaultView()
        Dim shown As Integer = If(PeriodConfiguration(ActiveChart.PeriodType) Is Nothing, 0, PeriodConfiguration(ActiveChart.PeriodType).DisplayHistorical)
        If shown <= 0 Then Exit Sub
        AxStockChartX1.LastVisibleRecord = AxStockChartX1.RecordCount
        AxStockChartX1.FirstVisibleRecord = Math.Max(0, AxStockChartX1.RecordCount - shown)
    End Sub

    ''' <summary>Ticks the quick-range button of the period's default view.</summary>
    Public Sub SetQuickSelectPeriodMenu()
        Dim shown As Integer = AxStockChartX1.LastVisibleRecord - AxStockChartX1.FirstVisibleRecord
        bt50.Checked = shown = 50
        bt100.Checked = shown = 100
        bt300.Checked = shown = 300
        btfull.Checked = AxStockChartX1.FirstVisibleRecord <= 0
    End Sub

    ''' <summary>
    ''' Keys of the chart: arrows scroll (or, with the point line linked, move the point line and
    ''' the linked charts' with it), + and - zoom, Delete removes the selected tool.
    ''' </summary>
    Public Sub UserKeyDown(ByVal nChar As Integer, ByVal nFlags As Integer, ByVal nRepCnt As Integer)
        Select Case CType(nChar, Keys)
            Case Keys.Left, Keys.Right
                Dim direction As Byte = If(CType(nChar, Keys) = Keys.Left, CByte(0), CByte(1))
                If PointLineLinked Then
                    MovePointLine(direction)
                    RaiseEvent MovingPointLine(direction)
                    Exit Sub
                End If
                If direction = 0 Then AxStockChartX1.ScrollLeft(Math.Max(1, nRepCnt)) Else AxStockChartX1.ScrollRight(Math.Max(1, nRepCnt))
                RaiseEvent DataScrollChanged()
            Case Keys.Add, Keys.Oemplus : ZoomIn()
            Case Keys.Subtract, Keys.OemMinus : ZoomOut()
            Case Keys.Delete : RemoveTool()
        End Select
    End Sub

    ''' <summary>Moves the point line one record to the left (0) or the right (1), as a linked chart asks.</summary>
    Public Sub MovePointLine(ByVal direction As Byte)
        Dim record As Integer = If(ActiveChart.PointlineRecord > 0, ActiveChart.PointlineRecord, AxStockChartX1.GetCurrentRecord) + If(direction = 0, -1, 1)
        ActiveChart.PointlineRecord = Math.Max(1, Math.Min(AxStockChartX1.RecordCount, record))
        AxStockChartX1.SetVerticalRecord(ActiveChart.PointlineRecord)
    End Sub

    Public Sub ShowPeriodContext(ByVal x As Integer, ByVal y As Integer)
        ContextPeriod.Show(x, y)
    End Sub

    Public Sub ShowFunctionContext(ByVal x As Integer, ByVal y As Integer)
        ContextFunction.Show(x, y)
    End Sub

    Public Sub ShowDataPointWindow()
        If frmDataPoint Is Nothing OrElse frmDataPoint.IsDisposed Then
            frmDataPoint = New frmDataPointWindow
            frmDataPoint.MainChart = Me
        End If
        frmDataPoint.Show()
    End Sub

    ''' <summary>Asks for a symbol to compare and adds it.</summary>
    Public Sub ShowCompareDialog()
        Dim symbol As String = InputBox("Symbol to compare", "Compare")
        If symbol.Trim <> "" Then AddSymbolOverlay(symbol)
    End Sub

    ''' <summary>
    ''' Draws another symbol's bars over the active symbol's (the SYMBOL indicator on the price
    ''' panel). The symbol gets a chart of its own in ActiveChartOverlay whose history, over the
    ''' dates of the active symbol's bars, the overlay download manager asks for (WsOverlay, Cmd
    ''' ChartHistoryCmd, cached under CacheFilenameOverlay); the indicator is refreshed when it comes.
    ''' </summary>
    Public Sub AddSymbolOverlay(ByVal symbol As String)
        symbol = symbol.Trim.ToUpper
        If symbol = "" OrElse CompareWorker.IsBusy OrElse ActiveChart.Data.Count = 0 OrElse ActiveChart.Data(0) Is Nothing OrElse ActiveChart.Data(0).GetRecordCount = 0 Then Exit Sub
        Dim dates As List(Of String) = ActiveChart.Data(0).GetRecordSet.GetField("Date").Items
        Dim overlay As New Chart(ChartPermission)
        overlay.Symbols.Add(symbol)
        overlay.ActiveSymbol = symbol
        overlay.PeriodType = ActiveChart.PeriodType
        overlay.PeriodIntervals = ActiveChart.PeriodIntervals
        overlay.ServerDate = ActiveChart.ServerDate
        overlay.AlwayDisplayDefaultRecord = False
        overlay.StartDate = dates(0).Substring(0, 10)
        overlay.EndDate = dates(dates.Count - 1).Substring(0, 10)
        overlay.Data.Add(New Database)
        overlay.DataPChg.Add(New Database)
        overlay.DataPChgTic.Add(New Database)
        If ActiveChartOverlay Is Nothing Then ActiveChartOverlay = New List(Of Chart)
        ActiveChartOverlay.Add(overlay)

        Dim technical As New TechnicalSymbol
        technical.SymbolOverlay = symbol
        technical.SymbolSourceIndex = 0
        technical.CreateOnDefaultPanel = True
        ActiveChart.TechnicalWaiting.Add(technical)
        CacheCheckingData(technical)

        frmDownloadDataOverlay = New frmDownloadManagerOverlay
        frmDownloadDataOverlay.MainChart = Me
        frmDownloadDataOverlay.ActiveChart = overlay
        frmDownloadDataOverlay.ObjectPropRef = technical
        IsWsLoading = True
        CompareWorker.RunWorkerAsync(CacheFilenameOverlay(symbol))
    End Sub

    ''' <summary>The overlaid symbol's cache is read away from the UI thread (a new one when there is none).</summary>
    Private Sub CompareWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CompareWorker.DoWork
        Dim filename As String = CStr(e.Argument)
        e.Result = If(File.Exists(filename), CType(TorneRel.Libraries.Serialization.Graph.SerializeProvider.Load(filename, GetType(Proxy)), Proxy), New Proxy)
    End Sub

    ''' <summary>With its cache read, the overlaid symbol's history is asked for over the main chart's dates.</summary>
    Private Sub CompareWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CompareWorker.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            IsWsLoading = False
            SendErrorMsgToMainApp("CompareWorker", e.Error)
            Exit Sub
        End If
        Dim overlay As Chart = frmDownloadDataOverlay.ActiveChart
        frmDownloadDataOverlay.ActiveProxy = CType(e.Result, Proxy)
        WsOverlay = frmDownloadDataOverlay.Ws
        WsOverlay.Url = Url
        frmDownloadDataOverlay.ReturnValue(KeyAuth, ChartHistoryCmd, String.Join("|", overlay.ActiveSymbol, CInt(overlay.PeriodType), overlay.PeriodIntervals, overlay.StartDate, overlay.EndDate))
    End Sub

    Public Sub ShowChartPropertiesDialog()
        RaiseEvent ShowChartSettings()
    End Sub

    Public Sub PrintChart(ByVal preview As Boolean)
        CopyChart(False)
        If frmChartPrintPreview Is Nothing OrElse frmChartPrintPreview.IsDisposed Then frmChartPrintPreview = New frmPrintPreview
        If preview Then frmChartPrintPreview.ShowDialog() Else frmChartPrintPreview.PrintDocument1.Print()
    End Sub

    ''' <summary>Puts a picture of the chart on the clipboard.</summary>
    Public Sub CopyChart(ByVal withStatus As Boolean)
        Dim target As Control = If(withStatus, CType(Me, Control), AxStockChartX1)
        Using bmp As New Bitmap(Math.Max(1, target.Width), Math.Max(1, target.Height))
            target.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            Clipboard.SetImage(bmp)
        End Using
    End Sub

    Private Sub SaveChartToClibboard(ByVal chart As AxSTOCKCHARTXLib.AxStockChartX, ByVal argument As Object)
        CopyChart(CBool(If(argument, False)))
    End Sub

    ''' <summary>Writes a picture of the chart to a file in the given format.</summary>
    Public Sub SaveChartToImage(ByVal chart As Control, ByVal fileName As String, ByVal format As Imaging.ImageFormat, ByVal withStatus As Boolean)
        Using bmp As New Bitmap(Math.Max(1, chart.Width), Math.Max(1, chart.Height))
            chart.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            bmp.Save(fileName, format)
        End Using
    End Sub

    Public Sub DisplayBaseCaseReport(ByVal htmlFilename As String)
        RaiseEvent DisplayBestCaseReport(htmlFilename)
    End Sub

    ''' <summary>Links this chart to a window group (0: none); linked charts follow the same symbol.</summary>
    Public Sub SetLinkWindow(ByVal linkNo As Integer)
        LinkWindow1.Checked = linkNo = 1
        LinkWindow2.Checked = linkNo = 2
        LinkWindow3.Checked = linkNo = 3
        LinkWindow4.Checked = linkNo = 4
        ' A loaded symbol is sent to the link group while Link Window is checked.
        LinkToolStripMenuItem.Checked = linkNo > 0
        RaiseEvent LinkChanged(linkNo > 0)
    End Sub

    Public Function GetLinkWindow() As Integer
        If LinkWindow1.Checked Then Return 1
        If LinkWindow2.Checked Then Return 2
        If LinkWindow3.Checked Then Return 3
        If LinkWindow4.Checked Then Return 4
        Return 0
    End Function
#End Region

#Region "Tools"
    ''' <summary>Starts drawing a tool of this type with the next mouse clicks.</summary>
    Public Sub CreateLineStudy(ByVal toolType As LineStudy)
        LastCreatedTool = toolType
        ActiveChart.ToolState = Chart.ToolStateType.Drawing
        AxStockChartX1.SetControlProp("DRAW_MODE", True, 0, CLng(toolType), "")
        countTooltimeout = 0
        tmTooltimeout.Enabled = True
    End Sub

    Public Sub CancelLineStudy()
        ActiveChart.ToolState = Chart.ToolStateType.Idle
        AxStockChartX1.SetControlProp("DRAW_MODE", False, 0, 0, "")
        CancelTimeout()
        RaiseEvent ToolCancelled()
    End Sub

    ''' <summary>Removes the selected tool from its panel and the chart.</summary>
    Public Sub RemoveTool()
        Dim t As Tool = ActiveChart.ActiveTool
        If t Is Nothing Then Exit Sub
        For Each p As Panel In ActiveChart.Panels
            p.Tools.Remove(t)
        Next
        AxStockChartX1.SetObjectPosition(t.ToolType, t.ToolName, -1, 0, -1, 0)
        ActiveChart.ActiveTool = Nothing
        RaiseEvent RemoveLineStudyCompleted()
        ' A buy or sell line stands for a trade-line order: the host drops the order with it.
        If t.ToolType = LineStudy.BuyLine OrElse t.ToolType = LineStudy.SellLine Then
            RaiseEvent RemoveTradeLineOrder(ActiveChart.ActiveSymbol, t.ToolName, t.StartValue, t.VolumeTrade, If(t.ToolType = LineStudy.BuyLine, "B", "S"))
        End If
    End Sub

    ''' <summary>Clears the drawings of the chart: the tools and the text notes.</summary>
    Public Sub RemoveAllTool()
        Dim hadText As Boolean = False
        For Each p As Panel In ActiveChart.Panels
            p.Tools.Clear()
            hadText = hadText OrElse p.AnotationsText.Count > 0
            p.AnotationsText.Clear()
        Next
        AxStockChartX1.ClearDrawings()
        ActiveChart.ActiveTool = Nothing
        ActiveChart.ActiveAnotation = Nothing
        RaiseEvent RemoveLineStudyCompleted()
        If hadText Then RaiseEvent RemoveAnotationCompleted()
    End Sub

    ''' <summary>Puts a tool's colour, style and extensions back on the chart.</summary>
    Public Sub RedrawLineStudy(ByVal t As Tool, ByVal update As Boolean)
        With AxStockChartX1
            .ObjectColor(t.ToolType, t.ToolName) = CUInt(ColorTranslator.ToOle(t.LineColor))
            .ObjectMethodStyle(t.ToolType, t.ToolName) = t.MethodType
            .SetObjectProp("EXTEND_RIGHT", t.ToolType, t.ToolName, t.ExtRight, 0, 0, "")
            .SetObjectProp("EXTEND_LEFT", t.ToolType, t.ToolName, t.ExtLeft, 0, 0, "")
            If update Then .Update()
        End With
    End Sub

    ''' <summary>Reads a tool's position back from the chart after the user moved it.</summary>
    Public Sub UpdateToolPosition(ByVal toolName As String, ByVal raise As Boolean)
        For Each p As Panel In ActiveChart.Panels
            For Each t As Tool In p.Tools
                If t.ToolName = toolName Then
                    t.StartRecord = AxStockChartX1.GetObjectStartRecord(t.ToolType, toolName)
                    t.EndRecord = AxStockChartX1.GetObjectEndRecord(t.ToolType, toolName)
                    t.StartValue = AxStockChartX1.GetObjectStartValue(t.ToolType, toolName)
                    t.EndValue = AxStockChartX1.GetObjectEndValue(t.ToolType, toolName)
                    If raise Then RaiseEvent ToolMoved()
                End If
            Next
        Next
    End Sub

    Public Sub UpdateAnotation(ByVal a As AnotationText)
        If a Is Nothing Then Exit Sub
        AxStockChartX1.SetObjectPosition(STOCKCHARTXLib.ObjectType.stxAnnotationTextObject, a.Key, CInt(a.StartRecord), a.StartValue, CInt(a.StartRecord), a.StartValue)
    End Sub

    Public Sub ResetToolSizeContext()
        ContextTool_Size_Thin.Checked = False
        ContextTool_Size_Medium.Checked = False
        ContextTool_Size_Thick.Checked = False
        ContextTool_Size_VeryThick.Checked = False
    End Sub

    ''' <summary>A second line beside the active tool, y pixels down (the parallel of a trend line).</summary>
    Public Sub DrawParellelLine(ByVal y As Integer)
        Dim t As Tool = ActiveChart.ActiveTool
        If t Is Nothing Then Exit Sub
        Dim shift As Double = t.StartValue - (t.StartValue * (AxStockChartX1.GetYPixel(t.StartValue) + (y - AxStockChartX1.GetYPixel(t.StartValue))) / Math.Max(1, AxStockChartX1.GetYPixel(t.StartValue)))
        Dim name As String = t.ToolName & "_P"
        AxStockChartX1.AddLineStudy(CInt(t.ToolType), ActiveChart.ActivePanelIndex, name, CInt(t.StartRecord), t.StartValue - shift, CInt(t.EndRecord), t.EndValue - shift, CUInt(ColorTranslator.ToOle(t.LineColor)), CInt(t.LineStyle), CInt(t.LineWeight))
    End Sub

    Public Sub ShowFibonacciRetOption()
        ContextFunction.Show(MousePosition)
    End Sub

    ''' <summary>
    ''' Moves a tool saved under another period onto this period's records: its dates are kept, so
    ''' its records are found again from them.
    ''' </summary>
    Public Sub calToolDifPeriod(ByVal p As Panel, ByVal t As Tool, ByVal key As String, ByVal period As String)
        If t.StartDate <> "" Then t.StartRecord = GetRecordByDate(t.StartDate, "yyyy-MM-dd")
        If t.EndDate <> "" Then t.EndRecord = GetRecordByDate(t.EndDate, "yyyy-MM-dd")
        If Not p.Tools.Contains(t) Then p.Tools.Add(t)
    End Sub

    Public Sub SendSaveChartToolConfig()
        RaiseEvent SaveChartToolConfig()
    End Sub

    ''' <summary>Takes the buy and sell lines off the chart.</summary>
    Public Sub ClearLineObject()
        For Each p As Panel In ActiveChart.Panels
            For Each t As Tool In p.Tools.ToArray
                If t.ToolType = LineStudy.BuyLine OrElse t.ToolType = LineStudy.SellLine Then
                    p.Tools.Remove(t)
                    AxStockChartX1.SetObjectPosition(t.ToolType, t.ToolName, -1, 0, -1, 0)
                End If
            Next
        Next
    End Sub

    ''' <summary>Draws a trade line that another chart added, at its price.</summary>
    Private Sub AddTradeLineOrderFromOtherChartProcess(ByVal symbol As String, ByVal price As Double, ByVal vol As Decimal, ByVal side As String, ByVal conditionId As Boolean, ByVal active As String, ByVal accountId As String, ByVal pincode As String, ByVal loadAction As Boolean, ByVal isLastLine As Boolean)
        If ActiveChart Is Nothing OrElse ActiveChart.ActiveSymbol <> symbol Then Exit Sub
        Dim t As New Tool
        t.ToolType = If(side = "B", LineStudy.BuyLine, LineStudy.SellLine)
        t.ToolName = side & "_" & price & "_" & accountId
        t.StartRecord = 1 : t.EndRecord = AxStockChartX1.RecordCount
        t.StartValue = price : t.EndValue = price
        t.LineColor = If(side = "B", Color.Green, Color.Red)
        ActiveChart.Panels(0).Tools.Add(t)
        AxStockChartX1.AddLineStudy(CInt(LineStudy.Horizontal), 0, t.ToolName, 1, price, CInt(t.EndRecord), price, CUInt(ColorTranslator.ToOle(t.LineColor)), 0, 1)
        If isLastLine Then RaiseEvent LoadAddTradeLineOrderSuccess()
    End Sub
#End Region
End Class

Partial Public Class frmIndicatorDialog
    ''' <summary>Rebuilds the expert tree from the back-test folder (name.ini files).</summary>
    Private Sub LoadExpertTreeview()
        If Not MainChart.SupportBackTest OrElse String.IsNullOrEmpty(MainChart.pathBackTest) OrElse Not IO.Directory.Exists(MainChart.pathBackTest) Then Exit Sub
        TreeViewExpert.BeginUpdate()
        TreeViewExpert.Nodes.Clear()
        For Each f As String In IO.Directory.GetFiles(MainChart.pathBackTest, "*.ini")
            Dim name As String = IO.Path.GetFileNameWithoutExtension(f)
            TreeViewExpert.Nodes.Add(name, name)
        Next
        TreeViewExpert.Sort()
        TreeViewExpert.EndUpdate()
    End Sub

    ''' <summary>
    ''' The ALL tree (each group's indicators) and the Signal tree (those whose technical signals),
    ''' as frmIndicatorDialog2 fills them: one with no command in the chart's list is greyed.
    ''' </summary>
    Private Sub LoadIndicatorGroup()
        TreeViewIndicator.BeginUpdate()
        TreeViewOverlays.BeginUpdate()
        For Each indyGroup As IndicatorGroupProperty In MainChart.TAGlobal.TechnicalGroups
            Dim groupNode As TreeNode = TreeViewIndicator.Nodes.Add(CStr(indyGroup.IndicatorGroupID), indyGroup.IndicatorGroupName)
            For Each indy As IndicatorProperty In indyGroup.Indicators
                Dim nodes As New List(Of TreeNode) From {groupNode.Nodes.Add(indy.IndicatorSymbol, indy.IndicatorName)}
                Try
                    Dim t As Technical = GlobalTechnical.GetTechnical("." & indy.IndicatorSymbol)
                    If t IsNot Nothing AndAlso t.isSignal Then nodes.Add(TreeViewOverlays.Nodes.Add(indy.IndicatorSymbol, indy.IndicatorName))
                Catch ex As Exception
                End Try
                If MainChart.CommandList.GetCommand("." & indy.IndicatorSymbol) = "" Then
                    For Each node As TreeNode In nodes
                        node.Text &= " (Optional)"
                        node.ForeColor = Color.Gray
                        node.Tag = "Disabled"
                    Next
                End If
            Next
            If groupNode.Nodes.Count = 0 Then groupNode.Remove()
        Next
        TreeViewIndicator.Sort()
        TreeViewOverlays.Sort()
        TreeViewIndicator.EndUpdate()
        TreeViewOverlays.EndUpdate()
        TreeViewIndicator.ExpandAll()
    End Sub

    ' An unconfirmed close leaves no indicator; the chart gets the focus back (as in frmIndicatorDialog2).
    Private Sub frmIndicatorDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not Submitted Then objProp = Nothing
    End Sub

    Private Sub frmIndicatorDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Submitted = False
        If _MainChart IsNot Nothing Then _MainChart.Select()
    End Sub
End Class

Partial Public Class MasterForm
    ''' <summary>The form's face: its colour, a border and the title band with the caption.</summary>
    Private Sub DrawFormLayout(ByVal g As Graphics)
        If titleFont Is Nothing Then titleFont = New Font("Tahoma", 8.25!, FontStyle.Bold)
        If TitleHeight <= 0 Then TitleHeight = 20
        Using back As New SolidBrush(If(FormColor.IsEmpty, SystemColors.Control, FormColor)),
              border As New Pen(If(BorderColor.IsEmpty, Color.DimGray, BorderColor)),
              fore As New SolidBrush(If(FontColor.IsEmpty, Color.Black, FontColor))
            g.FillRectangle(back, ClientRectangle)
            g.DrawRectangle(border, 0, 0, Width - 1, Height - 1)
            rectTitle = New Rectangle(0, 0, Width, CInt(TitleHeight))
            g.DrawString(Text, titleFont, fore, 6, (TitleHeight - titleFont.Height) / 2)
        End Using
    End Sub

    ''' <summary>The title-bar buttons, right to left from the top right corner.</summary>
    Private Sub DrawMasterButton(ByVal g As Graphics)
        If ListButton Is Nothing Then Exit Sub
        Dim size As Integer = If(SizeButon > 0, SizeButon, 14)
        Dim x As Integer = Width - gripSize - size
        For Each b As ButtonItem In ListButton
            b.Rect = New Rectangle(x, CInt((TitleHeight - size) / 2), size, size)
            b.Draw(g)
            x -= size + 2
        Next
    End Sub
End Class
