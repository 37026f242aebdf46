' Shows back-test results for the simulation indicators on the chart assigned to MainChart, using
' a list box, two grid panels and a file export. A timer tick fills ListIndicators and
' lsbIndicators in step, and the selected indicator is then rendered one of two ways. Indicators
' whose symbol is "IEC" have their back-test and trade-log text parsed into two StockGridList
' views. All others have their buy and sell signal series paired into trade rows and summary
' totals in GridData and GridSummary, which also fills oRecords and the eight summary strings that
' the export writes out. Changing the selection, or the slippage percentage in TextBox1, renders
' the indicator again.
Imports TorneRel.Windows.Forms
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.StockGridView

Public Class frmSimulatePanel
    Inherits MasterForm

    ''' <summary>
    ''' Must be set before the panel loads or RefreshSimulateIndicator runs, because indicator
    ''' discovery, dates and change colours are all read from its ActiveChart; with it unset those
    ''' steps throw and their handlers swallow the error.
    ''' </summary>
    Public Property MainChart() As StockChart

    ''' <summary>
    ''' Returns keyboard focus to the chart when the panel closes, through the auto-property's
    ''' backing field.
    ''' </summary>
    Private Sub frmSimulatePanel_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        _MainChart.Select()
    End Sub

#Region "Private Variables"

    ''' <summary>
    ''' Holds the indicators shown in lsbIndicators at the same positions, so a list-box index is
    ''' also an index here; both are cleared and refilled together in GetSimulateIndicators.
    ''' </summary>
    Private ListIndicators As New List(Of Indicator)
    ''' <summary>
    ''' Set once the grids have been configured, so the column setup in the Load handler runs a
    ''' single time even if Load is raised again.
    ''' </summary>
    Private b_load As Boolean = False

    ''' <summary>
    ''' Result/Value grid for the expert back-test text, drawn into PictureBox1.
    ''' </summary>
    Private WithEvents StockGridList As New TorneRel.Libraries.StockGridView.StockGridList
    ''' <summary>
    ''' Trade-log grid for the expert path, drawn into PictureBox2; its Slippage column depends on
    ''' the percentage typed in TextBox1.
    ''' </summary>
    Private WithEvents StockGridListTradeLog As New TorneRel.Libraries.StockGridView.StockGridList

#End Region

#Region "Private Structures"

    ''' <summary>
    ''' Trade rows built by DisplaySimulateAnalysis, one per buy or sell signal, kept so the export
    ''' handler can write them; cleared at the start of each such rendering.
    ''' </summary>
    Private oRecords As New List(Of strRecord)
    ''' <summary>
    ''' Created on the first export and reused by later ones.
    ''' </summary>
    Private oExportFileDialog As SaveFileDialog

#End Region

#Region "Private Constants"

    ''' <summary>
    ''' Text forms of the summary totals, reset to empty at the start of DisplaySimulateAnalysis and
    ''' filled at its end; the export writes them as its summary value row.
    ''' </summary>
    Private strWinTrade As String = ""
    Private strLossTrade As String = ""
    Private strPerProfit As String = ""
    Private strAvgProfit As String = ""
    Private strLoss As String = ""
    Private strAvgLoss As String = ""
    Private strPL As String = ""
    Private strAvgPL As String = ""

#End Region

#Region "Public Structures"

    ''' <summary>
    ''' One exported trade row with every value already formatted as text; because it is a
    ''' Structure, each Add to oRecords stores a copy of the current values.
    ''' </summary>
    Private Structure strRecord
        Dim strTimeStamp As String
        Dim strAction As String
        Dim strPrice As String
        Dim strChg As String
        Dim strPChg As String
        Dim strWinLoss As String
    End Structure

    ''' <summary>
    ''' Alignment choices used only by NormalizeExportField, separate from the grid library's own
    ''' TextAlign.
    ''' </summary>
    Private Enum TextAlign
        Right = 0
        Left = 1
        Center = 2
    End Enum

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Builds the designer controls, then points the inherited pnlClient at Panel4.
    ''' </summary>
    Public Sub New()

        'Initialize all Components
        InitializeComponent()
        'Call Fixing Size
        Me.pnlClient = Me.Panel4
    End Sub

#End Region

