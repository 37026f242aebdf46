' Produces fast stochastic %K and %D lines by running a TechnicalSTO helper with this indicator's
' three parameters. When Simulation is on, it also marks buy and sell prices where %K and %D
' cross. The helper is cached in CalculateTechnicals under STO, and its output fields are renamed
' with the FSTO prefix before they are read. The buy and sell fields, along with two flags in
' CalculateValues, persist between calls, so a partial-records run rescans only the last bar,
' starting from the position state that held before it.
Imports System.Drawing

Public Class TechnicalFSTO
    Inherits Technical

    Public Const STO_K_STRING As String = "%K"
    Public Const STO_D_STRING As String = "%D"
    Public Const BUY_STRING As String = "FSTO.Buy"
    Public Const SELL_STRING As String = "FSTO.Sell"

    Sub New()
        MyBase.Name = "Fast Stochastics Oscillator"
        MyBase.Symbol = "FSTO"
        MyBase.Group = GroupTypes.Oscillator
        MyBase.MAType = MATypes.Simple

        Dim param As New Parameter("%K Periods", 9, 65500, 1, 1)
        MyBase.Parameters.Add(param)

        param = New Parameter("%K Slowing", 1, 65500, 1, 1)
        MyBase.Parameters.Add(param)

        param = New Parameter("%D Periods", 3, 120, 1, 1)
        MyBase.Parameters.Add(param)

        Dim serie As LineSerie = New LineSerie(STO_K_STRING, Color.Cyan)
        MyBase.LineSeries.Add(serie)

        serie = New LineSerie(STO_D_STRING, Color.Red)
        MyBase.LineSeries.Add(serie)

        serie = New LineSerie(BUY_STRING, ColorTranslator.FromHtml("#33BDFF"))
        serie.DisplayType = LineSerie.LineSerieTypes.BuySignal
        MyBase.LineSeries.Add(serie)

        serie = New LineSerie(SELL_STRING, ColorTranslator.FromHtml("#FF3C9D"))
        serie.DisplayType = LineSerie.LineSerieTypes.SellSignal
        MyBase.LineSeries.Add(serie)

        MyBase.LineSize = LineSizes.Thin

        MyBase.SupportSimulation = True
        ' These indexes must match the positions of the buy and sell series added above and of the
        ' buy and sell fields in the recordset Calculate builds; all three orders must stay
        ' aligned.
        MyBase.BuyFieldIndex = 2
        MyBase.SellFieldIndex = 3
        MyBase.CreateOnDefaultPanel = False

        ' Set description
        MyBase.Description = "The Stochastic Oscillator is a popular indicator that shows where a security’s price has closed in proportion to its closing price range over a specified period of time."

        MyBase.UsingPRSTFEX = True
        MyBase.SupportRealtimePortalCalculation = True
        MyBase.exceptUsing = False
    End Sub

    Public Overrides Sub Calculate()

        Dim currentDb As Database = MyBase.Db

        MyBase.LineSeries(0).DisplayName = String.Format(".FSTO.{0} {1}", STO_K_STRING, getOptionalString())
        MyBase.LineSeries(1).DisplayName = String.Format(".FSTO.{0} {1}", STO_D_STRING, getOptionalString())

        Dim methodsto As Technical = Nothing
        If (MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso _
            MyBase.CalculateTechnicals.ContainsKey("STO") AndAlso Not (MyBase.CalculateTechnicals.Item("STO") Is Nothing)) Then
            methodsto = MyBase.CalculateTechnicals.Item("STO")
            methodsto.CalculateMode = CalculationModes.PartialRecords
            ' With realtime portal calculation enabled, this indicator's own slowing and %D
            ' parameters are overwritten with 1 and 3 before they are copied to the helper, so the
            ' change remains after the call returns.
            If MyBase.SupportRealtimePortalCalculation AndAlso MyBase.EnabledRealtimePortalCalculation Then
                Parameters.Item(1).Value = 1
                Parameters.Item(2).Value = 3
            End If
            methodsto.Parameters.Item(0).Value = MyBase.Parameters.Item(0).Value
            methodsto.Parameters.Item(1).Value = MyBase.Parameters.Item(1).Value
            methodsto.Parameters.Item(2).Value = MyBase.Parameters.Item(2).Value
            methodsto.MAType = MyBase.MAType
            methodsto.EnabledRealtimePortalCalculation = MyBase.EnabledRealtimePortalCalculation
            methodsto.Db = MyBase.Db
            methodsto.Calculate()
        Else
            methodsto = New TechnicalSTO()
            With methodsto
                .Db = currentDb
                .isSTO = True
                If MyBase.SupportRealtimePortalCalculation AndAlso MyBase.EnabledRealtimePortalCalculation Then
                    Parameters.Item(1).Value = 1
                    Parameters.Item(2).Value = 3
                End If
                .Parameters.Item(0).Value = MyBase.Parameters.Item(0).Value
                .Parameters.Item(1).Value = MyBase.Parameters.Item(1).Value
                .Parameters.Item(2).Value = MyBase.Parameters.Item(2).Value
                .MAType = MyBase.MAType
                .EnabledRealtimePortalCalculation = MyBase.EnabledRealtimePortalCalculation
                .Calculate()
            End With
            If (MyBase.CalculateTechnicals.ContainsKey("STO")) Then
                MyBase.CalculateTechnicals.Item("STO") = methodsto
            Else
                MyBase.CalculateTechnicals.Add("STO", methodsto)
            End If
        End If

        With methodsto
            If .IsNotNullResult Then
                MyBase.IsNotNullResult = True
            End If
            ' Renaming turns %K into FSTO%K and %D into FSTO%D inside the helper's result; the
            ' lookups below must use these prefixed names.
            .Result.GetField(STO_K_STRING).SetName(MyBase.Symbol + STO_K_STRING)
            .Result.GetField(STO_D_STRING).SetName(MyBase.Symbol + STO_D_STRING)
        End With

        Dim size As Integer = MyBase.Db.GetRecordCount
        Dim outK As Field = methodsto.Result.GetField(MyBase.Symbol + STO_K_STRING)
        Dim outD As Field = methodsto.Result.GetField(MyBase.Symbol + STO_D_STRING)

        Dim buy_field As Field
        Dim sell_field As Field


        Dim BuySKey As String = BUY_STRING
        Dim SellSKey As String = SELL_STRING

        Dim buyFlag As Boolean = False

        ' Starts at 1 because every crossover test also reads bar i - 1.
        Dim startIndex As Integer = 1

        ' Flags are stored as integers: CInt(False) is 0 and CInt(True) is -1, which is why they
        ' are read back with <> 0.
        If Not (MyBase.CalculateValues.ContainsKey("PrevBuyFlag")) Then
            MyBase.CalculateValues.Add("PrevBuyFlag", CInt(buyFlag))
        End If
        If Not (MyBase.CalculateValues.ContainsKey("LastBuyFlag")) Then
            MyBase.CalculateValues.Add("LastBuyFlag", CInt(buyFlag))
        End If
        ' If a bar was appended (for example 100 slots and size 101), a null slot is added and the
        ' scan starts from LastBuyFlag, the state after the old final bar, which also becomes
        ' PrevBuyFlag. If the count is unchanged, the final bar is being recomputed, so its slot
        ' is cleared and PrevBuyFlag, the state before that bar, is restored.
        If (MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso MyBase.CalculateFields.ContainsKey(BuySKey)) Then
            buy_field = MyBase.CalculateFields.Item(BuySKey)
            If (size <> buy_field.Items.Count) Then
                buy_field.Items.Add(NULL_VALUE)
                buyFlag = (MyBase.CalculateValues.Item("LastBuyFlag") <> 0)
                MyBase.CalculateValues.Item("PrevBuyFlag") = MyBase.CalculateValues.Item("LastBuyFlag")
            Else
                buyFlag = (MyBase.CalculateValues.Item("PrevBuyFlag") <> 0)
                buy_field.Items.Item(size - 1) = NULL_VALUE
            End If
            ' Limits the scan to the final bar.
            startIndex = size - 1
        Else
            buy_field = New Field(BuySKey, size)
        End If

        ' The sell field follows the same slot rules; the starting flag state was already chosen
        ' in the buy branch.
        If (MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso MyBase.CalculateFields.ContainsKey(SellSKey)) Then
            sell_field = MyBase.CalculateFields.Item(SellSKey)
            If (size <> sell_field.Items.Count) Then
                sell_field.Items.Add(NULL_VALUE)
            Else
                sell_field.Items.Item(size - 1) = NULL_VALUE
            End If
            startIndex = size - 1
        Else
            sell_field = New Field(SellSKey, size)
        End If

        Dim pClose As Field = GetFieldSource(SourceTypes.Close)

        If Simulation Then
            Dim i As Integer
            For i = startIndex To size - 1
                ' A buy fires when %K rises from below %D to meet or exceed it while no position
                ' is open. The opposite previous-bar conditions of the buy and sell tests mean
                ' both can never fire on one bar.
                If buyFlag = False AndAlso outK.GetValue(i) >= outD.GetValue(i) AndAlso outK.GetValue(i - 1) < outD.GetValue(i - 1) Then
                    buy_field.SetValue(i, pClose.GetValue(i))
                    buyFlag = True
                End If
                If buyFlag = True AndAlso outK.GetValue(i) <= outD.GetValue(i) AndAlso outK.GetValue(i - 1) > outD.GetValue(i - 1) Then
                    sell_field.SetValue(i, pClose.GetValue(i))
                    buyFlag = False
                End If
                ' Each bar but the last saves its state in PrevBuyFlag, and the last saves into
                ' LastBuyFlag. After a full run, PrevBuyFlag therefore holds the state before the
                ' final bar, which is exactly what recomputing that bar needs.
                If i <> size - 1 Then
                    If MyBase.CalculateValues.ContainsKey("PrevBuyFlag") Then
                        MyBase.CalculateValues.Item("PrevBuyFlag") = CInt(buyFlag)
                    Else
                        MyBase.CalculateValues.Add("PrevBuyFlag", CInt(buyFlag))
                    End If
                Else
                    If MyBase.CalculateValues.ContainsKey("LastBuyFlag") Then
                        MyBase.CalculateValues.Item("LastBuyFlag") = CInt(buyFlag)
                    Else
                        MyBase.CalculateValues.Add("LastBuyFlag", CInt(buyFlag))
                    End If
                End If

                ' Advances the Db cursor once per scanned bar without passing the record count.
                If (currentDb.GetPosition < currentDb.GetRecordCount) Then currentDb.MoveNext()
            Next
        End If

        If Not (MyBase.Result Is Nothing) Then
            MyBase.Result.Dispose()
        End If

        ' Field order matches the LineSeries order: %K, %D, buy, sell.
        Dim rec As New Recordset
        rec.AddField(outK)
        rec.AddField(outD)
        rec.AddField(buy_field)
        rec.AddField(sell_field)

        MyBase.UpdateFiledInfo(outK)
        MyBase.UpdateFiledInfo(outD)

        ' Kept so the next partial run can extend or overwrite the last slot instead of rebuilding
        ' the whole field.
        If (MyBase.CalculateFields.ContainsKey(BuySKey)) Then
            MyBase.CalculateFields.Item(BuySKey) = buy_field
        Else
            MyBase.CalculateFields.Add(BuySKey, buy_field)
        End If

        If (MyBase.CalculateFields.ContainsKey(SellSKey)) Then
            MyBase.CalculateFields.Item(SellSKey) = sell_field
        Else
            MyBase.CalculateFields.Add(SellSKey, sell_field)
        End If

        MyBase.Result = rec

        ' The helper is disposed only after its %K and %D fields have been added to the recordset.
        With methodsto
            .Dispose()
        End With
    End Sub

End Class
