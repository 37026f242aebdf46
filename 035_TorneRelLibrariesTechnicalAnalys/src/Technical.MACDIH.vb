' Computes a MACD indicator from the source field: the difference of two exponential moving
' averages of close prices, an exponential average of that difference as the signal line, and the
' gap between the two as a histogram. When simulation is on, it also places buy and sell markers
' at close prices. Calculate builds each stage from the one before it. It caches the
' moving-average technicals in CalculateTechnicals and the output fields in CalculateFields, so a
' later call in PartialRecords mode can redo only the last record. The constructor fixes the
' parameter order and the five line series, which map by position onto the five result fields.
#Region "Document History"
#End Region

''' <summary>
''' Represents The Moving Average Convergence / Divergence Histogram
''' </summary>
''' <remarks></remarks>
Public Class TechnicalMACDIH
    Inherits Technical

    Public Const MACD_STRING As String = "MACD"
    Public Const MACD_SIGNAL_STRING As String = "Signal"
    Public Const MACD_HIST_STRING As String = "Hist"
    Public Const MACD_BUY_STRING As String = "MACD.Buy"
    Public Const MACD_SELL_STRING As String = "MACD.Sell"

    ''' <summary>
    ''' Create Macd on define
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        Me.Name = "Moving Average Convergence / Divergence"
        Me.Symbol = "MACDIH"
        Me.Group = GroupTypes.Oscillator

        Dim p As Parameter
        Dim ls As LineSerie

        ' Calculate reads these by index (0 as the long cycle, 1 as the short cycle, 2 as the
        ' signal periods), so their order matters.
        p = New Parameter("Long Cycle", 26, 999, 1, 1)
        Me.Parameters.Add(p)
        p = New Parameter("Short Cycle", 12, 999, 1, 1)
        Me.Parameters.Add(p)
        p = New Parameter("Signal Periods", 9, 999, 1, 1)
        Me.Parameters.Add(p)

        ' Series order matches the field order of the result recordset (MACD, Signal, Hist, Buy,
        ' Sell); Calculate sets display names by these indexes.
        ls = New LineSerie(MACD_STRING, Drawing.Color.BurlyWood)
        Me.LineSeries.Add(ls)
        ls = New LineSerie(MACD_SIGNAL_STRING, Drawing.Color.Aqua)
        Me.LineSeries.Add(ls)
        ls = New LineSerie(MACD_HIST_STRING, Drawing.Color.Bisque)
        ls.DisplayType = LineSerie.LineSerieTypes.Histogram
        Me.LineSeries.Add(ls)
        ls = New LineSerie(MACD_BUY_STRING, Drawing.ColorTranslator.FromHtml("#800080"))
        ls.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(ls)
        ls = New LineSerie(MACD_SELL_STRING, Drawing.ColorTranslator.FromHtml("#660000"))
        ls.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(ls)

        Me.LineSize = LineSizes.Thin
        Me.SupportSimulation = True
        ' Indexes 3 and 4 are the Buy and Sell fields, the fourth and fifth fields added to the
        ' result recordset.
        Me.BuyFieldIndex = 3
        Me.SellFieldIndex = 4
        Me.Source = SourceTypes.Close
        Me.CreateOnDefaultPanel = False
        Me.Description = "The MACD is a moving average oscillator that shows potential overbought/oversold phases of market fluctuation. The MACD is a calculation of two moving averages of the underlying price/indicator."
        Me.UsingPRSTFEX = True

        Me.SupportRealtimePortalCalculation = True
        Me.SupportDisplayUpDownColor = True
        Me.EnabledDisplayUpDownColor = True
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"

    End Sub

    Public Overrides Sub Calculate()

        Dim fldMACDBuy As Field
        Dim fldMACDSell As Field
        Dim bolMACDBuy As Boolean
        Dim sglShortCycle As Single
        Dim sglLongCycle As Single
        Dim dbase As Database
        Dim rsShortMA As Recordset
        Dim rsLongMA As Recordset
        Dim i As Integer
        Dim fldClose As Field
        Dim fldDIFF As Field
        Dim fldDEA As Field
        Dim FldMACDHist As Field
        Dim dblDIFF As Double
        Dim tnDEA As Technical
        Dim tnShortMA As Technical
        Dim tnLongMA As Technical
        Dim rsMA As Recordset
        Dim dblClose As Double
        Dim n As Integer
        Dim rsResult As Recordset
        Dim sglSignalPeriod As Single
        Dim intStart As Integer
        Dim dblSignal As Double
        Dim dblMACDHist As Double
        Dim MACDName, MACDSignalName, MACDHistName As String
        Dim MACDBuyName, MACDSellName As String
        Dim curMACD As Double
        Dim curSignal As Double
        Dim nextMACD As Double
        Dim nextSignal As Double

        ' The MACD field uses the caller's result field name when one is set, otherwise "MACD";
        ' the signal and histogram names are always the fixed constants.
        If Me.FieldResult Is Nothing Then
            MACDName = MACD_STRING
        Else
            MACDName = Me.FieldResult.Fieldname
        End If

        dbase = Me.Db
        rsMA = Me.Rs
        sglLongCycle = Me.Parameters(0).Value
        sglShortCycle = Me.Parameters(1).Value
        sglSignalPeriod = Me.Parameters(2).Value

        MACDSignalName = MACD_SIGNAL_STRING
        MACDHistName = MACD_HIST_STRING
        ' With parameters 26, 12 and 9 this gives ".MACD(26,12,9) " followed by the optional
        ' string.
        Me.LineSeries(0).DisplayName = String.Format(".{0}({1},{2},{3}) {4}", MACD_STRING, sglLongCycle, sglShortCycle, sglSignalPeriod, Me.getOptionalString())
        Me.LineSeries(1).DisplayName = String.Format(".{0}", MACD_SIGNAL_STRING)
        Me.LineSeries(2).DisplayName = String.Format(".{0}", MACD_HIST_STRING)

        ' From here any runtime error jumps to LEH, which raises error 1105 with a generic message
        ' in place of the original error.
        On Error GoTo LEH

        n = dbase.GetRecordCount

        ' A full run starts the difference loop at the larger of the two cycles minus one, e.g. 26
        ' and 12 give 25; realtime portal calculation starts at 1 instead.
        If EnabledRealtimePortalCalculation Then
            intStart = 1
        Else
            If sglShortCycle > sglLongCycle Then
                intStart = sglShortCycle - 1
            Else
                intStart = sglLongCycle - 1
            End If
        End If


        fldDIFF = Nothing
        ' In PartialRecords mode the cached field from the last run is reused. If the record count
        ' grew, one NULL slot is appended so index n - 1 exists, and the start moves to n - 1 so
        ' only the last record is redone. Only one slot is added, so this path expects at most one
        ' new record since the last run.
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(MACDName) AndAlso Not IsNothing(Me.CalculateFields(MACDName)) Then
            fldDIFF = Me.CalculateFields(MACDName)
            If n <> fldDIFF.Items.Count Then
                fldDIFF.Items.Add(Technical.NULL_VALUE)
            End If
            intStart = n - 1
        Else
            fldDIFF = New Field(MACDName, n)
        End If

        fldDEA = Nothing
        ' Same reuse rule as the MACD field; this instance is later replaced by the field taken
        ' from the signal average's result.
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(MACDSignalName) AndAlso Not IsNothing(Me.CalculateFields(MACDSignalName)) Then
            fldDEA = Me.CalculateFields(MACDSignalName)
            If n <> fldDEA.Items.Count Then
                fldDEA.Items.Add(Technical.NULL_VALUE)
            End If
            intStart = n - 1
        Else
            fldDEA = New Field(MACDSignalName, n)
        End If

        FldMACDHist = Nothing
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(MACDHistName) AndAlso Not IsNothing(Me.CalculateFields(MACDHistName)) Then
            FldMACDHist = Me.CalculateFields(MACDHistName)
            If n <> FldMACDHist.Items.Count Then
                FldMACDHist.Items.Add(Technical.NULL_VALUE)
            End If
            intStart = n - 1
        Else
            FldMACDHist = New Field(MACDHistName, n)
        End If


        fldClose = Me.FieldSource

        'moving average1
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving1") Then
            tnShortMA = Me.CalculateTechnicals("Moving1")
            tnShortMA.CalculateMode = CalculationModes.PartialRecords
            tnShortMA.CustomFieldSource = fldClose
            If Me.SupportRealtimePortalCalculation Then
                tnShortMA.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            tnShortMA.Calculate()
        Else
            tnShortMA = Me.GetMovingTechnical(MovingAverageType.Exponential, dbase, fldClose, sglLongCycle, 0.65, New Field("EMA"), 0D, CalculationModes.AllRecords, Me.SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving1") Then
                Me.CalculateTechnicals("Moving1") = tnShortMA
            Else
                Me.CalculateTechnicals.Add("Moving1", tnShortMA)
            End If
        End If
        rsShortMA = tnShortMA.Result


        'moving average2
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving2") Then
            tnLongMA = Me.CalculateTechnicals("Moving2")
            tnLongMA.CalculateMode = CalculationModes.PartialRecords
            tnLongMA.CustomFieldSource = fldClose
            If Me.SupportRealtimePortalCalculation Then
                tnLongMA.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            tnLongMA.Calculate()
        Else
            tnLongMA = Me.GetMovingTechnical(MovingAverageType.Exponential, dbase, fldClose, sglShortCycle, 0.65, New Field("EMA"), 0D, CalculationModes.AllRecords, Me.SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving2") Then
                Me.CalculateTechnicals("Moving2") = tnLongMA
            Else
                Me.CalculateTechnicals.Add("Moving2", tnLongMA)
            End If
        End If
        rsLongMA = tnLongMA.Result


        ' The database cursor moves in step with i, and its position, not i, indexes both averages
        ' and the MACD field.
        dbase.SetPosition(intStart)
        For i = intStart To n - 1
            dblClose = rsMA.GetField("Close").GetValue(i)

            ' The MACD value is the Short Cycle average (Moving2) minus the Long Cycle average
            ' (Moving1), e.g. 10.4 - 10.1 = 0.3.
            dblDIFF = rsLongMA.GetValue("EMA", dbase.GetPosition()) - rsShortMA.GetValue("EMA", dbase.GetPosition())

            ' IsNotNullResult is raised at the first non-NULL difference and is never lowered
            ' here.
            If Not Me.IsNotNullResult AndAlso dblDIFF <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            fldDIFF.SetValue(dbase.GetPosition(), dblDIFF)

            ' Advances only while the position is below the record count, so the cursor does not
            ' move past the end.
            If dbase.GetPosition() < dbase.GetRecordCount Then dbase.MoveNext()

        Next i

        ' The histogram loop starts at long cycle plus signal periods minus 2, e.g. 26 + 9 - 2 =
        ' 33, or at 1 under realtime portal calculation.
        If EnabledRealtimePortalCalculation Then
            intStart = 1

        Else
            intStart = sglLongCycle + sglSignalPeriod - 2
        End If


        'Moving Average of Moving Average
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving3") Then
            tnDEA = Me.CalculateTechnicals("Moving3")
            tnDEA.CalculateMode = CalculationModes.PartialRecords
            tnDEA.CustomFieldSource = fldDIFF
            If Me.SupportRealtimePortalCalculation Then
                tnDEA.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            tnDEA.Calculate()
            intStart = n - 1
        Else
            tnDEA = Me.GetMovingTechnical(MovingAverageType.Exponential, dbase, fldDIFF, sglSignalPeriod, 0.65, New Field("EMA"), 0D, CalculationModes.AllRecords, Me.SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving3") Then
                Me.CalculateTechnicals("Moving3") = tnDEA
            Else
                Me.CalculateTechnicals.Add("Moving3", tnDEA)
            End If
        End If


        rsShortMA = tnDEA.Result
        ' The signal field is the average's EMA field renamed to the signal name, before it is
        ' added to the result and cached under that name.
        fldDEA = rsShortMA.GetField("EMA")
        fldDEA.Fieldname = MACDSignalName
        ' The histogram is MACD minus signal, e.g. 0.30 - 0.18 = 0.12; if either input is NULL the
        ' histogram is NULL.
        For i = intStart To n - 1
            dblDIFF = fldDIFF.GetValue(i)
            dblSignal = fldDEA.GetValue(i)
            If dblDIFF <> Technical.NULL_VALUE AndAlso dblSignal <> Technical.NULL_VALUE Then
                dblMACDHist = dblDIFF - dblSignal
            Else
                dblMACDHist = Technical.NULL_VALUE
            End If

            FldMACDHist.SetValue(i, dblMACDHist)
        Next i

        ' The order of fields here fixes the indexes that the line series and
        ' BuyFieldIndex/SellFieldIndex rely on.
        rsResult = New Recordset
        rsResult.AddField(fldDIFF)
        rsResult.AddField(fldDEA)
        rsResult.AddField(FldMACDHist)

        'set series name for display up down color
        Me.SerieNameToDisplayUpDown = FldMACDHist.Fieldname

        ' Each field is stored under its own name, which is the key the partial-mode checks above
        ' look for on the next run.
        If Me.CalculateFields.ContainsKey(fldDIFF.Fieldname) Then
            Me.CalculateFields(fldDIFF.Fieldname) = fldDIFF
        Else
            Me.CalculateFields.Add(fldDIFF.Fieldname, fldDIFF)
        End If

        If Me.CalculateFields.ContainsKey(fldDEA.Fieldname) Then
            Me.CalculateFields(fldDEA.Fieldname) = fldDEA
        Else
            Me.CalculateFields.Add(fldDEA.Fieldname, fldDEA)
        End If

        If Me.CalculateFields.ContainsKey(FldMACDHist.Fieldname) Then
            Me.CalculateFields(FldMACDHist.Fieldname) = FldMACDHist
        Else
            Me.CalculateFields.Add(FldMACDHist.Fieldname, FldMACDHist)
        End If


        MACDBuyName = MACD_BUY_STRING
        MACDSellName = MACD_SELL_STRING
        bolMACDBuy = False
        ' Buy-state flags are kept in CalculateValues as numbers: -False is 0 and -True is 1. They
        ' are only seeded here when absent.
        If Not CalculateValues.ContainsKey("PrevBuyFlag") Then CalculateValues.Add("PrevBuyFlag", -bolMACDBuy)
        If Not CalculateValues.ContainsKey("LastBuyFlag") Then CalculateValues.Add("LastBuyFlag", -bolMACDBuy)

        ' In partial mode the starting buy state depends on whether a record was added. For a new
        ' record, LastBuyFlag (the state after the former last record) is used and copied to
        ' PrevBuyFlag. For a recalculated last record, PrevBuyFlag is restored and the old buy
        ' marker there is cleared.
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(MACDBuyName) Then
            fldMACDBuy = Me.CalculateFields(MACDBuyName)
            If n <> fldMACDBuy.Items.Count Then
                fldMACDBuy.Items.Add(Technical.NULL_VALUE)
                bolMACDBuy = CalculateValues("LastBuyFlag") <> 0
                CalculateValues("PrevBuyFlag") = CalculateValues("LastBuyFlag")
            Else
                bolMACDBuy = CalculateValues("PrevBuyFlag") <> 0
                fldMACDBuy.Items(n - 1) = Technical.NULL_VALUE
            End If

            intStart = n - 1

        Else
            fldMACDBuy = New Field(MACDBuyName, n)
        End If

        ' The last sell marker is added or cleared the same way, so a recalculated record can lose
        ' a signal it no longer meets.
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(MACDSellName) Then
            fldMACDSell = Me.CalculateFields(MACDSellName)
            If n <> fldMACDSell.Items.Count Then
                fldMACDSell.Items.Add(Technical.NULL_VALUE)
            Else
                fldMACDSell.Items(n - 1) = Technical.NULL_VALUE
            End If
            intStart = n - 1
        Else
            fldMACDSell = New Field(MACDSellName, n)
        End If

        Me.LineSeries(3).DisplayName = String.Format(".{0}", MACD_BUY_STRING)
        Me.LineSeries(4).DisplayName = String.Format(".{0}", MACD_SELL_STRING)

        ' Simulation scans from long cycle plus signal periods (35 with 26 and 9) to the end;
        ' index i - 1 is read as the previous record, so this start must stay at least 1.
        If Me.Simulation Then

            For i = sglLongCycle + sglSignalPeriod To n - 1

                curMACD = fldDIFF.GetValue(i)
                curSignal = fldDEA.GetValue(i)
                nextMACD = fldDIFF.GetValue(i - 1)
                nextSignal = fldDEA.GetValue(i - 1)

                ' Buy when not holding, MACD is above signal, and MACD is either positive or has
                ' just crossed up from below the signal. For example, previous MACD -0.2 under
                ' signal -0.1, then 0.05 over 0.0, buys. Sell mirrors this while holding. Each
                ' marker stores the close price of that record.
                If curMACD <> Technical.NULL_VALUE AndAlso curMACD <> Technical.NULL_VALUE AndAlso Not nextMACD = Technical.NULL_VALUE AndAlso Not nextSignal = Technical.NULL_VALUE Then
                    'buy
                    If (curMACD > 0 AndAlso curMACD > curSignal AndAlso Not bolMACDBuy) OrElse (curMACD > curSignal AndAlso nextMACD < nextSignal AndAlso Not bolMACDBuy) Then
                        fldMACDBuy.SetValue(i, rsMA.GetValue("Close", i))
                        bolMACDBuy = True
                    End If


                    'sell
                    If (curMACD < 0 AndAlso curMACD < curSignal AndAlso bolMACDBuy) OrElse (curMACD < curSignal AndAlso nextMACD > nextSignal AndAlso bolMACDBuy) Then
                        fldMACDSell.SetValue(i, rsMA.GetValue("Close", i))
                        bolMACDBuy = False
                    End If

                End If

            Next i

        End If

        rsResult.AddField(fldMACDBuy)
        rsResult.AddField(fldMACDSell)

        If CalculateFields.ContainsKey(MACDBuyName) Then
            CalculateFields(MACDBuyName) = fldMACDBuy
        Else
            CalculateFields.Add(MACDBuyName, fldMACDBuy)
        End If

        If CalculateFields.ContainsKey(MACDSellName) Then
            CalculateFields(MACDSellName) = fldMACDSell
        Else
            CalculateFields.Add(MACDSellName, fldMACDSell)
        End If

        ' Result is replaced only once every field is built; an error before this leaves Result as
        ' it was.
        Me.Result = rsResult

        Exit Sub

LEH:
        Err.Raise(1105, "Oscillator.MACD.UnexpectedError", "An unexpected error has occured")

    End Sub
End Class
