' Lets the host window configure and drive the chart. Connection settings are only stored in
' fields, and the look properties read and write whichever chart is in ActiveChart. A template is
' rebuilt by calling, in order: NewChart, CreatePanel, CreateLineStudy or CreateAnotationText,
' CreateTechnicalProperty, CreateTechnicalSerie (matched by queue position), and finally Start.
' PanelList, ToolList, AnotationTextList, IndicatorList and GetSerieList turn the loaded chart
' back into delimited strings for the host to store. Commands flip flags and pass them on to the
' AxStockChartX1 control through SetControlProp, so the chart model and the control stay in step.
Imports TorneRel.Libraries.TechnicalAnalysis

''' <summary>
''' The members that the host window (the Graph window and its settings dialog) sets and calls:
''' connection settings, the look of the chart, templates and profiles, and the menu commands.
''' </summary>
Partial Public Class StockChart

#Region "Host settings"
    Public ListOfSymbolDRx As New List(Of String)
    Public ListOfSymbolTfexFutures As New List(Of String)
    Public ListOfSymbolFund As New List(Of String)
    Public MaxTimestampDRx As String = ""
    ''' <summary>
    ''' No dictionary is created here, so this stays Nothing until the host assigns one; its entries
    ''' are kept sorted by their string key.
    ''' </summary>
    Public DictTradeScripts As SortedDictionary(Of String, TradeScriptItem)
    Public IsSupportSET100FF As Boolean
    Public IsSupportSET50FF As Boolean
    Public IsSupportSETTHSIChangeName As Boolean
    Public SET100FFUseName As String = ""
    Public SET50FFUseName As String = ""
    Public SETTHSIUseName As String = ""
    Public PointLineLinked As Boolean
    Public VolumeColor As Color = Color.SteelBlue
    Public ChartBuyColor As Color = Color.Green
    Public ChartSellColor As Color = Color.Red
    ' Web-service settings handed on to the services the chart creates.
    Private m_HttpVersion As Version
    Private m_KeepAlive As Boolean
    Private m_SoapVersion As Web.Services.Protocols.SoapProtocolVersion
    Private m_TimeOut As Integer

    ''' <summary>
    ''' Writes WSProxy, which is declared elsewhere in the class, not an m_ field of this region;
    ''' there is no getter, so the host cannot read the proxy back.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            WSProxy = value
        End Set
    End Property

    ''' <summary>
    ''' Write-only like the other connection setters: the value is kept only in its private field.
    ''' </summary>
    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            m_HttpVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            m_KeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As Web.Services.Protocols.SoapProtocolVersion)
            m_SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            m_TimeOut = value
        End Set
    End Property

    ''' <summary>The command list ("name;mapping|...") that the command box understands.</summary>
    Public Property CommandString() As String
        Get
            Return globalCommandList
        End Get
        Set(ByVal value As String)
            ' The raw text is kept so the getter returns exactly what was set, not a re-export of
            ' CommandList.
            globalCommandList = value
            ' A fresh SysCommand replaces the old one rather than merging with it, so commands
            ' from an earlier string are dropped.
            CommandList = New SysCommand
            CommandList.Import(value)
            CommandList.Imported = True
        End Set
    End Property

    ''' <summary>
    ''' Kept as text, not a number; no parsing happens here.
    ''' </summary>
    Public Property LimitAddIndicatorNumber() As String
        Get
            Return strLimitAddIndicatorNumber
        End Get
        Set(ByVal value As String)
            strLimitAddIndicatorNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to ChartPermission, the same object NewChart passes to each new Chart, so the limit
    ''' holds for charts created after it is set too.
    ''' </summary>
    Public Property MaxCompareSymbol() As Integer
        Get
            Return ChartPermission.LimitCompareSymbol
        End Get
        Set(ByVal value As Integer)
            ChartPermission.LimitCompareSymbol = value
        End Set
    End Property

    Public Property CreateDefaultValueForFunds() As Boolean
        Get
            Return bCreateValueDefaultForFunds
        End Get
        Set(ByVal value As Boolean)
            bCreateValueDefaultForFunds = value
        End Set
    End Property

    Public Property CreateVolumeDefault() As Boolean
        Get
            Return bCreateVolumeDefault
        End Get
        Set(ByVal value As Boolean)
            bCreateVolumeDefault = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the live symbol box itself, so items the host adds appear in the completion list the
    ''' next time RefreshCommandAutoCompleteCustomSource runs.
    ''' </summary>
    Public ReadOnly Property ComboBox() As ComboBox
        Get
            Return cmbSymbol
        End Get
    End Property

    ''' <summary>
    ''' Unlike the look properties, the visible range is read from and written to the control, not
    ''' to ActiveChart.
    ''' </summary>
    Public Property FirstVisibleRecord() As Integer
        Get
            Return AxStockChartX1.FirstVisibleRecord
        End Get
        Set(ByVal value As Integer)
            AxStockChartX1.FirstVisibleRecord = value
        End Set
    End Property

    Public Property LastVisibleRecord() As Integer
        Get
            Return AxStockChartX1.LastVisibleRecord
        End Get
        Set(ByVal value As Integer)
            AxStockChartX1.LastVisibleRecord = value
        End Set
    End Property
