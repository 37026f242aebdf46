' Keeps the trades of one symbol, narrows them to a time-of-day window, splits the result into
' pages and paints the current page and summary figures onto the grids of the owning wcTradeLog.
' Data flows from Symbols through AddDataToTemp into TempSymbol, which CalNumPage cuts into
' DicPage entries keyed by 1-based page number. ShowData then sizes the list grid and fills it
' from the page that wcTrade.CurrentPage selects. ShowTotalValue reads the same TempSymbol to fill
' the header and the buy/sell bar, either in one full pass or by folding in one new trade.
' AddDataToTemp, or CalNumPage after replacing TempSymbol, must run before ShowData, because every
' page lookup reads DicPage(CurrentPage).
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService
Imports System.Web.Services
Imports TorneRel.Windows.Forms.clsGridList
Imports TorneRel.Libraries.BroadcastMsg

''' <summary>
''' Each method handles errors the same way: it rethrows a new Exception whose message starts with
''' the method's signature, so nested failures read as a chain of method names.
''' </summary>
Public Class clsSymbol
    '### OBJECT ###
    Private wcTrade As wcTradeLog
    '### END OBJECT ###

    Public DicPage As New Dictionary(Of Integer, clsPage)
    Public CountTemp As Integer
    ''' <summary>
    ''' Buy and sell shares in percent, used to size the two bar columns. When no trade has side B
    ''' or S, both are 50 so the bar splits evenly, while PBuyGraph and PSellGraph show 0.
    ''' </summary>
    Public BuyGraph, SellGraph As Double
    ''' <summary>
    ''' Row count of the current page, read from DicPage by DrawGrid.
    ''' </summary>
    Private DrawRow As Integer
    Private bClear As Boolean
    '### VARIABLE ####
    Private _Symbols As New List(Of clsItemTrade)
    ''' <summary>
    ''' Trades from _Symbols that fall inside the time window, kept in the same order; every
    ''' StartData and EndData index in DicPage points into this list.
    ''' </summary>
    Private _TempSymbol As New List(Of clsItemTrade)
    Private _NameSymbol As String = ""

    ''' <summary>
    ''' _StartDate and _EndDate hold times of day: they are parsed with CDate and joined to data
    ''' dates. An end earlier than the start means the window runs past midnight.
    ''' </summary>
    Private _StartDate As String = ""
    Private _EndDate As String = ""
    Private _Ceiling As Double = 0
    Private _Floor As Double = 0
    Private _Prev As Double = 0
    Private _BoardLot As Integer = 0
    Private _TimeStartGet As String = ""
    Private _TimeEndGet As String = ""
    ''' <summary>
    ''' Stays 50 if ShowTotalValue only ever runs on an empty list, since that branch does not touch
    ''' these two fields.
    ''' </summary>
    Private _PBuyGraph As Double = 50
    Private _PSellGraph As Double = 50

    ''' <summary>
    ''' Summary fields filled by ShowTotalValue. The incremental path builds on their current
    ''' values, so they must already describe TempSymbol without the new trade.
    ''' </summary>
    Private _AvgPrice As Double = 0
    Private _NoTrades As Double = 0
    Private _BuyTrade As Double = 0
    Private _SellTrade As Double = 0
    Private _PeriodPChg As Double = 0
    Private _PeriodHigh As Double = 0
    Private _PeriodLow As Double = 0
    Private _IPO As Double = 0
    Private strFormatStringLast As String = "#,##0.00"
    ''' <summary>
    ''' Running sum of prices, kept so the incremental path can update AvgPrice without rescanning
    ''' TempSymbol.
    ''' </summary>
    Private _SummaryPrice As Double = 0
    '### END VARIABLE ###

    '### PROPERTY ###
    Public Property FormatStringLast() As String
        Get
            Return strFormatStringLast
        End Get
        Set(ByVal value As String)
            strFormatStringLast = value
        End Set
    End Property

    Public Property IPO() As Double
        Get
            Return _IPO
        End Get
        Set(ByVal value As Double)
            _IPO = value
        End Set
    End Property

    Public Property PeriodLow() As Double
        Get
            Return _PeriodLow
        End Get
        Set(ByVal value As Double)
            _PeriodLow = value
        End Set
    End Property
    Public Property PeriodHigh() As Double
        Get
            Return _PeriodHigh
        End Get
        Set(ByVal value As Double)
            _PeriodHigh = value
        End Set
    End Property

    Public Property PeriodPChg() As Double
        Get
            Return _PeriodPChg
        End Get
        Set(ByVal value As Double)
            _PeriodPChg = value
        End Set
    End Property

    Public Property SellTrade() As Double
        Get
            Return _SellTrade
        End Get
        Set(ByVal value As Double)
            _SellTrade = value
        End Set
    End Property

    Public Property BuyTrade() As Double
        Get
            Return _BuyTrade
        End Get
        Set(ByVal value As Double)
            _BuyTrade = value
        End Set
    End Property

    Public Property NoTrades() As Double
        Get
            Return _NoTrades
        End Get
        Set(ByVal value As Double)
            _NoTrades = value
        End Set
    End Property
    Public Property AvgPrice() As Double
        Get
            Return _AvgPrice
        End Get
        Set(ByVal value As Double)
            _AvgPrice = value
        End Set
    End Property
    Public Property SummaryPrice() As Double
        Get
            Return _SummaryPrice
        End Get
        Set(ByVal value As Double)
            _SummaryPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the list leaves DicPage describing the old one; run CalNumPage before ShowData or
    ''' PainData, or page indices may run past the end.
    ''' </summary>
    Public Property TempSymbol() As List(Of clsItemTrade)
        Get
            Return _TempSymbol
        End Get
        Set(ByVal value As List(Of clsItemTrade))
            _TempSymbol = value
        End Set
    End Property

    Public Property PSellGraph() As Double
        Get
            Return _PSellGraph
        End Get
        Set(ByVal value As Double)
            _PSellGraph = value
        End Set
    End Property

    Public Property PBuyGraph() As Double
        Get
            Return _PBuyGraph
        End Get
        Set(ByVal value As Double)
            _PBuyGraph = value
        End Set
    End Property

    Public Property TimeEndGet() As String
        Get
            Return _TimeEndGet
        End Get
        Set(ByVal value As String)
            _TimeEndGet = value
        End Set
    End Property

    Public Property TimeStartGet() As String
        Get
            Return _TimeStartGet
        End Get
        Set(ByVal value As String)
            _TimeStartGet = value
        End Set
    End Property

    Public Property BoardLot() As Integer
        Get
            Return _BoardLot
        End Get
        Set(ByVal value As Integer)
            _BoardLot = value
        End Set
    End Property

    Public Property Prev() As Double
        Get
            Return _Prev
        End Get
        Set(ByVal value As Double)
            _Prev = value
        End Set
    End Property

    Public Property Floor() As Double
        Get
            Return _Floor
        End Get
        Set(ByVal value As Double)
            _Floor = value
        End Set
    End Property

    Public Property Ceiling() As Double
        Get
            Return _Ceiling
        End Get
        Set(ByVal value As Double)
            _Ceiling = value
        End Set
    End Property

    Public Property StartDate() As String
        Get
            Return _StartDate
        End Get
        Set(ByVal value As String)
            _StartDate = value
        End Set
    End Property

    Public Property EndDate() As String
        Get
            Return _EndDate
        End Get
        Set(ByVal value As String)
            _EndDate = value
        End Set
    End Property

    Public Property NameSymbol() As String
        Get
            Return _NameSymbol
        End Get
        Set(ByVal value As String)
            _NameSymbol = value
        End Set
    End Property

    ''' <summary>
    ''' Full, unfiltered trade list; changes here reach the grid only after AddDataToTemp rebuilds
    ''' TempSymbol and the pages.
    ''' </summary>
    Public Property Symbols() As List(Of clsItemTrade)
        Get
            Return _Symbols
        End Get
        Set(ByVal value As List(Of clsItemTrade))
            _Symbols = value
        End Set
    End Property
    '### END PROPERTY ###

    Public Sub New(ByVal _wcTrade As wcTradeLog)
        ' Every drawing, paging and display setting used below is read from this form.
        wcTrade = _wcTrade

    End Sub


    ''' <summary>
    ''' Makes the list grid hold as many data rows as the current page. If the grid has rows and the
    ''' count differs, it is emptied; a grid with one row or fewer and a nonzero page size is then
    ''' rebuilt with DrawRow(x) for rows 1 to DrawRow. Example: moving from a full page of 20 to a
    ''' last page of 5 clears the grid and draws 5 rows.
    ''' </summary>
    Public Sub DrawGrid()
        Dim CurListRows As Integer = 0

        Try
            With wcTrade
                ' Throws KeyNotFoundException, wrapped below, when CurrentPage is not a key of
                ' DicPage.
                DrawRow = DicPage(.CurrentPage).CountRowPerPage
                CurListRows = .oGridlist.Rows
                If DrawRow <> CurListRows AndAlso CurListRows > 0 Then
                    .oGridlist.RemoveAllItem()
                End If
                If .oGridlist.Rows <= 1 AndAlso DrawRow <> 0 Then
                    For x As Integer = 1 To DrawRow
                        .DrawRow(x)
                    Next
                End If
            End With
        Catch ex As Exception
            Throw New Exception(Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message)
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when a trade time falls inside the window from _StartDate to _EndDate, both
    ''' ends inclusive. For a same-day window it subtracts plain times. When _EndDate is earlier
    ''' than _StartDate and the data dates are known, it joins the times to those dates so that a
    ''' window past midnight compares in order. SET logs get this date handling only for symbols in
    ''' arrListOfSymbolDRx; other log types use the TFEX dates for every symbol.
    ''' </summary>
    Private Function CheckTimeForDataIn(ByVal strTimePainPage As String) As Boolean
        Dim bFlag As Boolean = False
        Dim TimeCompareStart As New TimeSpan
        Dim TimeCompareEnd As New TimeSpan
        Dim strStartDateSymBolSET As String = ""
        Dim strEndDateSymBolSET As String = ""
        Try
            ' Every path through the SET branch returns, so the code after it handles only other
            ' log types.
            If wcTrade.TradeLogType = enumTradeLogType.TradeLogSET Then
                If frmMainAppRef.arrListOfSymbolDRx.Contains(frmMainAppRef.SymbolList) Then
                    ' Window crossing midnight, e.g. start 22:00:00 and end 02:00:00.
                    If CDate(_EndDate) < CDate(_StartDate) Then
                        ' Without both data dates, the cross-midnight case falls through to the
                        ' plain time comparison below.
                        If frmMainAppRef.strStartDateDataDRx <> "" AndAlso frmMainAppRef.strEndDateDataDRx <> "" Then
                            strStartDateSymBolSET = frmMainAppRef.strStartDateDataDRx & " " & _StartDate
                            strEndDateSymBolSET = CDate(frmMainAppRef.strEndDateDataDRx).ToString("yyyy-MM-dd") & " " & _EndDate
                            If CDate(strTimePainPage) >= CDate("00:00:00") AndAlso CDate(strTimePainPage) <= CDate(frmMainAppRef.END_TIME_SET_DRX) Then ' ถ้าเป็นวันปัจจุบันให้เลือกเวลา ระหว่าง เวลาเริ่มต้น = เวลา ปิด กับ วันสุดท้าย
                                ' Example: window 22:00:00 to 02:00:00, with the end data date one
                                ' day after the start data date. A trade at 01:00:00 that is at or
                                ' before END_TIME_SET_DRX is placed on the end data date. It is
                                ' then 3 hours after the start and 1 hour before the end, so both
                                ' spans are non-negative and it is shown.
                                TimeCompareStart = CDate(frmMainAppRef.strEndDateDataDRx & " " & strTimePainPage) - CDate(strStartDateSymBolSET)
                                TimeCompareEnd = CDate(strEndDateSymBolSET) - CDate(frmMainAppRef.strEndDateDataDRx & " " & strTimePainPage)
                            Else ' เลือกเวลา ระหว่าง วันแรก ถึง เวลา ปิดของวันแรก
                                TimeCompareStart = CDate(frmMainAppRef.strStartDateDataDRx & " " & strTimePainPage) - CDate(strStartDateSymBolSET)
                                TimeCompareEnd = CDate(strEndDateSymBolSET) - CDate(strTimePainPage)
                            End If
                            ' Zero counts as inside, so trades exactly on either bound are shown.
                            If TimeCompareStart.TotalSeconds >= 0 AndAlso TimeCompareEnd.TotalSeconds >= 0 Then
                                bFlag = True
                            Else
                                bFlag = False
                            End If

                            Return bFlag
                        End If
                    End If
                End If

                ' Same-day window: CDate puts time-only text on one default date, so only the
                ' times are compared. Example: start 09:55:00, end 12:30:00 and trade 10:00:00
                ' give 300 s and 9000 s, so the result is True.
                TimeCompareStart = CDate(strTimePainPage) - CDate(_StartDate)
                TimeCompareEnd = CDate(_EndDate) - CDate(strTimePainPage)
                If TimeCompareStart.TotalSeconds >= 0 AndAlso TimeCompareEnd.TotalSeconds >= 0 Then
                    bFlag = True
                Else
                    bFlag = False
                End If
                Return bFlag
            End If

            ' Cross-midnight handling for log types other than SET; unlike the SET branch, it does
            ' not depend on the symbol list.
            If CDate(_EndDate) < CDate(_StartDate) Then ' ถ้าเลือกข้ามวัน
                If mdlTradeLogs.strStartDateDataTFEX <> "" AndAlso mdlTradeLogs.strEndDateDataTFEX <> "" Then
                    strStartDateSymBolSET = mdlTradeLogs.strStartDateDataTFEX & " " & _StartDate
                    strEndDateSymBolSET = CDate(mdlTradeLogs.strEndDateDataTFEX).ToString("yyyy-MM-dd") & " " & _EndDate
                    If CDate(strTimePainPage) >= CDate("00:00:00") AndAlso CDate(strTimePainPage) <= CDate(frmMainAppRef.END_TIME_TFEX) Then ' ถ้าเป็นวันปัจจุบันให้เลือกเวลา ระหว่าง เวลาเริ่มต้น = เวลา ปิด กับ วันสุดท้าย
                        TimeCompareStart = CDate(mdlTradeLogs.strEndDateDataTFEX & " " & strTimePainPage) - CDate(strStartDateSymBolSET)
                        TimeCompareEnd = CDate(strEndDateSymBolSET) - CDate(mdlTradeLogs.strEndDateDataTFEX & " " & strTimePainPage)
                    Else ' เลือกเวลา ระหว่าง วันแรก ถึง เวลา ปิดของวันแรก
                        TimeCompareStart = CDate(mdlTradeLogs.strStartDateDataTFEX & " " & strTimePainPage) - CDate(strStartDateSymBolSET)
                        TimeCompareEnd = CDate(strEndDateSymBolSET) - CDate(strTimePainPage)
                    End If
                    If TimeCompareStart.TotalSeconds >= 0 AndAlso TimeCompareEnd.TotalSeconds >= 0 Then
                        bFlag = True
                    Else
                        bFlag = False
                    End If

                    Return bFlag
                End If

            End If

            ' Same-day comparison for non-SET logs. It is also reached when a cross-midnight
            ' window has no TFEX data dates.
            TimeCompareStart = CDate(strTimePainPage) - CDate(_StartDate)
            TimeCompareEnd = CDate(_EndDate) - CDate(strTimePainPage)
            If TimeCompareStart.TotalSeconds >= 0 AndAlso TimeCompareEnd.TotalSeconds >= 0 Then
                bFlag = True
            Else
                bFlag = False
            End If
        Catch ex As Exception
            Throw New Exception(Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message)
        Finally

        End Try
        Return bFlag
    End Function


    ''' <summary>
    ''' Fills the list grid for the current page from TempSymbol indices StartData to EndData,
    ''' writing rows from 1 upward. Trades that fail CheckTimeForDataIn are skipped without taking a
    ''' row, so the next passing trade moves up. Columns are 1 time, 2 volume, 3 price, 4 direction
    ''' marker, 5 side and 6 change. SetStringColor runs once, after all rows are written.
    ''' </summary>
    Private Sub PainData()

        Dim RowOnPage As Integer = 0
        Dim strAscDesc As String = ""
        Dim strVolume As String = ""
        Dim strBuySell As String = ""

        Try
            With wcTrade
                For i As Integer = DicPage(.CurrentPage).StartData To DicPage(.CurrentPage).EndData

                    If Not _TempSymbol Is Nothing Then
                        If _TempSymbol.Count > 0 Then
                            If CheckTimeForDataIn(_TempSymbol(i).Time) Then
                                ' The last trade in the list has nothing after it to compare with,
                                ' so its marker stays blank.
                                If i = _TempSymbol.Count - 1 Then
                                    strAscDesc = ""
                                Else
                                    ' Price is compared with the next item in the list: higher
                                    ' gives the up marker, lower the down marker, and equal gives
                                    ' none. Example: 10.50 followed by 10.40 marks the 10.50 row
                                    ' up.
                                    If CDbl(_TempSymbol(i).Price) > CDbl(_TempSymbol(i + 1).Price) Then
                                        strAscDesc = "&arrowup;"
                                    ElseIf CDbl(_TempSymbol(i).Price) < CDbl(_TempSymbol(i + 1).Price) Then
                                        strAscDesc = "&arrowdown;"
                                    Else
                                        strAscDesc = ""
                                    End If
                                End If
                                ' With DisplayVolume on, the raw Volume is shown; otherwise it is
                                ' multiplied by _BoardLot. Example: volume 5 with board lot 100
                                ' shows 500, and a BoardLot left at 0 shows 0.
                                If .DisplayVolume Then
                                    strVolume = CInt(_TempSymbol(i).Volume).ToString("##,##0")
                                Else
                                    strVolume = (CInt(_TempSymbol(i).Volume) * _BoardLot).ToString("##,##0")
                                End If
                                ' Side is shown, trimmed, only while DisplayBuySell is on;
                                ' otherwise the cell is blanked.
                                If .DisplayBuySell Then
                                    strBuySell = Trim(_TempSymbol(i).Side)
                                Else
                                    strBuySell = ""
                                End If

                                .oGridlist.TextMatrix(RowOnPage + 1, 1) = _TempSymbol(i).Time
                                .oGridlist.TextMatrix(RowOnPage + 1, 2) = CInt(strVolume).ToString("##,##0")
                                .oGridlist.TextMatrix(RowOnPage + 1, 3) = CDbl(_TempSymbol(i).Price).ToString(Me.FormatStringLast)
                                .oGridlist.TextMatrix(RowOnPage + 1, 4) = strAscDesc
                                .oGridlist.TextMatrix(RowOnPage + 1, 5) = strBuySell

                                ' Change shows N/A when Prev and IPO are both 0. Otherwise numeric
                                ' text is formatted with FormatStringLast, and anything else is
                                ' shown as received.
                                If _Prev = 0 AndAlso _IPO = 0 Then
                                    .oGridlist.TextMatrix(RowOnPage + 1, 6) = "N/A"
                                ElseIf IsNumeric(_TempSymbol(i).Chg) Then
                                    .oGridlist.TextMatrix(RowOnPage + 1, 6) = CDbl(_TempSymbol(i).Chg).ToString(Me.FormatStringLast)
                                Else
                                    .oGridlist.TextMatrix(RowOnPage + 1, 6) = _TempSymbol(i).Chg
                                End If
                                RowOnPage += 1
                            Else

                            End If
                        End If
                    End If
                Next i
                .SetStringColor()
            End With

        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites only column 2 of the current page, using the current DisplayVolume mode, and leaves
    ''' the other columns as they are. Indices past the end of TempSymbol and empty volumes are
    ''' skipped, but each index still advances one grid row, so row k always takes index StartData +
    ''' k - 1.
    ''' </summary>
    Public Sub PainDataVolume()
        Dim RowOnPage As Integer = 0
        Try
            With wcTrade
                For i As Integer = DicPage(.CurrentPage).StartData To DicPage(.CurrentPage).EndData

                    If i < _TempSymbol.Count AndAlso _TempSymbol(i).Volume <> "" Then
                        If wcTrade.DisplayVolume Then
                            .oGridlist.TextMatrix(RowOnPage + 1, 2) = CInt(_TempSymbol(i).Volume).ToString("##,##0")
                        Else
                            .oGridlist.TextMatrix(RowOnPage + 1, 2) = (CInt(_TempSymbol(i).Volume) * _BoardLot).ToString("##,##0")
                        End If
                    End If

                    RowOnPage += 1
                Next i
            End With


        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message)
        Finally
        End Try
    End Sub

    '-----------------------------------------------------

    Public Sub CalNumPage()
        '-------------------------------
        'Variable
        Dim RowMod As Integer = 0
        ' Cuts TempSymbol into pages of wcTrade.CountRow rows. Each page is stored in DicPage
        ' under its 1-based number, with inclusive StartData and EndData indices, and only the
        ' last page may be short. Example: 45 trades with CountRow 20 give RowMod 5 and 3 pages
        ' covering 0-19, 20-39 and 40-44. With 40 trades, RowMod is 0 and the last page is a full
        ' 20-39.
        Dim NumPages As Integer = 0
        Dim oPage As clsPage = Nothing
        Dim NumData As Integer = 0
        ' Starts at -1 so the first page begins at index 0.
        Dim OldEndData As Integer = -1
        Try
            'Calculating number of row
            NumData = _TempSymbol.Count

            ' Old pages are dropped first, so the keys always run from 1 to NumPages.
            DicPage.Clear()
            If NumData > 0 Then
                ' CountRow must be above 0, because integer division by 0 throws; the error is
                ' wrapped below.
                RowMod = NumData - (NumData \ wcTrade.CountRow) * wcTrade.CountRow
                ' Floating division followed by Math.Ceiling rounds a partial last page up, e.g.
                ' 45 / 20 = 2.25 gives 3.
                NumPages = Math.Ceiling(NumData / wcTrade.CountRow)

                For PageNum As Integer = 0 To NumPages - 1

                    oPage = New clsPage
                    With oPage
                        .Page = PageNum + 1
                        .StartData = OldEndData + 1
                        If .Page <> NumPages Then
                            .EndData = .StartData + (wcTrade.CountRow - 1)
                        Else
                            If RowMod > 0 Then
                                .EndData = .StartData + (RowMod - 1)
                            Else
                                .EndData = .StartData + (wcTrade.CountRow - 1)
                            End If
                        End If
                        .CountRowPerPage = .EndData - .StartData + 1
                        OldEndData = .EndData

                        DicPage.Add(.Page, oPage)
                    End With
                Next PageNum

            Else
                ' An empty list still gets page 1 with 0 rows, so DicPage(1) lookups succeed and
                ' DrawGrid draws nothing.
                oPage = New clsPage
                With oPage
                    .Page = 1
                    .StartData = 0
                    .EndData = 0
                    .CountRowPerPage = 0
                    DicPage.Add(.Page, oPage)
                End With
            End If
        Catch ex As Exception
            Throw New Exception(Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message)
        Finally
        End Try
    End Sub

    '-----------------------------------------------------
    Public Sub ShowTotalValue(Optional ByVal oDataInSymbol As clsItemTrade = Nothing)
        ' With no argument, recomputes every summary figure from TempSymbol in one pass; with a
        ' trade, folds that one trade into the figures already held. The trade passed in must
        ' already be in TempSymbol, because NoTrades and the average use its count while the sum
        ' gains only the new price. The header and graph cells are written in Finally, so they
        ' show the current figures even when a step throws.
        Dim BuySide As Integer = 0
        Dim SellSide As Integer = 0

        Dim SumPrice As Double = 0
        Dim sTotalgraph, PriceMax, PriceMin As Double
        sTotalgraph = 0
        Dim strFormatStr As String

        Try

            If oDataInSymbol Is Nothing Then
                With wcTrade

                    _NoTrades = _TempSymbol.Count
                    If _TempSymbol.Count <> 0 Then
                        For i As Integer = 0 To _TempSymbol.Count - 1
                            SumPrice += _TempSymbol(i).Price
                            If i = 0 Then
                                PriceMax = _TempSymbol(i).Price
                                PriceMin = _TempSymbol(i).Price
                            Else
                                If _TempSymbol(i).Price >= PriceMax Then
                                    PriceMax = _TempSymbol(i).Price
                                End If
                                If _TempSymbol(i).Price <= PriceMin Then
                                    PriceMin = _TempSymbol(i).Price
                                End If
                            End If

                            ' Sides are counted only while DisplayBuySell is on. With it off, both
                            ' counts are 0 and the bar falls back to 50/50.
                            If .DisplayBuySell Then
                                If Trim(_TempSymbol(i).Side) = "B" Then
                                    BuySide += 1
                                ElseIf Trim(_TempSymbol(i).Side) = "S" Then
                                    SellSide += 1
                                End If
                            End If

                        Next
                        _SummaryPrice = SumPrice
                        ' Example: prices 10, 12 and 11 give SummaryPrice 33 and AvgPrice 11.
                        _AvgPrice = _SummaryPrice / _TempSymbol.Count
                        _PeriodHigh = PriceMax
                        _PeriodLow = PriceMin
                        ' Change in percent from the last list item to the first. Example: first
                        ' 10.50 and last 10.00 give 5. The arithmetic is in Double, so a last
                        ' price of 0 gives an infinite or NaN value rather than an exception.
                        _PeriodPChg = ((_TempSymbol(0).Price - _TempSymbol(_TempSymbol.Count - 1).Price) / _TempSymbol(_TempSymbol.Count - 1).Price) * 100

                        _BuyTrade = BuySide
                        _SellTrade = SellSide


                        Me.BuyGraph = BuySide
                        Me.SellGraph = SellSide

                        sTotalgraph = Me.BuyGraph + Me.SellGraph
                        If sTotalgraph <> 0 Then
                            ' Example: 3 buys and 1 sell give 75 and 25.
                            Me.BuyGraph = CDbl(Me.BuyGraph) / CDbl(sTotalgraph) * 100
                            Me.SellGraph = 100 - Me.BuyGraph
                            _PBuyGraph = Me.BuyGraph
                            _PSellGraph = Me.SellGraph
                        Else
                            Me.BuyGraph = 50
                            Me.SellGraph = 50
                            _PBuyGraph = 0
                            _PSellGraph = 0
                        End If

                        ' Each bar column gets its share of PictureBox1's width, e.g. 75 % of a
                        ' width of 400 is 300.
                        .oGridGraph.ColumnWidth(1) = Me.BuyGraph * .PictureBox1.Width / 100
                        .oGridGraph.ColumnWidth(2) = Me.SellGraph * .PictureBox1.Width / 100

                    Else
                        ' NoTrades was already set to 0 above; BuyGraph, SellGraph, PBuyGraph and
                        ' PSellGraph keep their previous values.
                        _SummaryPrice = 0
                        _AvgPrice = 0
                        _PeriodPChg = 0
                        _BuyTrade = 0
                        _SellTrade = 0
                        _PeriodPChg = 0
                        _PeriodHigh = 0
                        _PeriodLow = 0
                    End If
                End With
            Else
                With wcTrade

                    _NoTrades = _TempSymbol.Count
                    If _TempSymbol.Count <> 0 Then
                        ' A value of 0 means not yet set, so the first trade seeds High and Low; a
                        ' real price of 0 is treated the same way.
                        If _PeriodHigh <> 0 Then
                            If oDataInSymbol.Price > _PeriodHigh Then
                                _PeriodHigh = oDataInSymbol.Price
                            End If
                        Else
                            _PeriodHigh = oDataInSymbol.Price
                        End If
                        If _PeriodLow <> 0 Then
                            If oDataInSymbol.Price < _PeriodLow Then
                                _PeriodLow = oDataInSymbol.Price
                            End If
                        Else
                            _PeriodLow = oDataInSymbol.Price
                        End If

                        _PeriodPChg = ((_TempSymbol(0).Price - _TempSymbol(_TempSymbol.Count - 1).Price) / _TempSymbol(_TempSymbol.Count - 1).Price) * 100

                        ' Unlike the full pass, Side is compared without Trim and is counted
                        ' whatever DisplayBuySell is.
                        If oDataInSymbol.Side = "B" Then
                            _BuyTrade += 1
                        ElseIf oDataInSymbol.Side = "S" Then
                            _SellTrade += 1
                        End If

                        ' Example: SummaryPrice 33 over 3 trades plus a new trade at 13 gives 46;
                        ' with the new trade already in the list, AvgPrice is 46 / 4 = 11.5.
                        _SummaryPrice += oDataInSymbol.Price

                        _AvgPrice = _SummaryPrice / _TempSymbol.Count

                        Me.BuyGraph = _BuyTrade
                        Me.SellGraph = _SellTrade

                        sTotalgraph = Me.BuyGraph + Me.SellGraph
                        If sTotalgraph <> 0 Then
                            Me.BuyGraph = CDbl(Me.BuyGraph) / CDbl(sTotalgraph) * 100
                            Me.SellGraph = 100 - Me.BuyGraph
                            _PBuyGraph = Me.BuyGraph
                            _PSellGraph = Me.SellGraph
                        Else
                            Me.BuyGraph = 50
                            Me.SellGraph = 50
                            _PBuyGraph = 0
                            _PSellGraph = 0
                        End If

                        .oGridGraph.ColumnWidth(1) = Me.BuyGraph * .PictureBox1.Width / 100
                        .oGridGraph.ColumnWidth(2) = Me.SellGraph * .PictureBox1.Width / 100


                    Else
                        _SummaryPrice = 0
                        _AvgPrice = 0
                        _PeriodPChg = 0
                        _BuyTrade = 0
                        _SellTrade = 0
                        _PeriodPChg = 0
                        _PeriodHigh = 0
                        _PeriodLow = 0
                    End If
                End With
            End If

        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message)
        Finally
            ' Four decimals for symbols listed in oListOfInteratesRateCurrency, two for all
            ' others.
            strFormatStr = "#,##0.00"

            If wcTrade.SymbolList <> "" AndAlso mdlTradeLogs.oListOfInteratesRateCurrency.Contains(wcTrade.SymbolList) Then
                strFormatStr = "#,##0.0000"
            End If

            With wcTrade
                ' Row 2 holds the average, trade count, buys and sells; row 4 holds the change,
                ' high and low.
                .oGridHead.TextMatrix(2, 1) = Me._AvgPrice.ToString(strFormatStr)
                .oGridHead.TextMatrix(4, 1) = Me._PeriodPChg.ToString(strFormatStr)
                .oGridHead.TextMatrix(2, 2) = Me._NoTrades.ToString("#,##0")

                .oGridHead.TextMatrix(2, 3) = Me._BuyTrade.ToString("#,##0")
                .oGridHead.TextMatrix(2, 4) = Me._SellTrade.ToString("#,##0")
                .oGridHead.TextMatrix(4, 2) = Me._PeriodHigh.ToString(" " & strFormatStr)
                .oGridHead.TextMatrix(4, 3) = Me._PeriodLow.ToString(" " & strFormatStr)

                .oGridGraph.TextMatrix(1, 1) = Me._PBuyGraph.ToString(" #,##0.00") & " %"
                .oGridGraph.TextMatrix(1, 2) = Me._PSellGraph.ToString(" #,##0.00") & " %"
            End With

        End Try

    End Sub

    ''' <summary>
    ''' Repaints the current page. The scroll bar and sorting are reset, then DrawGrid sizes the
    ''' grid before PainData writes into it. The page buttons and label then follow CurrentPage.
    ''' RefreshPictureBox02 runs in Finally, so it runs even when a step throws.
    ''' </summary>
    Public Sub ShowData()

        Try
            With wcTrade
                .oGridlist.SetDefaultScrollBar()

                .oGridlist.UnSorted()
                DrawGrid()
                PainData()

                'paint page
                .SetEnabledButtonPage()
                .SetLabelPage()

            End With
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message)
        Finally
            wcTrade.RefreshPictureBox02()
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds TempSymbol from Symbols in list order, keeping only trades with _StartDate &lt;=
    ''' time &lt;= _EndDate as measured by DiffDateTime, then recomputes the pages. For TFEX logs
    ''' and DRx symbols, DiffDateTime moves times up to the session end onto the next day, so a
    ''' window past midnight keeps trades on both sides of it. Example: a window of 09:55:00 to
    ''' 12:30:00 keeps a 10:00:00 trade (300 s and 9000 s) and drops one at 09:50:00 (-300 s).
    ''' </summary>
    Public Sub AddDataToTemp()
        Try
            With wcTrade
                _TempSymbol.Clear()
                For Each oData As clsItemTrade In _Symbols
                    If mdlTradeLogs.DiffDateTime(_StartDate, oData.Time, wcTrade.TradeLogType) >= 0 AndAlso mdlTradeLogs.DiffDateTime(oData.Time, _EndDate, wcTrade.TradeLogType) >= 0 Then
                        _TempSymbol.Add(oData)
                    End If
                Next
                ' Pages must follow the new list, because PainData and DrawGrid index TempSymbol
                ' through DicPage.
                CalNumPage()
            End With
        Catch ex As Exception
            Throw New Exception(System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message)
        Finally
        End Try

    End Sub
End Class
