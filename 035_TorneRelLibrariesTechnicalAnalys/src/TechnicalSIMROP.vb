''' <summary>
''' Simulates buy and sell signals from the "ROP" field. A TechnicalSMAV averages ROP over the
''' Moving Periods parameter, and the scan emits a buy at the close when the average turns positive
''' and a sell at the close when it turns negative. Prices are written only on signal bars, into two
''' fields at result indices 0 and 1. Position state lives in two Boolean flags saved in
''' CalculateValues after the second-to-last and after the last bar, so partial-records calls can
''' re-evaluate or extend the newest bar from the correct state.
''' </summary>
Public Class TechnicalSIMROP
    Inherits Technical

    Public Const BUY_STRING As String = "SIM_ROP.Buy"
    Public Const SELL_STRING As String = "SIM_ROP.Sell"

    Public Sub New()
        Name = "Simulate ROP"
        Symbol = "SIM_ROP"
        Group = GroupTypes.eFin
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        Dim tPrm As Parameter
        Dim lsTmp As LineSerie
        tPrm = New Parameter("Moving Periods", 5, 65500, 1, 1)
        Parameters.Add(tPrm)

        lsTmp = New LineSerie(BUY_STRING, System.Drawing.ColorTranslator.FromHtml("#00AE00"))
        lsTmp.DisplayType = LineSerie.LineSerieTypes.BuySignal
        LineSeries.Add(lsTmp)

        lsTmp = New LineSerie(SELL_STRING, System.Drawing.ColorTranslator.FromHtml("#C10000"))
        lsTmp.DisplayType = LineSerie.LineSerieTypes.SellSignal
        LineSeries.Add(lsTmp)

        LineSize = TechnicalAnalysis.Technical.LineSizes.Thin
        ' These indices match the order in which the buy and sell series and result fields are
        ' added.
        BuyFieldIndex = 0
        SellFieldIndex = 1

        Simulation = True
        SupportSignalPrice = True
        EnabledSignalPrice = True
        SupportBestCase = True
        SupportAlert = False
        SupportSimulation = True
        CreateOnDefaultPanel = True
        Description = "Simulatation of ROP, BUY when moving period > 0 ,SELL when moving period < 0"
        UsingReference = True
    End Sub

    Public Overrides Sub Calculate()

        MyBase.Calculate()

        Dim dbSource As Database = Db
        Dim iLen As Integer = Db.GetRecordCount
        Dim rsSource As Recordset = Rs

        Dim strFdBuy, strFdSell As String

        strFdBuy = BUY_STRING
        strFdSell = SELL_STRING

        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", BUY_STRING, getOptionalString())
        LineSeries.Item(1).DisplayName = String.Format(".{0} {1}", SELL_STRING, getOptionalString())


        Dim fdResultBuy, fdResultSell As Field


        Dim fdROP As Field
        Dim tSourceForPeriod As Technical

        ' The "ROP" field of the source recordset becomes the custom input of the averaging child.
        fdROP = rsSource.GetField("ROP")
        tSourceForPeriod = Nothing
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMABuy") Then
            tSourceForPeriod = CalculateTechnicals.Item("EMABuy")

            tSourceForPeriod.CalculateMode = CalculationModes.PartialRecords
        Else
            tSourceForPeriod = New TechnicalSMAV
        End If

        With tSourceForPeriod
            .Db = dbSource
            .CustomFieldSource = fdROP
            ' The period is copied from Moving Periods on every call, so a changed parameter also
            ' applies to a reused child.
            .Parameters(0).Value = Parameters.Item(0).Value
            .Calculate()

        End With

        If CalculateTechnicals.ContainsKey("SMABuy") Then
            CalculateTechnicals.Item("SMABuy") = tSourceForPeriod
        Else
            CalculateTechnicals.Add("SMABuy", tSourceForPeriod)
        End If


        Dim FdEMABuy As Field

        Dim fdBuy As Boolean
        Dim fdSell As Boolean
        Dim i As Integer


        ' Starting with fdBuy True and fdSell False means nothing is written until the average
        ' first goes negative. That first negative bar writes no sell price; it only switches the
        ' flags, and the next positive bar then buys.
        fdBuy = True
        fdSell = False

        ' The average is read by the field name "SMA", so the child result must expose a field
        ' with that name.
        FdEMABuy = tSourceForPeriod.Result.GetField("SMA")

        Dim fdResultBuyIndex As Integer = 0
        ' In full mode the scan starts at Moving Periods - 1, the first index where an average
        ' over that many bars can exist; with 5 periods it starts at bar 4.
        fdResultBuyIndex = CType(Parameters.Item(0).Value - 1, Integer)

        ' Check for existing field name
        fdResultBuy = Nothing
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(strFdBuy) Then
            'Partial records

            fdResultBuy = CalculateFields.Item(strFdBuy)

            ' When a bar has been appended, the state saved after the old last bar becomes the
            ' starting state and is copied into the Prev keys. When the count is unchanged, the
            ' last bar was updated: the state from before it is restored and its buy slot is
            ' cleared for re-evaluation.
            If iLen <> fdResultBuy.Items.Count Then
                'New record has been added
                fdResultBuy.Items.Add(Technical.NULL_VALUE)
                ' Flags are stored as CType(Boolean, Integer), which gives -1 for True and 0 for
                ' False, hence the comparison with 0.
                fdBuy = CalculateValues("LastBuyFlag") <> 0
                fdSell = CalculateValues("LastSellFlag") <> 0

                CalculateValues("PrevBuyFlag") = CalculateValues("LastBuyFlag")
                CalculateValues("PrevSellFlag") = CalculateValues("LastSellFlag")

            Else

                fdBuy = CalculateValues("PrevBuyFlag") <> 0
                fdSell = CalculateValues("PrevSellFlag") <> 0


                fdResultBuy.Items(iLen - 1) = Technical.NULL_VALUE
            End If

            fdResultBuyIndex = iLen - 1
        Else
            'new field value
            fdResultBuy = New Field(strFdBuy, iLen)
        End If

        ' Check for existing field name
        fdResultSell = Nothing
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(strFdSell) Then
            'Partial records

            fdResultSell = CalculateFields.Item(strFdSell)

            If iLen <> fdResultSell.Items.Count Then
                'New record has been added
                fdResultSell.Items.Add(Technical.NULL_VALUE)
            Else

                ' The updated last bar's sell slot is cleared as well, so a signal that no longer
                ' holds does not remain.
                fdResultSell.Items.Item(iLen - 1) = Technical.NULL_VALUE
            End If

            fdResultBuyIndex = iLen - 1
        Else
            'new field value
            fdResultSell = New Field(strFdSell, iLen)

        End If
        For i = fdResultBuyIndex To iLen - 1

            ' Example with averages -1, 2, -3 from the initial flags: bar one only sets fdSell
            ' True and fdBuy False, bar two writes a buy at its close, and bar three writes a sell
            ' at its close because both flags are now True. A zero average changes nothing.
            If FdEMABuy.GetValue(i) <> NULL_VALUE AndAlso FdEMABuy.GetValue(i) <> NULL_VALUE Then
                If FdEMABuy.GetValue(i) > 0 AndAlso Not fdBuy Then

                    fdResultBuy.SetValue(i, rsSource.GetValue("Close", i))
                    fdBuy = True
                ElseIf FdEMABuy.GetValue(i) < 0 Then

                    If fdBuy Then
                        If fdSell Then

                            fdResultSell.SetValue(i, rsSource.GetValue("Close", i))
                        End If
                        fdSell = True
                        fdBuy = False
                    End If
                End If
            End If

            'save last BuyFlag
            If i <> iLen - 1 Then
                ' Prev flags are overwritten at every bar except the last, so after a full pass
                ' they hold the state after the second-to-last bar, while the Last flags hold the
                ' state after the last bar. These two pairs drive the restore logic above.
                If CalculateValues.ContainsKey("PrevBuyFlag") Then
                    CalculateValues("PrevBuyFlag") = CType(fdBuy, Integer)

                Else
                    CalculateValues.Add("PrevBuyFlag", CType(fdBuy, Integer))

                End If
                If CalculateValues.ContainsKey("PrevSellFlag") Then
                    CalculateValues("PrevSellFlag") = CType(fdSell, Integer)
                Else
                    CalculateValues.Add("PrevSellFlag", CType(fdSell, Integer))
                End If
            Else
                'save 
                If CalculateValues.ContainsKey("LastBuyFlag") Then
                    CalculateValues("LastBuyFlag") = CType(fdBuy, Integer)
                Else
                    CalculateValues.Add("LastBuyFlag", CType(fdBuy, Integer))

                End If
                If CalculateValues.ContainsKey("LastSellFlag") Then
                    CalculateValues("LastSellFlag") = CType(fdSell, Integer)
                Else
                    CalculateValues.Add("LastSellFlag", CType(fdSell, Integer))
                End If

            End If


        Next

        ' This flag is set whether or not any signal was written.
        IsNotNullResult = True
        If Not Result Is Nothing Then
            Result.Dispose()
        End If

        Dim rsT = New Recordset
        rsT.AddField(fdResultBuy)
        rsT.AddField(fdResultSell)

        ' The fields are cached under the same keys that the next partial call checks at its
        ' start.
        If CalculateFields.ContainsKey(strFdBuy) Then
            CalculateFields.Item(strFdBuy) = fdResultBuy
        Else
            CalculateFields.Add(strFdBuy, fdResultBuy)
        End If

        If CalculateFields.ContainsKey(strFdSell) Then
            CalculateFields.Item(strFdSell) = fdResultSell
        Else
            CalculateFields.Add(strFdSell, fdResultSell)
        End If


        Result = rsT

        tSourceForPeriod.Dispose()

    End Sub

End Class
