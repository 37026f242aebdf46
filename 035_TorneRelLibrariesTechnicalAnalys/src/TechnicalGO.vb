' Builds a Gator-style histogram from three smoothed averages of the bar midpoint (High + Low) /
' 2. Calculate first fills an avg field with the midpoint and passes it as the source to three
' moving-average helpers, created by Technical.GetMovingTechnical and cached in
' CalculateTechnicals under LIPS, JEW and TEETH. It then writes GO_UP as the absolute gap between
' JEW and TEETH, and GO_DOWN as the negated gap between TEETH and LIPS. All intermediate and
' output fields are kept in CalculateFields, so a partial-records run appends one slot and
' recomputes only the last bar.
Imports System.Drawing

Public Class TechnicalGO
    Inherits Technical

    Private Const JEW_STRING As String = "JEW"
    Private Const TEETH_STRING As String = "TEETH"
    Private Const LIPS_STRING As String = "LIPS"
    Private Const GO_UP_STRING As String = "GO_UP"
    Private Const GO_DOWN_STRING As String = "GO_DOWN"

    Sub New()
        MyBase.Name = "Gator Oscillcator"
        MyBase.Symbol = "GO"
        MyBase.Group = GroupTypes.Oscillator
        ' This MA type is handed to all three helpers. Source selects FieldSource, which Calculate
        ' uses only to skip bars whose source value is null; the averages themselves run on the
        ' midpoint.
        MyBase.MAType = MATypes.SimpleSmooth
        MyBase.Source = SourceTypes.Close

        Dim serie As New LineSerie(GO_UP_STRING, ColorTranslator.FromHtml("#3366FF"))
        serie.DisplayType = LineSerie.LineSerieTypes.Histogram
        MyBase.LineSeries.Add(serie)

        serie = New LineSerie(GO_DOWN_STRING, ColorTranslator.FromHtml("#FF0000"))
        serie.DisplayType = LineSerie.LineSerieTypes.Histogram
        MyBase.LineSeries.Add(serie)

        MyBase.LineSize = LineSizes.Thin

        MyBase.CreateOnDefaultPanel = False

        ' Set description
        MyBase.Description = "The Gator Oscillator is based on the Alligator indicator, which is a combination of three Smoothed Moving Averages at the mid price, referred to as the Alligator's Jaw (blue), the Alligator's Teeth (red) and the Alligator's Lips (green). It shows the degree of convergence / divergence of the three lines."

        MyBase.UsingPRSTFEX = True
        MyBase.SupportDisplayUpDownColor = True
        MyBase.EnabledDisplayUpDownColor = True
        MyBase.exceptUsing = False
        'Using signal
        MyBase.isSignal = True
    End Sub

    Public Overrides Sub Calculate()


        Dim _jew As String = JEW_STRING
        Dim _teeth As String = TEETH_STRING
        Dim _lips As String = LIPS_STRING
        Dim _go_up As String = GO_UP_STRING
        Dim _go_down As String = GO_DOWN_STRING

        MyBase.LineSeries(0).DisplayName = String.Format(".{0}({1}) {2}", GO_UP_STRING, GlobalFunctions.GetStringShortSource(MyBase.FieldSource.Fieldname), getOptionalString())
        MyBase.LineSeries(1).DisplayName = String.Format(".{0}({1}) {2}", GO_DOWN_STRING, GlobalFunctions.GetStringShortSource(MyBase.FieldSource.Fieldname), getOptionalString())

        Dim _recordcount As Integer = MyBase.Db.GetRecordCount
        Dim _db As Database = MyBase.Db
        Dim _field As Field = MyBase.FieldSource

        Dim _rangeValue As Double = 0

        Dim _pHigh As Field = MyBase.Rs.GetField("High")
        Dim _pLow As Field = MyBase.Rs.GetField("Low")

        Dim _avg_field As Field = Nothing
        Dim jew_field As Field = Nothing
        Dim lips_field As Field = Nothing
        Dim teeth_field As Field = Nothing
        Dim go_up_field As Field = Nothing
        Dim go_down_field As Field = Nothing

        Dim _i As Integer
        ' Set only in the partial branches; a full run keeps the default 0, so every bar is
        ' filled.
        Dim _start As Integer
        If Not (MyBase.Disabled) Then

            If (MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso MyBase.CalculateFields.ContainsKey("avg")) Then
                _avg_field = MyBase.CalculateFields.Item("avg")
                If (_recordcount <> _avg_field.Items.Count) Then _avg_field.Items.Add(NULL_VALUE)
                _start = _recordcount - 1
            Else
                _avg_field = New Field("avg", _recordcount)
            End If

            For _i = _start To _recordcount - 1
                ' For example, High 10.4 and Low 10.0 give 10.2. A midpoint equal to 0 or
                ' NULL_VALUE is not written, so that slot keeps its initial content.
                _rangeValue = (_pHigh.GetValue(_i) + _pLow.GetValue(_i)) / 2
                If _rangeValue = NULL_VALUE Then _rangeValue = 0
                Dim result As Double = _rangeValue
                If (_rangeValue <> 0 AndAlso _rangeValue <> NULL_VALUE) Then
                    If result = NULL_VALUE Then
                        _avg_field.SetValue(_i, NULL_VALUE)
                    Else
                        _avg_field.SetValue(_i, result)
                    End If
                End If
            Next
            'LIPS
            Dim method_lips As Technical = Nothing
            ' In partial mode the cached helper is recalculated in place, with the freshly
            ' extended avg field as its custom source.
            If (MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso MyBase.CalculateTechnicals.ContainsKey(LIPS_STRING)) Then
                method_lips = MyBase.CalculateTechnicals.Item(LIPS_STRING)
                With method_lips
                    .CalculateMode = CalculationModes.PartialRecords
                    .Db = MyBase.Db
                    .CustomFieldSource = _avg_field
                    .Calculate()
                End With
            Else
                ' The three helpers differ only in their numeric arguments: 5 and 3 for LIPS, 13
                ' and 8 for JEW, 8 and 5 for TEETH. Each gets a new result Field named after its
                ' key, which the GetField call below relies on.
                method_lips = Technical.GetMovingTechnical(MyBase.MAType, MyBase.Db, _avg_field, 5, 0.65, New Field(LIPS_STRING), 0, MyBase.CalculateMode, False, False, 3)
                If (MyBase.CalculateTechnicals.ContainsKey(LIPS_STRING)) Then
                    MyBase.CalculateTechnicals.Item(LIPS_STRING) = method_lips
                Else
                    MyBase.CalculateTechnicals.Add(LIPS_STRING, method_lips)
                End If
            End If
            lips_field = method_lips.Result.GetField(LIPS_STRING)

            'JEW
            Dim method_jew As Technical = Nothing
            If (MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso MyBase.CalculateTechnicals.ContainsKey(_jew)) Then
                method_jew = MyBase.CalculateTechnicals.Item(_jew)
                With method_jew
                    .CalculateMode = CalculationModes.PartialRecords
                    .Db = MyBase.Db
                    .CustomFieldSource = _avg_field
                    .Calculate()
                End With
            Else
                method_jew = Technical.GetMovingTechnical(MyBase.MAType, MyBase.Db, _avg_field, 13, 0.65, New Field(_jew), 0, MyBase.CalculateMode, False, False, 8)
                If (MyBase.CalculateTechnicals.ContainsKey(_jew)) Then
                    MyBase.CalculateTechnicals.Item(_jew) = method_jew
                Else
                    MyBase.CalculateTechnicals.Add(_jew, method_jew)
                End If
            End If
            jew_field = method_jew.Result.GetField(_jew)

            'TEETH
            Dim method_teeth As Technical = Nothing
            If (MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso MyBase.CalculateTechnicals.ContainsKey(_teeth)) Then
                method_teeth = MyBase.CalculateTechnicals.Item(_teeth)
                With method_teeth
                    .CalculateMode = CalculationModes.PartialRecords
                    .Db = MyBase.Db
                    .CustomFieldSource = _avg_field
                    .Calculate()
                End With
            Else
                method_teeth = Technical.GetMovingTechnical(MyBase.MAType, MyBase.Db, _avg_field, 8, 0.65, New Field(_teeth), 0, MyBase.CalculateMode, False, False, 5)
                If (MyBase.CalculateTechnicals.ContainsKey(_teeth)) Then
                    MyBase.CalculateTechnicals.Item(_teeth) = method_teeth
                Else
                    MyBase.CalculateTechnicals.Add(_teeth, method_teeth)
                End If
            End If
            teeth_field = method_teeth.Result.GetField(_teeth)

            Dim method_go_up As Technical = Nothing
            If (MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso MyBase.CalculateFields.ContainsKey(_go_up)) Then
                go_up_field = MyBase.CalculateFields.Item(_go_up)
                If (_recordcount <> go_up_field.Items.Count) Then go_up_field.Items.Add(NULL_VALUE)
                ' When GO_DOWN is also cached, this is replaced by _recordcount - 1 below, so both
                ' loops rescan only the last bar.
                _start = _recordcount
            Else
                go_up_field = New Field(_go_up, _recordcount)
            End If

            If (MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso MyBase.CalculateFields.ContainsKey(_go_down)) Then
                go_down_field = MyBase.CalculateFields.Item(_go_down)
                If (_recordcount <> go_down_field.Items.Count) Then go_down_field.Items.Add(NULL_VALUE)
                _start = _recordcount - 1
            Else
                go_down_field = New Field(_go_down, _recordcount)
                ' Full run: the cursor starts at _start before the first loop, which then sets the
                ' position explicitly on each bar.
                _db.SetPosition(_start)
            End If


            ' Runs one index past the last bar; at _i = _recordcount the result is forced to null
            ' and the write guard below skips it.
            For _i = _start To _recordcount
                Dim result As Double = NULL_VALUE
                ' A null source, JEW or TEETH value, or the extra final index, falls through to
                ' continue1 and yields null; otherwise control jumps to calculate1.
                If _field.GetValue(_i) <> NULL_VALUE Then
                    If jew_field.Items.Item(_i) = NULL_VALUE Then
                        GoTo continue1
                    End If
                    If teeth_field.Items.Item(_i) = NULL_VALUE Then
                        GoTo continue1
                    End If

                    If _i <> _recordcount Then GoTo calculate1
                End If
