' Shows, for one symbol, the volume traded at each price with its buy and sell parts, in a grid
' under a toolbar that holds the symbol box, the range and the price grouping. LoadControl, a
' symbol change or a toolbar edit goes through GetWebService, which builds a
' "symbol|market|start|end" request, keeps it in strRequest and sends it asynchronously. The
' completed handler drops any reply that does not match the latest request, refills dictLevels and
' redraws through ShowLevels. DataIn then adds live trades to dictLevels while the range ends
' today, and it updates the limits and previous close that PriceColor reads. Until LoadControl
' sets bLoaded, the setters only store values and the toolbar handlers do nothing, so the host
' sets the lists, settings and connection first.
Imports System.Globalization
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService.wsRef

''' <summary>
''' Volume at price of one SET or TFEX symbol (069 VolumeAtPrice): the volume traded at each price
''' level with its buy/sell split, over today (TypeMode "0", Interval = days back before today) or
''' between two dates (TypeMode "1"), from Cmd 0169, kept live from the broadcast (LE, 3S for
''' trades; SS, 3X, 3N for limits and the previous close). Prices may be grouped in bands of
''' tsTextBoxPeriod baht (tsComboxGroupPrice index 1).
''' </summary>
Public Class wcVolumeAtPrice
    Inherits UserControl

    Public Event Activated()
    Public Event Disableloading()
    Public Event EnableLoading()
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event ItemChange(ByVal strSymbol As String, ByVal strTypeMode As String, ByVal strInterval As String, ByVal strStartDate As String, ByVal strEndDate As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' This is both the pickers' display format and the only format ParseDate accepts, so CurDate,
    ''' StartDate and EndDate must follow it exactly; any other shape throws in GetWebService and is
    ''' reported through SendErrorMsg.
    ''' </summary>
    Public Const DateFormat As String = "yyyy/MM/dd"

    ''' <summary>The host's symbol lists: a symbol's market is the list that holds it.</summary>
    Public SymbolListSet As New List(Of String)
    ''' <summary>
    ''' A symbol found in both lists is treated as SET, both in SymbolList and in ChangeSymbol.
    ''' </summary>
    Public SymbolListTfex As New List(Of String)
    ''' <summary>Secnum to symbol: SS lines name the security by its number.</summary>
    Public dictSymbolSecnum As New Dictionary(Of String, String)
    Public arrListOfSymbolDRx As New List(Of String)
    Public dictIPO As New Dictionary(Of String, Single)
    ''' <summary>
    ''' Read only through Active, which picks one by m_Type; edits take effect at the next
    ''' ApplySettings, that is, at LoadControl or a symbol change.
    ''' </summary>
    Public ActiveSET As New clsActiveSetting
    Public ActiveTFEX As New clsActiveSetting
    Public DateTimeServer As String = ""
    Public bIsBuddhistDate As Boolean
    Public UserId As String = ""
    Public AutoComplete As Boolean = True
    ''' <summary>True: SET volumes in board lots; False: in shares.</summary>
    Public DisplayVolume As Boolean

    ''' <summary>
    ''' ShowLevels applies these colours to every row each time it redraws, so a new colour shows at
    ''' the next redraw.
    ''' </summary>
    Public UpColor As Color = Color.Lime
    Public DownColor As Color = Color.Red
    Public NoChgColor As Color = Color.Yellow
    Public VolumeColor As Color = Color.White
    Public BuyColor As Color = Color.Lime
    Public SellColor As Color = Color.Red
    Public ValueColor As Color = Color.White
    Public CeilingColor As Color = Color.Cyan
    Public FloorColor As Color = Color.Magenta
    Public SortColor As Color

    ''' <summary>
    ''' The panel starts hidden; the host must make it visible for the toolbar and the symbol box to
    ''' show.
    ''' </summary>
    Public ReadOnly PanelToolbar As New Panel With {.Dock = DockStyle.Top, .Height = 26, .Visible = False}
    Public WithEvents tsComboxGroupPrice As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' ShowLevels reads the band width with Val at each redraw; the default "1" makes bands one
    ''' price unit wide.
    ''' </summary>
    Public WithEvents tsTextBoxPeriod As New ToolStripTextBox With {.Text = "1", .Width = 40}
    Private WithEvents tsComboMode As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private WithEvents tsTextBoxInterval As New ToolStripTextBox With {.Text = "0", .Width = 40}
    Private WithEvents dtpStart As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = DateFormat, .Width = 100}
    Private WithEvents dtpEnd As New DateTimePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = DateFormat, .Width = 100}
    Private ReadOnly tsToolbar As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden}
    Private WithEvents ComboBox_AutoComplete As New ComboBox With {.Dock = DockStyle.Left, .Width = 110}
    ''' <summary>
    ''' The columns are, in order, Price, Volume, %Vol, Buy and Sell; ApplySettings and ShowLevels
    ''' address Buy and Sell by position 3 and 4.
    ''' </summary>
    Private WithEvents gridVolume As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .RowHeadersVisible = False,
        .AllowUserToAddRows = False, .ColumnCount = 5, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill}
    Private WithEvents WebServices As New Service()
    Private ReadOnly oMsg As New Message
    Private m_KeyAuth As String = ""
    Private m_URL As String = ""
    Private m_Symbol As String = ""
    Private m_Type As enumType = enumType.eSET
    ''' <summary>
    ''' The TypeMode setter allows only "0" or "1", and the mode combo writes its index, so the
    ''' value stays one of the two.
    ''' </summary>
    Private m_TypeMode As String = "0"
    Private m_Interval As Integer
    Private m_StartDate As String = ""
    Private m_EndDate As String = ""
    ''' <summary>
    ''' This defaults to the machine's day until the host sets CurDate; GetWebService takes it as
    ''' today for the range and for bLive.
    ''' </summary>
    Private m_CurDate As String = Date.Today.ToString(DateFormat, CultureInfo.InvariantCulture)
    Private m_FontName As String = "Tahoma"
    Private m_FontSize As Integer = 9
    ''' <summary>
    ''' bLoaded is set once, by LoadControl. bUpdating is raised around programmatic changes of the
    ''' mode combo and the pickers, so that their handlers do not send a request.
    ''' </summary>
    Private bLoaded, bUpdating As Boolean
    ''' <summary>The request of the view shown (or asked for): replies to older ones are dropped.</summary>
    Private strRequest As String = ""
    ''' <summary>Whether the range shown ends today, so that live trades count in it.</summary>
    Private bLive As Boolean
    ''' <summary>Price to {volume, buy volume, sell volume}.</summary>
    Private ReadOnly dictLevels As New Dictionary(Of Double, Double())
    ''' <summary>
    ''' These are taken from the reply, then overwritten by SS, 3X and 3N lines; a ceiling or floor
    ''' of 0 turns off the limit colours.
    ''' </summary>
    Private dblPrev, dblCeiling, dblFloor As Double
    ''' <summary>
    ''' It is kept at 1 or more, so the volume division in ShowLevels never divides by zero.
    ''' </summary>
    Private intBoardLot As Integer = 1

    ''' <summary>
    ''' Both combos start at index 0, "Days" and "Price".
    ''' </summary>
    Public Sub New()
        tsComboMode.Items.AddRange({"Days", "Between"})
        tsComboMode.SelectedIndex = 0
        tsComboxGroupPrice.Items.AddRange({"Price", "Group"})
        tsComboxGroupPrice.SelectedIndex = 0
        ' The date pickers are not ToolStrip items, so they are wrapped in ToolStripControlHost.
        tsToolbar.Items.AddRange(New ToolStripItem() {tsComboMode, tsTextBoxInterval, New ToolStripControlHost(dtpStart),
                                 New ToolStripControlHost(dtpEnd), New ToolStripSeparator, tsComboxGroupPrice, tsTextBoxPeriod})
        PanelToolbar.Controls.Add(tsToolbar)
        ' The Left-docked box is added after the Fill-docked toolbar, so it is laid out first and
        ' the toolbar takes the rest of the panel.
        PanelToolbar.Controls.Add(ComboBox_AutoComplete)
        Dim arrHeaders As String() = {"Price", "Volume", "%Vol", "Buy", "Sell"}
        For i As Integer = 0 To arrHeaders.Length - 1
            gridVolume.Columns(i).HeaderText = arrHeaders(i)
            ' Sorting is disabled so that rows keep the highest-price-first order ShowLevels
            ' writes.
            gridVolume.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        Controls.Add(gridVolume)
        ' The grid is added before the top panel, so the panel is docked first and the Fill grid
        ' takes the space below it.
        Controls.Add(PanelToolbar)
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

    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ' The service object also gets the address, so the next request goes there.
            WebServices.Url = value
        End Set
    End Property

    ''' <summary>
    ''' This setter and the ones after it hand the value straight to the web service object; the
    ''' control does not keep a copy.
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
    ''' This exposes the symbol box, so the host can fill its items; choosing an item or pressing
    ''' Enter goes through ChangeSymbol.
    ''' </summary>
    Public ReadOnly Property ComboBox() As ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
    End Property

    Public Property BgColor() As Color
        Get
            Return gridVolume.DefaultCellStyle.BackColor
        End Get
        Set(ByVal value As Color)
            gridVolume.DefaultCellStyle.BackColor = value
            ' The background is set as well, so the empty area below the last row matches the
            ' cells.
            gridVolume.BackgroundColor = value
        End Set
    End Property

    Public Property GridColor() As Color
        Get
            Return gridVolume.GridColor
        End Get
        Set(ByVal value As Color)
            gridVolume.GridColor = value
        End Set
    End Property

    Public WriteOnly Property HeaderColor() As Color
        Set(ByVal value As Color)
            ' Header colours are ignored while visual styles are on, so they are turned off first.
            gridVolume.EnableHeadersVisualStyles = False
            gridVolume.ColumnHeadersDefaultCellStyle.BackColor = value
        End Set
    End Property

    Public WriteOnly Property FontHeaderColor() As Color
        Set(ByVal value As Color)
            gridVolume.ColumnHeadersDefaultCellStyle.ForeColor = value
        End Set
    End Property

    Public WriteOnly Property ToolStripBgColor() As Color
        Set(ByVal value As Color)
            tsToolbar.BackColor = value
            PanelToolbar.BackColor = value
        End Set
    End Property

    Public WriteOnly Property ToolStripForeColor() As Color
        Set(ByVal value As Color)
            tsToolbar.ForeColor = value
        End Set
    End Property

    Public WriteOnly Property ToolStripRenderMode() As ToolStripRenderMode
        Set(ByVal value As ToolStripRenderMode)
            ' ToolStrip does not accept Custom set directly, so that value is skipped.
            If value <> System.Windows.Forms.ToolStripRenderMode.Custom Then tsToolbar.RenderMode = value
        End Set
    End Property

    Public WriteOnly Property TextBoxBgColor() As Color
        Set(ByVal value As Color)
            tsTextBoxInterval.BackColor = value
            tsTextBoxPeriod.BackColor = value
        End Set
    End Property

    Public WriteOnly Property TextBoxForeColor() As Color
        Set(ByVal value As Color)
            tsTextBoxInterval.ForeColor = value
            tsTextBoxPeriod.ForeColor = value
        End Set
    End Property

    Public WriteOnly Property ComboBoxBgColor() As Color
        Set(ByVal value As Color)
            ComboBox_AutoComplete.BackColor = value
            tsComboMode.BackColor = value
            tsComboxGroupPrice.BackColor = value
        End Set
    End Property

    Public WriteOnly Property ComboBoxForeColor() As Color
        Set(ByVal value As Color)
            ComboBox_AutoComplete.ForeColor = value
            tsComboMode.ForeColor = value
            tsComboxGroupPrice.ForeColor = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
            ' The font is rebuilt from both stored values, so setting either the name or the size
            ' keeps the other.
            gridVolume.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
            gridVolume.Font = New Font(m_FontName, m_FontSize)
        End Set
    End Property
#End Region

#Region "View"
    ''' <summary>The symbol shown; once loaded, a new one is asked for at once.</summary>
    Public Property SymbolList() As String
        Get
            Return m_Symbol
        End Get
        Set(ByVal value As String)
            If bLoaded Then
                ' Once loaded, ChangeSymbol decides; it trims, upper-cases and rejects symbols not
                ' in the lists.
                ChangeSymbol(value)
            Else
                m_Symbol = value.Trim.ToUpper
                ' Before loading, an unknown symbol is still kept, as SET. TFEX is chosen only
                ' when the symbol is in the TFEX list and not in the SET one.
                If SymbolListTfex.Contains(m_Symbol) AndAlso Not SymbolListSet.Contains(m_Symbol) Then m_Type = enumType.eTFEX Else m_Type = enumType.eSET
            End If
        End Set
    End Property

    ''' <summary>The market the control opens on when it has no symbol.</summary>
    Public Sub SetSymbolTypeSpecial(ByVal eType As enumType)
        ' Only the market changes; it decides Active and TypeSymbol until a symbol sets the market
        ' again.
        m_Type = eType
    End Sub

    ''' <summary>"0": today and Interval days back; "1": between StartDate and EndDate.</summary>
    Public Property TypeMode() As String
        Get
            Return m_TypeMode
        End Get
        Set(ByVal value As String)
            ' Any text other than "1", including an empty or Nothing value, becomes "0".
            m_TypeMode = If(CStr(value) = "1", "1", "0")
            bUpdating = True
            tsComboMode.SelectedIndex = CInt(m_TypeMode)
            bUpdating = False
        End Set
    End Property

    ''' <summary>Trading days back before today that the "0" mode adds.</summary>
    Public Property Interval() As Integer
        Get
            Return m_Interval
        End Get
        Set(ByVal value As Integer)
            ' A negative value becomes 0, and the text box is rewritten to show the clamped
            ' number.
            m_Interval = Math.Max(0, value)
            tsTextBoxInterval.Text = m_Interval.ToString()
        End Set
    End Property

    Public Property StartDate() As String
        Get
            Return m_StartDate
        End Get
        Set(ByVal value As String)
            m_StartDate = value
            ' SetPicker moves the picker only when the text parses; unparsable text is still
            ' stored, and ParseDate then fails on it in GetWebService.
            SetPicker(dtpStart, value)
        End Set
    End Property

    Public Property EndDate() As String
        Get
            Return m_EndDate
        End Get
        Set(ByVal value As String)
            m_EndDate = value
            SetPicker(dtpEnd, value)
        End Set
    End Property

    ''' <summary>Today on the server, yyyy/MM/dd.</summary>
    Public Property CurDate() As String
        Get
            Return m_CurDate
        End Get
        Set(ByVal value As String)
            ' The value is not checked here; it must follow DateFormat or every request fails in
            ' ParseDate.
            m_CurDate = value
        End Set
    End Property

    Private ReadOnly Property Active() As clsActiveSetting
        Get
            ' Any market other than TFEX reads the SET settings.
            Return If(m_Type = enumType.eTFEX, ActiveTFEX, ActiveSET)
        End Get
    End Property

    Private ReadOnly Property TypeSymbol() As String
        Get
            Return If(m_Type = enumType.eTFEX, "TFEX", "SET")
        End Get
    End Property
