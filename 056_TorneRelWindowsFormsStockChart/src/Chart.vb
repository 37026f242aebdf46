' Keeps all the state of one chart and the computations that turn its raw price data into what is
' plotted. Symbols, Data, DataPChg and DataPChgTic are parallel by position, and DataIndex picks
' the active symbol among them. CalculateScalePChg fills the percent-change lists at the symbol's
' index, and GetFieldBySerieName chooses among the three lists by scale type before falling back
' to the indicators' series. SelectPriceStyle or ChangePriceStyleByPeriod sets CurrentPriceStyle
' first, and its Params are then read by GetPriceStyleData and written by
' AutoPriceStylePointFigure. The constructor creates panel 0, and RecyclePanel never removes that
' panel.
Imports TorneRel.Libraries.TechnicalAnalysis

''' <summary>
''' The state of one chart: its symbols and their price data, the panels, indicators and tools on
''' it, the period and price style, and the look settings. The control reads this state and pushes
''' the series to the chart component.
''' </summary>
Public Class Chart

    ''' <summary>
    ''' Numbered from 1, so an unset Period value of 0 matches no member; PeriodTypeString prints
    ''' the member name for Day through Year.
    ''' </summary>
    Public Enum Period
        Intraday = 1
        Minute = 2
        Day = 3
        Week = 4
        Month = 5
        Quarter = 6
        Year = 7
    End Enum

    ' The first values follow Technical.SymbolTypes, the rest are the chart's own.
    Public Enum SymbolTypes
        ''' <summary>
        ''' Values are implicit positions starting at 0, so inserting a member shifts the value of
        ''' every later one; SymbolUnknown, at 0, is the default of ActiveSymbolType.
        ''' </summary>
        SymbolUnknown
        SymbolSET
        SymbolTFEX
        SymbolForeignIndex
        SymbolForeignExchange
        SymbolCommodities
        SymbolSector
        SymbolIndustry
        SymbolSETV
        SymbolSETIndex
        SymbolSET50Index
        SymbolSET100Index
        SymbolMAIIndex
        SymbolTFEXV
        SymbolTFEXContinue
        SymbolAFET
        SymbolAFETContinue
        SymbolTFEXInterest
        SymbolTFEXInterestContinue
        SymbolSETHDIndex
        SymbolFormula
        SymbolIndustryMAI
        SymbolFund
        SymbolTOCOM
        SymbolSetCLMVIndex
        SymbolSetTHSIIndex
        SymbolSET50FFIndex
        SymbolSET100FFIndex
        SymbolSetWBIndex
        SymbolsSETIndex
    End Enum

    ''' <summary>
    ''' SelectPriceStyle maps each PriceStyle.PriceStyles value onto one of these; Standard covers
    ''' every style whose drawing is chosen by ChartType.
    ''' </summary>
    Public Enum ChartPriceStyleType
        Standard
        PointFigure
        Renko
        Kagi
        ThreeLineBreak
        CandleVolume
        EQVolume
        EQVolumeShadow
    End Enum

    ''' <summary>
    ''' Only set by SelectPriceStyle when the price style maps to Standard; the other price styles
    ''' leave it unchanged.
    ''' </summary>
    Public Enum ChartViewStyleType
        Candle
        Line
        Bar
        OpenClose
        HEIKINASHI
        BREAK_STRONG_TREND
    End Enum

    Public Enum ChartStateType
        Idle
        CreatingChart
        ChartTypeChanged
        AddNewPanel
    End Enum

    Public Enum ToolStateType
        Idle
        Drawing
        DrawingTradeLine
        DrawingTradeLine2
        ST_BUYLINE
        ST_SELLLINE
    End Enum

    Public Enum MouseStateType
        Idle
        Zooming
        RightMouseDown
    End Enum

    Public Enum Theme
        None
        Mono
        OutlineStyle
        ThreeDBlue
        ThreeDGreen
        WhiteSmoke
    End Enum

    Public Enum ChartDisplayModeTypes
        Normal
        BW
    End Enum

    Public Enum DateType
        ShortDate
        FullDate
    End Enum

#Region "Host settings"
    ' The period settings of the host's chart settings, in its order.
    Public Enum TypePeriod
        ''' <summary>
        ''' These are in a different order from Period and start at 0, so the two cannot be cast
        ''' into each other: DEFAULT_DAY is 0 while Period.Day is 3.
        ''' </summary>
        DEFAULT_DAY
        DEFAULT_INTRADAY
        DEFAULT_MINUTE
        DEFAULT_MONTH
        DEFAULT_QUARTER
        DEFAULT_WEEK
        DEFAULT_YEAR
    End Enum

    ' The line of the grids (XGRID_TYPE, YGRID_TYPE).
    Public Enum TypeGrid
        ''' <summary>
        ''' There is no member for 5, so an XGRID_TYPE or YGRID_TYPE of 5 matches no named line.
        ''' </summary>
        Solid = 0
        Dash = 1
        point = 2
        ThinDotSmall = 3
        DashDotRound = 4
        ThinDotRound = 6
    End Enum

    ' The custom formulas (Indicator Maker) by name.
    Public Formulas As New Dictionary(Of String, Formula)
    ' The settings of each price style as the host keeps them.
    Public PriceStyles As New List(Of PriceStyle)(From s As PriceStyle.PriceStyles In [Enum].GetValues(GetType(PriceStyle.PriceStyles)) Select New PriceStyle(s))
    ' Symbols whose indicators take the IR (investor relations) data too.
    Public IRPlusSymbol As New List(Of String)
    Public RealtimePortalTheme As Boolean
    Public StartLastVisibleRecord As Integer
    ' The look before a theme was applied, put back when the theme is turned off.
    Public Old_Background As Color
    Public Old_BGPointLine As Color
    Public Old_DatePointLine As Color
    Public Old_GridColor As Color
    Public Old_OHLCColor As Color
    Public Old_PanelTitle As Color
    Public Old_ForeColor As Color
    Public Old_XGridType As Integer
    Public Old_YGridType As Integer
    ' The pre-open (ATO) and pre-close (ATC) session times, "HH:mm:ss-HH:mm:ss" each, ";" between them.
    Public ATOTime As String = ""
    ''' <summary>
    ''' Only set when the text given to SetATO_ATC_Time has a part after ";".
    ''' </summary>
    Public ATCTime As String = ""

    ''' <summary>
    ''' Takes the text before the first ";" as the ATO time and the text after it as the ATC time;
    ''' any third part is ignored.
    ''' </summary>
    Public Sub SetATO_ATC_Time(ByVal text As String)
        ' Nothing or empty text leaves both times as they were.
        If String.IsNullOrEmpty(text) Then Exit Sub
        Dim parts() As String = text.Split(";"c)
        ATOTime = parts(0)
        ' Without a ";" only ATOTime changes, and ATCTime keeps its previous value instead of
        ' being cleared.
        If parts.Length > 1 Then ATCTime = parts(1)
    End Sub

    ''' <summary>A real-time message concerns this chart when it names one of its symbols or the series a continuous chart refers to (ReferredSymbol), or, without a symbol field, its index or sector.</summary>
    Public Function IsAcceptMessage(ByVal m As TorneRel.Libraries.BroadcastMsg.Message) As Boolean
        ' A chart with no symbols accepts no message at all.
        If m Is Nothing OrElse Symbols.Count = 0 Then Return False
        If m.GetFieldCount = 0 Then Return False
        Dim first As String = m.GetValue(0)
        ' The ReferredSymbol <> "" test keeps a message whose first field is empty from matching a
        ' chart that has no referred series.
        If Symbols.Contains(first) OrElse (ReferredSymbol <> "" AndAlso first = ReferredSymbol) Then Return True
        Select Case m.MsgType
            ' Messages of these types are accepted by every chart that has a symbol, whatever
            ' their first field holds.
            Case "IU", "MIU", "IS", "IVV", "IV", "SIV", "NH", "FRIDX", "FOREX", "COMM", "COMMOD"
                Return True
        End Select
        Return False
    End Function
