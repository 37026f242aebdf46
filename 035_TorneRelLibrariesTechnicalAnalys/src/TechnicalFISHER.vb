' Computes a Fisher Transform line over the bar midpoint (High + Low) / 2, plus a signal line that
' repeats the previous bar's value. Calculate takes the top and bottom of the range from HHV and
' LLV helper technicals. It caches those helpers in CalculateTechnicals under GN_HHV and GN_LLV,
' so a partial-records run recalculates the same instances. A single pass then smooths the
' midpoint's position in the range, clamps it, applies the log transform with a second smoothing,
' and writes both series into a new Result recordset that is also registered in CalculateFields.
Imports System.Drawing

''' <summary>
''' Fisher Transform is used to determine price reversals.
''' </summary>
''' <remarks></remarks>
Public Class TechnicalFISHER
    Inherits Technical

    ''' <summary>
    ''' Serves as both the indicator symbol and the output field name, so it is also the
    ''' CalculateFields key of the fisher series.
    ''' </summary>
    Public Const FISHER_STRING As String = "FT"
    Public Const SIGNAL_STRING As String = "SIGNAL"

    Sub New()
        MyBase.Name = "Fisher Transform"
        MyBase.Symbol = FISHER_STRING
        MyBase.Group = GroupTypes.Oscillator

        ' Calculate reads this as Parameters.Item(0) and passes it unchanged to both helper
        ' technicals.
        Dim param As New Parameter("Periods", 10, 65500, 2, 1)
        MyBase.Parameters.Add(param)

        Dim serie As LineSerie
        serie = New LineSerie(FISHER_STRING, Color.LawnGreen)
        MyBase.LineSeries.Add(serie)

        serie = New LineSerie(FISHER_STRING, Color.SlateGray)
        MyBase.LineSeries.Add(serie)

        MyBase.LineSize = LineSizes.Thin

        MyBase.CreateOnDefaultPanel = False

        ' Set description
        MyBase.Description = _
            "Fisher Transform or Fish indicator is used to determine price reversals." & _
            "The Fisher Transform formula transforms the probability density function of any waveform to a function similar to a Gaussian probability density function." & _
            "Bullish and bearish signals are generated when the Fisher line crosses above or below its signal line, which is the fisher transform one bar ago."
        MyBase.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo err
        Dim currentDb As Database
        Dim hhv, llv As Field
        Dim fisher_field, signal_field As Field

        Dim fisherName As String = FISHER_STRING
        Dim signalName As String = SIGNAL_STRING

        currentDb = MyBase.Db

        Dim pClose As Field = MyBase.Rs.GetField("Close")
        Dim pHigh As Field = MyBase.Rs.GetField("High")
        Dim pLow As Field = MyBase.Rs.GetField("Low")

        Dim period As Single = MyBase.Parameters.Item(0).Value
        ' With Periods 10 the names begin .FT(10) and .SIGNAL(10), followed by the text from
        ' getOptionalString.
        MyBase.LineSeries(0).DisplayName = String.Format(".{0}({1}) {2}", FISHER_STRING, period, getOptionalString())
        MyBase.LineSeries(1).DisplayName = String.Format(".{0}({1}) {2}", SIGNAL_STRING, period, getOptionalString())

        Dim _recordcount As Integer = MyBase.Db.GetRecordCount
        ' The Single period is converted to Integer; with Periods 10 the loop starts at bar 9, and
        ' earlier bars keep whatever the new Field held.
        Dim _startRecord As Integer = period - 1
        fisher_field = Nothing
        signal_field = Nothing

        fisher_field = New Field(fisherName, _recordcount)
        signal_field = New Field(signalName, _recordcount)
        ' Positions the shared Db cursor before the helpers run; the loop below reads by index and
        ' never moves it.
        MyBase.Db.SetPosition(_startRecord)

        Dim methodhhv As Technical = Nothing
        ' In partial-records mode the cached helper is recalculated in place; otherwise a new
        ' helper built with the current period replaces any cached one.
        If (MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("GN_HHV")) Then
            methodhhv = MyBase.CalculateTechnicals.Item("GN_HHV")
            With methodhhv
                .Db = MyBase.Db
                .CalculateMode = CalculationModes.PartialRecords
                .Calculate()
            End With
        Else
            methodhhv = New TechnicalHHV()
            With methodhhv
                .Db = MyBase.Db
                .FieldResult = New Field("HHV")
                .Parameters.Item(0).Value = period
                .Calculate()
            End With

            If (CalculateTechnicals.ContainsKey("GN_HHV")) Then
                CalculateTechnicals.Item("GN_HHV") = methodhhv
            Else
                CalculateTechnicals.Add("GN_HHV", methodhhv)
            End If

        End If

        Dim methodllv As Technical = Nothing
        If (MyBase.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("GN_LLV")) Then
            methodllv = MyBase.CalculateTechnicals.Item("GN_LLV")
            With methodllv
                .Db = MyBase.Db
                .CalculateMode = CalculationModes.PartialRecords
                .Calculate()
            End With
        Else
            methodllv = New TechnicalLLV()
            With methodllv
                .Db = MyBase.Db
                .FieldResult = New Field("LLV")
                .Parameters.Item(0).Value = period
                .Calculate()
            End With
            If (CalculateTechnicals.ContainsKey("GN_LLV")) Then
                CalculateTechnicals.Item("GN_LLV") = methodllv
            Else
                CalculateTechnicals.Add("GN_LLV", methodllv)
            End If
        End If

        ' The lookups depend on the names HHV and LLV, which were given to each helper's
        ' FieldResult when it was created.
        hhv = methodhhv.Result.GetField("HHV")
        llv = methodllv.Result.GetField("LLV")

        ' Both recursions start from 0, so the first computed bar carries no bias.
        Dim _preFisher As Double = 0 'initialization
        Dim _preSignal As Double = 0 'initialization
        Dim i As Integer
        For i = _startRecord To _recordcount - 1
            Dim _high As Double, _low As Double, _mp As Double
            Dim _maxhigh As Double, _minlow As Double
            Dim _value As Double = NULL_VALUE, _signal As Double = NULL_VALUE

            _high = pHigh.GetValue(i)
            _low = pLow.GetValue(i)
            _mp = NULL_VALUE
            _maxhigh = NULL_VALUE
            _minlow = NULL_VALUE

            _mp = (_high + _low) / 2
            _maxhigh = hhv.GetValue(i)
            _minlow = llv.GetValue(i)

            ' A bar with no range value writes null to both outputs and leaves both recursions
            ' untouched, so smoothing resumes from the last valid bar.
            If _maxhigh = NULL_VALUE OrElse _minlow = NULL_VALUE Then
                fisher_field.SetValue(i, NULL_VALUE)
                ' The signal at bar i holds the value written for bar i-1, so signal(i) equals
                ' fisher(i-1).
                signal_field.SetValue(i, NULL_VALUE)
            Else
                ' A flat range would divide by zero, so the bar takes 0 and _preFisher keeps its
                ' old value.
                If (_maxhigh = _minlow) Then
                    _value = 0.0
                Else
                    ' Each bar's value is 0.66 times the midpoint's position in the range
                    ' (centered on zero), plus 0.67 times the previous value. With the midpoint at
                    ' the top of the range and the seed of 0: 0.66*0.5 + 0.67*0 = 0.33.
                    _value = (0.66 * ((_mp - _minlow) / (_maxhigh - _minlow) - 0.5)) + (0.67 * _preFisher)
                    ' This is stored before the clamp below, so the recursion carries the
                    ' unclamped value into the next bar.
                    _preFisher = _value
                End If

                ' The clamp keeps (1 + v) / (1 - v) positive and finite; at 0.9999 the ratio is
                ' 19999 and its log is about 9.90.
                If (_value > 0.9999) Then _value = 0.9999
                If (_value < -0.9999) Then _value = -0.9999

                If (_value = NULL_VALUE) Then
                    _signal = 0.0
                Else
                    Dim _y As Double, _x As Double = 0.0
                    ' Half the log of this ratio is averaged equally with the previous output;
                    ' continuing the 0.33 case: 1.33 / 0.67 ≈ 1.985, log ≈ 0.686, output 0.343 +
                    ' 0.5 * 0 = 0.343.
                    _y = (1 + _value) / (1 - _value)
                    _x = System.Math.Log(_y)
                    _signal = (0.5 * _x) + (0.5 * _preSignal)
                    _preSignal = _signal
                End If

                If (_signal <> NULL_VALUE) Then
                    fisher_field.SetValue(i, _signal)
                    ' This reads the fisher value already written for bar i - 1, so the second
                    ' series lags the first by exactly one bar.
                    signal_field.SetValue(i, fisher_field.GetValue(i - 1))
                Else
                    fisher_field.SetValue(i, 0.0)
                    signal_field.SetValue(i, fisher_field.GetValue(i - 1))
                End If

            End If
        Next

        If Not (MyBase.Result Is Nothing) Then
            MyBase.Result.Dispose()
        End If

        Dim rec As New Recordset
        rec.AddField(fisher_field)
        rec.AddField(signal_field)
        ' Keying by field name (FT, SIGNAL) overwrites entries from an earlier run instead of
        ' adding duplicate keys.
        If (MyBase.CalculateFields.ContainsKey(fisher_field.Fieldname)) Then
            MyBase.CalculateFields.Item(fisher_field.Fieldname) = fisher_field
        Else
            MyBase.CalculateFields.Add(fisher_field.Fieldname, fisher_field)
        End If
        If (MyBase.CalculateFields.ContainsKey(signal_field.Fieldname)) Then
            MyBase.CalculateFields.Item(signal_field.Fieldname) = signal_field
        Else
            MyBase.CalculateFields.Add(signal_field.Fieldname, signal_field)
        End If

        MyBase.Result = rec

        Exit Sub
' Any failure in Calculate, including one raised by a helper, lands here and is rethrown as error
' 1105 with a generic message, leaving Result as it was.
err:
        Err.Raise(1105, "Oscillator.TRIX.UnexpectedError", "An unexpected error has occured")

    End Sub

End Class
