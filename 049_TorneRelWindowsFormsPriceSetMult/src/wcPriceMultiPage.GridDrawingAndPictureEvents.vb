' Draws a price grid onto PictureBox1 through oGridList and turns mouse and keyboard input on that
' surface into symbol editing and raised events. LoadControl builds the control once, in a fixed
' order: the refresh timer, the header row, one row per symbol on the active page, the styles and
' then the column widths. Row 1 is the header, and grid row k+2 holds
' oPages.ActivePage.Symbols(k). The Refresh* helpers change a cell only when its value differs and
' then start Timer1. FlagGetWs gates symbol editing: GetWebService clears it, and OnSpacebar and
' the mouse handlers skip their symbol work while it is false.
Option Explicit On
Imports TorneRel.Windows.Forms.PriceSetMultiPage.wcPopupMultiPage
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Partial Public Class wcPriceMultiPage
    Inherits UserControl

#Region "Public Function for work with autocomplete of combobox"
    ''' <summary>
    ''' Moves the active symbol to the next row and opens the autocomplete combo box over that row's
    ''' symbol cell.
    ''' </summary>
    Public Sub OnSpacebar()
        Try
            VisibleComboBox()

            ' Nothing moves while FlagGetWs is false, so a second request can't start while one is
            ' pending.
            If Not FlagGetWs Then Exit Sub

            Dim TempFont As Font
            ' With no active symbol, or a Row at or past Symbols.Count + 1 (the last data row), it
            ' wraps to the first symbol. Otherwise it takes the next one by list index.
            If (oPages.ActiveSymbol Is Nothing OrElse oPages.ActiveSymbol.Row >= oPages.ActivePage.Symbols.Count + 1) Then
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(0)
            Else
                Dim index As Byte = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
                oPages.ActiveSymbol = oPages.ActivePage.Symbols(index + 1)
            End If

            ' A new Font is built only when the configured name or size differ, so repeated
            ' spacebar presses reuse the existing font.
            If ComboBox_Autocomplete.Font Is Nothing OrElse ComboBox_Autocomplete.Font.Name <> strFontName OrElse ComboBox_Autocomplete.Font.Size <> intFontSize Then
                TempFont = New Font(strFontName, intFontSize)
                ComboBox_Autocomplete.Font = TempFont
            End If
            ComboBox_Autocomplete.SelectedText = ""

            ' The new active symbol's Row property chooses the grid row whose column 1 text seeds
            ' the combo box.
            ComboBox_Autocomplete.Text = oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1)

            ' The combo box is sized and placed to cover exactly the column 1 cell, so it looks
            ' like in-place editing.
            ComboBox_Autocomplete.Left = oGridList.GetCellLeft(oPages.ActiveSymbol.Row, 1)
            ComboBox_Autocomplete.Top = oGridList.GetCellTop(oPages.ActiveSymbol.Row, 1)
            ComboBox_Autocomplete.Height = oGridList.RowHeight
            ComboBox_Autocomplete.Width = oGridList.ColumnWidth(1)
            ShowComboBox()
            ComboBox_Autocomplete.Focus()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
#End Region

#Region "Private Function check TraceMode in AutoComplete"
    ''' <summary>
    ''' An empty text returns False. A non-empty text returns True when it is in the combo box's
    ''' AutoCompleteCustomSource, and otherwise falls through to VB's default False.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal sText As String) As Boolean
        If Not sText = "" Then
            Dim check As Boolean = ComboBox_Autocomplete.AutoCompleteCustomSource.Contains(sText)
            If check Then
                Return True
            End If
        Else
            Return False
        End If
    End Function
#End Region

#Region "Private Function check Symbol in Price control"
    ''' <summary>
    ''' Returns True when nSymbol is already on the active page, and also steps the active symbol
    ''' back one row as a side effect. When absent, or when an exception is caught, it returns the
    ''' default False.
    ''' </summary>
    Private Function CheckSymbolInPrice(ByVal nSymbol As String) As Boolean
        Try
            For Each oSymbol As clsSymbol In oPages.ActivePage.Symbols
                If oSymbol.Symbol = nSymbol Then
                    Dim NowIndex As Integer = oPages.ActivePage.Symbols.IndexOf(oPages.ActiveSymbol)
                    ' From index 0 it wraps to Symbols(oGridList.Rows - 2). The grid holds one
                    ' header row plus one row per symbol, so this is the last symbol: with 5
                    ' symbols, Rows is 6 and Symbols(4) is chosen.
                    If NowIndex = 0 Then
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridList.Rows - 2)
                    Else
                        oPages.ActiveSymbol = oPages.ActivePage.Symbols(NowIndex - 1)
                    End If
                    Return True
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Function
#End Region

