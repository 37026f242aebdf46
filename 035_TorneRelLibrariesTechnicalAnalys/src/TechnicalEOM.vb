' Computes Ease of Movement. Each record first gets a raw value: the change in the high-low
' midpoint divided by a ratio of volume to range. These raw values are then smoothed by a moving
' average of the configured MAType over the period parameter. The raw values go into a field named
' after the result, the average is cached in CalculateTechnicals under "Moving", and only the
' smoothed field, renamed to the result name, becomes Result.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Data
Public Class TechnicalEOM
    Inherits Technical
    Public Const EOM_STRING As String = "EOM"
    Public Sub New()
        Me.Name = "Ease Of Movement"
        Me.Symbol = EOM_STRING
        Me.Group = Technical.GroupTypes.Oscillator

        Me.MAType = Technical.MATypes.Simple

        Dim parameter As Parameter
        parameter = New Parameter("Periods", 14, 65500, 2, 1)
        Parameters.Add(parameter)
        Dim LineSerie As LineSerie
        LineSerie = New LineSerie(EOM_STRING, Color.BurlyWood)
        Me.LineSeries.Add(LineSerie)

        Me.LineSize = Technical.LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Ease of Movement oscillator shows a unique relationship between price change AndAlso volume."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim _Distance, _Day1_Distance As Double
        Dim _Distance_Move As Double
        Dim _Box_ratio As Double
        Dim _Eom As Double
        Dim _EomRs As Recordset = Nothing
        Dim _Eom_Field As Field
        Dim _High_Low As Field
        Dim _Difference As Decimal
        Dim _Eom_Technical As Technical
        Dim _result As Recordset
        Dim _periods As Single
        Dim i As Integer
        Dim _recordCount As Integer
        Dim _db As Database
        Dim _rs As Recordset
        Dim _startPosition As Integer
        Dim _resultRs As Recordset
        Dim _eomString As String

        If Me.FieldResult Is Nothing Then
            _eomString = EOM_STRING
        Else
            _eomString = Me.FieldResult.Fieldname
        End If

        _db = Me.Db
        _rs = Me.Rs
        _periods = Me.Parameters.Item(0).Value

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", EOM_STRING, Me.getOptionalString)

        _recordCount = _db.GetRecordCount()
        ' Record 0 is never written, because each value needs the previous record's midpoint. In
        ' PartialRecords mode with a cached field, only the last record is recomputed, after one
        ' NULL_VALUE slot is appended when the field's item count differs from the record count.
        _startPosition = 1
        _Eom_Field = Nothing
        _High_Low = Nothing
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(_eomString) AndAlso Me.CalculateFields(_eomString) IsNot Nothing Then
            _High_Low = Me.CalculateFields(_eomString)
            If _recordCount <> _High_Low.Items.Count Then
                _High_Low.Items.Add(Technical.NULL_VALUE)
            End If
            _startPosition = _recordCount - 1
        Else
            _High_Low = New Field(_eomString, _recordCount)
        End If

        For i = _startPosition To _recordCount - 1
            _Distance = CType((_rs.GetValue("High", i) + _rs.GetValue("Low", i)) / 2, Double)
            _Day1_Distance = CType((_rs.GetValue("High", i - 1) + _rs.GetValue("Low", i - 1)) / 2, Double)
            _Distance_Move = _Distance - _Day1_Distance
            ' Example: High 12, Low 10 and a previous midpoint of 10 give a move of 1. With volume
            ' 1,000,000, the box ratio is 1,000,000 * 100 / 1,000,000 / 2 = 50, so the raw value
            ' is 1 / 50 = 0.02.
            _Difference = _rs.GetValue("High", i) - _rs.GetValue("Low", i)
            ' A zero midpoint, zero range or zero volume yields 0 instead of a division by zero.
            If _Distance <> 0 AndAlso _Difference <> 0 Then
                _Box_ratio = CType(_rs.GetValue("Volume", i) * 100 / 1000000 / _Difference, Double)
                If _Box_ratio <> 0 Then
                    _Eom = _Distance_Move / _Box_ratio
                Else
                    _Eom = 0
                End If
            Else
                _Box_ratio = 0
                _Eom = 0
            End If
            _High_Low.SetValue(i, _Eom)
        Next i

        ' In PartialRecords mode the cached average is recalculated on the updated raw field;
        ' otherwise a new average is built over the whole raw field and cached.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving") Then
            _Eom_Technical = Me.CalculateTechnicals.Item("Moving")
            _Eom_Technical.CalculateMode = Technical.CalculationModes.PartialRecords
            _Eom_Technical.CustomFieldSource = _High_Low
            _Eom_Technical.Calculate()
        Else
            _Eom_Technical = Technical.GetMovingTechnical(CType(Me.MAType, MovingAverageType), _db, _High_Low, _periods, 0.65, New Field("MA", _recordCount), 0, Technical.CalculationModes.AllRecords, False, False, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving") Then
                Me.CalculateTechnicals.Item("Moving") = _Eom_Technical
            Else
                Me.CalculateTechnicals.Add("Moving", _Eom_Technical)
            End If
        End If
        _EomRs = _Eom_Technical.Result
        ' The average's MA field is renamed to the result name and is the only field returned; the
        ' raw values are not part of Result.
        _Eom_Field = _EomRs.GetField("MA")
        _Eom_Field.Fieldname = _eomString

        ' The previous Result is disposed before it is replaced.
        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        _resultRs = New Recordset
        _resultRs.AddField(_Eom_Field)
        Result = _resultRs
    End Sub

End Class