continue1:
                result = NULL_VALUE
                GoTo setValues1
calculate1:
                ' For example, JEW 10.5 and TEETH 10.2 give 0.3; the absolute value keeps GO_UP
                ' non-negative whichever line is higher.
                result = Math.Abs(Double.Parse(jew_field.Items.Item(_i)) - Double.Parse(teeth_field.Items.Item(_i)))
setValues1:
                ' Recordcount is refreshed on every iteration of this loop, null bars included.
                If (MyBase.CalculateValues.ContainsKey("Recordcount")) Then
                    MyBase.CalculateValues.Item("Recordcount") = _recordcount
                Else
                    MyBase.CalculateValues.Add("Recordcount", _recordcount)
                End If
                ' The cursor is set to each bar here; the second loop does not reset it and only
                ' advances it.
                _db.SetPosition(_i)
                If (_i >= 0 AndAlso _i < _recordcount) Then
                    If Not (MyBase.IsNotNullResult) AndAlso result <> NULL_VALUE Then MyBase.IsNotNullResult = True
                    go_up_field.SetValue(_i, result)
                End If

                _db.MoveNext()
            Next

            ' Same structure as the first loop, using TEETH and LIPS; the result is negated so
            ' GO_DOWN bars sit below zero.
            For _i = _start To _recordcount
                Dim result As Double = NULL_VALUE
                If _field.GetValue(_i) <> NULL_VALUE Then
                    If teeth_field.Items.Item(_i) = NULL_VALUE Then
                        GoTo continue2
                    End If
                    If lips_field.Items.Item(_i) = NULL_VALUE Then
                        GoTo continue2
                    End If

                    If _i <> _recordcount Then GoTo calculate2
                End If
