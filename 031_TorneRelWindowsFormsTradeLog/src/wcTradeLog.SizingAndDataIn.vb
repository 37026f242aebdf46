' Lays out and fills a trade log user control: it sizes and positions its header, graph and data
' grids and applies their colours, and it takes incoming broadcast text and adds matching trades
' to the active symbol. Column widths come from percentage tables scaled to the picture box width,
' with a floor from measured header text. GetDC must run before SetMinColumnWidth and
' SetPositionControl, because both measure text through the shared gDC1. Incoming text goes from
' DataIn to DataInProcess and then PaintDataIn, all on the UI thread. Each step re-parses the text
' into the shared oMsg before reading its fields.
Imports TorneRel.Libraries.WebService
Imports System.Math
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.StockGridView
Imports System.Web.Services
Imports System.Drawing.Drawing2D
Imports clsGridList

Partial Public Class wcTradeLog
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Colours the time column (column 1) of the data grid. The default Row of -1 means every row
    ''' from 1 to Rows; any other value colours just that row.
    ''' </summary>
    Public Sub SetDateTimeColor(Optional ByVal Row As Integer = -1)
        Try
            With oGridlist

                If Row = -1 Then
                    For intRow As Integer = 1 To .Rows
                        .ForeColorMatrix(intRow, 1) = m_DateTimeColor
                    Next
                Else
                    .ForeColorMatrix(Row, 1) = m_DateTimeColor
                End If

            End With
        Catch ex As Exception
            ' Errors are not rethrown; they are reported through SendErrorMsg with the method name
            ' and error line, as in every method here.
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Resets the full-name label and the header grid's value cells to the normal colour.
    ''' </summary>
    Private Sub SetNormalColor()
        Try
            lbFullName.ForeColor = m_NormalColor

            With oGridHead
                Dim intCol As Integer
                ' Row 2 uses columns 1 to 4, but row 4 only columns 1 to 3, so column 4 of row 4
                ' keeps whatever colour it already has.
                For intCol = 1 To 4
                    .ForeColorMatrix(2, intCol) = m_NormalColor
                    If intCol < 4 Then
                        .ForeColorMatrix(4, intCol) = m_NormalColor
                    End If
                Next
            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Measures each column title at 10 pt and stores its rounded pixel width as the lower bound
    ''' used by the resize methods. The arrays are zero-based while grid columns start at 1, hence
    ''' intCol - 1.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Try
            Dim Font As New Font("Tahoma", 10)
            Dim sizeText As SizeF

            For intCol As Integer = 1 To 4
                ' gDC1 must already be set by GetDC, or this throws and is reported as an error.
                sizeText = gDC1.MeasureString(ArrTextColumnHead(intCol - 1), Font)
                ArrMinWidthColumnHead(intCol - 1) = Math.Round(sizeText.Width)
            Next

            For intCol As Integer = 1 To 2
                sizeText = gDC1.MeasureString(ArrTextColumnGraph(intCol - 1), Font)
                ArrMinWidthColumnGraph(intCol - 1) = Math.Round(sizeText.Width)
            Next

            ' Data column titles are measured against PictureBox2, which hosts the data grid,
            ' through a temporary Graphics that is disposed below.
            Dim g As Graphics = Graphics.FromHwnd(PictureBox2.Handle)


            For intCol As Integer = 1 To 6
                sizeText = g.MeasureString(ArrTextColumnData(intCol - 1), Font)
                ArrMinWidthColumnData(intCol - 1) = Math.Round(sizeText.Width)
            Next

            g.Dispose()
            Font.Dispose()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#Region "SizeEvents"
    ''' <summary>
    ''' Creates the Graphics for PictureBox1 and hands the same object to the header and graph
    ''' grids, so they draw and measure through one shared context.
    ''' </summary>
    Public Sub GetDC()
        Try
            gDC1 = Graphics.FromHwnd(Me.PictureBox1.Handle)

            oGridHead.gDC = gDC1
            oGridGraph.gDC = gDC1
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sets header and graph column widths from PictureBox1's width, then repositions the controls.
    ''' It does nothing while the box has zero width or height, such as when it is minimised.
    ''' </summary>
    Private Sub ReSizePicturebox1()
        Dim intTempWidth As Double = 0
        Dim ColWidthNew As Double = 0
        Try
            If Me.PictureBox1.Width > 0 And Me.PictureBox1.Height > 0 Then

                For i As Integer = 1 To 4
                    ' ColWidth_GridHead holds percentages. For example, 25 on a 400 px box gives
                    ' 100 px; if the title needs 120 px, the minimum of 120 wins.
                    intTempWidth = Round(ColWidth_GridHead(i) * (Me.PictureBox1.Width / 100))
                    If intTempWidth < ArrMinWidthColumnHead(i - 1) Then
                        intTempWidth = ArrMinWidthColumnHead(i - 1)
                    End If
                    Me.oGridHead.ColumnWidth(i) = Round(intTempWidth)
                Next

                ' With no active symbol the graph columns use the default percentage table.
                ' Otherwise the two columns split the width by the symbol's BuyGraph and SellGraph
                ' values.
                If oListOfSymbol.ActiveSymbol Is Nothing Then
                    For i As Integer = 1 To 2
                        ColWidthNew = Round(ColWidth_GridGraph(i) * Me.PictureBox1.Width / 100)
                        If ColWidthNew < ArrMinWidthColumnGraph(i - 1) Then
                            ColWidthNew = ArrMinWidthColumnGraph(i - 1)
                        End If
                        oGridGraph.ColumnWidth(i) = Round(ColWidthNew)
                    Next
                Else
                    ' When both values are zero there is nothing to compare, so the width is split
                    ' 50/50. A 400 px box gives 200 px per column.
                    If oListOfSymbol.ActiveSymbol.BuyGraph + oListOfSymbol.ActiveSymbol.SellGraph = 0 Then
                        oGridGraph.ColumnWidth(1) = Round(50 * Me.PictureBox1.Width / 100)
                        oGridGraph.ColumnWidth(2) = Round(50 * Me.PictureBox1.Width / 100)
                    Else
                        ' BuyGraph and SellGraph are treated as percentages. For example, 30 and
                        ' 70 on 400 px give 120 and 280 px, with no minimum width applied.
                        oGridGraph.ColumnWidth(1) = Round(oListOfSymbol.ActiveSymbol.BuyGraph * Me.PictureBox1.Width / 100)
                        oGridGraph.ColumnWidth(2) = Round(oListOfSymbol.ActiveSymbol.SellGraph * Me.PictureBox1.Width / 100)
                    End If
                End If

                ' The grid layout depends on the new widths and row heights, so positions are
                ' recalculated after every resize.
                SetPositionControl()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Same percentage-with-floor rule as ReSizePicturebox1, applied to the six data grid columns
    ''' against PictureBox2's width.
    ''' </summary>
    Private Sub ResizePictureBox2()
        Try
            Dim ColWidthNew As Double = 0

            If Me.PictureBox2.Width > 0 And Me.PictureBox2.Height > 0 Then
                For i As Integer = 1 To 6
                    ColWidthNew = Round(ColWidth_Grid(i) * (Me.PictureBox2.Width / 100))
                    If ColWidthNew < ArrMinWidthColumnData(i - 1) Then
                        ColWidthNew = ArrMinWidthColumnData(i - 1)
                    End If
                    Me.oGridlist.ColumnWidth(i) = Round(ColWidthNew)
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Picks SET or TFEX handling by which symbol list contains the current symbol, then raises
    ''' GetParameter for it. An empty symbol, or one in neither list, leaves TradeLogType unchanged
    ''' and raises nothing.
    ''' </summary>
    Private Sub SetTradeLogType()
        If m_SymbolList <> "" Then
            If SymbolListSET.Contains(m_SymbolList) Then
                TradeLogType = enumTradeLogType.TradeLogSET
                RaiseEvent GetParameter(m_SymbolList)
            ElseIf SymbolListTFEX.Contains(m_SymbolList) Then
                TradeLogType = enumTradeLogType.TradeLogTFEX
                RaiseEvent GetParameter(m_SymbolList)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True only for non-empty text found in the combo box's autocomplete source.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        Try

            If text <> "" Then
                If ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Function

