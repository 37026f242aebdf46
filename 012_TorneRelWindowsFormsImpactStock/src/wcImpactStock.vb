' Shows a paged stock watch list as a grid that clsGridList draws onto PictureBox1, one row per
' clsSymbol and eleven columns from Symbol to AccVal. oPages holds every page, and only ActivePage
' is drawn. Rows are filled in two ways: asynchronous web-service replies (load_ws for a whole
' semicolon list, ws for one symbol typed or dropped onto a row) and pushed broadcast text through
' DataIn. DataIn updates a symbol on every page that holds it but repaints only the active page.
' InnitialPages must build the pages before LoadControl, which measures, lays out and draws the
' grid once and sets Loaded. FlagGetWs is cleared while a request is pending, and DataIn, clicks
' and symbol edits are ignored until a completion handler sets it back.
Imports System.ComponentModel
Imports System.Reflection

''' <summary>
''' Most property setters below compare before assigning and touch the grid only once Loaded is
''' True, which LoadControl sets at its end. Before that they only store the field.
''' </summary>
Public Class wcImpactStock

    ' Dragge symbol
    Dim strDragSymbol As String
    'check loaded?
    Dim Loaded As Boolean

    'Declare clsGridList
    Public WithEvents oGridList As New clsGridList.clsGridList
    ''' <summary>
    ''' True when no web request is pending. Each ReturnValueAsync call is preceded or followed by
    ''' setting it False, and only the two completion handlers set it back to True.
    ''' </summary>
    Public FlagGetWs As Boolean = True

    ''' <summary>
    ''' Sample text for each column, filled by SetArrTextColWidth and measured by SetMinColumnWidth.
    ''' Index 0 is unused in all four column arrays, so array index equals grid column number.
    ''' </summary>
    Dim arrTextColumn(11) As String
    ''' <summary>
    ''' Pixel widths measured from arrTextColumn. ResizePictureBox never makes a column narrower
    ''' than these.
    ''' </summary>
    Dim arrMinWidthColumn(11) As Double
    ''' <summary>
    ''' Column 1 holds the symbol and row 1 repeats these names as the header row, which is why data
    ''' rows start at grid row 2 throughout the class.
    ''' </summary>
    Dim arrColName() As String = {"", "Symbol", "Impact", "Last", "Chg", "Prev", "Open", _
                                  "High", "Low", "%Mkt", "AccVol", "AccVal(K฿)"}
    ''' <summary>
    ''' Widths as percentages of the PictureBox width. They add up to 100 (11+11+8*7+11+11), so
    ''' before minimum widths apply the columns exactly fill the box.
    ''' </summary>
    Dim arrColWidth() As Double = {0, 11, 11, 8, 8, 8, 8, 8, _
                                   8, 8, 11, 11}

    ''' <summary>
    ''' Set by SelectedValueChanged when it has already started a lookup, so that the Enter key
    ''' handled next in KeyDown does not start a second one. Both key handlers clear it again.
    ''' </summary>
    Dim FlagKeyDown As Boolean
    ''' <summary>
    ''' True after a wheel turn on the closed combo box. SelectedValueChanged then ignores the
    ''' change, so scrolling through items starts no lookup. DropDown resets it.
    ''' </summary>
    Dim FlagMouseWheel As Boolean

    ''' <summary>
    ''' Set True when DisplayVolume changes and False just before web-service rows are written to
    ''' the grid.
    ''' </summary>
    Public FlagBoardlot As Boolean

    ' Graphic variable
    Dim gDC As Graphics

    'Pages variable
    Public oPages As New clsPagesCollection

    'Webservice Connection
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' A separate proxy for whole-list loads, so its completion goes to
    ''' load_ws_ReturnValueCompleted and not to the single-symbol handler. The connection setters
    ''' below configure both proxies alike.
    ''' </summary>
    Private WithEvents load_ws As New TorneRel.Libraries.WebService.wsRef.Service

#Region "Property"

    'Internal Controls
    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    ' Contains the total IPO price, if needed
    Dim dictIPOPrice As New Dictionary(Of String, Single)
    ''' <summary>
    ''' Symbol to IPO price. GetIPOPrice reads it only when a symbol's Prev is 0.
    ''' </summary>
    Public Property dictIPO() As Dictionary(Of String, Single)
        Get
            Return dictIPOPrice
        End Get
        Set(ByVal value As Dictionary(Of String, Single))
            ' Dictionary does not override Equals, so this is reference equality. Assigning the
            ' same instance again does nothing, and any other instance replaces the stored one.
            If Not dictIPOPrice.Equals(value) Then
                dictIPOPrice = value
            End If
        End Set
    End Property

    ' Internal auto-complete combobox
    Public Property ComboBox() As System.Windows.Forms.ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
        Set(ByVal value As System.Windows.Forms.ComboBox)
            ComboBox_AutoComplete = value
        End Set
    End Property

    ' Link background color when this control is hovered
    Dim m_BgLinkColor As Color = System.Drawing.Color.Coral
    Public Property BgLinkColor() As System.Drawing.Color
        Get
            Return m_BgLinkColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_BgLinkColor = value
        End Set
    End Property


    ' SymbolList
    Dim m_SymbolList As String
    ''' <summary>
    ''' Semicolon-separated symbols that LoadControl loads into the page at intPageIndex.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            m_SymbolList = value

            ' Only symbol
            If Loaded Then
                ' InStr returns 0 when ";" is absent. "ABC" therefore becomes the pending drag
                ' symbol, which the next MouseOver on a data row drops there through
                ' GetWsFromDragSymbol, while "ABC;DEF" clears any pending drag.
                If InStr(m_SymbolList, ";") <= 0 Then
                    strDragSymbol = m_SymbolList
                Else
                    strDragSymbol = ""
                End If
            End If
        End Set
    End Property

    ' Display current index page
    Public intPageIndex As Integer

#Region "GUI Property"
    Dim m_FontHeaderColor As Color
    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' The header cells change through RefreshFontColor, which leaves the repaint to
            ' Timer1, while HeaderBgColor below refreshes the PictureBox at once.
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If Loaded Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    Dim m_HeaderBgColor As Color
    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If Loaded Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Dim m_FlashColor As Color
    Public Property FlashColor() As System.Drawing.Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            m_FlashColor = value
        End Set
    End Property

    Dim m_DisplayVolume As Boolean = True
    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal value As Boolean)
            ' Toggling hides the editor combo box and reapplies the volume display for every
            ' symbol on every page, not only the active one. DataIn also reads this flag to decide
            ' whether incoming volume is multiplied by board lot.
            If m_DisplayVolume <> value Then
                m_DisplayVolume = value
                If Loaded Then
                    ComboBox_AutoComplete.Visible = False
                    FlagBoardlot = True
                    SetDisplayVolume()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Dim m_CeilingColor As Color
    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Ceiling, floor, up, normal, no-change and down colors all repaint through
            ' SetFontColor, which redraws only the active page. Other pages pick up the new colors
            ' when SetPageIndex shows them.
            If m_CeilingColor <> value Then
                m_CeilingColor = value
                If Loaded Then
                    ComboBox_AutoComplete.Visible = False
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Dim m_FloorColor As Color
    Public Property FloorColor() As System.Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_FloorColor <> value Then
                m_FloorColor = value
                If Loaded Then
                    ComboBox_AutoComplete.Visible = False
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Dim m_VolumeColor As System.Drawing.Color
    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_VolumeColor <> value Then
                m_VolumeColor = value
                If Loaded Then
                    ComboBox_AutoComplete.Visible = False
                    SetVolumeColor()
                End If
            End If
        End Set
    End Property

    Dim m_ValueColor As System.Drawing.Color
    Public Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_ValueColor <> value Then
                m_ValueColor = value
                If Loaded Then
                    ComboBox_AutoComplete.Visible = False
                    SetValueColor()
                End If
            End If
        End Set
    End Property

    Dim m_UpColor As System.Drawing.Color
    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_UpColor <> value Then
                m_UpColor = value
                If Loaded Then
                    ComboBox_AutoComplete.Visible = False
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Dim m_NormalColor As System.Drawing.Color
    Public Property NormalColor() As System.Drawing.Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_NormalColor <> value Then
                m_NormalColor = value
                If Loaded Then
                    ComboBox_AutoComplete.Visible = False
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Dim m_NoChgColor As System.Drawing.Color
    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_NoChgColor <> value Then
                m_NoChgColor = value
                If Loaded Then
                    ComboBox_AutoComplete.Visible = False
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Dim m_DownColor As System.Drawing.Color
    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_DownColor <> value Then
                m_DownColor = value
                If Loaded Then
                    ComboBox_AutoComplete.Visible = False
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Dim m_PrevColor As Color
    Public Property PrevColor() As System.Drawing.Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_PrevColor <> value Then
                m_PrevColor = value
                If Loaded Then
                    ComboBox_AutoComplete.Visible = False
                    SetPrevColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Checked by DataIn before it starts a flash timer for a price change on the active page.
    ''' </summary>
    Dim m_Flash As Boolean = True
    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal value As Boolean)
            m_Flash = value
        End Set
    End Property

    Dim m_AutoComplete As Boolean = True
    ''' <summary>
    ''' Also decides which key handler acts on Enter: ComboBox_AutoComplete_KeyDown when True,
    ''' ComboBox_AutoComplete_KeyPress when False.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            If m_AutoComplete <> value Then
                m_AutoComplete = value
                If Loaded Then
                    ComboBox_AutoComplete.Visible = False
                    initialAutoComplete()
                End If
            End If
        End Set
    End Property