#End Region

    Public Sub LoadControl()
        ' bLoaded is set before the settings are applied, and a request is sent only when a symbol
        ' was set beforehand.
        bLoaded = True
        ApplySettings()
        If m_Symbol <> "" Then GetWebService()
    End Sub

    ''' <summary>Only a symbol of the host's lists is asked for; any other text leaves the view as it is.</summary>
    Private Sub ChangeSymbol(ByVal strSymbol As String)
        strSymbol = strSymbol.Trim.ToUpper
        ' An empty entry, or the symbol already shown, sends nothing, so re-entering the current
        ' symbol does not reload.
        If strSymbol = "" OrElse strSymbol = m_Symbol Then Exit Sub
        If SymbolListSet.Contains(strSymbol) Then
            m_Type = enumType.eSET
        ElseIf SymbolListTfex.Contains(strSymbol) Then
            m_Type = enumType.eTFEX
        Else
            ' An unknown entry puts the shown symbol back in the box, with no event and no
            ' request.
            ComboBox_AutoComplete.Text = m_Symbol
            Exit Sub
        End If
        m_Symbol = strSymbol
        ' The new market's settings are applied before the request, so GetWebService reads that
        ' market's Permission and HistoricalDay.
        ApplySettings()
        RaiseItemChange()
        GetWebService()
    End Sub

    ''' <summary>The market's permissions: the between mode, the price groups and the buy/sell columns.</summary>
    Private Sub ApplySettings()
        tsComboMode.Enabled = Active.Permission <> enumPermission.eHide
        ' Under eHide the mode is forced to "0"; eLimit keeps the combo usable, and GetWebService
        ' clamps the start instead.
        If Active.Permission = enumPermission.eHide Then TypeMode = "0"
        tsComboxGroupPrice.Visible = Active.GroupPricePermission <> enumPermission.eHide
        tsTextBoxPeriod.Visible = tsComboxGroupPrice.Visible
        ' Under eLimit the grouping controls show but are disabled, and ShowLevels groups only
        ' under eShow.
        tsComboxGroupPrice.Enabled = Active.GroupPricePermission = enumPermission.eShow
        tsTextBoxPeriod.Enabled = tsComboxGroupPrice.Enabled
        Dim bBuySell As Boolean = Active.DisplayBuySell = enumDisplayBuySell.eTrue
        gridVolume.Columns(3).Visible = bBuySell
        gridVolume.Columns(4).Visible = bBuySell
        ' WordingType "1" gives Bid/Offer; any other value, empty included, gives Buy/Sell.
        gridVolume.Columns(3).HeaderText = If(Active.WordingType = "1", "Bid", "Buy")
        gridVolume.Columns(4).HeaderText = If(Active.WordingType = "1", "Offer", "Sell")
    End Sub

    Private Sub RaiseItemChange()
        ' Interval is sent as text, and the dates as stored, so they are empty if never set.
        RaiseEvent ItemChange(m_Symbol, m_TypeMode, m_Interval.ToString(), m_StartDate, m_EndDate)
    End Sub

    ''' <summary>
    ''' Asks Cmd 0169 for "symbol|SET or TFEX|start|end". The "0" mode counts Interval weekdays back
    ''' from today, at most HistoricalDay; the between mode needs the permission (eLimit: no earlier
    ''' than HistoricalDay days back). A start after the end asks nothing and keeps the view.
    ''' </summary>
    Private Sub GetWebService()
        Try
            ' The box is reset to the shown symbol before the empty check, which discards pending
            ' typing.
            ComboBox_AutoComplete.Text = m_Symbol
            If m_Symbol = "" Then Exit Sub
            Dim dtmToday As Date = ParseDate(m_CurDate)
            ' Holidays are not skipped, only weekends, so dtmOldest is HistoricalDay weekdays
            ' back, not HistoricalDay trading days.
            Dim dtmOldest As Date = WeekdaysBefore(dtmToday, Active.HistoricalDay)
            Dim dtmStart, dtmEnd As Date
            ' Under eHide a stored "1" mode falls back to the "0" range.
            If m_TypeMode = "1" AndAlso Active.Permission <> enumPermission.eHide Then
                dtmStart = ParseDate(m_StartDate) : dtmEnd = ParseDate(m_EndDate)
                If dtmStart > dtmEnd Then
                    RaiseEvent SendErrorMsg("GetWebService", "The start date is after the end date.")
                    Exit Sub
                End If
                ' Under eLimit only the start is pulled forward to dtmOldest; the end is kept, and
                ' eShow keeps both dates as given.
                If Active.Permission = enumPermission.eLimit AndAlso dtmStart < dtmOldest Then dtmStart = dtmOldest
            Else
                dtmEnd = dtmToday
                ' For example, from a Monday with Interval 2: Friday counts 1 and Thursday counts
                ' 2, so the range is Thursday to Monday.
                dtmStart = WeekdaysBefore(dtmToday, Math.Min(m_Interval, Active.HistoricalDay))
            End If
            ' A range that reaches today lets DataIn add live trades; an earlier range stays as
            ' the reply gave it.
            bLive = dtmEnd >= dtmToday
            strRequest = String.Join("|", m_Symbol, TypeSymbol, dtmStart.ToString(DateFormat, CultureInfo.InvariantCulture), dtmEnd.ToString(DateFormat, CultureInfo.InvariantCulture))
            RaiseEvent StartGetWs(m_Symbol, TypeSymbol)
            RaiseEvent EnableLoading()
            ' The request text is also the user state, so the completed handler can tell whether
            ' the reply is still the latest.
            WebServices.ReturnValueAsync(m_KeyAuth, "0169", strRequest, strRequest)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("GetWebService", ex.Message)
        End Try
    End Sub

    ''' <summary>Reply "symbol|market|prev|ceiling|floor|boardLot|start|end|price;volume;buy;sell#...".</summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles WebServices.ReturnValueCompleted
        ' Raised for every reply, stale or failed, to pair with the EnableLoading raised when the
        ' request was sent.
        RaiseEvent Disableloading()
        Try
            ' A failed or stale reply (the view changed since it was sent) leaves the grid and
            ' levels untouched.
            If e.Error IsNot Nothing OrElse CStr(e.UserState) <> strRequest Then Exit Sub
            ' The levels are cleared before parsing, so an error reply shows an empty grid.
            dictLevels.Clear()
            Dim f As String() = e.Result.Split("|"c)
            ' A short or WS_ERROR reply shows the empty grid and raises no LoadComplete.
            If f.Length < 9 OrElse e.Result.StartsWith("WS_ERROR") Then
                ShowLevels()
                Exit Sub
            End If
            ' Val reads the leading number and gives 0 for text, so a board lot of "0" or of text
            ' becomes 1.
            dblPrev = Val(f(2)) : dblCeiling = Val(f(3)) : dblFloor = Val(f(4)) : intBoardLot = Math.Max(1, CInt(Val(f(5))))
            ' Rows with fewer than four fields, such as an empty trailing row, are skipped; a
            ' repeated price replaces the earlier row.
            For Each strRow As String In f(8).Split("#"c)
                Dim r As String() = strRow.Split(";"c)
                ' The key is the price as a Double from Val, and a live trade lands on this level
                ' only when its price parses to the same Double.
                If r.Length >= 4 Then dictLevels(Val(r(0))) = New Double() {Val(r(1)), Val(r(2)), Val(r(3))}
            Next
            ShowLevels()
            RaiseEvent LoadComplete(m_Symbol, TypeSymbol)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("WebServices_ReturnValueCompleted", ex.Message)
        End Try
    End Sub

    ''' <summary>Live messages of the symbol: LE and 3S trades add to their price level, SS, 3X and 3N set the limits and the previous close.</summary>
    Public Sub DataIn(ByVal strText As String)
        Try
            ' With no symbol, every message is ignored.
            If m_Symbol = "" Then Exit Sub
            oMsg.DataInMsg(strText)
            Select Case oMsg.MsgType
                Case "LE"
                    If oMsg.GetValue(Message.SET_LE.Share) <> m_Symbol OrElse Not bLive Then Exit Sub
                    ' The parser gets the symbol's board lot before the LE volume is read.
                    oMsg.Boardlot = intBoardLot
                    AddTrade(Val(oMsg.GetValue(Message.SET_LE.ExcPrice)), Val(oMsg.GetValue(Message.SET_LE.ExcVolume)), oMsg.GetValue(Message.SET_LE.Side))
                Case "3S"
                    If oMsg.GetValue(Message.TFEX_3S.Symbol) <> m_Symbol OrElse Not bLive Then Exit Sub
                    AddTrade(Val(oMsg.GetValue(Message.TFEX_3S.Last)), Val(oMsg.GetValue(Message.TFEX_3S.LastVolume)), oMsg.GetValue(Message.TFEX_3S.Side))
                Case "SS"
                    Dim strSecnum As String = oMsg.GetValue(Message.SET_SS.Secnum)
                    ' A secnum not in the dictionary is compared with the symbol as it stands.
                    If dictSymbolSecnum.ContainsKey(strSecnum) Then strSecnum = dictSymbolSecnum(strSecnum)
                    If strSecnum <> m_Symbol Then Exit Sub
                    dblCeiling = Val(oMsg.GetValue(Message.SET_SS.Ceiling))
                    dblFloor = Val(oMsg.GetValue(Message.SET_SS.Floor))
                    ' The previous close changes only when positive, but the ceiling and floor are
                    ' overwritten even with 0, which turns off their colours.
                    If Val(oMsg.GetValue(Message.SET_SS.PriorClosePrice)) > 0 Then dblPrev = Val(oMsg.GetValue(Message.SET_SS.PriorClosePrice))
                Case "3X"
                    If oMsg.GetValue(Message.TFEX_3X.Symbol) <> m_Symbol Then Exit Sub
                    dblCeiling = Val(oMsg.GetValue(Message.TFEX_3X.UpperpriceLimit))
                    dblFloor = Val(oMsg.GetValue(Message.TFEX_3X.LowerpriceLimit))
                Case "3N"
                    If oMsg.GetValue(Message.TFEX_3N.Symbol) <> m_Symbol Then Exit Sub
                    If Val(oMsg.GetValue(Message.TFEX_3N.PriorSettle)) > 0 Then dblPrev = Val(oMsg.GetValue(Message.TFEX_3N.PriorSettle))
                ' Other message types return here, without a redraw.
                Case Else
                    Exit Sub
            End Select
            ' Each matching message rebuilds the whole grid.
            ShowLevels()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("DataIn", ex.Message)
        End Try
    End Sub

    Private Sub AddTrade(ByVal dblPrice As Double, ByVal dblVolume As Double, ByVal strSide As String)
        ' A trade with a zero or negative price or volume is ignored.
        If dblPrice <= 0 OrElse dblVolume <= 0 Then Exit Sub
        If Not dictLevels.ContainsKey(dblPrice) Then dictLevels(dblPrice) = New Double(2) {}
        Dim arr As Double() = dictLevels(dblPrice)
        arr(0) += dblVolume
        ' The side is matched without regard to case; any other side adds only to the total, so
        ' Buy plus Sell can be less than Volume.
        If strSide.Trim.ToUpper = "B" Then arr(1) += dblVolume
        If strSide.Trim.ToUpper = "S" Then arr(2) += dblVolume
    End Sub

    ''' <summary>The levels, highest price first, grouped in bands of the period when grouping is chosen and allowed.</summary>
    Private Sub ShowLevels()
        Dim dblBand As Double = 0
        ' The band stays 0, one row per price, unless "Group" is chosen, the permission is eShow
        ' and the period is positive.
        If tsComboxGroupPrice.SelectedIndex = 1 AndAlso Active.GroupPricePermission = enumPermission.eShow AndAlso Val(tsTextBoxPeriod.Text) > 0 Then dblBand = Val(tsTextBoxPeriod.Text)
        Dim dictShown As New SortedDictionary(Of Double, Double())
        For Each kv As KeyValuePair(Of Double, Double()) In dictLevels
            ' With band 0.5, price 12.3 gives 24.6, floored to 24, which is 12.0. The inner Round
            ' keeps 0.3/0.1 (2.9999999999999996) from flooring to 2; it becomes 3, giving 0.3.
            Dim dblKey As Double = If(dblBand > 0, Math.Round(Math.Floor(Math.Round(kv.Key / dblBand, 6)) * dblBand, 6), kv.Key)
            If Not dictShown.ContainsKey(dblKey) Then dictShown(dblKey) = New Double(2) {}
            For i As Integer = 0 To 2
                dictShown(dblKey)(i) += kv.Value(i)
            Next
        Next
        ' %Vol is each row's share of this total, from undivided volumes; a zero total shows 0.00.
        Dim dblTotal As Double = dictShown.Values.Sum(Function(a) a(0))
        ' Only SET volumes are divided, and only when DisplayVolume is set; for example 1500
        ' shares with a lot of 100 shows 15.
        Dim dblUnit As Double = If(DisplayVolume AndAlso m_Type = enumType.eSET, intBoardLot, 1)
        gridVolume.Rows.Clear()
        ' SortedDictionary is ascending, so Reverse gives the highest price first.
        For Each kv As KeyValuePair(Of Double, Double()) In dictShown.Reverse()
            ' The price shows with two decimals; the volumes show as whole numbers with thousands
            ' separators.
            Dim intRow As Integer = gridVolume.Rows.Add(kv.Key.ToString("0.00"), (kv.Value(0) / dblUnit).ToString("#,##0"),
                (If(dblTotal = 0, 0, kv.Value(0) * 100 / dblTotal)).ToString("0.00"),
                (kv.Value(1) / dblUnit).ToString("#,##0"), (kv.Value(2) / dblUnit).ToString("#,##0"))
            Dim oRow As DataGridViewRow = gridVolume.Rows(intRow)
            oRow.Cells(0).Style.ForeColor = PriceColor(kv.Key)
            oRow.Cells(1).Style.ForeColor = VolumeColor
            oRow.Cells(2).Style.ForeColor = VolumeColor
            oRow.Cells(3).Style.ForeColor = BuyColor
            oRow.Cells(4).Style.ForeColor = SellColor
        Next
    End Sub

    Private Function PriceColor(ByVal dblPrice As Double) As Color
        ' The ceiling is checked before the floor and the previous close, so a price at the
        ' ceiling gets CeilingColor even though it is up; limits of 0 are skipped.
        If dblCeiling > 0 AndAlso dblPrice >= dblCeiling Then Return CeilingColor
        If dblFloor > 0 AndAlso dblPrice <= dblFloor Then Return FloorColor
        ' With no previous close (0), every positive price counts as up.
        If dblPrice > dblPrev Then Return UpColor
        If dblPrice < dblPrev Then Return DownColor
        Return NoChgColor
    End Function

    Private Shared Function ParseDate(ByVal str As String) As Date
        ' Only the exact DateFormat is accepted; any other text throws, and the callers' Try
        ' blocks report it.
        Return Date.ParseExact(str.Trim, DateFormat, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The weekday n weekdays before dtm.</summary>
    Private Shared Function WeekdaysBefore(ByVal dtm As Date, ByVal intDays As Integer) As Date
        ' Only weekdays are counted; a count of 0 or less returns dtm unchanged, even on a
        ' weekend.
        While intDays > 0
            dtm = dtm.AddDays(-1)
            If dtm.DayOfWeek <> DayOfWeek.Saturday AndAlso dtm.DayOfWeek <> DayOfWeek.Sunday Then intDays -= 1
        End While
        Return dtm
    End Function

    Private Sub SetPicker(ByVal dtp As DateTimePicker, ByVal strDate As String)
        Dim dtm As Date
        If Date.TryParseExact(strDate.Trim, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtm) Then
            ' bUpdating keeps dtp_ValueChanged from overwriting the stored dates or sending a
            ' request.
            bUpdating = True
            dtp.Value = dtm
            bUpdating = False
        End If
    End Sub

#Region "Toolbar and grid"
    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        If e.KeyCode = Keys.Enter Then ChangeSymbol(ComboBox_AutoComplete.Text)
    End Sub

    Private Sub ComboBox_AutoComplete_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_AutoComplete.SelectionChangeCommitted
        ' The selected item's text is handed to the same check as typed text.
        ChangeSymbol(CStr(ComboBox_AutoComplete.SelectedItem))
    End Sub

    ''' <summary>Space (the host's hot key): the symbol box takes the typing.</summary>
    Public Sub OnSpaceBar()
        ComboBox_AutoComplete.Focus()
    End Sub

    ''' <summary>Esc (the host sends it also when the window is deactivated): text typed in the symbol box is dropped for the symbol shown.</summary>
    Public Sub OnEsc()
        ComboBox_AutoComplete.Text = m_Symbol
    End Sub

    Private Sub tsComboMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tsComboMode.SelectedIndexChanged
        If bUpdating OrElse Not bLoaded Then Exit Sub
        ' Index 0 or 1 becomes "0" or "1"; the permission is not checked here, and GetWebService
        ' falls back under eHide.
        m_TypeMode = tsComboMode.SelectedIndex.ToString()
        RaiseItemChange()
        GetWebService()
    End Sub

    Private Sub tsTextBoxInterval_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tsTextBoxInterval.KeyDown
        ' Only Enter with numeric text applies; CInt rounds, so "2.6" becomes 3, and the Interval
        ' setter clamps negative numbers to 0.
        If e.KeyCode <> Keys.Enter OrElse Not IsNumeric(tsTextBoxInterval.Text) Then Exit Sub
        Interval = CInt(Val(tsTextBoxInterval.Text))
        RaiseItemChange()
        GetWebService()
    End Sub

    Private Sub dtp_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpStart.ValueChanged, dtpEnd.ValueChanged
        If bUpdating OrElse Not bLoaded Then Exit Sub
        ' Both pickers are read on either change, so one edit stores both dates.
        m_StartDate = dtpStart.Value.ToString(DateFormat, CultureInfo.InvariantCulture)
        m_EndDate = dtpEnd.Value.ToString(DateFormat, CultureInfo.InvariantCulture)
        RaiseItemChange()
        ' In the "0" mode the dates are only kept for later; no request is sent.
        If m_TypeMode = "1" Then GetWebService()
    End Sub

    Private Sub GroupPrice_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles tsComboxGroupPrice.SelectedIndexChanged
        ' Regrouping redraws from dictLevels without asking the service.
        If bLoaded Then ShowLevels()
    End Sub

    Private Sub tsTextBoxPeriod_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tsTextBoxPeriod.KeyDown
        If e.KeyCode = Keys.Enter AndAlso bLoaded Then ShowLevels()
    End Sub

    Private Sub gridVolume_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gridVolume.MouseDown
        If m_Symbol = "" Then Exit Sub
        If e.Button = MouseButtons.Right Then RaiseEvent OpenWith(m_Symbol)
        ' The drag colour comes from the previous close itself, so it is NoChgColor unless that
        ' price sits at or beyond a limit.
        If e.Button = MouseButtons.Left Then RaiseEvent Drag(m_Symbol, PriceColor(dblPrev))
    End Sub

    Private Sub Control_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles gridVolume.Enter, ComboBox_AutoComplete.Enter
        ' Focus on either the grid or the symbol box tells the host that this window is active.
        RaiseEvent Activated()
    End Sub
#End Region

End Class
