' Computes technical-analysis oscillators from bar data. Each public function takes a Database
' cursor plus either a single source Field or an OHLCV Recordset with columns named "Open",
' "High", "Low", "Close" and "Volume", and returns a new Recordset of output Fields sized to the
' record count. Most functions walk the shared Data cursor with setPosition, MoveNext and
' MovePrevious, and reset it with Data.MoveFirst before returning so the next indicator starts
' from the first record. Smoothing is delegated to MovingAverage, chosen by an integer MAType code
' from 1 to 8, and AverageTrueRange and Accerelation reuse TrueRange and Momentum from this class.
' Leading slots without enough history are overwritten with NULL_VALUE, and most output columns
' are named by filling the *_STRING templates with the period arguments.
Imports TorneRel.Libraries.DataCaching
Imports System.Math
Public Class Oscillator
    ''' <summary>
    ''' Sentinel written into slots that have no computed value. MACD also tests the moving-average
    ''' output against it, so it must match the marker that MovingAverage uses for empty slots.
    ''' </summary>
    Private Const NULL_VALUE As Integer = -987654321
    ''' <summary>
    ''' Column-name templates. Replace substitutes each "$" or "$1".."$3" placeholder with the
    ''' matching period argument, so ACC with 10 and 5 becomes "ACC(10,5)".
    ''' </summary>
    Public Const ACC_STRING = "ACC($1,$2)"
    Public Const ADX_UpDMI_STRING = "ADX.UpDMI($)"
    Public Const ADX_DnDMI_STRING = "ADX.DnDMI($)"
    Public Const ADX_DIN_STRING = "ADX.DI-($)"
    Public Const ADX_DIP_STRING = "ADX.DI+($)"
    Public Const ADX_DX_STRING = "ADX.DX($)"
    Public Const ADX_ADXF_STRING = "ADX($)"
    Public Const ADX_ADXR_STRING = "ADX.ADXR($)"
    Public Const ATR_STRING = "ATR($)"
    Public Const CMO_STRING = "CMO($)"
    Public Const CVO_STRING = "CVO($)"
    Public Const DPO_STRING = "DPO($)"
    Public Const EOM_STRING = "EOM($)"
    Public Const STO_K_STRING = "STO.%K($1,$2)"
    Public Const STO_D_STRING = "STO.%D($1,$2)"
    Public Const MACD_STRING = "MACD($1,$2,$3)"
    Public Const MACD_SIGNAL_STRING = "MACD.Signal($1,$2,$3)"
    Public Const MACD_HIST_STRING = "MACD.Hist($1,$2,$3)"
    Public Const MOM_STRING = "MOM($)"
    Public Const PRAB_STRING = "PRAB($1,$2)"
    Public Const PRO_STRING = "PRO($1,$2)"
    Public Const TRIX_STRING = "TRIX($)"

    Public Const ULO_STRING = "ULO($1,$2,$3)"
    Public Const VHF_STRING = "VHF($)"
    Public Const VOLO_STRING = "VOLO($1,$2,$3)"
    Public Const WILLR_STRING = "WILLR($)"
    ''' <summary>
    ''' Has no placeholder, so WilliamsAccumulationDistribution uses it verbatim as the default
    ''' column name.
    ''' </summary>
    Public Const WLAD_STRING = "WLAD"

    Public Function ParabolicSAR(ByVal Data As Database, ByVal HighPrice As Field, ByVal LowPrice As Field, Optional ByVal MinAF As Double = 0.02, Optional ByVal MaxAF As Double = 0.2, Optional ByVal AliasStr As String = "") As Recordset
        Dim uptrend As Boolean
        Dim downtrend As Boolean
        Dim initialized As Boolean
        Dim SAR As New Field
        Dim MAR As Byte
        Dim eval As Single
        Dim low, high As Single
        Dim Acc As Single
        Dim mult, i, iCount As Integer
        Dim HP, LP, incr As Single
        Dim newSAR As Recordset
        Dim t As Integer
        Dim j As Integer
        Dim idx As Integer
        Dim setNewVal As Boolean
        Dim px, pn As Single
        Dim H, L, aa As Single
        Dim status As String
        Dim rec As Recordset
        Dim sAcc As String
        Dim AFStep As Single
        Dim sAlias = ""

        ' With the default factors the default alias becomes "PRAB(0.02,0.2)".
        sAcc = Replace(PRAB_STRING, "$1", MinAF, 1, -1, CompareMethod.Binary)
        sAcc = Replace(sAcc, "$2", MaxAF, 1, -1, CompareMethod.Binary)
        iCount = Data.getRecordCount()
        ' An empty data set yields Nothing rather than an empty Recordset, so callers must check
        ' for it.
        If (iCount = 0) Then Return Nothing
        If (AliasStr = "") Then AliasStr = sAcc
        SAR.initialize(iCount, AliasStr)
        ' The cursor starts at record 2 while idx starts at 1. The loops below move the cursor
        ' alongside idx, but every price is read by idx, not by the cursor position.
        Data.setPosition(2)
        idx = 1
        setNewVal = False
        px = HighPrice.getValue(idx)
        pn = LowPrice.getValue(idx)
        ' high starts at 0 and low at 9999, so the first bar always counts as a new extreme in the
        ' warm-up loop as long as its prices are below 9999.
        high = 0
        low = 9999
        AFStep = MinAF
        Acc = MinAF

        uptrend = True
        downtrend = True
        ' Warm-up: consumes bars while each one makes a new high (while an uptrend is still
        ' possible) or a new low (while a downtrend is still possible). VB's And binds tighter
        ' than Or. Example: bars (H10,L9), (H11,L10), (H10.5,L10.2). Bar 1 sets high 10 and low 9.
        ' Bar 2 has low 10 > 9, which clears downtrend, and sets high 11 and low 10. Bar 3 extends
        ' neither side, so the loop stops with idx on bar 3.
        Do
            If HighPrice.getValue(idx) > high And uptrend = True Or LowPrice.getValue(idx) < low And downtrend = True Then
                If LowPrice.getValue(idx) < high Then
                    uptrend = False
                End If
                If LowPrice.getValue(idx) > low Then
                    downtrend = False
                End If
                px = HighPrice.getValue(idx)
                pn = LowPrice.getValue(idx)
                high = HighPrice.getValue(idx)
                low = LowPrice.getValue(idx)
                idx = idx + 1
            Else
                setNewVal = True
            End If
        Loop Until setNewVal = True

        ' Picks the starting side. MAR 1 puts the SAR above price at the last high and tracks the
        ' lowest low in LP. MAR 2 puts it below price at the last low and tracks the highest high.
        ' The choice depends on whether the last warm-up high exceeds the current bar's high.
        If px > HighPrice.getValue(idx) Then
            MAR = 1
            eval = high
            aa = high
            LP = LowPrice.getValue(idx)
        Else
            MAR = 2
            eval = pn
            aa = pn
            LP = HighPrice.getValue(idx)
        End If

        ' Main pass. Each iteration stores the SAR for the bar at idx, then computes the SAR for
        ' the next bar. aa always holds the previous SAR value.
        idx = idx + 1
        Do While idx <= iCount
            Select Case MAR
                Case 1
                    ' Reversal for the SAR-above-price side: the bar touches the SAR, or lies
                    ' wholly above it. The current SAR is stored for this bar, the side flips to
                    ' 2, the factor resets to 0, and the new SAR starts from the extreme LP.
                    If (eval <= HighPrice.getValue(idx) And eval >= LowPrice.getValue(idx)) Or (eval < LowPrice.getValue(idx)) Then
                        idx = idx + 1
                        ' idx has already been advanced, so idx - 1 is the bar that was just
                        ' tested.
                        SAR.setValue(idx - 1, eval)
                        MAR = 2
                        Acc = 0
                        ' 99999 is the reset value left by a flip from side 2. If no lower low
                        ' replaced it, the just-tested bar's low is used as the extreme instead.
                        If LP = 99999 Then LP = LowPrice.getValue(idx - 1)
                        eval = LP
                        aa = LP
                        ' LP is set to 0 so that the first high seen on side 2 becomes the new
                        ' extreme.
                        LP = 0
                    Else
                        ' A new extreme raises the factor by AFStep, but only while the sum stays
                        ' at or under MaxAF. With step 0.02 and cap 0.2, Acc goes 0, 0.02, 0.04, …
                        ' and stops when the next step would pass 0.2.
                        If LP > LowPrice.getValue(idx) Then
                            LP = LowPrice.getValue(idx)
                            If (Acc + Val(AFStep)) <= MaxAF Then Acc = Acc + Val(AFStep)
                        End If
                        idx = idx + 1
                        SAR.setValue(idx - 1, eval)
                        ' Next SAR = previous SAR + factor × (extreme − previous SAR). Example:
                        ' 100 + 0.02 × (95 − 100) = 99.9. Right after a flip Acc is 0, so the SAR
                        ' stays level until the first new extreme.
                        eval = aa + (Acc * (LP - aa))
                        aa = eval
                    End If
                Case 2
                    ' Mirror of side 1: a bar touching the SAR, or lying wholly below it, reverses
                    ' to side 1. The extreme then becomes the highest high, and LP is parked at
                    ' 99999 so the next low replaces it.
                    If (eval >= LowPrice.getValue(idx) And eval <= HighPrice.getValue(idx)) Or (eval > HighPrice.getValue(idx)) Then
                        idx = idx + 1
                        SAR.setValue(idx - 1, eval)
                        MAR = 1
                        Acc = 0
                        If LP = 0 Then LP = HighPrice.getValue(idx - 1)
                        eval = LP
                        aa = LP
                        LP = 99999
                    Else
                        If LP < HighPrice.getValue(idx) Then
                            LP = HighPrice.getValue(idx)
                            If (Acc + Val(AFStep)) <= MaxAF Then Acc = Acc + Val(AFStep)
                        End If
                        idx = idx + 1
                        SAR.setValue(idx - 1, eval)
                        eval = aa + (Acc * (LP - aa))
                        aa = eval
                    End If

            End Select
            ' Keeps the cursor moving with idx, but stops it at the record count.
            If (Data.getPosition() <= Data.getRecordCount()) Then Data.MoveNext()
        Loop

        ' Warm-up bars were never written and still hold 0, so they become NULL_VALUE. A computed
        ' SAR of exactly 0 would be marked the same way.
        For i = 0 To iCount
            If SAR.getValue(i) = 0 Then
                SAR.setValue(i, NULL_VALUE)
            End If
        Next
        Data.MoveFirst()
        newSAR = New Recordset
        newSAR.addField(SAR)
        ParabolicSAR = newSAR
    End Function
    ''' <summary>
    ''' The window for bar k covers the Periods one-bar changes ending at k. Rises are summed into
    ''' UpMove and falls into DownMove.
    ''' </summary>
    Public Function CMO(ByVal Data As Database, ByVal Source As Field, ByVal Periods As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim a As Double
        Dim UpMove As Double
        Dim DownMove As Double
        Dim CMO_F As New Field
        Dim i, t As Integer
        Dim cRec As New Recordset
        Dim sAlias As String
        Dim iCount As Integer
        Dim currentValue As Double
        Dim priorValue As Double
        Dim j As Integer
        Dim hiLoEval As Double

        ' For example, 14 periods gives the default column name "CMO(14)".
        sAlias = Replace(CMO_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        ' From here on, any runtime error is reported to the caller as error 1105 with this
        ' method's source text.
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()
        CMO_F.initialize(iCount, AliasStr)
        Data.MoveFirst()

        ' Trace for Periods 3 and i 5: the cursor goes to bar 2, and the inner loop compares bars
        ' 1→2, 2→3 and 3→4, leaving the cursor on bar 5. MovePrevious then brings it back to bar
        ' 4, where the value is written. The first output is therefore at bar Periods + 1, and the
        ' last at iCount when i = iCount + 1.
        For i = ((Periods + 2)) To iCount + 1
            Data.setPosition(i - Periods)
            UpMove = 0.0
            DownMove = 0.0

            For j = 1 To Periods
                Data.MovePrevious()
                priorValue = Source.getValue(Data.getPosition())
                Data.MoveNext()
                currentValue = Source.getValue(Data.getPosition())
                If (currentValue > priorValue) Then
                    UpMove = UpMove + (currentValue - priorValue)
                ElseIf (currentValue < priorValue) Then
                    DownMove = DownMove + (priorValue - currentValue)
                End If
                Data.MoveNext()
            Next j
            Data.MovePrevious()
            ' The result lies between −100 and 100. Up 6 and down 2 give 100 × 4 / 8 = 50. A
            ' window with no change divides 0 by 0, which for Double yields NaN rather than
            ' raising an error.
            a = 100.0 * (UpMove - DownMove) / (UpMove + DownMove)
            CMO_F.setValue(Data.getPosition(), a)
            Data.MoveNext()
        Next i
        Data.MoveFirst()

        ' Slots 0..Periods are the ones the loop never reaches, so only those left at 0 are
        ' marked.
        For i = 0 To Periods
            If CMO_F.getValue(i) = 0 Then
                CMO_F.setValue(i, NULL_VALUE)
            End If
        Next
        cRec.addField(CMO_F)
        CMO = cRec
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.CMO.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function Momentum(ByVal Data As Database, ByVal Source As Field, ByVal Periods As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim M As New Field
        Dim i, t As Integer
        Dim cRec As Recordset
        Dim sAlias As String
        Dim iCount As Integer
        Dim mom As Double

        sAlias = Replace(MOM_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()
        M.initialize(iCount, AliasStr)
        ' Periods + 1 is the first bar that has a bar Periods back to compare against.
        t = Periods + 1
        Data.setPosition(t)
        For i = t To iCount
            ' Steps back Periods bars to read the older value, then returns. With Periods 10, bar
            ' 11 gets value(11) − value(1).
            Data.setPosition(Data.getPosition() - Periods)
            mom = Source.getValue(Data.getPosition())
            Data.setPosition(Data.getPosition() + Periods)
            mom = Source.getValue(Data.getPosition()) - mom
            M.setValue(Data.getPosition(), mom)
            Data.MoveNext()
        Next i

        ' Marked unconditionally. Computed values start at Periods + 1, so no result is
        ' overwritten.
        For i = 0 To Periods
            M.setValue(i, NULL_VALUE)
        Next
        Data.MoveFirst()
        cRec = New Recordset
        cRec.addField(M)
        Momentum = cRec
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.Momentum.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function TRIX(ByVal Data As Database, ByVal Source As Field, ByVal Periods As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim sAlias As String
        Dim MAVG As New MovingAverage
        Dim EMA3 As New Field
        Dim trix_F As New Field
        Dim iCount As Integer
        Dim i, fPeriod As Integer
        Dim recMA As Recordset
        Dim trix_i As Double
        Dim trix_1 As Double
        Dim cRec As Recordset

        sAlias = Replace(TRIX_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()

        ' Triple exponential smoothing: each pass feeds the previous pass's column back in by name
        ' (EMA1, then EMA2, then EMA3), so these names must match the aliases passed in.
        recMA = MAVG.ExponentialMovingAverage(Data, Source, Periods, 0, "EMA1", False)
        recMA = MAVG.ExponentialMovingAverage(Data, recMA.getField("EMA1"), Periods, 0, "EMA2", False)
        recMA = MAVG.ExponentialMovingAverage(Data, recMA.getField("EMA2"), Periods, 0, "EMA3", False)
        EMA3 = recMA.getField("EMA3")

        trix_F.initialize(iCount, AliasStr)
        fPeriod = 2
        Data.setPosition(fPeriod)

        ' One-bar percentage change of the triple EMA, written at the later bar. Example: 101
        ' after 100 gives 1. A zero previous value is skipped, which leaves that slot unset.
        For i = (fPeriod) To iCount
            Data.MovePrevious()
            trix_1 = EMA3.getValue(Data.getPosition())
            Data.MoveNext()
            If (trix_1 <> 0) Then
                trix_i = ((EMA3.getValue(Data.getPosition()) - trix_1) / trix_1) * 100.0
                trix_F.setValue(Data.getPosition(), trix_i)
            End If
            Data.MoveNext()
        Next i

        ' The first Periods + 1 slots are forced to NULL_VALUE, whatever was computed there.
        For i = 0 To Periods
            trix_F.setValue(i, NULL_VALUE)
        Next
        Data.MoveFirst()
        cRec = New Recordset
        cRec.addField(trix_F)
        TRIX = cRec
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.TRIX.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function UltimateOscillator(ByVal Data As Database, ByVal OHLCV As Recordset, ByVal Cycle1 As Integer, ByVal Cycle2 As Integer, ByVal Cycle3 As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim minOf As Double
        Dim bp As Double
        Dim r1 As Double
        Dim r2 As Double
        Dim r3 As Double
        Dim ulo As New Field
        Dim i, t, fPeriod As Integer
        Dim recULO As Recordset
        Dim iCount As Integer
        Dim sAlias As String
        Dim max As Integer
        Dim bp1, bp2, bp3, tr1, tr2, tr3 As Double
        Dim ult As Double

        sAlias = Replace(ULO_STRING, "$1", Cycle1, 1, -1, CompareMethod.Binary)
        sAlias = Replace(sAlias, "$2", Cycle2, 1, -1, CompareMethod.Binary)
        sAlias = Replace(sAlias, "$3", Cycle3, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()

        ulo.initialize(iCount, AliasStr)

        ' The longest of the three cycles sets the first bar that has enough history, including
        ' one extra prior close.
        max = Cycle1
        If (Cycle2 > max) Then max = Cycle2
        If (Cycle3 > max) Then max = Cycle3

        fPeriod = (max + 2)
        Data.setPosition(fPeriod)
        For i = fPeriod To iCount + 1
            bp1 = 0
            bp2 = 0
            bp3 = 0
            r1 = 0
            r2 = 0
            r3 = 0

            ' Each of the three windows covers the Cycle bars ending at bar i − 1; the cursor
            ' returns to bar i after each loop. Buying pressure is close − min(low, prior close),
            ' and true range is the largest of high − low, high − prior close and prior close −
            ' low. Example: prior close 10 and bar H12 L9 C11 give pressure 2 and range max(3, 2,
            ' 1) = 3.
            Data.setPosition(i - Cycle1)
            For t = 1 To Cycle1
                If (OHLCV.getField("Low").getValue(Data.getPosition()) < OHLCV.getField("Close").getValue(Data.getPosition() - 1)) Then
                    minOf = OHLCV.getField("Low").getValue(Data.getPosition())
                Else
                    minOf = OHLCV.getField("Close").getValue(Data.getPosition() - 1)
                End If
                bp = OHLCV.getField("Close").getValue(Data.getPosition()) - minOf
                tr1 = OHLCV.getField("High").getValue(Data.getPosition()) - OHLCV.getField("Low").getValue(Data.getPosition())
                If (tr1 < OHLCV.getField("High").getValue(Data.getPosition()) - OHLCV.getField("Close").getValue(Data.getPosition() - 1)) Then
                    tr1 = OHLCV.getField("High").getValue(Data.getPosition()) - OHLCV.getField("Close").getValue(Data.getPosition() - 1)
                End If
                If (tr1 < OHLCV.getField("Close").getValue(Data.getPosition() - 1) - OHLCV.getField("Low").getValue(Data.getPosition())) Then
                    tr1 = OHLCV.getField("Close").getValue(Data.getPosition() - 1) - OHLCV.getField("Low").getValue(Data.getPosition())
                End If

                bp1 = bp1 + bp

                r1 = r1 + tr1
                Data.MoveNext()
            Next t
            ' The cursor is back at bar i here, so subtracting Cycle2 starts the second window
            ' Cycle2 bars before i.
            Data.setPosition(Data.getPosition() - Cycle2)
            For t = 1 To Cycle2
                If (OHLCV.getField("Low").getValue(Data.getPosition()) < OHLCV.getField("Close").getValue(Data.getPosition() - 1)) Then
                    minOf = OHLCV.getField("Low").getValue(Data.getPosition())
                Else
                    minOf = OHLCV.getField("Close").getValue(Data.getPosition() - 1)
                End If
                bp = OHLCV.getField("Close").getValue(Data.getPosition()) - minOf
                tr2 = OHLCV.getField("High").getValue(Data.getPosition()) - OHLCV.getField("Low").getValue(Data.getPosition())
                If (tr2 < OHLCV.getField("High").getValue(Data.getPosition()) - OHLCV.getField("Close").getValue(Data.getPosition() - 1)) Then
                    tr2 = OHLCV.getField("High").getValue(Data.getPosition()) - OHLCV.getField("Close").getValue(Data.getPosition() - 1)
                End If
                If (tr2 < OHLCV.getField("Close").getValue(Data.getPosition() - 1) - OHLCV.getField("Low").getValue(Data.getPosition())) Then
                    tr2 = OHLCV.getField("Close").getValue(Data.getPosition() - 1) - OHLCV.getField("Low").getValue(Data.getPosition())
                End If

                bp2 = bp2 + bp

                r2 = r2 + tr2
                Data.MoveNext()
            Next t
            Data.setPosition(Data.getPosition() - Cycle3)
            For t = 1 To Cycle3
                If (OHLCV.getField("Low").getValue(Data.getPosition()) < OHLCV.getField("Close").getValue(Data.getPosition() - 1)) Then
                    minOf = OHLCV.getField("Low").getValue(Data.getPosition())
                Else
                    minOf = OHLCV.getField("Close").getValue(Data.getPosition() - 1)
                End If
                bp = OHLCV.getField("Close").getValue(Data.getPosition()) - minOf
                tr3 = OHLCV.getField("High").getValue(Data.getPosition()) - OHLCV.getField("Low").getValue(Data.getPosition())
                If (tr3 < OHLCV.getField("High").getValue(Data.getPosition()) - OHLCV.getField("Close").getValue(Data.getPosition() - 1)) Then
                    tr3 = OHLCV.getField("High").getValue(Data.getPosition()) - OHLCV.getField("Close").getValue(Data.getPosition() - 1)
                End If
                If (tr3 < OHLCV.getField("Close").getValue(Data.getPosition() - 1) - OHLCV.getField("Low").getValue(Data.getPosition())) Then
                    tr3 = OHLCV.getField("Close").getValue(Data.getPosition() - 1) - OHLCV.getField("Low").getValue(Data.getPosition())
                End If

                bp3 = bp3 + bp

                r3 = r3 + tr3
                Data.MoveNext()
            Next t

            Data.MovePrevious()
            ' A 4:2:1 weighted mean of the three pressure/range ratios, scaled to 0..100. Ratios
            ' 0.5, 0.6 and 0.7 give (2 + 1.2 + 0.7) / 7 × 100 ≈ 55.71. The weight of 4 always goes
            ' to Cycle1 and the weight of 1 to Cycle3, whichever is shorter.
            ult = ((4 * (bp1 / r1)) + (2 * (bp2 / r2)) + (bp3 / r3)) / 7 * 100
            ulo.setValue(Data.getPosition(), ult)
            Data.MoveNext()
        Next i

        ' Only slots 0..Cycle3 are marked, so the count depends on the third cycle, not on the
        ' longest one.
        For i = 0 To Cycle3
            ulo.setValue(i, NULL_VALUE)
        Next
        Data.MoveFirst()
        recULO = New Recordset
        recULO.addField(ulo)
        UltimateOscillator = recULO
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.UltimateOscillator.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function VerticalHorizontalFilter(ByVal Data As Database, ByVal Source As Field, ByVal Periods As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim VHF As New Field
        Dim hpeval As Double
        Dim lpeval As Double
        Dim i, t As Integer
        Dim vhf_F As New Recordset
        Dim idx, fPeriod As Integer
        Dim iCount As Integer
        Dim sAlias As String
        Dim numer As Double

        sAlias = Replace(VHF_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()
        VHF.initialize(iCount, AliasStr)
        fPeriod = Periods + 2
        Data.setPosition(fPeriod)
        ' For output bar i − 1, the first inner loop finds the range of the Periods bars ending
        ' there. The second loop sums the absolute one-bar changes over the same bars, each
        ' measured from its previous bar. Example with prior value 10 and window 12, 11, 13: range
        ' 13 − 11 = 2, changes 2 + 1 + 2 = 5, result 0.4.
        For i = fPeriod To iCount + 1
            hpeval = 0.0
            ' The low starts from the value at the first bar of the window, and the high starts
            ' from 0. Because of the ElseIf, a value that sets a new low is not also checked as a
            ' high.
            lpeval = Source.getValue(i - Periods)
            Data.setPosition(i - Periods)
            For t = 1 To Periods
                If (Source.getValue(Data.getPosition()) < lpeval) Then
                    lpeval = Source.getValue(Data.getPosition())
                ElseIf (Source.getValue(Data.getPosition()) > hpeval) Then
                    hpeval = Source.getValue(Data.getPosition())
                End If
                Data.MoveNext()
            Next t
            numer = 0.0
            Data.setPosition(i - Periods)
            For t = 1 To Periods
                numer = numer + Math.Abs(Source.getValue(Data.getPosition()) - Source.getValue(Data.getPosition() - 1))
                Data.MoveNext()
            Next t
            Data.MovePrevious()
            ' A window with no change has a zero denominator.
            VHF.setValue(Data.getPosition(), Math.Abs(hpeval - lpeval) / numer)
            Data.MoveNext()
        Next i

        ' Warm-up slots that were never written stay 0 and are marked. A computed 0 inside that
        ' range would be marked too.
        For i = 0 To Periods
            If VHF.getValue(i) = 0 Then
                VHF.setValue(i, NULL_VALUE)
            End If
        Next
        Data.MoveFirst()
        vhf_F.addField(VHF)
        VerticalHorizontalFilter = vhf_F
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.VerticalHorizontalFilter.UnexpectedError", "An unexpected error has occured")
    End Function

    Public Function WilliamsPctR(ByVal Data As Database, ByVal OHLCV As Recordset, ByVal Periods As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim WILLER As New Field
        Dim HH As Double
        Dim LL As Double
        Dim HLDiff As Double
        Dim i, t, idx As Integer
        Dim iCount As Integer
        Dim WILL_RET As New Recordset
        Dim fPeriod As Integer
        Dim recWill As Recordset
        Dim sAlias As String

        sAlias = Replace(WILLR_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()
        WILLER.initialize(iCount, AliasStr)
        ' Window for bar k = i − 1 is bars i − Periods..k. The first output is therefore at bar
        ' Periods, covering bars 1..Periods.
        fPeriod = Periods + 1
        Data.setPosition(fPeriod)
        For i = fPeriod To iCount + 1
            HH = 0.0
            ' LL starts from the low of the first bar of the window, and HH starts from 0.
            LL = OHLCV.getField("Low").getValue(i - Periods)
            Data.setPosition(i - Periods)
            For t = 1 To Periods
                If (OHLCV.getField("High").getValue(Data.getPosition()) > HH) Then HH = OHLCV.getField("High").getValue(Data.getPosition())
                If (OHLCV.getField("Low").getValue(Data.getPosition()) < LL) Then LL = OHLCV.getField("Low").getValue(Data.getPosition())
                Data.MoveNext()
            Next t
            Data.MovePrevious()
            HLDiff = HH - LL
            If (HLDiff <> 0) Then
                ' %R ranges from −100 (close at the lowest low) to 0 (close at the highest high).
                ' Example: HH 20, LL 10, close 15 gives −50. A window with no range writes 0.
                WILLER.setValue(Data.getPosition(), ((HH - OHLCV.getField("Close").getValue(Data.getPosition())) / HLDiff) * -100.0)
            Else
                WILLER.setValue(Data.getPosition(), 0.0)
            End If
            Data.MoveNext()
        Next i

        ' Only slots before Periods are candidates, which matches the first written bar. A real 0
        ' from bar Periods onward stays 0.
        For i = 0 To Periods - 1
            If WILLER.getValue(i) = 0 Then
                WILLER.setValue(i, NULL_VALUE)
            End If
        Next
        Data.MoveFirst()
        WILL_RET.addField(WILLER)
        WilliamsPctR = WILL_RET
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.WilliamsPctR.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function WilliamsAccumulationDistribution(ByVal Data As Database, ByVal OHLCV As Recordset, Optional ByVal AliasStr As String = "") As Recordset
        Dim WilliamsAD As New Field
        Dim i As Integer
        Dim iCount As Integer
        Dim ad As New Recordset
        Dim fPeriod As Integer
        Dim TrueHigh As Double
        Dim TrueLow As Double
        Dim calc As Double
        Dim sAlias As String

        sAlias = WLAD_STRING
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()
        WilliamsAD.initialize(iCount, AliasStr)
        fPeriod = 2
        Data.setPosition(fPeriod)
        ' Starts at bar 2 because every bar needs the previous close. Slot 1 is never written, so
        ' the running total builds on whatever slot 1 holds.
        For i = fPeriod To iCount
            ' True high is max(high, prior close) and true low is min(low, prior close). An up
            ' close adds close − true low, a down close adds close − true high (a negative
            ' amount), and an unchanged close adds 0. Example: prior close 10 and bar H12 L9 C11
            ' add 11 − 9 = 2.
            TrueHigh = OHLCV.getField("Close").getValue(Data.getPosition() - 1)
            If (OHLCV.getField("High").getValue(Data.getPosition()) > TrueHigh) Then TrueHigh = OHLCV.getField("High").getValue(Data.getPosition())
            TrueLow = OHLCV.getField("Close").getValue(Data.getPosition() - 1)
            If (OHLCV.getField("Low").getValue(Data.getPosition()) < TrueLow) Then TrueLow = OHLCV.getField("Low").getValue(Data.getPosition())
            If (OHLCV.getField("Close").getValue(Data.getPosition()) > OHLCV.getField("Close").getValue(Data.getPosition() - 1)) Then
                calc = OHLCV.getField("Close").getValue(Data.getPosition()) - TrueLow
            ElseIf (OHLCV.getField("Close").getValue(Data.getPosition()) < OHLCV.getField("Close").getValue(Data.getPosition() - 1)) Then
                calc = OHLCV.getField("Close").getValue(Data.getPosition()) - TrueHigh
            Else
                calc = 0
            End If
            ' Accumulates by adding the previous slot, so each slot depends on all earlier bars.
            WilliamsAD.setValue(Data.getPosition(), calc + WilliamsAD.getValue(Data.getPosition() - 1))
            Data.MoveNext()
        Next i
        Data.MoveFirst()
        ad = New Recordset
        ad.addField(WilliamsAD)
        WilliamsAccumulationDistribution = ad
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.WilliamsAccumultaionDistribution.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function VolumeOscillator(ByVal Data As Database, ByVal Volume As Field, ByVal ShortTerm As Integer, ByVal LongTerm As Integer, ByVal MAType As Integer, ByVal PointsOrPercent As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim VOLO As New Field
        Dim MAVG As New MovingAverage
        Dim MA1 As New Recordset, MA2 As New Recordset
        Dim i As Integer
        Dim iCount As Integer
        Dim fPeriod As Integer
        Dim calc As Double
        Dim vo As New Recordset
        Dim sAlias As String

        sAlias = Replace(VOLO_STRING, "$1", ShortTerm, 1, -1, CompareMethod.Binary)
        sAlias = Replace(sAlias, "$2", LongTerm, 1, -1, CompareMethod.Binary)
        sAlias = Replace(sAlias, "$3", PointsOrPercent, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()
        VOLO.initialize(iCount, AliasStr)
        ' MAType codes: 1 simple, 2 exponential, 3 time series, 4 variable, 5 triangular, 6
        ' weighted, 7 VIDYA with factor 0.65, 8 modified. Any other code leaves MA1 and MA2 as the
        ' empty Recordsets created above. The same table is repeated in the other indicators.
        Select Case MAType
            Case 1
                MA1 = MAVG.SimpleMovingAverage(Data, Volume, ShortTerm, 0, "MA1", False)
                MA2 = MAVG.SimpleMovingAverage(Data, Volume, LongTerm, 0, "MA2", False)
            Case 2
                MA1 = MAVG.ExponentialMovingAverage(Data, Volume, ShortTerm, 0, "MA1", False)
                MA2 = MAVG.ExponentialMovingAverage(Data, Volume, LongTerm, 0, "MA2", False)
            Case 3
                MA1 = MAVG.TimeSeriesMovingAverage(Data, Volume, ShortTerm, 0, "MA1", False)
                MA2 = MAVG.TimeSeriesMovingAverage(Data, Volume, LongTerm, 0, "MA2", False)
            Case 5
                MA1 = MAVG.TriangularMovingAverage(Data, Volume, ShortTerm, 0, "MA1", False)
                MA2 = MAVG.TriangularMovingAverage(Data, Volume, LongTerm, 0, "MA2", False)
            Case 4
                MA1 = MAVG.VariableMovingAverage(Data, Volume, ShortTerm, 0, "MA1", False)
                MA2 = MAVG.VariableMovingAverage(Data, Volume, LongTerm, 0, "MA2", False)
            Case 6
                MA1 = MAVG.WeightedMovingAverage(Data, Volume, ShortTerm, 0, "MA1", False)
                MA2 = MAVG.WeightedMovingAverage(Data, Volume, LongTerm, 0, "MA2", False)
            Case 7
                MA1 = MAVG.VIDYA(Data, Volume, ShortTerm, 0.65, 0, "MA1", False)
                MA2 = MAVG.VIDYA(Data, Volume, LongTerm, 0.65, 0, "MA2", False)
            Case 8
                MA1 = MAVG.ModifiedMovingAverage(Data, Volume, ShortTerm, 0, "MA1", 0, True)
                MA2 = MAVG.ModifiedMovingAverage(Data, Volume, LongTerm, 0, "MA2", 0, True)
        End Select
        ' Values are read at the cursor position but written at i, so the loop relies on the
        ' cursor being at record 1 when it starts and advancing once per pass.
        For i = 1 To iCount
            ' Mode 1 gives the difference in points. Mode 2 gives the percent of the long average:
            ' 1200 against 1000 gives 20. If the long average is not positive in mode 2, or the
            ' mode is neither 1 nor 2, calc keeps its previous value.
            If PointsOrPercent = 1 Then
                calc = MA1.getField("MA1").getValue(Data.getPosition()) - MA2.getField("MA2").getValue(Data.getPosition())
            ElseIf PointsOrPercent = 2 Then
                If MA2.getField("MA2").getValue(Data.getPosition()) > 0 Then calc = ((MA1.getField("MA1").getValue(Data.getPosition()) - MA2.getField("MA2").getValue(Data.getPosition())) / MA2.getField("MA2").getValue(Data.getPosition())) * 100.0
            End If
            VOLO.setValue(i, calc)
            Data.MoveNext()
        Next i

        Data.MoveFirst()
        vo.addField(VOLO)
        VolumeOscillator = vo
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.VolumeOscillator.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function ChaikinVolatility(ByVal Data As Database, ByVal OHLCV As Recordset, ByVal Periods As Integer, ByVal ROC As Integer, ByVal MAType As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim CVO As New Field
        Dim HL As Field
        Dim cvr As New Recordset
        Dim MAvg As New MovingAverage
        Dim PrevNum, CurNum As Double
        Dim i, HLID, idx As Integer
        Dim iCount As Integer
        Dim cvorec As New Recordset
        Dim sAlias As String
        Dim sResult As Double
        Dim fPeriod As Integer

        sAlias = Replace(CVO_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()
        CVO.initialize(iCount, AliasStr)
        HL = New Field
        HL.initialize(iCount, "HL")
        Data.MoveFirst()
        ' The range of each bar (high − low) is what gets averaged.
        For HLID = 1 To iCount
            HL.setValue(Data.getPosition(), OHLCV.getField("High").getValue(Data.getPosition()) - OHLCV.getField("Low").getValue(Data.getPosition()))
            Data.MoveNext()
        Next HLID
        Select Case MAType
            Case 1
                cvr = MAvg.SimpleMovingAverage(Data, HL, Periods, 0, "HLMA", False)
            Case 2
                cvr = MAvg.ExponentialMovingAverage(Data, HL, Periods, 0, "HLMA", False)
            Case 3
                cvr = MAvg.TimeSeriesMovingAverage(Data, HL, Periods, 0, "HLMA", False)
            Case 5
                cvr = MAvg.TriangularMovingAverage(Data, HL, Periods, 0, "HLMA", False)
            Case 4
                cvr = MAvg.VariableMovingAverage(Data, HL, Periods, 0, "HLMA", False)
            Case 6
                cvr = MAvg.WeightedMovingAverage(Data, HL, Periods, 0, "HLMA", False)
            Case 7
                cvr = MAvg.VIDYA(Data, HL, Periods, 0.65, 0, "HLMA", False)
            Case 8
                cvr = MAvg.ModifiedMovingAverage(Data, HL, Periods, 0, "HLMA", 0, True)
        End Select
        ' ROC-bar percent change of the averaged range, written at i. ((prev − cur) / prev) × −100
        ' equals (cur − prev) / prev × 100, so 2.0 rising to 2.5 gives 25. If either value is 0,
        ' sResult keeps its last value.
        fPeriod = (ROC + 1)
        Data.setPosition(fPeriod)
        For i = fPeriod To iCount
            PrevNum = cvr.getField("HLMA").getValue(Data.getPosition() - ROC)
            CurNum = cvr.getField("HLMA").getValue(Data.getPosition())
            If PrevNum <> 0 And CurNum <> 0 Then
                sResult = ((PrevNum - CurNum) / PrevNum) * -100.0
            End If
            CVO.setValue(i, sResult)
            Data.MoveNext()
        Next i

        ' The marked span depends on Periods even though the first computed bar is ROC + 1.
        For i = 0 To Periods
            CVO.setValue(i, NULL_VALUE)
        Next
        Data.MoveFirst()
        cvorec.addField(CVO)
        ChaikinVolatility = cvorec
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.ChaikinVolitlity.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function StochasticOscillator(ByVal Data As Database, ByVal OHLCV As Recordset, ByVal KPeriods As Integer, ByVal KSlowingPeriods As Integer, ByVal DPeriods As Integer, ByVal MAType As Integer) As Recordset
        Dim KLine, DLine, DSlow, DSlowLine As Field
        Dim ML As New MovingAverage
        Dim dd As Double
        Dim HH, LL As Double
        Dim i, Idx, iCount As Integer
        Dim KSMA As Double
        Dim stoo As New Recordset
        Dim sKAlias, sDAlias As String
        Dim maKS, maDS As Recordset
        Dim k As Double

        ' Both aliases embed KPeriods and DPeriods, so 14 and 3 give "STO.%K(14,3)" and
        ' "STO.%D(14,3)".
        sKAlias = Replace(STO_K_STRING, "$1", KPeriods, 1, -1, CompareMethod.Binary)
        sKAlias = Replace(sKAlias, "$2", DPeriods, 1, -1, CompareMethod.Binary)
        sDAlias = Replace(STO_D_STRING, "$1", KPeriods, 1, -1, CompareMethod.Binary)
        sDAlias = Replace(sDAlias, "$2", DPeriods, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        iCount = Data.getRecordCount()
        KLine = New Field
        DLine = New Field
        DSlow = New Field
        DSlowLine = New Field
        KLine.initialize(iCount, sKAlias)
        DLine.initialize(iCount, sDAlias)
        DSlow.initialize(iCount, sKAlias)
        DSlowLine.initialize(iCount, sDAlias)
        Data.setPosition(2)
        ' For each i, the scan runs over bars i − 1 down to i − KPeriods, skipping indices below
        ' 1, with HH starting at 0 and LL at 99999. %K uses the close of bar i − 1 and is stored
        ' in slot i − 1, so slot k describes the KPeriods bars ending at k. Example: HH 20, LL 10,
        ' close 18 gives 80. A window where HH equals LL gives 0.
        For i = 2 To iCount + 1
            If Data.getPosition() < iCount Then Data.setPosition(i)
            HH = 0
            LL = 99999
            For Idx = i - 1 To (i - KPeriods) Step -1
                If Idx >= 1 Then
                    Data.setPosition(Idx)
                    If OHLCV.getField("High").getValue(Data.getPosition()) > HH Then HH = OHLCV.getField("High").getValue(Data.getPosition())
                    If OHLCV.getField("Low").getValue(Data.getPosition()) < LL Then LL = OHLCV.getField("Low").getValue(Data.getPosition())
                End If
            Next Idx
            Data.setPosition(i)
            If HH <> LL Then
                If Data.getPosition() = 1 Then
                    k = ((OHLCV.getField("Close").getValue(Data.getPosition()) - LL) / (HH - LL)) * 100.0
                Else
                    k = ((OHLCV.getField("Close").getValue(Data.getPosition() - 1) - LL) / (HH - LL)) * 100.0
                End If
            Else
                k = 0
            End If
            KLine.setValue(i - 1, k)
            If Data.getPosition() < iCount Then
                Data.MoveNext()
            End If
        Next i

        If iCount > 0 Then
            KSMA = KLine.getValue(2 - 1)

            maKS = Nothing
            maDS = Nothing
            'KLine is %K, DLine is %D
            Select Case MAType
                Case 1
                    maKS = ML.SimpleMovingAverage(Data, KLine, DPeriods, 0, sDAlias, False)
                Case 2
                    maKS = ML.ExponentialMovingAverage(Data, KLine, DPeriods, 0, sDAlias, False)
                Case 3
                    maKS = ML.TimeSeriesMovingAverage(Data, KLine, DPeriods, 0, sDAlias, False)
                Case 5
                    maKS = ML.TriangularMovingAverage(Data, KLine, DPeriods, 0, sDAlias, False)
                Case 4
                    maKS = ML.VariableMovingAverage(Data, KLine, DPeriods, 0, sDAlias, False)
                Case 6
                    maKS = ML.WeightedMovingAverage(Data, KLine, DPeriods, 0, sDAlias, False)
                Case 7
                    maKS = ML.VIDYA(Data, KLine, DPeriods, 0.65, 0, sDAlias, False)
                Case 8
                    maKS = ML.ModifiedMovingAverage(Data, KLine, DPeriods, 0, sDAlias, 0, True)
            End Select
            DLine = maKS.getField(sDAlias)
            ' In slowing mode, %D is copied into DSlow and averaged again, also over DPeriods.
            ' KSlowingPeriods only switches this mode on and does not set a length.
            If KSlowingPeriods > 1 Then
                For i = 1 To iCount
                    DSlow.setValue(i, DLine.getValue(i))
                Next i
                Select Case MAType
                    Case 1
                        maDS = ML.SimpleMovingAverage(Data, DSlow, DPeriods, 0, sDAlias, False)
                    Case 2
                        maDS = ML.ExponentialMovingAverage(Data, DSlow, DPeriods, 0, sDAlias, False)
                    Case 3
                        maDS = ML.TimeSeriesMovingAverage(Data, DSlow, DPeriods, 0, sDAlias, False)
                    Case 5
                        maDS = ML.TriangularMovingAverage(Data, DSlow, DPeriods, 0, sDAlias, False)
                    Case 4
                        maDS = ML.VariableMovingAverage(Data, DSlow, DPeriods, 0, sDAlias, False)
                    Case 6
                        maDS = ML.WeightedMovingAverage(Data, DSlow, DPeriods, 0, sDAlias, False)
                    Case 7
                        maDS = ML.VIDYA(Data, DSlow, DPeriods, 0.65, 0, sDAlias, False)
                    Case 8
                        maDS = ML.ModifiedMovingAverage(Data, DSlow, DPeriods, 0, sDAlias, 3, False)
                End Select
                DSlowLine = maDS.getField(sDAlias)
            End If
        End If

        ' Slowing mode returns DSlow (the copied %D, carrying the %K alias) and its average.
        ' Otherwise it returns %K and %D. Only the first of the two columns gets its first
        ' DPeriods + 1 slots marked.
        If KSlowingPeriods > 1 Then
            For i = 0 To DPeriods
                DSlow.setValue(i, NULL_VALUE)
            Next
            stoo.addField(DSlow)
            stoo.addField(DSlowLine)
        Else
            For i = 0 To DPeriods
                KLine.setValue(i, NULL_VALUE)
            Next
            stoo.addField(KLine)
            stoo.addField(DLine)
        End If
        Data.MoveFirst()
        StochasticOscillator = stoo
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.StochasticOscillator.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function PriceOscillator(ByVal Data As Database, ByVal Source As Field, ByVal LongCycle As Integer, ByVal ShortCycle As Integer, ByVal MAType As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim Deal As New Field
        Dim MAvg As New MovingAverage
        Dim MA1 As Recordset = Nothing
        Dim MA2 As Recordset = Nothing
        Dim sResult As Double
        Dim idx, fPeriod, iCount As Integer
        Dim deal_f As Recordset
        Dim sAlias As String
        Dim i As Integer

        sAlias = Replace(PRO_STRING, "$1", LongCycle, 1, -1, CompareMethod.Binary)
        sAlias = Replace(sAlias, "$2", ShortCycle, 1, -1, CompareMethod.Binary)
        ' This check runs before the error handler is installed, so error 1015 reaches the caller
        ' unchanged instead of being turned into 1105.
        If (LongCycle <= ShortCycle) Then
            Err.Raise(1015, "PriceOscillator", "ShortCycle must be less than LongCycle")
            Return Nothing
        End If
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()
        Deal.initialize(iCount, AliasStr)

        Select Case MAType
            Case 1
                MA1 = MAvg.SimpleMovingAverage(Data, Source, LongCycle, 0, "MA", True)
                MA2 = MAvg.SimpleMovingAverage(Data, Source, ShortCycle, 0, "MA", True)
            Case 2
                MA1 = MAvg.ExponentialMovingAverage(Data, Source, LongCycle, 0, "MA", True)
                MA2 = MAvg.ExponentialMovingAverage(Data, Source, ShortCycle, 0, "MA", True)
            Case 3
                MA1 = MAvg.TimeSeriesMovingAverage(Data, Source, LongCycle, 0, "MA", True)
                MA2 = MAvg.TimeSeriesMovingAverage(Data, Source, ShortCycle, 0, "MA", True)
            Case 5
                MA1 = MAvg.TriangularMovingAverage(Data, Source, LongCycle, 0, "MA", True)
                MA2 = MAvg.TriangularMovingAverage(Data, Source, ShortCycle, 0, "MA", True)
            Case 4
                MA1 = MAvg.VariableMovingAverage(Data, Source, LongCycle, 0, "MA", True)
                MA2 = MAvg.VariableMovingAverage(Data, Source, ShortCycle, 0, "MA", True)
            Case 6
                MA1 = MAvg.WeightedMovingAverage(Data, Source, LongCycle, 0, "MA", True)
                MA2 = MAvg.WeightedMovingAverage(Data, Source, ShortCycle, 0, "MA", True)
            Case 7
                MA1 = MAvg.VIDYA(Data, Source, LongCycle, 0.65, 0, "MA", True)
                MA2 = MAvg.VIDYA(Data, Source, ShortCycle, 0.65, 0, "MA", True)
            Case 8
                MA1 = MAvg.ModifiedMovingAverage(Data, Source, LongCycle, 0, "MA", 0, True)
                MA2 = MAvg.ModifiedMovingAverage(Data, Source, ShortCycle, 0, "MA", 0, True)
        End Select

        ' Negative averages are clamped to 0 before the ratio is taken.
        For i = 0 To iCount
            If MA1.getValue("MA", i) < 0 Then MA1.setValue("MA", i, 0)
            If MA2.getValue("MA", i) < 0 Then MA2.setValue("MA", i, 0)
        Next

        ' The first computed bar is one past the larger cycle, which the check above guarantees is
        ' LongCycle.
        fPeriod = CInt(maxVal(LongCycle, ShortCycle) + 1)
        Data.setPosition(fPeriod)
        For idx = fPeriod To iCount
            ' Short average relative to long, in percent. A short average of 105 against a long
            ' one of 100 gives 5.
            sResult = ((MA2.getValue("MA", Data.getPosition()) - MA1.getValue("MA", Data.getPosition())) / MA1.getValue("MA", Data.getPosition())) * 100.0
            Deal.setValue(Data.getPosition(), sResult)
            Data.MoveNext()
        Next idx

        ' Slots 0..LongCycle are forced to NULL_VALUE.
        For idx = 0 To LongCycle
            Deal.setValue(idx, NULL_VALUE)
        Next
        Data.MoveFirst()
        deal_f = New Recordset
        deal_f.addField(Deal)
        PriceOscillator = deal_f
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.PriceOscillator.UnexpectedError", "An unexpected error has occured")
    End Function
    ''' <summary>
    ''' Returns the line, signal and histogram columns. The line is EMA(EMAPeriods2) minus
    ''' EMA(EMAPeriods1), so 101 and 100 give 1. The signal is the EMA of the line over
    ''' SignalPeriods, and the histogram is line minus signal. Negative price averages are clamped
    ''' to 0 before use.
    ''' </summary>
    Public Function MACD(ByVal Data As Database, ByVal OHLCV As Recordset, ByVal EMAPeriods1 As Integer, ByVal EMAPeriods2 As Integer, ByVal SignalPeriods As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim deal_fast As Recordset
        Dim deal_slow As Recordset
        Dim yahei As New Field
        Dim Signal As New Field
        Dim Diff As New Field
        Dim MAvg As New MovingAverage
        Dim sResult As Double
        Dim i, idx, Begin As Integer
        Dim iCount As Integer
        Dim macdRec As Recordset
        Dim SignalAlias, DiffAlias, yaheiAlias As String

        yaheiAlias = Replace(MACD_STRING, "$1", EMAPeriods1, 1, -1, CompareMethod.Binary)
        yaheiAlias = Replace(yaheiAlias, "$2", EMAPeriods2, 1, -1, CompareMethod.Binary)
        yaheiAlias = Replace(yaheiAlias, "$3", SignalPeriods, 1, -1, CompareMethod.Binary)
        SignalAlias = Replace(MACD_SIGNAL_STRING, "$1", EMAPeriods1, 1, -1, CompareMethod.Binary)
        SignalAlias = Replace(SignalAlias, "$2", EMAPeriods2, 1, -1, CompareMethod.Binary)
        SignalAlias = Replace(SignalAlias, "$3", SignalPeriods, 1, -1, CompareMethod.Binary)
        DiffAlias = Replace(MACD_HIST_STRING, "$1", EMAPeriods1, 1, -1, CompareMethod.Binary)
        DiffAlias = Replace(DiffAlias, "$2", EMAPeriods2, 1, -1, CompareMethod.Binary)
        DiffAlias = Replace(DiffAlias, "$3", SignalPeriods, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = yaheiAlias
        iCount = Data.getRecordCount()
        yahei.initialize(iCount, AliasStr)
        Signal.initialize(iCount, SignalAlias)
        Diff.initialize(iCount, DiffAlias)
        deal_fast = MAvg.ExponentialMovingAverage(Data, OHLCV.getField("Close"), EMAPeriods1, 0, "EMA", True)
        deal_slow = MAvg.ExponentialMovingAverage(Data, OHLCV.getField("Close"), EMAPeriods2, 0, "EMA", True)

        If EMAPeriods1 > EMAPeriods2 Then
            Begin = EMAPeriods1 + 1
        Else
            Begin = EMAPeriods2 + 1
        End If
        ' The line and histogram are filled from bar 1. Warm-up slots are marked afterwards only
        ' where their value is exactly 0.
        Begin = 1
        Data.setPosition(Begin)
        For i = 0 To iCount
            If deal_slow.getValue("EMA", i) < 0 Then deal_slow.setValue("EMA", i, 0)
            If deal_fast.getValue("EMA", i) < 0 Then deal_fast.setValue("EMA", i, 0)
        Next

        For idx = Begin To iCount
            sResult = deal_slow.getValue("EMA", Data.getPosition()) - deal_fast.getValue("EMA", Data.getPosition())
            yahei.setValue(Data.getPosition(), sResult)
            ' The cursor is capped at the record count, so on the last passes it stays on the
            ' final bar.
            If Data.getPosition() < Data.getRecordCount() Then Data.MoveNext()
        Next idx

        ' The signal line is the EMA of the MACD line. Sentinel slots from that average are set to
        ' 0 so the histogram subtraction never uses NULL_VALUE as a number.
        deal_fast = MAvg.ExponentialMovingAverage(Data, yahei, SignalPeriods, 0, "EMA", True)
        For i = 0 To iCount
            If deal_fast.getValue("EMA", i) = NULL_VALUE Then deal_fast.setValue("EMA", i, 0)
        Next

        Signal = deal_fast.getField("EMA")
        Signal.setName(SignalAlias)
        Data.setPosition(Begin)
        For idx = Begin To iCount
            ' Reads by idx but writes at the cursor position. Both start at Begin and move
            ' together until the cursor reaches the last record.
            Diff.setValue(Data.getPosition(), yahei.getValue(idx) - Signal.getValue(idx))
            If Data.getPosition() < Data.getRecordCount Then Data.MoveNext()
        Next idx

        ' Any exact 0 in any of the three columns, at any bar, becomes NULL_VALUE.
        For i = 0 To iCount
            If yahei.getValue(i) = 0 Then
                yahei.setValue(i, NULL_VALUE)
            End If
            If Signal.getValue(i) = 0 Then
                Signal.setValue(i, NULL_VALUE)
            End If
            If Diff.getValue(i) = 0 Then
                Diff.setValue(i, NULL_VALUE)
            End If
        Next
        Data.MoveFirst()
        macdRec = New Recordset
        macdRec.addField(yahei)
        macdRec.addField(Signal)
        macdRec.addField(Diff)
        MACD = macdRec
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.MACD.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function EaseOfMovement(ByVal Data As Database, ByVal OHLCV As Recordset, ByVal Periods As Integer, ByVal MAType As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim MAvg As New MovingAverage
        Dim Deal2 As Recordset = Nothing
        Dim box As Double
        Dim proAre As Double
        Dim Deal As Double
        Dim Deal3 As Recordset = Nothing
        Dim Deal4 As New Field
        Dim yu As Double
        Dim qu As Double
        Dim Begin, i As Integer
        Dim iCount As Integer
        Dim em As Recordset
        Dim sAlias As String

        sAlias = Replace(EOM_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()
        Deal4.initialize(iCount, AliasStr)
        Begin = 2
        Data.setPosition(Begin)
        For i = Begin To iCount
            ' The move of the bar's midpoint is (H + L) / 2 minus the previous bar's midpoint. The
            ' box ratio is volume / (H − L), and the raw value is move / box × 10000. Example:
            ' midpoint 11 after 10, volume 20000, range 2 gives box 10000, so 1 / 10000 × 10000 =
            ' 1. A bar with zero range writes 0.
            yu = ((OHLCV.getValue("High", Data.getPosition()) + OHLCV.getValue("Low", Data.getPosition())) / 2) - ((OHLCV.getValue("High", Data.getPosition() - 1) + OHLCV.getValue("Low", Data.getPosition() - 1)) / 2)
            qu = OHLCV.getValue("High", Data.getPosition()) - OHLCV.getValue("Low", Data.getPosition())
            If (qu <> 0) Then
                box = OHLCV.getValue("Volume", Data.getPosition()) / qu
                proAre = yu / box
            Else
                box = 0.0
                proAre = 0.0
            End If
            Deal4.setValue(Data.getPosition(), proAre * 10000.0)
            Data.MoveNext()
        Next i

        Select Case MAType
            Case 1
                Deal3 = MAvg.SimpleMovingAverage(Data, Deal4, Periods, 0, "MA", True)
            Case 2
                Deal3 = MAvg.ExponentialMovingAverage(Data, Deal4, Periods, 0, "MA", True)
            Case 3
                Deal3 = MAvg.TimeSeriesMovingAverage(Data, Deal4, Periods, 0, "MA", True)
            Case 5
                Deal3 = MAvg.TriangularMovingAverage(Data, Deal4, Periods, 0, "MA", True)
            Case 4
                Deal3 = MAvg.VariableMovingAverage(Data, Deal4, Periods, 0, "MA", True)
            Case 6
                Deal3 = MAvg.WeightedMovingAverage(Data, Deal4, Periods, 0, "MA", True)
            Case 7
                Deal3 = MAvg.VIDYA(Data, Deal4, Periods, 0.65, 0, "MA", True)
            Case 8
                Deal3 = MAvg.ModifiedMovingAverage(Data, Deal4, Periods, 0, "MA", 0, True)
        End Select
        ' The smoothed column replaces the raw values and takes the output alias. Its first
        ' Periods + 1 slots are then marked.
        Deal4 = Deal3.getField("MA")
        Deal4.setName(AliasStr)
        For i = 0 To Periods
            Deal4.setValue(i, NULL_VALUE)
        Next
        Data.MoveFirst()
        em = New Recordset
        em.addField(Deal4)
        EaseOfMovement = em
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.EaseOfMovement.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function DetrendedPriceOscillator(ByVal Data As Database, ByVal Source As Field, ByVal Periods As Integer, ByVal MAType As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim MAvg As New MovingAverage
        Dim MA As Recordset = Nothing
        Dim dopResult As New Field
        Dim fPeriod, i, iCount As Integer
        Dim dopRec As Recordset
        Dim sAlias As String

        sAlias = Replace(DPO_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()
        dopResult.initialize(iCount, AliasStr)
        Select Case MAType
            Case 1
                MA = MAvg.SimpleMovingAverage(Data, Source, Periods, 0, "MA", True)
            Case 2
                MA = MAvg.ExponentialMovingAverage(Data, Source, Periods, 0, "MA", True)
            Case 3
                MA = MAvg.TimeSeriesMovingAverage(Data, Source, Periods, 0, "MA", True)
            Case 5
                MA = MAvg.TriangularMovingAverage(Data, Source, Periods, 0, "MA", True)
            Case 4
                MA = MAvg.VariableMovingAverage(Data, Source, Periods, 0, "MA", True)
            Case 6
                MA = MAvg.WeightedMovingAverage(Data, Source, Periods, 0, "MA", True)
            Case 7
                MA = MAvg.VIDYA(Data, Source, Periods, 0.65, 0, "MA", True)
            Case 8
                MA = MAvg.ModifiedMovingAverage(Data, Source, Periods, 0, "MA", 0, True)
        End Select
        ' The cursor is placed at the first bar with a full window; the clamping loop below reads
        ' by index and does not move it.
        fPeriod = Periods + 1
        Data.setPosition(fPeriod)
        For i = 0 To iCount
            If MA.getValue("MA", i) < 0 Then
                MA.setValue("MA", i, 0)
            End If
        Next
        For i = fPeriod To iCount
            ' Subtracts the average from (Periods / 2 + 1) bars earlier. CInt rounds halves to
            ' even: with Periods 5 at bar 10, 10 − 3.5 = 6.5 rounds to 6, so the average at bar 6
            ' is used. With Periods 20 at bar 30, bar 19 is used.
            dopResult.setValue(Data.getPosition(), Source.getValue(Data.getPosition()) - MA.getValue("MA", CInt((Data.getPosition() - ((Periods / 2.0) + 1.0)))))
            Data.MoveNext()
        Next i

        ' Slots 0..Periods are forced to NULL_VALUE.
        For i = 0 To Periods
            dopResult.setValue(i, NULL_VALUE)
        Next
        Data.MoveFirst()
        dopRec = New Recordset
        dopRec.addField(dopResult)
        DetrendedPriceOscillator = dopRec
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.DetrendedPriceOscillator.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function AverageTrueRange(ByVal Data As Database, ByVal OHLCV As Recordset, ByVal Periods As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim tr_ma As New Recordset
        Dim tr As New Field
        Dim MAvg As New MovingAverage
        Dim idx, iCount As Integer
        Dim ma_rs As Recordset
        Dim sAlias As String

        sAlias = Replace(ATR_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = sAlias
        iCount = Data.getRecordCount()
        ' TrueRange is called with an empty alias so that its column is named "TR" and can be
        ' fetched by that name. The simple average's column "A" is then renamed to the output
        ' alias.
        tr = TrueRange(Data, OHLCV, "").getField("TR")
        tr_ma = MAvg.SimpleMovingAverage(Data, tr, Periods, 0, "A", True)
        tr = tr_ma.getField("A")
        tr.setName(AliasStr)

        ' Only slots up to Periods that are exactly 0 are marked.
        For idx = 0 To Periods
            If (tr.getValue(idx) = 0) Then
                tr.setValue(idx, NULL_VALUE)
            End If
        Next
        Data.MoveFirst()
        ma_rs = New Recordset
        ma_rs.addField(tr)
        AverageTrueRange = ma_rs
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.AverageTrueRange.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function TrueRange(ByVal Data As Database, ByVal OHLCV As Recordset, Optional ByVal AliasStr As String = "") As Recordset
        Dim i, idx As Integer
        Dim iCount As Integer
        Dim atr As Recordset
        Dim avtr As New Recordset
        Dim tr As New Field
        Dim hl As Double
        Dim hmc As Double
        Dim lmc As Double

        On Error GoTo L0
        If (AliasStr = "") Then AliasStr = "TR"
        iCount = Data.getRecordCount()
        tr.initialize(iCount, AliasStr)
        ' Starts at bar 2 because each range needs the previous close, so slot 1 is never written.
        ' Values are read by index, not by cursor. The result is the largest of high − low, |high
        ' − prior close| and |prior close − low|, with a floor of 0. Example: prior close 10, H12,
        ' L11 gives max(1, 2, 1) = 2.
        For i = 2 To iCount
            hl = OHLCV.getValue("High", i) - OHLCV.getValue("Low", i)
            hmc = Math.Abs(OHLCV.getValue("High", i) - OHLCV.getValue("Close", i - 1))
            lmc = Math.Abs(OHLCV.getValue("Close", i - 1) - OHLCV.getValue("Low", i))
            Dim trMaxVal As Double
            trMaxVal = 0
            If (hl > trMaxVal) Then trMaxVal = hl
            If (hmc > trMaxVal) Then trMaxVal = hmc
            If (lmc > trMaxVal) Then trMaxVal = lmc
            tr.setValue(i, trMaxVal)
        Next i

        tr.setName(AliasStr)
        Data.MoveFirst()
        avtr = New Recordset
        avtr.addField(tr)
        TrueRange = avtr
        Exit Function
L0:
        Err.Raise(1105, "Oscillator.TrueRange.UnexpectedError", "An unexpected error has occured")
    End Function
    Public Function DirectionalMovementSystem(ByVal Data As Database, ByVal OHLCV As Recordset, ByVal Periods As Integer) As Recordset
        Dim DX As New Field
        Dim ADX As New Field
        Dim PL As New Field
        Dim PL_MI As Recordset
        Dim ADX_F As New Recordset
        Dim ADXR As New Field
        Dim DX_P1_Array(1, 1) As Double
        Dim DX_P1_SM_Array() As Double
        Dim DI_DiffMax As Double
        Dim DiffLoop, Offset, AvgLoop, MIDeal, PLDeal As Double
        Dim ADXR_SUM, ADX_SUM, ADX_DiffMax As Double
        Dim ADX_i, ADX_SMBiggest, ADX_SMSmallest As Double
        Dim idx1, PMDM_SUM, NMDM_SUM As Double
        Dim INDX As Double
        Dim TR_SM, TR_SUM As Double
        Dim ADXR_1, ADXR_2, ADXR_3, DX_LOOP, DX_i, DX_Diff, DX_iSUM, ADXR_iSum As Double
        Dim idx2, ADXR_Ans As Double
        Dim start As Integer
        Dim yk As Integer
        Dim idx As Integer
        Dim iCount As Integer
        Dim sUpDMI, sDnDMI, sDIN, sDIP, sDX, sADXF, sADXR As String
        Dim UpDM As Object
        Dim DnDM As Object
        Dim HI As Object
        Dim LO As Object
        Dim MI_PART As Object
        Dim MI_Lower As Object
        Dim MI_Higher As Object
        Dim DUMMY As Object
        Dim UpDM_1 As Object
        Dim DnDM_1 As Object
        Dim PM_DM As Object
        Dim NM_DM As Object
        Dim PMDM_1 As Object
        Dim NMDM_1 As Object
        Dim PL_PART1 As Object
        Dim PlusDI As Object
        Dim MinusDI As Object
        Dim UpDM_DMI As New Field
        Dim DnDM_DMI As New Field
        Dim PL_DIP As New Field
        Dim PL_DIN As New Field
        Dim MAvg As New MovingAverage
        Dim DX_Diff_PL As Object
        Dim max As Object

        sUpDMI = Replace(ADX_UpDMI_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        sDnDMI = Replace(ADX_DnDMI_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        sDIN = Replace(ADX_DIN_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        sDIP = Replace(ADX_DIP_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        sDX = Replace(ADX_DX_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        sADXF = Replace(ADX_ADXF_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        sADXR = Replace(ADX_ADXR_STRING, "$", Periods, 1, -1, CompareMethod.Binary)
        iCount = Data.getRecordCount()
        idx = Periods

        UpDM_DMI.initialize(iCount, sUpDMI)
        DnDM_DMI.initialize(iCount, sDnDMI)
        PL_DIN.initialize(iCount, sDIN)
        PL_DIP.initialize(iCount, sDIP)
        DX.initialize(iCount, sDX)
        ADX.initialize(iCount, sADXF)
        ADX_F.addField(ADX)
        ADXR.initialize(iCount, sADXR)

        ' Output fields are built first, but no data, or fewer bars than Periods, returns Nothing.
        If (iCount = 0 Or iCount < idx) Then Return Nothing

        ' One row per pair of consecutive bars. Row r is built from bars r + 1 and r + 2 and
        ' describes bar r + 2. Column 0 holds the signed directional move and column 1 holds that
        ' bar's true range.
        ReDim DX_P1_Array(iCount - 2, 1)

        UpDM_1 = 0
        DnDM_1 = 0
        PMDM_1 = 0
        For yk = 1 To iCount - 1
            ' UpDM is the rise in high and DnDM is the drop in low. The larger one wins if it is
            ' positive: up moves are stored positive, down moves negative, and 0 otherwise.
            ' Example: highs 10 → 12 and lows 8 → 7 give up 2 and down 1, so +2 is stored.
            UpDM = OHLCV.getValue("High", yk + 1) - OHLCV.getValue("High", yk)
            DnDM = OHLCV.getValue("Low", yk) - OHLCV.getValue("Low", yk + 1)
            If UpDM > DnDM And UpDM > 0 Then
                PM_DM = UpDM
            ElseIf DnDM > UpDM And DnDM > 0 Then
                PM_DM = -DnDM
            Else
                PM_DM = 0
            End If
            ' LO becomes max(high, prior close) and MI_Lower becomes min(low, prior close), so
            ' MI_PART is the true range. Example: prior close 10, H12, L11 gives 12 − 10 = 2.
            HI = OHLCV.getValue("Close", yk)
            LO = OHLCV.getValue("High", yk + 1)
            MI_Lower = OHLCV.getValue("Low", yk + 1)
            If HI >= LO Then
                LO = HI
            End If
            If HI <= MI_Lower Then
                MI_Lower = HI
            End If
            MI_PART = LO - MI_Lower
            DX_P1_Array(yk - 1, 0) = PM_DM
            DX_P1_Array(yk - 1, 1) = MI_PART
        Next yk

        UpDM_1 = 0
        DnDM_1 = 0
        PMDM_1 = 0
        max = 0
        ' Starts at row Periods − 1 from zero totals. Each total is smoothed as X − X / Periods +
        ' new. With Periods 14, a total of 28 and a new value of 3 gives 28 − 2 + 3 = 29.
        For yk = (idx - 1) To UBound(DX_P1_Array)
            If DX_P1_Array(yk, 0) > 0.0 Then
                UpDM = DX_P1_Array(yk, 0)
            Else
                UpDM = 0
            End If
            UpDM_1 = UpDM_1 - (UpDM_1 / idx) + UpDM
            If DX_P1_Array(yk, 0) < 0.0 Then
                DnDM = Math.Abs(DX_P1_Array(yk, 0))
            Else
                DnDM = 0
            End If
            DnDM_1 = DnDM_1 - (DnDM_1 / idx) + DnDM
            MI_PART = DX_P1_Array(yk, 1)
            PMDM_1 = PMDM_1 - (PMDM_1 / idx) + MI_PART
            If PMDM_1 > 0 Then
                ' +DI and −DI are the smoothed up and down moves as percentages of the smoothed
                ' true range, rounded to 2 places and stored at row + 2, the bar the row
                ' describes.
                PlusDI = (UpDM_1 / PMDM_1) * 100
                MinusDI = (DnDM_1 / PMDM_1) * 100
            Else
                PlusDI = 0
                MinusDI = 0
            End If
            PL_DIP.setValue((yk + 2), Math.Round(PlusDI, 2))
            PL_DIN.setValue((yk + 2), Math.Round(MinusDI, 2))
            ' DX is the spread of the two ratios over their sum, times 100. When both smoothed
            ' moves are 0, DX is set to 100 instead.
            If (DnDM_1 = 0 And UpDM_1 = 0) Then
                DX_Diff_PL = 100
            Else
                DX_Diff_PL = Math.Abs(((UpDM_1 / PMDM_1) - (DnDM_1 / PMDM_1)) / ((UpDM_1 / PMDM_1) + (DnDM_1 / PMDM_1))) * 100
            End If
            ' ADX is a running mean of DX starting from 0: (previous × (Periods − 1) + DX) /
            ' Periods. With Periods 14, a previous 20 and DX 34 gives (260 + 34) / 14 = 21.
            max = ((max * (idx - 1)) + DX_Diff_PL) / idx
            ADX_F.setValue(sADXF, (yk + 2), Math.Round(max, 2))
            ADXR.setValue((yk + 2), Math.Round(max, 2))
        Next

        ' Slots that were never reached, and any exact 0, become NULL_VALUE in each returned
        ' column.
        For yk = 0 To iCount
            If ADX_F.getField(sADXF).getValue(yk) = 0 Then
                ADX_F.getField(sADXF).setValue(yk, NULL_VALUE)
            End If
        Next

        For yk = 0 To iCount
            If PL_DIN.getValue(yk) = 0 Then
                PL_DIN.setValue(yk, NULL_VALUE)
            End If
        Next

        For yk = 0 To iCount
            If PL_DIP.getValue(yk) = 0 Then
                PL_DIP.setValue(yk, NULL_VALUE)
            End If
        Next
        Data.MoveFirst()
        PL_MI = New Recordset
        ' Returns ADX, −DI and +DI, in that order.
        PL_MI.addField(ADX_F.getField(sADXF))
        PL_MI.addField(PL_DIN)
        PL_MI.addField(PL_DIP)
        DirectionalMovementSystem = PL_MI
    End Function
    Public Function VariableAccumulateDistribution(ByVal Data As Database, ByVal OHLCV As Recordset, ByVal Periods As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim i As Integer
        Dim vad_F As Field = New Field
        Dim vad As Field = New Field
        Dim hp, lp, cp, op As Single
        Dim idx, iCount As Integer
        Dim MAvg As New MovingAverage
        Dim DMAvg As Recordset
        Dim VAD_rs As New Recordset

        If AliasStr = "" Then AliasStr = "VAD"
        iCount = Data.getRecordCount()
        vad_F.initialize(iCount, "TEMP")
        vad.initialize(iCount, "VAD")
        ' Each bar contributes (close − open) / (high − low) × volume. Example: O10, C11, H12, L9,
        ' volume 300 gives 1 / 3 × 300 = 100. A bar with zero range contributes 0.
        For idx = 1 To iCount
            cp = OHLCV.getValue("Close", idx)
            op = OHLCV.getValue("Open", idx)
            hp = OHLCV.getValue("High", idx)
            lp = OHLCV.getValue("Low", idx)
            Dim sResult As Double
            If (hp - lp = 0) Then
                sResult = 0.0
            Else
                sResult = ((cp - op) / (hp - lp)) * OHLCV.getValue("Volume", idx)
            End If
            vad_F.setValue(idx, sResult)
        Next idx
        Data.MoveFirst()
        ' The raw series is smoothed with a simple average over Periods. Its column "A" is renamed
        ' to the alias, and no slots are marked NULL_VALUE.
        VAD_rs = MAvg.SimpleMovingAverage(Data, vad_F, Periods, 0, "A", True)
        vad = VAD_rs.getField("A")
        vad.setName(AliasStr)
        DMAvg = New Recordset
        DMAvg.addField(vad)
        VariableAccumulateDistribution = DMAvg
    End Function
    ''' <summary>
    ''' Acceleration as momentum of momentum: Periods1 first, then Periods2 on that result. Slots up
    ''' to the sum of the two periods become NULL_VALUE.
    ''' </summary>
    Public Function Accerelation(ByVal Data As Database, ByVal Source As Field, ByVal Periods1 As Integer, ByVal Periods2 As Integer, Optional ByVal AliasStr As String = "") As Recordset
        Dim acc_f As New Field
        Dim temp_f As New Field
        Dim compOsc As New Oscillator
        Dim iCount As Integer
        Dim acc As Recordset
        Dim sAlias As String
        Dim i As Integer

        Dim res As New Recordset

        sAlias = Replace(ACC_STRING, "$1", Periods1, 1, -1, CompareMethod.Binary)
        sAlias = Replace(sAlias, "$2", Periods2, 1, -1, CompareMethod.Binary)
        If AliasStr = "" Then
            AliasStr = sAlias
        End If

        iCount = Data.getRecordCount()
        acc_f.initialize(iCount, AliasStr)
        On Error GoTo L0
        ' The first pass is aliased "A" so that the second pass can fetch it by that name.
        ' Momentum returns the cursor to the first record, so the second call starts from a known
        ' position.
        res = compOsc.Momentum(Data, Source, Periods1, "A")

        res = compOsc.Momentum(Data, res.getField("A"), Periods2, AliasStr)
        acc_f.setName(AliasStr)
        acc_f = res.getField(AliasStr)

        ' The marked span is capped at iCount so that short data sets do not index past the last
        ' slot.
        For i = 0 To Math.Min(Periods1 + Periods2, iCount)
            acc_f.setValue(i, NULL_VALUE)
        Next i

        acc = New Recordset
        acc.addField(acc_f)
        Accerelation = acc
        Exit Function
L0:
        Err.Raise(1105, "Index.VariableAccumulateDistribution.UnexpectedError", "An unexpected error has occured")
    End Function
End Class