#Region "Private Event"

    ''' <summary>
    ''' Configures both expert grids once, guarded by b_load, and requests the indicator list only
    ''' while the list box is still empty. Any exception during setup is swallowed, which leaves
    ''' b_load False so a later Load would try the whole setup again.
    ''' </summary>
    Private Sub frmSimulatePanel_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            If b_load = False Then

                Me.userResizable = True

                ' Indicator discovery is deferred through tmLoad rather than run inline; see
                ' RefreshSimulateIndicator.
                If Me.lsbIndicators.Items.Count = 0 Then
                    Me.RefreshSimulateIndicator()
                End If

                ' Initialize StockGridList
                StockGridList.PictureBox = PictureBox1
                StockGridList.AutoScrollBar = True
                StockGridList.SelectionColor = Color.LightGray
                StockGridListTradeLog.SelectionColor = Color.LightGray
                StockGridList.FontName = "TAHOMA"
                StockGridList.FontSize = 10

                ' Two columns: the label of each back-test line and its value, which
                ' DisplayExpertSimulateAnalysis writes at column indices 1 and 2.
                StockGridList.AddColumn("Result", 300, Color.Black, Color.Gray, StockGridList.TextAlign.Right)
                StockGridList.AddColumn("Value", 200, Color.Black, Color.Gray, StockGridList.TextAlign.Right)

                StockGridList.InitialEditColumn("Result", 250, StockGridList.TypeColumnSort.StockBasicIndicator)
                StockGridList.InitialEditColumn("Value", 200, StockGridList.TypeColumnSort.StockBasicIndicator)

                ' Initialize StockGridListTradeLog
                StockGridListTradeLog.PictureBox = PictureBox2
                StockGridListTradeLog.AutoScrollBar = True
                StockGridListTradeLog.FontName = "TAHOMA"
                StockGridListTradeLog.FontSize = 10

                ' Four columns in the order DisplayExpertSimulateAnalysis writes them: text
                ' timestamp, BUY or SELL, the logged price, and that price adjusted by the
                ' TextBox1 percentage.
                StockGridListTradeLog.AddColumn("Timestamp", 200, Color.Black, Color.Gray, StockGridListTradeLog.TextAlign.Right)
                StockGridListTradeLog.AddColumn("Action", 50, Color.Black, Color.Gray, StockGridListTradeLog.TextAlign.Right)
                StockGridListTradeLog.AddColumn("Price", 50, Color.Black, Color.Gray, StockGridListTradeLog.TextAlign.Right)
                StockGridListTradeLog.AddColumn("Slippage", 50, Color.Black, Color.Gray, StockGridListTradeLog.TextAlign.Right)

                ' Sort kinds per column: the timestamp sorts as a date, the action as text, and
                ' both prices with the same indicator sort type as the result grid.
                StockGridListTradeLog.InitialEditColumn("Timestamp", 200, StockGridListTradeLog.TypeColumnSort.DateAscending)
                StockGridListTradeLog.InitialEditColumn("Action", 100, StockGridListTradeLog.TypeColumnSort.TextAscending)
                StockGridListTradeLog.InitialEditColumn("Price", 100, StockGridListTradeLog.TypeColumnSort.StockBasicIndicator)
                StockGridListTradeLog.InitialEditColumn("Slippage", 100, StockGridListTradeLog.TypeColumnSort.StockBasicIndicator)

                b_load = True
            End If

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Protected Events"

#End Region

    ''' <summary>
    ''' Only starts tmLoad; the list is rebuilt on the next tick after the current event finishes,
    ''' and the tick handler stops the timer so that one call causes one rebuild.
    ''' </summary>
    Public Sub RefreshSimulateIndicator()
        tmLoad.Start()
    End Sub

    ''' <summary>
    ''' Rebuilds ListIndicators and the list box from the active chart's indicators, keeping those
    ''' in the Simulation group or flagged SupportSimulation, then selects and renders the first
    ''' one. If MainChart or its chart is missing, the exception is swallowed and the list stays
    ''' cleared.
    ''' </summary>
    Private Sub GetSimulateIndicators()
        Try
            With Me.MainChart
                Dim indicator As Indicator
                Me.lsbIndicators.Items.Clear()
                ListIndicators.Clear()
                'Get All Simulate Indicators
                For Each indicator In .ActiveChart.Indicators
                    ' OrElse evaluates the SupportSimulation test only for indicators outside the
                    ' Simulation group.
                    If indicator.ObjProperty.Group = Technical.GroupTypes.Simulation OrElse CType(indicator.ObjProperty, Technical).SupportSimulation = True Then
                        'Add To Indicator returns
                        ListIndicators.Add(indicator)
                        Me.lsbIndicators.Items.Add(indicator.Name)
                    End If
                Next

                ' If item is not selected then select first item in the indicators collection
                If lsbIndicators.Items.Count > 0 AndAlso Not ListIndicators(0) Is Nothing Then
                    lsbIndicators.SelectedIndex = 0
                    ' The symbol "IEC" selects the text-parsing path; every other symbol uses the
                    ' signal-series path.
                    If Not ListIndicators(0) Is Nothing AndAlso ListIndicators(0).ObjProperty.Symbol <> "IEC" Then
                        DisplaySimulateAnalysis(ListIndicators(0))
                    ElseIf Not ListIndicators(0) Is Nothing AndAlso ListIndicators(0).ObjProperty.Symbol = "IEC" Then
                        DisplayExpertSimulateAnalysis(ListIndicators(0)) ' Expert
                    End If
                End If
            End With

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Renders an IEC indicator from two text blocks on its TechnicalEC property and does nothing
    ''' unless both are non-empty. strBackTest holds a title line followed by label:value lines, and
    ''' strTradeLog holds one timestamp,action,price line per trade.
    ''' </summary>
    Private Sub DisplayExpertSimulateAnalysis(ByVal ind As Indicator)
        Try
            If (CType(ind.ObjProperty, TechnicalEC).strBackTest <> "") AndAlso (CType(ind.ObjProperty, TechnicalEC).strTradeLog <> "") Then

                TabControl1.SelectedTab = TabPage2


                ' Backtest calculator
                Dim strArr1 As String()
                Dim p As Integer
                Dim strArrRow As String()
                Dim strDate As String
                Dim iRow As Integer = 0


                strArr1 = CType(ind.ObjProperty, TechnicalEC).strBackTest.Split(vbCrLf)

                Label3.Text = strArr1(0)

                ' Clear Items
                StockGridList.RemoveAllItem()
                ' Both grids are emptied before refilling, so rows from a previous indicator or
                ' slippage value do not remain.
                StockGridListTradeLog.RemoveAllItem()

                For p = 1 To strArr1.Length - 1
                    ' Lines with exactly one colon become rows; for example "Net Profit: 12.5"
                    ' splits into "Net Profit" and " 12.5". Lines with no colon or with several,
                    ' such as a label holding a clock time, are skipped.
                    strArrRow = Split(strArr1(p), ":", -1, CompareMethod.Text)
                    If strArrRow.Length = 2 Then
                        StockGridList.AddItem("")
                        iRow += 1
                        strDate = strArrRow(0).Trim
                        ' A label that parses as a date is rewritten as yyyy-MM-dd HH:mm:ss; any
                        ' other label keeps its trimmed text because the conversion error is
                        ' ignored.
                        Try
                            strDate = CDate(strArrRow(0).Trim).ToString("yyyy-MM-dd HH:mm:ss")

                        Catch ex As Exception
                        End Try
                        StockGridList.TextMatrix(iRow, 1) = strDate
                        StockGridList.BackColorMatrix(iRow, 1) = Color.DarkBlue
                        StockGridList.ForeColorMatrix(iRow, 1) = Color.White
                        ' Value colour: " 12.5" is numeric and positive, so it is green; "-3" is
                        ' red; "0" or non-numeric text is yellow.
                        If IsNumeric(strArrRow(1)) AndAlso CDbl(strArrRow(1)) > 0 Then
                            StockGridList.ForeColorMatrix(iRow, 2) = Color.LawnGreen
                        ElseIf IsNumeric(strArrRow(1)) AndAlso CDbl(strArrRow(1)) < 0 Then
                            StockGridList.ForeColorMatrix(iRow, 2) = Color.Red
                        Else
                            StockGridList.ForeColorMatrix(iRow, 2) = Color.Yellow
                        End If
                        StockGridList.TextMatrix(iRow, 2) = strArrRow(1)
                    End If
                Next

                'Trade log calculator
                strArr1 = CType(ind.ObjProperty, TechnicalEC).strTradeLog.Split(vbCrLf)

                ' Trade-log lines start at index 0. iRow counts the rows added, so the first row
                ' is 1, the same row numbering as the result loop.
                iRow = 0
                For p = 0 To strArr1.Length - 1
                    ' A line must split into exactly three comma parts; for example "T,Long,100"
                    ' gives timestamp T, action Long and price 100. Other lines are skipped
                    ' without adding a row.
                    strArrRow = Split(strArr1(p), ",", -1, CompareMethod.Text)

                    If strArrRow.Length = 3 Then
                        Try

                            StockGridListTradeLog.AddItem("")
                            iRow += 1

                            StockGridListTradeLog.TextMatrix(iRow, 1) = strArrRow(0).Trim
                            StockGridListTradeLog.ForeColorMatrix(iRow, 1) = Color.Yellow

                            ' The action is compared trimmed and upper-cased, so "long" or " Long"
                            ' shows as BUY; an action that is neither LONG nor SHORT leaves column
                            ' 2 blank.
                            If strArrRow(1).Trim.ToUpper = "LONG" Then
                                StockGridListTradeLog.TextMatrix(iRow, 2) = "BUY"
                                StockGridListTradeLog.ForeColorMatrix(iRow, 2) = ColorTranslator.FromHtml("#FAA500")
                            ElseIf strArrRow(1).Trim.ToUpper = "SHORT" Then
                                StockGridListTradeLog.TextMatrix(iRow, 2) = "SELL"
                                StockGridListTradeLog.ForeColorMatrix(iRow, 2) = ColorTranslator.FromHtml("#A48BE1")
                            End If

                            ' Price
                            StockGridListTradeLog.TextMatrix(iRow, 3) = strArrRow(2).Trim
                            StockGridListTradeLog.ForeColorMatrix(iRow, 3) = Color.White
                        Catch ex As Exception
                        End Try

                        ' Slippage
                        If IsNumeric(strArrRow(2)) AndAlso IsNumeric(Me.TextBox1.Text) Then
                            Try
                                Dim strSlippage As String = CStr(CDbl(strArrRow(2)) + CDbl(strArrRow(2)) * CDbl(Me.TextBox1.Text) / 100)
                                StockGridListTradeLog.TextMatrix(iRow, 4) = strSlippage
                                StockGridListTradeLog.ForeColorMatrix(iRow, 4) = Color.White
                            Catch ex As Exception
                            End Try
                        End If
                    End If

                Next
                ' Redraws both picture boxes so the grids show the rows just added.
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Renders a signal-based simulation indicator. Each bar where its BUY_SIGNAL or SELL_SIGNAL
    ''' series holds a value becomes a row in GridData, each sell is scored against the previous
    ''' trade's price, and wins and losses are totalled into GridSummary. The same rows and totals
    ''' are stored as text in oRecords and the summary strings for the export. A Nothing indicator,
    ''' one outside the simulation criteria, or one with fewer than two series still gets a summary
    ''' row of zeros.
    ''' </summary>
    Private Sub DisplaySimulateAnalysis(ByVal ind As Indicator)
        Try
            Me.TabControl1.SelectedTab = Me.TabPage1


            'Declare result variables
            Dim iTotalWinTrades As Integer = 0
            Dim iTotalLossTrades As Integer = 0
            Dim dblPerProfit As Double = 0
            Dim dblPercentLoss As Double = 0

            ' Everything from an earlier rendering is cleared first, so a failure part-way through
            ' leaves empty export strings rather than totals from another indicator.
            With Me.GridData.GridMatrix
                .Clear()
                Dim oRecord As New strRecord

                oRecords.Clear()
                strWinTrade = ""
                strLossTrade = ""
                strPerProfit = ""
                strAvgProfit = ""
                strLoss = ""
                strAvgLoss = ""
                strPL = ""
                strAvgPL = ""
                If ind Is Nothing = False Then
                    'Check the simulate indicators
                    If ind.ObjProperty.group = Technical.GroupTypes.Simulation OrElse CType(ind.ObjProperty, Technical).SupportSimulation = True Then
                        ' At least two series are required, one for each signal; the name search
                        ' below decides which is which.
                        If ind.Series.Count >= 2 Then
                            Dim i As Integer
                            'Search the indicator's fields for buy/ sell signal
                            Try
                                ' The signal series are located by display name, and their
                                ' positions are stored on the indicator's Technical property,
                                ' where the loop below reads them; a missing name leaves that
                                ' index at whatever value it already held.
                                For i = 0 To ind.Series.Count - 1
                                    If ind.Series.Item(i).DisplayName = "BUY_SIGNAL" Then
                                        CType(ind.ObjProperty, Technical).BuyFieldIndex = i
                                    ElseIf ind.Series.Item(i).DisplayName = "SELL_SIGNAL" Then
                                        CType(ind.ObjProperty, Technical).SellFieldIndex = i
                                    End If
                                Next
                            Catch ex As Exception
                            End Try

                            'Add 6 columns to show Date, Action, Price, Chg, % Chg and the status of trades
                            '            Date    If occur the trade , there is a past price (last trades) , check the next price if it rize so win trade otherwise loss
                            '             |           |         |                       |               |___            
                            '             |           |         |_________________[-------------------]                 |______
                            '             |           |                           |                                              |
                            '        (Date format)     Buy     (chg = current- past)  ((current - past)/past = % chg)                Win/Loss
                            .AddColumn("Timestamp")
                            .AddColumn("Action")
                            .AddColumn("Price")
                            .AddColumn("Chg")
                            .AddColumn("%Chg")
                            .AddColumn("Win/Loss")

                            ' Dates come from the first data set of the active chart, and its
                            ' record count bounds the loop; the same index i reads both the date
                            ' and the signal values, so the signal series must line up with that
                            ' data.
                            Dim oDatabase As Database = MainChart.ActiveChart.Data.Item(0)
                            Dim oRs As Recordset = oDatabase.GetRecordSet
                            Dim bBuy As Boolean = False
                            Dim bSell As Boolean = False
                            Dim strTrade As String = ""
                            Dim dblCurrent_Price As Double = 0
                            Dim dblChanged As Double = 0
                            Dim dblPercentChg As Double = 0
                            Dim iPoint As Integer = 0 'Counting trades
                            Dim dblPast_Price As Double = 0
                            Dim strWinLoss As String = "-"
                            Dim iColor As Integer = 1
                            Dim strDateLong As String = ""
                            Dim oRecord1 As strRecord
                            ' When MainChart.booBudistDate is set, dates are formatted by
                            ' MainChart.FormatDateForDateTimeServer instead of Format(CDate(...)).
                            Dim bBudistDate As Boolean = MainChart.booBudistDate

                            'Loop though every data points of the indicator's fields for buy/sell signal
                            For i = 1 To oDatabase.GetRecordCount()
                                'Signal buy
                                If ind.Series.Item(CType(ind.ObjProperty, Technical).BuyFieldIndex).Data.GetValue(i) <> Technical.NULL_VALUE Then
                                    ' A bar whose buy value is not Technical.NULL_VALUE counts as
                                    ' a buy even if the sell series also has a value there,
                                    ' because the buy test comes first; the signal value itself is
                                    ' used as the trade price.
                                    dblCurrent_Price = ind.Series.Item(CType(ind.ObjProperty, Technical).BuyFieldIndex).Data.GetValue(i)
                                    strTrade = "Buy"
                                    bBuy = True
                                    bSell = False
                                    'Signal sell
                                ElseIf ind.Series.Item(CType(ind.ObjProperty, Technical).SellFieldIndex).Data.GetValue(i) <> Technical.NULL_VALUE Then
                                    dblCurrent_Price = ind.Series.Item(CType(ind.ObjProperty, Technical).SellFieldIndex).Data.GetValue(i)
                                    strTrade = "Sell"
                                    bBuy = False
                                    bSell = True
                                Else
                                    ' nothing in this point
                                    bBuy = False
                                    bSell = False
                                End If
                                ' Bars with neither signal add no row; iPoint counts only the rows
                                ' added, so grid row iPoint and the next oRecords entry describe
                                ' the same trade.
                                If bBuy = True OrElse bSell = True Then
                                    'There is a trade

                                    'First add a row , total number of rows = trades. eg:  Last 4 trades => 4 rows 
                                    .AddRow()

                                    ' The record is added to oRecords only if it was created,
                                    ' which this flag tracks.
                                    Dim bCheckStringTradeLog As Boolean = False
                                    Try
                                        oRecord1 = New strRecord
                                        bCheckStringTradeLog = True
                                    Catch ex As Exception

                                    End Try
                                    'Add Date into column 0
                                    'There are 2 kinds of data display :
                                    '+ Intraday
                                    '+ Daily
                                    'Check the data type of the current view chart

                                    If MainChart.ActiveChart.PeriodType = Chart.Period.Minute OrElse MainChart.ActiveChart.PeriodType = Chart.Period.Intraday Then
                                        'Intraday data type display Time and Date
                                        'Add Date into column 0
                                        If bBudistDate Then
                                            ' Minute and intraday periods include HH:mm:ss; the
                                            ' daily branch below drops the time.
                                            strDateLong = MainChart.FormatDateForDateTimeServer(oRs.GetField("Date").Items(i), "dd/MM/yy HH:mm:ss")
                                            .SetValue(iPoint, 0, strDateLong)
                                        Else
                                            .SetValue(iPoint, 0, Format(CDate(oRs.GetField("Date").Items(i)), "dd/MM/yy HH:mm:ss"))
                                        End If

                                    Else
                                        'Daily data type display only date
                                        'Add Date into column 0
                                        If bBudistDate Then
                                            strDateLong = MainChart.FormatDateForDateTimeServer(oRs.GetField("Date").Items(i), "dd/MM/yy")
                                            .SetValue(iPoint, 0, strDateLong)
                                        Else
                                            .SetValue(iPoint, 0, Format(CDate(oRs.GetField("Date").Items(i)), "dd/MM/yy"))
                                        End If

                                    End If

                                    ' The export record's timestamp, action and price follow the
                                    ' same period and date rules as column 0, but the price uses
                                    ' ###0.00 without thousands separators, while the grid uses
                                    ' FormatNumber with grouping.
                                    Try

                                        ' Add time stamps
                                        If MainChart.ActiveChart.PeriodType = Chart.Period.Minute OrElse MainChart.ActiveChart.PeriodType = Chart.Period.Intraday Then
                                            'Intraday data type display Time and Date
                                            If bBudistDate Then
                                                strDateLong = MainChart.FormatDateForDateTimeServer(oRs.GetField("Date").Items(i), "dd/MM/yy HH:mm:ss")
                                                oRecord1.strTimeStamp = strDateLong
                                            Else
                                                oRecord1.strTimeStamp = Format(CDate(oRs.GetField("Date").Items(i)), "dd/MM/yy HH:mm:ss")
                                            End If

                                        Else
                                            'Daily data type display only date
                                            If bBudistDate Then
                                                strDateLong = MainChart.FormatDateForDateTimeServer(oRs.GetField("Date").Items(i), "dd/MM/yy")
                                                oRecord1.strTimeStamp = strDateLong
                                            Else
                                                oRecord1.strTimeStamp = Format(CDate(oRs.GetField("Date").Items(i)), "dd/MM/yy")
                                            End If

                                        End If

                                        ' Add action
                                        oRecord1.strAction = strTrade

                                        ' Add price
                                        oRecord1.strPrice = Format(dblCurrent_Price, "###0.00")
                                    Catch ex As Exception
                                    End Try


                                    'Add Trade into column 1 (buy/sell)
                                    .SetValue(iPoint, 1, strTrade)

                                    'Add Current Price (buy/sell) into column 2
                                    .SetValue(iPoint, 2, FormatNumber(dblCurrent_Price, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                                    ' Shading changes only after a scored sell increments iColor,
                                    ' so a trade and the sell that follows it share a colour: the
                                    ' first buy and sell are black, the next pair #363636, and so
                                    ' on.
                                    If iColor Mod 2 = 1 Then
                                        .RowBackColor(iPoint) = Color.Black
                                    Else
                                        .RowBackColor(iPoint) = ColorTranslator.FromHtml("#363636")
                                    End If

                                    'The row before is a buy
                                    If bSell AndAlso dblPast_Price > 0 Then
                                        dblChanged = dblCurrent_Price - dblPast_Price
                                        'Calculating % chg . Always exist and only find the % change between the past and the past value
                                        If dblPast_Price <> 0 Then
                                            dblPercentChg = dblChanged * 100 / dblPast_Price
                                        Else
                                            dblPercentChg = 0
                                        End If

                                        ' A change of exactly zero counts as neither a win nor a
                                        ' loss, so it is left out of both counters, both sums and
                                        ' every average.
                                        If dblPercentChg > 0 Then
                                            strWinLoss = "Win"
                                            iTotalWinTrades += 1
                                            dblPerProfit += dblPercentChg
                                        ElseIf dblPercentChg < 0 Then
                                            strWinLoss = "Loss"
                                            iTotalLossTrades += 1
                                            dblPercentLoss += dblPercentChg
                                        Else
                                            strWinLoss = ""
                                        End If

                                        ' Add Changed, % changed, strWinLoss


                                        'Add Changed into column 3
                                        .TextMatrixForeColor(iPoint, 3) = MainChart.ActiveChart.GetColorChgColor(dblChanged)
                                        .SetValue(iPoint, 3, FormatNumber(dblChanged, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                                        'Add % Changed into column 4
                                        .TextMatrixForeColor(iPoint, 4) = MainChart.ActiveChart.GetColorChgColor(dblChanged)
                                        .SetValue(iPoint, 4, FormatNumber(dblPercentChg, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                                        ' Add strWinLoss
                                        .TextMatrixForeColor(iPoint, 5) = MainChart.ActiveChart.GetColorChgColor(dblChanged)
                                        .SetValue(iPoint, 5, strWinLoss)

                                        Try

                                            ' Add changed
                                            oRecord1.strChg = Format(dblChanged, "###0.00")
                                            ' Add percentage changed
                                            oRecord1.strPChg = Format(dblPercentChg, "###0.00")

                                            ' Add win/loss
                                            oRecord1.strWinLoss = strWinLoss

                                        Catch ex As Exception

                                        End Try

                                        ' Advanced only on scored rows, which is what pairs the
                                        ' shading described above.
                                        iColor += 1
                                    Else
                                        '+ in the first buy => nothing
                                        .SetValue(iPoint, 3, "")
                                        .SetValue(iPoint, 4, "")
                                        .SetValue(iPoint, 5, "")

                                        ' Add blank
                                        If bCheckStringTradeLog = True Then
                                            ' Blank result fields keep the exported columns filled
                                            ' for unscored rows; NormalizeExportField would throw
                                            ' on a Nothing field.
                                            oRecord1.strChg = ""
                                            oRecord1.strPChg = ""
                                            oRecord1.strWinLoss = ""
                                        End If
                                    End If
                                    'Save Previous Changed
                                    dblPast_Price = dblCurrent_Price

                                    If bCheckStringTradeLog = True Then
                                        Me.oRecords.Add(oRecord1)
                                    End If
                                    iPoint += 1
                                End If

                            Next
                        End If
                    End If
                End If
            End With

            'Add Total Trades
            With Me.GridSummary.GridMatrix
                ' The summary is rebuilt on every call, even when no rows were scored, so all
                ' eight cells show zero rather than staying blank.
                .Clear()
                .AddColumn("Win Trades")
                .AddColumn("Loss Trades")
                .AddColumn("Profit(%)")
                .AddColumn("AvgProfit(%)")
                .AddColumn("Loss(%)")
                .AddColumn("AvgLoss(%)")
                .AddColumn("P/L(%)")
                .AddColumn("Avg P/L(%)")

                .AddRow()
                Dim iTotalTrades As Integer = iTotalWinTrades + iTotalLossTrades
                Dim dblAvgProfit As Double = 0
                Dim dblAvgLoss As Double = 0
                ' Total P/L adds the loss sum, which is negative, to the profit sum. With wins of
                ' 10 % and 4 % and one loss of -4.55 %, profit is 14, average profit 7, loss
                ' -4.55, P/L 9.45 and average P/L 9.45 / 3 = 3.15.
                Dim dblTotalPerProfit As Double = dblPerProfit + dblPercentLoss
                Dim dblTotalAvgPL As Double = 0

                ' Each average stays at zero when its count is zero, which avoids a division by
                ' zero.
                If iTotalWinTrades <> 0 Then
                    dblAvgProfit = dblPerProfit / iTotalWinTrades
                End If
                If iTotalLossTrades <> 0 Then
                    dblAvgLoss = dblPercentLoss / iTotalLossTrades
                End If

                If iTotalTrades <> 0 Then
                    dblTotalAvgPL = dblTotalPerProfit / (iTotalTrades)
                End If

                .SetValue(0, 0, FormatNumber(iTotalWinTrades, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .SetValue(0, 1, FormatNumber(iTotalLossTrades, 0, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .SetValue(0, 2, FormatNumber(dblPerProfit, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .SetValue(0, 3, FormatNumber(dblAvgProfit, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .SetValue(0, 4, FormatNumber(dblPercentLoss, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .SetValue(0, 5, FormatNumber(dblAvgLoss, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .SetValue(0, 6, FormatNumber(dblTotalPerProfit, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))
                .SetValue(0, 7, FormatNumber(dblTotalAvgPL, 2, TriState.True, TriState.UseDefault, TriState.UseDefault))

                Try

                    ' Export copies use ###0 and ###0.00, without the thousands grouping the grid
                    ' cells get from FormatNumber.
                    strWinTrade = Format(iTotalWinTrades, "###0")
                    strLossTrade = Format(iTotalLossTrades, "###0")
                    strPerProfit = Format(dblPerProfit, "###0.00")
                    strAvgProfit = Format(dblAvgProfit, "###0.00")
                    strLoss = Format(dblPercentLoss, "###0.00")
                    strAvgLoss = Format(dblAvgLoss, "###0.00")
                    strPL = Format(dblTotalPerProfit, "###0.00")
                    strAvgPL = Format(dblTotalAvgPL, "###0.00")

                Catch ex As Exception

                End Try

            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lsbIndicators_Click(sender As Object, e As EventArgs) Handles lsbIndicators.Click
    End Sub

    Private Sub lsbIndicators_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lsbIndicators.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Renders the newly selected indicator from scratch: the expert grids and the simulation grids
    ''' are all emptied first, so only the path chosen below leaves content. The range check skips
    ''' the -1 index the list box reports when nothing is selected or after its items are cleared.
    ''' </summary>
    Private Sub lsbIndicators_SelectedValueChanged(sender As Object, e As EventArgs) Handles lsbIndicators.SelectedValueChanged
        Try
            StockGridList.RemoveAllItem()
            StockGridListTradeLog.RemoveAllItem()
        Catch ex As Exception
        End Try

        Try
            Me.GridData.GridMatrix.Clear()
            Me.GridSummary.GridMatrix.Clear()
            If lsbIndicators.SelectedIndex >= 0 AndAlso lsbIndicators.SelectedIndex <= lsbIndicators.Items.Count - 1 Then
                ' ListIndicators is filled in step with the list box, so the selected position
                ' finds the matching indicator.
                Dim ind As Indicator = ListIndicators.Item(lsbIndicators.SelectedIndex)


                If ind Is Nothing = False AndAlso ind.ObjProperty.Symbol <> "IEC" Then
                    DisplaySimulateAnalysis(ind)
                ElseIf ind Is Nothing = False AndAlso ind.ObjProperty.Symbol = "IEC" Then
                    DisplayExpertSimulateAnalysis(ind)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ' Refresh Analysis with Non-Updating Values
    Public Sub RefreshAnalysis()
        ' Renders the current selection again without emptying the expert grids first;
        ' DisplayExpertSimulateAnalysis clears them itself, but only once its two text blocks are
        ' non-empty.
        Try
            Me.GridData.GridMatrix.Clear()
            Me.GridSummary.GridMatrix.Clear()
            If lsbIndicators.SelectedIndex >= 0 AndAlso lsbIndicators.SelectedIndex <= lsbIndicators.Items.Count - 1 Then
                Dim ind As Indicator = ListIndicators.Item(lsbIndicators.SelectedIndex)
                If ind Is Nothing = False AndAlso ind.ObjProperty.Symbol <> "IEC" Then ' simulate
                    DisplaySimulateAnalysis(ind)
                ElseIf ind Is Nothing = False AndAlso ind.ObjProperty.Symbol = "IEC" Then ' expert simulate
                    DisplayExpertSimulateAnalysis(ind)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#Region "Protected Events"

    Private Sub GridData_Click(sender As Object, e As EventArgs) Handles GridData.Click

    End Sub

    Private Sub frmSimulatePanel_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    End Sub

    Private Sub tmLoad_Tick(sender As Object, e As EventArgs) Handles tmLoad.Tick
        ' Stopping first makes each Start from RefreshSimulateIndicator produce exactly one
        ' rebuild.
        tmLoad.Stop()
        GetSimulateIndicators()
    End Sub


#End Region

#Region "Export Excel File"

    ''' <summary>
    ''' Pads a field to intPadSize characters: Right pads on the left, Left pads on the right, and
    ''' Center takes the Case Else branch, which pads on the left like Right. For example, "Win" at
    ''' width 23 becomes 20 spaces followed by Win; longer text is returned whole, and a Nothing
    ''' strText throws.
    ''' </summary>
    Private Function NormalizeExportField(strText As String, Optional Alignment As TextAlign = frmSimulatePanel.TextAlign.Right, Optional intPadSize As Integer = 23) As String
        Select Case Alignment
            Case TextAlign.Right
                Return strText.PadLeft(intPadSize, " ")
            Case TextAlign.Left
                Return strText.PadRight(intPadSize, " ")
            Case Else
                'TextAlign.Center
                Return strText.PadLeft(intPadSize, " ")

        End Select
    End Function

    ''' <summary>
    ''' On the first tab, writes the summary and trade rows of the last signal-based rendering as
    ''' tab-separated, space-padded text to a chosen .xls file. On the other tab, hands the export
    ''' to whichever StockGridList is showing. Any exception is reported in a message box.
    ''' </summary>
    Private Sub btnExportExcel_Click(sender As Object, e As EventArgs) Handles btnExportExcel.Click
        Try
            If Me.TabControl1.SelectedIndex = 0 Then
                Dim sb As System.Text.StringBuilder
                Dim strVal As String
                Dim oRs As System.IO.StreamWriter
                ' Format strText
                sb = New System.Text.StringBuilder
                strVal = ""

                If Me.oExportFileDialog Is Nothing Then
                    Me.oExportFileDialog = New SaveFileDialog
                End If

                ' Add blank row
                sb.Append(NormalizeExportField("                     ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("                     ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("                     ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)

                sb.Append(NormalizeExportField("                     ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("                     ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("                     ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.AppendLine()


                ' Add row
                sb.Append(NormalizeExportField("Win Trades", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("Loss Trades", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("Profit (%)", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("Avg Profit (%)", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("Loss (%)", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("Avg Loss (%)", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("P/L (%)", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("Avg P/L (%)", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.AppendLine()

                ' Add value of row
                sb.Append(NormalizeExportField(strWinTrade, frmSimulatePanel.TextAlign.Right, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(strLossTrade, frmSimulatePanel.TextAlign.Right, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(strPerProfit, frmSimulatePanel.TextAlign.Right, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(strAvgProfit, frmSimulatePanel.TextAlign.Right, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(strLoss, frmSimulatePanel.TextAlign.Right, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(strAvgLoss, frmSimulatePanel.TextAlign.Right, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(strPL, frmSimulatePanel.TextAlign.Right, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(strAvgPL, frmSimulatePanel.TextAlign.Right, 23)).Append(vbTab)
                sb.AppendLine()

                ' Add insert row value
                sb.Append(NormalizeExportField(" ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(" ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(" ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(" ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(" ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField(" ", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.AppendLine()

                ' Add columns
                sb.Append(NormalizeExportField("Timestamps", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)

                sb.Append(NormalizeExportField("Action", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("Price", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("Chg", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("%Chg", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.Append(NormalizeExportField("Win/Loss", frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                sb.AppendLine()

                With Me.oExportFileDialog
                    'Show Save File Dialog
                    .DefaultExt = "xls"
                    .Filter = "Excel files(*.xls)|*.xls"
                    .Title = "Export Excel File"
                    ' Clearing FileName first means a cancelled dialog leaves it empty, which the
                    ' test below treats as no export; the dialog result itself is not checked.
                    .FileName = ""
                    'Check Result
                    .ShowDialog()
                    If .FileName <> "" Then

                        ' Add Each rows to sb variables
                        If oRecords.Count > 0 Then
                            Dim oRec As strRecord
                            For Each oRec In oRecords
                                sb.Append(NormalizeExportField(oRec.strTimeStamp, frmSimulatePanel.TextAlign.Left, 23)).Append(vbTab)
                                sb.Append(NormalizeExportField(oRec.strAction, frmSimulatePanel.TextAlign.Center, 23)).Append(vbTab)
                                sb.Append(NormalizeExportField(oRec.strPrice, frmSimulatePanel.TextAlign.Right, 23)).Append(vbTab)
                                sb.Append(NormalizeExportField(oRec.strChg, frmSimulatePanel.TextAlign.Right, 23)).Append(vbTab)
                                sb.Append(NormalizeExportField(oRec.strPChg, frmSimulatePanel.TextAlign.Right, 23)).Append(vbTab)
                                sb.Append(NormalizeExportField(oRec.strWinLoss, frmSimulatePanel.TextAlign.Left, 23)).Append(vbTab)
                                sb.AppendLine()
                            Next
                        End If


                        strVal = sb.ToString

                        ' Save into file
                        oRs = New System.IO.StreamWriter(.FileName, False)
                        oRs.Write(strVal)
                        oRs.Close()

                        'Add Status Message
                        MsgBox("Export Excel Process Was Completed.", MsgBoxStyle.Information, .Title)
                    End If
                End With
            Else

                ' On the second main tab, TabControl2 chooses between the result grid and the
                ' trade-log grid, and the grid library performs the export.
                If Me.TabControl2.SelectedIndex = 0 Then
                    StockGridList.ExportExcelFile()
                Else
                    StockGridListTradeLog.ExportExcelFile()
                End If


            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Export Excel File")
        End Try
    End Sub

#End Region

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' Every edit of the slippage percentage renders the selected indicator again, so the trade
        ' log's Slippage column follows TextBox1 keystroke by keystroke; an IEC indicator is
        ' re-read from its text, and the others are recomputed from their series.
        Try

            ' Refresh Data
            RefreshAnalysis()

            ' Refresh chart
            PictureBox1.Refresh()
            PictureBox2.Refresh()

        Catch ex As Exception
        End Try
    End Sub

End Class