continue2:
                result = NULL_VALUE
                GoTo setValues2
calculate2:
                ' For example, TEETH 10.2 and LIPS 10.0 give -0.2.
                result = -1 * Math.Abs(Double.Parse((teeth_field.Items.Item(_i) - Double.Parse(lips_field.Items.Item(_i)))))

                ' Unlike the first loop, this refresh runs only for bars that reach calculate2,
                ' because setValues2 follows this block.
                If (MyBase.CalculateValues.ContainsKey("Recordcount")) Then
                    MyBase.CalculateValues.Item("Recordcount") = _recordcount
                Else
                    MyBase.CalculateValues.Add("Recordcount", _recordcount)
                End If

setValues2:
                If (_i >= 0 AndAlso _i < _recordcount) Then
                    If Not (MyBase.IsNotNullResult) AndAlso result <> NULL_VALUE Then MyBase.IsNotNullResult = True
                    go_down_field.SetValue(_i, result)
                End If

                _db.MoveNext()
            Next

        End If


        If Not (MyBase.Result Is Nothing) Then
            MyBase.Result.Dispose()
        End If

        Dim rec As New Recordset
        rec.AddField(go_up_field)
        rec.AddField(go_down_field)

        MyBase.UpdateFiledInfo(go_up_field)
        MyBase.UpdateFiledInfo(go_down_field)

        ' Storing avg, the three averages and both outputs lets the next partial run find them by
        ' key; avg must be present for the partial branch to append rather than rebuild.
        If (MyBase.CalculateFields.ContainsKey("avg")) Then
            MyBase.CalculateFields.Item("avg") = _avg_field
        Else
            MyBase.CalculateFields.Add("avg", _avg_field)
        End If

        If (MyBase.CalculateFields.ContainsKey(_jew)) Then
            MyBase.CalculateFields.Item(_jew) = jew_field
        Else
            MyBase.CalculateFields.Add(_jew, jew_field)
        End If
        If (MyBase.CalculateFields.ContainsKey(_teeth)) Then
            MyBase.CalculateFields.Item(_teeth) = teeth_field
        Else
            MyBase.CalculateFields.Add(_teeth, teeth_field)
        End If
        If (MyBase.CalculateFields.ContainsKey(_lips)) Then
            MyBase.CalculateFields.Item(_lips) = lips_field
        Else
            MyBase.CalculateFields.Add(_lips, lips_field)
        End If

        If (MyBase.CalculateFields.ContainsKey(_go_up)) Then
            MyBase.CalculateFields.Item(_go_up) = go_up_field
        Else
            MyBase.CalculateFields.Add(_go_up, go_up_field)
        End If
        If (MyBase.CalculateFields.ContainsKey(_go_down)) Then
            MyBase.CalculateFields.Item(_go_down) = go_down_field
        Else
            MyBase.CalculateFields.Add(_go_down, go_down_field)
        End If
        'goto first record
        _db.MoveFirst()

        MyBase.Result = rec


    End Sub
End Class
