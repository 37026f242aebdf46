' Produces the Beta series for a fund chart. The constructor sets up one line serie and one
' Periods parameter, and marks the indicator as using fund data. Calculate passes the BETA symbol,
' the period and the chart period to TechnicalTempFundIndicator. It then returns that helper's
' field as the sole field of Result and keeps it in CalculateFields so a partial run can reuse it.
Imports TorneRel.Libraries.TorneRel

Public Class TechnicalBETA
  Inherits Technical

  Public Const INDI_SYMBOL_STRING As String = "BETA"

  Public Sub New()
    MyBase.New()
    Name = "Beta."
    Symbol = INDI_SYMBOL_STRING
    Group = GroupTypes.Data
    Source = SourceTypes.Symbol
    SourceName = "{0}"

    ' Add Indicator Lines.
    Dim serie As LineSerie = New LineSerie(INDI_SYMBOL_STRING, mdlMain.oFundIndicatorColor)
    serie.DisplayType = LineSerie.LineSerieTypes.Line
    LineSeries.Add(serie)

    ' Module 1
    Dim objParam = New Parameter("Periods", 100, 65500, 1, 1)
    Parameters.Add(objParam)

    LineSize = LineSizes.Medium
    CreateOnDefaultPanel = False
    CreateOnActivePanel = False

    DecimalPlaces = 5

    Description = "Beta."

    ' Define use FundData
    UsingFundDataIndi = True
  End Sub

  Public Overrides Sub Calculate()
    ' Any exception ends the run and is passed on to the caller.
    Try
      MyBase.Calculate()

      Dim objDb As Database = Db
      Dim srcRecs As RecordSet = Rs
      Dim indiSymbolField As Field = srcRecs.GetField(INDI_SYMBOL_STRING)

      LineSeries(0).DisplayName = String.Format(".{0} {1}", INDI_SYMBOL_STRING, getOptionalString())

      ' Module 1
      Dim Period As Single = Parameters(0).Value

      Dim r, totalRecords, startRecord As Integer
      Dim tmpValue As Double
      Dim resultRecs As RecordSet

      ' Get Total Records
      totalRecords = objDb.GetRecordCount

      startRecord = 0
      Dim betaField As Field = Nothing
      Dim fieldResultName As String = "Beta."

      If fieldResultName = "" Then fieldResultName = INDI_SYMBOL_STRING

      ' Partial mode recomputes only the newest record when an earlier field is stored. A grown
      ' record count first gets a NULL_VALUE slot appended, then startRecord becomes the last
      ' index. Example: 120 records against 119 stored items appends one slot and sets startRecord
      ' to 119.
      If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldResultName) Then
        betaField = CalculateFields.Item(fieldResultName)
        If totalRecords <> betaField.Items.Count Then _
         betaField.Items.Add(TechnicalAnalysis.Technical.NULL_VALUE)
        startRecord = totalRecords - 1
      Else
        betaField = New Field(fieldResultName, totalRecords)
      End If

      Dim objTempFundIndi = New TechnicalTempFundIndicator

      Dim strChartPeriod = Me.ChartPeriod

      ' The field returned here replaces the one picked above and holds the values for records
      ' startRecord to totalRecords - 1.
      betaField = objTempFundIndi.Calculate(srcRecs, startRecord, totalRecords, Period, INDI_SYMBOL_STRING, fieldResultName, strChartPeriod)

      If Not Disabled Then
        ' Fill Result Array
        For r = startRecord To totalRecords - 1
          tmpValue = betaField.GetValue(r)
          ' Values are written back as read, so this loop only sets IsNotNullResult when some
          ' value in the range is not NULL_VALUE.
          If Not IsNotNullResult AndAlso tmpValue <> TechnicalAnalysis.Technical.NULL_VALUE Then IsNotNullResult = True
          betaField.SetValue(r, tmpValue)
        Next r
      End If

      resultRecs = New RecordSet
      If Not Result Is Nothing Then Result.Dispose()
      resultRecs.AddField(betaField)
      If CalculateFields.ContainsKey(betaField.Fieldname) Then
        CalculateFields(betaField.Fieldname) = betaField
      Else
        CalculateFields.Add(betaField.Fieldname, betaField)
      End If
      Result = resultRecs

    Catch ex As Exception
      Throw

    End Try
  End Sub
End Class
