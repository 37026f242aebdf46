''' <summary>
''' Shows a multi-page list of futures quotes as a 12-column grid drawn into PictureBox1 through
''' oGridList, with one grid row per slot of the active page held in oPages. The host must call
''' InnitialPages before LoadControl, because DrawRow sizes the grid from the active page.
''' LoadControl draws the grid and asks wsDesc for the class and market status tables; that reply
''' fills dictClassId and dictMarketId and then loads SymbolList through load_ws. After that, single
''' rows are edited through the combo box and fetched with ws, and live broadcast text is applied by
''' DataIn. bIsGetWs is cleared while any request is pending; while it is False, DataIn drops
''' messages and mouse editing is blocked.
''' </summary>
Public Class wcPriceTfexMultiPages

    Public Event GetDateTimeServer()
    Public Event Activated()
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    Public Event ItemChange(ByVal Page As Single, ByVal Symbol As String, ByVal Row As Byte)
    Public Event SendErrorMsg(ByVal strSubName As String, ByVal strErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenBidOffPVol(ByVal Symbol As String)
    Public Event SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal Type As String) 'Type= bid,off
    ''' <summary>
    ''' Set by the combo's wheel handler when the list is closed. While True, SelectedValueChanged
    ''' does not fetch a symbol, so wheeling through items does not load each one.
    ''' </summary>
    Private bIsMouseWheel As Boolean = False
    ''' <summary>
    ''' Set in LoadControl's Finally. Property setters only redraw once it is True, so the host can
    ''' assign styles and colours before the grid exists.
    ''' </summary>
    Public bLoaded As Boolean = False
    ''' <summary>
    ''' Graphics for PictureBox1's window, used for single-cell redraws outside Paint. Resize sets
    ''' it to Nothing and GetDC makes a new one.
    ''' </summary>
    Private gDC As System.Drawing.Graphics
    Public WithEvents oGridList As New clsGridList.clsGridList
    ''' <summary>
    ''' Index 0 is empty so that indexes 1 to 12 match the grid column numbers. Every column loop
    ''' runs 1 To Length - 1, which is 12. Row 1 of the grid shows these texts as the header.
    ''' </summary>
    Private arrColName() As String = New String() {"", "Symbol", "Last", "ChgPChg", "BidVol", "Bid", "Ask", "AskVol", "AccVol", "AccVal(K฿)", "OIntPO", "SettlePrior", "Time"}
    ''' <summary>
    ''' Percentages of PictureBox1.Width for columns 1 to 12; together they come to 99.8. For
    ''' example, at a width of 800 the Symbol column gets Round(10.8 * 800 / 100) = 86 pixels.
    ''' </summary>
    Private arrColWidth() As Double = New Double() {0, 10.8, 8, 6.5, 8, 8, 8, 8, 9.5, 10, 8, 8, 7}
    ''' <summary>
    ''' Measured pixel widths of arrTextColWidth. ResizePictureBox never makes a column narrower
    ''' than these.
    ''' </summary>
    Private arrMinColWidth(12) As Double
    ''' <summary>
    ''' Sample text per column, filled by SetArrTextColWidth and measured by SetMinColumnWidth.
    ''' </summary>
    Private arrTextColWidth(12) As String
    ''' <summary>
    ''' Holds a symbol dropped from outside, set through SymbolList when the value has no ";". The
    ''' next grid MouseOver hands it to GetWsFromDragSymbol, which clears it again.
    ''' </summary>
    Dim strDragSymbol As String = ""
    ''' <summary>
    ''' Holds every page, plus the shared ActivePage and ActiveSymbol. Most methods here read or
    ''' move ActiveSymbol, and the web-service replies write into whatever ActiveSymbol or
    ''' ActivePage is current when they arrive.
    ''' </summary>
    Public oPages As New clsPagesCollection
    ''' <summary>
    ''' True when no request is pending. Each request start sets it False and each completion
    ''' handler sets it True in its Finally.
    ''' </summary>
    Public bIsGetWs As Boolean = True
    ''' <summary>
    ''' Set True by SelectedValueChanged after a list pick has started a fetch, so the Enter KeyDown
    ''' that may follow does not fetch again. The key handlers, MouseUp and the ws reply clear it.
    ''' </summary>
    Private bIsKeyDown As Boolean = False
    ''' <summary>
    ''' The page that GetLoadSymbolList and the wsDesc reply make active.
    ''' </summary>
    Public nPageIndex As Integer = 0
    Private intCountGetWs As Integer = 0
    Private intNumGetWs As Integer = 3
    ''' <summary>
    ''' Passed as the last argument to every clsFlashBidOffVol that DataIn creates.
    ''' </summary>
    Private timeFlashActice As Integer = 500

    ''' <summary>
    ''' Maps an upper-cased market status to its clsItemMP, filled by InitialDisplayMP. It is used
    ''' for the label shown in place of a zero price and for the ResetPO flag.
    ''' </summary>
    Private dictDisplayMP As New Dictionary(Of String, clsItemMP)
    ''' <summary>
    ''' Maps an upper-cased market status to the header caption of column 10 in PO mode, filled by
    ''' InitialWordingPOPC.
    ''' </summary>
    Private dictDisplayPOPC As New Dictionary(Of String, String)
    ''' <summary>
    ''' Instrument class id to market status. Both maps are created only in
    ''' wsDesc_ReturnValueCompleted, so they stay Nothing until that reply has been handled. They
    ''' are also updated by "3I" messages.
    ''' </summary>
    Private dictClassId As Dictionary(Of String, String)
    ''' <summary>
    ''' Market code id to market status. Lookups elsewhere use it only when the class id gives no
    ''' status.
    ''' </summary>
    Private dictMarketId As Dictionary(Of String, String)

    ''' <summary>
    ''' Three separate service instances give each request kind its own completion handler. wsDesc
    ''' loads the status tables, ws fetches one edited row, and load_ws fetches a whole symbol list.
    ''' URL and the connection setters below apply to all three.
    ''' </summary>
    Private WithEvents wsDesc As New TorneRel.Libraries.WebService.wsRef.Service
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service
    Private WithEvents load_ws As New TorneRel.Libraries.WebService.wsRef.Service

#Region "Properties"
    'Property Set

    Public Property BidOffVolDownColor() As System.Drawing.Color
        Get
            Return m_BidOffVolDownColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Assigns only on change. This colour is not used until the next BidOffVol flash is
            ' built, so it has no redraw step.
            If m_BidOffVolDownColor <> Value Then
                m_BidOffVolDownColor = Value
            End If
        End Set
    End Property

    Public Property BidOffVolUpColor() As System.Drawing.Color
        Get
            Return m_BidOffVolUpColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_BidOffVolUpColor <> Value Then
                m_BidOffVolUpColor = Value
            End If
        End Set
    End Property

    Public Property FlashBidOffVol() As Boolean
        Get
            Return m_FlashBidOffVol
        End Get
        Set(ByVal Value As Boolean)
            m_FlashBidOffVol = Value
        End Set
    End Property

    Public Property TradingTfex() As Boolean
        Get
            Return bTradingTfex
        End Get
        Set(ByVal Value As Boolean)
            bTradingTfex = Value
        End Set
    End Property

    Public Property TimeServer() As String
        Get
            Return strTimeOfServer
        End Get
        Set(ByVal value As String)
            If strTimeOfServer <> value Then
                strTimeOfServer = value
            End If
        End Set
    End Property

    Public ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    ''' <summary>
    ''' After load, a colour change hides the editor and rewrites every filled row of the active
    ''' page through SetFontColor.
    ''' </summary>
    Public Property NormalColor() As System.Drawing.Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_NormalColor <> Value Then
                m_NormalColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property BgLinkColor() As System.Drawing.Color
        Get
            Return m_BgLinkColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_BgLinkColor = Value
        End Set
    End Property

    ''' <summary>
    ''' cmbAutoComplete carries Handles clauses, so assigning another combo here moves those
    ''' handlers to the new control, as VB WithEvents fields do.
    ''' </summary>
    Public Property ComboBox() As System.Windows.Forms.ComboBox
        Get
            Return cmbAutoComplete
        End Get
        Set(ByVal Value As System.Windows.Forms.ComboBox)
            cmbAutoComplete = Value
        End Set
    End Property

    ''' <summary>
    ''' The grid toggles this from a click on header cell (1, 3) in MouseUp. The setter rewrites
    ''' column 3 of the active page and repaints.
    ''' </summary>
    Public Property ChgPChgStyle() As ChgPChg
        Get
            Return m_ChgPChgStyle
        End Get
        Set(ByVal Value As ChgPChg)
            If m_ChgPChgStyle <> Value Then
                m_ChgPChgStyle = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetChgPChgStyle()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Toggled from header cell (1, 11). SetSettlePriorStyle rewrites column 11 with Prior or
    ''' Settle values and colours.
    ''' </summary>
    Public Property SettlePriorStyle() As SettlePrior
        Get
            Return m_SettlePriorStyle
        End Get
        Set(ByVal Value As SettlePrior)
            If m_SettlePriorStyle <> Value Then
                m_SettlePriorStyle = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetSettlePriorStyle()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Toggled from header cell (1, 10). GetDateTimeServer is raised before column 10 is redrawn,
    ''' and SetDisplayPOPC then replaces the PO header caption with the status wording, if any.
    ''' </summary>
    Public Property OIntPOStyle() As OIntPO
        Get
            Return m_OIntPOStyle
        End Get
        Set(ByVal Value As OIntPO)
            If m_OIntPOStyle <> Value Then
                m_OIntPOStyle = Value
                If bLoaded Then
                    RaiseEvent GetDateTimeServer()
                    VisibleComboBox()
                    SetOIntPOStyle()
                    PictureBox1.Refresh()
                    SetDisplayPOPC()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each connection setter writes the same value to all three service instances, so every
    ''' request path uses one configuration.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
            load_ws.Proxy = value
            wsDesc.Proxy = value
        End Set
    End Property

    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value
            load_ws.Timeout = value
            wsDesc.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value
            load_ws.MyKeepAlive = value
            wsDesc.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
            load_ws.SoapVersion = value
            wsDesc.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            ws.MyHttpVersion = value
            load_ws.MyHttpVersion = value
            wsDesc.MyHttpVersion = value
        End Set
    End Property

    ''' <summary>
    ''' The wsDesc reply reads this to load the first list. After load, a value with no ";" is
    ''' treated as a single dragged symbol, and a list value clears any pending drag.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            m_SymbolList = value
            If bLoaded Then
                If InStr(m_SymbolList, ";") > 0 Then
                    strDragSymbol = ""
                Else
                    strDragSymbol = value
                End If
            End If
        End Set
    End Property

    Public Property FloorColor() As System.Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FloorColor <> Value Then
                m_FloorColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_UpColor <> Value Then
                m_UpColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_DownColor <> Value Then
                m_DownColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_NoChgColor <> Value Then
                m_NoChgColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_CeilingColor <> Value Then
                m_CeilingColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turns the grid border on as well as setting its colour, then repaints.
    ''' </summary>
    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_GridColor <> Value Then
                m_GridColor = Value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A font change re-measures the sample texts, so the minimum widths and the column layout
    ''' follow the new font before the repaint. FontName below does the same.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal Value As Integer)
            If m_FontSize <> Value Then
                m_FontSize = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal Value As String)
            If m_FontName <> Value Then
                m_FontName = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applies the colour to the grid, the control and PictureBox1 together, so no edge shows in a
    ''' different colour.
    ''' </summary>
    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_BgColor <> Value Then
                m_BgColor = Value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FlashColor() As System.Drawing.Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FlashColor <> Value Then
                m_FlashColor = Value
            End If
        End Set
    End Property

    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal Value As Boolean)
            If m_Flash <> Value Then
                m_Flash = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, switches the combo between suggest mode (Enter handled in KeyDown) and simple
    ''' mode (Enter handled in KeyPress).
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal Value As Boolean)
            If m_AutoComplete <> Value Then
                m_AutoComplete = Value
                If bLoaded Then
                    VisibleComboBox()
                    initialAutoComplete()
                End If
            End If
        End Set
    End Property

    Public Property DateTimeColor() As System.Drawing.Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_DateTimeColor <> Value Then
                m_DateTimeColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetDateTimeColor()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FontHeaderColor <> Value Then
                m_FontHeaderColor = Value
                If bLoaded Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_HeaderBgColor <> Value Then
                m_HeaderBgColor = Value
                If bLoaded Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sent as the first argument of every service request.
    ''' </summary>
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal Value As String)
            m_KeyAuth = Value
        End Set
    End Property

    Public Property PoColor() As System.Drawing.Color
        Get
            Return m_PoColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_PoColor <> Value Then
                m_PoColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetPoColor()
                End If
            End If
        End Set
    End Property

    Public Property PrevColor() As System.Drawing.Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_PrevColor <> Value Then
                m_PrevColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetPrevColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The same URL goes to all three service instances.
    ''' </summary>
    Public Property URL() As String
        Get
            Return m_URL
        End Get
        Set(ByVal value As String)
            m_URL = value
            ws.Url = m_URL
            load_ws.Url = m_URL
            wsDesc.Url = value
        End Set
    End Property

    Public Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_ValueColor <> Value Then
                m_ValueColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetValueColor()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_VolumeColor <> Value Then
                m_VolumeColor = Value
                If bLoaded Then
                    VisibleComboBox()
                    SetVolumeColor()
                End If
            End If
        End Set
    End Property


    '*********** Properties ****************************
    Private m_BgLinkColor As System.Drawing.Color = System.Drawing.Color.Coral
    Private m_ToolTip As Boolean = True
    Private m_ChgPChgStyle As ChgPChg = ChgPChg.Chg
    Private m_SettlePriorStyle As SettlePrior = SettlePrior.Prior
    Private m_OIntPOStyle As OIntPO = OIntPO.PO
    Private m_SymbolList As String = ""
    Private m_FloorColor As System.Drawing.Color
    Private m_UpColor As System.Drawing.Color
    Private m_DownColor As System.Drawing.Color
    Private m_NoChgColor As System.Drawing.Color
    Private m_CeilingColor As System.Drawing.Color
    Private m_GridColor As System.Drawing.Color
    Private m_FontSize As Integer
    Private m_FontName As String
    Private m_BgColor As System.Drawing.Color
    Private m_FlashColor As System.Drawing.Color
    Private m_Flash As Boolean = True
    Private m_AutoComplete As Boolean = True
    Private m_DateTimeColor As System.Drawing.Color
    Private m_FontHeaderColor As System.Drawing.Color
    Private m_HeaderBgColor As System.Drawing.Color
    Private m_KeyAuth As String
    Private m_PoColor As System.Drawing.Color
    Private m_PrevColor As System.Drawing.Color
    Private m_URL As String
    Private m_ValueColor As System.Drawing.Color
    Private strTimeOfServer As String
    Private bTradingTfex As Boolean
    Private m_FlashBidOffVol As Boolean
    Private m_BidOffVolUpColor As System.Drawing.Color
    Private m_BidOffVolDownColor As System.Drawing.Color
    Private oMsg As New TorneRel.Libraries.BroadcastMsg.Message
    Private strMainInstrumentClassId As String = ""
    Private strMainMarketCodeId As String = ""

    '*********** P.O. Real Time *************************
    Private strMaxPOTime As String
    ''' <summary>
    ''' Written from "3H" messages and from fields 17 of the web-service rows.
    ''' </summary>
    Public Property MaxPOTime() As String
        Get
            Return strMaxPOTime
        End Get
        Set(ByVal value As String)
            strMaxPOTime = value
        End Set
    End Property

    Private m_VolumeColor As System.Drawing.Color
    Private m_NormalColor As System.Drawing.Color