#End Region

    Private _dictSymbolSecnum As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps the first field of an SS broadcast message to a symbol name. SS messages whose key is
    ''' not in the dictionary are dropped in DataIn.
    ''' </summary>
    Public Property dictSymbolSecnum() As Dictionary(Of String, String)
        Get
            Return _dictSymbolSecnum
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            _dictSymbolSecnum = value
        End Set
    End Property

#Region "Webservice Connection"
    Dim m_KeyAuth As String
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            m_KeyAuth = value
        End Set
    End Property

    Dim m_URL As String
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ' Both proxies always point at the same URL, so list loads and single lookups reach
            ' the same service.
            ws.Url = m_URL
            load_ws.Url = m_URL
        End Set
    End Property

    ' Set Web connection
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
            load_ws.Proxy = value
        End Set
    End Property

    ''' <summary>
    ''' The four connection setters below check each proxy for Nothing and apply the same value to
    ''' both.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not ws Is Nothing Then
                ws.Timeout = value
            End If
            If Not load_ws Is Nothing Then
                load_ws.Timeout = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            If Not ws Is Nothing Then
                ws.MyKeepAlive = value
            End If
            If Not load_ws Is Nothing Then
                load_ws.MyKeepAlive = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            If Not ws Is Nothing Then
                ws.SoapVersion = value
            End If
            If Not load_ws Is Nothing Then
                load_ws.SoapVersion = value
            End If
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            If Not ws Is Nothing Then
                ws.MyHttpVersion = value
            End If
            If Not load_ws Is Nothing Then
                load_ws.MyHttpVersion = value
            End If
        End Set
    End Property
#End Region

    Private m_BgColor As System.Drawing.Color
    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If Loaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Private m_GridColor As System.Drawing.Color
    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If m_GridColor <> value Then
                m_GridColor = value
                If Loaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Private m_FontName As String
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName <> value Then
                m_FontName = value
                If Loaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Private m_FontSize As Integer
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If m_FontSize <> value Then
                m_FontSize = value
                If Loaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read in oGridList_MouseOver before a tooltip text is set.
    ''' </summary>
    Dim m_ToolTip As Boolean = True
    Public Property ToolTip() As Boolean
        Get
            Return m_ToolTip
        End Get
        Set(ByVal value As Boolean)
            m_ToolTip = value
        End Set
    End Property
#End Region

#Region "Event"
    Public Event Activated()
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    ''' <summary>
    ''' StartGetWs is raised when a request begins, and LoadComplete is raised in the Finally block
    ''' of each completion handler.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event SendAlertMsg(ByVal AlertMsg As String)
    Public Event ItemChange(ByVal PageIndex As Single, ByVal Symbol As String, ByVal Index As Integer)
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    ''' <summary>
    ''' MouseOverColumn and MouseLeaveColumn are raised from the grid's hover events further down.
    ''' </summary>
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
#End Region

