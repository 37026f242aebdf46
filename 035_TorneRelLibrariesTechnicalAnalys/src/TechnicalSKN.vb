' Computes the Skewness. series for the SKN symbol by calling TechnicalTempFundIndicator with the
' records, a start position, the record count, the rounded Periods value and the chart period. The
' constructor fixes the single line series and parameter that Calculate reads by index. Output is
' a new one-field Recordset set as Result. The field is also cached by name for later partial
' runs.
Imports System.Math

Public Class TechnicalSKN : Inherits Technical

    Public Const INDI_SYMBOL_STRING As String = "SKN"

    Public Sub New()

        Name = "Skewness."
        Symbol = INDI_SYMBOL_STRING
        Group = Technical.GroupTypes.Data
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"

        Dim oLineSerie1 As New LineSerie(INDI_SYMBOL_STRING, oFundIndicatorColor)
        oLineSerie1.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(oLineSerie1)

        Dim oParameter1 As New Parameter("Periods", 100, 65500, 1, 1.0F)
        Parameters.Add(oParameter1)

        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 5
        Description = "Skewness."
        UsingFundDataIndi = True
    End Sub

    Public Overrides Sub Calculate()

        Try
            ' Base class work happens before Db and Rs are read.
            MyBase.Calculate()
            Dim field_name As String = "Skewness."
            If field_name = "" Then field_name = INDI_SYMBOL_STRING
            Dim oDb As Database = Db
            Dim oRs As Recordset = Rs
            Dim oField As Field = oRs.GetField(INDI_SYMBOL_STRING)

            Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", INDI_SYMBOL_STRING, getOptionalString)
            ' CInt rounds this on use, halves to even: 102.5 gives 102.
            Dim Periods As Single = Me.Parameters(0).Value
            Dim record_count As Integer = oDb.GetRecordCount
            Dim start_position As Integer = 0

            'create symbol field and add
            Dim oFieldSYMBOL As Field = Nothing
            ' Partial processing requires both the mode and a field cached under field_name. For
            ' example, 60 records with 59 cached items appends a NULL_VALUE and starts at 59.
            If CalculateMode = Technical.CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(field_name) Then
                oFieldSYMBOL = CalculateFields(field_name)
                If record_count <> oFieldSYMBOL.Items.Count Then
                    oFieldSYMBOL.Items.Add(CStr(Technical.NULL_VALUE))
                End If
                start_position = record_count - 1
            Else
                oFieldSYMBOL = New Field(field_name, record_count)
            End If

            Dim oTechnical As New TechnicalTempFundIndicator
            Dim chart_period As String = Me.ChartPeriod
            oFieldSYMBOL = oTechnical.Calculate(oRs, start_position, record_count, CInt(Periods), INDI_SYMBOL_STRING, field_name, chart_period)
            ' With Disabled True this scan is skipped, so IsNotNullResult stays unchanged, though
            ' the field is still stored.
            If Disabled = False Then
                For i As Integer = start_position To record_count - 1
                    Dim field_value As Double = oFieldSYMBOL.GetValue(i)
                    If Me.IsNotNullResult = False AndAlso field_value <> Technical.NULL_VALUE Then Me.IsNotNullResult = True
                    oFieldSYMBOL.SetValue(i, field_value)
                Next
            End If
            Dim oRecordset As New Recordset
            If Not (Result Is Nothing) Then Result.Dispose()
            oRecordset.AddField(oFieldSYMBOL)
            ' Keeping one cached entry per name lets the partial lookup find it next time.
            If CalculateFields.ContainsKey(oFieldSYMBOL.Fieldname) Then
                CalculateFields(oFieldSYMBOL.Fieldname) = oFieldSYMBOL
            Else
                CalculateFields.Add(oFieldSYMBOL.Fieldname, oFieldSYMBOL)
            End If
            Result = oRecordset

        Catch ex As Exception
            Throw
        End Try

    End Sub


End Class
