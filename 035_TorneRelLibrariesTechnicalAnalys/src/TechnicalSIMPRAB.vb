' Turns the parabolic indicator into buy and sell signals at closing prices. Calculate gets PRAB
' values from a TechnicalPRAB, which is cached in CalculateTechnicals under "TPRAB". It compares
' each bar's PRAB with the previous value and with that bar's high or low. A position flag ensures
' buys only follow a flat state and sells only follow a buy. The flag and the signal fields
' persist in CalculateValues and CalculateFields, so in PartialRecords mode only the newest bar is
' recomputed.
Imports System.Drawing

Public Class TechnicalSIMPRAB
    Inherits Technical

    Public Const PRAB_STRING As String = "PRAB"

    Public Const PRAB_BUY_STRING As String = "SIM_PRAB.Buy"
    Public Const PRAB_SELL_STRING As String = "SIM_PRAB.Sell"

    Public Sub New()
        Name = "Simulate Parabolic"
        Symbol = "SIM_PRAB"
        Group = GroupTypes.Simulate
        Dim p As Parameter

        ' Min AF and Max AF are copied by position into TechnicalPRAB as parameters 0 and 1. Min
        ' AF's step is 0.0001 and Max AF's step is 0.01.
        p = New Parameter("Min AF", 0.02, 100, 0.0001, 0.0001)
        Parameters.Add(p)
        p = New Parameter("Max AF", 0.2, 100, 0.01, 0.01)
        Parameters.Add(p)

        Dim l As LineSerie
        l = New LineSerie(PRAB_BUY_STRING, ColorTranslator.FromHtml("#80FF80"))
        l.DisplayType = LineSerie.LineSerieTypes.BuySignal
        LineSeries.Add(l)
        l = New LineSerie(PRAB_SELL_STRING, ColorTranslator.FromHtml("#B38E22"))
        l.DisplayType = LineSerie.LineSerieTypes.SellSignal
        LineSeries.Add(l)

        LineSize = LineSizes.Thin
        BuyFieldIndex = 0
        SellFieldIndex = 1
        Simulation = True
        SupportAlert = True
        CreateOnDefaultPanel = True
        Description = "Simulate with Parabolic indicator." & _
            "BUY when YesterdayPRAB > TodayPRAB AndAlso TodayPRAB < TodayLow AndAlso SELL" & _
            " when YesterdayPRAB < TodayPRAB AndAlso TodayPRAB > TodayHigh"
        SupportSimulation = True
        UsingPRSTFEX = True
    End Sub

    <System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)> _
    Public Overrides Sub Calculate()

        Dim PRICEFIELDNAME As String
        If Me.FieldResult Is Nothing Then
            PRICEFIELDNAME = PRAB_STRING
        Else
            PRICEFIELDNAME = Me.FieldResult.Fieldname
        End If

        Dim currentDb As Database = Me.Db
        Dim i As Integer
        Dim priceRs As Recordset = Me.Rs
        Dim fmin As Single = Me.Parameters(0).Value
        Dim fmax As Single = Me.Parameters(1).Value
        Dim declaredCount As Integer = currentDb.GetRecordCount
        Dim buyName As String = PRAB_BUY_STRING
        Dim sellName As String = PRAB_SELL_STRING


        LineSeries(0).DisplayName = String.Format(".{0} {1}", PRAB_BUY_STRING, getOptionalString)
        LineSeries(1).DisplayName = String.Format(".{0} {1}", PRAB_SELL_STRING, getOptionalString)

        Dim Parabolic As Technical = Nothing

        Dim ParabolicRs As Recordset
        ' In partial mode the cached parabolic is recalculated on the current database. Otherwise
        ' a new one is built with the AF limits and cached under TPRAB.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("TPRAB") Then
            Parabolic = Me.CalculateTechnicals("TPRAB")
            Parabolic.CalculateMode = CalculationModes.PartialRecords
            Parabolic.Db = Me.Db
            Parabolic.Calculate()
        Else
            Parabolic = New TechnicalPRAB
            With Parabolic
                .Db = Me.Db
                .Parameters(0).Value = fmin
                .Parameters(1).Value = fmax
                .Calculate()
            End With
            If Me.CalculateTechnicals.ContainsKey("TPRAB") Then
                Me.CalculateTechnicals("TPRAB") = Parabolic
            Else
                Me.CalculateTechnicals.Add("TPRAB", Parabolic)
            End If
        End If
        ParabolicRs = Parabolic.Result

        With Parabolic
            Dim buyQ As Boolean = False
            Dim hi, lo, PRAB, PRABLast As Double
            Dim hiLast, loLast As Double

            ' Flags are stored as Double (True becomes -1 and False becomes 0) and are read back
            ' by comparing with 0.
            If Not Me.CalculateValues.ContainsKey("PrevBuyFlag") Then Me.CalculateValues.Add("PrevBuyFlag", CDbl(buyQ))
            If Not Me.CalculateValues.ContainsKey("LastBuyFlag") Then Me.CalculateValues.Add("LastBuyFlag", CDbl(buyQ))

            Dim buyFields As Field
            Dim j As Integer = 1
            ' When the bar count has grown since the cached fields were built, a NULL slot is
            ' appended and the state after the old last bar is restored. When the count is
            ' unchanged, the last slot is cleared and the state before it is restored. j then
            ' points at the last bar only.
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(buyName) Then
                buyFields = Me.CalculateFields(buyName)
                If declaredCount <> buyFields.Items.Count Then
                    buyFields.Items.Add(NULL_VALUE)
                    buyQ = Not Me.CalculateValues("LastBuyFlag") = 0
                    Me.CalculateValues("PrevBuyFlag") = Me.CalculateValues("LastBuyFlag")
                Else
                    buyQ = Not Me.CalculateValues("PrevBuyFlag") = 0
                    buyFields.Items(declaredCount - 1) = NULL_VALUE
                End If
                j = declaredCount - 1
            Else
                buyFields = New Field(buyName, declaredCount)
            End If

            Dim sellFields As Field
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sellName) Then
                sellFields = Me.CalculateFields(sellName)
                If declaredCount <> sellFields.Items.Count Then
                    sellFields.Items.Add(NULL_VALUE)
                Else
                    sellFields.Items(declaredCount - 1) = NULL_VALUE
                End If
                j = declaredCount - 1
            Else
                sellFields = New Field(sellName, declaredCount)
            End If

            ' Full runs start at bar 1 because each bar reads the previous PRAB value.
            For i = j To declaredCount - 1
                PRAB = ParabolicRs.GetValue(PRAB_STRING, i)
                PRABLast = ParabolicRs.GetValue(PRAB_STRING, i - 1)
                If PRAB <> NULL_VALUE AndAlso PRABLast <> NULL_VALUE Then
                    hi = priceRs.GetValue("High", i)
                    lo = priceRs.GetValue("Low", i)
                    hiLast = priceRs.GetValue("High", i - 1)
                    loLast = priceRs.GetValue("Low", i - 1)
                    ' Example: while flat, with the previous PRAB at 10.2, this bar's PRAB at 9.8
                    ' and this bar's low at 10.0, PRAB has fallen and sits below the low, so a buy
                    ' is recorded at the close. A sell needs an open position with PRAB rising and
                    ' above the bar's high.
                    If buyQ = False AndAlso PRABLast > PRAB AndAlso PRAB < lo Then
                        buyFields.SetValue(i, CDbl(priceRs.GetValue("Close", i)))
                        buyQ = True
                    ElseIf buyQ AndAlso PRABLast < PRAB AndAlso PRAB > hi Then
                        sellFields.SetValue(i, CDbl(priceRs.GetValue("Close", i)))
                        buyQ = False
                    End If
                End If

                ' Flags are saved for every scanned bar, including bars skipped for NULL PRAB
                ' values. PrevBuyFlag ends up holding the state after the second-to-last bar and
                ' LastBuyFlag the state after the last bar.
                If i <> declaredCount - 1 Then
                    If Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
                        'BUY_PRE
                        Me.CalculateValues("PrevBuyFlag") = CDbl(buyQ)
                    Else
                        Me.CalculateValues.Add("PrevBuyFlag", CDbl(buyQ))
                    End If
                Else
                    'BUY_LAST
                    If Me.CalculateValues.ContainsKey("LastBuyFlag") Then
                        Me.CalculateValues("LastBuyFlag") = CDbl(buyQ)
                    Else
                        Me.CalculateValues.Add("LastBuyFlag", CDbl(buyQ))
                    End If
                End If
            Next

            ' Set regardless of whether any PRAB value was non-NULL.
            Me.IsNotNullResult = True

            If (Me.Result IsNot Nothing) Then
                Me.Result.Dispose()
            End If
            ' The result holds the buy field and then the sell field, matching BuyFieldIndex and
            ' SellFieldIndex. Both fields are cached for the next partial run.
            Dim resultRs = New Recordset()
            resultRs.AddField(buyFields)
            resultRs.AddField(sellFields)
            If Me.CalculateFields.ContainsKey(buyName) Then
                Me.CalculateFields(buyName) = buyFields
            Else
                Me.CalculateFields.Add(buyName, buyFields)
            End If
            If Me.CalculateFields.ContainsKey(sellName) Then
                Me.CalculateFields(sellName) = sellFields
            Else
                Me.CalculateFields.Add(sellName, sellFields)
            End If
            Me.Result = resultRs
        End With
        ' Disposes the recordset taken from Parabolic.Result once the signal fields have been
        ' built from it.
        ParabolicRs.Dispose()
    End Sub
End Class
