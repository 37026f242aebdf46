' Keeps a list of pages, each a list of clsWarrantColumn, and shows one page at a time in a
' StockGridList drawn on PictureBox1: grid column 1 holds the captions and warrant i of the page
' sits in grid column i + 2. Nothing is drawn or asked for until LoadControl sets bLoaded; from
' then on GetPage sends the page's symbols to the web service and ws_ReturnValueCompleted fills
' the same list objects and calls PaintAll. PaintAll rewrites every cell of the page shown from
' the column objects and asks each loaded one for its Measures. DataIn changes only Last and
' UnderlyingLast and then repaints. Clicks open the symbol box or the text box, and CommitEdit
' stores the entry and raises ItemChanged.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.Warrant

''' <summary>
''' The multi-page warrant board: each page holds a few warrants side by side (one grid column
''' each, the captions in column 1), with the warrant's and its underlying's prices, its terms and
''' the measures that 010 libWarrant works out. A click on a warrant's Symbol cell opens the symbol
''' box, on its Trading Day, Dividend or Risk Free cell a text box; each entry goes to the host
''' with ItemChanged to be saved in the page's matrix parameters. A page loads with Cmd 0168
''' (param: the page's warrants, ";"-separated); the real-time LE (warrants and underlyings) and IS
''' (an index underlying) messages that the host passes to DataIn keep the prices current.
''' </summary>
Public Class wcWarrant
    Inherits UserControl

    Public Event Activated()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    ''' <summary>
    ''' Raised on a left click of a Symbol or Underlying cell that does not open an editor, which is
    ''' always the Underlying row, and the Symbol row while a request waits; Color is that cell's
    ''' fore colour.
    ''' </summary>
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    ''' <summary>
    ''' Raised on any right click on a cell; Symbol is the cell's text on the Symbol or Underlying
    ''' rows of a warrant column, else "".
    ''' </summary>
    Public Event OpenWith(ByVal Symbol As String)
    ''' <summary>
    ''' Col carries the warrant's 0-based index in its page, not the grid column: grid column 2 is
    ''' sent as 0.
    ''' </summary>
    Public Event ItemChanged(ByVal Page As Integer, ByVal Col As Single, ByVal Name As String, ByVal Value As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    ''' <summary>
    ''' Always raised with False.
    ''' </summary>
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Raised just before each request with the page's symbols joined by ";", blanks included.
    ''' </summary>
    Public Event StartGetWS(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Raised after every reply, failed ones included, with an empty symbol.
    ''' </summary>
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>The board's rows; RowUnderlying is the row whose double-click opens a chart.</summary>
    Private ReadOnly arrCaptions() As String = {"Symbol", "Last", "%Chg", "Underlying", "Und. Last", "Und. %Chg", "Exercise", "Ratio", "Expiry",
        "Days Left", "Volume", "Trading Day", "Dividend %", "Risk Free %", "Volatility %", "BS Value", "Premium on BS %", "All-in Premium %",
        "Gearing", "Delta", "Elasticity", "In/Out Money"}
    ''' <summary>
    ''' Grid rows are 1-based and row r shows arrCaptions(r - 1). So RowTradingDay 12 is "Trading
    ''' Day" at index 11, and RowUnderlying 4 is "Underlying" at index 3.
    ''' </summary>
    Private Const RowSymbol As Integer = 1, RowUnderlying As Integer = 4, RowTradingDay As Integer = 12, RowDividend As Integer = 13, RowRiskFree As Integer = 14
    ''' <summary>The host's names of the matrix parameters (069 resModuleProperty).</summary>
    Private Const ParamSymbol As String = "TEXT_SYMBOL_LIST", ParamTradingDay As String = "TEXT_TRADING_DAY",
        ParamDividend As String = "TEXT_DIVIDEND", ParamRiskFree As String = "TEXT_RISK_FREE_RATE"

    ''' <summary>
    ''' Its asynchronous call ends in ws_ReturnValueCompleted.
    ''' </summary>
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service()
    ''' <summary>
    ''' The editors are children of this box, so the cell rectangles the grid gives serve as their
    ''' bounds directly.
    ''' </summary>
    Private WithEvents PictureBox1 As New PictureBox With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' BuildGrid may put a new grid here; being WithEvents, the handlers below follow the new
    ''' instance.
    ''' </summary>
    Private WithEvents oGridList As New StockGridList
    Private WithEvents cboSymbol As New ComboBox With {.Visible = False}
    Private WithEvents txtValue As New TextBox With {.Visible = False}
    ''' <summary>
    ''' One instance serves every column. Measures reads GetDelta, which takes no arguments, right
    ''' after GetBlackSholesC for the same warrant, so those two calls must stay together.
    ''' </summary>
    Private ReadOnly oLib As New libWarrant
    ''' <summary>
    ''' Never empty: the constructor adds one page, InnitialPages adds at least one, and RemovePage
    ''' refuses to remove the last.
    ''' </summary>
    Private ReadOnly lstPages As New List(Of List(Of clsWarrantColumn))
    ''' <summary>
    ''' Kept within lstPages. SetPageIndex checks it, RemovePage clamps it, and LoadSymbolList adds
    ''' pages before pointing it past the end.
    ''' </summary>
    Private intPageIndex As Integer
    ''' <summary>The cell the symbol box or text box edits.</summary>
    Private intEditRow, intEditCol As Integer
    ''' <summary>
    ''' Set only by LoadControl. Before that, page and property changes are stored but no grid is
    ''' built, painted or requested.
    ''' </summary>
    Private bLoaded As Boolean
    ''' <summary>
    ''' Cleared by GetPage and restored in the reply's Finally. While it is False, clicks and Space
    ''' open no editor.
    ''' </summary>
    Private m_FlagGetWs As Boolean = True
    Private m_DisplayVolume As Boolean
    Private m_AutoComplete As Boolean
    ''' <summary>
    ''' Empty until the host sets CurrentDate; Today then falls back to DateNow and then to the
    ''' machine's date.
    ''' </summary>
    Private m_CurrentDate As String = ""

    Private m_BgColor As Color = Color.Black
    Private m_GridColor As Color = Color.DimGray
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "Arial"
    Private m_UpColor As Color = Color.Lime
    Private m_NoChgColor As Color = Color.Yellow
    Private m_DownColor As Color = Color.Red
    Private m_NormalColor As Color = Color.White
    Private m_PrevColor As Color = Color.White
    Private m_VolumeColor As Color = Color.Green
    Private m_DateTimeColor As Color = Color.White
    Private m_CeilingColor As Color = Color.Cyan
    Private m_FloorColor As Color = Color.Magenta
    Private m_HeaderBgColor As Color = Color.FromArgb(40, 40, 40)
    Private m_SubHeaderBgColor As Color = Color.FromArgb(25, 25, 25)
    Private m_FontHeaderColor As Color = Color.White

    ''' <summary>
    ''' Sent as the first argument of each service call.
    ''' </summary>
    Public Property KeyAuth As String = ""
    ''' <summary>
    ''' When True, DataIn flashes each cell it changed.
    ''' </summary>
    Public Property Flash As Boolean
    ''' <summary>
    ''' When True, ShownDate writes the expiry year plus 543.
    ''' </summary>
    Public Property booBudistDate As Boolean
    ''' <summary>The server's date when the window opened; CurrentDate follows it.</summary>
    Public Property DateNow As String = ""

    ''' <summary>
    ''' CurrentPage must be valid before the host sets any pages, so one page of one blank warrant
    ''' is made here.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.Controls.Add(PictureBox1)
        PictureBox1.Controls.Add(cboSymbol)
        PictureBox1.Controls.Add(txtValue)
        lstPages.Add(New List(Of clsWarrantColumn) From {New clsWarrantColumn})
    End Sub

#Region "Properties"
    ''' <summary>
    ''' BuildGrid replaces the grid when a page of another width is shown, so read this again after
    ''' a page change rather than keeping the old instance.
    ''' </summary>
    Public ReadOnly Property gridlist As StockGridList
        Get
            Return oGridList
        End Get
    End Property
    Public ReadOnly Property PictureBox As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property
    ''' <summary>The symbol box; the host fills its list and its auto-complete source.</summary>
    Public ReadOnly Property Combobox As ComboBox
        Get
            Return cboSymbol
        End Get
    End Property

    ''' <summary>False while a page's request waits for its reply.</summary>
    Public ReadOnly Property FlagGetWs As Boolean
        Get
            Return m_FlagGetWs
        End Get
    End Property

    ''' <summary>The warrants and underlyings of the page shown, whose LE messages the host passes on.</summary>
    Public ReadOnly Property ListOfSymbols As List(Of String)
        Get
            ' Warrants and underlyings in the order met, each once. Two warrants on the same
            ' underlying give three symbols.
            Dim lst As New List(Of String)
            For Each o As clsWarrantColumn In CurrentPage
                If o.Symbol <> "" AndAlso Not lst.Contains(o.Symbol) Then lst.Add(o.Symbol)
                If o.Underlying <> "" AndAlso Not lst.Contains(o.Underlying) Then lst.Add(o.Underlying)
            Next
            Return lst
        End Get
    End Property

    ''' <summary>The date the measures count the time to expiry from.</summary>
    Public Property CurrentDate As String
        Get
            Return m_CurrentDate
        End Get
        Set(ByVal value As String)
            ' An unchanged date returns at once and does not repaint.
            If value = m_CurrentDate Then Exit Property
            m_CurrentDate = value
            PaintAll()
        End Set
    End Property

    ''' <summary>True shows the volume in board lots, False in shares.</summary>
    Public Property DisplayVolume As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal value As Boolean)
            ' Repaints even when the value is unchanged.
            m_DisplayVolume = value
            PaintAll()
        End Set
    End Property

    Public Property AutoComplete As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            m_AutoComplete = value
            ' The host fills cboSymbol's AutoCompleteCustomSource; False turns suggestions off.
            cboSymbol.AutoCompleteSource = If(value, AutoCompleteSource.CustomSource, AutoCompleteSource.None)
            cboSymbol.AutoCompleteMode = If(value, AutoCompleteMode.SuggestAppend, AutoCompleteMode.None)
        End Set
    End Property

    ''' <summary>
    ''' This setter and the ones below pass straight to the service proxy. They must be set before
    ''' LoadControl, which sends the first request at once.
    ''' </summary>
    Public Property URL As String
        Get
            Return ws.Url
        End Get
        Set(ByVal value As String)
            ws.Url = value
        End Set
    End Property
    Public WriteOnly Property SetIProxy As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
        End Set
    End Property
    Public WriteOnly Property SetMyTimeOut As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value
        End Set
    End Property
    Public WriteOnly Property SetMySoapVersion As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion As System.Version
        Set(ByVal value As System.Version)
            ws.MyHttpVersion = value
        End Set
    End Property

    ''' <summary>
    ''' This setter and the other colour and font setters repaint. PaintAll does nothing before
    ''' loading, so values set early only show on the first paint.
    ''' </summary>
    Public Property BgColor As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            m_BgColor = value
            PaintAll()
        End Set
    End Property
    Public Property GridColor As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            m_GridColor = value
            PaintAll()
        End Set
    End Property
    Public Property FontSize As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            PaintAll()
        End Set
    End Property
    Public Property FontName As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            PaintAll()
        End Set
    End Property
    Public Property UpColor As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            m_UpColor = value
            PaintAll()
        End Set
    End Property
    Public Property NoChgColor As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Color)
            m_NoChgColor = value
            PaintAll()
        End Set
    End Property
    Public Property DownColor As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            m_DownColor = value
            PaintAll()
        End Set
    End Property
    Public Property NormalColor As Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As Color)
            m_NormalColor = value
            PaintAll()
        End Set
    End Property
    Public Property PrevColor As Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal value As Color)
            m_PrevColor = value
            PaintAll()
        End Set
    End Property
    Public Property VolumeColor As Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As Color)
            m_VolumeColor = value
            PaintAll()
        End Set
    End Property
    Public Property DateTimeColor As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As Color)
            m_DateTimeColor = value
            PaintAll()
        End Set
    End Property
    Public Property CeilingColor As Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As Color)
            m_CeilingColor = value
            PaintAll()
        End Set
    End Property
    Public Property FloorColor As Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As Color)
            m_FloorColor = value
            PaintAll()
        End Set
    End Property
    Public Property HeaderBgColor As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            m_HeaderBgColor = value
            PaintAll()
        End Set
    End Property
    Public Property SubHeaderBgColor As Color
        Get
            Return m_SubHeaderBgColor
        End Get
        Set(ByVal value As Color)
            m_SubHeaderBgColor = value
            PaintAll()
        End Set
    End Property
    Public Property FontHeaderColor As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            m_FontHeaderColor = value
            PaintAll()
        End Set
    End Property
    ''' <summary>
    ''' Kept on the grid; BuildGrid copies it to any new grid.
    ''' </summary>
    Public Property FlashColor As Color
        Get
            Return oGridList.FlashColor
        End Get
        Set(ByVal value As Color)
            oGridList.FlashColor = value
        End Set
    End Property
    ''' <summary>
    ''' These colours live on the editors themselves and survive grid rebuilds.
    ''' </summary>
    Public Property TextBoxBgColor As Color
        Get
            Return txtValue.BackColor
        End Get
        Set(ByVal value As Color)
            txtValue.BackColor = value
        End Set
    End Property
    Public Property TextBoxForeColor As Color
        Get
            Return txtValue.ForeColor
        End Get
        Set(ByVal value As Color)
            txtValue.ForeColor = value
        End Set
    End Property
    Public Property ComboBoxBgColor As Color
        Get
            Return cboSymbol.BackColor
        End Get
        Set(ByVal value As Color)
            cboSymbol.BackColor = value
        End Set
    End Property
    Public Property ComboBoxForeColor As Color
        Get
            Return cboSymbol.ForeColor
        End Get
        Set(ByVal value As Color)
            cboSymbol.ForeColor = value
        End Set
    End Property