#Region "Set DataIn"
    ''' <summary>
    ''' One parser is reused for every DataIn call. DataInMsg overwrites its fields before MsgType
    ''' and GetValue read them.
    ''' </summary>
    Dim oMsg As New TorneRel.Libraries.BroadcastMsg.Message
    ''' <summary>
    ''' Symbols whose session figures ClearDRxSessionStat resets when an SS message carries RESET.
    ''' Symbols not in this list are left untouched.
    ''' </summary>
    Public oListOfSymbolDRx As New List(Of String)
    Dim oEncryptDecrypt As New TorneRel.Libraries.EncryptCharacter.EncryptCharacter

    ''' <summary>
    ''' Applies one broadcast line. LE lines overwrite a symbol's quote fields, and SS lines can
    ''' reset ceiling, floor and session figures. Updates are ignored while a web request is
    ''' pending, so a load or lookup reply is not overwritten mid-flight. Errors are reported
    ''' through SendErrorMsg instead of being thrown to the caller.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Try
            If Text = "" OrElse Not FlagGetWs Then Exit Sub

            oMsg.DataInMsg(Text)

            Select Case oMsg.MsgType
                Case "LE"
                    ' Display data
                    Dim pLast As Double = 0
                    For Each eachPage As clsListOfSymbols In oPages.ListOfSymbols
                        If eachPage.dictSymbols.ContainsKey(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Symbol_0)) Then
                            Dim oSymbol As clsSymbol = eachPage.dictSymbols(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Symbol_0))
                            With oSymbol
                                .Symbol = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Symbol_0)
                                .Impact = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Impact_16))
                                ' The old Last is kept before the overwrite so the flash check
                                ' below can tell whether the price moved.
                                pLast = .Last
                                .Last = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Last_1))
                                .Chg = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Chg_10))
                                .Prev = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Prev_9))
                                .High = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.High_3))
                                .Low = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Low_4))
                                .Open = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Open_8))
                                .PerMkt = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Percent_12))
                                ' With DisplayVolume off, the incoming volume is multiplied by the
                                ' symbol's BoardLot: 25 with a board lot of 100 is stored as 2500.
                                If m_DisplayVolume = False Then
                                    .Volume = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Volume_2)) * .BoardLot
                                Else
                                    .Volume = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Volume_2))
                                End If
                                .Value = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.Value_7))
                                ' Ceiling, floor and IPO are counted back from the end of the
                                ' message, not by fixed field number. With 20 fields, ceiling is
                                ' field 17, floor field 18 and IPO field 13. A zero ceiling
                                ' becomes 99999 and a zero floor becomes -0.01, the same
                                ' substitution the web-service handlers make.
                                .Ceiling = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))), "#,##0.00")
                                If .Ceiling = 0 Then .Ceiling = 99999
                                .Floor = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))), "#,##0.00")
                                .IPO = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7))
                                If .Floor = 0 Then .Floor = -0.01

                                ' After-Market, if Prev = IPO = 0, Last = 0 then, Let Chg be = 0
                                ' If the Prev is 0, and IPO is exist then, Chg = Last - IPO
                                If (.Prev = 0 And .IPO = 0) OrElse .Last = 0 Then
                                    .Chg = 0
                                ElseIf .Prev = 0 And .IPO <> 0 Then
                                    .Chg = .Last - .IPO
                                End If
                            End With

                            ' Only rows on the page currently displayed are written to the grid.
                            ' Copies on other pages keep the new values until SetPageIndex draws
                            ' them.
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(eachPage) Then
                                oSymbol.AddDataToGrid(Me, True)
                                If Flash Then
                                    ' Prices are compared as two-decimal strings, so moves that
                                    ' round the same do not flash. For example, 10.004 to 10.001
                                    ' both give "10.00".
                                    If Format(pLast, "#,##0.00") <> Format(oSymbol.Last, "#,##0.00") Then
                                        ' A System.Timers.Timer fires every 1000 ms on a
                                        ' thread-pool thread and calls clsFlashActive.FlashActive
                                        ' for this row. Anything that handler does to the control
                                        ' has to allow for that thread.
                                        Dim tmFlash As New Timers.Timer
                                        Dim oFlash As New clsFlashActive(Me, oSymbol, oSymbol.Row, 3, Nothing)
                                        tmFlash.Enabled = True
                                        tmFlash.Interval = 1000
                                        AddHandler tmFlash.Elapsed, AddressOf oFlash.FlashActive
                                    End If
                                End If
                            End If
                        End If
                    Next
                Case "SS"
                    Dim arrText As String() = Nothing
                    Dim sKey As String = ""
                    Dim strText As String = Text
                    ' The key in the first field is turned into a symbol through dictSymbolSecnum.
                    ' Without a match, sSymbol stays empty and the message is dropped.
                    sKey = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_SS.QU_0)
                    Dim sSymbol As String = ""
                    If dictSymbolSecnum.ContainsKey(sKey) Then
                        sSymbol = dictSymbolSecnum.Item(sKey)
                    End If
                    If sSymbol = "" Then Exit Sub
                    For Each eachPage As clsListOfSymbols In oPages.ListOfSymbols
                        If eachPage.dictSymbols.ContainsKey(sSymbol) Then
                            arrText = Split(strText, ",", -1, CompareMethod.Text)
                            ' The first three characters of the raw line are dropped and the rest
                            ' is split on ";". The RESET marker is then read from field 27, which
                            ' requires at least 28 fields.
                            strText = Text.Substring(3, Text.Length - 3)
                            arrText = Split(strText, ";", -1, CompareMethod.Text)
                            Dim oSymbol As clsSymbol = eachPage.dictSymbols(sSymbol)
                            If arrText.Length >= 28 Then
                                If arrText(27).Trim <> "" Then
                                    ' The check trims and upper-cases field 27, so " reset " also
                                    ' matches. The new ceiling and floor come from the parsed
                                    ' message, and the session figures are cleared before the row
                                    ' is redrawn.
                                    If arrText(27).Trim.ToUpper = "RESET" Then
                                        oSymbol.Ceiling = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_SS.Ceil_10))
                                        oSymbol.Floor = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_SS.Floor_11))
                                        ClearDRxSessionStat(oSymbol)
                                    End If
                                End If
                            End If
                            ' As with LE, only the active page's copy is redrawn.
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(eachPage) Then
                                oSymbol.AddDataToGrid(Me, True)
                            End If
                        End If
                    Next
            End Select

        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub DataIn ", oErr.Message)
        End Try
    End Sub
#End Region

#Region "Set Display Control"
    ' Set DisplayVolume
    Private Sub SetDisplayVolume()
        ' Visits every non-empty symbol on every page. The last argument is True only for the
        ' active page, using the same index comparison as DataIn.
        Try
            For Each oSymbols As clsListOfSymbols In oPages.ListOfSymbols
                For Each oSymbol As clsSymbol In oSymbols.Symbols
                    If oSymbol.Symbol <> "" Then
                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oSymbols) Then
                            oSymbol.SetDisplayVolume(Me, True, True)
                        Else
                            oSymbol.SetDisplayVolume(Me, True, False)
                        End If
                    End If
                Next
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg(" Sub SetDisplayVolume ", oErr.Message)
        End Try
    End Sub

    ' Refresh font color
    Private Sub SetFontColor()
        ' Redraws each non-empty row of the active page so cell colors are recomputed with the
        ' current color properties.
        Try
            For Each oSymbol As clsSymbol In oPages.ActivePage.Symbols
                If oSymbol.Symbol <> "" Then
                    oSymbol.AddDataToGrid(Me, True)
                End If
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg(" Sub SetFontColor ", oErr.Message)
        End Try
    End Sub

    'Page Index
    Public Sub SetPageIndex(ByVal Page As Integer)
        ' Page is a zero-based index into oPages.ListOfSymbols, and an out-of-range value is
        ' reported through SendErrorMsg. ActiveSymbol is moved row by row and ends on the last row
        ' of the page. Empty rows are blanked and their column 3 background is reset to BgColor.
        ' The Finally block repaints even after an error, once loaded.
        Try
            ComboBox_AutoComplete.Visible = False
            oPages.ActivePage = oPages.ListOfSymbols(Page)
            For Each oSymbol As clsSymbol In oPages.ActivePage.Symbols
                oPages.ActiveSymbol = oSymbol
                If oSymbol.Symbol <> "" Then
                    oSymbol.AddDataToGrid(Me, False)
                Else
                    For j As Integer = 1 To arrColName.Length
                        oGridList.TextMatrix(oSymbol.Row, j) = ""
                    Next
                    oGridList.BackColorMatrix(oSymbol.Row, 3) = m_BgColor
                End If
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub SetPageIndex ", oErr.Message)
        Finally
            If Loaded Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub

    'Loader SymbolList
    Public Sub LoadSymbolList(ByVal strSymbolList As String, ByVal pIndex As Integer)
        ' The i-th symbol goes to the i-th row, and empty entries leave a row blank. "A;;B" fills
        ' rows 0 and 2 and blanks row 1. More entries than rows fails on Symbols(i) and is
        ' reported. Rows past the list keep their previous symbol. A symbol repeated in the list
        ' gets both rows but only the first dictionary entry.
        Try
            Dim arrSymbol As String() = strSymbolList.Split(";")
            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
            oPages.ActivePage.dictSymbols.Clear()
            For i As Integer = 0 To arrSymbol.Length - 1
                oPages.ActivePage.Symbols(i).Symbol = arrSymbol(i)
                If oPages.ActivePage.Symbols(i).Symbol <> "" Then
                    If Not oPages.ActivePage.dictSymbols.ContainsKey(oPages.ActivePage.Symbols(i).Symbol) Then
                        oPages.ActivePage.dictSymbols.Add(arrSymbol(i), oPages.ActivePage.Symbols(i))
                    End If
                End If
            Next
            ' The flag is cleared before the asynchronous call, so DataIn and user edits stay off
            ' until load_ws_ReturnValueCompleted fills the rows by position and sets it back.
            RaiseEvent StartGetWs("", "SET")
            FlagGetWs = False
            load_ws.ReturnValueAsync(m_KeyAuth, "014", strSymbolList)
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub LoadSymbolList ", oErr.Message)
        Finally
            ' The Finally block hides the editor whether or not the load started.
            ComboBox_AutoComplete.Visible = False
        End Try
    End Sub

    ' Set value color
    Private Sub SetValueColor()
        ' Only rows with a symbol are recolored. Columns 2, 9 and 11 are Impact, %Mkt and AccVal
        ' in arrColName. Grid rows run from 2 (after the header) up to Rows inclusive.
        Try
            For i As Integer = 2 To oGridList.Rows
                If oGridList.TextMatrix(i, 1) <> "" Then
                    RefreshFontColor(i, 2, m_ValueColor)
                    RefreshFontColor(i, 9, m_ValueColor)
                    RefreshFontColor(i, 11, m_ValueColor)
                End If
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub SetValueColor ", oErr.Message)
        End Try
    End Sub

    ' Set volume color
    Private Sub SetVolumeColor()
        ' Recolors column 10, AccVol, on rows that hold a symbol.
        Try
            For i As Integer = 2 To oGridList.Rows
                If oGridList.TextMatrix(i, 1) <> "" Then
                    RefreshFontColor(i, 10, m_VolumeColor)
                End If
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub SetVolumeColor ", oErr.Message)
        End Try
    End Sub

    ' Set Prev color
    Private Sub SetPrevColor()
        ' Recolors column 5, Prev, on rows that hold a symbol.
        Try
            For i As Integer = 2 To oGridList.Rows
                If oGridList.TextMatrix(i, 1) <> "" Then
                    RefreshFontColor(i, 5, m_PrevColor)
                End If
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub SetPrevColor ", oErr.Message)
        End Try
    End Sub

    ' Set AutoComplete
    Private Sub initialAutoComplete()
        ' With AutoComplete on, the combo box has a drop-down list and suggests matches. With it
        ' off, it is a Simple box with no suggestions. The Enter handling switches between KeyDown
        ' and KeyPress in step with this.
        Try
            ' Initialize AutoComplete - Stocks
            If m_AutoComplete Then
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_AutoComplete.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
            Else
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_AutoComplete.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
            End If
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete ", oErr.Message)
        End Try
    End Sub

    'Remove Page
    Public Sub RemovePage(ByVal pIndex As Integer)
        ' ActivePage is not changed here, so SetNewPageIndex or SetPageIndex is what moves the
        ' control to a remaining page. Indexes of later pages shift down by one.
        Try
            ComboBox_AutoComplete.Visible = False
            oPages.ListOfSymbols.RemoveAt(pIndex)
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub RemovePage ", oErr.Message)
        End Try
    End Sub

    ' New Active Page index'
    Public Sub SetNewPageIndex(ByVal curPageIndex As Integer)
        ' Changes only which page is active. Nothing is redrawn until SetPageIndex or another
        ' repaint runs.
        Try
            oPages.ActivePage = oPages.ListOfSymbols(curPageIndex)
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub SetNewPageIndex ", oErr.Message)
        End Try
    End Sub

#End Region

#Region "Add Page"

    'Add New Page'
    Public Sub AddPage()
        ' The new page copies the active page's row count, and its rows are numbered from 2 to
        ' match the grid rows under the header, as InnitialPages does.
        Try
            ComboBox_AutoComplete.Visible = False
            Dim oListOfSymbols As New clsListOfSymbols
            For i As Integer = 1 To oPages.ActivePage.Symbols.Count
                Dim oSymbol As New clsSymbol
                oSymbol.Row = i + 1
                oListOfSymbols.Symbols.Add(oSymbol)
            Next
            oPages.ListOfSymbols.Add(oListOfSymbols)
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub AddPage ", oErr.Message)
        End Try
    End Sub

    ' Set DC
    Public Sub GetDC()
        ' The previous Graphics is disposed before a new one is taken from the PictureBox handle.
        ' oGridList receives the same object, so both always draw with the current one.
        Try
            If gDC IsNot Nothing Then gDC.Dispose()
            gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
            oGridList.gDC = gDC
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub GetDC ", oErr.Message)
        End Try
    End Sub

#End Region

#Region "Draw GridList"

    ' Set BgColor
    Private Sub SetBgColor()
        For i As Integer = 2 To oGridList.Rows
            oGridList.BackColorMatrix(i, 3) = m_BgColor
        Next
        oGridList.BackColor = m_BgColor
        PictureBox1.BackColor = m_BgColor
        Me.BackColor = m_BgColor
    End Sub

    ' Set Font
    Private Sub SetFont()
        ' The combo box gets the same font as the grid so the editor lines up with column 1.
        oGridList.FontName = m_FontName
        oGridList.FontSize = m_FontSize
        ComboBox_AutoComplete.Font = New Font(m_FontName, m_FontSize)
    End Sub

    ' Set grid color
    Private Sub SetGridColor()
        ' Turns grid borders on and sets their color. The editor is hidden because its position
        ' may no longer match the grid.
        ComboBox_AutoComplete.Visible = False
        oGridList.Border = True
        oGridList.BorderColor = m_GridColor
    End Sub

    ' Set Minimum column width
    Private Sub SetArrTextColWidth()
        ' Each string is the widest text the column is expected to show, measured later in the
        ' current font to get a minimum pixel width.
        arrTextColumn(0) = "x"
        arrTextColumn(1) = "CHARAN-F"
        arrTextColumn(2) = "000.0000"
        arrTextColumn(3) = "000.00"
        arrTextColumn(4) = "00.00"
        arrTextColumn(5) = "000.00"
        arrTextColumn(6) = "000.00"
        arrTextColumn(7) = "000.00"
        arrTextColumn(8) = "000.00"
        arrTextColumn(9) = "000.000"
        arrTextColumn(10) = "000,000,000"
        arrTextColumn(11) = "0,000,000,000"
    End Sub

    ''' <summary>
    ''' Needs gDC from GetDC and the strings from SetArrTextColWidth, so LoadControl calls GetDC,
    ''' then SetArrTextColWidth, then this. Widths are rounded: a measured 71.6 px becomes 72.
    ''' FontName and FontSize call it again because the measurements depend on the font.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim oSizeF As SizeF
        Dim oDrawFont As New Font(m_FontName, m_FontSize)
        Try
            For i As Integer = 1 To arrColName.Length - 1
                oSizeF = gDC.MeasureString(arrTextColumn(i), oDrawFont)
                arrMinWidthColumn(i) = Math.Round(oSizeF.Width)
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth ", oErr.Message)
        Finally
            oSizeF = Nothing
            oDrawFont.Dispose()
        End Try
    End Sub

    ' Set Head column name and width
    Private Sub DrawHeadTable()
        ' Adds columns 1 to 11 at their percentage widths, hides the grid's own header and writes
        ' the names into row 1 as bold, centered cells. Header colors then come from the
        ' ForeColorMatrix and BackColorMatrix of row 1.
        Try
            For j As Single = 1 To arrColName.Length - 1
                oGridList.AddColumn(arrColName(j), arrColWidth(j) * PictureBox1.Width / 100)
            Next
            oGridList.ColumnHeaderVisible = False

            ' Add Header Row
            oGridList.AddItem("")
            For j As Single = 1 To arrColName.Length - 1
                oGridList.TextMatrix(1, j) = arrColName(j)
                oGridList.ForeColorMatrix(1, j) = m_FontHeaderColor
                oGridList.BackColorMatrix(1, j) = m_HeaderBgColor
                oGridList.FontBoldMatrix(1, j) = True
                oGridList.TextAlignMatrix(1, j) = clsGridList.TextAlign.Center
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub DrawHeadTable ", oErr.Message)
        End Try
    End Sub

    'Set Header backcolor'
    Private Sub SetHeaderBgColor()
        For j As Single = 1 To arrColName.Length - 1
            oGridList.BackColorMatrix(1, j) = m_HeaderBgColor
        Next
    End Sub

    ' Set Header font color
    Private Sub SetFontHeaderColor()
        For j As Single = 1 To arrColName.Length - 1
            RefreshFontColor(1, j, m_FontHeaderColor)
        Next
    End Sub

#End Region

    ' Set column width'
    Private Sub ResizePictureBox()
        ' Each column gets its percentage share of the PictureBox width, but never less than its
        ' measured minimum. At 500 px, Chg's 8 % is 40 px; if "00.00" measured 45 px, the column
        ' is 45 px and the columns together are wider than the box.
        Try
            Dim Width As Double
            If ComboBox_AutoComplete.Visible = True Then ComboBox_AutoComplete.Visible = False

            For i As Single = 1 To arrColName.Length - 1
                Width = Math.Round(arrColWidth(i) * PictureBox1.Width / 100)
                If Width < arrMinWidthColumn(i) Then
                    Width = arrMinWidthColumn(i)
                End If
                oGridList.ColumnWidth(i) = Width
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub ResizePictureBox ", oErr.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds Page pages of Row rows each, numbered 2 to Row+1. Page=3 and Row=20 give three lists
    ''' of rows 2 to 21. It must run before LoadControl, which draws rows from ActivePage and
    ''' indexes pages by intPageIndex. A second call appends more pages and makes page 0 active.
    ''' </summary>
    Public Sub InnitialPages(ByVal Page As Integer, ByVal Row As Integer)
        Try
            For i As Integer = 1 To Page
                Dim oList As New clsListOfSymbols
                For j As Integer = 2 To Row + 1
                    Dim oSymbol As New clsSymbol
                    oSymbol.Row = j
                    oList.Symbols.Add(oSymbol)
                Next
                oPages.ListOfSymbols.Add(oList)
            Next
            oPages.ActivePage = oPages.ListOfSymbols(0)
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub InnitialPages ", oErr.Message)
        End Try
    End Sub

    ' Draw rows
    Private Sub DrawRow()
        ' Adds one grid row for each symbol on the active page. Last and Chg (columns 3 and 4) are
        ' underlined, matching the hand cursor that oGridList_MouseOver shows on them. Impact and
        ' %Mkt get four decimals, prices two, and volume and value none.
        Try
            If oPages.ActivePage Is Nothing Then Exit Sub
            For i As Integer = 2 To oPages.ActivePage.Symbols.Count + 1
                oGridList.AddItem("")
                oGridList.TextUnderlineMatrix(i, 3) = True
                oGridList.TextUnderlineMatrix(i, 4) = True

                oGridList.TextAlignMatrix(i, 1) = clsGridList.TextAlign.Left
                oGridList.TextAlignMatrix(i, 2) = clsGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, 3) = clsGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, 4) = clsGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, 5) = clsGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, 6) = clsGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, 7) = clsGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, 8) = clsGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, 9) = clsGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, 10) = clsGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, 11) = clsGridList.TextAlign.Right

                oGridList.FormatStringMatrix(i, 1) = ""
                oGridList.FormatStringMatrix(i, 2) = "#,##0.0000"
                oGridList.FormatStringMatrix(i, 3) = "#,##0.00"
                oGridList.FormatStringMatrix(i, 4) = "#,##0.00"
                oGridList.FormatStringMatrix(i, 5) = "#,##0.00"
                oGridList.FormatStringMatrix(i, 6) = "#,##0.00"
                oGridList.FormatStringMatrix(i, 7) = "#,##0.00"
                oGridList.FormatStringMatrix(i, 8) = "#,##0.00"
                oGridList.FormatStringMatrix(i, 9) = "#,##0.0000"
                oGridList.FormatStringMatrix(i, 10) = "#,##0"
                oGridList.FormatStringMatrix(i, 11) = "#,##0"
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub DrawRow ", oErr.Message)
        End Try
    End Sub