#Region "Private Sub assign value of Lastpricetime to gridlist"
    Private Sub SetDateTimeColor()
        ' Data rows run from 2 to oGridList.Rows and skip the header. Column 11 holds the
        ' date/time value.
        For iRowIdx As Byte = 2 To oGridList.Rows
            RefreshFontColor(iRowIdx, 11, oDateTimeColor)
        Next
    End Sub
#End Region

#Region "Private Sub assign value of total volume to gridlist"
    Private Sub SetVolumeColor()
        ' Columns 9, 5 and 8 all share the volume color.
        For iRowIdx As Byte = 2 To oGridList.Rows
            RefreshFontColor(iRowIdx, 9, oVolumeColor)
            RefreshFontColor(iRowIdx, 5, oVolumeColor)
            RefreshFontColor(iRowIdx, 8, oVolumeColor)
        Next
    End Sub
#End Region

#Region "Private Sub assign value of total value to gridlist"
    Private Sub SetValueColor()
        For iRowIdx As Byte = 2 To oGridList.Rows
            RefreshFontColor(iRowIdx, 10, oValueColor)
        Next
    End Sub
#End Region

#Region "Private Sub GetWebService"
    ''' <summary>
    ''' Replaces the active symbol with Symbol and requests its data asynchronously with request
    ''' code "004".
    ''' </summary>
    Private Sub GetWebService(ByVal Symbol As String)
        Try
            ' An Exit Sub inside Try still runs the Finally block. So even when FlagGetWs is
            ' already false, it is cleared again and StartGetWs is still raised.
            If Not FlagGetWs Then Exit Sub
            ' The old symbol is removed from the page's ListOfSymbol before being overwritten, so
            ' the dictionary key doesn't outlive its row.
            If Not (oPages.ActiveSymbol.Symbol = "") Then
                If oPages.ActivePage.ListOfSymbol.ContainsKey(oPages.ActiveSymbol.Symbol) Then
                    oPages.ActivePage.ListOfSymbol.Remove(oPages.ActiveSymbol.Symbol)
                End If
            End If

            oPages.ActiveSymbol.Symbol = Symbol

            ws.ReturnValueAsync(strKeyAuth, "004", Symbol)

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            ' Clearing the flag here blocks further edits until code elsewhere sets it true again,
            ' for example once the async reply arrives.
            FlagGetWs = False
            RaiseEvent StartGetWs(Symbol, "SET")
        End Try
    End Sub

#End Region

