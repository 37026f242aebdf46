' Handles mouse and keyboard input on the price board drawn into PictureBox1 and on the
' autocomplete combo box used to change a row's symbol, and declares the control's shared fields.
' Each mouse handler passes the point to oGridList.OnMouseDown, reads RowSel and ColSel only when
' that returns True, and makes the row's entry in oPages.ActivePage the ActiveSymbol before
' raising events to the host. A left mouse-up on the symbol column lays ComboBox_Autocomplete over
' that cell. Pressing Enter or picking an item then runs one check chain: CheckInAutoComplete,
' then CheckSymbolInPrice, then GetWebService. The flags bGetWs, bIsKeyDown, bIsMouseWheel and
' m_AutoComplete are shared between these handlers and decide which path runs, while the grid
' hover and leave handlers switch the cursor, tooltip and link background colour of clickable
' cells.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.Warrant

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl


#Region "Events Control"

#Region "MOUSE ON PICTURE"
    '#########################
    'Mouse-On Pictureboxes
    '#########################
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        ' Errors from any step become a SendErrorMsg event carrying the handler name, so no
        ' exception reaches the host.
        Try

            ' When bGetWs is False every double-click action is skipped; MouseDown, MouseUp and
            ' MouseLeave check the same flag.
            If Not bGetWs Then
                Return
            End If
            If oGridList.OnMouseDown(e.X, e.Y) Then
                Dim iRow, iCol As Integer
                iCol = oGridList.ColSel
                iRow = oGridList.RowSel
                ' Row 0 is treated as the header row (MouseOver reports its text as a column
                ' name), so only data rows from 1 go on.
                If iRow <= 0 Then
                    Return
                End If

                Dim IsDrawDetailFrame As Boolean = False
                ' FindIndexOf maps the grid row to the page's symbol item, and the row number is
                ' stored back on it so later code, such as the Enter path calling
                ' ClearGridList(oPages.ActiveSymbol.Row), knows which grid row to act on.
                oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(iRow)
                oPages.ActiveSymbol.Row = iRow

                'SET: Open-Bid-Offer-PreviousVolume
                If iRow > 0 AndAlso oGridList.TextMatrix(iRow, 1) <> "" AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
                    ' All three column groups raise the same OpenBidOffPVol event with the active
                    ' symbol, and only for a left double-click on a row whose symbol cell (column
                    ' 1) is filled. Example: a left double-click on column 20 raises
                    ' OpenBidOffPVol and then DoubleClickColumn, while column 5 raises only
                    ' DoubleClickColumn.
                    Select Case iCol
                            'Call BidOffer, PreviousVolume
                        Case 25 To 27, 114 To 120
                            RaiseEvent OpenBidOffPVol(oPages.ActiveSymbol.Symbol)

                            'Call Bid, Offer, Volume
                        Case 19 To 21, 107 To 113
                            RaiseEvent OpenBidOffPVol(oPages.ActiveSymbol.Symbol)

                        Case 22 To 24, 28 To 30, 121 To 134
                            RaiseEvent OpenBidOffPVol(oPages.ActiveSymbol.Symbol)

                    End Select
                End If
                'end SET: Open-Bid-Offer-PreviousVolume
                IsDrawDetailFrame = True
                ' The flag is set True just above, so this block runs for every double-click that
                ' reaches it, whichever mouse button was used.
                If IsDrawDetailFrame Then
                    ' For the Industry and Sector columns the event carries that text instead of
                    ' the symbol, with "N/A" or empty sent as ""; the flag and ComID are sent only
                    ' for other columns.
                    If iCol = idx.Industry Then
                        If Not oPages.ActiveSymbol.Industry = "N/A" AndAlso oPages.ActiveSymbol.Industry <> "" Then
                            RaiseEvent DoubleClickColumn(oPages.ActiveSymbol.Industry, iRow, iCol, "", "")
                        Else
                            RaiseEvent DoubleClickColumn("", iRow, iCol, "", "")
                        End If
                    ElseIf iCol = idx.Sector Then
                        If Not oPages.ActiveSymbol.Sector = "N/A" AndAlso oPages.ActiveSymbol.Sector <> "" Then
                            RaiseEvent DoubleClickColumn(oPages.ActiveSymbol.Sector, iRow, iCol, "", "")
                        Else
                            RaiseEvent DoubleClickColumn("", iRow, iCol, "", "")
                        End If
                    Else
                        RaiseEvent DoubleClickColumn(oPages.ActiveSymbol.Symbol, iRow, iCol, oPages.ActiveSymbol.Flag, oPages.ActiveSymbol.ComID)
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick ", ex.Message)
        End Try
    End Sub
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try


            ' Activated is raised and VisibleComboBox runs on every press, even when the checks
            ' below then return early.
            RaiseEvent Activated()
            VisibleComboBox()
            If oGridList Is Nothing OrElse bGetWs = False Then
                Return
            End If
            Dim iRow As Integer = 0
            Dim iCol As Integer = 0
            If oGridList.OnMouseDown(e.X, e.Y) Then
                iRow = oGridList.RowSel
                iCol = oGridList.ColSel
                ' Only rows from 1 update ActiveSymbol; a header press keeps the previous active
                ' symbol but still reaches the OpenWith call below with iRow 0.
                If iRow > 0 Then
                    oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(iRow)
                    oPages.ActiveSymbol.Row = iRow
                End If
                'SET: Send-Order-bid-Offer
                If iRow > 0 AndAlso oGridList.TextMatrix(iRow, 1) <> "" AndAlso e.Button = System.Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 1 Then
                    Select Case iCol
                            'Call BidOffer, PreviousVolume
                        Case 25 To 27, 114 To 120
                            ' SendBidOff fires only when bTradingSet is True and passes the
                            ' symbol, the clicked cell's text and "OFF" for columns 25 to 27 and
                            ' 114 to 120, or "BID" for 19 to 21 and 107 to 113.
                            If bTradingSet Then
                                RaiseEvent SendBidOff(oPages.ActiveSymbol.Symbol, oGridList.TextMatrix(iRow, iCol), TradeType.OFF.ToString.ToUpper)
                            End If
                            'Call Bid, Offer, Volume
                        Case 19 To 21, 107 To 113

                            If bTradingSet Then
                                RaiseEvent SendBidOff(oPages.ActiveSymbol.Symbol, oGridList.TextMatrix(iRow, iCol), TradeType.BID.ToString.ToUpper)
                            End If
                    End Select
                End If
                ' OpenWith is raised on every hit: with the row's symbol for a right press on a
                ' filled data row, and with "" in every other case.
                If Not oGridList Is Nothing AndAlso oGridList.TextMatrix(iRow, 1) <> "" AndAlso iRow > 0 AndAlso e.Button = System.Windows.Forms.MouseButtons.Right Then
                    RaiseEvent OpenWith(oGridList.TextMatrix(iRow, 1))
                Else
                    RaiseEvent OpenWith("")
                End If
                ' A left press on a non-empty symbol cell (column 1) raises Drag with the cell
                ' text and its fore colour.
                If Not oGridList Is Nothing AndAlso Not iRow = 0 AndAlso iCol = 1 AndAlso oGridList.TextMatrix(iRow, iCol) <> "" AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
                    RaiseEvent Drag(oGridList.TextMatrix(iRow, iCol), oGridList.ForeColorMatrix(iRow, iCol)) 'Drap file, or Drop text
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown ", ex.Message)
        End Try
    End Sub
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Try
            VisibleComboBox()
            ' The combo text is cleared first, so a release outside the symbol column leaves it
            ' empty.
            ComboBox_Autocomplete.Text = ""
            If oGridList.OnMouseDown(e.X, e.Y) Then
                Dim iRow As Integer = 0
                Dim iCol As Integer = 0
                iRow = oGridList.RowSel
                iCol = oGridList.ColSel

                ' Releasing on row 0 resets the scroll bar through SetDefaultScrollBar before any
                ' other check.
                If (iRow = 0) Then
                    Call oGridList.SetDefaultScrollBar()
                End If

                ' Any left release saves the column layout through SetSaveColumn, header row
                ' included, before the bGetWs and row range checks can return.
                If e.Button = System.Windows.Forms.MouseButtons.Left Then
                    SaveColumn = SetSaveColumn()
                End If
                ' Rows outside 1 to oGridList.Rows and points lower than TopPos + Height stop
                ' here, so the combo opens only over a grid row.
                If Not bGetWs OrElse iRow > oGridList.Rows OrElse iRow < 1 Then
                    Return
                End If
                If e.Y > (oGridList.TopPos + oGridList.Height) Then
                    Return
                End If
                oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(iRow)
                oPages.ActiveSymbol.Row = iRow

                ' The autocomplete combo is laid exactly over cell (iRow, 1), the symbol column
                ' (grid column 1, eColumnHeader.Symbol). It is prefilled in upper case with all text
                ' selected, so typing replaces the symbol.
                If iCol = eColumnHeader.Symbol AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
                    If oGridList.TextMatrix(iRow, 1) IsNot Nothing Then
                        ComboBox_Autocomplete.Text = oGridList.TextMatrix(iRow, 1).ToUpper
                    End If

                    ComboBox_Autocomplete.SelectionLength = Len(ComboBox_Autocomplete.Text)
                    ComboBox_Autocomplete.Left = oGridList.GetCellLeft(iRow, 1)
                    ComboBox_Autocomplete.Top = oGridList.GetCellTop(iRow, 1)
                    ComboBox_Autocomplete.Width = oGridList.ColumnWidth(1)
                    ComboBox_Autocomplete.Height = oGridList.RowHeight

                    ' ShowComboBoxAutoComplete is called only after the combo is sized and placed,
                    ' and focus then moves to the combo so Enter reaches its KeyDown and KeyPress
                    ' handlers.
                    Call ShowComboBoxAutoComplete()

                    ComboBox_Autocomplete.Focus()
                Else
                    ' A release anywhere else returns focus to the grid picture box.
                    PictureBox1.Focus()
                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseUp ", ex.Message)
        Finally
            ' bIsKeyDown is cleared on every exit, early returns and errors included, so a value
            ' left by SelectedValueChanged can't block the next Enter in the combo.
            bIsKeyDown = False
        End Try
    End Sub