#End Region

    ''' <summary>
    ''' Moves ActiveSymbol one slot up, undoing the one-slot step forward that OnSpacebar makes. It
    ''' is used when an entered symbol is rejected. From index 0 it wraps to Symbols(Rows - 2), the
    ''' last slot: with 20 symbol rows, Rows is 21 and the index is 19.
    ''' </summary>
    Private Sub CheckStepAgian()
        Dim intActiveSymbolIndex As Integer
        intActiveSymbolIndex = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
        If intActiveSymbolIndex = 0 Then
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridList.Rows - 2)
        Else
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(intActiveSymbolIndex - 1)
        End If
    End Sub

    ''' <summary>
    ''' Resets every filled row of the active page. intIndex starts at 0 and matches grid row i - 2.
    ''' </summary>
    Public Sub ClearListOfSymbol() 'By Page
        Dim intIndex As Integer
        Try
            VisibleComboBox()
            For i As Integer = 2 To oGridList.Rows
                If oGridList.TextMatrix(i, 1) <> "" Then
                    ' The slot gets a new empty clsSymbol with the same grid row, and ItemChange
                    ' tells the host that page's slot now has no symbol.
                    Dim oSymbol As New clsSymbol
                    oSymbol.Row = i
                    oPages.ActivePage.Symbols(intIndex) = oSymbol
                    RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), "", intIndex)
                End If
                intIndex = intIndex + 1
            Next
            ' Broadcast updates find rows through dictSymbols, so clearing it stops DataIn writing
            ' into the emptied rows.
            oPages.ActivePage.dictSymbols.Clear()
            For i As Integer = 2 To oGridList.Rows
                If oGridList.TextMatrix(i, 1) <> "" Then
                    For j As Integer = 1 To arrColName.Length - 1
                        oGridList.TextMatrix(i, j) = ""
                    Next
                End If
            Next
            PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearListOfSymbol ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when nSymbol is already on the active page. In that case it also steps
    ''' ActiveSymbol up one slot, as CheckStepAgian does, so callers do not fetch the duplicate. On
    ''' an exception it reports the error and returns the default False.
    ''' </summary>
    Private Function CheckSymbolInPage(ByVal nSymbol As String) As Boolean
        Dim bResult As Boolean
        Dim intActiveSymbolIndex As Integer
        Try
            For Each Item As clsSymbol In oPages.ActivePage.Symbols
                If Item.Symbol = nSymbol Then
                    intActiveSymbolIndex = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
                    If intActiveSymbolIndex = 0 Then
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridList.Rows - 2)
                    Else
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(intActiveSymbolIndex - 1)
                    End If
                    bResult = True
                    Exit For
                End If
            Next
            Return bResult
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function CheckSymbolInPage ", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Starts a single-row fetch into ActiveSymbol. It does nothing when a request is already
    ''' pending. ws_ReturnValueCompleted later fills the row and adds it back to dictSymbols.
    ''' </summary>
    Private Sub GetWebService(ByVal strSymbol As String)
        Try
            If bIsGetWs Then
                ' The old symbol's dictSymbols entry is removed first, so broadcast messages for
                ' it stop landing in this slot.
                If oPages.ActiveSymbol.Symbol <> "" Then
                    If oPages.ActivePage.dictSymbols.ContainsKey(oPages.ActiveSymbol.Symbol) Then
                        oPages.ActivePage.dictSymbols.Remove(oPages.ActiveSymbol.Symbol)
                    End If
                End If
                oPages.ActiveSymbol.Symbol = strSymbol
                ws.ReturnValueAsync(m_KeyAuth, "038", strSymbol)
            End If
            ' The flag is cleared and StartGetWs is raised even when no request was sent.
            bIsGetWs = False
            RaiseEvent StartGetWs(strSymbol, "TFEX")
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finishes a drop: Row is the grid row under the mouse, and slot Row - 2 becomes ActiveSymbol.
    ''' </summary>
    Private Sub GetWsFromDragSymbol(ByVal Row As Integer, ByVal Col As Integer)
        Try
            If bIsGetWs Then
                If Row > 1 AndAlso strDragSymbol <> "" Then
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(Row - 2)
                    oPages.ActiveSymbol.Row = Row
                End If
                ' Hovering the header row cancels the pending drop without fetching.
                If Row = 1 Then
                    strDragSymbol = ""
                    Exit Sub
                End If
                If strDragSymbol <> "" Then
                    ' A symbol missing from the combo's list steps ActiveSymbol back. One already
                    ' on the page is left to CheckSymbolInPage. Only a new symbol is added to
                    ' dictSymbols and fetched.
                    If Not CheckInAutoComplete(strDragSymbol) Then
                        CheckStepAgian()
                    Else
                        If Not CheckSymbolInPage(strDragSymbol) Then
                            If strDragSymbol <> "" AndAlso Not oPages.ActivePage.dictSymbols.ContainsKey(strDragSymbol) Then
                                oPages.ActivePage.dictSymbols.Add(strDragSymbol, oPages.ActiveSymbol)
                            End If
                            GetWebService(strDragSymbol)
                        End If
                    End If
                End If
            End If
            ' Whatever the outcome, the drop is consumed, so the next hover does not repeat it.
            ' This line is skipped only when an exception jumps to the Catch.
            strDragSymbol = ""
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWsFromDragSymbol ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the header caption of column 3 and, after load, each filled row's value. The colour
    ''' is GetCompareColor against 0, so a change of -2.5 takes DownColor and 0 takes NoChgColor.
    ''' </summary>
    Private Sub SetChgPChgStyle()
        Try
            Select Case m_ChgPChgStyle
                Case ChgPChg.Chg
                    oGridList.TextMatrix(1, 3) = ChgPChg.Chg.ToString
                    oGridList.TextUnderlineMatrix(1, 3) = True

                    'Set Grid Data Color
                    Dim tempColor As System.Drawing.Color
                    ' Underlining is kept for numeric rows in Chg mode because MouseDoubleClick
                    ' treats column 3 as clickable only in Chg mode.
                    If bLoaded Then
                        For Each Item As clsSymbol In oPages.ActivePage.Symbols
                            If Item.Symbol <> "" Then
                                If IsNumeric(Item.Chg) Then
                                    tempColor = GetCompareColor(0, Item.Chg, Item.Decimal)
                                    oGridList.TextUnderlineMatrix(Item.Row, 3) = True
                                    oGridList.ForeColorMatrix(Item.Row, 3) = tempColor
                                    ' Without a numeric, non-zero Prior the change has no base, so
                                    ' "N/A" is shown instead of a number.
                                    If IsNumeric(Item.Prior) AndAlso CDbl(Item.Prior) <> 0 Then
                                        oGridList.TextMatrix(Item.Row, 3) = Format(CDbl(Item.Chg), Item.Decimal)
                                    Else
                                        oGridList.TextMatrix(Item.Row, 3) = "N/A"
                                    End If

                                    tempColor = Nothing
                                Else
                                    oGridList.TextUnderlineMatrix(Item.Row, 3) = False
                                    oGridList.ForeColorMatrix(Item.Row, 3) = m_NormalColor
                                    If IsNumeric(Item.Prior) AndAlso CDbl(Item.Prior) <> 0 Then
                                        oGridList.TextMatrix(Item.Row, 3) = Format(CDbl(Item.Chg), Item.Decimal)
                                    Else
                                        oGridList.TextMatrix(Item.Row, 3) = "N/A"
                                    End If
                                    tempColor = Nothing
                                End If

                            End If
                        Next
                    End If
                ' Same as the Chg branch but shows PChg and colours it by PChg's sign. The
                ' IsNumeric test still looks at Chg.
                Case ChgPChg.PChg
                    oGridList.TextMatrix(1, 3) = "%Chg"
                    oGridList.TextUnderlineMatrix(1, 3) = True
                    'Set Grid Data Color
                    Dim tempColor As System.Drawing.Color
                    If bLoaded Then
                        For Each Item As clsSymbol In oPages.ActivePage.Symbols
                            If Item.Symbol <> "" Then
                                If IsNumeric(Item.Chg) Then
                                    tempColor = GetCompareColor(0, Item.PChg, Item.Decimal)
                                    oGridList.TextUnderlineMatrix(Item.Row, 3) = False
                                    oGridList.ForeColorMatrix(Item.Row, 3) = tempColor
                                    If IsNumeric(Item.Prior) AndAlso CDbl(Item.Prior) <> 0 Then
                                        oGridList.TextMatrix(Item.Row, 3) = Format(CDbl(Item.PChg), Item.Decimal)
                                    Else
                                        oGridList.TextMatrix(Item.Row, 3) = "N/A"
                                    End If
                                    tempColor = Nothing
                                Else
                                    oGridList.TextUnderlineMatrix(Item.Row, 3) = False
                                    oGridList.ForeColorMatrix(Item.Row, 3) = m_NormalColor
                                    If IsNumeric(Item.Prior) AndAlso CDbl(Item.Prior) <> 0 Then
                                        oGridList.TextMatrix(Item.Row, 3) = Format(CDbl(Item.PChg), Item.Decimal)
                                    Else
                                        oGridList.TextMatrix(Item.Row, 3) = "N/A"
                                    End If
                                    tempColor = Nothing
                                End If
                            End If
                        Next
                    End If
            End Select

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetChgPChgStyle ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Column 10 shows open interest as a whole number in VolumeColor, or the PO price in PoColor
    ''' using the row's decimal format. A non-numeric PO such as "N/A" is written as it stands.
    ''' </summary>
    Private Sub SetOIntPOStyle()
        Try
            Select Case m_OIntPOStyle
                Case OIntPO.OInt
                    oGridList.TextMatrix(1, 10) = OIntPO.OInt.ToString
                    oGridList.TextUnderlineMatrix(1, 10) = True

                    If bLoaded Then
                        For Each Item As clsSymbol In oPages.ActivePage.Symbols
                            If Item.Symbol <> "" Then
                                oGridList.ForeColorMatrix(Item.Row, 10) = m_VolumeColor
                                oGridList.TextMatrix(Item.Row, 10) = Format(CDbl(Item.OInt), "#,##0")
                            End If
                        Next
                    End If

                Case OIntPO.PO
                    oGridList.TextMatrix(1, 10) = OIntPO.PO.ToString
                    oGridList.TextUnderlineMatrix(1, 10) = True
                    If bLoaded Then
                        For Each Item As clsSymbol In oPages.ActivePage.Symbols
                            If Item.Symbol <> "" Then
                                oGridList.ForeColorMatrix(Item.Row, 10) = m_PoColor
                                If IsNumeric(Item.Po) Then
                                    oGridList.TextMatrix(Item.Row, 10) = Format(CDbl(Item.Po), Item.Decimal)
                                Else
                                    oGridList.TextMatrix(Item.Row, 10) = Item.Po
                                End If
                            End If
                        Next
                    End If
            End Select

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetOIntPOStyle ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Makes page Page active and repaints all its slots: filled slots through AddDataToGrid, empty
    ''' slots by blanking columns 1 to 12. ActiveSymbol ends on the page's last slot.
    ''' </summary>
    Public Sub SetPageIndex(ByVal Page As Integer)
        Try
            cmbAutoComplete.Visible = False
            oPages.ActivePage = oPages.ListOfSymbols(Page)
            For Each Item As clsSymbol In oPages.ActivePage.Symbols
                oPages.ActiveSymbol = Item
                If Item.Symbol <> "" Then
                    Item.AddDataToGrid(Me)
                Else
                    For i As Integer = 1 To arrColName.Length - 1
                        oGridList.TextMatrix(Item.Row, i) = ""
                    Next
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPageIndex ", ex.Message)
        Finally
            If bLoaded Then PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Blanks only the grid text. The page's clsSymbol objects and dictSymbols keep their data, so
    ''' SetPageIndex can redraw them. Slot i is grid row i + 2.
    ''' </summary>
    Public Sub ClearAllGridList()
        Try
            For i As Integer = 0 To oPages.ActivePage.Symbols.Count - 1
                oPages.ActiveSymbol = oPages.ActivePage.Symbols.Item(i)
                If oGridList.TextMatrix(i + 2, 1) <> "" Then
                    For j As Integer = 1 To arrColName.Length - 1
                        oGridList.TextMatrix(i + 2, j) = ""
                    Next
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearAllGridList ", ex.Message)
        Finally
            If bLoaded Then PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Column 11 in Prior mode shows Prior in PrevColor, or "N/A" when it is not numeric.
    ''' </summary>
    Private Sub SetSettlePriorStyle()
        Try
            Select Case m_SettlePriorStyle
                Case SettlePrior.Prior
                    oGridList.TextMatrix(1, 11) = SettlePrior.Prior.ToString
                    oGridList.TextUnderlineMatrix(1, 11) = True

                    If bLoaded Then
                        For Each Item As clsSymbol In oPages.ActivePage.Symbols
                            If Item.Symbol <> "" Then
                                oGridList.ForeColorMatrix(Item.Row, 11) = m_PrevColor
                                If IsNumeric(Item.Prior) Then
                                    oGridList.TextMatrix(Item.Row, 11) = Format(CDbl(Item.Prior), Item.Decimal)
                                Else
                                    oGridList.TextMatrix(Item.Row, 11) = "N/A"
                                End If
                            End If
                        Next
                    End If
                ' In Settle mode, a zero settle takes NoChgColor, a price at the ceiling or floor
                ' takes those colours, and otherwise it is compared with Prior. For example, Prior
                ' 1000 and Settle 1010 give UpColor.
                Case SettlePrior.Settle
                    oGridList.TextMatrix(1, 11) = SettlePrior.Settle.ToString
                    oGridList.TextUnderlineMatrix(1, 11) = True
                    If bLoaded Then
                        Dim Color As System.Drawing.Color = Nothing
                        For Each Item As clsSymbol In oPages.ActivePage.Symbols
                            If Item.Symbol <> "" Then
                                If CDbl(ChkVal(Item.Settle)) = 0 Then
                                    Color = m_NoChgColor
                                Else
                                    If CDbl(Item.Settle) = Item.Ceiling Then
                                        Color = m_CeilingColor
                                    ElseIf CDbl(Item.Settle) = Item.Floor Then
                                        Color = m_FloorColor
                                    Else
                                        Color = GetCompareColor(Item.Prior, Item.Settle, Item.Decimal)
                                    End If
                                End If
                                oGridList.ForeColorMatrix(Item.Row, 11) = Color
                                oGridList.TextMatrix(Item.Row, 11) = Format(CDbl(Item.Settle), Item.Decimal)
                            End If
                        Next
                    End If
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSettlePriorStyle ", ex.Message)
        End Try
    End Sub

    Private Sub SetHeaderBgColor()
        For i As Integer = 1 To arrColName.Length - 1
            RefreshBgColor(1, i, m_HeaderBgColor)
        Next
    End Sub

    Private Sub SetFontHeaderColor()
        For i As Integer = 1 To arrColName.Length - 1
            RefreshFontColor(1, i, m_FontHeaderColor)
        Next
    End Sub

    ''' <summary>
    ''' The three Refresh helpers change one cell and redraw only that cell at once through gDC,
    ''' skipping the work when the value is already there. A full PictureBox1.Refresh is not needed.
    ''' </summary>
    Public Sub RefreshBgColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color)
        If oGridList.BackColorMatrix(Row, Col) <> Color Then
            GetDC()
            oGridList.BackColorMatrix(Row, Col) = Color
            oGridList.DrawCell(Row, Col, gDC)
        End If
    End Sub

    Public Sub RefreshTextMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal value As String)
        If oGridList.TextMatrix(Row, Col) <> value Then
            GetDC()
            oGridList.TextMatrix(Row, Col) = value
            oGridList.DrawCell(Row, Col, gDC)
        End If
    End Sub

    Public Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color)
        If oGridList.ForeColorMatrix(Row, Col) <> Color Then
            GetDC()
            oGridList.ForeColorMatrix(Row, Col) = Color
            oGridList.DrawCell(Row, Col, gDC)
        End If
    End Sub

    ''' <summary>
    ''' A Graphics for PictureBox1's window is taken on first use and after a resize or a new
    ''' handle, and shared with oGridList. Flash helpers get gDC as it is at the moment they are
    ''' created.
    ''' </summary>
    Private Sub GetDC()
        If gDC Is Nothing Then gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
        oGridList.gDC = gDC
    End Sub

    Private Sub PictureBox1_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.HandleCreated
        ' Replaces the Graphics only when one already exists. The first one is still made lazily
        ' by GetDC.
        If gDC IsNot Nothing Then gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
    End Sub

    ''' <summary>
    ''' DropDown with Suggest shows matches while typing, and Enter is handled in KeyDown. Simple
    ''' with no autocomplete routes Enter through KeyPress instead.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete Then
                cmbAutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                cmbAutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                cmbAutoComplete.DropDownStyle = ComboBoxStyle.Simple
                cmbAutoComplete.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Measures each sample text with the current font on gDC, so GetDC and SetArrTextColWidth must
    ''' have run first; LoadControl keeps that order. A width of 71.6 rounds to 72.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim sReq As System.Drawing.SizeF
        Dim font As New System.Drawing.Font(m_FontName, m_FontSize)
        Try
            For i As Integer = 1 To arrColName.Length - 1
                sReq = gDC.MeasureString(arrTextColWidth(i), font)
                arrMinColWidth(i) = Math.Round(sReq.Width)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth ", ex.Message)
        Finally
            sReq = Nothing
            font.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Sets each column to its percentage of the current width, but never below its measured
    ''' minimum. At width 600, Chg is Round(6.5 * 600 / 100) = 39; if "00.00" measured 45, the
    ''' column gets 45.
    ''' </summary>
    Private Sub ResizePictureBox()
        Try
            GetDC()
            Dim iWidth As Double
            For i As Single = 1 To arrColName.Length - 1
                iWidth = Math.Round((arrColWidth(i) * PictureBox1.Width) / 100)
                If iWidth < arrMinColWidth(i) Then iWidth = arrMinColWidth(i)
                oGridList.ColumnWidth(i) = iWidth
                iWidth = Nothing
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ResizePictureBox ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both volumes are rounded to whole numbers before the comparison, so 10.4 and 10.2 count as
    ''' equal. A rise gives BidOffVolUpColor and a fall gives BidOffVolDownColor. Equal values
    ''' return an unset Color, but DataIn only asks after the formatted volumes differ.
    ''' </summary>
    Public Function GetCompareBidOffVolColor(ByVal CompareValue As String, ByVal InputValue As String) As System.Drawing.Color
        CompareValue = Format(CDbl(ChkVal(CompareValue)), "#,##0")
        InputValue = Format(CDbl(ChkVal(InputValue)), "#,##0")

        Dim rsColor As System.Drawing.Color
        If CDbl(InputValue) > CDbl(CompareValue) Then
            rsColor = m_BidOffVolUpColor

        ElseIf CDbl(InputValue) < CDbl(CompareValue) Then
            rsColor = m_BidOffVolDownColor
        End If
        Return rsColor
    End Function

    ''' <summary>
    ''' Rounds both values to the row's decimal format before comparing, so differences hidden by
    ''' the display do not count. With "#,##0.00", 0.004 against 0 formats to 0.00 and gives
    ''' NoChgColor. A missing or blank format falls back to two decimals.
    ''' </summary>
    Public Function GetCompareColor(ByVal CompareValue As String, ByVal InputValue As String, ByVal strTempDecimal As String) As System.Drawing.Color
        If strTempDecimal Is Nothing Then strTempDecimal = ""
        strTempDecimal = strTempDecimal.Trim
        If strTempDecimal = "" Then strTempDecimal = "#,##0.00"
        CompareValue = Format(CDbl(ChkVal(CompareValue)), strTempDecimal)
        InputValue = Format(CDbl(ChkVal(InputValue)), strTempDecimal)
        Dim rsColor As System.Drawing.Color
        If CDbl(InputValue) > CDbl(CompareValue) Then
            rsColor = m_UpColor
        ElseIf CDbl(InputValue) < CDbl(CompareValue) Then
            rsColor = m_DownColor
        Else
            rsColor = m_NoChgColor
        End If
        Return rsColor
    End Function

    ''' <summary>
    ''' The grid's own column header is hidden. Row 1, added here with AddItem, acts as the header,
    ''' which is why data rows start at 2 everywhere.
    ''' </summary>
    Private Sub DrawHeadTable()
        Try

            For i As Single = 1 To arrColName.Length - 1
                oGridList.AddColumn(arrColName(i), Math.Round((arrColWidth(i) * PictureBox1.Width) / 100))
            Next
            oGridList.ColumnHeaderVisible = False
            oGridList.AddItem("")
            For i As Single = 1 To arrColName.Length - 1
                oGridList.TextMatrix(1, i) = arrColName(i)
                oGridList.ForeColorMatrix(1, i) = m_FontHeaderColor
                oGridList.BackColorMatrix(1, i) = m_HeaderBgColor
                oGridList.FontBoldMatrix(1, i) = True
                oGridList.TextAlignMatrix(1, i) = clsGridList.TextAlign.CenterMiddle
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawHeadTable ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the editor on the next slot. When there is no active symbol, or it is on the last row
    ''' (Row &gt;= Count + 1), it wraps to the first slot: with 20 slots, row 21 goes back to row 2.
    ''' </summary>
    Public Sub OnSpacebar()
        Try
            Dim ItemFont As System.Drawing.Font
            Dim intActiveSymbolIndex As Integer
            VisibleComboBox()
            If bIsGetWs Then
                If oPages.ActiveSymbol Is Nothing OrElse oPages.ActiveSymbol.Row >= oPages.ActivePage.Symbols.Count + 1 Then
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(0)
                Else
                    intActiveSymbolIndex = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(intActiveSymbolIndex + 1)
                End If
                ' The combo uses a font one point smaller than the grid and is placed over the
                ' Symbol cell of the new row, with that cell's size.
                ItemFont = New System.Drawing.Font(m_FontName, m_FontSize - 1)
                cmbAutoComplete.Font = ItemFont
                cmbAutoComplete.SelectedText = ""
                cmbAutoComplete.Text = oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1)
                cmbAutoComplete.Left = oGridList.GetCellLeft(oPages.ActiveSymbol.Row, 1)
                cmbAutoComplete.Top = oGridList.GetCellTop(oPages.ActiveSymbol.Row, 1)
                cmbAutoComplete.Height = oGridList.RowHeight
                cmbAutoComplete.Width = oGridList.ColumnWidth(1)
                cmbAutoComplete.Visible = True
                cmbAutoComplete.Focus()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub OnSpacebar ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one grid row per slot of the active page. InnitialPages must have run, or it exits with
    ''' no rows. Symbol is left-aligned, all others right-aligned. Columns 4, 7 and 8 get a
    ''' thousands format.
    ''' </summary>
    Private Sub DrawRow()
        Try
            If oPages.ActivePage Is Nothing Then Exit Sub
            With oGridList
                For i As Integer = 2 To oPages.ActivePage.Symbols.Count + 1
                    .AddItem("")
                    .TextAlignMatrix(i, 1) = clsGridList.TextAlign.LeftTop
                    .TextAlignMatrix(i, 2) = clsGridList.TextAlign.RightMiddle
                    .TextAlignMatrix(i, 3) = clsGridList.TextAlign.RightMiddle
                    .TextAlignMatrix(i, 4) = clsGridList.TextAlign.RightMiddle
                    .TextAlignMatrix(i, 5) = clsGridList.TextAlign.RightMiddle
                    .TextAlignMatrix(i, 6) = clsGridList.TextAlign.RightMiddle
                    .TextAlignMatrix(i, 7) = clsGridList.TextAlign.RightMiddle
                    .TextAlignMatrix(i, 8) = clsGridList.TextAlign.RightMiddle
                    .TextAlignMatrix(i, 9) = clsGridList.TextAlign.RightMiddle
                    .TextAlignMatrix(i, 10) = clsGridList.TextAlign.RightMiddle
                    .TextAlignMatrix(i, 11) = clsGridList.TextAlign.RightMiddle
                    .TextAlignMatrix(i, 12) = clsGridList.TextAlign.RightMiddle
                    .FormatStringMatrix(i, 1) = ""
                    .FormatStringMatrix(i, 4) = "#,##0"
                    .FormatStringMatrix(i, 7) = "#,##0"
                    .FormatStringMatrix(i, 8) = "#,##0"
                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawRow ", ex.Message)
        End Try
    End Sub

    Private Sub SetFont()
        Try
            Dim axItemFont As New System.Drawing.Font(m_FontName, m_FontSize - 1)
            cmbAutoComplete.Font = axItemFont
            oGridList.FontName = m_FontName
            oGridList.FontSize = m_FontSize
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFont ", ex.Message)
        End Try
    End Sub

    Private Sub SetBgColor()
        Try
            oGridList.BackColor = m_BgColor
            Me.BackColor = m_BgColor
            PictureBox1.BackColor = m_BgColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetGridColor()
        Try
            oGridList.Border = True
            oGridList.BorderColor = m_GridColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridColor ", ex.Message)
        End Try
    End Sub

    Public Sub OnEsc()
        If cmbAutoComplete.Visible Then
            cmbAutoComplete.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The widest text expected in each column. Only the measured width matters, not the text.
    ''' </summary>
    Private Sub SetArrTextColWidth()
        Try
            arrTextColWidth(1) = "S50U08C65x" 'Symbol
            arrTextColWidth(2) = "00,000.00" 'Last
            arrTextColWidth(3) = "00.00" 'ChagePerChg
            arrTextColWidth(4) = "00,000" 'BidVol
            arrTextColWidth(5) = "00,000.00" 'Bid
            arrTextColWidth(6) = "00,000.00" 'Ask
            arrTextColWidth(7) = "00,000" 'AskVol
            arrTextColWidth(8) = "0,000" 'AccVol
            arrTextColWidth(9) = "000,000.00" 'AccVal
            arrTextColWidth(10) = "OInt" 'OIntPO
            arrTextColWidth(11) = "00,000.00" 'SettlePrior
            arrTextColWidth(12) = "00:00:00" 'Time
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrTextColWidth ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recolours column 11 only while it shows Prior; in Settle mode the colour comes from the
    ''' settle comparison.
    ''' </summary>
    Private Sub SetPrevColor()
        Try
            For i As Integer = 2 To oGridList.Rows
                If m_SettlePriorStyle = SettlePrior.Prior Then
                    RefreshFontColor(i, 11, m_PrevColor)
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPrevColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetPoColor()
        Try
            For i As Integer = 2 To oGridList.Rows
                If m_OIntPOStyle = OIntPO.PO Then
                    RefreshFontColor(i, 10, m_PoColor)
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPoColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetValueColor()
        Try
            For i As Integer = 2 To oGridList.Rows
                RefreshFontColor(i, 9, m_ValueColor)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetValueColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Volume colour covers BidVol, AskVol and AccVol, and column 10 only while it shows OInt.
    ''' </summary>
    Private Sub SetVolumeColor()
        Try
            For i As Integer = 2 To oGridList.Rows
                RefreshFontColor(i, 8, m_VolumeColor)
                RefreshFontColor(i, 4, m_VolumeColor)
                RefreshFontColor(i, 7, m_VolumeColor)
                If m_OIntPOStyle = OIntPO.OInt Then
                    RefreshFontColor(i, 10, m_VolumeColor)
                End If

            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetVolumeColor ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' For every page, runs Bid and Ask through CompareMP, which swaps a zero price that has volume
    ''' for the current status label. Only the active page is repainted now; other pages show the
    ''' values when they become active.
    ''' </summary>
    Private Sub SetDisplayMP()

        Try
            For Each oPageItem As clsListOfSymbols In oPages.ListOfSymbols
                For Each Item As clsSymbol In oPageItem.Symbols
                    If Item.Symbol <> "" Then
                        Item.Bid = CompareMP(ChkVal(Item.Bid), Item.BidVol, Item.InstrumentClassId, Item.MarketCodeId)
                        Item.Ask = CompareMP(ChkVal(Item.Ask), Item.AskVol, Item.InstrumentClassId, Item.MarketCodeId)

                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPageItem) Then
                            Item.RefreshTextData(Me)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayMP ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses one broadcast line with oMsg and applies it to every page holding the symbol, since
    ''' dictSymbols is per page and a symbol may sit on several pages. Only rows of the active page
    ''' are redrawn.
    ''' </summary>
    Public Sub DataIn(ByVal strTextDataIn As String)
        Try
            Dim strTime As String
            Dim strTempSymbol As String = ""
            Dim strFieldValue As String = ""
            Dim strTempValue As String
            Dim oItem As clsSymbol
            ' While a web request is pending, messages are dropped so they cannot change rows that
            ' are being reloaded.
            If strTextDataIn = "" OrElse Not bIsGetWs Then Exit Sub

            oMsg.DataInMsg(strTextDataIn)
            Select Case oMsg.MsgType
                ' "3I" updates one status entry: the second comma field splits on ";" into id,
                ' status and, at index 3, "C" for a class id or "M" for a market id. Lines with
                ' four or fewer parts leave the maps unchanged.
                Case "3I"
                    Dim arrData() As String = Split(Split(strTextDataIn, ",")(1), ";")
                    If arrData.Length > 3 Then
                        If arrData(3).Trim = "C" Then
                            If dictClassId.ContainsKey(arrData(0).Trim) Then
                                dictClassId(arrData(0).Trim) = arrData(1).Trim
                            Else
                                dictClassId.Add(arrData(0).Trim, arrData(1).Trim)
                            End If
                        ElseIf arrData(3).Trim = "M" Then
                            If dictMarketId.ContainsKey(arrData(0).Trim) Then
                                dictMarketId(arrData(0).Trim) = arrData(1).Trim
                            Else
                                dictMarketId.Add(arrData(0).Trim, arrData(1).Trim)
                            End If
                        End If
                    End If

                    ' Recomputes each filled row's status, class id first and then market id. When
                    ' the status differs from the row's stored status and the new status has
                    ' ResetPO, PO becomes "N/A".
                    Dim strMarketStatus As String
                    Try
                        strMarketStatus = ""
                        For Each oPageItem As clsListOfSymbols In oPages.ListOfSymbols
                            For Each Item As clsSymbol In oPageItem.Symbols
                                If Item.Symbol.Trim <> "" Then
                                    oItem = Item
                                    Dim strNewStatus As String = Item.CurMarketStatus
                                    If oItem.InstrumentClassId <> "" Then
                                        If dictClassId.ContainsKey(oItem.InstrumentClassId) Then
                                            strMarketStatus = dictClassId(oItem.InstrumentClassId)
                                        End If
                                    End If
                                    If strMarketStatus = "" Then
                                        If oItem.MarketCodeId <> "" Then
                                            If dictMarketId.ContainsKey(oItem.MarketCodeId) Then
                                                strMarketStatus = dictMarketId(oItem.MarketCodeId)
                                            End If
                                        End If
                                    End If

                                    If strNewStatus <> strMarketStatus AndAlso dictDisplayMP.ContainsKey(strMarketStatus) Then
                                        If dictDisplayMP(strMarketStatus).ResetPO Then
                                            oItem.Po = "N/A"
                                            oItem.RefreshTextData(Me)
                                        End If
                                    End If
                                    oItem.CurMarketStatus = strMarketStatus
                                    oItem = Nothing
                                End If
                                ' Reset for every slot, so one row's status never carries over to
                                ' the next.
                                strMarketStatus = ""
                            Next
                        Next
                    Catch ex As Exception

                    End Try
                    ' Prices, the PO header caption and the whole grid are refreshed once, after
                    ' every row has its new status.
                    SetDisplayMP()
                    SetDisplayPOPC()
                    PictureBox1.Refresh()
                ' "3S" carries a trade. Ceiling and floor come from the last two fields of the
                ' message, not from named positions.
                Case "3S"
                    Dim dblLast As Double = 0
                    strTempSymbol = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.Symbol)
                    For Each oPageItem As clsListOfSymbols In oPages.ListOfSymbols
                        If oPageItem.dictSymbols.ContainsKey(strTempSymbol) Then
                            oItem = oPageItem.dictSymbols(strTempSymbol)
                            With oItem
                                .Symbol = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.Symbol)
                                dblLast = .Last
                                .Last = CDbl(ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.Last)))
                                .Chg = CDbl(ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.Chg)))
                                .AccVol = CDbl(ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.AccVol)))
                                .AccVal = CDbl(ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.AccVal)))
                                .Time = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.Time)
                                .Ceiling = CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2)))
                                .Floor = CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 1)))

                                ' The time is reduced to HH:mm:ss when it parses as a date,
                                ' otherwise kept as sent.
                                If IsDate(.Time) Then .Time = Format(CDate(.Time), "HH:mm:ss")

                                ' AccVal is shown in thousands, so 2,500,000 becomes 2,500.
                                If .AccVal > 0 Then
                                    .AccVal = .AccVal / 1000
                                Else
                                    .AccVal = 0
                                End If

                                ' PChg = Chg * 100 / Prior, so Chg 5 on Prior 1000 gives 0.5. With
                                ' no positive Prior both are set to "0".
                                If ChkVal(.Prior) > 0 Then
                                    .PChg = CDbl(.Chg) * 100 / CDbl(ChkVal(.Prior))
                                Else
                                    .Chg = "0"
                                    .PChg = "0"
                                End If

                            End With
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPageItem) Then
                                oItem.RefreshTextData(Me)
                                If Flash Then
                                    ' Flashes the Last cell only when the price changed at the
                                    ' row's display precision. A System.Timers.Timer with a 1000
                                    ' interval calls clsFlashActive.ActiveFlash with the gDC of
                                    ' this moment.
                                    If Format(dblLast, oItem.Decimal) <> Format(oItem.Last, oItem.Decimal) Then
                                        Dim tmrFlash As New System.Timers.Timer
                                        Dim oFlash As New clsFlashActive(oItem.Row, 2, gDC, oGridList, BgColor, FlashColor)
                                        tmrFlash.Enabled = True
                                        tmrFlash.Interval = 1000
                                        AddHandler tmrFlash.Elapsed, AddressOf oFlash.ActiveFlash
                                    End If
                                End If
                            End If
                        End If
                    Next
                ' "5P" is applied only when field 2 is 1. Field 1 selects the side, "B" or "S".
                ' Field 4 goes into BidVol or AskVol, and field 3 into Bid or Ask.
                Case "5P"
                    strTempSymbol = oMsg.GetValue(0)
                    Dim Price As String
                    Dim Vol As String
                    Dim CompareVol As String
                    strTempValue = ChkVal(oMsg.GetValue(2))
                    If strTempValue <> "" Then
                        If CInt(strTempValue) = 1 Then
                            For Each oPageItem As clsListOfSymbols In oPages.ListOfSymbols
                                If oPageItem.dictSymbols.ContainsKey(strTempSymbol) Then
                                    oItem = oPageItem.dictSymbols(strTempSymbol)
                                    Price = 0
                                    Vol = 0
                                    CompareVol = 0
                                    strTempValue = 1
                                    strFieldValue = oMsg.GetValue(1)
                                    Price = ChkVal(oMsg.GetValue(4))
                                    Vol = ChkVal(oMsg.GetValue(3))
                                    With oItem
                                        Select Case strFieldValue.ToUpper.Trim
                                            Case "B"
                                                CompareVol = .BidVol
                                                .BidVol = Price
                                                .Bid = Vol
                                            Case "S"
                                                CompareVol = .AskVol
                                                .AskVol = Price
                                                .Ask = Vol
                                        End Select
                                    End With
                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPageItem) Then
                                        oItem.RefreshTextData(Me)
                                        ' The flash colour compares the old volume with field 4,
                                        ' and a flash object is built for column 4 (bid) or 7
                                        ' (ask) only when the whole-number volumes differ.
                                        If FlashBidOffVol Then
                                            Dim tempColor As System.Drawing.Color = GetCompareBidOffVolColor(CompareVol, Price)
                                            Select Case strFieldValue.ToUpper.Trim
                                                Case "B"
                                                    If Format(CompareVol, "#,##0") <> Format(oItem.BidVol, "#,##0") Then
                                                        Dim tmrFlash As New clsFlashBidOffVol(oItem.Row, 4, gDC, oGridList, BgColor, tempColor, timeFlashActice)
                                                    End If
                                                Case "S"
                                                    If Format(CompareVol, "#,##0") <> Format(oItem.AskVol, "#,##0") Then
                                                        Dim tmrFlash As New clsFlashBidOffVol(oItem.Row, 7, gDC, oGridList, BgColor, tempColor, timeFlashActice)
                                                    End If
                                            End Select
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If

                ' "3P" updates the best bid ("B") or offer ("S") with its volume.
                Case "3P"
                    Dim dblOldVol As Double = 0
                    strFieldValue = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.BidOff)
                    strTempSymbol = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.Symbol)
                    For Each oPageItem As clsListOfSymbols In oPages.ListOfSymbols
                        If oPageItem.dictSymbols.ContainsKey(strTempSymbol) Then
                            oItem = oPageItem.dictSymbols(strTempSymbol)
                            With oItem
                                If strFieldValue = "B" Then
                                    strTime = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.Time)
                                    ' The server time becomes today's date in yyyy-MM-dd, a space
                                    ' and the message time. Offer messages do this only when
                                    ' dictDisplayMP is empty.
                                    If IsDate(strTime) Then
                                        Dim dtNow As Date = Now()
                                        strTime = dtNow.ToString("yyyy-MM-dd") & " " & strTime
                                        strTimeOfServer = strTime
                                    End If
                                    dblOldVol = .BidVol
                                    .BidVol = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.BidOffVol))
                                    .Bid = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.BestBidOffer))

                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPageItem) Then
                                        oItem.RefreshTextData(Me)
                                        If FlashBidOffVol Then
                                            ' The old volume is saved before the update, so the
                                            ' flash colour shows whether the volume went up or
                                            ' down.
                                            If Format(dblOldVol, "#,##0") <> Format(oItem.BidVol, "#,##0") Then
                                                Dim tempColor As System.Drawing.Color = GetCompareBidOffVolColor(CStr(dblOldVol), CStr(oItem.BidVol))
                                                Dim tmrFlash As New clsFlashBidOffVol(oItem.Row, 4, gDC, oGridList, BgColor, tempColor, timeFlashActice)
                                            End If
                                        End If
                                    End If
                                ElseIf strFieldValue = "S" Then
                                    If dictDisplayMP.Count <= 0 Then
                                        strTime = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.Time)
                                        If IsDate(strTime) Then
                                            Dim dtNow As Date = Now()
                                            strTime = dtNow.ToString("yyyy-MM-dd") & " " & strTime
                                            strTimeOfServer = strTime
                                        End If
                                    End If
                                    dblOldVol = .AskVol
                                    .AskVol = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.BidOffVol))
                                    .Ask = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.BestBidOffer))
                                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPageItem) Then
                                        oItem.RefreshTextData(Me)
                                        If FlashBidOffVol Then
                                            If Format(dblOldVol, "#,##0") <> Format(oItem.AskVol, "#,##0") Then
                                                Dim tempColor As System.Drawing.Color = GetCompareBidOffVolColor(CStr(dblOldVol), CStr(oItem.AskVol))
                                                Dim tmrFlash As New clsFlashBidOffVol(oItem.Row, 7, gDC, oGridList, BgColor, tempColor, timeFlashActice)
                                            End If
                                        End If
                                    End If
                                End If
                            End With
                        End If
                    Next
                ' "3N" updates open interest and settle.
                Case "3N"
                    strTempSymbol = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.Symbol)
                    For Each oPageItem As clsListOfSymbols In oPages.ListOfSymbols
                        If oPageItem.dictSymbols.ContainsKey(strTempSymbol) Then
                            oItem = oPageItem.dictSymbols(strTempSymbol)
                            With oItem
                                .OInt = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.OInt)
                                .Settle = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.Settle)
                                ' In messages with more than 17 fields, settle is set to "0"
                                ' unless the status field is "SM" or "FS".
                                If oMsg.GetFieldCount > 17 AndAlso (oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.SymbolStatus).Trim <> "SM" AndAlso oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.SymbolStatus).Trim <> "FS") Then
                                    .Settle = "0"
                                End If
                                ' Ceiling and floor are read only when the message has more than
                                ' 15 fields.
                                If oMsg.GetFieldCount > 15 Then
                                    .Ceiling = CDbl(ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.Ceiling)))
                                    .Floor = CDbl(ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.Floor)))
                                End If

                                ' Chg is recomputed from settle only once it is positive and the
                                ' row has traded. Settle 1020 against Prior 1000 gives Chg 20 and
                                ' PChg 2.
                                If IsNumeric(.Settle) AndAlso CDbl(.Settle) > 0 AndAlso .AccVol > 0 Then
                                    If ChkVal(.Prior) > 0 Then
                                        .Chg = CDbl(.Settle) - CDbl(ChkVal(.Prior))
                                        .PChg = CDbl(.Chg) * 100 / CDbl(ChkVal(.Prior))
                                    Else
                                        .Chg = "0"
                                        .PChg = "0"
                                    End If
                                End If
                            End With
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPageItem) Then oItem.RefreshTextData(Me)

                        End If
                    Next
                ' "3H" sets the PO of one symbol and the server time, which becomes today's date
                ' plus the message time as HH:mm:ss. MaxPOTime takes the text even when it is not
                ' a date.
                Case "3H"
                    'By Time
                    'By Symbol
                    strTime = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3H.MaxPOTime)
                    If IsDate(strTime) Then
                        Dim dtNow As Date = Now()
                        strTime = dtNow.ToString("yyyy-MM-dd") & " " & CDate(strTime).ToString("HH:mm:ss")
                        strTimeOfServer = strTime
                    End If

                    MaxPOTime = strTime
                    If dictDisplayMP.Count <= 0 Then
                        SetActivePOTimeDataIn()
                    End If
                    strTempSymbol = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3H.Symbol)
                    For Each oPageItem As clsListOfSymbols In oPages.ListOfSymbols
                        If oPageItem.dictSymbols.ContainsKey(strTempSymbol) Then
                            oItem = oPageItem.dictSymbols(strTempSymbol)
                            With oItem
                                .Po = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3H.Po)
                                .Po = ChkVal(.Po)
                                ' A zero or negative PO is shown as "N/A". POTime keeps the time
                                ' used for this message.
                                If CDbl(.Po) <= 0 Then
                                    .Po = "N/A"
                                End If
                                .POTime = strTime
                            End With
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPageItem) Then oItem.RefreshTextData(Me)
                        End If
                    Next
                    SetDisplayPOPC()
                ' "3X" refreshes only ceiling and floor. The quoted line lists its field order.
                Case "3X"
                    'Message. "INSTRUMENT_CLASS_ID, INSTRUMENT_CLASS_NAME, BASE_CODE, LAST EXPIRE_DATE, CEILING, FLOOR, REFERENCE_PRICE, MARKET_CODE_ID,MARKET_CODE_NAME,INTERNAL MARKET_CODE_ID, INTERNAL MARKET_CODE_NAME,LAST PLAY_DATE, SETTLE_FLAG, UNDERLYING_INSTRUMENT_CTRY_CODE, MULTIPLER,SESSION_STATUS, SEQ_NO, SESSION, CEILING_PRICE, FLOOR_PRICE, TOTAL_OPEN_INTEREST, TOTAL_TRADE, ROW_STATUS, BOARD"
                    strTempSymbol = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3X.Symbol)
                    For Each oPageItem As clsListOfSymbols In oPages.ListOfSymbols
                        If oPageItem.dictSymbols.ContainsKey(strTempSymbol) Then
                            oItem = oPageItem.dictSymbols(strTempSymbol)
                            With oItem
                                .Ceiling = CDbl(ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3X.Ceiling)))
                                .Floor = CDbl(ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3X.Floor)))
                            End With
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPageItem) Then oItem.RefreshTextData(Me)
                        End If
                    Next
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Sets PO to "N/A" on every filled row whose status, class id first and then market id, is in
    ''' dictDisplayMP with ResetPO. This happens only when no request is pending, and only rows of
    ''' the active page are redrawn.
    ''' </summary>
    Private Sub SetActivePOTimeDataIn()
        Dim strMarketStatus As String
        Try
            strMarketStatus = ""
            For Each oPageItem As clsListOfSymbols In oPages.ListOfSymbols
                For Each Item As clsSymbol In oPageItem.Symbols
                    If Item.Symbol <> "" Then
                        strMarketStatus = ""
                        If Item.InstrumentClassId <> "" Then
                            If dictClassId.ContainsKey(Item.InstrumentClassId) Then
                                strMarketStatus = dictClassId(Item.InstrumentClassId)
                            End If
                        End If
                        If strMarketStatus = "" Then
                            If Item.MarketCodeId <> "" Then
                                If dictMarketId.ContainsKey(Item.MarketCodeId) Then
                                    strMarketStatus = dictMarketId(Item.MarketCodeId)
                                End If
                            End If
                        End If

                        If bIsGetWs AndAlso strMarketStatus <> "" AndAlso dictDisplayMP.ContainsKey(strMarketStatus) AndAlso dictDisplayMP(strMarketStatus).ResetPO Then
                            Item.Po = "N/A"
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPageItem) Then
                                Item.RefreshTextData(Me)
                            End If
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg(" Sub SetActivePOTimeDataIn ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites each filled row of the active page through AddDataToGrid, then does one full
    ''' refresh.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            For Each Item As clsSymbol In oPages.ActivePage.Symbols
                If Item.Symbol <> "" Then
                    Item.AddDataToGrid(Me)
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor ", ex.Message)
        Finally
            If bLoaded Then PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Setters and mouse handlers call this first, so the editor never stays over a cell whose
    ''' position or content is about to change.
    ''' </summary>
    Private Sub VisibleComboBox()
        If cmbAutoComplete.Visible Then
            cmbAutoComplete.Visible = False
        End If
    End Sub

    Private Sub SetDateTimeColor()
        For i As Integer = 2 To oGridList.Rows
            RefreshFontColor(i, 12, m_DateTimeColor)
        Next
    End Sub

    ''' <summary>
    ''' Builds Page pages of Row slots each, mapped to grid rows 2 to Row + 1, and makes page 0
    ''' active. Page 3 with Row 20 gives three pages of 20 slots. This must run before LoadControl.
    ''' </summary>
    Public Sub InnitialPages(ByVal Page As Integer, ByVal Row As Integer)
        Try
            For j As Integer = 1 To Page
                Dim oPage As New clsListOfSymbols
                For i As Integer = 2 To Row + 1
                    Dim oSymbol As New clsSymbol
                    oSymbol.Row = i
                    oPage.Symbols.Add(oSymbol)
                Next
                oPages.ListOfSymbols.Add(oPage)
            Next
            oPages.ActivePage = oPages.ListOfSymbols(0)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InnitialPages ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only text found in the combo's AutoCompleteCustomSource. Callers pass upper-cased
    ''' text and the collection matches exactly, so only entries stored in upper case pass. Empty
    ''' text is rejected.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        If Not text = "" Then
            If Me.cmbAutoComplete.AutoCompleteCustomSource.Contains(text) Then
                Return True
            End If
        Else
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' Loads a list into page nPageIndex. The list is "A;B;C" or has a prefix before "#", which is
    ''' dropped. Entry i goes to slot i, so more entries than slots throw into the Catch, which
    ''' re-enables requests.
    ''' </summary>
    Private Sub GetLoadSymbolList(ByVal strSymbolList As String)
        Try
            Dim arrSymbolList As String()
            Dim arrSymbols() As String
            Dim strFullSymbols As String = ""
            RaiseEvent StartGetWs("", "TFEX")
            bIsGetWs = False
            oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
            If InStr(strSymbolList, "#") > 0 Then
                arrSymbols = strSymbolList.Split("#")
                arrSymbolList = arrSymbols(1).Split(";")
                strFullSymbols = arrSymbols(1)
            Else
                arrSymbolList = strSymbolList.Split(";")
                strFullSymbols = strSymbolList
            End If
            oPages.ActivePage.dictSymbols.Clear()
            For i As Integer = 0 To arrSymbolList.Length - 1
                oPages.ActivePage.Symbols(i).Symbol = arrSymbolList(i)
                ' Blank entries leave their slot empty, and for a repeated symbol only the first
                ' slot is in dictSymbols, so broadcast updates reach only that slot.
                If arrSymbolList(i).Trim <> "" AndAlso Not oPages.ActivePage.dictSymbols.ContainsKey(arrSymbolList(i)) Then oPages.ActivePage.dictSymbols.Add(arrSymbolList(i), oPages.ActivePage.Symbols(i))
            Next
            ' The whole list goes in one load_ws request; load_ws_ReturnValueCompleted maps the
            ' reply back slot by slot.
            load_ws.ReturnValueAsync(m_KeyAuth, "038", strFullSymbols)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetLoadSymbolList ", ex.Message)
            RaiseEvent LoadComplete("", "TFEX")
            bIsGetWs = True
        End Try
    End Sub

    ''' <summary>
    ''' Function compare MP both.
    ''' </summary>
    ''' <param name="strValue"> Value</param>
    ''' <param name="dblVol"> Value of volume.</param>
    ''' <returns>Return Correct MP.</returns>
    ''' <remarks></remarks>
    Public Function CompareMP(ByVal strValue As String, ByVal dblVol As Double, ByVal strInstrumentClassId As String, ByVal strMarketCodeId As String) As String
        Dim result As String = ""
        Dim strMarketStatus As String = ""
        Try

            ' Only a zero price that still has volume is replaced. For example, Bid 0 with BidVol
            ' 50 in a listed status shows that status's NameTime. Otherwise, or on error, the
            ' value comes back unchanged.
            If ChkVal(strValue) = 0 AndAlso dblVol > 0 Then
                If strInstrumentClassId <> "" Then
                    If dictClassId.ContainsKey(strInstrumentClassId) Then
                        strMarketStatus = dictClassId(strInstrumentClassId)
                    End If
                End If
                If strMarketStatus = "" Then
                    If strMarketCodeId <> "" Then
                        If dictMarketId.ContainsKey(strMarketCodeId) Then
                            strMarketStatus = dictMarketId(strMarketCodeId)
                        End If
                    End If
                End If
                If strMarketStatus <> "" AndAlso dictDisplayMP.ContainsKey(strMarketStatus) Then
                    result = dictDisplayMP(strMarketStatus).NameTime
                End If
            End If
            If result = "" Then result = strValue
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function CompareMP ", ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Row is the grid row, and slot Row - 2 is emptied. Its dictSymbols entry goes first so DataIn
    ''' stops updating it.
    ''' </summary>
    Private Sub ClearGridListByRow(ByVal Row As Integer)
        Try
            If oPages.ActivePage.Symbols(Row - 2).Symbol <> "" Then
                If oPages.ActivePage.dictSymbols.ContainsKey(oPages.ActivePage.Symbols(Row - 2).Symbol) Then
                    oPages.ActivePage.dictSymbols.Remove(oPages.ActivePage.Symbols(Row - 2).Symbol)
                End If
            End If
            For i As Integer = 1 To arrColName.Length - 1
                RefreshTextMatrix(Row, i, "")
            Next
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(Row - 2)
            oPages.ActiveSymbol.Symbol = ""
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearGridList ", ex.Message)
        Finally
            ' ItemChange is raised in Finally, so the host hears about the empty slot even when
            ' clearing failed part way.
            RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 2)
        End Try
    End Sub

    ''' <summary>
    ''' The public form of GetLoadSymbolList for any page pIndex. It also hides the editor and skips
    ''' only empty entries, not blank ones.
    ''' </summary>
    Public Sub LoadSymbolList(ByVal strSymbolList As String, ByVal pIndex As Integer)
        Dim arrSymbolList As String()
        Dim arrSymbols As String()
        Dim strFullSymbol As String = ""
        Try
            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
            RaiseEvent StartGetWs("", "TFEX")
            bIsGetWs = False
            cmbAutoComplete.Visible = False
            If InStr(strSymbolList, "#") > 0 Then
                arrSymbols = strSymbolList.Split("#")
                arrSymbolList = arrSymbols(1).Split(";")
                strFullSymbol = arrSymbols(1)
            Else
                arrSymbolList = strSymbolList.Split(";")
                strFullSymbol = strSymbolList
            End If
            oPages.ActivePage.dictSymbols.Clear()
            For i As Integer = 0 To arrSymbolList.Length - 1
                oPages.ActivePage.Symbols(i).Symbol = arrSymbolList(i)
                If oPages.ActivePage.Symbols(i).Symbol <> "" Then
                    If Not oPages.ActivePage.dictSymbols.ContainsKey(arrSymbolList(i)) Then
                        oPages.ActivePage.dictSymbols.Add(arrSymbolList(i), oPages.ActivePage.Symbols(i))
                    End If
                End If
            Next
            load_ws.ReturnValueAsync(m_KeyAuth, "038", strFullSymbol)

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadSymbolList ", ex.Message)
            RaiseEvent LoadComplete("", "TFEX")
            bIsGetWs = True
        End Try
    End Sub

    ''' <summary>
    ''' The reply holds rows separated by "|" and fields by ";" in the order read below. A reply
    ''' containing "error" or "exception" anywhere is ignored. Row i goes into slot i of the page
    ''' active when the reply arrives.
    ''' </summary>
    Private Sub load_ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles load_ws.ReturnValueCompleted
        Try
            Dim result As String = e.Result
            If InStr(result.ToLower, "error") <= 0 AndAlso InStr(result.ToLower, "exception") <= 0 Then
                Dim rsSymbols As String() = Split(result, "|")
                Dim arrSymbol() As String

                For i As Integer = 0 To rsSymbols.Length - 1
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(i)
                    ' A row of only ";" is an empty slot, and its grid row i + 2 is blanked.
                    If rsSymbols(i).Replace(";", "") <> "" Then
                        arrSymbol = rsSymbols(i).Split(";")
                        With oPages.ActiveSymbol
                            RaiseEvent GetDateTimeServer()
                            .Symbol = arrSymbol(0)
                            .Last = CDbl(ChkVal(arrSymbol(1)))
                            .Chg = arrSymbol(2)
                            .PChg = arrSymbol(3)
                            ' The row's display format is derived from the text of Last, so later
                            ' values on this row use the same number of decimals.
                            .Decimal = InitialDecimal(arrSymbol(1))
                            .BidVol = CDbl(ChkVal(arrSymbol(4)))
                            .Bid = ChkVal(arrSymbol(5))
                            .Ask = ChkVal(arrSymbol(6))
                            .AskVol = CDbl(ChkVal(arrSymbol(7)))
                            .AccVol = CDbl(ChkVal(arrSymbol(8)))
                            .AccVal = CDbl(ChkVal(arrSymbol(9)))
                            .OInt = CInt(ChkVal(arrSymbol(10)))
                            .Prior = arrSymbol(11)
                            .Settle = arrSymbol(12)
                            .Time = Format(CDate(arrSymbol(13)), "HH:mm:ss")
                            .Ceiling = CDbl(ChkVal(arrSymbol(14)))
                            .Floor = CDbl(ChkVal(arrSymbol(15)))
                            If IsNumeric(arrSymbol(16)) AndAlso CDbl(arrSymbol(16)) > 0 Then
                                .Po = arrSymbol(16)
                            Else
                                .Po = "N/A"
                            End If
                            ' Fields 17 to 20 may be absent; each Try keeps the fields already
                            ' read and leaves the rest as they were.
                            Try
                                MaxPOTime = arrSymbol(17)
                                .POTime = arrSymbol(18)
                            Catch ex As Exception

                            End Try
                            Try
                                .MarketCodeId = arrSymbol(19)
                                .InstrumentClassId = arrSymbol(20)
                            Catch ex As Exception

                            End Try
                            ' The status is worked out again from the new ids, class id first, so
                            ' later "3I" messages can tell whether it changed.
                            .CurMarketStatus = ""
                            Dim strMarketStatus As String = ""
                            Try
                                If .InstrumentClassId <> "" Then
                                    If dictClassId.ContainsKey(.InstrumentClassId) Then
                                        strMarketStatus = dictClassId(.InstrumentClassId)
                                    End If
                                End If
                                If strMarketStatus = "" Then
                                    If .MarketCodeId <> "" Then
                                        If dictMarketId.ContainsKey(.MarketCodeId) Then
                                            strMarketStatus = dictMarketId(.MarketCodeId)
                                        End If
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                            .CurMarketStatus = strMarketStatus
                            .AddDataToGrid(Me)
                        End With
                    Else
                        For j As Integer = 1 To arrColName.Length - 1
                            oGridList.TextMatrix(i + 2, j) = ""
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub load_ws_ReturnValueCompleted ", ex.Message)
        Finally
            ' Requests are re-enabled even after a failure, so the control never stays locked.
            RaiseEvent LoadComplete("", "TFEX")
            bIsGetWs = True
            PictureBox1.Refresh()
            SetDisplayPOPC()
        End Try
    End Sub

    ''' <summary>
    ''' Only changes which page is active, without repainting; SetPageIndex also redraws.
    ''' </summary>
    Public Sub SetNewPageIndex(ByVal pIndex As Integer)
        Try
            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNewPageIndex ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the page without changing ActivePage.
    ''' </summary>
    Public Sub RemovePage(ByVal removePIndex As Integer)
        Try
            cmbAutoComplete.Visible = False
            oPages.ListOfSymbols.RemoveAt(removePIndex)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("RemovePage ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The new page has one slot per data row of the grid (rows 2 to Rows), matching the existing
    ''' pages.
    ''' </summary>
    Public Sub AddPage()
        Try
            cmbAutoComplete.Visible = False
            Dim oPageItem As New clsListOfSymbols
            For i As Integer = 2 To oGridList.Rows
                Dim oSymbol As New clsSymbol
                oSymbol.Row = i
                oPageItem.Symbols.Add(oSymbol)
            Next
            oPages.ListOfSymbols.Add(oPageItem)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub AddPage ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Runs once. gDC is needed before measuring, the header row before the data rows, and the
    ''' sample texts before SetMinColumnWidth. The style setters write their header captions. The
    ''' wsDesc request then leads to the list load in its reply handler.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                VisibleComboBox()
                GetDC()
                DrawHeadTable()
                DrawRow()
                SetFont()
                SetBgColor()
                SetGridColor()
                SetChgPChgStyle()
                SetOIntPOStyle()
                SetSettlePriorStyle()
                SetArrTextColWidth()
                SetMinColumnWidth()
                initialAutoComplete()
                RaiseEvent StartGetWs("", "TFEX")
                bIsGetWs = False
                wsDesc.ReturnValueAsync(KeyAuth, "0046", "")
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Load ", ex.Message)
        Finally
            ' bLoaded is set even after an error, so property setters start redrawing and a second
            ' call does nothing.
            bLoaded = True
            PictureBox1.Refresh()
        End Try
    End Sub

    Private Sub PriceTfex_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' On a data row with a symbol: Chg (only in Chg mode) and a left double-click on Last raise
    ''' DoubleClickColumn; a left double-click on any Bid or Ask column, 4 to 7, raises
    ''' OpenBidOffPVol.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            Dim strTempSymbol As String
            Dim Row As Integer
            Dim Col As Integer
            If oGridList.OnMouseDown(e.X, e.Y) = True Then
                Row = oGridList.RowSel
                Col = oGridList.ColSel
                strTempSymbol = ""
                If Row > 1 Then
                    If m_ChgPChgStyle = ChgPChg.Chg AndAlso Col = 3 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                        strTempSymbol = oGridList.TextMatrix(Row, 1).ToUpper
                        RaiseEvent DoubleClickColumn(strTempSymbol, Row, Col)
                    End If
                    If oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 2 AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
                        strTempSymbol = oGridList.TextMatrix(Row, 1).ToUpper
                        RaiseEvent DoubleClickColumn(strTempSymbol, Row, Col)
                    End If

                    If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                        strTempSymbol = oGridList.TextMatrix(Row, 1).ToUpper
                        Select Case Col
                            Case 4, 7
                                RaiseEvent OpenBidOffPVol(strTempSymbol)
                            Case 5, 6
                                RaiseEvent OpenBidOffPVol(strTempSymbol)
                        End Select
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Activated is always raised. While a request is pending, clicks do nothing else.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            Dim Row As Integer
            Dim Col As Integer
            RaiseEvent Activated()
            If cmbAutoComplete.Visible Then cmbAutoComplete.Visible = False
            If oGridList Is Nothing OrElse Not bIsGetWs Then Exit Sub
            If oGridList.OnMouseDown(e.X, e.Y) Then
                Row = oGridList.RowSel
                Col = oGridList.ColSel
                'Open dialog
                If e.Button = System.Windows.Forms.MouseButtons.Right Then
                    If Not oGridList Is Nothing AndAlso Row > 1 Then
                        RaiseEvent OpenWith(oGridList.TextMatrix(Row, 1))
                    Else
                        RaiseEvent OpenWith("")
                    End If
                End If
                'Cell Selection
                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    If oGridList.TextMatrix(Row, 1) <> "" Then
                        Dim strSymbol As String = oGridList.TextMatrix(Row, 1).ToUpper
                        Select Case Col
                            Case 5, 6
                                '6 of,5 bid
                                If bTradingTfex AndAlso e.Clicks = 1 Then
                                    If Col = 6 Then
                                        RaiseEvent SendBidOff(strSymbol, oGridList.TextMatrix(Row, 6), "OFF")
                                    Else
                                        RaiseEvent SendBidOff(strSymbol, oGridList.TextMatrix(Row, 5), "BID")
                                    End If
                                End If
                        End Select
                    End If
                End If

                'Drag

                If Row >= 2 AndAlso Col = 1 Then
                    ' Pressing on a Symbol cell starts a drag carrying the text and its colour,
                    ' except for the text "Enter".
                    If Not oGridList Is Nothing AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso oGridList.TextMatrix(Row, Col) <> "Enter" Then
                        RaiseEvent Drag(oGridList.TextMatrix(Row, Col), oGridList.ForeColorMatrix(Row, Col))
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the mouse position to oGridList; its MouseOver and MouseLeave events are handled in
    ''' the region below.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If Not oGridList Is Nothing Then
            oGridList.OnMouseOver(e.X, e.Y)
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Try
            VisibleComboBox()
            cmbAutoComplete.Text = ""
            If oGridList.OnMouseDown(e.X, e.Y) = True Then
                ' Clicks outside rows 1 to Rows are ignored.
                If oGridList.RowSel > oGridList.Rows OrElse oGridList.RowSel < 1 Then Exit Sub
                ' A click on header 3, 11 or 10 flips that column's view through its property,
                ' whose setter redraws the column.
                If oGridList.RowSel = 1 AndAlso oGridList.ColSel = 3 Then
                    If m_ChgPChgStyle = ChgPChg.Chg Then
                        ChgPChgStyle = ChgPChg.PChg
                    ElseIf m_ChgPChgStyle = ChgPChg.PChg Then
                        ChgPChgStyle = ChgPChg.Chg
                    End If
                ElseIf oGridList.RowSel = 1 AndAlso oGridList.ColSel = 11 Then
                    If m_SettlePriorStyle = SettlePrior.Prior Then
                        SettlePriorStyle = SettlePrior.Settle
                    ElseIf m_SettlePriorStyle = SettlePrior.Settle Then
                        SettlePriorStyle = SettlePrior.Prior
                    End If

                ElseIf oGridList.RowSel = 1 AndAlso oGridList.ColSel = 10 Then
                    If m_OIntPOStyle = OIntPO.OInt Then
                        OIntPOStyle = OIntPO.PO
                    ElseIf m_OIntPOStyle = OIntPO.PO Then
                        OIntPOStyle = OIntPO.OInt
                    End If
                End If

                ' A click on a data row makes slot RowSel - 2 active, and on the Symbol column
                ' opens the editor over the cell with its text selected.
                If bIsGetWs AndAlso oGridList.RowSel > 1 Then
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridList.RowSel - 2)
                    oPages.ActiveSymbol.Row = oGridList.RowSel
                    If oGridList.ColSel = 1 Then
                        cmbAutoComplete.Text = oGridList.TextMatrix(oGridList.RowSel, oGridList.ColSel).ToUpper
                        cmbAutoComplete.SelectionLength = Len(cmbAutoComplete.Text)
                        cmbAutoComplete.Left = oGridList.GetCellLeft(oGridList.RowSel, oGridList.ColSel)
                        cmbAutoComplete.Top = oGridList.GetCellTop(oGridList.RowSel, oGridList.ColSel)
                        cmbAutoComplete.Width = oGridList.ColumnWidth(1)
                        cmbAutoComplete.Height = oGridList.RowHeight
                        cmbAutoComplete.Visible = True
                        cmbAutoComplete.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseUp ", ex.Message)
        Finally
            bIsKeyDown = False
        End Try
    End Sub

    ''' <summary>
    ''' Full repaints draw the whole grid from its own stored cells; the Refresh helpers update
    ''' single cells between paints.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        oGridList.DrawColumns(e.Graphics)
        oGridList.DrawRows(e.Graphics)
    End Sub

    ''' <summary>
    ''' The old Graphics belongs to the previous size, so it is dropped, the columns are laid out
    ''' again and a new one is taken before the repaint.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        If bLoaded Then
            gDC = Nothing
            VisibleComboBox()
            ResizePictureBox()
            GetDC()
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' In PO mode, header 10 shows the wording for the status of the ids given to
    ''' InitialWordingPOPC, class id first, or "PO" when none matches.
    ''' </summary>
    Private Sub SetDisplayPOPC()
        Try
            If m_OIntPOStyle = OIntPO.PO Then
                Dim strDisplay = "PO"
                Dim strMarketStatus As String = ""
                If strMainInstrumentClassId <> "" Then
                    If dictClassId.ContainsKey(strMainInstrumentClassId) Then
                        strMarketStatus = dictClassId(strMainInstrumentClassId)
                    End If
                End If
                If strMarketStatus = "" Then
                    If strMainMarketCodeId <> "" Then
                        If dictMarketId.ContainsKey(strMainMarketCodeId) Then
                            strMarketStatus = dictMarketId(strMainMarketCodeId)
                        End If
                    End If
                End If
                If strMarketStatus <> "" AndAlso dictDisplayPOPC.ContainsKey(strMarketStatus) Then
                    strDisplay = dictDisplayPOPC(strMarketStatus)
                End If
                RefreshTextMatrix(1, 10, strDisplay)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayPOPC ", ex.Message)
        End Try
    End Sub

    Private Sub ClearAllPoSymbol(Optional ByVal bRefreshText As Boolean = False)
        Try
            For Each oPageItem As clsListOfSymbols In oPages.ListOfSymbols
                For Each Item As clsSymbol In oPageItem.Symbols
                    If Item.Symbol <> "" Then
                        Item.Po = "N/A"
                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPageItem) AndAlso Me.OIntPOStyle = OIntPO.PO AndAlso Not bRefreshText Then oGridList.TextMatrix(Item.Row, 10) = Item.Po
                    Else
                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPageItem) AndAlso Me.OIntPOStyle = OIntPO.PO AndAlso Not bRefreshText Then oGridList.TextMatrix(Item.Row, 10) = ""
                    End If
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg(" Sub ClearAllPoSymbol ", ex.Message)
        End Try
    End Sub

    Private Sub ResetPO(ByRef oSymbol As clsSymbol, ByVal oItem As clsItemMP, ByVal bRefresh As Boolean)
        Try
            If oSymbol.Symbol <> "" Then
                If oSymbol.POTime <> "" AndAlso IsDate(oSymbol.POTime) AndAlso (CDate(oSymbol.POTime).ToString("HH:mm:ss") >= CDate(oItem.StartTime).ToString("HH:mm:ss") AndAlso CDate(oSymbol.POTime).ToString("HH:mm:ss") <= CDate(oItem.EndTime).ToString("HH:mm:ss")) Then
                    Exit Sub
                Else
                    oSymbol.Po = "N/A"
                    If OIntPOStyle = OIntPO.PO Then
                        If Not bRefresh Then
                            oGridList.TextMatrix(oSymbol.Row, 10) = oSymbol.Po
                        Else
                            RefreshTextMatrix(oSymbol.Row, 10, oSymbol.Po)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(" Sub ResetPO ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills ActiveSymbol from one reply row with the same field order as the list reply. An error
    ''' reply leaves the row as it was. The symbol is added back to dictSymbols so broadcast
    ''' messages reach it.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim result As String = ""
        Try
            result = e.Result
            Dim arrSymbolStr() As String = Nothing
            If InStr(result.ToLower, "error") > 0 OrElse InStr(result.ToLower, "exception") > 0 Then
                oPages.ActiveSymbol.Symbol = oPages.ActiveSymbol.Symbol
            Else
                arrSymbolStr = Split(result, ";")
                With oPages.ActiveSymbol
                    RaiseEvent GetDateTimeServer()
                    .Symbol = arrSymbolStr(0)
                    .Last = CDbl(ChkVal(arrSymbolStr(1)))
                    .Chg = arrSymbolStr(2)
                    .PChg = arrSymbolStr(3)
                    .Decimal = InitialDecimal(arrSymbolStr(1))
                    .BidVol = CDbl(ChkVal(arrSymbolStr(4)))
                    .Bid = ChkVal(arrSymbolStr(5))
                    .Ask = ChkVal(arrSymbolStr(6))
                    .AskVol = CDbl(ChkVal(arrSymbolStr(7)))
                    .AccVol = CDbl(ChkVal(arrSymbolStr(8)))
                    .AccVal = CDbl(ChkVal(arrSymbolStr(9)))
                    .OInt = CInt(ChkVal(arrSymbolStr(10)))
                    .Prior = arrSymbolStr(11)
                    .Settle = arrSymbolStr(12)
                    .Time = Format(CDate(arrSymbolStr(13)), "HH:mm:ss")
                    .Ceiling = CDbl(ChkVal(arrSymbolStr(14)))
                    .Floor = CDbl(ChkVal(arrSymbolStr(15)))
                    If IsNumeric(arrSymbolStr(16)) AndAlso CDbl(arrSymbolStr(16)) > 0 Then
                        .Po = arrSymbolStr(16)
                    Else
                        .Po = "N/A"
                    End If
                    Try
                        MaxPOTime = arrSymbolStr(17)
                        .POTime = arrSymbolStr(18)
                    Catch ex As Exception

                    End Try
                    Try
                        .MarketCodeId = arrSymbolStr(19)
                        .InstrumentClassId = arrSymbolStr(20)
                    Catch ex As Exception

                    End Try
                    .CurMarketStatus = ""
                    Dim strMarketStatus As String = ""
                    Try
                        If .InstrumentClassId <> "" Then
                            If dictClassId.ContainsKey(.InstrumentClassId) Then
                                strMarketStatus = dictClassId(.InstrumentClassId)
                            End If
                        End If
                        If strMarketStatus = "" Then
                            If .MarketCodeId <> "" Then
                                If dictMarketId.ContainsKey(.MarketCodeId) Then
                                    strMarketStatus = dictMarketId(.MarketCodeId)
                                End If
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    .CurMarketStatus = strMarketStatus
                    .RefreshTextData(Me)
                End With
                If Not oPages.ActivePage.dictSymbols.ContainsKey(oPages.ActiveSymbol.Symbol) Then oPages.ActivePage.dictSymbols.Add(oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol)

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted ", ex.Message)
        Finally
            ' Requests are re-enabled and the host told the slot's symbol and index (Row - 2)
            ' whether the fetch worked or not.
            bIsGetWs = True
            bIsKeyDown = False
            RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 2)
            RaiseEvent LoadComplete("", "")
            SetDisplayPOPC()
        End Try
    End Sub

