''' <summary>
''' A Windows Forms user control that shows a live trade ticker as a grid of nine-column rows, drawn
''' onto PictureBox1 by a clsGridList object. Raw text comes in through DataIn and goes to a
''' clsTickers instance, which the constructor builds with references to this control, the grid and
''' the picture box. Many of the filter properties read and write that instance directly.
''' LoadControl must run once before any layout work: it builds the table, applies font, colours,
''' minimum widths and saved column visibility, then sets bLoaded, which most setters check before
''' they touch the grid. Repaints go through RefreshPictureBox, which marshals to the UI thread,
''' either at once or after a 150 ms one-shot timer started by TimerStart. Mouse handlers turn
''' clicks in symbol cells into OpenWith and Drag events.
''' </summary>
Public Class wcTickers
    ''' <summary>
    ''' Raised on a right-click with the symbol of the clicked row, or with an empty string when the
    ''' click is on the header, on a blank symbol cell, or before LoadControl has run.
    ''' </summary>
    Public Event OpenWith(ByVal strSymbol As String)
    ''' <summary>
    ''' Raised on a left-click in a symbol column of a data row, with the cell text and that cell's
    ''' fore colour; blank cells and the text "Enter" do not raise it.
    ''' </summary>
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    ''' <summary>
    ''' Raised first on every mouse-down over the picture box, before any hit test, so it fires even
    ''' when the click misses every cell.
    ''' </summary>
    Public Event Activated()
    ''' <summary>
    ''' Raised only from SendErrorMsgToMainApp, carrying a method name and an error text.
    ''' </summary>
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Raised while the pointer is over a header-row cell, with the trimmed header text, or
    ''' "Symbol" when that header cell is blank.
    ''' </summary>
    Public Event MouseOverColumn(ByVal strColumn As String)
    ''' <summary>
    ''' Raised from the grid's MouseLeave handler, always with False.
    ''' </summary>
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    ''' <summary>
    ''' Raised from the Finally block of SetFilterSymbol, so it fires whether the user confirmed,
    ''' declined, or an error occurred.
    ''' </summary>
    Public Event ChangeFilterType()
    ''' <summary>
    ''' Has the same signature as DataIn, so a caller can wrap DataIn in it, for example to pass it
    ''' to Invoke.
    ''' </summary>
    Public Delegate Sub DataInHandle(ByVal Text As String)

    ''' <summary>
    ''' This property and the eleven that follow keep no local copy: each getter and setter goes
    ''' straight to the matching field on oClsTicker. Setting them triggers no redraw here, and they
    ''' depend on the constructor having created oClsTicker.
    ''' </summary>
    Public Property FilterSellVol As Boolean
        Get
            Return oClsTicker.bFilterSellVol
        End Get
        Set(ByVal value As Boolean)
            oClsTicker.bFilterSellVol = value
        End Set
    End Property

    Public Property FilterBuyVol As Boolean
        Get
            Return oClsTicker.bFilterBuyVol
        End Get
        Set(ByVal value As Boolean)
            oClsTicker.bFilterBuyVol = value
        End Set
    End Property

    Public Property FilterSellVal As Boolean
        Get
            Return oClsTicker.bFilterSellVal
        End Get
        Set(ByVal value As Boolean)
            oClsTicker.bFilterSellVal = value
        End Set
    End Property

    Public Property FilterBuyVal As Boolean
        Get
            Return oClsTicker.bFilterBuyVal
        End Get
        Set(ByVal value As Boolean)
            oClsTicker.bFilterBuyVal = value
        End Set
    End Property

    ''' <summary>
    ''' Condition and number filters are passed through to clsTickers as plain strings, with no
    ''' validation or conversion in this control.
    ''' </summary>
    Public Property FilterSellVolCondition As String
        Get
            Return oClsTicker.strFilterSellVolCondition
        End Get
        Set(ByVal value As String)
            oClsTicker.strFilterSellVolCondition = value
        End Set
    End Property

    Public Property FilterBuyVolCondition As String
        Get
            Return oClsTicker.strFilterBuyVolCondition
        End Get
        Set(ByVal value As String)
            oClsTicker.strFilterBuyVolCondition = value
        End Set
    End Property

    Public Property FilterBuyValCondition As String
        Get
            Return oClsTicker.strFilterBuyValCondition
        End Get
        Set(ByVal value As String)
            oClsTicker.strFilterBuyValCondition = value
        End Set
    End Property

    Public Property FilterSellValCondition As String
        Get
            Return oClsTicker.strFilterSellValCondition
        End Get
        Set(ByVal value As String)
            oClsTicker.strFilterSellValCondition = value
        End Set
    End Property

    Public Property FilterBuyVolNumber As String
        Get
            Return oClsTicker.strFilterBuyVolNumber
        End Get
        Set(ByVal value As String)
            oClsTicker.strFilterBuyVolNumber = value
        End Set
    End Property

    Public Property FilterSellVolNumber As String
        Get
            Return oClsTicker.strFilterSellVolNumber
        End Get
        Set(ByVal value As String)
            oClsTicker.strFilterSellVolNumber = value
        End Set
    End Property

    Public Property FilterBuyValNumber As String
        Get
            Return oClsTicker.strFilterBuyValNumber
        End Get
        Set(ByVal value As String)
            oClsTicker.strFilterBuyValNumber = value
        End Set
    End Property

    Public Property FilterSellValNumber As String
        Get
            Return oClsTicker.strFilterSellValNumber
        End Get
        Set(ByVal value As String)
            oClsTicker.strFilterSellValNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Set to True near the end of LoadControl and never cleared. Before that, setters only store
    ''' values. Afterwards they also update the grid. DrawTable and SetHeadTableFormat also use it
    ''' to decide whether header text is written.
    ''' </summary>
    Dim bLoaded As Boolean = False
    ''' <summary>
    ''' Device context built from the picture box handle by GetDC, which disposes the previous one.
    ''' It is shared with the grid and used by SetMinColumnWidth to measure text.
    ''' </summary>
    Dim gDC As Graphics = Nothing
    ''' <summary>
    ''' Header names indexed 0 to 8. Grid columns are 1-based, so grid column n usually takes
    ''' ColName(n - 1).
    ''' </summary>
    Dim ColName() As String = New String() {"*", "Symbol", "B/S", "Vol", "Val", "Last", "Chg", "%Chg", "Time"}
    ''' <summary>
    ''' Column widths as percentages of the picture box width. They add up to 100
    ''' (4+22+5+13+12+13+9+10+12), so on a 500 px box the Symbol column starts at 110 px.
    ''' </summary>
    Dim ColWidth() As Double = New Double() {4, 22, 5, 13, 12, 13, 9, 10, 12}
    ''' <summary>
    ''' Sample text for each column, filled by SetArrTextCol. Its measured width sets each column's
    ''' minimum.
    ''' </summary>
    Dim arrTextCol(8) As String
    ''' <summary>
    ''' Minimum pixel width per column, from SetMinColumnWidth. ReSizePictureBox never sets a column
    ''' narrower than this.
    ''' </summary>
    Dim ArrMinWidthColumn(8) As Double

    ''' <summary>
    ''' Created in the constructor and never replaced. Many properties of this control read or write
    ''' its fields directly.
    ''' </summary>
    Public oClsTicker As clsTickers = Nothing
    ''' <summary>
    ''' Cleared at the start of SetNewRows and set again only if the rebuild finishes without an
    ''' exception.
    ''' </summary>
    Public FlagDo As Boolean = True
    Public dictGoldFuture As Dictionary(Of String, String) = Nothing
    ''' <summary>
    ''' Declared WithEvents so oGridlist_MouseLeave and oGridlist_MouseOver receive its events. It
    ''' holds cell text, colours, alignment and column sizes, and draws them in the Paint handler.
    ''' </summary>
    Dim WithEvents oGridlist As clsGridList.clsGridList = Nothing
    ''' <summary>
    ''' Holds one clsCoItem per grid column, in grid order, so grid column n is oColumns.Column(n -
    ''' 1). The VisibleCol getter reads it back once the control is loaded.
    ''' </summary>
    Dim oColumns As clsColumns = Nothing
    ''' <summary>
    ''' Created lazily in InitialTimer, which attaches the Elapsed handler with AddHandler.
    ''' </summary>
    Dim WithEvents tmRefreshPictureBox As System.Timers.Timer = Nothing
    Dim m_BuyColor, m_SellColor As System.Drawing.Color
    ''' <summary>
    ''' Acts only on a real change. Once loaded, it asks oClsTicker to reapply the buy and sell
    ''' colours, then repaints so the new colour shows at once.
    ''' </summary>
    Public Property BuyColor() As Color
        Get
            Return m_BuyColor
        End Get
        Set(ByVal value As Color)
            If m_BuyColor <> value Then
                m_BuyColor = value
                If bLoaded Then
                    If Not oClsTicker Is Nothing Then
                        oClsTicker.SetBuySellColor()
                        RefreshPictureBox()
                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same flow as BuyColor: store on change, then after load reapply buy/sell colours through
    ''' oClsTicker and repaint.
    ''' </summary>
    Public Property SellColor() As Color
        Get
            Return m_SellColor
        End Get
        Set(ByVal value As Color)
            If m_SellColor <> value Then
                m_SellColor = value
                If bLoaded Then
                    oClsTicker.SetBuySellColor()
                    RefreshPictureBox()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hands the list reference itself to oClsTicker, so later changes to the caller's list are
    ''' seen there too.
    ''' </summary>
    Public Property WarrantSymbols() As List(Of String)
        Get
            Return oClsTicker.oListWarrants
        End Get
        Set(ByVal value As List(Of String))
            oClsTicker.oListWarrants = value
        End Set
    End Property

    Public Property ListOfTFEXInterest() As List(Of String)
        Get
            Return oClsTicker.oListOfTFEXInterest
        End Get
        Set(ByVal value As List(Of String))
            oClsTicker.oListOfTFEXInterest = value
        End Set
    End Property

    Private strSymbolList As String = ""
    ''' <summary>
    ''' Works as a one-shot command rather than stored state. After load, a new value goes to
    ''' SetFilterSymbol, and the field then goes back to "". For example, setting "ABC" twice in a
    ''' row runs SetFilterSymbol both times, because the second "ABC" is compared against "".
    ''' Setting "" does nothing, and before load the value is dropped.
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return strSymbolList
        End Get
        Set(ByVal value As String)
            If strSymbolList <> value Then
                strSymbolList = value
                If bLoaded Then
                    SetFilterSymbol(strSymbolList)
                End If
                strSymbolList = ""
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes the inner picture box so the host can work with the drawing surface directly.
    ''' </summary>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    Private bDisplayBuySellSet As Boolean
    Public Property DisplayBuySellSet() As Boolean
        Get
            Return bDisplayBuySellSet
        End Get
        Set(ByVal value As Boolean)
            bDisplayBuySellSet = value
        End Set
    End Property

    Private bDisplayBuySellTfex As Boolean
    Public Property DisplayBuySellTfex() As Boolean
        Get
            Return bDisplayBuySellTfex
        End Get
        Set(ByVal value As Boolean)
            bDisplayBuySellTfex = value
        End Set
    End Property

    Private bPermissionSET As Boolean
    Public Property PermissionSET() As Boolean
        Get
            Return bPermissionSET
        End Get
        Set(ByVal value As Boolean)
            bPermissionSET = value
        End Set
    End Property

    Private bPermissionTFEX As Boolean
    Public Property PermissionTFEX() As Boolean
        Get
            Return bPermissionTFEX
        End Get
        Set(ByVal value As Boolean)
            bPermissionTFEX = value
        End Set
    End Property

    Dim m_DisplayVolume As Boolean = False
    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal value As Boolean)
            If m_DisplayVolume <> value Then
                m_DisplayVolume = value
            End If
        End Set
    End Property

    Dim m_Sector As String = ""
    Public Property Sector() As String
        Get
            Return m_Sector
        End Get
        Set(ByVal value As String)
            If m_Sector <> value Then
                m_Sector = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Expected as semicolon-separated "True"/"False" flags, one per column, in the format
    ''' CheckVisibleCol reads. Before load the getter returns the stored string. After load it
    ''' returns what oColumns reports. The setter only stores the value, and it is applied to the
    ''' grid only during LoadControl.
    ''' </summary>
    Dim m_VisibleCol As String = ""
    Public Property VisibleCol() As String
        Get
            If bLoaded Then
                Return oColumns.GetColVisible
            ElseIf m_VisibleCol <> "" Then
                Return m_VisibleCol
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            If m_VisibleCol <> value Then
                m_VisibleCol = value
            End If
        End Set
    End Property

    Dim m_IndustrySymbol As String = ""
    ''' <summary>
    ''' After load, a change makes oClsTicker rebuild its industry/sector data through
    ''' SetIndustrySector. Before load, the value is only stored.
    ''' </summary>
    Public Property IndustrySymbol() As String
        Get
            Return m_IndustrySymbol
        End Get
        Set(ByVal value As String)
            If m_IndustrySymbol <> value Then
                m_IndustrySymbol = value
                If bLoaded Then
                    oClsTicker.SetIndustrySector()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored on oClsTicker. A change calls SetPortfolioSymbolList at once, even before
    ''' LoadControl, because there is no bLoaded check here.
    ''' </summary>
    Public Property PortfolioSymbol() As String
        Get
            Return oClsTicker.strPortfolioSymbol
        End Get
        Set(ByVal value As String)
            If oClsTicker.strPortfolioSymbol <> value Then
                oClsTicker.strPortfolioSymbol = value
                oClsTicker.SetPortfolioSymbolList()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as PortfolioSymbol: the string lives on oClsTicker, and any change calls
    ''' SetAllBoardSymbolList straight away.
    ''' </summary>
    Public Property BoardSymbolList() As String
        Get
            Return oClsTicker.strAllBoardSymbolList
        End Get
        Set(ByVal value As String)
            If oClsTicker.strAllBoardSymbolList <> value Then
                oClsTicker.strAllBoardSymbolList = value
                oClsTicker.SetAllBoardSymbolList()
            End If
        End Set
    End Property

    ''' <summary>
    ''' This and the other YesNo filter flags below are stored only. Setting one does not refresh
    ''' the grid or call into oClsTicker from here.
    ''' </summary>
    Dim m_FilterSETHD As YesNo = YesNo.No
    Public Property FilterSETHD() As YesNo
        Get
            Return m_FilterSETHD
        End Get
        Set(ByVal value As YesNo)
            If m_FilterSETHD <> value Then
                m_FilterSETHD = value
            End If
        End Set
    End Property

    Public Property DerivativeWarrantSymbols() As List(Of String)
        Get
            Return oClsTicker.oListDerivativeWarrants
        End Get
        Set(ByVal value As List(Of String))
            oClsTicker.oListDerivativeWarrants = value
        End Set
    End Property

    Dim m_FilterMai As YesNo = YesNo.No
    Public Property FilterMai As YesNo
        Get
            Return m_FilterMai
        End Get
        Set(ByVal value As YesNo)
            If m_FilterMai <> value Then
                m_FilterMai = value
            End If
        End Set
    End Property

    Dim m_FilterSet50 As YesNo = YesNo.No
    Public Property FilterSet50() As YesNo
        Get
            Return m_FilterSet50
        End Get
        Set(ByVal value As YesNo)
            If m_FilterSet50 <> value Then
                m_FilterSet50 = value
            End If
        End Set
    End Property

    Dim m_FilterSet100 As YesNo = YesNo.No
    Public Property FilterSet100() As YesNo
        Get
            Return m_FilterSet100
        End Get
        Set(ByVal value As YesNo)
            If m_FilterSet100 <> value Then
                m_FilterSet100 = value
            End If
        End Set
    End Property

    Dim m_FilterTfexFuture As YesNo = YesNo.No
    Public Property FilterTfexFuture() As YesNo
        Get
            Return m_FilterTfexFuture
        End Get
        Set(ByVal value As YesNo)
            If m_FilterTfexFuture <> value Then
                m_FilterTfexFuture = value
            End If
        End Set
    End Property

    Dim m_FilterTfexOption As YesNo = YesNo.No
    Public Property FilterTfexOption() As YesNo
        Get
            Return m_FilterTfexOption
        End Get
        Set(ByVal value As YesNo)
            If m_FilterTfexOption <> value Then
                m_FilterTfexOption = value
            End If
        End Set
    End Property

    Dim m_FilterIndustry As YesNo = YesNo.No
    Public Property FilterIndustry() As YesNo
        Get
            Return m_FilterIndustry
        End Get
        Set(ByVal Value As YesNo)
            If m_FilterIndustry <> Value Then
                m_FilterIndustry = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The price-state colours (no change, down, up, floor, ceiling) each call
    ''' oClsTicker.SetFontColor after load. No explicit repaint is requested here.
    ''' </summary>
    Dim m_NoChgColor As Color
    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Color)
            If value <> m_NoChgColor Then
                m_NoChgColor = value
                If bLoaded Then
                    oClsTicker.SetFontColor()
                End If
            End If
        End Set
    End Property
    Dim m_DownColor As Color
    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            If value <> m_DownColor Then
                m_DownColor = value
                If bLoaded Then
                    oClsTicker.SetFontColor()
                End If
            End If
        End Set
    End Property

    Private m_UpColor As Color
    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            If value <> m_UpColor Then
                m_UpColor = value
                If bLoaded Then
                    oClsTicker.SetFontColor()
                End If
            End If
        End Set
    End Property

    Dim m_KeyAuth As String = "<KEY_AUTH>"
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            If m_KeyAuth <> value Then
                m_KeyAuth = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Numeric format string with grouping and four decimals, so 1234.5 would display as
    ''' "1,234.5000"; no code in this control reads it.
    ''' </summary>
    Public strTfexInterestFormat As String = "#,##0.0000"
    Public CanTickData As Boolean = False
    Public ModeGroupData As Boolean = True
    Dim m_ModeDisplay As TickerStyle = TickerStyle.Ticker
    ''' <summary>
    ''' Only acts on change and after load. It resets to the background colour the nine cells of one
    ''' group in the row oClsTicker reports as ORowExpand, offset by OColExpand: with ORowExpand 4
    ''' and OColExpand 9 that is cells (4,10) to (4,18). It then collapses to one group and moves
    ''' the clsTickers row/column cursor back to row 2, column offset 0.
    ''' </summary>
    Public Property ModeDisplay() As TickerStyle
        Get
            Return m_ModeDisplay
        End Get
        Set(ByVal value As TickerStyle)
            If m_ModeDisplay <> value Then
                m_ModeDisplay = value
                If bLoaded Then
                    oGridlist.BackColorMatrix(oClsTicker.ORowExpand, 1 + oClsTicker.OColExpand) = m_BgColor
                    oGridlist.BackColorMatrix(oClsTicker.ORowExpand, 2 + oClsTicker.OColExpand) = m_BgColor
                    oGridlist.BackColorMatrix(oClsTicker.ORowExpand, 3 + oClsTicker.OColExpand) = m_BgColor
                    oGridlist.BackColorMatrix(oClsTicker.ORowExpand, 4 + oClsTicker.OColExpand) = m_BgColor
                    oGridlist.BackColorMatrix(oClsTicker.ORowExpand, 6 + oClsTicker.OColExpand) = m_BgColor
                    oGridlist.BackColorMatrix(oClsTicker.ORowExpand, 7 + oClsTicker.OColExpand) = m_BgColor
                    oGridlist.BackColorMatrix(oClsTicker.ORowExpand, 8 + oClsTicker.OColExpand) = m_BgColor
                    oGridlist.BackColorMatrix(oClsTicker.ORowExpand, 9 + oClsTicker.OColExpand) = m_BgColor
                    oGridlist.BackColorMatrix(oClsTicker.ORowExpand, 5 + oClsTicker.OColExpand) = m_BgColor
                    ColumnExpand = 1
                    oClsTicker.RowExpand = 2
                    oClsTicker.ColExpand = 0
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Number of nine-column groups shown side by side in TickerExpand mode, so the grid has 9 *
    ''' m_ColumnExpand columns, for example 27 for three groups. It is stored as Single but exposed
    ''' as Integer. Changing it does not rebuild the grid.
    ''' </summary>
    Dim m_ColumnExpand As Single = 0
    Public Property ColumnExpand() As Integer
        Get
            Return m_ColumnExpand
        End Get
        Set(ByVal value As Integer)
            If m_ColumnExpand <> value Then
                m_ColumnExpand = value
            End If
        End Set
    End Property

    Dim m_FilterSymbol As String = ""
    ''' <summary>
    ''' Semicolon-joined symbol list used for symbol filtering. A change calls
    ''' oClsTicker.SetAddFilterSymbol at once, with no bLoaded check, so oClsTicker must already
    ''' exist.
    ''' </summary>
    Public Property FilterSymbol() As String
        Get
            Return m_FilterSymbol
        End Get
        Set(ByVal value As String)
            If m_FilterSymbol <> value Then
                m_FilterSymbol = value
                oClsTicker.SetAddFilterSymbol()
            End If
        End Set
    End Property

    Dim m_FilterForeign As YesNo = YesNo.No
    Public Property FilterForeign() As YesNo
        Get
            Return m_FilterForeign
        End Get
        Set(ByVal value As YesNo)
            If m_FilterForeign <> value Then
                m_FilterForeign = value
            End If
        End Set
    End Property

    Dim m_FilterWarrant As YesNo = YesNo.No
    Public Property FilterWarrant() As YesNo
        Get
            Return m_FilterWarrant
        End Get
        Set(ByVal value As YesNo)
            If m_FilterWarrant <> value Then
                m_FilterWarrant = value
            End If
        End Set
    End Property

    Dim m_FilterSet As YesNo = YesNo.No
    Public Property FilterSet() As YesNo
        Get
            Return m_FilterSet
        End Get
        Set(ByVal value As YesNo)
            If m_FilterSet <> value Then
                m_FilterSet = value
            End If
        End Set
    End Property

    Dim m_FilterNoChg As YesNo = YesNo.No
    Public Property FilterNoChg() As YesNo
        Get
            Return m_FilterNoChg
        End Get
        Set(ByVal value As YesNo)
            If m_FilterNoChg <> value Then
                m_FilterNoChg = value
            End If
        End Set
    End Property

    Dim m_FilterDown As YesNo = YesNo.No
    Public Property FilterDown() As YesNo
        Get
            Return m_FilterDown
        End Get
        Set(ByVal value As YesNo)
            If m_FilterDown <> value Then
                m_FilterDown = value
            End If
        End Set
    End Property

    Dim m_FilterUp As YesNo = YesNo.No
    Public Property FilterUp() As YesNo
        Get
            Return m_FilterUp
        End Get
        Set(ByVal value As YesNo)
            If m_FilterUp <> value Then
                m_FilterUp = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting it stores the value only. ChangeFilterType is raised by SetFilterSymbol, not here.
    ''' </summary>
    Dim m_FilterType As FilType = FilType.All
    Public Property FilterType() As FilType
        Get
            Return m_FilterType
        End Get
        Set(ByVal value As FilType)
            If m_FilterType <> value Then
                m_FilterType = value
            End If
        End Set
    End Property

    Dim m_BuySellStyle As BSStyle = BSStyle.Character
    Public Property BuySellStyle() As BSStyle
        Get
            Return m_BuySellStyle
        End Get
        Set(ByVal value As BSStyle)
            If m_BuySellStyle <> value Then
                m_BuySellStyle = value
            End If
        End Set
    End Property

    Dim m_URL As String = ""
    ''' <summary>
    ''' Typed as Object but kept in a String field, so the assignment converts the value with Visual
    ''' Basic rules. A value that cannot convert throws InvalidCastException.
    ''' </summary>
    Public Property URL() As Object
        Get
            Return m_URL
        End Get
        Set(ByVal value As Object)
            m_URL = value
        End Set
    End Property

    Dim m_FloorColor As Color
    Public Property FloorColor() As Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As Color)
            If value <> m_FloorColor Then
                m_FloorColor = value
                If bLoaded Then
                    oClsTicker.SetFontColor()
                End If
            End If
        End Set
    End Property

    Dim m_TickerType As TickerStyle = TickerStyle.Ticker
    ''' <summary>
    ''' Chooses between the single-group and the expanded layout. DrawTable builds the columns from
    ''' the value at LoadControl time. A later change affects the methods that branch on it
    ''' (clearing, show/hide, header colours, mouse handling) but does not rebuild the columns.
    ''' </summary>
    Public Property TickerType() As TickerStyle
        Get
            Return m_TickerType
        End Get
        Set(ByVal value As TickerStyle)
            If m_TickerType <> value Then
                m_TickerType = value
            End If
        End Set
    End Property

    Dim m_CeilingColor As Color
    Public Property CeilingColor() As Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As Color)
            If m_CeilingColor <> value Then
                m_CeilingColor = value
                If bLoaded Then
                    oClsTicker.SetFontColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds one symbol to the symbol filter. With FilterSymbol "AAA" and strSymbol "BBB", the
    ''' candidate becomes "AAA;BBB". If the filter type is not already Symbol, the user must confirm
    ''' (the default button is No). On Yes, FilterSymbol is set before FilterType. If the type is
    ''' already Symbol, the list is applied directly.
    ''' </summary>
    Private Sub SetFilterSymbol(ByVal strSymbol As String)
        Dim strAllSymbols As String = FilterSymbol
        Try
            ' When CheckFilterSymbol returns True, nothing is appended. The candidate then equals
            ' the current FilterSymbol, so the later assignment is no change and
            ' SetAddFilterSymbol is not called.
            If Not CheckFilterSymbol(strSymbol) Then
                If strAllSymbols <> "" Then
                    strAllSymbols &= ";" & strSymbol
                Else
                    strAllSymbols = strSymbol
                End If
            End If
            ' When the type is not yet Symbol, both the list and the type change together or not
            ' at all.
            If FilterType <> FilType.Symbol Then
                If MessageBox.Show("Do you want to change filter from '" & FilterType.ToString & "' " & vbCrLf & _
                                "to '" & FilType.Symbol.ToString & "' and add '" & strSymbol & "' to filter symbols.", _
                                "Confirm", MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Question, _
                                MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                    FilterSymbol = strAllSymbols
                    FilterType = FilType.Symbol
                End If
            ElseIf strAllSymbols <> "" Then
                FilterSymbol = strAllSymbols
            End If
        Catch ex As Exception
            ' The report gives the declaring type and the method signature, taken by reflection,
            ' so one line can be used unchanged in every method.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        Finally
            ' Runs after a Yes, a No or an exception, so listeners re-read the filter type in
            ' every case.
            RaiseEvent ChangeFilterType()
        End Try
    End Sub

    ''' <summary>
    ''' Blanks text and resets the background of every data row from 2 to the last row. Header row 1
    ''' keeps its text and colours. Ticker mode clears nine columns; expanded mode clears 9 *
    ''' m_ColumnExpand.
    ''' </summary>
    Private Sub ClearGridList()
        Try
            If m_TickerType = TickerStyle.Ticker Then
                For Row As Single = 2 To oGridlist.Rows
                    For Col As Single = 1 To 9
                        oGridlist.TextMatrix(Row, Col) = ""
                        oGridlist.BackColorMatrix(Row, Col) = m_BgColor
                    Next
                Next
            Else
                For Row As Single = 2 To oGridlist.Rows
                    ' With two groups this clears columns 1 to 18.
                    For ColE As Single = 1 To (m_ColumnExpand * 9)
                        oGridlist.TextMatrix(Row, ColE) = ""
                        oGridlist.BackColorMatrix(Row, ColE) = m_BgColor
                    Next
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private bExcludeDW As Boolean = False
    Public Property ExcludeDW() As Boolean
        Get
            Return bExcludeDW
        End Get
        Set(ByVal value As Boolean)
            bExcludeDW = value
        End Set
    End Property

    Private m_FilterSETWB As YesNo = YesNo.No
    Public Property FilterSETWB() As YesNo
        Get
            Return m_FilterSETWB
        End Get
        Set(ByVal value As YesNo)
            m_FilterSETWB = value
        End Set
    End Property

    Private m_FilterDR As YesNo
    Public Property FilterDR() As YesNo
        Get
            Return m_FilterDR
        End Get
        Set(ByVal value As YesNo)
            m_FilterDR = value
        End Set
    End Property

    Private m_FilterDRx As YesNo
    Public Property FilterDRx() As YesNo
        Get
            Return m_FilterDRx
        End Get
        Set(ByVal value As YesNo)
            m_FilterDRx = value
        End Set
    End Property

    Private m_FilterETF As YesNo
    Public Property FilterETF() As YesNo
        Get
            Return m_FilterETF
        End Get
        Set(ByVal value As YesNo)
            m_FilterETF = value
        End Set
    End Property

    Private m_FilterLIETF As YesNo
    Public Property FilterLIETF() As YesNo
        Get
            Return m_FilterLIETF
        End Get
        Set(ByVal value As YesNo)
            m_FilterLIETF = value
        End Set
    End Property

    Public m_FilterSET50FF As YesNo = YesNo.No
    Public Property FilterSET50FF() As YesNo
        Get
            Return m_FilterSET50FF
        End Get
        Set(ByVal value As YesNo)
            If m_FilterSET50FF <> value Then
                m_FilterSET50FF = value
            End If
        End Set
    End Property

    Public m_FilterSET100FF As YesNo = YesNo.No
    Public Property FilterSET100FF() As YesNo
        Get
            Return m_FilterSET100FF
        End Get
        Set(ByVal value As YesNo)
            If m_FilterSET100FF <> value Then
                m_FilterSET100FF = value
            End If
        End Set
    End Property

    Private m_FilterSETTHSI As YesNo = YesNo.No
    Public Property FilterSETTHSI() As YesNo
        Get
            Return m_FilterSETTHSI
        End Get
        Set(ByVal value As YesNo)
            m_FilterSETTHSI = value
        End Set
    End Property

    Private m_FilterSETCLMV As YesNo = YesNo.No
    Public Property FilterSETCLMV() As YesNo
        Get
            Return m_FilterSETCLMV
        End Get
        Set(ByVal value As YesNo)
            m_FilterSETCLMV = value
        End Set
    End Property

    Private m_FiltersSET As YesNo = YesNo.No
    Public Property FiltersSET() As YesNo
        Get
            Return m_FiltersSET
        End Get
        Set(ByVal value As YesNo)
            m_FiltersSET = value
        End Set
    End Property

    Private m_DisplayBuySellStyle As YesNo = YesNo.Yes
    Public Property DisplayBuySellStyle() As YesNo
        Get
            Return m_DisplayBuySellStyle
        End Get
        Set(ByVal value As YesNo)
            m_DisplayBuySellStyle = value
        End Set
    End Property

    Private m_SupportBuySellColorSet As YesNo = YesNo.Yes
    Public Property SupportBuySellColorSet() As YesNo
        Get
            Return m_SupportBuySellColorSet
        End Get
        Set(ByVal value As YesNo)
            m_SupportBuySellColorSet = value
        End Set
    End Property

    Private m_SupportBuySellColorTfex As YesNo = YesNo.Yes
    Public Property SupportBuySellColorTfex() As YesNo
        Get
            Return m_SupportBuySellColorTfex
        End Get
        Set(ByVal value As YesNo)
            m_SupportBuySellColorTfex = value
        End Set
    End Property

    Public Function CheckFilterSymbol(ByVal Symbol As String) As Boolean
        If Not oClsTicker.CheckFilterSymbol(Symbol) Then Return False
        Return True
    End Function

    Dim m_FilterDerivativeWarrant As YesNo = YesNo.No
    Public Property FilterDerivativeWarrant() As YesNo
        Get
            Return m_FilterDerivativeWarrant
        End Get
        Set(ByVal value As YesNo)
            If m_FilterDerivativeWarrant <> value Then
                m_FilterDerivativeWarrant = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the data rows to match m_Rows. Clearing first resets cell colours. Rows are removed
    ''' from the bottom up to row 2, so the header row survives and row numbers do not shift under
    ''' the loop. m_Rows blank rows are then added, giving m_Rows + 1 rows in total, as DrawTable
    ''' does in Ticker mode. Last, alignment and header styling are reapplied.
    ''' </summary>
    Private Sub SetNewRows()
        Try
            FlagDo = False
            ' Moves clsTickers' row/column cursor back to the first data row of the first group
            ' before the rows it pointed at are removed.
            oClsTicker.RowExpand = 2
            oClsTicker.ColExpand = 0
            ClearGridList()
            For i As Single = oGridlist.Rows To 2 Step -1
                ' A fresh device context is handed to the grid around every row removal and
                ' addition.
                GetDC()
                oGridlist.RemoveItem(i)
                GetDC()
            Next
            For I As Single = 1 To m_Rows
                GetDC()
                oGridlist.AddItem("")
                GetDC()
            Next
            SetTextAlignMatrix()
            ' bLoaded is already True when this runs, so the header only gets its colours and bold
            ' again. Its text is kept from the surviving row 1.
            SetHeadTableFormat()
            FlagDo = True
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for incoming ticker text. All parsing and grid updates happen in
    ''' oClsTicker.AddData, on the caller's thread. Any exception is caught and reported, so the
    ''' feed loop calling this never sees it.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Try
            oClsTicker.AddData(Text)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Delegate Sub SetControlTextHandler(ByVal oitem As Object, ByVal strRet As String)
    ''' <summary>
    ''' Invoke is synchronous, so a background caller waits until the label has been updated on the
    ''' UI thread.
    ''' </summary>
    Public Sub SetControlText(ByVal oitem As Object, ByVal strRet As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlTextHandler(AddressOf SetControlTextProcess)
                Me.Invoke(d, New Object() {oitem, strRet})
            Else
                SetControlTextProcess(oitem, strRet)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A null text becomes "", and the text is trimmed. Only Label targets are changed; any other
    ''' object is ignored without error.
    ''' </summary>
    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If strRet Is Nothing Then
                strRet = ""
            End If
            strRet = strRet.Trim
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Text = strRet
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hides grid column Col (1-based), and also its oColumns entry at Col - 1. In expanded mode,
    ''' the same position is hidden in every group. For Col 4 with three groups, that is columns 4,
    ''' 13 and 22. Widths are then recomputed, a new device context is taken and the box is
    ''' repainted.
    ''' </summary>
    Public Sub VisibleColumn(ByVal Col As Single)
        Try
            ' Only column Col itself is tested, so in expanded mode the first group's state
            ' decides whether the other groups are touched.
            If oGridlist.ColumnVisible(Col) Then
                If m_TickerType = TickerStyle.Ticker Then
                    oGridlist.ColumnVisible(Col) = False
                    oColumns.Column(Col - 1).ColVisible = False
                Else
                    For colE As Byte = Col To (m_ColumnExpand * 9) Step 9
                        oGridlist.ColumnVisible(colE) = False
                        oColumns.Column(colE - 1).ColVisible = False
                    Next
                End If
                ReSizePictureBox()
                GetDC()
                RefreshPictureBox()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of VisibleColumn. It does nothing if column Col is already visible, otherwise it
    ''' shows the same position in every group, then resizes and repaints.
    ''' </summary>
    Public Sub ShowColumn(ByVal Col As Single)
        Try
            If Not oGridlist.ColumnVisible(Col) Then
                If m_TickerType = TickerStyle.Ticker Then
                    oGridlist.ColumnVisible(Col) = True
                    oColumns.Column(Col - 1).ColVisible = True
                Else
                    For colE As Byte = Col To (m_ColumnExpand * 9) Step 9
                        oGridlist.ColumnVisible(colE) = True
                        oColumns.Column(colE - 1).ColVisible = True
                    Next
                End If
                ReSizePictureBox()
                GetDC()
                RefreshPictureBox()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns the percentages into pixel widths. The percentage of the hidden columns among the
    ''' first nine is shared out, one point at a time and in turn, among visible columns 2 to 9.
    ''' Hidden columns drop to 0. For example, hiding Vol (13) gives 1 point to each of seven
    ''' columns, then 1 to each of the first six again, giving 4,24,7,0,14,15,11,12,13, still 100 in
    ''' total. Each width is then scaled to the box and raised to its measured minimum.
    ''' </summary>
    Private Sub ReSizePictureBox()
        Try
            Dim numberWidth As Double
            Dim ArrColumn() As Double
            Dim nColumnWidthHid As Double = 0
            Dim ArrColumnWidth(9) As Double
            For j As Integer = 0 To 8
                ArrColumnWidth(j) = ColWidth(j)
            Next
            For j As Single = 1 To 9
                If Not oGridlist.ColumnVisible(j) Then
                    nColumnWidthHid += ColWidth(j - 1)
                End If
            Next
            ' ArrColumn points at the same array as ArrColumnWidth, not a copy, so the changes
            ' below land in ArrColumnWidth. ColWidth itself is never changed.
            ArrColumn = Nothing
            ArrColumn = ArrColumnWidth
            numberWidth = 0
            numberWidth = nColumnWidthHid
            ' Runs nColumnWidthHid + 1 passes. Each pass gives at least one point while any of
            ' columns 2 to 9 is visible. If all of them are hidden, the points are never handed
            ' out and the loop simply ends.
            For j As Double = 0 To nColumnWidthHid
                For k As Double = 1 To 9
                    If numberWidth <> 0 Then
                        If Not oGridlist.ColumnVisible(k) Then
                            ArrColumn(k - 1) = 0
                        ElseIf k <> 1 Then
                            ' Column 1 is skipped on purpose here, so the mark column keeps its 4
                            ' percent and never grows.
                            ArrColumn(k - 1) += 1
                            numberWidth -= 1
                        End If
                    End If
                Next
            Next
            Dim WidthColumn As Double = 0
            ' With no hidden column the original percentages are used. Otherwise the shared-out
            ' ones are used. In both cases the result is clamped by ArrMinWidthColumn.
            If m_TickerType = TickerStyle.Ticker Then
                For j As Single = 1 To 9
                    If nColumnWidthHid = 0 Then
                        WidthColumn = ColWidth(j - 1) * PictureBox1.Width / 100
                        If WidthColumn < ArrMinWidthColumn(j - 1) Then WidthColumn = ArrMinWidthColumn(j - 1)
                        oGridlist.ColumnWidth(j) = WidthColumn
                    Else
                        WidthColumn = ArrColumn(j - 1) * PictureBox1.Width / 100
                        If WidthColumn < ArrMinWidthColumn(j - 1) Then WidthColumn = ArrMinWidthColumn(j - 1)
                        oGridlist.ColumnWidth(j) = WidthColumn
                    End If
                Next
            Else
                For j As Byte = 0 To (m_ColumnExpand * 9) - 1 Step 9
                    If nColumnWidthHid = 0 Then
                        For k As Byte = 0 To 8
                            ' Each group gets an equal share of the width. On a 900 px box with
                            ' three groups, Symbol is 22 * 900 / 100 / 3 = 66 px per group.
                            WidthColumn = ColWidth(k) * PictureBox1.Width / 100 / m_ColumnExpand
                            If WidthColumn < ArrMinWidthColumn(k) Then WidthColumn = ArrMinWidthColumn(k)
                            oGridlist.ColumnWidth(k + 1 + j) = WidthColumn
                        Next
                    Else
                        For k As Byte = 0 To 8
                            WidthColumn = ArrColumn(k) * PictureBox1.Width / 100 / m_ColumnExpand
                            If WidthColumn < ArrMinWidthColumn(k) Then WidthColumn = ArrMinWidthColumn(k)
                            oGridlist.ColumnWidth(k + 1 + j) = WidthColumn
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lets code outside this class report errors to the host through the SendErrorMsg event.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    Dim m_FontName As String = ""
    ''' <summary>
    ''' After load, text widths change with the font. So the order is: apply the font, measure the
    ''' minimum widths again, then resize, which depends on those minimums. A new device context and
    ''' a repaint follow.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If m_FontName <> value Then
                m_FontName = value
                If bLoaded Then
                    SetFontName()
                    SetMinColumnWidth()
                    ReSizePictureBox()
                    GetDC()
                    RefreshPictureBox()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same sequence as FontName: apply the size, measure the minimums again, resize, take a new
    ''' device context, then repaint.
    ''' </summary>
    Dim m_FontSize As Single = 0
    Public Property FontSize() As Single
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Single)
            If m_FontSize <> value Then
                m_FontSize = value
                If bLoaded Then
                    SetFontSize()
                    SetMinColumnWidth()
                    ReSizePictureBox()
                    GetDC()
                    RefreshPictureBox()
                End If
            End If
        End Set
    End Property

    Private Sub SetFontName()
        oGridlist.FontName = m_FontName
    End Sub

    Private Sub SetFontSize()
        oGridlist.FontSize = m_FontSize
    End Sub

    ''' <summary>
    ''' Turns on cell borders every time, then applies the grid colour as the border colour.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridlist.Border = True
            oGridlist.BorderColor = m_GridColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Measures each sample text in arrTextCol with the current font on gDC and stores the rounded
    ''' width as that column's minimum. It needs GetDC and SetArrTextCol to have run first, as
    ''' LoadControl arranges. A font size of 0 makes the Font constructor throw ArgumentException.
    ''' That is caught, and the old minimums stay.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Try
            Using oFont As New Font(m_FontName, m_FontSize)
                Dim StringSize As New SizeF
                For I As Byte = 1 To 9
                    StringSize = gDC.MeasureString(arrTextCol(I - 1), oFont)
                    ' Math.Round uses banker's rounding here, so a measured 12.5 becomes 12 and
                    ' 13.5 becomes 14.
                    ArrMinWidthColumn(I - 1) = Math.Round(StringSize.Width)
                    StringSize = Nothing
                Next
            End Using
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Dim m_Rows As Single = 0
    ''' <summary>
    ''' Number of data rows below the header. After load, a change rebuilds the rows through
    ''' SetNewRows and then repaints. Before load it only sets how many rows DrawTable will create.
    ''' </summary>
    Public Property Rows() As Single
        Get
            Return m_Rows
        End Get
        Set(ByVal value As Single)
            If m_Rows <> value Then
                m_Rows = value
                If bLoaded Then
                    SetNewRows()
                    RefreshPictureBox()
                End If
            End If
        End Set
    End Property

    Dim m_GridColor As Color
    ''' <summary>
    ''' After load, a change reapplies the border colour and repaints. The Paint handler also uses
    ''' this colour for the group separator lines.
    ''' </summary>
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            If m_GridColor <> value Then
                m_GridColor = value
                If bLoaded Then
                    SetGridColor()
                    RefreshPictureBox()
                End If
            End If
        End Set
    End Property

    Private m_FontHeaderColor As Color
    ''' <summary>
    ''' After load, the colour is applied cell by cell through oClsTicker.RefreshFontColor for the
    ''' header row only. No repaint is requested here.
    ''' </summary>
    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal value As Color)
            If m_FontHeaderColor <> value Then
                m_FontHeaderColor = value
                If bLoaded Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    Private m_HeaderBgColor As Color
    ''' <summary>
    ''' After load, the header background is applied through oClsTicker.RefreshBgColor for row 1.
    ''' Data rows are not touched.
    ''' </summary>
    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal value As Color)
            If m_HeaderBgColor <> value Then
                m_HeaderBgColor = value
                If bLoaded Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Dim m_BgColor As Color
    ''' <summary>
    ''' After load, SetBgColor repaints every data cell, the grid, the picture box and the control
    ''' itself, and then the box is redrawn.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            If m_BgColor <> value Then
                m_BgColor = value
                If bLoaded Then
                    SetBgColor()
                    RefreshPictureBox()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets the background of the grid, of each data cell in rows 2 onward, of the picture box and
    ''' of the control. Header row 1 keeps its own colour. The expanded branch covers all 9 *
    ''' m_ColumnExpand columns.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            oGridlist.BackColor = m_BgColor
            If TickerType <> TickerStyle.TickerExpand Then
                For Row As Byte = 2 To oGridlist.Rows
                    For Col As Byte = 1 To 9
                        oGridlist.BackColorMatrix(Row, Col) = m_BgColor
                    Next
                Next
            Else
                For Row As Byte = 2 To oGridlist.Rows
                    For Col As Single = 1 To 9 * m_ColumnExpand
                        oGridlist.BackColorMatrix(Row, Col) = m_BgColor
                    Next
                Next
            End If
            Me.PictureBox1.BackColor = m_BgColor
            Me.BackColor = m_BgColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Styles header row 1: bold, header fore colour and header background on every header cell.
    ''' Text is written only before load, so calls made after load (from SetNewRows) restyle without
    ''' changing the text.
    ''' </summary>
    Private Sub SetHeadTableFormat()
        Try
            Select Case m_TickerType
                Case TickerStyle.Ticker
                    ' Marks header cell (1,1) with merge value 1 in the grid.
                    oGridlist.MergeColumnMatrix(1, 1) = 1
                    For col As Byte = 1 To 9
                        ' Cell 1 takes ColName(1), the same text as cell 2. ColName(0) ("*") is
                        ' never written into the header in Ticker mode.
                        If col = 1 Then
                            If Not bLoaded Then oGridlist.TextMatrix(1, col) = ColName(col)
                            oGridlist.FontBoldMatrix(1, col) = True
                            oGridlist.ForeColorMatrix(1, col) = m_FontHeaderColor
                            oGridlist.BackColorMatrix(1, col) = m_HeaderBgColor
                        Else
                            If Not bLoaded Then oGridlist.TextMatrix(1, col) = ColName(col - 1)
                            oGridlist.FontBoldMatrix(1, col) = True
                            oGridlist.ForeColorMatrix(1, col) = m_FontHeaderColor
                            oGridlist.BackColorMatrix(1, col) = m_HeaderBgColor
                        End If
                    Next
                ' Each group starting at offset Col gets the same header names. Cell 2 of each
                ' group is left without text, and the mouse-over handler reports such blank header
                ' cells as "Symbol".
                Case TickerStyle.TickerExpand
                    For Col As Byte = 0 To (m_ColumnExpand * 9) - 1 Step 9
                        oGridlist.MergeColumnMatrix(1, 1 + Col) = 1
                        If Not bLoaded Then
                            oGridlist.TextMatrix(1, 1 + Col) = ColName(1)
                            oGridlist.TextMatrix(1, 3 + Col) = ColName(2)
                            oGridlist.TextMatrix(1, 4 + Col) = ColName(3)
                            oGridlist.TextMatrix(1, 5 + Col) = ColName(4)
                            oGridlist.TextMatrix(1, 6 + Col) = ColName(5)
                            oGridlist.TextMatrix(1, 7 + Col) = ColName(6)
                            oGridlist.TextMatrix(1, 8 + Col) = ColName(7)
                            oGridlist.TextMatrix(1, 9 + Col) = ColName(8)
                        End If
                        oGridlist.BackColorMatrix(1, 1 + Col) = m_HeaderBgColor
                        oGridlist.BackColorMatrix(1, 2 + Col) = m_HeaderBgColor
                        oGridlist.BackColorMatrix(1, 3 + Col) = m_HeaderBgColor
                        oGridlist.BackColorMatrix(1, 4 + Col) = m_HeaderBgColor
                        oGridlist.BackColorMatrix(1, 5 + Col) = m_HeaderBgColor
                        oGridlist.BackColorMatrix(1, 6 + Col) = m_HeaderBgColor
                        oGridlist.BackColorMatrix(1, 7 + Col) = m_HeaderBgColor
                        oGridlist.BackColorMatrix(1, 8 + Col) = m_HeaderBgColor
                        oGridlist.BackColorMatrix(1, 9 + Col) = m_HeaderBgColor
                        oGridlist.ForeColorMatrix(1, 1 + Col) = m_FontHeaderColor
                        oGridlist.ForeColorMatrix(1, 2 + Col) = m_FontHeaderColor
                        oGridlist.ForeColorMatrix(1, 3 + Col) = m_FontHeaderColor
                        oGridlist.ForeColorMatrix(1, 4 + Col) = m_FontHeaderColor
                        oGridlist.ForeColorMatrix(1, 5 + Col) = m_FontHeaderColor
                        oGridlist.ForeColorMatrix(1, 6 + Col) = m_FontHeaderColor
                        oGridlist.ForeColorMatrix(1, 7 + Col) = m_FontHeaderColor
                        oGridlist.ForeColorMatrix(1, 8 + Col) = m_FontHeaderColor
                        oGridlist.ForeColorMatrix(1, 9 + Col) = m_FontHeaderColor
                        oGridlist.FontBoldMatrix(1, 1 + Col) = True
                        oGridlist.FontBoldMatrix(1, 2 + Col) = True
                        oGridlist.FontBoldMatrix(1, 3 + Col) = True
                        oGridlist.FontBoldMatrix(1, 4 + Col) = True
                        oGridlist.FontBoldMatrix(1, 5 + Col) = True
                        oGridlist.FontBoldMatrix(1, 6 + Col) = True
                        oGridlist.FontBoldMatrix(1, 7 + Col) = True
                        oGridlist.FontBoldMatrix(1, 8 + Col) = True
                        oGridlist.FontBoldMatrix(1, 9 + Col) = True
                    Next
            End Select
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ticker mode covers columns 1 to 9 (ColName.Length is 9). The expanded loop runs from 0 to 9
    ''' * m_ColumnExpand inclusive, so it also passes column index 0 to RefreshBgColor.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Try
            Select Case m_TickerType
                Case TickerStyle.Ticker
                    For Col As Integer = 1 To ColName.Length
                        oClsTicker.RefreshBgColor(1, Col, m_HeaderBgColor)
                    Next
                Case TickerStyle.TickerExpand
                    For Col As Byte = 0 To (m_ColumnExpand * 9)
                        oClsTicker.RefreshBgColor(1, Col, m_HeaderBgColor)
                    Next
            End Select
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same ranges as SetHeaderBgColor, but through RefreshFontColor with the header font colour.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Try
            Select Case m_TickerType
                Case TickerStyle.Ticker
                    For Col As Integer = 1 To ColName.Length
                        oClsTicker.RefreshFontColor(1, Col, m_FontHeaderColor)
                    Next
                Case TickerStyle.TickerExpand
                    For Col As Byte = 0 To (m_ColumnExpand * 9)
                        oClsTicker.RefreshFontColor(1, Col, m_FontHeaderColor)
                    Next
            End Select
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the grid once during LoadControl. It creates the columns with starting widths from
    ''' the percentages, one oColumns entry per grid column, a header row and the data rows, with
    ''' alignment and thousands formatting on the Vol and Val columns. The grid's own column header
    ''' is hidden, and row 1 serves as the header instead.
    ''' </summary>
    Private Sub DrawTable()
        Try
            Select Case m_TickerType
                Case TickerStyle.Ticker
                    For Col As Byte = 1 To 9
                        Dim oColItem As New clsCoItem
                        oColItem.ColName = Col
                        oColItem.Text = ColName(Col - 1)
                        oColItem.ColVisible = True
                        oColumns.Column.Add(oColItem)
                        oGridlist.AddColumn(ColName(Col - 1), ColWidth(Col - 1) * PictureBox1.Width / 100)
                    Next
                    oGridlist.ColumnHeaderVisible = False
                    ' This first AddItem creates row 1, the header row. Data rows then run from 2
                    ' to m_Rows + 1.
                    oGridlist.AddItem("")
                    oGridlist.MergeColumnMatrix(1, 1) = 1
                    For I As Single = 2 To m_Rows + 1
                        oGridlist.AddItem("")
                        oGridlist.TextAlignMatrix(I, 1) = clsGridList.TextAlign.Align_Middle_Center
                        oGridlist.TextAlignMatrix(I, 2) = clsGridList.TextAlign.Align_Middle_Left
                        oGridlist.TextAlignMatrix(I, 3) = clsGridList.TextAlign.Align_Middle_Center
                        oGridlist.TextAlignMatrix(I, 4) = clsGridList.TextAlign.Align_Middle_Right
                        oGridlist.TextAlignMatrix(I, 5) = clsGridList.TextAlign.Align_Middle_Right
                        oGridlist.TextAlignMatrix(I, 6) = clsGridList.TextAlign.Align_Middle_Right
                        oGridlist.TextAlignMatrix(I, 7) = clsGridList.TextAlign.Align_Middle_Right
                        oGridlist.TextAlignMatrix(I, 8) = clsGridList.TextAlign.Align_Middle_Right
                        oGridlist.TextAlignMatrix(I, 9) = clsGridList.TextAlign.Align_Middle_Right

                        ' "#,##0" shows whole numbers with thousands separators, so a volume of
                        ' 1234567 shows as "1,234,567".
                        oGridlist.FormatStringMatrix(I, 4) = "#,##0"
                        oGridlist.FormatStringMatrix(I, 5) = "#,##0"
                    Next
                Case TickerStyle.TickerExpand
                    For colExpand As Byte = 1 To m_ColumnExpand
                        For Col As Byte = 0 To 8
                            ' Each of the 9 * m_ColumnExpand columns gets its share of the width.
                            ' With two groups, Symbol starts at 11 percent of the box.
                            oGridlist.AddColumn(ColName(Col), (ColWidth(Col) / m_ColumnExpand) * PictureBox1.Width / 100, Color.White, Color.Blue, clsGridList.TextAlign.Align_Middle_Center)
                        Next
                    Next
                    oGridlist.ColumnHeaderVisible = False
                    ' Adds m_Rows + 1 rows in total (0 to m_Rows): row 1 for the header and m_Rows
                    ' data rows.
                    For I As Single = 0 To m_Rows
                        oGridlist.AddItem("")
                    Next
                    For I As Byte = 0 To (m_ColumnExpand * 9) - 1 Step 9
                        oGridlist.MergeColumnMatrix(1, 1 + I) = 1
                        For J As Byte = 2 To oGridlist.Rows
                            oGridlist.TextAlignMatrix(J, 1 + I) = clsGridList.TextAlign.Align_Middle_Center
                            oGridlist.TextAlignMatrix(J, 2 + I) = clsGridList.TextAlign.Align_Middle_Left
                            oGridlist.TextAlignMatrix(J, 3 + I) = clsGridList.TextAlign.Align_Middle_Center
                            oGridlist.TextAlignMatrix(J, 4 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.TextAlignMatrix(J, 5 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.TextAlignMatrix(J, 6 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.TextAlignMatrix(J, 7 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.TextAlignMatrix(J, 8 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.TextAlignMatrix(J, 9 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.FormatStringMatrix(J, 4 + I) = "#,##0"
                            oGridlist.FormatStringMatrix(J, 5 + I) = "#,##0"
                        Next
                    Next
                    Dim K As Single = 0
                    For L As Single = 1 To (m_ColumnExpand * 9)
                        ' K cycles 0 to 8, so each group's entries reuse the nine names. Grid
                        ' column 10 gets ColName(0) again.
                        If K > 8 Then K = 0
                        Dim oColItem As New clsCoItem
                        oColItem.ColName = L
                        oColItem.ColVisible = True
                        oColItem.Text = ColName(K)
                        K += 1
                        oColumns.Column.Add(oColItem)
                    Next
            End Select
            ' On the first build this writes the header text and styles it. SetNewRows calls
            ' SetHeadTableFormat again later, but only for styling.
            If Not bLoaded Then SetHeadTableFormat()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reapplies alignment and thousands formatting to every data row. SetNewRows needs this
    ''' because rows added there start with no per-cell settings.
    ''' </summary>
    Private Sub SetTextAlignMatrix()
        Try
            Select Case m_TickerType
                Case TickerStyle.Ticker
                    For I As Single = 2 To oGridlist.Rows
                        oGridlist.TextAlignMatrix(I, 1) = clsGridList.TextAlign.Align_Middle_Center
                        oGridlist.TextAlignMatrix(I, 2) = clsGridList.TextAlign.Align_Middle_Left
                        oGridlist.TextAlignMatrix(I, 3) = clsGridList.TextAlign.Align_Middle_Center
                        oGridlist.TextAlignMatrix(I, 4) = clsGridList.TextAlign.Align_Middle_Right
                        oGridlist.TextAlignMatrix(I, 5) = clsGridList.TextAlign.Align_Middle_Right
                        oGridlist.TextAlignMatrix(I, 6) = clsGridList.TextAlign.Align_Middle_Right
                        oGridlist.TextAlignMatrix(I, 7) = clsGridList.TextAlign.Align_Middle_Right
                        oGridlist.TextAlignMatrix(I, 8) = clsGridList.TextAlign.Align_Middle_Right
                        oGridlist.TextAlignMatrix(I, 9) = clsGridList.TextAlign.Align_Middle_Right
                        oGridlist.FormatStringMatrix(I, 4) = "#,##0"
                        oGridlist.FormatStringMatrix(I, 5) = "#,##0"
                    Next
                Case TickerStyle.TickerExpand
                    For I As Byte = 0 To (m_ColumnExpand * 9) - 1 Step 9
                        For J As Byte = 2 To oGridlist.Rows
                            oGridlist.TextAlignMatrix(J, 1 + I) = clsGridList.TextAlign.Align_Middle_Center
                            oGridlist.TextAlignMatrix(J, 2 + I) = clsGridList.TextAlign.Align_Middle_Left
                            oGridlist.TextAlignMatrix(J, 3 + I) = clsGridList.TextAlign.Align_Middle_Center
                            oGridlist.TextAlignMatrix(J, 4 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.TextAlignMatrix(J, 5 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.TextAlignMatrix(J, 6 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.TextAlignMatrix(J, 7 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.TextAlignMatrix(J, 8 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.TextAlignMatrix(J, 9 + I) = clsGridList.TextAlign.Align_Middle_Right
                            oGridlist.FormatStringMatrix(J, 4 + I) = "#,##0"
                            oGridlist.FormatStringMatrix(J, 5 + I) = "#,##0"
                        Next
                    Next
            End Select
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new Graphics for the picture box handle and gives it to the grid before disposing
    ''' the old one, so the grid never holds a context that has already been disposed. Callers take
    ''' a new one after each layout change.
    ''' </summary>
    Private Sub GetDC()
        Try
            Dim oldDC As Graphics = gDC
            gDC = Graphics.FromHwnd(PictureBox1.Handle)
            oGridlist.gDC = gDC
            If oldDC IsNot Nothing Then oldDC.Dispose()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the saved VisibleCol flags, and does so only when the string contains ";". Short
    ''' lists are padded with ";False" until they have nine entries. For example, "True;True;False"
    ''' gains six entries, so columns 4 to 9 start hidden. Only the exact text "True" counts as
    ''' visible.
    ''' </summary>
    Private Sub CheckVisibleCol()
        Try
            If InStr(m_VisibleCol, ";") > 0 Then
                Dim arrVisible() As String = Nothing
                Do
                    arrVisible = Split(m_VisibleCol, ";")
                    ' More than 8 entries means at least one flag for each of the nine columns.
                    If arrVisible.Length > 8 Then Exit Do
                    m_VisibleCol &= ";False"
                Loop
                If m_TickerType = TickerStyle.Ticker Then
                    For Col As Single = 0 To 8
                        If arrVisible(Col) = "True" Then
                            oGridlist.ColumnVisible(Col + 1) = True
                            oColumns.Column(Col).ColVisible = True
                        Else
                            oGridlist.ColumnVisible(Col + 1) = False
                            oColumns.Column(Col).ColVisible = False
                        End If
                    Next
                ElseIf m_TickerType = TickerStyle.TickerExpand Then
                    ' In expanded mode, the same nine flags are reused for each group. When ColE
                    ' passes nGroup * 9 (for example at column 10), nIndex goes back to 0 and the
                    ' next group starts.
                    Dim nIndex As Byte = 0
                    Dim nGroup As Single = 1
                    For ColE As Byte = 1 To (m_ColumnExpand * 9)
                        If ColE > nGroup * 9 Then
                            nIndex = 0
                            nGroup += 1
                        End If
                        If arrVisible(nIndex) = "True" Then
                            oGridlist.ColumnVisible(ColE) = True
                            oColumns.Column(ColE - 1).ColVisible = True
                        Else
                            oGridlist.ColumnVisible(ColE) = False
                            oColumns.Column(ColE - 1).ColVisible = False
                        End If
                        nIndex += 1
                    Next
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' One-time setup. The steps depend on their order: the timer and oClsTicker's lists first, a
    ''' device context before any measuring, the sample texts before the minimum widths, and
    ''' DrawTable before anything that touches cells or oColumns entries. bLoaded is set before the
    ''' first resize and repaint. Any later call does nothing.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                InitialTimer()
                oClsTicker.SetArrayListValue()
                GetDC()
                SetArrTextCol()
                DrawTable()
                SetFontName()
                SetFontSize()
                SetBgColor()
                SetGridColor()
                SetMinColumnWidth()
                ' Must follow DrawTable, because it indexes the oColumns entries that DrawTable
                ' creates.
                CheckVisibleCol()
                bLoaded = True
                ReSizePictureBox()
                RefreshPictureBox()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sample content for each column: a mark, a symbol-length string, a side letter, grouped
    ''' numbers, prices and a time. Their measured widths become the minimum column widths.
    ''' </summary>
    Private Sub SetArrTextCol()
        Try
            arrTextCol(0) = "*"
            arrTextCol(1) = "S50Z09"
            arrTextCol(2) = "B"
            arrTextCol(3) = "0,000"
            arrTextCol(4) = "0,000"
            arrTextCol(5) = "00.00"
            arrTextCol(6) = "0.00"
            arrTextCol(7) = "0.00"
            arrTextCol(8) = "00:00"
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Public bIsSupportDRGroup As Boolean = False
    Public bIsSupportDRxGroup As Boolean = False
    ''' <summary>
    ''' Stores this instance in frmMainAppRef. The grid and oClsTicker are created after
    ''' InitializeComponent because clsTickers needs PictureBox1, which InitializeComponent creates.
    ''' Properties that forward to oClsTicker are usable from then on.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        frmMainAppRef = Me
        InitializeComponent()
        oGridlist = New clsGridList.clsGridList
        oColumns = New clsColumns
        oClsTicker = New clsTickers(Me, oGridlist, Me.PictureBox1)
    End Sub

    ''' <summary>
    ''' Returns the symbol column of the group that holds bytCol. A group g spans columns 9(g-1)+1
    ''' to 9g, and its symbol is the column after the first. So column 14 lies in group 2 (10 to 18)
    ''' and maps to 11. A column outside every group maps to 2.
    ''' </summary>
    Private Function GetIndex(ByVal bytCol As Byte) As Byte
        Dim ColStart As Byte = 2
        Dim ColE As Byte = 1
        Dim ColEnd As Byte = 9
        Try
            For colExpand As Integer = 1 To ColumnExpand
                ColE = colExpand * 9 - 9 + 1
                ColEnd = colExpand * 9
                If bytCol >= ColE AndAlso bytCol <= ColEnd Then
                    ColStart = ColE + 1
                    Return ColStart
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
        Return ColStart
    End Function

    ''' <summary>
    ''' Hit-tests the click through the grid, then reads the selected row and column. A right-click
    ''' raises OpenWith with the row's symbol. A left-click on a symbol cell raises Drag. Rows 1 and
    ''' below are treated as header clicks.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            RaiseEvent Activated()
            Dim bIsTrue As Boolean = False
            If oGridlist.OnMouseDown(e.X, e.Y) Then
                Dim xRow As Integer = oGridlist.RowSel
                Dim xCol As Integer = oGridlist.ColSel
                If e.Button = System.Windows.Forms.MouseButtons.Right Then
                    If Not bLoaded OrElse xRow <= 1 Then
                        RaiseEvent OpenWith("")
                    ElseIf m_TickerType = TickerStyle.Ticker Then
                        If oGridlist.TextMatrix(xRow, 2) <> "" Then
                            RaiseEvent OpenWith(oGridlist.TextMatrix(xRow, 2))
                        Else
                            RaiseEvent OpenWith("")
                        End If
                    Else
                        ' In expanded mode any cell of a group resolves to that group's symbol
                        ' cell, so right-clicking a price cell opens the symbol beside it.
                        If oGridlist.TextMatrix(xRow, GetIndex(xCol)) <> "" Then
                            RaiseEvent OpenWith(oGridlist.TextMatrix(xRow, GetIndex(xCol)))
                        Else
                            RaiseEvent OpenWith("")
                        End If
                    End If
                End If

                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    If Not bLoaded OrElse xRow <= 1 Then Exit Sub
                    If m_TickerType = TickerStyle.Ticker Then
                        If xCol <> 2 Then
                            Exit Sub
                        End If
                        bIsTrue = True
                    Else
                        ' Symbol columns sit at 2, 11, 20 and so on. A left-click elsewhere leaves
                        ' bIsTrue False and raises nothing.
                        For ColE As Byte = 0 To (m_ColumnExpand * 9) - 1 Step 9
                            If (ColE + 2) = xCol Then
                                bIsTrue = True
                                Exit For
                            End If
                        Next
                    End If
                    If bIsTrue AndAlso Not oGridlist Is Nothing Then
                        If oGridlist.TextMatrix(xRow, xCol) <> "" AndAlso _
                            oGridlist.TextMatrix(xRow, xCol) <> "Enter" Then
                            RaiseEvent Drag(oGridlist.TextMatrix(xRow, xCol), oGridlist.ForeColorMatrix(xRow, xCol))
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Forwards pointer moves to the grid, which raises the MouseOver and MouseLeave events handled
    ''' below.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Try
            If Not oGridlist Is Nothing Then
                oGridlist.OnMouseOver(e.X, e.Y)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds up the widths of the visible columns in the first group. The inner Try stops the sum if
    ''' a column lookup throws. The grid then draws, and in expanded mode a vertical line is drawn
    ''' after each group: 300 px per group with three groups gives lines at x 300, 600 and 900.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Try
            Dim PenColor As New Pen(m_GridColor)
            Dim nWidthColumn As Integer = 0
            For i As Single = 1 To 9
                Try
                    If oGridlist.ColumnVisible(i) Then
                        nWidthColumn += oGridlist.ColumnWidth(i)
                    End If
                Catch ex As Exception
                    Exit For
                End Try
            Next
            oGridlist.DrawColumns(e.Graphics)
            oGridlist.DrawRows(e.Graphics)
            If TickerType = TickerStyle.TickerExpand Then
                For I As Single = 1 To m_ColumnExpand
                    e.Graphics.DrawLine(PenColor, nWidthColumn * I, 0, nWidthColumn * I, PictureBox1.Height)
                Next
            End If
            PenColor.Dispose()
            PenColor = Nothing
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Ignored before load. Afterwards the widths are recomputed for the new size, the device
    ''' context is replaced because the surface changed, and the box is repainted.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            If bLoaded Then
                ReSizePictureBox()
                GetDC()
                RefreshPictureBox()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        Try
            If Not oGridlist Is Nothing Then
                RaiseEvent MouseLeaveColumn(False)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only header-row hovers are reported. Row 1 cells with no text (such as cell 2 of each
    ''' expanded group) are reported as "Symbol".
    ''' </summary>
    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver
        Try
            If Row = 1 Then
                If oGridlist.TextMatrix(Row, Col).Trim = "" Then
                    RaiseEvent MouseOverColumn("Symbol")
                Else
                    RaiseEvent MouseOverColumn(oGridlist.TextMatrix(Row, Col).Trim)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Used as a one-shot timer: it repaints once, then stops itself.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            PictureBox1.Refresh()
            Timer1.Stop()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the timer only once, with a 150 ms interval, and leaves it stopped. TimerStart arms
    ''' it, and its Elapsed handler runs on a thread-pool thread.
    ''' </summary>
    Private Sub InitialTimer()
        Try
            If tmRefreshPictureBox Is Nothing Then
                tmRefreshPictureBox = New Timers.Timer
                tmRefreshPictureBox.Interval = 150
                AddHandler tmRefreshPictureBox.Elapsed, AddressOf tmRefreshPictureBox_Elapsed
            End If
            tmRefreshPictureBox.Stop()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' tmRefreshPictureBox exists only after LoadControl. An earlier call hits the catch and is
    ''' reported.
    ''' </summary>
    Public Sub TimerStart()
        Try
            tmRefreshPictureBox.Start()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Delegate Sub RefreshPictureBoxHandler()
    ''' <summary>
    ''' Invoke is synchronous and calls this same method again on the UI thread, where Refresh
    ''' invalidates the box and paints it at once.
    ''' </summary>
    Public Sub RefreshPictureBox()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New RefreshPictureBoxHandler(AddressOf RefreshPictureBox))
            Else
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stops the timer first, so each TimerStart produces one repaint instead of one every 150 ms.
    ''' The repaint is then marshalled because this handler runs off the UI thread.
    ''' </summary>
    Private Sub tmRefreshPictureBox_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            DirectCast(sender, System.Timers.Timer).Stop()
            RefreshPictureBox()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

End Class
