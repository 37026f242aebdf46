' Computes a parabolic stop-and-reverse series from the high and low fields and, when simulating,
' marks buy and sell points at the close price. The constructor registers the Min AF and Max AF
' parameters and three line series, and Calculate reads the parameters by index and emits fields
' in series order. Calculate first finds a starting trend from the opening bars, then walks
' forward, moving the stop toward the trend's extreme price and flipping direction when price
' reaches it. Stop state and the buy flag are saved after the next-to-last and the last bar, so a
' partial-records call can redo only the newest bar.
Imports System.Drawing
Imports TorneRel.Libraries.Recordsets


''' <summary>
''' The Parabolic SAR was  developed by Welles Wilder. This indicator is always in the market (whenever a position is closed, an opposing position is taken).  The Parabolic SAR indicator is most often used to set trailing price stops. A stop and reversal (SAR) occurs when the price penetrates a  Parabolic SAR level.
''' </summary>
Public Class TechnicalPRAB
    Inherits Technical
    ''' <summary>
    ''' These are the series and field names; the Buy and Sell names are also CalculateFields keys
    ''' reused across calls.
    ''' </summary>
    Public Const PRAB_STRING = "PRAB"
    Public Const PRAB_BUY_STRING = "PRAB.Buy"
    Public Const PRAB_SELL_STRING = "PRAB.Sell"
    Public Sub New()
        Me.Name = "Parabolic"
        Me.Symbol = PRAB_STRING
        Me.Group = GroupTypes.Oscillator

        'Add parameters
        Dim lcParam As New Parameter("Min AF", 0.02, 100, 0.0001, 0.0001)
        ' Index 0, Min AF, is both the starting acceleration factor and the step added on each new
        ' extreme; index 1, Max AF, is the cap that the factor cannot step past.
        Me.Parameters.Add(lcParam)
        lcParam = New Parameter("Max AF", 0.2, 100, 0.01, 0.01)
        Me.Parameters.Add(lcParam)

        Dim lcList As LineSerie
        ' Result fields are added as PRAB, Buy, Sell, matching these series and BuyFieldIndex 1
        ' and SellFieldIndex 2.
        lcList = New LineSerie(PRAB_STRING, Color.BurlyWood)
        lcList.DisplayType = LineSerie.LineSerieTypes.Point
        Me.LineSeries.Add(lcList)
        lcList = New LineSerie(PRAB_BUY_STRING, System.Drawing.ColorTranslator.FromHtml("#80FF80"))
        lcList.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(lcList)
        lcList = New LineSerie(PRAB_SELL_STRING, System.Drawing.ColorTranslator.FromHtml("#B38E22"))
        lcList.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(lcList)

        Me.LineSize = LineSizes.Thin
        Me.SupportSimulation = True
        Me.BuyFieldIndex = 1
        Me.SellFieldIndex = 2
        Me.CreateOnDefaultPanel = True
        Me.Description = "The Parabolic SAR was  developed by Welles Wilder. This indicator is always in the market (whenever a position is closed, an opposing position is taken).  The Parabolic SAR indicator is most often used to set trailing price stops. A stop AndAlso reversal (SAR) occurs when the price penetrates a  Parabolic SAR level."
        Me.UsingPRSTFEX = True
    End Sub


    ''' <summary>
    ''' In PartialRecords mode with a cached PRAB field, only the last bar is recomputed from saved
    ''' state; otherwise the whole series is rebuilt from bar 0.
    ''' </summary>
    Public Overrides Sub Calculate()

        Dim symbolName As String
        If Me.FieldResult Is Nothing Then
            symbolName = PRAB_STRING
        Else
            symbolName = Me.FieldResult.Fieldname
        End If

        Dim db As Database = MyBase.Db
        Dim fldHigh As Field = Me.GetFieldSource(SourceTypes.High)
        Dim fldLow As Field = Me.GetFieldSource(SourceTypes.Low)
        Dim dblMinAF As Single = Me.Parameters(0).Value
        Dim dblMaxAF As Single = Me.Parameters(1).Value

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", PRAB_STRING, getOptionalString)

        Dim lngTotal As Int32
        Dim i, j As Int32
        Dim firstRec As Boolean
        Dim secondRec As Boolean
        Dim fld As Field
        Dim fldBuy, fldSell As Field
        Dim buyFlag As Boolean
        Dim doneTake As Boolean
        Dim max, min, XF, ACC As Single
        Dim ep, prLow, prHigh, preValue, pructValue As Single
        Dim status As Byte
        Dim startIndex As Int32
        Dim buyName, sellName As String

        'Init value of all field
        lngTotal = db.GetRecordCount

        ' With fewer than two records no trend can be seeded, so the result is cleared and nothing
        ' is cached.
        If lngTotal = 0 OrElse lngTotal = 1 Then
            Me.Result = Nothing
            Return

        End If

        db.SetPosition(0)

        ' Check remaining bars up trend or down trend

        i = 0
        doneTake = False
        prHigh = fldHigh.GetValue(i)
        prLow = fldLow.GetValue(i)
        ' max starts at 0 and min at 9999, so for prices in that range the first bar with values
        ' counts as both a new high and a new low. ACC is the fixed step and XF the current
        ' factor, both starting at Min AF.
        max = 0
        min = 9999
        ACC = dblMinAF
        XF = dblMinAF
        firstRec = True
        secondRec = True
        j = 0
        fld = Nothing

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(symbolName) AndAlso Me.CalculateFields(symbolName) IsNot Nothing Then
            fld = Me.CalculateFields(symbolName)
            ' A new bar arrived: the old last bar is now final, so its saved Last state is the
            ' starting point and is copied into the Prev slots. Otherwise the same last bar is
            ' being redone from the state saved after the bar before it. Either way only row
            ' lngTotal - 1 is computed.
            If lngTotal <> fld.Items.Count Then
                fld.Items.Add(Technical.NULL_VALUE)
                preValue = CSng(Me.CalculateValues("LastValue"))
                ep = CSng(Me.CalculateValues("LastExtreme"))
                status = CByte(Me.CalculateValues("LastStatus"))
                XF = CSng(Me.CalculateValues("LastXF"))
                pructValue = CSng(Me.CalculateValues("LastParaT"))
                Me.CalculateValues("PrevValue") = Me.CalculateValues("LastValue")
                Me.CalculateValues("PrevExtreme") = Me.CalculateValues("LastExtreme")
                Me.CalculateValues("PrevStatus") = Me.CalculateValues("LastStatus")
                Me.CalculateValues("PrevXF") = Me.CalculateValues("LastXF")
                Me.CalculateValues("PrevParaT") = Me.CalculateValues("LastParaT")
            Else
                preValue = CSng(Me.CalculateValues("PrevValue"))
                ep = CSng(Me.CalculateValues("PrevExtreme"))
                status = CByte(Me.CalculateValues("PrevStatus"))
                XF = CSng(Me.CalculateValues("PrevXF"))
                pructValue = CSng(Me.CalculateValues("PrevParaT"))
            End If
            i = lngTotal - 1
        Else
            fld = New Field(symbolName, lngTotal)
            ' Walks forward while bars keep making a new high or a new low. firstRec stops new
            ' highs from counting once a low drops under the previous high, and secondRec does
            ' the same for lows above the previous low. The loop ends at the first bar that
            ' extends neither, or when no bars remain.
            Do
                If fldHigh.GetValue(i) <> NULL_VALUE AndAlso fldLow.GetValue(i) <> NULL_VALUE Then
                    If (fldHigh.GetValue(i) > max AndAlso firstRec = True) OrElse (fldLow.GetValue(i) < min AndAlso secondRec = True) Then

                        If fldLow.GetValue(i) < max Then
                            firstRec = False
                        End If

                        If fldLow.GetValue(i) > min Then
                            secondRec = False
                        End If

                        prHigh = fldHigh.GetValue(i)
                        prLow = fldLow.GetValue(i)
                        max = fldHigh.GetValue(i)
                        min = fldLow.GetValue(i)

                        i = i + 1
                    Else
                        doneTake = True
                    End If
                Else
                    i = i + 1
                End If
                j = j + 1
            Loop While j <= lngTotal AndAlso i < lngTotal AndAlso Not doneTake

            ' Clamps i to the last bar when the scan ran off the end.
            If i > lngTotal - 1 Then i = lngTotal - 1
            ' Status 1 is a falling trend, with the stop above price starting at the highest high
            ' seen and the extreme tracking lows. Status 2 is rising, with the stop starting at
            ' the last scanned low and the extreme tracking highs. Example: a high of 20 at the
            ' stopping bar after a high of 22 gives status 1.
            If prHigh > fldHigh.GetValue(i) Then
                status = 1
                preValue = max
                pructValue = max
                ep = fldLow.GetValue(i)
            Else
                status = 2
                preValue = prLow
                pructValue = prLow
                ep = fldHigh.GetValue(i)
            End If

            ' The main loop begins at the bar after the one that decided the trend.
            i = i + 1
        End If

        ' preValue is the stop written for the current bar and pructValue the base the next stop
        ' is projected from; they are set equal after every step.
        While i <= lngTotal - 1
            If fldHigh.GetValue(i) <> NULL_VALUE AndAlso fldLow.GetValue(i) <> NULL_VALUE Then
                If Not IsNotNullResult AndAlso preValue <> NULL_VALUE Then
                    IsNotNullResult = True
                End If
                If status = 1 Then
                    ' In a falling trend, a bar that contains the stop or lies wholly above it
                    ' reverses the trend. The bar still gets the old stop, the new stop becomes
                    ' the lowest low, XF restarts at 0, and ep is set to 0 so the next high
                    ' replaces it. ep = 99999 is the marker left by a flip into status 1, replaced
                    ' here by this bar's low.
                    If (preValue <= fldHigh.GetValue(i) AndAlso preValue >= fldLow.GetValue(i)) OrElse preValue < fldLow.GetValue(i) Then
                        fld.SetValue(i, preValue)
                        status = 2
                        XF = 0
                        If ep = 99999 Then ep = fldLow.GetValue(i)
                        preValue = ep
                        pructValue = ep
                        ep = 0
                    Else
                        ' A new lower low moves the extreme and raises XF by one step unless that
                        ' would pass Max AF. The next stop moves XF of the way toward ep. Example:
                        ' stop 50, ep 45, XF 0.04 gives 50 + 0.04 * (45 - 50) = 49.8.
                        If ep > fldLow.GetValue(i) Then
                            ep = fldLow.GetValue(i)
                            If XF + Val(ACC) <= dblMaxAF Then
                                XF = XF + Val(ACC)
                            End If
                        End If
                        fld.SetValue(i, preValue)
                        preValue = pructValue + XF * (ep - pructValue)
                        pructValue = preValue
                    End If
                Else
                    ' This mirrors the falling case: a bar reaching down to or below the stop
                    ' flips to status 1, the new stop is the highest high, and ep becomes 99999 so
                    ' the next low replaces it.
                    If (preValue >= fldLow.GetValue(i) AndAlso preValue <= fldHigh.GetValue(i)) OrElse preValue > fldHigh.GetValue(i) Then
                        fld.SetValue(i, preValue)
                        status = 1
                        XF = 0
                        If ep = 0 Then ep = fldHigh.GetValue(i)
                        preValue = ep
                        pructValue = ep
                        ep = 99999
                    Else
                        ' Because ep is 0 right after a flip, the first rising bar with a positive
                        ' high sets ep to that high and lifts XF from 0 to one step. With Min AF
                        ' 0.02 and Max AF 0.2, XF then grows by 0.02 per new high while the sum
                        ' stays within 0.2.
                        If ep < fldHigh.GetValue(i) Then
                            ep = fldHigh.GetValue(i)
                            If XF + Val(ACC) <= dblMaxAF Then
                                XF = XF + Val(ACC)
                            End If
                        End If
                        fld.SetValue(i, preValue)
                        preValue = pructValue + XF * (ep - pructValue)
                        pructValue = preValue
                    End If
                End If
                ' The database cursor advances with i but is never moved past the last record.
                If db.GetPosition < lngTotal - 1 Then
                    db.MoveNext()
                End If
            End If
            ' The state after each bar except the last is kept in the Prev slots and the last
            ' bar's state in the Last slots; a partial-records call reads these back. This also
            ' runs for bars with a null high or low, carrying the unchanged state forward.
            If i <> lngTotal - 1 Then
                If Me.CalculateValues.ContainsKey("PrevValue") Then
                    Me.CalculateValues.Item("PrevValue") = preValue
                Else
                    Me.CalculateValues.Add("PrevValue", preValue)
                End If

                If Me.CalculateValues.ContainsKey("PrevExtreme") Then
                    Me.CalculateValues.Item("PrevExtreme") = ep
                Else
                    Me.CalculateValues.Add("PrevExtreme", ep)
                End If

                If Me.CalculateValues.ContainsKey("PrevStatus") Then
                    Me.CalculateValues.Item("PrevStatus") = status
                Else
                    Me.CalculateValues.Add("PrevStatus", status)
                End If

                If Me.CalculateValues.ContainsKey("PrevXF") Then
                    Me.CalculateValues.Item("PrevXF") = XF
                Else
                    Me.CalculateValues.Add("PrevXF", XF)
                End If

                If Me.CalculateValues.ContainsKey("PrevParaT") Then
                    Me.CalculateValues.Item("PrevParaT") = pructValue
                Else
                    Me.CalculateValues.Add("PrevParaT", pructValue)
                End If

            Else
                If Me.CalculateValues.ContainsKey("LastValue") Then
                    Me.CalculateValues.Item("LastValue") = preValue
                Else
                    Me.CalculateValues.Add("LastValue", preValue)
                End If
                If Me.CalculateValues.ContainsKey("LastExtreme") Then
                    Me.CalculateValues.Item("LastExtreme") = ep
                Else
                    Me.CalculateValues.Add("LastExtreme", ep)
                End If
                If Me.CalculateValues.ContainsKey("LastStatus") Then
                    Me.CalculateValues.Item("LastStatus") = status
                Else
                    Me.CalculateValues.Add("LastStatus", status)
                End If

                If Me.CalculateValues.ContainsKey("LastXF") Then
                    Me.CalculateValues.Item("LastXF") = XF
                Else
                    Me.CalculateValues.Add("LastXF", XF)
                End If

                If Me.CalculateValues.ContainsKey("LastParaT") Then
                    Me.CalculateValues.Item("LastParaT") = pructValue
                Else
                    Me.CalculateValues.Add("LastParaT", pructValue)
                End If

            End If


            i = i + 1
        End While

        'Create collection of technical result by recordset type class
        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If
        ' The result holds the PRAB field first, followed by Buy and Sell below, and the field is
        ' cached under its own name for the next partial call.
        Dim recResult As New Recordset

        recResult = New Recordset
        recResult.AddField(fld)
        If Me.CalculateFields.ContainsKey(fld.Fieldname) Then
            Me.CalculateFields.Item(fld.Fieldname) = fld
        Else
            Me.CalculateFields.Add(fld.Fieldname, fld)
        End If

        'set amibroker trade variable
        buyName = PRAB_BUY_STRING
        sellName = PRAB_SELL_STRING

        ' buyFlag records whether a buy is open and is saved in PrevBuyFlag and LastBuyFlag the
        ' same way as the stop state. Full runs start at bar 1 because each bar is compared with
        ' the one before it.
        buyFlag = False

        startIndex = 1

        If Not Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
            Me.CalculateValues.Add("PrevBuyFlag", CDbl(buyFlag))
        End If
        If Not Me.CalculateValues.ContainsKey("LastBuyFlag") Then
            Me.CalculateValues.Add("LastBuyFlag", CDbl(buyFlag))
        End If


        'Check if buy field contains in CalculateFields variable (Use for realtime calculation or partial records calculation)
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(buyName) Then
            fldBuy = Me.CalculateFields.Item(buyName)
            'Check again to make sure buy field don't contains in CalculateFields variable
            If lngTotal <> fldBuy.Items.Count Then
                fldBuy.Items.Add(Technical.NULL_VALUE)
                buyFlag = Me.CalculateValues("LastBuyFlag")
                Me.CalculateValues("PrevBuyFlag") = Me.CalculateValues("LastBuyFlag")
            Else
                buyFlag = Me.CalculateValues("PrevBuyFlag")
                fldBuy.Items(lngTotal - 1) = Technical.NULL_VALUE
            End If
            startIndex = lngTotal - 1
        Else
            fldBuy = New Field(buyName, lngTotal)
        End If

        'Check if sell field contains in CalculateFields variable (Use for realtime calculation or partial records calculation)
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sellName) Then
            fldSell = Me.CalculateFields.Item(sellName)
            'Check again to make sure sell field don't contains in CalculateFields variable
            If lngTotal <> fldSell.Items.Count Then
                fldSell.Items.Add(Technical.NULL_VALUE)
            Else
                ' Clears the old sell mark on the last bar when that bar is being redone.
                fldSell.Items(lngTotal - 1) = Technical.NULL_VALUE
            End If
            startIndex = lngTotal - 1
        Else
            fldSell = New Field(sellName, lngTotal)
        End If

        Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", PRAB_BUY_STRING, getOptionalString)
        Me.LineSeries(2).DisplayName = String.Format(".{0} {1}", PRAB_SELL_STRING, getOptionalString)

        'Check buy signal            
        If Me.Simulation Then
            ' High, Low and Close are read by name from Me.Rs here, not from the source fields
            ' used to build the stop.
            Dim rs As Recordset = Me.Rs
            Dim Highprice, lowPrice As Double
            Dim htemp, ltemp As Double
            For ii = startIndex To lngTotal - 1 Step 1 ' From first fast period

                ' Highprice holds this bar's stop and lowPrice the previous bar's stop.
                Highprice = fld.GetValue(ii)
                lowPrice = fld.GetValue(ii - 1)

                If Highprice <> NULL_VALUE AndAlso lowPrice <> NULL_VALUE Then
                    htemp = rs.GetValue("High", ii) 'test Highprice
                    ltemp = rs.GetValue("Low", ii) 'test Lowprice
                    ' A buy is marked when none is open, the stop fell since the previous bar and
                    ' lies below this bar's low. A sell is marked when a buy is open, the stop
                    ' rose and lies above this bar's high. Example: a stop moving from 52 to 48
                    ' with a low of 49 marks a buy at the close.
                    If Not buyFlag AndAlso lowPrice > Highprice AndAlso Highprice < ltemp Then
                        fldBuy.SetValue(ii, rs.GetValue("Close", ii))
                        buyFlag = True
                    ElseIf buyFlag AndAlso lowPrice < Highprice AndAlso Highprice > htemp Then
                        fldSell.SetValue(ii, rs.GetValue("Close", ii))
                        buyFlag = False
                    End If
                End If
                ' As in the stop loop, the flag after the last bar goes to LastBuyFlag and each
                ' earlier one to PrevBuyFlag.
                If ii <> lngTotal - 1 Then
                    If Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
                        Me.CalculateValues.Item("PrevBuyFlag") = CDbl(buyFlag)
                    Else
                        Me.CalculateValues.Add("PrevBuyFlag", CDbl(buyFlag))
                    End If
                Else
                    If Me.CalculateValues.ContainsKey("LastBuyFlag") Then
                        Me.CalculateValues.Item("LastBuyFlag") = CDbl(buyFlag)
                    Else
                        Me.CalculateValues.Add("LastBuyFlag", CDbl(buyFlag))
                    End If
                End If

            Next
        End If

        'Create collection of technical result by recordset type class
        recResult.AddField(fldBuy)
        recResult.AddField(fldSell)


        ' Buy and Sell fields are cached so the next partial-records call can extend them instead
        ' of rebuilding them.
        If Me.CalculateFields.ContainsKey(buyName) Then
            Me.CalculateFields.Item(buyName) = fldBuy
        Else
            Me.CalculateFields.Add(buyName, fldBuy)
        End If
        If Me.CalculateFields.ContainsKey(sellName) Then
            Me.CalculateFields.Item(sellName) = fldSell
        Else
            Me.CalculateFields.Add(sellName, fldSell)
        End If

        Me.Result = recResult


    End Sub

End Class