#End Region

#Region "Symbols and data"
    ''' <summary>
    ''' The position of a symbol here is its index into Data, DataPChg and DataPChgTic;
    ''' GetFieldBySerieName and SelectSymbol find that index with IndexOf.
    ''' </summary>
    Public Symbols As New List(Of String)
    Public Data As New List(Of Database)
    ''' <summary>
    ''' Entries stay Nothing until CalculateScalePChg has run for that symbol index, since it pads
    ''' the list with Nothing.
    ''' </summary>
    Public DataPChg As New List(Of Database)
    Public DataPChgTic As New List(Of Database)
    ''' <summary>
    ''' Index of the active symbol in Symbols and Data; UpdateCurrentUsingData resets it to 0 when
    ''' it points past the last symbol.
    ''' </summary>
    Public DataIndex As Integer
    Public ActiveSymbol As String = ""
    Public PrevSymbol As String = ""
    Public LastSymbol As String = ""
    Public ActiveSymbolType As SymbolTypes = SymbolTypes.SymbolUnknown
    Public ActiveSymbolBroadcastIndex As Integer
    Public Title As String = ""
    Public BoardLot As Short
    Public Multiplier As Integer
    Public ConversionRatio As Double
    Public ReferredSymbol As String = ""
    Public UnderlyingSymbol As String = ""
    Public LastUnderlying As String = ""
    Public EPS_Value As String = ""
    Public StartDate As String = ""
    Public EndDate As String = ""
    Public CurrentTime As String = ""
    Public CloseTime As String = "17:00:00"
    Public ProxyString As String = ""
    ''' <summary>
    ''' Keyed by text; each SymbolTypeFormat starts at 2 decimal places.
    ''' </summary>
    Public dictSymbolTypeFormatted As New Dictionary(Of String, SymbolTypeFormat)
    Public DisplayAsBoardLot As Boolean
#End Region

#Region "Period and records"
    ''' <summary>
    ''' The key into PeriodConfigs for the record limits and the per-period price style.
    ''' </summary>
    Public PeriodType As Period = Period.Day
    Public PeriodIntervals As Integer = 1
    ''' <summary>
    ''' Taken from ChartPermission in the constructor; the limit properties fall back to 0 or
    ''' MaxRecords when it has no entry for PeriodType.
    ''' </summary>
    Public PeriodConfigs As Dictionary(Of Period, PeriodConfig)
    Public ChartPermission As ChartPermission
    Public userChangePeriod As Boolean
    Public userCompressingTimescale As Boolean
    Public AlwayDisplayDefaultRecord As Boolean = True
    Public InsertRecords As Integer
    Public StartLoadRecord As Integer
    Public StartFirstVisibleRecord As Integer
    Public FirstVisibleRecord As Integer
    Public LastVisibleRecord As Integer
    Public CurrentRecord As Integer
    Public saveReorcount As Integer
    ''' <summary>
    ''' Fallback of GetMaxLimitRecord when the period has no configuration; UpdateMaxDisplayRecord
    ''' can only raise it.
    ''' </summary>
    Public MaxRecords As Integer = 2000
    Public ScrollRecords As Integer = 10
    Public RTDPrevLimit As Integer = 1
    Public UseFixedDisplayPosition As Boolean
    Public AutoDisplayRealtimeRecord As Boolean = True
    Public AutoPointlineToLastRecord As Boolean = True
#End Region

