' Shows a nine-column price table (symbol, previous, open, high, low, last, change, percent
' change, time) that a clsGridList draws onto PictureBox1, for pages of symbol slots held in
' oPages. A whole list reaches a page through LoadControl or LoadSymbolList: one ReturnValueAsync
' request goes out on load_ws, and load_ws_ReturnValueCompleted fills the rows. A single symbol
' typed or picked in the in-cell ComboBox_AutoComplete editor goes through GetWebservice, and
' ws_ReturnValueCompleted writes the reply into oPages.ActiveSymbol. After that, DataIn applies
' streamed text messages to every page whose dictSymbols holds the symbol, but it redraws only
' when that page is the active one. FlagGetWs is cleared while a request is outstanding and set
' again in the completion handlers; DataIn, OnSpacebar and the mouse-down and mouse-up handlers
' skip their work while it is False. InnitialPages has to run before LoadControl, because DrawRow
' adds rows only for the slots of an existing active page.
Imports clsGridList
Imports System.Reflection
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter

Public Class wcPriceHL
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' A single symbol taken from SymbolList when that value holds no semicolon. The next
    ''' mouse-over of a data row loads it into that row through GetWsFromDragSymbol. It is cleared
    ''' after that attempt, when the pointer hovers the header row, or by ClearDataAtRow.
    ''' </summary>
    Dim strDragSymbol As String = ""
    ''' <summary>
    ''' Raised on any mouse-down over the grid, before the FlagGetWs check, and on a click in the
    ''' editor, so a host learns the control was used even while a load is running.
    ''' </summary>
    Public Event Activated()

    ''' <summary>
    ''' Pages of symbol slots. ActivePage is the page drawn in the grid, and ActiveSymbol is the
    ''' slot that editor commits and single-symbol replies write into.
    ''' </summary>
    Public oPages As New clsPagesCollection
    ''' <summary>
    ''' Declared WithEvents so that MouseOver and MouseLeave from the grid reach oGridList_MouseOver
    ''' and oGridList_MouseLeave. The instance is created in New.
    ''' </summary>
    Public WithEvents oGridList As clsGridList.clsGridList = Nothing
    ''' <summary>
    ''' Set in the Finally of LoadControl even when loading fails. Property setters push a change to
    ''' the grid only once this is True; before that, they only store the value.
    ''' </summary>
    Private Loaded As Boolean = False
    ''' <summary>
    ''' Set True by ComboBox_AutoComplete_SelectedValueChanged when a list pick commits a symbol, so
    ''' the KeyDown Enter that may follow skips a second commit. It is reset after each handled key,
    ''' on mouse up and when a single-symbol reply completes.
    ''' </summary>
    Private FlagKeyDown As Boolean = False
    ''' <summary>
    ''' A Graphics on the picture box handle, created lazily by GetDC and dropped on resize. The
    ''' grid uses it for single-cell redraws outside Paint, and each clsFlashActive receives it.
    ''' </summary>
    Private gDC As Graphics = Nothing
    ''' <summary>
    ''' Lets ClearDRxSessionStat call itself through Me.Invoke when it runs off the UI thread.
    ''' </summary>
    Private Delegate Sub ClearDRxSessionStatHandler(ByVal oSymbol As clsSymbol)
    ''' <summary>
    ''' Sample text for columns 1 to 9, filled by SetArrTextCol and measured by SetMinColumnWidth.
    ''' Index 0 is not used.
    ''' </summary>
    Private arrTextColumn(0 To 9) As String
    ''' <summary>
    ''' Column widths as percentages of the picture box width for grid columns 1 to 9. They add up
    ''' to 100 (17 + 5×11 + 8 + 9 + 11), so at the default sizes the columns fill the width; for
    ''' example, a 500 px box gives the Symbol column 85 px.
    ''' </summary>
    Private arrColWidth() As Double = New Double() {0, 17, 11, 11, 11, 11, 11, 8, 9, 11}
    ''' <summary>
    ''' Header captions for grid columns 1 to 9; index 0 is unused. Elsewhere, column 6 is Last and
    ''' column 7 is Chg, which drive the flash, underline and hand-cursor logic.
    ''' </summary>
    Private arrColName() As String = New String() {"", "Symbol", "Prev", "Open", "High", "Low", "Last", "Chg", "%Chg", "Time"}
    ''' <summary>
    ''' Minimum pixel width per column, measured from arrTextColumn in the current font.
    ''' ResizePictureBox never makes a column narrower than this.
    ''' </summary>
    Private arrMinWidthColumn(0 To 9) As Double
    ''' <summary>
    ''' True when the wheel turns over the editor while its list is closed.
    ''' ComboBox_AutoComplete_SelectedValueChanged then does not commit the value the wheel stepped
    ''' to. Opening the drop-down clears it again.
    ''' </summary>
    Private FlagMouseWheel As Boolean = False
    ''' <summary>
    ''' False from the moment a request is sent until its completion handler runs; public so a host
    ''' can check it as well.
    ''' </summary>
    Public FlagGetWs As Boolean = True
    ''' <summary>
    ''' Page that LoadControl selects, and that GetLoadSymbolList fills from SymbolList.
    ''' </summary>
    Public nPageIndex As Integer = 0
    ''' <summary>
    ''' Base price per symbol, used by the reply handlers when a reply carries Prev 0. A symbol not
    ''' in the dictionary gives 0 through GetIPOPrice.
    ''' </summary>
    Public dictIPO As New Dictionary(Of String, Single)

    ''' <summary>
    ''' When True, an IS message for type A sector 86 updates the symbol named by strSETTHSIUseName
    ''' instead of "SETTHSI".
    ''' </summary>
    Public bIsSupportSETTHSIChangeName As Boolean = False
    Public bIsSupportSET50FF As Boolean = False
    Public bIsSupportSET100FF As Boolean = False
    Public strSETTHSIUseName As String = "SETESG"
    ''' <summary>
    ''' IS messages for type A sector 81 always update the symbol with this name, and sector 80 the
    ''' one in strSET100FFUseName.
    ''' </summary>
    Public strSET50FFUseName As String = "SET50FF"
    Public strSET100FFUseName As String = "SET100FF"

    ''' <summary>
    ''' Symbols whose open, high, low and change values ClearDRxSessionStat resets when an SS
    ''' message marked RESET arrives.
    ''' </summary>
    Public oListOfSymbolDRx As New List(Of String)

