' Computes Wilder's Relative Strength Index over a configurable number of periods. When simulation
' is on, it also marks buy and sell points at the closing price where the RSI crosses the %Buy and
' %Sell thresholds. The result holds the RSI, buy and sell fields at positions 0, 1 and 2, which
' match the line series and BuyFieldIndex and SellFieldIndex. Between calls, CalculateValues keeps
' the smoothed averages and the holding flag in two generations: Prev* for the state before the
' last record and Last* for the state after it.
Imports System.Drawing

Public Class TechnicalRSI
    Inherits Technical

    Public Const RSI_STRING As String = "RSI"
    Public Const RSI_BUY_STRING As String = "RSI.Buy"
    Public Const RSI_SELL_STRING As String = "RSI.Sell"

    Public Sub New()
        Name = "Relative Strength Index"
        Symbol = RSI_STRING
        Group = GroupTypes.Index
        Source = SourceTypes.Close
        'MSFT.D.RSI(14,70,30)
        Dim LineData As LineSerie
        Dim Parameter As Parameter

        ' Add parameters
        Parameter = New Parameter("Periods", 14, 65500, 2, 1.0F)
        Parameters.Add(Parameter)

        ' Change the default values
        Parameter = New Parameter("%Buy", 30, 100, -100, 1.0F)
        Parameters.Add(Parameter)

        Parameter = New Parameter("%Sell", 70, 100, -100, 1.0F)
        Parameters.Add(Parameter)

        LineData = New LineSerie(RSI_STRING, ColorTranslator.FromHtml("#FFFF00"))
        LineSeries.Add(LineData)

        ' Add buy line
        LineData = New LineSerie(RSI_BUY_STRING, ColorTranslator.FromHtml("#40838A"))
        LineData.DisplayType = LineSerie.LineSerieTypes.BuySignal
        LineSeries.Add(LineData)

        ' Add sell line
        LineData = New LineSerie(RSI_SELL_STRING, ColorTranslator.FromHtml("#FF5C0F"))
        LineData.DisplayType = LineSerie.LineSerieTypes.SellSignal
        LineSeries.Add(LineData)

        LineSize = LineSizes.Thin
        SupportSimulation = True
        ' These indexes point at the buy and sell series added above, and at the fields added to
        ' the result in the same order.
        BuyFieldIndex = 1
        SellFieldIndex = 2
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False

        Description = "The RSI (Wilder) is a popular indicator that shows comparative price strength within a single security."

        UsingPRSTFEX = True
        exceptUsing = False
    End Sub

    Public Overrides Sub Calculate()
        Dim oDb As Database    ' Used for storing database reference
        Dim FRSI, FRSIBuy, FRSISell As Field  ' Used for storing the output stream
        Dim f, iRSIBuy, iRSISell, RSIValue As Double
        Dim x, iRecordCount As Integer
        Dim oRs As Recordset
        Dim nPeriods As Single
        Dim iStartPeriod, SI As Integer
        Dim CurrentField As Field

        Dim currClose, PrevClose, PrevUpAvg, PrevDownAvg, curUpAvg, curDownAvg, _RS As Decimal

        ' Get common fields 
        Dim CurrentFieldName As String

        If FieldResult Is Nothing Then
            CurrentFieldName = RSI_STRING
        Else
            CurrentFieldName = FieldResult.Fieldname
        End If

        ' Get common fields 
        oDb = Me.Db
        CurrentField = Me.FieldSource

        ' Read function paramters
        nPeriods = Parameters(0).Value

        ' Update plotter information
        LineSeries(0).DisplayName = String.Format(".{0}({1}) {2}", "RSI", nPeriods, Me.getOptionalString)

        ' Calculate the required data on exception enable
        iRecordCount = oDb.GetRecordCount()
        On Error GoTo Err_
        iStartPeriod = GetStartRecord(CurrentField)
        ' The first RSI falls nPeriods - 1 records after the start record, the first point whose
        ' price window reaches back to the start record.
        SI = CInt(iStartPeriod + nPeriods - 1)

        ' Calculate the RSI
        PrevUpAvg = 0D
        PrevDownAvg = 0D
        curUpAvg = 0D
        curDownAvg = 0D

        FRSI = Nothing
        ' In partial mode, a grown record count means the former last bar is now settled, so its
        ' Last* averages become the new Prev* baseline. An unchanged count means the last bar is
        ' being redone, so the stored Prev* averages from the bar before it are used.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CurrentFieldName) Then
            FRSI = CalculateFields(CurrentFieldName)

            If iRecordCount <> FRSI.Items.Count Then
                FRSI.Items.Add(NULL_VALUE)
                PrevUpAvg = CalculateValues("LastUpAvg")
                PrevDownAvg = CalculateValues("LastDownAvg")

                CalculateValues("PrevUpAvg") = PrevUpAvg
                CalculateValues("PrevDownAvg") = PrevDownAvg
            Else
                PrevUpAvg = CalculateValues("PrevUpAvg")
                PrevDownAvg = CalculateValues("PrevDownAvg")
            End If

            SI = iRecordCount - 1
        Else
            FRSI = New Field(CurrentFieldName, iRecordCount)
        End If


        Dim sumUp, sumDown As Decimal
        Dim gain, loss As Decimal
        Dim z As Integer
        For x = SI To iRecordCount - 1
            sumUp = 0D
            sumDown = 0D
            ' Gains and losses are summed over the nPeriods - 1 price changes that end at x. With
            ' 14 periods and x = 20, it compares 8 with 7 up through 20 with 19. After the loop,
            ' gain and loss still hold only the final change, from x - 1 to x, which feeds the
            ' smoothing below.
            For z = 1 To nPeriods - 1
                ' gain and loss are the changes between the current and the previous close
                gain = 0D
                loss = 0D

                currClose = CDec(CurrentField.GetValue(CInt(x - nPeriods + z + 1)))
                PrevClose = CDec(CurrentField.GetValue(CInt(x - nPeriods + z)))

                If currClose > PrevClose Then
                    gain = currClose - PrevClose
                    sumUp = sumUp + gain
                ElseIf currClose < PrevClose Then
                    loss = PrevClose - currClose
                    sumDown = sumDown + loss
                End If
            Next

            oDb.SetPosition(x)

            ' The first bar of a full pass uses the simple window averages. Later bars apply
            ' Wilder smoothing to the previous average, falling back to the simple average while
            ' that average is zero. With 14 periods, a previous up average of 0.5 and a gain of
            ' 1.2 give (0.5 * 13 + 1.2) / 14 = 0.55.
            If x = SI AndAlso SI <> iRecordCount - 1 Then
                curUpAvg = CDec(CSng(sumUp) / (nPeriods - 1))
                curDownAvg = CDec(CSng(sumDown) / (nPeriods - 1))
            Else
                If PrevUpAvg = 0D Then
                    curUpAvg = CDec(CSng(sumUp) / (nPeriods - 1))
                Else : curUpAvg = CDec((CSng(PrevUpAvg) * (nPeriods - 1) + CSng(gain)) / nPeriods)
                End If

                If PrevDownAvg = 0D Then
                    curDownAvg = CDec(CSng(sumDown) / (nPeriods - 1))
                Else : curDownAvg = CDec((CSng(PrevDownAvg) * (nPeriods - 1) + CSng(loss)) / nPeriods)
                End If
            End If

            PrevUpAvg = curUpAvg
            PrevDownAvg = curDownAvg
            ' Averages after every record except the last are stored as Prev*, and those after the
            ' last record as Last*, which the next partial call reads.
            If x <> iRecordCount - 1 Then
                If CalculateValues.ContainsKey("PrevUpAvg") Then
                    CalculateValues("PrevUpAvg") = PrevUpAvg
                Else : CalculateValues.Add("PrevUpAvg", PrevUpAvg)
                End If

                If CalculateValues.ContainsKey("PrevDownAvg") Then
                    CalculateValues("PrevDownAvg") = PrevDownAvg
                Else : CalculateValues.Add("PrevDownAvg", PrevDownAvg)
                End If
            Else
                If CalculateValues.ContainsKey("LastUpAvg") Then
                    CalculateValues("LastUpAvg") = PrevUpAvg
                Else : CalculateValues.Add("LastUpAvg", PrevUpAvg)
                End If

                If CalculateValues.ContainsKey("LastDownAvg") Then
                    CalculateValues("LastDownAvg") = PrevDownAvg
                Else : CalculateValues.Add("LastDownAvg", PrevDownAvg)
                End If
            End If

            ' A zero up average gives 0 even when the down average is also zero; otherwise a zero
            ' down average gives 100. With up 0.55 and down 0.25, RS is 2.2 and the RSI is 100 -
            ' 100 / 3.2 = 68.75.
            If curUpAvg = 0D Then
                RSIValue = 0D
            ElseIf curDownAvg = 0D Then
                RSIValue = 100D
            Else
                _RS = curUpAvg / curDownAvg
                RSIValue = 100D - (100D / (1 + _RS))
            End If

            If IsNotNullResult = False AndAlso RSIValue <> NULL_VALUE Then
                IsNotNullResult = True
            End If

            FRSI.SetValue(x, RSIValue)
        Next

        If Result IsNot Nothing Then
            Result.Dispose()
        End If
        oRs = New Recordset
        oRs.AddField(FRSI)
        UpdateFiledInfo(FRSI)

        ' Now we need to create all of the "extra" fields
        Dim resultBUY As String = RSI_BUY_STRING
        Dim resultSELL As String = RSI_SELL_STRING

        ' Update plotter information
        LineSeries(1).DisplayName = String.Format(".{0} {1}", RSI_BUY_STRING, getOptionalString)
        LineSeries(2).DisplayName = String.Format(".{0} {1}", RSI_SELL_STRING, getOptionalString)

        FRSIBuy = Nothing
        FRSISell = Nothing

        ' The holding flag is stored as a Double, so reads compare it with zero; both keys are
        ' created as false on first use.
        Dim PrevBuyFlag As Boolean = False
        If CalculateValues.ContainsKey("PrevBuyFlag") = False Then
            CalculateValues.Add("PrevBuyFlag", CDbl(PrevBuyFlag))
        End If

        If CalculateValues.ContainsKey("LastBuyFlag") = False Then
            CalculateValues.Add("LastBuyFlag", CDbl(PrevBuyFlag))
        End If

        ' Revise get Start record
        SI = CInt(nPeriods - 1)

        ' Partial handling mirrors the averages. A new bar takes the Last flag as its baseline,
        ' while a redone bar restores the Prev flag and clears its own buy mark so no stale signal
        ' survives.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(resultBUY) Then
            FRSIBuy = CalculateFields(resultBUY)

            If iRecordCount <> FRSIBuy.Items.Count Then
                FRSIBuy.Items.Add(NULL_VALUE)
                PrevBuyFlag = CalculateValues("LastBuyFlag") <> 0.0
                CalculateValues("PrevBuyFlag") = CalculateValues("LastBuyFlag")
            Else
                PrevBuyFlag = CalculateValues("PrevBuyFlag") <> 0.0
                FRSIBuy.Items(iRecordCount - 1) = NULL_VALUE
            End If

            SI = iRecordCount - 1
        Else
            FRSIBuy = New Field(resultBUY, iRecordCount)
        End If

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(resultSELL) Then
            FRSISell = CalculateFields(resultSELL)

            ' The sell field appends or clears its last slot the same way, keeping both signal
            ' fields the same length as the data.
            If iRecordCount <> FRSISell.Items.Count Then
                FRSISell.Items.Add(NULL_VALUE)
            Else
                FRSISell.Items(iRecordCount - 1) = NULL_VALUE
            End If

            SI = iRecordCount - 1
        Else
            FRSISell = New Field(resultSELL, iRecordCount)
        End If

        ' Without simulation, the buy and sell fields are still returned, but no marks are written
        ' to them.
        If Me.Simulation = True Then
            iRSIBuy = Me.Parameters(1).Value
            iRSISell = Me.Parameters(2).Value
            Dim oStock As Recordset = Me.Rs

            For x = SI To iRecordCount - 1
                f = FRSI.GetValue(x)
                If f <> NULL_VALUE Then
                    ' Buys and sells alternate: a buy needs RSI at or below %Buy while not
                    ' holding, and a sell needs RSI at or above %Sell while holding. With
                    ' thresholds 30 and 70, RSI values of 28, 25 and 72 give a buy on the first
                    ' bar, nothing on the second and a sell on the third, each at that bar's
                    ' close.
                    If f <= iRSIBuy AndAlso PrevBuyFlag = False Then
                        FRSIBuy.SetValue(x, CDbl(oStock.GetValue("Close", x)))
                        PrevBuyFlag = True
                    ElseIf f >= iRSISell Then
                        If PrevBuyFlag = True Then
                            PrevBuyFlag = False
                            FRSISell.SetValue(x, CDbl(oStock.GetValue("Close", x)))
                        End If
                    End If
                End If

                ' The flag is saved with the same Prev/Last split as the averages, so partial
                ' calls resume the correct holding state.
                If x <> iRecordCount - 1 Then
                    If CalculateValues.ContainsKey("PrevBuyFlag") Then
                        CalculateValues("PrevBuyFlag") = CDbl(PrevBuyFlag)
                    Else : CalculateValues.Add("PrevBuyFlag", CDbl(PrevBuyFlag))
                    End If
                Else
                    If CalculateValues.ContainsKey("LastBuyFlag") Then
                        CalculateValues("LastBuyFlag") = CDbl(PrevBuyFlag)
                    Else
                        CalculateValues.Add("LastBuyFlag", CDbl(PrevBuyFlag))
                    End If
                End If
            Next
        End If
        oRs.AddField(FRSIBuy)
        oRs.AddField(FRSISell)

        ' All three fields are cached under their names for the next partial calculation.
        If Me.CalculateFields.ContainsKey(FRSI.Fieldname) Then
            Me.CalculateFields(FRSI.Fieldname) = FRSI
        Else : Me.CalculateFields.Add(FRSI.Fieldname, FRSI)
        End If

        If Me.CalculateFields.ContainsKey(resultBUY) Then
            Me.CalculateFields(resultBUY) = FRSIBuy
        Else : Me.CalculateFields.Add(resultBUY, FRSIBuy)
        End If

        If Me.CalculateFields.ContainsKey(resultSELL) Then
            Me.CalculateFields(resultSELL) = FRSISell
        Else : Me.CalculateFields.Add(resultSELL, FRSISell)
        End If

        Result = oRs

        Exit Sub

Err_:
        Err.Raise(1105, "Index.RelativeStrenghIndex.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
