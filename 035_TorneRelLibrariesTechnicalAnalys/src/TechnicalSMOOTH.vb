' Computes a smoothed moving average of the source field in four chained passes over the database
' cursor, all inside one Calculate call. The first pass stores running window sums of the source.
' The second turns each sum into a smoothed value by taking out one average and adding the current
' price. The third sums windows of that smoothed series, and the fourth applies the second pass's
' step to those sums, again with the current source price. Each pass reads the field the pass
' before it wrote, so their order cannot change, and the fourth field, shifted if asked, becomes
' the single result field.
Imports TorneRel.Libraries.Instrument
Imports TorneRel.Libraries.Security

''' <summary>
''' Determining the Moving Average Smooth
''' </summary>
Public Class TechnicalSMOOTH : Inherits Technical
    ''' <summary>
    ''' Symbol of the fourth-pass field when no FieldResult is set; SMAV_STRING names the
    ''' second-pass field and is also the indicator's symbol and line series name.
    ''' </summary>
    Public Const SMAV_STRING As String = "SMOOTH"
    Public Const SMAV_STRING2 As String = "SMOOTH2"

    Sub New()
        Me.Name = "Moving Average Smooth"
        Me.Symbol = SMAV_STRING
        Me.Group = GroupTypes.MovingAverage
        Me.Source = SourceTypes.Close

        ' Calculate reads the parameters by position, index 0 as the window length and index 1 as
        ' the shift, so the order of the two Add calls below must stay as it is.
        Dim param As Parameter
        Dim ls As LineSerie

        '  Setup Parameters

        param = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(param)

        param = New Parameter("Shifts", 0, 65500, -65500, 1)
        Me.Parameters.Add(param)

        ' Setup OK Parameter

        ls = New LineSerie(SMAV_STRING, Technical.GetRandomColor())
        Me.LineSeries.Add(ls)
        Me.LineSize = LineSizes.Thin

        ' The line is drawn on the active panel rather than the default one, and only as an
        ' overlay on another series.
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True

        Description = "The Smoothed Moving Average is similar to a simple moving average. However, in a " _
                    & "smoothed moving average, rather than subtracting the oldest value the previous smoothed average value is subtracted."

        Me.UsingPRSTFEX = True
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub

    'Calculate the smoothed moving average
    Public Overrides Sub Calculate()
        ' Any exception is passed on to the caller. A failure before the old result is
        ' disposed leaves that result in place.
        Try
            Dim smooth As Double
            Dim StartDate As Integer
            Dim tmp As Double
            Dim movAverage1 As Double
            Dim movAverage2 As Double
            Dim aCount As Integer
            Dim PeriodCount As Integer
            Dim item As Integer
            Dim rs As Recordset
            Dim shift As Single
            Dim rsItem As Field
            Dim i As Integer
            Dim start As Integer
            Dim S1 As String
            Dim S2 As String
            Dim S3 As String
            Dim S4 As String
            Dim tmpValue As Double
            Dim data As Double
            ' With no FieldResult the four fields get distinct names; with one, all four share its
            ' Fieldname, so the stores into CalculateFields at the end use the same key and the
            ' last one made is the one kept.
            If FieldResult Is Nothing Then
                S1 = "Moving"
            Else
                S1 = FieldResult.Fieldname
            End If
            If FieldResult Is Nothing Then
                S2 = "Moving2"
            Else
                S2 = FieldResult.Fieldname
            End If
            If FieldResult Is Nothing Then
                S3 = SMAV_STRING
            Else
                S3 = FieldResult.Fieldname
            End If
            If FieldResult Is Nothing Then
                S4 = SMAV_STRING2
            Else
                S4 = FieldResult.Fieldname
            End If

            Dim db As Database = Me.Db
            ' Both values are Single; the window loops convert period with CInt, while the
            ' smoothing formulas divide by it directly.
            Dim period As Single = Me.Parameters(0).Value
            Dim shiftValue As Single = Me.Parameters(1).Value
            Dim FieldSource As Field = Me.FieldSource

            ' This is set before the PartialRecords checks below, so, as read back here, those
            ' checks fail and each pass builds a fresh field of aCount slots.
            Me.CalculateMode = CalculationModes.AllRecords

            Me.LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", SMAV_STRING, GetStringShortSource(FieldSource.Fieldname), period, _
                                                         getOptionalString())

            ' In future mode with a signal price, one slot is added past the last record to hold
            ' the value computed from that price, and start then points at that extra slot.
            If Me.LastSignalPrice <> 0 AndAlso _
            Me.SignalPriceMode = SignalPriceModes.FutureMode Then
                aCount = FieldSource.GetRecordCount() + 1
            Else
                aCount = FieldSource.GetRecordCount()
            End If
            StartDate = GetStartRecord(FieldSource)
            ' PeriodCount is the first index whose window is full: StartDate 5 and period 14 give
            ' 18, covering records 5 through 18.
            If period > 1 Then
                PeriodCount = StartDate + period - 1
            Else
                PeriodCount = StartDate
            End If
            movAverage1 = 0
            tmpValue = 0
            ' start is the last slot index and the upper bound of every pass.
            start = aCount - 1

            Dim rsItem1 As Field = Nothing
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso
               Me.CalculateFields.ContainsKey(S1) Then
                rsItem1 = Me.CalculateFields(S1)
                If aCount <> rsItem1.Items.Count Then
                    rsItem1.Items.Add(NULL_VALUE)
                End If
                PeriodCount = start
            Else
                rsItem1 = New Field(S1, aCount)
            End If
            ' The cursor starts on the first window end; each iteration walks it back through the
            ' window, resets it to item and steps forward, so it enters the next iteration on item
            ' + 1.
            db.SetPosition(PeriodCount)
            ' Pass 1 stores the undivided sum of the period values ending at item: period 3 over
            ' 10, 11, 12, 13 with StartDate 0 gives 33 at index 2 and 36 at index 3.
            For item = PeriodCount To start
                data = 0
                ' A null last slot with no signal price is left unwritten, and the cursor stays
                ' put because this is the final iteration.
                If FieldSource.GetValue(item) = NULL_VALUE AndAlso
                item = start AndAlso
                Me.LastSignalPrice = 0 Then
                    tmpValue = FieldSource.GetValue(item)
                Else
                    For i = 1 To CInt(period)
                        ' Only the newest value of the final window is replaced by the signal
                        ' price; the older values in that window still come from the source.
                        If Me.LastSignalPrice <> 0 AndAlso _
                            i = 1 AndAlso
                            item = start Then
                            tmpValue = CDbl(Me.LastSignalPrice)
                        Else
                            tmpValue = FieldSource.GetValue(db.GetPosition())

                        End If
                        ' A null takes the most recent non-null value read, carried in movAverage1
                        ' across windows; before any has been read it counts as 0.
                        If tmpValue <> NULL_VALUE Then
                            movAverage1 = tmpValue
                        Else
                            tmpValue = movAverage1
                        End If
                        data = data + tmpValue
                        ' The cursor never moves below StartDate, so a window reaching past it
                        ' reads the StartDate value again instead of earlier records.
                        If (db.GetPosition() > StartDate) Then
                            db.MovePrevious()
                        End If
                    Next
                    ' Recordcount is rewritten on every iteration with the same aCount, so
                    ' afterwards it holds the slot count, including any future slot.
                    If CalculateValues.ContainsKey("Recordcount") Then
                        CalculateValues("Recordcount") = CDbl(aCount)
                    Else
                        CalculateValues.Add("Recordcount", CDbl(aCount))
                    End If

                    db.SetPosition(item)
                    smooth = data
                    If db.GetPosition() >= 0 AndAlso _
                        db.GetPosition() <= start Then

                        ' This method only ever raises IsNotNullResult, so it stays True once any
                        ' pass writes a non-null value.
                        If IsNotNullResult = False AndAlso smooth <> NULL_VALUE Then
                            IsNotNullResult = True
                        End If
                        rsItem1.SetValue(Me.Db.GetPosition(), smooth)
                    End If
                    db.MoveNext()
                End If
            Next
            ' The pass 1 sums are stored under S1; the pass 3 sums built below are kept only in a
            ' local field.
            If Me.CalculateFields.ContainsKey(rsItem1.Fieldname) Then
                Me.CalculateFields(rsItem1.Fieldname) = rsItem1
            Else
                Me.CalculateFields.Add(rsItem1.Fieldname, rsItem1)
            End If

            Dim invest As Field = rsItem1
            Dim rsMovingAverange1 As Field
            rsMovingAverange1 = Nothing
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            Me.CalculateFields.ContainsKey(S3) Then
                rsMovingAverange1 = Me.CalculateFields(S3)
                If aCount <> rsMovingAverange1.Items.Count Then
                    rsMovingAverange1.Items.Add(NULL_VALUE)

                End If
                PeriodCount = start

            Else
                rsMovingAverange1 = New Field(S3, aCount)

            End If
            tmp = 0
            movAverage2 = 0
            db.SetPosition(PeriodCount)
            ' Pass 2 begins two past the first window end and reads the pass 1 sum at item - 1.
            ' With period 3 over 10 to 14, item 4 uses 36: 36 / 3 = 12 is taken out, 14 is added,
            ' and (36 - 12 + 14) / 3 gives about 12.67.
            For item = PeriodCount + 2 To start
                data = 0
                ' As in pass 1, a null last slot with no signal price is left unwritten.
                If FieldSource.GetValue(item) = NULL_VALUE AndAlso _
                item = start AndAlso _
                        Me.LastSignalPrice = 0 Then
                    tmpValue = FieldSource.GetValue(item)
                Else
                    movAverage2 = rsItem1.Items(item - 1)
                    tmp = movAverage2 / period
                    ' The signal price stands for the last slot, and a null value takes tmp.
                    tmpValue = FieldSource.GetValue(item)
                    If Me.LastSignalPrice <> 0 AndAlso item = start Then tmpValue = CDbl(Me.LastSignalPrice)
                    If tmpValue = NULL_VALUE Then tmpValue = tmp
                    smooth = (movAverage2 - tmp + tmpValue) / period
                    If CalculateValues.ContainsKey("Recordcount") Then
                        CalculateValues("Recordcount") = CDbl(aCount)
                    Else
                        CalculateValues.Add("Recordcount", CDbl(aCount))
                    End If

                    ' The cursor is moved here only to place the write; this pass reads the sums
                    ' by index, not through the cursor.
                    db.SetPosition(item)

                    If db.GetPosition() >= 0 AndAlso _
                        db.GetPosition() <= start Then

                        If IsNotNullResult = False AndAlso smooth <> NULL_VALUE Then
                            IsNotNullResult = True
                        End If
                        rsMovingAverange1.SetValue(Me.Db.GetPosition(), smooth)
                    End If
                    db.MoveNext()
                End If
            Next

            Dim rsMovingAverange2 As Field
            rsMovingAverange2 = Nothing
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            Me.CalculateFields.ContainsKey(S2) Then
                rsMovingAverange2 = Me.CalculateFields(S2)
                If aCount <> rsItem1.Items.Count Then
                    rsMovingAverange2.Items.Add(NULL_VALUE)

                End If
                PeriodCount = start

            Else
                rsMovingAverange2 = New Field(S2, aCount)

            End If
            ' This window pass starts one past PeriodCount, offset from StartDate, and sums
            ' the second field.
            movAverage1 = 0
            db.SetPosition(PeriodCount + 1)
            ' Pass 3 reads pass 2 values through the cursor window by window, with the same carry
            ' of the last non-null value, which starts again from 0 because movAverage1 was just
            ' reset.
            For item = PeriodCount + 1 To start
                data = 0
                ' Here the null test for the last slot reads the smoothed field, while passes 2
                ' and 4 test the source.
                If rsMovingAverange1.GetValue(item) = NULL_VALUE AndAlso _
                item = start AndAlso _
                        Me.LastSignalPrice = 0 Then
                    tmpValue = rsMovingAverange1.GetValue(item)
                Else
                    For i = 1 To CInt(period)
                        If Me.LastSignalPrice <> 0 AndAlso _
                            i = 1 AndAlso _
                            item = start Then
                            tmpValue = CDbl(Me.LastSignalPrice)
                        Else
                            tmpValue = rsMovingAverange1.GetValue(db.GetPosition())

                        End If
                        If tmpValue <> NULL_VALUE Then
                            movAverage1 = tmpValue
                        Else
                            tmpValue = movAverage1
                        End If
                        data = data + tmpValue
                        If (db.GetPosition() > StartDate) Then
                            db.MovePrevious()
                        End If
                    Next
                    If CalculateValues.ContainsKey("Recordcount") Then
                        CalculateValues("Recordcount") = CDbl(aCount)
                    Else
                        CalculateValues.Add("Recordcount", CDbl(aCount))
                    End If

                    db.SetPosition(item)
                    smooth = data
                    If db.GetPosition() >= 0 AndAlso _
                        db.GetPosition() <= start Then

                        If IsNotNullResult = False AndAlso smooth <> NULL_VALUE Then
                            IsNotNullResult = True
                        End If
                        rsMovingAverange2.SetValue(Me.Db.GetPosition(), smooth)
                    End If
                    db.MoveNext()
                End If
            Next
            Dim rsMovingAve2 As Field
            rsMovingAve2 = Nothing
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
            Me.CalculateFields.ContainsKey(S4) Then
                rsMovingAve2 = Me.CalculateFields(S4)
                If aCount <> rsMovingAverange1.Items.Count Then
                    rsMovingAve2.Items.Add(NULL_VALUE)

                End If
                PeriodCount = start

            Else
                rsMovingAve2 = New Field(S4, aCount)

            End If
            tmp = 0
            movAverage2 = 0
            db.SetPosition(PeriodCount + 1)
            ' Pass 4 applies the pass 2 step to the pass 3 sums at item - 1, still adding the
            ' source price at item; a sum of 36 with period 3 and price 14 again gives (36 - 12 +
            ' 14) / 3. It starts three past PeriodCount.
            For item = PeriodCount + 3 To start
                data = 0
                If FieldSource.GetValue(item) = NULL_VALUE AndAlso _
                item = start AndAlso _
                        Me.LastSignalPrice = 0 Then
                    tmpValue = FieldSource.GetValue(item)
                Else
                    movAverage2 = rsMovingAverange2.Items(item - 1)
                    tmp = movAverage2 / period
                    tmpValue = FieldSource.GetValue(item)
                    If Me.LastSignalPrice <> 0 AndAlso item = start Then tmpValue = CDbl(Me.LastSignalPrice)
                    If tmpValue = NULL_VALUE Then tmpValue = tmp
                    smooth = (movAverage2 - tmp + tmpValue) / period
                    If CalculateValues.ContainsKey("Recordcount") Then
                        CalculateValues("Recordcount") = CDbl(aCount)
                    Else
                        CalculateValues.Add("Recordcount", CDbl(aCount))
                    End If

                    db.SetPosition(item)

                    If db.GetPosition() >= 0 AndAlso _
                        db.GetPosition() <= start Then

                        If IsNotNullResult = False AndAlso smooth <> NULL_VALUE Then
                            IsNotNullResult = True
                        End If
                        rsMovingAve2.SetValue(Me.Db.GetPosition(), smooth)
                    End If
                    db.MoveNext()
                End If
            Next
            ' The pass 2 and pass 4 fields are stored under S3 and S4; when a FieldResult is set,
            ' both keys equal its name and the pass 4 field, stored last, replaces the others.
            If Me.CalculateFields.ContainsKey(rsMovingAverange1.Fieldname) Then
                Me.CalculateFields(rsMovingAverange1.Fieldname) = rsMovingAverange1
            Else
                Me.CalculateFields.Add(rsMovingAverange1.Fieldname, rsMovingAverange1)
            End If
            If Me.CalculateFields.ContainsKey(rsMovingAve2.Fieldname) Then
                Me.CalculateFields(rsMovingAve2.Fieldname) = rsMovingAve2
            Else
                Me.CalculateFields.Add(rsMovingAve2.Fieldname, rsMovingAve2)
            End If

            ' The pass 4 field becomes the result, shifted first when the shift parameter is not
            ' 0.
            rsItem = rsMovingAve2
            If shiftValue <> 0 Then
                ReplaceShift(rsItem, shiftValue)
            End If

            If Not Me.Result Is Nothing Then
                Me.Result.Dispose()
                Me.Result = Nothing
            End If
            rs = New Recordset()
            rs.AddField(rsItem)
            UpdateFiledInfo(rsItem)
            Me.Result = rs
        Catch ex As Exception
            Throw
        End Try

    End Sub
End Class
