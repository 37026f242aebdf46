' A Windows Forms user control that asks a web service for a ranked list of symbols for a chosen
' market and period, fills a fixed-size grid and draws a two-sided ranking picture, then keeps
' both current from live broadcast messages. GetWebService starts the asynchronous request, and
' ws_ReturnValueCompleted parses the reply into SETData (the first record, used as the benchmark)
' and dataListSymbol. sortDataList then orders by PChg, writes into oGridList only the symbols
' that beat (or trail) the benchmark, and rebuilds indexListSymbol. DataIn updates Last, Chg and
' PChg from incoming messages and starts timerSortData, whose tick re-sorts on the UI thread and
' repaints the ranking. PeriodTime, MarketType and the look properties are meant to be set before
' LoadControl, which builds the grid once and sends the first request from the current combo
' selections.
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Reflection

Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg

Imports System.Windows.Forms.DataVisualization.Charting

Public Class ucComparativeRelativeStrength
    ''' <summary>
    ''' Gates the property setters. Until LoadControl finishes, setters only store their value, and
    ''' LoadControl then applies all of them together. Afterwards each setter applies its change at
    ''' once and repaints.
    ''' </summary>
    Private bLoaded As Boolean = False
    ''' <summary>
    ''' True until the first ranking paint. That paint copies HeightPlRanking into the splitter
    ''' distance and the picture box height, then clears this flag.
    ''' </summary>
    Private bFirst As Boolean = True

    ''' <summary>
    ''' Web service proxy. Its ReturnValueCompleted event delivers every query result to
    ''' ws_ReturnValueCompleted.
    ''' </summary>
    Public WithEvents ws As New wsRef.Service
    ''' <summary>
    ''' Grid that draws into PictureBox. It is created in the constructor, so setters such as
    ''' FlashColor can reach it before LoadControl runs. Its CustomDraw event paints the arrow
    ''' cells.
    ''' </summary>
    Public WithEvents oGridList As StockGridList = Nothing

    ''' <summary>
    ''' A single parser reused for every broadcast message. DataIn feeds it text, then reads MsgType
    ''' and GetValue, which reflect only the most recently parsed message.
    ''' </summary>
    Private oMsg As New Message

    ''' <summary>
    ''' Graphics taken from the grid picture box handle. It is used only to measure the sample
    ''' strings that set minimum column widths.
    ''' </summary>
    Private gDC As System.Drawing.Graphics = Nothing
    ''' <summary>
    ''' Index 0 is unused, and entries 1 to 7 are the grid's header texts. Entry 6 is empty because
    ''' the header cell of column 5 is merged across columns 5 and 6, and row 2 carries their
    ''' sub-headings.
    ''' </summary>
    Private arrColumnName() As String = {"", "No.", "Symbol", "%Chg", "Net Profit" & vbCrLf & "Chg. QoQy", "Net Profit", "", "as of Date"}
    ''' <summary>
    ''' Looked up by column number minus m_ColMeageNum (4). Column 5 maps to index 1, which is
    ''' "QoQy", and column 6 maps to index 2, which is "Last Quarter".
    ''' </summary>
    Private arrColumnSubName() As String = {"", "QoQy", "Last Quarter"}
    ''' <summary>
    ''' Holds the column numbers 5 and 6 as strings; they are converted implicitly wherever they are
    ''' used as indexes. Index 0 is skipped by DrawTable's loop.
    ''' </summary>
    Private arrColNumber() As String = {"", 5, 6}
    ''' <summary>
    ''' Number of data rows in the grid, which are rows 3 to RowTable+2. It also caps how many
    ''' sorted symbols sortDataList writes. The row loops use Byte counters, so RowTable+2 has to
    ''' stay at or below 255.
    ''' </summary>
    Private RowTable As Integer = 50

    Dim checkInfo = False
    ''' <summary>
    ''' Must be True for a request to be sent, for DataIn to apply messages and for grid clicks to
    ''' be handled. LoadControl sets it, and so does every completed reply.
    ''' </summary>
    Dim FlagGetWs As Boolean = False
    Private bNewRequestSymbol As Boolean = False
    ''' <summary>
    ''' Parallel to the items of comboBoxPeriod, so the combo's SelectedIndex picks the entry whose
    ''' Name is sent in the request.
    ''' </summary>
    Private periodTimeList As New List(Of periodTime)
    ''' <summary>
    ''' One entry per market item, in the same order as comboBoxMarket.
    ''' </summary>
    Private marketTypeList As New List(Of marketType)

    ''' <summary>
    ''' Every symbol record from the last reply except the benchmark. After sortDataList it is in
    ''' display order, and drawingRanking takes its first rows from it.
    ''' </summary>
    Private dataListSymbol As New List(Of clsSymbol)
    ''' <summary>
    ''' Maps each symbol to its current position in dataListSymbol. sortDataList rebuilds it after
    ''' every sort so that DataIn can find a symbol's object by name. It covers all symbols, not
    ''' only the ones shown.
    ''' </summary>
    Private indexListSymbol As New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Benchmark record built from the first field group of each reply. Its PChg decides which
    ''' symbols appear in the grid, and its change is shown in the label. It stays Nothing until the
    ''' first reply arrives, and the index cases of DataIn read it.
    ''' </summary>
    Private SETData As clsSymbol = Nothing
    Private oSeries As System.Windows.Forms.DataVisualization.Charting.Series = Nothing
    ''' <summary>
    ''' Sample strings per column, measured in the current font to derive the minimum column widths.
    ''' </summary>
    Private arrTextColumn(7) As String
    ''' <summary>
    ''' Minimum pixel width of each column, filled by SetMinColumnWidth and applied by
    ''' ResizePictureBox.
    ''' </summary>
    Private arrMinWidthColumn(7) As Double
    ''' <summary>
    ''' Debounces re-sorting. The first price change starts it, and the Elapsed handler sorts once
    ''' and stops it, so a burst of updates costs one sort about a second later.
    ''' </summary>
    Private timerSortData As System.Timers.Timer = Nothing
    ''' <summary>
    ''' True while a timer tick is pending. It stops further updates from restarting the timer and
    ''' is cleared in the Elapsed handler's Finally.
    ''' </summary>
    Private checktimer As Boolean = False
    ''' <summary>
    ''' Sort combo index captured when a reply arrives. 0 means descending by PChg showing symbols
    ''' above the benchmark; any other index means ascending showing symbols below it.
    ''' </summary>
    Private CBSort As Integer = 0

    Private flagCheckLoad As Boolean = False
    Private countGrid As Integer = 0
    Private checkfrist As Boolean = False
    Public showFacebookBt As Boolean = False
    ''' <summary>
    ''' Number of symbols actually written to the grid by the last sort. drawingRanking draws at
    ''' most this many rows.
    ''' </summary>
    Private countDataShow As Integer = 0

    ' vc Rank
    Private arrMarket() As String = Nothing
    'Event
    Public Event Activated()
    ''' <summary>
    ''' Drag carries a clicked symbol and its text colour, and OpenWith carries a symbol on
    ''' right-click, or an empty string elsewhere.
    ''' </summary>
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event ItemChange(ByVal ParamChange As Boolean)
    'Change Animation
    Public Event EnableLoading()
    Public Event Disableloading()
    Public Event splitMove()

    ''' <summary>
    ''' When True, the IS message for index code "86" is matched against strSETTHSIUseName instead
    ''' of the fixed name.
    ''' </summary>
    Public bIsSupportSETTHSIChangeName As Boolean = False
    Public bIsSupportSET50FF As Boolean = False
    Public bIsSupportSET100FF As Boolean = False

    ''' <summary>
    ''' Names compared with SETData.Symbol for certain IS messages. The two FF names are always used
    ''' for their codes, while this one is used only when its flag above is set.
    ''' </summary>
    Public strSETTHSIUseName As String = "SETESG"
    Public strSET50FFUseName As String = "SET50FF"
    Public strSET100FFUseName As String = "SET100FF"
