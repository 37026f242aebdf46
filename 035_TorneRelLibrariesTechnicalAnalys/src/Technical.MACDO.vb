' Computes a MACD oscillator line as the difference between the MACD and signal fields of an inner
' TechnicalMACD, plus simulated buy and sell markers at close prices. Calculate runs or reuses the
' inner technical cached under "MACD" in CalculateTechnicals, then derives the oscillator from it.
' It keeps its output fields in CalculateFields so a PartialRecords call can redo only the last
' record. The buy state after the last two records is kept in CalculateValues so a partial run can
' resume from it.
#Region "Document History"
#End Region

''' <summary>
''' Represents The Moving Average Convergence / Divergence Oscillator
''' </summary>
''' <remarks></remarks>
Public Class TechnicalMACDO
    Inherits Technical

    Public Const MACD_STRING As String = "MACDO"
    Public Const MACD_SIGNAL_STRING As String = "Signal"
    Public Const MACD_OSC_STRING As String = "Hist"
    Public Const MACD_BUY_STRING As String = "MACD.Buy"
    Public Const MACD_SELL_STRING As String = "MACD.Sell"

    Sub New()
        Me.Name = "Moving Average Convergence / Divergence Oscillator"
        Me.Symbol = MACD_STRING
        Me.Group = GroupTypes.Oscillator

        Dim p As Parameter
        Dim ls As LineSerie

        ' Calculate reads these by index and passes them to the inner TechnicalMACD in the same
        ' positions.
        p = New Parameter("Long Cycle", 26, 999, 1, 1)
        Me.Parameters.Add(p)
        p = New Parameter("Short Cycle", 12, 999, 1, 1)
        Me.Parameters.Add(p)
        p = New Parameter("Signal Periods", 9, 999, 1, 1)
        Me.Parameters.Add(p)

        ' Series 0, 1 and 2 match the result fields Hist, Buy and Sell, which BuyFieldIndex 1 and
        ' SellFieldIndex 2 point at.
        ls = New LineSerie(MACD_OSC_STRING, Drawing.Color.Bisque)
        ls.DisplayType = LineSerie.LineSerieTypes.Line
        Me.LineSeries.Add(ls)
        ls = New LineSerie(MACD_BUY_STRING, Drawing.ColorTranslator.FromHtml("#800080"))
        ls.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(ls)
        ls = New LineSerie(MACD_SELL_STRING, Drawing.ColorTranslator.FromHtml("#660000"))
        ls.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(ls)

        Me.LineSize = LineSizes.Thin
        Me.SupportSimulation = True
        Me.BuyFieldIndex = 1
        Me.SellFieldIndex = 2
        Me.CreateOnDefaultPanel = False
        Me.Description = "The MACD is a moving average oscillator that shows potential overbought/oversold phases of market fluctuation. The MACD is a calculation of two moving averages of the underlying price/indicator."
        Me.UsingPRSTFEX = True
        Me.SupportDisplayUpDownColor = True
        Me.EnabledDisplayUpDownColor = True
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"
        Me.SupportRealtimePortalCalculation = True
    End Sub

    Public Overrides Sub Calculate()

        Dim MACDBuyName, MACDSellName As String
        Dim MACDBuyFlag As Boolean
        Dim fldMACDBuy As Field
        Dim fldMACDSell As Field
        Dim sglSignalPeriods As Single
        Dim sglShortCycle, sglLongCycle As Single
        Dim dbase As Database
        Dim i, n As Integer
        Dim rsClose As Recordset
        Dim rsResult As Recordset
        Dim sglMACD As Double
        Dim sglMACDSignal As Double
        Dim nStart As Integer
        Dim MACD As Technical
        Dim rsMACD As Recordset
        Dim curMACD As Double
        Dim curSignal As Double
        Dim nextMACD As Double
        Dim nextSignal As Double
        Dim MACD_OSC_Name As String

        If FieldResult Is Nothing Then
            MACD_OSC_Name = MACD_STRING
        Else
            MACD_OSC_Name = Me.FieldResult.Fieldname
        End If

        dbase = Db
        rsClose = Me.Rs
        ' Index 0 (Long Cycle) is read into sglShortCycle and index 1 into sglLongCycle; both go
        ' back out by position, and the start indexes below use the index 0 value.
        sglShortCycle = Me.Parameters(0).Value
        sglLongCycle = Me.Parameters(1).Value
        sglSignalPeriods = Me.Parameters(2).Value

        Me.LineSeries(0).DisplayName = String.Format(".{0}({1},{2},{3}) {4}", MACD_OSC_STRING, sglShortCycle, sglLongCycle, sglSignalPeriods, Me.getOptionalString())

        ' Any runtime error after this jumps to LEH and is re-raised as error 1105 with a generic
        ' message.
        On Error GoTo LEH

        n = dbase.GetRecordCount

        Dim fldMACDOsc As Field

        MACD = Nothing

        ' A cached inner MACD is pointed at the current database and recalculated in partial mode.
        ' Otherwise a new one takes this instance's parameters, is calculated over all records,
        ' and is cached as "MACD".
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("MACD") Then
            MACD = Me.CalculateTechnicals("MACD")
            MACD.CalculateMode = CalculationModes.PartialRecords
            MACD.Db = Db
            If Me.SupportRealtimePortalCalculation Then
                MACD.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
            End If
            MACD.Calculate()

        Else
            MACD = New TechnicalMACD
            With MACD
                .Db = Db
                .Parameters(0).Value = sglShortCycle
                .Parameters(1).Value = sglLongCycle
                .Parameters(2).Value = sglSignalPeriods
                If Me.SupportRealtimePortalCalculation Then
                    MACD.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                .Calculate()
            End With

            If Me.CalculateTechnicals.ContainsKey("MACD") Then
                Me.CalculateTechnicals("MACD") = MACD
            Else
                Me.CalculateTechnicals.Add("MACD", MACD)
            End If
        End If

        rsMACD = MACD.Result

        ' A full run starts at the index 0 parameter plus signal periods minus 2, e.g. 26 + 9 - 2
        ' = 33; realtime portal calculation starts at 1.
        If EnabledRealtimePortalCalculation Then
            nStart = 1
        Else
            nStart = sglShortCycle + sglSignalPeriods - 2
        End If

        ' A cached oscillator field is reused in partial mode, gaining one NULL slot if the record
        ' count grew, and only index n - 1 is recomputed.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(MACD_OSC_STRING) Then
            fldMACDOsc = Me.CalculateFields(MACD_OSC_STRING)
            If n <> fldMACDOsc.Items.Count Then
                fldMACDOsc.Items.Add(Technical.NULL_VALUE)
            End If
            nStart = n - 1
        Else
            fldMACDOsc = New Field(MACD_OSC_STRING, n)
        End If

        ' The oscillator is MACD minus signal, e.g. 0.30 - 0.18 = 0.12, or NULL when either input
        ' is NULL.
        For i = nStart To n - 1

            sglMACD = rsMACD.GetField("MACD").GetValue(i)
            sglMACDSignal = rsMACD.GetField(MACD_SIGNAL_STRING).GetValue(i)

            If sglMACD <> Technical.NULL_VALUE AndAlso sglMACDSignal <> Technical.NULL_VALUE Then
                fldMACDOsc.SetValue(i, sglMACD - sglMACDSignal)
            Else
                fldMACDOsc.SetValue(i, Technical.NULL_VALUE)
            End If

        Next i

        If Not Result Is Nothing Then Result.Dispose()
        rsResult = New Recordset

        rsResult.AddField(fldMACDOsc)
        If CalculateFields.ContainsKey(MACD_OSC_STRING) Then
            CalculateFields(MACD_OSC_STRING) = fldMACDOsc
        Else
            CalculateFields.Add(MACD_OSC_STRING, fldMACDOsc)
        End If

        MACDBuyName = MACD_BUY_STRING
        MACDSellName = MACD_SELL_STRING
        MACDBuyFlag = False

        ' Flags are stored as -Boolean, 0 for False and 1 for True, and are seeded only when
        ' absent.
        If Not CalculateValues.ContainsKey("PrevBuyFlag") Then CalculateValues.Add("PrevBuyFlag", -MACDBuyFlag)
        If Not CalculateValues.ContainsKey("LastBuyFlag") Then CalculateValues.Add("LastBuyFlag", -MACDBuyFlag)

        ' Sets the starting buy state for a partial run. A new record resumes from LastBuyFlag,
        ' which then becomes PrevBuyFlag. A recalculated last record resumes from PrevBuyFlag, and
        ' its old buy marker is cleared.
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(MACDBuyName) Then
            fldMACDBuy = Me.CalculateFields(MACDBuyName)
            If n <> fldMACDBuy.Items.Count Then
                fldMACDBuy.Items.Add(Technical.NULL_VALUE)
                MACDBuyFlag = CalculateValues("LastBuyFlag") <> 0
                CalculateValues("PrevBuyFlag") = CalculateValues("LastBuyFlag")
            Else
                'set value on
                MACDBuyFlag = CalculateValues("PrevBuyFlag") <> 0
                fldMACDBuy.Items(n - 1) = Technical.NULL_VALUE
            End If

            nStart = n - 1

        Else
            fldMACDBuy = New Field(MACDBuyName, n)
        End If

        ' The last sell marker is added or cleared the same way, so a recalculated record can lose
        ' a signal.
        If CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(MACDSellName) Then
            fldMACDSell = Me.CalculateFields(MACDSellName)
            If n <> fldMACDSell.Items.Count Then
                fldMACDSell.Items.Add(Technical.NULL_VALUE)
            Else
                'set value on
                fldMACDSell.Items(n - 1) = Technical.NULL_VALUE
            End If

            nStart = n - 1
        Else
            fldMACDSell = New Field(MACDSellName, n)
        End If

        Me.LineSeries(1).DisplayName = String.Format(".{0}", MACD_BUY_STRING)
        Me.LineSeries(2).DisplayName = String.Format(".{0}", MACD_SELL_STRING)

        If Me.Simulation Then

            ' The scan starts at the later of (index 0 parameter plus signal periods) and nStart.
            ' That is 35 in a full run with 26 and 9, and n - 1 in a partial run once n - 1
            ' exceeds it.
            For i = Math.Max(sglShortCycle + sglSignalPeriods, nStart) To n - 1

                curMACD = rsMACD.GetField("MACD").GetValue(i)
                curSignal = rsMACD.GetField(MACD_SIGNAL_STRING).GetValue(i)
                nextMACD = rsMACD.GetField("MACD").GetValue(i - 1)
                nextSignal = rsMACD.GetField(MACD_SIGNAL_STRING).GetValue(i - 1)

                ' Buy when not holding, MACD is above signal, and MACD is either positive or has
                ' just crossed up; sell mirrors this while holding. After a buy, the jump skips
                ' the sell test, whose condition needs MACD below signal anyway.
                If curMACD <> Technical.NULL_VALUE AndAlso curMACD <> Technical.NULL_VALUE AndAlso Not nextMACD = Technical.NULL_VALUE AndAlso Not nextSignal = Technical.NULL_VALUE Then
                    'buy
                    If (curMACD > 0 AndAlso curMACD > curSignal AndAlso Not MACDBuyFlag) OrElse (curMACD > curSignal AndAlso nextMACD < nextSignal AndAlso Not MACDBuyFlag) Then
                        fldMACDBuy.SetValue(i, rsClose.GetValue("Close", i))
                        MACDBuyFlag = True
                        GoTo SKIP
                    End If

                    'sell
                    If (curMACD < 0 AndAlso curMACD < curSignal AndAlso MACDBuyFlag) OrElse (curMACD < curSignal AndAlso nextMACD > nextSignal AndAlso MACDBuyFlag) Then
                        fldMACDSell.SetValue(i, rsClose.GetValue("Close", i))
                        MACDBuyFlag = False
                    End If
                End If


SKIP:
                'set buy flag to last record
                If i <> n - 1 Then
                    ' PrevBuyFlag ends as the state after record n - 2 and LastBuyFlag as the
                    ' state after record n - 1; the partial-mode branch above reads these on the
                    ' next run.
                    If CalculateValues.ContainsKey("PrevBuyFlag") Then
                        CalculateValues("PrevBuyFlag") = -MACDBuyFlag
                    Else
                        CalculateValues.Add("PrevBuyFlag", -MACDBuyFlag)
                    End If

                Else
                    If CalculateValues.ContainsKey("LastBuyFlag") Then
                        CalculateValues("LastBuyFlag") = -MACDBuyFlag
                    Else
                        CalculateValues.Add("LastBuyFlag", -MACDBuyFlag)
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


        ' Clears only the local variable; the inner technical stays cached in CalculateTechnicals
        ' for the next partial run.
        MACD = Nothing

        Me.Result = rsResult

        Exit Sub
LEH:
        Err.Raise(1105, "Oscillator.MACD.UnexpectedError", "An unexpected error has occured")

    End Sub

End Class
