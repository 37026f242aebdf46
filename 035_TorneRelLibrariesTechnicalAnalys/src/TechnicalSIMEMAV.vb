' Generates buy and sell signals from the crossing of two exponential moving averages of the same
' source series, then estimates the next price that would trigger the opposite signal. Calculate
' runs two TechnicalEMAV instances with the Buy and Sell period parameters and walks the bars
' comparing them. Whenever the relation flips against the current position, it writes that bar's
' close into the buy or sell field. In PartialRecords mode it reuses the cached averages, fields
' and the PrevBuyFlag/LastBuyFlag entries, so only the newest bar is reevaluated. When a signal
' price is wanted, Calculate zeroes FindPriceCount and calls FindSignalPrice, which recurses with
' stepped trial prices until a crossing appears or 50 calls pass.
Option Explicit On
Option Infer Off

Imports System
Imports System.Drawing


''' <summary>
''' Instance fields carry the price-search state between FindSignalPrice calls. The
''' CalculateTechnicals, CalculateFields and CalculateBoolean dictionaries used below carry state
''' from one Calculate call to the next.
''' </summary>
Public Class TechnicalSIMEMAV
    Inherits Technical

    ' Declare parameter names
    Public Const BUY_STRING As String = "SIM_EMAV.Buy"
    ''' <summary>
    ''' These strings name both the line series and the result fields, and Calculate uses them as
    ''' keys into CalculateFields, so they must stay the same between runs for partial runs to find
    ''' their cached fields.
    ''' </summary>
    Public Const SELL_STRING As String = "SIM_EMAV.Sell"

    ' Local variables
    Private FindPriceCount As Integer = 0
    ''' <summary>
    ''' These hold the periods of the last completed signal-price search; Calculate skips a new
    ''' search in PresentMode when both still equal the parameters and HasChanged is false.
    ''' </summary>
    Private SignalPriceBuyPeriod As Integer
    Private SignalPriceSellPeriod As Integer
    Private EMABuy_Signal As TorneRel.Libraries.TechnicalAnalysis.TechnicalEMAV
    Private SMASell_Signal As TorneRel.Libraries.TechnicalAnalysis.TechnicalSMAV
    ''' <summary>
    ''' PriceStep is the amount added to or taken from the trial price between FindSignalPrice
    ''' attempts. It keeps its previous value when the averages are within 0.5 of each other, and it
    ''' is set back to 0 as each unmatched recursive level returns.
    ''' </summary>
    Private PriceStep As Decimal

    ''' <summary>
    ''' Parameter order matters: Calculate and FindSignalPrice read the buy period as index 0 and
    ''' the sell period as index 1. The two line series are added in the order that BuyFieldIndex 0
    ''' and SellFieldIndex 1 refer to.
    ''' </summary>
    Public Sub New()
        Name = "Simulate Exponential Moving Average"
        Symbol = "SIM_EMAV"
        Group = Technical.GroupTypes.Simulate
        Source = Technical.SourceTypes.Close

        ' Setup parameters required for this technical/trade simulation
        Dim parameter As TorneRel.Libraries.TechnicalAnalysis.Parameter

        ' Parameters
        parameter = New TorneRel.Libraries.TechnicalAnalysis.Parameter("Buy Periods", 5, 65500, 1, 1)
        Me.Parameters.Add(parameter)
        parameter = New TorneRel.Libraries.TechnicalAnalysis.Parameter("Sell Periods", 10, 65500, 1, 1)
        Me.Parameters.Add(parameter)

        ' Time series           
        Dim ls As LineSerie
        ls = New LineSerie(BUY_STRING, ColorTranslator.FromHtml("#005EBB"))
        ls.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(ls)

        ls = New LineSerie(SELL_STRING, ColorTranslator.FromHtml("#D7006B"))
        ls.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(ls)

        ' Others properties
        Me.LineSize = Technical.LineSizes.Thin
        Me.BuyFieldIndex = 0
        Me.SellFieldIndex = 1
        ' EnabledSignalPrice is checked again in Calculate before a signal key is recorded or a
        ' price search starts.
        Me.Simulation = True
        Me.SupportSignalPrice = True
        Me.EnabledSignalPrice = True
        Me.SupportBestCase = -1 ' Notsupport find best case
        Me.SupportSimulation = True
        Me.SupportAlert = True

        Me.CreateOnDefaultPanel = True
        Me.Description = "The simulate of 2 Exponential Moving Average." & "BUY when EMABuy > EMASell" & _
                         " AndAlso SELL when EMABuy < EMASell"
        Me.UsingPRSTFEX = True
    End Sub

    ' Calculate technical
    Public Overrides Sub Calculate()
        ' Local variables
        Dim length As Integer = Me.Db.GetRecordCount
        ' Calculate covers the whole history in full mode, or only the last bar in PartialRecords
        ' mode once cached fields exist. length is the database record count, and every bar index
        ' below runs from 0 to length-1.
        Dim rs As TorneRel.Libraries.TechnicalAnalysis.Recordset
        Dim fieldBuy As TorneRel.Libraries.TechnicalAnalysis.Field
        Dim buyFlag As Boolean
        Dim line As String
        Dim bCalulate As Boolean
        Dim bStorePriceSignal As Boolean
        Dim i As Integer
        Dim buyValue As Decimal
        Dim startCalc As Integer

        ' Initialize values
        rs = Me.Rs
        line = BUY_STRING
        Dim sellLine As String = SELL_STRING
        Dim fieldSellSignal As TorneRel.Libraries.TechnicalAnalysis.Field
        Dim fieldSource As TorneRel.Libraries.TechnicalAnalysis.Field
        fieldSource = Me.FieldSource

        ' Setup Line Series
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", BUY_STRING, Me.getOptionalString)
        Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", SELL_STRING, Me.getOptionalString)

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
            ' The buy average takes parameter 0 and the sell average parameter 1, and both read
            ' the same fieldSource.
            .Parameters(0).Value = Me.Parameters(0).Value
            .Calculate()
        End With

        'stores new object TechnicalEMABuy
        If Me.CalculateTechnicals.ContainsKey("EMABuy") Then
            Me.CalculateTechnicals("EMABuy") = TechnicalEMABuy
        Else
            Me.CalculateTechnicals.Add("EMABuy", TechnicalEMABuy)
        End If

        ' EMASell
        Dim TechnicalEMASell As Technical
        TechnicalEMASell = Nothing
        'initializes EMASell structure
        If (Me.CalculateMode = CalculationModes.PartialRecords) AndAlso (Me.CalculateTechnicals.ContainsKey("EMASell")) Then
            TechnicalEMASell = Me.CalculateTechnicals("EMASell")
            TechnicalEMASell.CalculateMode = CalculationModes.PartialRecords
        Else
            TechnicalEMASell = New TechnicalEMAV
        End If
        With TechnicalEMASell
            .Db = Me.Db
            .CustomFieldSource = fieldSource
            .Parameters(0).Value = Me.Parameters(1).Value
            .Calculate()
        End With

        'stores new object TechnicalEMASell
        If Me.CalculateTechnicals.ContainsKey("EMASell") Then
            Me.CalculateTechnicals("EMASell") = TechnicalEMASell
        Else
            Me.CalculateTechnicals.Add("EMASell", TechnicalEMASell)
        End If

        ' Calculate start point
        startCalc = 0
        ' startCalc is the larger period minus one, the first index where both averages can hold a
        ' value; e.g. periods 5 and 10 give 9. The loop still skips any bar where either average
        ' is NULL_VALUE.
        If (Me.Parameters(0).Value > Me.Parameters(1).Value) Then
            startCalc = CType(Me.Parameters(0).Value - 1, Integer)
        ElseIf (Me.Parameters(0).Value < Me.Parameters(1).Value) Then
            startCalc = CType(Me.Parameters(1).Value - 1, Integer)
        Else
            startCalc = CType(Me.Parameters(0).Value - 1, Integer)
        End If
        buyFlag = False
        Dim fieldEMABuy As TorneRel.Libraries.TechnicalAnalysis.Field
        fieldEMABuy = TechnicalEMABuy.Result.GetField("EMA")

        Dim fieldEMASell As TorneRel.Libraries.TechnicalAnalysis.Field
        fieldEMASell = TechnicalEMASell.Result.GetField("EMA")

        ' EMABuy Field
        If (Me.CalculateMode = CalculationModes.PartialRecords) AndAlso (Me.CalculateFields.ContainsKey(line)) Then
            fieldBuy = Me.CalculateFields(line)
            If length <> fieldBuy.Items.Count Then
                fieldBuy.Items.Add(NULL_VALUE)
                buyFlag = Me.CalculateBoolean("LastBuyFlag")
                Me.CalculateBoolean("PrevBuyFlag") = Me.CalculateBoolean("LastBuyFlag")
            Else
                buyFlag = Me.CalculateBoolean("PrevBuyFlag")
                fieldBuy.Items(length - 1) = NULL_VALUE
            End If
            ' Only the newest bar is revisited, so every earlier signal in the cached field is
            ' kept as it was.
            startCalc = length - 1
        Else
            fieldBuy = New TorneRel.Libraries.TechnicalAnalysis.Field(line, length)
        End If

        ' EMASell Field
        If (Me.CalculateMode = CalculationModes.PartialRecords) AndAlso (Me.CalculateFields.ContainsKey(sellLine)) Then
            fieldSellSignal = Me.CalculateFields(sellLine)
            If length <> fieldSellSignal.Items.Count Then
                fieldSellSignal.Items.Add(NULL_VALUE)
            Else
                fieldSellSignal.Items(length - 1) = NULL_VALUE
            End If
            startCalc = length - 1
        Else
            fieldSellSignal = New TorneRel.Libraries.TechnicalAnalysis.Field(sellLine, length)
        End If

        bStorePriceSignal = False
        bCalulate = True
        ' With fewer records than either period no crossing is evaluated and bCalulate is cleared,
        ' which also blocks the price search below.
        If length >= Me.Parameters(0).Value AndAlso length >= Me.Parameters(1).Value Then
            ' Calculate value            
            For i = startCalc To length - 1
                If (fieldEMABuy.GetValue(i) <> NULL_VALUE) AndAlso (fieldEMASell.GetValue(i) <> NULL_VALUE) Then
                    ' A buy is written only on the bar where the buy average rises above the sell
                    ' average while flat, and a sell only where it falls below while long. E.g.
                    ' buy EMA 10.4 against sell EMA 10.1 with buyFlag False writes that bar's
                    ' close to the buy field. Equal averages change nothing.
                    If fieldEMABuy.GetValue(i) > fieldEMASell.GetValue(i) Then
                        If buyFlag = False Then
                            ' BUY
                            fieldBuy.SetValue(i, CType(rs.GetValue("Close", i), Double))
                            buyFlag = True
                            If Me.EnabledSignalPrice Then
                                Me.LastSignalKey = "#" + Me.LineSeries(0).Name
                                Me.LastSignalColor = Me.LineSeries(1).LineColor
                                ' A signal on the final bar switches SignalPriceMode to
                                ' FutureMode, which makes the PresentMode skip test below fail and
                                ' so lets a new price search run.
                                If i = length - 1 Then
                                    Me.SignalPriceMode = SignalPriceModes.FutureMode
                                End If
                            End If
                        End If
                    ElseIf fieldEMABuy.GetValue(i) < fieldEMASell.GetValue(i) Then
                        If buyFlag = True Then
                            ' SELL
                            fieldSellSignal.SetValue(i, CType(rs.GetValue("Close", i), Double))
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
                ' PrevBuyFlag is overwritten on every bar except the last, so it ends as the
                ' position before the final bar, while LastBuyFlag holds the position after it.
                ' Partial runs rely on this pair to redo or extend that bar.
                If i <> length - 1 Then
                    If Me.CalculateBoolean.ContainsKey("PrevBuyFlag") Then
                        Me.CalculateBoolean("PrevBuyFlag") = buyFlag
                    Else
                        Me.CalculateBoolean.Add("PrevBuyFlag", buyFlag)
                    End If
                Else
                    If Me.CalculateBoolean.ContainsKey("LastBuyFlag") Then
                        ' A changed position on the last bar sets bStorePriceSignal, which can
                        ' start a price search even when bCalulate is false.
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
       
        ' With an unchanged setup (PresentMode, same periods as the last search, no change
        ' reported), the search is skipped and the LastSignalPrice from the previous search is
        ' kept.
        If (Me.SignalPriceMode = SignalPriceModes.PresentMode) AndAlso _
            (SignalPriceBuyPeriod = Me.Parameters(0).Value) AndAlso (SignalPriceSellPeriod = Me.Parameters(1).Value) AndAlso Me.HasChanged = False Then
            bCalulate = False
        End If
        ' Too little data also clears LastSignalPrice, so no price from an earlier search remains.
        If (length < Me.Parameters(0).Value OrElse length < Me.Parameters(1).Value) Then
            Me.LastSignalPrice = 0D
            bCalulate = False
        End If
        ' The empty branches only choose whether to fall through to the search. It runs when the
        ' price is enabled and displayed with bCalulate set, or when the price is displayed and
        ' the last-bar position just changed; every other case jumps past it.
        If Me.EnabledSignalPrice AndAlso Me.DisplaySignalPrice AndAlso bCalulate Then
        ElseIf (bStorePriceSignal AndAlso (Me.DisplaySignalPrice)) Then
        Else
            GoTo DONT_CALCULATE
        End If
        ' The next signal is the opposite of the current position: S while long, B while flat.
        If buyFlag Then
            Me.NextBuySellFlag = "S"
        Else
            Me.NextBuySellFlag = "B"
        End If
        buyValue = rs.GetValue("Close", length - 1)
        Me.LastSignalPrice = 0D
        ' FindPriceCount is zeroed because FindSignalPrice counts its own recursive calls. The
        ' first trial sits one cent beyond the last close in the direction of the wanted signal;
        ' e.g. a close of 100.00 with next flag B starts at 100.01.
        FindPriceCount = 0
        If Me.NextBuySellFlag = "B" Then
            Me.FindSignalPrice(CType(CType(buyValue, Double) + 0.01, Decimal), Me.NextBuySellFlag)
        Else
            Me.FindSignalPrice(CType(CType(buyValue, Double) - 0.01, Decimal), Me.NextBuySellFlag)
        End If
        ' Recording the periods lets the skip test recognise an unchanged setup on the next run.
        SignalPriceBuyPeriod = CInt(Me.Parameters(0).Value)
        SignalPriceSellPeriod = CInt(Me.Parameters(1).Value)