#Region "DataIn"
    ''' <summary>
    ''' Entry point for broadcast text, which may arrive on another thread. Invoke runs the
    ''' processing on the UI thread and blocks until it finishes.
    ''' </summary>
    Public Sub DataIn(ByVal TextdataIn As String)
        Try
            If Me.InvokeRequired Then
                Dim d As New DataInHandler(AddressOf DataInProcess)
                Me.Invoke(d, New Object() {TextdataIn})

            Else
                DataInProcess(TextdataIn)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Filters the incoming message: it is dropped before parsing until bGetWs is set, and after
    ''' parsing unless it is one of the four handled types, a symbol is selected, and the combo box
    ''' does not read "ENTER".
    ''' </summary>
    Private Sub DataInProcess(ByVal TextDataIn As String)
        Dim strSymbolName As String = ""
        Try

            If bGetWs = False Then Return

            oMsg.DataInMsg(TextDataIn)

            If oMsg.MsgType <> "LE" AndAlso oMsg.MsgType <> "3S" AndAlso oMsg.MsgType <> "3N" AndAlso oMsg.MsgType <> "3X" Then Exit Sub
            If m_SymbolList = "" Then Exit Sub

            If ComboBox_AutoComplete.Text = "ENTER" Then Exit Sub

            ' The symbol field's position differs per message type, so each type reads it through
            ' its own field index.
            If oMsg.MsgType = "LE" Then
                strSymbolName = oMsg.GetValue(Message.SET_LE.Symbol)
            ElseIf oMsg.MsgType = "3S" Then
                strSymbolName = oMsg.GetValue(Message.TFEX_3S.Symbol)
            ElseIf oMsg.MsgType = "3N" Then
                strSymbolName = oMsg.GetValue(Message.TFEX_3N.Symbol)
            ElseIf oMsg.MsgType = "3X" Then
                strSymbolName = oMsg.GetValue(Message.TFEX_3X.Symbol)
            End If

            ' Only messages for the symbol currently shown go on to PaintDataIn.
            If m_SymbolList = strSymbolName Then
                PaintDataIn(TextDataIn)
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Turns one parsed message into symbol state and, for trade messages, a new clsItemTrade
    ''' stored newest-first in the active symbol's lists. It then decides how much of the display to
    ''' redraw.
    ''' </summary>
    Private Sub PaintDataIn(ByVal TextDataIn As String)
        Dim strTime As String = ""
        Dim oSymbol As clsSymbol
        Dim nDate As Date
        Try
            oMsg.DataInMsg(TextDataIn)

            oSymbol = oListOfSymbol.ActiveSymbol
            oItemTrade = New TorneRel.Windows.Forms.TradeLog.clsItemTrade
            With oItemTrade
                If oMsg.MsgType = "LE" Then
                    nDate = oMsg.GetValue(Message.SET_LE.Time)
                    strTime = nDate.ToString("HH:mm:ss")

                    oSymbol.Prev = mdlTradeLogs.ChkVal(oMsg.GetValue(Message.SET_LE.PreviousClose))
                    ' Ceiling, floor and board lot are read by offset from the end of the field
                    ' list rather than by named index.
                    oSymbol.Ceiling = mdlTradeLogs.ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                    oSymbol.Floor = mdlTradeLogs.ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                    oSymbol.BoardLot = mdlTradeLogs.ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))

                    .Time = strTime
                    .Volume = Format(CDbl(mdlTradeLogs.ChkVal(oMsg.GetValue(Message.SET_LE.ExcVolume))), "#,##0")
                    .Price = Format(CDbl(oMsg.GetValue(Message.SET_LE.Last)), "#,##0.00")
                    .Side = Trim(oMsg.GetValue(Message.SET_LE.SideOfTrade))

                    ' The change is measured against the previous close when there is one,
                    ' otherwise against the IPO price, and is zero when neither exists. For
                    ' example, a price of 10.50 with Prev 10.00 gives 0.50.
                    If oListOfSymbol.ActiveSymbol.Prev = 0 AndAlso oListOfSymbol.ActiveSymbol.IPO = 0 Then
                        .Chg = 0
                    ElseIf oListOfSymbol.ActiveSymbol.Prev <> 0 Then
                        .Chg = .Price - oListOfSymbol.ActiveSymbol.Prev
                    ElseIf oListOfSymbol.ActiveSymbol.Prev = 0 AndAlso oListOfSymbol.ActiveSymbol.IPO <> 0 Then
                        .Chg = .Price - oListOfSymbol.ActiveSymbol.IPO
                    End If

                ElseIf oMsg.MsgType = "3S" Then
                    nDate = oMsg.GetValue(Message.TFEX_3S.DateTime)
                    strTime = Format(nDate, "HH:mm:ss")

                    .Time = strTime
                    .Volume = Format(CDbl(mdlTradeLogs.ChkVal(oMsg.GetValue(Message.TFEX_3S.LastVolume))), "#,##0")
                    .Price = Format(CDbl(oMsg.GetValue(Message.TFEX_3S.Price)), oListOfSymbol.ActiveSymbol.FormatStringLast)
                    .Side = oMsg.GetValue(Message.TFEX_3S.Side)
                    ' For this type the change comes from the message itself, formatted like the
                    ' last price.
                    .Chg = Format(CDbl(mdlTradeLogs.ChkVal(oMsg.GetValue(Message.TFEX_3S.Chg))), oListOfSymbol.ActiveSymbol.FormatStringLast)

                    ' A failure reading the previous close is ignored so that ceiling and floor
                    ' below are still updated.
                    Try
                        oSymbol.Prev = mdlTradeLogs.ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                    Catch ex As Exception

                    End Try
                    oSymbol.Ceiling = mdlTradeLogs.ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                    oSymbol.Floor = mdlTradeLogs.ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 1))
                ElseIf oMsg.MsgType = "3N" Then
                    ' These two types only update ceiling and floor and redraw; no trade row is
                    ' created, so the method leaves before the list inserts.
                    oSymbol.Ceiling = mdlTradeLogs.ChkVal(oMsg.GetValue(Message.TFEX_3N.Chartist))
                    oSymbol.Floor = mdlTradeLogs.ChkVal(oMsg.GetValue(Message.TFEX_3N.Chartose))
                    RefreshPictureBoxAll()
                    Exit Sub
                ElseIf oMsg.MsgType = "3X" Then
                    oSymbol.Ceiling = mdlTradeLogs.ChkVal(oMsg.GetValue(Message.TFEX_3X.Chartist))
                    oSymbol.Floor = mdlTradeLogs.ChkVal(oMsg.GetValue(Message.TFEX_3X.Chartose))
                    RefreshPictureBoxAll()
                    Exit Sub
                End If

                ' Symbols keeps every trade, newest first, whatever the chosen period.
                oSymbol.Symbols.Insert(0, oItemTrade)

                ' TempSymbol holds only trades whose time passes both DiffDateTime checks against
                ' StartDate and EndDate. Page counts are recalculated because this list drives
                ' paging.
                If mdlTradeLogs.DiffDateTime(oSymbol.StartDate, oItemTrade.Time, TradeLogType) >= 0 AndAlso mdlTradeLogs.DiffDateTime(oItemTrade.Time, oSymbol.EndDate, TradeLogType) >= 0 Then
                    oSymbol.TempSymbol.Insert(0, oItemTrade)
                    oSymbol.CalNumPage()
                End If

                ' A trade within the end bound changes what the pages show. The grid rows are
                ' rebuilt only when page 1 is displayed, since new trades go in at the top; on
                ' other pages only the totals and pictures are refreshed.
                If mdlTradeLogs.DiffDateTime(strTime, oSymbol.EndDate, TradeLogType) >= 0 Then
                    If CurrentPage = 1 Then
                        oSymbol.ShowTotalValue(oItemTrade)
                        oSymbol.ShowData()
                        RefreshPictureBoxAll()
                    Else
                        oSymbol.ShowTotalValue(oItemTrade)
                        RefreshPictureBoxAll()
                    End If
                Else
                    ' A trade after EndDate still counts toward the totals, but only the second
                    ' picture box is redrawn.
                    oSymbol.ShowTotalValue(oItemTrade)
                    RefreshPictureBox02()
                End If

            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Writes a trade into a rolling set of grid rows. The previous row's highlight is cleared, the
    ''' current row is highlighted and filled with time and volume, and the cursor moves on.
    ''' </summary>
    Private Sub DisplayModeReplace(ByVal oSymbolDataIn As clsItemTrade)
        Dim intCol As Integer = 0
        Dim rowColor As Color = Nothing
        Try
            ' intPrevRow of 0 means no row has been written yet, so there is no highlight to
            ' clear.
            If intPrevRow <> 0 Then
                rowColor = BgColor
                For intCol = 1 To oGridlist.Cols
                    oGridlist.BackColorMatrix(intPrevRow, intCol) = rowColor
                Next
            End If

            rowColor = Color.DimGray
            For intCol = 1 To oGridlist.Cols
                oGridlist.BackColorMatrix(intCurRow, intCol) = rowColor
            Next

            oGridlist.TextMatrix(intCurRow, 1) = oSymbolDataIn.Time
            SetDateTimeColor(intCurRow)
            oGridlist.TextMatrix(intCurRow, 2) = oSymbolDataIn.Volume
            SetVolumeColor(intCurRow)

            intPrevRow = intCurRow
            intCurRow = intCurRow + 1

            ' The cursor wraps to row 1 when it reaches Rows, so writing continues from the top.
            If intCurRow >= oGridlist.Rows Then
                intCurRow = 1
            End If

            ' The next row to be written is blanked in advance, which leaves a visible gap marking
            ' where the newest entry ends.
            For intCol = 1 To oGridlist.Cols
                oGridlist.TextMatrix(intCurRow, intCol) = ""
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Places the controls from top to bottom and left to right, each offset from the one before
    ''' it, then sets PictureBox1's height to end at the page panel.
    ''' </summary>
    Private Sub SetPositionControl()
        Dim Font As Font
        Dim sizeText As SizeF = Nothing
        Try

            Font = New Font(m_FontName, 10, FontStyle.Bold)
            ' The width of the "Period" caption in the bold font sets where the start date picker
            ' begins.
            sizeText = gDC1.MeasureString("Period", Font)
            Font.Dispose()


            Me.ComboBox_AutoComplete.Top = 0
            Me.ComboBox_AutoComplete.Left = 0

            Me.lbFullName.Top = 5
            Me.lbFullName.Left = Me.ComboBox_AutoComplete.Width + 10

            Me.pnlPeriod.Top = Me.ComboBox_AutoComplete.Height + 5
            Me.pnlPeriod.Width = Me.Width
            Me.pnlPeriod.Height = Me.btnResetTimeStart.Height

            Me.dtpStart.Left = sizeText.Width + 10

            Me.btnResetTimeStart.Left = Me.dtpStart.Left + Me.dtpStart.Width + 5

            Me.lbTo.Left = btnResetTimeStart.Left + btnResetTimeStart.Width + 5
            Me.dtpEnd.Left = lbTo.Left + lbTo.Width + 5
            Me.btnResetTimeEnd.Left = Me.dtpEnd.Left + Me.dtpEnd.Width + 5

            Me.btnDone.Left = Me.btnResetTimeEnd.Left + Me.btnResetTimeEnd.Width + 5

            oGridHead.TopPos = Me.ComboBox_AutoComplete.Height + Me.pnlPeriod.Height + 5


            ' The graph grid sits directly below all rows of the header grid.
            oGridGraph.TopPos = oGridHead.TopPos + oGridHead.RowHeight * oGridHead.Rows

            Me.pnlPage.Top = oGridGraph.TopPos + oGridGraph.RowHeight + 1
            Me.pnlPage.Left = 0
            Me.pnlPage.Width = Me.Width

            ' PictureBox1's height depends on pnlPage's position, so this must run after the grid
            ' top positions are set.
            Me.PictureBox1.Height = Me.pnlPage.Top + Me.pnlPage.Height


        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Enables or disables the symbol, period and search inputs together. The page navigation
    ''' buttons are left to SetEnabledButtonPage.
    ''' </summary>
    Private Sub SetEnableControl(ByVal _bEnabled As Boolean)
        Try
            Me.ComboBox_AutoComplete.Enabled = _bEnabled
            Me.dtpStart.Enabled = _bEnabled
            Me.btnResetTimeStart.Enabled = _bEnabled
            Me.dtpEnd.Enabled = _bEnabled
            Me.btnResetTimeEnd.Enabled = _bEnabled
            Me.btnDone.Enabled = _bEnabled

            Me.txtSearchPage.Enabled = _bEnabled
            Me.btnSearch.Enabled = _bEnabled
            Me.btnRefresh.Enabled = _bEnabled
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Sets the four page buttons from the current page and page count, greying out the disabled
    ''' ones.
    ''' </summary>
    Public Sub SetEnabledButtonPage()
        Try
            ' With no symbol, or no more trades than fit on one page, all four buttons are
            ' disabled. For example, 15 trades with CountRow 20 give a single page.
            If oListOfSymbol.ActiveSymbol Is Nothing OrElse oListOfSymbol.ActiveSymbol.TempSymbol.Count <= CountRow Then
                btnNextPage.BackColor = ColorTranslator.FromHtml("#808080")
                btnPrevPage.BackColor = ColorTranslator.FromHtml("#808080")
                btnFirstPage.BackColor = ColorTranslator.FromHtml("#808080")
                btnLastPage.BackColor = ColorTranslator.FromHtml("#808080")
                btnNextPage.Enabled = False
                btnPrevPage.Enabled = False
                btnFirstPage.Enabled = False
                btnLastPage.Enabled = False
                Exit Sub
            End If

            ' On the last page Next and Last are disabled. On page 1 Prev and First are disabled,
            ' so a middle page enables all four.
            If CurrentPage = oListOfSymbol.ActiveSymbol.DicPage.Count Then
                btnNextPage.BackColor = ColorTranslator.FromHtml("#808080")
                btnLastPage.BackColor = ColorTranslator.FromHtml("#808080")
                btnNextPage.Enabled = False
                btnLastPage.Enabled = False
            Else
                btnNextPage.BackColor = ColorTranslator.FromHtml("#D4D0C8")
                btnLastPage.BackColor = ColorTranslator.FromHtml("#D4D0C8")
                btnNextPage.Enabled = True
                btnLastPage.Enabled = True
            End If

            If CurrentPage = 1 Then
                btnPrevPage.BackColor = ColorTranslator.FromHtml("#808080")
                btnFirstPage.BackColor = ColorTranslator.FromHtml("#808080")
                btnPrevPage.Enabled = False
                btnFirstPage.Enabled = False
            Else
                btnPrevPage.BackColor = ColorTranslator.FromHtml("#D4D0C8")
                btnFirstPage.BackColor = ColorTranslator.FromHtml("#D4D0C8")
                btnPrevPage.Enabled = True
                btnFirstPage.Enabled = True
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Shows the page as current/total, for example "3/5", or "0/0" when there is no symbol or no
    ''' pages.
    ''' </summary>
    Public Sub SetLabelPage()
        Try
            If oListOfSymbol.ActiveSymbol IsNot Nothing AndAlso oListOfSymbol.ActiveSymbol.DicPage.Count <> 0 Then
                lbPage.Text = CurrentPage & "/" & oListOfSymbol.ActiveSymbol.DicPage.Count
            Else
                lbPage.Text = "0/0"
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