#Region "Properties"
    ' set chart side
    Dim m_FontSize As Integer = 9
    Dim m_FontName As String = "ARIAL"
    Dim oGridColor As Color
    Dim oBgColor As Color
    Dim oFontHeaderColor As Color
    Dim oHeadBgColor As Color

    Dim isOnOff As Boolean = True

    Dim m_ValueColor As Color
    Dim m_UpColor As Color
    Dim m_NoChgColor As Color
    Dim m_DownColor As Color
    Dim m_CeilingColor As Color
    Dim m_FloorColor As Color
    Dim m_VolumeColor As Color
    Dim m_FlashColor As Color
    Dim m_dateColor As Color
    Dim m_sortHeaderBg As Color

    Dim m_KeyAuth As String = ""
    Dim m_URL As String = ""

    Dim m_AutoComplete As Boolean = False
    Dim m_Flash As Boolean = False
    Private m_SymbolList As String = ""
    Private m_ColMeageNum As Integer = 4

    ' vc Rank
    Private m_periodTime As String = ""
    Private m_marketType As String = ""
    Private m_rowRanking As Integer = 0
    Private m_permissionRealtime As Boolean = False
    ' Height Panel Ranking
    Private m_HeightPlRanking As Integer = 0

    Private SISymbolList As New List(Of String)
    Private IVSymbolList As New List(Of String)
    ''' <summary>
    ''' Ranking panel height in pixels. LoadControl defaults it to 200 when it is 0, and
    ''' drawingRanking writes the picture box height back into it after every paint, so it follows
    ''' the user's splitter moves.
    ''' </summary>
    Public Property HeightPlRanking() As Integer
        Get
            Return Me.m_HeightPlRanking
        End Get
        Set(ByVal Value As Integer)
            If Me.m_HeightPlRanking <> Value Then
                Me.m_HeightPlRanking = Value
            End If
        End Set
    End Property

    Public Property RowRanking() As Integer
        Get
            Return Me.m_rowRanking
        End Get
        Set(ByVal Value As Integer)
            If Me.m_rowRanking <> Value Then
                Me.m_rowRanking = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting it shows or hides the ranking panel immediately through SetShowGraph, even before
    ''' LoadControl.
    ''' </summary>
    Public Property OnOffBoo() As Boolean
        Get
            Return Me.isOnOff
        End Get
        Set(ByVal Value As Boolean)
            isOnOff = Value
            Call SetShowGraph(Me.isOnOff)
        End Set
    End Property


    Public Property KeyAuth() As String
        Get
            Return Me.m_KeyAuth
        End Get
        Set(ByVal Value As String)
            If Me.m_KeyAuth <> Value Then
                Me.m_KeyAuth = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Also copies the address to ws.Url, so the next request goes to the new endpoint. Assigning
    ''' the same value does nothing.
    ''' </summary>
    Public Property URL() As String
        Get
            Return Me.m_URL
        End Get
        Set(ByVal Value As String)
            If Me.m_URL <> Value Then
                Me.m_URL = Value
                Me.ws.Url = Me.m_URL
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, a new size is applied to the grid and chart fonts, and the minimum column widths
    ''' are re-measured before repainting. Before load the value is only stored.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return Me.m_FontSize
        End Get
        Set(ByVal Value As Integer)
            If Me.m_FontSize <> Value Then
                Me.m_FontSize = Value
                If bLoaded Then
                    Call SetFont()
                    Call SetMinColumnWidth()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return Me.m_FontName
        End Get
        Set(ByVal Value As String)
            If Me.m_FontName <> Value Then
                Me.m_FontName = Value
                If bLoaded Then
                    Call SetFont()
                    Call SetMinColumnWidth()
                    Me.PictureBox.Refresh()
                    Me.PictureBoxRanking.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As Color
        Get
            Return Me.oFontHeaderColor
        End Get
        Set(ByVal Value As Color)
            If Me.oFontHeaderColor <> Value Then
                Me.oFontHeaderColor = Value
                If bLoaded Then
                    Call SetHeaderFontColor()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property SortHeaderBg() As Color
        Get
            Return Me.m_sortHeaderBg
        End Get
        Set(ByVal Value As Color)
            If Me.m_sortHeaderBg <> Value Then
                Me.m_sortHeaderBg = Value
                If bLoaded Then
                    Call SetSortHeaderBg()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return Me.oGridColor
        End Get
        Set(ByVal Value As Color)
            If Me.oGridColor <> Value Then
                Me.oGridColor = Value
                If bLoaded Then
                    Call SetGridColor()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DateColor() As Color
        Get
            Return Me.m_dateColor
        End Get
        Set(ByVal Value As Color)
            If Me.m_dateColor <> Value Then
                Me.m_dateColor = Value
                If bLoaded Then
                    Call SetDateColor()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As Color
        Get
            Return Me.oBgColor
        End Get
        Set(ByVal Value As Color)
            If Me.oBgColor <> Value Then
                Me.oBgColor = Value
                If bLoaded Then
                    Call SetBgColor()
                    Me.PictureBox.Refresh()
                    Me.PictureBox1.Refresh()
                    Me.PictureBox2.Refresh()
                    Me.PictureBoxRanking.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As Color
        Get
            Return Me.oHeadBgColor
        End Get
        Set(ByVal Value As Color)
            If Me.oHeadBgColor <> Value Then
                Me.oHeadBgColor = Value
                If bLoaded Then
                    Call SetHeaderBgColor()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property ValueColor() As Color
        Get
            Return Me.m_ValueColor
        End Get
        Set(ByVal Value As Color)
            If Me.m_ValueColor <> Value Then
                Me.m_ValueColor = Value
                If bLoaded Then
                    Call SetFontColor()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property UpColor() As Color
        Get
            Return Me.m_UpColor
        End Get
        Set(ByVal Value As Color)
            If Me.m_UpColor <> Value Then
                Me.m_UpColor = Value
                If bLoaded Then
                    Call SetFontColor()
                    setSETChange()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As Color
        Get
            Return Me.m_NoChgColor
        End Get
        Set(ByVal Value As Color)
            If Me.m_NoChgColor <> Value Then
                Me.m_NoChgColor = Value
                If bLoaded Then
                    Call SetFontColor()
                    setSETChange()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As Color
        Get
            Return Me.m_DownColor
        End Get
        Set(ByVal Value As Color)
            If Me.m_DownColor <> Value Then
                Me.m_DownColor = Value
                If bLoaded Then
                    Call SetFontColor()
                    setSETChange()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor() As Color
        Get
            Return Me.m_CeilingColor
        End Get
        Set(ByVal Value As Color)
            If Me.m_CeilingColor <> Value Then
                Me.m_CeilingColor = Value
                If bLoaded Then
                    Call SetFontColor()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FloorColor() As Color
        Get
            Return Me.m_FloorColor
        End Get
        Set(ByVal Value As Color)
            If Me.m_FloorColor <> Value Then
                Me.m_FloorColor = Value
                If bLoaded Then
                    Call SetFontColor()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As Color
        Get
            Return Me.m_VolumeColor
        End Get
        Set(ByVal Value As Color)
            If Me.m_VolumeColor <> Value Then
                Me.m_VolumeColor = Value
                If bLoaded Then
                    Call SetFontColor()
                    Me.PictureBox.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applied straight to oGridList without waiting for load. This works because the constructor
    ''' already created the grid.
    ''' </summary>
    Public Property FlashColor() As Color
        Get
            Return Me.m_FlashColor
        End Get
        Set(ByVal Value As Color)
            Me.m_FlashColor = Value
            Me.oGridList.FlashColor = Me.m_FlashColor
        End Set
    End Property

    'ผ่าน Proxy
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
        End Set
    End Property
    'Time out
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value
        End Set
    End Property
    'Active connectio
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value
        End Set
    End Property
    'soapprotocol เอามาจาก ws
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
        End Set
    End Property
    'Http Version เอามาจาก ws
    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            ws.MyHttpVersion = value
        End Set
    End Property

    'VC Ranking
    Public Property PeriodTime() As String
        Get
            Return m_periodTime
        End Get
        Set(ByVal value As String)
            m_periodTime = value
            Call SetPeriodTime()
        End Set
    End Property

    ''' <summary>
    ''' Semicolon-separated list of market names. Each assignment runs SetMarketType, which appends
    ''' the names to comboBoxMarket and selects the first item.
    ''' </summary>
    Public Property MarketType() As String
        Get
            Return m_marketType
        End Get
        Set(ByVal value As String)
            m_marketType = value
            Call SetMarketType()
        End Set
    End Property

    Public Property comboBoxMarketReturn() As ToolStripComboBox
        Get
            Return Me.comboBoxMarket
        End Get
        Set(ByVal Value As ToolStripComboBox)
            Me.comboBoxMarket = Value
        End Set
    End Property

    Public Property comboBoxPeriodReturn() As ToolStripComboBox
        Get
            Return Me.comboBoxPeriod
        End Get
        Set(ByVal Value As ToolStripComboBox)
            Me.comboBoxPeriod = Value
        End Set
    End Property

    Public Property comboBoxSortReturn() As ToolStripComboBox
        Get
            Return Me.comboBoxSort
        End Get
        Set(ByVal Value As ToolStripComboBox)
            Me.comboBoxSort = Value
        End Set
    End Property

    Public Property buttonInfo() As ToolStripButton
        Get
            Return Me.buttonInfographic
        End Get
        Set(ByVal Value As ToolStripButton)
            Me.buttonInfographic = Value
        End Set
    End Property

    Public Property spliterSizeHeight() As SplitContainer
        Get
            Return Me.SplitCon
        End Get
        Set(ByVal Value As SplitContainer)
            Me.SplitCon = Value
        End Set
    End Property

    ''' <summary>
    ''' When False, DataIn ignores every message, so the grid and ranking change only on a new
    ''' query.
    ''' </summary>
    Public Property PermissionRealtime() As Boolean
        Get
            Return m_permissionRealtime
        End Get
        Set(ByVal Value As Boolean)
            m_permissionRealtime = Value
        End Set
    End Property

    ''' <summary>
    ''' Benchmark symbols for which SI messages are applied. DataIn returns early for SI when
    ''' SETData.Symbol is not in this list.
    ''' </summary>
    Public Property setSIList() As List(Of String)
        Get
            Return SISymbolList
        End Get
        Set(ByVal Value As List(Of String))
            SISymbolList = Value
        End Set
    End Property
    ''' <summary>
    ''' Benchmark symbols for which IV messages are applied. It works the same way as setSIList.
    ''' </summary>
    Public Property setIVList() As List(Of String)
        Get
            Return IVSymbolList
        End Get
        Set(ByVal Value As List(Of String))
            IVSymbolList = Value
        End Set
    End Property

#End Region


    'Sort Class Ranking
    Private Class clsSortRanking
        Implements IComparer
        Private checkb As Boolean = False
        Public Sub New(ByVal check As Boolean)
            checkb = check
        End Sub
        ''' <summary>
        ''' With checkb True the arguments are swapped, which gives descending PChg order; otherwise
        ''' the order is ascending. CaseInsensitiveComparer compares the PChg values as they are.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim oRetCI As CaseInsensitiveComparer
            If (CBool(checkb)) Then
                oRetCI = New CaseInsensitiveComparer()
                Return oRetCI.Compare(CType(y, clsSymbol).PChg, CType(x, clsSymbol).PChg)
            Else
                oRetCI = New CaseInsensitiveComparer()
                Return oRetCI.Compare(CType(x, clsSymbol).PChg, CType(y, clsSymbol).PChg)
            End If
        End Function
    End Class

    Dim Listcheck As New ArrayList
    ''' <summary>
    ''' Signature used to marshal the timer callback onto the UI thread through Invoke.
    ''' </summary>
    Private Delegate Sub doProcessHandler()
    ''' <summary>
    ''' Sort direction read by SortList. The Comparison delegate cannot take extra arguments, so
    ''' sortDataList sets this field just before calling Sort.
    ''' </summary>
    Private TypeSortDesc As Boolean = False
    ''' <summary>
    ''' Stores this instance in frmMainRef and creates the grid before any property can be set.
    ''' Selecting sort index 0 makes descending the default.
    ''' </summary>
    Public Sub New()
        Try
            frmMainRef = Me
            InitializeComponent()

            oGridList = New StockGridList
            comboBoxSort.SelectedIndex = 0

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub
    ''' <summary>
    ''' Runs only once, because bLoaded blocks repeats. The order matters. getDC must come before
    ''' SetMinColumnWidth, which measures with gDC. SetArrTextColumnWidth must also come first,
    ''' since it supplies the strings being measured. DrawTable has to create rows 1 and 2 before
    ''' the colour setters write into them. ResizePictureBox and SetDateColor both check bLoaded, so
    ''' they do nothing here, and the columns keep DrawTable's equal widths until the next resize.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                If showFacebookBt Then
                    ToolStripButton1.Enabled = True
                Else
                    ToolStripButton1.Enabled = False
                End If

                ' System.Timers.Timer raises Elapsed on a thread-pool thread, which is why the
                ' handler marshals back with Invoke. Setting Enabled and then Stop leaves the
                ' timer stopped until DataIn starts it.
                timerSortData = New Timers.Timer()
                timerSortData.Interval = 1000
                timerSortData.Enabled = True
                timerSortData.Stop()
                AddHandler timerSortData.Elapsed, AddressOf timerSortData_Elapsed

                Call SetFont()
                Call getDC()
                Call DrawTable()
                Call SetSortHeaderBg()
                Call SetArrTextColumnWidth()
                Call SetMinColumnWidth()
                Call SetBgColor()
                Call SetGridColor()
                Call SetHeaderBgColor()
                Call SetHeaderFontColor()
                Call SetFontColor()
                Call SetDateColor()
                Call ResizePictureBox()

                bLoaded = True

                FlagGetWs = True
                bNewRequestSymbol = False
                ' Keeps a reference to the chart's first series.
                oSeries = Me.Chart1.Series(0)

                ' Gives the ranking panel a 200-pixel height when none was set, then applies it to
                ' the splitter before the first query is sent.
                If Me.HeightPlRanking = 0 Then
                    HeightPlRanking = 200
                End If
                Call SetPanelGraphRanking()
                InitialLoadSymbols()
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards an error to the host with the exception message, followed by ", " and the text that
    ''' GetErrorLineNumber returns for it.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal ex As Exception)
        RaiseEvent SendErrorMsg(strMethodName, ex.Message + ", " + GetErrorLineNumber(ex))
    End Sub

    ''' <summary>
    ''' Changes the splitter only for a positive height that differs from the current distance. This
    ''' avoids a needless layout pass and the SplitterMoved event it would raise.
    ''' </summary>
    Private Sub SetPanelGraphRanking()
        Try
            If Me.m_HeightPlRanking > 0 Then
                If Me.m_HeightPlRanking <> Me.SplitCon.SplitterDistance Then
                    Me.SplitCon.SplitterDistance = Me.m_HeightPlRanking
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the first query as the market text, a "|" separator and the Name of the selected
    ''' period entry. If PeriodTime was never set, periodTimeList is empty, the index fails and the
    ''' error is logged with no request sent.
    ''' </summary>
    Private Sub InitialLoadSymbols()
        Try
            Call Me.GetWebService(comboBoxMarket.Text + "|" + periodTimeList(Me.comboBoxPeriod.SelectedIndex).Name)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Column 0 has no grid column. Each sample stands for the widest text expected: three
    ''' characters for the row number, seven for a symbol and nine for the numeric and date columns.
    ''' </summary>
    Private Sub SetArrTextColumnWidth()
        Try
            arrTextColumn(0) = ""
            arrTextColumn(2) = "XXXXXXX"
            arrTextColumn(1) = "XXX"
            arrTextColumn(3) = "XXXXX"
            arrTextColumn(4) = "XXXXXXXXX"
            arrTextColumn(5) = "XXXXXXXXX"
            arrTextColumn(6) = "XXXXXXXXX"
            arrTextColumn(7) = "XXXXXXXXX"
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Measures each column's sample string in a temporary font of the current name and size, and
    ''' stores the rounded width. For example, a sample measuring 21.4 px gives a minimum of 21. The
    ''' font is disposed in Finally even if a measurement fails.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim i As Byte
        Dim oSize As New SizeF
        Dim oFont As System.Drawing.Font

        oFont = New Font(Me.m_FontName, Me.m_FontSize)

        Try
            For i = 1 To Me.arrColumnName.Length - 1
                oSize = gDC.MeasureString(Me.arrTextColumn(i), oFont)
                Me.arrMinWidthColumn(i) = Math.Round(oSize.Width)
            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            oFont.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' For each day count, a multiple of 30 is shown in months and any other value in days. For
    ''' example, "5;30;90" adds "5 Day(s)", "1 Month(s)" and "3 Month(s)", together with one
    ''' periodTime entry each. A non-numeric entry makes CDbl throw, which ends the loop and keeps
    ''' the entries added before it.
    ''' </summary>
    Private Sub SetPeriodTime()
        Dim lstringArr() As String
        Dim j As Integer
        Dim showPeriodStr As String
        Try
            lstringArr = m_periodTime.Split(";"c)
            For j = 0 To UBound(lstringArr)
                showPeriodStr = ""
                If (CDbl(lstringArr(j)) Mod 30 = 0) Then
                    showPeriodStr = showPeriodStr & CStr(CDbl(lstringArr(j)) / 30) & " Month(s)"
                Else
                    showPeriodStr = showPeriodStr & CStr(CDbl(lstringArr(j))) & " Day(s)"
                End If
                periodTimeList.Add(New periodTime(j, lstringArr(j)))
                comboBoxPeriod.Items.Add(showPeriodStr)
            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
        ' Runs after the Try block, so the first period is selected even when parsing stopped
        ' partway.
        comboBoxPeriod.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Splits the market list on ";" and adds each name to both the combo and marketTypeList under
    ''' the same index. An empty string still yields one empty item.
    ''' </summary>
    Private Sub SetMarketType()
        Dim lValue As String
        Dim index As Integer
        Try
            lValue = ""
            arrMarket = m_marketType.Split(";"c)
            For index = 0 To UBound(arrMarket)
                lValue = arrMarket(index)
                marketTypeList.Add(New marketType(index, arrMarket(index)))
                comboBoxMarket.Items.Add(lValue)
            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
        comboBoxMarket.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Lets each symbol object recompute its cell colours through RefreshTextData, then repaints
    ''' the grid.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            setTextColorList()
            Me.PictureBox.Refresh()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Paints both header rows. Column 3 (%Chg) gets the sort-header colour in both rows and every
    ''' other column gets the normal header background.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Dim i As Byte
        Try
            For i = 1 To Me.arrColumnName.Length - 1
                If i = 3 Then
                    Me.oGridList.BackColorMatrix(1, i) = Me.m_sortHeaderBg
                    Me.oGridList.BackColorMatrix(2, i) = Me.m_sortHeaderBg
                Else
                    Me.oGridList.BackColorMatrix(1, i) = Me.oHeadBgColor
                    Me.oGridList.BackColorMatrix(2, i) = Me.oHeadBgColor
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' The grid receives the name and size, and the chart's axis titles get new Font objects built
    ''' from the same values.
    ''' </summary>
    Private Sub SetFont()
        Try
            Me.oGridList.FontName = Me.m_FontName
            Me.oGridList.FontSize = Me.m_FontSize

            Me.Chart1.ChartAreas(0).AxisX.TitleFont = New Font(Me.m_FontName, Me.m_FontSize)
            Me.Chart1.ChartAreas(0).AxisY.TitleFont = New Font(Me.m_FontName, Me.m_FontSize)

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Only header row 1 of column 3 is set here. DrawTable merges that header down over row 2, and
    ''' SetHeaderBgColor covers row 2 as well.
    ''' </summary>
    Private Sub SetSortHeaderBg()
        Me.oGridList.BackColorMatrix(1, 3) = Me.m_sortHeaderBg
    End Sub

    Private Sub getDC()
        Try
            gDC = System.Drawing.Graphics.FromHwnd(Me.PictureBox.Handle)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Colours column 7 (as-of date) from row 2 through the grid's last row. It is skipped until
    ''' load, so sortDataList calls it after each fill.
    ''' </summary>
    Private Sub SetDateColor()
        Dim i As Integer
        Dim n As Integer
        Try
            If bLoaded Then
                n = oGridList.Rows
                For i = 2 To n
                    oGridList.ForeColorMatrix(i, 7) = m_dateColor
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns grid borders on and uses one colour for the outer and the column borders.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            Me.oGridList.Border = True
            Me.oGridList.BorderColor = Me.oGridColor
            Me.oGridList.ColumnBorderColor = Me.oGridColor
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the header text colour to both header rows and also to the chart's series labels and
    ''' axis labels.
    ''' </summary>
    Private Sub SetHeaderFontColor()
        Dim i As Byte
        Try
            For i = 1 To Me.arrColumnName.Length - 1
                Me.oGridList.ForeColorMatrix(1, i) = Me.oFontHeaderColor
                Me.oGridList.ForeColorMatrix(2, i) = Me.oFontHeaderColor
            Next
            Me.Chart1.Series(0).LabelForeColor = Me.oFontHeaderColor
            ' Set the tick color and labels
            Me.Chart1.ChartAreas(0).AxisX.LabelStyle.ForeColor = Me.oFontHeaderColor
            Me.Chart1.ChartAreas(0).AxisY.LabelStyle.ForeColor = Me.oFontHeaderColor
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the same background on the control, its three picture boxes and the grid.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            Me.BackColor = Me.oBgColor
            Me.PictureBox.BackColor = Me.oBgColor
            Me.PictureBox1.BackColor = Me.oBgColor
            Me.PictureBox2.BackColor = Me.oBgColor
            Me.oGridList.BackColor = Me.oBgColor
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Picks the up, down or no-change colour by comparing InputValue with CompareValue.
    ''' Non-numeric input counts as 0. For example, comparing "-1.5" with "0" gives DownColor, and
    ''' "abc" against "0" gives NoChgColor. CompareValue must be numeric, or CDbl throws to the
    ''' caller.
    ''' </summary>
    Public Function GetCompareColor(ByVal CompareValue As String, ByVal InputValue As String) As Color
        Dim dblNum As Double = 0.0
        If IsNumeric(InputValue) Then
            dblNum = CDbl(InputValue)
        End If
        If dblNum > CDbl(CompareValue) Then
            Return Me.m_UpColor
        ElseIf dblNum < CDbl(CompareValue) Then
            Return Me.m_DownColor
        Else
            Return Me.m_NoChgColor
        End If
    End Function

    ''' <summary>
    ''' Paints the ranking view. The title is centred at the top, a vertical line runs down the
    ''' middle and each rank gets one horizontal band below the title. Even indexes put their text
    ''' to the right of the line and odd indexes to the left, while a numbered circle sits on the
    ''' line. Every pen, brush and font is collected in disposables and released in Finally.
    ''' </summary>
    Private Sub drawingRanking(ByVal e As System.Drawing.Graphics)
        Dim disposables As New List(Of IDisposable)
        Try
            ' The first paint forces the stored height onto the splitter and the picture box.
            ' Later paints leave the layout to the user.
            If bFirst Then
                SplitCon.SplitterDistance = HeightPlRanking
                Me.PictureBoxRanking.Height = HeightPlRanking
                bFirst = False
            End If

            Dim strC As String = "#7bc142"
            Dim colorConverter As New ColorConverter
            Dim selectedColor As Color = CType(colorConverter.ConvertFromString(strC), Color)

            ' create a pen object with the specified color and width
            Dim myPen As New Pen(selectedColor, 3)
            Dim myPenCircle As New Pen(selectedColor, 3)
            Dim myPenEllipse As New Pen(selectedColor, 2)

            myPen.StartCap = LineCap.RoundAnchor
            myPenCircle.StartCap = LineCap.RoundAnchor
            Dim penLine As New Pen(selectedColor, 3)
            penLine.EndCap = LineCap.RoundAnchor
            disposables.AddRange(New IDisposable() {myPen, myPenCircle, myPenEllipse, penLine})

            Dim g As System.Drawing.Graphics = e

            '*******************************************************************************
            ' get the device context of the container (Control)--- color background SYMBOL and shadow border (#161616)

            If dataListSymbol.Count = 0 Then
                Return
            End If

            Dim strColorBgSymbol As String = "#343434"
            Dim colorConverterBgSymbol As New ColorConverter
            Dim selectedColorBgSymbol As Color = CType(colorConverterBgSymbol.ConvertFromString(strColorBgSymbol), Color)

            ' create a pen object 
            Dim myBorderBetweenSymbolPen As New Pen(selectedColorBgSymbol, 3)
            Dim strColorText As String = "#878787"
            Dim colorConverterText As New ColorConverter
            Dim selectedColorText As Color = CType(colorConverterText.ConvertFromString(strColorText), Color)

            ' create a color text 
            Dim mySolidTextBrush As New SolidBrush(selectedColorText)
            disposables.AddRange(New IDisposable() {myBorderBetweenSymbolPen, mySolidTextBrush})
            g.SmoothingMode = SmoothingMode.HighQuality
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

            'Set color background ranking
            Dim strColorRanking As String = "#161616"
            Dim colorConverterRanking As New ColorConverter
            Dim selectedColorRanking As Color = CType(colorConverterRanking.ConvertFromString(strColorRanking), Color)

            Dim myHatchBrushRanking As New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.WideUpwardDiagonal, selectedColorRanking)
            disposables.Add(myHatchBrushRanking)
            g.FillRectangle(myHatchBrushRanking, New Rectangle(0, 0, Me.PictureBoxRanking.Width, Me.PictureBoxRanking.Height))

            ' The number of rows drawn is the smaller of the shown count and RowRanking.
            ' rowDivisor keeps the band calculation from dividing by zero when nothing is shown.
            Dim intRow = 0
            If countDataShow < Me.RowRanking Then
                intRow = countDataShow
            Else
                intRow = Me.RowRanking
            End If
            Dim rowDivisor As Integer = If(intRow > 0, intRow, 1)

            ' First estimate of the band height, used only to fit the fonts. For example, a 205-px
            ' box with 10 rows gives (205-5)/10 = 20 px per band.
            Dim colWidthPerCell As Integer = Math.Round((Me.PictureBoxRanking.Height - 5) / rowDivisor)

            ' Each font starts 5 points (or 3 for the detail text) above the base size.
            ' calFontSize then shrinks it until a sample line is shorter than half a band.
            Dim fontSymbolRegular = calFontSize(New Font(Me.FontName, Me.FontSize + 5, FontStyle.Regular), colWidthPerCell, g)
            Dim fontSymbolBold = calFontSize(New Font(Me.FontName, Me.FontSize + 5, FontStyle.Bold), colWidthPerCell, g)
            Dim fontSymbolDetail = calFontSize(New Font(Me.FontName, Me.FontSize + 3, FontStyle.Regular), colWidthPerCell, g)
            Dim initColWithPerCell = colWidthPerCell
            disposables.AddRange(New IDisposable() {CType(fontSymbolRegular, IDisposable), CType(fontSymbolBold, IDisposable), CType(fontSymbolDetail, IDisposable)})

            Dim sizeTitle As SizeF
            sizeTitle = g.MeasureString("Comparative Relative Strength", fontSymbolBold)
            Dim mySolidTitleBrush As New SolidBrush(selectedColor)
            disposables.Add(mySolidTitleBrush)


            g.DrawString("Comparative Relative Strength", fontSymbolBold, mySolidTitleBrush, New System.Drawing.PointF(CSng(Math.Round(Me.PictureBoxRanking.Width / 2) - Math.Round(sizeTitle.Width / 2)), 0))

            ' Recomputes the band height once the title height is known. For example, a height of
            ' 205, a title of 20 and 10 rows give 185/10 = 18.5, which Math.Round rounds to the
            ' even value 18.
            colWidthPerCell = Math.Round((Me.PictureBoxRanking.Height - 5 - sizeTitle.Height) / rowDivisor)
            ' Horizontal gap between the centre line and the text, equal to half a band. A band of
            ' 18 gives a gap of 9.
            Dim marginWidthLineFor2Symbol As Integer = colWidthPerCell - (colWidthPerCell * 0.5)

            g.DrawLine(myBorderBetweenSymbolPen, CSng(Math.Round(Me.PictureBoxRanking.Width / 2)), CSng(Math.Round(sizeTitle.Height)), CSng(Math.Round(Me.PictureBoxRanking.Width / 2)), Me.PictureBoxRanking.Height)

            Dim oClsDataSymbol As clsSymbol
            Dim i As Integer
            Dim row As Integer
            Dim addMarginColY As Integer
            Dim sizeRank As SizeF
            Dim sizeLast As SizeF

            For i = 0 To intRow - 1
                oClsDataSymbol = dataListSymbol(i)
                sizeRank = g.MeasureString(oClsDataSymbol.Symbol, fontSymbolRegular)
                sizeLast = g.MeasureString(oClsDataSymbol.FullSymbol, fontSymbolDetail)

                addMarginColY = 0
                ' When a band is taller than three lines of detail text, half the surplus pulls
                ' the text toward the centre and shrinks the circle. For example, a 60-px band
                ' with 15-px detail lines gives (60-45)/2 = 7.5, which rounds to 8.
                If colWidthPerCell > sizeLast.Height * 3 Then
                    addMarginColY = Math.Round(((colWidthPerCell - (sizeLast.Height * 3)) / 2))
                End If

                ' row is the 1-based rank, which is both the number drawn in the circle and the
                ' band multiplier for the vertical position.
                row = i + 1

                ' Right-hand entry. The symbol is drawn just above the band centre and the full
                ' name just below it. A line at the band centre runs out from the circle, about as
                ' long as the full name.
                If i Mod 2 = 0 Then

                    g.DrawString(oClsDataSymbol.Symbol, fontSymbolRegular, System.Drawing.Brushes.White, New System.Drawing.PointF(CSng(Math.Round(Me.PictureBoxRanking.Width / 2) + marginWidthLineFor2Symbol - addMarginColY), CSng(Math.Round((colWidthPerCell * row) - Math.Round(colWidthPerCell / 2) - sizeRank.Height + sizeTitle.Height))))
                    g.DrawString(oClsDataSymbol.FullSymbol, fontSymbolDetail, mySolidTextBrush, New System.Drawing.PointF(CSng(Math.Round(Me.PictureBoxRanking.Width / 2) + marginWidthLineFor2Symbol - addMarginColY), CSng(Math.Round((colWidthPerCell * row) - Math.Round(colWidthPerCell / 2) + sizeTitle.Height + 2))))
                    g.DrawLine(myPen, CSng(Math.Round(Me.PictureBoxRanking.Width / 2 + marginWidthLineFor2Symbol) - addMarginColY), CSng(Math.Round(colWidthPerCell * row - colWidthPerCell / 2 + sizeTitle.Height)), CSng(Math.Round(Me.PictureBoxRanking.Width / 2 + sizeLast.Width + marginWidthLineFor2Symbol - (marginWidthLineFor2Symbol * 0.2) - addMarginColY)), CSng(Math.Round(colWidthPerCell * row - colWidthPerCell / 2 + sizeTitle.Height)))
                Else

                    ' Left-hand mirror of the same layout. The text is right-aligned against the
                    ' centre line by subtracting the measured widths.
                    g.DrawString(oClsDataSymbol.Symbol, fontSymbolRegular, System.Drawing.Brushes.White, New System.Drawing.PointF(CSng(Math.Round(Me.PictureBoxRanking.Width / 2) - Math.Round(marginWidthLineFor2Symbol + sizeRank.Width) + addMarginColY), CSng(Math.Round((colWidthPerCell * row) - Math.Round(colWidthPerCell / 2) - sizeRank.Height + sizeTitle.Height))))
                    g.DrawString(oClsDataSymbol.FullSymbol, fontSymbolDetail, mySolidTextBrush, New System.Drawing.PointF(CSng(Math.Round(Me.PictureBoxRanking.Width / 2) - Math.Round(marginWidthLineFor2Symbol + sizeLast.Width) + addMarginColY + (marginWidthLineFor2Symbol * 0.2)), CSng(Math.Round((colWidthPerCell * row) - Math.Round(colWidthPerCell / 2) + sizeTitle.Height + 2))))
                    g.DrawLine(myPenCircle, CSng(Math.Round(Me.PictureBoxRanking.Width / 2 - marginWidthLineFor2Symbol) + addMarginColY), CSng(Math.Round(colWidthPerCell * row - colWidthPerCell / 2 + sizeTitle.Height)), CSng(Math.Round(Me.PictureBoxRanking.Width / 2 - sizeLast.Width - marginWidthLineFor2Symbol + (marginWidthLineFor2Symbol * 0.1) + addMarginColY)), CSng(Math.Round(colWidthPerCell * row - colWidthPerCell / 2 + sizeTitle.Height)))
                End If

                ' The circle is centred on the vertical line. Its diameter is half a band minus
                ' the margin, so a 40-px band with no margin gives 20 px. It is filled first and
                ' then outlined, so the outline stays visible.
                g.FillEllipse(Brushes.Black, CInt(Math.Round(Me.PictureBoxRanking.Width / 2) - Math.Round((colWidthPerCell - addMarginColY - (colWidthPerCell * 0.5)) / 2)), CInt((colWidthPerCell * row) - Math.Round((colWidthPerCell - addMarginColY) / 2) - Math.Round((colWidthPerCell - (colWidthPerCell * 0.5)) / 2)) - 1 + sizeTitle.Height, CInt(Math.Round(colWidthPerCell - (colWidthPerCell * 0.5) - addMarginColY)), CInt(Math.Round(colWidthPerCell - (colWidthPerCell * 0.5) - addMarginColY)))
                g.DrawEllipse(myPenEllipse, CInt(Math.Round(Me.PictureBoxRanking.Width / 2) - Math.Round((colWidthPerCell - addMarginColY - (colWidthPerCell * 0.5)) / 2)), CInt((colWidthPerCell * row) - Math.Round((colWidthPerCell - addMarginColY) / 2) - Math.Round((colWidthPerCell - (colWidthPerCell * 0.5)) / 2)) - 1 + sizeTitle.Height, CInt(Math.Round(colWidthPerCell - (colWidthPerCell * 0.5) - addMarginColY)), CInt(Math.Round(colWidthPerCell - (colWidthPerCell * 0.5) - addMarginColY)))

                Dim sizeRowStr As SizeF
                sizeRowStr = g.MeasureString(CStr(row), fontSymbolRegular)

                ' Centres the rank number in the circle by subtracting half its measured size. The
                ' term (colWidthPerCell - colWidthPerCell)/2 is always zero.
                g.DrawString(CStr(row), fontSymbolRegular, System.Drawing.Brushes.White, New System.Drawing.PointF(CSng(Math.Round(Me.PictureBoxRanking.Width / 2) - Math.Round(sizeRowStr.Width / 2) + 1), CSng(Math.Round(colWidthPerCell * row - Math.Round(colWidthPerCell / 2) - Math.Round(sizeRowStr.Height / 2)) + sizeTitle.Height + CInt((colWidthPerCell - colWidthPerCell) / 2) + 1)))


            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            For Each d As IDisposable In disposables
                d.Dispose()
            Next
            ' Runs on every paint, even after an early return, so HeightPlRanking always holds the
            ' current panel height and the host is notified through splitMove.
            Me.HeightPlRanking = Me.PictureBoxRanking.Height
            RaiseEvent splitMove()
        End Try
    End Sub

    ''' <summary>
    ''' Shrinks the given font one point at a time until the measured height of "test" is below half
    ''' of heightPic. Each replaced font is disposed. A For loop's upper bound is evaluated once, so
    ''' a 14-point font is reduced at most 13 times. When the font already fits, the same object is
    ''' returned unchanged.
    ''' </summary>
    Private Function calFontSize(ByVal font As Font, ByVal heightPic As Integer, ByVal e As System.Drawing.Graphics) As Object
        Dim g As Graphics = e
        Dim i As Single
        Dim textSize As SizeF

        Try
            For i = 1 To font.Size - 1
                textSize = g.MeasureString("test", font)
                If textSize.Height < heightPic / 2 Then
                    Exit For
                Else
                    Dim oldFont As Font = font
                    font = New Font(font.FontFamily, font.Size - 1, font.Style)
                    oldFont.Dispose()
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

        Return font
    End Function

    ''' <summary>
    ''' Splits the picture box width evenly over the seven columns and raises any column that is too
    ''' narrow to its minimum. For example, a width of 700 gives 100 each, but a column with a
    ''' minimum of 120 gets 120, so the total can exceed the box. It does nothing until load is
    ''' complete.
    ''' </summary>
    Private Sub ResizePictureBox()
        If bLoaded Then
            Dim i As Single
            Dim tmpColWidth As Double

            Try
                For i = 1 To Me.arrColumnName.Length - 1
                    tmpColWidth = Math.Round(Me.PictureBox.Width / (Me.arrColumnName.Length - 1))

                    If tmpColWidth < arrMinWidthColumn(Math.Round(i)) Then
                        tmpColWidth = arrMinWidthColumn(Math.Round(i))
                    End If
                    Me.oGridList.ColumnWidth(Math.Round(i)) = Math.Round(tmpColWidth)
                    ' Keeps the change label panel as wide as the grid's picture box.
                    PanelChange.Width = PictureBox.Width
                Next
            Catch ex As Exception
                AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Blanks all seven columns of one grid row, including the rank number in column 1, and then
    ''' repaints.
    ''' </summary>
    Private Sub ClearGridRow(ByVal Row As Integer)
        Dim strSymbol As String
        Dim i As Byte

        Try
            strSymbol = oGridList.TextMatrix(Row, 1)

            For i = 1 To arrColumnName.Length - 1
                oGridList.TextMatrix(Row, i) = ""
            Next
            Me.PictureBox.Refresh()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Blanks every data row (3 to RowTable+2), rank numbers included, before a new reply is
    ''' written. The two header rows are left untouched.
    ''' </summary>
    Private Sub ClearGridData()
        Dim row As Byte, col As Byte
        Try
            For row = 3 To RowTable + 2
                For col = 1 To arrColumnName.Length - 1
                    oGridList.TextMatrix(row, col) = ""
                Next
            Next
            Me.PictureBox.Refresh()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the grid layout once. Row 1 holds the main headers and row 2 the sub-headings for
    ''' columns 5 and 6. RowTable data rows follow, each with its alignment and a 1-based rank
    ''' number in column 1.
    ''' </summary>
    Private Sub DrawTable()
        Dim col, row1 As Byte
        Try
            With Me.oGridList
                .CanSelectionRow = False
                .TopPos = 0
                .LeftPos = 0
                .PictureBox = Me.PictureBox
                .AutoScrollBar = True

                .StepFirstRow = 2
                .StepFirstCol = 1

                .PolygonColor = Me.oFontHeaderColor

                .ColumnBorder3D = Border3DStyle.Adjust
                .CanSwapColumn = False
                .Border = True
                .SortStartRow = 1

                .CanResizeColumn = False
                .CanSortByColumn = False
            End With
            For col = 1 To arrColumnName.Length - 1
                ' Every column starts with an equal share of the current picture box width.
                ' ResizePictureBox later applies the minimums.
                oGridList.AddColumn(arrColumnName(col), (Math.Round(Me.PictureBox.Width / (arrColumnName.Length - 1))))
                oGridList.InitialEditColumn(arrColumnName(col), Math.Round(Me.PictureBox.Width / (arrColumnName.Length - 1)))

                oGridList.TextMatrix(1, col) = arrColumnName(col)
                oGridList.ForeColorMatrix(1, col) = Me.oFontHeaderColor
                oGridList.BackColorMatrix(1, col) = Me.oHeadBgColor
                oGridList.FontBoldMatrix(1, col) = True
                oGridList.TextAlignMatrix(1, col) = StockGridList.TextAlign.Center
            Next

            ' The "Net Profit" header in column 5 spans columns 5 and 6, which is why entry 6 of
            ' arrColumnName is empty.
            oGridList.MergeColumnMatrix(1, 5) = 2

            oGridList.AddItem("")
            For row1 = 1 To arrColNumber.Length - 1
                ' Row 2 gets the sub-heading for each listed column. For column 5 that is
                ' arrColumnSubName(5-4) = "QoQy", and for column 6 it is arrColumnSubName(2) =
                ' "Last Quarter".
                oGridList.TextMatrix(2, arrColNumber(row1)) = arrColumnSubName(arrColNumber(row1) - Me.m_ColMeageNum)
                oGridList.ForeColorMatrix(2, arrColNumber(row1)) = Me.oFontHeaderColor
                oGridList.BackColorMatrix(2, arrColNumber(row1)) = Me.oHeadBgColor
                oGridList.FontBoldMatrix(2, arrColNumber(row1)) = True
                oGridList.TextAlignMatrix(2, arrColNumber(row1)) = StockGridList.TextAlign.Center
            Next

            ' The headers of columns 1, 2, 3, 4 and 7 span both header rows, because only columns
            ' 5 and 6 have sub-headings.
            oGridList.MergeRowMatrix(1, 1) = 2
            oGridList.MergeRowMatrix(1, 2) = 2
            oGridList.MergeRowMatrix(1, 3) = 2
            oGridList.MergeRowMatrix(1, 4) = 2
            oGridList.MergeRowMatrix(1, 7) = 2

            For row1 = 3 To RowTable + 2
                oGridList.AddItem("")
                oGridList.TextAlignMatrix(row1, 1) = StockGridList.TextAlign.Center
                oGridList.TextAlignMatrix(row1, 2) = StockGridList.TextAlign.Left

                oGridList.TextAlignMatrix(row1, 3) = StockGridList.TextAlign.Right
                oGridList.TextAlignMatrix(row1, 4) = StockGridList.TextAlign.Right
                oGridList.TextAlignMatrix(row1, 5) = StockGridList.TextAlign.Right
                oGridList.TextAlignMatrix(row1, 6) = StockGridList.TextAlign.Right
                oGridList.TextAlignMatrix(row1, 7) = StockGridList.TextAlign.Center

                ' Row 3 shows rank 1, so the displayed rank is the grid row minus the two header
                ' rows.
                oGridList.TextMatrix(row1, 1) = row1 - 2
            Next

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies one broadcast message to the held data. Messages are dropped when real-time
    ''' permission is off, the text is empty, no query has completed or no symbols are held. Prices
    ''' are updated in place, and only the debounce timer triggers the re-sort and repaint.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Try
            If Not m_permissionRealtime Then
                Return
            End If

            If Text <> "" Then
                If Not FlagGetWs Then Exit Sub

                If dataListSymbol.Count = 0 Then
                    Return
                End If
            Else
                Exit Sub
            End If

            oMsg.DataInMsg(Text)
            Select Case (oMsg.MsgType)
                ' LE updates a listed symbol's Last from the BBYPRC field, then recomputes Chg and
                ' PChg against Prev. For example, Prev 3.52 and Last 3.54 give Chg 0.02 and PChg
                ' of about 0.568. If Prev is 0 and Chg is not, the Double division yields infinity
                ' rather than an error.
                Case "LE"
                    If (indexListSymbol.ContainsKey(oMsg.GetValue(Message.SET_LE.SYMBOL))) Then
                        Dim oldLast As Double = 0.0
                        Dim oSymbol As clsSymbol = dataListSymbol.Item(indexListSymbol.Item(oMsg.GetValue(Message.SET_LE.SYMBOL)))

                        oldLast = oSymbol.Last
                        oSymbol.Last = ChkVal(oMsg.GetValue(Message.SET_LE.BBYPRC))
                        oSymbol.Chg = oSymbol.Last - oSymbol.Prev

                        If oSymbol.Chg <> 0 Then
                            oSymbol.PChg = oSymbol.Chg / oSymbol.Prev * 100
                        Else
                            oSymbol.PChg = 0
                        End If

                        ' Only a real change of Last flags the row and starts the re-sort timer.
                        ' Repeated identical prices cause no work.
                        If (oldLast <> oSymbol.Last) Then
                            oSymbol.newRow = 1
                            If (checktimer = False) Then
                                timerSortData.Start()
                                checktimer = True
                            End If
                        End If
                    End If
                ' IU applies only when the benchmark is "SET". Its value is assigned without
                ' ChkVal, so non-numeric text throws, and the Catch drops the message.
                Case "IU"
                    Dim oldLast As Double = 0.0
                    If SETData.Symbol = "SET" Then
                        With SETData
                            oldLast = .Last
                            .Last = oMsg.GetValue(Message.SET_IU.INDEX)
                            .Chg = .Last - .Prev
                            If .Chg <> 0 Then
                                .PChg = .Chg / .Prev * 100
                            Else
                                .PChg = 0
                            End If
                            If (oldLast <> .Last) Then
                                If (checktimer = False) Then
                                    timerSortData.Start()
                                    checktimer = True
                                End If
                                Call setSETChange()
                            End If
                        End With
                    End If
                ' IS messages carry several indexes. The ALTSRC "A" and SECID pair picks the index
                ' name, which is compared with the benchmark symbol after trimming and
                ' upper-casing. An unmatched code leaves SymbolSET empty, so nothing is updated.
                Case "IS"
                    Dim oldLast As Double = 0.0
                    Dim SymbolSET As String = ""
                    If ((oMsg.GetValue(Message.SET_IS.ALTSRC) = "A") AndAlso (oMsg.GetValue(Message.SET_IS.SECID) = "95")) Then
                        SymbolSET = "SET50"

                    ElseIf ((oMsg.GetValue(Message.SET_IS.ALTSRC) = "A") AndAlso (oMsg.GetValue(Message.SET_IS.SECID) = "90")) Then
                        SymbolSET = "SET100"

                    ElseIf ((oMsg.GetValue(Message.SET_IS.ALTSRC) = "A") AndAlso (oMsg.GetValue(Message.SET_IS.SECID) = "88")) Then
                        SymbolSET = "SETHD"

                    ElseIf ((oMsg.GetValue(Message.SET_IS.ALTSRC) = "A") AndAlso (oMsg.GetValue(Message.SET_IS.SECID) = "89")) Then
                        SymbolSET = "SSET"

                    ElseIf ((oMsg.GetValue(Message.SET_IS.ALTSRC) = "A") AndAlso (oMsg.GetValue(Message.SET_IS.SECID) = "87")) Then
                        SymbolSET = "SETCLMV"

                    ElseIf ((oMsg.GetValue(Message.SET_IS.ALTSRC) = "A") AndAlso (oMsg.GetValue(Message.SET_IS.SECID) = "86")) Then
                        If Not bIsSupportSETTHSIChangeName Then
                            SymbolSET = "SETTHSI"
                        Else
                            SymbolSET = strSETTHSIUseName
                        End If
                    ElseIf ((oMsg.GetValue(Message.SET_IS.ALTSRC) = "A") AndAlso (oMsg.GetValue(Message.SET_IS.SECID) = "85")) Then
                        SymbolSET = "SETWB"

                    ElseIf ((oMsg.GetValue(Message.SET_IS.ALTSRC) = "A") AndAlso (oMsg.GetValue(Message.SET_IS.SECID) = "81")) Then
                        SymbolSET = strSET50FFUseName

                    ElseIf ((oMsg.GetValue(Message.SET_IS.ALTSRC) = "A") AndAlso (oMsg.GetValue(Message.SET_IS.SECID) = "80")) Then
                        SymbolSET = strSET100FFUseName
                    End If

                    If (SETData.Symbol.Trim.ToUpper = SymbolSET.Trim.ToUpper) Then
                        With SETData
                            oldLast = .Last
                            .Last = ChkVal(oMsg.GetValue(Message.SET_IS.LSTIDXVAL))
                            .Chg = .Last - .Prev
                            If .Chg <> 0 Then
                                .PChg = .Chg / .Prev * 100
                            Else
                                .PChg = 0
                            End If
                            If (oldLast <> .Last) Then
                                If (checktimer = False) Then
                                    timerSortData.Start()
                                    checktimer = True
                                End If
                                Call setSETChange()
                            End If
                        End With
                    End If
                ' MIU is handled like IU but applies only when the benchmark symbol is "MAI".
                Case "MIU"
                    Dim oldLast As Double = 0.0
                    If SETData.Symbol = "MAI" Then
                        With SETData
                            oldLast = .Last
                            .Last = oMsg.GetValue(Message.SET_MIU.INDEX)
                            .Chg = .Last - .Prev
                            If .Chg <> 0 Then
                                .PChg = .Chg / .Prev * 100
                            Else
                                .PChg = 0
                            End If
                            If (oldLast <> .Last) Then
                                If (checktimer = False) Then
                                    timerSortData.Start()
                                    checktimer = True
                                End If
                                Call setSETChange()
                            End If
                        End With
                    End If
                Case "SI"
                    ' เพิ่มเช็ค Symbol List ด้วย'
                    If Not SISymbolList.Contains(SETData.Symbol) Then
                        Return
                    End If
                    ' A SecID of 0 means the benchmark has no SI field. Otherwise SecID-1 is cast
                    ' to a Message.SET_SI member, so a SecID of 3 reads the field whose enum value
                    ' is 2.
                    If SETData.SecID <> 0 Then
                        Dim oldLast As Double = 0.0
                        Dim last As Double = 0.0
                        With SETData
                            oldLast = .Last
                            .Last = oMsg.GetValue(CType(.SecID - 1, Message.SET_SI))
                            last = .Last
                            .Chg = .Last - .Prev
                            If .Chg <> 0 Then
                                .PChg = .Chg / .Prev * 100
                            Else
                                .PChg = 0
                            End If
                            If (oldLast <> .Last) Then
                                If (checktimer = False) Then
                                    timerSortData.Start()
                                    checktimer = True
                                End If
                                Call setSETChange()
                            End If
                        End With
                    End If

                Case "IV"

                    If Not IVSymbolList.Contains(SETData.Symbol) Then
                        Return
                    End If
                    If SETData.SecID <> 0 Then
                        Dim oldLast As Double = 0.0
                        Dim idx_value As String = ""
                        Dim idx_value_double As Double = 0.0
                        Dim last As Double = 0.0
                        With SETData
                            oldLast = .Last

                            ' SecIDs 1 to 8 select which IV field to read. Any other SecID leaves
                            ' idx_value empty, so the benchmark stays as it was.
                            Select Case .SecID
                                Case 1
                                    idx_value = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IV.NICB)
                                Case 2
                                    idx_value = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IV.PETRO)
                                Case 3
                                    idx_value = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IV.CEMENT)
                                Case 4
                                    idx_value = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IV.PROPCON)
                                Case 5
                                    idx_value = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IV.PAPRINT)
                                Case 6
                                    idx_value = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IV.AGRO)
                                Case 7
                                    idx_value = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IV.FOOD)
                                Case 8
                                    idx_value = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_IV.TEXTILE)
                            End Select

                            If idx_value <> "" AndAlso IsNumeric(idx_value) Then
                                idx_value_double = CDbl(idx_value)
                            End If
                            ' A missing, non-numeric or zero value is treated as no data, so a
                            ' zero never overwrites the benchmark's Last.
                            If (idx_value_double <> 0) Then

                                last = idx_value_double
                                .Last = last

                                .Chg = .Last - .Prev

                                If .Chg <> 0 Then
                                    .PChg = .Chg / .Prev * 100
                                Else
                                    .PChg = 0
                                End If

                                If (oldLast <> .Last) Then
                                    If (checktimer = False) Then
                                        timerSortData.Start()
                                        checktimer = True
                                    End If
                                    Call setSETChange()
                                End If
                            End If

                        End With
                    End If

            End Select
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns "0" for empty or non-numeric text and otherwise returns the text unchanged. Callers
    ''' assign the result to Double fields, relying on implicit conversion.
    ''' </summary>
    Private Function ChkVal(ByVal Value As String) As String

        If Value = "" OrElse Not IsNumeric(Value) Then
            Value = 0
        Else
            Value = Value
        End If
        Return Value
    End Function

    ''' <summary>
    ''' Sends the query asynchronously with KeyAuth and the fixed code "0125". It disables the
    ''' toolbar and raises EnableLoading, and the completion handler re-enables the toolbar in its
    ''' Finally. The query text must not be empty.
    ''' </summary>
    Private Sub GetWebService(ByVal strSymbol As String)
        Dim strDetail As String
        Try
            ToolStrip1.Enabled = False

            If Not FlagGetWs Then
                Return
            Else
                If strSymbol = "" Then Return
                strDetail = ""
                ws.ReturnValueAsync(KeyAuth, "0125", strSymbol)
                RaiseEvent EnableLoading()
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Trims the text, then returns it if it is numeric and 0 otherwise. The return is untyped, so
    ''' callers get either a String or an Integer.
    ''' </summary>
    Private Function checkValue(ByVal value As String)

        value = value.Trim()
        If (IsNumeric(value)) Then
            Return value
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Shows the benchmark's change in the label and colours it by the sign of Chg. For example, a
    ''' Chg of 5.2 and a PChg of 0.35 show as "5.20(0.35%)", and a Chg of -1.5 shows as "-1.50".
    ''' </summary>
    Private Sub setSETChange()
        Dim colorValue As New Color

        If SETData.Chg > 0 Then
            colorValue = Me.UpColor

        ElseIf (SETData.Chg < 0) Then
            colorValue = Me.DownColor

        Else
            colorValue = Me.NoChgColor
        End If

        LabelSETChange.Text = SETData.Symbol & " Change:"
        LabelSETChange.ForeColor = Me.FontHeaderColor

        Value.Text = (SETData.Chg.ToString("##0.00")) & "(" & (SETData.PChg.ToString("##0.00")) & "%)"
        Value.ForeColor = colorValue

    End Sub

    ''' <summary>
    ''' Handles every query reply. The grid is cleared first, even when the reply is empty or
    ''' failed. Records are separated by "|" and fields by ";". The first record is
    ''' symbol;last;prev;secid and becomes SETData. Every later record is symbol;full
    ''' name;last;prev;two net profit values;quarter;fiscal year;as-of date.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted

        Dim bCheckFirstRow As Boolean = True
        Dim cellValueArr() As String = Nothing

        ClearGridData()

        Try
            Dim oSymbol As clsSymbol = Nothing
            If (e.Result <> "") Then

                ' The sort choice is captured here, so changing comboBoxSort afterwards has no
                ' effect until the next reply.
                CBSort = comboBoxSort.SelectedIndex 'ข้อมูลที่ได้จาก server จะเรียบร้อยแล้ว
                dataListSymbol.Clear()

                Dim allDataParam() As String = e.Result.Split("|"c)

                For index = 0 To UBound(allDataParam)
                    cellValueArr = allDataParam(index).Split(";"c)

                    If index = 0 Then
                        SETData = New clsSymbol
                        With SETData
                            .Symbol = cellValueArr(0)
                            ' Chg is computed from the raw fields with CDbl before checkValue
                            ' cleans them, so non-numeric prices throw here. The Catch then skips
                            ' sortDataList and the grid stays cleared. For example,
                            ' "SET;1500;1490;0" gives Chg 10 and PChg of about 0.671.
                            .Chg = CDbl(cellValueArr(1)) - CDbl(cellValueArr(2))
                            If .Chg <> 0 Then
                                .PChg = .Chg / cellValueArr(2) * 100
                            Else
                                .PChg = 0
                            End If
                            .Last = (checkValue(cellValueArr(1)))
                            .Prev = checkValue(cellValueArr(2))
                            .SecID = cellValueArr(3)
                        End With
                        setSETChange()

                    Else
                        oSymbol = New clsSymbol
                        With oSymbol
                            .Symbol = cellValueArr(0)
                            .FullSymbol = cellValueArr(1)
                            .Chg = CDbl(cellValueArr(2)) - CDbl(cellValueArr(3))
                            If .Chg <> 0 Then
                                .PChg = .Chg / cellValueArr(3) * 100
                            Else
                                .PChg = 0
                            End If
                            .newRow = 0
                            .Last = (checkValue(cellValueArr(2)))
                            .Prev = (checkValue(cellValueArr(3)))
                            .NetProfitQ = (checkValue(cellValueArr(4)))
                            .NetProfitQNow = (checkValue(cellValueArr(5)))
                            .Quarter = checkValue(cellValueArr(6))
                            .CurrFiscal = (checkValue(cellValueArr(7)))
                            .AsofDate = (cellValueArr(8))
                        End With
                        dataListSymbol.Add(oSymbol)
                    End If

                Next index
            End If
            ' Also runs for an empty reply, where dataListSymbol was not cleared, so the previous
            ' symbols are written back into the cleared grid.
            Call sortDataList()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' Runs after success or failure. It scrolls the grid back to the top, marks requests
            ' as allowed again, repaints both views and re-enables the toolbar.
            PictureBox.Focus()

            RaiseEvent Disableloading()

            oGridList.VScorllBar.Value = 0
            oGridList.VScorllBar.Refresh()
            oGridList.StartRow = oGridList.VScorllBar.Value

            PictureBox.Refresh()

            bNewRequestSymbol = False
            FlagGetWs = True
            PictureBoxRanking.Refresh()
            ToolStrip1.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Lets every held symbol recompute its own cell colours, whether or not it is currently shown.
    ''' </summary>
    Private Sub setTextColorList()
        Try
            For i As Integer = 0 To dataListSymbol.Count - 1
                Dim oClsDataSymbol = dataListSymbol.Item(i)
                oClsDataSymbol.RefreshTextData(Me)
            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts all symbols by PChg and writes the first RowTable positions into the grid. In
    ''' descending mode, only symbols whose PChg exceeds the benchmark's are written, and any other
    ''' position gets an empty record. Ascending mode does the reverse. Because the list is sorted
    ''' in the same direction as the test, the shown rows form an unbroken block from the top. For
    ''' example, with a benchmark of 0.5%, A at 2.0, B at 0.8 and C at 0.3 fill ranks 1 and 2, and
    ''' countDataShow is 2.
    ''' </summary>
    Private Sub sortDataList()
        Dim boolSort As Boolean = False
        Dim oClsDataSymbol As clsSymbol

        Try
            'Check Descending
            If (dataListSymbol.Count > 0) Then

                boolSort = False
                If CBSort = 0 Then
                    boolSort = True
                Else
                    boolSort = False
                End If

                indexListSymbol.Clear()
                TypeSortDesc = boolSort
                dataListSymbol.Sort(AddressOf SortList)

                countDataShow = 0
                For i As Integer = 0 To dataListSymbol.Count - 1
                    oClsDataSymbol = dataListSymbol(i)
                    If i < Me.RowTable Then
                        ' Clears the changed-row flag that DataIn set, once the row has been
                        ' redrawn from current data.
                        If oClsDataSymbol.newRow <> 0 AndAlso oClsDataSymbol.newRow <> "" Then
                            oClsDataSymbol.newRow = 0
                        End If
                        If (boolSort) Then

                            If (SETData.PChg < oClsDataSymbol.PChg) Then
                                oClsDataSymbol.Row = i + 1
                                oClsDataSymbol.AddDataToGrid(Me)
                                countDataShow = countDataShow + 1
                            Else
                                ' An empty clsSymbol with only Row set is written, so the grid row
                                ' no longer shows whatever symbol held that position before.
                                Dim oSymObj As New clsSymbol
                                oSymObj.Row = i + 1
                                oSymObj.AddDataToGrid(Me)
                            End If
                        Else
                            If SETData.PChg > oClsDataSymbol.PChg Then
                                oClsDataSymbol.Row = i + 1
                                oClsDataSymbol.AddDataToGrid(Me)
                                countDataShow = countDataShow + 1
                            Else
                                Dim oSymObj As New clsSymbol
                                oSymObj.Row = i + 1
                                oSymObj.AddDataToGrid(Me)
                            End If
                        End If
                    End If

                    ' Every symbol is indexed, including those beyond RowTable, so DataIn can
                    ' update symbols that are not currently visible.
                    If indexListSymbol.ContainsKey(oClsDataSymbol.Symbol) = True Then
                        indexListSymbol.Item(oClsDataSymbol.Symbol) = i
                    Else
                        indexListSymbol.Add(oClsDataSymbol.Symbol, i)
                    End If
                Next
            End If
            SetDateColor()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            flagCheckLoad = True
            Me.PictureBox.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Comparison for List.Sort. When TypeSortDesc is True the larger PChg comes first, and
    ''' otherwise the values are swapped so the smaller comes first. Equal values fall back to
    ''' symbol order. For example, in descending mode x = 1.2 and y = -0.5 return -1, which puts x
    ''' first. The zero branches give the same result as a plain numeric compare.
    ''' </summary>
    Private Function SortList(ByVal x As clsSymbol, ByVal y As clsSymbol) As Integer
        If TypeSortDesc = True Then
            Try

                Dim xx As Double = x.PChg
                Dim yy As Double = y.PChg
                Dim i As Integer

                If (yy = 0) Then
                    If (xx = 0) Then
                        i = yy.CompareTo(xx) 'asc
                        If i <> 0 Then
                            Return i
                        Else
                            Return x.Symbol.CompareTo(y.Symbol)
                        End If
                    ElseIf xx > 0 Then
                        Return -1
                    Else
                        Return 1
                    End If
                ElseIf (xx = 0) AndAlso (yy > 0) Then
                    Return 1
                ElseIf (xx = 0) AndAlso (yy < 0) Then
                    Return -1
                Else
                    i = yy.CompareTo(xx) 'asc
                    If i <> 0 Then
                        Return i
                    Else
                        Return x.Symbol.CompareTo(y.Symbol)
                    End If
                End If

            Catch ex As Exception
            End Try
        Else
            Try

                Dim xx As Double = y.PChg
                Dim yy As Double = x.PChg
                Dim i As Integer

                If (yy = 0) Then
                    If (xx = 0) Then
                        i = yy.CompareTo(xx) 'asc
                        If i <> 0 Then
                            Return i
                        Else
                            Return x.Symbol.CompareTo(y.Symbol)
                        End If
                    ElseIf xx > 0 Then
                        Return -1
                    Else
                        Return 1
                    End If
                ElseIf (xx = 0) AndAlso (yy > 0) Then
                    Return 1
                ElseIf (xx = 0) AndAlso (yy < 0) Then
                    Return -1
                Else
                    i = yy.CompareTo(xx) 'asc
                    If i <> 0 Then
                        Return i
                    Else
                        Return x.Symbol.CompareTo(y.Symbol)
                    End If
                End If

            Catch ex As Exception
                AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
            End Try
        End If

        ' Reached only when a comparison throws, for example on a Nothing symbol. Returning 0
        ' makes that pair count as equal.
        Return 0
    End Function

    Private Sub ucComparativeRelativeStrength_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Only handles clicks when a query is not pending. A right-click raises OpenWith with the
    ''' symbol in column 2 of a data row, or an empty string on a header or blank row. A left-click
    ''' on a non-empty symbol cell raises Drag with the symbol and its current text colour.
    ''' </summary>
    Private Sub PictureBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox.MouseDown
        Dim Row As Integer
        Dim Col As Integer
        Try
            RaiseEvent Activated()
            If oGridList Is Nothing Then Exit Sub
            If Not FlagGetWs Then Exit Sub

            If oGridList.OnMouseDown(e.X, e.Y) Then

                Row = oGridList.RowSel
                Col = oGridList.ColSel

                If e.Button = MouseButtons.Right Then
                    If (Not oGridList Is Nothing) AndAlso (Not oGridList.TextMatrix(Row, 2) = "" And Row > 2) Then
                        RaiseEvent OpenWith(oGridList.TextMatrix(Row, 2))
                    Else
                        RaiseEvent OpenWith("")
                    End If

                End If

                ' Rows 1 and 2 are headers, so clicks there do nothing further.
                If Row < 3 Then Exit Sub
                If Col = 2 Then


                    If e.Button = MouseButtons.Left Then
                        If Not oGridList Is Nothing Then
                            If (Not oGridList.TextMatrix(Row, Col) = "") AndAlso (Not oGridList.TextMatrix(Row, Col) = "Enter") Then
                                RaiseEvent Drag(oGridList.TextMatrix(Row, Col), oGridList.ForeColorMatrix(Row, Col))
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub PictureBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox.Resize
        Call ResizePictureBox()
    End Sub

    Private Sub buttonInfographic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonInfographic.CheckedChanged

    End Sub

    ''' <summary>
    ''' Flips the visibility flag and applies it, collapsing or restoring the ranking panel.
    ''' </summary>
    Private Sub buttonInfographic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonInfographic.Click
        RaiseEvent Activated()
        Me.isOnOff = Not Me.isOnOff
        SetShowGraph(Me.isOnOff)
    End Sub

    ''' <summary>
    ''' Takes a String. CBool accepts "True" or "False" (which is what a Boolean argument becomes)
    ''' as well as numeric text. Collapsing Panel1 hides the ranking. The share button is only
    ''' toggled when showFacebookBt allows it. ItemChange is raised in Finally, so the host is
    ''' notified even when an error occurred.
    ''' </summary>
    Public Sub SetShowGraph(ByVal FlagShow As String)

        Try
            If CBool(FlagShow) Then
                Me.buttonInfographic.Checked = True
                Me.SplitCon.Panel1Collapsed = False
                Me.buttonInfographic.Text = "On"
                If showFacebookBt Then
                    Me.ToolStripButton1.Enabled = True
                End If
                Me.buttonInfographic.ForeColor = Color.Green
            Else
                Me.buttonInfographic.Checked = False
                Me.SplitCon.Panel1Collapsed = True
                Me.buttonInfographic.Text = "Off"
                If showFacebookBt Then
                    Me.ToolStripButton1.Enabled = False
                End If
                Me.buttonInfographic.ForeColor = Color.Red
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            RaiseEvent ItemChange(True)
        End Try

    End Sub

    ''' <summary>
    ''' Draws an arrow in the custom cell by comparing columns 5 and 6 of grid row Row+2, since Row
    ''' here excludes the two header rows. When column 5 is larger, a down-coloured arrow points
    ''' down; otherwise, including ties, an up-coloured arrow points up. Nothing is drawn when
    ''' either cell is non-numeric.
    ''' </summary>
    Private Sub oGridList_CustomDraw(ByVal Row As Integer, ByVal Col As Integer, ByVal Rect As System.Drawing.Rectangle, ByRef G As System.Drawing.Graphics) Handles oGridList.CustomDraw
        Try
            Dim myDownColorBrush As New SolidBrush(Me.DownColor)
            Dim myUpColorBrush As New SolidBrush(Me.UpColor)
            Dim myDownColorPen As New Pen(Me.DownColor, 5)
            Dim myUpColorPen As New Pen(Me.UpColor, 5)
            myDownColorPen.EndCap = LineCap.ArrowAnchor
            myUpColorPen.EndCap = LineCap.ArrowAnchor
            G.SmoothingMode = SmoothingMode.HighQuality
            G.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
            G.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

            Dim strPChg As String = oGridList.TextMatrix(Row + 2, 5)
            Dim strOldPChg As String = oGridList.TextMatrix(Row + 2, 6)

            If IsNumeric(strPChg) And IsNumeric(strOldPChg) Then
                If CDbl(strPChg) > CDbl(strOldPChg) Then
                    G.DrawLine(myDownColorPen, Rect.X + CInt(Rect.Width / 2), Rect.Y + 2, Rect.X + CInt(Rect.Width / 2), Rect.Y + Rect.Height - 2)
                Else
                    G.DrawLine(myUpColorPen, Rect.X + CInt(Rect.Width / 2), Rect.Y + Rect.Height - 2, Rect.X + CInt(Rect.Width / 2), Rect.Y + 2)
                End If
            End If
            myDownColorBrush.Dispose()
            myUpColorBrush.Dispose()
            myDownColorPen.Dispose()
            myUpColorPen.Dispose()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Sends the same query format as the first load. Changing the combos alone never requests
    ''' data; only this button does.
    ''' </summary>
    Private Sub buttonGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonGo.Click
        Try
            RaiseEvent Activated()
            Call Me.GetWebService(comboBoxMarket.Text + "|" + periodTimeList(Me.comboBoxPeriod.SelectedIndex).Name)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("LE,U;3.54;30;3.54;3.54;30;9:55:26;11;3.540;3.520;.02;.56818;0;2983;.16;18835;.0007;6669.4;;0;0;0;0,EOF")
        DataIn("LE,PE;3.54;30;3.54;3.54;30;9:55:26;11;3.540;3.520;.02;.56818;0;2983;.16;18835;.0007;6669.4;;0;0;0;0,EOF")
        DataIn("LE,PERM;3.54;30;3.54;3.54;30;9:55:26;11;3.540;3.520;.02;.56818;0;2983;.16;18835;.0007;6669.4;;0;0;0;0,EOF")
        DataIn("LE,NCL;3.54;30;3.54;3.54;30;9:55:26;11;3.540;3.520;.02;.56818;0;2983;.16;18835;.0007;6669.4;;0;0;0;0,EOF")
        DataIn("LE,SALEE;3.54;30;3.54;3.54;30;9:55:26;11;3.540;3.520;.02;.56818;0;2983;.16;18835;.0007;6669.4;;0;0;0;0,EOF")
        DataIn("LE,FVC;3.54;30;3.54;3.54;30;9:55:26;11;3.540;3.520;.02;.56818;0;2983;.16;18835;.0007;6669.4;;0;0;0;0,EOF")
        DataIn("LE,CHARAN;3.54;30;3.54;3.54;30;9:55:26;11;3.540;3.520;.02;.56818;0;2983;.16;18835;.0007;6669.4;;0;0;0;0,EOF")
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call sortDataList()
        Me.PictureBox.Refresh()
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread. Invoke blocks until the sort and repaint finish on the UI
    ''' thread. The timer is then stopped, and checktimer is cleared in Finally so the next price
    ''' change can start it again.
    ''' </summary>
    Private Sub timerSortData_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New doProcessHandler(AddressOf _doProcessHandler))
            Else
                _doProcessHandler()
            End If

            timerSortData.Stop()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            checktimer = False
        End Try
    End Sub
    ''' <summary>
    ''' Re-sorts, which also repaints the grid in sortDataList's Finally, and then repaints the
    ''' ranking view.
    ''' </summary>
    Private Sub _doProcessHandler()
        Call sortDataList()
        Me.PictureBoxRanking.Refresh()
    End Sub



    Private Sub Chart1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Chart1.MouseDown
        RaiseEvent Activated()
    End Sub

    Private Sub LabelSETChange_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent Activated()
    End Sub

    Private Sub ToolStrip1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStrip1.MouseDown
        RaiseEvent Activated()

    End Sub

    ''' <summary>
    ''' Returns focus to the grid picture box after any combo closes, so mouse wheel scrolling goes
    ''' to the grid again.
    ''' </summary>
    Private Sub comboBoxMarket_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboBoxMarket.DropDownClosed, comboBoxSort.DropDownClosed, comboBoxPeriod.DropDownClosed
        Me.PictureBox.Focus()
    End Sub

    ''' <summary>
    ''' Tells the host a setting changed. It is suppressed before load, so selecting defaults during
    ''' setup raises nothing.
    ''' </summary>
    Private Sub comboBoxMarket_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles comboBoxMarket.SelectedIndexChanged, comboBoxSort.SelectedIndexChanged, comboBoxPeriod.SelectedIndexChanged
        If bLoaded Then
            RaiseEvent ItemChange(True)
        End If
    End Sub

    ''' <summary>
    ''' Clicking the ranking view activates the control, raises OpenWith with no symbol and returns
    ''' focus to the grid.
    ''' </summary>
    Private Sub PictureBoxRanking_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBoxRanking.MouseDown
        RaiseEvent Activated()
        RaiseEvent OpenWith("")
        Me.PictureBox.Focus()
    End Sub

    ''' <summary>
    ''' Nothing is drawn before load, because the fonts and data are not ready.
    ''' </summary>
    Private Sub PictureBoxRanking_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBoxRanking.Paint
        If Not bLoaded Then Exit Sub

        drawingRanking(e.Graphics)
    End Sub

    ''' <summary>
    ''' A resize forces a repaint, which re-fits the fonts to the new height and stores that height
    ''' in HeightPlRanking.
    ''' </summary>
    Private Sub PictureBoxRanking_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxRanking.Resize
        Try
            PictureBoxRanking.Refresh()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub


    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim fileName As String = "images.jpg"
        Dim imgPath As String = System.IO.Path.GetFullPath(fileName)
        Dim readFile As System.IO.FileInfo = New System.IO.FileInfo(fileName)
        Dim imgReader As System.IO.StreamReader = readFile.OpenText()
        Dim imgString As String = imgReader.ReadToEnd()
        readFile = Nothing
        Dim uri As String = String.Format(
    "https://graph.facebook.com/me/photos?message={0}&access_token={1}",
    "test",
    "YOUR_ACCESS_TOKEN")


        'here I use webclient to upload file

        Dim wc As New System.Net.WebClient

        wc.UploadFile(uri, "POST", imgPath)
    End Sub

    ''' <summary>
    ''' Forwards wheel events to the grid, which scrolls its rows.
    ''' </summary>
    Private Sub ucComparativeRelativeStrength_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If Not oGridList Is Nothing Then
            oGridList.OnMouseWheel(sender, e)
        End If
    End Sub

    Private Sub ToolStripButton1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DataIn("LE,2S;99999.00;500;0.63;0.63;500;9:55:27;32;.630;.620;.01;1.6129;0;716;.81;61389.6;0;3885.4;;0;0;0;0,EOF")

    End Sub