#End Region


#Region "SET: Combobox Autocomplete"

    Private Sub ComboBox_Autocomplete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Autocomplete.Click
        RaiseEvent Activated()
    End Sub

    ''' <summary>
    ''' Enabled follows Visible, so the hidden combo receives no input.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Autocomplete.VisibleChanged
        If (ComboBox_Autocomplete.Visible = True) Then
            ComboBox_Autocomplete.Enabled = True
        Else
            ComboBox_Autocomplete.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Opening the list clears bIsMouseWheel, so an item picked from the open list counts as a real
    ''' choice in SelectedValueChanged.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Autocomplete.DropDown
        bIsMouseWheel = False
    End Sub

    ''' <summary>
    ''' Enter is handled here only in autocomplete mode (m_AutoComplete True); KeyPress handles it
    ''' when autocomplete is off, so one Enter is never acted on by both handlers.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_Autocomplete.KeyDown


        If ComboBox_Autocomplete.Visible = True Then

            ' Not bIsKeyDown skips an Enter that follows a selection already applied by
            ' SelectedValueChanged, which sets bIsKeyDown True.
            If e.KeyCode = Keys.Enter AndAlso m_AutoComplete = True AndAlso Not bIsKeyDown Then
                bIsKeyDown = False
                ' The text is upper-cased before the checks, so "abc" and "ABC" are the same
                ' entry.
                Dim strSymbolSelect As String = ComboBox_Autocomplete.Text.ToUpper

                ' Checks run in order: empty text clears the active row, text failing
                ' CheckInAutoComplete goes to CheckStepAgian, text that passes it but fails
                ' CheckSymbolInPrice is passed to GetWebService, and text passing both only closes
                ' the combo.
                If strSymbolSelect = String.Empty Then ' Symbol is Empty '
                    RaiseEvent SetCutomizeSymbolGroup() 'Set symboil from custonmize group (onclick reset settings custonmize form form main.vb)
                    ' ClearGridList uses the row saved on ActiveSymbol by the mouse handlers, so
                    ' the combo must have been opened from a row click first.
                    ClearGridList(oPages.ActiveSymbol.Row) ' clear current gridlist
                    CheckStepAgian()

                    'Cell blank and Hilight check '
                ElseIf CheckInAutoComplete(strSymbolSelect) = False Then
                    CheckStepAgian()

                ElseIf CheckSymbolInPrice(strSymbolSelect) = False Then
                    RaiseEvent SetCutomizeSymbolGroup() 'Set symboil from custonmize group (onclick reset settings custonmize form form main.vb)
                    Call GetWebService(strSymbolSelect)

                End If
                'ComboBoxVisibel ='
                VisibleComboBox()

                ' Text is cleared after VisibleComboBox so the next opening starts empty, although
                ' MouseUp refills it from the cell.
                ComboBox_Autocomplete.Text = ""
            End If
            ' bIsKeyDown is reset after any key while the combo is visible.
            bIsKeyDown = False
        End If

    End Sub

    Private Sub ComboBox_Autocomplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_Autocomplete.KeyPress

        If ComboBox_Autocomplete.Visible = True Then
            ' Asc(e.KeyChar) is compared with Keys.Enter, whose value 13 is also the code of the
            ' Enter character, so this acts on Enter only when autocomplete is off.
            If Asc(e.KeyChar) = Keys.Enter AndAlso Not m_AutoComplete Then
                bIsKeyDown = False
                Dim strSymbolSelect As String = ComboBox_Autocomplete.Text.ToUpper

                ' Same empty, CheckInAutoComplete and CheckSymbolInPrice order as the KeyDown
                ' handler; a change to the chain has to be made in both handlers.
                If strSymbolSelect = String.Empty Then ' Symbol is Empty '
                    RaiseEvent SetCutomizeSymbolGroup() 'Set symboil from custonmize group (onclick reset settings custonmize form form main.vb)
                    ClearGridList(oPages.ActiveSymbol.Row) ' clear current gridlist
                    CheckStepAgian()

                    'Cell blank and Hilight check '
                ElseIf CheckInAutoComplete(strSymbolSelect) = False Then
                    CheckStepAgian()

                ElseIf CheckSymbolInPrice(strSymbolSelect) = False Then
                    RaiseEvent SetCutomizeSymbolGroup() 'Set symboil from custonmize group (onclick reset settings custonmize form form main.vb)
                    Call GetWebService(strSymbolSelect)

                End If
                VisibleComboBox()
                ComboBox_Autocomplete.Text = ""

            End If
            bIsKeyDown = False
        End If

    End Sub

    ''' <summary>
    ''' Wheel turns over a closed combo set bIsMouseWheel, which stops SelectedValueChanged from
    ''' acting on items scrolled into the box; with the list dropped down, the flag stays False and
    ''' selections take effect.
    ''' </summary>
    Private Sub ComboBox_Autocomplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_Autocomplete.MouseWheel
        If ComboBox_Autocomplete.DroppedDown = True AndAlso ComboBox_Autocomplete.Visible = True Then
            bIsMouseWheel = False
        Else
            bIsMouseWheel = True
        End If
    End Sub

    Private Sub ComboBox_Autocomplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_Autocomplete.SelectedValueChanged


        ' A selection applies only when the combo is visible, its text differs from the active
        ' row's symbol cell, autocomplete is on and it did not come from wheel scrolling a closed
        ' combo. Example: picking the symbol already in the row does nothing.
        If ComboBox_Autocomplete.Visible = True AndAlso oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1) <> ComboBox_Autocomplete.Text AndAlso m_AutoComplete = True AndAlso Not bIsMouseWheel AndAlso ComboBox_Autocomplete.Visible Then
            ' Setting bIsKeyDown True makes the KeyDown handler ignore an Enter that follows this
            ' selection; PictureBox1_MouseUp clears the flag again.
            bIsKeyDown = True
            Dim strSymbolSelect As String = ComboBox_Autocomplete.Text.ToUpper

            ' Unlike the Enter handlers, this path has no branch for empty text.
            If CheckInAutoComplete(strSymbolSelect) = False Then
                CheckStepAgian()

            ElseIf CheckSymbolInPrice(strSymbolSelect) = False Then
                RaiseEvent SetCutomizeSymbolGroup() 'Set symboil from custonmize group (onclick reset settings custonmize form form main.vb)
                Call GetWebService(strSymbolSelect)

            End If
            VisibleComboBox() '<ComboBoxVisibel ='
            ComboBox_Autocomplete.Text = ""


        End If

    End Sub

#End Region

    ''' <summary>
    ''' The grid drawn into the picture box; its sort and hover events are handled below.
    ''' </summary>
    Public WithEvents oGridList As New StockGridList '<< stockgridview.dll   
    ''' <summary>
    ''' Holds the member names of ParamPriceSETAdvance in declaration order.
    ''' </summary>
    Dim arrColNames() As String = System.Enum.GetNames(GetType(ParamPriceSETAdvance))
    Dim arrColWidth() As Double = New Double() {0, 7, 9, 11}
    Public bLoaded As Boolean = False
    ''' <summary>
    ''' When False, the mouse handlers stop before any row action; True by default.
    ''' </summary>
    Public bGetWs As Boolean = True
    ''' <summary>
    ''' True from a combo selection until the next mouse-up or key, so the KeyDown handler skips one
    ''' Enter.
    ''' </summary>
    Dim bIsKeyDown As Boolean = False '-> get Service when Keyup or Press "ENTER"
    Dim bIsMouseWheel As Boolean = False '-> mouse scroll in combobox
    Dim strTimeOfServer As String = ""

    Dim ColumnList As String = ""

    Dim ColumnListDefault As String = ""
    Dim ColumnBackList As String = ""