#Region "oGridList_Event"
    ''' <summary>
    ''' Restores the normal background of a header toggle cell and hides the tooltip. It runs only
    ''' while the tooltip is active, which MouseOver's Finally always sets.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Dim oColor As System.Drawing.Color
        Dim bHave As Boolean
        Try
            If ttDescription.Active = False Then Exit Sub 'Row path color
            RaiseEvent MouseLeaveColumn(False)
            If Row <> 1 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                Select Case Col
                    Case 4, 5, 6, 7
                        PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                End Select
            ElseIf Row = 1 Then
                If Col = 10 OrElse Col = 3 OrElse Col = 11 Then
                    PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                End If
            End If

            If Row = 1 AndAlso Col = 3 Then
                bHave = True
                oColor = m_HeaderBgColor
            ElseIf Row = 1 AndAlso Col = 11 Then
                bHave = True
                oColor = m_HeaderBgColor
            ElseIf Row = 1 AndAlso Col = 10 Then
                bHave = True
                oColor = m_HeaderBgColor
            ElseIf Row > 1 AndAlso Col = 2 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
            ElseIf Row > 1 AndAlso m_ChgPChgStyle = ChgPChg.Chg AndAlso Col = 3 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
            End If
            If bHave Then
                GetDC()
                ttDescription.Active = False
                ttDescription.SetToolTip(PictureBox1, "")
                PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                oGridList.BackColorMatrix(Row, Col) = oColor
                oGridList.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave ", ex.Message)
        Finally
            ttDescription.Active = False
        End Try
    End Sub

    ''' <summary>
    ''' Finishes a pending drop, sets the cursor, reports the header text and, for the three toggle
    ''' headers, shows a tooltip and highlights the cell in BgLinkColor.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Dim bHave As Boolean
        Try
            If strDragSymbol <> "" Then GetWsFromDragSymbol(Row, Col)
            Dim strDescription As String

            If Row <> 1 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                Select Case Col
                    Case 4, 5, 6, 7
                        PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                End Select
            Else
                If Row = 1 AndAlso (Col = 10 OrElse Col = 3 OrElse Col = 11) Then
                    PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                Else
                    PictureBox1.Cursor = System.Windows.Forms.Cursors.Default
                End If
            End If
            If Row = 1 AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("")
            End If
            ' The Finally below leaves the tooltip active, so after the first hover this returns
            ' early until MouseLeave deactivates it; the highlight is drawn once per entry.
            If ttDescription.Active Then Exit Sub
            strDescription = ""
            If Row = 1 AndAlso Col = 3 Then
                If m_ChgPChgStyle = ChgPChg.Chg Then
                    bHave = True
                    strDescription = "Click swap to view %Chg"
                    PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                ElseIf m_ChgPChgStyle = ChgPChg.PChg Then
                    bHave = True
                    strDescription = "Click swap to view Chg"
                    PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                End If
            ElseIf Row = 1 AndAlso Col = 10 Then
                If m_OIntPOStyle = OIntPO.OInt Then
                    bHave = True
                    strDescription = "Click swap to view PO"
                    PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                ElseIf m_OIntPOStyle = OIntPO.PO Then
                    bHave = True
                    strDescription = "Click swap to view OInt"
                    PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                End If
            ElseIf Row = 1 AndAlso Col = 11 Then
                If m_SettlePriorStyle = SettlePrior.Prior Then
                    bHave = True
                    strDescription = "Click swap to view Settle"
                    PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                ElseIf m_SettlePriorStyle = SettlePrior.Settle Then
                    bHave = True
                    strDescription = "Click swap to view Prior"
                    PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                End If
            ElseIf Row > 1 AndAlso Col = 2 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
            ElseIf Row > 1 AndAlso m_ChgPChgStyle = ChgPChg.Chg AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 3 Then
                PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
            End If
            If bHave Then
                GetDC()
                If m_ToolTip Then
                    ttDescription.SetToolTip(PictureBox1, strDescription)
                    ttDescription.Active = True
                End If
                PictureBox1.Cursor = System.Windows.Forms.Cursors.Hand
                oGridList.BackColorMatrix(Row, Col) = m_BgLinkColor
                oGridList.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver ", ex.Message)
        Finally
            ttDescription.Active = True
        End Try
    End Sub
