' Shows one symbol's per-share figures, the ratios derived from them, its quarterly results and
' its headlines, and keeps them current from the broadcast. The host sets the connection
' properties and fills the symbol box, then sets SymbolList and calls LoadControl. GetWebService
' starts two asynchronous requests and tags each with its kind and the current symbol.
' ReturnValueCompleted uses that tag to send the reply to ShowFundamental or ShowNews. DataIn
' later moves the price through the same fields and ShowInfo, and adds new headlines at the top of
' the list. m_SymbolList is shared by all of these: it builds the tags, filters the live messages
' and guards the host events.
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService.wsRef

''' <summary>
''' The fundamentals of one SET or mai symbol: its per-share figures on the price (Cmd 0171), its
''' quarterly results and the symbol's news headlines (Cmd #003COMMA, less the excepted
''' categories), kept live from the broadcast (LE: the price; NH: new headlines). The Forecast and
''' Form 246-2 buttons ask the host to open those windows on the symbol.
''' </summary>
Public Class wcFundamental
    Inherits UserControl

    ''' <summary>
    ''' Raised on a mouse press in either grid and when the symbol box or the news list gets focus,
    ''' so the host learns this control is in use.
    ''' </summary>
    Public Event Active()
    ''' <summary>
    ''' Carries the Name of the selected news item, which NewsItem sets to the news id.
    ''' </summary>
    Public Event DoubleClickColumn(ByVal NewsID As String)
    ''' <summary>
    ''' Raised again on every mouse move while the left button is held over a grid, always with
    ''' NorMalColor.
    ''' </summary>
    Public Event Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color)
    ''' <summary>
    ''' Raised only after the 0171 reply is shown, with the type "S"; the headline reply does not
    ''' raise it.
    ''' </summary>
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    ''' <summary>
    ''' Carries the header text of the quarter-grid column whose header cell the pointer enters;
    ''' MouseLeaveColumn always carries False.
    ''' </summary>
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenForecast(ByVal Symbol As String)
    Public Event OpenForm246(ByVal Symbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    ''' <summary>
    ''' Exceptions in the request, reply and live paths are caught and reported here with the method
    ''' name instead of being thrown to the host.
    ''' </summary>
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Raised before every pair of requests, always with "SET" as the type.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>News categories the user may not see: their headlines are not listed.</summary>
    Public ExceptCatgory As New List(Of String)

    ''' <summary>
    ''' These colours are read at draw time, so a change shows only at the next ShowInfo,
    ''' ShowFundamental or NewsItem call; NorMalColor paints the labels of the info grid and goes
    ''' with Drag.
    ''' </summary>
    Public NorMalColor As Color = Color.White
    Public BuyColor As Color = Color.Lime
    ''' <summary>
    ''' Marks a negative EPS value and every quarter row with a net loss.
    ''' </summary>
    Public SellColor As Color = Color.Red
    Public DateTimeColor As Color = Color.Gold
    Public ValueColor As Color = Color.White
    ''' <summary>
    ''' Becomes the background of a live headline's text when Flash is True.
    ''' </summary>
    Public FlashColor As Color = Color.DarkBlue
    Public FontColor As Color = Color.White
    Public HeaderBgColor As Color = Color.DimGray
    Public FontHeaderColor As Color = Color.White
    Public SubHeaderBgColor As Color = Color.Gray
    Public FontRemarkColor As Color = Color.Silver
    Public Flash As Boolean

    ''' <summary>
    ''' The order fixes the info-grid row indexes that ShowInfo writes to: row 0 is the symbol, row
    ''' 2 is EPS (the row painted SellColor) and rows 5 to 7 are the derived ratios.
    ''' </summary>
    Public Const ItemNames As String = "Symbol;Price;EPS;BVPS;Dividend;P/E;P/BV;Yield %"
    ''' <summary>
    ''' Sent as the count field of the headline request.
    ''' </summary>
    Public Const NewsCount As Integer = 20

    ''' <summary>
    ''' Its three children all dock Left. WinForms docks the last-added control first, so the symbol
    ''' box ends up leftmost, followed by Forecast and then Form 246-2.
    ''' </summary>
    Private ReadOnly panelTop As New Panel With {.Dock = DockStyle.Top, .Height = 24}
    Private WithEvents ComboBox_AutoComplete As New ComboBox With {.Dock = DockStyle.Left, .Width = 120}
    Private WithEvents ButtonForecast As New Button With {.Dock = DockStyle.Left, .Width = 90, .Text = "Forecast"}
    Private WithEvents ButtonForm246 As New Button With {.Dock = DockStyle.Left, .Width = 90, .Text = "Form 246-2"}
    ''' <summary>
    ''' Two columns, label and value. Its rows are created once in New, and after that only the
    ''' value cells are rewritten.
    ''' </summary>
    Private WithEvents gridInfo As New DataGridView With {.Dock = DockStyle.Left, .Width = 240, .ReadOnly = True, .RowHeadersVisible = False,
        .ColumnHeadersVisible = False, .AllowUserToAddRows = False, .ColumnCount = 2, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Private WithEvents gridQuarter As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .EnableHeadersVisualStyles = False}
    Private WithEvents ListViewNews As New ListView With {.Dock = DockStyle.Bottom, .Height = 100, .View = View.Details, .FullRowSelect = True}
    Private ReadOnly oPicture As New PictureBox With {.Visible = False}
    ''' <summary>
    ''' A single service object carries both requests. Both replies arrive at ReturnValueCompleted
    ''' and are told apart only by their UserState.
    ''' </summary>
    Private WithEvents WebServices As New Service()
    ''' <summary>
    ''' One parser is reused by each DataIn call; GetValue reads the fields of the message it parsed
    ''' last.
    ''' </summary>
    Private ReadOnly oMsg As New Message
    ''' <summary>
    ''' Sent with every request, and also used as the passphrase that unpacks the headline reply.
    ''' </summary>
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    ''' <summary>
    ''' The one symbol shown, kept trimmed and upper-case; while it is empty, nothing is requested
    ''' and live messages are ignored.
    ''' </summary>
    Private m_SymbolList As String = ""
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    ''' <summary>
    ''' Set by LoadControl. Before that, SymbolList only stores the value; after it, each change is
    ''' validated and fetched.
    ''' </summary>
    Private bLoaded As Boolean
    ''' <summary>
    ''' Kept apart from the grid so that a live price alone can recompute P/E, P/BV and the yield
    ''' from the stored EPS, BVPS and dividend.
    ''' </summary>
    Private dblPrice, dblEPS, dblBVPS, dblDividend As Double

    ''' <summary>
    ''' The quarter columns are added in the order ShowFundamental fills them. The Fill grid is
    ''' added before the Left, Bottom and Top controls so that it takes only the space they leave.
    ''' </summary>
    Public Sub New()
        gridQuarter.Columns.Add("Quarter", "Quarter")
        gridQuarter.Columns.Add("AsOf", "As of")
        gridQuarter.Columns.Add("Revenue", "Revenue (MB)")
        gridQuarter.Columns.Add("NetProfit", "Net profit (MB)")
        gridQuarter.Columns.Add("NetMargin", "Net margin %")
        ListViewNews.Columns.Add("Date", 160)
        ListViewNews.Columns.Add("Headline", 400)
        panelTop.Controls.Add(ButtonForm246)
        panelTop.Controls.Add(ButtonForecast)
        panelTop.Controls.Add(ComboBox_AutoComplete)
        Controls.Add(gridQuarter)
        Controls.Add(gridInfo)
        Controls.Add(ListViewNews)
        Controls.Add(panelTop)
        Controls.Add(oPicture)
        For Each strName As String In ItemNames.Split(";"c)
            gridInfo.Rows.Add(strName, "")
        Next
        ' Suggestions come from the box's custom source, which the host fills through the ComboBox
        ' property.
        AutoComplete = True
    End Sub