#End Region

#Region "Look"
    ''' <summary>
    ''' Each look property reads and writes ActiveChart only, so it must be set (NewChart does this)
    ''' before any of them is used; other charts in Charts are left unchanged.
    ''' </summary>
    Public Property ChartBgColor() As Color
        Get
            Return ActiveChart.BgColor
        End Get
        Set(ByVal value As Color)
            ActiveChart.BgColor = value
        End Set
    End Property

    Public Property ChartForeColor() As Color
        Get
            Return ActiveChart.ForeColor
        End Get
        Set(ByVal value As Color)
            ActiveChart.ForeColor = value
            ' The close line of the Line and Bar styles is drawn in the fore colour, so it shows on the background.
            ActiveChart.CloseColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return ActiveChart.GridColor
        End Get
        Set(ByVal value As Color)
            ActiveChart.GridColor = value
        End Set
    End Property

    Public Property UpColor() As Color
        Get
            Return ActiveChart.UpColor
        End Get
        Set(ByVal value As Color)
            ActiveChart.UpColor = value
        End Set
    End Property

    Public Property DownColor() As Color
        Get
            Return ActiveChart.DownColor
        End Get
        Set(ByVal value As Color)
            ActiveChart.DownColor = value
        End Set
    End Property

    Public Property NoChgColor() As Color
        Get
            Return ActiveChart.NoChgColor
        End Get
        Set(ByVal value As Color)
            ActiveChart.NoChgColor = value
        End Set
    End Property

    Public Property UpOutlineColor() As Color
        Get
            Return ActiveChart.UpOutlineColor
        End Get
        Set(ByVal value As Color)
            ActiveChart.UpOutlineColor = value
        End Set
    End Property

    Public Property DownOutlineColor() As Color
        Get
            Return ActiveChart.DownOutlineColor
        End Get
        Set(ByVal value As Color)
            ActiveChart.DownOutlineColor = value
        End Set
    End Property

    Public Property UpBgOutlineColor() As Color
        Get
            Return ActiveChart.UpBgOutlineColor
        End Get
        Set(ByVal value As Color)
            ActiveChart.UpBgOutlineColor = value
        End Set
    End Property

    Public Property DownBgOutlineColor() As Color
        Get
            Return ActiveChart.DownBgOutlineColor
        End Get
        Set(ByVal value As Color)
            ActiveChart.DownBgOutlineColor = value
        End Set
    End Property

    Public Property ChartGradiantTop() As Color
        Get
            Return ActiveChart.BgGradiantTop
        End Get
        Set(ByVal value As Color)
            ActiveChart.BgGradiantTop = value
        End Set
    End Property

    Public Property ChartGradiantBottom() As Color
        Get
            Return ActiveChart.BgGradiantBottom
        End Get
        Set(ByVal value As Color)
            ActiveChart.BgGradiantBottom = value
        End Set
    End Property

    Public Property UseCandleOutline() As Boolean
        Get
            Return ActiveChart.UseCandleOutline
        End Get
        Set(ByVal value As Boolean)
            ActiveChart.UseCandleOutline = value
        End Set
    End Property

    Public Property UseGradiantColor() As Boolean
        Get
            Return ActiveChart.UseGradiantColor
        End Get
        Set(ByVal value As Boolean)
            ActiveChart.UseGradiantColor = value
        End Set
    End Property

    Public Property XGrid() As Boolean
        Get
            Return ActiveChart.XGrid
        End Get
        Set(ByVal value As Boolean)
            ActiveChart.XGrid = value
        End Set
    End Property

    Public Property YGrid() As Boolean
        Get
            Return ActiveChart.YGrid
        End Get
        Set(ByVal value As Boolean)
            ActiveChart.YGrid = value
        End Set
    End Property

    Public Property ThreeDStyle() As Boolean
        Get
            Return ActiveChart.ThreeDStyle
        End Get
        Set(ByVal value As Boolean)
            ActiveChart.ThreeDStyle = value
        End Set
    End Property

    Public Property BarWidth() As Integer
        Get
            Return ActiveChart.BarWidth
        End Get
        Set(ByVal value As Integer)
            ActiveChart.BarWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the flag on both the chart model and the control so they agree on whether the vertical
    ''' line is shown.
    ''' </summary>
    Public Property DisplayVerticalLine() As Boolean
        Get
            Return ActiveChart.DisplayVerticalLine
        End Get
        Set(ByVal value As Boolean)
            ActiveChart.DisplayVerticalLine = value
            AxStockChartX1.DisplayVerticalLine = value
        End Set
    End Property

    ''' <summary>
    ''' Zero or negative sizes are ignored: setting 0 leaves the current font size unchanged.
    ''' </summary>
    Public Property FontSizeValue() As Single
        Get
            Return ActiveChart.FontNormalSize
        End Get
        Set(ByVal value As Single)
            If value > 0 Then ActiveChart.FontNormalSize = value
        End Set
    End Property

    Public Property DecFontSizeValue() As Integer
        Get
            Return ActiveChart.GetDecFontSizeValue
        End Get
        Set(ByVal value As Integer)
            ActiveChart.GetDecFontSizeValue = value
        End Set
    End Property

    ''' <summary>The settings of a price style that the chart keeps; the chart takes them when it selects that style.</summary>
    Public ReadOnly Property ConfigPriceStyles(ByVal style As PriceStyle.PriceStyles) As PriceStyle
        Get
            ' Reading has a side effect: the first call for a style that is not in the list adds a
            ' new PriceStyle for it, and later calls return that same object, so changes made to
            ' it persist.
            Dim p As PriceStyle = ActiveChart.PriceStyles.Find(Function(x) x.Style = style)
            If p Is Nothing Then
                p = New PriceStyle(style)
                ActiveChart.PriceStyles.Add(p)
            End If
            Return p
        End Get
    End Property

    ''' <summary>
    ''' Visibility is set on the hosting control and also sent to the chart through SetControlProp,
    ''' so both sides agree.
    ''' </summary>
    Public Sub SetOCXVisibled(ByVal visible As Boolean)
        AxStockChartX1.Visible = visible
        AxStockChartX1.SetControlProp("VISIBLED", visible, 0, 0, "")
    End Sub
