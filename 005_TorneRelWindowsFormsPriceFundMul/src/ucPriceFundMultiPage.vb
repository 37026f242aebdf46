' Draws a multi-page fund price table onto PictureBox1 through a clsGridList model. Grid row 1 is
' a header built from arrColName, and rows 2 onward are symbol slots whose page data lives in
' oPages; that data is rewritten into the same grid rows whenever the active page changes.
' InnitialPages must build the pages before LoadControl, which runs once to set up the timer,
' drawing surface, header, rows, fonts and widths. List loads post to /GetPriceFundNormal through
' load_ws and fill slots in response order, while single-symbol edits go through ws into
' oPages.ActiveSymbol. FlagGetWs blocks new edits while a request is pending, and cell changes
' start Timer1 for one deferred repaint.
Imports clsGridList
Imports TorneRel.Libraries.EncryptCharacter

Public Class ucPriceFundMultiPage

    Public Event Activated()
    Public Event GetDateTimeServer()
    ''' <summary>
    ''' Raised on a left mouse down in the symbol column (column 1) of a data row, with the cell
    ''' text and its current fore color.
    ''' </summary>
    Public Event Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color)
    ''' <summary>
    ''' Raised with TypeSymbol "FUND" when a request starts: the symbol text for a single-symbol
    ''' fetch, or "" for a list load.
    ''' </summary>
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event SendAlertMsg(ByVal AlertMsg As String)
    ''' <summary>
    ''' Page is the index of the active page in oPages.ListOfSymbols, and Row is the zero-based slot
    ''' index (grid row minus 2), not the grid row itself.
    ''' </summary>
    Public Event ItemChange(ByVal Page As Single, ByVal Symbol As String, ByVal Row As Byte)
    ''' <summary>
    ''' Raised only for a left double-click on a data row that has a symbol: column 4 (NAV) in any
    ''' mode, or column 5 while column 5 shows %Chg.
    ''' </summary>
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    ''' <summary>
    ''' Raised when a request finishes or fails. After a list load the symbol is always "", after a
    ''' single fetch it is the active slot's symbol.
    ''' </summary>
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Raised from a left click in column 11 when the slot's FactSheet is neither empty nor "-".
    ''' </summary>
    Public Event OpenFactSheetUrl(ByVal strSymbol As String, ByVal strUrl As String)
    ''' <summary>
    ''' Raised on a right click: with the row's symbol text for a data row, or with "" for the
    ''' header row or a cell reading "Enter".
    ''' </summary>
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event OpenBidOffPVol(ByVal Symbol As String)
    Public Event SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal Type As String)
    Public Delegate Sub RefreshPictureBoxProcessHandler()
    ''' <summary>
    ''' WithEvents so that the grid's MouseOver and MouseLeave callbacks reach oGridList_MouseOver
    ''' and oGridList_MouseLeave. Painting is done by this grid in PictureBox1_Paint.
    ''' </summary>
    Public WithEvents oGridList As New clsGridList.clsGridList()
    ''' <summary>
    ''' Set True in the Finally of LoadControl. The property setters test it so that, before
    ''' loading, they only store their value and leave the grid for LoadControl to build.
    ''' </summary>
    Public bLoaded As Boolean
    ''' <summary>
    ''' All four arrays are indexed by grid column, and index 0 is never drawn. arrColWidth holds
    ''' percentages of PictureBox1.Width for columns 1 to 11, and they add up to 100
    ''' (13+12+17.4+7+7+9+9+6+5.5+7.6+6.5). arrMinWidthColumn and arrTextColumn are declared with
    ''' bound 11, so they have 12 entries that match arrColName.
    ''' </summary>
    Private gDC As Graphics, arrColName() As String = {"", "Symbol", "Fund Type", "AIMC Category", "NAV", "Chg", "Return (%) 1M", "Return (%) 1Y", "Dividend", "Risk Level", "Date", "Fact Sheet"}, arrColWidth() As Double = {0, 13, 12, 17.4, 7, 7, 9, 9, 6, 5.5, 7.6, 6.5}, arrMinWidthColumn(11) As Double, arrTextColumn(11) As String
    ''' <summary>
    ''' Shared cursor state: ActivePage is the page shown in the grid, and ActiveSymbol is the slot
    ''' that the next single-symbol response will fill. Many handlers move ActiveSymbol as a side
    ''' effect.
    ''' </summary>
    Public oPages As New clsPagesCollection
    ''' <summary>
    ''' FlagGetWs is True when no request is pending. It is set False when a request starts and back
    ''' to True in both completion handlers, and mouse and keyboard edits do nothing while it is
    ''' False. FlagBoardlot is set True by the DisplayVolume setter and False before each
    ''' single-symbol update.
    ''' </summary>
    Public FlagGetWs As Boolean = True, FlagBoardlot As Boolean
    ''' <summary>
    ''' bIsKeyDown is set by SelectedValueChanged so that an Enter key handled right after it does
    ''' not commit the same edit twice. bIsMouseWheel marks wheel scrolling over a closed combo box.
    ''' </summary>
    Private bIsKeyDown As Boolean, bIsMouseWheel As Boolean, timeFlashActice As Integer = 500
    Private strTimeOfServer As String
    ''' <summary>
    ''' Created by InitialTimerRefresh with a 300 ms interval and used as a one-shot timer. The
    ''' Refresh* helpers start it, and Timer1_Tick stops it and repaints once, so a burst of cell
    ''' changes costs one Refresh.
    ''' </summary>
    Private Timer1 As Timer
    ''' <summary>
    ''' Two separate clients, each with its own completion handler. ws serves single-symbol fetches
    ''' (ws2_GetDataValueAsyncCompleted fills the active slot), and load_ws serves list loads
    ''' (load_ws2_GetDataValueAsyncCompleted fills slots by position). URL, proxy, timeout and
    ''' keep-alive are applied to both.
    ''' </summary>
    Private WithEvents ws As New Libraries.WebServiceAPI.RefAPI(), load_ws As New Libraries.WebServiceAPI.RefAPI()
    Private ePoAvgStyle As enumPoAvg = enumPoAvg.PO, ePoVolAccVolStyle As enumAccVolPoVol = enumAccVolPoVol.AccVol, bDisplayPOVol As Boolean = True
    Private eChgPChgStyle As enumChgPChg = enumChgPChg.PChg, strAutoCompleteSymbolList As String, bAutoComplete As Boolean = True, bDisplayVolume As Boolean = True, strUrl As String, strKeyAuth As String, bFlash As Boolean = True, bToolTip As Boolean = True, oBgLinkColor As System.Drawing.Color = System.Drawing.Color.Coral
    Private oHeaderBgColor As Color, oFontHeaderColor As Color, strMaxPOTime As String, bFlashBidOffVol As Boolean
    ''' <summary>
    ''' Colors used when cells are written, mostly through clsSymbol.AddDataToGrid and
    ''' GetCompareColor. The setters below only restyle the grid after bLoaded.
    ''' </summary>
    Private oBgColor As System.Drawing.Color, oCeilingColor As System.Drawing.Color, oFloorColor As System.Drawing.Color, oDateTimeColor As System.Drawing.Color, oDownColor As System.Drawing.Color, oUpColor As System.Drawing.Color, oNoChgColor As System.Drawing.Color, oFlashColor As System.Drawing.Color, oGridColor As System.Drawing.Color
    Private oPoColor As System.Drawing.Color, oValueColor As Color, oVolumeColor As System.Drawing.Color, oNormalColor As Color, oPOBgColor As Color
    Private m_BidOffVolUpColor As Color, m_BidOffVolDownColor As Color
    ''' <summary>
    ''' True = Enable flash effect when bid offer data is changed.
    ''' False = Disable flash effect when bid offer data is changed.
    ''' </summary>
    Public Property FlashBidOffVol() As Boolean
        Get
            Return bFlashBidOffVol
        End Get
        Set(ByVal value As Boolean)
            bFlashBidOffVol = value
        End Set
    End Property
    ''' <summary>
    ''' True = Enable display POVol style.
    ''' False = Disable display POVol style.
    ''' </summary>
    Public Property DisplayPOVol() As Boolean
        Get
            Return bDisplayPOVol
        End Get
        Set(ByVal value As Boolean)
            bDisplayPOVol = value
        End Set
    End Property
    Public Property MaxPOTime() As String
        Get
            Return strMaxPOTime
        End Get
        Set(ByVal value As String)
            strMaxPOTime = value
        End Set
    End Property
    ''' <summary>
    ''' Get or Set Time of Server returned by Pricing Web Service.
    ''' </summary>
    Public Property TimeServer() As String
        Get
            Return strTimeOfServer
        End Get
        Set(ByVal value As String)
            ' The value is read by nothing else in this file. The GetDateTimeServer event is
            ' raised before each symbol update so that the host can set it.
            If strTimeOfServer <> value Then
                strTimeOfServer = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get Picture box of this User Control.
    ''' </summary>
    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property
    ''' <summary>
    ''' Set the web proxy of the web service clients.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)
            ' The proxy is applied to both clients, so list loads and single fetches go through
            ' the same proxy.
            ws.Proxy = value
            load_ws.Proxy = value
        End Set
    End Property
    ''' <summary>
    ''' Set the timeout of the web service clients.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value
            load_ws.Timeout = value
        End Set
    End Property
    ''' <summary>
    ''' Set keep-alive of the web service clients.
    ''' </summary>
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal value As Boolean)
            ws.KeepAlive = value
            load_ws.KeepAlive = value
        End Set
    End Property
    ''' <summary>
    ''' Header table background color of this user control.
    ''' </summary>
    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return oHeaderBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Before LoadControl the color is only stored, and DrawHeadTable applies it to header
            ' row 1. After loading, SetHeaderBgColor repaints the header cells one by one.
            If oHeaderBgColor <> value Then
                oHeaderBgColor = value
                If bLoaded Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Header table font color of this user control.
    ''' </summary>
    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return oFontHeaderColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Same pattern as HeaderBgColor: DrawHeadTable uses the stored color at load time, and
            ' SetFontHeaderColor applies it later.
            If oFontHeaderColor <> value Then
                oFontHeaderColor = value
                If bLoaded Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get list of Symbols. (example: "SCC; PTTEP; PTT").
    ''' </summary>
    Public Property SymbolList() As String
        Get
            Return strSymbolList
        End Get
        Set(ByVal value As String)
            ' Before loading, LoadControl passes this string to GetLoadSymbolList. After loading,
            ' a value with no ";" becomes the pending drag symbol, so the next mouse-over on a
            ' data row loads it there through GetWsFromDragSymbol. For example "PTT" sets
            ' strDragSymbol to "PTT", while "SCC;PTT" clears it, because InStr returns 0 when ";"
            ' is absent.
            strSymbolList = value
            If bLoaded Then
                If InStr(strSymbolList, ";") <= 0 Then
                    strDragSymbol = strSymbolList
                Else
                    strDragSymbol = ""
                End If
            End If
        End Set
    End Property
    Public Property BgLinkColor() As System.Drawing.Color
        Get
            Return oBgLinkColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            oBgLinkColor = value
        End Set
    End Property
    ''' <summary>
    ''' Show tool tip when mouse over in some columns of price page, if value is true then will show tooltip else no show.
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Property ToolTip() As Boolean
        Get
            Return bToolTip
        End Get
        Set(ByVal value As Boolean)
            bToolTip = value
        End Set
    End Property
    ''' <summary>
    ''' Get or Set Key Authorized of Web Service Pricing.
    ''' </summary>
    Public Property KeyAuth() As String
        Get
            Return strKeyAuth
        End Get
        Set(ByVal value As String)
            If strKeyAuth <> value Then
                strKeyAuth = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get or Set Enable Flash of user control, if value is true, then user control will flash when event price is changed.
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Property Flash() As Boolean
        Get
            Return bFlash
        End Get
        Set(ByVal value As Boolean)
            If bFlash <> value Then
                bFlash = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get or Set Url of Web Service.
    ''' </summary>
    Public Property URL() As String
        Get
            Return strUrl
        End Get
        Set(ByVal value As String)
            ' Both clients get the same base URL, and every request in this file posts to the
            ' relative path /GetPriceFundNormal on it.
            strUrl = value
            ws.Url = value
            load_ws.Url = value
        End Set
    End Property
    ''' <summary>
    ''' Display or Hide volume of accumulate volume or Po volume.
    ''' </summary>
    ''' <returns>Boolean</returns>
    Public Property DisplayVolume() As Boolean
        Get
            Return bDisplayVolume
        End Get
        Set(ByVal value As Boolean)
            ' After loading, SetDisplayVolume reapplies volume display to every filled slot on
            ' every page, but redraws only rows of the active page.
            If Me.bDisplayVolume <> value Then
                Me.bDisplayVolume = value
                If bLoaded Then
                    VisibleComboBox()
                    FlagBoardlot = True
                    SetDisplayVolume()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get List Of Symbol of ComboBox. (example: "SCC; PTTEP; PTT").
    ''' </summary>
    Public Property AutoCompleteSymbolList() As String
        Get
            Return strAutoCompleteSymbolList
        End Get
        Set(ByVal value As String)
            ' This runs whether or not the control is loaded, because it only restyles the combo
            ' box. Membership checks in CheckInAutoComplete read the combo box's
            ' AutoCompleteCustomSource, not this string.
            If strAutoCompleteSymbolList <> value Then
                strAutoCompleteSymbolList = value

                VisibleComboBox()
                initialAutoComplete()
            End If
        End Set
    End Property
    ''' <summary>
    ''' To display format of combobox: Activate== True, Inactive== False
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Return bAutoComplete
        End Get
        Set(ByVal value As Boolean)
            ' Switching this also switches which handler commits an Enter key:
            ' ComboBox_Autocomplete_KeyDown when True, and ComboBox_Autocomplete_KeyPress when
            ' False.
            If bAutoComplete <> value Then
                bAutoComplete = value
                If bLoaded Then
                    VisibleComboBox()
                    initialAutoComplete()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get swap chg and %chg.
    ''' </summary>
    Public Property ChgPChgStyle() As enumChgPChg
        Get
            Return eChgPChgStyle
        End Get
        Set(ByVal value As enumChgPChg)
            ' SetChgPChgStyle rewrites the column 5 header and every filled row on the active
            ' page. Clicking the column 5 header in PictureBox1_MouseUp toggles this property.
            If eChgPChgStyle <> value Then
                eChgPChgStyle = value
                If bLoaded Then
                    VisibleComboBox()
                    SetChgPChgStyle()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get font name.
    ''' </summary>
    ''' <returns>String</returns>
    Public Property FontName() As String
        Get
            Return strFontName
        End Get
        Set(ByVal value As String)
            ' The order matters. SetFont installs the new font, SetMinColumnWidth then measures
            ' the sample texts with it, and ResizePictureBox recomputes the widths using those new
            ' minimums before the repaint.
            If strFontName <> value Then
                strFontName = value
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
    ''' Set or Get font size.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return intFontSize
        End Get
        Set(ByVal value As Integer)
            ' Same sequence as FontName. The minimum column widths depend on both the name and the
            ' size.
            If intFontSize <> value Then
                intFontSize = value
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
    Private strFontName As String, intFontSize As Integer
    ''' <summary>
    ''' Get or Set down color of value and volume volume.
    ''' </summary>
    Public Property BidOffVolDownColor() As Color
        Get
            Return m_BidOffVolDownColor
        End Get
        Set(ByVal value As Color)
            ' Read only by GetCompareBidOffVolColor.
            If m_BidOffVolDownColor <> value Then
                m_BidOffVolDownColor = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get or Set up color of value and volume volume.
    ''' </summary>
    Public Property BidOffVolUpColor() As Color
        Get
            Return m_BidOffVolUpColor
        End Get
        Set(ByVal value As Color)
            If m_BidOffVolUpColor <> value Then
                m_BidOffVolUpColor = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get background color of user control and ComboBox BackColor too.
    ''' </summary>
    Public Property BgColor() As System.Drawing.Color
        Get
            Return oBgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' SetBgColor sets the grid, the control and the picture box backgrounds together, so
            ' the unused area around the grid matches the cells.
            If oBgColor <> value Then
                oBgColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get Asset ComboBox of user control.
    ''' </summary>
    Public Property ComboBox() As ComboBox
        Get
            Return ComboBox_Autocomplete
        End Get
        Set(ByVal value As ComboBox)
            ' ComboBox_Autocomplete is bound with Handles clauses, so assigning a different combo
            ' box here moves the Click, KeyDown, KeyPress, DropDown, MouseWheel,
            ' SelectedValueChanged and VisibleChanged handlers onto the new instance.
            ComboBox_Autocomplete = value
        End Set
    End Property
    ''' <summary>
    ''' Set or Get grid color of price grid material (see oGridList.Border = True and oGridList.OutsideBorder).
    ''' </summary>
    Public Property GridColor() As System.Drawing.Color
        Get
            Return oGridColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' SetGridColor also switches the grid border on, so setting any color after loading
            ' makes the border visible.
            If oGridColor <> value Then
                oGridColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get list of Po selected color.
    ''' </summary>
    Public Property PoColor() As System.Drawing.Color
        Get
            Return oPoColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oPoColor <> value Then
                oPoColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetPoColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get CeilingColor color the font will be changed if net value of the fund per unit is higher than previous day. 
    ''' </summary>
    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return oCeilingColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' SetFontColor re-pushes each filled slot of the active page through
            ' clsSymbol.AddDataToGrid, which reapplies its colors. Other pages pick up the color
            ' when SetPageIndex redraws them.
            If oCeilingColor <> value Then
                oCeilingColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get Color of floor The font will be changed if net value of the fund per unit is lower than previous day.
    ''' </summary>
    Public Property FloorColor() As System.Drawing.Color
        Get
            Return oFloorColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oFloorColor <> value Then
                oFloorColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get color of volume digit.
    ''' </summary>
    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return oVolumeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oVolumeColor <> value Then
                oVolumeColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetVolumeColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get value digit color of grid list (1% buy and 1% sell).
    ''' </summary>
    Public Property ValueColor() As System.Drawing.Color
        Get
            Return oValueColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oValueColor <> value Then
                oValueColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetValueColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get datetime color if every last price data is changed. 
    ''' </summary>
    Public Property DateTimeColor() As System.Drawing.Color
        Get
            Return oDateTimeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' SetDateTimeColor recolors column 10 on every data row, including empty ones.
            If oDateTimeColor <> value Then
                oDateTimeColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetDateTimeColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get or Set Color of flash, when Flash property is set to be true.
    ''' </summary>
    Public Property FlashColor() As System.Drawing.Color
        Get
            Return oFlashColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            ' Only stored. Nothing in this file reads oFlashColor.
            If oFlashColor <> value Then
                oFlashColor = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get the color the font will be changed if net value of the fund per unit is higher than previous day.
    ''' </summary>
    Public Property UpColor() As System.Drawing.Color
        Get
            Return oUpColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oUpColor <> value Then
                oUpColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get the color of the font will be changed if net value of the fund per unit is lower than previous day.
    ''' </summary>
    Public Property DownColor() As System.Drawing.Color
        Get
            Return oDownColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oDownColor <> value Then
                oDownColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set or Get the color of the font will be changed if net value of a fund is not changed then this color will display.
    ''' </summary>
    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return oNoChgColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oNoChgColor <> value Then
                oNoChgColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Get or Set normal cell color.
    ''' </summary>
    Public Property NormalColor() As System.Drawing.Color
        Get
            Return oNormalColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            If oNormalColor <> value Then
                oNormalColor = value
                If bLoaded Then
                    VisibleComboBox()
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' These sample strings are measured by SetMinColumnWidth. The rendered width of each one
    ''' becomes the smallest width its column may shrink to, so arrTextColumn(i) pairs with
    ''' arrColName(i). Entry 0 is never measured. LoadControl calls this before SetMinColumnWidth.
    ''' </summary>
    Private Sub SetArrTextColWidth()
        Try
            arrTextColumn(0) = "x"
            arrTextColumn(1) = "CHARAN-F"
            arrTextColumn(2) = "000.0000"
            arrTextColumn(3) = "000.0000"
            arrTextColumn(4) = "0000.0000"
            arrTextColumn(5) = "00.0000"
            arrTextColumn(6) = "00.0000"
            arrTextColumn(7) = "00.0000"
            arrTextColumn(8) = "000.0000"
            arrTextColumn(9) = "0,000,000"
            arrTextColumn(10) = "00:00:00"
            arrTextColumn(11) = "examplefunds"
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Get DC from MainPanel box of grid list control.
    ''' </summary>
    Public Sub GetDC()
        ' Any earlier Graphics is disposed before the replacement is created, and the grid gets
        ' the new one. Code that draws outside Paint (DrawCell in the hover handlers) and
        ' SetMinColumnWidth must use the current gDC, which is why those paths call GetDC first.
        If gDC IsNot Nothing Then gDC.Dispose()
        gDC = Graphics.FromHwnd(PictureBox1.Handle)
        oGridList.gDC = gDC
    End Sub
    ''' <summary>
    ''' Measures each sample string with a freshly created font at strFontName and intFontSize
    ''' through gDC, so GetDC must have run. The result is rounded to whole pixels: for example, a
    ''' width of 52.6 becomes 53. The font is disposed in Finally even when measuring fails.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim sLen As SizeF, gFont As New Font(strFontName, intFontSize)
        Dim i As Byte
        Try
            For i = 1 To arrColName.Length - 1
                sLen = gDC.MeasureString(arrTextColumn(i), gFont)
                arrMinWidthColumn(i) = Math.Round(sLen.Width)
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            gFont.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Blanks only the grid text of the active page's rows. Slot i maps to grid row i+2, and a row
    ''' is skipped when its symbol cell is already empty. The clsSymbol data and the ListOfSymbol
    ''' dictionary stay as they are. As a side effect, ActiveSymbol ends on the last slot of the
    ''' page.
    ''' </summary>
    Public Sub ClearAllGridList()
        Dim i As Byte, j As Byte
        Try
            For i = 0 To oPages.ActivePage.Symbols.Count - 1
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(i)
                If oGridList.TextMatrix(i + 2, 1) <> "" Then
                    ' Runs columns 1 to arrColName.Length, which is 12.
                    For j = 1 To arrColName.Length
                        oGridList.TextMatrix(i + 2, j) = ""
                    Next
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            ' The repaint is skipped before loading, when the grid has not been drawn yet.
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Resets the active page's slots: each grid row that has a symbol gets a fresh clsSymbol with
    ''' the same row number. PoIndex counts every row, filled or not, so it stays equal to Row - 2
    ''' (row 4 gives slot 2). ItemChange reports each reset with an empty symbol, and afterwards the
    ''' dictionary and the grid text are emptied.
    ''' </summary>
    Public Sub ClearListOfSymbol()
        Dim PoIndex As Byte, oSymbol As clsSymbol, i As Byte, j As Byte
        Try
            VisibleComboBox()
            For i = 2 To oGridList.Rows
                If oGridList.TextMatrix(i, 1) <> "" Then
                    oSymbol = New clsSymbol()
                    oSymbol.Row = i
                    oPages.ActivePage.Symbols(PoIndex) = oSymbol
                    RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), "", PoIndex)
                End If
                PoIndex += 1
            Next
            ' Cleared after the slot loop, so the dictionary no longer maps symbols to the
            ' discarded clsSymbol objects.
            oPages.ActivePage.ListOfSymbol.Clear()

            For i = 2 To oGridList.Rows
                If oGridList.TextMatrix(i, 1) <> "" Then
                    For j = 1 To arrColName.Length - 1
                        oGridList.TextMatrix(i, j) = ""
                    Next
                End If
            Next
            PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Clears one grid row and its slot. Row is a grid row, so slot = Row - 2: row 5 is slot 3. The
    ''' slot's symbol is blanked and its dictionary key removed, so the same symbol can be entered
    ''' again. strDragSymbol is cleared so that a pending drag does not refill the row.
    ''' </summary>
    Private Sub ClearGridList(Row As Integer)
        Dim strSymbol As String = ""
        Dim j As Byte
        Try
            strDragSymbol = ""
            strSymbol = ""
            ' ActiveSymbol is moved to the cleared slot. ConfirmClearAgian's tick restores it
            ' afterwards, but a direct caller sees it moved.
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(Row - 2)
            strSymbol = oPages.ActiveSymbol.Symbol
            oPages.ActiveSymbol.Symbol = ""

            If strSymbol <> "" Then
                If oPages.ActivePage.ListOfSymbol.ContainsKey(strSymbol) Then
                    oPages.ActivePage.ListOfSymbol.Remove(strSymbol)
                End If
            End If

            ' Goes through RefreshTextMatrix so that only cells that actually change start Timer1,
            ' and one repaint covers all of them.
            For j = 1 To 14
                RefreshTextMatrix(Row, j, "")
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            ' In Finally, so the host hears about the cleared slot even if clearing failed
            ' partway.
            RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 2)
        End Try
    End Sub
    ''' <summary>
    ''' All pages share the same grid rows, so switching pages means rewriting every row. Filled
    ''' slots are redrawn from their stored data through AddDataToGrid, and empty slots have their
    ''' text blanked. ActiveSymbol ends on the page's last slot.
    ''' </summary>
    Public Sub SetPageIndex(ByVal Page As Integer)
        Dim oSymbol As clsSymbol, j As Byte
        Try
            VisibleComboBox()
            oPages.ActivePage = oPages.ListOfSymbols(Page)
            For Each oSymbol In oPages.ActivePage.Symbols
                oPages.ActiveSymbol = oSymbol
                If oSymbol.Symbol <> "" Then
                    oSymbol.AddDataToGrid(Me)
                Else
                    For j = 1 To arrColName.Length
                        oGridList.TextMatrix(oSymbol.Row, j) = ""
                    Next
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Unlike SetPageIndex, this changes only ActivePage and leaves the grid showing the previous
    ''' page until something redraws it.
    ''' </summary>
    Public Sub ChangePageIndex(ByVal Page As Integer)
        Try
            VisibleComboBox()
            oPages.ActivePage = oPages.ListOfSymbols(Page)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    Private Sub SetDisplayATOATC()
        Try

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Prepare for get data after user control is loaded.
    ''' </summary>
    Public Sub InnitialPages(ByVal Page As Integer, ByVal Row As Integer)
        Dim oPage As clsListOfSymbols, i As Byte, j As Byte, oSymbol As clsSymbol
        Try
            oPages.ListOfSymbols.Clear()
            For i = 1 To Page
                oPage = New clsListOfSymbols()
                For j = 2 To Row + 1
                    oSymbol = New clsSymbol()
                    oSymbol.Row = j
                    oPage.Symbols.Add(oSymbol)
                Next
                oPages.ListOfSymbols.Add(oPage)
            Next
            ' The first page becomes active. LoadControl later switches to nPageIndex.
            oPages.ActivePage = oPages.ListOfSymbols(0)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Visible Combobox is False.
    ''' </summary>
    Private Sub VisibleComboBox()
        Try
            If ComboBox_Autocomplete IsNot Nothing Then
                If ComboBox_Autocomplete.Visible Then
                    ComboBox_Autocomplete.Visible = False
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    Private Sub ShowComboBox()
        Try
            If ComboBox_Autocomplete IsNot Nothing Then
                If ComboBox_Autocomplete.Visible = False Then
                    ComboBox_Autocomplete.Visible = True
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Set Active Page is selected, selected tab will set virtual page.
    ''' </summary>
    Public Sub SetNewPageIndex(ByVal pIndex As Integer)
        Try
            ' Same as ChangePageIndex but keeps the combo box as it is.
            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Remove active page.
    ''' </summary>
    Public Sub RemovePage(ByVal removePIndex As Integer)
        Try
            VisibleComboBox()
            ' Pages after removePIndex shift down by one index, which changes the page numbers
            ' that later ItemChange events report for them. ActivePage is not changed here.
            oPages.ListOfSymbols.RemoveAt(removePIndex)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Load all data into grid list are prepare in symbol list.
    ''' </summary>
    Public Sub LoadSymbolList(ByVal strSymbolList As String, ByVal pIndex As Integer)
        Try
            VisibleComboBox()
            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
            ' StartGetWs is raised and FlagGetWs cleared before the request is sent.
            ' load_ws2_GetDataValueAsyncCompleted sets FlagGetWs back to True when the response
            ' arrives.
            RaiseEvent StartGetWs("", "FUND")
            FlagGetWs = False
            Dim arrSymbol() As String = strSymbolList.Split(";"c)
            Dim i As Byte, oParams As String
            oPages.ActivePage.ListOfSymbol.Clear()
            For i = 0 To arrSymbol.Length - 1
                oPages.ActivePage.Symbols(i).Symbol = arrSymbol(i)
                If oPages.ActivePage.Symbols(i).Symbol <> "" AndAlso oPages.ActivePage.ListOfSymbol.ContainsKey(oPages.ActivePage.Symbols(i).Symbol) = False Then
                    oPages.ActivePage.ListOfSymbol.Add(arrSymbol(i), oPages.ActivePage.Symbols(i))
                End If
            Next
            load_ws.ClearParameters()
            ' The whole original list string is sent as one Param in a JSON body, for example
            ' {"Param":"SCC;PTT"}. The response is a JSON array that the load_ws completion
            ' handler maps back to slots by position.
            oParams = Newtonsoft.Json.JsonConvert.SerializeObject(New With {.Param = strSymbolList})
            load_ws.SetRawBody(oParams, "application/json")
            load_ws.GetDataValueAsync("", "/GetPriceFundNormal", RestSharp.Method.POST)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
            RaiseEvent LoadComplete("", "FUND")
            FlagGetWs = True
        End Try
    End Sub
    ''' <summary>
    ''' Same as LoadSymbolList but for page nPageIndex; LoadControl uses it for the SymbolList
    ''' property.
    ''' </summary>
    Private Sub GetLoadSymbolList(ByVal strSymbolList As String)
        Try
            VisibleComboBox()
            RaiseEvent StartGetWs("", "FUND")
            FlagGetWs = False
            ' The page comes from nPageIndex, which the host must set before LoadControl.
            oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
            Dim arrSymbol() As String = strSymbolList.Split(";"c)
            Dim i As Byte, oParams As String
            oPages.ActivePage.ListOfSymbol.Clear()
            For i = 0 To arrSymbol.Length - 1
                oPages.ActivePage.Symbols(i).Symbol = arrSymbol(i)
                If arrSymbol(i) <> "" AndAlso oPages.ActivePage.ListOfSymbol.ContainsKey(arrSymbol(i)) = False Then
                    oPages.ActivePage.ListOfSymbol.Add(arrSymbol(i), oPages.ActivePage.Symbols(i))
                End If
            Next
            load_ws.ClearParameters()
            oParams = Newtonsoft.Json.JsonConvert.SerializeObject(New With {.Param = strSymbolList})
            load_ws.SetRawBody(oParams, "application/json")
            load_ws.GetDataValueAsync("", "/GetPriceFundNormal", RestSharp.Method.POST)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
            RaiseEvent LoadComplete("", "FUND")
            FlagGetWs = True
        End Try
    End Sub
    ''' <summary>
    ''' Add new page.
    ''' </summary>
    Public Sub AddPage()
        Dim oPage As clsListOfSymbols, i As Byte, oSymbol As clsSymbol
        Try
            VisibleComboBox()
            oPage = New clsListOfSymbols()
            For i = 2 To oGridList.Rows
                oSymbol = New clsSymbol()
                oSymbol.Row = i
                oPage.Symbols.Add(oSymbol)
            Next
            oPages.ListOfSymbols.Add(oPage)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Walks every slot of every page. Filled slots on the active page whose grid row shows a
    ''' symbol are updated and redrawn; slots on other pages only get SetVolume, and they show the
    ''' change the next time their page is drawn.
    ''' </summary>
    Private Sub SetDisplayVolume()
        ' This local bFlash hides the field of the same name. Here it only records whether any
        ' visible row changed, so the picture box is repainted once and only when needed.
        Dim bFlash As Boolean, oPage As clsListOfSymbols, oSymbol As clsSymbol
        Try
            For Each oPage In oPages.ListOfSymbols
                For Each oSymbol In oPage.Symbols
                    If oSymbol.Symbol = "" Then
                        Continue For
                    End If
                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oPage) AndAlso oGridList.TextMatrix(oSymbol.Row, 1) <> "" Then
                        bFlash = True
                        oSymbol.SetVolume(Me)
                        oSymbol.AddDataToGrid(Me)
                    Else
                        oSymbol.SetVolume(Me)
                    End If
                Next
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            If bFlash Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' With autocomplete, the combo box is an editable drop-down that suggests entries. Without it,
    ''' the combo box is a plain text box with no suggestions.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try
            If bAutoComplete Then
                ComboBox_Autocomplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_Autocomplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                ComboBox_Autocomplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_Autocomplete.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    Private Sub SetPoColor()

    End Sub
    ''' <summary>
    ''' Writes the column 5 header and, once loaded, the value, color and underline of every filled
    ''' slot on the active page. A slot whose previous NAV is 0 shows "N/A" in NoChgColor. The color
    ''' comes from the sign of the value after it is formatted to 4 decimals, so a chg of -0.00004
    ''' becomes "-0.0000", compares equal to 0 and gets NoChgColor. Before loading, only the header
    ''' text is written.
    ''' </summary>
    Private Sub SetChgPChgStyle()
        Dim oSymbol As clsSymbol, oColor As Color
        Try
            Select Case eChgPChgStyle
                Case enumChgPChg.Chg
                    ' The header reads "Chg", the enum member's name, in this mode.
                    oGridList.TextMatrix(1, 5) = enumChgPChg.Chg.ToString()
                    oGridList.TextUnderlineMatrix(1, 5) = True
                    If bLoaded Then
                        For Each oSymbol In oPages.ActivePage.Symbols
                            If oSymbol.Symbol = "" Then
                                Continue For
                            End If

                            If oSymbol.PreNav = 0 Then
                                oColor = Me.NoChgColor
                            Else
                                oColor = Me.GetCompareColor(0, oSymbol.chg.ToString("###0.0000"))
                            End If
                            oGridList.ForeColorMatrix(oSymbol.Row, 5) = oColor
                            ' Data cells are not underlined in Chg mode, matching the double-click
                            ' handler, which accepts column 5 only in %Chg mode.
                            oGridList.TextUnderlineMatrix(oSymbol.Row, 5) = False

                            If oSymbol.PreNav = 0 Then
                                oGridList.TextMatrix(oSymbol.Row, 5) = "N/A"
                            Else
                                ' For example a chg of -0.0123 is written as "-0.0123" in
                                ' DownColor.
                                oGridList.TextMatrix(oSymbol.Row, 5) = Format(oSymbol.chg, "#,##0.0000")
                            End If
                            oColor = Nothing
                        Next
                    End If
                Case enumChgPChg.PChg
                    oGridList.TextMatrix(1, 5) = "%Chg"
                    oGridList.TextUnderlineMatrix(1, 5) = True
                    If bLoaded Then
                        For Each oSymbol In oPages.ActivePage.Symbols
                            If oSymbol.Symbol = "" Then
                                Continue For
                            End If

                            If oSymbol.PreNav = 0 Then
                                oColor = Me.NoChgColor
                            Else
                                oColor = Me.GetCompareColor(0, oSymbol.PChg.ToString("###0.0000"))
                            End If
                            oGridList.ForeColorMatrix(oSymbol.Row, 5) = oColor
                            ' In %Chg mode the data cells are underlined to mark them as
                            ' double-clickable.
                            oGridList.TextUnderlineMatrix(oSymbol.Row, 5) = True
                            If oSymbol.PreNav = 0 Then
                                oGridList.TextMatrix(oSymbol.Row, 5) = "N/A"
                            Else
                                oGridList.TextMatrix(oSymbol.Row, 5) = Format(oSymbol.PChg, "#,##0.0000")
                            End If
                            oColor = Nothing
                        Next
                    End If
            End Select
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' A new Font is created on every call and handed to the combo box. The grid receives only the
    ''' name and size.
    ''' </summary>
    Private Sub SetFont()
        ComboBox_Autocomplete.Font = New Font(strFontName, intFontSize)
        oGridList.FontName = strFontName
        oGridList.FontSize = intFontSize
    End Sub
    Private Sub SetBgColor()
        oGridList.BackColor = oBgColor
        Me.BackColor = oBgColor
        PictureBox1.BackColor = oBgColor
    End Sub
    Private Sub SetGridColor()
        ' The border is switched on whenever a grid color is applied, including at load time.
        oGridList.Border = True
        oGridList.BorderColor = oGridColor
    End Sub
    ''' <summary>
    ''' When user click Esc, visible combo box set to be False.
    ''' </summary>
    Public Sub OnEsc()
        VisibleComboBox()
    End Sub
    ''' <summary>
    ''' When user click Space bar, this function will adding blank text in cell of list view.
    ''' </summary>
    Public Sub OnSpacebar()
        Try
            If ComboBox_Autocomplete.Visible AndAlso ComboBox_Autocomplete.Text.Trim() <> "" AndAlso DetectPrevTextIsBlank(ComboBox_Autocomplete.Text) = False AndAlso ComboBox_Autocomplete.SelectionLength <= 0 Then
                Dim strBefore As String = ComboBox_Autocomplete.Text, strAfter As String, selectStart As Integer, selectLen As Integer
                selectStart = ComboBox_Autocomplete.SelectionStart
                selectLen = ComboBox_Autocomplete.SelectionLength
                strAfter = strBefore.Substring(0, selectStart) & " " & strBefore.Substring(selectStart + selectLen)
                ComboBox_Autocomplete.Text = strAfter
                ComboBox_Autocomplete.SelectionStart = selectStart + 1
                Exit Sub
            End If
            VisibleComboBox()
            ' No slot moves while a request is pending, so the response still lands in the slot it
            ' was sent for.
            If FlagGetWs = False Then Exit Sub
            ' Wraps to slot 0 when there is no active slot or the active slot is on the last grid
            ' row. With 20 slots the rows are 2 to 21, so row 21 (not below 21) wraps to slot 0 at
            ' row 2.
            If oPages.ActiveSymbol Is Nothing OrElse oPages.ActiveSymbol.Row >= oPages.ActivePage.Symbols.Count + 1 Then
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(0)
            Else
                Dim i As Byte
                i = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(i + 1)
            End If
            Dim gFont As New Font(strFontName, intFontSize)
            ComboBox_Autocomplete.Font = gFont
            ComboBox_Autocomplete.SelectedText = ""
            ' The editor starts with the row's current symbol text and is sized and placed exactly
            ' over that row's symbol cell.
            ComboBox_Autocomplete.Text = oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1)
            ComboBox_Autocomplete.Left = oGridList.GetCellLeft(oPages.ActiveSymbol.Row, 1)
            ComboBox_Autocomplete.Top = oGridList.GetCellTop(oPages.ActiveSymbol.Row, 1)
            ComboBox_Autocomplete.Height = oGridList.RowHeight
            ComboBox_Autocomplete.Width = oGridList.ColumnWidth(1)
            ShowComboBox()
            ComboBox_Autocomplete.Focus()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Check symbol is in autocomplete list or not, if then in list then return true else return false.
    ''' </summary>
    ''' <returns>True or False</returns>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        If text <> "" Then
            If ComboBox_Autocomplete.AutoCompleteCustomSource.Contains(text) Then
                Return True
            End If
        Else
            Return False
        End If
        Return False
    End Function
    ''' <summary>
    ''' Check symbol is in hist symbol list or not, if then in list then return true else return false.
    ''' </summary>
    Private Function CheckSymbolInPrice(ByVal nSymbol As String) As Boolean
        Dim oSymbol As clsSymbol
        Try
            For Each oSymbol In oPages.ActivePage.Symbols
                If oSymbol.Symbol = nSymbol Then
                    Dim Index As Integer, nIndex As Integer
                    Index = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
                    If Index = 0 Then
                        nIndex = oGridList.Rows - 2
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(nIndex)
                    Else
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(Index - 1)
                    End If
                    Return True
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Rows 2 to oGridList.Rows are the data rows, and column 10 is the Date column.
    ''' RefreshFontColor only schedules a repaint for cells whose color really changes.
    ''' </summary>
    Private Sub SetDateTimeColor()
        Dim i As Byte
        For i = 2 To oGridList.Rows
            RefreshFontColor(i, 10, oDateTimeColor)
        Next
    End Sub
    Private Sub SetVolumeColor()

    End Sub
    Private Sub SetValueColor()

    End Sub
    ''' <summary>
    ''' Sends a single-symbol request that will fill oPages.ActiveSymbol. The slot's old symbol is
    ''' removed from the dictionary and the new text is stored in the slot before the response
    ''' arrives. The new dictionary entry is added by ws2_GetDataValueAsyncCompleted. Nothing is
    ''' sent while FlagGetWs is False.
    ''' </summary>
    Private Sub GetWebService(ByVal Symbol As String)
        If oPages Is Nothing = False Then
            If oPages.ActiveSymbol Is Nothing = True Then Exit Sub
            Try
                If FlagGetWs Then
                    If oPages.ActiveSymbol.Symbol <> "" AndAlso oPages.ActivePage.ListOfSymbol.ContainsKey(oPages.ActiveSymbol.Symbol) Then
                        oPages.ActivePage.ListOfSymbol.Remove(oPages.ActiveSymbol.Symbol)
                    End If

                    oPages.ActiveSymbol.Symbol = Symbol
                    ws.ClearParameters()
                    Dim oParams As String
                    oParams = Newtonsoft.Json.JsonConvert.SerializeObject(New With {.Param = Symbol})
                    ws.SetRawBody(oParams, "application/json")
                    ' Same endpoint and body shape as the list load, with a one-symbol Param such
                    ' as {"Param":"PTT"}.
                    ws.GetDataValueAsync("", "/GetPriceFundNormal", RestSharp.Method.POST)
                End If
            Catch ex As Exception
                DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
            Finally
                FlagGetWs = False
                RaiseEvent StartGetWs(Symbol, "FUND")
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Reapplies the stored data of every filled slot on the active page so that changed color
    ''' properties take effect, then repaints once.
    ''' </summary>
    Private Sub SetFontColor()
        Dim oSymbol As clsSymbol
        Try
            For Each oSymbol In oPages.ActivePage.Symbols
                If oSymbol.Symbol <> "" Then
                    oSymbol.AddDataToGrid(Me)
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Each column width is the rounded percentage of the current picture box width, raised to the
    ''' measured minimum. For example, at a width of 600 the Risk Level column gets 5.5% = 33 px, or
    ''' 38 px if its sample text measured 38. Because of these minimums the columns can add up to
    ''' more than the picture box width.
    ''' </summary>
    Private Sub ResizePictureBox()
        Dim coltW As Double, i As Single
        Try
            GetDC()
            For i = 1 To arrColName.Length - 1
                ' Math.Round uses banker's rounding by default: 13% of 650 is 84.5, which becomes
                ' 84.
                coltW = Math.Round(arrColWidth(i) * PictureBox1.Width / 100)
                If coltW < arrMinWidthColumn(i) Then
                    coltW = arrMinWidthColumn(i)
                End If
                oGridList.ColumnWidth(i) = coltW
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Adds one grid row per slot of the active page and sets its alignment and number formats. The
    ''' first row added here becomes row 2, because DrawHeadTable has already added header row 1, so
    ''' LoadControl calls DrawHeadTable first.
    ''' </summary>
    Private Sub DrawRow()
        Dim j As Byte
        Try
            If oPages.ActivePage Is Nothing Then Exit Sub
            For j = 2 To oPages.ActivePage.Symbols.Count + 1
                With oGridList
                    .AddItem("")
                    .TextAlignMatrix(j, 1) = TextAlign.flexAlignLeftCenter
                    .TextAlignMatrix(j, 2) = TextAlign.flexAlignLeftCenter
                    .TextAlignMatrix(j, 3) = TextAlign.flexAlignLeftCenter
                    .TextAlignMatrix(j, 4) = TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(j, 5) = TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(j, 6) = TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(j, 7) = TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(j, 8) = TextAlign.flexAlignCenterCenter
                    .TextAlignMatrix(j, 9) = TextAlign.flexAlignCenterCenter
                    .TextAlignMatrix(j, 10) = TextAlign.flexAlignCenterCenter
                    .FormatStringMatrix(j, 1) = ""
                    .FormatStringMatrix(j, 2) = ""
                    .FormatStringMatrix(j, 3) = ""
                    ' Columns 4 to 8 (NAV, Chg, the two returns, Dividend) are shown with four
                    ' decimals and thousands separators.
                    .FormatStringMatrix(j, 4) = "#,##0.0000"
                    .FormatStringMatrix(j, 5) = "#,##0.0000"
                    .FormatStringMatrix(j, 6) = "#,##0.0000"
                    .FormatStringMatrix(j, 7) = "#,##0.0000"
                    .FormatStringMatrix(j, 8) = "#,##0.0000"
                End With
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Goes through RefreshFontColor so that only header cells whose color changes trigger the
    ''' deferred repaint.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Dim i As Byte
        Try
            For i = 1 To arrColName.Length - 1
                RefreshFontColor(1, i, oFontHeaderColor)
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    Private Sub SetHeaderBgColor()
        Dim i As Byte
        Try
            For i = 1 To arrColName.Length - 1
                RefreshBgColor(1, i, oHeaderBgColor)
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Passes a method name and message on to the host through the SendErrorMsg event.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub
    ''' <summary>
    ''' Refresh font color, when font color of cell is changed to anther font color.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As Color)
        Try
            If oGridList.ForeColorMatrix(Row, Col) <> Color Then
                oGridList.ForeColorMatrix(Row, Col) = Color
                Timer1.Start()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Refresh Undeline style, when cell is changed to discontinue.
    ''' </summary>
    Public Sub RefreshTextUnderLineMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal UnderLine As Boolean)
        Try
            If oGridList.TextUnderlineMatrix(Row, Col) <> UnderLine Then
                oGridList.TextUnderlineMatrix(Row, Col) = UnderLine
                Timer1.Start()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Refresh background color, when background color of cell is changed to anther background color.
    ''' </summary>
    Public Sub RefreshBgColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As Color)
        Try
            If oGridList.BackColorMatrix(Row, Col) <> Color Then
                oGridList.BackColorMatrix(Row, Col) = Color
                Timer1.Start()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Refresh data text, when value data is changed to new data.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal value As String)
        ' Row and Col are Byte here as well, so row numbers above 255 cannot be passed.
        Try
            If oGridList.TextMatrix(Row, Col) <> value Then
                oGridList.TextMatrix(Row, Col) = value
                Timer1.Start()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Compare compare value and input value, if input value is more than compare value then return up color, if input value is less than compare value then return down value else return an empty color.
    ''' </summary>
    Public Function GetCompareBidOffVolColor(ByVal CompareValue As String, ByVal InputValue As String) As Color
        CompareValue = Format(CDbl(ChkVal(CompareValue)), "#,##0")
        InputValue = Format(CDbl(ChkVal(InputValue)), "#,##0")
        If CDbl(InputValue) > CDbl(CompareValue) Then
            Return m_BidOffVolUpColor
        ElseIf CDbl(InputValue) < CDbl(CompareValue) Then
            Return m_BidOffVolDownColor
        End If
    End Function
    ''' <summary>
    ''' Compare compare value and input value, if input value is more than compare value then return up color, if input value is less than compare value then return down value else return no change color.
    ''' </summary>
    Public Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As String) As Color
        Dim dblInputValue As Double
        If IsNumeric(InputValue) = True Then
            dblInputValue = InputValue
        End If
        If dblInputValue > CompareValue Then
            Return oUpColor
        ElseIf dblInputValue < CompareValue Then
            Return oDownColor
        Else
            Return oNoChgColor
        End If
    End Function
    ''' <summary>
    ''' Adds columns 1 to 11 with widths from the percentages, without minimums (ResizePictureBox
    ''' applies those later). The grid's own header is then hidden, and a first data row is added
    ''' and styled bold and centered, which is why symbol slots start at grid row 2.
    ''' </summary>
    Private Sub DrawHeadTable()
        Dim i As Single
        Try
            For i = 1 To arrColName.Length - 1
                oGridList.AddColumn(arrColName(i), Math.Round(arrColWidth(i) * PictureBox1.Width / 100))
            Next
            oGridList.ColumnHeaderVisible = False
            oGridList.AddItem("")
            For i = 1 To arrColName.Length - 1
                oGridList.TextMatrix(1, i) = arrColName(i)
                oGridList.ForeColorMatrix(1, i) = oFontHeaderColor
                oGridList.BackColorMatrix(1, i) = oHeaderBgColor
                oGridList.FontBoldMatrix(1, i) = True
                oGridList.TextAlignMatrix(1, i) = TextAlign.flexAlignCenterCenter
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Created and wired only once, even if called again. Setting Enabled and then Stop leaves the
    ''' timer idle until a Refresh* helper starts it.
    ''' </summary>
    Private Sub InitialTimerRefresh()
        Try
            If Timer1 Is Nothing Then
                Timer1 = New Timer()
                Timer1.Interval = 300
                AddHandler Timer1.Tick, AddressOf Timer1_Tick
            End If
            Timer1.Enabled = True
            Timer1.Stop()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Will be start load control one time to show a picture box and initial web services.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If bLoaded = False Then
                InitialTimerRefresh()
                RaiseEvent GetDateTimeServer()
                VisibleComboBox()
                GetDC()
                DrawHeadTable()
                DrawRow()
                SetBgColor()
                SetFont()
                SetGridColor()
                SetChgPChgStyle()
                SetArrTextColWidth()
                SetMinColumnWidth()
                ResizePictureBox()
                initialAutoComplete()

                ' A list made only of separators such as ";;" counts as empty, and the page given
                ' by nPageIndex is simply made active.
                If strSymbolList IsNot Nothing AndAlso strSymbolList.Replace(";", "") <> "" Then
                    GetLoadSymbolList(strSymbolList)
                Else
                    oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            PictureBox1.Refresh()
            bLoaded = True
            SetDisplayPOPC()
        End Try
    End Sub
    ''' <summary>
    ''' When active object is appear.
    ''' </summary>
    Private Sub wcPriceMultiPage_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Double click mouse when you need to set the price selected prices.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim Col As Integer, Row As Integer, Symbol As String, strTemp As String
        Try
            If FlagGetWs Then
                If oGridList.OnMouseDown(e.X, e.Y) Then

                    Col = oGridList.ColSel
                    Row = oGridList.RowSel
                    Symbol = oGridList.TextMatrix(Row, 1)
                    strTemp = ""
                    If Row <= 1 Then
                        Exit Sub
                    End If
                    If e.Button = MouseButtons.Left Then
                        If Symbol <> "" AndAlso Col = 4 Then
                            RaiseEvent DoubleClickColumn(Symbol, Row, Col)
                        ElseIf Symbol <> "" AndAlso Col = 5 AndAlso eChgPChgStyle = enumChgPChg.PChg Then
                            RaiseEvent DoubleClickColumn(Symbol, Row, Col)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Click mouse when you need to set the selected price.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        Dim Col As Integer, Row As Integer, strTemp As String
        Try
            RaiseEvent Activated()

            VisibleComboBox()
            If oGridList Is Nothing OrElse FlagGetWs = False Then Exit Sub
            Row = 0
            Col = 0
            strTemp = ""
            If oGridList.OnMouseDown(e.X, e.Y) Then
                Row = oGridList.RowSel
                Col = oGridList.ColSel


                If e.Button = MouseButtons.Right Then
                    ' The literal text "Enter" is treated like an empty symbol cell.
                    If oGridList IsNot Nothing AndAlso oGridList.TextMatrix(Row, 1) <> "Enter" AndAlso Row <> 1 Then
                        RaiseEvent OpenWith(oGridList.TextMatrix(Row, 1))
                    Else
                        RaiseEvent OpenWith("")
                    End If
                End If
                If Row >= 2 AndAlso Col = 1 Then
                    If e.Button = MouseButtons.Left Then
                        If oGridList IsNot Nothing AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso oGridList.TextMatrix(Row, Col) <> "Enter" Then
                            RaiseEvent Drag(oGridList.TextMatrix(Row, Col), oGridList.ForeColorMatrix(Row, Col))
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' The grid does its own hit-testing here and calls oGridList_MouseOver and
    ''' oGridList_MouseLeave as the pointer crosses cells.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        If oGridList Is Nothing = False Then
            oGridList.OnMouseOver(e.X, e.Y)
        End If
    End Sub
    ''' <summary>
    ''' Release mouse click and when you release mouse that mean you need to change selected value.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        Dim Col As Integer, Row As Integer
        Try
            Col = 0
            Row = 0
            VisibleComboBox()
            ComboBox_Autocomplete.Text = ""
            If oGridList.OnMouseDown(e.X, e.Y) Then
                If oGridList.RowSel > oGridList.Rows OrElse oGridList.RowSel < 1 Then Exit Sub
                If oGridList.RowSel = 1 AndAlso oGridList.ColSel = 5 Then
                    If eChgPChgStyle = enumChgPChg.Chg Then
                        ChgPChgStyle = enumChgPChg.PChg
                    ElseIf eChgPChgStyle = enumChgPChg.PChg Then
                        ChgPChgStyle = enumChgPChg.Chg
                    End If
                End If
                ' Row 1 is the header, so slot index RowSel - 2 is never negative past this line.
                If FlagGetWs = False OrElse oGridList.RowSel <= 1 Then Exit Sub
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridList.RowSel - 2)
                oPages.ActiveSymbol.Row = oGridList.RowSel
                Row = oGridList.RowSel
                Col = oGridList.ColSel
                If Col = 11 AndAlso e.Button = MouseButtons.Left AndAlso oGridList IsNot Nothing Then
                    If oGridList.TextMatrix(Row, 1).Trim() <> "" AndAlso oGridList.TextMatrix(Row, 11).Trim() <> "" AndAlso oGridList.TextMatrix(Row, 11).Trim() <> "-" Then
                        strUrl = oPages.ActivePage.Symbols(Row - 2).FactSheet
                        If strUrl Is Nothing Then strUrl = ""
                        If strUrl <> "" AndAlso strUrl <> "-" Then
                            RaiseEvent OpenFactSheetUrl(oPages.ActivePage.Symbols(Row - 2).Symbol, strUrl)
                        End If
                    End If
                End If
                If oGridList.ColSel <> 1 Then Exit Sub
                If e.Button = MouseButtons.Left Then
                    ' The editor opens with the cell text upper-cased and fully selected, so
                    ' typing replaces it.
                    ComboBox_Autocomplete.Text = oGridList.TextMatrix(oGridList.RowSel, oGridList.ColSel).ToUpper()
                    ComboBox_Autocomplete.SelectionLength = Len(ComboBox_Autocomplete.Text)
                    ComboBox_Autocomplete.Left = oGridList.GetCellLeft(oGridList.RowSel, oGridList.ColSel)
                    ComboBox_Autocomplete.Top = oGridList.GetCellTop(oGridList.RowSel, oGridList.ColSel)
                    ComboBox_Autocomplete.Width = oGridList.ColumnWidth(1)
                    ComboBox_Autocomplete.Height = oGridList.RowHeight
                    ShowComboBox()
                    ComboBox_Autocomplete.Focus()
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            bIsKeyDown = False
        End Try
    End Sub
    ''' <summary>
    ''' Drawing is done entirely by the grid model onto the Graphics supplied by the paint event.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        oGridList.DrawColumns(e.Graphics)
        oGridList.DrawRows(e.Graphics)
    End Sub
    ''' <summary>
    ''' Resize picture box control when user change a bound of user control.
    ''' </summary>
    Private Sub PictureBox1_Resize(sender As Object, e As EventArgs) Handles PictureBox1.Resize
        ' Column widths depend on the picture box width, so they are recomputed before the
        ' repaint. Before loading there is no grid to resize.
        If bLoaded Then
            VisibleComboBox()
            ResizePictureBox()
            GetDC()
            PictureBox1.Refresh()
        End If
    End Sub
    Private Sub SetDisplayPOPC()
        Dim strTittle As String = ""
        Try

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Get last price data for ws RefApi version 2.
    ''' </summary>
    Private Sub ws2_GetDataValueAsyncCompleted(sender As Object, e As Libraries.WebServiceAPI.ApiCallEventArgs) Handles ws.GetDataValueAsyncCompleted
        Dim xml As String = ""
        Try
            Try
                ' Any failure reading e.Data turns into its message text, which is then handled
                ' like any other response.
                xml = e.Data
            Catch ex As Exception
                xml = ex.Message()
            End Try
            If xml <> "" AndAlso InStr(xml.ToLower(), "exception", CompareMethod.Text) <= 0 Then
                Dim oFundNormal As List(Of PriceFundNormalItem) = Nothing
                Try
                    oFundNormal = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PriceFundNormalItem))(xml)
                Catch ex As Exception

                End Try
                For Each oItem As PriceFundNormalItem In oFundNormal
                    With oPages.ActiveSymbol
                        RaiseEvent GetDateTimeServer()
                        ' The symbol in the response is decoded with oEncodeDecode and upper-cased
                        ' before it replaces the text stored by GetWebService.
                        .Symbol = oEncodeDecode.Decode(oItem.symbol).ToString().ToUpper()
                        .IsDividend = oItem.is_dividend
                        If oItem.fullname <> "" Then
                            .FullName = oItem.fullname
                        Else
                            .FullName = "-"
                        End If
                        If oItem.fund_type <> "" Then
                            .FundType = oItem.fund_type
                        Else
                            .FundType = "-"
                        End If
                        .Nav = oItem.nav
                        .PreNav = oItem.prev_nav
                        .chg = oItem.chg
                        .PChg = oItem.pchg
                        .return_1m = oItem.return_1m
                        .return_1y = oItem.return_1y
                        .risk_level = oItem.risk_level
                        .Date = oItem.timestamp
                        If oItem.dividend <> "" Then
                            .Dividend = oItem.dividend
                        Else
                            .Dividend = "-"
                        End If

                        If oItem.fund_type_asset <> "" Then
                            .FundTypeAsset = oItem.fund_type_asset
                        Else
                            .FundTypeAsset = "-"
                        End If

                        If oItem.fund_type_name <> "" Then
                            .FundTypeName = oItem.fund_type_name
                        Else
                            .FundTypeName = "-"
                        End If
                        If oItem.fact_sheet <> "" Then
                            .FactSheet = oItem.fact_sheet
                        Else
                            .FactSheet = "-"
                        End If


                        ' FlagBoardlot is cleared before SetVolume, while the DisplayVolume setter
                        ' sets it True before SetDisplayVolume, so the two callers reach clsSymbol
                        ' in different states.
                        FlagBoardlot = False
                        .SetVolume(Me)
                        .RefreshTextData(Me)

                    End With
                Next
                ' The slot is registered under its final, decoded symbol. GetWebService only
                ' removed the old key.
                If oPages.ActivePage.ListOfSymbol.ContainsKey(oPages.ActiveSymbol.Symbol) = False Then
                    oPages.ActivePage.ListOfSymbol.Add(oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol)
                End If
            Else
                oPages.ActiveSymbol.Symbol = oPages.ActiveSymbol.Symbol
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            bIsKeyDown = False
            ' FlagGetWs is set back to True whatever happened, so edits are possible again after a
            ' failed or rejected response.
            FlagGetWs = True
            RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 2)
            If oPages IsNot Nothing AndAlso oPages.ActiveSymbol IsNot Nothing Then
                RaiseEvent LoadComplete(oPages.ActiveSymbol.Symbol, "FUND")
            Else
                RaiseEvent LoadComplete("", "FUND")
            End If
            SetDisplayPOPC()
            PictureBox1.Refresh()
        End Try
    End Sub
    Private Sub ClearAllPoSymbol(Optional bRefreshText As Boolean = False)
        Try

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    Private Sub ResetPO(ByRef oSymbol As clsSymbol, ByVal oitem As clsTimeItem, ByVal bRefresh As Boolean)
        Try

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    Private Sub SetActivePOTimeDataIn()
        Dim bHasPoData As Boolean = False
        Try

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' When clicking in combobox, this events will be raise for set this user control is activated.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_Click(sender As Object, e As EventArgs) Handles ComboBox_Autocomplete.Click
        RaiseEvent Activated()
    End Sub
    ''' <summary>
    ''' When click dropdown clear agian 
    ''' </summary>
    Private Sub ComboBox_Autocomplete_DropDown(sender As Object, e As EventArgs) Handles ComboBox_Autocomplete.DropDown
        bIsMouseWheel = False
    End Sub
    Private intClearNumber As Integer = 0
    ''' <summary>
    ''' Clears the same row again on each tick of a new 50 ms timer, ten times (about half a
    ''' second), after the caller's own ClearGridList call. The row number and the page travel in
    ''' the timer's Tag. intClearNumber is one field shared by all such timers and is reset to 0 on each start.
    ''' </summary>
    Private Sub ConfirmClearAgian(ByVal intTempCurIdx As Integer)
        Try
            Dim tmConfirmClearAgian As New Timer()
            AddHandler tmConfirmClearAgian.Tick, AddressOf tmConfirmClearAgian_Tick
            tmConfirmClearAgian.Tag = New Object() {intTempCurIdx, oPages.ActivePage}
            tmConfirmClearAgian.Interval = 50
            intClearNumber = 0
            tmConfirmClearAgian.Start()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    Private Sub tmConfirmClearAgian_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim intTempCurIdx As Integer = 0
        Dim oSavedSymbol As clsSymbol
        Try
            intClearNumber += 1
            Dim arrTag() As Object = CType(CType(sender, Timer).Tag, Object())
            intTempCurIdx = CInt(arrTag(0))
            ' The tick stops once the user has switched pages, so the row is never cleared on
            ' another page.
            If arrTag(1) IsNot oPages.ActivePage Then
                CType(sender, Timer).Stop()
                Exit Sub
            End If
            ' The tenth tick stops the timer but still clears the row once more below.
            If intClearNumber >= 10 Then
                CType(sender, Timer).Stop()
                sender = Nothing
            End If
            ' ClearGridList moves ActiveSymbol to the cleared row, so it is saved and restored
            ' here, leaving an edit on another row in progress untouched.
            oSavedSymbol = oPages.ActiveSymbol
            ClearGridList(intTempCurIdx)
            oPages.ActiveSymbol = oSavedSymbol
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' True only when the text ends with a space: "ABC " gives True, "ABC" and "" give False.
    ''' OnSpacebar uses it so that repeated spaces are not inserted.
    ''' </summary>
    Private Function DetectPrevTextIsBlank(ByVal strRet As String) As Boolean
        Dim bRet As Boolean = False
        Dim strTemp As String = ""
        Try
            If strRet Is Nothing Then strRet = ""
            If strRet <> "" Then
                strTemp = strRet.Substring(strRet.Length - 1, 1)
                If strTemp = " " Then
                    bRet = True
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
        Return bRet
    End Function
    ''' <summary>
    ''' Commits the editor on Enter when autocomplete is on, unless SelectedValueChanged has just
    ''' committed (bIsKeyDown). Empty text clears the row now and nine or ten more times over the
    ''' next half second, then steps back. Text outside the autocomplete list only steps back, and a
    ''' symbol already on the page steps back inside CheckSymbolInPrice. Any other symbol is fetched
    ''' into the active slot.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBox_Autocomplete.KeyDown
        Dim strSymbol As String
        If ComboBox_Autocomplete.Visible = False Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Return AndAlso bAutoComplete = True AndAlso bIsKeyDown = False Then
            bIsKeyDown = False
            strSymbol = ComboBox_Autocomplete.Text.ToUpper()
            If strSymbol = "" Then
                ClearGridList(oPages.ActiveSymbol.Row)
                ConfirmClearAgian(oPages.ActiveSymbol.Row)
                CheckStepAgian()
            ElseIf CheckInAutoComplete(strSymbol) = False Then
                CheckStepAgian()
            ElseIf CheckSymbolInPrice(strSymbol) = False Then
                GetWebService(strSymbol)
            End If
            ComboBox_Autocomplete.Text = ""
            VisibleComboBox()
        End If
        bIsKeyDown = False
    End Sub
    ''' <summary>
    ''' Moves ActiveSymbol back one slot, wrapping from slot 0 to slot oGridList.Rows - 2, the last
    ''' one. The next OnSpacebar advance therefore lands on the row just edited.
    ''' </summary>
    Private Sub CheckStepAgian()
        Dim Index As Integer, nIndex As Integer
        Index = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
        If Index = 0 Then
            nIndex = oGridList.Rows - 2
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(nIndex)
        Else
            oPages.ActiveSymbol = oPages.ActivePage.Symbols(Index - 1)
        End If
    End Sub
    ''' <summary>
    ''' The Enter commit path used when autocomplete is off. Asc of the Enter key character is 13,
    ''' the same value as Keys.Return. The branches match ComboBox_Autocomplete_KeyDown.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox_Autocomplete.KeyPress
        Dim strSymbol As String
        If ComboBox_Autocomplete.Visible = False Then
            Exit Sub
        End If
        If Asc(e.KeyChar) = Keys.Return AndAlso bAutoComplete = False Then
            bIsKeyDown = False
            strSymbol = ComboBox_Autocomplete.Text.ToUpper()

            If strSymbol = "" Then
                ClearGridList(oPages.ActiveSymbol.Row)
                ConfirmClearAgian(oPages.ActiveSymbol.Row)
                CheckStepAgian()
            ElseIf CheckInAutoComplete(strSymbol) = False Then
                CheckStepAgian()
            ElseIf CheckSymbolInPrice(strSymbol) = False Then
                GetWebService(strSymbol)
            End If
            ComboBox_Autocomplete.Text = ""
            VisibleComboBox()
        End If
        bIsKeyDown = False
    End Sub
    ''' <summary>
    ''' Detech MouseWheel when you scroll.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_MouseWheel(sender As Object, e As MouseEventArgs) Handles ComboBox_Autocomplete.MouseWheel
        If ComboBox_Autocomplete.DroppedDown AndAlso ComboBox_Autocomplete.Visible Then
            bIsMouseWheel = False
        Else
            bIsMouseWheel = True
        End If
    End Sub
    ''' <summary>
    ''' Commits a pick from the autocomplete list as soon as the selection changes, unless the text
    ''' already matches the row or the change came from the wheel. There is no clear-row branch:
    ''' empty text fails CheckInAutoComplete and only steps back.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBox_Autocomplete.SelectedValueChanged
        Dim strSymbol As String
        If ComboBox_Autocomplete.Visible = False Then
            Exit Sub
        End If
        If oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1) <> ComboBox_Autocomplete.Text AndAlso bAutoComplete = True AndAlso bIsMouseWheel = False AndAlso ComboBox_Autocomplete.Visible Then
            ' Set before committing, so that a following Enter KeyDown does not commit the same
            ' symbol again. KeyDown, KeyPress, MouseUp and the ws completion clear it.
            bIsKeyDown = True
            strSymbol = ComboBox_Autocomplete.Text.ToUpper()
            If CheckInAutoComplete(strSymbol) = False Then
                CheckStepAgian()
            ElseIf CheckSymbolInPrice(strSymbol) = False Then
                GetWebService(strSymbol)
            End If
            ComboBox_Autocomplete.Text = ""
            VisibleComboBox()
        End If
    End Sub
    ''' <summary>
    ''' Get last price data for ws RefApi version 2.
    ''' </summary>
    Private Sub load_ws2_GetDataValueAsyncCompleted(sender As Object, e As Libraries.WebServiceAPI.ApiCallEventArgs) Handles load_ws.GetDataValueAsyncCompleted
        Dim xml As String, i As Byte
        Try
            xml = ""
            Try
                xml = e.Data
            Catch ex As Exception
                DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
            End Try
            If xml = "" OrElse InStr(xml.ToLower(), "exception", CompareMethod.Text) >= 1 Then Exit Sub
            Dim oFundNormal As List(Of PriceFundNormalItem) = Nothing
            Try
                oFundNormal = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PriceFundNormalItem))(xml)
            Catch ex As Exception

            End Try
            Dim i2 As Integer = 0
            For Each oItem As PriceFundNormalItem In oFundNormal
                If oItem.symbol <> "" Then
                    ' ActiveSymbol follows the loop and ends on the last slot that got data.
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(i2)
                    With oPages.ActiveSymbol
                        RaiseEvent GetDateTimeServer()
                        .Symbol = oEncodeDecode.Decode(oItem.symbol).ToString().ToUpper()

                        If oItem.fullname <> "" Then
                            .FullName = oItem.fullname
                        Else
                            .FullName = "-"
                        End If
                        If oItem.fund_type <> "" Then
                            .FundType = oItem.fund_type
                        Else
                            .FundType = "-"
                        End If

                        .Nav = oItem.nav
                        .PreNav = oItem.prev_nav
                        .chg = oItem.chg
                        .PChg = oItem.pchg
                        .return_1m = oItem.return_1m
                        .return_1y = oItem.return_1y
                        .risk_level = oItem.risk_level
                        .Date = oItem.timestamp
                        If oItem.dividend <> "" Then
                            .Dividend = oItem.dividend
                        Else
                            .Dividend = "-"
                        End If

                        If oItem.fund_type_asset <> "" Then
                            .FundTypeAsset = oItem.fund_type_asset
                        Else
                            .FundTypeAsset = "-"
                        End If

                        If oItem.fund_type_name <> "" Then
                            .FundTypeName = oItem.fund_type_name
                        Else
                            .FundTypeName = "-"
                        End If

                        .IsDividend = oItem.is_dividend
                        If oItem.fact_sheet <> "" Then
                            .FactSheet = oItem.fact_sheet
                        Else
                            .FactSheet = "-"
                        End If
                        ' Unlike the single-symbol path, the slot is written straight into the
                        ' grid with AddDataToGrid, without SetVolume.
                        .AddDataToGrid(Me)
                    End With

                Else
                    For i = 1 To arrColName.Length - 1
                        oGridList.TextMatrix(i2 + 2, i) = ""
                    Next
                End If
                i2 += 1
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            RaiseEvent LoadComplete("", "FUND")
            FlagGetWs = True
            PictureBox1.Refresh()
            SetDisplayPOPC()
        End Try
    End Sub
    ''' <summary>
    ''' oEncodeDecode is created here, and both completion handlers use it to decode returned
    ''' symbols, so it must exist before any response arrives.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Try
            frmMainAppRef = Me
            oEncodeDecode = New EncryptCharacter()
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Mouse leave this column when next child control are catch event feed from parent control.
    ''' </summary>
    Private Sub oGridList_MouseLeave(Row As Long, Col As Long) Handles oGridList.MouseLeave
        Dim pType As Boolean = False, oColor As Color
        Try
            If ToolTip1.Active = False Then Exit Sub
            RaiseEvent MouseLeaveColumn(False)
            If Row = 1 AndAlso Col = 5 Then
                pType = True
                oColor = oHeaderBgColor
            ElseIf Row > 1 AndAlso Col = 4 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Default
            ElseIf Row > 1 AndAlso Col = 11 AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso oGridList.TextMatrix(Row, 11).Trim() <> "" AndAlso oGridList.TextMatrix(Row, 11).Trim() <> "-" Then
                PictureBox1.Cursor = Cursors.Default
                pType = True
            ElseIf Row > 1 AndAlso eChgPChgStyle = enumChgPChg.Chg AndAlso Col = 3 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Default
            ElseIf Row > 1 AndAlso eChgPChgStyle = enumChgPChg.PChg AndAlso Col = 5 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Default
            ElseIf Col = 2 AndAlso Row > 1 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                pType = True
                PictureBox1.Cursor = Cursors.Default
            ElseIf Col = 1 AndAlso Row > 1 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                pType = True
                PictureBox1.Cursor = Cursors.Default
            End If
            If pType Then
                GetDC()
                ToolTip1.Active = False
                ToolTip1.SetToolTip(PictureBox1, "")
                PictureBox1.Cursor = Cursors.Default
                oGridList.BackColorMatrix(Row, Col) = oColor
                oGridList.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            ' The tooltip is always deactivated on leaving, so the next oGridList_MouseOver is
            ' allowed to run its hover logic.
            ToolTip1.Active = False
        End Try
    End Sub
    ''' <summary>
    ''' Consumes the pending strDragSymbol on the row under the pointer. A data row becomes the
    ''' target slot, the header row cancels the symbol, and a symbol outside the autocomplete list
    ''' steps back and is dropped. A new symbol is registered and fetched into the row, while one
    ''' already on the page is not fetched. The symbol is cleared at the end even while a request is
    ''' pending, so a drop made during a load is discarded.
    ''' </summary>
    Private Sub GetWsFromDragSymbol(ByVal Row As Integer)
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
                    strDragSymbol = ""
                    Exit Sub
                End If
                If CheckInAutoComplete(strDragSymbol) = False Then
                    CheckStepAgian()
                    strDragSymbol = ""
                    Exit Sub
                End If
                If CheckSymbolInPrice(strDragSymbol) = False Then
                    If strDragSymbol <> "" AndAlso oPages.ActivePage.ListOfSymbol.ContainsKey(strDragSymbol) = False Then
                        oPages.ActivePage.ListOfSymbol.Add(strDragSymbol, oPages.ActiveSymbol)
                    End If
                    GetWebService(strDragSymbol)
                End If
            End If
            strDragSymbol = ""
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    Private strDragSymbol As String, strSymbolList As String
    ''' <summary>
    ''' The page that LoadControl activates and that GetLoadSymbolList fills. The host must set it
    ''' before LoadControl.
    ''' </summary>
    Public nPageIndex As Integer
    ''' <summary>
    ''' When mouse over in this cell.
    ''' </summary>
    ''' <param name="Row">Row of cell.</param>
    ''' <param name="Col">Column of cell.</param>
    Private Sub oGridList_MouseOver(Row As Long, Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Dim pType As Boolean = False, strTooltip As String
        Try
            ' A pending drag or SymbolList symbol is applied to the row under the pointer before
            ' any hover styling.
            If strDragSymbol <> "" Then
                GetWsFromDragSymbol(Row)
            End If
            ' Non-numeric text in any cell, header or data, is reported to the host. Numbers and
            ' empty cells report "".
            If Row = 1 AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso IsNumeric(oGridList.TextMatrix(Row, Col)) = False Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
            ElseIf oGridList.TextMatrix(Row, Col) <> "" AndAlso IsNumeric(oGridList.TextMatrix(Row, Col)) = False Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("")
            End If
            ' While the tooltip is active the hover styling has already been applied.
            ' oGridList_MouseLeave deactivates it when the pointer leaves the cell, which lets the
            ' next cell be styled.
            If ToolTip1.Active = True Then Exit Sub
            strTooltip = ""
            If Row = 1 AndAlso Col = 5 Then
                If eChgPChgStyle = enumChgPChg.Chg Then
                    PictureBox1.Cursor = Cursors.Hand
                    pType = True
                    strTooltip = "Click Swap To View %Chg."
                Else
                    PictureBox1.Cursor = Cursors.Hand
                    pType = True
                    strTooltip = "Click Swap To View Chg."
                End If
            ElseIf Row > 1 AndAlso Col = 4 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            ElseIf Row > 1 AndAlso Col = 11 AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso oGridList.TextMatrix(Row, 11).Trim() <> "" AndAlso oGridList.TextMatrix(Row, 11).Trim() <> "-" Then
                PictureBox1.Cursor = Cursors.Hand
                strTooltip = "Click to download Fact Sheet."
                pType = True
            ElseIf Row > 1 AndAlso eChgPChgStyle = enumChgPChg.PChg AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 5 Then
                PictureBox1.Cursor = Cursors.Hand
            ElseIf Row > 1 AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 1 Then
                pType = True
                ' The symbol column's tooltip shows the slot's FullName, and the fund type
                ' column's shows FundTypeName. A "-" from the response is shown as is.
                strTooltip = oPages.ActivePage.Symbols(Row - 2).FullName
            ElseIf Col = 2 AndAlso Row > 1 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then

                pType = True
                strTooltip = oPages.ActivePage.Symbols(Row - 2).FundTypeName
            End If
            If pType Then
                GetDC()
                If bToolTip Then
                    ToolTip1.SetToolTip(PictureBox1, strTooltip)
                    ToolTip1.Active = True
                End If
                ' Data cells in columns 1, 2 and 11 keep the control background, and only the
                ' header column 5 cell is filled with oBgLinkColor.
                If (Col = 2 AndAlso Row > 1) OrElse (Col = 1 AndAlso Row > 1) OrElse (Col = 11 AndAlso Row > 1) Then
                    oGridList.BackColorMatrix(Row, Col) = BgColor
                Else
                    oGridList.BackColorMatrix(Row, Col) = oBgLinkColor
                End If
                oGridList.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            ' Reactivated in Finally even when no hover styling was applied, so later moves inside
            ' the same cell exit early until MouseLeave runs.
            ToolTip1.Active = True
        End Try
    End Sub
    ''' <summary>
    ''' Visible changed of alert combobox.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_VisibleChanged(sender As Object, e As EventArgs) Handles ComboBox_Autocomplete.VisibleChanged
        ' Enabled follows Visible, so a hidden editor cannot take focus or keystrokes.
        If ComboBox_Autocomplete.Visible = True Then
            ComboBox_Autocomplete.Enabled = True
        Else
            ComboBox_Autocomplete.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Refresh paint in picture box.
    ''' </summary>
    Private Sub RefreshPictureBoxProcess()
        Try
            PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs)
        Try
            ' Stopped before repainting, so each burst of Refresh* calls produces exactly one
            ' Refresh.
            Timer1.Stop()
            PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
End Class