#Region "Private Sub Set FontColor"
    ''' <summary>
    ''' Each non-empty symbol writes its own data and colors into the grid through
    ''' AddDataToGrid(Me). Empty placeholder rows are skipped.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            For Each oSymbol As clsSymbol In oPages.ActivePage.Symbols
                If Not (oSymbol.Symbol = "") Then
                    oSymbol.AddDataToGrid(Me)
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            ' The repaint is skipped before LoadControl finishes, because the grid may not be
            ' built yet.
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub
#End Region

#Region "Private Sub Set size of columns"
    ''' <summary>
    ''' Column widths are percentages of the picture box width, with a per-column minimum. For
    ''' example, 15% of an 800-pixel width gives 120, and a minimum of 150 would raise it to 150.
    ''' </summary>
    Private Sub ResizePictureBox()
        Dim i As Single
        Dim dblWidth As Double
        Try
            GetDC()
            ' Index 0 of arrColName is skipped. Grid columns are 1-based, matching arrColWidth and
            ' arrMinWidthColumn.
            For i = 1 To arrColName.Length - 1
                dblWidth = Math.Round(arrColWidth(i) * PictureBox1.Width / 100)
                If dblWidth < arrMinWidthColumn(i) Then
                    dblWidth = arrMinWidthColumn(i)
                End If
                oGridList.ColumnWidth(i) = dblWidth
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
#End Region

#Region "Private Sub init row table"
    ''' <summary>
    ''' Adds one grid row per symbol on the active page, below the header row, and sets each row's
    ''' alignment and number formats. Three symbols give grid rows 2, 3 and 4.
    ''' </summary>
    Private Sub DrawRow()
        Dim iRowIdx As Byte
        Try
            If oPages.ActivePage Is Nothing Then Exit Sub
            For iRowIdx = 2 To oPages.ActivePage.Symbols.Count + 1
                With oGridList
                    .AddItem("")
                    ' Column 1 (symbol text) is left-aligned and every numeric column is
                    ' right-aligned.
                    .TextAlignMatrix(iRowIdx, 1) = clsGridList.TextAlign.flexAlignLeftCenter
                    .TextAlignMatrix(iRowIdx, 2) = clsGridList.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(iRowIdx, 3) = clsGridList.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(iRowIdx, 4) = clsGridList.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(iRowIdx, 5) = clsGridList.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(iRowIdx, 6) = clsGridList.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(iRowIdx, 7) = clsGridList.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(iRowIdx, 8) = clsGridList.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(iRowIdx, 9) = clsGridList.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(iRowIdx, 10) = clsGridList.TextAlign.flexAlignRightCenter
                    .TextAlignMatrix(iRowIdx, 11) = clsGridList.TextAlign.flexAlignRightCenter
                    ' Columns 5, 8, 9 and 10 are whole numbers and columns 2 to 4, 6 and 7 have
                    ' two decimals. Column 11 gets no format string here.
                    .FormatStringMatrix(iRowIdx, 1) = ""
                    .FormatStringMatrix(iRowIdx, 2) = "#,##0.00"
                    .FormatStringMatrix(iRowIdx, 3) = "#,##0.00"
                    .FormatStringMatrix(iRowIdx, 4) = "#,##0.00"
                    .FormatStringMatrix(iRowIdx, 5) = "#,##0"
                    .FormatStringMatrix(iRowIdx, 6) = "#,##0.00"
                    .FormatStringMatrix(iRowIdx, 7) = "#,##0.00"
                    .FormatStringMatrix(iRowIdx, 8) = "#,##0"
                    .FormatStringMatrix(iRowIdx, 9) = "#,##0"
                    .FormatStringMatrix(iRowIdx, 10) = "#,##0"
                End With
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
#End Region

#Region "Private Sub set font color of First row "
    ''' <summary>
    ''' Re-applies the header text color to every column of row 1, starting the timer only for cells
    ''' that change.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        For i As Byte = 1 To arrColName.Length - 1
            RefreshFontColor(1, i, oFontHeaderColor)
        Next
    End Sub
#End Region

#Region "Private Sub set background color of First row "
    Private Sub SetHeaderBgColor()
        For i As Byte = 1 To arrColName.Length - 1
            RefreshBgColor(1, i, oHeaderBgColor)
        Next
    End Sub
#End Region