#Region " KEY LANG "
#Region "Key Sign"

#End Region
#Region "Key benefit"
#End Region
#End Region

    Dim arrMinWidthColumn As Long() = New Long(16) {}
    Dim arrTextColumn As String() = New String(16) {}
    Dim strPOPC As String = ""

    Dim dictDisplayATOATC As New Dictionary(Of String, clsTimeItem)
    Dim dictDisplayPOPC As New Dictionary(Of String, String)
    Dim strCurMarketStatus As String = ""
    Dim timeFlashActice As Integer = 500
    Dim strPO_PC As String = "PO/C"
    Dim strPO_PC_Volume As String = "PO/CVol"
    Public oSymbolTypes As New List(Of String)
    Public oIndustrys As New List(Of String)
    Public oSectors As New List(Of String)
    Public oTfexs As New List(Of String)
    Dim strCurrentSelected As String = ""

    'Services'


    Dim dictDisplayMP As New Dictionary(Of String, clsTimeItem)  ' Key = Column index, Value = clsTimeItem
    Dim strCurrentSortColumn As String = ""

    Dim strCurrentSortType As String = ""

    'Services Call GetDesc'


    Dim strDragSymbol As String = ""

#Region "ComboBoxAutoComplete"
    Dim m_SymbolList As String = ""
    Public nPageIndex As Integer = 0