#Region "Check symbol in pages"

    ' Check symbol in pages'
    Private Function CheckSymbolInStock(ByVal nSymbol As String) As Boolean
        ' Returns True when the symbol is already on the active page and steps ActiveSymbol back
        ' one row, wrapping from index 0 to the last index (Rows-2, because Rows includes the
        ' header). The next OnSpacebar therefore reopens the editor on the same row. When no
        ' symbol matches, or on an error, the Function falls through and returns False.
        Try
            For Each oSymbol As clsSymbol In oPages.ActivePage.Symbols
                If oSymbol.Symbol = nSymbol Then
                    Dim intStepAgain As Integer = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
                    If intStepAgain = 0 Then
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridList.Rows - 2)
                    Else
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(intStepAgain - 1)
                    End If
                    Return True
                End If
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Function CheckSymbolStock ", oErr.Message)
        End Try
    End Function

    ''' <summary>
    ''' The same step back as in CheckSymbolInStock, used after a rejected or cleared entry so the
    ''' next Spacebar returns to the row just edited.
    ''' </summary>
    Private Sub CheckStepAgian()
        Dim intStepAgain As Integer = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
        If intStepAgain = 0 Then
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridList.Rows - 2)
        Else
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(intStepAgain - 1)
        End If
    End Sub