#Region "Connection"
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            m_KeyAuth = value
        End Set
    End Property

    ''' <summary>
    ''' The address also goes straight to the service, so it applies to the next request.
    ''' </summary>
    Public Property Url() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            WebServices.Url = value
        End Set
    End Property

    ''' <summary>
    ''' This property and the other Set properties below only pass their value to the service; they
    ''' take effect on requests started afterwards.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            WebServices.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            WebServices.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            WebServices.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            WebServices.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            WebServices.MyHttpVersion = value
        End Set
    End Property
#End Region

#Region "Look"
    ''' <summary>
    ''' Exposes the symbol box so the host can fill its items, which are the only symbols
    ''' ChangeSymbol accepts, and its suggestion source.
    ''' </summary>
    Public ReadOnly Property ComboBox() As ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
    End Property

    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return oPicture
        End Get
    End Property

    ''' <summary>True: the symbol box suggests and completes the symbols of its list.</summary>
    Public Property AutoComplete() As Boolean
        Get
            ' Any mode other than None counts as on.
            Return ComboBox_AutoComplete.AutoCompleteMode <> AutoCompleteMode.None
        End Get
        Set(ByVal value As Boolean)
            ' Mode and source are switched together, so turning the feature on always draws from
            ' the custom source.
            ComboBox_AutoComplete.AutoCompleteMode = If(value, AutoCompleteMode.SuggestAppend, AutoCompleteMode.None)
            ComboBox_AutoComplete.AutoCompleteSource = If(value, AutoCompleteSource.CustomSource, AutoCompleteSource.None)
        End Set
    End Property

    ''' <summary>
    ''' The getter reads only the info grid, while the setter paints both grids' cells and
    ''' backgrounds and the news list.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            Return gridInfo.BackgroundColor
        End Get
        Set(ByVal value As Color)
            For Each oGrid As DataGridView In {gridInfo, gridQuarter}
                oGrid.DefaultCellStyle.BackColor = value
                oGrid.BackgroundColor = value
            Next
            ListViewNews.BackColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridInfo.GridColor
        End Get
        Set(ByVal value As Color)
            gridInfo.GridColor = value
            gridQuarter.GridColor = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            SetFont()
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            SetFont()
        End Set
    End Property

    ''' <summary>
    ''' Builds one new Font from the stored name and size whenever either of them changes, and gives
    ''' it to all three lists; the top bar keeps its own font.
    ''' </summary>
    Private Sub SetFont()
        Dim oFont As New Font(m_FontName, m_FontSize)
        gridInfo.Font = oFont
        gridQuarter.Font = oFont
        ListViewNews.Font = oFont
    End Sub