#End Region

    Dim m_FontName As String = ""
    Dim m_FontSize As Double = 0
    Dim m_AutoCompleteSymbolList As String = ""
    ''' <summary>
    ''' Chooses which handlers act on the combo: KeyDown and SelectedValueChanged when True,
    ''' KeyPress when False.
    ''' </summary>
    Dim m_AutoComplete As Boolean = True
    Dim m_DisplayVolume As Boolean = True
    Dim bDisplayBuySell As Boolean = True
    Dim m_URL As String = ""
    Dim m_KeyAuth As String = ""
    Dim m_Flash As Boolean = True
    Dim m_ToolTip As Boolean = True
    ''' <summary>
    ''' Painted on hovered Flag and BigLot cells by oGridList_MouseOver; oGridList_MouseLeave paints
    ''' them back with m_BgColor.
    ''' </summary>
    Dim m_BgLinkColor As Color = Color.Coral

    'Condition Bid/Off Vol To Bid, Down=Red

    Dim m_SaveColumn As String = ""
    ''' <summary>
    ''' While False (the default), MouseDown raises no SendBidOff.
    ''' </summary>
    Dim bTradingSet As Boolean = False
    Dim strMaxPOTimeSET As String = ""

    Public bCheckIsSelectOpenSymbol As Boolean = False
    ''' <summary>
    ''' Set by the host window like on its other price boards (DR symbols, order-book state flag).
    ''' </summary>
    Public oListOfSymbolDRx As New List(Of String)
    Public Property SupportOrderBookState As Boolean
    Private m_AppServerLoadingValue As Integer = 0
    Private oEncryptDecrypt As New TorneRel.Libraries.EncryptCharacter.EncryptCharacter


    'Condition from FormConfig'
    Dim m_DisplayPOVolume As Boolean = False
    Dim oTimesDisplayPOBg As New List(Of clsTimeItem)
    Dim bDisplayPoTime As Boolean = False
    Dim m_FlashBidOffVol As Boolean = False

    Dim oControlType As enumControlType = enumControlType.PriceAdvance

