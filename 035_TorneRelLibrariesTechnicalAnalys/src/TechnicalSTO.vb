''' <summary>
''' Computes the stochastic oscillator as a %K line and a %D line from the high, low and close
''' sources. The constructor fixes the order of three parameters and two line series, and Calculate
''' reads both by index. Calculate takes one of two paths. The realtime-portal path walks the
''' database bar by bar with its own look-back loop. The other path is built from HHV, LLV and
''' moving-average technicals that it caches in CalculateTechnicals. Both output fields are stored
''' in CalculateFields under the %K and %D names, so a later PartialRecords run on the technicals
''' path can reuse them and recompute only the newest bar.
''' </summary>
Public Class TechnicalSTO
    Inherits Technical
    ''' <summary>
    ''' Field name of the first output and its CalculateFields key. It is also the name given to the
    ''' intermediate %K fields on the realtime path.
    ''' </summary>
    Public Const STO_K_STRING As String = "%K"
    ''' <summary>
    ''' Field name of the %D output and its CalculateFields key. Every moving-average helper below
    ''' is given an output field of this name, which is why their results are read back through it.
    ''' </summary>
    Public Const STO_D_STRING As String = "%D"


    Sub New()
        Me.Name = "Stochastics Oscillator"
        Me.Symbol = "STO"
        Me.Group = GroupTypes.Oscillator
        Me.MAType = MATypes.Simple

        Dim STO_K_parameter As Parameter
        Dim STO_D_parameter As Parameter

        ' Calculate reads parameters by position: index 0 is the high/low look-back, index 1 the
        ' slowing length and index 2 the %D averaging length, so this order must be kept.
        STO_K_parameter = New Parameter("%K Periods", 9, 65500, 1, 1)
        Me.Parameters.Add(STO_K_parameter)

        STO_K_parameter = New Parameter("%K Slowing", 3, 65500, 1, 1)
        Me.Parameters.Add(STO_K_parameter)

        STO_D_parameter = New Parameter("%D Periods", 3, 120, 1, 1)
        Me.Parameters.Add(STO_D_parameter)

        ' Series 0 is %K and series 1 is %D; Calculate sets their display names by these indexes.
        Dim STO_K_Line As LineSerie = New LineSerie(STO_K_STRING, System.Drawing.Color.Cyan)
        Me.LineSeries.Add(STO_K_Line)

        Dim STO_D_Line As LineSerie = New LineSerie(STO_D_STRING, System.Drawing.Color.Red)
        Me.LineSeries.Add(STO_D_Line)

        Me.LineSize = LineSizes.Thin

        Me.CreateOnDefaultPanel = False
        Me.Description = "The Stochastic Oscillator is a popular indicator that shows where a security’s price has closed in proportion to its closing price range over a specified period of time."

        Me.UsingPRSTFEX = True
        ' Makes the realtime-portal path in Calculate possible; that path runs only when
        ' EnabledRealtimePortalCalculation is also true.
        Me.SupportRealtimePortalCalculation = True
        Me.exceptUsing = False
        ' %K = ( (Current Close - Lowest Low) / (Highest High - Lowest Low) ) x 100
        ' The data used in the calculation can change to suit the trader; common lengths are 5, 9, 10, 14, 20, and 25 periods. 
        ' For full stochastic, %K is also smoothed 3 periods; this “slows” the %K and results in slow stochastic. 
    End Sub

    ''' <summary>
    ''' Fills %K and %D for the current database using one of two paths, then disposes the old
    ''' Result, publishes both fields and caches them. Any runtime error jumps to ErrHandle and is
    ''' replaced by error 1105.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim Db As Database
        Dim stoK, stoD As Decimal
        Dim parmValue, parmLenK, parmLenD As Single
        Dim kPercentTemp As Double
        Dim closeValue As Decimal
        Dim highField, lowField, closeField, kPercent As Field
        Dim highestHigh, lowestLow As Decimal
        Dim stoStart As Integer
        Dim i As Integer
        Dim lookBackPosition As Object
        Dim hhvTechnical, llvTechnical As Technical
        Dim smaRs As Recordset
        Dim smaKTechnical As Technical
        Dim kPercentField, smaDField As Field
        Dim maRs As Recordset
        Dim stringSource As String
        Dim j, k As Integer
        Dim maKField As Field
        Dim stringSum As String
        Dim dPercentField, maKField2 As Field

        stringSource = STO_K_STRING
        stringSum = STO_D_STRING

        On Error GoTo ErrHandle
        Db = Me.Db
        parmValue = Me.Parameters(0).Value
        parmLenK = Me.Parameters.Item(1).Value
        parmLenD = Me.Parameters.Item(2).Value

        Me.LineSeries(0).DisplayName = String.Format(".STO.{0} {1}", STO_K_STRING, Me.getOptionalString)
        Me.LineSeries(1).DisplayName = String.Format(".STO.{0} {1}", STO_D_STRING, Me.getOptionalString)

        Dim recordCount As Integer = Db.GetRecordCount

        highField = Me.GetFieldSource(SourceTypes.High)
        lowField = Me.GetFieldSource(SourceTypes.Low)
        closeField = Me.GetFieldSource(SourceTypes.Close)

        ' Realtime-portal path: moves the database cursor position by position and finds the range
        ' itself instead of using HHV/LLV technicals.
        If Me.SupportRealtimePortalCalculation AndAlso Me.EnabledRealtimePortalCalculation Then
            stoStart = 1
            Db.SetPosition(stoStart)
            kPercentField = New Field(stringSource, recordCount)
            smaDField = New Field(stringSum, recordCount)
            maKField = New Field(stringSource, recordCount)
            maKField2 = New Field(stringSum, recordCount)
            ' i runs from 1 to recordCount and each pass writes %K at index i - 1, so every result
            ' lands one slot back and index recordCount - 1 is the last one written.
            For i = stoStart To recordCount
                If Db.GetPosition < recordCount - 1 Then
                    Db.SetPosition(i)
                End If

                ' Seeds for the running maximum and minimum; the first in-range high above 0 and
                ' low below 99999 replace them.
                highestHigh = 0
                lowestLow = 99999

                ' Looks back over indexes i - 1 down to i - parmValue and skips negative ones, so
                ' early bars use fewer than parmValue bars. Example: parmValue 9 and i 3 cover
                ' indexes 2, 1 and 0 only.
                For lookBackPosition = i - 1 To i - parmValue Step -1
                    If lookBackPosition >= 0 Then
                        Db.SetPosition(lookBackPosition)
                        If highField.GetValue(Db.GetPosition) > highestHigh Then
                            highestHigh = highField.GetValue(Db.GetPosition)
                        End If
                        If lowField.GetValue(Db.GetPosition) < lowestLow Then
                            lowestLow = lowField.GetValue(Db.GetPosition)
                        End If
                    End If
                Next

                Db.SetPosition(i)

                ' A flat range gives %K 0 and avoids a division by zero. Otherwise the close one
                ' slot before the current position (or at 0 on the first bar) is placed in the
                ' range: close 15, low 10 and high 20 give (15 - 10) / (20 - 10) x 100 = 50.
                If highestHigh <> lowestLow Then
                    If Db.GetPosition = 0 Then
                        stoK = ((closeField.GetValue(Db.GetPosition) - lowestLow) / (highestHigh - lowestLow)) * 100
                    Else
                        stoK = ((closeField.GetValue(Db.GetPosition - 1) - lowestLow) / (highestHigh - lowestLow)) * 100
                    End If
                Else
                    stoK = 0
                End If

                kPercentField.SetValue(i - 1, stoK)

                ' Advances the cursor unless it already sits at recordCount; the next pass
                ' positions it again through SetPosition.
                If Db.GetPosition < recordCount Then
                    Db.MoveNext()
                End If
            Next

            If recordCount > 0 Then
                kPercentTemp = kPercentField.GetValue(stoStart - 1)
                ' %D is a moving average of %K over parmLenD bars of the chosen MAType. The
                ' helper's output field is named %D and is read back by that name.
                smaRs = GetMovingTechnical(CType(Me.MAType, MovingAverageType), Me.Db, kPercentField, parmLenD, 0, New Field(stringSum, recordCount), 0, Technical.CalculationModes.AllRecords, False, False, 0).Result
                smaDField = smaRs.GetField(STO_D_STRING)

                ' With slowing above 1 this path smooths twice. The first average is copied into
                ' maKField as the slowed %K, and that copy is averaged again into %D. parmLenK
                ' only decides whether this runs; both averages use the parmLenD length.
                If parmLenK > 1 Then
                    For p As Integer = 0 To recordCount - 1
                        maKField.SetValue(p, smaDField.GetValue(p))
                    Next

                    maRs = GetMovingTechnical(CType(Me.MAType, MovingAverageType), Me.Db, maKField, parmLenD, 0, New Field(stringSum, recordCount), 0, Technical.CalculationModes.AllRecords, False, False, 0).Result
                    maKField2 = maRs.GetField(STO_D_STRING)

                    ' Unless isSTO is set, the first few %D values are overwritten with a plain
                    ' mean of the last parmLenD slowed values. NULL_VALUE entries are skipped but
                    ' the sum is still divided by parmLenD. With parmLenD 3 and stoStart 1, j runs
                    ' from 2 to 4, so j - k never goes below 0.
                    If Not Me.isSTO Then
                        For j = parmLenD - 1 To stoStart + parmLenD
                            stoD = 0
                            For k = 0 To parmLenD - 1
                                If maKField.GetValue(j - k) <> NULL_VALUE Then
                                    stoD = stoD + maKField.GetValue(j - k)
                                End If
                            Next
                            maKField2.SetValue(j, stoD / parmLenD)
                        Next

                    End If

                End If
            End If

            ' Picks the published pair: the doubly smoothed fields when slowing is above 1,
            ' otherwise raw %K with its single average.
            If parmLenK > 1 Then
                kPercent = maKField
                dPercentField = maKField2
            Else
                kPercent = kPercentField
                dPercentField = smaDField
            End If
        Else
            ' Technicals path: HHV and LLV over parmValue bars give the highest high and lowest
            ' low for each index.
            hhvTechnical = Nothing
            Dim hhField As Field = Nothing

            ' In a PartialRecords run the cached HHV technical is reused and told to update
            ' incrementally. Otherwise a fresh one is calculated in its own default mode and
            ' cached under HHV for the next partial run.
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("HHV") Then
                hhvTechnical = Me.CalculateTechnicals("HHV")
                With hhvTechnical
                    .Db = Me.Db
                    .CustomFieldSource = highField
                    .Parameters.Item(0).Value = parmValue
                    .CalculateMode = CalculationModes.PartialRecords
                    .Calculate()
                End With
            Else
                hhvTechnical = New TechnicalHHV
                With hhvTechnical
                    .Db = Me.Db
                    .CustomFieldSource = highField
                    .Parameters.Item(0).Value = parmValue
                    .Calculate()
                End With

                If Me.CalculateTechnicals.ContainsKey("HHV") Then
                    Me.CalculateTechnicals("HHV") = hhvTechnical
                Else
                    Me.CalculateTechnicals.Add("HHV", hhvTechnical)
                End If
            End If

            hhField = hhvTechnical.Result.GetField("HHV")

            llvTechnical = Nothing
            Dim llField As Field = Nothing

            ' Same reuse-or-create rule as HHV, applied to the lows and cached under LLV.
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("LLV") Then
                llvTechnical = Me.CalculateTechnicals("LLV")
                With llvTechnical
                    .Db = Me.Db
                    .CustomFieldSource = lowField
                    .Parameters.Item(0).Value = parmValue
                    .CalculateMode = CalculationModes.PartialRecords
                    .Calculate()
                End With
            Else
                llvTechnical = New TechnicalLLV
                With llvTechnical
                    .Db = Me.Db
                    .CustomFieldSource = lowField
                    .Parameters.Item(0).Value = parmValue
                    .Calculate()
                End With

                If Me.CalculateTechnicals.ContainsKey("LLV") Then
                    Me.CalculateTechnicals("LLV") = llvTechnical
                Else
                    Me.CalculateTechnicals.Add("LLV", llvTechnical)
                End If
            End If

            llField = llvTechnical.Result.GetField("LLV")

            ' First index with enough history: parmValue - 1 + 1 + parmLenK, e.g. 9 - 1 + 1 + 3 =
            ' 12 with 9 periods and slowing 3. The loop below does not write indexes before it.
            stoStart = parmValue - 1 + 1 + parmLenK

            ' A cached %K field from an earlier run gains one NULL_VALUE slot when the database
            ' has grown, and then only the last index is recomputed.
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(stringSource) Then
                kPercent = Me.CalculateFields(stringSource)
                If recordCount <> kPercent.Items.Count Then
                    kPercent.Items.Add(NULL_VALUE)
                End If
                stoStart = recordCount - 1
            Else
                kPercent = New Field(stringSource, recordCount)
            End If

            ' %D follows the same rule. When recordCount is above 0 this field is replaced later
            ' by the moving-average result.
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(stringSum) Then
                dPercentField = Me.CalculateFields(stringSum)
                If recordCount <> dPercentField.Items.Count Then
                    dPercentField.Items.Add(NULL_VALUE)
                End If
                stoStart = recordCount - 1
            Else
                dPercentField = New Field(stringSum, recordCount)
            End If

            For i = stoStart To recordCount - 1
                highestHigh = hhField.GetValue(i)
                lowestLow = llField.GetValue(i)
                closeValue = closeField.GetValue(i)

                ' Raw %K per index from HHV, LLV and close at the same index; a zero range yields
                ' 0.
                If (highestHigh - lowestLow) <> 0 Then
                    stoK = ((closeValue - lowestLow) / (highestHigh - lowestLow)) * 100
                Else
                    stoK = 0
                End If

                kPercent.SetValue(i, stoK)
            Next

            ' Slowing rebuilds %K from simple averages over parmLenK bars of HHV, LLV and close,
            ' cached as MovingHH, MovingLL and MovingC. The rebuilt values replace the raw %K
            ' values written above.
            If parmLenK > 1 Then
                Dim maKFieldIndex As Field
                Dim maKFieldTechnical, slowMaTechnical, maDTechnical As Technical

                Dim maKRs, slowMaRs, maDRs As Recordset

                maKFieldIndex = closeField
                maKFieldTechnical = Nothing
                maKRs = Nothing
                ' A cached entry is reused only in PartialRecords mode and only when it is not
                ' Nothing. Its source is re-pointed at this run's field before it updates;
                ' MovingLL and MovingC follow the same rule.
                If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("MovingHH") AndAlso _
                    Not Me.CalculateTechnicals("MovingHH") Is Nothing Then

                    maKFieldTechnical = Me.CalculateTechnicals("MovingHH")
                    maKFieldTechnical.CalculateMode = CalculationModes.PartialRecords
                    maKFieldTechnical.Db = Me.Db
                    maKFieldTechnical.CustomFieldSource = hhField
                    maKFieldTechnical.Calculate()
                Else

                    ' Full run: a new simple average over parmLenK bars. Its output field is named
                    ' %D, which is why the loop below reads values with stringSum.
                    maKFieldTechnical = GetMovingTechnical(MovingAverageType.Simple, Me.Db, hhField, parmLenK, 0, New Field(stringSum, recordCount), 0, Technical.CalculationModes.AllRecords, False, False, 0)

                    If Me.CalculateTechnicals.ContainsKey("MovingHH") Then
                        Me.CalculateTechnicals("MovingHH") = maKFieldTechnical
                    Else
                        Me.CalculateTechnicals.Add("MovingHH", maKFieldTechnical)
                    End If
                End If
                maKRs = maKFieldTechnical.Result

                slowMaTechnical = Nothing
                slowMaRs = Nothing
                If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("MovingLL") AndAlso _
                   Not Me.CalculateTechnicals("MovingLL") Is Nothing Then

                    slowMaTechnical = Me.CalculateTechnicals("MovingLL")
                    slowMaTechnical.CalculateMode = CalculationModes.PartialRecords
                    slowMaTechnical.Db = Me.Db
                    slowMaTechnical.CustomFieldSource = llField
                    slowMaTechnical.Calculate()
                Else
                    slowMaTechnical = GetMovingTechnical(MovingAverageType.Simple, Me.Db, llField, parmLenK, 0, New Field(stringSum, recordCount), 0, Technical.CalculationModes.AllRecords, False, False, 0)

                    If Me.CalculateTechnicals.ContainsKey("MovingLL") Then
                        Me.CalculateTechnicals("MovingLL") = slowMaTechnical
                    Else
                        Me.CalculateTechnicals.Add("MovingLL", slowMaTechnical)
                    End If
                End If
                slowMaRs = slowMaTechnical.Result

                maDTechnical = Nothing
                maDRs = Nothing
                If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("MovingC") AndAlso _
                    Not Me.CalculateTechnicals("MovingC") Is Nothing Then
                    maDTechnical = Me.CalculateTechnicals("MovingC")
                    maDTechnical.CalculateMode = CalculationModes.PartialRecords
                    maDTechnical.Db = Me.Db
                    maDTechnical.CustomFieldSource = maKFieldIndex
                    maDTechnical.Calculate()
                Else
                    maDTechnical = GetMovingTechnical(MovingAverageType.Simple, Me.Db, maKFieldIndex, parmLenK, 0, New Field(stringSum, recordCount), 0, Technical.CalculationModes.AllRecords, False, False, 0)

                    If Me.CalculateTechnicals.ContainsKey("MovingC") Then
                        Me.CalculateTechnicals("MovingC") = maDTechnical
                    Else
                        Me.CalculateTechnicals.Add("MovingC", maDTechnical)
                    End If
                End If
                maDRs = maDTechnical.Result

                ' Same start index as before, e.g. 9 + (3 + 1) - 1 = 12.
                stoStart = parmValue + (parmLenK + 1) - 1

                If Me.CalculateMode = CalculationModes.PartialRecords Then
                    stoStart = recordCount - 1
                Else
                    ' A full run re-initializes the %K field to recordCount entries before writing
                    ' the slowed values. A partial run keeps the field and rewrites only the last
                    ' index.
                    kPercent.Initialize(recordCount)
                End If

                For i = stoStart To recordCount - 1

                    highestHigh = maKRs.GetValue(stringSum, i)

                    lowestLow = slowMaRs.GetValue(stringSum, i)
                    closeValue = maDRs.GetValue(stringSum, i)

                    ' Example: average high 20, average low 10 and average close 14 give (14 - 10)
                    ' / (20 - 10) x 100 = 40; equal averages give 0.
                    If highestHigh <> lowestLow Then
                        stoK = ((closeValue - lowestLow) / (highestHigh - lowestLow)) * 100

                    Else
                        stoK = 0
                    End If

                    kPercent.SetValue(i, stoK)
                Next
            End If

            If recordCount > 0 Then
                smaKTechnical = Nothing
                smaRs = Nothing

                ' %D is the MAType moving average of %K over parmLenD bars, cached as MovingPK.
                ' When recordCount is 0 this block is skipped and the %D field built earlier is
                ' published.
                If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("MovingPK") AndAlso _
                    Not Me.CalculateTechnicals("MovingPK") Is Nothing Then
                    smaKTechnical = Me.CalculateTechnicals("MovingPK")
                    smaKTechnical.CalculateMode = CalculationModes.PartialRecords
                    smaKTechnical.Db = Me.Db
                    smaKTechnical.CustomFieldSource = kPercent
                    smaKTechnical.Calculate()
                Else
                    smaKTechnical = GetMovingTechnical(CType(Me.MAType, MovingAverageType), Me.Db, kPercent, parmLenD, 0.65, New Field(stringSum, recordCount), 0, Technical.CalculationModes.AllRecords, False, False, 0)

                    If Me.CalculateTechnicals.ContainsKey("MovingPK") Then
                        Me.CalculateTechnicals("MovingPK") = smaKTechnical
                    Else
                        Me.CalculateTechnicals.Add("MovingPK", smaKTechnical)
                    End If
                End If

                smaRs = smaKTechnical.Result

                dPercentField = smaRs.GetField(stringSum)

            End If
        End If

        ' The previous Result is disposed before it is replaced.
        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        Dim returnRs As New Recordset

        returnRs.AddField(kPercent)
        returnRs.AddField(dPercentField)

        Me.UpdateFiledInfo(kPercent)
        Me.UpdateFiledInfo(dPercentField)

        ' Caching under %K and %D is what lets the next PartialRecords run find these fields and
        ' add only the newest bar.
        If Me.CalculateFields.ContainsKey(stringSource) Then
            Me.CalculateFields(stringSource) = kPercent
        Else
            Me.CalculateFields.Add(stringSource, kPercent)
        End If

        If Me.CalculateFields.ContainsKey(stringSum) Then
            Me.CalculateFields(stringSum) = dPercentField
        Else
            Me.CalculateFields.Add(stringSum, dPercentField)
        End If

        Me.Result = returnRs

        Exit Sub

ErrHandle:
        ' Any failure above surfaces as this single error 1105; the original error details are not
        ' passed on.
        Err.Raise(1105, "Oscillator.StochasticOscillator.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
