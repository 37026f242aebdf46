' Computes two independent MACD sets from closing prices. In each set, the MACD is a short
' exponential average minus a long one, the signal is an exponential average of that MACD, and the
' histogram is MACD minus signal. The constructor registers six period parameters and six output
' series, and Calculate reads both by position, so their order is fixed. Calculate keeps six
' moving-average technicals in CalculateTechnicals under "Moving1" to "Moving6", and its six
' output fields in CalculateFields under their field names. A later call in PartialRecords mode
' reuses both caches and recomputes only the newest record; where a cache entry is missing, that
' part falls back to a full calculation.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Data
Imports System.Math
Public Class TechnicalDMACD
    Inherits Technical
    ''' <summary>
    ''' These names are also the display names of the six series and the default field names and
    ''' cache keys of the calculated fields.
    ''' </summary>
    Public Const MACD1_STRING As String = "MACD1"
    Public Const MACD_SIGNAL1_STRING As String = "Signal1"
    Public Const MACD_HIST1_STRING As String = "Hist1"
    Public Const MACD2_STRING As String = "MACD2"
    Public Const MACD_SIGNAL2_STRING As String = "Signal2"
    Public Const MACD_HIST2_STRING As String = "Hist2"
    Public Sub New()
        Me.Name = "Double Moving Average Convergence / Divergence"
        Me.Symbol = "D_MACD"
        Me.Group = Technical.GroupTypes.Oscillator

        Dim parameter As Parameter
        ' Calculate reads parameters by position: 0 and 3 are the long periods, 1 and 4 the short
        ' periods, and 2 and 5 the signal periods, so adding or reordering parameters shifts every
        ' lookup.
        parameter = New Parameter("Long Cycle 1", 26, 999, 1, 1)
        Parameters.Add(parameter)
        parameter = New Parameter("Short Cycle 1", 12, 999, 1, 1)
        Parameters.Add(parameter)
        parameter = New Parameter("Signal Periods 1", 9, 999, 1, 1)
        Parameters.Add(parameter)

        parameter = New Parameter("Long Cycle 2", 35, 999, 1, 1)
        Parameters.Add(parameter)
        parameter = New Parameter("Short Cycle 2", 3, 999, 1, 1)
        Parameters.Add(parameter)
        parameter = New Parameter("Signal Periods 2", 5, 999, 1, 1)
        Parameters.Add(parameter)

        Dim LineSerie As LineSerie
        ' The six series follow the result's field order (MACD1, Signal1, Hist1, MACD2, Signal2,
        ' Hist2), and Calculate relies on this order when it sets display names by index.
        LineSerie = New LineSerie(MACD1_STRING, Color.BurlyWood)
        Me.LineSeries.Add(LineSerie)
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Histogram

        LineSerie = New LineSerie(MACD_SIGNAL1_STRING, Color.Aqua)
        Me.LineSeries.Add(LineSerie)
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line

        LineSerie = New LineSerie(MACD_HIST1_STRING, Color.Bisque)
        ' The histogram series are hidden but still calculated; Hist1 also drives the up/down
        ' colouring chosen at the end of Calculate.
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Hide
        Me.LineSeries.Add(LineSerie)

        LineSerie = New LineSerie(MACD2_STRING, Color.Green)
        Me.LineSeries.Add(LineSerie)
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line

        LineSerie = New LineSerie(MACD_SIGNAL2_STRING, Color.Orange)
        Me.LineSeries.Add(LineSerie)
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Line

        LineSerie = New LineSerie(MACD_HIST2_STRING, Color.Red)
        LineSerie.DisplayType = LineSerie.LineSerieTypes.Hide
        Me.LineSeries.Add(LineSerie)
        Me.LineSize = Technical.LineSizes.Thin
        Me.SupportSimulation = False
        ' In the series and result-field order, positions 3 and 4 are MACD2 and Signal2.
        Me.BuyFieldIndex = 3
        Me.SellFieldIndex = 4
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Double MACD Colored is an indicator that compares the Signal lines of 2 MACDs. This comparison can cause a much faster reaction than the normal MACD - less lag. Yet, the fast reaction is not such that it over-reacts. This indicator, like the normal MACD, can be slightly erratic. "
        Me.UsingPRSTFEX = True
        Me.SupportRealtimePortalCalculation = True
        Me.SupportDisplayUpDownColor = True
        Me.EnabledDisplayUpDownColor = True
        Me.DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"
    End Sub

    ''' <summary>
    ''' Builds each MACD set in four steps: the two exponential averages of Close, the MACD as their
    ''' difference, the signal as an exponential average of that MACD, and the histogram as MACD
    ''' minus signal. Each step handles set 1 and then set 2, and the new recordset is assigned to
    ''' Result only after every step has run.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim _MacdString1 As String
        Dim _MacdString2 As String

        ' When FieldResult is set, the first MACD field takes its name. The second MACD, signal and
        ' histogram fields always keep their constant names.
        If Me.FieldResult Is Nothing Then
            _MacdString1 = TechnicalDMACD.MACD1_STRING
            _MacdString2 = TechnicalDMACD.MACD2_STRING
        Else
            _MacdString1 = Me.FieldResult.Fieldname
            _MacdString2 = TechnicalDMACD.MACD2_STRING
        End If
        Dim _db As Database
        Dim _rs As Recordset
        Dim pMacdPeriods1 As Single
        Dim pSignalPeriods1 As Single
        Dim pPeriods1 As Single
        Dim pMacdPeriods2 As Single
        Dim pSignalPeriods2 As Single
        Dim pPeriods2 As Single
        Dim _maxhist1 As Integer
        Dim _field As Field
        Dim _field1 As Field
        Dim _hist1 As Field
        Dim _field2 As Field
        Dim _field3 As Field
        Dim _hist2 As Field
        Dim _value1, _value2 As Double
        Dim _peak1, _peak2, _peak3, _peak4, _peak5, _peak6 As Technical
        Dim tempRs1, tempRs2, tempRs3, tempRs4 As Recordset
        Dim _critical1 As Double
        Dim _critical2 As Double
        Dim i As Integer
        Dim _maxhist2 As Integer
        Dim recordCount As Integer
        Dim startPosition1 As Integer
        Dim startPosition2 As Integer

        Dim _resultRs As Recordset

        Dim _value, _value4 As Double

        Dim _differential1, _differential2 As Single
        Dim count1 As Integer
        Dim count2 As Integer

        Dim _sourceString1, _signalString1, _histString1 As String
        Dim _sourceString2, _signalString2, _histString2 As String

        _db = Me.Db
        _rs = Me.Rs

        ' pMacdPeriods1 and pMacdPeriods2 hold the long periods (defaults 26 and 35),
        ' pSignalPeriods1 and pSignalPeriods2 the short periods (12 and 3), and pPeriods1 and
        ' pPeriods2 the signal periods (9 and 5).
        pMacdPeriods1 = Me.Parameters.Item(0).Value
        pSignalPeriods1 = Me.Parameters.Item(1).Value
        pPeriods1 = Me.Parameters.Item(2).Value

        pMacdPeriods2 = Me.Parameters.Item(3).Value
        pSignalPeriods2 = Me.Parameters.Item(4).Value
        pPeriods2 = Me.Parameters.Item(5).Value

        _sourceString1 = TechnicalDMACD.MACD_SIGNAL1_STRING
        _histString1 = TechnicalDMACD.MACD_HIST1_STRING
        _sourceString2 = TechnicalDMACD.MACD_SIGNAL2_STRING
        _histString2 = TechnicalDMACD.MACD_HIST2_STRING

        ' Display names always use the constant names with a leading dot, even when FieldResult
        ' renames the MACD1 field.
        Me.LineSeries(0).DisplayName = String.Format(".{0}", TechnicalDMACD.MACD1_STRING)
        Me.LineSeries(1).DisplayName = String.Format(".{0}", TechnicalDMACD.MACD_SIGNAL1_STRING)
        Me.LineSeries(2).DisplayName = String.Format(".{0}", TechnicalDMACD.MACD_HIST1_STRING)
        Me.LineSeries(3).DisplayName = String.Format(".{0}", TechnicalDMACD.MACD2_STRING)
        Me.LineSeries(4).DisplayName = String.Format(".{0}", TechnicalDMACD.MACD_SIGNAL2_STRING)
        Me.LineSeries(5).DisplayName = String.Format(".{0}", TechnicalDMACD.MACD_HIST2_STRING)

        ' From here on, any runtime error jumps to L0 and skips the remaining steps, including the
        ' assignment of Result.
        On Error GoTo L0

        recordCount = _db.GetRecordCount()
        '// Initializing _field 1 (MACD field)
        If Me.EnabledRealtimePortalCalculation Then
            startPosition1 = 1
        Else
            ' In a full run, the MACD loop starts at max(long, short) - 1; with the defaults 26
            ' and 12, that is record 25.
            If pMacdPeriods1 > pSignalPeriods1 Then
                startPosition1 = pMacdPeriods1 - 1
            Else
                startPosition1 = pSignalPeriods1 - 1
            End If
        End If

        _field = Nothing
        ' In PartialRecords mode an existing field is reused. When its item count differs from the
        ' record count, exactly one NULL_VALUE slot is appended, and the start moves to the last
        ' record so only that record is recomputed. Any of the three checks for set 1 can move the
        ' start. A missing key, or one mapped to Nothing, gets a new field sized to the record
        ' count instead.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(_MacdString1) AndAlso Me.CalculateFields(_MacdString1) IsNot Nothing Then
            _field = Me.CalculateFields(_MacdString1)
            If recordCount <> _field.Items.Count Then
                _field.Items.Add(Technical.NULL_VALUE)
            End If
            startPosition1 = recordCount - 1
        Else
            _field = New Field(_MacdString1, recordCount)
        End If
        _field1 = Nothing
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(_sourceString1) AndAlso Me.CalculateFields(_sourceString1) IsNot Nothing Then
            _field1 = Me.CalculateFields(_sourceString1)
            If recordCount <> _field1.Items.Count Then
                _field1.Items.Add(Technical.NULL_VALUE)
            End If
            startPosition1 = recordCount - 1
        Else
            _field1 = New Field(_sourceString1, recordCount)
        End If
        _hist1 = Nothing
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(_histString1) AndAlso Me.CalculateFields(_histString1) IsNot Nothing Then
            _hist1 = Me.CalculateFields(_histString1)
            If recordCount <> _hist1.Items.Count Then
                _hist1.Items.Add(Technical.NULL_VALUE)
            End If
            startPosition1 = recordCount - 1
        Else
            _hist1 = New Field(_histString1, recordCount)
        End If
        If Me.EnabledRealtimePortalCalculation Then
            startPosition2 = 1
        Else
            ' Same start rule for set 2: with the defaults 35 and 3, the loop starts at record 34.
            If pMacdPeriods2 > pSignalPeriods2 Then
                startPosition2 = pMacdPeriods2 - 1
            Else
                startPosition2 = pSignalPeriods2 - 1
            End If
        End If
        ' Initializing _field 2 (MACD field)
        _field2 = Nothing
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(_MacdString2) AndAlso Me.CalculateFields(_MacdString2) IsNot Nothing Then
            _field2 = Me.CalculateFields(_MacdString2)
            If recordCount <> _field2.Items.Count Then
                _field2.Items.Add(Technical.NULL_VALUE)
            End If
            startPosition2 = recordCount - 1
        Else
            _field2 = New Field(_MacdString2, recordCount)
        End If
        _field3 = Nothing
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(_sourceString2) AndAlso Me.CalculateFields(_sourceString2) IsNot Nothing Then
            _field3 = Me.CalculateFields(_sourceString2)
            If recordCount <> _field3.Items.Count Then
                _field3.Items.Add(Technical.NULL_VALUE)
            End If
            startPosition2 = recordCount - 1
        Else
            _field3 = New Field(_sourceString2, recordCount)
        End If
        _hist2 = Nothing
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(_histString2) AndAlso Me.CalculateFields(_histString2) IsNot Nothing Then
            _hist2 = Me.CalculateFields(_histString2)
            If recordCount <> _hist2.Items.Count Then
                _hist2.Items.Add(Technical.NULL_VALUE)
            End If
            startPosition2 = recordCount - 1
        Else
            _hist2 = New Field(_histString2, recordCount)
        End If

        ' Each of the four averages of Close is either the cached technical, recalculated in
        ' PartialRecords mode on the current Close field, or a new full calculation that replaces
        ' or adds the cache entry. Moving1 and Moving2 are the long and short averages of set 1;
        ' Moving3 and Moving4 are those of set 2.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving1") Then
            _peak1 = Me.CalculateTechnicals.Item("Moving1")
            _peak1.CalculateMode = Technical.CalculationModes.PartialRecords
            _peak1.CustomFieldSource = _rs.GetField("Close")
            ' The real-time flag is passed to the cached technical only when this indicator
            ' supports real-time portal calculation.
            If Me.SupportRealtimePortalCalculation Then
                _peak1.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
            End If
            _peak1.Calculate()
        Else
            _peak1 = Technical.GetMovingTechnical(MovingAverageType.Exponential, _db, _rs.GetField("Close"), pMacdPeriods1, 0.65, New Field("EMA"), 0, Technical.CalculationModes.AllRecords, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving1") Then
                Me.CalculateTechnicals.Item("Moving1") = _peak1
            Else
                Me.CalculateTechnicals.Add("Moving1", _peak1)
            End If
        End If
        tempRs1 = _peak1.Result
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving2") Then
            _peak2 = Me.CalculateTechnicals.Item("Moving2")
            _peak2.CalculateMode = Technical.CalculationModes.PartialRecords
            _peak2.CustomFieldSource = _rs.GetField("Close")
            If Me.SupportRealtimePortalCalculation Then
                _peak2.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
            End If
            _peak2.Calculate()
        Else
            _peak2 = Technical.GetMovingTechnical(MovingAverageType.Exponential, _db, _rs.GetField("Close"), pSignalPeriods1, 0.65, New Field("EMA"), 0, Technical.CalculationModes.AllRecords, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving2") Then
                Me.CalculateTechnicals.Item("Moving2") = _peak2
            Else
                Me.CalculateTechnicals.Add("Moving2", _peak2)
            End If
        End If
        tempRs2 = _peak2.Result

        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving3") Then
            _peak3 = Me.CalculateTechnicals.Item("Moving3")
            _peak3.CalculateMode = Technical.CalculationModes.PartialRecords
            _peak3.CustomFieldSource = _rs.GetField("Close")
            If Me.SupportRealtimePortalCalculation Then
                _peak3.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
            End If
            _peak3.Calculate()
        Else
            _peak3 = Technical.GetMovingTechnical(MovingAverageType.Exponential, _db, _rs.GetField("Close"), pMacdPeriods2, 0.65, New Field("EMA"), 0, Technical.CalculationModes.AllRecords, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving3") Then
                Me.CalculateTechnicals.Item("Moving3") = _peak3
            Else
                Me.CalculateTechnicals.Add("Moving3", _peak3)
            End If
        End If
        tempRs3 = _peak3.Result
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving4") Then
            _peak4 = Me.CalculateTechnicals.Item("Moving4")
            _peak4.CalculateMode = Technical.CalculationModes.PartialRecords
            _peak4.CustomFieldSource = _rs.GetField("Close")
            If Me.SupportRealtimePortalCalculation Then
                _peak4.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
            End If
            _peak4.Calculate()
        Else
            _peak4 = Technical.GetMovingTechnical(MovingAverageType.Exponential, _db, _rs.GetField("Close"), pSignalPeriods2, 0.65, New Field("EMA"), 0, Technical.CalculationModes.AllRecords, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving4") Then
                Me.CalculateTechnicals.Item("Moving4") = _peak4
            Else
                Me.CalculateTechnicals.Add("Moving4", _peak4)
            End If
        End If
        tempRs4 = _peak4.Result

        ' The database cursor, not i, indexes the averages and the output field. It starts at the
        ' same record as i and advances once per pass, so the two stay in step. In a full run with
        ' the defaults, the first MACD1 value, at record 25, is the 12-period average minus the
        ' 26-period average at that record.
        _db.SetPosition(startPosition1)
        For i = startPosition1 To recordCount - 1
            _value1 = _rs.GetField("Close").GetValue(i)

            _value = tempRs2.GetValue("EMA", _db.GetPosition) - tempRs1.GetValue("EMA", _db.GetPosition)
            ' IsNotNullResult turns True at the first calculated value that differs from
            ' NULL_VALUE and is not reset anywhere in this method.
            If Not Me.IsNotNullResult AndAlso _value <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
            _field.SetValue(_db.GetPosition, _value)

            If _db.GetPosition < _db.GetRecordCount Then
                _db.MoveNext()
            End If
        Next i
        ' The cursor is reset here because the first loop left it at the end of the data.
        _db.SetPosition(startPosition2)
        ' // Calculates the 2nd _field
        For i = startPosition2 To recordCount - 1
            _value2 = _rs.GetField("Close").GetValue(i)

            ' MACD2 is the short average (default 3) minus the long average (default 35) at the
            ' cursor position.
            _value = tempRs4.GetValue("EMA", _db.GetPosition) - tempRs3.GetValue("EMA", _db.GetPosition)
            If Not Me.IsNotNullResult AndAlso _value <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
            _field2.SetValue(_db.GetPosition, _value)

            If _db.GetPosition < _db.GetRecordCount Then
                _db.MoveNext()
            End If
        Next i

        If Me.EnabledRealtimePortalCalculation Then
            startPosition1 = 1
        Else
            ' The histogram starts later than the MACD, at long period plus signal period minus 2.
            ' With the defaults, that is 26 + 9 - 2 = 33 for set 1 and 35 + 5 - 2 = 38 for set 2.
            startPosition1 = pMacdPeriods1 + pPeriods1 - 2
        End If

        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving5") Then
            _peak5 = Me.CalculateTechnicals.Item("Moving5")
            _peak5.CalculateMode = Technical.CalculationModes.PartialRecords
            ' Signal1 is an exponential average of the MACD1 field over the signal period. In
            ' PartialRecords mode the cached Moving5 is recalculated on the updated MACD1 field,
            ' and the histogram loop is cut to the last record.
            _peak5.CustomFieldSource = _field
            If Me.SupportRealtimePortalCalculation Then
                _peak5.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
            End If
            _peak5.Calculate()
            startPosition1 = recordCount - 1
        Else
            _peak5 = Technical.GetMovingTechnical(MovingAverageType.Exponential, _db, _field, pPeriods1, 0.65, New Field("EMA"), 0, Technical.CalculationModes.AllRecords, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving5") Then
                Me.CalculateTechnicals.Item("Moving5") = _peak5
            Else
                Me.CalculateTechnicals.Add("Moving5", _peak5)
            End If
        End If
        tempRs1 = _peak5.Result
        ' The EMA field of the average's result becomes the Signal1 field, replacing the field
        ' prepared earlier under that name. It is renamed so it is stored and looked up under the
        ' signal name.
        _field1 = tempRs1.GetField("EMA")
        _field1.Fieldname = _sourceString1

        If Me.EnabledRealtimePortalCalculation Then
            startPosition2 = 1
        Else
            startPosition2 = pMacdPeriods2 + pPeriods2 - 2
        End If
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving6") Then
            _peak6 = Me.CalculateTechnicals.Item("Moving6")
            _peak6.CalculateMode = Technical.CalculationModes.PartialRecords
            ' Same as set 1: Moving6 averages the MACD2 field over the signal period of set 2, and
            ' its result becomes Signal2.
            _peak6.CustomFieldSource = _field2
            If Me.SupportRealtimePortalCalculation Then
                _peak6.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
            End If
            _peak6.Calculate()
            startPosition2 = recordCount - 1
        Else
            _peak6 = Technical.GetMovingTechnical(MovingAverageType.Exponential, _db, _field2, pPeriods2, 0.65, New Field("EMA"), 0, Technical.CalculationModes.AllRecords, Me.SupportRealtimePortalCalculation, Me.EnabledRealtimePortalCalculation, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving6") Then
                Me.CalculateTechnicals.Item("Moving6") = _peak6
            Else
                Me.CalculateTechnicals.Add("Moving6", _peak6)
            End If
        End If
        tempRs3 = _peak6.Result
        _field3 = tempRs3.GetField("EMA")
        _field3.Fieldname = _sourceString2

        ' Each histogram value is MACD minus signal at the same index, or NULL_VALUE when either
        ' input is null; for example, MACD1 0.8 and Signal1 0.5 give Hist1 0.3.
        For i = startPosition1 To recordCount - 1
            _critical1 = _field.GetValue(i)
            _differential1 = _field1.GetValue(i)
            If _critical1 <> Technical.NULL_VALUE AndAlso _differential1 <> Technical.NULL_VALUE Then
                _value = _critical1 - _differential1
            Else
                _value = Technical.NULL_VALUE
            End If
            _hist1.SetValue(i, _value)
        Next i

        ' Same rule for set 2, starting at startPosition2: Hist2 is MACD2 minus Signal2.
        For i = startPosition2 To recordCount - 1
            _critical2 = _field2.GetValue(i)
            _differential2 = _field3.GetValue(i)
            If _critical2 <> Technical.NULL_VALUE AndAlso _differential2 <> Technical.NULL_VALUE Then
                _value = _critical2 - _differential2
            Else
                _value = Technical.NULL_VALUE
            End If
            _hist2.SetValue(i, _value)
        Next i

        ' The field order here matches the series order set in the constructor.
        _resultRs = New Recordset
        _resultRs.AddField(_field)
        _resultRs.AddField(_field1)
        _resultRs.AddField(_hist1)
        _resultRs.AddField(_field2)
        _resultRs.AddField(_field3)
        _resultRs.AddField(_hist2)
        Me.SerieNameToDisplayUpDown = _hist1.Fieldname
        ' Each output field is stored or replaced in CalculateFields under its field name, the key
        ' the PartialRecords branches look up on the next call; the MACD1 key is FieldResult's
        ' name when one is set.
        If Me.CalculateFields.ContainsKey(_field.Fieldname) Then
            Me.CalculateFields.Item(_field.Fieldname) = _field
        Else
            Me.CalculateFields.Add(_field.Fieldname, _field)
        End If
        If Me.CalculateFields.ContainsKey(_field1.Fieldname) Then
            Me.CalculateFields.Item(_field1.Fieldname) = _field1
        Else
            Me.CalculateFields.Add(_field1.Fieldname, _field1)
        End If
        If Me.CalculateFields.ContainsKey(_hist1.Fieldname) Then
            Me.CalculateFields.Item(_hist1.Fieldname) = _hist1
        Else
            Me.CalculateFields.Add(_hist1.Fieldname, _hist1)
        End If
        If Me.CalculateFields.ContainsKey(_field2.Fieldname) Then
            Me.CalculateFields.Item(_field2.Fieldname) = _field2
        Else
            Me.CalculateFields.Add(_field2.Fieldname, _field2)
        End If
        If Me.CalculateFields.ContainsKey(_field3.Fieldname) Then
            Me.CalculateFields.Item(_field3.Fieldname) = _field3
        Else
            Me.CalculateFields.Add(_field3.Fieldname, _field3)
        End If
        If Me.CalculateFields.ContainsKey(_hist2.Fieldname) Then
            Me.CalculateFields.Item(_hist2.Fieldname) = _hist2
        Else
            Me.CalculateFields.Add(_hist2.Fieldname, _hist2)
        End If
        Result = _resultRs
        Exit Sub

L0:
        ' The original error is not passed on; callers receive error number vbObjectError + 1105
        ' with a generic message, and Result keeps its earlier value.
        Err.Raise(vbObjectError + 1105, "Oscillator.MACD.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
