''' <summary>
''' Simulates a crossover of two simple moving averages of the source price. Calculate computes or
''' reuses averages for the buy and sell periods, cached as "SMABuy" and "SMASell". It marks the
''' close price where the buy-period average rises above the sell-period one while no position is
''' held, and where it falls below while one is held. The holding state lives in CalculateBoolean as
''' "PrevBuyFlag" and "LastBuyFlag", so partial mode redoes just the last bar. When signal prices
''' are shown, Calculate then calls FindSignalPrice, which recursively tries candidate prices around
''' the last close until the averages built with that price give the next signal.
''' </summary>
Public Class TechnicalSIMSMAV
    Inherits Technical

#Region " Define variable for calculate "

    Public Const BUY_STRING As String = "SIM_SMAV.Buy"
    Public Const SELL_STRING As String = "SIM_SMAV.Sell"

    ''' <summary>
    ''' Counts FindSignalPrice attempts within one search. Calculate resets it to 0, and
    ''' FindSignalPrice stops after 200 attempts.
    ''' </summary>
    Dim FindPriceCount As Integer
    ''' <summary>
    ''' Periods used by the last signal-price search. In PresentMode, when both periods are
    ''' unchanged and HasChanged is False, Calculate does not start a new search.
    ''' </summary>
    Dim SignalPriceBuyPeriod As Integer
    Dim SignalPriceSellPeriod As Integer

    Dim EMABuy_Signal As TechnicalEMAV
    Dim SMASell_Signal As TechnicalSMAV

    ''' <summary>
    ''' Step between candidate prices. It is set from the gap between the two averages at the last
    ''' bar and keeps its value across recursive attempts until the search unwinds.
    ''' </summary>
    Dim PriceStep As Decimal

#End Region

    Public Sub New()

        MyBase.New()
        'Set parameter for indicator
        Me.Name = "Simulate Simple Moving Average"
        Me.Symbol = "SIM_SMAV"
        Me.Group = Technical.GroupTypes.Simulate
        ' A Close source makes FieldSource, which feeds both averages, the closing price.
        Me.Source = Technical.SourceTypes.Close

        'Set standar periode is 5 and 10
        Dim p As Parameter
        ' Parameter 0 sets the buy-period average and parameter 1 the sell-period average;
        ' Calculate and FindSignalPrice both read them by index.
        p = New Parameter("Buy Periods", 5, 65500, 1, 1)
        Me.Parameters.Add(p)

        p = New Parameter("Sell Periods", 10, 65500, 1, 1)
        Me.Parameters.Add(p)

        Dim ls As LineSerie

        'Add runtime linemart.
        ls = New LineSerie(BUY_STRING, System.Drawing.ColorTranslator.FromHtml("#59B34D"))
        ls.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(ls)

        ls = New LineSerie(SELL_STRING, System.Drawing.ColorTranslator.FromHtml("#C600C6"))
        ls.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(ls)

        'Set line size
        Me.LineSize = Technical.LineSizes.Thin

        'definition field index
        Me.BuyFieldIndex = 0
        Me.SellFieldIndex = 1

        'Support calculate simulation
        Me.Simulation = True

        'Support signal price
        Me.SupportSignalPrice = True
        ' Together with DisplaySignalPrice, this decides whether Calculate starts a
        ' FindSignalPrice search after the signals are found.
        Me.EnabledSignalPrice = True

        'Support best case
        Me.SupportBestCase = -1
        Me.SupportAlert = True
        Me.SupportSimulation = True

        'Description indicator
        Me.CreateOnDefaultPanel = True
        Me.Description = "The simulate of 2 Simple Moving Average."

        Me.UsingPRSTFEX = True

    End Sub

    'calculate 2 sma
    Public Overrides Sub Calculate()

        Dim FieldBUY_Items As Field
        Dim Returns As Recordset
        Dim Db As Database = Me.Db
        Dim FieldSEll_Array As Field
        Dim NewFlagSMA As Boolean
        Dim nCount As Integer = Db.GetRecordCount
        Dim Rs As Recordset = Me.Rs
        Dim SMABuy, SMASell As Technical
        Dim FieldSMABuy, FieldSMASell As Field
        Dim ssize As Integer
        Dim FieldClose As Field

        Dim ReDoAlert As Boolean

        Dim BUYname As String = BUY_STRING
        Dim SELLName As String = SELL_STRING

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", BUY_STRING, getOptionalString)
        Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", SELL_STRING, getOptionalString)

        FieldClose = Me.FieldSource

        SMABuy = Nothing

        ' The cached average is reused only in partial mode; in any other case a new one replaces
        ' the cached entry. Either way Db, source and period are reapplied before each
        ' calculation.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMABuy") Then
            SMABuy = Me.CalculateTechnicals("SMABuy")
            SMABuy.CalculateMode = Technical.CalculationModes.PartialRecords
        Else
            SMABuy = New TechnicalSMAV()
        End If

        With SMABuy
            .Db = Db
            .CustomFieldSource = FieldClose
            .Parameters.Item(0).Value = Me.Parameters.Item(0).Value
            .Calculate()
        End With

        If Me.CalculateTechnicals.ContainsKey("SMABuy") Then
            Me.CalculateTechnicals("SMABuy") = SMABuy
        Else
            Me.CalculateTechnicals.Add("SMABuy", SMABuy)
        End If

        SMASell = Nothing
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMASell") Then
            SMASell = Me.CalculateTechnicals("SMASell")
            SMASell.CalculateMode = Technical.CalculationModes.PartialRecords
        Else
            SMASell = New TechnicalSMAV()
        End If

        With SMASell
            .Db = Db
            .CustomFieldSource = FieldClose
            .Parameters.Item(0).Value = Me.Parameters.Item(1).Value
            .Calculate()
        End With
        If Me.CalculateTechnicals.ContainsKey("SMASell") Then
            Me.CalculateTechnicals("SMASell") = SMASell
        Else
            Me.CalculateTechnicals.Add("SMASell", SMASell)
        End If

        ' A full run starts where the longer average first exists: periods 5 and 10 give index 9,
        ' and equal periods 7 and 7 give 6.
        ssize = 0
        If Me.Parameters.Item(0).Value > Me.Parameters.Item(1).Value Then
            ssize = Me.Parameters.Item(0).Value - 1
        ElseIf Me.Parameters.Item(0).Value < Me.Parameters.Item(1).Value Then
            ssize = Me.Parameters.Item(1).Value - 1
        Else
            ssize = Me.Parameters.Item(0).Value - 1
        End If
        
        FieldSMABuy = SMABuy.Result.GetField("SMA")
        FieldSMASell = SMASell.Result.GetField("SMA")
        NewFlagSMA = False

        ' When a new bar has arrived, a NULL_VALUE slot is appended and the state resumes from
        ' LastBuyFlag, which is copied into PrevBuyFlag. When the last bar is only being revised,
        ' its cell is reset and the state resumes from PrevBuyFlag. Either flag is read only if
        ' the key already exists, so a missing key leaves the state as not holding.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(BUYname) Then
            FieldBUY_Items = Me.CalculateFields.Item(BUYname)
            If nCount <> FieldBUY_Items.Items.Count Then
                FieldBUY_Items.Items.Add(Technical.NULL_VALUE)
                If CalculateBoolean.ContainsKey("LastBuyFlag") Then
                    NewFlagSMA = CalculateBoolean("LastBuyFlag")
                    CalculateBoolean("PrevBuyFlag") = CalculateBoolean("LastBuyFlag")
                End If

            Else
                If CalculateBoolean.ContainsKey("PrevBuyFlag") Then NewFlagSMA = CalculateBoolean("PrevBuyFlag")
                FieldBUY_Items.Items(nCount - 1) = Technical.NULL_VALUE
            End If
            ' In partial mode the start moves to the last bar, so the walk covers just that bar.
            ssize = nCount - 1
        Else
            FieldBUY_Items = New Field(BUYname, nCount)
        End If

        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(SELLName) Then
            FieldSEll_Array = Me.CalculateFields.Item(SELLName)
            If nCount <> FieldSEll_Array.Items.Count Then
                FieldSEll_Array.Items.Add(Technical.NULL_VALUE)
            Else
                FieldSEll_Array.Items(nCount - 1) = Technical.NULL_VALUE
            End If

            ssize = nCount - 1
        Else
            FieldSEll_Array = New Field(SELLName, nCount)
        End If

        Dim sma2Value, sma1Value As Double
        Dim NewStart As Boolean = True
        'calculate every record for get first buy.
        If nCount >= Me.Parameters.Item(0).Value AndAlso nCount >= Me.Parameters.Item(1).Value Then
            For i As Integer = ssize To nCount - 1
                sma1Value = FieldSMABuy.GetValue(i)
                sma2Value = FieldSMASell.GetValue(i)
                If Not sma1Value = Technical.NULL_VALUE AndAlso _
                Not sma2Value = Technical.NULL_VALUE Then
                    ' Example: a buy average of 10.4 over a sell average of 10.1 with no position
                    ' gives a buy at that bar's close; a later bar at 9.9 under 10.0 gives a sell.
                    ' Equal averages change nothing.
                    If sma1Value > sma2Value AndAlso NewFlagSMA = False Then
                        FieldBUY_Items.SetValue(i, Rs.GetValue("Close", i)) 'signal buy 
                        NewFlagSMA = True
                        If EnabledSignalPrice Then
                            LastSignalKey = "#" & LineSeries(0).Name
                            LastSignalColor = LineSeries(1).LineColor
                        End If

                    ElseIf sma1Value < sma2Value Then
                        If NewFlagSMA = True Then
                            FieldSEll_Array.SetValue(i, Rs.GetValue("Close", i)) 'signal sell
                            NewFlagSMA = False
                            If EnabledSignalPrice Then
                                LastSignalKey = "#" & LineSeries(0).Name
                                LastSignalColor = LineSeries(0).LineColor
                            End If
                        End If
                    End If
                End If

                ' PrevBuyFlag ends as the state after the next-to-last bar and LastBuyFlag as the
                ' state after the last bar, the two states the partial branches above resume from.
                If Not i = nCount - 1 Then
                    If CalculateBoolean.ContainsKey("PrevBuyFlag") Then
                        CalculateBoolean("PrevBuyFlag") = NewFlagSMA
                    Else
                        CalculateBoolean.Add("PrevBuyFlag", NewFlagSMA)
                    End If

                Else
                    If CalculateBoolean.ContainsKey("LastBuyFlag") Then

                        ' A difference here means a signal has just appeared on, or vanished from,
                        ' the last bar since the previous call. That raises ReDoAlert so the
                        ' signal price is searched again.
                        If NewFlagSMA <> CalculateBoolean("LastBuyFlag") Then
                            ReDoAlert = True
                        End If

                        CalculateBoolean("LastBuyFlag") = NewFlagSMA
                    Else
                        CalculateBoolean.Add("LastBuyFlag", NewFlagSMA)
                    End If

                End If

            Next
        Else
            NewStart = False
        End If

        If Me.SignalPriceMode = Technical.SignalPriceModes.PresentMode AndAlso SignalPriceBuyPeriod = Me.Parameters.Item(0).Value AndAlso _
        SignalPriceSellPeriod = Me.Parameters.Item(1).Value AndAlso _
        Me.HasChanged = False Then
            NewStart = False
        End If

        Me.IsNotNullResult = True

        ' A search runs when signal prices are enabled and displayed and NewStart holds, or when
        ' they are displayed and the last bar's signal changed. Otherwise control jumps straight
        ' to building the result.
        If Me.EnabledSignalPrice AndAlso Me.DisplaySignalPrice AndAlso NewStart Then
        ElseIf ReDoAlert AndAlso Me.DisplaySignalPrice Then
        Else
            GoTo nxtClean
        End If

        ' Holding a position means the next signal to look for is a sell; otherwise it is a buy.
        If NewFlagSMA Then
            Me.NextBuySellFlag = "S"
        Else
            Me.NextBuySellFlag = "B"
        End If

        ' The search starts one cent beyond the last close, in the direction that would trigger
        ' the next signal. LastSignalPrice and FindPriceCount are cleared first so an earlier
        ' search neither counts as a result nor uses up attempts.
        Dim CurrentPriceAtNext As Decimal = Rs.GetValue("Close", nCount - 1)
        Me.LastSignalPrice = 0
        Me.FindPriceCount = 0

        If Me.NextBuySellFlag = "B" Then
            Me.FindSignalPrice(CurrentPriceAtNext + 0.01, Me.NextBuySellFlag)
        Else
            Me.FindSignalPrice(CurrentPriceAtNext - 0.01, Me.NextBuySellFlag)

        End If

        ' These periods are remembered for the PresentMode skip test above.
        Me.SignalPriceBuyPeriod = Me.Parameters.Item(0).Value
        Me.SignalPriceSellPeriod = Me.Parameters.Item(1).Value

nxtClean:
        ' The previous Result is disposed before the new recordset replaces it.
        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        '-----------------------------
        ' Build Recordset of result
        '-----------------------------
        Returns = New Recordset
        Returns.AddField(FieldBUY_Items)
        Returns.AddField(FieldSEll_Array)

        'Add buy array
        If Me.CalculateFields.ContainsKey(BUYname) Then
            Me.CalculateFields(BUYname) = FieldBUY_Items
        Else
            Me.CalculateFields.Add(BUYname, FieldBUY_Items)
        End If

        'Add sell array
        If Me.CalculateFields.ContainsKey(SELLName) Then
            Me.CalculateFields(SELLName) = FieldSEll_Array
        Else
            Me.CalculateFields.Add(SELLName, FieldSEll_Array)
        End If

        Me.Result = Returns

    End Sub

    ''' <summary>
    ''' Tests one candidate price. Both averages are rebuilt as new TechnicalSMAV objects that
    ''' receive Price through LastSignalPrice along with the current SignalPriceMode, and only the
    ''' last bar is compared. If that comparison gives the wanted signal ("B" needs the buy average
    ''' above the sell average, "S" needs it below), Price becomes LastSignalPrice. Otherwise the
    ''' method calls itself with the price moved by PriceStep plus 0.01, in the direction set by
    ''' NextBuySellFlag.
    ''' </summary>
    Public Overrides Sub FindSignalPrice(ByVal Price As Decimal, ByVal FindBuySell As String)
        Dim bFlag As Boolean
        Dim Db As Database = Me.Db
        Dim FieldBUY_Array, FieldSEll_Array As Field
        Dim NewFlagSMA As Boolean
        Dim nCount As Integer = Db.GetRecordCount
        Dim Rs As Recordset = Me.Rs
        Dim SMABuy, SMASell As New TechnicalSMAV
        Dim FieldSMABuy, FieldSMASell As Field
        Dim FieldClose As Field

        Dim BUYname As String = BUY_STRING
        Dim SELLName As String = SELL_STRING

        FieldBUY_Array = New Field(BUYname, nCount)
        FieldSEll_Array = New Field(SELLName, nCount)
        bFlag = False
        NewFlagSMA = True

        FindPriceCount += 1
        'limit find
        If FindPriceCount > 200 Then
            Exit Sub
        End If

        FieldClose = Me.FieldSource

        With SMABuy
            .Db = Db
            .CustomFieldSource = FieldClose
            .LastSignalPrice = Price
            .Parameters.Item(0).Value = Me.Parameters.Item(0).Value
            .SignalPriceMode = Me.SignalPriceMode
            .Calculate()
        End With

        With SMASell
            .Db = Db
            .CustomFieldSource = FieldClose
            .LastSignalPrice = Price
            .Parameters.Item(0).Value = Me.Parameters.Item(1).Value
            .SignalPriceMode = Me.SignalPriceMode
            .Calculate()
        End With

        FieldSMABuy = SMABuy.Result.GetField("SMA")
        FieldSMASell = SMASell.Result.GetField("SMA")


        Dim sma1Value As Double
        Dim sma2Value As Double
        nCount = FieldSMABuy.GetRecordCount
        ' Runs once, on the last record of the buy average.
        For X As Integer = nCount - 1 To (nCount - 1)
            sma1Value = FieldSMABuy.GetValue(X)
            sma2Value = FieldSMASell.GetValue(X)

            If Not sma1Value = Technical.NULL_VALUE AndAlso _
            Not sma2Value = Technical.NULL_VALUE Then
                ' The step widens with the gap between the averages. A gap of 12 gives 10, a gap
                ' of 7 gives 5, a gap of 3 gives 1, and a gap of 0.8 gives 0.5. At 0.5 or less
                ' PriceStep keeps its current value.
                If (Math.Abs(sma1Value - sma2Value)) > 100 Then
                    Me.PriceStep = 100
                ElseIf (Math.Abs(sma1Value - sma2Value)) > 50 Then
                    Me.PriceStep = 50
                ElseIf (Math.Abs(sma1Value - sma2Value)) > 10 Then
                    Me.PriceStep = 10
                ElseIf (Math.Abs(sma1Value - sma2Value)) > 5 Then
                    Me.PriceStep = 5
                ElseIf (Math.Abs(sma1Value - sma2Value)) > 1 Then
                    Me.PriceStep = 1
                ElseIf (Math.Abs(sma1Value - sma2Value)) > 0.5 Then
                    Me.PriceStep = 0.5
                End If

                ' A match stores Price as the signal price. A mismatch leaves LastSignalPrice at
                ' 0, which triggers the next attempt below.
                If sma1Value > sma2Value AndAlso FindBuySell = "B" Then

                    NewFlagSMA = False
                    bFlag = True
                    Me.LastSignalPrice = Price
                ElseIf sma1Value < sma2Value AndAlso FindBuySell = "S" Then
                    NewFlagSMA = True
                    bFlag = False

                    Me.LastSignalPrice = Price
                End If
            End If
        Next

        ' Example for a buy from a close of 20.00: the first try is 20.01. If the averages are
        ' then 3 apart, PriceStep becomes 1 and the next try is 20.01 + 1 + 0.01 = 21.02.
        If LastSignalPrice = 0 Then
            If Me.NextBuySellFlag = "B" Then
                Me.FindSignalPrice(Price + Me.PriceStep + 0.01, Me.NextBuySellFlag)
            Else
                Me.FindSignalPrice(Price - Me.PriceStep - 0.01, Me.NextBuySellFlag)
            End If
            ' The reset runs only after the deeper attempts have returned, so it does not change
            ' the steps used during the search.
            Me.PriceStep = 0
        End If


        ' Each attempt disposes its two averages only after any deeper attempts return, so a long
        ' search holds up to 200 pairs at once.
        SMABuy.Dispose()
        SMASell.Dispose()

    End Sub

End Class