#End Region

#Region "Pages"
    Private ReadOnly Property CurrentPage As List(Of clsWarrantColumn)
        Get
            ' Every read goes through intPageIndex, so changing the index changes what all
            ' painting, editing and DataIn act on.
            Return lstPages(intPageIndex)
        End Get
    End Property

    Private Shared Function NewPage(ByVal intColumns As Integer) As List(Of clsWarrantColumn)
        ' At least one warrant: NewPage(0) gives one blank column.
        Return Enumerable.Range(0, Math.Max(intColumns, 1)).Select(Function(i) New clsWarrantColumn).ToList()
    End Function

    ''' <summary>Starts over with the given number of pages, each of the given number of warrants.</summary>
    Public Sub InnitialPages(ByVal intPages As Integer, ByVal intColumns As Integer)
        ' Drops every page with its loaded figures and entries; no request is sent here.
        lstPages.Clear()
        For i As Integer = 1 To Math.Max(intPages, 1)
            lstPages.Add(NewPage(intColumns))
        Next
        intPageIndex = 0
        ' Only the grid is rebuilt; the new pages stay empty until LoadSymbolList fills them.
        If bLoaded Then BuildGrid()
    End Sub

    ''' <summary>A page after the last, as wide as the last (the host's page has as many matrices).</summary>
    Public Sub AddPage()
        ' Copies the width of the last page, whatever page is shown.
        lstPages.Add(NewPage(lstPages(lstPages.Count - 1).Count))
    End Sub

    Public Sub RemovePage(ByVal intIndex As Integer)
        ' Out-of-range indexes and the last page are ignored. Later pages move down by one index.
        If lstPages.Count <= 1 OrElse intIndex < 0 OrElse intIndex >= lstPages.Count Then Exit Sub
        lstPages.RemoveAt(intIndex)
        ' The grid is not rebuilt here; the host follows with SetNewPageIndex.
        If intPageIndex >= lstPages.Count Then intPageIndex = lstPages.Count - 1
    End Sub

    ''' <summary>
    ''' Fills a page with the host's saved lists (";"-separated, one entry a warrant) and shows it;
    ''' once the control is loaded its warrants are asked for.
    ''' </summary>
    Public Sub LoadSymbolList(ByVal strSymbols As String, ByVal strTradingDays As String, ByVal strDividends As String, ByVal strRiskFreeRates As String, ByVal intPage As Integer)
        Try
            ' Adds pages until intPage exists. Loading page 3 into two pages adds pages 2 and 3.
            While lstPages.Count <= intPage
                AddPage()
            End While
            ' Splitting "" gives one blank entry, so an empty list still makes a page of one blank
            ' warrant. "A;B;" gives three columns, the last blank.
            Dim arrSymbols As String() = If(strSymbols, "").Split(";"c)
            Dim lst As List(Of clsWarrantColumn) = NewPage(arrSymbols.Length)
            For i As Integer = 0 To lst.Count - 1
                ' Symbols are stored upper-case; DataIn compares them to message symbols
                ' case-sensitively.
                lst(i).Symbol = arrSymbols(i).Trim.ToUpper
                ' Each parameter list is read by the same index. A shorter list leaves the later
                ' warrants with "".
                lst(i).TradingDay = Entry(strTradingDays, i)
                lst(i).Dividend = Entry(strDividends, i)
                lst(i).RiskFreeRate = Entry(strRiskFreeRates, i)
            Next
            ' Replaces the page's objects, so any figures loaded before are gone.
            lstPages(intPage) = lst
            intPageIndex = intPage
            ' Before LoadControl the page is only stored; LoadControl asks for it later.
            If bLoaded Then
                BuildGrid()
                GetPage()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadSymbolList", ex.Message)
        End Try
    End Sub

    Private Shared Function Entry(ByVal strList As String, ByVal i As Integer) As String
        Dim arr As String() = If(strList, "").Split(";"c)
        ' Entry("252;;3", 1) and Entry("252", 2) both give "".
        Return If(i < arr.Length, arr(i).Trim, "")
    End Function

    ''' <summary>Shows another page, asking for its warrants the first time.</summary>
    Public Sub SetPageIndex(ByVal intIndex As Integer)
        ' Invalid indexes leave the page shown unchanged.
        If intIndex < 0 OrElse intIndex >= lstPages.Count Then Exit Sub
        intPageIndex = intIndex
        If Not bLoaded Then Exit Sub
        BuildGrid()
        ' Asks only when some warrant with a symbol has no figures. A warrant the server did not
        ' describe keeps Loaded False, so each visit asks for its page again.
        If CurrentPage.Any(Function(o) o.Symbol <> "" AndAlso Not o.Loaded) Then GetPage()
    End Sub

    ''' <summary>The page the host shows after a removal.</summary>
    Public Sub SetNewPageIndex(ByVal intIndex As Integer)
        SetPageIndex(intIndex)
    End Sub

    ''' <summary>Empties the page shown; each emptied warrant goes to the host to be saved.</summary>
    Public Sub ClearListOfSymbol()
        For i As Integer = 0 To CurrentPage.Count - 1
            If CurrentPage(i).Symbol = "" Then Continue For
            ' The new object has no figures, but the user's parameters are kept.
            CurrentPage(i) = New clsWarrantColumn With {.TradingDay = CurrentPage(i).TradingDay, .Dividend = CurrentPage(i).Dividend, .RiskFreeRate = CurrentPage(i).RiskFreeRate}
            ' Raised only for warrants that had a symbol.
            RaiseEvent ItemChanged(intPageIndex, i, ParamSymbol, "")
        Next
        PaintAll()
    End Sub

    ''' <summary>Blanks the grid before the host loads a page into it.</summary>
    Public Sub ClearAllGridList()
        If Not bLoaded Then Exit Sub
        ' Only warrant columns are blanked; the captions stay. The page objects are unchanged, so
        ' the next PaintAll writes everything back.
        For r As Integer = 1 To oGridList.Rows
            For c As Integer = 2 To oGridList.Cols
                oGridList.TextMatrix(r, c) = ""
            Next
        Next
        PictureBox1.Invalidate()
    End Sub
#End Region

    ''' <summary>Builds the grid and asks for the page shown.</summary>
    Public Sub LoadControl()
        Try
            ' Set first, since BuildGrid and PaintAll do nothing while it is False.
            bLoaded = True
            BuildGrid()
            GetPage()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)
        End Try
    End Sub

    ''' <summary>A grid of the page's width: captions, then one column a warrant.</summary>
    Private Sub BuildGrid()
        ' An open editor may sit over a cell that the new layout moves or drops.
        cboSymbol.Visible = False
        txtValue.Visible = False
        ' A page of the same width reuses the grid and is only repainted.
        If oGridList.Cols <> CurrentPage.Count + 1 Then
            ' The new grid carries over the scroll position and colours; the old one is detached
            ' from the picture box before the swap.
            Dim oNew As New StockGridList With {.TopPos = oGridList.TopPos, .FlashColor = oGridList.FlashColor, .SortColor = oGridList.SortColor}
            oGridList.PictureBox = Nothing
            oGridList = oNew
            For c As Integer = 0 To CurrentPage.Count
                ' Keys "0" to n make n + 1 columns, which is the Cols count that PaintAll checks.
                oGridList.AddColumn(CStr(c), ColumnWidth(c))
                oGridList.InitialEditColumn(CStr(c), ColumnWidth(c))
            Next
            oGridList.CanSortByColumn = False
            oGridList.CanSwapColumn = False
            oGridList.CanResizeColumn = False
            oGridList.ColumnHeaderVisible = False
            oGridList.PictureBox = PictureBox1
            ' One empty row per caption; PaintAll writes their text.
            For Each strCaption As String In arrCaptions
                oGridList.AddItem("")
            Next
        End If
        PaintAll()
    End Sub

    Private Function ColumnWidth(ByVal intCol As Integer) As Integer
        ' The caption column is 110 wide. The others share the rest, each at least 80: at width
        ' 590 with three warrants, (590 - 110) \ 3 gives 160, and at width 250 with two, 70 rises
        ' to 80.
        Dim intCaption As Integer = 110
        Return If(intCol = 0, intCaption, Math.Max(80, (PictureBox1.Width - intCaption) \ Math.Max(CurrentPage.Count, 1)))
    End Function

    Private Sub GetPage()
        ' Blank symbols are kept, as in "AAA;;BBB", so the reply's rows line up with the page's
        ' columns.
        Dim strSymbols As String = String.Join(";", CurrentPage.Select(Function(o) o.Symbol))
        ' An all-blank page sends nothing and leaves the flag True.
        If strSymbols.Replace(";", "") = "" Then Exit Sub
        m_FlagGetWs = False
        RaiseEvent StartGetWS(strSymbols, "Warrant")
        ' The page list itself goes as user state, so the reply fills the list that was asked for
        ' even if another page is shown by then.
        ws.ReturnValueAsync(KeyAuth, "0168", strSymbols, lstPages(intPageIndex))
    End Sub

    ''' <summary>
    ''' Reply rows in the order asked, "|"-separated: symbol;underlying;share type;exercise;ratio
    ''' (shares a warrant);expiry (yyyy-MM-dd);prev;last;volume (shares);board lot;underlying prev;
    ''' underlying last;daily deviation of the underlying's log returns. An unknown warrant's row is
    ''' empty and leaves it without figures.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim strReply As String
            Try
                ' Reading Result throws when the call failed or was cancelled; that failure is
                ' turned into text that the check below catches.
                strReply = e.Result
            Catch ex As Exception
                strReply = "error " & ex.Message
            End Try
            ' Any reply containing "error", in any case, counts as a failure and changes no
            ' warrant.
            If InStr(strReply.ToLower, "error") > 0 Then
                RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", strReply)
                Exit Sub
            End If
            Dim lstPage As List(Of clsWarrantColumn) = CType(e.UserState, List(Of clsWarrantColumn))
            Dim arrRows As String() = strReply.Split("|"c)
            ' Extra rows are ignored, and a short reply leaves the later warrants as they were.
            For i As Integer = 0 To Math.Min(arrRows.Length, lstPage.Count) - 1
                Dim a As String() = arrRows(i).Split(";"c)
                Dim o As clsWarrantColumn = lstPage(i)
                ' A row for another symbol, matched ignoring case, or one with fewer than 13
                ' fields also leaves the warrant unloaded.
                o.Loaded = a.Length >= 13 AndAlso String.Equals(a(0), o.Symbol, StringComparison.OrdinalIgnoreCase)
                If Not o.Loaded Then Continue For
                o.Underlying = a(1) : o.ShareType = a(2) : o.Exercise = Val(a(3)) : o.Ratio = Val(a(4))
                ' A date in any other form throws, the outer Catch reports it, and the rows after
                ' it are not read.
                o.Expiry = Date.ParseExact(a(5), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
                o.Prev = Val(a(6)) : o.Last = Val(a(7)) : o.Volume = Val(a(8)) : o.BoardLot = Val(a(9))
                o.UnderlyingPrev = Val(a(10)) : o.UnderlyingLast = Val(a(11)) : o.DailyDeviation = Val(a(12))
            Next
            PaintAll()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)
        Finally
            ' Finally also runs after the early Exit Sub above, so a failed reply still frees
            ' editing and raises LoadComplete.
            m_FlagGetWs = True
            RaiseEvent LoadComplete("", "Warrant")
        End Try
    End Sub

    ''' <summary>
    ''' LE moves a warrant's last price (and volume) or an underlying's; IS (market A) an index
    ''' underlying's level, the index of its group number as the chart reads it. A symbol not on the
    ''' page shown is ignored.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Try
            Dim oMsg As New Message
            oMsg.DataInMsg(text)
            Dim lstFlash As New List(Of Point)
            Select Case oMsg.MsgType
                Case "LE"
                    ' Trimmed, then matched case-sensitively against the stored upper-case
                    ' symbols.
                    Dim strSymbol As String = oMsg.GetValue(Message.SET_LE.Share).Trim
                    Dim dblLast As Double = Val(oMsg.GetValue(Message.SET_LE.ExcPrice))
                    For i As Integer = 0 To CurrentPage.Count - 1
                        Dim o As clsWarrantColumn = CurrentPage(i)
                        ' Points are (grid column, row): row 2 is Last and row 5 Und. Last. One
                        ' symbol can be a warrant in one column and the underlying of another, so
                        ' both checks run.
                        If o.Loaded AndAlso o.Symbol = strSymbol Then o.Last = dblLast : lstFlash.Add(New Point(i + 2, 2))
                        If o.Underlying = strSymbol Then o.UnderlyingLast = dblLast : lstFlash.Add(New Point(i + 2, 5))
                    Next
                Case "IS"
                    ' Only market A is mapped to an index symbol. Other markets give "", which the
                    ' Underlying <> "" check below never matches.
                    Dim strIndex As String = If(oMsg.GetValue(Message.SET_IS.MarketID) = "A", Message.IndexOfGroup(oMsg.GetValue(Message.SET_IS.SectorNo)), "")
                    For i As Integer = 0 To CurrentPage.Count - 1
                        Dim o As clsWarrantColumn = CurrentPage(i)
                        If o.Underlying <> "" AndAlso String.Equals(o.Underlying, strIndex, StringComparison.OrdinalIgnoreCase) Then
                            o.UnderlyingLast = Val(oMsg.GetValue(Message.SET_IS.Index)) : lstFlash.Add(New Point(i + 2, 5))
                        End If
                    Next
            End Select
            ' A message for no symbol on the page shown ends here without a repaint.
            If lstFlash.Count = 0 Then Exit Sub
            PaintAll()
            If Flash Then
                For Each p As Point In lstFlash
                    ' FlashActive takes the row first, hence Y before X.
                    oGridList.FlashActive(p.Y, p.X)
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)
        End Try
    End Sub

    Private Function ChgColor(ByVal dblChg As Double) As Color
        ' Positive gives the up colour, negative the down colour, and zero the no-change colour.
        Return If(dblChg > 0, m_UpColor, If(dblChg < 0, m_DownColor, m_NoChgColor))
    End Function

    Private Function Today() As Date
        Dim dtm As Date
        ' Tries CurrentDate, then DateNow, in the current culture; the time of day is dropped so
        ' Days Left counts whole days.
        If Date.TryParse(m_CurrentDate, dtm) OrElse Date.TryParse(DateNow, dtm) Then Return dtm.Date
        Return Date.Today
    End Function

    Private Function ShownDate(ByVal dtm As Date) As String
        ' Day and month as usual, then the year plus 543 when booBudistDate is set.
        Return If(booBudistDate, dtm.ToString("dd/MM/") & (dtm.Year + 543), dtm.ToString("dd/MM/yyyy"))
    End Function

    Private Sub PaintAll()
        ' Skipped until loaded, and while the grid's width differs from the page's, which keeps
        ' every cell index written below inside the grid.
        If Not bLoaded OrElse oGridList.Cols <> CurrentPage.Count + 1 Then Exit Sub
        Try
            Me.BackColor = m_BgColor
            oGridList.BackColor = m_BgColor
            oGridList.FontName = m_FontName
            oGridList.FontSize = m_FontSize
            oGridList.BorderColor = m_GridColor
            oGridList.ColumnBorderColor = m_GridColor
            For r As Integer = 1 To arrCaptions.Length
                oGridList.TextMatrix(r, 1) = arrCaptions(r - 1)
                oGridList.BackColorMatrix(r, 1) = m_HeaderBgColor
                oGridList.ForeColorMatrix(r, 1) = m_FontHeaderColor
            Next
            Dim dtmToday As Date = Today()
            For i As Integer = 0 To CurrentPage.Count - 1
                Dim o As clsWarrantColumn = CurrentPage(i)
                ' One string per caption; index r - 1 feeds row r. Warrants not yet loaded show
                ' only their symbol and parameters.
                Dim arr(arrCaptions.Length - 1) As String
                arr(0) = o.Symbol
                arr(RowTradingDay - 1) = o.TradingDay : arr(RowDividend - 1) = o.Dividend : arr(RowRiskFree - 1) = o.RiskFreeRate
                If o.Loaded Then
                    ' Before the first trade Last is 0, so the previous close shows.
                    arr(1) = If(o.Last = 0, o.Prev, o.Last).ToString("0.00")
                    ' Three format sections: 0.5 shows "+0.50", -0.5 "-0.50", and 0 "0.00".
                    arr(2) = o.PChg.ToString("+0.00;-0.00;0.00")
                    arr(3) = o.Underlying
                    arr(4) = If(o.UnderlyingLast = 0, o.UnderlyingPrev, o.UnderlyingLast).ToString("#,##0.00")
                    arr(5) = o.UnderlyingPChg.ToString("+0.00;-0.00;0.00")
                    arr(6) = o.Exercise.ToString("#,##0.00")
                    arr(7) = o.Ratio.ToString("0.0000")
                    arr(8) = ShownDate(o.Expiry)
                    ' Turns negative after expiry. An expiry ten days after today shows 10.
                    arr(9) = CStr((o.Expiry - dtmToday).Days)
                    ' In lots only when a board lot is known: 250,000 shares with a lot of 100
                    ' show 2,500.
                    arr(10) = If(m_DisplayVolume AndAlso o.BoardLot > 0, o.Volume / o.BoardLot, o.Volume).ToString("#,##0")
                    ' The eight measures fill indexes 14 to 21, rows Volatility % down to In/Out
                    ' Money.
                    Array.Copy(o.Measures(oLib, dtmToday), 0, arr, 14, 8)
                End If
                Dim arrColor(arrCaptions.Length - 1) As Color
                For r As Integer = 0 To arr.Length - 1
                    arrColor(r) = m_NormalColor
                Next
                ' Price and change share a colour by the sign of the change, for the warrant and
                ' for its underlying alike.
                arrColor(1) = ChgColor(o.PChg) : arrColor(2) = arrColor(1)
                arrColor(4) = ChgColor(o.UnderlyingPChg) : arrColor(5) = arrColor(4)
                arrColor(8) = m_DateTimeColor : arrColor(9) = m_DateTimeColor : arrColor(10) = m_VolumeColor
                For r As Integer = 1 To arr.Length
                    oGridList.TextMatrix(r, i + 2) = If(arr(r - 1), "")
                    oGridList.ForeColorMatrix(r, i + 2) = arrColor(r - 1)
                    ' The Symbol and Underlying rows take the sub-header background.
                    oGridList.BackColorMatrix(r, i + 2) = If(r = RowSymbol OrElse r = RowUnderlying, m_SubHeaderBgColor, m_BgColor)
                    oGridList.TextAlignMatrix(r, i + 2) = StockGridList.TextAlign.RightTextAlign
                Next
            Next
            PictureBox1.Invalidate()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PaintAll", ex.Message)
        End Try
    End Sub

#Region "Editing"
    ''' <summary>Opens the symbol box or the text box over an editable cell.</summary>
    Private Sub BeginEdit(ByVal intRow As Integer, ByVal intCol As Integer)
        ' A cell the grid does not have returns Nothing and opens no editor.
        Dim oItem As clsItem = oGridList.GetItemMatrix(intRow, intCol)
        If oItem Is Nothing Then Exit Sub
        Dim rect As Rectangle = oItem.RectTemp
        intEditRow = intRow : intEditCol = intCol
        ' The Symbol row uses the symbol box; Trading Day, Dividend and Risk Free use the text
        ' box.
        Dim oEditor As Control = If(intRow = RowSymbol, CType(cboSymbol, Control), txtValue)
        oEditor.SetBounds(rect.X, rect.Y, rect.Width, rect.Height)
        ' The editor starts with the text shown in the cell.
        oEditor.Text = oGridList.TextMatrix(intRow, intCol)
        oEditor.Visible = True
        oEditor.Focus()
    End Sub

    ''' <summary>
    ''' Puts the entry in its warrant and hands it to the host; a new symbol starts the warrant
    ''' over and the page is asked for again, a new parameter only changes the measures.
    ''' </summary>
    Private Sub CommitEdit(ByVal strValue As String)
        cboSymbol.Visible = False
        txtValue.Visible = False
        ' Grid column 2 is warrant 0; anything outside the page is ignored.
        Dim i As Integer = intEditCol - 2
        If i < 0 OrElse i >= CurrentPage.Count Then Exit Sub
        Dim o As clsWarrantColumn = CurrentPage(i)
        strValue = strValue.Trim
        Select Case intEditRow
            Case RowSymbol
                strValue = strValue.ToUpper
                ' Re-entering the same symbol changes nothing and sends no request.
                If strValue = o.Symbol Then Exit Sub
                ' A new object drops the old figures so nothing stale shows, while the parameters
                ' are kept.
                CurrentPage(i) = New clsWarrantColumn With {.Symbol = strValue, .TradingDay = o.TradingDay, .Dividend = o.Dividend, .RiskFreeRate = o.RiskFreeRate}
                RaiseEvent ItemChanged(intPageIndex, i, ParamSymbol, strValue)
                PaintAll()
                ' The whole page is asked for again, not only the new warrant.
                GetPage()
            Case RowTradingDay, RowDividend, RowRiskFree
                ' Non-numeric text is dropped without a message. An empty entry is accepted and
                ' clears the value; for Trading Day, Measures then counts 253 days.
                If strValue <> "" AndAlso Not IsNumeric(strValue) Then Exit Sub
                If intEditRow = RowTradingDay Then
                    o.TradingDay = strValue
                    RaiseEvent ItemChanged(intPageIndex, i, ParamTradingDay, strValue)
                ElseIf intEditRow = RowDividend Then
                    o.Dividend = strValue
                    RaiseEvent ItemChanged(intPageIndex, i, ParamDividend, strValue)
                Else
                    o.RiskFreeRate = strValue
                    RaiseEvent ItemChanged(intPageIndex, i, ParamRiskFree, strValue)
                End If
                PaintAll()
        End Select
    End Sub

    ''' <summary>Space (the host's hot key): the symbol box opens over the selected warrant's symbol (the first warrant's when none is).</summary>
    Public Sub OnSpaceBar()
        ' When the caption column or nothing is selected, ColSel is below 2 and the first
        ' warrant's column is used.
        If bLoaded AndAlso m_FlagGetWs Then BeginEdit(RowSymbol, Math.Max(oGridList.ColSel, 2))
    End Sub

    ''' <summary>Esc (the host sends it also when the window is deactivated): the open box closes without its entry; the cell keeps the symbol shown.</summary>
    Public Sub OnEsc()
        ' Closing the editors does not call CommitEdit, so the cell and the page keep their
        ' values.
        cboSymbol.Visible = False
        txtValue.Visible = False
    End Sub

    Private Sub Editor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cboSymbol.KeyDown, txtValue.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Hides only the box that had the key, without committing.
            CType(sender, Control).Visible = False
        End If
    End Sub

    ''' <summary>Enter commits: it comes as a key press also while the symbol box shows its suggestions, which keep the key down from it.</summary>
    Private Sub Editor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles cboSymbol.KeyPress, txtValue.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            CommitEdit(CType(sender, Control).Text)
            ' Marks the key as handled so the Enter character does not reach the box.
            e.Handled = True
        End If
    End Sub

    Private Sub cboSymbol_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cboSymbol.SelectionChangeCommitted
        ' Picking from the drop-down commits at once, without Enter.
        If cboSymbol.SelectedItem IsNot Nothing Then CommitEdit(CStr(cboSymbol.SelectedItem))
    End Sub
#End Region

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PictureBox1.MouseDown
        ' Raised on every mouse down, even before the control is loaded or off any cell.
        RaiseEvent Activated()
        Try
            ' Goes on only when the grid's OnMouseDown returns True; RowSel and ColSel are read
            ' after it.
            If Not bLoaded OrElse Not oGridList.OnMouseDown(e.X, e.Y) Then Exit Sub
            Dim intRow As Integer = oGridList.RowSel, intCol As Integer = oGridList.ColSel
            ' Only the Symbol and Underlying rows of warrant columns give a symbol.
            Dim strSymbol As String = If(intCol > 1 AndAlso (intRow = RowSymbol OrElse intRow = RowUnderlying), oGridList.TextMatrix(intRow, intCol), "")
            If e.Button = MouseButtons.Right Then
                RaiseEvent OpenWith(strSymbol)
            ElseIf e.Button = MouseButtons.Left AndAlso intCol > 1 Then
                ' While a request waits, a Symbol-row click falls through to Drag instead of
                ' opening the box.
                If m_FlagGetWs AndAlso (intRow = RowSymbol OrElse intRow = RowTradingDay OrElse intRow = RowDividend OrElse intRow = RowRiskFree) Then
                    BeginEdit(intRow, intCol)
                ElseIf strSymbol <> "" Then
                    RaiseEvent Drag(strSymbol, oGridList.ForeColorMatrix(intRow, intCol))
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub

    ''' <summary>Gives the host the clicked cell's symbol (the row's warrant or underlying), row and column.</summary>
    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.DoubleClick
        If Not bLoaded Then Exit Sub
        Dim intRow As Integer = oGridList.RowSel, intCol As Integer = oGridList.ColSel
        ' Any cell counts, captions included: column 1 gives the caption's text.
        If intRow > 0 AndAlso intCol > 0 Then RaiseEvent DoubleClickColumn(oGridList.TextMatrix(intRow, intCol), intRow, intCol)
    End Sub

    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        ' Only the caption column reports, with the caption's text.
        If Col = 1 AndAlso Row > 0 Then RaiseEvent MouseOverColumn(oGridList.TextMatrix(CInt(Row), 1))
    End Sub

    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Resize
        If Not bLoaded Then Exit Sub
        ' Grid columns are counted from 1 here, and ColumnWidth from 0, so column 1 gets the
        ' caption width.
        For c As Integer = 1 To oGridList.Cols
            oGridList.ColumnWidth(c) = ColumnWidth(c - 1)
        Next
        PictureBox1.Invalidate()
    End Sub

    Private Sub wcWarrant_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        ' The grid's own wheel handler scrolls it.
        oGridList.OnMouseWheel(sender, e)
    End Sub

End Class