#Region "copyImage"

    ''' <summary>
    ''' Returns a Base64 PNG of the control as it appears on screen. The capture starts at the
    ''' control's top-left screen point with the control's full size, and anything beyond the bitmap
    ''' is clipped. The bitmap is as wide as the ranking view and as tall as the ranking, toolbar
    ''' and change panel combined. Windows overlapping the control appear in the capture. On error
    ''' the result is an empty string.
    ''' </summary>
    Public Function CopyFromScreenImage() As String
        Dim Str64 As String = ""
        Dim _img As New Bitmap(PictureBoxRanking.Width, PictureBoxRanking.Height + ToolStrip1.Height + PanelChange.Height)
        Dim memStream As New MemoryStream
        Try

            Dim pps As Point = Me.PointToScreen(Point.Empty)
            Dim _g As Graphics = Graphics.FromImage(_img)

            _g.CopyFromScreen(New Point(pps.X, pps.Y), Point.Empty, Me.Bounds.Size)
            _g.InterpolationMode = Drawing2D.InterpolationMode.Default
            _g.SmoothingMode = Drawing2D.SmoothingMode.Default
            _g.TextRenderingHint = Drawing.Text.TextRenderingHint.SystemDefault
            _g.Dispose()

            _img.Save(memStream, Imaging.ImageFormat.Png)
            Str64 = Convert.ToBase64String(memStream.ToArray())

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            _img.Dispose()
            memStream.Close()
            memStream.Dispose()
        End Try
        Return Str64
    End Function

#End Region
    Public Event ShareFB(ByVal str As String, ByVal imgStr As String)
    ''' <summary>
    ''' Captures the control and raises ShareFB with a fixed caption and the Base64 image, leaving
    ''' the sending to the host.
    ''' </summary>
    Private Sub Graph_ShareFB()
        Dim str64 As String = CopyFromScreenImage()
        RaiseEvent ShareFB("Feature Comparative Relative Strength dravaLix", str64)

    End Sub
    ''' <summary>
    ''' The share button activates the control and then hands the captured image to the host.
    ''' </summary>
    Private Sub ToolStripButton1_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        RaiseEvent Activated()
        Call Graph_ShareFB()

    End Sub

    Private Sub SplitContainer1_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles SplitCon.SplitterMoved
        If Not bLoaded Then Exit Sub

    End Sub

    ''' <summary>
    ''' A click on any label, the change panel or the value text only marks the control as active
    ''' for the host.
    ''' </summary>
    Private Sub labelMarket_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles labelMarket.Click, labelSort.Click, labelPeriod.Click, labelInfographic.Click, PanelChange.Click, LabelSETChange.Click, Value.Click
        RaiseEvent Activated()
    End Sub
End Class