#End Region

    ' Press Spacebar
    Public Sub OnEsc()
        ComboBox_AutoComplete.Visible = False
    End Sub
    ''' <summary>
    ''' Moves ActiveSymbol to the next row, wrapping from the last row to the first. With 20 rows,
    ''' row 21 goes to index 0 (row 2). The editor is then placed over column 1 of that row. Nothing
    ''' happens while a request is pending.
    ''' </summary>
    Public Sub OnSpacebar()
        Try
            ComboBox_AutoComplete.Visible = False
            If Not FlagGetWs Then Exit Sub
            If oPages.ActiveSymbol Is Nothing OrElse _
                oPages.ActiveSymbol.Row >= oPages.ActivePage.Symbols.Count + 1 Then
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(0)
            Else
                Dim idx As Integer = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(idx + 1)
            End If
            ' A new Font is made for the comparison and disposed when the combo box already uses
            ' an equal font, otherwise it becomes the combo box's font.
            Dim oDrawFont As Font = New Font(m_FontName, m_FontSize)
            If ComboBox_AutoComplete.Font.Equals(oDrawFont) Then
                oDrawFont.Dispose()
            Else
                ComboBox_AutoComplete.Font = oDrawFont
            End If
            ComboBox_AutoComplete.SelectedText = ""
            ComboBox_AutoComplete.Text = oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1)
            ComboBox_AutoComplete.Left = oGridList.GetCellLeft(oPages.ActiveSymbol.Row, 1)
            ComboBox_AutoComplete.Top = oGridList.GetCellTop(oPages.ActiveSymbol.Row, 1)
            ComboBox_AutoComplete.Height = oGridList.RowHeight
            ComboBox_AutoComplete.Width = oGridList.ColumnWidth(1)
            ComboBox_AutoComplete.Visible = True
            ComboBox_AutoComplete.Focus()
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub OnSpacebar ", oErr.Message)
        End Try
    End Sub

#Region "Clear GridList"
    'Clear All GridLsit
    Public Sub ClearAllGridList()
        ' Blanks the text of the active page's rows but leaves the symbol objects and dictSymbols
        ' as they are. ActiveSymbol ends on the last row.
        Try
            For i As Integer = 0 To oPages.ActivePage.Symbols.Count - 1
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(i)
                If oGridList.TextMatrix(i + 2, 1) <> "" Then
                    For j As Integer = 1 To arrColName.Length
                        oGridList.TextMatrix(i + 2, j) = ""
                    Next
                End If
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub ClearAllGridList ", oErr.Message)
        Finally
            If Loaded Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Points the active row at a new symbol. The old symbol's dictionary entry is removed here and
    ''' ws_ReturnValueCompleted adds the new one when the reply arrives. The Finally block always
    ''' clears FlagGetWs and raises StartGetWs, and only ws_ReturnValueCompleted sets the flag back
    ''' to True.
    ''' </summary>
    Private Sub GetWebService(ByVal Symbol As String)
        Try
            If FlagGetWs Then
                If Not oPages.ActiveSymbol.Symbol = "" Then
                    If oPages.ActivePage.dictSymbols.ContainsKey(oPages.ActiveSymbol.Symbol) Then
                        oPages.ActivePage.dictSymbols.Remove(oPages.ActiveSymbol.Symbol)
                    End If
                End If
                oPages.ActiveSymbol.Symbol = Symbol
                ws.ReturnValueAsync(m_KeyAuth, "014", Symbol)
            End If
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService ", oErr.Message)
        Finally
            FlagGetWs = False
            RaiseEvent StartGetWs(Symbol, "SET")
        End Try
    End Sub

    Private Delegate Sub ClearDRxSessionStatHandler(ByVal oSymbol As clsSymbol)
    ''' <summary>
    ''' Called from DataIn, which may run off the UI thread, so it re-invokes itself on the
    ''' control's thread through the delegate. Only symbols in oListOfSymbolDRx are reset. Prev
    ''' takes the last price, so with Last 12.50 the new Prev is 12.50 and Chg is 0.
    ''' </summary>
    Private Sub ClearDRxSessionStat(ByVal oSymbol As clsSymbol)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ClearDRxSessionStatHandler(AddressOf ClearDRxSessionStat), New Object() {oSymbol})
            Else
                If oSymbol.Symbol <> "" Then
                    If oListOfSymbolDRx.Contains(oSymbol.Symbol) Then
                        With oSymbol
                            .High = 0
                            .Low = 0
                            .Open = 0
                            .Prev = .Last
                            .Chg = 0
                            .Value = 0
                            .Volume = 0
                            .Impact = 0
                            .PerMkt = 0
                        End With
                    End If
                End If
            End If
        Catch oErr As Exception
            ' Errors here go to DetectErrorMsg with the declaring type and method name, not to
            ' SendErrorMsg.
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString, oErr, "")
        End Try
    End Sub

    ''' <summary>
    ''' Events can only be raised by the class that declares them, so this Public method lets other
    ''' code raise SendErrorMsg for this control.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub


    'Check in AutoComplete'
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        ' Contains compares strings exactly, and every caller passes upper-cased text, so the
        ' custom source has to hold symbols in upper case to match. Empty text is never accepted.
        If text <> "" Then
            If ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text) Then
                Return True
            End If
        Else
            Return False
        End If
        Return False
    End Function

    ' Refresh front color
    Public Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color)
        If oGridList.ForeColorMatrix(Row, Col) <> Color Then
            oGridList.ForeColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub

    ' Check string
    Public Function ChkVal(ByVal Value As String) As String
        If Value = "" OrElse Not IsNumeric(Value) Then
            Value = "0.0000"
        Else
            Value = Format(CDbl(Value), "#,##0.0000")
        End If
        Return Value
    End Function

    ' Compare color
    Public Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As Color
        If InputValue > CompareValue Then Return m_UpColor
        If InputValue < CompareValue Then Return m_DownColor
        Return m_NoChgColor
    End Function

    ' Refresh text matrix
    Public Sub RefreshTextMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal value As String)
        If oGridList.TextMatrix(Row, Col) <> value Then
            oGridList.TextMatrix(Row, Col) = value
            Timer1.Start()
        End If
    End Sub
#End Region

#Region "Clear all GridList"
    ' Clear all grid text
    Public Sub ClearAllData()
        ' Blanks every data row from 2 to Rows. The header row and the symbol objects are left
        ' alone.
        For i As Integer = 2 To oGridList.Rows
            For j As Integer = 1 To arrColName.Length - 1
                oGridList.TextMatrix(i, j) = ""
            Next
        Next
    End Sub

    ' Clear Traget data
    Public Sub ClearListOfData()
        ' Data counts rows from 0, so grid row i matches Symbols(i-2). A non-empty row 5 replaces
        ' Symbols(3) with a fresh clsSymbol that keeps Row 5 and raises ItemChange(page, "", 3).
        ' The dictionary is emptied and all text is blanked afterwards.
        Dim Data As Integer = 0
        For i As Integer = 2 To oGridList.Rows
            If oGridList.TextMatrix(i, 1) <> "" Then
                Dim oSymbol As New clsSymbol
                oSymbol.Row = i
                oPages.ActivePage.Symbols(Data) = oSymbol
                RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), "", Data)
            End If
            Data = Data + 1
        Next
        oPages.ActivePage.dictSymbols.Clear()
        ClearAllData()
        PictureBox1.Refresh()
    End Sub

#End Region

    ''' <summary>
    ''' Row is a grid row (2 or more). The symbol is cleared from the matching page slot and its
    ''' dictionary entry, and each cell is blanked through RefreshTextMatrix. ItemChange is raised
    ''' from Finally, so the host hears of the row even if clearing failed.
    ''' </summary>
    Private Sub ClearGridList(ByVal Row As Integer)
        Try
            strDragSymbol = ""
            Dim Symbol As String = ""
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(Row - 2)
            Symbol = oPages.ActiveSymbol.Symbol
            oPages.ActiveSymbol.Symbol = ""
            If Symbol <> "" Then
                If oPages.ActivePage.dictSymbols.ContainsKey(Symbol) Then
                    oPages.ActivePage.dictSymbols.Remove(Symbol)
                End If
            End If

            For j As Integer = 1 To arrColName.Length - 1
                RefreshTextMatrix(Row, j, "")
            Next
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub ClearGridList ", oErr.Message)
        Finally
            RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 2)
        End Try
    End Sub

