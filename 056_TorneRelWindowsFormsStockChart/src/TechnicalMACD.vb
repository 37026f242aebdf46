' Builds MACD, signal and histogram fields from the Close field using exponential moving averages
' from one reused TechnicalEMAV on the shared Db. Calculate takes the EMA of Close over each of
' the first two parameters and subtracts them record by record. It then runs the same EMA object
' over that difference to get the signal, and subtracts the signal to get the histogram. The three
' fields go into Result in that order, and the Db cursor is returned to the first record.
Imports TorneRel.Libraries.Database.DataCaching

Public Class TechnicalMACD
    Inherits Technical

    Public Const MACD_STRING As String = "MACD"
    Public Const MACD_SIGNAL_STRING As String = "Signal"
    Public Const MACD_HIST_STRING As String = "Hist"

    Public Sub New()
        Me.Name = "Moving Average Convergence / Divergence"
        Me.Symbol = TechnicalMACD.MACD_STRING
        Me.Group = Technical.GroupTypes.Oscillator

        Dim iLineSerie As LineSerie
        Dim iParameter As Parameter

        ' Calculate reads these by index: the MACD is the EMA over Parameters(1) minus the EMA
        ' over Parameters(0), so the defaults give EMA(12) minus EMA(26); Parameters(2) is the
        ' signal period.
        iParameter = New Parameter("Short Cycle", 26, 20, 1, 1)
        Me.Parameters.Add(iParameter)
        iParameter = New Parameter("Long Cycle", 12, 50, 1, 1)
        Me.Parameters.Add(iParameter)
        iParameter = New Parameter("Signal Periods", 9, 50, 1, 1)
        Me.Parameters.Add(iParameter)
        iLineSerie = New LineSerie(TechnicalMACD.MACD_STRING, Color.BurlyWood)
        Me.LineSeries.Add(iLineSerie)
        iLineSerie = New LineSerie(TechnicalMACD.MACD_SIGNAL_STRING, Color.Aqua)
        Me.LineSeries.Add(iLineSerie)
        iLineSerie = New LineSerie(TechnicalMACD.MACD_HIST_STRING, Color.Bisque)
        Me.LineSeries.Add(iLineSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False

        Me.Description = "The MACD is a moving average oscillator that shows potential overbought/oversold phases of market fluctuation. " & _
                         "The MACD is a calculation of two moving averages of the underlying price/indicator."
    End Sub

    ''' <exclude/>
    Public Overrides Sub Calculate()
        Dim iDb As Database
        Dim iRsShort As Recordset
        Dim iRsLong As Recordset
        Dim iPeriodShortEMA As Single
        Dim iPeriodLongEMA As Single
        Dim iFieldMacd As New Field
        Dim iFieldSignal As New Field
        Dim iFieldHist As New Field
        Dim iTechnicalEMA As TechnicalEMAV
        Dim iMACDValue As Double
        Dim iCount As Integer
        Dim iPosition As Integer
        Dim iResult As Recordset
        Dim iPeriodSignal As Single
        Dim iFieldSource As Field
        Dim iStartEMA As Integer
        Dim iFieldNameResult As String
        Dim iFieldNameResultSignal As String
        Dim iFieldNameResultHist As String

        iFieldNameResultSignal = TechnicalMACD.MACD_SIGNAL_STRING
        iFieldNameResultHist = TechnicalMACD.MACD_HIST_STRING
        If FieldNameResult.Length = 0 Then
            iFieldNameResult = TechnicalMACD.MACD_STRING
        Else
            iFieldNameResult = FieldNameResult
        End If

        iDb = Me.Db
        iRsShort = Me.Rs
        iPeriodShortEMA = CType(Me.Parameters(0), Parameter).Value
        iPeriodLongEMA = CType(Me.Parameters(1), Parameter).Value
        iPeriodSignal = CType(Me.Parameters(2), Parameter).Value

        iFieldSource = Me.FieldSource

        ' Errors from here on, including those inside TechnicalEMAV, are re-raised as 1105 with
        ' this class's source; the parameter reads above happen before the handler is set.
        On Error GoTo errHand

        iCount = iDb.getRecordCount
        iFieldMacd.initialize(iCount, iFieldNameResult)
        iFieldSignal.initialize(iCount, iFieldNameResultSignal)
        iFieldHist.initialize(iCount, iFieldNameResultHist)

        iTechnicalEMA = New TechnicalEMAV
        ' The same EMA object is recalculated with a new period each time, so each Result must be
        ' captured before the next Calculate; the first result lands in iRsLong and the second in
        ' iRsShort.
        With iTechnicalEMA
            .Db = iDb
            .CustomFieldSource = iRsShort.getField("Close")
            .FieldNameResult = "EMA"
            .Parameters(0).Value = iPeriodShortEMA
            .Calculate()
            iRsLong = .Result

            .Parameters(0).Value = iPeriodLongEMA
            .Calculate()
            iRsShort = .Result
        End With

        If iPeriodShortEMA > iPeriodLongEMA Then
            iStartEMA = iPeriodShortEMA + 1
        Else
            iStartEMA = iPeriodLongEMA + 1
        End If

        iStartEMA = 1

        ' The walk starts at record 1 once iStartEMA is set to 1, and the cursor and iPosition
        ' advance together; MoveNext is skipped at the last record so the cursor never passes the
        ' record count.
        iDb.setPosition(iStartEMA)
        ' Negative EMA values in both results are clamped to 0, from index 0 through the record
        ' count, before differencing.
        For iPosition = 0 To iCount
            If iRsShort.getValue("EMA", iPosition) < 0 Then iRsShort.setValue("EMA", iPosition, 0)
            If iRsLong.getValue("EMA", iPosition) < 0 Then iRsLong.setValue("EMA", iPosition, 0)
        Next iPosition

        For iPosition = iStartEMA To iCount
            iMACDValue = iRsShort.getValue("EMA", iDb.getPosition) - iRsLong.getValue("EMA", iDb.getPosition)
            iFieldMacd.setValue(iDb.getPosition, iMACDValue)
            If iDb.getPosition < iDb.getRecordCount Then iDb.MoveNext()
        Next iPosition

        ' Feeding the MACD field back as the custom source makes the signal an EMA of the MACD
        ' line over Parameters(2); its output field is then renamed to Signal.
        With iTechnicalEMA
            .CustomFieldSource = iFieldMacd
            .Parameters(0).Value = iPeriodSignal
            .Calculate()
            iRsLong = .Result
        End With

        iFieldSignal = iRsLong.getField("EMA")
        iFieldSignal.setName(iFieldNameResultSignal)

        iDb.setPosition(iStartEMA)
        ' Histogram equals MACD minus signal, indexed by iPosition, which matches the cursor
        ' because both start at iStartEMA; for example MACD 1.5 and signal 1.2 give 0.3.
        For iPosition = iStartEMA To iCount
            iFieldHist.setValue(iDb.getPosition, iFieldMacd.getValue(iPosition) - iFieldSignal.getValue(iPosition))
            If iDb.getPosition < iDb.getRecordCount Then iDb.MoveNext()
        Next iPosition
        iDb.MoveFirst()

        iResult = New Recordset
        iResult.addField(iFieldMacd)
        iResult.addField(iFieldSignal)
        iResult.addField(iFieldHist)
        Me.Result = iResult
        Exit Sub

errHand:    ' Class is in Error.
        Err.Raise(1105, _
                    "Oscillator.MACD.UnexpectedError", _
                    "An unexpected error has occured")
    End Sub
End Class