#End Region

    ''' <summary>The symbol shown; once loaded, a new one is asked for at once.</summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            ' The load flag decides whether the value is only stored or is validated and fetched
            ' at once.
            If bLoaded Then
                ChangeSymbol(value)
            Else
                ' Before loading, the value is not checked against the box items, so any symbol
                ' can be preset.
                m_SymbolList = value.Trim.ToUpper
            End If
        End Set
    End Property

    Public Sub LoadControl()
        bLoaded = True
        ' The button colours are taken from HeaderBgColor and FontHeaderColor only here, so they
        ' must be set before LoadControl.
        For Each oButton As Button In {ButtonForecast, ButtonForm246}
            oButton.BackColor = HeaderBgColor
            oButton.ForeColor = FontHeaderColor
        Next
        ' With a preset symbol, loading fetches it at once; with none, nothing is shown until one
        ' is picked.
        If m_SymbolList <> "" Then GetWebService()
    End Sub

    ''' <summary>Only a symbol of the list the host gives (ComboBox items) is asked for; other text is left.</summary>
    Private Sub ChangeSymbol(ByVal strSymbol As String)
        ' Input is normalised first, so "  ptt " and "PTT" count as the same symbol and the same
        ' one is not fetched again.
        strSymbol = strSymbol.Trim.ToUpper
        If strSymbol = "" OrElse strSymbol = m_SymbolList Then Exit Sub
        ' Items.Contains compares strings exactly, so the host's items must be upper-case for a
        ' match; an item "ptt" would never accept a typed "ptt".
        If Not ComboBox_AutoComplete.Items.Contains(strSymbol) Then
            ' Rejected text is replaced by the symbol still shown, so the box never names a symbol
            ' that is not displayed.
            ComboBox_AutoComplete.Text = m_SymbolList
            Exit Sub
        End If
        ' The symbol is stored before the request because the reply tags and the reply check are
        ' both built from m_SymbolList.
        m_SymbolList = strSymbol
        GetWebService()
    End Sub

    ''' <summary>
    ''' Cmd 0171 (Param: the symbol) and the symbol's headlines, Cmd #003COMMA with the fields of
    ''' 045's request: topic|source|category|sector|start|end|newssource|wheredate|prevtype|prevnum|
    ''' lang|multimedia|page|filtersymbol|count|exceptcategories|1|TRUE.
    ''' </summary>
    Private Sub GetWebService()
        Try
            ComboBox_AutoComplete.Text = m_SymbolList
            RaiseEvent StartGetWs(m_SymbolList, "SET")
            ' The UserState becomes, for example, "0171PTT"; the completion handler compares it
            ' against the symbol current at that moment.
            WebServices.ReturnValueAsync(m_KeyAuth, "0171", m_SymbolList, "0171" & m_SymbolList)
            ' Blank entries are dropped and each remaining one is trimmed and single-quoted:
            ' {"A"," B ",""} gives "'A','B'". An empty list gives an empty field.
            Dim strExcept As String = String.Join(",", ExceptCatgory.Where(Function(c) c.Trim <> "").Select(Function(c) "'" & c.Trim & "'"))
            ' Eighteen positional fields joined by "|", in the order of the summary above. The
            ' symbol fills filtersymbol and NewsCount fills count; the tag is "NEWS" plus the
            ' symbol.
            WebServices.ReturnValueAsync(m_KeyAuth, "#003COMMA", String.Join("|", "", "", "", "", "", "", "", "0", "", "", "L", "", "1", m_SymbolList, NewsCount, strExcept, "1", "TRUE"), "NEWS" & m_SymbolList)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        Try
            ' On a service error, only the message is reported and the grids keep what they show.
            If e.Error IsNot Nothing Then
                RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", e.Error.Message)
                Exit Sub
            End If
            ' Tags are rebuilt from the current symbol, so a late reply for a symbol no longer
            ' shown matches no case and is dropped. For example, after switching from PTT to AOT,
            ' "0171PTT" is not "0171AOT".
            Select Case CStr(e.UserState)
                Case "0171" & m_SymbolList
                    ShowFundamental(e.Result)
                    RaiseEvent LoadComplete(m_SymbolList, "S")
                Case "NEWS" & m_SymbolList
                    ShowNews(e.Result)
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    ''' <summary>Reply: "symbol;price;EPS;BVPS;dividend;P/E;P/BV;yield" then "|year;quarter;as of;revenue;net profit;net margin" newest first.</summary>
    Private Sub ShowFundamental(ByVal strReply As String)
        Dim arrRecords As String() = strReply.Split("|"c)
        Dim f As String() = arrRecords(0).Split(";"c)
        ' The quarters are cleared before the validity check, so an error reply leaves the quarter
        ' grid empty.
        gridQuarter.Rows.Clear()
        ' A short header or "ERROR" anywhere in the reply zeroes all four figures, and the info
        ' grid then shows 0.00 throughout.
        If f.Length < 8 OrElse strReply.Contains("ERROR") Then
            dblPrice = 0 : dblEPS = 0 : dblBVPS = 0 : dblDividend = 0
            ShowInfo()
            Exit Sub
        End If
        ' Val reads only the leading number, so a field like "1,234.5" gives 1. The reply's own
        ' P/E, P/BV and yield fields are not read, because ShowInfo recomputes them.
        dblPrice = Val(f(1)) : dblEPS = Val(f(2)) : dblBVPS = Val(f(3)) : dblDividend = Val(f(4))
        ShowInfo()
        For i As Integer = 1 To arrRecords.Length - 1
            Dim q As String() = arrRecords(i).Split(";"c)
            ' A quarter record with fewer than six fields is skipped, not shown.
            If q.Length < 6 Then Continue For
            ' Fields 0 and 1 are joined as "<year> Q<quarter>". Revenue 12345.67 shows as
            ' "12,345.7" and a margin of -7.2 shows as "-7.20".
            Dim intRow As Integer = gridQuarter.Rows.Add(q(0) & " Q" & q(1), q(2), Val(q(3)).ToString("#,##0.0"), Val(q(4)).ToString("#,##0.0"), Val(q(5)).ToString("0.00"))
            ' A negative net profit paints the whole row SellColor; only the as-of cell keeps
            ' DateTimeColor.
            Dim oColor As Color = If(Val(q(4)) < 0, SellColor, ValueColor)
            gridQuarter.Rows(intRow).DefaultCellStyle.ForeColor = oColor
            gridQuarter.Rows(intRow).Cells(1).Style.ForeColor = DateTimeColor
        Next
        ' Header colours are applied on every reply; EnableHeadersVisualStyles is False so that
        ' they show.
        gridQuarter.ColumnHeadersDefaultCellStyle.BackColor = HeaderBgColor
        gridQuarter.ColumnHeadersDefaultCellStyle.ForeColor = FontHeaderColor
    End Sub

    ''' <summary>The per-share figures; P/E, P/BV and the yield follow the price.</summary>
    Private Sub ShowInfo()
        ' With price 30, EPS 2.5, BVPS 20 and dividend 1.2, this gives P/E 12.00, P/BV 1.50 and
        ' yield 4.00. An EPS of 0 or less, a BVPS of 0 or a price of 0 gives 0.00 for that ratio
        ' instead of dividing.
        Dim arrValues As String() = {m_SymbolList, F(dblPrice), F(dblEPS), F(dblBVPS), F(dblDividend),
            F(If(dblEPS <= 0, 0, dblPrice / dblEPS)), F(If(dblBVPS = 0, 0, dblPrice / dblBVPS)), F(If(dblPrice = 0, 0, dblDividend * 100 / dblPrice))}
        ' The eight values line up with the eight rows built from ItemNames, by index.
        For i As Integer = 0 To arrValues.Length - 1
            gridInfo.Rows(i).Cells(1).Value = arrValues(i)
            gridInfo.Rows(i).Cells(0).Style.ForeColor = NorMalColor
            gridInfo.Rows(i).Cells(1).Style.ForeColor = ValueColor
        Next
        ' The colour pass above resets every cell first, so EPS turns red only while it is
        ' negative and goes back when it is not.
        If dblEPS < 0 Then gridInfo.Rows(2).Cells(1).Style.ForeColor = SellColor
        ' Mono redraws no cell for a change of its style alone (the labels kept their first black).
        gridInfo.Invalidate()
    End Sub

    ''' <summary>Reply (compressed with KeyAuth): records joined by ",,", "#"-separated (1 headline, 2 date, 3 news id), then "|" and the count.</summary>
    Private Sub ShowNews(ByVal strReply As String)
        ' The reply is handed to CompressString with KeyAuth as its passphrase, and the text is
        ' read back through UnCompressed.
        Dim oCompress As New CompressString(System.Text.Encoding.UTF8) With {.Passphrase = m_KeyAuth, .Compressed = strReply}
        ' BeginUpdate and EndUpdate let the list redraw once instead of once per headline.
        ListViewNews.BeginUpdate()
        ListViewNews.Items.Clear()
        ' Only the part before the first "|" is used, so the trailing count is dropped. Empty
        ' pieces between ",," separators are removed.
        For Each strRecord As String In oCompress.UnCompressed.Split("|"c)(0).Split(New String() {",,"}, StringSplitOptions.RemoveEmptyEntries)
            Dim arr As String() = strRecord.Split("#"c)
            ' Field 0 of each record is not read; fields 3, 2 and 1 become the id, date and
            ' headline.
            ListViewNews.Items.Add(NewsItem(arr(3), arr(2), arr(1)))
        Next
        ListViewNews.EndUpdate()
    End Sub

    Private Function NewsItem(ByVal strID As String, ByVal strDate As String, ByVal strHeadline As String) As ListViewItem
        ' The id becomes the item Name, which DataIn uses for its duplicate check and the double
        ' click uses for the news id. Turning off the item style lets each sub-item keep its own
        ' colour.
        Dim oItem As New ListViewItem(New String() {strDate, strHeadline}) With {.Name = strID, .UseItemStyleForSubItems = False}
        oItem.SubItems(0).ForeColor = DateTimeColor
        oItem.SubItems(1).ForeColor = FontColor
        Return oItem
    End Function

    ''' <summary>Live messages of the symbol: LE (a trade: the price) and NH (a headline not of an excepted category).</summary>
    Public Sub DataIn(ByVal strText As String)
        Try
            ' Until a symbol is set, messages are not even parsed.
            If m_SymbolList = "" Then Exit Sub
            oMsg.DataInMsg(strText)
            Select Case oMsg.MsgType
                Case "LE"
                    ' The share is compared case-sensitively against the upper-case symbol. A
                    ' trade at a price of 0 or less changes nothing.
                    If oMsg.GetValue(Message.SET_LE.Share) <> m_SymbolList OrElse Val(oMsg.GetValue(Message.SET_LE.ExcPrice)) <= 0 Then Exit Sub
                    ' Only the price changes; ShowInfo then recomputes P/E, P/BV and the yield
                    ' from the stored figures.
                    dblPrice = Val(oMsg.GetValue(Message.SET_LE.ExcPrice))
                    ShowInfo()
                Case "NH"
                    ' The security is trimmed and compared case-insensitively, unlike the share in
                    ' LE.
                    If Not String.Equals(oMsg.GetValue(Message.NEWS_NH.Security).Trim, m_SymbolList, StringComparison.OrdinalIgnoreCase) Then Exit Sub
                    ' CategoryID may list several categories separated by commas; one excepted
                    ' category is enough to drop the headline. "3, 7" with "7" excepted is
                    ' dropped. Here the entries of ExceptCatgory are matched untrimmed.
                    If oMsg.GetValue(Message.NEWS_NH.CategoryID).Split(","c).Any(Function(c) ExceptCatgory.Contains(c.Trim)) Then Exit Sub
                    Dim strID As String = oMsg.GetValue(Message.NEWS_NH.NewsID)
                    ' A headline already listed, whether from the reply or an earlier broadcast,
                    ' is not added twice.
                    If ListViewNews.Items.ContainsKey(strID) Then Exit Sub
                    Dim oItem As ListViewItem = NewsItem(strID, oMsg.GetValue(Message.NEWS_NH.PostDate), oMsg.GetValue(Message.NEWS_NH.Title))
                    If Flash Then oItem.SubItems(1).BackColor = FlashColor
                    ' Inserted at index 0 so the newest headline is on top, the same order as the
                    ' reply.
                    ListViewNews.Items.Insert(0, oItem)
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("DataIn", ex.Message)
        End Try
    End Sub

    Private Shared Function F(ByVal dbl As Double) As String
        Return dbl.ToString("0.00")
    End Function

    Private Sub ButtonForecast_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonForecast.Click
        ' Without a symbol, neither button raises anything.
        If m_SymbolList <> "" Then RaiseEvent OpenForecast(m_SymbolList)
    End Sub

    Private Sub ButtonForm246_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonForm246.Click
        If m_SymbolList <> "" Then RaiseEvent OpenForm246(m_SymbolList)
    End Sub

    Private Sub ListViewNews_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListViewNews.DoubleClick
        ' With several items selected, only the first one's id is sent.
        If ListViewNews.SelectedItems.Count > 0 Then RaiseEvent DoubleClickColumn(ListViewNews.SelectedItems(0).Name)
    End Sub

    ''' <summary>Enter picks the typed symbol: it comes as a key press also while the box shows its suggestions, which keep the key down from it.</summary>
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then ChangeSymbol(ComboBox_AutoComplete.Text)
    End Sub

    Private Sub ComboBox_AutoComplete_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.SelectionChangeCommitted
        ChangeSymbol(CStr(ComboBox_AutoComplete.SelectedItem))
    End Sub

    ''' <summary>Space (the host's hot key): the symbol box takes the typing.</summary>
    Public Sub OnSpaceBar()
        ComboBox_AutoComplete.Focus()
    End Sub

    ''' <summary>Esc (the host sends it also when the window is deactivated): text typed in the symbol box is dropped for the symbol shown.</summary>
    Public Sub OnEsc()
        ComboBox_AutoComplete.Text = m_SymbolList
    End Sub

    ''' <summary>A right click names the symbol for the host's Open-With menu; dragging with the left button drags the symbol.</summary>
    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridInfo.MouseDown, gridQuarter.MouseDown
        ' Active is raised on every press before the right button is checked.
        RaiseEvent Active()
        If e.Button = MouseButtons.Right AndAlso m_SymbolList <> "" Then RaiseEvent OpenWith(m_SymbolList)
    End Sub

    Private Sub Grid_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridInfo.MouseMove, gridQuarter.MouseMove
        If e.Button = MouseButtons.Left AndAlso m_SymbolList <> "" Then RaiseEvent Drag(m_SymbolList, NorMalColor)
    End Sub

    Private Sub gridQuarter_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles gridQuarter.CellMouseEnter
        ' RowIndex -1 is the header row, so entering data cells raises nothing.
        If e.ColumnIndex >= 0 AndAlso e.RowIndex = -1 Then RaiseEvent MouseOverColumn(gridQuarter.Columns(e.ColumnIndex).HeaderText)
    End Sub

    Private Sub gridQuarter_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles gridQuarter.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    ''' <summary>
    ''' Focus entering the symbol box or the news list marks the control active, the same as a grid
    ''' click.
    ''' </summary>
    Private Sub Control_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.Enter, ListViewNews.Enter
        RaiseEvent Active()
    End Sub

End Class
