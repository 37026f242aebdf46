''' <summary>
''' Computes Wilder's plus directional indicator (DI+) per bar from the High, Low and Close fields
''' of Rs. It follows the DI- calculation step for step, except that only dominant up moves feed the
''' smoothed DM. A full Calculate walks bars from index 1; in PartialRecords mode with a cached
''' field it redoes only the last bar, resuming from totals stored in CalculateValues. PrevDMSum and
''' PrevTR hold the state after the second-to-last bar, LastDMSum and LastTR after the last, so an
''' appended bar and a revised last bar each restart from the right point.
''' </summary>
Public Class TechnicalDIP
    Inherits Technical

    ''' <summary>
    ''' Names the output field and is the CalculateFields key that decides whether a partial run is
    ''' possible.
    ''' </summary>
    Public Const ADX_DIP_STRING As String = "DI+"

    ' ----------------------------------
    ' New Object Initialization 
    ' ----------------------------------
    Public Sub New()
        Name = "Directional Movement Index DI+"
        Symbol = "DIP"
        Group = Technical.GroupTypes.Oscillator

        ' Add Parameter 
        Dim P As New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(P)

        ' Add LineSerie
        Dim LS As LineSerie
        LS = New LineSerie(ADX_DIP_STRING, ColorTranslator.FromHtml("#C0FFC0"))
        LineSeries.Add(LS)

        ' Define Style
        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        ' Description
        Description = "The Welles Wilder's Directional Movement System contains five indicators; ADX, DI+, DI-, DX, AndAlso ADXR." + vbCrLf + "The ADX (Average Directional Movement Index) is an indicator of how much the market is trending, either up OrElse down: the higher the ADX line, the more the market is trending AndAlso the more suitable it becomes for a trend-following system. This indicator consists of two lines: DI+ AndAlso DI-, the first one being a measure of uptrend AndAlso the second one a measure of downtrend.Detailed information about this indicator AndAlso formulas can be found in Welles Wilder's book, New Concepts in Technical Trading Systems.The standard Directional Movement System draws a 14 period DI+ AndAlso a 14 period DI- in the same chart panel. ADX is also sometimes shown in the same chart panel."

        ' PRS Features
        UsingPRSTFEX = True

    End Sub


    ' ----------------------------------
    ' Calculation
    ' ----------------------------------
    Public Overrides Sub Calculate()
        Dim FName As String
        If FieldResult Is Nothing Then
            FName = ADX_DIP_STRING
        Else
            FName = FieldResult.Fieldname
        End If

        ' Load Settings
        Dim Db As Database
        Dim Rs As Recordset
        Db = Me.Db
        Rs = Me.Rs
        ' The period is the smoothing divisor and is compared with bar indexes to end the warm-up.
        Dim numdays As Single = Parameters(0).Value

        ' Set Display Name
        LineSeries(0).DisplayName = String.Format(".{0} {1}", ADX_DIP_STRING, getOptionalString())

        ' Define Variables
        Dim I, NumRecords As Integer
        Dim plusDM, minusDM, DM, smoothDMPlus, smoothDMMinus As Double
        ' Despite its name, smoothDMMinus carries the running smoothed +DM between bars. Together
        ' with atr it starts at 0 on a full pass.
        Dim tr, sum, atr, atrCurr, di, HighPrev, HighCurr, LowPrev, LowCurr, ClosePrev As Double

        ' Get Recordcount
        NumRecords = Db.GetRecordCount()

        ' Define Field Calculated
        plusDM = 0
        minusDM = 0
        Dim F As Field
        Dim ixStart As Integer

        ' Check Calculation Mode
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(ADX_DIP_STRING) Then
            ' Recalculate changed/added records only                
            F = Me.CalculateFields(ADX_DIP_STRING)
            ' A new bar was appended: add a NULL_VALUE slot so the field matches the record count,
            ' resume from the Last totals and roll them into Prev.
            If NumRecords <> F.Items.Count Then
                F.Items.Add(Technical.NULL_VALUE)
                smoothDMMinus = CalculateValues("LastDMSum")
                atr = CalculateValues("LastTR")

                ' Set prevsum 
                CalculateValues("PrevDMSum") = CalculateValues("LastDMSum")
                CalculateValues("PrevTR") = CalculateValues("LastTR")
            Else
                ' The last bar was revised: restart from the state before it, so its old
                ' contribution is not smoothed in twice.
                smoothDMMinus = CalculateValues("PrevDMSum")
                atr = CalculateValues("PrevTR")
            End If
            ' Only the final bar is recomputed; it still needs bar I - 1, so two or more records
            ' are required.
            ixStart = NumRecords - 1
        Else
            ' Full recalculate                
            ixStart = 1
            ' Index 0 has no prior bar and is left unwritten.
            F = New Field(ADX_DIP_STRING, NumRecords)
        End If

        ' Calculate figures
        For I = ixStart To NumRecords - 1
            'Calculate +DM and -DM 
            HighPrev = Rs.GetField("High").GetValue(I - 1)
            HighCurr = Rs.GetField("High").GetValue(I)
            LowPrev = Rs.GetField("Low").GetValue(I - 1)
            LowCurr = Rs.GetField("Low").GetValue(I)
            ClosePrev = Rs.GetField("Close").GetValue(I - 1)
            plusDM = HighCurr - HighPrev
            minusDM = LowPrev - LowCurr

            ' Only an up move larger than the down move counts. High 10 to 12 with Low 9 to 8
            ' gives plusDM 2 and minusDM 1, so DM = 2. A down-dominant move, a tie or an inside
            ' bar gives 0.
            If plusDM < 0 AndAlso minusDM < 0 Then
                DM = 0
            ElseIf plusDM = minusDM Then
                DM = 0
            ElseIf plusDM > minusDM Then
                DM = plusDM
            ElseIf minusDM > plusDM Then
                DM = 0
            End If

            ' Calculate smoothed DM 
            smoothDMPlus = (((smoothDMMinus * (numdays - 1)) + DM) / numdays)
            ' Wilder smoothing with 14 periods: a prior total of 0.5 and DM 2 give (0.5 * 13 + 2)
            ' / 14 ≈ 0.607.
            smoothDMMinus = smoothDMPlus
            ' Saving after the second-to-last bar lets a revised last bar be recomputed without a
            ' full pass.
            If I = NumRecords - 2 Then
                If Me.CalculateValues.ContainsKey("PrevDMSum") Then
                    Me.CalculateValues("PrevDMSum") = smoothDMMinus
                Else
                    Me.CalculateValues.Add("PrevDMSum", smoothDMMinus)
                End If
            End If

            ' Saving after the last bar lets the next appended bar continue the smoothing.
            If I = NumRecords - 1 Then
                If Me.CalculateValues.ContainsKey("LastDMSum") Then
                    Me.CalculateValues("LastDMSum") = smoothDMMinus
                Else
                    Me.CalculateValues.Add("LastDMSum", smoothDMMinus)
                End If
            End If

            ' Calculate TR and DI
            tr = HighCurr - LowCurr

            ' True range widens High - Low to cover a gap from the prior close. High 12, Low 11
            ' and prior Close 9 give 1, 3 and 2, so tr = 3.
            sum = Math.Abs(HighCurr - ClosePrev)

            If tr < sum Then
                tr = sum
            End If

            sum = Math.Abs(LowCurr - ClosePrev)
            If tr < sum Then
                tr = sum
            End If

            ' The range is smoothed with the same divisor, so +DM and range stay on one scale and
            ' their ratio gives the DI.
            atrCurr = (((atr * (numdays - 1)) + tr) / numdays)
            atr = atrCurr

            If I = NumRecords - 2 Then
                If Me.CalculateValues.ContainsKey("PrevTR") Then
                    Me.CalculateValues("PrevTR") = atr
                Else
                    Me.CalculateValues.Add("PrevTR", atr)
                End If
            End If

            If I = NumRecords - 1 Then
                If Me.CalculateValues.ContainsKey("LastTR") Then
                    Me.CalculateValues("LastTR") = atr
                Else
                    Me.CalculateValues.Add("LastTR", atr)
                End If
            End If

            ' Division guard for a zero range. Otherwise a smoothed +DM of 0.607 over a range of
            ' 2.0 gives DI ≈ 30.35.
            If atrCurr <> 0 Then
                di = 100 * (smoothDMPlus / atrCurr)
            Else
                di = 0
            End If

            ' Values before index numdays are suppressed while the smoothing settles from its zero
            ' start.
            If I >= numdays Then F.SetValue(I, di)

        Next

        ' Release Existing Recordset
        If Not Me.Result Is Nothing Then Me.Result.Dispose()

        ' Dataset Resulted
        Dim Rs1 As New Recordset
        Rs1.AddField(F)

        ' Save Field Calculated 
        If Me.CalculateFields.ContainsKey(ADX_DIP_STRING) Then
            ' A later PartialRecords call extends or overwrites this cached field.
            Me.CalculateFields(ADX_DIP_STRING) = F
        Else
            Me.CalculateFields.Add(ADX_DIP_STRING, F)
        End If

        ' Return calculation
        Me.Result = Rs1

    End Sub

End Class