DONT_CALCULATE:

        ' Whether or not a search ran, the previous Result is disposed and replaced by a new
        ' recordset holding the buy and sell fields. Both fields are also stored in
        ' CalculateFields for the next partial run.
        Me.IsNotNullResult = True
        If Not (Me.Result Is Nothing) Then
            Me.Result.Dispose()
        End If

        '' Add fields to the recordset object
        Dim tmpRs As TorneRel.Libraries.TechnicalAnalysis.Recordset
        tmpRs = New TorneRel.Libraries.TechnicalAnalysis.Recordset
        tmpRs.AddField(fieldBuy)
        tmpRs.AddField(fieldSellSignal)

        If Me.CalculateFields.ContainsKey(line) Then
            Me.CalculateFields(line) = fieldBuy
        Else
            Me.CalculateFields.Add(line, fieldBuy)
        End If
        If Me.CalculateFields.ContainsKey(sellLine) Then
            Me.CalculateFields(sellLine) = fieldSellSignal
        Else
            Me.CalculateFields.Add(sellLine, fieldSellSignal)
        End If

        ' Reflect the changes at Result object
        Me.Result = tmpRs

    End Sub

    ' Find Signal price when nextflag is BUY
    Public Overrides Sub FindSignalPrice(ByVal Price As Decimal, ByVal FindBuySell As String)
        ' Each call tests one trial price. It recalculates both averages with Price as their
        ' LastSignalPrice and compares them on the last bar. On the wanted crossing, Price becomes
        ' LastSignalPrice; otherwise the method calls itself with the price moved by PriceStep
        ' plus 0.01. After 50 calls without a match, LastSignalPrice is left at 0.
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
        Dim EMA2Value As Double

        Dim i As Integer
        Dim TechnicalEMABuy As TechnicalEMAV
        Dim TechnicalEMASell As TechnicalEMAV
        Dim fieldEMABuy As TorneRel.Libraries.TechnicalAnalysis.Field
        Dim fieldEMASell As TorneRel.Libraries.TechnicalAnalysis.Field

        ' New averages are built on every call and disposed before the next attempt, so each trial
        ' starts from new objects.
        TechnicalEMABuy = New TechnicalEMAV
        TechnicalEMASell = New TechnicalEMAV

        ' Initialize values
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
        Me.FindPriceCount += 1
        ' The 51st call disposes its averages and returns without touching LastSignalPrice, which
        ' ends the recursion chain.
        If Me.FindPriceCount > 50 Then
            TechnicalEMABuy.Dispose()
            TechnicalEMASell.Dispose()
            Exit Sub
        End If
        With TechnicalEMABuy
            .Db = Me.Db
            .CustomFieldSource = fieldSource
            ' Each average receives the trial price and the current SignalPriceMode before
            ' calculating, and the comparison below reads the last-bar values they produce.
            .LastSignalPrice = Price
            .Parameters(0).Value = Me.Parameters(0).Value
            .SignalPriceMode = Me.SignalPriceMode
            .Calculate()
        End With
        With TechnicalEMASell
            .Db = Me.Db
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
        fieldEMABuy = TechnicalEMABuy.Result.GetField("EMA")
        fieldEMASell = TechnicalEMASell.Result.GetField("EMA")
        ' Only the final index is examined, and its position comes from the buy average's record
        ' count.
        length = fieldEMABuy.GetRecordCount
        For i = length - 1 To length - 1
            EMA1Value = fieldEMABuy.GetValue(i)
            EMA2Value = fieldEMASell.GetValue(i)
            If EMA1Value <> NULL_VALUE AndAlso EMA2Value <> NULL_VALUE Then
                'determine pricestep by difference of first value and last value (with parameters)
                If Math.Abs(EMA1Value - EMA2Value) > 100 Then
                    PriceStep = 100
                ElseIf Math.Abs(EMA1Value - EMA2Value) > 50 Then
                    PriceStep = 50
                ElseIf Math.Abs(EMA1Value - EMA2Value) > 10 Then
                    PriceStep = 10
                ElseIf Math.Abs(EMA1Value - EMA2Value) > 5 Then
                    PriceStep = 5
                ElseIf Math.Abs(EMA1Value - EMA2Value) > 1 Then
                    PriceStep = 1
                ElseIf Math.Abs(EMA1Value - EMA2Value) > 0.5 Then
                    PriceStep = 0.5D
                End If

                ' A buy search accepts the price once the buy average is above the sell average,
                ' and a sell search once it is below. Only LastSignalPrice reaches the caller;
                ' bBuyFlag and bFoundPrice stay local.
                If EMA1Value > EMA2Value AndAlso FindBuySell = "B" Then
                    Me.LastSignalPrice = Price
                    bBuyFlag = False
                    bFoundPrice = True
                ElseIf EMA1Value < EMA2Value AndAlso FindBuySell = "S" Then
                    Me.LastSignalPrice = Price
                    bBuyFlag = True
                    bFoundPrice = False
                End If
            End If

        Next

        ' Free memory
        TechnicalEMABuy.Dispose()
        TechnicalEMASell.Dispose()

        Me.IsNotNullResult = True
        ' A zero LastSignalPrice means no match yet, so the next attempt moves in the direction of
        ' NextBuySellFlag; e.g. Price 100.01 with step 1 and flag B retries at 101.02.
        If (Me.LastSignalPrice = Decimal.Zero) Then
            If Me.NextBuySellFlag = "B" Then
                FindSignalPrice(CType(CType(Price + PriceStep, Double) + 0.01, Decimal), Me.NextBuySellFlag)

            Else
                FindSignalPrice(CType(CType(Price - PriceStep, Double) - 0.01, Decimal), Me.NextBuySellFlag)
            End If
            ' The step is cleared as each level returns, so the next search starts from 0.
            PriceStep = 0
        End If

    End Sub

End Class