#Region "Function Compare ATO ATC Value"
    ''' <summary>
    ''' Returns a label in place of a zero value when there is volume, and otherwise returns
    ''' strValue unchanged.
    ''' </summary>
    Public Function CompareATO_ATC(ByVal strValue As String, ByVal dblVol As Double, ByVal strOrderBookState As String) As String
        Dim Result As String = ""
        Try
            ' With no configured wordings, GetStringATOATC receives Result and the server time,
            ' and may fill in the label.
            If dictDisplayATOATC.Count = 0 Then
                If CDbl(ChkVal(strValue)) = 0 AndAlso dblVol > 0 Then
                    oListsATOATC.GetStringATOATC(Result, strTimeOfServer)
                End If
            Else
                If CDbl(ChkVal(strValue)) = 0 AndAlso Not dblVol = 0 Then
                    ' With configured wordings, the lookup key is the order book state when
                    ' bSupportOrderBookState is set, and otherwise the current market status. An
                    ' empty or unknown key leaves Result empty.
                    If bSupportOrderBookState Then
                        If Not strOrderBookState = "" Then
                            If dictDisplayATOATC.ContainsKey(strOrderBookState) Then
                                Result = dictDisplayATOATC.Item(strOrderBookState).Wording
                            End If
                        End If
                    Else
                        If Not CurMarketStatus = "" Then
                            If dictDisplayATOATC.ContainsKey(CurMarketStatus) Then
                                Result = dictDisplayATOATC.Item(CurMarketStatus).Wording
                            End If
                        End If
                    End If
                End If
            End If

            ' Whenever no label was found, the original text is returned. For example, strValue
            ' "0" with dblVol 0 comes back as "0".
            If Result = "" Then
                Result = strValue
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

        Return Result
    End Function
#End Region

