' Builds a ten-line rainbow oscillator: one moving average runs over the source field, and each
' result feeds the next average, ten stages deep. The constructor registers two parameters and ten
' line series whose positions Calculate relies on. It also fixes the averaging type and the
' source. Calculate runs the stages in order from one to ten, because stage n reads the field
' produced by stage n-1. Each stage either re-runs a child technical cached in CalculateTechnicals
' or builds a new one, publishes its field in CalculateFields, is optionally shifted, and is
' finally collected into a new Result recordset.
Imports System.Drawing
''' <summary>
''' Declares no instance fields of its own. State kept between calls lives in the inherited
''' CalculateTechnicals and CalculateFields dictionaries and in Result.
''' </summary>
Public Class TechnicalRainbow
    Inherits Technical
    ''' <summary>
    ''' These are the base names of the ten line series. Calculate also uses them as the prefix of
    ''' each series DisplayName, so RB1_STRING through RB10_STRING must stay in the same order as
    ''' the series they label.
    ''' </summary>
    Public Const RB1_STRING As String = "RBO 1"
    Public Const RB2_STRING As String = "RBO 2"
    Public Const RB3_STRING As String = "RBO 3"
    Public Const RB4_STRING As String = "RBO 4"
    Public Const RB5_STRING As String = "RBO 5"
    Public Const RB6_STRING As String = "RBO 6"
    Public Const RB7_STRING As String = "RBO 7"
    Public Const RB8_STRING As String = "RBO 8"
    Public Const RB9_STRING As String = "RBO 9"
    Public Const RB10_STRING As String = "RBO 10"

    ''' <summary>
    ''' Sets the identity, the two parameters and the ten output series. Calculate reads Parameters
    ''' and LineSeries by index, so the order of the Add calls here is part of the contract with it.
    ''' </summary>
    Public Sub New()
        MyBase.new()
        Name = "Raindbow Oscillator"
        Symbol = "RBO"
        Group = GroupTypes.Oscillator
        Source = SourceTypes.Close
        Dim lineSerie As LineSerie
        ' Added first, so Calculate reads it as Parameters.Item(0) and uses it as the window
        ' length of every one of the ten averages.
        Dim paraPeriod As Parameter = New Parameter("Periods", 2, 65500, 1, 1)
        Me.Parameters.Add(paraPeriod)
        ' Added second and read as Parameters.Item(1). One value applies to all ten stages, and it
        ' is applied only after the whole chain has been computed.
        Dim paraShift As Parameter = New Parameter("Shifts", 0, 65500, -65500, 1)
        Me.Parameters.Add(paraShift)
        ' LineSeries indexes 0 through 9 are filled in this order, and Calculate relabels them by
        ' those indexes, so inserting or reordering a series here shifts every label.
        lineSerie = New LineSerie(RB1_STRING, ColorTranslator.FromHtml("#FD2412"))
        Me.LineSeries.Add(lineSerie)
        lineSerie = New LineSerie(RB2_STRING, ColorTranslator.FromHtml("#FF6612"))
        Me.LineSeries.Add(lineSerie)
        lineSerie = New LineSerie(RB3_STRING, ColorTranslator.FromHtml("#EDF80C"))
        Me.LineSeries.Add(lineSerie)
        lineSerie = New LineSerie(RB4_STRING, ColorTranslator.FromHtml("#EDFF90"))
        Me.LineSeries.Add(lineSerie)
        lineSerie = New LineSerie(RB5_STRING, ColorTranslator.FromHtml("#74FB37"))
        Me.LineSeries.Add(lineSerie)
        lineSerie = New LineSerie(RB6_STRING, ColorTranslator.FromHtml("#74FBD4"))
        Me.LineSeries.Add(lineSerie)
        lineSerie = New LineSerie(RB7_STRING, ColorTranslator.FromHtml("#536FF0"))
        Me.LineSeries.Add(lineSerie)
        lineSerie = New LineSerie(RB8_STRING, ColorTranslator.FromHtml("#5396B0"))
        Me.LineSeries.Add(lineSerie)
        lineSerie = New LineSerie(RB9_STRING, ColorTranslator.FromHtml("#E757F4"))
        Me.LineSeries.Add(lineSerie)
        lineSerie = New LineSerie(RB10_STRING, ColorTranslator.FromHtml("#E793F4"))
        Me.LineSeries.Add(lineSerie)
        ' These flags place the indicator on the active panel instead of the default one and mark
        ' it as overlay-only.
        Me.LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        CreateOnActivePanel = True
        SupportOverlays = True
        isOverlaysOnly = True
        Me.Description = "The calculation and chart designing method of the Rainbow Oscillator Indicator is a two period simple moving average. Afterwards, nine extra moving averages are designed, with each new moving average based on the previous moving average. Thus, a total of ten moving averages are created and in a chart, the plot appears like a rainbow."

        Me.UsingPRSTFEX = True
        ' Calculate passes MAType to every one of the ten stages, so the field names "EMA1" to
        ' "EMA10" used there do not by themselves mean the averages are exponential.
        Me.MAType = MATypes.Simple
        Me.Source = SourceTypes.Close
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub
    'http://www.mtrends.com/stocks2/indicators.htm
    Public Overrides Sub Calculate()
        ' An exception from any step is passed on to the caller. Result is then left as it was when the
        ' exception happened: the old recordset, or Nothing if disposal had already run.
        Try
            Dim strFieldnameRBO1 As String
            If Me.FieldResult Is Nothing Then
                strFieldnameRBO1 = RB1_STRING
            Else
                strFieldnameRBO1 = Me.FieldResult.Fieldname
            End If
            Dim currentDb As Database = Me.Db
            ' Parameters are read by position, matching the Add order in the constructor: index 0
            ' is the period count and index 1 is the shift.
            Dim periods As Single = Parameters.Item(0).Value
            Dim shifts As Single = Parameters.Item(1).Value
            Dim myField As Field = Me.FieldSource
            ' Labels each series with its base name and the period count. For example, periods 2
            ' gives ".RBO 1(2) " followed by whatever getOptionalString returns. Indexes 0 to 9
            ' must match the order in which the constructor added the series.
            LineSeries(0).DisplayName = String.Format(".{0}({1}) {2}", RB1_STRING, periods, Me.getOptionalString)
            LineSeries(1).DisplayName = String.Format(".{0}({1}) {2}", RB2_STRING, periods, Me.getOptionalString)
            LineSeries(2).DisplayName = String.Format(".{0}({1}) {2}", RB3_STRING, periods, Me.getOptionalString)
            LineSeries(3).DisplayName = String.Format(".{0}({1}) {2}", RB4_STRING, periods, Me.getOptionalString)
            LineSeries(4).DisplayName = String.Format(".{0}({1}) {2}", RB5_STRING, periods, Me.getOptionalString)
            LineSeries(5).DisplayName = String.Format(".{0}({1}) {2}", RB6_STRING, periods, Me.getOptionalString)
            LineSeries(6).DisplayName = String.Format(".{0}({1}) {2}", RB7_STRING, periods, Me.getOptionalString)
            LineSeries(7).DisplayName = String.Format(".{0}({1}) {2}", RB8_STRING, periods, Me.getOptionalString)
            LineSeries(8).DisplayName = String.Format(".{0}({1}) {2}", RB9_STRING, periods, Me.getOptionalString)
            LineSeries(9).DisplayName = String.Format(".{0}({1}) {2}", RB10_STRING, periods, Me.getOptionalString)

            Dim countRecord As Integer
            If Me.LastSignalPrice <> 0 AndAlso Me.SignalPriceMode = SignalPriceModes.FutureMode Then
                countRecord = myField.GetRecordCount + 1
            Else
                countRecord = myField.GetRecordCount
            End If
            Dim startRecord As Integer = Me.GetStartRecord(myField)
            Dim endRecord As Integer
            If periods > 1 Then
                endRecord = startRecord + periods - 1
            Else
                endRecord = startRecord
            End If
            Dim value As Double = 0
            Dim olderValue As Double = 0
            Dim loopEnd As Integer
            If Me.LastSignalPrice <> 0 AndAlso Me.SignalPriceMode = SignalPriceModes.FutureMode Then
                loopEnd = countRecord
            Else
                loopEnd = countRecord - 1
            End If

            Dim recordEMA1 As Recordset
            Dim recordEMA2 As Recordset
            Dim recordEMA3 As Recordset
            Dim recordEMA4 As Recordset
            Dim recordEMA5 As Recordset
            Dim recordEMA6 As Recordset
            Dim recordEMA7 As Recordset
            Dim recordEMA8 As Recordset
            Dim recordEMA9 As Recordset
            Dim recordEMA10 As Recordset

            Dim techEMA1 As Technical
            Dim techEMA2 As Technical
            Dim techEMA3 As Technical
            Dim techEMA4 As Technical
            Dim techEMA5 As Technical
            Dim techEMA6 As Technical
            Dim techEMA7 As Technical
            Dim techEMA8 As Technical
            Dim techEMA9 As Technical
            Dim techEMA10 As Technical

            ' Stage one reads this indicator's own source field. Every later stage reads the field
            ' produced by the stage before it instead.
            Dim sourceField As Field = Me.FieldSource

            ' In partial mode a cached child from an earlier call is reused, but only when its key
            ' already exists. A first call in partial mode with an empty cache therefore falls
            ' through to building a new child. Each of the ten stages makes this choice on its own
            ' key.
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA1") Then
                techEMA1 = CalculateTechnicals("EMA1")
                ' The cached child may have last run in a different mode, so partial mode is
                ' forced on it before its Calculate call.
                techEMA1.CalculateMode = CalculationModes.PartialRecords
                ' Db is reassigned on every call so the cached child works against the database
                ' this indicator holds now, not the one it was cached with.
                techEMA1.Db = Me.Db
                ' The realtime flag is copied only when this indicator supports realtime
                ' calculation. Otherwise the child keeps whatever setting it already had.
                If SupportRealtimePortalCalculation Then
                    techEMA1.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                ' The cached first stage is repointed at this indicator's current FieldSource
                ' before it recalculates, so it does not depend on the source it was built with.
                techEMA1.CustomFieldSource = Me.FieldSource
                techEMA1.Calculate()
            Else
                ' Builds a fresh stage with the current MAType, the period count, the constant
                ' 0.65, an output field named "EMA1" and a final argument of 0. LastSignalPrice,
                ' CalculateMode and both realtime settings are passed through unchanged.
                techEMA1 = Technical.GetMovingTechnical(MAType, Me.Db, sourceField, periods, 0.65, New Field("EMA1"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
                ' Replace-or-add keeps exactly one child per key. A repeated non-partial
                ' calculation overwrites the previous stage instead of calling Add with a key that
                ' is already present.
                If CalculateTechnicals.ContainsKey("EMA1") Then
                    CalculateTechnicals("EMA1") = techEMA1
                Else
                    CalculateTechnicals.Add("EMA1", techEMA1)
                End If
            End If
            ' recordEMA1 is used without a Nothing check, so a child whose Result is Nothing makes
            ' the next line throw a NullReferenceException, which the Catch below passes on.
            recordEMA1 = techEMA1.Result
            ' The stage field is keyed by its own Fieldname rather than the fixed "EMA1" key used
            ' in CalculateTechnicals. Replace-or-add keeps one entry per name across repeated
            ' calls.
            If CalculateFields.ContainsKey(recordEMA1.GetField("EMA1").Fieldname) Then
                CalculateFields(recordEMA1.GetField("EMA1").Fieldname) = recordEMA1.GetField("EMA1")
            Else
                CalculateFields.Add(recordEMA1.GetField("EMA1").Fieldname, recordEMA1.GetField("EMA1"))
            End If

            ' Stage two repeats stage one's pattern under the key "EMA2". Its only difference is
            ' its input, stage one's output field, so this block must run after recordEMA1 has
            ' been set.
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA2") Then
                techEMA2 = CalculateTechnicals("EMA2")
                techEMA2.CalculateMode = CalculationModes.PartialRecords
                techEMA2.Db = Me.Db
                If SupportRealtimePortalCalculation Then
                    techEMA2.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                ' Repointed on every call at the field taken from this call's stage-one Result, so
                ' the cached child averages the values just computed rather than the input it was
                ' cached with.
                techEMA2.CustomFieldSource = recordEMA1.GetField("EMA1")
                techEMA2.Calculate()
            Else
                ' Same construction as stage one, but with the "EMA1" field as input. With MAType
                ' Simple and periods 2, each value here averages two stage-one values, and each of
                ' those already averages two source values.
                techEMA2 = Technical.GetMovingTechnical(MAType, Me.Db, recordEMA1.GetField("EMA1"), periods, 0.65, New Field("EMA2"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
                If CalculateTechnicals.ContainsKey("EMA2") Then
                    CalculateTechnicals("EMA2") = techEMA2
                Else
                    CalculateTechnicals.Add("EMA2", techEMA2)
                End If
            End If
            recordEMA2 = techEMA2.Result
            If CalculateFields.ContainsKey(recordEMA2.GetField("EMA2").Fieldname) Then
                CalculateFields(recordEMA2.GetField("EMA2").Fieldname) = recordEMA2.GetField("EMA2")
            Else
                CalculateFields.Add(recordEMA2.GetField("EMA2").Fieldname, recordEMA2.GetField("EMA2"))
            End If

            ' Stages three to ten follow the same pattern. Each consumes the field named after the
            ' previous key, so none of them can be moved ahead of the stage it reads.
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA3") Then
                techEMA3 = CalculateTechnicals("EMA3")
                techEMA3.CalculateMode = CalculationModes.PartialRecords
                techEMA3.Db = Me.Db
                If SupportRealtimePortalCalculation Then
                    techEMA3.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                techEMA3.CustomFieldSource = recordEMA2.GetField("EMA2")
                techEMA3.Calculate()
            Else
                techEMA3 = Technical.GetMovingTechnical(MAType, Me.Db, recordEMA2.GetField("EMA2"), periods, 0.65, New Field("EMA3"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
                If CalculateTechnicals.ContainsKey("EMA3") Then
                    CalculateTechnicals("EMA3") = techEMA3
                Else
                    CalculateTechnicals.Add("EMA3", techEMA3)
                End If
            End If
            recordEMA3 = techEMA3.Result
            If CalculateFields.ContainsKey(recordEMA3.GetField("EMA3").Fieldname) Then
                CalculateFields(recordEMA3.GetField("EMA3").Fieldname) = recordEMA3.GetField("EMA3")
            Else
                CalculateFields.Add(recordEMA3.GetField("EMA3").Fieldname, recordEMA3.GetField("EMA3"))
            End If

            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA4") Then
                techEMA4 = CalculateTechnicals("EMA4")
                techEMA4.CalculateMode = CalculationModes.PartialRecords
                techEMA4.Db = Me.Db
                If SupportRealtimePortalCalculation Then
                    techEMA4.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                techEMA4.CustomFieldSource = recordEMA3.GetField("EMA3")
                techEMA4.Calculate()
            Else
                techEMA4 = Technical.GetMovingTechnical(MAType, Me.Db, recordEMA3.GetField("EMA3"), periods, 0.65, New Field("EMA4"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
                If CalculateTechnicals.ContainsKey("EMA4") Then
                    CalculateTechnicals("EMA4") = techEMA4
                Else
                    CalculateTechnicals.Add("EMA4", techEMA4)
                End If
            End If
            recordEMA4 = techEMA4.Result
            If CalculateFields.ContainsKey(recordEMA4.GetField("EMA4").Fieldname) Then
                CalculateFields(recordEMA4.GetField("EMA4").Fieldname) = recordEMA4.GetField("EMA4")
            Else
                CalculateFields.Add(recordEMA4.GetField("EMA4").Fieldname, recordEMA4.GetField("EMA4"))
            End If

            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA5") Then
                techEMA5 = CalculateTechnicals("EMA5")
                techEMA5.CalculateMode = CalculationModes.PartialRecords
                techEMA5.Db = Me.Db
                If SupportRealtimePortalCalculation Then
                    techEMA5.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                techEMA5.CustomFieldSource = recordEMA4.GetField("EMA4")
                techEMA5.Calculate()
            Else
                techEMA5 = Technical.GetMovingTechnical(MAType, Me.Db, recordEMA4.GetField("EMA4"), periods, 0.65, New Field("EMA5"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
                If CalculateTechnicals.ContainsKey("EMA5") Then
                    CalculateTechnicals("EMA5") = techEMA5
                Else
                    CalculateTechnicals.Add("EMA5", techEMA5)
                End If
            End If
            recordEMA5 = techEMA5.Result
            If CalculateFields.ContainsKey(recordEMA5.GetField("EMA5").Fieldname) Then
                CalculateFields(recordEMA5.GetField("EMA5").Fieldname) = recordEMA5.GetField("EMA5")
            Else
                CalculateFields.Add(recordEMA5.GetField("EMA5").Fieldname, recordEMA5.GetField("EMA5"))
            End If

            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA6") Then
                techEMA6 = CalculateTechnicals("EMA6")
                techEMA6.CalculateMode = CalculationModes.PartialRecords
                techEMA6.Db = Me.Db
                If SupportRealtimePortalCalculation Then
                    techEMA6.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                techEMA6.CustomFieldSource = recordEMA5.GetField("EMA5")
                techEMA6.Calculate()
            Else
                techEMA6 = Technical.GetMovingTechnical(MAType, Me.Db, recordEMA5.GetField("EMA5"), periods, 0.65, New Field("EMA6"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
                If CalculateTechnicals.ContainsKey("EMA6") Then
                    CalculateTechnicals("EMA6") = techEMA6
                Else
                    CalculateTechnicals.Add("EMA6", techEMA6)
                End If
            End If
            recordEMA6 = techEMA6.Result
            If CalculateFields.ContainsKey(recordEMA6.GetField("EMA6").Fieldname) Then
                CalculateFields(recordEMA6.GetField("EMA6").Fieldname) = recordEMA6.GetField("EMA6")
            Else
                CalculateFields.Add(recordEMA6.GetField("EMA6").Fieldname, recordEMA6.GetField("EMA6"))
            End If

            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA7") Then
                techEMA7 = CalculateTechnicals("EMA7")
                techEMA7.CalculateMode = CalculationModes.PartialRecords
                techEMA7.Db = Me.Db
                If SupportRealtimePortalCalculation Then
                    techEMA7.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                techEMA7.CustomFieldSource = recordEMA6.GetField("EMA6")
                techEMA7.Calculate()
            Else
                techEMA7 = Technical.GetMovingTechnical(MAType, Me.Db, recordEMA6.GetField("EMA6"), periods, 0.65, New Field("EMA7"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
                If CalculateTechnicals.ContainsKey("EMA7") Then
                    CalculateTechnicals("EMA7") = techEMA7
                Else
                    CalculateTechnicals.Add("EMA7", techEMA7)
                End If
            End If
            recordEMA7 = techEMA7.Result
            If CalculateFields.ContainsKey(recordEMA7.GetField("EMA7").Fieldname) Then
                CalculateFields(recordEMA7.GetField("EMA7").Fieldname) = recordEMA7.GetField("EMA7")
            Else
                CalculateFields.Add(recordEMA7.GetField("EMA7").Fieldname, recordEMA7.GetField("EMA7"))
            End If

            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA8") Then
                techEMA8 = CalculateTechnicals("EMA8")
                techEMA8.CalculateMode = CalculationModes.PartialRecords
                techEMA8.Db = Me.Db
                If SupportRealtimePortalCalculation Then
                    techEMA8.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                techEMA8.CustomFieldSource = recordEMA7.GetField("EMA7")
                techEMA8.Calculate()
            Else
                techEMA8 = Technical.GetMovingTechnical(MAType, Me.Db, recordEMA7.GetField("EMA7"), periods, 0.65, New Field("EMA8"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
                If CalculateTechnicals.ContainsKey("EMA8") Then
                    CalculateTechnicals("EMA8") = techEMA8
                Else
                    CalculateTechnicals.Add("EMA8", techEMA8)
                End If
            End If
            recordEMA8 = techEMA8.Result
            If CalculateFields.ContainsKey(recordEMA8.GetField("EMA8").Fieldname) Then
                CalculateFields(recordEMA8.GetField("EMA8").Fieldname) = recordEMA8.GetField("EMA8")
            Else
                CalculateFields.Add(recordEMA8.GetField("EMA8").Fieldname, recordEMA8.GetField("EMA8"))
            End If

            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA9") Then
                techEMA9 = CalculateTechnicals("EMA9")
                techEMA9.CalculateMode = CalculationModes.PartialRecords
                techEMA9.Db = Me.Db
                If SupportRealtimePortalCalculation Then
                    techEMA9.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                techEMA9.CustomFieldSource = recordEMA8.GetField("EMA8")
                techEMA9.Calculate()
            Else
                techEMA9 = Technical.GetMovingTechnical(MAType, Me.Db, recordEMA8.GetField("EMA8"), periods, 0.65, New Field("EMA9"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
                If CalculateTechnicals.ContainsKey("EMA9") Then
                    CalculateTechnicals("EMA9") = techEMA9
                Else
                    CalculateTechnicals.Add("EMA9", techEMA9)
                End If
            End If
            recordEMA9 = techEMA9.Result
            If CalculateFields.ContainsKey(recordEMA9.GetField("EMA9").Fieldname) Then
                CalculateFields(recordEMA9.GetField("EMA9").Fieldname) = recordEMA9.GetField("EMA9")
            Else
                CalculateFields.Add(recordEMA9.GetField("EMA9").Fieldname, recordEMA9.GetField("EMA9"))
            End If

            ' This is the last stage, keyed "EMA10" and fed by the "EMA9" field. Its output
            ' becomes the tenth and final field of the result.
            If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("EMA10") Then
                techEMA10 = CalculateTechnicals("EMA10")
                techEMA10.CalculateMode = CalculationModes.PartialRecords
                techEMA10.Db = Me.Db
                If SupportRealtimePortalCalculation Then
                    techEMA10.EnabledRealtimePortalCalculation = EnabledRealtimePortalCalculation
                End If
                techEMA10.CustomFieldSource = recordEMA9.GetField("EMA9")
                techEMA10.Calculate()
            Else
                ' With the default Simple type, this field is the tenth consecutive simple average
                ' that starts from the source field chosen in stage one.
                techEMA10 = Technical.GetMovingTechnical(MAType, Me.Db, recordEMA9.GetField("EMA9"), periods, 0.65, New Field("EMA10"), LastSignalPrice, CalculateMode, SupportRealtimePortalCalculation, EnabledRealtimePortalCalculation, 0)
                If CalculateTechnicals.ContainsKey("EMA10") Then
                    CalculateTechnicals("EMA10") = techEMA10
                Else
                    CalculateTechnicals.Add("EMA10", techEMA10)
                End If
            End If
            recordEMA10 = techEMA10.Result
            If CalculateFields.ContainsKey(recordEMA10.GetField("EMA10").Fieldname) Then
                CalculateFields(recordEMA10.GetField("EMA10").Fieldname) = recordEMA10.GetField("EMA10")
            Else
                CalculateFields.Add(recordEMA10.GetField("EMA10").Fieldname, recordEMA10.GetField("EMA10"))
            End If

            ' The shift is applied only after all ten stages exist, so every stage averages
            ' unshifted input. A shift of zero skips all ten calls.
            If shifts <> 0 Then
                ' CInt rounds the Single to the nearest whole number, with halves going to the
                ' even number: a shift of 2.5 becomes 2 and 3.5 becomes 4. The same rounded value
                ' is applied to each of the ten fields.
                ReplaceShift(recordEMA1.GetField("EMA1"), CInt(shifts))
                ReplaceShift(recordEMA2.GetField("EMA2"), CInt(shifts))
                ReplaceShift(recordEMA3.GetField("EMA3"), CInt(shifts))
                ReplaceShift(recordEMA4.GetField("EMA4"), CInt(shifts))
                ReplaceShift(recordEMA5.GetField("EMA5"), CInt(shifts))
                ReplaceShift(recordEMA6.GetField("EMA6"), CInt(shifts))
                ReplaceShift(recordEMA7.GetField("EMA7"), CInt(shifts))
                ReplaceShift(recordEMA8.GetField("EMA8"), CInt(shifts))
                ReplaceShift(recordEMA9.GetField("EMA9"), CInt(shifts))
                ReplaceShift(recordEMA10.GetField("EMA10"), CInt(shifts))
            End If

            If Not Me.Result Is Nothing Then
                Me.Result.Dispose()
                Me.Result = Nothing
            End If
            ' The new recordset holds the ten stage fields in chain order, EMA1 to EMA10. This is
            ' the same order in which the constructor created the ten line series.
            Dim resultRecordset As Recordset = New Recordset
            resultRecordset.AddField(recordEMA1.GetField("EMA1"))
            resultRecordset.AddField(recordEMA2.GetField("EMA2"))
            resultRecordset.AddField(recordEMA3.GetField("EMA3"))
            resultRecordset.AddField(recordEMA4.GetField("EMA4"))
            resultRecordset.AddField(recordEMA5.GetField("EMA5"))
            resultRecordset.AddField(recordEMA6.GetField("EMA6"))
            resultRecordset.AddField(recordEMA7.GetField("EMA7"))
            resultRecordset.AddField(recordEMA8.GetField("EMA8"))
            resultRecordset.AddField(recordEMA9.GetField("EMA9"))
            resultRecordset.AddField(recordEMA10.GetField("EMA10"))
            ' UpdateFiledInfo is called once per stage field, in the same order, after all ten
            ' fields have been added to resultRecordset.
            Me.UpdateFiledInfo(recordEMA1.GetField("EMA1"))
            Me.UpdateFiledInfo(recordEMA2.GetField("EMA2"))
            Me.UpdateFiledInfo(recordEMA3.GetField("EMA3"))
            Me.UpdateFiledInfo(recordEMA4.GetField("EMA4"))
            Me.UpdateFiledInfo(recordEMA5.GetField("EMA5"))
            Me.UpdateFiledInfo(recordEMA6.GetField("EMA6"))
            Me.UpdateFiledInfo(recordEMA7.GetField("EMA7"))
            Me.UpdateFiledInfo(recordEMA8.GetField("EMA8"))
            Me.UpdateFiledInfo(recordEMA9.GetField("EMA9"))
            Me.UpdateFiledInfo(recordEMA10.GetField("EMA10"))
            ' Result is assigned last, so it points to the new recordset only once every field has
            ' been added and passed to UpdateFiledInfo.
            Me.Result = resultRecordset
        Catch exp As Exception
            Throw
        End Try
    End Sub


End Class
