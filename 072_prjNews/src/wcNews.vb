Imports System.Globalization

''' <summary>
''' The news window's control: lists the headlines that the filters select, page by page, from the
''' web service (Cmd #003COMMA, the request 045 wcNewsBar sends), adds live NH headlines, and raises
''' ItemDoubleClick for the story to open. With IsSupportTradLineOrderLog it shows the trade-line
''' order log instead, through 011 wcNewsBCS (Cmd 066), and raises ItemDoubleClickBCS.
''' </summary>
Public Class wcNews
    Inherits UserControl

    Public Enum TypeDate
        Today = 0
        StartEndDate = 1
        MONTH_AGO = 2
    End Enum
    Public Enum LanguageType
        All = 0
        Thai = 1
        English = 2
    End Enum

    ''' <summary>The filter values of the request; News.vb sets obj.strFiltersymbol, and each request keeps its symbol there (the symbol shown).</summary>
    Public Class clsTopicNews
        Public Class clsFilter
            Public strFiltersymbol As String = ""
        End Class
        Public obj As New clsFilter
    End Class

    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event ItemDoubleClick(ByVal NewsID As String, ByVal strSource As String, ByVal bCanReadNews As Boolean, ByVal strTempSymbol As String, ByVal strTempNewsefinColumnId As String, ByVal strTempNewsefinColumnTypeId As String, ByVal strTempNewsefinColumnFile As String)
    Public Event ItemDoubleClickBCS(ByVal strID As String, ByVal oitem As Object)
    Public Event saveMsgBCS(ByVal oitem As clsNewsIDList)
    Public Event AcceptAgreeMent()
    Public Event Activeted()
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event OpenPopupNewsInsight(ByVal strFileName As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendSourceName(ByVal SourceName As String)
    Public Event ShowDetailInTitleBar(ByVal doDisplay As Boolean)
    Public Event MouseUpOnListView()
    Public Event RegisSpacebar()
    Public Event UnRegisSpacebar()
    Public Event OpenRSS(ByVal RSSPATH As String)
    Public Event SaveIntervalRSS(ByVal Interval As String)
    Public Event OpenNewWindowWithUrl(ByVal Url As String, ByVal UrlContext As String)
    Public Event DisplayStockInsightChange()
    Public Event LogGetWebService(ByVal strMsg As String)

    Private ReadOnly ws As New wsRef.Service
    Private WithEvents ListViewNews As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False}
    Private WithEvents wcTradeLine As wcNewsBCS
    Private ReadOnly ToolStrip1 As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 28}
    Private WithEvents ButtonPrev As New Button With {.Text = "<", .Width = 30}
    Private WithEvents ButtonNext As New Button With {.Text = ">", .Width = 30}
    Private WithEvents ButtonSearch As New Button With {.Text = "Search", .Width = 60}
    Private WithEvents ButtonReset As New Button With {.Text = "Reset", .Width = 60}
    Public WithEvents Combobox As New TextBox With {.Width = 100, .AutoCompleteMode = AutoCompleteMode.SuggestAppend, .AutoCompleteSource = AutoCompleteSource.CustomSource}
    Public ReadOnly ComboboxHL As New TextBox With {.Width = 100, .AutoCompleteMode = AutoCompleteMode.SuggestAppend, .AutoCompleteSource = AutoCompleteSource.CustomSource}
    Public ReadOnly LabelDate As New Label With {.AutoSize = True}
    Private ReadOnly LabelPage As New Label With {.AutoSize = True}
    Private intPage As Integer = 1
    Private intRecords As Integer = 0

    ' Connection
    Public Property KeyAuth As String = ""
    Public WriteOnly Property URL As String
        Set(value As String)
            ws.Url = value
        End Set
    End Property
    Public WriteOnly Property SetIProxy As System.Net.IWebProxy
        Set(value As System.Net.IWebProxy)
            ws.Proxy = value
        End Set
    End Property
    Public WriteOnly Property SetMyTimeOut As Integer
        Set(value As Integer)
            ws.Timeout = value
        End Set
    End Property
    Public WriteOnly Property SetMyKeepAlive As Boolean
        Set(value As Boolean)
            ws.MyKeepAlive = value
        End Set
    End Property
    Public WriteOnly Property SetMyHttpVersion As Version
        Set(value As Version)
            ws.MyHttpVersion = value
        End Set
    End Property
    Public Property SetMySoapVersion As Object
    Public Property MyProxyRSS As Object
    Public Property ScriptErrorsSuppressed As Boolean
    Public Property WebBrowserHeader As String = ""
    Public Property MainWebUrl As String = ""
    Public Property XMLPath As String = ""
    Public Property CustomerID As String = ""
    Public Property UserId As String = ""
    Public Property CurrentDate As String = ""
    ''' <summary>The trading accounts whose order notices the trade-line order log lists.</summary>
    Public Property oListAccountId As New List(Of String)

    ' Filters of the request (Cmd #003COMMA)
    Public Property Topic As String = ""
    Public Property Source As String = ""
    Public Property Category As String = ""
    Public Property Sector As String = ""
    Public Property StartDate As String = ""
    Public Property EndDate As String = ""
    Public Property NewsSource As String = ""
    Public Property WhereDate As TypeDate = TypeDate.Today
    Public Property PrevTypeDate As String = ""
    Public Property PrevNum As Integer = 1
    Public Property Language As LanguageType = LanguageType.All
    Public Property MultimediaType As Integer
    Public Property FilterSymbol As String
        Get
            Return Combobox.Text.Trim()
        End Get
        Set(value As String)
            Combobox.Text = value
            oTopicNews.obj.strFiltersymbol = value
        End Set
    End Property
    ''' <summary>The symbol a linked window sends (the host's SendSymbolSETLink): that symbol's headlines from the first page.</summary>
    Public Property SymbolList As String
        Get
            Return FilterSymbol
        End Get
        Set(value As String)
            FilterSymbol = value
            intPage = 1
            GetNews()
        End Set
    End Property
    ''' <summary>Rows per page.</summary>
    Public Property oPage As Integer = 30
    Public Property ExceptCatgory As New List(Of String)
    Public Property CanNotReadCategoryNews As New List(Of String)
    Public Property oTopicNews As New clsTopicNews
    Public Property NewsOptions As String = ""
    Public Property NewsForeign As Integer
    Public Property NewsForeignIndexCategoryId As String = ""
    Public Property SymbolPrefixForeignIndex As String = ""
    Public Property arrSymbolForeignIndex As List(Of String)
    Public Property SectorPrefix As String = ""
    Public Property SupportTfexOnly As Boolean
    Public Property booBudistDate As Boolean
    Public Property bResetFixbugSearch As Boolean

    ' Highlights, tabs and colours
    Public Property CheckBoxHighlight As Boolean
    Public Property HighlightSector As String = ""
    Public Property HighlightStock As String = ""
    Public Property TabSectorHighlight As String = ""
    Public Property TabeFinColumnist As String = ""
    Public Property NewTab As String = ""
    Public Property Industry As New Dictionary(Of String, List(Of String))
    Public Property dictNewsTypeColor As New Dictionary(Of String, String)
    Public Property dictTempTabPages As New Dictionary(Of String, clsTabPageData)
    Public Property dictTradeLineStatus As New Dictionary(Of String, GetTradeLineStatusItem)
    Public Property PRPremiumNewsCatId As New Dictionary(Of String, Color)
    Public Property PRPremiumNewsHeadlineFormat As String = ""
    Public Property PRPremiumNewsTabName As String = ""
    Public Property SupportPRPremiumNews As Boolean
    Public Property IsSupportTradLineOrderLog As Boolean
    Public Property DisplayStockInsight As Boolean = True
    Public Property CanUseInsightNews As Boolean
    Public Property StockInsightLimit As String = ""
    Public Property StockInsightPath As String = ""
    Public Property StockInsightWidth As Double
    Public Property strLimitData As Integer
    Public Property HighLightColor As Color = Color.Yellow
    Public Property HotNewsColor As Color = Color.Red
    Public Property FlashColor As Color = Color.Orange
    ''' <summary>The search boxes' colours.</summary>
    Public Property BgTextBoxColor As Color
        Get
            Return Combobox.BackColor
        End Get
        Set(value As Color)
            Combobox.BackColor = value
            ComboboxHL.BackColor = value
        End Set
    End Property
    Public Property FontTextBoxColor As Color
        Get
            Return Combobox.ForeColor
        End Get
        Set(value As Color)
            Combobox.ForeColor = value
            ComboboxHL.ForeColor = value
        End Set
    End Property
    ''' <summary>The bar's colours, which its buttons and labels take.</summary>
    Public Property BgToolStripColor As Color
        Get
            Return ToolStrip1.BackColor
        End Get
        Set(value As Color)
            ToolStrip1.BackColor = value
        End Set
    End Property
    Public Property FontToolStripColor As Color
        Get
            Return ToolStrip1.ForeColor
        End Get
        Set(value As Color)
            ToolStrip1.ForeColor = value
        End Set
    End Property
    Public Property Flash As Boolean
    Public Property AutoComplete As Boolean
    Public Property FontName As String = "Tahoma"
    Public Property FontSize As Single = 8.25F
    Public Property BgColor As Color
        Get
            Return ListViewNews.BackColor
        End Get
        Set(value As Color)
            ListViewNews.BackColor = value
        End Set
    End Property
    Public Property FontColor As Color
        Get
            Return ListViewNews.ForeColor
        End Get
        Set(value As Color)
            ListViewNews.ForeColor = value
        End Set
    End Property

    ' RSS tab: the list of feeds, their groups and the items read, kept as the host saves them
    Public Property CanUseRSS As Boolean
    Public Property DEFAULT_RSS As String = ""
    Public Property StartDefaultRSS As Boolean
    Public Property doAgreeRSS As Boolean
    Public Property strRSS As String = ""
    Public Property strGroup As String = ""
    Public Property strIntervalList As String = ""
    Public Property strInterValRSS As String = ""
    Public Property strURLRSSDiscliamer As String = ""
    Public Property ListOfReadedRSS As New List(Of String)
    Public ReadOnly Property GetRSS As String
        Get
            Return strRSS
        End Get
    End Property
    Public ReadOnly Property GetGroupRSS As String
        Get
            Return strGroup
        End Get
    End Property
    Public ReadOnly Property GetRevieveReaded As String
        Get
            Return String.Join(";", ListOfReadedRSS)
        End Get
    End Property

    Public Sub New()
        ListViewNews.Columns.Add("Date", 110)
        ListViewNews.Columns.Add("Symbol", 60)
        ListViewNews.Columns.Add("Headline", 400)
        ListViewNews.Columns.Add("Source", 60)
        ToolStrip1.Controls.AddRange(New Control() {Combobox, ComboboxHL, ButtonSearch, ButtonReset, ButtonPrev, LabelPage, ButtonNext, LabelDate})
        Controls.Add(ListViewNews)
        Controls.Add(ToolStrip1)
    End Sub

    ''' <summary>The tabs' filters as the host saves them: "name;multimedia;prevnum;wheredate;prevtype;start;end" joined by "|".</summary>
    Public Function GetNewsAllParam() As String
        Return String.Join("|", dictTempTabPages.Values.Select(Function(t) String.Join(";", t.TabName, t.MultimediaType, t.Prevnum, t.WhereDate, t.PrevDateType, t.StartDate, t.EndDate)))
    End Function

    ''' <summary>
    ''' Starts the control: the first page of headlines, or with IsSupportTradLineOrderLog the
    ''' trade-line order log (the order notices of UserId's accounts).
    ''' </summary>
    Public Sub LoadControl()
        If Not IsSupportTradLineOrderLog Then
            GetNews()
            Exit Sub
        End If
        If wcTradeLine Is Nothing Then
            wcTradeLine = New wcNewsBCS With {.Dock = DockStyle.Fill, .IsSupportTradeLineOrder = True}
            ListViewNews.Visible = False
            ToolStrip1.Visible = False
            Controls.Add(wcTradeLine)
        End If
        With wcTradeLine
            .KeyAuth = KeyAuth
            .URL = ws.Url
            .CustomerID = CustomerID
            .XMLPath = XMLPath
            .strUserId = UserId
            .oListAccountId = oListAccountId
            .InitialBCS()
        End With
    End Sub

    Private Sub wcTradeLine_ItemDoubleClick(ByVal strID As String, ByVal oitem As Object) Handles wcTradeLine.ItemDoubleClick
        RaiseEvent ItemDoubleClickBCS(strID, oitem)
    End Sub

    Public Sub Button_search_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonSearch.Click
        intPage = 1
        GetNews()
    End Sub

    ''' <summary>Return in the symbol box searches as the Search button does.</summary>
    Private Sub Combobox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Combobox.KeyDown
        If e.KeyCode = Keys.Return Then Button_search_Click(sender, e)
    End Sub

    Public Sub Button_reset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonReset.Click
        FilterSymbol = ""
        Category = ""
        Sector = ""
        Topic = ""
        Language = LanguageType.All
        WhereDate = TypeDate.Today
        intPage = 1
        GetNews()
    End Sub

    Private Sub ButtonPrev_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonPrev.Click
        If intPage > 1 Then
            intPage -= 1
            GetNews()
        End If
    End Sub

    Private Sub ButtonNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonNext.Click
        If intPage * oPage < intRecords Then
            intPage += 1
            GetNews()
        End If
    End Sub

    ''' <summary>Asks for the current page again with the filters as they are (the host calls it after restoring a template).</summary>
    Public Sub SetFixBugSearchNews()
        bResetFixbugSearch = False
        GetNews()
    End Sub

    Public Sub ResizeNews()
        ListViewNews.Columns(2).Width = Math.Max(100, ListViewNews.ClientSize.Width - 230)
    End Sub

    ''' <summary>
    ''' Param: topic|source|category|sector|start|end|newssource|wheredate|prevtype|prevnum|lang|
    ''' multimedia|page|filtersymbol|count|exceptcategories|1|TRUE (the fields of 045's request).
    ''' Reply (compressed with KeyAuth): records joined by ",,", "#"-separated, then "|" and the
    ''' number of records that the filters select.
    ''' </summary>
    Private Sub GetNews()
        Try
            RaiseEvent StartGetWs(FilterSymbol, "")
            oTopicNews.obj.strFiltersymbol = FilterSymbol
            Dim strLang As String = If(Language = LanguageType.Thai, "T", If(Language = LanguageType.English, "E", "L"))
            Dim strExcept As String = String.Join(",", ExceptCatgory.Where(Function(c) c.Trim() <> "").Select(Function(c) "'" & c.Trim() & "'"))
            Dim strParam As String = String.Join("|", Topic, Source, Category, Sector.Replace("'", ""), StartDate, EndDate, NewsSource,
                                                 CInt(WhereDate), PrevTypeDate, PrevNum, strLang, MultimediaType, intPage, FilterSymbol, oPage, strExcept, "1", "TRUE")
            Dim oCompress As New CompressString(System.Text.Encoding.UTF8) With {.Passphrase = KeyAuth}
            oCompress.Compressed = ws.ReturnValue(KeyAuth, "#003COMMA", strParam)
            Dim arrReply As String() = oCompress.UnCompressed.Split("|"c)
            intRecords = CInt(arrReply(1))
            ListViewNews.BeginUpdate()
            ListViewNews.Items.Clear()
            For Each strRecord As String In arrReply(0).Split(New String() {",,"}, StringSplitOptions.RemoveEmptyEntries)
                Dim arr As String() = strRecord.Split("#"c)
                ' 0 sector, 1 headline, 2 date, 3 news id, 4 source, 5 categories, 6 symbol, 7 the story's folder
                ListViewNews.Items.Add(NewsItem(arr(3), arr(2), arr(6), arr(1), arr(4), arr(5), arr(7)))
            Next
            ListViewNews.EndUpdate()
            LabelPage.Text = intPage & "/" & Math.Max(1, CInt(Math.Ceiling(intRecords / Math.Max(1, oPage))))
            LabelDate.Text = If(WhereDate = TypeDate.StartEndDate, StartDate & " - " & EndDate, CurrentDate)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetNews ", ex.Message)
        Finally
            RaiseEvent LoadComplete(FilterSymbol, "")
        End Try
    End Sub

    ''' <summary>A headline's row, named by its id; its date cell keeps the folder of the story (strFolder) for the reader.</summary>
    Private Function NewsItem(ByVal strID As String, ByVal strDate As String, ByVal strSymbol As String, ByVal strHeadline As String, ByVal strSource As String, ByVal strCategories As String, ByVal strFolder As String) As ListViewItem
        Dim oItem As New ListViewItem(New String() {strDate, strSymbol, strHeadline, strSource}) With {.Name = strID}
        oItem.SubItems(0).Tag = strFolder
        ' A story of a category the user may not read opens without its text.
        oItem.Tag = Not strCategories.Split(","c).Any(Function(c) CanNotReadCategoryNews.Contains(c))
        If CheckBoxHighlight AndAlso strSymbol <> "" AndAlso HighlightStock.Split(","c).Contains(strSymbol) Then oItem.BackColor = HighLightColor
        Return oItem
    End Function

    ''' <summary>A live NH headline of the shown language and symbol goes on top of the first page.</summary>
    Public Sub DataIn(ByVal Text As String)
        Try
            If IsSupportTradLineOrderLog OrElse intPage <> 1 OrElse Not Text.StartsWith("NH,") Then Return
            Dim oMessage As New TorneRel.Libraries.BroadcastMsg.Message
            oMessage.DataInMsg(Text)
            Dim strSymbol As String = oMessage.GetValue(TorneRel.Libraries.BroadcastMsg.Message.NEWS_NH.Security).Trim()
            Dim strLang As String = oMessage.GetValue(TorneRel.Libraries.BroadcastMsg.Message.NEWS_NH.Language)
            If FilterSymbol <> "" AndAlso Not String.Equals(FilterSymbol, strSymbol, StringComparison.OrdinalIgnoreCase) Then Return
            If (Language = LanguageType.Thai AndAlso strLang <> "T") OrElse (Language = LanguageType.English AndAlso strLang <> "E") Then Return
            Dim strID As String = oMessage.GetValue(TorneRel.Libraries.BroadcastMsg.Message.NEWS_NH.NewsID)
            If ListViewNews.Items.ContainsKey(strID) Then Return
            Dim oItem = NewsItem(strID, oMessage.GetValue(TorneRel.Libraries.BroadcastMsg.Message.NEWS_NH.PostDate), strSymbol, oMessage.GetValue(TorneRel.Libraries.BroadcastMsg.Message.NEWS_NH.Title),
                                 oMessage.GetValue(TorneRel.Libraries.BroadcastMsg.Message.NEWS_NH.SourceID), oMessage.GetValue(TorneRel.Libraries.BroadcastMsg.Message.NEWS_NH.CategoryID), strLang)
            If Flash Then oItem.BackColor = FlashColor
            ListViewNews.Items.Insert(0, oItem)
            intRecords += 1
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn ", ex.Message)
        End Try
    End Sub

    Private Sub ListViewNews_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListViewNews.DoubleClick
        If ListViewNews.SelectedItems.Count = 0 Then Return
        Dim oItem As ListViewItem = ListViewNews.SelectedItems(0)
        ' The reader takes the story as "id;yyyy/MM/dd;folder" (as 045 wcNewsBar and 011 wcNewsBCS hand it on).
        Dim strStory As String = String.Join(";", oItem.Name, CDate(oItem.Text).ToString("yyyy/MM/dd"), oItem.SubItems(0).Tag)
        RaiseEvent ItemDoubleClick(strStory, oItem.SubItems(3).Text, CBool(oItem.Tag), oItem.SubItems(1).Text, "", "", "")
    End Sub

    ''' <summary>A right press offers the symbol of the headline under the pointer to the host's Open With menu ("" for a headline without one, so the host hides Open With).</summary>
    Private Sub ListViewNews_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ListViewNews.MouseDown
        Dim oItem As ListViewItem = ListViewNews.GetItemAt(e.X, e.Y)
        If e.Button = MouseButtons.Right AndAlso oItem IsNot Nothing Then RaiseEvent OpenWith(oItem.SubItems(1).Text)
    End Sub

    ''' <summary>Space (the host's hot key): the symbol box takes the typing, which replaces the symbol shown (as the other windows' symbol combo boxes select their text on focus).</summary>
    Public Sub OnSpaceBar()
        Combobox.Focus()
        Combobox.SelectAll()
    End Sub

    ''' <summary>Esc (the host sends it also when the window is deactivated): text typed in the symbol box is dropped for the symbol shown.</summary>
    Public Sub OnEsc()
        Combobox.Text = oTopicNews.obj.strFiltersymbol
    End Sub

    Private Sub ListViewNews_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ListViewNews.MouseUp
        RaiseEvent MouseUpOnListView()
    End Sub

End Class