#Region "Property"
    ''' <summary>
    ''' Requests for one edited or dragged symbol go through ws and complete in
    ''' ws_ReturnValueCompleted. Whole-list requests go through load_ws and complete in
    ''' load_ws_ReturnValueCompleted, so each kind of reply reaches its own handler.
    ''' </summary>
    Dim WithEvents ws As New wsRef.Service()
    Dim WithEvents load_ws As New wsRef.Service()
    ''' <summary>
    ''' Semicolon-separated symbol list. LoadControl loads it into page nPageIndex when it has at
    ''' least one non-empty entry.
    ''' </summary>
    Private m_SymbolList As String = ""

    ''' <summary>
    ''' Row and column are passed as Byte, so they cover grid rows and columns up to 255.
    ''' </summary>
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Byte, ByVal Col As Byte)
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    ''' <summary>
    ''' Page is the index of the active page in ListOfSymbols, and Row is the zero-based slot index
    ''' (grid row minus 2).
    ''' </summary>
    Public Event ItemChange(ByVal Page As Single, ByVal Symbol As String, ByVal Row As Byte)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' StartGetWs is raised when a request starts, and LoadComplete when its reply has been handled
    ''' or sending failed. Hosts can pair the two to show a busy state.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)

    '------------------------------

    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    Public Property ComBoBox() As ComboBox
        Get
            Return ComboBox_AutoComplete
        End Get
        Set(ByVal value As ComboBox)
            ComboBox_AutoComplete = value
        End Set
    End Property

    ''' <summary>
    ''' This setter and the four that follow write the same value to both ws and load_ws, so list
    ''' loads and single-symbol requests share proxy, timeout, keep-alive, SOAP and HTTP settings.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ws.Proxy = value
            load_ws.Proxy = value
        End Set
    End Property
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value
            load_ws.Timeout = value
        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value
            load_ws.MyKeepAlive = value
        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value
            load_ws.SoapVersion = value
        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)
            ws.MyHttpVersion = value
            load_ws.MyHttpVersion = value
        End Set
    End Property

    '------------------------------


    Private m_Upcolor As Color
    ''' <summary>
    ''' With m_Upcolor and m_DownColor, this is one of the three colours that GetCompareColor
    ''' returns.
    ''' </summary>
    Private m_NoChgColor As Color
    Private m_DownColor As Color
    Private m_PrevColor As Color
    Private m_CeilingColor As Color
    Private m_FloorColor As Color
    Private m_DateTimeColor As Color
    ''' <summary>
    ''' Used for the grid font, the editor font and the font in which SetMinColumnWidth measures
    ''' minimum column widths.
    ''' </summary>
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "Arial"
    Private m_BgColor As Color
    Private m_GridColor As Color
    ''' <summary>
    ''' When True, DataIn starts a one-second clsFlashActive timer on column 6 of the active page
    ''' each time a symbol's Last changes at two decimals.
    ''' </summary>
    Private m_Flash As Boolean = True
    ''' <summary>
    ''' Selects where Enter in the editor is handled: KeyDown when True, KeyPress when False. It
    ''' also sets the editor's drop-down and suggestion style through initialAutoComplete.
    ''' </summary>
    Private m_AutoComplete As Boolean = True

    Private m_FontHeaderColor As Color
    Private m_HeaderBgColor As Color
    Private m_FlashColor As Color

    ''' <summary>
    ''' Gates the SetToolTip call in oGridList_MouseOver.
    ''' </summary>
    Private m_ToolTip As Boolean = True
    ''' <summary>
    ''' Controls the underline on column 7 of filled rows, and whether hovering that column shows
    ''' the hand cursor.
    ''' </summary>
    Private m_Link As Boolean = True

    Public Property Link() As Boolean
        Get
            Return m_Link
        End Get
        Set(ByVal Value As Boolean)
            ' The underline of column 7 on the active page's filled rows is redrawn only once
            ' Loaded is True; LoadControl itself does not call SetTextUnderLine.
            If m_Link <> Value Then
                m_Link = Value
                If Loaded = True Then
                    Call SetTextUnderLine()
                End If
            End If
        End Set
    End Property
    Public Property ToolTip() As Boolean
        Get
            Return m_ToolTip
        End Get
        Set(ByVal Value As Boolean)
            m_ToolTip = Value
        End Set
    End Property
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal Value As Color)
            ' Header text is row 1 of the grid. Before loading, DrawHeadTable picks up the stored
            ' colour, and after loading SetFontHeaderColor repaints only the header cells whose
            ' colour differs.
            If m_FontHeaderColor <> Value Then
                m_FontHeaderColor = Value
                If Loaded = True Then
                    Call SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal Value As Color)
            ' As with the header font colour, only header cells whose background differs are
            ' repainted.
            If m_HeaderBgColor <> Value Then
                m_HeaderBgColor = Value
                If Loaded = True Then
                    Call SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property FlashColor() As Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal Value As Color)
            ' Only stored here; nothing in this method redraws the grid.
            If m_FlashColor <> Value Then
                m_FlashColor = Value
            End If
        End Set
    End Property

    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal Value As Boolean)
            If m_AutoComplete <> Value Then
                m_AutoComplete = Value
                If Loaded = True Then
                    ' The editor is hidden before initialAutoComplete switches its DropDownStyle
                    ' and AutoCompleteMode.
                    Me.ComboBox_AutoComplete.Visible = False
                    Call initialAutoComplete()
                End If
            End If
        End Set
    End Property
    Private _dictSymbolSecnum As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps a symbol named in an SS message to the key used in the pages' dictSymbols. DataIn exits
    ''' the SS case when the symbol has no entry here or maps to an empty string. The setter
    ''' replaces the whole dictionary reference.
    ''' </summary>
    Public Property dictSymbolSecnum() As Dictionary(Of String, String)
        Get
            Return _dictSymbolSecnum
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            _dictSymbolSecnum = value
        End Set
    End Property

    Public WriteOnly Property Url() As String
        Set(ByVal Value As String)
            ' Setting the same URL again does nothing; a new URL goes to both ws and load_ws at
            ' once.
            If m_URL <> Value Then
                m_URL = Value
                ws.Url = m_URL
                load_ws.Url = m_URL
            End If
        End Set
    End Property
    ''' <summary>
    ''' Passed as the first argument of every ReturnValueAsync call on ws and load_ws.
    ''' </summary>
    Private m_KeyAuth As String = "<KEY_AUTH>"
    Public WriteOnly Property KeyAuth() As String
        Set(ByVal Value As String)
            If m_KeyAuth <> Value Then
                m_KeyAuth = Value
            End If
        End Set
    End Property

    Private m_URL As String = ""

    Public Property UpColor() As Color
        Get
            Return m_Upcolor
        End Get
        Set(ByVal value As Color)
            ' This setter, and those for NoChgColor, DownColor, CeilingColor and FloorColor, hide
            ' the editor and call SetFontColor, which has each filled symbol on the active page
            ' redraw itself through clsSymbol.RefreshTextMatrix.
            If m_Upcolor <> value Then
                m_Upcolor = value
                If Loaded = True Then
                    Me.ComboBox_AutoComplete.Visible = False
                    Call SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Color)
            If m_NoChgColor <> value Then
                m_NoChgColor = value
                If Loaded = True Then
                    Me.ComboBox_AutoComplete.Visible = False
                    Call SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            If m_DownColor <> value Then
                m_DownColor = value
                If Loaded = True Then
                    Me.ComboBox_AutoComplete.Visible = False
                    Call SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property PrevColor() As Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal value As Color)
            ' Only the Prev column is recoloured, through SetPrevColor, rather than every symbol
            ' being redrawn.
            If m_PrevColor <> value Then
                m_PrevColor = value
                If Loaded = True Then
                    Me.ComboBox_AutoComplete.Visible = False
                    Call SetPrevColor()
                End If
            End If
        End Set
    End Property
    Public Property CeilingColor() As Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As Color)
            If m_CeilingColor <> value Then
                m_CeilingColor = value
                If Loaded = True Then
                    Me.ComboBox_AutoComplete.Visible = False
                    Call SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property FloorColor() As Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As Color)
            If m_FloorColor <> value Then
                m_FloorColor = value
                If Loaded = True Then
                    Me.ComboBox_AutoComplete.Visible = False
                    Call SetFontColor()
                End If
            End If
        End Set
    End Property
    Public Property DateTimeColor() As Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal value As Color)
            ' Only the Time column of filled rows is recoloured, through SetDateTimeColor.
            If m_DateTimeColor <> value Then
                m_DateTimeColor = value
                If Loaded = True Then
                    Me.ComboBox_AutoComplete.Visible = False
                    Call SetDateTimeColor()
                End If
            End If
        End Set
    End Property

    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            ' The order matters: the grid and editor take the new font first, SetMinColumnWidth
            ' then measures in that font, ResizePictureBox applies the new minimums, and a full
            ' repaint follows.
            If m_FontSize <> value Then
                m_FontSize = value
                If Loaded = True Then
                    Me.ComboBox_AutoComplete.Visible = False
                    Call SetFontSize()
                    Call SetMinColumnWidth()
                    Call ResizePictureBox()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            ' Same order as for FontSize: set the font, measure the minimum widths, resize the
            ' columns, then repaint.
            If m_FontName <> value Then
                m_FontName = value
                If Loaded = True Then
                    Me.ComboBox_AutoComplete.Visible = False
                    Call SetFontName()
                    Call SetMinColumnWidth()
                    Call ResizePictureBox()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            ' Unlike the other colour setters, this one leaves the editor visible.
            If m_BgColor <> value Then
                m_BgColor = value
                If Loaded = True Then
                    Call SetBgColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            ' SetGridColor also switches the grid border on, so setting any colour here makes the
            ' border visible.
            If m_GridColor <> value Then
                m_GridColor = value
                If Loaded = True Then
                    Me.ComboBox_AutoComplete.Visible = False
                    Call SetGridColor()
                    Me.PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property SymbolList() As String
        Get
            Return m_SymbolList
        End Get
        Set(ByVal value As String)
            ' After loading, this only affects strDragSymbol. A single symbol such as "ABC" is
            ' queued for the next mouse-over of a row, while a list such as "ABC;XYZ" clears the
            ' queue. Before loading, LoadControl reads the stored list.
            m_SymbolList = value
            If Loaded = True Then
                If InStr(m_SymbolList, ";") <= 0 Then
                    strDragSymbol = m_SymbolList
                Else
                    strDragSymbol = ""
                End If
            End If
        End Set
    End Property

    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal value As Boolean)
            ' After loading, a change only hides the editor. DataIn reads m_Flash on each update,
            ' so the new value applies to the next price change.
            If m_Flash <> value Then
                m_Flash = value
                If Loaded = True Then
                    Me.ComboBox_AutoComplete.Visible = False
                End If
            End If
        End Set
    End Property
#End Region

#Region "SetProperty"

    ''' <summary>
    ''' The editor gets the same font as the cells so that its text lines up over the cell it
    ''' covers. Nothing happens until oGridList exists.
    ''' </summary>
    Private Sub SetFontName()
        If oGridList IsNot Nothing Then
            oGridList.FontName = m_FontName
            Me.ComboBox_AutoComplete.Font = New Font(m_FontName, m_FontSize)
        End If
    End Sub

    Private Sub SetFontColor()
        Try
            ' Symbols with empty text are skipped. Any exception, for example when no page is
            ' active, goes to SendErrorMsg.
            For Each tmpSymbol As clsSymbol In oPages.ActivePage.Symbols
                If tmpSymbol.Symbol <> "" Then
                    tmpSymbol.RefreshTextMatrix(Me)
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetFontSize()
        If oGridList IsNot Nothing Then
            oGridList.FontSize = m_FontSize
            Me.ComboBox_AutoComplete.Font = New Font(m_FontName, m_FontSize)
        End If
    End Sub

    ''' <summary>
    ''' Rows 2 to oGridList.Rows are data rows, and row 1 is the header. Only rows whose Symbol cell
    ''' has text are recoloured.
    ''' </summary>
    Private Sub SetDateTimeColor()
        If oGridList IsNot Nothing Then
            Dim j As Integer
            For j = 2 To oGridList.Rows
                If oGridList.TextMatrix(j, idx.Symbol) <> "" Then
                    Call RefreshFontColor(j, idx.Time, m_DateTimeColor)
                End If
            Next
        End If
    End Sub

    Private Sub SetPrevColor()
        If oGridList IsNot Nothing Then
            ' The loop counter is a Byte, and RefreshFontColor takes Byte row and column numbers,
            ' so these loops assume no more than 255 grid rows.
            Dim j As Byte
            For j = 2 To oGridList.Rows
                If oGridList.TextMatrix(j, idx.Symbol) <> "" Then
                    Call RefreshFontColor(j, idx.Prev, m_PrevColor)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The control, the picture box and the grid share one background colour. The Last column's
    ''' cell background is also reset to it on every data row.
    ''' </summary>
    Private Sub SetBgColor()
        If oGridList IsNot Nothing Then
            oGridList.BackColor = m_BgColor
            Me.BackColor = m_BgColor
            Me.PictureBox1.BackColor = m_BgColor
            Dim i As Byte
            For i = 2 To oGridList.Rows
                oGridList.BackColorMatrix(i, idx.Last) = m_BgColor
            Next
        End If
    End Sub

    Private Sub SetGridColor()
        If oGridList IsNot Nothing Then
            oGridList.Border = True
            oGridList.BorderColor = m_GridColor
        End If
    End Sub

    ''' <summary>
    ''' Needs gDC, which GetDC creates before any call. Each width is rounded to whole pixels, so a
    ''' measured 41.6 becomes 42. On an error the previous minimums stay, and the temporary font is
    ''' always disposed.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim TextSize As New SizeF
        Dim TextFont As New Font(m_FontName, m_FontSize)
        Try

            Dim i As Integer
            For i = 1 To arrColName.Length - 1
                TextSize = gDC.MeasureString(arrTextColumn(i), TextFont)
                arrMinWidthColumn(i) = Math.Round(TextSize.Width)
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth ", ex.Message)
        Finally
            TextFont.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Each column width is the rounded value of percentage × box width / 100, raised to the
    ''' measured minimum when it falls short. For example, a 300 px box gives Chg 8% = 24 px; if
    ''' "00.00" measures 35 px, the column is 35 px. Raised minimums can make the columns wider than
    ''' the box in total.
    ''' </summary>
    Private Sub ResizePictureBox()
        Try
            Call GetDC()
            Dim tmpColWidth As Double = 0
            Dim i As Single
            For i = 1 To arrColName.Length - 1
                tmpColWidth = Math.Round(arrColWidth(i) * Me.PictureBox1.Width / 100)
                If tmpColWidth < arrMinWidthColumn(i) Then
                    tmpColWidth = arrMinWidthColumn(i)
                End If
                oGridList.ColumnWidth(i) = tmpColWidth
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ResizePictureBox ", ex.Message)
        End Try
    End Sub
#End Region

#Region "Public Sub"
    ''' <summary>
    ''' The widest value each column is expected to show: three integer digits and two decimals for
    ''' prices, two and two for the change columns, and HH:mm:ss for the time.
    ''' </summary>
    Private Sub SetArrTextCol()
        Try
            arrTextColumn(1) = "Symbol"
            arrTextColumn(2) = "000.00"
            arrTextColumn(3) = "000.00"
            arrTextColumn(4) = "000.00"
            arrTextColumn(5) = "000.00"
            arrTextColumn(6) = "000.00"
            arrTextColumn(7) = "00.00"
            arrTextColumn(8) = "00.00"
            arrTextColumn(9) = "00:00:00"
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrTextCol ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Columns get their first widths from the percentages. The grid's own header is hidden, and
    ''' row 1 is added as an ordinary bold, centred row in header colours. This is why data rows
    ''' start at 2 and slot i sits on grid row i + 2 throughout this file.
    ''' </summary>
    Private Sub DrawHeadTable()
        Try
            Dim i As Integer
            For i = 1 To arrColName.Length - 1
                oGridList.AddColumn(arrColName(i), Math.Round(arrColWidth(i) * Me.PictureBox1.Width / 100))
            Next
            oGridList.ColumnHeaderVisible = False
            oGridList.AddItem("")
            Dim J As Integer
            For J = 1 To arrColName.Length - 1
                oGridList.TextMatrix(1, J) = arrColName(J)
                oGridList.BackColorMatrix(1, J) = m_HeaderBgColor
                oGridList.ForeColorMatrix(1, J) = m_FontHeaderColor
                oGridList.TextAlignMatrix(1, J) = TextAlign.Center
                oGridList.FontBoldMatrix(1, J) = True
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawHeadTable ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The order of these calls matters: gDC must exist before measuring, the header row before
    ''' data rows, rows before colouring, and minimum widths before resizing. The body runs once,
    ''' because Loaded is set in Finally even on an error, so later calls only repaint.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Loaded = False Then
                Call GetDC()
                Call SetArrTextCol()

                Call SetMinColumnWidth()

                Call DrawHeadTable()
                Call DrawRow()

                Call SetGridColor()
                Call SetBgColor()
                Call SetFontName()
                Call SetFontSize()

                Call ResizePictureBox()

                Call initialAutoComplete()
                ' A list made only of separators, such as ";;;", counts as empty and only selects
                ' page nPageIndex.
                If SymbolList <> "" AndAlso SymbolList.Replace(";", "") <> "" Then
                    Call GetLoadSymbolList(m_SymbolList)
                Else
                    oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Page Load ", ex.Message)
        Finally
            Loaded = True
            Me.PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Lets other code report errors through the same SendErrorMsg event the control uses for its
    ''' own failures.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

#End Region

#Region "Private Sub"

    Private Sub wcPriceHL1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub SetHeaderBgColor()
        Try
            Dim i As Integer
            For i = 1 To arrColName.Length - 1
                Call RefreshBgColor(1, i, m_HeaderBgColor)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetFontHeaderColor()
        Try
            Dim i As Integer
            For i = 1 To arrColName.Length - 1
                Call RefreshFontColor(1, i, m_FontHeaderColor)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets or clears the underline of column 7 on each filled row of the active page, then redraws
    ''' just that cell with gDC.
    ''' </summary>
    Private Sub SetTextUnderLine()
        Try
            For Each tmpSymbol As clsSymbol In oPages.ActivePage.Symbols
                If tmpSymbol.Symbol <> "" Then
                    If m_Link = True Then
                        oGridList.TextUnderlineMatrix(tmpSymbol.Row, 7) = True
                    Else
                        oGridList.TextUnderlineMatrix(tmpSymbol.Row, 7) = False
                    End If
                    RefreshTextUnderLine(tmpSymbol.Row, 7)
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetTextUnderLine ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one grid row for each slot of the active page, so a page of 20 slots gives rows 2 to
    ''' 21. Each row gets number formats for columns 1 to 8, no format for the Time column, and left
    ''' alignment only for Symbol. With no active page, nothing is added.
    ''' </summary>
    Private Sub DrawRow()
        Try
            If oPages.ActivePage Is Nothing Then Return
            For I As Integer = 2 To oPages.ActivePage.Symbols.Count + 1
                oGridList.AddItem("")
                oGridList.FormatStringMatrix(I, 1) = "###0"
                oGridList.FormatStringMatrix(I, 2) = "##,##0.00"
                oGridList.FormatStringMatrix(I, 3) = "##,##0.00"
                oGridList.FormatStringMatrix(I, 4) = "##,##0.00"
                oGridList.FormatStringMatrix(I, 5) = "##,##0.00"
                oGridList.FormatStringMatrix(I, 6) = "##,##0.00"
                oGridList.FormatStringMatrix(I, 7) = "#,##0.00"
                oGridList.FormatStringMatrix(I, 8) = "#,##0.00"
                oGridList.FormatStringMatrix(I, 9) = ""
                oGridList.TextAlignMatrix(I, 1) = TextAlign.Left
                oGridList.TextAlignMatrix(I, 2) = TextAlign.Right
                oGridList.TextAlignMatrix(I, 3) = TextAlign.Right
                oGridList.TextAlignMatrix(I, 4) = TextAlign.Right
                oGridList.TextAlignMatrix(I, 5) = TextAlign.Right
                oGridList.TextAlignMatrix(I, 6) = TextAlign.Right
                oGridList.TextAlignMatrix(I, 7) = TextAlign.Right
                oGridList.TextAlignMatrix(I, 8) = TextAlign.Right
                oGridList.TextAlignMatrix(I, 9) = TextAlign.Right
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawRow ", ex.Message)
        End Try
    End Sub

    Private Sub initialAutoComplete()
        Try
            ' When on, the editor is an editable drop-down with suggestions. When off, it is a
            ' simple box with no suggestions, and Enter is handled in KeyPress instead of KeyDown.
            If m_AutoComplete Then
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_AutoComplete.AutoCompleteMode = Windows.Forms.AutoCompleteMode.Suggest

            Else
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_AutoComplete.AutoCompleteMode = Windows.Forms.AutoCompleteMode.None
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Like GetLoadSymbolList, but for an explicit page index and with StartGetWs carrying "SET".
    ''' Entry i of the list goes into slot i. A list longer than the page throws, which restores
    ''' FlagGetWs and raises LoadComplete. For a duplicate symbol only its first slot enters
    ''' dictSymbols, so streamed updates reach only that slot.
    ''' </summary>
    Public Sub LoadSymbolList(ByVal strSymbolList As String, ByVal pIndex As Integer)
        Try
            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
            RaiseEvent StartGetWs(String.Empty, "SET")
            FlagGetWs = False
            Me.ComboBox_AutoComplete.Visible = False
            Dim arrSymbol() As String = strSymbolList.Split(";")
            ' dictSymbols is rebuilt from the new list. Slots past the end of a shorter list keep
            ' their old Symbol text but are no longer in dictSymbols.
            oPages.ActivePage.dictSymbols.Clear()
            Dim i As Integer
            For i = 0 To arrSymbol.Length - 1
                oPages.ActivePage.Symbols(i).Symbol = arrSymbol(i)
                If oPages.ActivePage.Symbols(i).Symbol <> "" Then
                    If Not oPages.ActivePage.dictSymbols.ContainsKey(oPages.ActivePage.Symbols(i).Symbol) Then
                        oPages.ActivePage.dictSymbols.Add(arrSymbol(i), oPages.ActivePage.Symbols(i))
                    End If
                End If
            Next
            ' The list is sent as given, empty entries included. load_ws_ReturnValueCompleted
            ' writes the i-th '|' segment of the reply into slot i, so the order of this string
            ' decides which row each result lands in.
            load_ws.ReturnValueAsync(m_KeyAuth, "019", strSymbolList)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadSymbolList ", ex.Message)
            FlagGetWs = True
            RaiseEvent LoadComplete("", "")
        End Try
    End Sub

    ''' <summary>
    ''' Switches the active page and redraws every slot from its stored values; blank slots have
    ''' their cells emptied. When it finishes, ActiveSymbol is the page's last slot.
    ''' </summary>
    Public Sub SetPageIndex(ByVal Page As Integer)
        Try
            Me.ComboBox_AutoComplete.Visible = False
            oPages.ActivePage = oPages.ListOfSymbols(Page)
            For Each tmpSymbol As clsSymbol In oPages.ActivePage.Symbols
                oPages.ActiveSymbol = tmpSymbol
                If tmpSymbol.Symbol <> "" Then
                    tmpSymbol.AddDataToGridList(Me)
                Else
                    Dim j As Integer
                    For j = 1 To arrColName.Length
                        oGridList.TextMatrix(tmpSymbol.Row, j) = ""
                    Next
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPageIndex ", ex.Message)
        Finally
            If Loaded = True Then
                Me.PictureBox1.Refresh()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Changes only which page is active. Nothing is redrawn, and ActiveSymbol is left unchanged.
    ''' </summary>
    Public Sub SetNewPageIndex(ByVal curPageIndex As Integer)
        Try
            oPages.ActivePage = oPages.ListOfSymbols(curPageIndex)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNewPageIndex ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the list into page nPageIndex. StartGetWs is raised and FlagGetWs cleared first; if the
    ''' request cannot be sent, FlagGetWs is set again and LoadComplete raised.
    ''' </summary>
    Private Sub GetLoadSymbolList(ByVal strSymbolList As String)
        Try
            RaiseEvent StartGetWs("", "")
            FlagGetWs = False
            oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
            Me.ComboBox_AutoComplete.Visible = False

            ' For example, "ABC;;XYZ" fills slots 0 and 2, leaves slot 1 with empty text, and puts
            ' two keys into dictSymbols.
            Dim arrSymbol() As String = strSymbolList.Split(";")
            oPages.ActivePage.dictSymbols.Clear()

            Dim i As Integer
            For i = 0 To arrSymbol.Length - 1
                oPages.ActivePage.Symbols(i).Symbol = arrSymbol(i)
                If arrSymbol(i) <> "" Then
                    If Not oPages.ActivePage.dictSymbols.ContainsKey(arrSymbol(i)) Then
                        oPages.ActivePage.dictSymbols.Add(arrSymbol(i), oPages.ActivePage.Symbols(i))
                    End If
                End If
            Next
            load_ws.ReturnValueAsync(m_KeyAuth, "019", strSymbolList)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetLoadSymbolList ", ex.Message)
            FlagGetWs = True
            RaiseEvent LoadComplete("", "")
        End Try
    End Sub

    ''' <summary>
    ''' Moves the editor to the slot after ActiveSymbol. Since the last slot's Row is Count + 1, a
    ''' page of 20 slots wraps from row 21, or from no active symbol, back to slot 0 on row 2. The
    ''' editor opens over column 1 of that row with the cell text and takes focus.
    ''' </summary>
    Public Sub OnSpacebar()
        Try
            Me.ComboBox_AutoComplete.Visible = False
            If FlagGetWs = True Then
                If oPages.ActiveSymbol Is Nothing OrElse oPages.ActiveSymbol.Row >= oPages.ActivePage.Symbols.Count + 1 Then
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(0)
                Else
                    Dim intIndex As Integer = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(intIndex + 1)
                End If
                Dim curFont As New Font(m_FontName, m_FontSize)
                Me.ComboBox_AutoComplete.Font = curFont
                Me.ComboBox_AutoComplete.SelectedText = ""
                Me.ComboBox_AutoComplete.Text = oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1)
                Me.ComboBox_AutoComplete.Left = oGridList.GetCellLeft(oPages.ActiveSymbol.Row, 1)
                Me.ComboBox_AutoComplete.Top = oGridList.GetCellTop(oPages.ActiveSymbol.Row, 1)
                Me.ComboBox_AutoComplete.Height = oGridList.RowHeight
                Me.ComboBox_AutoComplete.Width = oGridList.ColumnWidth(1)
                Me.ComboBox_AutoComplete.Visible = True
                Me.ComboBox_AutoComplete.Focus()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub OnSpacebar ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only a non-empty text that the editor's AutoCompleteCustomSource contains as an
    ''' exact string. Callers upper-case the typed text first, so entries in the source must be
    ''' upper-case to match.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean

        If text <> "" Then
            If ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text) Then
                Return True
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Compares the raw text first, then compares both values again after formatting numeric ones
    ''' as "#,##0.00". For example, "1234.5" over "1,234.50" counts as equal and nothing is redrawn.
    ''' Numeric text is therefore always stored with two decimals, and only the changed cell is
    ''' drawn with gDC.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal value As String)

        If oGridList.TextMatrix(Row, Col) <> value Then
            Dim tmpOldVal As String = oGridList.TextMatrix(Row, Col)

            If IsNumeric(tmpOldVal) Then tmpOldVal = Format(CDbl(tmpOldVal), "#,##0.00")
            Dim tmpNewVal As String = value
            If IsNumeric(tmpNewVal) Then tmpNewVal = Format(CDbl(tmpNewVal), "#,##0.00")

            If tmpNewVal <> tmpOldVal Then
                Call GetDC()
                oGridList.TextMatrix(Row, Col) = tmpNewVal
                oGridList.DrawCell(Row, Col, gDC)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The cell is drawn only when its colour actually changes, so repeated calls with the same
    ''' colour cost nothing.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As Color)
        If oGridList IsNot Nothing Then
            Call GetDC()
            If oGridList.ForeColorMatrix(Row, Col) <> Color Then
                oGridList.ForeColorMatrix(Row, Col) = Color
                oGridList.DrawCell(Row, Col, gDC)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only redraws the cell; the caller sets TextUnderlineMatrix beforehand.
    ''' </summary>
    Public Sub RefreshTextUnderLine(ByVal Row As Byte, ByVal Col As Byte)
        If oGridList IsNot Nothing Then
            Call GetDC()
            oGridList.DrawCell(Row, Col, gDC)
        End If
    End Sub

    ''' <summary>
    ''' Like RefreshFontColor, but for the background, and used only for the header row here.
    ''' </summary>
    Private Sub RefreshBgColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As Color)
        If oGridList IsNot Nothing Then
            Call GetDC()
            If oGridList.BackColorMatrix(Row, Col) <> Color Then
                oGridList.BackColorMatrix(Row, Col) = Color
                oGridList.DrawCell(Row, Col, gDC)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empties the grid text of each filled row on the active page. The slot objects and
    ''' dictSymbols are left unchanged. ActiveSymbol ends on the page's last slot.
    ''' </summary>
    Public Sub ClearAllGridList()
        Try
            For i As Integer = 0 To oPages.ActivePage.Symbols.Count - 1
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(i)
                If oGridList.TextMatrix(i + 2, 1) <> "" Then
                    For J As Integer = 1 To arrColName.Length
                        oGridList.TextMatrix(i + 2, J) = ""
                    Next
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearAllGridList ", ex.Message)
        Finally
            If Loaded = True Then
                Me.PictureBox1.Refresh()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' For example, compare 100 and input 101 gives the up colour, 99 gives the down colour, and
    ''' 100 gives the no-change colour.
    ''' </summary>
    Public Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As Color
        If InputValue > CompareValue Then
            Return m_Upcolor
        ElseIf InputValue < CompareValue Then
            Return m_DownColor
        Else
            Return m_NoChgColor
        End If
    End Function

    ''' <summary>
    ''' Applies one streamed message. Its type picks the fields to read, and every page that holds
    ''' the symbol in dictSymbols is updated. Only the active page is redrawn, through
    ''' clsSymbol.RefreshTextMatrix, and a changed Last may start a flash. Parse errors and missing
    ''' fields are reported through SendErrorMsg.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)

        Try
            If Text = "" Then Return
            ' Messages that arrive while a request is outstanding are dropped, not queued.
            If FlagGetWs = False Then Return

            Dim tmpSymbol As String = ""
            Dim tmpBookPrice As Double = 0
            Dim tmpVolume As Double = 0
            ' oMsg is shared across calls, so each message replaces the state of the one before.
            oMsg.DataInMsg(Text)
            Select Case oMsg.MsgType
                Case "LE"
                    tmpSymbol = oMsg.GetValue(Message.SET_LE.SYM)

                    ' The same symbol can sit on several pages, so every page is checked, and each
                    ' page's own clsSymbol is updated.
                    For Each tmpListSymbol As clsListOfSymbols In oPages.ListOfSymbols
                        If tmpListSymbol.dictSymbols.ContainsKey(tmpSymbol) Then
                            Dim curSymbol As clsSymbol = tmpListSymbol.dictSymbols.Item(tmpSymbol)
                            With curSymbol
                                .Symbol = tmpSymbol
                                ' The Last value before the update, kept to decide below whether
                                ' the price changed enough to flash.
                                tmpBookPrice = .Last
                                .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                .High = ChkVal(oMsg.GetValue(Message.SET_LE.HIGH))
                                .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                .PChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                .Time = oMsg.GetValue(Message.SET_LE.TIME)
                                ' Ceiling, floor and IPO are read by position from the end of the
                                ' field list: third-last, second-last and seventh-last. With 30
                                ' fields that is 27, 28 and 23. Each is stored as "#,##0.00" text.
                                .Ceiling = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))), "#,##0.00")
                                .Floor = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))), "#,##0.00")
                                .IPO = Format(CDbl(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7))), "#,##0.00")


                                'Calculate Chg, %Chg
                                If (.Prev = 0 And .IPO = 0) OrElse .Last = 0 Then
                                    ' Reached when there is no base at all (Prev and IPO both
                                    ' zero) or no last price yet. For example, Prev 0, IPO 0 and
                                    ' Last 12 give Chg 0 and PChg 0 rather than the feed's values.
                                    .Chg = 0
                                    .PChg = 0
                                    GoTo SkipCalculate
                                End If

                                ' With no Prev but a known IPO, the change is measured from the
                                ' IPO: IPO 10 and Last 12 give Chg 2 and PChg 20. In every other
                                ' case, the feed's Chg and PChg stand.
                                If (.Prev = 0 And .IPO <> 0) Then
                                    .Chg = .Last - .IPO
                                    .PChg = (.Chg * 100) / .IPO
                                End If


SkipCalculate:

                                ' Page positions are compared so that only the page on screen
                                ' touches the grid; other pages keep their values until
                                ' SetPageIndex shows them.
                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(tmpListSymbol) Then
                                    curSymbol.RefreshTextMatrix(Me)
                                    ' The price counts as changed only when it differs at two
                                    ' decimals. For example, 12.001 and 12.004 both read "12.00",
                                    ' so no flash starts.
                                    If m_Flash AndAlso Format(tmpBookPrice, "#,##0.00") <> Format(curSymbol.Last, "#,##0.00") Then
                                        ' A timer is created per change and fires
                                        ' clsFlashActive.FlashActive every 1000 ms for column 6 of
                                        ' this row, drawing with gDC. Only local variables here
                                        ' refer to the timer.
                                        Dim curTimer As New System.Timers.Timer
                                        Dim curFlash As New clsFlashActive(Me, curSymbol, curSymbol.Row, 6, gDC)
                                        curTimer.Enabled = True
                                        curTimer.Interval = 1000
                                        AddHandler curTimer.Elapsed, AddressOf curFlash.FlashActive
                                    End If
                                End If
                            End With
                        End If
                    Next
                ' FRIDX carries no ceiling, floor or IPO. A zero Prev zeroes Chg and PChg;
                ' otherwise the feed's values are kept.
                Case "FRIDX"
                    tmpSymbol = oMsg.GetValue(Message.FOREIGN_FRIDX.SYM)
                    For Each tmpListSymbol As clsListOfSymbols In oPages.ListOfSymbols
                        If tmpListSymbol.dictSymbols.ContainsKey(tmpSymbol) Then
                            Dim curSymbol As clsSymbol = tmpListSymbol.dictSymbols.Item(tmpSymbol)
                            With curSymbol
                                .Symbol = tmpSymbol
                                tmpBookPrice = .Last

                                .Prev = ChkVal(oMsg.GetValue(Message.FOREIGN_FRIDX.PREV))
                                .Open = ChkVal(oMsg.GetValue(Message.FOREIGN_FRIDX.OPEN))
                                .High = ChkVal(oMsg.GetValue(Message.FOREIGN_FRIDX.HIGH))
                                .Low = ChkVal(oMsg.GetValue(Message.FOREIGN_FRIDX.LOW))
                                .Last = ChkVal(oMsg.GetValue(Message.FOREIGN_FRIDX.LAST))
                                .Chg = ChkVal(oMsg.GetValue(Message.FOREIGN_FRIDX.CHG))
                                .PChg = ChkVal(oMsg.GetValue(Message.FOREIGN_FRIDX.PCHG))
                                .Time = oMsg.GetValue(Message.FOREIGN_FRIDX.TIME)

                                'Calculate Chg, %Chg
                                If (.Prev = 0) Then
                                    .Chg = 0
                                    .PChg = 0
                                End If

                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(tmpListSymbol) Then
                                    curSymbol.RefreshTextMatrix(Me)
                                    If m_Flash AndAlso Format(tmpBookPrice, "#,##0.00") <> Format(curSymbol.Last, "#,##0.00") Then
                                        Dim curTimer As New System.Timers.Timer
                                        Dim curFlash As New clsFlashActive(Me, curSymbol, curSymbol.Row, 6, gDC)
                                        curTimer.Enabled = True
                                        curTimer.Interval = 1000
                                        AddHandler curTimer.Elapsed, AddressOf curFlash.FlashActive
                                    End If
                                End If
                            End With
                        End If
                    Next

                ' Same handling as FRIDX, read through the FOREX field indexes.
                Case "FOREX"
                    tmpSymbol = oMsg.GetValue(Message.FOREIGN_FOREX.SYM)
                    For Each tmpListSymbol As clsListOfSymbols In oPages.ListOfSymbols
                        If tmpListSymbol.dictSymbols.ContainsKey(tmpSymbol) Then
                            Dim curSymbol As clsSymbol = tmpListSymbol.dictSymbols.Item(tmpSymbol)
                            With curSymbol
                                .Symbol = tmpSymbol
                                tmpBookPrice = .Last

                                .Prev = ChkVal(oMsg.GetValue(Message.FOREIGN_FOREX.PREV))
                                .Open = ChkVal(oMsg.GetValue(Message.FOREIGN_FOREX.OPEN))
                                .High = ChkVal(oMsg.GetValue(Message.FOREIGN_FOREX.HIGH))
                                .Low = ChkVal(oMsg.GetValue(Message.FOREIGN_FOREX.LOW))
                                .Last = ChkVal(oMsg.GetValue(Message.FOREIGN_FOREX.LAST))
                                .Chg = ChkVal(oMsg.GetValue(Message.FOREIGN_FOREX.CHG))
                                .PChg = ChkVal(oMsg.GetValue(Message.FOREIGN_FOREX.PCHG))
                                .Time = oMsg.GetValue(Message.FOREIGN_FOREX.TIME)

                                'Calculate Chg, %Chg
                                If (.Prev = 0) Then
                                    .Chg = 0
                                    .PChg = 0
                                End If


                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(tmpListSymbol) Then
                                    curSymbol.RefreshTextMatrix(Me)
                                    If m_Flash AndAlso Format(tmpBookPrice, "#,##0.00") <> Format(curSymbol.Last, "#,##0.00") Then
                                        Dim curTimer As New System.Timers.Timer
                                        Dim curFlash As New clsFlashActive(Me, curSymbol, curSymbol.Row, 6, gDC)
                                        curTimer.Enabled = True
                                        curTimer.Interval = 1000
                                        AddHandler curTimer.Elapsed, AddressOf curFlash.FlashActive
                                    End If
                                End If
                            End With
                        End If
                    Next

                ' Same handling as FRIDX, read through the COMMOD field indexes.
                Case "COMMOD"
                    tmpSymbol = oMsg.GetValue(Message.FOREIGN_COMMOD.SYM)
                    For Each tmpListSymbol As clsListOfSymbols In oPages.ListOfSymbols
                        If tmpListSymbol.dictSymbols.ContainsKey(tmpSymbol) Then
                            Dim curSymbol As clsSymbol = tmpListSymbol.dictSymbols.Item(tmpSymbol)
                            With curSymbol
                                .Symbol = tmpSymbol
                                tmpBookPrice = .Last

                                .Prev = ChkVal(oMsg.GetValue(Message.FOREIGN_COMMOD.PREV))
                                .Open = ChkVal(oMsg.GetValue(Message.FOREIGN_COMMOD.OPEN))
                                .High = ChkVal(oMsg.GetValue(Message.FOREIGN_COMMOD.HIGH))
                                .Low = ChkVal(oMsg.GetValue(Message.FOREIGN_COMMOD.LOW))
                                .Last = ChkVal(oMsg.GetValue(Message.FOREIGN_COMMOD.LAST))
                                .Chg = ChkVal(oMsg.GetValue(Message.FOREIGN_COMMOD.CHG))
                                .PChg = ChkVal(oMsg.GetValue(Message.FOREIGN_COMMOD.PCHG))
                                .Time = oMsg.GetValue(Message.FOREIGN_COMMOD.TIME)

                                'Calculate Chg, %Chg
                                If (.Prev = 0) Then
                                    .Chg = 0
                                    .PChg = 0
                                End If

                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(tmpListSymbol) Then
                                    curSymbol.RefreshTextMatrix(Me)
                                    If m_Flash AndAlso Format(tmpBookPrice, "#,##0.00") <> Format(curSymbol.Last, "#,##0.00") Then
                                        Dim curTimer As New System.Timers.Timer
                                        Dim curFlash As New clsFlashActive(Me, curSymbol, curSymbol.Row, 6, gDC)
                                        curTimer.Enabled = True
                                        curTimer.Interval = 1000
                                        AddHandler curTimer.Elapsed, AddressOf curFlash.FlashActive
                                    End If
                                End If
                            End With
                        End If
                    Next

                ' IU updates only the slot keyed "SET". The number of ';' fields between the first
                ' and second comma decides whether high and low come from the message or are
                ' tracked here. A message without a comma throws and is reported.
                Case "IU"
                    tmpSymbol = "SET"
                    Dim strIU As String() = Split(Text, ",")
                    Dim strSubIU As String() = Split(strIU(1), ";")
                    For Each tmpListSymbol As clsListOfSymbols In oPages.ListOfSymbols
                        If tmpListSymbol.dictSymbols.ContainsKey(tmpSymbol) Then
                            Dim curSymbol As clsSymbol = tmpListSymbol.dictSymbols.Item(tmpSymbol)
                            With curSymbol
                                .Symbol = tmpSymbol
                                tmpBookPrice = .Last
                                .Last = ChkVal(oMsg.GetValue(Message.SET_IU.INDEX))
                                tmpVolume = ChkVal(oMsg.GetValue(Message.SET_IU.VOL))
                                'เลขที่ Open เป็น 0 และค่าของ Index ไม่ใช่ 0 
                                If tmpVolume <> 0 Then
                                    If .Open = 0 Then
                                        .Open = .Last
                                    End If
                                Else
                                    .Open = 0
                                End If

                                ' A short message, 17 fields or fewer, carries no high or low, so
                                ' they are tracked from Last. A low of 0 counts as unset: with
                                ' High 0 and Low 0, a Last of 1400 sets both to 1400, and a later
                                ' 1395 lowers Low only.
                                If strSubIU.Length <= 17 Then
                                    If tmpVolume <> 0 Then
                                        If .Last >= .High Then
                                            .High = .Last
                                        End If
                                        If .Last <= .Low OrElse .Low <= 0 Then
                                            .Low = .Last
                                        End If
                                    Else
                                        .Low = 0
                                        .High = 0
                                    End If
                                Else
                                    .Low = ChkVal(oMsg.GetValue(Message.SET_IU.NadirIN))
                                    .High = ChkVal(oMsg.GetValue(Message.SET_IU.ZenithIN))
                                End If
                                .Chg = ChkVal(oMsg.GetValue(Message.SET_IU.CHG))
                                ' Prev is derived rather than read: Last 1400 and Chg 5 give Prev
                                ' 1395.
                                .Prev = .Last - .Chg
                                .PChg = ChkVal(oMsg.GetValue(Message.SET_IU.PERCENT_CHG))
                                .Time = oMsg.GetValue(Message.SET_IU.MARKET_TIME)

                                'Calculate Chg, %Chg
                                If (.Prev = 0) Then
                                    ' Prev is 0 only when Last equals Chg, for example both 0, and
                                    ' then no change is shown.
                                    .Chg = 0
                                    .PChg = 0
                                End If


                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(tmpListSymbol) Then
                                    curSymbol.RefreshTextMatrix(Me)
                                    If m_Flash AndAlso Format(tmpBookPrice, "#,##0.00") <> Format(curSymbol.Last, "#,##0.00") Then
                                        Dim curTimer As New System.Timers.Timer
                                        Dim curFlash As New clsFlashActive(Me, curSymbol, curSymbol.Row, 6, gDC)
                                        curTimer.Enabled = True
                                        curTimer.Interval = 1000
                                        AddHandler curTimer.Elapsed, AddressOf curFlash.FlashActive
                                    End If
                                End If
                            End With
                        End If
                    Next


                ' Same handling as IU for the slot keyed "MAI", with 16 fields as the limit for
                ' tracking high and low locally.
                Case "MIU"
                    tmpSymbol = "MAI"
                    Dim strMIU As String() = Split(Text, ",")
                    Dim strSubMIU As String() = Split(strMIU(1), ";")
                    For Each tmpListSymbol As clsListOfSymbols In oPages.ListOfSymbols
                        If tmpListSymbol.dictSymbols.ContainsKey(tmpSymbol) Then
                            Dim curSymbol As clsSymbol = tmpListSymbol.dictSymbols.Item(tmpSymbol)
                            With curSymbol
                                .Symbol = tmpSymbol
                                tmpBookPrice = .Last
                                .Last = ChkVal(oMsg.GetValue(Message.SET_MIU.INDEX))
                                tmpVolume = ChkVal(oMsg.GetValue(Message.SET_MIU.VOL))
                                'เลขที่ Open เป็น 0 และค่าของ Index ไม่ใช่ 0 
                                If tmpVolume <> 0 Then
                                    If .Open = 0 Then
                                        .Open = .Last
                                    End If
                                Else
                                    .Open = 0
                                End If

                                If strSubMIU.Length <= 16 Then
                                    If tmpVolume <> 0 Then
                                        If .Last >= .High Then
                                            .High = .Last
                                        End If
                                        If .Last <= .Low OrElse .Low <= 0 Then
                                            .Low = .Last
                                        End If


                                    Else
                                        .Low = 0
                                        .High = 0
                                    End If
                                Else
                                    .High = ChkVal(oMsg.GetValue(Message.SET_MIU.ZenithIN))
                                    .Low = ChkVal(oMsg.GetValue(Message.SET_MIU.NadirIN))
                                End If
                                .Chg = ChkVal(oMsg.GetValue(Message.SET_MIU.CHG))
                                .Prev = .Last - .Chg
                                .PChg = ChkVal(oMsg.GetValue(Message.SET_MIU.PERCENT_CHG))
                                .Time = oMsg.GetValue(Message.SET_MIU.MARKET_TIME)

                                'Calculate Chg, %Chg
                                If (.Prev = 0) Then
                                    .Chg = 0
                                    .PChg = 0
                                End If

                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(tmpListSymbol) Then
                                    curSymbol.RefreshTextMatrix(Me)
                                    If m_Flash AndAlso Format(tmpBookPrice, "#,##0.00") <> Format(curSymbol.Last, "#,##0.00") Then
                                        Dim curTimer As New System.Timers.Timer
                                        Dim curFlash As New clsFlashActive(Me, curSymbol, curSymbol.Row, 6, gDC)
                                        curTimer.Enabled = True
                                        curTimer.Interval = 1000
                                        AddHandler curTimer.Elapsed, AddressOf curFlash.FlashActive
                                    End If
                                End If
                            End With
                        End If
                    Next

                ' The sector is mapped to a symbol only for type "A" and the listed numbers;
                ' sector 95 updates "SET50", for example. Any other type or number leaves
                ' tmpSymbol empty. The rest follows IU, with 18 fields as the limit for local high
                ' and low tracking.
                Case "IS"
                    Dim strIS_Type As String = oMsg.GetValue(Message.SET_IS.TYPE)
                    Dim strIS_Index As String = oMsg.GetValue(Message.SET_IS.SectorNo)
                    Dim strIU As String() = Split(Text, ",")
                    Dim strSubIS As String() = Split(strIU(1), ";")
                    If strIS_Type = "A" AndAlso strIS_Index = "95" Then
                        tmpSymbol = "SET50"
                    ElseIf strIS_Type = "A" AndAlso strIS_Index = "90" Then
                        tmpSymbol = "SET100"
                    ElseIf strIS_Type = "A" AndAlso strIS_Index = "88" Then
                        tmpSymbol = "SETHD"
                    ElseIf strIS_Type = "A" AndAlso strIS_Index = "87" Then
                        tmpSymbol = "SETCLMV"
                    ElseIf strIS_Type = "A" AndAlso strIS_Index = "86" Then
                        ' Sector 86 updates the configured name only while the rename flag is on.
                        If bIsSupportSETTHSIChangeName = True Then
                            tmpSymbol = strSETTHSIUseName
                        Else
                            tmpSymbol = "SETTHSI"
                        End If
                    ElseIf strIS_Type = "A" AndAlso strIS_Index = "89" Then
                        tmpSymbol = "SSET"
                    ElseIf strIS_Type = "A" AndAlso strIS_Index = "85" Then
                        tmpSymbol = "SETWB"
                        'Add Support 50 FF
                    ElseIf strIS_Type = "A" AndAlso strIS_Index = "81" Then
                        tmpSymbol = strSET50FFUseName
                    ElseIf strIS_Type = "A" AndAlso strIS_Index = "80" Then
                        tmpSymbol = strSET100FFUseName
                    End If

                    For Each tmpListSymbol As clsListOfSymbols In oPages.ListOfSymbols
                        If tmpListSymbol.dictSymbols.ContainsKey(tmpSymbol) Then
                            Dim curSymbol As clsSymbol = tmpListSymbol.dictSymbols.Item(tmpSymbol)
                            With curSymbol
                                .Symbol = tmpSymbol
                                tmpBookPrice = .Last
                                .Last = ChkVal(oMsg.GetValue(Message.SET_IS.LAST))
                                tmpVolume = ChkVal(oMsg.GetValue(Message.SET_IS.VOL))
                                'เลขที่ Open เป็น 0 และค่าของ Index ไม่ใช่ 0 
                                If tmpVolume <> 0 Then
                                    If .Open = 0 Then
                                        .Open = .Last
                                    End If
                                Else
                                    .Open = 0
                                End If

                                If strSubIS.Length <= 18 Then
                                    If tmpVolume <> 0 Then
                                        If .Last >= .High Then
                                            .High = .Last
                                        End If
                                        If .Last <= .Low OrElse .Low <= 0 Then
                                            .Low = .Last
                                        End If
                                    Else
                                        .Low = 0
                                        .High = 0
                                    End If
                                Else
                                    .Low = ChkVal(oMsg.GetValue(Message.SET_IS.NadirIN))
                                    .High = ChkVal(oMsg.GetValue(Message.SET_IS.ZenithIN))
                                End If
                                .Chg = ChkVal(oMsg.GetValue(Message.SET_IS.CHG))
                                .Prev = .Last - .Chg
                                .PChg = ChkVal(oMsg.GetValue(Message.SET_IS.PERCENT_CHG))
                                .Time = oMsg.GetValue(Message.SET_IS.MARKET_TIME)

                                'Calculate Chg, %Chg
                                If (.Prev = 0) Then
                                    .Chg = 0
                                    .PChg = 0
                                End If

                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(tmpListSymbol) Then
                                    curSymbol.RefreshTextMatrix(Me)
                                    If m_Flash AndAlso Format(tmpBookPrice, "#,##0.00") <> Format(curSymbol.Last, "#,##0.00") Then
                                        Dim curTimer As New System.Timers.Timer
                                        Dim curFlash As New clsFlashActive(Me, curSymbol, curSymbol.Row, 6, gDC)
                                        curTimer.Enabled = True
                                        curTimer.Interval = 1000
                                        AddHandler curTimer.Elapsed, AddressOf curFlash.FlashActive
                                    End If
                                End If
                            End With
                        End If
                    Next


                ' IV messages are ignored.
                Case "IV"
                    Exit Select


                ' SI falls into this empty case and is ignored too.
                Case "SI"

                ' SS updates the slot whose key _dictSymbolSecnum gives for the message symbol.
                ' Without a mapping, or with an empty one, the message is dropped.
                Case "SS"

                    Dim tmpSectionNumber() As String = Nothing

                    Dim tmpText As String = ""
                    Dim oriText As String = Text
                    tmpText = oMsg.GetValue(Message.SET_SS.SYM)
                    Dim strSectionNumber As String = ""
                    If _dictSymbolSecnum.ContainsKey(tmpText) Then
                        strSectionNumber = _dictSymbolSecnum.Item(tmpText)
                    End If
                    If strSectionNumber = "" Then
                        Exit Select
                    End If
                    For Each tmpListSymbol As clsListOfSymbols In oPages.ListOfSymbols
                        If tmpListSymbol.dictSymbols.ContainsKey(strSectionNumber) Then
                            tmpSectionNumber = Split(oriText, ",", -1, CompareMethod.Text)
                            ' The first three characters, the type and its comma, are dropped;
                            ' "SS,a;b;c" becomes "a;b;c" before splitting on ';'.
                            oriText = Text.Substring(3, Text.Length - 3)
                            tmpSectionNumber = Split(oriText, ";", -1, CompareMethod.Text)
                            Dim tmpSymbol2 As clsSymbol = tmpListSymbol.dictSymbols.Item(strSectionNumber)
                            ' Only a message whose field 27 reads "RESET", in any case, resets
                            ' ceiling and floor. It takes the time from field 22 when that parses
                            ' as a date, otherwise from the clock, then clears session values for
                            ' symbols listed in oListOfSymbolDRx.
                            If tmpSectionNumber.Length >= 28 AndAlso tmpSectionNumber(27).Trim <> "" AndAlso tmpSectionNumber(27).Trim.ToUpper = "RESET" Then
                                tmpSymbol2.Ceiling = ChkVal(oMsg.GetValue(Message.SET_SS.CEILING))
                                tmpSymbol2.Floor = ChkVal(oMsg.GetValue(Message.SET_SS.FLOOR))

                                If tmpSectionNumber(22).Trim <> "" AndAlso IsDate(tmpSectionNumber(22).Trim) Then
                                    tmpSymbol2.Time = CDate(tmpSectionNumber(22)).ToString("HH:mm:ss")
                                Else
                                    tmpSymbol2.Time = Now.ToString("HH:mm:ss")
                                End If

                                ClearDRxSessionStat(tmpSymbol2)
                            End If

                            ' The active page is redrawn even when no reset took place.
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(tmpListSymbol) Then

                                tmpSymbol2.RefreshTextMatrix(Me)
                            End If
                        End If
                    Next
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DataIn ", ex.Message)
        End Try
    End Sub

    Private Sub ComboBox_AutoComplete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.Click
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' Opening the list clears FlagMouseWheel, so a pick from the open list commits in
    ''' SelectedValueChanged.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.DropDown
        FlagMouseWheel = False
    End Sub


    ''' <summary>
    ''' Clears the given grid row again on each tick of a 50 ms WinForms timer, 10 times over about
    ''' half a second, with the row carried in Tag. intClearNumber is a single shared counter, so a
    ''' new call restarts the count for any timer still running.
    ''' </summary>
    Private Sub ConfirmClearAgian(ByVal intTempCurIdx As Integer)
        Try
            Dim tmTimer As New Timer
            AddHandler tmTimer.Tick, AddressOf tmConfirmClearAgian_Tick
            tmTimer.Tag = intTempCurIdx
            intClearNumber = 0
            tmTimer.Interval = 50
            tmTimer.Start()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ConfirmClearAgian ", ex.Message)

        End Try
    End Sub
    Private intClearNumber As Integer = 0
    ''' <summary>
    ''' ClearDataAtRow moves ActiveSymbol to the cleared slot and raises ItemChange, so ActiveSymbol
    ''' is saved and restored around it. The timer stops on the tenth tick.
    ''' </summary>
    Private Sub tmConfirmClearAgian_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intTempCurIdx As Integer = 0
        Try
            intClearNumber += 1
            intTempCurIdx = CType(CType(sender, Timer).Tag, Integer)
            If intClearNumber >= 10 Then
                CType(sender, Timer).Stop()
                sender = Nothing
            End If
            Dim tmpActiveSymbol As clsSymbol = oPages.ActiveSymbol
            ClearDataAtRow(intTempCurIdx)
            oPages.ActiveSymbol = tmpActiveSymbol

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub tmConfirmClearAgian_Tick ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Enter while the editor is visible and suggestions are on. Empty text clears the row at once
    ''' and then 10 more times. A symbol not in the suggestion source, or already on the page, only
    ''' steps ActiveSymbol back. Any other symbol is requested. Stepping back means the next
    ''' OnSpacebar reopens the same row.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        If Me.ComboBox_AutoComplete.Visible Then
            If e.KeyCode = Keys.Enter Then
                If m_AutoComplete = True Then
                    If FlagKeyDown = False Then
                        FlagKeyDown = False
                        Dim nSymbol As String = Me.ComboBox_AutoComplete.Text.ToUpper()
                        If nSymbol = "" Then
                            ClearDataAtRow(oPages.ActiveSymbol.Row)
                            ConfirmClearAgian(oPages.ActiveSymbol.Row)
                            Call CheckStepAgian()
                        ElseIf Not CheckInAutoComplete(nSymbol) Then
                            Call CheckStepAgian()
                        ElseIf CheckSymbolInPage(nSymbol) Then
                        Else
                            Call GetWebservice(nSymbol)
                        End If
                        Me.ComboBox_AutoComplete.Text = ""
                        Me.ComboBox_AutoComplete.Visible = False
                    End If

                End If
            End If

            ' Reset after every key, so a commit made by SelectedValueChanged blocks only the next
            ' key.
            FlagKeyDown = False
        End If
    End Sub

    ''' <summary>
    ''' Moves ActiveSymbol one slot back and wraps from slot 0 to slot Rows − 2. With 21 grid rows
    ''' (header and 20 slots), that is slot 19, the last one.
    ''' </summary>
    Private Sub CheckStepAgian()
        Dim intIndex As Integer = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
        If intIndex = 0 Then
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(Me.oGridList.Rows - 2)
        Else
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(intIndex - 1)
        End If
    End Sub

    ''' <summary>
    ''' Compares trimmed, upper-cased text against every slot of the active page. On a match it
    ''' steps ActiveSymbol back the same way CheckStepAgian does and returns True. An exception is
    ''' reported and the default False is returned.
    ''' </summary>
    Private Function CheckSymbolInPage(ByVal nSymbol As String) As Boolean
        Try
            Dim blnCheck As Boolean = False
            For Each tmpSymbol As clsSymbol In oPages.ActivePage.Symbols
                If tmpSymbol.Symbol.Trim.ToUpper = nSymbol.Trim.ToUpper Then
                    Dim intIndex As Integer = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
                    If intIndex = 0 Then
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(Me.oGridList.Rows - 2)
                    Else
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(intIndex - 1)
                    End If
                    blnCheck = True
                    Exit For
                End If
            Next
            Return blnCheck
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function CheckSymbolInPage ", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Appends Page pages of Row slots each, with slot rows numbered 2 to Row + 1, then makes the
    ''' first page in the list active. For example, Page 2 and Row 3 add two pages with rows 2, 3
    ''' and 4.
    ''' </summary>
    Public Sub InnitialPages(ByVal Page As Integer, ByVal Row As Integer)
        Try
            For t As Integer = 1 To Page
                Dim tmpList As New clsListOfSymbols
                For s As Integer = 2 To Row + 1
                    Dim tmpSymbol As New clsSymbol
                    tmpSymbol.Row = s
                    tmpList.Symbols.Add(tmpSymbol)
                Next
                oPages.ListOfSymbols.Add(tmpList)
            Next
            oPages.ActivePage = oPages.ListOfSymbols(0)

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InnitialPages", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Row is a grid row, so slot Row − 2 is emptied. Its old symbol leaves dictSymbols and its
    ''' Secnum is set to 0. ItemChange is raised in Finally even when the clear fails, with the
    ''' slot's current symbol and zero-based index.
    ''' </summary>
    Private Sub ClearDataAtRow(ByVal Row As Integer)
        Try

            strDragSymbol = ""
            Dim tmpSymbol As String = ""
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(Row - 2)
            tmpSymbol = oPages.ActiveSymbol.Symbol
            oPages.ActiveSymbol.Symbol = ""
            oPages.ActiveSymbol.Secnum = 0
            If tmpSymbol <> "" Then
                If oPages.ActivePage.dictSymbols.ContainsKey(tmpSymbol) Then
                    oPages.ActivePage.dictSymbols.Remove(tmpSymbol)
                End If
            End If
            For J As Integer = 1 To arrColName.Length - 1
                RefreshTextMatrix(Row, J, "")
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearGridList ", ex.Message)

        Finally
            RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 2)

        End Try
    End Sub

    ''' <summary>
    ''' Empty or non-numeric text becomes "0", and numeric text is returned unchanged. For example,
    ''' "12.5" stays "12.5" and "-" becomes "0".
    ''' </summary>
    Private Function ChkVal(ByVal Value As String) As String
        Try
            If Value = "" OrElse Not IsNumeric(Value) Then
                Value = 0
            Else
                Value = Value
            End If
            Return Value
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function ChkVal", ex.Message)
        End Try
        Return "0"
    End Function

    ''' <summary>
    ''' Turns the first field of each reply into the symbol text stored in the slot.
    ''' </summary>
    Dim oEncryptDecrypt As New EncryptCharacter
    ''' <summary>
    ''' Takes the active slot's old symbol out of dictSymbols, stores the new symbol and sends the
    ''' request; ws_ReturnValueCompleted adds the key back. Finally always clears FlagGetWs and
    ''' raises StartGetWs, and ws_ReturnValueCompleted sets the flag again.
    ''' </summary>
    Private Sub GetWebservice(ByVal Symbol As String)
        Try
            If FlagGetWs = True Then
                If oPages.ActiveSymbol.Symbol <> "" Then
                    If oPages.ActivePage.dictSymbols.ContainsKey(oPages.ActiveSymbol.Symbol) Then
                        oPages.ActivePage.dictSymbols.Remove(oPages.ActiveSymbol.Symbol)
                    End If
                End If
                oPages.ActiveSymbol.Symbol = Symbol
                ws.ReturnValueAsync(m_KeyAuth, "019", Symbol)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService ", ex.Message)
        Finally
            FlagGetWs = False
            RaiseEvent StartGetWs(Symbol, "SET")
        End Try
    End Sub

    ''' <summary>
    ''' Fills ActiveSymbol, the slot the editor or a drag targeted, from a ';' reply of encoded
    ''' symbol, prev, open, high, low, last, chg, pchg, time, ceiling and floor. If reading e.Result
    ''' throws, the reply counts as empty, and an empty reply blanks the slot's symbol.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim str As String
            Try
                str = e.Result
            Catch ex As Exception
                str = ""
            End Try
            If str <> "" Then
                Dim TmpSplitStr As String()
                Dim myFontColor As Color = Nothing
                TmpSplitStr = Split(str, ";")

                With oPages.ActiveSymbol
                    .Symbol = oEncryptDecrypt.Decode(TmpSplitStr(0))
                    .Prev = ChkVal(TmpSplitStr(1))
                    .Open = ChkVal(TmpSplitStr(2))
                    .High = ChkVal(TmpSplitStr(3))
                    .Low = ChkVal(TmpSplitStr(4))
                    .Last = ChkVal(TmpSplitStr(5))
                    .Chg = ChkVal(TmpSplitStr(6))
                    .PChg = ChkVal(TmpSplitStr(7))
                    .Time = TmpSplitStr(8)
                    .Ceiling = ChkVal(TmpSplitStr(9))
                    .Floor = ChkVal(TmpSplitStr(10))

                    ' IPO is looked up only when Prev is 0; otherwise the slot keeps the IPO it
                    ' already had.
                    If .Prev = 0 Then
                        .IPO = GetIPOPrice(.Symbol)
                    End If

                    'Calculate Chg, %Chg
                    If (.Prev = 0 And .IPO = 0) OrElse .Last = 0 Then
                        .Chg = 0
                        .PChg = 0
                        GoTo SkipCalculate
                    End If

                    If (.Prev = 0 And .IPO <> 0) Then
                        .Chg = .Last - .IPO
                        .PChg = (.Chg * 100) / .IPO
                    End If


SkipCalculate:


                    .RefreshTextMatrix(Me)
                    ' Add throws when the decoded symbol is already a key on this page. The
                    ' exception is reported, and Finally still restores the flags and raises the
                    ' events.
                    oPages.ActivePage.dictSymbols.Add(oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol)
                End With
            Else

                oPages.ActiveSymbol.Symbol = ""

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted ", ex.Message)

        Finally
            ' Runs on every path, so the editor and DataIn work again after each single-symbol
            ' reply, whether it succeeded or not.
            FlagGetWs = True
            FlagKeyDown = False
            RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 2)
            If oPages.ActiveSymbol IsNot Nothing Then
                RaiseEvent LoadComplete(oPages.ActiveSymbol.Symbol, "")
            Else
                RaiseEvent LoadComplete("", "")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Removes the page at pIndex without changing ActivePage. An index out of range is reported
    ''' through SendErrorMsg.
    ''' </summary>
    Public Sub RemovePage(ByVal pIndex As Integer)
        Try
            Me.ComboBox_AutoComplete.Visible = False
            oPages.ListOfSymbols.RemoveAt(pIndex)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("RemovePage ", ex.Message)
        End Try
    End Sub

    Public Sub VisibleComboBox()
        ComboBox_AutoComplete.Visible = False
    End Sub

    ''' <summary>
    ''' Walks grid rows 2 to oGridList.Rows with slot p = row − 2. Each filled slot is replaced by a
    ''' new empty clsSymbol on the same row, and ItemChange is raised with an empty symbol. With 21
    ''' rows, that covers slots 0 to 19. dictSymbols is emptied, and filled rows lose their text.
    ''' </summary>
    Public Sub ClearListOfSymbol()
        Dim intSymbolNumbersToGrid As Integer
        Dim tmpSymbol As clsSymbol
        Try
            Dim j, p As Integer
            p = 0
            intSymbolNumbersToGrid = oGridList.Rows

            For j = 2 To intSymbolNumbersToGrid
                If oPages.ActivePage.Symbols(p).Symbol <> "" Then
                    tmpSymbol = New clsSymbol
                    tmpSymbol.Row = j
                    oPages.ActivePage.Symbols(p) = tmpSymbol
                    RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), "", p)
                End If
                p = p + 1
                oPages.ActivePage.dictSymbols.Clear()
                If oGridList.TextMatrix(j, idx.Symbol) <> "" Then
                    Dim i As Integer
                    For i = 1 To arrColName.Length - 1
                        oGridList.TextMatrix(j, i) = ""
                    Next
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearListOfSymbol ", ex.Message)
        Finally
            Me.PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Appends a page with as many slots as the active page, numbered from row 2. It does not
    ''' become active.
    ''' </summary>
    Public Sub AddPage()
        Try
            Me.ComboBox_AutoComplete.Visible = False
            Dim tmpListSymbol As New clsListOfSymbols
            For t As Integer = 1 To oPages.ActivePage.Symbols.Count
                Dim tmpSymbol As New clsSymbol
                tmpSymbol.Row = t + 1
                tmpListSymbol.Symbols.Add(tmpSymbol)
            Next
            oPages.ListOfSymbols.Add(tmpListSymbol)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub AddPage", ex.Message)
        End Try
    End Sub


    Public Sub OnEsc()
        Me.ComboBox_AutoComplete.Visible = False
    End Sub

    ''' <summary>
    ''' A left double-click on a filled data row raises DoubleClickColumn with the row and column
    ''' under the pointer. The header row and empty rows raise nothing.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            Dim Row As Integer = 0
            Dim Col As Integer = 0
            Dim Symbol As String = ""
            If oGridList.OnMouseDown(e.X, e.Y) Then
                If e.Button = MouseButtons.Left Then
                    Row = oGridList.RowSel
                    Col = oGridList.ColSel
                    If Row <= 1 Then Exit Sub
                    Symbol = oGridList.TextMatrix(Row, idx.Symbol)
                    If Symbol <> "" Then
                        RaiseEvent DoubleClickColumn(Symbol, Row, Col)
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick", ex.Message)
        End Try
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            'Get the row and column we clicked in
            RaiseEvent Activated()
            ' While a request is outstanding, only Activated is raised; OpenWith and Drag wait
            ' until FlagGetWs returns.
            If FlagGetWs = False Then Return
            If oGridList Is Nothing Then Return
            Dim Row, Col As Integer
            Row = 0
            Col = 0
            If oGridList.OnMouseDown(e.X, e.Y) Then
                Row = oGridList.RowSel
                Col = oGridList.ColSel

                'Perform the OpenWith Event
                If e.Button = MouseButtons.Right Then
                    ' A right click raises OpenWith with the row's upper-cased symbol, or with an
                    ' empty string on the header or an empty row, so the host can still show its
                    ' menu.
                    If oGridList.TextMatrix(Row, idx.Symbol) <> "" AndAlso Row <> 1 Then
                        RaiseEvent OpenWith(oGridList.TextMatrix(Row, idx.Symbol).Trim.ToUpper)
                    Else
                        RaiseEvent OpenWith("")
                    End If
                End If


                'Perform the Drag n' Drop Event
                If Row = 1 Then Exit Sub
                If Col <> 1 Then Exit Sub
                If oGridList.TextMatrix(Row, Col) <> "" Then
                    If e.Button = MouseButtons.Left Then
                        'Start the Drag n' Drop
                        RaiseEvent Drag(oGridList.TextMatrix(Row, Col), oGridList.ForeColorMatrix(Row, Col))
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The grid works out the cell under the pointer and raises MouseOver and MouseLeave, which the
    ''' handlers below receive.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If oGridList IsNot Nothing Then
            oGridList.OnMouseOver(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Any mouse-up first hides and empties the editor. A left click on the Symbol column of a data
    ''' row, with no request outstanding, reopens it there. That slot becomes ActiveSymbol, and its
    ''' text is preselected so that typing replaces it.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Try
            Me.ComboBox_AutoComplete.Visible = False
            Try
                Me.ComboBox_AutoComplete.Text = ""
            Catch ex As Exception
            End Try
            If oGridList.OnMouseDown(e.X, e.Y) Then
                If e.Button = MouseButtons.Left Then
                    'Check we are in a Valid cell
                    If FlagGetWs = True Then
                        If oGridList.RowSel > oGridList.Rows Then Exit Sub
                        If oGridList.RowSel <= 1 Then Exit Sub
                        If oGridList.ColSel = 1 Then
                            'Bring up an Edit control in the specified Grid cell
                            oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridList.RowSel - 2)
                            ' The slot's Row is set again from the clicked grid row, so later
                            ' edits and clears use the row that was clicked.
                            oPages.ActiveSymbol.Row = CInt(oGridList.RowSel)
                            Me.ComboBox_AutoComplete.Text = oGridList.TextMatrix(oGridList.RowSel, oGridList.ColSel).ToUpper()
                            Me.ComboBox_AutoComplete.SelectionLength = Len(Me.ComboBox_AutoComplete.Text)
                            Me.ComboBox_AutoComplete.Left = oGridList.GetCellLeft(oGridList.RowSel, oGridList.ColSel)
                            Me.ComboBox_AutoComplete.Top = oGridList.GetCellTop(oGridList.RowSel, oGridList.ColSel)
                            Me.ComboBox_AutoComplete.Width = oGridList.ColumnWidth(1)
                            Me.ComboBox_AutoComplete.Height = oGridList.RowHeight
                            Me.ComboBox_AutoComplete.Visible = True
                            Me.ComboBox_AutoComplete.Focus()
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseUp ", ex.Message)

        Finally
            FlagKeyDown = False
        End Try
    End Sub

    ''' <summary>
    ''' A full repaint draws every column and row with the paint Graphics; cell-level updates
    ''' between paints go through gDC instead.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        If oGridList IsNot Nothing Then
            oGridList.DrawColumns(e.Graphics)
            oGridList.DrawRows(e.Graphics)
        End If
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        If Loaded = True Then
            Me.ComboBox_AutoComplete.Visible = False
            ' The old Graphics is dropped, so a new one for the resized box is created, here by
            ' the GetDC inside ResizePictureBox.
            gDC = Nothing
            Call ResizePictureBox()
            Call GetDC()
            Me.PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' A Graphics for the picture box handle is created on first use and after a resize or a new
    ''' handle, and shared with the grid for cell-level drawing.
    ''' </summary>
    Private Sub GetDC()
        If gDC Is Nothing Then
            gDC = Graphics.FromHwnd(Me.PictureBox1.Handle)
        End If
        oGridList.gDC = gDC
    End Sub

    Private Sub PictureBox1_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.HandleCreated
        If gDC IsNot Nothing Then gDC = Graphics.FromHwnd(Me.PictureBox1.Handle)
    End Sub

    ''' <summary>
    ''' Enter while suggestions are off. The outcomes match the KeyDown path: empty text clears the
    ''' row, an unknown or already-present symbol only steps back, and anything else is requested.
    ''' Asc 13 is the carriage return that Enter produces.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        If Me.ComboBox_AutoComplete.Visible = True Then

            If Asc(e.KeyChar) = 13 Then 'ไม่ใช้ AutoComplete
                If m_AutoComplete = False Then
                    FlagKeyDown = False
                    Dim Symbol As String = Me.ComboBox_AutoComplete.Text.ToUpper()
                    If Symbol = "" Then
                        ClearDataAtRow(oPages.ActiveSymbol.Row)
                        ConfirmClearAgian(oPages.ActiveSymbol.Row)
                        Call CheckStepAgian()
                    ElseIf Not CheckInAutoComplete(Symbol) Then
                        Call CheckStepAgian()
                    ElseIf CheckSymbolInPage(Symbol) Then
                    Else
                        Call GetWebservice(Symbol)
                    End If
                    Me.ComboBox_AutoComplete.Text = ""
                    Me.ComboBox_AutoComplete.Visible = False
                End If
            End If
            FlagKeyDown = False
        End If
    End Sub

    ''' <summary>
    ''' When called off the UI thread, it runs itself again through Invoke. Only symbols listed in
    ''' oListOfSymbolDRx are reset, and Prev takes the current Last. For example, Last 25.50 gives
    ''' Prev 25.50 with Chg and PChg 0. Errors go to DetectErrorMsg with the type and method name,
    ''' not to SendErrorMsg.
    ''' </summary>
    Private Sub ClearDRxSessionStat(ByVal oSymbol As clsSymbol)
        Try
            If Me.InvokeRequired Then
                Dim oDelegate As New ClearDRxSessionStatHandler(AddressOf ClearDRxSessionStat)
                Dim tmpParameters() As Object = New Object() {oSymbol}
                Me.Invoke(oDelegate, tmpParameters)
            Else
                With oSymbol
                    If .Symbol <> "" Then
                        If oListOfSymbolDRx.Contains(.Symbol) Then
                            .High = 0
                            .Low = 0
                            .Open = 0
                            .Prev = .Last
                            .Chg = 0
                            .PChg = 0
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel
        ' The wheel over a closed list only steps the selection, which SelectedValueChanged must
        ' not commit; over an open list, a change is allowed to commit.
        If ComboBox_AutoComplete.DroppedDown AndAlso ComboBox_AutoComplete.Visible = True Then
            FlagMouseWheel = False
        Else
            FlagMouseWheel = True
        End If
    End Sub

    ''' <summary>
    ''' Commits a value picked from the list while suggestions are on, the wheel did not cause the
    ''' change, and the text differs from the cell. It uses the same checks as Enter, except that
    ''' empty text only steps back. FlagKeyDown is set so that a following Enter does not commit
    ''' again.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        Dim nSymbol As String

        If Me.ComboBox_AutoComplete.Visible = True Then
            If oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1) <> Me.ComboBox_AutoComplete.Text Then
                If m_AutoComplete = True Then
                    If FlagMouseWheel = False Then
                        If Me.ComboBox_AutoComplete.Visible = True Then
                            FlagKeyDown = True
                            nSymbol = Me.ComboBox_AutoComplete.Text.ToUpper()
                            If Not CheckInAutoComplete(nSymbol) Then
                                Call CheckStepAgian()
                            ElseIf CheckSymbolInPage(nSymbol) Then
                            Else
                                Call GetWebservice(nSymbol)
                            End If
                            Me.ComboBox_AutoComplete.Text = ""
                            Me.ComboBox_AutoComplete.Visible = False
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Each new instance overwrites mdlMain.frmMainAppRef, so it refers to the most recently
        ' created control.
        mdlMain.frmMainAppRef = Me
        oGridList = New clsGridList.clsGridList()
    End Sub

    ''' <summary>
    ''' Returns 0 for a symbol without an entry in dictIPO.
    ''' </summary>
    Private Function GetIPOPrice(ByVal strSymbol As String) As Double

        Dim dblIPOValue As Double
        If dictIPO.ContainsKey(strSymbol) Then
            dblIPOValue = dictIPO.Item(strSymbol)
        End If
        Return dblIPOValue

    End Function

    Dim oMsg As New Message
    ''' <summary>
    ''' Skips a reply that contains "error" or "exception" in any case. Otherwise, each '|' segment
    ''' i is written into slot i of the active page, and an empty segment leaves its slot untouched.
    ''' For example, "s1;...||s3;..." fills slots 0 and 2. Rows are filled through
    ''' AddDataToGridList.
    ''' </summary>
    Private Sub load_ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As wsRef.ReturnValueCompletedEventArgs) Handles load_ws.ReturnValueCompleted
        Try
            Dim str As String
            Try
                str = e.Result
            Catch ex As Exception
                str = ""
            End Try

            If str <> "" Then
                If InStr(str.ToUpper, "ERROR") <= 0 AndAlso InStr(str.ToLower, "exception") <= 0 Then
                    Dim TmpSplitStrArray As String()
                    Dim TmpSplitStr As String()
                    Dim mySymbol As String
                    TmpSplitStrArray = Split(str, "|")
                    Dim i As Integer
                    For i = 0 To TmpSplitStrArray.Length - 1
                        If TmpSplitStrArray(i) <> "" Then
                            TmpSplitStr = Split(TmpSplitStrArray(i), ";")
                            mySymbol = TmpSplitStr(0)
                            If mySymbol <> "" Then


                                ' ActiveSymbol is left on the last slot that received data.
                                oPages.ActiveSymbol = oPages.ActivePage.Symbols(i)
                                With oPages.ActiveSymbol
                                    .Symbol = oEncryptDecrypt.Decode(TmpSplitStr(0))
                                    .Prev = ChkVal(TmpSplitStr(1))
                                    .Open = ChkVal(TmpSplitStr(2))
                                    .High = ChkVal(TmpSplitStr(3))
                                    .Low = ChkVal(TmpSplitStr(4))
                                    .Last = ChkVal(TmpSplitStr(5))
                                    .Chg = ChkVal(TmpSplitStr(6))
                                    .PChg = ChkVal(TmpSplitStr(7))
                                    .Time = TmpSplitStr(8)
                                    .Ceiling = ChkVal(TmpSplitStr(9))
                                    .Floor = ChkVal(TmpSplitStr(10))
                                    If .Prev = 0 Then
                                        .IPO = GetIPOPrice(.Symbol)
                                    End If

                                    'Calculate Chg, %Chg
                                    If (.Prev = 0 And .IPO = 0) OrElse .Last = 0 Then
                                        .Chg = 0
                                        .PChg = 0
                                        GoTo SkipCalculate
                                    End If

                                    If (.Prev = 0 And .IPO <> 0) Then
                                        .Chg = .Last - .IPO
                                        .PChg = (.Chg * 100) / .IPO
                                    End If


SkipCalculate:


                                    .AddDataToGridList(Me)
                                End With
                            End If
                        End If
                    Next


                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub load_ws_ReturnValueCompleted ", ex.Message)
        Finally
            ' Runs on every path, so FlagGetWs returns, LoadComplete fires and the whole box
            ' repaints even after a failed or rejected reply.
            FlagGetWs = True
            RaiseEvent LoadComplete("", "")
            Me.PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Raises MouseLeaveColumn(False) every time. When ToolTip1 is active, leaving a filled Last
    ''' cell, or a Chg cell while Link is on, resets the cursor. Finally deactivates ToolTip1, which
    ''' lets the next MouseOver set the cursor again.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Dim TooltipActive As Boolean
        Try
            RaiseEvent MouseLeaveColumn(False)
            If Not ToolTip1.Active Then Return
            If Row <> 1 AndAlso Col = 6 AndAlso oGridList.TextMatrix(Row, Col) <> "" Then
                Me.PictureBox1.Cursor = Cursors.Default
            ElseIf Row <> 1 AndAlso Col = 7 AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso m_Link = True Then
                Me.PictureBox1.Cursor = Cursors.Default
            End If


            If TooltipActive Then
                Call GetDC()

                'We show the tooltip showing what is underneath the mouse cursor
                Me.ToolTip1.Active = False
                Me.ToolTip1.SetToolTip(Me.PictureBox1, "")
                Me.PictureBox1.Cursor = Cursors.Default
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave ", ex.Message)

        Finally
            Me.ToolTip1.Active = False

        End Try
    End Sub

    ''' <summary>
    ''' Used for a symbol queued through SymbolList: hovering a data row targets that row's slot and
    ''' sends the symbol through the same checks as Enter. Hovering the header cancels it.
    ''' strDragSymbol is then cleared, so each queued symbol is tried once.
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
                If strDragSymbol = "" Then
                Else
                    If Not CheckInAutoComplete(strDragSymbol) Then
                        Call CheckStepAgian()
                    ElseIf CheckSymbolInPage(strDragSymbol) Then
                    Else
                        If strDragSymbol <> "" Then
                            If oPages.ActivePage.dictSymbols.ContainsKey(strDragSymbol) Then
                                oPages.ActivePage.dictSymbols.Add(strDragSymbol, oPages.ActiveSymbol)
                            End If
                        End If

                        Call GetWebservice(strDragSymbol)
                    End If
                End If
            End If

            strDragSymbol = ""

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWsFromDragSymbol ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A queued drag symbol is handled first. Hovering header text raises MouseOverColumn. The hand
    ''' cursor shows over a filled Last cell, or a Chg cell while Link is on. Finally leaves
    ''' ToolTip1 active, so later calls return at the ToolTip1 check until MouseLeave deactivates
    ''' it.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Dim TooltipActive As Boolean
        Try
            Dim TooltipString As String
            If strDragSymbol <> "" Then
                GetWsFromDragSymbol(Row, Col)
            End If

            If Row = 1 AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col).Trim)
            End If

            If ToolTip1.Active Then Return

            TooltipString = ""
            If Row <> 1 AndAlso Col = 6 AndAlso oGridList.TextMatrix(Row, Col) <> "" Then
                Me.PictureBox1.Cursor = Cursors.Hand
            ElseIf Row <> 1 AndAlso Col = 7 AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso m_Link = True Then
                Me.PictureBox1.Cursor = Cursors.Hand
            End If
            If TooltipActive Then
                Call GetDC()

                If m_ToolTip Then
                    'We show the tooltip showing what is underneath the mouse cursor
                    Me.ToolTip1.SetToolTip(Me.PictureBox1, TooltipString)
                    Me.ToolTip1.Active = True
                End If

                Me.PictureBox1.Cursor = Cursors.Hand 'Shows that a cell contains a tooltip

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver ", ex.Message)

        Finally
            Me.ToolTip1.Active = True
        End Try
    End Sub


    ''' <summary>
    ''' Passes a fixed IV message to DataIn, which ignores that type.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Call DataIn("IV,A;1;8;16:04:50;2008-06-02;132.86;84.92;94.86;89.54;66.09;174.34;114.47;89.05;;")
    End Sub


    ''' <summary>
    ''' Passes a fixed SI message to DataIn, which also ignores that type.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Call DataIn("SI,56.47;285.73;5427.47;650.70;4998.20;87.14;0.00;701.65;19831.80;50.72;890.28;5117.29;934.34;322.19;15.01;5470.02;0.00;0.00;0.00;25.20;1856.74;277.27;0.00;268.31;122.17;542.39;530.53;118.58;313.01;0.00;0.00;109.78;16:11:50;2008-06-02;;")
    End Sub


    ''' <summary>
    ''' The editor is enabled only while visible, so a hidden editor cannot take focus or keys.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.VisibleChanged
        If ComboBox_AutoComplete.Visible = False Then
            ComboBox_AutoComplete.Enabled = False
        Else
            ComboBox_AutoComplete.Enabled = True
        End If
    End Sub

#End Region

End Class
