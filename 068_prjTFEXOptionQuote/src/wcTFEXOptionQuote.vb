' A Windows Forms user control that shows an option quote board for one series: each grid row
' pairs a call and a put around a shared strike price across 15 columns. LoadControl builds the
' header and data grids and asks wsDesc for the class and market lookup tables. That reply's
' handler then calls GetWebService, whose reply AddData parses into a strike-keyed SortedList of
' SeriesPrice rows that ShowData and DrawRow draw. After that, DataIn applies broadcast messages
' to the matching row, updating the stored SeriesPrice fields before the cell text and colours.
' FlagGetWs keeps at most one quote request pending, m_Loaded keeps property setters from
' repainting grids that have no columns yet, and tmp_SortList is the row store that DataIn,
' SetFontColor and SetMoneyLineColor read. Errors are caught inside each method and reported
' through the SendErrorMsg event rather than thrown.
Imports System.Web.Services
Imports System.Collections
Imports System.Math
Imports System.Drawing.Color
Imports System.Collections.Generic
Imports clsGridList
Public Class wcTFEXOptionQuote

    Inherits System.Windows.Forms.UserControl

#Region "Member Data"
    ''' <summary>
    ''' Column widths are percentages of the available width: ordinary columns take 6.5 percent, the
    ''' strike column 10 and the two change columns 6. With a 1000-pixel control an ordinary column
    ''' is 65 pixels, a change column 60 and the strike column 100, and 12 × 65 + 2 × 60 + 100 fills
    ''' exactly 1000.
    ''' </summary>
    Private Const col_Width As Double = 6.5
    Private Const col_StrickWidth As Integer = 10
    Private Const col_ChgWidth As Integer = 6
    ''' <summary>
    ''' Fifteen data columns: seven call columns, the strike column, then seven put columns.
    ''' Resize_PictureBox loops over exactly this many, and EndCall_Col is used to place the call
    ''' title label at the end of the call side.
    ''' </summary>
    Private Const Total_Col As Integer = 15
    Private Const EndCall_Col As Integer = 7
    Private Const EndPut_Col As Integer = 15
    ''' <summary>
    ''' Sample text with one piece per column, split by LoadControl into m_ArrTextColumn.
    ''' SetMinColumnWidth measures each piece in the current font, giving the narrowest width that
    ''' column may shrink to, so the piece count must stay at 15 to match m_ArrMinWidthColumn.
    ''' </summary>
    Private Const m_MinFontColumn As String = "XXXXX|XXXXX|XXXXX|XXXXX|XXXXX|00.00|00.00|XXXXXXX|00.00|000.00|XXXXX|XXXXX|XXXXX|XXXXX|XXX"
    ''' <summary>
    ''' Two separate proxies let the quote request and the lookup-table request run at the same
    ''' time, each completing in its own ReturnValueCompleted handler. The URL, proxy, timeout and
    ''' protocol setters below write to both so they stay in step.
    ''' </summary>
    Private WithEvents WebService As New TorneRel.Libraries.WebService.wsRef.Service
    Private WithEvents wsDesc As New TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' Request gate. GetWebService sends only while this is True and clears it; the completion
    ''' handlers set it back. LoadControl clears it while the lookup request runs, so no quote
    ''' request can go out before the lookup tables exist.
    ''' </summary>
    Private FlagGetWs As Boolean = True
    ''' <summary>
    ''' Becomes True in LoadControl's Finally, in the quote reply handler and on the first paint of
    ''' the data box. Most colour and font setters check it so that they do not touch grids that
    ''' have no columns or rows yet.
    ''' </summary>
    Private m_Loaded As Boolean
    Private WithEvents oGridList_Header As clsGridList.clsGridList
    Public WithEvents oGridList As clsGridList.clsGridList
    ''' <summary>
    ''' Holds the table built by the last successful AddData; its QuoteTable is then assigned to
    ''' tmp_SortList, so both name the same SortedList.
    ''' </summary>
    Public o_QuotePrice As Table_QuoteData
    ''' <summary>
    ''' Column number of the strike price, copied from idx.SPrice before drawing rows and before
    ''' painting money-line backgrounds.
    ''' </summary>
    Private m_SP_Col As Integer
    ''' <summary>
    ''' Graphics on the data picture box used to measure text and to redraw single cells. The
    ''' measuring methods dispose the previous one before creating a new one, so only one is held at
    ''' a time.
    ''' </summary>
    Private gDC2 As Graphics
    ''' <summary>
    ''' The last quote reply split on "|". AddData reads fields 0 to 3 and the reply handler reads
    ''' the optional fields 4 and 5.
    ''' </summary>
    Private m_ArrWsMsg() As String
    ''' <summary>
    ''' At-the-money strike from reply field 2, or 0 when that field is not numeric.
    ''' SetMoneyLineColor looks it up as a Double key in tmp_SortList, so it must equal one of the
    ''' listed strikes for any money-line colouring to happen.
    ''' </summary>
    Private m_ATM As Long
    Private m_ExpireDate As String
    Private m_RemainDate As Integer
    ''' <summary>
    ''' Set True by AddData only after the whole reply field has been parsed. The reply handler
    ''' redraws only when it is True, and SetMoneyLineColor returns early while it is False.
    ''' </summary>
    Private m_CompleteAddData As Boolean
    Private m_ArrTextColumn() As String
    ''' <summary>
    ''' Fifteen slots, index 0 for grid column 1, holding the measured minimum pixel widths that
    ''' Resize_PictureBox never goes below.
    ''' </summary>
    Private m_ArrMinWidthColumn(14) As Long
    ''' <summary>
    ''' Strike-keyed SortedList of SeriesPrice rows. SortedList keeps keys ascending, so index i
    ''' holds the (i+1)th lowest strike, and because rows are drawn in that order, grid row i+1
    ''' shows it; SetFontColor relies on this match.
    ''' </summary>
    Private tmp_SortList As SortedList
    ''' <summary>
    ''' When True the series combo suggests entries and Enter is handled in KeyDown; when False the
    ''' combo is simple and Enter is handled in KeyPress.
    ''' </summary>
    Private m_AutoComplete As Boolean = True
    ''' <summary>
    ''' FlagKeyDown is set by KeyDown for any key other than Enter, Escape and Space, and while it
    ''' is set Enter in KeyDown does not load a series. FlagMouseWheel is set when the wheel turns
    ''' over a closed combo, so the SelectedValueChanged that follows does not load a series.
    ''' </summary>
    Private FlagKeyDown As Boolean
    Private FlagMouseWheel As Boolean
    ''' <summary>
    ''' Counts resends after replies that report a server exception; the reply handler resets it.
    ''' </summary>
    Private GetWS_Count As Byte
    Dim bReLoad As Boolean
    ''' <summary>
    ''' Last series found in the autocomplete source. CheckInAutoComplete records it, and the combo
    ''' handlers and CheckSeriesLength fall back to it when typed text is not in the list.
    ''' </summary>
    Dim Old_Series As String = ""
    ''' <summary>
    ''' Trading-session list filled by SetTradingHours; CompareMP asks it for a label when
    ''' dictDisplayMP is empty.
    ''' </summary>
    Dim oListMP As New clsMP
    ''' <summary>
    ''' Market-status code mapped to its display entry, filled by InitialDisplayMP; CompareMP looks
    ''' up the prefix it finds through dictClassId or dictMarketId here.
    ''' </summary>
    Dim dictDisplayMP As New Dictionary(Of String, clsItemMP)
    ''' <summary>
    ''' Created and filled by the wsDesc reply, and afterwards updated by "3I" messages in DataIn.
    ''' Until that reply arrives they are Nothing, so lookups made earlier fail inside the callers'
    ''' error handlers.
    ''' </summary>
    Dim dictClassId As Dictionary(Of String, String)
    Dim dictMarketId As Dictionary(Of String, String)
    Private m_Url As String
    Private m_KeyAuth As String = "YOUR_KEY_AUTH"
    Private m_FontSize As Integer = 10
    Private m_FontName As String = "Arial"
    Private m_Series As String
    Private m_BgColor As Color = Color.Black
    ''' <summary>
    ''' Default palette. The price colours drive the Get*_ForeColorValue helpers, and the money-line
    ''' colours below drive SetMoneyLineColor; each has a property whose setter repaints once the
    ''' control is loaded.
    ''' </summary>
    Private m_GridColor As Color = ColorTranslator.FromHtml("#404040")
    Private m_UpColor As Color = Color.Lime
    Private m_NoChgColor As Color = Color.Yellow
    Private m_DownColor As Color = Color.Red
    Private m_NoTradeColor As Color = Color.White
    Private m_VolumnColor As Color = Color.Pink
    Private m_StrickPriceFontColor As Color = Color.Black
    Private m_CeilingColor As Color = ColorTranslator.FromHtml("#00FFFF")
    Private m_FloorColor As Color = ColorTranslator.FromHtml("#FF00FF")
    ''' <summary>
    ''' The ATM line colour fills the at-the-money row and the ATM cell colour its strike cell. The
    ''' ITM and OTM colours fill the call and put halves of the rows above and below that row, and
    ''' the strike background fills the strike column on the other rows.
    ''' </summary>
    Private m_ATMLineColor As Color = ColorTranslator.FromHtml("#051F4E")
    Private m_ATMCellColor As Color = ColorTranslator.FromHtml("#85ADF8")
    Private m_ITMBgColor As Color = Color.Black
    Private m_OTMBgColor As Color = ColorTranslator.FromHtml("#3B3B3B")
    Private m_StrickPriceBgColor As Color = ColorTranslator.FromHtml("#BCBCBC")
    Private m_HeaderBackColor As Color = Color.Blue
    Private m_HeaderForeColor As Color = Color.White
    ''' <summary>
    ''' DataIn sets and clears this around each last-price change to start one flash timer, so the
    ''' stored value does not persist past the next trade.
    ''' </summary>
    Private m_Flash As Boolean
    Private m_FlashColor As Color = Color.Coral
    ''' <summary>
    ''' Selects which group of cells SetFontColor repaints: the six price states share one pass over
    ''' the price cells, while volume and strike font each recolour their own fixed columns.
    ''' </summary>
    Public Enum TypeColor
        Down_Color = 0
        Up_Color = 1
        NoChg_Color = 2
        Normal_Color = 3
        Ceiling_Color = 4
        Floor_COLOR = 5
        Volumn_Color = 6
        StrickPriceFont_Color = 7
        NoTrade_Color = 8
    End Enum

    ''' <summary>
    ''' Events raised toward the host: StartGetWS when a request goes out, LoadComplete from both
    ''' completion handlers' Finally blocks, Active on clicks, SendErrorMsg for logged errors, and
    ''' the mouse events with symbols built from the series, a side letter and the integer strike.
    ''' </summary>
    Public Event GetDateTimeServer()
    Public Event Active()
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event StartGetWS(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal row As Integer, ByVal col As Integer)
    Public Event Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal [Type] As String)
    Public Event OpenBidOffPVol(ByVal Symbol As String)

    ''' <summary>
    ''' Colour passed along with the Drag event; nothing else in this control reads it.
    ''' </summary>
    Private m_NorMalColor As Color
    Dim m_BgToolStripColor As Color
    ''' <summary>
    ''' Market code id and instrument class id from fields 4 and 5 of the last quote reply.
    ''' CompareMP uses them as keys into dictClassId and dictMarketId, and the reply handler clears
    ''' them before each parse.
    ''' </summary>
    Dim strMarketCodeId As String = ""
    Dim strInstrumentClassId As String = ""
    ''' <summary>
    ''' When True, bid and ask cells are underlined as they are drawn, and a single left click on
    ''' them raises SendBidOff.
    ''' </summary>
    Dim bTradingTfex As Boolean
    Public Property MarketCodeId() As String
        Get
            Return strMarketCodeId
        End Get
        Set(ByVal value As String)
            strMarketCodeId = value
        End Set
    End Property
    Public Property InstrumentClassId() As String
        Get
            Return strInstrumentClassId
        End Get
        Set(ByVal value As String)
            strInstrumentClassId = value
        End Set
    End Property
    Public Property TradingTfex() As Boolean
        Get
            Return bTradingTfex
        End Get
        Set(ByVal value As Boolean)
            bTradingTfex = value
        End Set
    End Property
    ''' <summary>
    ''' A change is applied at once only after LoadControl has begun, which sets bReLoad; a value
    ''' set earlier is applied by LoadControl's own SetBgToolStripColor call.
    ''' </summary>
    Public Property BgToolStripColor() As Color
        Get
            Return m_BgToolStripColor
        End Get
        Set(ByVal value As Color)
            If Not m_BgToolStripColor = value Then
                m_BgToolStripColor = value
                If bReLoad Then
                    Call SetBgToolStripColor()
                End If
            End If
        End Set
    End Property
    Dim m_FontToolStripColor As Color
    ''' <summary>
    ''' Same rule as BgToolStripColor: applied at once after LoadControl has begun, otherwise picked
    ''' up by LoadControl.
    ''' </summary>
    Public Property FontToolStripColor() As Color
        Get
            Return m_FontToolStripColor
        End Get
        Set(ByVal value As Color)
            If Not m_FontToolStripColor = value Then
                m_FontToolStripColor = value
                If bReLoad Then
                    Call SetFontToolStripColor()
                End If
            End If
        End Set
    End Property
    Dim strTimeOfServer As String
    ''' <summary>
    ''' Also written directly by DataIn from the time field of "3P" messages. CompareMP hands the
    ''' value to oListMP when choosing a session label for an empty bid or ask.
    ''' </summary>
    Public Property TimeServer() As String
        Get
            Return strTimeOfServer
        End Get
        Set(ByVal value As String)
            If Not strTimeOfServer = value Then
                strTimeOfServer = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' After load, SetFontColor recomputes every row's price colours from the stored SeriesPrice
    ''' values, so cells change only where the new floor colour is now the chosen one.
    ''' </summary>
    Public Property FloorColor() As Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As Color)
            If Not m_FloorColor = value Then
                m_FloorColor = value
                If m_Loaded Then
                    Call SetFontColor(TypeColor.Floor_COLOR)
                End If
            End If
        End Set
    End Property
    Public Property CeilingColor() As Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal value As Color)
            If Not m_CeilingColor = value Then
                m_CeilingColor = value
                If m_Loaded Then
                    Call SetFontColor(TypeColor.Ceiling_Color)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored only; it travels with the Drag event raised from a combo mouse-down.
    ''' </summary>
    Public Property NorMalColor() As Color
        Get
            Return m_NorMalColor
        End Get
        Set(ByVal value As Color)
            If value = m_NorMalColor Then
            Else
                m_NorMalColor = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Exposes the series combo. The Series setter writes its text through this property, so a
    ''' replacement combo set here receives the text, while the event handlers stay on ComboBox1.
    ''' </summary>
    Public Property ComboBox() As ComboBox
        Get
            Return Me.ComboBox1
        End Get
        Set(ByVal Value As ComboBox)
            Me.ComboBox1 = Value
        End Set
    End Property
    ''' <summary>
    ''' Read each time DataIn starts a flash, so a change affects only later flashes.
    ''' </summary>
    Public Property FlashColor() As Color
        Get
            Return m_FlashColor
        End Get
        Set(ByVal value As Color)
            If Not m_FlashColor = value Then
                m_FlashColor = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' DataIn overwrites the stored value on every last-price change, so a value set here does not
    ''' last past the next trade.
    ''' </summary>
    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal value As Boolean)
            If Not m_Flash = value Then
                m_Flash = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Before load the value is only stored; DrawRow applies it when LoadControl builds the header
    ''' row.
    ''' </summary>
    Public Property HeaderBackColor() As Color
        Get
            Return m_HeaderBackColor
        End Get
        Set(ByVal value As Color)
            If value = m_HeaderBackColor Then
            Else
                m_HeaderBackColor = value
                If m_Loaded Then
                    oGridList_Header.BackColor = m_HeaderBackColor
                    PictureBox_Header.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property HeaderForeColor() As Color
        Get
            Return m_HeaderForeColor
        End Get
        Set(ByVal value As Color)
            If value = m_HeaderForeColor Then
            Else
                m_HeaderForeColor = value
                If m_Loaded Then
                    oGridList_Header.ForeColor = m_HeaderForeColor
                    PictureBox_Header.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Declared without a type, so it is Object and the comparison below is done on Object values.
    ''' The value reaches both proxies only when it differs from the stored one.
    ''' </summary>
    Public Property URL()

        Get
            Return m_Url
        End Get
        Set(ByVal value)

            If m_Url <> value Then
                m_Url = value
                WebService.Url = m_Url
                wsDesc.Url = m_Url
            End If
        End Set
    End Property
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            m_KeyAuth = value
        End Set
    End Property
    ''' <summary>
    ''' A change re-measures column minimums, recomputes the scroll range and column widths, then
    ''' repaints both boxes, all through SetFontSize.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            If (m_FontSize = value) Then Exit Property
            m_FontSize = value
            If m_Loaded = True Then
                Call SetFontSize()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same cascade as FontSize, run through SetFontName once the control is loaded.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            If value = m_FontName Then Exit Property

            m_FontName = value
            If m_Loaded = True Then
                Call SetFontName()
            End If

        End Set
    End Property
    ''' <summary>
    ''' Unlike the price colour setters, this applies at once without checking m_Loaded; the grid
    ''' exists from the constructor, so this works before load.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal value As Color)
            If value = m_BgColor Then Exit Property
            m_BgColor = value
            Call SetBgColor()
        End Set
    End Property
    ''' <summary>
    ''' Applies at once, turning borders on for both grids, and repaints the data box.
    ''' </summary>
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal value As Color)
            If value = m_GridColor Then Exit Property
            m_GridColor = value
            Call SetGridColor()
        End Set
    End Property
    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal value As Color)
            If value = m_UpColor Then Exit Property
            m_UpColor = value
            If m_Loaded Then Call SetFontColor(TypeColor.Up_Color)
        End Set
    End Property
    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal value As Color)
            If value = m_NoChgColor Then Exit Property
            m_NoChgColor = value
            If m_Loaded Then Call SetFontColor(TypeColor.NoChg_Color)
        End Set
    End Property
    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal value As Color)
            If value = m_DownColor Then Exit Property
            m_DownColor = value
            If m_Loaded Then Call SetFontColor(TypeColor.Down_Color)
        End Set
    End Property
    Public Property NoTradeColor() As Color
        Get
            Return m_NoTradeColor
        End Get
        Set(ByVal value As Color)
            If value = m_NoTradeColor Then Exit Property
            m_NoTradeColor = value
            If m_Loaded Then Call SetFontColor(TypeColor.NoTrade_Color)
        End Set
    End Property
    Public Property VolumnColor() As Color
        Get
            Return m_VolumnColor
        End Get
        Set(ByVal value As Color)
            If value = m_VolumnColor Then Exit Property
            m_VolumnColor = value
            If m_Loaded Then Call SetFontColor(TypeColor.Volumn_Color)
        End Set
    End Property
    ''' <summary>
    ''' The setter writes only the background matrix of the matching cells, and the Refresh draws
    ''' it. SetMoneyLineColor does nothing until data is loaded and the ATM strike is one of the
    ''' rows.
    ''' </summary>
    Public Property ATMLineColor() As Color
        Get
            Return m_ATMLineColor
        End Get
        Set(ByVal value As Color)
            If value = m_ATMLineColor Then Exit Property
            m_ATMLineColor = value
            If m_Loaded Then
                Call SetMoneyLineColor("ATM")
                PictureBox_data.Refresh()
            End If
        End Set
    End Property
    Public Property ATMCellColor() As Color
        Get
            Return m_ATMCellColor
        End Get
        Set(ByVal value As Color)
            If value = m_ATMCellColor Then Exit Property
            m_ATMCellColor = value
            If m_Loaded Then
                Call SetMoneyLineColor("SPATM")
                PictureBox_data.Refresh()
            End If
        End Set
    End Property
    Public Property ITMBgColor() As Color
        Get
            Return m_ITMBgColor
        End Get
        Set(ByVal value As Color)
            If value = m_ITMBgColor Then Exit Property
            m_ITMBgColor = value
            If m_Loaded Then
                Call SetMoneyLineColor("ITM")
                PictureBox_data.Refresh()
            End If
        End Set
    End Property
    Public Property OTMBgColor() As Color
        Get
            Return m_OTMBgColor
        End Get
        Set(ByVal value As Color)
            If value = m_OTMBgColor Then Exit Property
            m_OTMBgColor = value
            If m_Loaded Then
                Call SetMoneyLineColor("OTM")
                PictureBox_data.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Repaints the strike column on every row except the ATM row, whose strike cell keeps the ATM
    ''' cell colour.
    ''' </summary>
    Public Property StrickPriceBgColor() As Color
        Get
            Return m_StrickPriceBgColor
        End Get
        Set(ByVal value As Color)
            If value = m_StrickPriceBgColor Then Exit Property
            m_StrickPriceBgColor = value
            If m_Loaded Then
                Call SetMoneyLineColor("SP")
                PictureBox_data.Refresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' After load SetFontColor recolours column 8, the strike column, on every row.
    ''' </summary>
    Public Property StrickPriceFontColor() As Color
        Get
            Return m_StrickPriceFontColor
        End Get
        Set(ByVal value As Color)
            If value = m_StrickPriceFontColor Then Exit Property
            m_StrickPriceFontColor = value
            If m_Loaded Then Call SetFontColor(TypeColor.StrickPriceFont_Color)
        End Set
    End Property
    ''' <summary>
    ''' The value is first normalised by CheckSeriesLength, then ignored if it is empty or
    ''' unchanged. It is upper-cased when stored, and only a series present in the autocomplete list
    ''' is shown in the combo and requested.
    ''' </summary>
    Public Property Series() As String
        Get
            Return m_Series
        End Get
        Set(ByVal value As String)
            ' Captured before CheckSeriesLength, because that call can itself overwrite m_Series.
            Dim strPrevSeries As String = m_Series
            ' Cuts the text to six characters and, when the result is not in the autocomplete
            ' source, falls back to Old_Series. Example: "ABCDEFX" becomes "ABCDEF".
            value = CheckSeriesLength(value)
            If value = strPrevSeries Then Exit Property
            If value = "" Then Exit Property

            m_Series = UCase(value)

            ' A series missing from the autocomplete list still becomes m_Series, but nothing is
            ' shown or requested for it.
            If CheckInAutoComplete(m_Series) Then
                Me.ComboBox.Text = m_Series
                If m_Loaded Then
                    ' GetWebService sends only when no other quote request is pending; otherwise
                    ' this call has no effect.
                    Call GetWebService()
                End If
            End If
        End Set

    End Property


    ''' <summary>
    ''' After load the combo style switches at once; before load initialAutoComplete applies it
    ''' during LoadControl.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return m_AutoComplete
        End Get
        Set(ByVal value As Boolean)
            If m_AutoComplete = value Then Exit Property
            m_AutoComplete = value
            If m_Loaded Then Call initialAutoComplete()
        End Set
    End Property

#End Region


#Region "Methods"
    ''' <summary>
    ''' Called by the FontToolStripColor setter and by LoadControl; it colours only the two title
    ''' labels.
    ''' </summary>
    Public Sub SetFontToolStripColor()

        Try
            lb_CallInfo.ForeColor = m_FontToolStripColor
            lb_PutInfo.ForeColor = m_FontToolStripColor


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Colours the title box and both labels so the title strip shows one background.
    ''' </summary>
    Public Sub SetBgToolStripColor()

        Try
            GroupBox_title.BackColor = m_BgToolStripColor
            lb_CallInfo.BackColor = m_BgToolStripColor
            lb_PutInfo.BackColor = m_BgToolStripColor

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Write-only settings copied to both proxies, so the quote and lookup requests share one
    ''' network setup.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)

            WebService.Proxy() = value
            wsDesc.Proxy() = value

        End Set
    End Property

    ''' <summary>
    ''' Each proxy is skipped when it is Nothing; the same pattern holds for the keep-alive, SOAP
    ''' version and HTTP version setters below.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            If Not (WebService Is Nothing) Then WebService.Timeout = value

            If Not (wsDesc Is Nothing) Then wsDesc.Timeout = value


        End Set
    End Property

    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)


            If Not (WebService Is Nothing) Then WebService.MyKeepAlive = value

            If Not (wsDesc Is Nothing) Then wsDesc.MyKeepAlive = value

        End Set
    End Property

    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As System.Web.Services.Protocols.SoapProtocolVersion)


            If Not (WebService Is Nothing) Then WebService.SoapVersion = value

            If Not (wsDesc Is Nothing) Then wsDesc.SoapVersion = value


        End Set
    End Property

    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal value As System.Version)

            If Not (WebService Is Nothing) Then WebService.MyHttpVersion = value

            If Not (wsDesc Is Nothing) Then wsDesc.MyHttpVersion = value

        End Set

    End Property
