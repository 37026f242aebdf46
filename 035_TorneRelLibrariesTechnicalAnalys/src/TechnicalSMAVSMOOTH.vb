''' <summary>
''' Runs two passes. The first stores a rolling sum over Periods, not divided, under "Moving". The
''' second computes (prevSum - prevSum / Periods + value) / Periods, where prevSum is the first full
''' window's sum on its first step and the previous result times Periods after that. For example,
''' Periods 4, a previous sum of 40 and a value of 12 give (40 - 10 + 12) / 4 = 10.5.
''' </summary>
Public Class TechnicalSMAVSMOOTH
    Inherits Technical

    Public Const SMAV_STRING = "SMAV_SMOOTH"

    ''' <summary>
    ''' Calculate reads Periods at index 0 and Shifts at index 1.
    ''' </summary>
    Public Sub New()
        Me.Name = "Simple Moving Average Smooth"
        Me.Symbol = SMAV_STRING
        Me.Group = GroupTypes.MovingAverage
        Me.Source = SourceTypes.Close
        Dim tParameter As Parameter
        Dim tLineSerie As LineSerie

        tParameter = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(tParameter)
        tParameter = New Parameter("Shifts", 0, 65500, -65500, 1)
        Me.Parameters.Add(tParameter)

        tLineSerie = New LineSerie(SMAV_STRING, GetRandomColor)
        Me.LineSeries.Add(tLineSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True
        Me.Description = "The Smoothed Moving Average is similar to a simple moving average. However, in a smoothed moving average, rather than subtracting the oldest value the previous smoothed average value is subtracted."
        Me.UsingPRSTFEX = True
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub

    Overloads Overrides Sub Calculate()
        Try
            Dim tDB As Database
            Dim tFieldSource As Field
            Dim tFieldResult As Field
            Dim tFieldResultSmooth As Field
            Dim tPeriods As Single
            Dim tShift As Single
            Dim tResult As Recordset
            Dim tRecordCount As Integer
            Dim tStartRecord As Integer
            Dim tEndRecord As Integer
            Dim tSMAV As Double
            Dim tTotalSMAV As Double
            Dim i, s As Integer
            Dim tValue As Double
            Dim ptValue As Double

            Dim tFieldnameCalculateSMAV As String
            Dim tFieldnameCalculateSMAVSMOOTH As String
            Dim tResultSmoothNilai As Double
            Dim sum_ptValueSmooth As Double

            If Me.FieldResult Is Nothing Then
                ' Name of the first-pass field of raw window sums: Moving, unless a FieldResult is
                ' set.
                tFieldnameCalculateSMAV = "Moving"
            Else
                tFieldnameCalculateSMAV = Me.FieldResult.Fieldname
            End If

            If Me.FieldResult Is Nothing Then
                tFieldnameCalculateSMAVSMOOTH = SMAV_STRING
            Else
                tFieldnameCalculateSMAVSMOOTH = Me.FieldResult.Fieldname
            End If

            tDB = Db
            tPeriods = Parameters(0).Value
            tShift = Parameters(1).Value
            tFieldSource = FieldSource
            ' Forcing AllRecords makes every call rebuild both fields from the first full window,
            ' whatever mode the caller set.
            Me.CalculateMode = CalculationModes.AllRecords

            LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", SMAV_STRING, GetStringShortSource(tFieldSource.Fieldname), tPeriods, getOptionalString)

            ' With a signal price in FutureMode, both fields hold one record more than the source.
            If LastSignalPrice <> 0 AndAlso Me.SignalPriceMode = SignalPriceModes.FutureMode Then
                tRecordCount = tFieldSource.GetRecordCount + 1
            Else
                tRecordCount = tFieldSource.GetRecordCount
            End If

            tStartRecord = GetStartRecord(tFieldSource)

            'Calculate Shifting
            If tPeriods > 1 Then
                ' This record holds the first raw sum; a start of 0 and Periods 14 give record 13.
                tEndRecord = tStartRecord + tPeriods - 1
            Else
                tEndRecord = tStartRecord
            End If
            Dim tValueZero As Double
            tValueZero = 0
            ptValue = 0

            Dim t_selisih As Integer
            ' The last index is always tRecordCount - 1. In FutureMode with a signal price, that
            ' is the extra record past the source.
            t_selisih = tRecordCount - 1

            'Create SMAV field
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(tFieldnameCalculateSMAV) Then
                tFieldResult = CalculateFields(tFieldnameCalculateSMAV)
                If Not tRecordCount = tFieldResult.Items.Count Then
                    tFieldResult.Items.Add(ToString(NULL_VALUE))
                End If
                tEndRecord = t_selisih
            Else
                tFieldResult = New Field(tFieldnameCalculateSMAV, tRecordCount)
            End If
            tDB.SetPosition(tEndRecord)

            For z = tEndRecord To t_selisih
                tTotalSMAV = 0
                ' A null last source value with no signal price skips the record and leaves it
                ' null.
                If tFieldSource.GetValue(z) = NULL_VALUE AndAlso z = t_selisih AndAlso LastSignalPrice = 0 Then
                    ptValue = tFieldSource.GetValue(z)
                Else
                    For i = 1 To tPeriods
                        ' The window walks backwards from z. Only its newest value in the last
                        ' window is replaced by the signal price, and nulls take the last non-null
                        ' value read.
                        If LastSignalPrice <> 0 AndAlso i = 1 AndAlso z = t_selisih Then
                            ptValue = Convert.ToDouble(LastSignalPrice)
                        Else
                            ptValue = tFieldSource.GetValue(tDB.GetPosition)
                        End If

                        If Not ptValue = NULL_VALUE Then
                            tValueZero = ptValue
                        Else
                            ptValue = tValueZero
                        End If
                        tTotalSMAV = tTotalSMAV + ptValue
                        ' The cursor never goes before tStartRecord, so a short window repeats the
                        ' start value.
                        If tDB.GetPosition > tStartRecord Then
                            tDB.MovePrevious()
                        End If
                    Next

                    If CalculateValues.ContainsKey("Recordcount") Then
                        CalculateValues("Recordcount") = tRecordCount
                    Else
                        CalculateValues.Add("Recordcount", tRecordCount)
                    End If

                    ' The window walk moved the cursor backwards, so it is put back on z before
                    ' writing the sum.
                    tDB.SetPosition(z)

                    ' The raw sum is kept because the smoothing pass derives its first previous
                    ' average from it.
                    tSMAV = tTotalSMAV

                    If tDB.GetPosition >= 0 AndAlso tDB.GetPosition <= t_selisih Then
                        If Me.IsNotNullResult = False AndAlso Not tSMAV = NULL_VALUE Then
                            Me.IsNotNullResult = True
                        End If
                        tFieldResult.SetValue(Me.Db.GetPosition, CDbl(tSMAV))
                    End If
                    tDB.MoveNext()
                End If
            Next

            If CalculateFields.ContainsKey(tFieldResult.Fieldname) Then
                CalculateFields.Item(tFieldResult.Fieldname) = tFieldResult
            Else
                CalculateFields.Add(tFieldResult.Fieldname, tFieldResult)
            End If

            ' For now this refers to the raw-sum field, which the second pass reads at its first
            ' step.
            tFieldResultSmooth = tFieldResult

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(tFieldnameCalculateSMAVSMOOTH) Then
                tFieldResult = CalculateFields(tFieldnameCalculateSMAVSMOOTH)
                If Not tRecordCount = tFieldResult.Items.Count Then
                    tFieldResult.Items.Add(ToString(NULL_VALUE))
                End If
                tEndRecord = t_selisih
            Else
                ' Records up to and including the first full window stay null in the smoothed
                ' field.
                tFieldResult = New Field(tFieldnameCalculateSMAVSMOOTH, tRecordCount)
            End If

            tResultSmoothNilai = 0
            sum_ptValueSmooth = 0
            ' Each step also sets the cursor to z before writing, so writes land on the record
            ' being computed.
            tDB.SetPosition(tEndRecord)

            ' The pass starts one record after the first full window because its first step reads
            ' the sum at z - 1.
            For z = (tEndRecord + 1) To t_selisih
                tTotalSMAV = 0

                If tFieldSource.GetValue(z) = NULL_VALUE AndAlso z = t_selisih AndAlso LastSignalPrice = 0 Then
                    ptValue = tFieldSource.GetValue(z)
                Else
                    ' The first step takes the sum at z - 1 from the first-pass field, and each
                    ' later step the previous smoothed average times Periods. The current value is
                    ' read from the source, or is LastSignalPrice at the final record; a null value
                    ' takes the previous average.
                    If z = tEndRecord + 1 Then
                        sum_ptValueSmooth = tFieldResultSmooth.Items(z - 1)
                    Else
                        ' tSMAV still holds the previous step's result, so multiplying by Periods
                        ' rebuilds a sum: 10.5 with Periods 4 gives 42.
                        sum_ptValueSmooth = tSMAV * tPeriods
                    End If
                    ' The previous average is the rebuilt sum divided by Periods.
                    tResultSmoothNilai = sum_ptValueSmooth / tPeriods
                    If LastSignalPrice <> 0 AndAlso z = t_selisih Then
                        ptValue = Convert.ToDouble(LastSignalPrice)
                    Else
                        ptValue = tFieldSource.GetValue(z)
                    End If
                    If ptValue = NULL_VALUE Then
                        ptValue = tResultSmoothNilai
                    End If
                    ' Worked: a sum of 42, an average of 10.5, a value of 14 and Periods 4 give
                    ' (42 - 10.5 + 14) / 4 = 11.375. A null value replaced by the average gives (S
                    ' - S/P + S/P) / P = S/P, so the average carries forward unchanged.
                    tSMAV = ((sum_ptValueSmooth - tResultSmoothNilai) + ptValue) / tPeriods

                    If CalculateValues.ContainsKey("Recordcount") Then
                        CalculateValues("Recordcount") = tRecordCount
                    Else
                        CalculateValues.Add("Recordcount", tRecordCount)
                    End If

                    tDB.SetPosition(z)

                    If tDB.GetPosition >= 0 AndAlso tDB.GetPosition <= t_selisih Then
                        If Me.IsNotNullResult = False AndAlso Not tSMAV = NULL_VALUE Then
                            Me.IsNotNullResult = True
                        End If
                        tFieldResult.SetValue(Me.Db.GetPosition, CDbl(tSMAV))
                    End If
                    tDB.MoveNext()
                End If
            Next

            If CalculateFields.ContainsKey(tFieldResult.Fieldname) Then
                CalculateFields.Item(tFieldResult.Fieldname) = tFieldResult
            Else
                CalculateFields.Add(tFieldResult.Fieldname, tFieldResult)
            End If

            ' From here this is the smoothed field; only it goes into Result, while the raw-sum
            ' field stays in CalculateFields.
            tFieldResultSmooth = tFieldResult

            If Not tShift = 0 Then
                ReplaceShift(tFieldResultSmooth, tShift)
            End If

            If Not Result Is Nothing Then
                Result.Dispose()
                Result = Nothing
            End If
            tResult = New Recordset
            tResult.AddField(tFieldResultSmooth)
            UpdateFiledInfo(tFieldResultSmooth)
            Result = tResult
        Catch ex As Exception
            ' The exception is rethrown to the caller with its original stack.
            Throw
        End Try
    End Sub
End Class
