''' <summary>
''' The Welles Wilder's Smoothing indicator is similar to an exponential moving average. The indicator does not 
''' use the standard exponential moving average formula. Welles Wilder described 1/14 of today's data + 13/14 of 
''' yesterday's average as a 14-day exponential moving average. <br></br>
''' </summary>
''' <remarks>
''' <b>Formula</b> (From Metastock's User Guide) <br></br>
''' <br></br>
''' <i>Initialization:</i> <b>N</b> (set by user) period avarage of the <b>Source</b> (Close) <br></br>
''' <i>Computation:</i>         today's average = (yesterday average * (<b>Periods</b> - 1) + current value) / <b>Periods</b> 
''' </remarks>
Public Class TechnicalWWS
    Inherits TorneRel.Windows.Forms.StockChart.Technical
#Region " Constructors "

    ''' <summary>
    ''' Parameters are added in a fixed order; Calculate reads them by index, with Periods at 0 and
    ''' Shifts at 1.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        With Me
            .Name = "WellesWilder Smoothing"

            .Symbol = WWS_STRING
            .Group = GroupTypes.MovingAverage
            .Source = SourceTypes.Close

            Dim lp As Parameter
            Dim ls As LineSerie

            ' Params
            lp = New Parameter("Periods", 14, 65500, 1, 1)
            Parameters.Add(lp)
            lp = New Parameter("Shifts", 0, 65500, -65500, 1)
            Parameters.Add(lp)

            ' Lines
            ls = New LineSerie(WWS_STRING, Color.AliceBlue)
            LineSeries.Add(ls)

            LineSize = LineSizes.Thin
            .CreateOnDefaultPanel = False
            .CreateOnActivePanel = True

            .Description = "The Welles Wilder's Smoothing indicator is similar to an exponential moving average. " & _
                "The indicator does not use the standard exponential moving average formula. Welles Wilder described " & _
                "1/14 of today's data + 13/14 of yesterday's average as a 14-day exponential moving average."

        End With
    End Sub

#End Region 'Constructors

#Region " Technical Strings Defined "

    Public Const WWS_STRING As String = "WWS"

#End Region 'Technical Strings Defined

#Region " Methods "

    Public Overrides Sub Calculate()
        Dim currentDb As Database
        Dim vSMA As Double
        Dim fld As New Field
        Dim period, shift As Integer
        Dim rsResult As New Recordset
        Dim vWWS As Double
        Dim fldSource As Field
        Dim lngStartRecord As Integer
        Dim lngStartCalculation As Integer
        Dim resultName As String

        If FieldNameResult.Length = 0 Then
            resultName = WWS_STRING
        Else
            resultName = FieldNameResult
        End If

        ' Any runtime failure below is reported as error 1105 with a generic message, and the
        ' original error is not passed on.
        On Error GoTo ErrorHandler

        currentDb = Db
        fldSource = FieldSource

        ' Calculate WWS
        Dim Period1, Period2 As Single
        Period1 = Parameters(0).Value
        Period2 = Parameters(1).Value

        period = fldSource.getRecordCount
        fld.initialize(period, resultName)
        lngStartRecord = GetStartRecord(fldSource)

        lngStartCalculation = 0
        ' The seed average is written on the last bar of the seeding window and the first smoothed
        ' value falls on the bar after it. With start record 1 and 14 periods, that is record 15.
        lngStartCalculation = lngStartRecord + Period1

        'Find initialization value
        '-------------------------
        For shift = lngStartRecord To lngStartRecord + Period1 - 1
            ' The seed is the plain average of the first Periods values from the start record.
            vSMA = vSMA + fldSource.getValue(shift)
        Next shift
        vSMA = vSMA / Period1
        If lngStartCalculation - 1 >= 1 And lngStartCalculation - 1 <= period Then fld.setValue(lngStartCalculation - 1, vSMA)

        'Welles Wilder's Smoothing (WWS)
        '-------------------------------
        For shift = lngStartCalculation To period
            ' Example with 14 periods: yesterday's average 10 and today's value 24 give (10 * 13 +
            ' 24) / 14 = 11.
            vWWS = ((vSMA * (Period1 - 1)) + fldSource.getValue(shift)) / Period1
            ' Only positions 1 to the record count are written, so the field is treated as
            ' 1-based.
            If shift >= 1 And shift <= period Then
                fld.setValue(shift, vWWS)
            End If
            ' Today's result becomes yesterday's average for the next bar.
            vSMA = vWWS
        Next shift

        rsResult.addField(fld)
        Result = rsResult
        Exit Sub

ErrorHandler:
        Err.Raise(1105, _
                    "MovingAverage.WellesWilderSmoothing.UnexpectedError", _
                    "An unexpected error has occured")
    End Sub

#End Region  'Methods

End Class
