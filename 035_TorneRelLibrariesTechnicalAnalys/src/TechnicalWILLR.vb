' Computes Williams' %R over a configurable look-back window and, when simulation is on, derives
' buy and sell signal series from it. The constructor registers three parameters and three line
' series whose positions Calculate relies on: parameter 0 is the window, parameters 1 and 2 are
' the buy and sell thresholds, and series 0, 1 and 2 receive the %R, buy and sell names. Calculate
' writes the %R field and caches it in CalculateFields, then builds the signal fields and returns
' all three in one Recordset in that order, matching BuyFieldIndex 1 and SellFieldIndex 2. In
' partial mode, cached fields and flags in CalculateValues let the %R pass recompute only the last
' record.
Imports System.Drawing

Public Class TechnicalWILLR
    Inherits Technical

    Public Const WILLR_STRING As String = "WILLR"
    Public Const WILLR_BUY_STRING As String = WILLR_STRING & ".Buy"
    Public Const WILLR_SELL_STRING As String = WILLR_STRING & ".Sell"


    Sub New()
        Name = "Williams' %R"
        Symbol = WILLR_STRING
        Group = GroupTypes.Oscillator
        Dim p As Parameter
        ' Parameter arguments run name, value, max, min, step, so the window defaults to 14 within
        ' the range 1 to 65500.
        p = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(p)
        ' Thresholds default to -80 and -20 within -100 to 100. A %R at or below %Buy opens a
        ' position, and one at or above %Sell closes it.
        p = New Parameter("%Buy", -80, 100, -100, 1)
        Me.Parameters.Add(p)
        p = New Parameter("%Sell", -20, 100, -100, 1)
        Me.Parameters.Add(p)

        Dim l As LineSerie
        l = New LineSerie(WILLR_STRING, Color.BurlyWood)
        Me.LineSeries.Add(l)

        l = New LineSerie(WILLR_BUY_STRING, ColorTranslator.FromHtml("#98C9FA"))
        l.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(l)

        l = New LineSerie(WILLR_SELL_STRING, ColorTranslator.FromHtml("#93FF96"))
        l.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(l)

        Me.LineSize = LineSizes.Thin
        Me.SupportSimulation = True
        Me.BuyFieldIndex = 1
        Me.SellFieldIndex = 2
        Me.CreateOnDefaultPanel = False

        Me.Description = "Williams’ %R measures overbought/oversold levels."

        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo errHandler
        Dim i, j As Integer
        Dim highValue, lowValue, currentHighValue, currentLowValue, diffMaxMin, fastKValue As Double
        Dim db As Database
        Dim rs As Recordset
        Dim periods As Single
        Dim outputField As Field
        Dim recordCount, startIndex As Integer
        Dim outputRs As Recordset
        Dim resultFieldname As String

        ' The field name is also the key into CalculateFields, so a partial run finds its cached
        ' field only under the same name.
        If FieldResult Is Nothing Then
            resultFieldname = WILLR_STRING
        Else
            resultFieldname = FieldResult.Fieldname
        End If
        db = Me.Db
        rs = Me.Rs
        periods = Parameters(0).Value
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", WILLR_STRING, getOptionalString)

        recordCount = db.GetRecordCount
        ' The first output index is the first one with a full window: with 14 periods it is index
        ' 13, because the inner loop reads back to i - 13.
        startIndex = periods - 1
        outputField = Nothing
        ' Partial mode reuses the cached field. When a record has been added since the last run, a
        ' NULL_VALUE slot is appended so the last index exists, and only that index is recomputed.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(resultFieldname) AndAlso CalculateFields.Item(resultFieldname) IsNot Nothing Then 'partial calculation
            outputField = CalculateFields.Item(resultFieldname)
            If recordCount <> outputField.Items.Count Then 'add 1 record
                outputField.Items.Add(Technical.NULL_VALUE)
            End If
            startIndex = recordCount - 1
        Else
            outputField = New Field(resultFieldname, recordCount)
        End If
        For i = startIndex To recordCount - 1
            ' High starts at 0 and Low at the current bar's Low. The window then finds the highest
            ' High and lowest Low over bars i - periods + 1 through i, read by index rather than
            ' through the db cursor.
            highValue = 0
            lowValue = rs.GetField("Low").GetValue(i)
            For j = 0 To periods - 1
                currentHighValue = rs.GetField("High").GetValue(i - j)
                currentLowValue = rs.GetField("Low").GetValue(i - j)
                If currentHighValue > highValue Then highValue = currentHighValue
                If currentLowValue < lowValue Then lowValue = currentLowValue
                db.MoveNext()
            Next j
            diffMaxMin = highValue - lowValue
            If diffMaxMin <> 0 Then
                ' %R = (highest High - Close) / (highest High - lowest Low) * -100. Example: High
                ' 50, Low 40 and Close 45 give (5 / 10) * -100 = -50; a close at the high gives 0,
                ' and a close at the low gives -100.
                fastKValue = ((highValue - rs.GetField("Close").GetValue(i)) / diffMaxMin) * -100
                outputField.SetValue(i, fastKValue)
            Else
                ' A flat window would divide by zero, so it is stored as 0.
                outputField.SetValue(i, 0)
            End If
            db.MoveNext()
        Next i
        Me.IsNotNullResult = True

        ' The prior result is disposed before being replaced. The output field is stored in
        ' CalculateFields under its name so the next partial run can extend it.
        If Result IsNot Nothing Then Result.Dispose()
        outputRs = New Recordset
        outputRs.AddField(outputField)
        If CalculateFields.ContainsKey(outputField.Fieldname) Then
            CalculateFields.Item(outputField.Fieldname) = outputField
        Else
            CalculateFields.Add(outputField.Fieldname, outputField)
        End If

        Dim buyFieldname = WILLR_BUY_STRING
        Dim sellFieldname = WILLR_SELL_STRING
        Dim bvBuyFlag As Boolean = False
        Dim buyField, sellField As Field
        Dim buyValue, sellValue As Single
        Dim value As Double
        LineSeries(1).DisplayName = String.Format(".{0} {1}", WILLR_BUY_STRING, getOptionalString)
        LineSeries(2).DisplayName = String.Format(".{0} {1}", WILLR_SELL_STRING, getOptionalString)
        ' Restores the position flag in partial mode. When a new record arrived, LastBuyFlag (the
        ' state after the former last bar) becomes the starting state and is copied to
        ' PrevBuyFlag. When the same last record is recalculated, PrevBuyFlag (the state before
        ' it) is used, and that bar's old buy mark is cleared.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(buyFieldname) Then 'partial calculation
            buyField = CalculateFields.Item(buyFieldname)
            If recordCount <> buyField.Items.Count Then 'add 1 record
                buyField.Items.Add(Technical.NULL_VALUE)
                bvBuyFlag = CalculateValues("LastBuyFlag") <> 0
                CalculateValues.Item("PrevBuyFlag") = CalculateValues.Item("LastBuyFlag")
            Else
                bvBuyFlag = CalculateValues("PrevBuyFlag") <> 0
                buyField.Items(recordCount - 1) = Technical.NULL_VALUE
            End If
            startIndex = recordCount - 1
        Else
            buyField = New Field(buyFieldname, recordCount)
        End If
        ' The sell field follows the same reuse rule, clearing or appending the last slot so a
        ' stale sell mark is not kept.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(sellFieldname) Then 'partial calculation
            sellField = CalculateFields.Item(sellFieldname)
            If recordCount <> sellField.Items.Count Then 'add 1 record
                sellField.Items.Add(Technical.NULL_VALUE)
            Else
                sellField.Items(recordCount - 1) = Technical.NULL_VALUE
            End If
            startIndex = recordCount - 1
        Else
            sellField = New Field(sellFieldname, recordCount)
        End If
        ' Without simulation, the buy and sell fields are still returned, just with no marks
        ' written here.
        If Me.Simulation = True Then
            buyValue = Parameters(1).Value
            sellValue = Parameters(2).Value
            ' Bars whose output holds NULL_VALUE are skipped, and only one position is open at a
            ' time. A buy is marked with Close when %R is at or below %Buy and no position is
            ' open; a sell is marked when %R is at or above %Sell while one is open. Example with
            ' -80 and -20: a value of -85 buys, -50 does nothing, and -15 sells.
            For i = 0 To recordCount - 1
                value = outputField.GetValue(i)
                If value <> Technical.NULL_VALUE Then
                    If value <= buyValue AndAlso Not bvBuyFlag Then 'buy
                        bvBuyFlag = True
                        buyField.SetValue(i, rs.GetField("Close").GetValue(i))
                    ElseIf value >= sellValue Then 'sell
                        If bvBuyFlag Then
                            bvBuyFlag = False
                            sellField.SetValue(i, rs.GetField("Close").GetValue(i))
                        End If
                    End If
                End If
                ' The flag is saved as PrevBuyFlag after every bar but the last, and as
                ' LastBuyFlag after the last one; the partial-mode restore above reads both.
                If i <> recordCount - 1 Then
                    If CalculateValues.ContainsKey("PrevBuyFlag") Then
                        CalculateValues.Item("PrevBuyFlag") = bvBuyFlag
                    Else
                        CalculateValues.Add("PrevBuyFlag", bvBuyFlag)
                    End If
                Else
                    If CalculateValues.ContainsKey("LastBuyFlag") Then
                        CalculateValues.Item("LastBuyFlag") = bvBuyFlag
                    Else
                        CalculateValues.Add("LastBuyFlag", bvBuyFlag)
                    End If
                End If
            Next i
        End If
        outputRs.AddField(buyField)
        outputRs.AddField(sellField)
        Me.Result = outputRs

        Exit Sub
errHandler:
        ' Any runtime error in the method lands here and is replaced by error 1105 with a generic
        ' message.
        Err.Raise(1105, "Oscillator.WilliamsPctR.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)
    End Sub
End Class