#Region "Load Control"
    ' Load UserControl'
    Public Sub LoadControl()
        ' Runs its body once. The order matters: GetDC must come before SetMinColumnWidth, widths
        ' must be measured before ResizePictureBox, and header and rows must exist before symbols
        ' are loaded. A list of only semicolons such as ";;" counts as empty, and then only the
        ' page at intPageIndex is made active.
        Try
            If Not Loaded Then
                ComboBox_AutoComplete.Visible = False
                GetDC()
                SetFont()
                SetBgColor()
                SetGridColor()
                SetArrTextColWidth()
                SetMinColumnWidth()
                DrawHeadTable()
                DrawRow()
                ResizePictureBox()
                initialAutoComplete()
                If m_SymbolList <> "" AndAlso m_SymbolList.Replace(";", "") <> "" Then
                    GetLoadSymbolList(m_SymbolList)
                Else
                    oPages.ActivePage = oPages.ListOfSymbols.Item(intPageIndex)
                End If
            End If
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub wcImpactStock_Load ", oErr.Message)
        Finally
            PictureBox1.Refresh()
            ' Loaded is set in Finally, so even after a failed step the property setters start
            ' repainting.
            Loaded = True
        End Try
    End Sub

    ''' <summary>
    ''' The Load event does nothing. Grid setup happens only when LoadControl is called.
    ''' </summary>
    Private Sub wcImpactStock_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Same flow as LoadSymbolList, but the page comes from intPageIndex and every entry, including
    ''' empty ones, is offered to the dictionary.
    ''' </summary>
    Private Sub GetLoadSymbolList(ByVal strSymbolList As String)
        Try
            oPages.ActivePage = oPages.ListOfSymbols.Item(intPageIndex)
            ComboBox_AutoComplete.Visible = False
            Dim arrSymbol As String() = strSymbolList.Split(";")
            oPages.ActivePage.dictSymbols.Clear()
            For i As Integer = 0 To arrSymbol.Length - 1
                oPages.ActivePage.Symbols(i).Symbol = arrSymbol(i)
                If Not oPages.ActivePage.dictSymbols.ContainsKey(arrSymbol(i)) Then
                    oPages.ActivePage.dictSymbols.Add(arrSymbol(i), oPages.ActivePage.Symbols(i))
                End If
            Next
            RaiseEvent StartGetWs("", "SET")
            FlagGetWs = False
            load_ws.ReturnValueAsync(m_KeyAuth, "014", strSymbolList)
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub GetLoadSymbolList ", oErr.Message)
        End Try
    End Sub
#End Region

#Region "GUI Event"
    ''' <summary>
    ''' Only data rows with a symbol raise DoubleClickColumn, which passes the symbol with the
    ''' clicked grid row and column. Header clicks and clicks while a request is pending are
    ''' ignored.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            If FlagGetWs Then
                If oGridList.OnMouseDown(e.X, e.Y) Then
                    If oGridList.RowSel <= 1 Then Exit Sub
                    If oGridList.TextMatrix(oGridList.RowSel, 1) <> "" Then
                        RaiseEvent DoubleClickColumn(oGridList.TextMatrix(oGridList.RowSel, 1), oGridList.RowSel, oGridList.ColSel)
                    End If
                End If
            End If
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick ", oErr.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A right click raises OpenWith with the row's symbol, or with an empty string on the header
    ''' row. A left click on a non-empty symbol cell raises Drag with the text and its current
    ''' color, except when the text is "Enter".
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim SelCol As Integer
        Dim SelRow As Integer

        Try
            RaiseEvent Activated()
            If FlagGetWs AndAlso Not oGridList Is Nothing AndAlso oGridList.OnMouseDown(e.X, e.Y) Then

                SelRow = oGridList.RowSel
                SelCol = oGridList.ColSel
                If SelRow > 1 AndAlso Not oGridList Is Nothing Then
                    If e.Button = System.Windows.Forms.MouseButtons.Right Then
                        RaiseEvent OpenWith(oGridList.TextMatrix(SelRow, 1))
                    End If
                ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
                    RaiseEvent OpenWith("")
                End If

                If SelRow > 1 AndAlso SelCol = 1 Then
                    If e.Button = System.Windows.Forms.MouseButtons.Left Then
                        If Not oGridList Is Nothing Then
                            If oGridList.TextMatrix(SelRow, SelCol) <> "" AndAlso oGridList.TextMatrix(SelRow, SelCol) <> "Enter" Then
                                RaiseEvent Drag(oGridList.TextMatrix(SelRow, SelCol), oGridList.ForeColorMatrix(SelRow, SelCol))
                            End If
                        End If
                    End If
                End If

            End If
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown ", oErr.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The grid turns mouse positions into its MouseOver and MouseLeave events, handled below.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If Not oGridList Is Nothing Then
            oGridList.OnMouseOver(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' The editor is hidden on every release. On a data row, ActiveSymbol follows the clicked row.
    ''' Only a left click on column 1 opens the editor there, showing the row's symbol upper-cased
    ''' and fully selected so typing replaces it.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        ComboBox_AutoComplete.Visible = False
        ComboBox_AutoComplete.Text = ""
        Try
            If oGridList.OnMouseDown(e.X, e.Y) Then
                If oGridList.RowSel <= 1 OrElse Not FlagGetWs Then
                    FlagKeyDown = False
                    Exit Sub
                End If
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridList.RowSel - 2)
                oPages.ActiveSymbol.Row = oGridList.RowSel
                If oGridList.ColSel <> 1 Then Exit Sub
                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    ComboBox_AutoComplete.Text = oGridList.TextMatrix(oGridList.RowSel, oGridList.ColSel).ToUpper
                    ComboBox_AutoComplete.SelectionLength = Len(ComboBox_AutoComplete.Text)
                    ComboBox_AutoComplete.Left = oGridList.GetCellLeft(oGridList.RowSel, oGridList.ColSel)
                    ComboBox_AutoComplete.Top = oGridList.GetCellTop(oGridList.RowSel, oGridList.ColSel)
                    ComboBox_AutoComplete.Width = oGridList.ColumnWidth(1)
                    ComboBox_AutoComplete.Height = oGridList.RowHeight
                    ComboBox_AutoComplete.Visible = True
                    ComboBox_AutoComplete.Focus()
                End If
            End If
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseUp ", oErr.Message)
        Finally
            FlagKeyDown = False
        End Try
    End Sub

    ''' <summary>
    ''' Columns are drawn before rows, both onto the Graphics of the paint event.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles PictureBox1.Paint
        oGridList.DrawColumns(e.Graphics)
        oGridList.DrawRows(e.Graphics)
    End Sub
#End Region

    ''' <summary>
    ''' Returns 0, the Double default, when the symbol has no entry or an error occurs.
    ''' </summary>
    Public Function GetIPOPrice(ByVal strSymbol As String) As Double
        Try
            If Not dictIPO Is Nothing AndAlso dictIPO.ContainsKey(strSymbol) Then
                Return dictIPO(strSymbol)
            End If
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Function GetIPOPrice ", oErr.Message)
        End Try
    End Function