#End Region

#Region "cmbAutoComplete_Event"
    ''' <summary>
    ''' Opening the list makes later selections count again.
    ''' </summary>
    Private Sub cmbAutoComplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAutoComplete.DropDown
        bIsMouseWheel = False
    End Sub

    ''' <summary>
    ''' Handles Enter in suggest mode. Empty text clears the row, a symbol not in the list steps
    ''' back, and a new symbol is fetched. CheckSymbolInPage steps back for a duplicate itself.
    ''' </summary>
    Private Sub cmbAutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmbAutoComplete.KeyDown
        If cmbAutoComplete.Visible Then
            If e.KeyCode = Keys.Enter AndAlso m_AutoComplete AndAlso Not bIsKeyDown Then
                bIsKeyDown = False
                Dim strSymbol As String = cmbAutoComplete.Text.ToUpper
                If strSymbol = "" Then
                    ClearGridListByRow(oPages.ActiveSymbol.Row)
                    CheckStepAgian()
                ElseIf Not CheckInAutoComplete(strSymbol) Then
                    CheckStepAgian()
                ElseIf Not CheckSymbolInPage(strSymbol) Then
                    GetWebService(strSymbol)
                End If
                cmbAutoComplete.Text = ""
                cmbAutoComplete.Visible = False
            End If
            bIsKeyDown = False
        End If
    End Sub

    ''' <summary>
    ''' The same Enter handling as KeyDown, for simple mode, where suggestions are off.
    ''' </summary>
    Private Sub cmbAutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbAutoComplete.KeyPress
        If cmbAutoComplete.Visible Then
            If Asc(e.KeyChar) = 13 AndAlso m_AutoComplete = False Then
                bIsKeyDown = False
                Dim strSymbol As String = cmbAutoComplete.Text.ToUpper
                If strSymbol = "" Then
                    ClearGridListByRow(oPages.ActiveSymbol.Row)
                    CheckStepAgian()
                ElseIf CheckInAutoComplete(strSymbol) = False Then
                    CheckStepAgian()
                ElseIf Not CheckSymbolInPage(strSymbol) Then
                    GetWebService(strSymbol)
                End If
                cmbAutoComplete.Text = ""
                cmbAutoComplete.Visible = False
            End If
            bIsKeyDown = False
        End If
    End Sub

    Private Sub cmbAutoComplete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbAutoComplete.MouseDown
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' Wheeling while the list is closed sets the flag, so the value changes it causes do not
    ''' fetch.
    ''' </summary>
    Private Sub cmbAutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbAutoComplete.MouseWheel
        If cmbAutoComplete.DroppedDown AndAlso cmbAutoComplete.Visible Then
            bIsMouseWheel = False
        Else
            bIsMouseWheel = True
        End If
    End Sub


    ''' <summary>
    ''' A pick from the list that differs from the row's current symbol is fetched at once.
    ''' bIsKeyDown stops a following Enter from fetching again.
    ''' </summary>
    Private Sub cmbAutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAutoComplete.SelectedValueChanged
        If cmbAutoComplete.Visible AndAlso oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1) <> cmbAutoComplete.Text AndAlso m_AutoComplete AndAlso Not bIsMouseWheel AndAlso cmbAutoComplete.Visible Then
            bIsKeyDown = True
            Dim strSymbol As String = cmbAutoComplete.Text.ToUpper
            If Not CheckInAutoComplete(strSymbol) Then
                CheckStepAgian()
            ElseIf Not CheckSymbolInPage(strSymbol) Then
                GetWebService(strSymbol)
            End If
            cmbAutoComplete.Text = ""
            cmbAutoComplete.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The combo is disabled whenever hidden, so it cannot take keys while not shown.
    ''' </summary>
    Private Sub cmbAutoComplete_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAutoComplete.VisibleChanged
        If cmbAutoComplete.Visible Then
            cmbAutoComplete.Enabled = True
        Else
            cmbAutoComplete.Enabled = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Reads "classId:marketId:ids;caption|ids;caption", where ids are comma-separated statuses.
    ''' For example, "A,B;T1|C;T2" maps A and B to T1 and C to T2. Keys and captions are
    ''' upper-cased, and the first caption for a status wins.
    ''' </summary>
    Public Sub InitialWordingPOPC(ByVal strRet As String)
        Try
            dictDisplayPOPC.Clear()
            If strRet <> "" Then
                Dim arrData() As String = Split(strRet, ":")
                strMainInstrumentClassId = arrData(0)
                strMainMarketCodeId = arrData(1)
                strRet = arrData(2)
                arrData = Split(strRet, "|")
                Dim arrTemp() As String
                Dim strPopc As String
                Dim key As String
                For ntt As Integer = 0 To UBound(arrData) Step 1
                    If arrData(ntt).Trim <> "" Then
                        arrTemp = Split(arrData(ntt), ";")
                        strPopc = arrTemp(1).Trim.ToUpper
                        arrTemp = Split(arrTemp(0), ",")
                        For k2 As Integer = 0 To UBound(arrTemp) Step 1 'arr เก็บ Id ตระกูล TFEX 
                            If arrTemp(k2).Trim <> "" Then
                                key = arrTemp(k2).Trim.ToUpper
                                If Not dictDisplayPOPC.ContainsKey(key) Then
                                    dictDisplayPOPC.Add(key, strPopc)
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialWordingPOPC ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each "|" entry is "status;label;resetPO;clearDeals", and a flag is set only by "1". For
    ''' example, "S1;LBL;1" gives ResetPO True and ClearDeals False. The first entry for a status
    ''' wins.
    ''' </summary>
    Public Sub InitialDisplayMP(ByVal strRet As String)
        Try
            dictDisplayMP.Clear()
            If strRet <> "" Then
                Dim arrData() As String = Split(strRet, "|")
                Dim arrTemp() As String
                For i As Byte = 0 To arrData.Length - 1
                    If arrData(i).Trim <> "" Then
                        arrTemp = Split(arrData(i), ";")
                        Dim oItem As New clsItemMP
                        oItem.MarketStatus = arrTemp(0).Trim.ToUpper
                        oItem.NameTime = arrTemp(1).Trim.ToUpper
                        oItem.ResetPO = False
                        If arrTemp.Length >= 3 AndAlso arrTemp(2) <> "" AndAlso arrTemp(2).ToUpper.Trim = "1" Then oItem.ResetPO = True
                        Try
                            oItem.ClearDeals = False
                            If arrTemp.Length >= 4 AndAlso arrTemp(3).Trim <> "" AndAlso arrTemp(3).Trim.ToUpper = "1" Then oItem.ClearDeals = True
                        Catch ex As Exception

                        End Try
                        If Not dictDisplayMP.ContainsKey(oItem.MarketStatus) Then dictDisplayMP.Add(oItem.MarketStatus, oItem)
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialDisplayMP ", ex.Message)
        End Try
    End Sub

    Public Sub SetTradingHours(ByVal strRet As String)

    End Sub

    ''' <summary>
    ''' The reply lists "C;id;status" or "M;id;status" entries separated by "|". An error reply or a
    ''' failed call is treated as empty, leaving both maps created but empty. An entry with fewer
    ''' than three fields ends the loop through the Catch, keeping entries already added.
    ''' </summary>
    Private Sub wsDesc_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsDesc.ReturnValueCompleted
        Try
            Dim strRet As String
            Try
                strRet = e.Result
            Catch ex As Exception
                strRet = ""
            End Try
            If InStr(strRet.ToUpper, "ERROR", CompareMethod.Text) > 0 OrElse InStr(strRet.ToUpper, "EXCEPTION", CompareMethod.Text) > 0 Then
                strRet = ""
            End If
            If dictClassId Is Nothing Then dictClassId = New Dictionary(Of String, String)
            dictClassId.Clear()
            If dictMarketId Is Nothing Then dictMarketId = New Dictionary(Of String, String)
            dictMarketId.Clear()
            If strRet <> "" Then
                Dim arrDesc() As String = Split(strRet, "|")
                For x = 0 To UBound(arrDesc) Step 1
                    Dim arrKey() As String = Nothing
                    arrKey = Split(arrDesc(x).Trim, ";")
                    If Not arrKey Is Nothing Then
                        If arrKey(0).Trim = "C" Then
                            If Not dictClassId.ContainsKey(arrKey(1).Trim) Then
                                dictClassId.Add(arrKey(1).Trim, arrKey(2).Trim)
                            End If
                        ElseIf arrKey(0).Trim = "M" Then
                            If Not dictMarketId.ContainsKey(arrKey(1).Trim) Then
                                dictMarketId.Add(arrKey(1).Trim, arrKey(2).Trim)
                            End If
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub wsDesc_ReturnValueCompleted ", ex.Message)
        Finally
            ' Requests are re-enabled, then SymbolList is loaded into page nPageIndex when it has
            ' any symbol; otherwise that page is only made active.
            RaiseEvent LoadComplete("", "TFEX")
            bIsGetWs = True
            If Not m_SymbolList Is Nothing AndAlso m_SymbolList.Trim <> "" AndAlso m_SymbolList.Replace(";", "") <> "" Then
                GetLoadSymbolList(m_SymbolList)
            Else
                oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
            End If
        End Try
    End Sub

End Class
