' Computes a detrended price oscillator: each record's value is the source value minus the moving
' average read a fixed number of records further on, half the period plus one. The average comes
' from a technical of the configured MAType, cached in CalculateTechnicals under "Moving". The
' output field is cached in CalculateFields under its name, so a PartialRecords call can reuse
' both and recompute only the tail of the data.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Data
Imports System.Math

Public Class TechnicalDPO
    Inherits Technical
    Public Const DPO_STRING As String = "DPO"
    Public Sub New()
        Me.Name = "Detrended Price Oscillator"
        Me.Symbol = DPO_STRING
        Me.Group = Technical.GroupTypes.Oscillator

        Me.MAType = Technical.MATypes.Simple
        Me.Source = Technical.SourceTypes.Close

        Dim parameter As Parameter
        ' This parameter, at position 0, is the only period Calculate reads.
        parameter = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(parameter)

        Dim LineSerie As LineSerie
        LineSerie = New LineSerie(DPO_STRING, Color.BurlyWood)
        Me.LineSeries.Add(LineSerie)

        Me.LineSize = Technical.LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Detrended Price Oscillator is used when long-term trends OrElse outliers must be removed from prices OrElse index indicators."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim moveRs As Recordset = Nothing
        Dim _valueSource, _valueDPO As Double
        Dim _field As Field
        Dim _moving As Technical
        Dim i As Integer
        Dim periods As Single
        Dim recordCount As Integer
        Dim startPosition As Integer
        Dim _db As Database
        Dim _rs As Recordset
        Dim _resultRs As Recordset
        Dim _processField As Field
        Dim centre As Integer
        Dim _sourceString As String
        If Me.FieldResult Is Nothing Then
            _sourceString = DPO_STRING
        Else
            _sourceString = Me.FieldResult.Fieldname
        End If

        _db = Me.Db
        periods = Me.Parameters.Item(0).Value
        _processField = Me.FieldSource

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", DPO_STRING, Me.getOptionalString)
        ' // Initializing _field
        recordCount = _db.GetRecordCount()
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving") Then
            _moving = Me.CalculateTechnicals.Item("Moving")
            _moving.CalculateMode = Technical.CalculationModes.PartialRecords
            _moving.CustomFieldSource = _processField
            _moving.Calculate()
        Else
            _moving = Technical.GetMovingTechnical(CType(Me.MAType, MovingAverageType), _db, _processField, periods, 0.65, New Field("MA", recordCount), 0, Technical.CalculationModes.AllRecords, False, False, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving") Then
                Me.CalculateTechnicals.Item("Moving") = _moving
            Else
                Me.CalculateTechnicals.Add("Moving", _moving)
            End If
        End If

        moveRs = _moving.Result
        ' centre is one past the first output record: periods/2 - 1 for even periods and (periods
        ' - 1)/2 for odd ones. With 14 periods, centre is 6 and the loop starts at record 5, which
        ' reads the average at 5 + 8 = 13.
        If periods Mod 2 = 0 Then
            centre = periods - (periods / 2 + 1)
        Else
            centre = periods - ((periods - 1) / 2 + 1)
        End If
        _field = Nothing
        ' For example, with 100 records and 14 periods the start becomes 6 + 100 - 14 = 92, so the
        ' loop covers records 91 to 99, and record 91 reads its average at 99, the last record.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(_sourceString) AndAlso Me.CalculateFields(_sourceString) IsNot Nothing Then
            _field = Me.CalculateFields(_sourceString)
            If recordCount <> _field.Items.Count Then
                _field.Items.Add(Technical.NULL_VALUE)
            End If
            ' In partial mode the loop starts at the first record whose shifted average has just
            ' become available.
            centre = Max(centre, centre + recordCount - periods)
        Else
            _field = New Field(_sourceString, recordCount)
        End If
        Dim _value, _check As Double
        ' Any exception outside the inner Try ends the loop and is passed on to the caller.
        Try
            For i = centre - 1 To recordCount - 1
                Try
                    ' //First _field is one that is off center as we just shift by (periods / 2 + 1)
                    If periods Mod 2 = 0 Then
                        ' Any exception from this lookup is turned into NULL_VALUE, so a single
                        ' failed index does not stop the loop.
                        _valueDPO = moveRs.GetValue("MA", i + periods / 2 + 1)
                    Else
                        _valueDPO = moveRs.GetValue("MA", i + (periods - 1) / 2 + 1)
                    End If
                Catch ex As Exception
                    _valueDPO = Technical.NULL_VALUE
                End Try

                ' A record is written only when the average, the source value and their difference
                ' are all non-null; otherwise its slot keeps whatever the field already holds.
                If _valueDPO <> Technical.NULL_VALUE AndAlso _processField.GetValue(i) <> Technical.NULL_VALUE Then
                    _check = _processField.GetValue(i) - _valueDPO
                    If Not Me.IsNotNullResult AndAlso _check <> Technical.NULL_VALUE Then
                        Me.IsNotNullResult = True
                    End If
                    If _check <> Technical.NULL_VALUE Then
                        _field.SetValue(i, _check)
                    End If
                End If
            Next i
        Catch ex1 As Exception
            Throw
        End Try

        ' The previous Result is disposed before the new recordset replaces it.
        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        _resultRs = New Recordset
        _resultRs.AddField(_field)
        ' Caching the field under its name lets the next PartialRecords call find and extend it.
        If Me.CalculateFields.ContainsKey(_field.Fieldname) Then
            Me.CalculateFields.Item(_field.Fieldname) = _field
        Else
            Me.CalculateFields.Add(_field.Fieldname, _field)
        End If
        Result = _resultRs
    End Sub

End Class