#Region "Refresh Font Color"
    ''' <summary>
    ''' Writes the color only when it differs from the cell's current color, so unchanged values
    ''' don't restart Timer1. The other Refresh* methods below follow the same pattern.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As Color)
        If oGridList.ForeColorMatrix(Row, Col) <> Color Then
            oGridList.ForeColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub
#End Region

#Region "Refresh UnderLine Font Font"
    Public Sub RefreshTextUnderLineMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal UnderLine As Boolean)
        If oGridList.TextUnderlineMatrix(Row, Col) <> UnderLine Then
            oGridList.TextUnderlineMatrix(Row, Col) = UnderLine
            Timer1.Start()
        End If
    End Sub
#End Region

#Region "Refresh Background color"
    Public Sub RefreshBgColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As Color)
        If oGridList.BackColorMatrix(Row, Col) <> Color Then
            oGridList.BackColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub
#End Region

#Region "Refresh text"
    Public Sub RefreshTextMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal value As String)
        If Not oGridList.TextMatrix(Row, Col) = value Then
            oGridList.TextMatrix(Row, Col) = value
            Timer1.Start()
        End If
    End Sub
#End Region

#Region "Function get Color Bid,Off,Avol,totalVol"
    ''' <summary>
    ''' Both values are rounded to whole numbers with thousands grouping before comparing. So
    ''' "1234.4" and "1234.2" both become "1,234" and count as equal.
    ''' </summary>
    Public Function GetCompareBidOffVolColor(ByVal CompareValue As String, ByVal InputValue As String) As Color
        CompareValue = Format(CDbl(ChkVal(CompareValue)), "#,##0")
        InputValue = Format(CDbl(ChkVal(InputValue)), "#,##0")

        ' When the rounded values are equal neither branch assigns, so the function returns the
        ' default Color value.
        If CDbl(InputValue) > CDbl(CompareValue) Then
            GetCompareBidOffVolColor = m_BidOffVolUpColor
        ElseIf CDbl(InputValue) < CDbl(CompareValue) Then
            GetCompareBidOffVolColor = m_BidOffVolDownColor
        End If
    End Function
#End Region

#Region "Private Get Color Up,Down,NoChange of Value"
    ''' <summary>
    ''' Non-numeric input leaves CheckNum at 0, so it is compared as zero. With CompareValue 10.5,
    ''' an input of "11" gives the up color, "10" gives down, and "10.5" gives no-change.
    ''' </summary>
    Public Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As String) As Color
        Dim CheckNum As Double
        If IsNumeric(InputValue) Then
            CheckNum = CDbl(InputValue)
        End If

        If CheckNum > CompareValue Then
            Return oUpColor
        ElseIf CheckNum < CompareValue Then
            Return oDownColor
        End If

        Return oNoChgColor
    End Function
#End Region

#Region "Private Sub Draw head table of picture"
    ''' <summary>
    ''' Creates the grid columns and draws the header as ordinary row 1 rather than the grid's own
    ''' column header. That is why data rows start at 2 throughout.
    ''' </summary>
    Private Sub DrawHeadTable()
        Try
            Dim i As Single
            For i = 1 To arrColName.Length - 1
                ' The initial widths use the same percentage rule as ResizePictureBox but without
                ' the minimums, which are applied later during load.
                oGridList.AddColumn(arrColName(i), Math.Round(arrColWidth(i) * PictureBox1.Width / 100))
            Next
            oGridList.ColumnHeaderVisible = False

            oGridList.AddItem("") 'add row header
            For i = 1 To arrColName.Length - 1
                oGridList.TextMatrix(1, i) = arrColName(i)
                oGridList.ForeColorMatrix(1, i) = oFontHeaderColor
                oGridList.BackColorMatrix(1, i) = oHeaderBgColor
                oGridList.FontBoldMatrix(1, i) = True
                oGridList.TextAlignMatrix(1, i) = clsGridList.TextAlign.flexAlignCenterCenter
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
#End Region

#Region "Private Sub Init Timer for Refresh data on grid"
    ''' <summary>
    ''' Creates Timer1 once with a 300 ms interval and its Tick handler, then leaves it stopped. The
    ''' Refresh* methods start it when a cell changes.
    ''' </summary>
    Private Sub InitialTimerRefresh()
        Try
            If Timer1 Is Nothing Then
                Timer1 = New Timer
                Timer1.Interval = 300 'ms
                AddHandler Timer1.Tick, AddressOf Timer1_Tick
            End If
            Timer1.Enabled = True
            Timer1.Stop()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
#End Region

#Region "Public Sub Load control"
    ''' <summary>
    ''' Builds the control once. Drawing the header and rows must come before the style and width
    ''' steps, which write into those rows and columns.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If bLoaded Then Exit Sub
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
            ' When PO time is displayed, the PO style (and the PO volume style when DisplayPOVol
            ' is set) is forced before the Set*Style calls, so those calls apply the forced
            ' values.
            Dim bNewDisplayPoTime As Boolean = IsDisplayPoTime()
            If bNewDisplayPoTime <> bDisplayPoTime Then
                bDisplayPoTime = bNewDisplayPoTime
            End If
            If bNewDisplayPoTime Then
                If Not ePoAvgStyle = enumPoAvg.PO Then
                    ePoAvgStyle = enumPoAvg.PO
                End If
                If DisplayPOVol Then
                    If Not ePoVolAccVolStyle = enumAccVolPoVol.POVol Then
                        ePoVolAccVolStyle = enumAccVolPoVol.POVol
                    End If
                End If
            End If
            SetPoAvgStyle()
            SetPoAvgBgStyle()
            SetPOVolAccVolStyle()
            SetPOVolAccVolBgStyle()

            ' A symbol list that is non-empty once semicolons are removed is loaded. Otherwise the
            ' page at nPageIndex becomes active.
            If Not strSymbolList Is Nothing AndAlso Not strSymbolList.Replace(";", "") = "" Then
                GetLoadSymbolList(strSymbolList)
            Else
                oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            PictureBox1.Refresh()
            ' bLoaded is set in Finally, so a load that threw still counts as done and later calls
            ' return at once.
            bLoaded = True
            SetDisplayPOPC()
        End Try
    End Sub
#End Region

#Region "Control Event Load"
    Private Sub wcPriceMultiPage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
#End Region