#End Region

#Region "Templates and profiles"
    ''' <summary>An empty chart for a symbol, before a template's panels, tools and indicators are added.</summary>
    Public Sub NewChart(ByVal symbol As String)
        ' Replaces ActiveChart with a new chart built from the shared ChartPermission. Charts ends
        ' up holding only this one chart at index 0, and the control's series and drawings are
        ' cleared so nothing from the previous chart remains.
        ActiveChart = New Chart(ChartPermission)
        If Charts Is Nothing Then Charts = New List(Of Chart)
        Charts.Clear()
        Charts.Add(ActiveChart)
        ChartActiveIndex = 0
        AxStockChartX1.RemoveAllSeries()
        AxStockChartX1.ClearDrawings()
    End Sub

    ''' <summary>Back to the price panel alone.</summary>
    Public Sub ResetPanel()
        ' Removes panels from the end until only the price panel remains. Panels must already hold
        ' that panel, because Panels(0) is read after the loop.
        While ActiveChart.Panels.Count > 1
            ActiveChart.Panels.RemoveAt(ActiveChart.Panels.Count - 1)
        End While
        ActiveChart.ActivePanelIndex = 0
        ActiveChart.ActivePanel = ActiveChart.Panels(0)
    End Sub

    ''' <summary>A panel as a template keeps it; the price panel (index 0) is updated in place.</summary>
    Public Sub CreatePanel(ByVal index As Integer, ByVal y1 As Double, ByVal y2 As Double, ByVal max As Double, ByVal min As Double, ByVal inc As Double, ByVal autoScale As Boolean, ByVal scaleType As Integer, ByVal majorUnit As Double, ByVal displayTitle As Boolean, ByVal supportFix As Boolean)
        Dim p As Panel
        ' An existing position is updated in place. Any other index is appended at the end, so
        ' list position and Index only match when panels arrive in increasing order: with one
        ' panel, index 3 is appended at position 1 but keeps Index 3.
        If index < ActiveChart.Panels.Count Then
            p = ActiveChart.Panels(index)
        Else
            p = New Panel
            ActiveChart.Panels.Add(p)
        End If
        p.Index = index : p.PanelY1 = y1 : p.PanelY2 = y2 : p.PanelMax = max : p.PanelMin = min : p.Inc = inc
        ' scaleType is the integer value of Panel.UserScaleType, as PanelList writes it.
        p.AutoScale = autoScale : p.ScaleType = CType(scaleType, Panel.UserScaleType) : p.MajorUnit = majorUnit
        p.DisplayPanelTitle = displayTitle : p.SupportFixIndicators = supportFix
    End Sub

    ''' <summary>A drawing tool of a template, put on its panel; it is drawn when the chart loads.</summary>
    Public Sub CreateLineStudy(ByVal panelIndex As Integer, ByVal name As String, ByVal toolType As Integer, ByVal startRecord As Double, ByVal startValue As Double,
                               ByVal endRecord As Double, ByVal endValue As Double, ByVal lineColor As Color, ByVal lineStyle As Integer, ByVal lineWeight As Integer,
                               ByVal snapType As Integer, ByVal extLeft As Boolean, ByVal extRight As Boolean, ByVal methodType As Integer, ByVal params As Object,
                               ByVal linked As Boolean, ByVal displayValue As Object, ByVal revert As Boolean, ParamArray more() As Object)
        ' A tool for a panel that does not exist yet is dropped without error, so the template's
        ' panels must be created first.
        If panelIndex >= ActiveChart.Panels.Count Then Exit Sub
        Dim t As New Tool
        t.ToolName = name : t.ToolType = CType(toolType, LineStudy)
        t.StartRecord = startRecord : t.StartValue = startValue : t.EndRecord = endRecord : t.EndValue = endValue
        t.LineColor = lineColor : t.LineStyle = CType(lineStyle, Tool.ToolLineStyle) : t.LineWeight = lineWeight
        t.SnapType = snapType : t.ExtLeft = extLeft : t.ExtRight = extRight : t.MethodType = methodType
        t.Linked = linked : t.Revert = revert : t.PanelIndex = panelIndex
        If params IsNot Nothing Then
            ' Splits on "#" or ";" and drops empty parts, so "1#2;;3" gives 1, 2 and 3. CDbl
            ' parses with the current culture and throws on text that is not a number.
            For Each v As String In CStr(params).Split(New Char() {"#"c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                t.Params.Add(CDbl(v))
            Next
        End If
        ActiveChart.Panels(panelIndex).Tools.Add(t)
    End Sub

    ''' <summary>A text note of a template, put on its panel.</summary>
    Public Sub CreateAnotationText(ByVal panelIndex As Integer, ByVal key As String, ByVal x As Single, ByVal y As Single, ByVal caption As String, ByVal font As Font,
                                   ByVal foreColor As Color, ByVal border As Boolean, ByVal startRecord As Double, ByVal startValue As Double,
                                   ByVal startDateCarlendar As String, ByVal recordCountFormSimple As Integer)
        ' As with tools, a note for a panel that does not exist yet is dropped.
        If panelIndex >= ActiveChart.Panels.Count Then Exit Sub
        Dim a As New AnotationText
        a.Key = key : a.x = x : a.y = y : a.Caption = caption : a.Font = font : a.ForeColor = foreColor : a.Border = border
        a.StartRecord = startRecord : a.StartValue = startValue
        a.RecordCountFormSimple = recordCountFormSimple
        ActiveChart.Panels(panelIndex).AnotationsText.Add(a)
    End Sub

    ''' <summary>
    ''' An indicator of a template, by its symbol, with its parameters, sources and colours; it is
    ''' queued and drawn when the chart loads.
    ''' </summary>
    Public Sub CreateTechnicalProperty(ByVal name As String, ByVal maType1 As Object, ByVal maType2 As Object, ByVal source1 As Object, ByVal source2 As Object,
                                       ByVal p1 As Object, ByVal p2 As Object, ByVal p3 As Object, ByVal p4 As Object, ByVal p5 As Object, ByVal p6 As Object,
                                       ByVal c1 As Object, ByVal c2 As Object, ByVal c3 As Object, ByVal c4 As Object, ByVal c5 As Object, ByVal c6 As Object, ByVal c7 As Object,
                                       ByVal lineSize As Object, ByVal displayTick As Object, ByVal decimalPoint As Object, ByVal simulate As Object, ByVal signalPrice As Object,
                                       ByVal alert As Object, ParamArray more() As Object)
        ' An indicator name that GetTechnical does not know gives Nothing, and the call is then
        ' ignored.
        Dim t As Technical = GlobalTechnical.GetTechnical(name)
        If t Is Nothing Then Exit Sub
        Dim values() As Object = {p1, p2, p3, p4, p5, p6}
        ' Only the first min(parameter count, 6) values are used, and non-numeric ones leave the
        ' default in place: with three parameters and p1="14", p2="", p3="9", the first is set to
        ' 14, the second is unchanged and the third is set to 9.
        For i As Integer = 0 To Math.Min(t.Parameters.Count, values.Length) - 1
            If IsNumeric(values(i)) Then t.Parameters(i).Value = CSng(values(i))
        Next
        Dim colors() As Object = {c1, c2, c3, c4, c5, c6, c7}
        For i As Integer = 0 To Math.Min(t.LineSeries.Count, colors.Length) - 1
            ' Colours are HTML text such as "#FF0000" or "Red", as ToolList and IndicatorList
            ' write them; empty or Nothing entries keep the series' default colour.
            If colors(i) IsNot Nothing AndAlso CStr(colors(i)) <> "" Then t.LineSeries(i).LineColor = ColorTranslator.FromHtml(CStr(colors(i)))
        Next
        If IsNumeric(maType1) Then t.MAType = CInt(maType1)
        If IsNumeric(maType2) Then t.MAType2 = CInt(maType2)
        If IsNumeric(source1) Then t.Source = CInt(source1)
        If IsNumeric(source2) Then t.Source2 = CInt(source2)
        If IsNumeric(lineSize) Then t.LineSize = CInt(lineSize)
        If IsNumeric(decimalPoint) Then t.DecimalPlaces = CInt(decimalPoint)
        ' CBool accepts "True" and "False" as the list properties write them; an empty or missing
        ' value leaves the indicator's setting as it was.
        If simulate IsNot Nothing AndAlso CStr(simulate) <> "" Then t.Simulation = CBool(simulate)
        If signalPrice IsNot Nothing AndAlso CStr(signalPrice) <> "" Then t.EnabledSignalPrice = CBool(signalPrice)
        If alert IsNot Nothing AndAlso CStr(alert) <> "" Then t.Alert = CBool(alert)
        t.SymbolSourceIndex = 0
        ' The indicator's position in TechnicalWaiting is the indicatorIndex that
        ' CreateTechnicalSerie later uses, so series must be sent in the same order as their
        ' indicators.
        ActiveChart.TechnicalWaiting.Add(t)
    End Sub

    ''' <summary>The template's panel each queued indicator goes back to (ContinueLoadWaitingTechnical makes it the active one).</summary>
    Friend TemplatePanelIndex As New Dictionary(Of Technical, Integer)

    ''' <summary>The panel of a serie of the template's indicator at this position.</summary>
    Public Sub CreateTechnicalSerie(ByVal indicatorIndex As Integer, ByVal name As String, ByVal fieldName As String, ByVal displayName As String, ByVal panelIndex As Integer, ByVal visible As Boolean, ByVal displayType As Integer, ByVal lineSize As Integer)
        ' Out-of-range positions are ignored, which happens if the matching
        ' CreateTechnicalProperty call found no indicator and queued nothing.
        If indicatorIndex >= ActiveChart.TechnicalWaiting.Count Then Exit Sub
        Dim t As Technical = ActiveChart.TechnicalWaiting(indicatorIndex)
        ' With two panels, panelIndex 1 sets CreateOnActivePanel to True and records 1 in
        ' TemplatePanelIndex; panelIndex 5 sets it to False and records nothing; panelIndex 0
        ' leaves the flag as it was but records 0.
        If panelIndex > 0 Then t.CreateOnActivePanel = panelIndex < ActiveChart.Panels.Count
        If panelIndex < ActiveChart.Panels.Count Then TemplatePanelIndex(t) = panelIndex
        For Each s As LineSerie In t.LineSeries
            ' Matches on either the field name or the display name, so every series matching
            ' either one gets the display type.
            If s.Name = fieldName OrElse s.DisplayName = displayName Then
                s.DisplayType = CType(displayType, LineSerie.LineSerieTypes)
            End If
        Next
    End Sub

    ''' <summary>Loads the template's chart: its symbol, then its indicators.</summary>
    Public Sub Start()
        ' Does nothing for a chart with no symbols; otherwise it loads the symbol at DataIndex,
        ' which must be a valid position in Symbols.
        If ActiveChart.Symbols.Count = 0 Then Exit Sub
        LoadSymbol(ActiveChart.Symbols(ActiveChart.DataIndex), False, "", "", False)
    End Sub

    ''' <summary>The panels: index,y1,y2,max,min,inc,autoscale,scale type,major unit,title,fixed ("|" between panels).</summary>
    Public ReadOnly Property PanelList() As String
        Get
            ' Fields follow CreatePanel's parameter order, so each entry split on "," can be
            ' passed straight back; booleans appear as "True"/"False" and the scale type as its
            ' integer.
            Return String.Join("|", ActiveChart.Panels.Select(Function(p) String.Join(",", p.Index, p.PanelY1, p.PanelY2, p.PanelMax, p.PanelMin, p.Inc, p.AutoScale, CInt(p.ScaleType), p.MajorUnit, p.DisplayPanelTitle, p.SupportFixIndicators)))
        End Get
    End Property

    ''' <summary>The tools of a panel: name,type,start record,start value,end record,end value,colour,style,weight,snap,extend left,extend right,method,params,linked,display start value,revert.</summary>
    Public ReadOnly Property ToolList(ByVal panelIndex As Integer) As String
        Get
            ' Params are joined with "#", which CreateLineStudy splits back on. DisplayStartValue
            ' sits where CreateLineStudy takes displayValue, so the field order matches its
            ' parameters through revert.
            If panelIndex >= ActiveChart.Panels.Count Then Return ""
            Return String.Join("|", ActiveChart.Panels(panelIndex).Tools.Select(Function(t) String.Join(",", t.ToolName, CInt(t.ToolType), t.StartRecord, t.StartValue, t.EndRecord, t.EndValue,
                ColorTranslator.ToHtml(t.LineColor), CInt(t.LineStyle), t.LineWeight, t.SnapType, t.ExtLeft, t.ExtRight, t.MethodType, String.Join("#", t.Params), t.Linked, t.DisplayStartValue, t.Revert)))
        End Get
    End Property

    ''' <summary>The text notes of a panel, fields split by Chr(1) and notes by Chr(2).</summary>
    Public ReadOnly Property AnotationTextList(ByVal panelIndex As Integer) As String
        Get
            If panelIndex >= ActiveChart.Panels.Count Then Return ""
            ' Chr(1) and Chr(2) separate the fields so that captions containing "," or "|" do not
            ' break them. A note without a font is written as Tahoma size 8 with every style flag
            ' False, and a fixed empty field keeps the position of CreateAnotationText's
            ' start-date parameter.
            Return String.Join(Chr(2), ActiveChart.Panels(panelIndex).AnotationsText.Select(Function(a) String.Join(Chr(1), a.Key, a.x, a.y, a.Caption,
                If(a.Font Is Nothing, "Tahoma", a.Font.Name), If(a.Font Is Nothing, 8, a.Font.Size), ColorTranslator.ToHtml(a.ForeColor), a.Border,
                a.Font IsNot Nothing AndAlso a.Font.Bold, a.Font IsNot Nothing AndAlso a.Font.Italic, a.Font IsNot Nothing AndAlso a.Font.Underline, a.Font IsNot Nothing AndAlso a.Font.Strikeout,
                a.StartRecord, a.StartValue, "", a.RecordCountFormSimple)))
        End Get
    End Property

    ''' <summary>The indicators: symbol,params (#),MA type 1,MA type 2,source 1,source 2,colours (;),line size,tick,decimals,simulate,signal price,alert ("|" between indicators).</summary>
    Public ReadOnly Property IndicatorList() As String
        Get
            ' Reads loaded indicators, not the TechnicalWaiting queue, and expects each
            ' ObjProperty to be a Technical (the cast throws otherwise). Parameters come before
            ' the MA types here, while CreateTechnicalProperty takes them after the sources, so a
            ' reader must split the "#" and ";" groups and reorder them.
            Return String.Join("|", ActiveChart.Indicators.Select(Function(ind)
                                                                       Dim t As Technical = CType(ind.ObjProperty, Technical)
                                                                       Return String.Join(",", t.IndicatorSymbol, String.Join("#", t.Parameters.Select(Function(p) p.Value)), CInt(t.MAType), CInt(t.MAType2), CInt(t.Source), CInt(t.Source2),
                                                                                          String.Join(";", t.LineSeries.Select(Function(s) ColorTranslator.ToHtml(s.LineColor))), CInt(t.LineSize), t.TickVisibled, t.DecimalPlaces, t.Simulation, t.EnabledSignalPrice, t.Alert)
                                                                   End Function))
        End Get
    End Property

    ''' <summary>The series of an indicator: name;field;display name;panel;visible ("|" between series).</summary>
    Public ReadOnly Property GetSerieList(ByVal indicatorIndex As Integer) As String
        Get
            If indicatorIndex >= ActiveChart.Indicators.Count Then Return ""
            ' A series without a panel is written with panel 0, the price panel.
            Return String.Join("|", ActiveChart.Indicators(indicatorIndex).Series.Select(Function(s) String.Join(";", s.Name, s.FieldName, s.DisplayName, If(s.Panel Is Nothing, 0, s.Panel.Index), s.Visible)))
        End Get
    End Property
#End Region

#Region "Commands from the host"
    ''' <summary>The indicator picker; an indicator chosen there goes to the active panel or a new one.</summary>
    Public Sub ShowIndicatorDialog()
        ' Modal; the Using block disposes the dialog, and AddIndicatorCompleted is raised whenever
        ' the dialog closes, whether or not an indicator was added.
        Using f As New frmIndicatorDialog
            f.MainChart = Me
            f.ShowDialog()
        End Using
        RaiseEvent AddIndicatorCompleted()
    End Sub

    Public Sub ShowIndicatorContext(ByVal x As Integer, ByVal y As Integer)
        ContextIndicator.Show(x, y)
    End Sub

    Public Sub ShowRemoveIndicatorContext(ByVal x As Integer, ByVal y As Integer)
        ContextRemoveIndicator.Show(x, y)
    End Sub

    ''' <summary>The words the command box completes: the symbols and the command names.</summary>
    Public Sub RefreshCommandAutoCompleteCustomSource()
        ' Rebuilt from scratch on each call, so it must be called again after the symbol items or
        ' CommandString change.
        Dim source As New AutoCompleteStringCollection
        For Each item As Object In cmbSymbol.Items
            source.Add(CStr(item))
        Next
        If CommandList IsNot Nothing Then
            For Each c As TorneRel.Libraries.TechnicalAnalysis.Command In CommandList.Lists
                source.Add(c.Name)
            Next
        End If
        cmbSymbol.AutoCompleteCustomSource = source
        cmbSymbol.AutoCompleteSource = AutoCompleteSource.CustomSource
        ' The custom source is installed even when AutoComplete is off; only the mode decides
        ' whether suggestions appear.
        cmbSymbol.AutoCompleteMode = If(AutoComplete, AutoCompleteMode.SuggestAppend, AutoCompleteMode.None)
    End Sub

    Public Sub SetCrossHair()
        ' Each call flips the state, so calling it twice restores the original; the flag is copied
        ' to the chart model, the control property and the control's own setting so all three stay
        ' equal.
        UseCrosshair = Not UseCrosshair
        ActiveChart.Crosshair = UseCrosshair
        AxStockChartX1.CrossHairs = UseCrosshair
        AxStockChartX1.SetControlProp("USE_CROSSHAIR", UseCrosshair)
    End Sub

    Public Sub SetAutoSnap()
        ' A toggle like SetCrossHair; the new value is sent to the control.
        CanAutoSnap = Not CanAutoSnap
        AxStockChartX1.SetControlProp("TOOLAUTOSNAP", CanAutoSnap)
    End Sub

    Public Sub SetDrawMode()
        DrawMode = Not DrawMode
        AxStockChartX1.SetControlProp("DRAW_MODE", DrawMode)
    End Sub

    ''' <summary>Shows the records between the visible ones the user picked last (the zoom box).</summary>
    Public Sub ZoomManual()
        ' Only switches the mouse state; this call does not change the visible range itself.
        ActiveChart.MouseState = Chart.MouseStateType.Zooming
    End Sub

    Public Sub GraphonMouseLeave()
        ' Putting the state back to Idle ends any zoom or other mouse mode in progress, and the
        ' status box is repainted.
        ActiveChart.MouseState = Chart.MouseStateType.Idle
        pbStatus.Invalidate()
    End Sub

    ''' <summary>Starts drawing a buy line (a trade-line order) at the next click.</summary>
    Public Sub DrawBuyLine()
        ' The one-argument CreateLineStudy is a different overload from the template method above.
        ' Setting the state again after the call guarantees it is ST_BUYLINE whatever that call
        ' left behind.
        ActiveChart.ToolState = Chart.ToolStateType.ST_BUYLINE
        CreateLineStudy(LineStudy.BuyLine)
        ActiveChart.ToolState = Chart.ToolStateType.ST_BUYLINE
    End Sub

    Public Sub DrawSellLine()
        ' Same sequence as DrawBuyLine, for the sell side.
        ActiveChart.ToolState = Chart.ToolStateType.ST_SELLLINE
        CreateLineStudy(LineStudy.SellLine)
        ActiveChart.ToolState = Chart.ToolStateType.ST_SELLLINE
    End Sub

    Public Sub CancelDrawTradeLineOrder()
        CancelLineStudy()
    End Sub

    Public Sub ClearALlBuySellLine()
        ClearLineObject()
    End Sub

    ''' <summary>Takes off the trade line of an order removed in another chart.</summary>
    Public Sub RemoveTradeLineOrderFromOtherChart(ByVal symbol As String, ByVal price As Double, ByVal vol As Decimal, ByVal side As String, ByVal lineStudyId As String)
        ' Acts only when the chart is showing the given symbol. A line matches on its id or its
        ' start price, so every buy or sell line at that price is removed, whichever side it
        ' belongs to.
        If ActiveChart Is Nothing OrElse ActiveChart.ActiveSymbol <> symbol Then Exit Sub
        For Each p As Panel In ActiveChart.Panels
            ' ToArray takes a copy so that removing from p.Tools inside the loop does not break
            ' the enumeration.
            For Each t As Tool In p.Tools.ToArray
                If (t.ToolType = LineStudy.BuyLine OrElse t.ToolType = LineStudy.SellLine) AndAlso (t.ToolName = lineStudyId OrElse t.StartValue = price) Then
                    p.Tools.Remove(t)
                    AxStockChartX1.SetObjectPosition(t.ToolType, t.ToolName, -1, 0, -1, 0)
                End If
            Next
        Next
    End Sub

    ''' <summary>Moves the trade line of an order edited in another chart to its new price.</summary>
    Public Sub EditTradeLineOrderFromOtherChart(ByVal symbol As String, ByVal price As Double, ByVal vol As Decimal, ByVal side As String, ByVal oldPrice As Double, ByVal oldVol As Decimal, ByVal active As String, ByVal lineStudyId As String, Optional ByVal movePosition As Boolean = False)
        If ActiveChart Is Nothing OrElse ActiveChart.ActiveSymbol <> symbol Then Exit Sub
        For Each p As Panel In ActiveChart.Panels
            For Each t As Tool In p.Tools
                ' Matches on the id or the old price; nothing is removed here, so Tools can be
                ' enumerated directly.
                If (t.ToolType = LineStudy.BuyLine OrElse t.ToolType = LineStudy.SellLine) AndAlso (t.ToolName = lineStudyId OrElse t.StartValue = oldPrice) Then
                    ' Start and end both take the new price, keeping the line horizontal, while
                    ' the records are kept; CInt rounds them to whole records for the control.
                    t.StartValue = price : t.EndValue = price
                    AxStockChartX1.SetObjectPosition(t.ToolType, t.ToolName, CInt(t.StartRecord), price, CInt(t.EndRecord), price)
                End If
            Next
        Next
    End Sub

    ''' <summary>Live prices move the trade lines of the symbol's orders with them.</summary>
    Public Sub DataInUpdateFormTradeLineOrders(ByVal nMessage As TorneRel.Libraries.BroadcastMsg.Message, ByVal strText As String, ByVal strSymbol As String)
        DataInUpdateFormTradeLineOrderProcess(nMessage, strText, strSymbol)
    End Sub

    ''' <summary>A real-time line from the host ("TYPE,f1;f2;..."), rolled into the chart's bars.</summary>
    Public Sub DataIn(ByVal Text As String)
        ' The text is parsed into a Message, and both the Message and the raw text are handed to
        ' DataInMessage.
        Dim m As New TorneRel.Libraries.BroadcastMsg.Message
        m.DataInMsg(Text)
        DataInMessage(m, Text)
    End Sub

    ''' <summary>The account of the trade bar is set once the host has the credit balance.</summary>
    Public Sub SetAccountInfoAfterGetCreditBalance()
        ' Refreshes only an order form that exists and has not been disposed; otherwise nothing
        ' happens.
        If frmOrder IsNot Nothing AndAlso Not frmOrder.IsDisposed Then frmOrder.Refresh()
    End Sub

    Public Sub SetGraphTradeLineOrderToolStripMenuItemImage(ByVal linked As Boolean)
        ' The flag is stored before the event is raised, so handlers already see the new value.
        bTradeLineOrderLink = linked
        RaiseEvent SendTradeLineOrderLinkChanged(linked)
    End Sub

    ''' <summary>Writes the chart's settings and indicators to a text file (name=value lines).</summary>
    Public Sub WritePropertyToTextFile(ByVal fileName As String)
        ' If the target directory does not exist, the call returns without writing; a bare file
        ' name has no directory part and is written relative to the current directory.
        Dim dir As String = IO.Path.GetDirectoryName(fileName)
        If dir <> "" AndAlso Not IO.Directory.Exists(dir) Then Exit Sub
        ' Panels and Indicators reuse the PanelList and IndicatorList formats, and Period and
        ' PriceStyle are written as enum names; CurrentPriceStyle must be set or this line throws.
        Dim lines As New List(Of String) From {
            "Symbols=" & String.Join(",", ActiveChart.Symbols), "Period=" & ActiveChart.PeriodType.ToString, "PeriodIntervals=" & ActiveChart.PeriodIntervals,
            "PriceStyle=" & ActiveChart.CurrentPriceStyle.Style.ToString, "Panels=" & PanelList, "Indicators=" & IndicatorList}
        ' WriteAllLines overwrites any existing file.
        IO.File.WriteAllLines(fileName, lines)
    End Sub
#End Region
End Class
