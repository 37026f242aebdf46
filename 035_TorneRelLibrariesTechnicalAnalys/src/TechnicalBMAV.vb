' Draws a moving average of the source field plus three symmetric percentage bands above and below
' it, as seven overlay lines. The constructor fixes the order of the parameters and line series,
' and Calculate relies on that order when it reads them by index. Calculate recomputes the whole
' average through GetMovingTechnical, then derives each band from it record by record. The seven
' fields are cached in CalculateFields under their names so that a partial recalculation can reuse
' them. They are then published in Result in the same order as LineSeries.
Imports TorneRel.Libraries.DatabaseSystem

Public Class TechnicalBMAV
    Inherits Technical

    ''' <summary>
    ''' BMAV_STRING is both the Symbol and the default name of the average field. It and the TOP and
    ''' BOT names are the keys under which the fields are cached in CalculateFields, so renaming one
    ''' stops partial recalculations from finding the earlier field.
    ''' </summary>
    Public Const BMAV_STRING As String = "BMAV"
    Public Const TOP1_STRING As String = "TOP1"
    Public Const TOP2_STRING As String = "TOP2"
    Public Const TOP3_STRING As String = "TOP3"
    Public Const TOP4_STRING As String = "TOP4"
    Public Const BOT1_STRING As String = "BOT1"
    Public Const BOT2_STRING As String = "BOT2"
    Public Const BOT3_STRING As String = "BOT3"
    Public Const BOT4_STRING As String = "BOT4"

    ''' <summary>
    ''' Calculate reads Parameters(0) to Parameters(4) by position, so Periods, Shifts, %Band1,
    ''' %Band2 and %Band3 must stay in this order.
    ''' </summary>
    Public Sub New()
        Name = "Bands Moving Average"
        Symbol = BMAV_STRING
        Group = GroupTypes.MovingAverage
        Source = SourceTypes.Close

        Dim param As New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(param)

        param = New Parameter("Shifts", 0, 65500, -65500, 1)
        Parameters.Add(param)

        param = New Parameter("%Band1", 1, 65500, -999999, 1)
        Parameters.Add(param)

        param = New Parameter("%Band2", 3, 65500, -999999, 1)
        Parameters.Add(param)

        param = New Parameter("%Band3", 5, 65500, -999999, 1)
        Parameters.Add(param)

        ' Series are added as TOP1, TOP2, TOP3, BMAV, BOT1, BOT2, BOT3. Calculate sets DisplayName
        ' by index 0 to 6 and adds the result fields to Result in the same order, so all three
        ' sequences must change together.
        Dim serie As New LineSerie(TOP1_STRING, Color.FromArgb(110, 255, 62))
        LineSeries.Add(serie)

        serie = New LineSerie(TOP2_STRING, Color.FromArgb(110, 218, 62))
        LineSeries.Add(serie)

        serie = New LineSerie(TOP3_STRING, Color.FromArgb(110, 130, 62))
        LineSeries.Add(serie)

        serie = New LineSerie(BMAV_STRING, Color.Yellow)
        serie.LineSize = LineSizes.Medium
        LineSeries.Add(serie)


        serie = New LineSerie(BOT1_STRING, Color.FromArgb(255, 113, 0))
        LineSeries.Add(serie)

        serie = New LineSerie(BOT2_STRING, Color.FromArgb(249, 62, 0))
        LineSeries.Add(serie)

        serie = New LineSerie(BOT3_STRING, Color.FromArgb(212, 28, 0))
        LineSeries.Add(serie)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        CreateOnActivePanel = True
        SupportOverlays = True
        isOverlaysOnly = True
        MAType = MATypes.Simple
        Description = "The Bands Moving Average is simply an average of values over a specified period of time."
        UsingPRSTFEX = True
        exceptUsing = False
        isSignal = True
    End Sub

    Public Overrides Sub Calculate()
        ' Any exception raised inside is caught and discarded, so callers get no error, and Result
        ' keeps whatever it held when the failure happened.
        Try
            Dim FieldResultname As String
            ' With no FieldResult set, the average field is named after the symbol; the band
            ' fields always use their fixed names.
            If FieldResult Is Nothing Then
                FieldResultname = BMAV_STRING
            Else
                FieldResultname = FieldResult.Fieldname
            End If

            Dim currentDb As Database = Me.Db

            Dim Parameter1Value As Single = Parameters(0).Value
            Dim Parameter2Value As Single = Parameters(1).Value
            Dim Parameter3Value As Single = Parameters(2).Value
            Dim Parameter4Value As Single = Parameters(3).Value
            Dim Parameter5Value As Single = Parameters(4).Value


            Dim sourceField As Field = Me.FieldSource

            ' Each band pair shows its percentage and the middle line shows its period count; with
            ' the defaults, TOP1 and BOT1 show 1 and BMAV shows 14.
            LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", TOP1_STRING, GlobalFunctions.GetStringShortSource(sourceField.Fieldname), Parameter3Value, getOptionalString())
            LineSeries(1).DisplayName = String.Format(".{0}({1},{2}) {3}", TOP2_STRING, GlobalFunctions.GetStringShortSource(sourceField.Fieldname), Parameter4Value, getOptionalString())
            LineSeries(2).DisplayName = String.Format(".{0}({1},{2}) {3}", TOP3_STRING, GlobalFunctions.GetStringShortSource(sourceField.Fieldname), Parameter5Value, getOptionalString())
            LineSeries(3).DisplayName = String.Format(".{0}({1},{2}) {3}", BMAV_STRING, GlobalFunctions.GetStringShortSource(sourceField.Fieldname), Parameter1Value, getOptionalString())
            LineSeries(4).DisplayName = String.Format(".{0}({1},{2}) {3}", BOT1_STRING, GlobalFunctions.GetStringShortSource(sourceField.Fieldname), Parameter3Value, getOptionalString())
            LineSeries(5).DisplayName = String.Format(".{0}({1},{2}) {3}", BOT2_STRING, GlobalFunctions.GetStringShortSource(sourceField.Fieldname), Parameter4Value, getOptionalString())
            LineSeries(6).DisplayName = String.Format(".{0}({1},{2}) {3}", BOT3_STRING, GlobalFunctions.GetStringShortSource(sourceField.Fieldname), Parameter5Value, getOptionalString())

            Dim recordCount As Integer
            ' In future mode with a pending signal price, one extra slot is reserved past the last
            ' source record.
            If LastSignalPrice <> 0 AndAlso SignalPriceMode = Technical.SignalPriceModes.FutureMode Then
                recordCount = sourceField.GetRecordCount() + 1
            Else
                recordCount = sourceField.GetRecordCount()
            End If

            Dim startRecord As Integer = GetStartRecord(sourceField)

            Dim startCalc As Integer
            ' The first band value needs a full window; for example startRecord 0 and 14 periods
            ' give startCalc 13, while 1 period starts at startRecord.
            If (Parameter1Value > 1) Then
                startCalc = startRecord + Parameter1Value - 1
            Else
                startCalc = startRecord
            End If

            Dim value As Double = 0
            Dim valueMA As Double = 0

            Dim lastCalcRecord As Integer
            lastCalcRecord = recordCount - 1

            Dim resultField As Field = Nothing
            Dim fieldTop1 As Field = Nothing
            Dim fieldTop2 As Field = Nothing
            Dim fieldTop3 As Field = Nothing
            Dim fieldBot1 As Field = Nothing
            Dim fieldBot2 As Field = Nothing
            Dim fieldBot3 As Field = Nothing

            ' In partial mode a cached field is reused and grown by exactly one NULL_VALUE slot
            ' when its length differs, so only a source that gained a single record is handled.
            ' startCalc then jumps to the last record, and any one cached field in the seven
            ' blocks is enough to limit the band loop to the newest record.
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(FieldResultname) Then
                resultField = CalculateFields(FieldResultname)
                If recordCount <> resultField.Items.Count Then
                    resultField.Items.Add(NULL_VALUE)
                End If
                startCalc = lastCalcRecord
            Else
                resultField = New Field(FieldResultname, recordCount)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(TOP1_STRING) Then
                fieldTop1 = CalculateFields(TOP1_STRING)
                If recordCount <> fieldTop1.Items.Count Then
                    fieldTop1.Items.Add(NULL_VALUE)
                End If
                startCalc = lastCalcRecord
            Else
                fieldTop1 = New Field(TOP1_STRING, recordCount)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(TOP2_STRING) Then
                fieldTop2 = CalculateFields(TOP2_STRING)
                If recordCount <> fieldTop2.Items.Count Then
                    fieldTop2.Items.Add(NULL_VALUE)
                End If
                startCalc = lastCalcRecord
            Else
                fieldTop2 = New Field(TOP2_STRING, recordCount)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(TOP3_STRING) Then
                fieldTop3 = CalculateFields(TOP3_STRING)
                If recordCount <> fieldTop3.Items.Count Then
                    fieldTop3.Items.Add(NULL_VALUE)
                End If
                startCalc = lastCalcRecord
            Else
                fieldTop3 = New Field(TOP3_STRING, recordCount)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BOT1_STRING) Then
                fieldBot1 = CalculateFields(BOT1_STRING)
                If recordCount <> fieldBot1.Items.Count Then
                    fieldBot1.Items.Add(NULL_VALUE)
                End If
                startCalc = lastCalcRecord
            Else
                fieldBot1 = New Field(BOT1_STRING, recordCount)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BOT2_STRING) Then
                fieldBot2 = CalculateFields(BOT2_STRING)
                If recordCount <> fieldBot2.Items.Count Then
                    fieldBot2.Items.Add(NULL_VALUE)
                End If
                startCalc = lastCalcRecord
            Else
                fieldBot2 = New Field(BOT2_STRING, recordCount)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BOT3_STRING) Then
                fieldBot3 = CalculateFields(BOT3_STRING)
                If recordCount <> fieldBot3.Items.Count Then
                    fieldBot3.Items.Add(NULL_VALUE)
                End If
                startCalc = lastCalcRecord
            Else
                fieldBot3 = New Field(BOT3_STRING, recordCount)
            End If

            ' The average is recomputed over all records on every call, using MAType (Simple from
            ' the constructor) and the Shifts parameter. It replaces any cached average taken
            ' above, whose only effect was on startCalc.
            resultField = GetMovingTechnical(MAType, currentDb, sourceField, Parameter1Value, 0, New Field(FieldResultname, recordCount), 0, CalculationModes.AllRecords, False, False, Parameter2Value).Result.GetField(FieldResultname)

            Dim pc As Double = 0

            ' Only startCalc to lastCalcRecord are written, so in partial mode earlier band values
            ' come from the cached fields.
            For i As Integer = startCalc To lastCalcRecord
                valueMA = resultField.GetValue(i)

                ' Records where the average is NULL_VALUE are skipped, so every band stays unset
                ' wherever the average is.
                If valueMA <> NULL_VALUE Then
                    ' The offset is a percentage of the average; for an average of 200, %Band1 = 1
                    ' gives 202 and 198, and %Band3 = 5 gives 210 and 190.
                    pc = (valueMA * Parameter3Value) / 100.0R
                    fieldTop1.SetValue(i, valueMA + pc)
                    fieldBot1.SetValue(i, valueMA - pc)

                    pc = (valueMA * Parameter4Value) / 100.0R
                    fieldTop2.SetValue(i, valueMA + pc)
                    fieldBot2.SetValue(i, valueMA - pc)

                    pc = (valueMA * Parameter5Value) / 100.0R
                    fieldTop3.SetValue(i, valueMA + pc)
                    fieldBot3.SetValue(i, valueMA - pc)
                End If
            Next

            ' Every field is stored back under its name so the next partial call can find and
            ' extend it.
            If CalculateFields.ContainsKey(resultField.Fieldname) Then
                CalculateFields(resultField.Fieldname) = resultField
            Else
                CalculateFields.Add(resultField.Fieldname, resultField)
            End If

            If CalculateFields.ContainsKey(fieldTop1.Fieldname) Then
                CalculateFields(fieldTop1.Fieldname) = fieldTop1
            Else
                CalculateFields.Add(fieldTop1.Fieldname, fieldTop1)
            End If

            If CalculateFields.ContainsKey(fieldTop2.Fieldname) Then
                CalculateFields(fieldTop2.Fieldname) = fieldTop2
            Else
                CalculateFields.Add(fieldTop2.Fieldname, fieldTop2)
            End If

            If CalculateFields.ContainsKey(fieldTop3.Fieldname) Then
                CalculateFields(fieldTop3.Fieldname) = fieldTop3
            Else
                CalculateFields.Add(fieldTop3.Fieldname, fieldTop3)
            End If

            If CalculateFields.ContainsKey(fieldBot1.Fieldname) Then
                CalculateFields(fieldBot1.Fieldname) = fieldBot1
            Else
                CalculateFields.Add(fieldBot1.Fieldname, fieldBot1)
            End If

            If CalculateFields.ContainsKey(fieldBot2.Fieldname) Then
                CalculateFields(fieldBot2.Fieldname) = fieldBot2
            Else
                CalculateFields.Add(fieldBot2.Fieldname, fieldBot2)
            End If

            If CalculateFields.ContainsKey(fieldBot3.Fieldname) Then
                CalculateFields(fieldBot3.Fieldname) = fieldBot3
            Else
                CalculateFields.Add(fieldBot3.Fieldname, fieldBot3)
            End If

            Dim newFieldMAv As Field = resultField
            ' The average already carries the shift from GetMovingTechnical, and the band
            ' fields are built from it, so all fields are added as they are.

            If Result IsNot Nothing Then
                Result.Dispose()
                Result = Nothing
            End If

            ' The fields are added in the LineSeries order, top bands, average, bottom bands, so
            ' each series lines up with its field.
            Dim newRecordset As New Recordset
            newRecordset.AddField(fieldTop1)
            newRecordset.AddField(fieldTop2)
            newRecordset.AddField(fieldTop3)
            newRecordset.AddField(newFieldMAv)
            newRecordset.AddField(fieldBot1)
            newRecordset.AddField(fieldBot2)
            newRecordset.AddField(fieldBot3)

            UpdateFiledInfo(fieldTop1)
            UpdateFiledInfo(fieldTop2)
            UpdateFiledInfo(fieldTop3)
            UpdateFiledInfo(newFieldMAv)
            UpdateFiledInfo(fieldBot1)
            UpdateFiledInfo(fieldBot2)
            UpdateFiledInfo(fieldBot3)

            Result = newRecordset
        Catch ex As Exception

        End Try

    End Sub

End Class