#Region "Connection to WebService"
#End Region

#Region "WebMethod"


    Dim MaxTimeStampPO As String = ""
    ''' <summary>
    ''' InitializeComponent runs first, then the pages collection, customize form, message object
    ''' and the lists used across the class are created; an exception here is caught and ignored, so
    ''' any field after the failing step stays Nothing.
    ''' </summary>
    Sub New()
        Try

            ' This call is required by the Windows Form Designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            FrmCustomize = New frmCustomizeColumn
            oPages = New clsPagesCollection
            dictIPO = New Dictionary(Of String, Single)
            oMsg = New TorneRel.Libraries.BroadcastMsg.Message
            listColumnDefault = New ArrayList
            listColumnBacklist = New ArrayList
            listValueColumnDefault = New ArrayList
            ListShowColumn = New List(Of String)
            arrIsSETSymbols = New List(Of String)
            arrIsTFEXSymbols = New List(Of String)

            strCurMarketStatus = ""
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After the grid sorts, its column name is mapped to an enum name; CurrentSortColumn and
    ''' SaveSortColumn are updated only when that name is not blank, but CurrentSortType is always
    ''' copied from the grid.
    ''' </summary>
    Private Sub oGridList_CurrentSortColumnSuccess() Handles oGridList.CurrentSortColumnSuccess

        Dim strColName As String = ""
        If Not oGridList Is Nothing AndAlso Not oGridList.CurrentColumnSort Is Nothing Then

            strColName = GetNameEnumByColumn(oGridList.CurrentColumnSort.Name)

            If strColName.Trim <> String.Empty Then
                CurrentSortColumn = strColName
                RaiseEvent SaveSortColumn(strColName, oGridList.TypeSorting)
            End If

            CurrentSortType = oGridList.TypeSorting
        End If


    End Sub


    ''' <summary>
    ''' Order matters: a pending dragged symbol is first applied to the hovered row through
    ''' GetWsFromDragSymbol, then header text is reported, then cursor and highlight are set.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver

        Try
            If Not strDragSymbol = String.Empty Then
                GetWsFromDragSymbol(Row)
            End If

            ' Header cells with numeric or empty text report "" instead of a column name.
            If Row = 0 AndAlso Not oGridList.TextMatrix(Row, Col) = String.Empty AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("") '#for form PriceSETMini#
            End If

            ' A hand cursor marks columns 19 to 30 and 107 to 134 on a filled row, the ranges the
            ' click handlers act on.
            If Row > 0 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                Select Case Col
                    Case 19 To 30, 107 To 134

                        PictureBox.Cursor = Cursors.Hand
                End Select
            Else
                PictureBox.Cursor = Cursors.Default

            End If

            ' While the tooltip is active the rest is skipped, so the highlight is not redrawn on
            ' every move.
            If Me.ToolTip1.Active = True Then Exit Sub
            Dim strTitle As String = ""


            Dim isShowBackColor As Boolean = False

            ' The Flag cell is highlighted only when CheckCursorFlag accepts the row's flag, and
            ' the BigLot cell only when its value is not 0.
            If Row > 0 AndAlso Col = idx.Flag AndAlso oPages.ActivePage.FindIndexOf(Row).Symbol <> "" AndAlso oPages.ActivePage.FindIndexOf(Row).Flag <> "" AndAlso CheckCursorFlag(oPages.ActivePage.FindIndexOf(Row).Flag) Then
                isShowBackColor = True
                strTitle = "Show detial..."

            ElseIf Row > 0 AndAlso Col = idx.BigLot AndAlso oPages.ActivePage.FindIndexOf(Row).Symbol <> "" AndAlso oPages.ActivePage.FindIndexOf(Row).BigLot <> 0 Then
                isShowBackColor = True
                strTitle = "DoubleClick to view BigLot with BigLot Summary.."
            End If
            ' Columns 3 and 4 on a filled row, and columns 45 and 46 when their text is neither
            ' empty nor "N/A", also get a hand cursor.
            If Row > 0 AndAlso Col = 3 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                Me.PictureBox1.Cursor = Cursors.Hand
            ElseIf Row > 0 AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 4 Then
                Me.PictureBox1.Cursor = Cursors.Hand
            Else
                If Row > 0 AndAlso Col = 45 AndAlso Not oGridList.TextMatrix(Row, 45) = String.Empty AndAlso Not oGridList.TextMatrix(Row, 45) = "N/A" Then
                    Me.PictureBox1.Cursor = Cursors.Hand
                ElseIf Row > 0 AndAlso Col = 46 AndAlso Not oGridList.TextMatrix(Row, 46) = String.Empty AndAlso Not oGridList.TextMatrix(Row, 46) = "N/A" Then
                    Me.PictureBox1.Cursor = Cursors.Hand
                Else
                    Me.PictureBox1.Cursor = Cursors.Default
                End If

            End If

            ' The tooltip text is set only when m_ToolTip is True, but the highlight and hand
            ' cursor are applied either way.
            If isShowBackColor Then
                If m_ToolTip Then
                    Me.ToolTip1.SetToolTip(Me.PictureBox1, strTitle)
                    Me.ToolTip1.Active = True

                End If
                Me.PictureBox1.Cursor = Cursors.Hand
                oGridList.BackColorMatrix(Row, Col) = m_BgLinkColor
                oGridList.DrawCell(Row, Col)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver ", ex.Message)
        Finally
            ' The tooltip is left active after every call, so later moves stop at the early exit
            ' above until MouseLeave turns it off.
            Me.ToolTip1.Active = True
        End Try
    End Sub
    ''' <summary>
    ''' Undoes MouseOver's highlight using the same Flag and BigLot conditions, restoring m_BgColor
    ''' on the cell.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Try


            RaiseEvent MouseLeaveColumn(False)
            ' Because MouseOver always leaves ToolTip1 active, this check passes after any hover;
            ' the finally below turns it off so the next MouseOver runs in full.
            If Not Me.ToolTip1.Active Then Exit Sub
            If Not bGetWs Then Exit Sub
            If Row < 1 Then Exit Sub
            If oPages.ActivePage.FindIndexOf(Row) Is Nothing Then Exit Sub

            If Row > 0 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                Select Case Col
                    Case 19 To 30, 107 To 134

                        PictureBox.Cursor = Cursors.Default
                End Select
            Else
                PictureBox.Cursor = Cursors.Default

            End If

            Dim isShow As Boolean = False


            If Row > 0 AndAlso Col = idx.Flag AndAlso oPages.ActivePage.FindIndexOf(Row).Symbol <> "" AndAlso oPages.ActivePage.FindIndexOf(Row).Flag <> "" AndAlso CheckCursorFlag(oPages.ActivePage.FindIndexOf(Row).Flag) Then
                isShow = True
            ElseIf Row > 0 AndAlso Col = idx.BigLot AndAlso oPages.ActivePage.FindIndexOf(Row).Symbol <> "" AndAlso oPages.ActivePage.FindIndexOf(Row).BigLot <> 0 Then
                isShow = True
            End If
            If Row > 0 AndAlso Col = 3 AndAlso oGridList.TextMatrix(Row, 1) <> "" Then
                Me.PictureBox1.Cursor = Cursors.Hand
            ElseIf Row > 0 AndAlso oGridList.TextMatrix(Row, 1) <> "" AndAlso Col = 4 Then
                Me.PictureBox1.Cursor = Cursors.Hand
            Else
                If Row > 0 AndAlso Col = 45 AndAlso Not oGridList.TextMatrix(Row, 45) = "" AndAlso Not oGridList.TextMatrix(Row, 45) = "N/A" Then
                    Me.PictureBox1.Cursor = Cursors.Hand
                ElseIf Row > 0 AndAlso Col = 46 AndAlso Not oGridList.TextMatrix(Row, 46) = "" AndAlso Not oGridList.TextMatrix(Row, 46) = "N/A" Then
                    Me.PictureBox1.Cursor = Cursors.Hand
                Else
                    Me.PictureBox1.Cursor = Cursors.Default
                End If

            End If

            If isShow Then
                Me.ToolTip1.Active = False
                Me.ToolTip1.SetToolTip(Me.PictureBox1, "")
                Me.PictureBox1.Cursor = Cursors.Default
                oGridList.BackColorMatrix(Row, Col) = m_BgColor
                oGridList.DrawCell(Row, Col)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave ", ex.Message)
        Finally
            ToolTip1.Active = False
        End Try
    End Sub

#End Region

#End Region


    ''' <summary>
    ''' Stores the current column layout in SaveColumn, as a left mouse-up on the grid does.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveColumn.Click
        SaveColumn = SetSaveColumn()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCustomize.Click
        ShowCustomize()
    End Sub


    ''' <summary>
    ''' Loads a fixed semicolon-separated symbol list into page 1; the empty items between the
    ''' trailing semicolons are passed as they stand.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strLoadSymbolList As String = "BBL;BANPU;QH;SCB;A;TOP;;;;"
        LoadSymbolList(strLoadSymbolList, 1)
    End Sub

    ''' <summary>
    ''' Sends one fixed semicolon-separated record string to DataIn.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataIn.Click
        DataIn("LE,PTT;85;2800000;115;112.5;10;16:40:00;308950;101;90;1;2.5;10;1;0.99;99;99;999;B;500;1000;100;50")

    End Sub

    ''' <summary>
    ''' Loads a fixed symbol list into the page given by nPageIndex.
    ''' </summary>
    Private Sub btnLoadSymbol_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoadSymbolPage1.Click
        Dim strLoadSymbolList As String = "BBL;SCB;;;"
        LoadSymbolList(strLoadSymbolList, nPageIndex)
    End Sub

End Class