#Region "Set Dynamic"
    ''' <summary>
    ''' The order matters: minimum widths are re-measured in the new font before SetScroll and
    ''' Resize_PictureBox use them, and SetScroll reads the header grid's height to place the data
    ''' panel under it.
    ''' </summary>
    Private Sub SetFontSize()
        Try
            oGridList_Header.FontSize = m_FontSize
            oGridList.FontSize = m_FontSize
            Call SetMinColumnWidth()
            Call SetScroll()
            Call Resize_PictureBox()
            PictureBox_Header.Refresh()
            PictureBox_data.Refresh()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as SetFontSize, except that Resize_PictureBox runs before SetScroll, so columns
    ''' are fitted against the scroll bar width from the previous layout.
    ''' </summary>
    Private Sub SetFontName()
        Try
            oGridList_Header.FontName = m_FontName
            oGridList.FontName = m_FontName
            Call SetMinColumnWidth()
            Call Resize_PictureBox()
            Call SetScroll()
            PictureBox_Header.Refresh()
            PictureBox_data.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Sizes each title label to its text in the grid font, measured on the data picture box.
    ''' Initial_ShowObject then positions the labels from these widths, so it has to run this first.
    ''' </summary>
    Private Sub SetMinLableWidth()
        Try
            Dim s As SizeF
            Dim fnt As System.Drawing.Font = Nothing
            fnt = New System.Drawing.Font(m_FontName, m_FontSize)
            ' The previous Graphics is disposed before a new one replaces it, so repeated calls
            ' hold only one.
            If Not gDC2 Is Nothing Then gDC2.Dispose()
            gDC2 = Graphics.FromHwnd(PictureBox_data.Handle)
            s = gDC2.MeasureString(lb_CallInfo.Text, fnt)
            lb_CallInfo.Width = CInt(Math.Round(s.Width))

            s = gDC2.MeasureString(lb_PutInfo.Text, fnt)
            lb_PutInfo.Width = CInt(Math.Round(s.Width))
            fnt.Dispose()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Turns each sample string from m_ArrTextColumn into a pixel width for the same column index.
    ''' It needs LoadControl to have filled m_ArrTextColumn first; before that UBound fails and the
    ''' error is logged with no widths changed.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Try
            Dim s As SizeF
            Dim i As Integer
            Dim fnt As System.Drawing.Font = Nothing
            fnt = New System.Drawing.Font(m_FontName, m_FontSize)
            If Not gDC2 Is Nothing Then gDC2.Dispose()
            gDC2 = Graphics.FromHwnd(PictureBox_data.Handle)

            For i = 0 To UBound(m_ArrTextColumn)
                s = gDC2.MeasureString(m_ArrTextColumn(i), fnt)
                m_ArrMinWidthColumn(i) = CLng(Math.Round(s.Width))
            Next
            fnt.Dispose()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns at once when the cell already has the colour, so a palette change redraws only the
    ''' cells it affects. Otherwise GetDC renews the grid Graphics on the UI thread, the colour is
    ''' stored, and only this one cell is drawn with gDC2 instead of a full repaint.
    ''' </summary>
    Private Sub RefreshFontColor(ByVal row As Integer, ByVal column As Integer, ByVal FontColor As Color)
        Try
            If oGridList.ForeColorMatrix(row, column) = FontColor Then Exit Sub
            Call GetDC()
            oGridList.ForeColorMatrix(row, column) = FontColor
            oGridList.DrawCell(row, column, gDC2)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Public, so code outside the control can change one cell's background and redraw only that
    ''' cell, under the same skip-if-unchanged rule as RefreshFontColor.
    ''' </summary>
    Public Sub RefreshBgColor(ByVal row As Integer, ByVal column As Integer, ByVal Bgcolor_ As Color)

        Try
            If oGridList.BackColorMatrix(row, column) = Bgcolor_ Then Exit Sub
            Call GetDC()
            oGridList.BackColorMatrix(row, column) = Bgcolor_
            oGridList.DrawCell(row, column, gDC2)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)

        End Try

    End Sub
    ''' <summary>
    ''' Walks the data rows in list order, relying on grid row i holding the SeriesPrice at index
    ''' i-1 as DrawRow numbered them. Every colour is recomputed from stored values, not swapped
    ''' from the old colour, so a cell changes only when the new colour is now the chosen one.
    ''' </summary>
    Private Sub SetFontColor(ByVal strTypeColor As TypeColor)
        Try

            Dim PriceColor As Color
            Dim VolChgColor As Color
            ' Row count and counter are Byte, so this loop covers at most 255 rows.
            Dim CellCount As Byte = oGridList.Rows
            Dim i As Byte
            Dim row As SeriesPrice

            For i = 1 To CellCount
                row = New SeriesPrice
                row = tmp_SortList.GetByIndex(i - 1)
                Select Case strTypeColor
                    Case TypeColor.Down_Color, TypeColor.Up_Color, TypeColor.NoChg_Color, _
                    TypeColor.Ceiling_Color, TypeColor.Floor_COLOR, _
                    TypeColor.NoTrade_Color
                        ' Columns 5 and 6 are the call last price and change; 13 and 14 below are
                        ' the put last price and change.
                        PriceColor = GetLast_ForeColorValue(row.C_chg, row.C_vol, row.C_prev, row.C_last, row.C_Ceiling, row.C_Floor)
                        Call RefreshFontColor(i, 5, PriceColor)
                        VolChgColor = GetChg_ForeColorValue(row.C_chg, row.C_vol)
                        Call RefreshFontColor(i, 6, VolChgColor)

                        PriceColor = GetLast_ForeColorValue(row.P_chg, row.P_vol, row.P_prev, row.P_last, row.P_Ceiling, row.P_Floor)
                        Call RefreshFontColor(i, 13, PriceColor)
                        VolChgColor = GetChg_ForeColorValue(row.P_chg, row.P_vol)
                        Call RefreshFontColor(i, 14, VolChgColor)
                        ' A no-trade colour change stops here, because bid and ask colours come
                        ' from Get_ForeColorValue, which never returns the no-trade colour.
                        If strTypeColor = TypeColor.NoTrade_Color Then
                            Continue For
                        End If

                        ' Columns 2, 3, 10 and 11 are call bid, call ask, put bid and put ask,
                        ' each judged against its own side's previous close and limits.
                        Call RefreshFontColor(i, 2, Get_ForeColorValue(row.C_bid, row.C_prev, row.C_Ceiling, row.C_Floor))
                        Call RefreshFontColor(i, 3, Get_ForeColorValue(row.C_ask, row.C_prev, row.C_Ceiling, row.C_Floor))
                        Call RefreshFontColor(i, 10, Get_ForeColorValue(row.P_bid, row.P_prev, row.P_Ceiling, row.P_Floor))
                        Call RefreshFontColor(i, 11, Get_ForeColorValue(row.P_ask, row.P_prev, row.P_Ceiling, row.P_Floor))
                    Case TypeColor.Volumn_Color
                        ' Volume columns: 1, 4 and 7 are call bid volume, ask volume and traded
                        ' volume; 9, 12 and 15 are the same for puts.
                        Call RefreshFontColor(i, 1, m_VolumnColor)
                        Call RefreshFontColor(i, 4, m_VolumnColor)
                        Call RefreshFontColor(i, 7, m_VolumnColor)
                        Call RefreshFontColor(i, 9, m_VolumnColor)
                        Call RefreshFontColor(i, 12, m_VolumnColor)
                        Call RefreshFontColor(i, 15, m_VolumnColor)
                    Case TypeColor.StrickPriceFont_Color
                        ' Column 8 is the strike price.
                        Call RefreshFontColor(i, 8, m_StrickPriceFontColor)
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Panel, grid, picture box and the control itself all get the same colour, so no gap shows
    ''' around the grid when the rows do not fill the panel.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            Panel_data.BackColor = m_BgColor
            oGridList.BackColor = m_BgColor
            PictureBox_data.BackColor = m_BgColor
            Me.BackColor = m_BgColor

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub SetGridColor()
        Try

            ' Borders are switched on every time, so GridColor is the only border setting exposed.
            oGridList_Header.Border = True
            oGridList_Header.BorderColor = m_GridColor
            oGridList.Border = True
            oGridList.BorderColor = m_GridColor
            PictureBox_data.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Paints backgrounds relative to the ATM row and only writes BackColorMatrix; callers refresh.
    ''' Example with ATM on row 4 of 9: "ATM" fills row 4 except the strike cell; "ITM" fills put
    ''' columns on rows 1 to 3 and columns 1 to 7 on rows 5 to 9; "OTM" fills the opposite halves;
    ''' "SP" fills the strike column on every row except 4.
    ''' </summary>
    Private Sub SetMoneyLineColor(ByVal TypeMoney As String)
        Try
            ' Each guard returns quietly: no parsed data, no rows, or an ATM strike, including 0
            ' from a non-numeric reply, that is not one of the listed strikes.
            If m_CompleteAddData = False Then Exit Sub
            If tmp_SortList Is Nothing Then Exit Sub
            If Not tmp_SortList.Count > 0 Then Exit Sub
            If Not tmp_SortList.ContainsKey(CDbl(m_ATM)) Then Exit Sub

            Dim i, j As Integer
            i = 0
            j = 0
            Dim row As SeriesPrice = New SeriesPrice
            Dim RowId As Integer = -1
            ' Refreshed here so the column number is current even if this runs before any row has
            ' been drawn.
            m_SP_Col = idx.SPrice
            row = tmp_SortList.Item(CDbl(m_ATM))
            If Not row Is Nothing Then
                RowId = row.RowId
                Select Case TypeMoney
                    Case "ATM"
                        If RowId > -1 Then
                            ' Columns 1 to 15 except the strike column, which keeps the separate
                            ' ATM cell colour painted by the "SPATM" case.
                            For i = 1 To 15
                                If Not i = m_SP_Col Then oGridList.BackColorMatrix(RowId, i) = m_ATMLineColor
                            Next
                        End If
                    Case "SPATM"
                        If RowId > -1 Then oGridList.BackColorMatrix(RowId, m_SP_Col) = m_ATMCellColor
                    Case "ITM"
                        For i = 1 To oGridList.Rows
                            If i < RowId Then
                                For j = m_SP_Col + 1 To 15
                                    oGridList.BackColorMatrix(i, j) = m_ITMBgColor
                                Next
                            ElseIf i > RowId Then
                                For j = 1 To 7
                                    oGridList.BackColorMatrix(i, j) = m_ITMBgColor
                                Next
                            End If
                        Next
                    Case "OTM"
                        For i = 1 To oGridList.Rows
                            If i < RowId Then
                                For j = 1 To m_SP_Col - 1
                                    oGridList.BackColorMatrix(i, j) = m_OTMBgColor
                                Next
                            ElseIf i > RowId Then
                                For j = m_SP_Col + 1 To 15
                                    oGridList.BackColorMatrix(i, j) = m_OTMBgColor
                                Next
                            End If
                        Next

                    Case "SP"
                        For i = 1 To oGridList.Rows
                            If Not i = RowId Then
                                oGridList.BackColorMatrix(i, m_SP_Col) = m_StrickPriceBgColor
                            End If
                        Next
                End Select
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the colour of a change cell from the sign of the change; non-numeric text counts as
    ''' 0. Zero change with zero volume means no trade, zero change with volume means unchanged.
    ''' Example: change "-1.5" with volume "10" gives the down colour; empty change and volume give
    ''' the no-trade colour.
    ''' </summary>
    Private Function GetChg_ForeColorValue(ByVal chg As String, ByVal AccVol As String) As Color
        Dim chg_ As Double = 0
        Dim AccVol_ As Double = 0

        Try
            If Not IsNumeric(chg) Then
                chg_ = 0
            Else
                chg_ = CDbl(chg)
            End If
            If Not IsNumeric(AccVol) Then
                AccVol_ = 0
            Else
                AccVol_ = CDbl(AccVol)
            End If
            If chg_ = 0 And AccVol_ = 0 Then
                Return m_NoTradeColor
            ElseIf chg_ = 0 Then
                Return m_NoChgColor
            ElseIf chg_ > 0 Then
                Return m_UpColor
            Else
                Return m_DownColor
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Function
    ''' <summary>
    ''' Chooses the colour of a last-price cell. The tests run in order: no trade, then ceiling,
    ''' then floor, then the comparison with the previous close, so a last price equal to the
    ''' ceiling shows the ceiling colour even though it is also above the previous close.
    ''' </summary>
    Private Function GetLast_ForeColorValue(ByVal chg As String, ByVal AccVol As String, ByVal prev As String, ByVal last As String, ByVal ceiling As String, ByVal floor As String) As Color
        Dim chg_, AccVol_, last_, ceiling_, floor_, prev_ As Double
        chg_ = 0
        AccVol_ = 0
        last_ = 0
        ceiling_ = 0
        floor_ = 0
        prev_ = 0
        Try
            If Not IsNumeric(chg) Then
                chg_ = 0
            Else
                chg_ = CDbl(chg)
            End If
            If Not IsNumeric(AccVol) Then
                AccVol_ = 0
            Else
                AccVol_ = CDbl(AccVol)
            End If
            If Not IsNumeric(last) Then
                last_ = 0
            Else
                ' Each price is rounded to two decimals by formatting it as text and parsing it
                ' back under the same current culture, so the equality tests compare rounded
                ' values. Example: "12.3" and a ceiling of "12.30" both become 12.30 and match.
                last_ = CDbl(CDbl(last).ToString("#,##0.00"))
            End If

            If Not IsNumeric(ceiling) Then
                ceiling_ = 0
            Else
                ceiling_ = CDbl(CDbl(ceiling).ToString("#,##0.00"))
            End If

            If Not IsNumeric(floor) Then
                floor_ = 0
            Else
                floor_ = CDbl(CDbl(floor).ToString("#,##0.00"))
            End If

            If Not IsNumeric(prev) Then
                prev_ = 0
            Else
                prev_ = CDbl(CDbl(prev).ToString("#,##0.00"))
            End If

            ' Checked first, so a series with no change and no volume shows the no-trade colour
            ' whatever its limits and previous close are.
            If chg_ = 0 And AccVol_ = 0 Then
                Return m_NoTradeColor
            End If

            If last_ = ceiling_ Then
                Return m_CeilingColor
            End If

            If last_ = floor_ Then
                Return m_FloorColor
            End If

            If last_ = prev_ Then
                Return m_NoChgColor
            End If


            If last_ > prev_ Then
                Return m_UpColor
            ElseIf last_ < prev_ Then
                Return m_DownColor
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Chooses the colour of a bid or ask price against the previous close and the limits; DrawRow
    ''' and DataIn use it. Unlike the last-price rule there is no no-trade case, so SetFontColor
    ''' skips these cells when only the no-trade colour changes.
    ''' </summary>
    Private Function Get_ForeColorValue(ByVal price As String, ByVal prev As String, ByVal ceiling As String, ByVal floor As String) As Color

        Try
            Dim price_, prev_, ceiling_, floor_ As Double
            price_ = 0
            prev_ = 0
            ceiling_ = 0
            floor_ = 0
            If Not IsNumeric(price) Then
                price_ = 0
            Else
                price_ = CDbl(Format(CDbl(price), "#,##0.00"))
            End If

            If Not IsNumeric(prev) Then
                prev_ = 0
            Else
                prev_ = CDbl(Format(CDbl(prev), "#,##0.00"))
            End If

            If IsNumeric(ceiling) Then
                ceiling_ = CDbl(Format(CDbl(ceiling), "#,##0.00"))
            Else
                ceiling_ = 0
            End If

            If IsNumeric(floor) Then
                floor_ = CDbl(Format(CDbl(floor), "#,##0.00"))
            Else
                floor_ = 0
            End If

            ' Checked before the limits so that an empty bid or ask, read as 0, does not match a
            ' missing ceiling or floor, which are also read as 0.
            If price_ = 0 Then
                Return m_NoChgColor
            End If

            If price_ = ceiling_ Then
                Return m_CeilingColor
            End If

            If price_ = floor_ Then
                Return m_FloorColor
            End If

            If price_ = prev_ Then
                Return m_NoChgColor
            End If


            If price_ > prev_ Then
                Return m_UpColor
            ElseIf price_ < prev_ Then
                Return m_DownColor
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Exposes the header picture box, not the data box.
    ''' </summary>
    ReadOnly Property PictureBox() As System.Windows.Forms.PictureBox
        Get
            Return Me.PictureBox_Header
        End Get
    End Property
    ''' <summary>
    ''' With autocomplete on, the combo is a dropdown with suggestions; with it off, it is a simple
    ''' combo without suggestions, and Enter then goes through KeyPress.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try


        If m_AutoComplete Then
            ComboBox1.DropDownStyle = ComboBoxStyle.DropDown
            ComboBox1.AutoCompleteMode = AutoCompleteMode.Suggest
        Else
            ComboBox1.DropDownStyle = ComboBoxStyle.Simple
            ComboBox1.AutoCompleteMode = AutoCompleteMode.None
        End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the quote request for m_Series asynchronously; the reply arrives in
    ''' WebService_ReturnValueCompleted. The title bar is disabled and FlagGetWs cleared first, so a
    ''' second call before the reply is ignored and the series cannot be changed mid-request.
    ''' </summary>
    Public Sub GetWebService()

        Try
            If FlagGetWs = True Then
                GroupBox_title.Enabled = False
                FlagGetWs = False
                WebService.ReturnValueAsync(m_KeyAuth, "089", m_Series)
                RaiseEvent StartGetWS(m_Series, "TFEX")
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Handles the quote-board reply, which is split on "|". Field 0 holds the strike rows, 1 the
    ''' expiry date, 2 the ATM strike, 3 the days to expiry, 4 the market code id and 5 the
    ''' instrument class id. The Finally block always re-enables the title bar and raises
    ''' LoadComplete, and reopens the request gate unless a resend is pending, including on the
    ''' early exits below.
    ''' </summary>
    Private Sub WebService_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles WebService.ReturnValueCompleted
        Dim strRet As String = ""
        Dim bResend As Boolean = False
        ' Cleared before parsing, so a failed or short reply leaves no ids from the previous
        ' series for CompareMP to use.
        MarketCodeId = ""
        InstrumentClassId = ""
        Try

            Try

                ' Reading Result raises the stored error when the call failed; the inner Catch
                ' logs it and the Finally still unlocks the title bar.
                strRet = e.Result
                ' An empty reply leaves the previous rows on screen.
                If strRet = "" Then Exit Sub
                ' Both sides are lower-cased, so any casing of the phrase counts. Up to four
                ' resends are made, for GetWS_Count values 1 to 4. GetWS_Count goes back to 0
                ' after the last resend and on any other reply, so each request gets its own.
                ' The Finally leaves FlagGetWs False while a resend is still pending.
                If InStr(strRet.Trim.ToLower, "An exception occurred ".Trim.ToLower) > 0 Then

                    GetWS_Count += 1
                    If GetWS_Count < 5 Then
                        FlagGetWs = False
                        WebService.ReturnValueAsync(m_KeyAuth, "089", m_Series)
                        bResend = True
                        RaiseEvent StartGetWS("", "")
                    Else
                        GetWS_Count = 0
                    End If
                    Exit Sub
                End If
                GetWS_Count = 0
                ' Both tests compare lower-cased text, so the inner test repeats the outer one:
                ' any reply containing "error" in any casing leaves the grid unchanged.
                If InStr(strRet.Trim.ToLower, "ERROR".Trim.ToLower) > 0 Then
                    If InStr(strRet.Trim.ToLower, "Error".Trim.ToLower) > 0 Then
                        Exit Sub
                    End If
                End If
                If Not strRet = "" Then

                    m_ArrWsMsg = strRet.Split("|")
                    ' Fields 4 and 5 are optional; a reply with fewer fields keeps the empty
                    ' values set at the start.
                    If UBound(m_ArrWsMsg) >= 4 Then
                        MarketCodeId = m_ArrWsMsg(4)
                    End If
                    If UBound(m_ArrWsMsg) >= 5 Then
                        InstrumentClassId = m_ArrWsMsg(5)
                    End If

                    FlagGetWs = True
                    m_CompleteAddData = False
                    ' AddData rebuilds the row table only when field 0 is not empty and parses
                    ' fully; in every other case m_CompleteAddData stays False and nothing below
                    ' is redrawn.
                    Call AddData()
                    If m_CompleteAddData = True Then
                        Call Initial_ShowObject()
                        ' tmp_SortList now names the new table. DataIn writes into this same
                        ' object, so later updates change the rows the grid was drawn from.
                        tmp_SortList = o_QuotePrice.QuoteTable
                        ' ShowData has to run after tmp_SortList is replaced because it draws from
                        ' it, and the money-line calls below need the row numbers DrawRow assigns.
                        ShowData()
                        ' Re-measuring and refitting columns here sizes the new rows to the
                        ' current font and scroll state.
                        SetFontSize()
                        SetFontName()
                        SetMoneyLineColor("ATM")
                        ' SPATM follows ATM so the strike cell of the ATM row gets its own colour;
                        ' the strike column of the other rows already has its background from
                        ' DrawRow, so "SP" is not run here.
                        SetMoneyLineColor("SPATM")
                        SetMoneyLineColor("ITM")
                        SetMoneyLineColor("OTM")
                        SetGridColor()

                    End If
                End If

                Me.m_Loaded = True
                Resize_PictureBox()
                ' Moves the scroll bar back to the top; its ValueChanged handler resets the grid's
                ' first visible row.
                VScrollBar1.Value = VScrollBar1.Minimum

            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
            End Try
        Finally
            RaiseEvent LoadComplete(m_Series, "TFEX")
            GroupBox_title.Enabled = True
            If Not bResend Then FlagGetWs = True
        End Try

    End Sub

    ''' <summary>
    ''' The grids are created before InitializeComponent, so setters such as BgColor and GridColor,
    ''' which write to the grids without checking m_Loaded, find them as soon as the control exists.
    ''' </summary>
    Public Sub New()
        Try
            oGridList_Header = New clsGridList.clsGridList
            oGridList = New clsGridList.clsGridList
            InitializeComponent()


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Appends an empty data row and sets its per-cell number formats: volumes as grouped whole
    ''' numbers, prices and changes with two decimals. Last price and change cells on both sides are
    ''' underlined.
    ''' </summary>
    Private Sub AddItem()
        oGridList.AddItem("")
        ' The new row is the last one, so its number equals the row count; the Byte type limits
        ' this to 255 rows.
        Dim RowId As Byte
        RowId = oGridList.Rows
        oGridList.TextUnderlineMatrix(RowId, 5) = True
        oGridList.TextUnderlineMatrix(RowId, 6) = True
        oGridList.TextUnderlineMatrix(RowId, 13) = True
        oGridList.TextUnderlineMatrix(RowId, 14) = True
        oGridList.FormatStringMatrix(RowId, 1) = "#,##0"
        oGridList.FormatStringMatrix(RowId, 2) = "#,##0.00"
        oGridList.FormatStringMatrix(RowId, 3) = "#,##0.00"
        oGridList.FormatStringMatrix(RowId, 4) = "#,##0"
        oGridList.FormatStringMatrix(RowId, 5) = "#,##0.00"
        oGridList.FormatStringMatrix(RowId, 6) = "#,##0.00"
        oGridList.FormatStringMatrix(RowId, 7) = "#,##0"
        oGridList.FormatStringMatrix(RowId, 8) = "#,##0.00"
        oGridList.FormatStringMatrix(RowId, 9) = "#,##0"
        oGridList.FormatStringMatrix(RowId, 10) = "#,##0.00"
        oGridList.FormatStringMatrix(RowId, 11) = "#,##0.00"
        oGridList.FormatStringMatrix(RowId, 12) = "#,##0"
        oGridList.FormatStringMatrix(RowId, 13) = "#,##0.00"
        oGridList.FormatStringMatrix(RowId, 14) = "#,##0.00"
        oGridList.FormatStringMatrix(RowId, 15) = "#,##0"

    End Sub

    ''' <summary>
    ''' Rebuilds dictDisplayMP from "status;label" items separated by "|". Keys are trimmed and
    ''' upper-cased, and for a repeated status the first item wins. An item without ";" throws on
    ''' its second field, and the entries added before it remain.
    ''' </summary>
    Public Sub InitialDisplayMP(ByVal strRet As String)
        Dim strSp As String()


        Try
            dictDisplayMP.Clear()
            If Not strRet = "" Then
                Dim arrtime As String() = Split(strRet, "|")
                Dim clsMp As clsItemMP
                For i As Byte = 0 To arrtime.Length - 1
                    If Not arrtime(i).Trim = "" Then
                        strSp = Split(arrtime(i), ";")
                        clsMp = New clsItemMP
                        clsMp.MarketStatus = strSp(0).Trim.ToUpper
                        clsMp.NameTime = strSp(1).Trim.ToUpper
                        If Not dictDisplayMP.ContainsKey(clsMp.MarketStatus) Then
                            dictDisplayMP.Add(clsMp.MarketStatus, clsMp)
                        End If

                    End If


                Next

            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Applies one broadcast message. "3I" updates the lookups and re-renders empty bid or ask
    ''' cells that have resting volume; "3S" is a trade, "3P" and "5P" carry best bid and ask, "3N"
    ''' settlement and limits, "3X" limits. Each of the last five touches only the row whose strike
    ''' the message names, updating the SeriesPrice fields before the cell text and colour so the
    ''' colour step reads the new values.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)

        Try

            Dim PriceColor As Color
            Dim VolChgColor As Color
            Dim BgColor_ As Color
            Dim objMSG As TorneRel.Libraries.BroadcastMsg.Message = New TorneRel.Libraries.BroadcastMsg.Message
            Dim ulSeries As String = ""
            Dim llSeries As String = ""
            Dim lValue As String = ""
            Dim BS As String = ""
            Dim StrikePrice As String = ""
            Dim sMsgType As String = ""
            Dim C_input As Boolean = False
            Dim lastPrice As String = ""
            Dim chg As String = ""
            Dim volume As String = ""
            Dim price As String = ""
            Dim price2 As String = ""
            Dim Prev As String = ""
            Dim RowId As Byte = 0
            Dim StrCompare_Prev As String = ""
            Dim tmp_str As String = ""
            Dim ColumnId As Integer
            Dim sDataField As String()
            Dim data As String()
            Dim sd As SeriesPrice
            Dim RowCount As Byte
            Dim indexRow As SeriesPrice
            Dim strSpBid As String
            Dim StrCompare_Mp As String
            Dim SessionId As String
            Dim sngCeiling As Double
            Dim sngFloor As Double
            Dim sngSettlement As Double

            ' Returns before parsing when there is no text, and after parsing when no series has
            ' been loaded yet.
            If text = "" Then Exit Sub
            objMSG.DataInMsg(text)
            sMsgType = objMSG.MsgType
            If tmp_SortList Is Nothing Then Exit Sub

            If sMsgType = "3I" Then
                data = Split(text, ",")
                ' The "3I" payload is the second comma-separated field, read as id;value;…;kind,
                ' where kind "C" goes to dictClassId and "M" to dictMarketId; a later value
                ' replaces an earlier one for the same id.
                sDataField = Split(data(1), ";")
                If sDataField.Length > 3 Then
                    If sDataField(3).Trim = "C" Then


                        If dictClassId.ContainsKey(sDataField(0).Trim) Then

                            dictClassId(sDataField(0).Trim) = sDataField(1).Trim

                        Else
                            dictClassId.Add(sDataField(0).Trim, sDataField(1).Trim)
                        End If


                    ElseIf sDataField(3).Trim = "M" Then

                        If dictMarketId.ContainsKey(sDataField(0).Trim) Then
                            dictMarketId(sDataField(0).Trim) = sDataField(1).Trim
                        Else
                            dictMarketId.Add(sDataField(0).Trim, sDataField(1).Trim)
                        End If


                    End If
                End If

                ' C_input is forced True so the checks below run for every row. Each re-renders a
                ' bid or ask only when its price is 0 and its volume is positive, replacing the
                ' cell text with CompareMP's label under the new lookups.
                C_input = True
                For i As Integer = 0 To tmp_SortList.Count - 1
                    ' Each row has its own Try, so a row with non-numeric fields is skipped
                    ' without stopping the loop and without logging.
                    Try
                        sd = tmp_SortList.GetByIndex(i)

                        If Not sd Is Nothing Then
                            RowId = sd.RowId
                            If CDbl(CDbl(sd.C_bid).ToString("#,##0.00")) = 0 Then
                                If CDbl(CDbl(sd.C_bidVol).ToString("#,##0.00")) > 0 Then
                                    oGridList.TextMatrix(RowId, idx.C_Bid) = CompareMP(sd.C_bid, CDbl(sd.C_bidVol), InstrumentClassId, MarketCodeId)
                                    BgColor_ = Get_ForeColorValue(sd.C_bid, sd.C_prev, sd.C_Ceiling, sd.C_Floor)
                                    oGridList.ForeColorMatrix(RowId, idx.C_Bid) = BgColor_
                                End If

                            End If
                            If C_input = True Then
                                If CDbl(CDbl(sd.C_ask).ToString("#,##0.00")) = 0 Then
                                    If CDbl(CDbl(sd.C_askVol).ToString("#,##0.00")) > 0 Then
                                        oGridList.TextMatrix(RowId, idx.C_Ask) = CompareMP(sd.C_ask, CDbl(sd.C_askVol), InstrumentClassId, MarketCodeId)
                                        BgColor_ = Get_ForeColorValue(sd.C_ask, sd.C_prev, sd.C_Ceiling, sd.C_Floor)
                                        oGridList.ForeColorMatrix(RowId, idx.C_Ask) = BgColor_
                                    End If
                                End If
                            End If
                            If C_input = True Then
                                If CDbl(CDbl(sd.P_bid).ToString("#,##0.00")) = 0 Then
                                    If CDbl(CDbl(sd.P_bidVol).ToString("#,##0.00")) > 0 Then
                                        oGridList.TextMatrix(RowId, idx.P_Bid) = CompareMP(sd.P_bid, CDbl(sd.P_bidVol), InstrumentClassId, MarketCodeId)
                                        BgColor_ = Get_ForeColorValue(sd.P_bid, sd.P_prev, sd.C_Ceiling, sd.C_Floor)
                                        oGridList.ForeColorMatrix(RowId, idx.P_Bid) = BgColor_
                                    End If

                                End If
                            End If
                            If C_input = True Then
                                If CDbl(CDbl(sd.P_ask).ToString("#,##0.00")) = 0 Then
                                    If CDbl(CDbl(sd.P_askVol).ToString("#,##0.00")) > 0 Then
                                        oGridList.TextMatrix(RowId, idx.P_Ask) = CompareMP(sd.P_ask, CDbl(sd.P_askVol), InstrumentClassId, MarketCodeId)
                                        BgColor_ = Get_ForeColorValue(sd.P_ask, sd.P_prev, sd.C_Ceiling, sd.C_Floor)
                                        oGridList.ForeColorMatrix(RowId, idx.P_Ask) = BgColor_
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
                ' One repaint after all rows, instead of one per changed cell.
                PictureBox_data.Refresh()
            ElseIf sMsgType = "3S" Or sMsgType = "3P" Or sMsgType = "3N" Or sMsgType = "5P" Or sMsgType = "3X" Then
                ' Symbols are the series, then "C" or "P", then the strike. This substring test
                ' drops messages for other series before any field is read.
                ulSeries = m_Series & "C"
                llSeries = m_Series & "P"
                If InStr(text, ulSeries) > 0 Or InStr(text, llSeries) > 0 Then

                    If sMsgType = "3S" Then
                        lValue = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.UnderlyingSymbolSeries)
                    ElseIf sMsgType = "3P" Then
                        lValue = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.UnderlyingSymbolSeries)
                    ElseIf sMsgType = "3N" Then
                        lValue = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.UnderlyingSymbolSeries)
                    ElseIf sMsgType = "5P" Then
                        lValue = objMSG.GetValue(0)

                    ElseIf sMsgType = "3X" Then
                        lValue = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3X.UnderlyingSymbolSeries)

                    End If
                    ' Character 7 is the side letter and the rest the strike, which assumes the
                    ' six-character series that CheckSeriesLength enforces. Example: for series
                    ' "ABCDEF", "ABCDEFC950" gives side "C" and strike "950".
                    BS = Mid(lValue, 7, 1)
                    StrikePrice = Mid(lValue, 8, Len(lValue))
                    RowCount = tmp_SortList.Count
                    If RowCount > 0 Then
                        If IsNumeric(StrikePrice) Then
                            ' Only strikes already on the board are updated. Keys are Doubles, so
                            ' "950" and "950.0" find the same row.
                            If tmp_SortList.ContainsKey(CDbl(StrikePrice)) Then
                                indexRow = New SeriesPrice
                                indexRow = tmp_SortList.Item(CDbl(StrikePrice))

                                If sMsgType = "3S" Then   '--Case Trade ======================================

                                    lastPrice = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.LastPrice)
                                    chg = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.NetChange)
                                    volume = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.AccVolume)
                                    ' The previous close is taken from the third field from the
                                    ' end of the trade message.
                                    tmp_str = objMSG.GetValue(objMSG.GetFieldCount - 3)
                                    RowId = indexRow.RowId
                                    If BS = "C" Then

                                        ' Values are compared after formatting to two decimals, so
                                        ' a repeat with the same price in a different textual form
                                        ' causes no redraw.
                                        If CDbl(indexRow.C_prev).ToString("#,##0.00") <> CDbl(tmp_str).ToString("#,##0.00") Then
                                            indexRow.C_prev = tmp_str
                                        End If
                                        If CDbl(indexRow.C_last).ToString("#,##0.00") <> CDbl(lastPrice).ToString("#,##0.00") Then

                                            ' m_Flash is set and cleared inside this block, so
                                            ' each changed last price starts one flash.
                                            m_Flash = True

                                            indexRow.C_last = lastPrice
                                            oGridList.TextMatrix(RowId, idx.C_Last) = lastPrice

                                            If m_Flash Then
                                                m_Flash = False
                                                ' The timer is created enabled with a one-second
                                                ' interval, and its Elapsed handler is clsF.Flash.
                                                ' clsFlash receives column 5, the call last price,
                                                ' together with the row, this control and the flash
                                                ' colour. System.Timers.Timer raises Elapsed on a
                                                ' thread-pool thread, not on the UI thread.
                                                Dim tFlash As New System.Timers.Timer
                                                tFlash.Enabled = True

                                                tFlash.Interval = 1000


                                                Dim clsF As New clsFlash(5, RowId, Me, m_FlashColor)
                                                AddHandler tFlash.Elapsed, AddressOf clsF.Flash
                                            End If


                                            C_input = True

                                        End If

                                        If CDbl(indexRow.C_chg).ToString("#,##0.00") <> CDbl(chg).ToString("#,##0.00") Then
                                            indexRow.C_chg = chg
                                            ' With no previous close the change cell shows "N/A"
                                            ' instead of a number, and the colour step below
                                            ' checks for that text.
                                            If CDbl(CDbl(indexRow.C_prev).ToString("#,##0.00")) = 0 Then
                                                oGridList.TextMatrix(RowId, idx.C_Chg) = "N/A"
                                            Else
                                                oGridList.TextMatrix(RowId, idx.C_Chg) = chg
                                            End If

                                            C_input = True
                                        End If

                                        If CDbl(indexRow.C_vol).ToString("#,##0.00") <> CDbl(volume).ToString("#,##0.00") Then
                                            indexRow.C_vol = volume
                                            oGridList.TextMatrix(RowId, idx.C_AccVol) = volume
                                            C_input = True

                                        End If
                                        ' C_input becomes True only when a field actually changed,
                                        ' so a repeated trade causes no recolouring or repaint.
                                        If C_input = True Then
                                            PriceColor = GetLast_ForeColorValue(indexRow.C_chg, indexRow.C_vol, indexRow.C_prev, indexRow.C_last, indexRow.C_Ceiling, indexRow.C_Floor)
                                            VolChgColor = GetChg_ForeColorValue(indexRow.C_chg, indexRow.C_vol)
                                            oGridList.ForeColorMatrix(RowId, idx.C_Last) = PriceColor

                                            ' An "N/A" change cell takes the no-trade colour
                                            ' instead of the colour from the sign of the change.
                                            If oGridList.TextMatrix(RowId, idx.C_Chg) = "N/A" Then
                                                oGridList.ForeColorMatrix(RowId, idx.C_Chg) = m_NoTradeColor
                                            Else
                                                oGridList.ForeColorMatrix(RowId, idx.C_Chg) = VolChgColor
                                            End If
                                            PictureBox_data.Refresh()
                                        End If


                                    ElseIf BS = "P" Then
                                        ' The put side follows the same steps as the call side,
                                        ' writing the put fields and column 13 for the flash.
                                        If CDbl(indexRow.P_prev).ToString("#,##0.00") <> CDbl(tmp_str).ToString("#,##0.00") Then
                                            indexRow.P_prev = tmp_str
                                        End If

                                        If CDbl(indexRow.P_last).ToString("#,##0.00") <> CDbl(lastPrice).ToString("#,##0.00") Then

                                            m_Flash = True
                                            indexRow.P_last = lastPrice


                                            oGridList.TextMatrix(RowId, idx.P_Last) = lastPrice


                                            If m_Flash Then
                                                m_Flash = False
                                                Dim tFlash As New System.Timers.Timer
                                                tFlash.Enabled = True

                                                tFlash.Interval = 1000


                                                Dim clsF As New clsFlash(13, RowId, Me, m_FlashColor)
                                                AddHandler tFlash.Elapsed, AddressOf clsF.Flash
                                            End If

                                            C_input = True

                                        End If

                                        If CDbl(indexRow.P_chg).ToString("#,##0.00") <> CDbl(chg).ToString("#,##0.00") Then


                                            indexRow.P_chg = chg
                                            If CDbl(CDbl(indexRow.P_prev).ToString("#,##0.00")) = 0 Then
                                                oGridList.TextMatrix(RowId, idx.P_Chg) = "N/A"
                                            Else
                                                oGridList.TextMatrix(RowId, idx.P_Chg) = chg
                                            End If

                                            C_input = True
                                        End If

                                        If CDbl(indexRow.P_vol).ToString("#,##0.00") <> CDbl(volume).ToString("#,##0.00") Then
                                            indexRow.P_vol = volume
                                            oGridList.TextMatrix(RowId, idx.P_AccVol) = volume
                                            C_input = True

                                        End If
                                        If C_input = True Then


                                            PriceColor = GetLast_ForeColorValue(indexRow.P_chg, indexRow.P_vol, indexRow.P_prev, indexRow.P_last, indexRow.P_Ceiling, indexRow.P_Floor)
                                            VolChgColor = GetChg_ForeColorValue(indexRow.P_chg, indexRow.P_vol)


                                            oGridList.ForeColorMatrix(RowId, idx.P_Last) = PriceColor

                                            If oGridList.TextMatrix(RowId, idx.P_Chg) = "N/A" Then
                                                oGridList.ForeColorMatrix(RowId, idx.P_Chg) = m_NoTradeColor
                                            Else
                                                oGridList.ForeColorMatrix(RowId, idx.P_Chg) = VolChgColor
                                            End If

                                            PictureBox_data.Refresh()
                                        End If
                                    End If

                                ElseIf sMsgType = "5P" Then  '-------------------------------------------------------
                                    ' For "5P", field 1 is the side ("B" or "S"), field 2 a value
                                    ' that must read 1 for anything to be applied, field 3 the
                                    ' price and field 4 the volume.
                                    StrCompare_Mp = mdlOption.ChkVal(objMSG.GetValue(2))
                                    price = objMSG.GetValue(3)
                                    price2 = objMSG.GetValue(4)
                                    Prev = objMSG.GetValue(1)


                                    RowId = indexRow.RowId

                                    If Not StrCompare_Mp = "" Then
                                        If CInt(StrCompare_Mp) = 1 Then
                                            If BS = "C" Then

                                                If indexRow.C_prev = "0" Or indexRow.C_prev = "" Then
                                                    StrCompare_Prev = indexRow.C_prev
                                                Else
                                                    StrCompare_Prev = indexRow.C_prev
                                                End If
                                                ' ColumnId names the cell recoloured after the side
                                                ' is handled: 2 for call bid, 3 for call ask, 10 for
                                                ' put bid, 11 for put ask.
                                                If Prev = "B" Then
                                                    If CDbl(indexRow.C_bidVol).ToString("#,##0.00") <> CDbl(price2).ToString("#,##0.00") Then
                                                        indexRow.C_bidVol = price2
                                                        oGridList.TextMatrix(RowId, idx.C_BidVol) = price2
                                                        C_input = True

                                                    End If
                                                    If CDbl(indexRow.C_bid).ToString("#,##0.00") <> CDbl(price).ToString("#,##0.00") Then
                                                        indexRow.C_bid = price
                                                        oGridList.TextMatrix(RowId, idx.C_Bid) = price
                                                        ColumnId = 2
                                                        C_input = True
                                                    End If
                                                    If C_input = True Then
                                                        ' When the bid price is 0 but volume rests at it,
                                                        ' the cell shows CompareMP's session label instead
                                                        ' of a zero price.
                                                        If CDbl(CDbl(indexRow.C_bid).ToString("#,##0.00")) = 0 Then
                                                            If CDbl(CDbl(indexRow.C_bidVol).ToString("#,##0.00")) > 0 Then
                                                                indexRow.C_bid = price
                                                                oGridList.TextMatrix(RowId, idx.C_Bid) = CompareMP(indexRow.C_bid, CDbl(indexRow.C_bidVol), InstrumentClassId, MarketCodeId)
                                                                ColumnId = 2
                                                                C_input = True
                                                            End If
                                                        End If
                                                    End If

                                                ElseIf Prev = "S" Then
                                                    If CDbl(indexRow.C_ask).ToString("#,##0.00") <> CDbl(price).ToString("#,##0.00") Then
                                                        indexRow.C_ask = price
                                                        oGridList.TextMatrix(RowId, idx.C_Ask) = price
                                                        ColumnId = 3
                                                        C_input = True
                                                    End If
                                                    If CDbl(indexRow.C_askVol).ToString("#,##0.00") <> CDbl(price2).ToString("#,##0.00") Then
                                                        indexRow.C_askVol = price2
                                                        oGridList.TextMatrix(RowId, idx.C_AskVol) = price2
                                                        C_input = True
                                                    End If
                                                    If C_input = True Then
                                                        If CDbl(CDbl(indexRow.C_ask).ToString("#,##0.00")) = 0 Then
                                                            If CDbl(CDbl(indexRow.C_askVol).ToString("#,##0.00")) > 0 Then
                                                                indexRow.C_ask = price
                                                                oGridList.TextMatrix(RowId, idx.C_Ask) = CompareMP(indexRow.C_ask, CDbl(indexRow.C_askVol), InstrumentClassId, MarketCodeId)
                                                                ColumnId = 3
                                                                C_input = True
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                If C_input = True Then
                                                    ' The colour compares the message price with this
                                                    ' side's previous close and limits.
                                                    BgColor_ = Get_ForeColorValue(price, StrCompare_Prev, indexRow.C_Ceiling, indexRow.C_Floor)
                                                    oGridList.ForeColorMatrix(RowId, ColumnId) = BgColor_
                                                    PictureBox_data.Refresh()
                                                End If
                                            ElseIf BS = "P" Then

                                                If indexRow.P_prev = "0" OrElse indexRow.P_prev = "" Then
                                                    StrCompare_Prev = indexRow.P_prev
                                                Else
                                                    StrCompare_Prev = indexRow.P_prev
                                                End If
                                                If Prev = "B" Then


                                                    If CDbl(indexRow.P_bid).ToString("#,##0.00") <> CDbl(price).ToString("#,##0.00") Then
                                                        indexRow.P_bid = price
                                                        oGridList.TextMatrix(RowId, idx.P_Bid) = price
                                                        ColumnId = 10
                                                        C_input = True
                                                    End If
                                                    If CDbl(indexRow.P_bidVol).ToString("#,##0.00") <> CDbl(price2).ToString("#,##0.00") Then
                                                        indexRow.P_bidVol = price2
                                                        oGridList.TextMatrix(RowId, idx.P_BidVol) = price2
                                                        C_input = True

                                                    End If
                                                    If C_input = True Then
                                                        If CDbl(CDbl(indexRow.P_bid).ToString("#,##0.00")) = 0 Then
                                                            If CDbl(CDbl(indexRow.P_bidVol).ToString("#,##0.00")) > 0 Then
                                                                indexRow.P_bid = price
                                                                oGridList.TextMatrix(RowId, idx.P_Bid) = CompareMP(indexRow.P_bid, CDbl(indexRow.P_bidVol), InstrumentClassId, MarketCodeId)
                                                                ColumnId = 10
                                                                C_input = True
                                                            End If
                                                        End If
                                                    End If

                                                ElseIf Prev = "S" Then
                                                    If CDbl(indexRow.P_ask).ToString("#,##0.00") <> CDbl(price).ToString("#,##0.00") Then
                                                        indexRow.P_ask = price
                                                        oGridList.TextMatrix(RowId, idx.P_Ask) = price
                                                        ColumnId = 11
                                                        C_input = True
                                                    End If
                                                    If CDbl(indexRow.P_askVol).ToString("#,##0.00") <> CDbl(price2).ToString("#,##0.00") Then
                                                        indexRow.P_askVol = price2
                                                        oGridList.TextMatrix(RowId, idx.P_AskVol) = price2
                                                        C_input = True
                                                    End If
                                                    If C_input = True Then
                                                        If CDbl(CDbl(indexRow.P_ask).ToString("#,##0.00")) = 0 Then
                                                            If CDbl(CDbl(indexRow.P_askVol).ToString("#,##0.00")) > 0 Then
                                                                indexRow.P_ask = price
                                                                oGridList.TextMatrix(RowId, idx.P_Ask) = CompareMP(indexRow.P_ask, CDbl(indexRow.P_askVol), InstrumentClassId, MarketCodeId)
                                                                ColumnId = 11
                                                                C_input = True
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                                If C_input = True Then

                                                    BgColor_ = Get_ForeColorValue(price, StrCompare_Prev, indexRow.P_Ceiling, indexRow.P_Floor)
                                                    oGridList.ForeColorMatrix(RowId, ColumnId) = BgColor_
                                                    PictureBox_data.Refresh()
                                                End If
                                            End If
                                        End If
                                    End If

                                ElseIf sMsgType = "3P" Then   ' Send best bid and ask -----------------------------------
                                    ' For "3P" the price, quantity and side come from named fields
                                    ' instead of positions, and the steps otherwise match "5P".
                                    price = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.Price)
                                    price2 = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.Quantity)
                                    Prev = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.Side)


                                    RowId = indexRow.RowId

                                    If BS = "C" Then

                                        If indexRow.C_prev = "0" Or indexRow.C_prev = "" Then
                                            StrCompare_Prev = indexRow.C_prev
                                        Else
                                            StrCompare_Prev = indexRow.C_prev
                                        End If
                                        If Prev = "B" Then

                                            ColumnId = 2
                                            ' When the message time parses as a time, today's date
                                            ' plus that time becomes strTimeOfServer, which
                                            ' CompareMP later hands to oListMP. Only call-side
                                            ' messages update it.
                                            strSpBid = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.Time)
                                            If IsDate(strSpBid) Then
                                                strSpBid = Now.ToString("yyyy-MM-dd") & " " & strSpBid
                                                strTimeOfServer = strSpBid
                                            End If

                                            If CDbl(indexRow.C_bidVol).ToString("#,##0.00") <> CDbl(price2).ToString("#,##0.00") Then
                                                indexRow.C_bidVol = price2
                                                oGridList.TextMatrix(RowId, idx.C_BidVol) = price2
                                                C_input = True

                                            End If
                                            If CDbl(indexRow.C_bid).ToString("#,##0.00") <> CDbl(price).ToString("#,##0.00") Then
                                                indexRow.C_bid = price
                                                oGridList.TextMatrix(RowId, idx.C_Bid) = price
                                                ColumnId = 2
                                                C_input = True
                                            End If
                                            If C_input = True Then
                                                If CDbl(CDbl(indexRow.C_bid).ToString("#,##0.00")) = 0 Then
                                                    If CDbl(CDbl(indexRow.C_bidVol).ToString("#,##0.00")) > 0 Then
                                                        indexRow.C_bid = price
                                                        oGridList.TextMatrix(RowId, idx.C_Bid) = CompareMP(indexRow.C_bid, CDbl(indexRow.C_bidVol), InstrumentClassId, MarketCodeId)
                                                        ColumnId = 2
                                                        C_input = True
                                                    End If
                                                End If
                                            End If

                                        ElseIf Prev = "S" Then

                                            ColumnId = 3
                                            strSpBid = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3P.Time)
                                            If IsDate(strSpBid) Then
                                                strSpBid = Now.ToString("yyyy-MM-dd") & " " & strSpBid
                                                strTimeOfServer = strSpBid
                                            End If
                                            If CDbl(indexRow.C_ask).ToString("#,##0.00") <> CDbl(price).ToString("#,##0.00") Then
                                                indexRow.C_ask = price
                                                oGridList.TextMatrix(RowId, idx.C_Ask) = price
                                                ColumnId = 3
                                                C_input = True
                                            End If
                                            If CDbl(indexRow.C_askVol).ToString("#,##0.00") <> CDbl(price2).ToString("#,##0.00") Then
                                                indexRow.C_askVol = price2
                                                oGridList.TextMatrix(RowId, idx.C_AskVol) = price2
                                                C_input = True
                                            End If
                                            If C_input = True Then
                                                If CDbl(CDbl(indexRow.C_ask).ToString("#,##0.00")) = 0 Then
                                                    If CDbl(CDbl(indexRow.C_askVol).ToString("#,##0.00")) > 0 Then
                                                        indexRow.C_ask = price
                                                        oGridList.TextMatrix(RowId, idx.C_Ask) = CompareMP(indexRow.C_ask, CDbl(indexRow.C_askVol), InstrumentClassId, MarketCodeId)
                                                        ColumnId = 3
                                                        C_input = True
                                                    End If
                                                End If
                                            End If

                                        End If

                                        If C_input = True Then

                                            BgColor_ = Get_ForeColorValue(price, StrCompare_Prev, indexRow.C_Ceiling, indexRow.C_Floor)
                                            oGridList.ForeColorMatrix(RowId, ColumnId) = BgColor_
                                            PictureBox_data.Refresh()
                                        End If
                                    ElseIf BS = "P" Then

                                        If indexRow.P_prev = "0" OrElse indexRow.P_prev = "" Then
                                            StrCompare_Prev = indexRow.P_prev
                                        Else
                                            StrCompare_Prev = indexRow.P_prev
                                        End If

                                        If Prev = "B" Then

                                            ColumnId = 10
                                            If CDbl(indexRow.P_bid).ToString("#,##0.00") <> CDbl(price).ToString("#,##0.00") Then
                                                indexRow.P_bid = price
                                                oGridList.TextMatrix(RowId, idx.P_Bid) = price
                                                ColumnId = 10
                                                C_input = True
                                            End If
                                            If CDbl(indexRow.P_bidVol).ToString("#,##0.00") <> CDbl(price2).ToString("#,##0.00") Then
                                                indexRow.P_bidVol = price2
                                                oGridList.TextMatrix(RowId, idx.P_BidVol) = price2
                                                C_input = True
                                            End If
                                            If C_input = True Then

                                                If CDbl(CDbl(indexRow.P_bid).ToString("#,##0.00")) = 0 Then
                                                    If CDbl(CDbl(indexRow.P_bidVol).ToString("#,##0.00")) > 0 Then
                                                        indexRow.P_bid = price
                                                        oGridList.TextMatrix(RowId, idx.P_Bid) = CompareMP(indexRow.P_bid, CDbl(indexRow.P_bidVol), InstrumentClassId, MarketCodeId)
                                                        ColumnId = 10
                                                        C_input = True
                                                    End If
                                                End If
                                            End If

                                        ElseIf Prev = "S" Then
                                            ColumnId = 11
                                            If CDbl(indexRow.P_ask).ToString("#,##0.00") <> CDbl(price).ToString("#,##0.00") Then
                                                indexRow.P_ask = price
                                                oGridList.TextMatrix(RowId, idx.P_Ask) = price
                                                ColumnId = 11
                                                C_input = True
                                            End If
                                            If CDbl(indexRow.P_askVol).ToString("#,##0.00") <> CDbl(price2).ToString("#,##0.00") Then
                                                indexRow.P_askVol = price2
                                                oGridList.TextMatrix(RowId, idx.P_AskVol) = price2
                                                C_input = True
                                            End If
                                            If C_input = True Then
                                                If CDbl(CDbl(indexRow.P_ask).ToString("#,##0.00")) = 0 Then
                                                    If CDbl(CDbl(indexRow.P_askVol).ToString("#,##0.00")) > 0 Then
                                                        indexRow.P_ask = price
                                                        oGridList.TextMatrix(RowId, idx.P_Ask) = CompareMP(indexRow.P_ask, CDbl(indexRow.P_askVol), InstrumentClassId, MarketCodeId)
                                                        ColumnId = 11
                                                        C_input = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                        If C_input = True Then
                                            BgColor_ = Get_ForeColorValue(price, StrCompare_Prev, indexRow.P_Ceiling, indexRow.P_Floor)
                                            oGridList.ForeColorMatrix(RowId, ColumnId) = BgColor_
                                            PictureBox_data.Refresh()
                                        End If
                                    End If


                                ElseIf sMsgType = "3N" Then  '  Send Underlying 
                                    ' The settlement price is read first. When the message has
                                    ' more than 17 fields, a non-empty session id other than "SM"
                                    ' or "FS" zeroes it, and the two near-term strike fields are
                                    ' read as the new ceiling and floor.
                                    sngSettlement = 0
                                    sngCeiling = 0
                                    sngFloor = 0
                                    sngSettlement = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.UnderlyingSettlementPrice)

                                    If objMSG.GetFieldCount > 17 Then

                                        SessionId = objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.UnderlyingSessionId)
                                        If Not SessionId = "" Then
                                            If Not SessionId = "SM" Then
                                                If Not SessionId = "FS" Then
                                                    sngSettlement = 0

                                                End If
                                            End If
                                        End If

                                        sngCeiling = CDbl(mdlOption.ChkVal(objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.UnderlyingNearTermStrikePrice)))
                                        sngFloor = CDbl(mdlOption.ChkVal(objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.UnderlyingNearTermStrikePrice1)))

                                    End If
                                    RowId = indexRow.RowId

                                    ' Nothing changes on this row unless the settlement is
                                    ' positive.
                                    If sngSettlement > 0 Then
                                        If BS = "C" Then
                                            If indexRow.C_vol = "" Then
                                                indexRow.C_vol = "0.00"
                                            End If
                                            If indexRow.C_prev = "" Then
                                                indexRow.C_prev = "0.00"
                                            End If
                                            ' A limit is replaced only when the new value is
                                            ' positive, so a zero or missing field keeps the
                                            ' previous limit.
                                            If sngCeiling > 0 Then
                                                indexRow.C_Ceiling = sngCeiling
                                            End If
                                            If sngFloor > 0 Then
                                                indexRow.C_Floor = sngFloor
                                            End If
                                            If CDbl(indexRow.C_vol) > 0 Then
                                                If CDbl(indexRow.C_prev) > 0 Then
                                                    ' The change is settlement minus previous close,
                                                    ' formatted to two decimals. Example: settlement
                                                    ' 12.5 with previous 10 gives "2.50". Only rows with
                                                    ' traded volume and a previous close get a new
                                                    ' change.
                                                    chg = (sngSettlement - CDbl(indexRow.C_prev)).ToString("#,##0.00")
                                                    indexRow.C_chg = chg

                                                    oGridList.TextMatrix(RowId, idx.C_Chg) = chg
                                                    C_input = True
                                                    If C_input = True Then

                                                        VolChgColor = GetChg_ForeColorValue(indexRow.C_chg, indexRow.C_vol)
                                                        PriceColor = GetLast_ForeColorValue(indexRow.C_chg, indexRow.C_vol, indexRow.C_prev, indexRow.C_last, indexRow.C_Ceiling, indexRow.C_Floor)


                                                        oGridList.ForeColorMatrix(RowId, idx.C_Last) = PriceColor
                                                        oGridList.ForeColorMatrix(RowId, idx.C_Chg) = VolChgColor
                                                        PictureBox_data.Refresh()
                                                    End If
                                                End If
                                            End If
                                        ElseIf BS = "P" Then

                                            If indexRow.P_vol = "" Then
                                                indexRow.P_vol = "0.00"
                                            End If
                                            If indexRow.P_prev = "" Then
                                                indexRow.P_prev = "0.00"
                                            End If

                                            If sngCeiling > 0 Then
                                                indexRow.P_Ceiling = sngCeiling
                                            End If

                                            If sngFloor > 0 Then
                                                indexRow.P_Floor = sngFloor
                                            End If


                                            If CDbl(indexRow.P_vol) > 0 Then
                                                If CDbl(indexRow.P_prev) > 0 Then
                                                    chg = (sngSettlement - CDbl(indexRow.P_prev)).ToString("#,##0.00")
                                                    indexRow.P_chg = chg

                                                    oGridList.TextMatrix(RowId, idx.P_Chg) = chg
                                                    C_input = True
                                                    If C_input = True Then

                                                        VolChgColor = GetChg_ForeColorValue(indexRow.P_chg, indexRow.P_vol)
                                                        PriceColor = GetLast_ForeColorValue(indexRow.P_chg, indexRow.P_vol, indexRow.P_prev, indexRow.P_last, indexRow.P_Ceiling, indexRow.P_Floor)


                                                        oGridList.ForeColorMatrix(RowId, idx.P_Last) = PriceColor
                                                        oGridList.ForeColorMatrix(RowId, idx.P_Chg) = VolChgColor
                                                        PictureBox_data.Refresh()
                                                    End If
                                                End If
                                            End If

                                        End If

                                    End If
                                ElseIf sMsgType = "3X" Then   '-Best bid and Ask nearterm ------------------------------------

                                    ' Unlike "3N", these limits are stored even when they are 0.
                                    ' For calls only the last-price colour is recomputed; for puts
                                    ' the change colour is recomputed as well.
                                    sngCeiling = CDbl(mdlOption.ChkVal(objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3X.NearTermStrikePrice)))
                                    sngFloor = CDbl(mdlOption.ChkVal(objMSG.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3X.NearTermStrikePrice1)))
                                    RowId = indexRow.RowId

                                    If BS = "C" Then

                                        indexRow.C_Ceiling = sngCeiling
                                        indexRow.C_Floor = sngFloor

                                        PriceColor = GetLast_ForeColorValue(indexRow.C_chg, indexRow.C_vol, indexRow.C_prev, indexRow.C_last, indexRow.C_Ceiling, indexRow.C_Floor)
                                        oGridList.ForeColorMatrix(RowId, idx.C_Last) = PriceColor
                                        PictureBox_data.Refresh()

                                    ElseIf BS = "P" Then

                                        indexRow.P_Ceiling = sngCeiling
                                        indexRow.P_Floor = sngFloor

                                        VolChgColor = GetChg_ForeColorValue(indexRow.P_chg, indexRow.P_vol)
                                        PriceColor = GetLast_ForeColorValue(indexRow.P_chg, indexRow.P_vol, indexRow.P_prev, indexRow.P_last, indexRow.P_Ceiling, indexRow.P_Floor)
                                        oGridList.ForeColorMatrix(RowId, idx.P_Last) = PriceColor
                                        oGridList.ForeColorMatrix(RowId, idx.P_Chg) = VolChgColor
                                        PictureBox_data.Refresh()

                                    End If

                                End If
                            End If
                        End If
                    End If
                End If

                ' The message object is dropped only on this branch; the others let it go out of
                ' scope at the end of the method.
                objMSG = Nothing
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Adds one row to GridName from a "|"-separated string. Type 0 writes a bold header row and
    ''' applies the header colours and border; any other type adds a data row through AddItem and
    ''' styles each cell from obj. obj.RowId is set first, and SetMoneyLineColor, SetFontColor and
    ''' DataIn use it to find a strike's row. Data rows need obj.
    ''' </summary>
    Private Sub DrawRow(ByRef GridName As clsGridList.clsGridList, ByVal str As String, ByVal type As Integer, Optional ByRef obj As SeriesPrice = Nothing)
        Try

            Dim Arrstr() As String = str.Split("|")
            ' Rows are numbered from 1, so an empty grid gets row 1.
            Dim RowId As Integer = GridName.Rows + 1
            Dim Prev As String
            Dim BidColor As Color
            Dim AskColor As Color
            Dim PriceVolChgColor As Color
            Dim PriceColor As Color
            Dim i As Integer

            If Not obj Is Nothing Then
                obj.RowId = RowId
            End If

            If type = 0 Then ' header column 
                GridName.AddItem("")
                For i = 0 To UBound(Arrstr)
                    GridName.TextMatrix(RowId, i + 1) = Arrstr(i)
                    GridName.FontBoldMatrix(RowId, i + 1) = True
                Next
                GridName.ForeColor = m_HeaderForeColor
                GridName.BackColor = m_HeaderBackColor

                GridName.Border = True
                GridName.BorderColor = m_GridColor
                Exit Sub
            End If

            ' AddItem appends to oGridList; GetAllMyListValues draws data rows only into that
            ' grid.
            AddItem()


            ' Refreshed before the loop so the strike-column test below uses the current column.
            m_SP_Col = idx.SPrice
            For i = 0 To UBound(Arrstr)
                Prev = "0"

                ' Bid and ask cells are underlined only when trading is on, matching the
                ' single-click SendBidOff in PictureBox_data_MouseDown; this is rewritten on each
                ' of the 15 passes.
                If bTradingTfex = True Then
                    GridName.TextUnderlineMatrix(RowId, 2) = True
                    GridName.TextUnderlineMatrix(RowId, 3) = True
                    GridName.TextUnderlineMatrix(RowId, 10) = True
                    GridName.TextUnderlineMatrix(RowId, 11) = True
                Else
                    GridName.TextUnderlineMatrix(RowId, 2) = False
                    GridName.TextUnderlineMatrix(RowId, 3) = False
                    GridName.TextUnderlineMatrix(RowId, 10) = False
                    GridName.TextUnderlineMatrix(RowId, 11) = False
                End If

                ' An empty bid or ask with resting volume shows CompareMP's label, and a zero
                ' previous close shows "N/A" for change; every other cell takes its text from the
                ' string.
                If i + 1 = 2 AndAlso obj.C_bid = 0 AndAlso obj.C_bidVol > 0 Then
                    GridName.TextMatrix(RowId, idx.C_Bid) = CompareMP(obj.C_bid, CDbl(obj.C_bidVol), InstrumentClassId, MarketCodeId)
                ElseIf i + 1 = 3 AndAlso obj.C_ask = 0 AndAlso obj.C_askVol > 0 Then
                    GridName.TextMatrix(RowId, idx.C_Ask) = CompareMP(obj.C_ask, CDbl(obj.C_askVol), InstrumentClassId, MarketCodeId)
                ElseIf i + 1 = 6 AndAlso obj.C_prev = 0 Then
                    GridName.TextMatrix(RowId, idx.C_Chg) = "N/A"
                ElseIf i + 1 = 10 AndAlso obj.P_bid = 0 AndAlso obj.P_bidVol > 0 Then
                    GridName.TextMatrix(RowId, idx.P_Bid) = CompareMP(obj.P_bid, CDbl(obj.P_bidVol), InstrumentClassId, MarketCodeId)
                ElseIf i + 1 = 11 AndAlso obj.P_ask = 0 AndAlso obj.P_askVol > 0 Then
                    GridName.TextMatrix(RowId, idx.P_Ask) = CompareMP(obj.P_ask, CDbl(obj.P_askVol), InstrumentClassId, MarketCodeId)
                ElseIf i + 1 = 14 AndAlso obj.P_prev = 0 Then
                    GridName.TextMatrix(RowId, idx.P_Chg) = "N/A"
                Else
                    GridName.TextMatrix(RowId, i + 1) = Arrstr(i)
                End If

                ' i is zero-based, so i = m_SP_Col - 1 is the strike column, drawn bold, centred
                ' and in the strike colours.
                If i = m_SP_Col - 1 Then
                    GridName.BackColorMatrix(RowId, i + 1) = m_StrickPriceBgColor
                    GridName.ForeColorMatrix(RowId, i + 1) = m_StrickPriceFontColor
                    GridName.FontBoldMatrix(RowId, i + 1) = True
                    GridName.TextAlignMatrix(RowId, i + 1) = clsGridList.TextAlign.TextAlignCenter
                Else
                    Select Case i
                        ' Zero-based 0, 3, 6, 8, 11 and 14 are grid columns 1, 4, 7, 9, 12 and 15:
                        ' the volume columns.
                        Case 0, 3, 6, 8, 11, 14
                            GridName.ForeColorMatrix(RowId, i + 1) = m_VolumnColor
                            GridName.TextAlignMatrix(RowId, i + 1) = clsGridList.TextAlign.TextAlignRight

                        Case Else

                            ' Call price cells (columns 2, 3, 5 and 6) take colours from the call
                            ' fields; all four colours are computed, and the one matching the
                            ' column is used.
                            If i = 1 OrElse i = 2 OrElse i = 4 OrElse i = 5 Then
                                If obj.C_prev = "0" Then
                                    Prev = obj.C_prev
                                Else
                                    Prev = obj.C_prev
                                End If
                                BidColor = Get_ForeColorValue(obj.C_bid, Prev, obj.C_Ceiling, obj.C_Floor)
                                AskColor = Get_ForeColorValue(obj.C_ask, Prev, obj.C_Ceiling, obj.C_Floor)
                                PriceVolChgColor = GetChg_ForeColorValue(obj.C_chg, obj.C_vol)
                                PriceColor = GetLast_ForeColorValue(obj.C_chg, obj.C_vol, obj.C_prev, obj.C_last, obj.C_Ceiling, obj.C_Floor)
                                If i = 1 Then
                                    GridName.ForeColorMatrix(RowId, i + 1) = BidColor
                                ElseIf i = 2 Then
                                    GridName.ForeColorMatrix(RowId, i + 1) = AskColor
                                ElseIf i = 4 Then
                                    GridName.ForeColorMatrix(RowId, i + 1) = PriceColor
                                ElseIf i = 5 Then
                                    GridName.ForeColorMatrix(RowId, i + 1) = PriceVolChgColor
                                End If
                            ElseIf i = 9 OrElse i = 10 OrElse i = 12 OrElse i = 13 Then
                                If obj.P_prev = "0" Then
                                    Prev = obj.P_prev
                                Else
                                    Prev = obj.P_prev
                                End If

                                BidColor = Get_ForeColorValue(obj.P_bid, Prev, obj.P_Ceiling, obj.P_Floor)
                                AskColor = Get_ForeColorValue(obj.P_ask, Prev, obj.P_Ceiling, obj.P_Floor)
                                PriceVolChgColor = GetChg_ForeColorValue(obj.P_chg, obj.P_vol)
                                PriceColor = GetLast_ForeColorValue(obj.P_chg, obj.P_vol, obj.P_prev, obj.P_last, obj.P_Ceiling, obj.P_Floor)
                                If i = 9 Then
                                    GridName.ForeColorMatrix(RowId, i + 1) = BidColor
                                ElseIf i = 10 Then
                                    GridName.ForeColorMatrix(RowId, i + 1) = AskColor
                                ElseIf i = 12 Then
                                    GridName.ForeColorMatrix(RowId, i + 1) = PriceColor
                                ElseIf i = 13 Then
                                    GridName.ForeColorMatrix(RowId, i + 1) = PriceVolChgColor

                                End If
                            End If
                            GridName.TextAlignMatrix(RowId, i + 1) = clsGridList.TextAlign.TextAlignRight
                    End Select
                End If

            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Runs once, since bReLoad blocks a second run. It builds 15 columns on both grids from
    ''' percentages of the current width, draws the header row and applies the stored appearance.
    ''' Then it asks wsDesc for the lookup tables; the quote request waits for that reply, whose
    ''' handler calls GetWebService.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not m_Loaded AndAlso Not bReLoad Then
                bReLoad = True
                m_ArrTextColumn = m_MinFontColumn.Split("|")
                ' Width 0 so the first layout uses the full control width; SetScroll gives the bar
                ' a width once rows overflow the panel.
                VScrollBar1.Width = 0
                ' Example: a 1000-pixel control gives round(6.5 × 1000 / 100) = 65 pixels per
                ' ordinary column.
                Dim ColWidth As Long = CLng(Math.Round(((col_Width * Me.Width) - VScrollBar1.Width) / 100))
                oGridList_Header.gDC = Graphics.FromHwnd(PictureBox_Header.Handle)


                oGridList_Header.AddColumn("CallBidVol", CType(ColWidth, Single))
                oGridList_Header.AddColumn("CallBid", CType(ColWidth, Single))
                oGridList_Header.AddColumn("CallAsk", CType(ColWidth, Single))
                oGridList_Header.AddColumn("CallAskVol", CType(ColWidth, Single))

                oGridList_Header.AddColumn("CallLast", CType(ColWidth, Single))
                ' The call change column starts at 6 percent, while the put change column starts
                ' at the ordinary width; Resize_PictureBox gives both the 6 percent later.
                oGridList_Header.AddColumn("CallChg", CType(Math.Round((col_ChgWidth * (Me.Width - VScrollBar1.Width)) / 100), Single))

                oGridList_Header.AddColumn("CallVol", CType(ColWidth, Single))
                oGridList_Header.AddColumn("StrickPrice", CType(Math.Round((col_StrickWidth * (Me.Width - VScrollBar1.Width)) / 100), Single))

                oGridList_Header.AddColumn("PutBidVol", CType(ColWidth, Single))
                oGridList_Header.AddColumn("PutBid", CType(ColWidth, Single))
                oGridList_Header.AddColumn("PutAsk", CType(ColWidth, Single))
                oGridList_Header.AddColumn("PutAskVol", CType(ColWidth, Single))
                oGridList_Header.AddColumn("PutLast", CType(ColWidth, Single))
                oGridList_Header.AddColumn("PutChg", CType(ColWidth, Single))
                oGridList_Header.AddColumn("PutVol", CType(ColWidth, Single))

                oGridList_Header.ColumnHeaderVisible = False

                ' Header labels, one per column, drawn as header row 1 with type 0.
                DrawRow(oGridList_Header, "B.Vol|Bid|Ask|A.Vol|Last|Chg|Vol|S.Price|B.Vol|Bid|Ask|A.Vol|Last|Chg|Vol", 0)

                oGridList.AddColumn("CallBidVol", CType(ColWidth, Single))
                oGridList.AddColumn("CallBid", CType(ColWidth, Single))
                oGridList.AddColumn("CallAsk", CType(ColWidth, Single))
                oGridList.AddColumn("CallAskVol", CType(ColWidth, Single))
                oGridList.AddColumn("CallLast", CType(ColWidth, Single))
                oGridList.AddColumn("CallChg", CType(Math.Round((col_ChgWidth * (Me.Width - VScrollBar1.Width)) / 100), Single))
                oGridList.AddColumn("CallVol", CType(ColWidth, Single))
                oGridList.AddColumn("StrickPrice", CType(Math.Round((col_StrickWidth * (Me.Width - VScrollBar1.Width)) / 100), Single))

                oGridList.AddColumn("PutBidVol", CType(ColWidth, Single))
                oGridList.AddColumn("PutBid", CType(ColWidth, Single))
                oGridList.AddColumn("PutAsk", CType(ColWidth, Single))
                oGridList.AddColumn("PutAskVol", CType(ColWidth, Single))
                oGridList.AddColumn("PutLast", CType(ColWidth, Single))
                oGridList.AddColumn("PutChg", CType(ColWidth, Single))
                oGridList.AddColumn("PutVol", CType(ColWidth, Single))
                oGridList.ColumnHeaderVisible = False
                ' Each grid draws through a Graphics taken from its own picture box.
                oGridList.gDC = Graphics.FromHwnd(PictureBox_data.Handle)

                GroupBox_title.Width = PictureBox_data.Width + VScrollBar1.Width
                initialAutoComplete()
                Call SetBgColor()
                Call SetGridColor()
                ' Font size and name are applied here so minimum widths exist before the first
                ' Resize_PictureBox.
                Call SetFontSize()
                Call SetFontName()
                Call SetBgToolStripColor()
                Call SetFontToolStripColor()
                RaiseEvent StartGetWS("", "TFEX")
                ' Closed while the lookup request runs, so a Series change in the meantime cannot
                ' send a quote request first.
                FlagGetWs = False
                ' The lookup reply handler fills dictClassId and dictMarketId, reopens FlagGetWs
                ' and requests the quote board for m_Series.
                wsDesc.ReturnValueAsync(KeyAuth, "0046", "")
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)

        Finally
            ' m_Loaded is set even when setup failed, so later setters will try to repaint.
            m_Loaded = True
            PictureBox_data.Refresh()

        End Try

    End Sub

    Private Sub wcTFEXOptionQuote_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    ''' <summary>
    ''' Formats the expiry as day/month/two-digit year when it parses as a date under the current
    ''' culture; otherwise returns an empty string.
    ''' </summary>
    Private Function GetDateExpire(ByVal name As String, ByVal expire_date As String) As String
        Dim mm As String = ""
        Dim yyyy As String = ""
        Dim dd As String = ""
        Dim ret_date As String = ""
        Try
            If IsDate(expire_date) Then
                ret_date = CDate(expire_date).ToString("dd/MM/yy")


            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
        Return ret_date
    End Function
    ''' <summary>
    ''' Lays out the title bar: widths follow the control, the label texts combine the formatted
    ''' expiry and the days left, and SetMinLableWidth sizes them before they are placed.
    ''' </summary>
    Private Sub Initial_ShowObject()
        Try
            Dim name As String = ""
            Panel_data.Width = (Me.Width)
            PictureBox_Header.Width = Me.Width


            oGridList.gDC = Graphics.FromHwnd(PictureBox_data.Handle)
            GroupBox_title.Width = (PictureBox_data.Width + VScrollBar1.Width)
            name = GetDateExpire(m_Series, m_ExpireDate)
            lb_CallInfo.Text = name + " Calls  " + CType(m_RemainDate, String) + " Days to expiration "
            lb_PutInfo.Text = name + " Puts  " + CType(m_RemainDate, String) + " Days to expiration "

            Call SetMinLableWidth()
            ' The call label's right edge sits at the end of the call change column: six ordinary
            ' columns plus one change column. Example: a 1000-pixel title gives 6 × 65 + 60 = 450,
            ' so a 200-pixel label starts at 250.
            lb_CallInfo.Left = CInt(Math.Round((col_Width * GroupBox_title.Width) / 100 * (EndCall_Col - 1) + ((col_ChgWidth * GroupBox_title.Width) / 100 * 1) - lb_CallInfo.Width))
            ' The put label is right-aligned to the title edge, less the scroll bar width.
            lb_PutInfo.Left = CInt(GroupBox_title.Width - (lb_PutInfo.Width) - VScrollBar1.Width)


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Stacks the data panel under the header and decides whether the scroll bar is needed. When
    ''' rows times row height exceed the panel, the bar gets width 18; otherwise it collapses to
    ''' width 0 and the grid starts at row 1. Nothing changes in the bar when there are no rows.
    ''' </summary>
    Private Sub SetScroll()
        Try
            Dim heightGrid As Long = 0
            Dim maxvalue As Long
            Dim LargeChange As Byte = 0
            Dim valueHeightRowGrid As Long = 0
            Dim CountRowsOfHeightPictureData As Long = 0
            Dim CountRowGrid As Long = 0
            PictureBox_Header.Height = CInt(oGridList_Header.Height)
            Panel_data.Top = (PictureBox_Header.Top + PictureBox_Header.Height)
            VScrollBar1.Top = PictureBox_Header.Top
            Panel_data.Height = (Me.Height) - (Panel_data.Top)
            If oGridList.Rows > 0 Then
                heightGrid = oGridList.Rows * oGridList.RowHeight
                If heightGrid > Panel_data.Height Then
                    valueHeightRowGrid = oGridList.RowHeight
                    CountRowGrid = oGridList.Rows
                    ' Assigning to Long rounds the quotient, so a partly visible row can count as
                    ' visible.
                    CountRowsOfHeightPictureData = (CType(Panel_data.Height, Double)) / (CType(valueHeightRowGrid, Double))
                    maxvalue = (CountRowGrid - CountRowsOfHeightPictureData)
                    ' Example: 30 rows of 20 pixels in a 400-pixel panel shows 20 rows, so 10 do
                    ' not fit and Maximum becomes 10 plus LargeChange. A scroll bar reaches at
                    ' most Maximum minus LargeChange plus 1, here 11, and StartRow 11 shows rows
                    ' 11 to 30.
                    LargeChange = (maxvalue + VScrollBar1.LargeChange)

                    VScrollBar1.Width = 18
                    VScrollBar1.Height = (Me.Height) - (PictureBox_Header.Top)
                    VScrollBar1.Minimum = 1
                    VScrollBar1.Maximum = LargeChange

                Else
                    VScrollBar1.Width = 0
                    oGridList.StartRow = 1

                End If
            End If

            ' Only a visible bar narrows the header and panel; when it collapses,
            ' Resize_PictureBox restores their widths.
            If VScrollBar1.Width > 0 Then
                PictureBox_Header.Width = (Me.Width) - (VScrollBar1.Width + 1)
                Panel_data.Width = (Me.Width) - (VScrollBar1.Width + 1)
                VScrollBar1.Left = (Me.Width) - (VScrollBar1.Width)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Fits the 15 column widths to the control. The first pass gives each column its percentage of
    ''' the header width, never below its measured minimum, and sums them. If the sum falls short,
    ''' the strike column takes the gap; if it plus the scroll bar exceeds the control, the strike
    ''' column gives up the excess. Example: 1010 pixels without a bar gives 12 × 66 + 2 × 61 + 101
    ''' = 1015, so the strike column drops to 96.
    ''' </summary>
    Private Sub Resize_PictureBox()
        Try
            Dim iNum As Byte = 0
            Dim Col_i As Byte = 0
            Dim sngColumnWidth As Long = 0
            Dim sum_width As Double
            PictureBox_Header.Width = Me.Width - VScrollBar1.Width
            Panel_data.Width = PictureBox_Header.Width
            ' A new Graphics is taken each time, since the picture box may have been resized.
            oGridList.gDC = Graphics.FromHwnd(PictureBox_data.Handle)
            oGridList.Width = PictureBox_Header.Width
            sum_width = 0

            For iNum = 0 To Total_Col - 1
                Col_i = 1 + iNum
                If Col_i = 8 Then
                    sngColumnWidth = CLng(Math.Round(col_StrickWidth * PictureBox_Header.Width / 100))
                ElseIf Col_i = 6 Or Col_i = 14 Then
                    sngColumnWidth = CLng(Math.Round(col_ChgWidth * PictureBox_Header.Width / 100))
                Else
                    sngColumnWidth = CLng(Math.Round(col_Width * PictureBox_Header.Width / 100))
                End If

                ' iNum is the zero-based index into the minimums, while Col_i is the one-based
                ' grid column.
                If sngColumnWidth < m_ArrMinWidthColumn(iNum) Then sngColumnWidth = m_ArrMinWidthColumn(iNum)
                sum_width += sngColumnWidth
                oGridList_Header.ColumnWidth(Col_i) = sngColumnWidth
                oGridList.ColumnWidth(Col_i) = sngColumnWidth
            Next


            If sum_width < (Me.Width - VScrollBar1.Width) Then
                Dim n As Integer = 0
                Dim column As Long = 0
                Dim count As Integer = 0
                Do
                    n = count + 1
                    If n = 8 Then
                        ' The strike column gets its percentage plus the leftover width; the other
                        ' columns are recomputed exactly as in the first pass.
                        column = CLng(Math.Round(col_StrickWidth * PictureBox_Header.Width / 100) + ((Me.Width) - VScrollBar1.Width - sum_width))
                    ElseIf n = 6 Or n = 14 Then
                        column = Math.Round(col_ChgWidth * PictureBox_Header.Width / 100)
                    ElseIf n = 7 Then
                        column = CLng(Math.Round(col_Width * PictureBox_Header.Width / 100))
                    Else
                        column = CLng(Math.Round(col_Width * PictureBox_Header.Width / 100))
                    End If

                    If column < m_ArrMinWidthColumn(count) Then column = m_ArrMinWidthColumn(count)

                    oGridList_Header.ColumnWidth(n) = column
                    oGridList.ColumnWidth(n) = column

                    count = count + 1
                Loop Until count > 14

            ElseIf (sum_width + VScrollBar1.Width) > (Me.Width) Then

                Dim n As Integer = 0
                Dim column As Long = 0
                Dim count As Integer = 0
                Do
                    n = count + 1
                    If n = 8 Then
                        ' The strike column loses the excess over the control width; the other
                        ' columns again get their first-pass widths.
                        column = CLng(Math.Round((col_StrickWidth * PictureBox_Header.Width / 100)) - (((VScrollBar1.Width + sum_width) - (Me.Width))))
                    ElseIf n = 6 Or n = 14 Then
                        column = CLng(Math.Round(col_ChgWidth * PictureBox_Header.Width / 100))
                    ElseIf n = 7 Then
                        column = CLng(Math.Round(col_Width * PictureBox_Header.Width / 100))
                    Else
                        column = CLng(Math.Round(col_Width * PictureBox_Header.Width / 100))
                    End If

                    If column < m_ArrMinWidthColumn(count) Then column = m_ArrMinWidthColumn(count)

                    oGridList_Header.ColumnWidth(n) = column
                    oGridList.ColumnWidth(n) = column
                    count = count + 1
                Loop Until count > 14

            End If

            PictureBox_Header.Refresh()
            PictureBox_data.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    Public Delegate Sub DelGetDC()
    ''' <summary>
    ''' Replaces both grids' Graphics with fresh ones from their picture boxes, disposing the old
    ''' ones; GetDC runs this on the UI thread.
    ''' </summary>
    Private Sub DelegateGetDC()
        Try

            If oGridList_Header.gDC IsNot Nothing Then oGridList_Header.gDC.Dispose()
            oGridList_Header.gDC = Graphics.FromHwnd(PictureBox_Header.Handle)
            If oGridList.gDC IsNot Nothing Then oGridList.gDC.Dispose()
            oGridList.gDC = Graphics.FromHwnd(PictureBox_data.Handle)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Control.Invoke runs DelegateGetDC on the thread that owns the control's handle and waits for
    ''' it, so callers on timer or network threads get Graphics created on the UI thread. Invoke
    ''' throws, and the error is logged, when the control has no handle yet.
    ''' </summary>
    Private Sub GetDC()
        Try
            Me.Invoke(New DelGetDC(AddressOf DelegateGetDC))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Parses reply field 0 into a new SortedList of SeriesPrice keyed by strike. Records are
    ''' separated by "#" and fields by ";", with field 1 the strike. Two consecutive records with
    ''' the same strike become one SeriesPrice; a lone record gets an empty second part. Any
    ''' exception leaves m_CompleteAddData False, so the caller keeps the old board.
    ''' </summary>
    Private Sub AddData()
        Dim arrmain() As String
        Try
            Dim sarr() As String = Nothing
            Dim sarrColNext() As String = Nothing
            Dim i As Integer = 0
            Dim sproperty As Integer = 0
            Dim sd As SeriesPrice = Nothing
            Dim sortList As SortedList = New SortedList

            If sortList.Count > 0 Then sortList.Clear()

            If Not m_ArrWsMsg(0) = "" Then
                Me.o_QuotePrice = New Table_QuoteData
                arrmain = m_ArrWsMsg(0).Split("#")
                sproperty = 1
                For i = 0 To UBound(arrmain)
                    sarr = arrmain(i).Split(";")
                    ' sarrColNext is the following record, or Nothing at the end, so the last
                    ' record is never paired forward.
                    If i + 1 <= UBound(arrmain) Then
                        sarrColNext = arrmain(i + 1).Split(";")
                    Else
                        sarrColNext = Nothing
                    End If


                    If Not sarr Is Nothing AndAlso Not sarrColNext Is Nothing AndAlso CDbl(sarr(1)) = CDbl(sarrColNext(1)) Then
                        ' Example: "a;950;…#b;950;…#c;975;…" gives two rows, 950 built from both
                        ' records with sproperty 1 and 975 alone with sproperty 2. A third record
                        ' with the same strike makes SortedList.Add throw, which abandons the
                        ' parse.
                        sd = New SeriesPrice(arrmain(i), arrmain(i + 1), sproperty)
                        sortList.Add(CDbl(sarr(1)), sd)
                        ' Skips the partner record so it is not added again under the same key.
                        i = i + 1
                        sproperty = sproperty + 1
                    Else
                        sd = New SeriesPrice(arrmain(i), "", sproperty)
                        sortList.Add(CDbl(sarr(1)), sd)

                        sproperty = sproperty + 1

                    End If
                Next
                If IsNumeric(m_ArrWsMsg(2)) Then
                    ' CInt rounds a fractional value to the nearest whole number, with ties to
                    ' even, so the ATM key is always a whole strike.
                    m_ATM = CInt(m_ArrWsMsg(2))
                Else
                    m_ATM = 0
                End If

                m_ExpireDate = m_ArrWsMsg(1)
                ' Field 3 must be numeric; otherwise CInt throws and the parse ends before the
                ' table is published.
                m_RemainDate = CInt(m_ArrWsMsg(3))

                ' Only now do the table and the completion flag change, after everything above has
                ' parsed.
                o_QuotePrice.QuoteTable = sortList
                m_CompleteAddData = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Raises SendErrorMsg with the message and stack trace. Callers pass the declaring type, so
    ''' the first argument names the class rather than the method.
    ''' </summary>
    Public Sub AddErrorToLog(ByVal method_name As String, ByVal ex As Exception)

        RaiseEvent SendErrorMsg(method_name, ex.Message & ", " & GetErrorLineNumber(ex))

    End Sub
    ''' <summary>
    ''' Returns the full stack trace, with file and line details when symbol files are available; if
    ''' building it fails the result is an empty string.
    ''' </summary>
    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim ret_val As String = ""

        Try

            Dim st As StackTrace = New StackTrace(oEx, True)
            ret_val = st.ToString.Trim

        Catch ex As Exception

        End Try
        Return ret_val
    End Function
    ''' <summary>
    ''' Removes every data row, then redraws from tmp_SortList and refits the layout. Rows are
    ''' removed from the last one down, so each number passed to RemoveItem still exists when it is
    ''' removed.
    ''' </summary>
    Private Sub ShowData()

        Dim indexRow As Byte
        ' Byte counters limit a redraw to 255 rows.
        Dim rowcount As Byte
        Dim numbOfRowGrid As Byte
        Try
            indexRow = 0
            rowcount = 0
            numbOfRowGrid = 0
            numbOfRowGrid = oGridList.Rows
            If numbOfRowGrid > 0 Then
                For indexRow = 0 To numbOfRowGrid - 1
                    oGridList.RemoveItem(numbOfRowGrid - indexRow)
                Next
            End If

            rowcount = tmp_SortList.Count
            If rowcount > 0 Then
                ' Raised before drawing, so a handler that sets TimeServer affects the labels
                ' CompareMP produces during this draw.
                RaiseEvent GetDateTimeServer()
                Call GetAllMyListValues(tmp_SortList)
                Call SetScroll()
                Call Resize_PictureBox()
                ' Starts the view at the first row for the new series.
                oGridList.StartRow = 1

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub
    ''' <summary>
    ''' Draws rows in ascending strike order; DrawRow numbers them 1, 2, 3 and so on, so grid row n
    ''' holds list index n-1.
    ''' </summary>
    Public Sub GetAllMyListValues(ByVal myList As SortedList)
        Dim i As Integer
        Dim sd As SeriesPrice

        For i = 0 To myList.Count - 1
            sd = New SeriesPrice
            sd = myList.GetByIndex(i)

            Call DrawRow(Me.oGridList, sd.strSeriesPrice, 1, sd)

        Next i


    End Sub

    ''' <summary>
    ''' Any mouse button on the header raises OpenWith for the whole series.
    ''' </summary>
    Private Sub PictureBox_Header_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Header.MouseDown
        If Not Me.oGridList Is Nothing Then
            RaiseEvent OpenWith(m_Series)
        End If
    End Sub
    ''' <summary>
    ''' The header grid draws itself onto the Graphics of the paint event.
    ''' </summary>
    Private Sub PictureBox_Header_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox_Header.Paint
        oGridList_Header.DrawColumns(e.Graphics)
        oGridList_Header.DrawRows(e.Graphics)

    End Sub
    ''' <summary>
    ''' OnMouseDown turns the point into RowSel and ColSel and returns False off the grid. A left
    ''' double-click on a bid, ask or their volumes raises OpenBidOffPVol with the series, side
    ''' letter and integer strike; on a last or change cell it raises DoubleClickColumn. Example:
    ''' series "ABCDEF" with strike cell "950.00" sends "ABCDEFC950" for a call bid.
    ''' </summary>
    Private Sub PictureBox_data_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_data.MouseDoubleClick
        Try
            If Not oGridList.OnMouseDown(e.X, e.Y) Then Exit Sub
            Dim WhatSend As String = ""

            Dim RowId As Byte = oGridList.RowSel
            Dim ColId As Byte = oGridList.ColSel
            If RowId > 0 Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    Select Case ColId
                        Case idx.C_BidVol, idx.C_AskVol
                            WhatSend = m_Series & "C" & CInt(oGridList.TextMatrix(RowId, idx.SPrice))
                            If WhatSend = "" Then Exit Select
                            RaiseEvent OpenBidOffPVol(WhatSend)
                        Case idx.P_BidVol, idx.P_AskVol
                            WhatSend = m_Series & "P" & CInt(oGridList.TextMatrix(RowId, idx.SPrice))
                            If WhatSend = "" Then Exit Select
                            RaiseEvent OpenBidOffPVol(WhatSend)
                        Case idx.C_Bid, idx.C_Ask
                            WhatSend = m_Series & "C" & CInt(oGridList.TextMatrix(RowId, idx.SPrice))
                            If WhatSend = "" Then Exit Select
                            RaiseEvent OpenBidOffPVol(WhatSend)
                        Case idx.P_Bid, idx.P_Ask
                            WhatSend = m_Series & "P" & CInt(oGridList.TextMatrix(RowId, idx.SPrice))
                            If Not WhatSend = "" Then
                                RaiseEvent OpenBidOffPVol(WhatSend)
                            End If
                        Case Else
                    End Select
                End If
            End If
            ' m_Series is normalised again before the second symbol is built.
            m_Series = CheckSeriesLength(m_Series)
            If RowId > 0 Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If ColId = idx.C_Last OrElse ColId = idx.C_Chg Then
                        WhatSend = m_Series & "C" & CInt(oGridList.TextMatrix(RowId, idx.SPrice))
                        RaiseEvent DoubleClickColumn(WhatSend, RowId, ColId)
                    ElseIf ColId = idx.P_Last OrElse ColId = idx.P_Chg Then
                        WhatSend = m_Series & "P" & CInt(oGridList.TextMatrix(RowId, idx.SPrice))
                        RaiseEvent DoubleClickColumn(WhatSend, RowId, ColId)
                    Else
                        Exit Sub
                    End If
                End If

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Painting sets m_Loaded, so the first paint of the data box counts as loaded even before
    ''' LoadControl.
    ''' </summary>
    Private Sub PictureBox_data_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox_data.Paint

        oGridList.DrawColumns(e.Graphics)
        oGridList.DrawRows(e.Graphics)
        m_Loaded = True

    End Sub
    ''' <summary>
    ''' Scrolling needs no handling here; ValueChanged moves the grid.
    ''' </summary>
    Private Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        Try

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the text for an empty bid or ask cell. When the value is 0 and volume is positive,
    ''' the label comes from dictDisplayMP through the instrument class id, falling back to the
    ''' market code id; with no dictDisplayMP entries, oListMP is asked with the server time.
    ''' Otherwise, or when no label is found, the value comes back unchanged, so "0" stays "0".
    ''' </summary>
    Public Function CompareMP(ByVal strValue As String, _
                              ByVal dblVol As Double, _
                              ByVal strInstrumentClassId As String, _
                              ByVal strMarketCodeId As String) As String

        Dim strNameTime As String = ""
        Dim strClassPrefix As String = ""
        Try
            If dictDisplayMP.Count <= 0 Then
                If CDbl(mdlOption.ChkVal(strValue)) = 0 AndAlso dblVol > 0 Then
                    ' strNameTime goes to GetStringMP along with the server time; if it is still
                    ' empty afterwards, the original value is returned.
                    oListMP.GetStringMP(strNameTime, strTimeOfServer)
                End If

            Else

                If CDbl(mdlOption.ChkVal(strValue)) = 0 AndAlso dblVol > 0 Then
                    If Not strInstrumentClassId = "" AndAlso dictClassId.ContainsKey(strInstrumentClassId) Then
                        strClassPrefix = dictClassId(strInstrumentClassId)
                    End If
                    ' The market code id is tried only when the class id gave no prefix.
                    If strClassPrefix = "" AndAlso Not strMarketCodeId = "" AndAlso dictMarketId.ContainsKey(strMarketCodeId) Then
                        strClassPrefix = dictMarketId(strMarketCodeId)

                    End If

                    If Not strClassPrefix = "" AndAlso dictDisplayMP.ContainsKey(strClassPrefix) Then
                        strNameTime = (dictDisplayMP(strClassPrefix)).NameTime

                    End If


                End If
            End If

            If strNameTime = "" Then
                strNameTime = strValue
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
        Return strNameTime
    End Function
    ''' <summary>
    ''' Appends one oListMP entry per "start;end;name" item separated by "|". Existing entries are
    ''' kept, so a second call adds duplicates. Blank items are skipped. An item with fewer than
    ''' three fields throws and stops the loop.
    ''' </summary>
    Public Sub SetTradingHours(ByVal strRet As String)

        Try
            Dim tradingTimes As String() = Split(strRet, "|")

            For n As Integer = 0 To tradingTimes.Length - 1
                If tradingTimes(n).Trim = "" Then Continue For
                Dim tm As New clsItemMP
                tm.StartTime = tradingTimes(n).Split(";")(0)
                tm.EndTime = tradingTimes(n).Split(";")(1)
                tm.NameTime = tradingTimes(n).Split(";")(2)

                oListMP.ListMP.Add(tm)

            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Shared by the header, panel, labels, title box and data box: it focuses the combo when that
    ''' is enabled and raises Active. The data box and title box also have their own click handlers,
    ''' so a click there raises Active twice.
    ''' </summary>
    Private Sub PictureBox_Header_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Header.MouseClick, Panel_data.MouseClick, lb_PutInfo.MouseClick, lb_CallInfo.MouseClick, GroupBox_title.MouseClick, PictureBox_data.MouseClick
        Try
            If ComboBox1.Enabled Then
                Me.ComboBox.Focus()
            End If
            RaiseEvent Active()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub PictureBox_data_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_data.MouseClick
        Try

            RaiseEvent Active()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub GroupBox_title_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox_title.MouseClick

        Try
            RaiseEvent Active()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Before load there are no columns to fit. SetScroll sizes the bar, the minimums are
    ''' re-measured, columns are refit to the remaining width, and the title labels are moved.
    ''' </summary>
    Private Sub wcTFEXOptionQuote_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize

        If m_Loaded Then
            Call SetScroll()
            Call SetMinColumnWidth()
            Call Resize_PictureBox()
            Call Initial_ShowObject()

        End If

    End Sub
    ''' <summary>
    ''' True only for non-empty text found in the combo's autocomplete source; a match is remembered
    ''' as Old_Series for later fallbacks.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        Try
            If Not text = "" Then


                If ComboBox1.AutoCompleteCustomSource.Contains(text) Then
                    Old_Series = text
                    Return True
                Else
                    Return False
                End If


            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Normalises a series to at most six characters; empty input means the current series. When
    ''' the result differs from the current series and is not in the autocomplete source, it falls
    ''' back to Old_Series. m_Series is written here on truncation and on fallback. Example:
    ''' "ABCDEFX" sets m_Series to "ABCDEF", and if "ABCDEF" is not listed both revert to
    ''' Old_Series.
    ''' </summary>
    Private Function CheckSeriesLength(ByVal strvalue As String) As String
        Dim strSeries As String = ""
        Dim sign As String = ""
        Try
            If strvalue = "" Then
                strSeries = m_Series
            Else
                strSeries = strvalue
            End If

            If strSeries.Trim.Length > 6 Then

                    sign = Mid(strSeries, 1, 6)
                    m_Series = sign

            Else
                sign = strSeries
            End If
            If Not strvalue = m_Series Then
                If Not ComboBox1.AutoCompleteCustomSource.Contains(sign) Then
                    sign = Old_Series
                    m_Series = Old_Series
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
        Return sign
    End Function

    ''' <summary>
    ''' Space in the combo lands here and keeps focus on the combo.
    ''' </summary>
    Public Sub OnSpaceBar()
        Try
            ComboBox1.Focus()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Public Sub OnEsc()
        Try

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Opening the list clears the wheel flag, so a choice made in the list loads normally.
    ''' </summary>
    Private Sub ComboBox1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.DropDown
        FlagMouseWheel = False
    End Sub
    Private Sub ComboBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyDown
        Try


            ' Autocomplete mode handles Enter here; with autocomplete off, KeyPress handles it
            ' instead.
            If e.KeyCode = Windows.Forms.Keys.Enter AndAlso m_AutoComplete AndAlso Not FlagKeyDown Then

                Dim str As String = ""
                str = ComboBox1.Text.ToUpper
                If Not CheckInAutoComplete(str) Then
                    ' Text not in the list is replaced by the last valid series, and nothing is
                    ' requested.
                    ComboBox1.Text = Old_Series
                    Exit Sub
                Else
                    ' The Series setter validates again and requests data only when the series
                    ' changed.
                    Series = str
                End If
                FlagKeyDown = False

            ElseIf e.KeyCode = Windows.Forms.Keys.Escape Then

                    OnEsc()
                    FlagKeyDown = False

            ElseIf e.KeyCode = Windows.Forms.Keys.Space Then

                    OnSpaceBar()
                    FlagKeyDown = False

            Else
                FlagKeyDown = True
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub ComboBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox1.KeyPress
        Try
            ' Asc of the Enter character is 13, the same value as Keys.Enter.
            If Asc(e.KeyChar) = Keys.Enter AndAlso Not m_AutoComplete Then

                    FlagKeyDown = False
                    Dim str As String = ""
                    str = ComboBox1.Text.ToUpper
                    If Not CheckInAutoComplete(str) Then
                        ComboBox1.Text = Old_Series
                        Exit Sub
                    Else
                        Series = str
                    End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub ComboBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedValueChanged

        Try

            ' Ignores changes caused by the wheel over a closed list, changes while the combo is
            ' hidden, and text already equal to the current series.
            If Not m_Series = ComboBox1.Text AndAlso m_AutoComplete AndAlso Not FlagMouseWheel AndAlso ComboBox1.Visible Then

                    FlagKeyDown = False
                    Dim str As String = ""
                    str = ComboBox1.Text.ToUpper
                    If Not CheckInAutoComplete(str) Then
                        ComboBox1.Text = Old_Series

                        Exit Sub
                    Else
                        Series = ComboBox1.Text
                    End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub

    Private Sub ComboBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox1.MouseDown

        Try


            RaiseEvent Active()
            ' Drag is raised only when no quote request is pending and a series is set; the text
            ' "Enter" is not treated as a series.
            If Not Me.oGridList Is Nothing AndAlso FlagGetWs = True AndAlso Not m_Series = "" AndAlso Not m_Series = "Enter" Then
                RaiseEvent Drag(m_Series, m_NorMalColor)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Wheel turns over an open list count as real selections; over a closed list they set the flag
    ''' that SelectedValueChanged checks.
    ''' </summary>
    Private Sub ComboBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox1.MouseWheel
        If ComboBox1.DroppedDown AndAlso ComboBox1.Visible Then
            FlagMouseWheel = False
        Else
            FlagMouseWheel = True
        End If
    End Sub

    ''' <summary>
    ''' Pressing on the title box raises OpenWith for the whole series, as the header does.
    ''' </summary>
    Private Sub GroupBox_title_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GroupBox_title.MouseDown
        If Not Me.oGridList Is Nothing Then
            RaiseEvent OpenWith(m_Series)
        End If
    End Sub
    ''' <summary>
    ''' A single left click on a bid or ask raises SendBidOff with the symbol, the cell text and
    ''' "BID" or "OFF", but only when bTradingTfex is on. A right click raises OpenWith with a call
    ''' symbol left of column 8, a put symbol right of it, the series on the strike column and ""
    ''' elsewhere or outside the rows.
    ''' </summary>
    Private Sub PictureBox_data_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_data.MouseDown
        Try
            If Me.oGridList Is Nothing Then
            Else
                If Not oGridList.OnMouseDown(e.X, e.Y) Then Exit Sub
                Dim WhatSend As String = ""

                Dim RowId As Byte = oGridList.RowSel
                Dim ColId As Byte = oGridList.ColSel
                Dim strText As String

                If RowId > 0 Then
                    If e.Button = Windows.Forms.MouseButtons.Left Then
                        Select Case ColId
                            Case idx.C_Bid, idx.C_Ask
                                strText = oGridList.TextMatrix(RowId, idx.SPrice)
                                If strText Is Nothing Then strText = ""
                                strText = strText.Trim
                                ' Strike text such as "950.00" becomes "950"; blank or non-numeric
                                ' text yields no symbol, and nothing is sent for that click.
                                If Not strText = "" AndAlso IsNumeric(strText) Then
                                    strText = CType(CInt(strText), String)
                                Else
                                    strText = ""
                                End If

                                If Not strText = "" Then
                                    WhatSend = m_Series & "C" & strText
                                End If
                                If WhatSend = "" Then Exit Select
                                ' e.Clicks = 1 keeps the second press of a double-click from
                                ' sending again.
                                If bTradingTfex AndAlso e.Clicks = 1 Then
                                    If ColId = idx.C_Bid Then
                                        RaiseEvent SendBidOff(WhatSend, oGridList.TextMatrix(RowId, ColId), "BID")
                                    Else
                                        RaiseEvent SendBidOff(WhatSend, oGridList.TextMatrix(RowId, ColId), "OFF")

                                    End If
                                End If
                            Case idx.P_Bid, idx.P_Ask
                                strText = oGridList.TextMatrix(RowId, idx.SPrice)
                                If strText Is Nothing Then strText = ""
                                strText = strText.Trim
                                If Not strText = "" AndAlso IsNumeric(strText) Then
                                    strText = CType(CInt(strText), String)
                                Else
                                    strText = ""
                                End If

                                If Not strText = "" Then
                                    WhatSend = m_Series & "P" & strText
                                End If
                                If Not WhatSend = "" Then
                                    If bTradingTfex AndAlso e.Clicks = 1 Then
                                        If ColId = idx.P_Bid Then
                                            RaiseEvent SendBidOff(WhatSend, oGridList.TextMatrix(RowId, ColId), "BID")
                                        Else
                                            RaiseEvent SendBidOff(WhatSend, oGridList.TextMatrix(RowId, ColId), "OFF")

                                        End If

                                    End If

                                End If
                            Case Else
                        End Select
                    End If

                End If
                m_Series = CheckSeriesLength(m_Series)
                If RowId > 0 AndAlso RowId <= oGridList.Rows AndAlso e.Button = Windows.Forms.MouseButtons.Right Then
                    If ColId < 8 Then
                        strText = oGridList.TextMatrix(RowId, idx.SPrice)
                        If strText Is Nothing Then strText = ""
                        strText = strText.Trim
                        If Not strText = "" AndAlso IsNumeric(strText) Then
                            strText = CType(CInt(strText), String)
                        Else
                            strText = ""
                        End If

                        If Not strText = "" Then
                            WhatSend = m_Series & "C" & strText
                        End If
                        ' If the strike cell was not numeric, WhatSend is still empty and OpenWith
                        ' receives "".
                        RaiseEvent OpenWith(WhatSend)
                    ElseIf ColId > 8 Then
                        strText = oGridList.TextMatrix(RowId, idx.SPrice)
                        If strText Is Nothing Then strText = ""
                        strText = strText.Trim
                        If Not strText = "" AndAlso IsNumeric(strText) Then
                            strText = CType(CInt(strText), String)
                        Else
                            strText = ""
                        End If

                        If Not strText = "" Then
                            WhatSend = m_Series & "P" & strText
                        End If
                        RaiseEvent OpenWith(WhatSend)
                    ElseIf ColId = idx.SPrice Then
                        RaiseEvent OpenWith(m_Series)
                    Else
                        RaiseEvent OpenWith("")

                    End If
                Else
                    RaiseEvent OpenWith("")
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub



    ''' <summary>
    ''' Tells the host to hide the column tooltip when the pointer leaves a header cell.
    ''' </summary>
    Private Sub oGridList_Header_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList_Header.MouseLeave
        Try

            RaiseEvent MouseLeaveColumn(False)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub

    Private Sub oGridList_Header_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList_Header.MouseOver
        Try
            ' Only non-empty, non-numeric header text, which means the column labels, is reported.
            If Not oGridList_Header.TextMatrix(Row, Col) = "" AndAlso Not IsNumeric(oGridList_Header.TextMatrix(Row, Col)) Then

                RaiseEvent MouseOverColumn(oGridList_Header.TextMatrix(Row, Col))

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The header grid turns pointer positions into its own MouseOver and MouseLeave events,
    ''' handled above.
    ''' </summary>
    Private Sub PictureBox_Header_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Header.MouseMove

        If Not Me.oGridList_Header Is Nothing Then
            oGridList_Header.OnMouseOver(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' The scroll value is the first visible row; SetScroll's minimum of 1 matches the grid's
    ''' 1-based rows.
    ''' </summary>
    Private Sub VScrollBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrollBar1.ValueChanged
        Try

            oGridList.StartRow = VScrollBar1.Value
            PictureBox_data.Refresh()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Feeds one fixed "3P" call best-bid message through DataIn.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        DataIn("3P,S50J14C950;B;5.6;1;1;1;0;0;16:05:08;0;0;0;0")

    End Sub

    ''' <summary>
    ''' A hand cursor over the price and volume cells, meaning every column except 7, 8 and 15, of
    ''' rows with text in column 1; the default cursor elsewhere. The same rule runs on leave and on
    ''' over.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Try

            If Row > 0 AndAlso Row <= oGridList.Rows AndAlso Not oGridList.TextMatrix(Row, 1) = "" Then


                If Col = 5 OrElse Col = 6 OrElse Col = 13 OrElse Col = 14 OrElse Col = 1 OrElse Col = 2 OrElse Col = 3 OrElse Col = 4 OrElse Col = 9 OrElse Col = 10 OrElse Col = 11 OrElse Col = 12 Then
                    PictureBox_data.Cursor = System.Windows.Forms.Cursors.Hand
                    Exit Sub

                End If
            End If
            PictureBox_data.Cursor = System.Windows.Forms.Cursors.Default

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Try
            If Row > 0 AndAlso Row <= oGridList.Rows AndAlso Not oGridList.TextMatrix(Row, 1) = "" Then

                If Col = 5 OrElse Col = 6 OrElse Col = 13 OrElse Col = 14 OrElse Col = 1 OrElse Col = 2 OrElse Col = 3 OrElse Col = 4 OrElse Col = 9 OrElse Col = 10 OrElse Col = 11 OrElse Col = 12 Then
                    PictureBox_data.Cursor = System.Windows.Forms.Cursors.Hand
                    Exit Sub

                End If
            End If
            PictureBox_data.Cursor = System.Windows.Forms.Cursors.Default

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' The data grid turns pointer positions into the MouseOver and MouseLeave events handled
    ''' above.
    ''' </summary>
    Private Sub PictureBox_data_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_data.MouseMove


        If Not Me.oGridList Is Nothing Then
            oGridList.OnMouseOver(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the class and market lookups from "kind;id;value" items separated by "|": kind "C"
    ''' fills dictClassId and "M" fills dictMarketId, with the first value for each id kept. A
    ''' failed call, or a reply containing "ERROR" or "EXCEPTION" in any case, leaves both tables
    ''' empty.
    ''' </summary>
    Private Sub wsDesc_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsDesc.ReturnValueCompleted
        Dim arrMain() As String
        Dim arrSub() As String
        Dim strRet As String
        Dim i As Integer

        Try
            Try
                ' Reading Result raises the error of a failed call; treating that as an empty
                ' reply still lets the Finally run.
                strRet = e.Result
            Catch ex As Exception
                strRet = ""
            End Try

            If InStr(strRet.ToUpper, "ERROR", CompareMethod.Text) > 0 OrElse InStr(strRet.ToUpper, "EXCEPTION", CompareMethod.Text) > 0 Then
                strRet = ""
            End If

            ' Created here on first use; DataIn's "3I" branch and CompareMP read these tables.
            If dictClassId Is Nothing Then
                dictClassId = New Dictionary(Of String, String)
            End If
            dictClassId.Clear()
            If dictMarketId Is Nothing Then
                dictMarketId = New Dictionary(Of String, String)
            End If
            dictMarketId.Clear()

            If strRet <> "" Then
                arrMain = Split(strRet, "|")
                For i = 0 To UBound(arrMain)
                    arrSub = Nothing
                    arrSub = Split(arrMain(i).Trim, ";")
                    If Not arrSub Is Nothing Then


                        ' An item with fewer than three fields throws on a missing field, and the
                        ' rest of the reply is skipped with the entries added so far kept.
                        If arrSub(0).Trim = "C" Then

                            If Not dictClassId.ContainsKey(arrSub(1).Trim) Then
                                dictClassId.Add(arrSub(1).Trim, arrSub(2).Trim)
                            End If

                        ElseIf arrSub(0).Trim = "M" Then
                            If Not dictMarketId.ContainsKey(arrSub(1).Trim) Then
                                dictMarketId.Add(arrSub(1).Trim, arrSub(2).Trim)
                                End If
                        End If
                    End If
                Next

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            ' The Finally reopens the gate and, when a series is already set, sends the quote
            ' request, so the board always loads after the lookups have been rebuilt.
            RaiseEvent LoadComplete("", "TFEX")
            FlagGetWs = True
            If Not m_Series = "" Then
                GetWebService()
            End If
        End Try
    End Sub
End Class
