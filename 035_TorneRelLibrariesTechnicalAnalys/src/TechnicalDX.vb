' Computes the Directional Movement DX oscillator from the DI+ and DI- results over the same
' number of periods. The constructor registers one Periods parameter and one line series.
' Calculate obtains DI+ and DI- from child technicals, fills a DX field index by index, and
' publishes it as Result. A full run builds the child technicals and the field fresh and caches
' them in CalculateTechnicals and CalculateFields. A partial run reuses those caches and touches
' only the last record, so it depends on an earlier full run having filled them.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Data
Imports System.Math
''' <summary>
''' DX is built from the results of the DI+ and DI- technicals over the same period.
''' </summary>
Public Class TechnicalDX
    Inherits Technical
    Public Const DX_STRING As String = "DX"

    Public Sub New()
        Me.Name = "Directional Movement DX"
        Me.Symbol = DX_STRING
        Me.Group = Technical.GroupTypes.Oscillator
        Dim parameter As Parameter
        ' Calculate reads this as Parameters item 0 and copies it into newly created DI+ and DI-
        ' technicals, so all three use one period count.
        parameter = New Parameter("Periods", 14, 65500, 1, 1)
        Parameters.Add(parameter)
        Dim LineSerie As LineSerie
        LineSerie = New LineSerie(TechnicalDX.DX_STRING, System.Drawing.ColorTranslator.FromHtml("#C0FFC0"))
        Me.LineSeries.Add(LineSerie)

        Me.LineSize = Technical.LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Welles Wilder's Directional Movement System contains five indicators; ADX, DI+, DI-, DX, AndAlso ADXR." & vbNewLine & "The ADX (Average Directional Movement Index) is an indicator of how much the market is trending, either up OrElse down: the higher the ADX line, the more the market is trending AndAlso the more suitable it becomes for a trend-following system. This indicator consists of two lines: DI+ AndAlso DI-, the first one being a measure of uptrend AndAlso the second one a measure of downtrend." & "Detailed information about this indicator AndAlso formulas can be found in Welles Wilder's book, New Concepts in Technical Trading Systems." & "The standard Directional Movement System draws a 14 period DI+ AndAlso a 14 period DI- in the same chart panel. ADX is also sometimes shown in the same chart panel."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim dm, _di_n, dx As Double
        Dim _moving_dip, _moving_din As Recordset
        Dim _value_dip, _value_din As Double
        Dim _value As Field
        Dim _Diference As Double
        Dim _tempTechnical As Technical
        Dim _moving_field As Field
        Dim _tempRs As Recordset
        Dim i, _periodCount As Integer
        Dim _periods As Single
        Dim _recordCount As Integer
        Dim _db As Database
        Dim _rs As Recordset
        Dim _resultRs As Recordset
        Dim _startPosition As Integer
        Dim _sourceString As String

        If Me.FieldResult Is Nothing Then
            _sourceString = DX_STRING
        Else
            _sourceString = Me.FieldResult.Fieldname
        End If
        _db = Me.Db
        _rs = Me.Rs

        ' Stored as a Single and compared with the integer index i, which decides where writing
        ' starts and which indexes are written.
        _periods = Me.Parameters.Item(0).Value

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", DX_STRING, Me.getOptionalString)

        ' The record count sizes a fresh DX field and sets the loop's upper bound at the last
        ' index.
        _recordCount = _db.GetRecordCount()
        ' // Calculates TDI of Positives

        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("TDIP") Then
            ' Reuses the cached DI+ instance with the current Db and recalculates it in partial
            ' mode. Its period is not copied again, so it keeps the value from the full run that
            ' created it.
            _tempTechnical = Me.CalculateTechnicals.Item("TDIP")
            _tempTechnical.CalculateMode = Technical.CalculationModes.PartialRecords
            _tempTechnical.Db = Me.Db
            _tempTechnical.Calculate()
        Else
            ' Without a cache entry, or in full mode, a new DI+ is calculated over all records and
            ' replaces any cached one.
            _tempTechnical = New TechnicalDIP
            _tempTechnical.Db = Me.Db
            _tempTechnical.Parameters.Item(0).Value = Me.Parameters.Item(0).Value
            _tempTechnical.Calculate()
            If Me.CalculateTechnicals.ContainsKey("TDIP") Then
                Me.CalculateTechnicals.Item("TDIP") = _tempTechnical
            Else
                Me.CalculateTechnicals.Add("TDIP", _tempTechnical)
            End If
        End If

        ' The DI+ values are later read from this recordset through the field named "DI+".
        _moving_dip = _tempTechnical.Result

        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("TDIN") Then
            _tempTechnical = Me.CalculateTechnicals.Item("TDIN")
            _tempTechnical.CalculateMode = Technical.CalculationModes.PartialRecords
            _tempTechnical.Db = Me.Db
            _tempTechnical.Calculate()
        Else
            ' DI- is cached under TDIN and is set up the same way as DI+.
            _tempTechnical = New TechnicalDIN
            _tempTechnical.Db = Me.Db
            _tempTechnical.Parameters.Item(0).Value = Me.Parameters.Item(0).Value
            _tempTechnical.Calculate()
            If Me.CalculateTechnicals.ContainsKey("TDIN") Then
                Me.CalculateTechnicals.Item("TDIN") = _tempTechnical
            Else
                Me.CalculateTechnicals.Add("TDIN", _tempTechnical)
            End If
        End If

        ' DI- values are read from this recordset through the field named "DI-".
        _moving_din = _tempTechnical.Result
        '// Initializing _field 1st partial
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(DX_STRING) Then
            ' The cached DX field from the previous run is extended in place rather than rebuilt.
            _moving_field = Me.CalculateFields(DX_STRING)
            ' When the database has grown, one NULL_VALUE slot is appended so the new last index
            ' can be written.
            If _recordCount <> _moving_field.Items.Count Then
                _moving_field.Items.Add(Technical.NULL_VALUE)
            End If
            ' Only the last record is recalculated in partial mode.
            _startPosition = _recordCount - 1
        Else
            _moving_field = New Field(DX_STRING, _recordCount)
            ' A full calculation starts at the period index, for example 14. Earlier slots stay as
            ' the new field holds them.
            _startPosition = _periods
        End If

        ' // Calculates the _field
        For i = _startPosition To _recordCount - 1
            ' Reads the DI+ and DI- values at the same index i from the two child results.
            _value_dip = _moving_dip.GetField("DI+").GetValue(i)
            _value_din = _moving_din.GetField("DI-").GetValue(i)
            ' DX = |DI+ - DI-| / (DI+ + DI-) * 100. For example, 25 and 15 give 10 / 40 * 100 =
            ' 25. A zero sum gives 0 instead of dividing by zero.
            _Diference = _value_dip + _value_din
            If _Diference <> 0 Then
                dx = Abs((_value_dip - _value_din) / _Diference) * 100
            Else
                dx = 0
            End If

            ' In partial mode i is the last index. Nothing is written while the data has fewer
            ' records than the period.
            If i >= _periods Then
                _moving_field.SetValue(i, dx)
            End If
        Next i

        ' The previous result recordset is disposed before the new one replaces it.
        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        ' The new Result wraps the same Field object that is cached below, so a later partial run
        ' keeps extending it.
        _resultRs = New Recordset
        _resultRs.AddField(_moving_field)
        ' The field is stored under DX_STRING even when FieldResult supplies another name.
        If Me.CalculateFields.ContainsKey(DX_STRING) Then
            Me.CalculateFields.Item(DX_STRING) = _moving_field
        Else
            Me.CalculateFields.Add(DX_STRING, _moving_field)
        End If
        ' Result is assigned last, after the field cache has been updated.
        Result = _resultRs
    End Sub

End Class
