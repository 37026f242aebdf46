' Generates buy and sell signals from the crossing of an exponential moving average (buy periods)
' over a simple moving average (sell periods) of the same source, then searches for the price that
' would produce the next opposite signal. Calculate builds or reuses a TechnicalEMAV and a
' TechnicalSMAV, caches them in CalculateTechnicals, and scans the bars. When the EMA crosses the
' SMA against the current position, it writes that bar's close into the buy or sell field.
' PrevBuyFlag and LastBuyFlag in CalculateBoolean let PartialRecords runs redo or extend only the
' last bar. The price search is a recursive FindSignalPrice, started by Calculate with
' FindPriceCount reset; it reuses two average instances across attempts and stops on a match or
' after 50 calls.
Option Explicit On
Option Infer Off

Imports System
Imports System.Drawing

''' <summary>
''' Instance fields hold the price-search state and the reused search averages. The
''' CalculateTechnicals, CalculateFields and CalculateBoolean dictionaries carry calculation state
''' from one Calculate call to the next.
''' </summary>
Public Class TechnicalSIMESMAV
    Inherits Technical

    ' Declare parameter names
    Public Const BUY_STRING As String = "SIM_ESMAV.Buy"
    ''' <summary>
    ''' The constants serve both as line series names and as CalculateFields keys, so partial runs
    ''' find their cached fields only while these stay the same.
    ''' </summary>
    Public Const SELL_STRING As String = "SIM_ESMAV.Sell"

    ' Local variables
    Private FindPriceCount As Long = 0
    ''' <summary>
    ''' These are the periods of the last completed search, compared in Calculate to decide whether
    ''' a new search can be skipped.
    ''' </summary>
    Private SignalPriceBuyPeriod As Integer
    Private SignalPriceSellPeriod As Integer
    ''' <summary>
    ''' These averages are created on the first FindSignalPrice call and reused by every later
    ''' attempt and search; only their Db, source, trial price, period and mode are reset each time.
    ''' </summary>
    Private EMABuy_Signal As TorneRel.Libraries.TechnicalAnalysis.TechnicalEMAV
    Private SMASell_Signal As TorneRel.Libraries.TechnicalAnalysis.TechnicalSMAV
    ''' <summary>
    ''' PriceStep is the trial-price increment. It survives between recursive calls and is set to
    ''' zero as each unmatched level returns.
    ''' </summary>
    Private PriceStep As Decimal

    ''' <summary>
    ''' Both periods default to 14. Index 0 drives the EMA and index 1 the SMA, and the line series
    ''' order matches BuyFieldIndex 0 and SellFieldIndex 1.
    ''' </summary>
    Public Sub New()
        Name = "Simulate Exponential/Simple Moving Average"
        Symbol = "SIM_ESMAV"
        Group = Technical.GroupTypes.Simulate
        Source = Technical.SourceTypes.Close

        ' Setup parameters required for this technical/trade simulation
        Dim parameter As TorneRel.Libraries.TechnicalAnalysis.Parameter

        ' Parameters
        parameter = New TorneRel.Libraries.TechnicalAnalysis.Parameter("Buy Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(parameter)
        parameter = New TorneRel.Libraries.TechnicalAnalysis.Parameter("Sell Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(parameter)

        ' Time series           
        Dim ls As LineSerie
        ls = New LineSerie(BUY_STRING, ColorTranslator.FromHtml("#00AE00"))
        ls.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(ls)

        ls = New LineSerie(SELL_STRING, ColorTranslator.FromHtml("#C10000"))
        ls.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(ls)

        ' Others properties
        Me.LineSize = Technical.LineSizes.Thin
        Me.BuyFieldIndex = 0
        Me.SellFieldIndex = 1
        ' EnabledSignalPrice is read again in Calculate before signal keys are recorded or a
        ' search begins.
        Me.Simulation = True
        Me.SupportSignalPrice = True
        Me.EnabledSignalPrice = True
        Me.SupportBestCase = -1 ' Notsupport find best case
        Me.SupportSimulation = True
        Me.SupportAlert = True

        Me.CreateOnDefaultPanel = True
        Me.Description = "The simulate of Exponential/Simple Moving Average. " & _
                        "BUY when EMABuy > SMASell AndAlso SELL" & _
                         "when EMABuy < SMASell"
        Me.UsingPRSTFEX = True
    End Sub

    ' Calculate technical
    Public Overrides Sub Calculate()
        ' Local variables
        Dim length As Integer = Me.Db.GetRecordCount
        ' In full mode every bar is scanned. In PartialRecords mode with cached fields, only index
        ' length-1 is scanned, where length is the current record count.
        Dim rs As TorneRel.Libraries.TechnicalAnalysis.Recordset
        Dim fieldSell As TorneRel.Libraries.TechnicalAnalysis.Field
        Dim fieldBuy As TorneRel.Libraries.TechnicalAnalysis.Field
        Dim buyFlag As Boolean
        Dim line As String
        Dim sellLine As String
        Dim bCalulate As Boolean
        Dim bStorePriceSignal As Boolean
        Dim i As Integer
        Dim buyValue As Decimal
        Dim startCalc As Integer

        ' Initialize values
        rs = Me.Rs
        line = BUY_STRING
        sellLine = SELL_STRING

        ' Setup Line Series
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", BUY_STRING, Me.getOptionalString)
        Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", SELL_STRING, Me.getOptionalString)

        Dim fieldSource As TorneRel.Libraries.TechnicalAnalysis.Field
        fieldSource = Me.FieldSource

        ' EMABuy
        Dim TechnicalEMABuy As Technical
        TechnicalEMABuy = Nothing
        'initializes EMABuy structure
        If (Me.CalculateMode = CalculationModes.PartialRecords) AndAlso (Me.CalculateTechnicals.ContainsKey("EMABuy")) Then
            TechnicalEMABuy = Me.CalculateTechnicals("EMABuy")
            TechnicalEMABuy.CalculateMode = CalculationModes.PartialRecords
        Else
            TechnicalEMABuy = New TechnicalEMAV
        End If
        With TechnicalEMABuy
            .Db = Me.Db
            .CustomFieldSource = fieldSource
            ' The EMA uses the buy period and the SMA the sell period, both over the same
            ' fieldSource.
            .Parameters(0).Value = Me.Parameters(0).Value
            .Calculate()
        End With

        'stores new object TechnicalEMABuy
        If Me.CalculateTechnicals.ContainsKey("EMABuy") Then
            Me.CalculateTechnicals("EMABuy") = TechnicalEMABuy
        Else
            Me.CalculateTechnicals.Add("EMABuy", TechnicalEMABuy)
        End If

        ' SMASell
        Dim TechnicalSMASell As Technical
        TechnicalSMASell = Nothing
        'initializes SMASell structure
        If (Me.CalculateMode = CalculationModes.PartialRecords) AndAlso (Me.CalculateTechnicals.ContainsKey("SMASell")) Then
            TechnicalSMASell = Me.CalculateTechnicals("SMASell")
            TechnicalSMASell.CalculateMode = CalculationModes.PartialRecords
        Else
            TechnicalSMASell = New TechnicalSMAV
        End If
        With TechnicalSMASell
            .Db = Me.Db
            .CustomFieldSource = fieldSource
            .Parameters(0).Value = Me.Parameters(1).Value
            .Calculate()
        End With

        'stores new object TechnicalSMASell
        If Me.CalculateTechnicals.ContainsKey("SMASell") Then
            Me.CalculateTechnicals("SMASell") = TechnicalSMASell
        Else
            Me.CalculateTechnicals.Add("SMASell", TechnicalSMASell)
        End If

        ' Calculate value
        buyFlag = False
        Dim fieldEMABuy As TorneRel.Libraries.TechnicalAnalysis.Field
        Dim fieldSMASell As TorneRel.Libraries.TechnicalAnalysis.Field
        fieldEMABuy = TechnicalEMABuy.Result.GetField("EMA")
        ' The EMA values come from a field named EMA and the SMA values from one named SMA, both
        ' read by bar index below.
        fieldSMASell = TechnicalSMASell.Result.GetField("SMA")
        ' Calculate start point
        startCalc = 0
        ' The scan starts at the larger period minus one; with the default periods 14 and 14 the
        ' equal branch gives 13.
        If (Me.Parameters(0).Value > Me.Parameters(1).Value) Then
            startCalc = CType(Me.Parameters(0).Value - 1, Integer)
        ElseIf (Me.Parameters(0).Value < Me.Parameters(1).Value) Then
            startCalc = CType(Me.Parameters(1).Value - 1, Integer)
        Else
            startCalc = CType(Me.Parameters(0).Value - 1, Integer)
        End If

        ' BUY Field
        If (Me.CalculateMode = CalculationModes.PartialRecords) AndAlso (Me.CalculateFields.ContainsKey(line)) Then
            fieldBuy = Me.CalculateFields(line)
            If length <> fieldBuy.Items.Count Then
                fieldBuy.Items.Add(NULL_VALUE)
                If CalculateBoolean.ContainsKey("LastBuyFlag") Then
                    buyFlag = Me.CalculateBoolean("LastBuyFlag")
                    Me.CalculateBoolean("PrevBuyFlag") = Me.CalculateBoolean("LastBuyFlag")
                End If
            Else
                If CalculateBoolean.ContainsKey("PrevBuyFlag") Then
                    buyFlag = Me.CalculateBoolean("PrevBuyFlag")
                End If
                fieldBuy.Items(length - 1) = NULL_VALUE
            End If
            ' From here only the newest bar is evaluated, and earlier cached signals stay as they
            ' are.
            startCalc = length - 1
        Else
            fieldBuy = New TorneRel.Libraries.TechnicalAnalysis.Field(line, length)
        End If

        ' SELL Field
        If (Me.CalculateMode = CalculationModes.PartialRecords) AndAlso (Me.CalculateFields.ContainsKey(sellLine)) Then
            fieldSell = Me.CalculateFields(sellLine)
            If length <> fieldSell.Items.Count Then
                fieldSell.Items.Add(NULL_VALUE)
            Else
                fieldSell.Items(length - 1) = NULL_VALUE
            End If
            startCalc = length - 1
        Else
            fieldSell = New TorneRel.Libraries.TechnicalAnalysis.Field(sellLine, length)
        End If

        bStorePriceSignal = False
        bCalulate = True
        ' When either period exceeds the record count, no bars are scanned and bCalulate is
        ' cleared, which also suppresses the price search.
        If length >= Me.Parameters(0).Value AndAlso length >= Me.Parameters(1).Value Then

            ' tinh BUY tai thoi diem hien tai.
            For i = startCalc To length - 1
                If (fieldEMABuy.GetValue(i) <> NULL_VALUE) AndAlso (fieldSMASell.GetValue(i) <> NULL_VALUE) Then
                    ' Because buyFlag = False is part of the first test, an EMA above the SMA
                    ' while already long falls to the ElseIf, which is then false, so nothing
                    ' happens. A buy blanks the sell field at the same bar and a sell blanks the
                    ' buy field, so the bar holds only the signal just written.
                    If fieldEMABuy.GetValue(i) > fieldSMASell.GetValue(i) AndAlso buyFlag = False Then
                        ' BUY
                        fieldBuy.SetValue(i, CType(rs.GetValue("Close", i), Double))
                        fieldSell.SetValue(i, NULL_VALUE)
                        buyFlag = True
                        If Me.EnabledSignalPrice Then
                            Me.LastSignalKey = "#" + Me.LineSeries(0).Name
                            Me.LastSignalColor = Me.LineSeries(1).LineColor
                            ' A signal on the final bar switches to FutureMode, so the PresentMode
                            ' skip test below cannot suppress the search.
                            If i = length - 1 Then
                                Me.SignalPriceMode = SignalPriceModes.FutureMode
                            End If
                        End If

                    ElseIf fieldEMABuy.GetValue(i) < fieldSMASell.GetValue(i) Then
                        If buyFlag = True Then
                            ' SELL
                            fieldSell.SetValue(i, CType(rs.GetValue("Close", i), Double))
                            fieldBuy.SetValue(i, NULL_VALUE)
                            buyFlag = False
                            If Me.EnabledSignalPrice Then
                                Me.LastSignalKey = "#" + Me.LineSeries(0).Name
                                Me.LastSignalColor = Me.LineSeries(0).LineColor
                                If i = length - 1 Then
                                    Me.SignalPriceMode = SignalPriceModes.FutureMode
                                End If
                            End If
                        End If
                    End If
                End If
                ' PrevBuyFlag ends as the position before the final bar and LastBuyFlag as the
                ' position after it; partial runs read this pair to redo or extend that bar.
                If i <> length - 1 Then
                    If Me.CalculateBoolean.ContainsKey("PrevBuyFlag") Then
                        Me.CalculateBoolean("PrevBuyFlag") = buyFlag
                    Else
                        Me.CalculateBoolean.Add("PrevBuyFlag", buyFlag)
                    End If
                Else
                    If Me.CalculateBoolean.ContainsKey("LastBuyFlag") Then
                        ' A position change on the last bar sets bStorePriceSignal, which lets a
                        ' displayed signal price be searched even when bCalulate is false.
                        If (buyFlag <> Me.CalculateBoolean("LastBuyFlag")) Then
                            bStorePriceSignal = True
                        End If
                        Me.CalculateBoolean("LastBuyFlag") = buyFlag
                    Else
                        Me.CalculateBoolean.Add("LastBuyFlag", buyFlag)
                    End If
                End If
            Next
        Else
            bCalulate = False
        End If
        ' With the same periods as the last search, PresentMode and no change reported, the
        ' previous LastSignalPrice is kept and no new search runs.
        If (Me.SignalPriceMode = SignalPriceModes.PresentMode) AndAlso (SignalPriceBuyPeriod = Me.Parameters(0).Value) AndAlso (SignalPriceSellPeriod = Me.Parameters(1).Value) AndAlso Me.HasChanged = False Then
            bCalulate = False
        End If
        ' Insufficient data clears LastSignalPrice as well as bCalulate.
        If (length < Me.Parameters(0).Value OrElse length < Me.Parameters(1).Value) Then
            Me.LastSignalPrice = 0D
            bCalulate = False
        End If
        ' IsNotNullResult is set before the branch, so it holds whether or not the search runs.
        Me.IsNotNullResult = True
        ' The empty branches let execution fall into the search in two cases: enabled, displayed
        ' and calculable, or displayed with a fresh last-bar change. Anything else jumps to
        ' DONT_CALCULATE.
        If Me.EnabledSignalPrice AndAlso Me.DisplaySignalPrice AndAlso bCalulate Then
        ElseIf (bStorePriceSignal AndAlso (Me.DisplaySignalPrice)) Then
        Else
            GoTo DONT_CALCULATE
        End If
        ' While long the next signal sought is S, while flat it is B.
        If buyFlag Then
            Me.NextBuySellFlag = "S"
        Else
            Me.NextBuySellFlag = "B"
        End If
        buyValue = rs.GetValue("Close", length - 1)
        Me.LastSignalPrice = 0D

        ' The counter is zeroed so the 50-call limit applies per search. The first trial is one
        ' cent past the last close, upward for B and downward for S.
        FindPriceCount = 0
        If Me.NextBuySellFlag = "B" Then
            FindSignalPrice(CType(CType(buyValue, Double) + 0.01, Decimal), Me.NextBuySellFlag)
        Else
            FindSignalPrice(CType(CType(buyValue, Double) - 0.01, Decimal), Me.NextBuySellFlag)
        End If
        ' The stored periods feed the skip test on the next run.
        SignalPriceBuyPeriod = CInt(Me.Parameters(0).Value)
        SignalPriceSellPeriod = CInt(Me.Parameters(1).Value)
DONT_CALCULATE:

        ' The old Result is disposed before a new recordset with the buy and sell fields replaces
        ' it.
        If Not (Me.Result Is Nothing) Then
            Me.Result.Dispose()
        End If

        '' Add fields to the recordset object
        Dim tmpRs As TorneRel.Libraries.TechnicalAnalysis.Recordset
        tmpRs = New TorneRel.Libraries.TechnicalAnalysis.Recordset
        tmpRs.AddField(fieldBuy)
        tmpRs.AddField(fieldSell)

        ' Add line series to the hash table. If this technical has already been added then 
        ' Replace the current data with new data
        If Me.CalculateFields.ContainsKey(line) Then
            Me.CalculateFields(line) = fieldBuy
        Else
            Me.CalculateFields.Add(line, fieldBuy)
        End If
        If Me.CalculateFields.ContainsKey(sellLine) Then
            Me.CalculateFields(sellLine) = fieldSell
        Else
            Me.CalculateFields.Add(sellLine, fieldSell)
        End If
        ' Reflect the changes at Result object
        Me.Result = tmpRs

    End Sub

    ' Find Signal price when nextflag is BUY
    Public Overrides Sub FindSignalPrice(ByVal Price As Decimal, ByVal FindBuySell As String)
        ' Each call tests one trial price on the last bar. It recalculates the reused EMA and SMA
        ' with Price as LastSignalPrice and accepts Price on the wanted crossing; otherwise it
        ' recurses with the price shifted by PriceStep plus 0.01. LastSignalPrice stays 0 when 50
        ' calls pass without a match.
        Dim length As Integer
        Dim rs As TorneRel.Libraries.TechnicalAnalysis.Recordset
        Dim fieldBuy As TorneRel.Libraries.TechnicalAnalysis.Field
        Dim fieldSell As TorneRel.Libraries.TechnicalAnalysis.Field
        Dim line As String
        Dim sellLine As String
        Dim maxStartCalc As Integer

        Dim bFoundPrice As Boolean
        Dim bBuyFlag As Boolean

        Dim EMA1Value As Double
        Dim SMA2Value As Double

        Dim i As Integer

        ' Initialize values
        Dim currentDb As Database
        currentDb = Me.Db

        length = CInt(Me.Db.GetRecordCount)
        rs = Me.Rs
        line = BUY_STRING
        sellLine = SELL_STRING
        fieldBuy = New TorneRel.Libraries.TechnicalAnalysis.Field(line, length)
        fieldSell = New TorneRel.Libraries.TechnicalAnalysis.Field(sellLine, length)

        Dim fieldSource As TorneRel.Libraries.TechnicalAnalysis.Field
        fieldSource = Me.FieldSource

        ' Determine to set the flag or not?
        bFoundPrice = False
        bBuyFlag = True

        ' Calculate Simulate Result
        FindPriceCount += 1
        ' The 51st call returns immediately; nothing is disposed here because the averages live in
        ' instance fields.
        If FindPriceCount > 50 Then
            Exit Sub
        End If

        ' The averages are created lazily, only on the first attempt, and reused afterwards.
        If EMABuy_Signal Is Nothing Then EMABuy_Signal = New TechnicalEMAV
        If SMASell_Signal Is Nothing Then SMASell_Signal = New TechnicalSMAV
        With EMABuy_Signal

            .Db = currentDb
            .CustomFieldSource = fieldSource
            ' The trial price and SignalPriceMode are passed to each average before it
            ' recalculates, and the test below reads the last-bar values it produces.
            .LastSignalPrice = Price
            .Parameters(0).Value = Me.Parameters(0).Value
            .SignalPriceMode = Me.SignalPriceMode
            .Calculate()
        End With

        With SMASell_Signal
            .Db = currentDb
            .CustomFieldSource = fieldSource
            .LastSignalPrice = Price
            .Parameters(0).Value = Me.Parameters(1).Value
            .SignalPriceMode = Me.SignalPriceMode
            .Calculate()
        End With

        maxStartCalc = 0
        If (Me.Parameters(0).Value > Me.Parameters(1).Value) Then
            maxStartCalc = CType(Me.Parameters(0).Value - 1, Integer)
        ElseIf (Me.Parameters(0).Value < Me.Parameters(1).Value) Then
            maxStartCalc = CType(Me.Parameters(1).Value - 1, Integer)
        Else
            maxStartCalc = CType(Me.Parameters(0).Value, Integer)
        End If

        Dim fieldEMA1 As Field = EMABuy_Signal.Result.GetField("EMA")
        Dim fieldSMA2 As Field = SMASell_Signal.Result.GetField("SMA")

        ' Only the last index of the EMA field is compared, so the loop runs exactly once.
        length = fieldEMA1.GetRecordCount
        For i = length - 1 To length - 1
            EMA1Value = fieldEMA1.GetValue(i)
            SMA2Value = fieldSMA2.GetValue(i)
            If EMA1Value <> NULL_VALUE AndAlso SMA2Value <> NULL_VALUE Then
                'determine pricestep by difference of first value and last value (with parameters)
                If Math.Abs(EMA1Value - SMA2Value) > 100 Then
                    PriceStep = 100
                ElseIf Math.Abs(EMA1Value - SMA2Value) > 50 Then
                    PriceStep = 50
                ElseIf Math.Abs(EMA1Value - SMA2Value) > 10 Then
                    PriceStep = 10
                ElseIf Math.Abs(EMA1Value - SMA2Value) > 5 Then
                    PriceStep = 5
                ElseIf Math.Abs(EMA1Value - SMA2Value) > 1 Then
                    PriceStep = 1
                ElseIf Math.Abs(EMA1Value - SMA2Value) > 0.5 Then
                    PriceStep = 0.5D
                End If

                ' A buy search accepts the price when the EMA is above the SMA, and a sell search
                ' when it is below; only LastSignalPrice leaves this method.
                If EMA1Value > SMA2Value AndAlso FindBuySell = "B" Then
                    Me.LastSignalPrice = Price
                    bBuyFlag = False
                    bFoundPrice = True
                ElseIf EMA1Value < SMA2Value AndAlso FindBuySell = "S" Then
                    Me.LastSignalPrice = Price
                    bBuyFlag = True
                    bFoundPrice = False
                End If
            End If

        Next

        Me.IsNotNullResult = True
        ' Without a match the next attempt moves in the direction of NextBuySellFlag; e.g. Price
        ' 49.99 with step 0.5 and flag S retries at 49.48.
        If (Me.LastSignalPrice = Decimal.Zero) Then
            If Me.NextBuySellFlag = "B" Then
                FindSignalPrice(CType(CType(Price + PriceStep, Double) + 0.01, Decimal), Me.NextBuySellFlag)

            Else
                FindSignalPrice(CType(CType(Price - PriceStep, Double) - 0.01, Decimal), Me.NextBuySellFlag)
            End If
            ' PriceStep is cleared as each recursive level unwinds, leaving 0 for the next search.
            PriceStep = Decimal.Zero
        End If

    End Sub

End Class