#Region "Panels, indicators, tools"
    Public Panels As New List(Of Panel)
    Public ActivePanel As Panel
    Public ActivePanelIndex As Integer
    Public Indicators As New List(Of Indicator)
    Public ActiveIndicator As Indicator
    Public ActiveOverIndicator As Indicator
    ''' <summary>
    ''' -1 means no indicator is selected.
    ''' </summary>
    Private _SelectedIndicatorIndex As Integer = -1
    ''' <summary>The position of the selected indicator; selecting one makes it the active indicator.</summary>
    Public Property SelectedIndicatorIndex() As Integer
        Get
            Return _SelectedIndicatorIndex
        End Get
        Set(ByVal value As Integer)
            _SelectedIndicatorIndex = value
            ' An index out of range, such as -1, is stored but leaves ActiveIndicator at its
            ' previous value.
            If value >= 0 AndAlso value < Indicators.Count Then ActiveIndicator = Indicators(value)
        End Set
    End Property
    Public TechnicalWaiting As New List(Of Technical)
    Public ActiveSerie As Serie
    Public ActiveTool As Tool
    Public ActiveAnotation As AnotationText
    Public ChartState As ChartStateType = ChartStateType.Idle
    Public ToolState As ToolStateType = ToolStateType.Idle
    Public MouseState As MouseStateType = MouseStateType.Idle
    Public MouseX As Integer
    Public MouseY As Integer
    Public CurrentPanelMouseDown As Integer
    Public CurrentPanelMouseMove As Integer
    Public UserMouseDownScroll As Boolean
    Public ToolDrawingTimeout As Integer = 30
#End Region

#Region "Price style"
    Public ChartType As ChartViewStyleType = ChartViewStyleType.Candle
    Public ChartPriceStyle As ChartPriceStyleType = ChartPriceStyleType.Standard
    ''' <summary>
    ''' Field initializers run in declaration order, so the PriceStyles list declared above is
    ''' already filled here and the first style of PriceStyle.PriceStyles becomes current.
    ''' </summary>
    Public CurrentPriceStyle As PriceStyle = PriceStyles(0)
    Public AutoChangePriceStyleByPeriod As Boolean = True
    Public ScaleType As Panel.UserScaleType = Panel.UserScaleType.Linear
    ' Per symbol (one entry for each of up to MaxSymbols): the OLE colour of each price series
    ' (-1: none of its own) and its line type.
    Public OleLineColorOpen As New List(Of Integer)(Enumerable.Repeat(-1, MaxSymbols))
    Public OleLineColorHigh As New List(Of Integer)(Enumerable.Repeat(-1, MaxSymbols))
    Public OleLineColorLow As New List(Of Integer)(Enumerable.Repeat(-1, MaxSymbols))
    Public OleLineColorClose As New List(Of Integer)(Enumerable.Repeat(-1, MaxSymbols))
    Public LineTypeOpen As New List(Of Integer)(Enumerable.Repeat(0, MaxSymbols))
    Public LineTypeHigh As New List(Of Integer)(Enumerable.Repeat(0, MaxSymbols))
    Public LineTypeLow As New List(Of Integer)(Enumerable.Repeat(0, MaxSymbols))
    Public LineTypeClose As New List(Of Integer)(Enumerable.Repeat(0, MaxSymbols))
    ''' <summary>
    ''' A constant, so its use by the per-symbol list initializers above does not depend on
    ''' declaration order; each of those lists gets one entry per possible symbol at construction.
    ''' </summary>
    Public Const MaxSymbols As Integer = 20
#End Region