#Region "Load Symbol Websevice Event"

    Private Sub load_ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles load_ws.ReturnValueCompleted
        Try
            Dim Result As String = e.Result
            ' A reply is rejected when empty or when it contains "error" or "exception". InStr
            ' here is case-sensitive, so only lower-case markers count, and a rejected reply is
            ' passed to SendErrorMsg as text.
            If Result <> "" AndAlso InStr(Result, "error") <= 0 AndAlso InStr(Result, "exception") <= 0 Then
                ' Records are separated by "|" and fields by ";". Record i fills Symbols(i), shown
                ' on grid row i+2, so record order must match the list sent in the request.
                Dim arrResult As String() = Split(Result, "|")
                For i As Integer = 0 To arrResult.Length - 1
                    Dim aStr As String() = Split(arrResult(i), ";")
                    If aStr(0) <> "" Then
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(i)
                        With oPages.ActiveSymbol
                            ' Field 0 is decoded into the symbol name, and fields 1 to 13 are
                            ' Impact, Last, Chg, Prev, Open, High, Low, %Mkt, Volume, Value,
                            ' Ceiling, Floor and BoardLot. Chg is taken raw and may be overridden
                            ' by the Prev and IPO rule below.
                            .Symbol = oEncryptDecrypt.Decode(aStr(0))
                            .Impact = ChkVal(aStr(1))
                            .Last = ChkVal(aStr(2))
                            .Chg = aStr(3)
                            .Prev = ChkVal(aStr(4))
                            ' The IPO price is looked up only when Prev is 0. Otherwise IPO keeps
                            ' whatever value the symbol already had.
                            If .Prev = 0 Then .IPO = GetIPOPrice(.Symbol)
                            .Open = ChkVal(aStr(5))
                            .High = ChkVal(aStr(6))
                            .Low = ChkVal(aStr(7))
                            .PerMkt = ChkVal(aStr(8))
                            .Volume = ChkVal(aStr(9))
                            .Value = ChkVal(aStr(10))
                            .Ceiling = ChkVal(aStr(11))
                            If .Ceiling = 0 Then .Ceiling = 99999
                            .Floor = ChkVal(aStr(12))
                            If .Floor = 0 Then .Floor = -0.01
                            .BoardLot = ChkVal(aStr(13))

                            ' After-Market, if Prev = IPO = 0, Last = 0 then, Let Chg be = 0
                            ' If the Prev is 0, and IPO is exist then, Chg = Last - IPO
                            If (.Prev = 0 And .IPO = 0) OrElse .Last = 0 Then
                                .Chg = 0
                            ElseIf .Prev = 0 And .IPO <> 0 Then
                                .Chg = .Last - .IPO
                            End If
                        End With

                        FlagBoardlot = False
                        oPages.ActiveSymbol.AddDataToGrid(Me, False)
                        oPages.ActiveSymbol.SetDisplayVolume(Me, False, True)
                    Else
                        For j As Integer = 1 To arrColName.Length
                            oGridList.TextMatrix(i + 2, j) = ""
                        Next
                    End If
                Next
            Else
                RaiseEvent SendErrorMsg("Sub load_ws_ReturnValueCompleted ", Result)
            End If
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub load_ws_ReturnValueCompleted ", oErr.Message)
        Finally
            ' Runs whatever the outcome, so the host always gets LoadComplete and input is
            ' re-enabled.
            RaiseEvent LoadComplete("", "SET")
            FlagGetWs = True
            PictureBox1.Refresh()
        End Try
    End Sub
#End Region

#Region "GetWebService Event"
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim Result As String = e.Result
            If Result <> "" AndAlso InStr(Result, "error") <= 0 AndAlso InStr(Result, "exception") <= 0 Then
                ' One record split on ";". Field 0 is skipped because GetWebService has already
                ' put the requested symbol on the active row, and fields 1 to 13 follow the same
                ' order as in the list load.
                Dim arrResult As String() = Split(Result, ";")
                With oPages.ActiveSymbol
                    .Symbol = .Symbol
                    .Impact = ChkVal(arrResult(1))
                    .Last = ChkVal(arrResult(2))
                    .Chg = arrResult(3)
                    .Prev = ChkVal(arrResult(4))
                    If .Prev = 0 Then .IPO = GetIPOPrice(.Symbol)
                    .Open = ChkVal(arrResult(5))
                    .High = ChkVal(arrResult(6))
                    .Low = ChkVal(arrResult(7))
                    .PerMkt = ChkVal(arrResult(8))
                    .Volume = ChkVal(arrResult(9))
                    .Value = ChkVal(arrResult(10))
                    .Ceiling = ChkVal(arrResult(11))
                    If .Ceiling = 0 Then .Ceiling = 99999
                    .Floor = ChkVal(arrResult(12))
                    If .Floor = 0 Then .Floor = -0.01
                    .BoardLot = arrResult(13)

                    ' After-Market, if Prev = IPO = 0, Last = 0 then, Let Chg be = 0
                    ' If the Prev is 0, and IPO is exist then, Chg = Last - IPO
                    If (.Prev = 0 And .IPO = 0) OrElse .Last = 0 Then
                        .Chg = 0
                    ElseIf .Prev = 0 And .IPO <> 0 Then
                        .Chg = .Last - .IPO
                    End If
                End With
            Else
                oPages.ActiveSymbol.Symbol = oPages.ActiveSymbol.Symbol
            End If
            ' The symbol is added to the page dictionary even when the reply was rejected, so
            ' DataIn can update it later. Dictionary.Add throws when the key is already present,
            ' and that exception skips the grid update and goes to SendErrorMsg.
            oPages.ActivePage.dictSymbols.Add(oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol)
            FlagBoardlot = False
            oPages.ActiveSymbol.AddDataToGrid(Me, True)
            oPages.ActiveSymbol.SetDisplayVolume(Me, True, True)
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted ", oErr.Message)
        Finally
            FlagKeyDown = False
            FlagGetWs = True
            RaiseEvent LoadComplete("", "")
            ' ItemChange reports the zero-based slot (Row-2) and the symbol now on it, so the host
            ' can record which symbol sits where on each page.
            RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 2)
        End Try
    End Sub
#End Region

