''' <summary>
''' Calculates a Sortino Ratio series for the current symbol and exposes it as a single line on its
''' own panel, with a "Periods" setting. The constructor sets up one line series and one parameter.
''' Calculate passes the record range and that period to TechnicalTempFundIndicator and scans the
''' returned field for non-null values. It then caches the field in CalculateFields under its name
''' and wraps it in a new Recordset as Result.
''' </summary>
Public Class TechnicalSTR
    Inherits Technical

    Public Const INDI_SYMBOL_STRING As String = "STR"

    Sub New()
        Name = ("Sortino Ratio.")
        Symbol = INDI_SYMBOL_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        'Lines
        Dim oLine As New LineSerie(INDI_SYMBOL_STRING, oFundIndicatorColor)
        oLine.DisplayType = TorneRel.Libraries.TechnicalAnalysis.LineSerie.LineSerieTypes.Line
        LineSeries.Add(oLine)

        'Parameter
        Dim Par1 As New Parameter("Periods", 100, 65500, 1, 1)
        Parameters.Add(Par1)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False

        CreateOnActivePanel = False
        DecimalPlaces = 5
        Description = ("Sortino Ratio.")
        UsingFundDataIndi = True
    End Sub

    Public Overrides Sub Calculate()
        Try
            MyBase.Calculate()
            ' This string is both the output field name and the CalculateFields key, so a partial
            ' run can find the field stored by the previous run.
            Dim strIni As String = "Sortino Ratio."
            If strIni = "" Then strIni = INDI_SYMBOL_STRING

            With Db
                With Rs

                    Dim fieldFund As Field = .GetField(INDI_SYMBOL_STRING)

                    'Output legend
                    LineSeries(0).DisplayName = String.Format(".{0} {1}", INDI_SYMBOL_STRING, getOptionalString)

                    ' The "Periods" parameter value is passed to the helper as the day count.
                    Dim days As Single = Parameters(0).Value

                    'Calculation Here!
                    Dim symbolRecordCount As Integer = Db.GetRecordCount
                    Dim iInit As Integer = 0

                    'Get Last Field
                    Dim oField As Field
                    ' In partial mode only the last record is recomputed; for example, with 250
                    ' records and a stored field of 249 items, one NULL_VALUE slot is appended and
                    ' iInit becomes 249.
                    If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(strIni) Then
                        oField = CalculateFields(strIni)
                        If symbolRecordCount <> oField.Items.Count Then
                            oField.Items.Add(NULL_VALUE)
                        End If
                        iInit = symbolRecordCount - 1
                    Else
                        oField = New Field(strIni, symbolRecordCount)
                    End If

                    Dim tempInd As New TechnicalTempFundIndicator
                    oField = tempInd.Calculate(Rs, iInit, symbolRecordCount, days, INDI_SYMBOL_STRING, strIni, ChartPeriod)
                    If Not Disabled Then
                        For i As Integer = iInit To symbolRecordCount - 1
                            Dim value As Double = oField.GetValue(i)
                            ' IsNotNullResult becomes true at the first non-null value in the
                            ' recalculated range and then stays true.
                            If Not IsNotNullResult AndAlso value <> NULL_VALUE Then IsNotNullResult = True
                            oField.SetValue(i, value)
                        Next
                    End If

                    Dim oRecordset As New Recordset      'Create a new recordset
                    ' The previous Result is disposed before it is replaced by the new recordset.
                    If Not Result Is Nothing Then Result.Dispose()
                    oRecordset.AddField(oField)             'Add the field

                    ' The field is stored under its own name, replacing any earlier entry for the
                    ' next partial run.
                    If CalculateFields.ContainsKey(oField.Fieldname) = True Then
                        CalculateFields(oField.Fieldname) = oField
                    Else
                        CalculateFields.Add(oField.Fieldname, oField)
                    End If

                    Result = oRecordset
                End With
            End With
        Catch ex As Exception
            ' Throw rethrows the exception with its original stack trace.
            Throw
        End Try

    End Sub
End Class