#Region "Look"
    Public CurrentTheme As Theme = Theme.None
    Public DisplayMode As ChartDisplayModeTypes = ChartDisplayModeTypes.Normal
    ''' <summary>
    ''' RestoreChartSettings resets the look fields it names to these initial values by matching the
    ''' field name, so renaming one of them takes it out of that reset.
    ''' </summary>
    Public BgColor As Color = Color.White
    Public ForeColor As Color = Color.Black
    Public CloseColor As Color = Color.Black
    Public UpColor As Color = Color.Green
    Public DownColor As Color = Color.Red
    Public NoChgColor As Color = Color.Black
    Public UpOutlineColor As Color = Color.Green
    Public DownOutlineColor As Color = Color.Red
    Public UpBgOutlineColor As Color = Color.Green
    Public DownBgOutlineColor As Color = Color.Red
    Public UseCandleOutline As Boolean
    Public UseGradiantColor As Boolean
    Public BgGradiantTop As Color = Color.White
    Public BgGradiantBottom As Color = Color.White
    Public ValueViewColorTop As Color = Color.White
    Public ValueViewColorBottom As Color = Color.White
    Public GridColor As Color = Color.LightGray
    Public XScaleColor As Color = Color.Black
    Public YScaleColor As Color = Color.Black
    Public PanelTitleColor As Color = Color.Black
    Public BgPointlineBox As Color = Color.White
    Public BgDateTimePointlineBox As Color = Color.White
    Public BgOHLC As Color = Color.White
    Public BorderPointlineBox As Color = Color.Black
    Public ActivePointlineBox As Color = Color.Blue
    Public BGLastTickColor As Color = Color.Black
    Public ForeLastTickColor As Color = Color.White
    Public DarvasNormalColor As Color = Color.Blue
    Public DarvasIncompleteColor As Color = Color.Gray
    Public DarvasStopColor As Color = Color.Red
    Public XGrid As Boolean = True
    Public YGrid As Boolean = True
    ''' <summary>
    ''' Holds a TypeGrid value as a plain integer.
    ''' </summary>
    Public XGRID_TYPE As Integer
    Public YGRID_TYPE As Integer
    Public FixedXGridSize As Boolean
    Public DateTypeXScale As DateType = DateType.ShortDate
    Public Crosshair As Boolean
    Public ThreeDStyle As Boolean
    Public DarvasBox As Boolean
    Public DisplayTitles As Boolean = True
    Public DisplayInfoText As Boolean = True
    Public DisplayVerticalLine As Boolean = True
    Public DisplayAsRight As Boolean
    Public IgnoreSeriesLengthErrors As Boolean = True
    Public RealTimeXLabels As Boolean = True
    Public HorizontalSeparators As Boolean = True
    Public UseLastTickUpDownColor As Boolean
    Public RightDrawingSpacePixels As Integer = 30
    Public ScalePrecisions As Integer = 2
    Public BarWidth As Integer = 5
    Public FontName As String = "Tahoma"
    Public FontNormalSize As Single = 8
    Public FontScaleBold As Boolean
    Public GetDecFontSizeValue As Integer
    Public useAutoSizeCandle As Boolean = True
    Public useAutoSnapOHLC As Boolean
    Public calculateFiboLogscale As Boolean
    Public showPLTrendline As Boolean
    Public showPLHorlizontal As Boolean
    Public showPLFibonacciPro As Boolean
    Public showPLFibonacciRet As Boolean
#End Region

    ''' <summary>
    ''' Raised by PointlineRecord only when the record number actually changes.
    ''' </summary>
    Public Event PointLineChanged()
    ''' <summary>
    ''' Raised on every read of ServerDate while it is empty; a handler is expected to set
    ''' ServerDate, otherwise "" is returned and the next read raises the event again.
    ''' </summary>
    Public Event RequestServerDate()

    Private _ServerDate As String = ""
    ''' <summary>The trading date of the server (yyyy-MM-dd); asked for through RequestServerDate while empty.</summary>
    Public Property ServerDate() As String
        Get
            If _ServerDate = "" Then RaiseEvent RequestServerDate()
            Return _ServerDate
        End Get
        Set(ByVal value As String)
            _ServerDate = value
        End Set
    End Property

    Private _PointlineRecord As Integer
    Public Property PointlineRecord() As Integer
        Get
            Return _PointlineRecord
        End Get
        Set(ByVal value As Integer)
            ' Setting the same record again raises nothing.
            If value <> _PointlineRecord Then
                _PointlineRecord = value
                RaiseEvent PointLineChanged()
            End If
        End Set
    End Property

    Public Sub New()
        ' Uses a default ChartPermission, whose PeriodConfigs become this chart's.
        Me.New(New ChartPermission)
    End Sub

    Public Sub New(ByVal permission As ChartPermission)
        ChartPermission = permission
        PeriodConfigs = permission.PeriodConfigs
        ' Every chart starts with a price panel at index 0, which is also the ActivePanel;
        ' RecyclePanel keeps it even when it holds no serie.
        Dim p As New Panel
        p.Index = 0
        Panels.Add(p)
        ActivePanel = p
    End Sub

    ''' <summary>The period as the title shows it, e.g. "Day" or "5 Min".</summary>
    Public ReadOnly Property PeriodTypeString() As String
        Get
            ' PeriodIntervals is only shown for Minute: Minute with 5 gives "5 Min", while Week
            ' with 2 still gives "Week".
            Select Case PeriodType
                Case Period.Intraday : Return "Tick"
                Case Period.Minute : Return PeriodIntervals & " Min"
                Case Else : Return PeriodType.ToString
            End Select
        End Get
    End Property

    ''' <summary>Records that the active period loads when only the default range is shown (0: all).</summary>
    Public ReadOnly Property GetLimitRecord() As Integer
        Get
            ' 0 when the active period has no configuration.
            If PeriodConfigs IsNot Nothing AndAlso PeriodConfigs.ContainsKey(PeriodType) Then Return PeriodConfigs(PeriodType).LimitLoadHistorical
            Return 0
        End Get
    End Property

    Public ReadOnly Property GetLimitCompressRecord() As Integer
        Get
            ' Same lookup as GetLimitRecord for the compressed load limit, also 0 when the period
            ' has no configuration.
            If PeriodConfigs IsNot Nothing AndAlso PeriodConfigs.ContainsKey(PeriodType) Then Return PeriodConfigs(PeriodType).LimitLoadCompressHistorical
            Return 0
        End Get
    End Property

    Public ReadOnly Property GetMaxLimitRecord() As Integer
        Get
            If PeriodConfigs IsNot Nothing AndAlso PeriodConfigs.ContainsKey(PeriodType) Then Return PeriodConfigs(PeriodType).MaxLoadHistorical
            ' Without a configuration the chart-wide MaxRecords is the limit.
            Return MaxRecords
        End Get
    End Property

    ''' <summary>Makes the price style with this name current, with the settings the chart keeps for it.</summary>
    Public Sub SelectPriceStyle(ByVal style As PriceStyle.PriceStyles)
        ' Reselecting the current style keeps its Params; otherwise the kept entry from
        ' PriceStyles is used, or a new PriceStyle that is not added to that list.
        If CurrentPriceStyle Is Nothing OrElse CurrentPriceStyle.Style <> style Then
            CurrentPriceStyle = If(PriceStyles.Find(Function(p) p.Style = style), New PriceStyle(style))
        End If
        ' The non-standard styles only set ChartPriceStyle and leave ChartType as it was; the
        ' standard ones reset ChartPriceStyle and pick the ChartType.
        Select Case style
            Case PriceStyle.PriceStyles.PointFigure : ChartPriceStyle = ChartPriceStyleType.PointFigure
            Case PriceStyle.PriceStyles.Renko : ChartPriceStyle = ChartPriceStyleType.Renko
            Case PriceStyle.PriceStyles.Kagi : ChartPriceStyle = ChartPriceStyleType.Kagi
            Case PriceStyle.PriceStyles.ThreeLineBreak : ChartPriceStyle = ChartPriceStyleType.ThreeLineBreak
            Case PriceStyle.PriceStyles.CandleVolume : ChartPriceStyle = ChartPriceStyleType.CandleVolume
            Case PriceStyle.PriceStyles.EquiVolume : ChartPriceStyle = ChartPriceStyleType.EQVolume
            Case PriceStyle.PriceStyles.EquiVolumeShadow : ChartPriceStyle = ChartPriceStyleType.EQVolumeShadow
            Case Else
                ChartPriceStyle = ChartPriceStyleType.Standard
                Select Case style
                    Case PriceStyle.PriceStyles.Line : ChartType = ChartViewStyleType.Line
                    Case PriceStyle.PriceStyles.Bar : ChartType = ChartViewStyleType.Bar
                    Case PriceStyle.PriceStyles.OpenClose : ChartType = ChartViewStyleType.OpenClose
                    Case PriceStyle.PriceStyles.HEIKINASHI : ChartType = ChartViewStyleType.HEIKINASHI
                    Case PriceStyle.PriceStyles.BreakStrongTrend : ChartType = ChartViewStyleType.BREAK_STRONG_TREND
                    ' Any other standard style, including Candle itself, draws as candles.
                    Case Else : ChartType = ChartViewStyleType.Candle
                End Select
        End Select
    End Sub

    ''' <summary>Takes the price style that the active period's configuration names.</summary>
    Public Sub ChangePriceStyleByPeriod()
        ' With no configuration for the period the current style stays.
        If PeriodConfigs IsNot Nothing AndAlso PeriodConfigs.ContainsKey(PeriodType) Then
            SelectPriceStyle(PeriodConfigs(PeriodType).PeriodPriceStyle)
        End If
    End Sub

    ''' <summary>
    ''' Box size for point and figure, Renko and Kagi from the active data: the average true
    ''' range over the last 14 bars, and 3 boxes (or lines) to reverse.
    ''' </summary>
    Public Sub AutoPriceStylePointFigure()
        ' Needs loaded data for the active symbol; otherwise the style's Params are left alone.
        If Data.Count <= DataIndex OrElse Data(DataIndex) Is Nothing Then Exit Sub
        Dim rs As Recordset = Data(DataIndex).GetRecordSet
        Dim n As Integer = CInt(Data(DataIndex).GetRecordCount)
        ' At least two records are needed because each true range uses the previous close.
        If n < 2 Then Exit Sub
        Dim sum As Double = 0, count As Integer = 0
        ' Takes up to the last 14 bars, each with its previous close: with 100 records i runs from
        ' 86 to 99 (14 bars), with 5 records from 1 to 4 (4 bars); since n is at least 2, count is
        ' never 0.
        For i As Integer = Math.Max(1, n - 14) To n - 1
            Dim h As Double = rs.GetValue("High", i), l As Double = rs.GetValue("Low", i), pc As Double = rs.GetValue("Close", i - 1)
            ' True range of one bar: high 12, low 10, previous close 9 gives max(12,9) - min(10,9)
            ' = 3.
            sum += Math.Max(h, pc) - Math.Min(l, pc)
            count += 1
        Next
        Dim box As Double = Math.Round(sum / count, 2)
        ' An average below 0.005 rounds to 0, so the box is raised to 0.01.
        If box <= 0 Then box = 0.01
        ' Writes to whatever style is current, so the style has to be selected first, and its
        ' Params need room for two values.
        CurrentPriceStyle.Params(0) = box
        CurrentPriceStyle.Params(1) = 3
    End Sub

    ''' <summary>
    ''' Builds the percent-change copy of a symbol's data so symbols of any price compare on one
    ''' scale. byPChg: each price against the first close; byTic: each price against the previous
    ''' close. Dates and the other fields are kept.
    ''' </summary>
    Public Sub CalculateScalePChg(ByVal symbolIndex As Integer, ByVal byPChg As Boolean, ByVal byTic As Boolean)
        ' An index past the loaded symbols, or a symbol without data, leaves both percent-change
        ' lists unchanged.
        If symbolIndex >= Data.Count OrElse Data(symbolIndex) Is Nothing Then Exit Sub
        Dim rs As Recordset = Data(symbolIndex).GetRecordSet
        Dim n As Integer = CInt(Data(symbolIndex).GetRecordCount)
        Dim text As New System.Text.StringBuilder
        Dim baseClose As Double = 0
        For i As Integer = 0 To n - 1
            ' Field 4 is the close, with fields 1 to 4 being open, high, low and close as
            ' GetPriceStyleData reads them.
            Dim close As Double = ToDouble(rs.Fields(4).Items(i))
            ' Worked closes 50, 55, 60.5: against the first close they give 0, 10 and 21; against
            ' the previous close 0, 10 and 10.
            If byTic Then
                baseClose = If(i = 0, close, ToDouble(rs.Fields(4).Items(i - 1)))
            ElseIf baseClose = 0 Then
                baseClose = close
            End If
            ' Records are joined with "|" and fields with ",", the same layout GetPriceStyleData
            ' builds for OpenDatabase.
            If i > 0 Then text.Append("|")
            For f As Integer = 0 To rs.Fields.Count - 1
                ' A field with fewer items than the record count ends that record early, so the
                ' later fields of that record are left out.
                If rs.Fields(f).Items.Count <= i Then Exit For
                If f > 0 Then text.Append(",")
                Dim item As String = rs.Fields(f).Items(i)
                ' Only open, high, low and close become percentages; the date and the remaining
                ' fields are copied as text.
                If f >= 1 AndAlso f <= 4 Then
                    Dim v As Double = ToDouble(item)
                    ' A missing price or a zero base gives Technical.NULL_VALUE instead of a
                    ' division by zero; other results are rounded to 4 places.
                    text.Append(If(baseClose = 0 OrElse v = Technical.NULL_VALUE, CStr(Technical.NULL_VALUE), CStr(Math.Round((v - baseClose) / baseClose * 100, 4))))
                Else
                    text.Append(item)
                End If
            Next
        Next
        Dim db As New Database
        ' With no records the Database is returned unopened.
        If n > 0 Then db.OpenDatabase(text.ToString, ",")
        Dim target As List(Of Database) = If(byTic, DataPChgTic, DataPChg)
        ' Pads with Nothing so the new copy lands at the same index as its symbol, replacing any
        ' earlier copy there.
        While target.Count <= symbolIndex
            target.Add(Nothing)
        End While
        target(symbolIndex) = db
    End Sub

    ''' <summary>
    ''' The bars of the current price style built from a symbol's records, as date, open, high,
    ''' low, close, volume and value lines ("|" between records): Heikin-Ashi smooths each bar with the
    ''' previous one; Renko and point and figure add a box for each box-size move (a reversal needs
    ''' Params(1) boxes); Kagi adds a line when the close reverses by the box size; three-line break
    ''' adds a line when the close passes the last line (or reverses past the last Params(0) lines).
    ''' The standard styles keep the records as they are.
    ''' </summary>
    Public Function GetPriceStyleData(ByVal source As Database) As Database
        Dim rs As Recordset = source.GetRecordSet
        Dim n As Integer = CInt(source.GetRecordCount)
        Dim bars As New List(Of String)
        Dim style As PriceStyle.PriceStyles = CurrentPriceStyle.Style
        ' The 0.0001 floor keeps the box loops below finite: with a box of 0, lastTop + box never
        ' moves and the loop would not end.
        Dim box As Double = Math.Max(CurrentPriceStyle.Params(0), 0.0001)
        ' Point and figure reversal count from Params(1) when it exists, never below 1.
        Dim reversal As Integer = CInt(Math.Max(1, If(CurrentPriceStyle.Params.Length > 1, CurrentPriceStyle.Params(1), 1)))
        Dim haOpen As Double = 0, haClose As Double = 0
        ' State carried from record to record; direction is 0 until the first move, 1 after an up
        ' move and -1 after a down move.
        Dim lastTop As Double = 0, lastBottom As Double = 0, direction As Integer = 0
        Dim lines As New List(Of Double())
        ' Each record is expected to have seven fields: date, open, high, low, close, volume and
        ' value.
        For i As Integer = 0 To n - 1
            Dim d As String = rs.Fields(0).Items(i)
            Dim o As Double = ToDouble(rs.Fields(1).Items(i)), h As Double = ToDouble(rs.Fields(2).Items(i))
            Dim l As Double = ToDouble(rs.Fields(3).Items(i)), c As Double = ToDouble(rs.Fields(4).Items(i))
            Dim v As Double = ToDouble(rs.Fields(5).Items(i)), val As Double = ToDouble(rs.Fields(6).Items(i))
            Select Case style
                Case PriceStyle.PriceStyles.HEIKINASHI
                    ' Worked first bar open 10, high 14, low 9, close 13: close (10+14+9+13)/4 =
                    ' 11.5, open (10+13)/2 = 11.5, high max(14, 11.5) = 14; later opens are the
                    ' midpoint of the previous smoothed bar.
                    Dim nc As Double = (o + h + l + c) / 4
                    Dim no As Double = If(i = 0, (o + c) / 2, (haOpen + haClose) / 2)
                    haOpen = no : haClose = nc
                    bars.Add(Bar(d, no, Math.Max(h, Math.Max(no, nc)), Math.Min(l, Math.Min(no, nc)), nc, v, val))
                Case PriceStyle.PriceStyles.Renko, PriceStyle.PriceStyles.PointFigure
                    If i = 0 Then
                        ' The first close only seeds the box edges, so no bar is made for it.
                        lastTop = c : lastBottom = c
                        Continue For
                    End If
                    ' Renko reverses after one box, point and figure only after `reversal` boxes.
                    Dim need As Integer = If(style = PriceStyle.PriceStyles.PointFigure, reversal, 1)
                    ' Up boxes
                    While c >= lastTop + box AndAlso (direction >= 0 OrElse c >= lastTop + box * need)
                        ' Every box from one record carries that record's full volume and value.
                        bars.Add(Bar(d, lastTop, lastTop + box, lastTop, lastTop + box, v, val))
                        lastBottom = lastTop : lastTop += box : direction = 1
                    End While
                    ' Down boxes
                    While c <= lastBottom - box AndAlso (direction <= 0 OrElse c <= lastBottom - box * need)
                        ' Mirror of the up loop: each down box runs from lastBottom to one box
                        ' lower and moves both edges down.
                        bars.Add(Bar(d, lastBottom, lastBottom, lastBottom - box, lastBottom - box, v, val))
                        lastTop = lastBottom : lastBottom -= box : direction = -1
                    End While
                Case PriceStyle.PriceStyles.Kagi
                    If i = 0 Then
                        lastTop = c : lastBottom = c
                        ' The first close starts a flat line.
                        bars.Add(Bar(d, c, c, c, c, v, val))
                        Continue For
                    End If
                    ' The close of the last line is read back from its text, field 4.
                    Dim last As Double = ToDouble(bars(bars.Count - 1).Split(","c)(4))
                    ' A close moving further in the current direction extends the last line,
                    ' keeping its date and open and adding the volume and value; at direction 0
                    ' either way counts and sets the direction.
                    If (direction >= 0 AndAlso c > last) OrElse (direction <= 0 AndAlso c < last) Then
                        Dim prev As String() = bars(bars.Count - 1).Split(","c)
                        If direction = 0 Then direction = If(c > last, 1, -1)
                        bars(bars.Count - 1) = Bar(prev(0), ToDouble(prev(1)), Math.Max(ToDouble(prev(1)), c), Math.Min(ToDouble(prev(1)), c), c, ToDouble(prev(5)) + v, ToDouble(prev(6)) + val)
                    ElseIf Math.Abs(c - last) >= box Then
                        bars.Add(Bar(d, last, Math.Max(last, c), Math.Min(last, c), c, v, val))
                        direction = If(c > last, 1, -1)
                    End If
                Case PriceStyle.PriceStyles.ThreeLineBreak
                    ' Number of earlier lines a reversal has to break, from Params(0), at least 1.
                    Dim count As Integer = CInt(Math.Max(1, CurrentPriceStyle.Params(0)))
                    If lines.Count = 0 Then
                        ' The first record becomes the first line, from its own open to its close.
                        lines.Add(New Double() {o, c})
                        bars.Add(Bar(d, o, Math.Max(o, c), Math.Min(o, c), c, v, val))
                        Continue For
                    End If
                    Dim lastLine As Double() = lines(lines.Count - 1)
                    ' A line counts as up when its close is not below its open, so a flat line is
                    ' up.
                    Dim up As Boolean = lastLine(1) >= lastLine(0)
                    Dim hi As Double = Double.MinValue, lo As Double = Double.MaxValue
                    ' hi and lo span the last `count` lines, or all of them when there are fewer.
                    For k As Integer = Math.Max(0, lines.Count - count) To lines.Count - 1
                        hi = Math.Max(hi, Math.Max(lines(k)(0), lines(k)(1)))
                        lo = Math.Min(lo, Math.Min(lines(k)(0), lines(k)(1)))
                    Next
                    Dim top As Double = Math.Max(lastLine(0), lastLine(1)), bottom As Double = Math.Min(lastLine(0), lastLine(1))
                    Dim newOpen As Double = Double.NaN
                    If (up AndAlso c > top) OrElse (Not up AndAlso c > hi) Then newOpen = top
                    If (Not up AndAlso c < bottom) OrElse (up AndAlso c < lo) Then newOpen = bottom
                    ' A record that breaks nothing adds no line, and its volume and value go into
                    ' no line.
                    If Not Double.IsNaN(newOpen) Then
                        lines.Add(New Double() {newOpen, c})
                        bars.Add(Bar(d, newOpen, Math.Max(newOpen, c), Math.Min(newOpen, c), c, v, val))
                    End If
                Case Else
                    ' The standard styles keep one bar per record.
                    bars.Add(Bar(d, o, h, l, c, v, val))
            End Select
        Next
        Dim db As New Database
        ' No bars gives an unopened, empty Database.
        If bars.Count > 0 Then db.OpenDatabase(String.Join("|", bars), ",")
        Return db
    End Function

    Private Shared Function Bar(ByVal d As String, ByVal o As Double, ByVal h As Double, ByVal l As Double, ByVal c As Double, ByVal v As Double, ByVal val As Double) As String
        ' Prices are rounded to 4 places; volume and value are written unrounded.
        Return String.Join(",", d, CStr(Math.Round(o, 4)), CStr(Math.Round(h, 4)), CStr(Math.Round(l, 4)), CStr(Math.Round(c, 4)), CStr(v), CStr(val))
    End Function

    Private Shared Function ToDouble(ByVal s As String) As Double
        Dim v As Double
        ' Nothing or unparsable text becomes Technical.NULL_VALUE, which CalculateScalePChg then
        ' treats as a missing price.
        If s Is Nothing OrElse Not Double.TryParse(s, v) Then Return Technical.NULL_VALUE
        Return v
    End Function

    ''' <summary>The data of the scale type: the plain prices or one of the percent-change copies.</summary>
    Public Function GetFieldBySerieName(ByVal serieName As String, ByVal scale As Panel.UserScaleType) As Field
        ' Any other scale type uses the plain price data.
        Dim source As List(Of Database) = Data
        If scale = Panel.UserScaleType.PChange Then source = DataPChg
        If scale = Panel.UserScaleType.PChangeByTic Then source = DataPChgTic
        Dim parts() As String = serieName.Split("."c)
        ' "ABC.High" takes the index of ABC in Symbols and field High; a bare name such as "Close"
        ' uses the active symbol; a prefix not in Symbols gives -1.
        Dim index As Integer = If(parts.Length > 1, Symbols.IndexOf(parts(0)), DataIndex)
        ' When no symbol data matches, the name has to equal an indicator serie's full name;
        ' Nothing when none does.
        If index < 0 OrElse index >= source.Count OrElse source(index) Is Nothing Then
            ' An indicator's serie: its field.
            For Each ind As Indicator In Indicators
                For Each s As Serie In ind.Series
                    If s.Name = serieName Then Return s.Data
                Next
            Next
            Return Nothing
        End If
        ' Only the last part after a dot is used as the field name.
        Return source(index).GetRecordSet.GetField(parts(parts.Length - 1))
    End Function

    ''' <summary>Marks DataIndex and ActiveSymbol to the symbol the serie belongs to.</summary>
    Public Sub UpdateCurrentUsingData()
        ' Only keeps DataIndex in range and syncs ActiveSymbol to it; with no symbols ActiveSymbol
        ' keeps its value.
        If DataIndex >= Symbols.Count Then DataIndex = 0
        If Symbols.Count > 0 Then ActiveSymbol = Symbols(DataIndex)
    End Sub

    Public Sub UpdateMaxDisplayRecord()
        ' Only the first symbol's record count is considered, and MaxRecords never goes down here.
        If Data.Count > 0 AndAlso Data(0) IsNot Nothing Then MaxRecords = Math.Max(MaxRecords, CInt(Data(0).GetRecordCount))
    End Sub

    Public Function GetIndicatorBySymbol(ByVal symbol As String) As Indicator
        For Each ind As Indicator In Indicators
            ' The first indicator in list order whose property names the symbol is returned.
            If ind.ObjProperty IsNot Nothing AndAlso CType(ind.ObjProperty, Technical).IndicatorSymbol = symbol Then Return ind
        Next
        Return Nothing
    End Function

    Public Function GetIndicatorByTechnical(ByVal objProp As Technical) As Indicator
        For Each ind As Indicator In Indicators
            ' Matches by reference, not by equal settings.
            If ind.ObjProperty Is objProp Then Return ind
        Next
        Return Nothing
    End Function

    ''' <summary>The indicator that owns the serie of this name.</summary>
    Public Function GetSourceIndicatorBySerieName(ByVal serieName As String) As Indicator
        ' The first indicator in list order that owns a serie of exactly this name wins.
        For Each ind As Indicator In Indicators
            For Each s As Serie In ind.Series
                If s.Name = serieName Then Return ind
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>The last serie added to the chart (the close of the active symbol when there is no indicator).</summary>
    Public ReadOnly Property GetLastestSerie() As Serie
        Get
            ' Searches from the newest indicator back, skipping indicators without series.
            For i As Integer = Indicators.Count - 1 To 0 Step -1
                If Indicators(i).Series.Count > 0 Then Return Indicators(i).Series(Indicators(i).Series.Count - 1)
            Next
            ' Without any indicator serie a new Serie is built for the active symbol's close; it
            ' is not added to any indicator.
            Dim s As New Serie
            s.Name = ActiveSymbol & ".Close"
            s.DisplayName = s.Name
            Return s
        End Get
    End Property

    ''' <summary>The next free number for indicator serie names.</summary>
    Public Function GetNewSerieIndex() As Integer
        ' The total serie count over all indicators, e.g. indicators with 2 and 3 series give 5.
        Dim count As Integer = 0
        For Each ind As Indicator In Indicators
            count += ind.Series.Count
        Next
        Return count
    End Function

    Public Function GetPanelIndex(ByVal p As Panel) As Integer
        ' -1 when the panel is not on this chart.
        Return Panels.IndexOf(p)
    End Function

    ''' <summary>Drops the panels above the price panel that hold no serie and renumbers the rest.</summary>
    Public Sub RecyclePanel()
        ' Runs backwards so RemoveAt does not shift panels not yet checked, and stops at 1 so the
        ' price panel stays.
        For i As Integer = Panels.Count - 1 To 1 Step -1
            Dim used As Boolean = False
            For Each ind As Indicator In Indicators
                For Each s As Serie In ind.Series
                    ' A panel counts as used only when a serie holds this very panel object.
                    If s.Panel Is Panels(i) Then used = True
                Next
            Next
            If Not used Then Panels.RemoveAt(i)
        Next
        ' Renumbers so each panel's Index equals its position after removals.
        For i As Integer = 0 To Panels.Count - 1
            Panels(i).Index = i
        Next
        ' Only the index is reset; ActivePanel itself is not changed here.
        If ActivePanelIndex >= Panels.Count Then ActivePanelIndex = 0
    End Sub

    Public Sub SelectSerie(ByVal serieName As String)
        ActiveIndicator = GetSourceIndicatorBySerieName(serieName)
        ActiveSerie = Nothing
        ' When an indicator owns the serie, both the serie and the selected index follow it;
        ' setting SelectedIndicatorIndex also reassigns ActiveIndicator.
        If ActiveIndicator IsNot Nothing Then
            For Each s As Serie In ActiveIndicator.Series
                If s.Name = serieName Then ActiveSerie = s
            Next
            SelectedIndicatorIndex = Indicators.IndexOf(ActiveIndicator)
        Else
            ' A serie owned by no indicator, such as "ABC.Close", gets a new Serie with that name,
            ' while ActiveIndicator becomes Nothing and SelectedIndicatorIndex keeps its old
            ' value.
            ActiveSerie = New Serie With {.Name = serieName, .DisplayName = serieName}
        End If
    End Sub

    Public Sub SelectSymbol(ByVal symbol As String)
        Dim i As Integer = Symbols.IndexOf(symbol)
        ' An unknown symbol changes nothing.
        If i >= 0 Then
            DataIndex = i
            ActiveSymbol = symbol
        End If
    End Sub

    Public Sub OverSerie(ByVal serieName As String)
        ' Nothing when no indicator owns the serie.
        ActiveOverIndicator = GetSourceIndicatorBySerieName(serieName)
    End Sub

    ''' <summary>Up, down or no-change colour of a change.</summary>
    Public Function GetColorChgColor(ByVal change As Double) As Color
        ' Zero, and NaN since both comparisons are false for it, get NoChgColor.
        If change > 0 Then Return UpColor
        If change < 0 Then Return DownColor
        Return NoChgColor
    End Function

    ''' <summary>Back to the default look and period settings.</summary>
    Public Sub RestoreChartSettings()
        ' A new Chart with the same permission supplies the initial values to copy from.
        Dim fresh As New Chart(ChartPermission)
        ' Read-only and constant fields are skipped, and only the names listed below are copied;
        ' every other field keeps its current value.
        For Each f As Reflection.FieldInfo In GetType(Chart).GetFields()
            If f.IsInitOnly OrElse f.IsLiteral Then Continue For
            Select Case f.Name
                Case "BgColor", "ForeColor", "CloseColor", "UpColor", "DownColor", "NoChgColor", "UpOutlineColor", "DownOutlineColor",
                     "UpBgOutlineColor", "DownBgOutlineColor", "UseCandleOutline", "UseGradiantColor", "BgGradiantTop", "BgGradiantBottom",
                     "GridColor", "XGrid", "YGrid", "Crosshair", "ThreeDStyle", "DarvasBox", "CurrentTheme", "FontName", "FontNormalSize",
                     "AutoChangePriceStyleByPeriod", "AlwayDisplayDefaultRecord"
                    f.SetValue(Me, f.GetValue(fresh))
            End Select
        Next
    End Sub
End Class

''' <summary>Decimal places shown for a symbol type.</summary>
Public Class SymbolTypeFormat
    ''' <summary>
    ''' Two decimal places unless set otherwise.
    ''' </summary>
    Public DecimalPlace As Integer = 2
    Public FixPriceStyle As Integer
End Class