#Region "AutoComplete Event"

    ''' <summary>
    ''' Opening the list clears the wheel flag, so a choice made from the open list is handled by
    ''' SelectedValueChanged.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.DropDown
        FlagMouseWheel = False
    End Sub

    Dim intClearNumber As Integer = 0
    ''' <summary>
    ''' A 50 ms WinForms timer clears the row on each tick and stops after the tenth, so
    ''' ClearGridList runs ten times over about half a second. intClearNumber is shared and reset
    ''' here, so starting a second timer also restarts the count of one still running.
    ''' </summary>
    Private Sub ConfirmClearAgian(ByVal intTempCurIdx As Integer)
        Try
            Dim tmConfirmClearAgian As New System.Windows.Forms.Timer
            AddHandler tmConfirmClearAgian.Tick, AddressOf tmConfirmClearAgian_Tick
            tmConfirmClearAgian.Tag = intTempCurIdx
            tmConfirmClearAgian.Interval = 50
            intClearNumber = 0
            tmConfirmClearAgian.Start()
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub ConfirmClearAgian ", oErr.Message)
        End Try
    End Sub

    Private Sub tmConfirmClearAgian_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim intTempCurIdx As Integer = 0
        Try
            intClearNumber += 1
            intTempCurIdx = CType(sender, System.Windows.Forms.Timer).Tag
            If intClearNumber >= 10 Then
                CType(sender, System.Windows.Forms.Timer).Stop()
                sender = Nothing
            End If
            ClearGridList(intTempCurIdx)
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub tmConfirmClearAgian_Tick ", oErr.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enter handling when AutoComplete is on. Empty text clears the row and steps back. Text not
    ''' in the suggestion source only steps back. A symbol already on the page is stepped back
    ''' inside CheckSymbolInStock. Anything else starts a lookup. Each of these paths ends by hiding
    ''' the editor, and Enter is skipped if SelectedValueChanged has just started a lookup.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, _
                ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles ComboBox_AutoComplete.KeyDown
        If Not ComboBox_AutoComplete.Visible Then Exit Sub
        If e.KeyCode = Keys.Enter AndAlso m_AutoComplete AndAlso Not FlagKeyDown Then
            FlagKeyDown = False
            Dim Symbol As String = ComboBox_AutoComplete.Text.ToUpper
            If Symbol = "" Then
                ClearGridList(oPages.ActiveSymbol.Row)
                ConfirmClearAgian(oPages.ActiveSymbol.Row)
                CheckStepAgian()
                GoTo EndFind
            End If

            If Not CheckInAutoComplete(Symbol) Then
                CheckStepAgian()
                GoTo EndFind
            End If

            If CheckSymbolInStock(Symbol) Then GoTo EndFind
            GetWebService(Symbol)

EndFind:    ComboBox_AutoComplete.Text = ""
            ComboBox_AutoComplete.Visible = False
        End If
        FlagKeyDown = False
    End Sub

    ''' <summary>
    ''' The same Enter flow for when AutoComplete is off. Character 13 is the carriage return sent
    ''' by Enter.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles ComboBox_AutoComplete.KeyPress
        If Not ComboBox_AutoComplete.Visible Then Exit Sub
        If Asc(e.KeyChar) = 13 AndAlso Not m_AutoComplete Then
            FlagKeyDown = False
            Dim Symbol As String = ComboBox_AutoComplete.Text.ToUpper
            If Symbol = "" Then
                ClearGridList(oPages.ActiveSymbol.Row)
                ConfirmClearAgian(oPages.ActiveSymbol.Row)
                CheckStepAgian()
                GoTo EndFind
            End If

            If Not CheckInAutoComplete(Symbol) Then
                CheckStepAgian()
                GoTo EndFind
            End If

            If CheckSymbolInStock(Symbol) Then GoTo EndFind
            GetWebService(Symbol)
EndFind:    ComboBox_AutoComplete.Text = ""
            ComboBox_AutoComplete.Visible = False
        End If
        FlagKeyDown = False
    End Sub

    Private Sub ComboBox_AutoComplete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseDown
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' A wheel turn on the closed box sets the flag so the resulting value change is ignored. With
    ''' the list open, wheel turns count as browsing and the flag is cleared.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel
        If ComboBox_AutoComplete.DroppedDown AndAlso ComboBox_AutoComplete.Visible Then
            FlagMouseWheel = False
        Else
            FlagMouseWheel = True
        End If
    End Sub

    ''' <summary>
    ''' Starts a lookup when a suggestion is picked and the text differs from the row's current
    ''' symbol. Unlike the Enter handlers, empty text is not handled as a clear. FlagKeyDown stops
    ''' the Enter key that may follow from starting a second lookup.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        If Not ComboBox_AutoComplete.Visible Then Exit Sub
        If oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1) <> ComboBox_AutoComplete.Text Then
            If m_AutoComplete AndAlso Not FlagMouseWheel Then
                If ComboBox_AutoComplete.Visible Then
                    FlagKeyDown = True
                    Dim Symbol As String = ComboBox_AutoComplete.Text.ToUpper
                    If Not CheckInAutoComplete(Symbol) Then
                        CheckStepAgian()
                        GoTo EndFind
                    End If
                    If CheckSymbolInStock(Symbol) Then GoTo EndFind
                    GetWebService(Symbol)
EndFind:            ComboBox_AutoComplete.Text = ""
                    ComboBox_AutoComplete.Visible = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' New column widths are computed from the new width, and a new Graphics is taken from the
    ''' handle before repainting. Nothing happens before LoadControl.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        If Loaded Then
            ComboBox_AutoComplete.Visible = False
            ResizePictureBox()
            GetDC()
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Only acts while ToolTip1 is active, which oGridList_MouseOver sets in its Finally block.
    ''' Leaving a Last or Chg cell on a data row restores the default cursor. The Finally block
    ''' deactivates the tooltip so the next MouseOver runs its full body.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Dim bTooltimActive As Boolean
        Dim oOldColor As Color
        Try
            If ToolTip1.Active Then
                RaiseEvent MouseLeaveColumn(bTooltimActive)
                If Row > 1 AndAlso Col = 3 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                    PictureBox1.Cursor = Cursors.Default
                ElseIf Row > 1 AndAlso Col = 4 AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 4 Then
                    PictureBox1.Cursor = Cursors.Default
                End If
                If bTooltimActive Then
                    GetDC()
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(PictureBox1, "")
                    PictureBox1.Cursor = Cursors.Default
                    oGridList.BackColorMatrix(Row, Col) = oOldColor
                    oGridList.DrawCell(Row, Col, gDC)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave ", ex.Message)
        Finally
            ToolTip1.Active = False
        End Try
    End Sub

    ''' <summary>
    ''' Drops the pending drag symbol onto the hovered row. The header row cancels the drop, and a
    ''' data row becomes ActiveSymbol. The symbol then passes the same suggestion-source and
    ''' already-on-page checks as typed input before GetWebService fetches it. strDragSymbol is
    ''' cleared at EndFind, so the drop is tried only once, even while a request is pending.
    ''' </summary>
    Private Sub GetWsFromDragSymbol(ByVal Row As Integer, ByVal Col As Integer)
        Try
            If FlagGetWs Then
                If Row > 1 AndAlso strDragSymbol <> "" Then
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(Row - 2)
                    oPages.ActiveSymbol.Row = Row
                End If
                If Row = 1 Then
                    strDragSymbol = ""
                    Exit Sub
                End If
                If strDragSymbol = "" Then GoTo EndFind
                If Not CheckInAutoComplete(strDragSymbol) Then
                    CheckStepAgian()
                    GoTo EndFind
                End If

                If CheckSymbolInStock(strDragSymbol) Then GoTo EndFind
                If strDragSymbol <> "" Then
                    If oPages.ActivePage.dictSymbols.ContainsKey(strDragSymbol) Then
                        oPages.ActivePage.dictSymbols.Add(strDragSymbol, oPages.ActiveSymbol)
                    End If
                End If
                GetWebService(strDragSymbol)
            End If
EndFind:    strDragSymbol = ""
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub GetWsFromDragSymbol ", oErr.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A pending drag is handled first. The rest runs only while ToolTip1 is inactive, and Finally
    ''' activates it, so the body runs once per cell until oGridList_MouseLeave deactivates it
    ''' again. Non-numeric cell text, such as a symbol or header name, is passed on through
    ''' MouseOverColumn, and Last and Chg cells on data rows get a hand cursor.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Dim bTooltimActive As Boolean
        Try
            If strDragSymbol <> "" Then GetWsFromDragSymbol(Row, Col)
            If ToolTip1.Active Then Exit Sub
            Dim stTemp As String = ""

            If oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
            End If

            If Row > 1 AndAlso Col = 3 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            ElseIf Row > 1 AndAlso Col = 4 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            End If

            If bTooltimActive Then
                GetDC()
                If m_ToolTip = True Then
                    ToolTip1.SetToolTip(PictureBox1, stTemp)
                    ToolTip1.Active = True
                End If
                PictureBox1.Cursor = Cursors.Hand
                oGridList.BackColorMatrix(Row, Col) = m_BgLinkColor
                oGridList.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver ", ex.Message)
        Finally
            ToolTip1.Active = True
        End Try
    End Sub

    ''' <summary>
    ''' Enabled follows Visible, so the hidden editor cannot take focus or keyboard input.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.VisibleChanged
        If ComboBox_AutoComplete.Visible Then
            ComboBox_AutoComplete.Enabled = True
        Else
            ComboBox_AutoComplete.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Started by RefreshFontColor and RefreshTextMatrix. It repaints once and stops, so a burst of
    ''' cell changes costs one refresh.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            PictureBox1.Refresh()
            Timer1.Stop()
        Catch oErr As Exception
            RaiseEvent SendErrorMsg("Sub Timer1_Tick ", oErr.Message)
        End Try
    End Sub
#End Region

End Class
