' Builds and fills the trade-log view: a four-column summary grid and a two-cell buy/sell bar grid
' on PictureBox1, and a six-column trade list drawn on PictureBox2. Column widths are percentages
' of PictureBox1's width. GetWebService sends the symbol and time window as one asynchronous
' request, and WebServices_ReturnValueCompleted parses the reply into clsItemTrade objects on the
' active symbol, which then shows them. The bGetWs flag and SetEnableControl keep one request in
' flight at a time. Every method reports exceptions through SendErrorMsg rather than throwing.
Imports System.Math

Imports TorneRel.Libraries
Imports TorneRel.Libraries.StockGridView
Imports clsGridList.clsGridList
Imports clsGridList.TextAlign
Imports TorneRel.Windows.Forms.TradeLog.mdlTradeLogs

Partial Public Class wcTradeLog
    Inherits System.Windows.Forms.UserControl

#Region "Private Sub"
    ''' <summary>
    ''' Lays out the summary grid as four columns by four rows: rows 1 and 3 hold captions and rows
    ''' 2 and 4 hold values. Which caption goes in which column depends on how each column number
    ''' matches a Grid_Col member.
    ''' </summary>
    Private Sub DrawHead()
        Try
            GetDC()

            With oGridHead
                For i As Byte = 1 To 4
                    ' Widths are percentages of PictureBox1's width, rounded by Math.Round; for
                    ' example, 30 percent of 333 px is 99.9, which becomes 100.
                    .AddColumn(CStr(i), Round(ColWidth_GridHead(i) * Me.PictureBox1.Width / 100))
                Next

                .ColumnHeaderVisible = False
                .Border = True
                .AddItem("")
                .AddItem("")
                .AddItem("")
                .AddItem("")

                ' Column 3 gets a merge value of 1 in rows 3 and 4. Column 4 gets no text, bold or
                ' alignment in those rows (see the ii < 4 test below), so the lower half of the
                ' grid has only three labelled cells.
                .MergeColumnMatrix(3, 3) = 1
                .MergeColumnMatrix(4, 3) = 1

                For ii As Byte = 1 To 4
                    If ii = Grid_Col.txtPeriodAVGPrice Then
                        .TextMatrix(1, ii) = "Period AVG Price"
                        .TextMatrix(2, ii) = "0.000"
                        .TextMatrix(3, ii) = "Period%Chg"
                        .TextMatrix(4, ii) = "0.00"
                    ElseIf ii = Grid_Col.txtNoTrade Then
                        .TextMatrix(1, ii) = "No. Trade"
                        .TextMatrix(2, ii) = "0"
                        .TextMatrix(3, ii) = "Period High"
                        .TextMatrix(4, ii) = "0.00"
                    ElseIf ii = Grid_Col.txtBuy Then
                        .TextMatrix(1, ii) = "Buy"
                        .TextMatrix(2, ii) = "0"
                        .TextMatrix(3, ii) = "Period Low"
                        .TextMatrix(4, ii) = "0.00"
                    ElseIf ii = Grid_Col.txtSell Then
                        .TextMatrix(1, ii) = "Sell"
                        .TextMatrix(2, ii) = "0"
                    End If
                    .FontBoldMatrix(1, ii) = True
                    .FontBoldMatrix(2, ii) = True
                    .TextAlignMatrix(1, ii) = CenterCell
                    .TextAlignMatrix(2, ii) = RightCell
                    If ii < 4 Then
                        .FontBoldMatrix(3, ii) = True
                        .FontBoldMatrix(4, ii) = True
                        .TextAlignMatrix(3, ii) = CenterCell
                        .TextAlignMatrix(4, ii) = RightCell
                    End If
                Next
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Builds a one-row, two-cell grid whose cells show the buy and sell percentages on the buy and
    ''' sell colours.
    ''' </summary>
    Private Sub DrawGraph()
        Try
            GetDC()
            With oGridGraph
                For i As Byte = 1 To 2
                    ' Each cell's width comes from its ColWidth_GridGraph percentage of
                    ' PictureBox1's width. ClearValueGrid later resets both to 50 percent.
                    .AddColumn("", Round(ColWidth_GridGraph(i) * Me.PictureBox1.Width / 100))
                Next

                .ColumnHeaderVisible = False
                .AddItem("")
                'these cells for bar percent show

                .BackColorMatrix(1, 1) = m_BuyColor
                .BackColorMatrix(1, 2) = m_SellColor

                For ii As Byte = 1 To 2 'Column
                    .FontBoldMatrix(1, ii) = True
                    .ForeColorMatrix(1, ii) = Color.White
                    .TextAlignMatrix(1, ii) = CenterCell
                    .FormatStringMatrix(1, ii) = "#,##0.00"
                    .TextMatrix(1, ii) = "0.00 %"
                Next
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the six trade-list columns with header colours, fixes the list's behaviour (no
    ''' selection, swapping, sorting or resizing) and points it at PictureBox2 for drawing.
    ''' </summary>
    Private Sub DrawGridData()
        Dim m_Text As String = ""
        Dim m_Width As Double = 0
        Dim x As Single

        Try
            With oGridlist
                For x = 1 To 6
                    m_Text = ColName_Grid(x)
                    m_Width = ColWidth_Grid(x)

                    ' AddColumn and InitialEditColumn get the same title and width, so the two
                    ' column setups stay the same size.
                    .AddColumn(m_Text, Round(m_Width * Me.PictureBox1.Width / 100), m_FontHeaderColor, m_HeaderBgColor, CenterCell)
                    .InitialEditColumn(m_Text, Math.Round(m_Width * Me.PictureBox1.Width / 100), StockGridList.TypeColumnSort.None)
                    ' Row 0 is the header row here, which is also where the merge value of 2 is
                    ' set for column 4 below.
                    .FontBoldMatrix(0, x) = True
                Next

                .PolygonColor = m_FontHeaderColor
                .ColumnBorder3D = Border3DStyle.Adjust
                .TopPos = 0
                .PictureBox = PictureBox2

                .AutoScrollBar = True
                .ColumnHeaderVisible = True
                .CanSelectionRow = False
                .CanSwapColumn = False
                .CanSortByColumn = False
                .CanResizeColumn = False
                .MergeColumnMatrix(0, 4) = 2

            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary> Add one row </summary>
    Public Sub DrawRow(ByVal RRow As Integer)
        Try
            With oGridlist
                .AddItem("")

                .TextMatrix(RRow, 1) = RRow
                .TextAlignMatrix(RRow, 1) = LeftCell
                .TextAlignMatrix(RRow, 2) = RightCell
                .TextAlignMatrix(RRow, 3) = RightCell
                .TextAlignMatrix(RRow, 4) = CenterCell

                .TextAlignMatrix(RRow, 5) = RightCell
                .TextAlignMatrix(RRow, 6) = RightCell

            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Head and graph grids take a full border in m_GridColor, while the list takes the colour for
    ''' both its column lines and its outer border.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            With oGridHead
                .Border = True
                .BorderColor = m_GridColor
            End With

            With oGridGraph
                .Border = True
                .BorderColor = m_GridColor
            End With

            With oGridlist
                .ColumnBorderColor = m_GridColor
                .BorderColor = m_GridColor
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Puts the same background colour on all three grids, both picture boxes and the control
    ''' itself, so no area shows a different colour.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            With oGridHead
                .BackColor = m_BgColor
            End With

            With oGridGraph
                .BackColor = m_BgColor
            End With

            With oGridlist
                .BackColor = m_BgColor
            End With

            PictureBox1.BackColor = m_BgColor

            PictureBox2.BackColor = m_BgColor

            Me.BackColor = m_BgColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only the caption rows (1 and 3) of the summary grid get the header colour. Row 3 of the Sell
    ''' column is left out because it holds no caption.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Try
            pnlPeriod.BackColor = m_HeaderBgColor
            lbPeriod.BackColor = m_HeaderBgColor
            pnlPage.BackColor = m_HeaderBgColor

            With oGridHead
                .BackColorMatrix(1, Grid_Col.txtPeriodAVGPrice) = m_HeaderBgColor
                .BackColorMatrix(1, Grid_Col.txtNoTrade) = m_HeaderBgColor
                .BackColorMatrix(1, Grid_Col.txtBuy) = m_HeaderBgColor
                .BackColorMatrix(1, Grid_Col.txtSell) = m_HeaderBgColor
                .BackColorMatrix(3, Grid_Col.txtPeriodAVGPrice) = m_HeaderBgColor
                .BackColorMatrix(3, Grid_Col.txtNoTrade) = m_HeaderBgColor
                .BackColorMatrix(3, Grid_Col.txtBuy) = m_HeaderBgColor
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Fills in only the times that are still empty, so times the user already set are kept. SET
    ''' symbols listed in arrListOfSymbolDRx get the DRx window, other SET symbols get the SET
    ''' window, and any other log type gets the TFEX window.
    ''' </summary>
    Private Sub SetStartTime()
        Try
            If TradeLogType = enumTradeLogType.TradeLogSET Then
                If m_StartTime = "" Then
                    If arrListOfSymbolDRx.Contains(SymbolList) = True Then
                        m_StartTime = START_TIME_SET_DRX
                    Else
                        m_StartTime = START_TIME_SET
                    End If
                End If

                If m_EndTime = "" Then
                    If arrListOfSymbolDRx.Contains(SymbolList) = True Then
                        m_EndTime = END_TIME_SET_DRX
                    Else
                        m_EndTime = END_TIME_SET
                    End If
                End If
            Else
                If m_StartTime = "" Then
                    m_StartTime = START_TIME_TFEX
                End If

                If m_EndTime = "" Then
                    m_EndTime = END_TIME_TFEX
                End If
            End If
            ' CDate throws if a time cannot be parsed. The Finally still sends the raw strings
            ' through SendStartEndTime. The text is in the pickers' own format (Mono's picker
            ' parses its text with exactly that format).
            dtpStart.Text = Strings.Format(CDate(m_StartTime), dtpStart.CustomFormat)
            dtpEnd.Text = Strings.Format(CDate(m_EndTime), dtpEnd.CustomFormat)

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            RaiseEvent SendStartEndTime(m_StartTime, m_EndTime)
        End Try
    End Sub

    ''' <summary>
    ''' Fills three fixed text tables starting at index 0: two percent patterns for the graph, four
    ''' head captions and six data-column texts. Each array must have at least that many slots.
    ''' </summary>
    Private Sub SetArrTextColumn()
        Try
            'ArrTextColumn
            ArrTextColumnGraph(0) = "###,000.00%"
            ArrTextColumnGraph(1) = "###,000.00%"

            ArrTextColumnHead(0) = "Period AVG Price"
            ArrTextColumnHead(1) = "Period High"
            ArrTextColumnHead(2) = " Buy "
            ArrTextColumnHead(3) = " Sell "

            ArrTextColumnData(0) = "10:10:10"
            ArrTextColumnData(1) = "Volume"
            ArrTextColumnData(2) = "Price"
            ArrTextColumnData(3) = "x"
            ArrTextColumnData(4) = "B"
            ArrTextColumnData(5) = "Chg"

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Resets the view to its empty state, but does nothing when no symbol is active yet.
    ''' </summary>
    Public Sub ClearValueGrid()
        Try
            If oListOfSymbol.ActiveSymbol Is Nothing Then Exit Sub

            With oGridHead
                .TextMatrix(2, Grid_Col.txtPeriodAVGPrice) = "0.00"
                .TextMatrix(2, Grid_Col.txtNoTrade) = "0"
                .TextMatrix(2, Grid_Col.txtBuy) = "0"
                .TextMatrix(2, Grid_Col.txtSell) = "0"

                .TextMatrix(4, Grid_Col.txtPeriodAVGPrice) = "0.00"
                .TextMatrix(4, Grid_Col.txtNoTrade) = "0.00"
                .TextMatrix(4, Grid_Col.txtBuy) = "0.00"
            End With
            ' RemoveAllItem runs only when the list has rows.
            If oGridlist.Rows > 0 Then
                oGridlist.RemoveAllItem()
            End If

            With oGridGraph
                ' Splits the bar evenly again: on a 400 px PictureBox1 each cell becomes 200 px
                ' wide, with both showing 0.00 %.
                .ColumnWidth(Grid_Col.txtPeriodAVGPrice) = 50 * Me.PictureBox1.Width / 100
                .ColumnWidth(Grid_Col.txtNoTrade) = 50 * Me.PictureBox1.Width / 100

                .TextMatrix(1, Grid_Col.txtPeriodAVGPrice) = "0.00 %"
                .TextMatrix(1, Grid_Col.txtNoTrade) = "0.00 %"
            End With

            ' The page label shows "0/0" and the page buttons are updated to match before both
            ' boxes are redrawn.
            lbPage.Text = "0/0"
            SetEnabledButtonPage()
            Me.PictureBox1.Refresh()
            Me.PictureBox2.Refresh()

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Space and Escape both move the focus to the symbol combo box, so typing a new symbol can
    ''' start at once.
    ''' </summary>
    Public Sub OnSpacebar()
        Try
            ComboBox_AutoComplete.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub OnESC()
        Try
            ComboBox_AutoComplete.Focus()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the active symbol for the current m_SymbolList and starts the asynchronous request.
    ''' The reply is handled in WebServices_ReturnValueCompleted.
    ''' </summary>
    Private Sub GetWebService()
        Dim strData As String

        Try
            ' bGetWs allows only one request in flight. It is cleared here and set back in
            ' WebServices_ReturnValueCompleted, when CheckChgTime rejects the range, or in the
            ' Catch below if starting the call fails.
            If bGetWs = True Then
                bGetWs = False
                Call SetEnableControl(False)

                With oListOfSymbol

                    ' A rejected time range gives the flag and the controls back right away,
                    ' because no reply will arrive to do it.
                    If Not .CheckChgTime Then
                        bGetWs = True
                        Call SetEnableControl(True)
                        Exit Sub
                    End If

                    ' A symbol that FindOldSymbol does not find is added as a new clsSymbol and
                    ' made active. Its fetch window is SET, SET DRx or TFEX, chosen the same way
                    ' as in SetStartTime.
                    If Not .FindOldSymbol(m_SymbolList) Then
                        oSymbol = New clsSymbol(Me)

                        .ListOfSymbol.Add(oSymbol)
                        .ActiveSymbol = oSymbol
                        .ActiveSymbol.NameSymbol = m_SymbolList
                        If TradeLogType = enumTradeLogType.TradeLogSET Then
                            If Not arrListOfSymbolDRx.Contains(SymbolList) Then
                                .ActiveSymbol.TimeStartGet = START_TIME_SET
                                .ActiveSymbol.TimeEndGet = END_TIME_SET
                            Else
                                .ActiveSymbol.TimeStartGet = START_TIME_SET_DRX
                                .ActiveSymbol.TimeEndGet = END_TIME_SET_DRX
                            End If
                        Else
                            .ActiveSymbol.TimeStartGet = START_TIME_TFEX
                            .ActiveSymbol.TimeEndGet = END_TIME_TFEX
                        End If

                    Else
                        'clear AllItem
                        If oListOfSymbol.ActiveSymbol.Symbols.Count = 0 Then
                            ' The current active symbol holds no trades yet, so it is reused and
                            ' only its fetch window is reset.
                            If TradeLogType = enumTradeLogType.TradeLogSET Then
                                If Not arrListOfSymbolDRx.Contains(SymbolList) Then
                                    .ActiveSymbol.TimeStartGet = START_TIME_SET
                                    .ActiveSymbol.TimeEndGet = END_TIME_SET
                                Else
                                    .ActiveSymbol.TimeStartGet = START_TIME_SET_DRX
                                    .ActiveSymbol.TimeEndGet = END_TIME_SET_DRX
                                End If
                            Else
                                .ActiveSymbol.TimeStartGet = START_TIME_TFEX
                                .ActiveSymbol.TimeEndGet = END_TIME_TFEX
                            End If
                        Else
                            ' The active symbol already holds trades, so the whole list is emptied
                            ' and a fresh symbol replaces it. Afterwards the list holds only this
                            ' one symbol.
                            .ListOfSymbol.Clear()

                            oSymbol = New clsSymbol(Me)

                            .ListOfSymbol.Add(oSymbol)
                            .ActiveSymbol = oSymbol
                            .ActiveSymbol.NameSymbol = m_SymbolList
                            If TradeLogType = enumTradeLogType.TradeLogSET Then
                                If Not arrListOfSymbolDRx.Contains(SymbolList) Then
                                    .ActiveSymbol.TimeStartGet = START_TIME_SET
                                    .ActiveSymbol.TimeEndGet = END_TIME_SET
                                Else
                                    .ActiveSymbol.TimeStartGet = START_TIME_SET_DRX
                                    .ActiveSymbol.TimeEndGet = END_TIME_SET_DRX
                                End If
                            Else
                                .ActiveSymbol.TimeStartGet = START_TIME_TFEX
                                .ActiveSymbol.TimeEndGet = END_TIME_TFEX
                            End If
                        End If

                    End If

                    .ActiveSymbol.StartDate = m_StartTime
                    .ActiveSymbol.EndDate = m_EndTime

                    strData = ""
                    If m_TradelogType = enumTradeLogType.TradeLogSET Then
                        ' The payload is symbol, start and end joined by "|". For example, symbol
                        ' ABC with start S and end E sends "ABC|S|E". SET uses request code "0019"
                        ' and TFEX uses "0020", with the same payload layout.
                        strData = m_SymbolList & "|" & .ActiveSymbol.StartDate & "|" & .ActiveSymbol.EndDate
                        WebService.ReturnValueAsync(KeyAuth, "0019", strData)
                        RaiseEvent StartGetWs(m_SymbolList, "SET")
                    Else 'Tradelog TFEX
                        strData = m_SymbolList & "|" & .ActiveSymbol.StartDate & "|" & .ActiveSymbol.EndDate
                        WebService.ReturnValueAsync(KeyAuth, "0020", strData)
                        RaiseEvent StartGetWs(m_SymbolList, "TFEX")
                    End If

                End With

            End If
        Catch ex As Exception
            bGetWs = True
            Call SetEnableControl(True)
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Parses the reply, a "|"-separated record. Field 1 holds the trades, fields 2 to 5 go to
    ''' SetCeilingFloorPrevBordPrior, and fields 6 and 7 hold the data start and end for the current
    ''' market. The reply then feeds the active symbol and its display.
    ''' </summary>
    Private Sub WebServices_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles WebService.ReturnValueCompleted
        Dim strRet As String = ""
        Dim arrMain() As String = Nothing
        Dim arrItem() As String = Nothing
        Dim arrText() As String = Nothing
        Dim strLast As String = "0.00"

        Try
            Try
                ' Reading e.Result rethrows a failed or cancelled call. Swallowing that leaves
                ' strRet empty, which splits to a single empty field, fails the field 1 test below
                ' and clears the grid.
                strRet = e.Result
            Catch
            End Try

            ' The test matches "ERROR" or "Error" anywhere in the text and is case-sensitive. The
            ' Exit Sub still runs the Finally, so controls are re-enabled and LoadComplete is
            ' raised.
            If InStr(strRet, "ERROR") > 0 OrElse InStr(strRet, "Error") > 0 Then
                'clear old data
                ClearValueGrid()
                Exit Sub
            End If


            CurrentPage = 1

            arrMain = strRet.Split("|"c)

            If Not arrMain Is Nothing Then
                If arrMain.Length >= 6 Then
                    Call SetCeilingFloorPrevBordPrior(arrMain(2), arrMain(3), arrMain(4), arrMain(5))
                End If
            End If

            ' All four date strings are cleared first, so a short reply never leaves dates from an
            ' earlier symbol. Fields 6 and 7 are stored only when at least eight fields arrive.
            strStartDateDataTFEX = ""
            strEndDateDataTFEX = ""
            strStartDateDataDRx = ""
            strEndDateDataDRx = ""

            If Not arrMain Is Nothing Then
                If arrMain.Length >= 8 Then
                    If TradeLogType = enumTradeLogType.TradeLogTFEX Then
                        strStartDateDataTFEX = arrMain(6)
                        strEndDateDataTFEX = arrMain(7)
                    Else
                        strStartDateDataDRx = arrMain(6)
                        strEndDateDataDRx = arrMain(7)
                    End If
                End If
            End If

            If Not arrMain Is Nothing AndAlso arrMain.Length >= 2 AndAlso arrMain(1) <> "" Then
                ' Trades are separated by "#" and each trade's fields by ";". Only fields 0
                ' (price), 2 (side), 4 (volume) and 6 (time) are read, so every trade needs at
                ' least seven fields. Otherwise the Catch runs after earlier trades have already
                ' been stored.
                arrItem = arrMain(1).Split("#"c)

                Dim i As Integer = 0

                Do While i <= arrItem.Length - 1
                    oItemTrade = New clsItemTrade
                    arrText = arrItem(i).Split(";"c)

                    With oItemTrade
                        If IsNumeric(arrText(0)) Then
                            .Price = arrText(0)
                        Else
                            .Price = "0.00"
                        End If
                        strLast = .Price

                        ' The change is measured from Prev, or from IPO when Prev is 0, and is 0
                        ' when both are 0. For example, price 12.50 with Prev 12.00 gives 0.50,
                        ' and with Prev 0 and IPO 10 it gives 2.50.
                        If oListOfSymbol.ActiveSymbol.Prev = 0 AndAlso oListOfSymbol.ActiveSymbol.IPO = 0 Then
                            .Chg = 0
                        ElseIf oListOfSymbol.ActiveSymbol.Prev <> 0 Then
                            .Chg = CDbl(.Price) - oListOfSymbol.ActiveSymbol.Prev
                        ElseIf oListOfSymbol.ActiveSymbol.Prev = 0 AndAlso oListOfSymbol.ActiveSymbol.IPO <> 0 Then
                            .Chg = CDbl(.Price) - oListOfSymbol.ActiveSymbol.IPO
                        End If

                        .Side = arrText(2)

                        .Volume = ChkVal(arrText(4))
                        .Time = Strings.Format(CDate(arrText(6)), "HH:mm:ss")
                    End With
                    ' Inserting at 0 reverses the reply order, so the last trade received ends up
                    ' first. strLast is that trade's price.
                    oListOfSymbol.ActiveSymbol.Symbols.Insert(0, oItemTrade)
                    i += 1
                Loop

                ' The last price sets the number of decimals. Then the trades are stored, the
                ' totals are computed and the list is drawn, in that order.
                SetFormatValueLast(strLast, oListOfSymbol.ActiveSymbol)

                oListOfSymbol.ActiveSymbol.AddDataToTemp()

                oListOfSymbol.ActiveSymbol.ShowTotalValue(Nothing)

                oListOfSymbol.ActiveSymbol.ShowData()


                If bLoaded Then RaiseEvent ItemChanged(m_SymbolList)
            Else
                ' A reply with no trade field clears the grid instead of keeping the previous
                ' symbol's rows.
                ClearValueGrid()
            End If


        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' This block runs on success, on error replies and after exceptions, so the request
            ' flag, the enabled controls, focus, the LoadComplete event and the time event are
            ' always restored or raised.
            Try
                bGetWs = True
                Call SetEnableControl(True)
                Me.PictureBox2.Focus()
                ComboBox_AutoComplete.SelectionLength = 0

                If m_TradelogType = enumTradeLogType.TradeLogSET Then
                    RaiseEvent LoadComplete(m_SymbolList, "SET")
                Else 'Tradelog TFEX
                    RaiseEvent LoadComplete(m_SymbolList, "TFEX")
                End If
                RaiseEvent SendStartEndTime(m_StartTime, m_EndTime)

                RefreshPictureBoxAll()

            Catch ex As Exception
                RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Builds a display format whose decimal places match the last price. "12.50" gives "#,##0.00",
    ''' "12.125" gives "#,##0.000", and "12" has no point, so it keeps the default "#,##0.00".
    ''' </summary>
    Private Sub SetFormatValueLast(ByVal strLast As String, ByRef oValueSymbol As clsSymbol)
        Dim i As Integer
        Dim strFormat As String = "#,##0."
        Dim strAddFormat As String = "00"

        Try
            Dim arrFormat() As String = strLast.Split("."c)
            If UBound(arrFormat) > 0 Then
                strAddFormat = ""
                For i = 1 To arrFormat(1).Length
                    strAddFormat &= "0"
                Next
            End If
            strFormat &= strAddFormat
            oValueSymbol.FormatStringLast = strFormat
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the IPO price stored for the symbol in dictIPO. It returns 0 when the dictionary is
    ''' Nothing, the key is absent or the lookup throws, because the function's result is never
    ''' assigned in those cases.
    ''' </summary>
    Private Function GetIPOPrice(ByVal strSymbol As String) As Double
        Try
            If Not dictIPO Is Nothing Then
                If dictIPO.ContainsKey(strSymbol) Then
                    GetIPOPrice = dictIPO(strSymbol)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Function
#End Region

End Class