#Region "Picture Event MouseDoubleClick"
    ''' <summary>
    ''' Double-clicks act only while FlagGetWs is true, on a cell hit by OnMouseDown below the
    ''' header row, and only with the left button.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Try
            If FlagGetWs = True Then
                If oGridList.OnMouseDown(e.X, e.Y) Then
                    Dim iCol As Integer = oGridList.ColSel
                    Dim iRow As Integer = oGridList.RowSel
                    Dim Symbol As String = oGridList.TextMatrix(iRow, 1)
                    '21/11/2013 no need check contain stock on sub or rootsymbol in listofsymbol => can dbclick even the stock is removed=>copy to Basket
                    If iRow <= 1 Then Exit Sub
                    If e.Button = MouseButtons.Left Then
                        ' Column 2 always raises DoubleClickColumn. Column 3 raises it only when
                        ' the Chg style is shown, not PChg.
                        If Symbol <> "" AndAlso iCol = 2 Then
                            RaiseEvent DoubleClickColumn(Symbol, iRow, iCol)
                        ElseIf Symbol <> "" AndAlso iCol = 3 AndAlso eChgPChgStyle = enumChgPChg.Chg Then
                            RaiseEvent DoubleClickColumn(Symbol, iRow, iCol)
                        End If
                    End If
                    '21/11/2013 END no need check contain stock on sub or rootsymbol in listofsymbol => can dbclick even the stock is removed=>copy to Basket
                    '01/11/2012 open popup Bid/Offer/Pvol khi dbclick ve muc gia
                    If iRow = 1 Then Exit Sub
                    If e.Button = MouseButtons.Left Then
                        If Symbol <> "" Then
                            ' Columns 5 to 8 all raise OpenBidOffPVol with the row's symbol. Other
                            ' columns do nothing here.
                            Select Case iCol
                                Case 6, 7
                                    RaiseEvent OpenBidOffPVol(Symbol)
                                Case 5, 8
                                    RaiseEvent OpenBidOffPVol(Symbol)
                                Case Else
                            End Select
                        End If
                    End If
                    '01/11/2012 END open popup Bid/Offer/Pvol khi dbclick ve muc gia
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
#End Region

#Region "Picture Event MouseDown"
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim _Price As String
        Dim _iCol As Integer
        Dim _iRow As Integer
        Try
            ' Activated is raised on every press, before any other check.
            RaiseEvent Activated()  ''added 05/11/2012: to active to can return echoes from wcPriceET to basket

            VisibleComboBox()
            If oGridList Is Nothing Then Exit Sub
            If FlagGetWs Then
                If oGridList.OnMouseDown(e.X, e.Y) Then
                    _iRow = oGridList.RowSel
                    _iCol = oGridList.ColSel

                    ''added 12/01/2013, to show popup AutoComplete in AddSymbolMode
                    If e.Button = MouseButtons.Right Then
                        If oGridList IsNot Nothing AndAlso Not oGridList.TextMatrix(_iRow, 1) = "Enter" And Not _iRow = 1 Then
                            RaiseEvent OpenWith(oGridList.TextMatrix(_iRow, 1))
                        Else
                            RaiseEvent OpenWith("")
                        End If
                    End If
                    ''end added

                    If _iRow <> 1 Then
                        If e.Button = MouseButtons.Left Then
                            _Price = oGridList.TextMatrix(_iRow, 1)
                            If Not _Price = "" Then
                                ' A single left click on column 6 or 7 raises SendBidOff with the
                                ' column 1 text, the clicked cell's text and "BID" or "OFF" by
                                ' column.
                                Select Case _iCol
                                    Case 6, 7 'click column Bid, Offer
                                        If Not _Price = "" AndAlso e.Clicks = 1 Then
                                            '22/10/2012 add
                                            If _iCol = 7 Then
                                                RaiseEvent SendBidOff(_Price, oGridList.TextMatrix(_iRow, 7), TradeType.OFF.ToString.ToUpper)
                                            Else
                                                RaiseEvent SendBidOff(_Price, oGridList.TextMatrix(_iRow, 6), TradeType.BID.ToString.ToUpper)
                                            End If
                                            '22/10/2012 END add
                                        End If
                                End Select
                            End If

                        End If
                    End If

                    '26/09/2012 add funcs
                    If _iRow < 2 OrElse _iCol <> 1 Then Exit Sub
                    If e.Button = MouseButtons.Left Then
                        If Not oGridList Is Nothing AndAlso Not oGridList.TextMatrix(_iRow, _iCol) = "" AndAlso Not oGridList.TextMatrix(_iRow, _iCol) = "Enter" Then
                            RaiseEvent Drag(oGridList.TextMatrix(_iRow, _iCol), oGridList.ForeColorMatrix(_iRow, _iCol))
                        End If
                    End If
                    '26/09/2012 end add
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
#End Region

#Region "Picture Event MouseMove"
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If Not oGridList Is Nothing Then
            oGridList.OnMouseOver(e.X, e.Y)
        End If

    End Sub
#End Region

#Region "Picture Event MouseUp"
    ''' <summary>
    ''' Header clicks switch display styles, and a left click on a data row's symbol cell opens the
    ''' combo box editor there.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Try
            VisibleComboBox()
            ComboBox_Autocomplete.Text = ""
            If oGridList.OnMouseDown(e.X, e.Y) Then
                If oGridList.RowSel > oGridList.Rows OrElse oGridList.RowSel < 1 Then Exit Sub
                ' Header columns 4 and 3 toggle PO/AVG and Chg/PChg. Column 9 toggles POVol/AccVol
                ' only when DisplayPOVol is set. Each toggle assigns through the property rather
                ' than the field.
                If oGridList.RowSel = 1 AndAlso oGridList.ColSel = 4 Then
                    If ePoAvgStyle = enumPoAvg.AVG Then
                        PoAvgStyle = enumPoAvg.PO
                    ElseIf ePoAvgStyle = enumPoAvg.PO Then
                        PoAvgStyle = enumPoAvg.AVG
                    End If
                ElseIf oGridList.RowSel = 1 AndAlso oGridList.ColSel = 3 Then
                    If eChgPChgStyle = enumChgPChg.Chg Then
                        ChgPChgStyle = enumChgPChg.PChg
                    ElseIf eChgPChgStyle = enumChgPChg.PChg Then
                        ChgPChgStyle = enumChgPChg.Chg
                    End If
                ElseIf DisplayPOVol AndAlso oGridList.RowSel = 1 AndAlso oGridList.ColSel = 9 Then
                    If ePoVolAccVolStyle = enumAccVolPoVol.AccVol Then
                        POVolAccVolStyle = enumAccVolPoVol.POVol
                    ElseIf ePoVolAccVolStyle = enumAccVolPoVol.POVol Then
                        POVolAccVolStyle = enumAccVolPoVol.AccVol
                    End If
                End If

                '26/09/2012 update 
                If FlagGetWs AndAlso oGridList.RowSel > 1 Then
                    ' Grid row RowSel maps to symbol index RowSel - 2 because of the header row,
                    ' and the row number is stored on the symbol for OnSpacebar.
                    oPages.ActiveSymbol = oPages.ActivePage.Symbols(oGridList.RowSel - 2)
                    oPages.ActiveSymbol.Row = oGridList.RowSel

                    If oGridList.ColSel = 1 Then
                        If e.Button = MouseButtons.Left Then
                            ComboBox_Autocomplete.Text = oGridList.TextMatrix(oGridList.RowSel, oGridList.ColSel).ToUpper
                            ' The upper-cased text is fully selected, so typing replaces it.
                            ComboBox_Autocomplete.SelectionLength = Len(ComboBox_Autocomplete.Text)
                            ComboBox_Autocomplete.Left = oGridList.GetCellLeft(oGridList.RowSel, oGridList.ColSel)
                            ComboBox_Autocomplete.Top = oGridList.GetCellTop(oGridList.RowSel, oGridList.ColSel)
                            ComboBox_Autocomplete.Width = oGridList.ColumnWidth(1)

                            ComboBox_Autocomplete.Height = oGridList.RowHeight
                            ShowComboBox()
                            ComboBox_Autocomplete.Focus()
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            ' bIsKeyDown is reset on every mouse up, including when an exception was caught.
            bIsKeyDown = False
        End Try
    End Sub
#End Region

#Region "Picture Event paint line"
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' Columns are drawn before rows on the same Graphics.
        oGridList.DrawColumns(e.Graphics)
        oGridList.DrawRows(e.Graphics)
    End Sub
#End Region

#Region "Resize Picture box"
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        ' Resizing before load is ignored, since the grid columns don't exist yet.
        If bLoaded Then
            VisibleComboBox()
            ResizePictureBox()
            GetDC()
            PictureBox1.Refresh()
        End If
    End Sub
#End Region

End Class
