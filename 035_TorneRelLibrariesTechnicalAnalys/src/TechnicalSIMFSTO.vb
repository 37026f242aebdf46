' Turns a fast stochastics oscillator into buy and sell signals. Calculate gets %K and %D from a
' TechnicalSTO, which is cached in CalculateTechnicals under "STO". It records the closing price
' on bars where %K crosses above %D (buy) or back below it (sell). A single position flag, buyQ,
' makes the two signals alternate, and its value is carried between calls in CalculateValues as
' PrevBuyFlag and LastBuyFlag. In PartialRecords mode the buy and sell fields saved in
' CalculateFields are reused, so only the newest bar is recomputed.
Imports System.Drawing

Public Class TechnicalSIMFSTO
    Inherits Technical
    ''' <summary>
    ''' Field names as TechnicalSTO produces them; Calculate renames those fields to Symbol followed
    ''' by these strings, giving for example SIM_FSTO%K.
    ''' </summary>
    Public Const STO_K_STRING As String = "%K"
    Public Const STO_D_STRING As String = "%D"

    ''' <summary>
    ''' Used both as the names of the signal fields and line series and as the keys for caching
    ''' those fields in CalculateFields between runs.
    ''' </summary>
    Public Const BUY_STRING As String = "SIM_FSTO.Buy"
    Public Const SELL_STRING As String = "SIM_FSTO.Sell"

    Public Sub New()
        Name = "Simulate Fast Stochastics Oscillator"
        Symbol = "SIM_FSTO"
        Group = GroupTypes.Simulate
        Dim p As Parameter
        MAType = MATypes.Simple
        ' The three parameters are copied by position into the STO technical: index 0 is %K
        ' periods, 1 is %K slowing and 2 is %D periods.
        p = New Parameter("%K Periods", 9, 65500, 1, 1)
        Me.Parameters.Add(p)
        p = New Parameter("%K Slowing", 1, 65500, 1, 1)
        Me.Parameters.Add(p)
        p = New Parameter("%D Periods", 3, 120, 1, 1)
        Me.Parameters.Add(p)

        Dim l As LineSerie
        l = New LineSerie(BUY_STRING, ColorTranslator.FromHtml("#33BDFF"))
        l.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(l)
        l = New LineSerie(SELL_STRING, ColorTranslator.FromHtml("#FF3C9D"))
        l.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(l)

        ' The buy series is added first and the sell series second, matching BuyFieldIndex 0 and
        ' SellFieldIndex 1 and the field order of the result.
        LineSize = LineSizes.Thin
        BuyFieldIndex = 0
        SellFieldIndex = 1
        Simulation = True
        SupportAlert = True
        SupportSimulation = True
        CreateOnDefaultPanel = True
        Description = "Simulate with FSTO indicator." & _
            "BUY when %K>%D AndAlso SELL" & _
            "when %K<%D"
        UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim currentDb As Database = Me.Db
        LineSeries(0).DisplayName = String.Format(".{0} {1}", BUY_STRING, getOptionalString)
        LineSeries(1).DisplayName = String.Format(".{0} {1}", SELL_STRING, getOptionalString)

        'Calculate TAEngine
        '---------------------------------------------------------
        Dim STO As Technical = Nothing
        ' In partial mode the cached STO is recalculated in place against the current database.
        ' Otherwise a new STO is built from this technical's parameters and MA type, then cached
        ' for later partial runs.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("STO") AndAlso CalculateTechnicals("STO") IsNot Nothing Then
            STO = Me.CalculateTechnicals("STO")
            STO.CalculateMode = CalculationModes.PartialRecords
            STO.Db = Me.Db
            STO.Calculate()
        Else
            STO = New TechnicalSTO()
            With STO
                .Db = currentDb
                .Parameters(0).Value = Parameters(0).Value
                .Parameters(1).Value = Parameters(1).Value
                .Parameters(2).Value = Parameters(2).Value
                .MAType = MAType
                .Calculate()
            End With
            If Me.CalculateTechnicals.ContainsKey("STO") Then
                Me.CalculateTechnicals("STO") = STO
            Else
                Me.CalculateTechnicals.Add("STO", STO)
            End If
        End If

        With STO
            If .IsNotNullResult Then
                IsNotNullResult = True
            End If

            '---------------------------------------------------------

            .Result.GetField(STO_K_STRING).SetName(Symbol & STO_K_STRING)
            .Result.GetField(STO_D_STRING).SetName(Symbol & STO_D_STRING)

            Dim priceRs As Recordset = Me.Rs
            Dim count As Integer = Me.Db.GetRecordCount
            ' These lookups use the names set by the two renames just above, so the renames must
            ' run first.
            Dim kFields As Field = .Result.GetField(Symbol & STO_K_STRING)
            Dim dFields As Field = .Result.GetField(Symbol & STO_D_STRING)
            Dim bname As String = BUY_STRING
            Dim sname As String = SELL_STRING
            Dim buyQ As Boolean = False
            Dim i As Integer = 1

            ' Flags are stored as Double: CDbl(True) is -1 and CDbl(False) is 0, and they are read
            ' back by testing against 0.
            If Not Me.CalculateValues.ContainsKey("PrevBuyFlag") Then Me.CalculateValues.Add("PrevBuyFlag", CDbl(buyQ))
            If Not Me.CalculateValues.ContainsKey("LastBuyFlag") Then Me.CalculateValues.Add("LastBuyFlag", CDbl(buyQ))

            Dim buyFields As Field
            ' Worked example: the last run had 100 bars. If the count is now 101, a NULL slot is
            ' appended, the state after bar 99 (LastBuyFlag) is restored, and it also becomes
            ' PrevBuyFlag. If the count is still 100, bar 99 was updated, so its slot is cleared
            ' and the state before it (PrevBuyFlag) is restored.
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(bname) Then
                buyFields = Me.CalculateFields(bname)
                If count <> buyFields.Items.Count Then
                    buyFields.Items.Add(NULL_VALUE)
                    buyQ = Not Me.CalculateValues("LastBuyFlag") = 0
                    Me.CalculateValues("PrevBuyFlag") = Me.CalculateValues("LastBuyFlag")
                Else
                    buyQ = Not Me.CalculateValues("PrevBuyFlag") = 0
                    buyFields.Items(count - 1) = NULL_VALUE
                End If
                ' In partial mode only the newest bar is scanned; every earlier signal stays as
                ' cached.
                i = count - 1
            Else
                buyFields = New Field(bname, count)
            End If

            Dim sellFields As Field
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sname) Then
                sellFields = Me.CalculateFields(sname)
                If count <> sellFields.Items.Count Then
                    sellFields.Items.Add(NULL_VALUE)
                Else
                    sellFields.Items(count - 1) = NULL_VALUE
                End If
                i = count - 1
            Else
                sellFields = New Field(sname, count)
            End If

            ' With Simulation off, the scan is skipped and the fields go into the result without
            ' any signals set by this method.
            If Not Simulation Then
                GoTo CREATE_RESULT
            End If

            Dim k As Integer
            ' Full runs start at bar 1 because each bar is compared with the bar before it. A buy
            ' and a sell cannot fire on the same bar, because a buy needs %K below %D on the
            ' previous bar and a sell needs %K above it.
            For k = i To count - 1
                'Find Next Signal
                If Not buyQ Then
                    If kFields.GetValue(k) >= dFields.GetValue(k) AndAlso kFields.GetValue(k - 1) < dFields.GetValue(k - 1) Then
                        buyFields.SetValue(k, CDbl(priceRs.GetValue("Close", k)))
                        buyQ = True
                    End If
                End If
                If buyQ Then
                    If kFields.GetValue(k) <= dFields.GetValue(k) AndAlso kFields.GetValue(k - 1) > dFields.GetValue(k - 1) Then
                        sellFields.SetValue(k, CDbl(priceRs.GetValue("Close", k)))
                        buyQ = False
                    End If
                End If

                ' After the loop, PrevBuyFlag holds the state after the second-to-last bar and
                ' LastBuyFlag the state after the last bar. These are the two states the partial
                ' branch above restores from.
                If k <> count - 1 Then
                    If Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
                        Me.CalculateValues("PrevBuyFlag") = CDbl(buyQ)
                    Else
                        Me.CalculateValues.Add("PrevBuyFlag", CDbl(buyQ))
                    End If
                Else
                    If Me.CalculateValues.ContainsKey("LastBuyFlag") Then
                        Me.CalculateValues("LastBuyFlag") = CDbl(buyQ)
                    Else
                        Me.CalculateValues.Add("LastBuyFlag", CDbl(buyQ))
                    End If
                End If

                ' Moves the database cursor forward by one record per scanned bar, but never past
                ' the record count.
                If currentDb.GetPosition < currentDb.GetRecordCount Then currentDb.MoveNext()

            Next

CREATE_RESULT:

            ' The result holds the buy field and then the sell field. Both are also cached so that
            ' the next partial run can extend them.
            If Me.Result IsNot Nothing Then Me.Result.Dispose()
            Dim resultRs = New Recordset()
            resultRs.AddField(buyFields)
            resultRs.AddField(sellFields)
            If Me.CalculateFields.ContainsKey(bname) Then
                Me.CalculateFields(bname) = buyFields
            Else
                Me.CalculateFields.Add(bname, buyFields)
            End If
            If Me.CalculateFields.ContainsKey(sname) Then
                Me.CalculateFields(sname) = sellFields
            Else
                Me.CalculateFields.Add(sname, sellFields)
            End If
            Me.Result = resultRs
        End With
    End Sub
End Class
