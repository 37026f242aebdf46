''' <summary>
''' Produces a value-at-risk line whose values come from TechnicalTempFundIndicator, with a Periods
''' parameter defaulting to 100. Unlike UCAP it is not marked overlay-only. Calculate prepares the
''' result field for full or partial mode and replaces it with the field the helper returns. It then
''' records whether any value is non-null and publishes the field through Result and
''' CalculateFields.
''' </summary>
Public Class TechnicalVAR
    Inherits Technical

    Public Const INDI_SYMBOL_STRING As String = "VAR"

    Public Sub New()
        Me.Name = "Value at Risk."
        Me.Symbol = TechnicalVAR.INDI_SYMBOL_STRING
        Me.Group = Technical.GroupTypes.Data
        Me.Source = Technical.SourceTypes.Symbol
        Me.SourceName = "{0}"

        Dim tmpLs1 As LineSerie
        tmpLs1 = New LineSerie(TechnicalVAR.INDI_SYMBOL_STRING, oFundIndicatorColor)
        tmpLs1.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(tmpLs1)

        Dim objParam As Parameter
        objParam = New Parameter("Periods", 100, 65500, 1, 1)
        Parameters.Add(objParam)

        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 5
        Description = "Value at Risk."
        Me.UsingFundDataIndi = True
    End Sub

    ''' <summary>
    ''' Any exception is passed on to the caller.
    ''' </summary>
    Public Overrides Sub Calculate()
        Try
            MyBase.Calculate()

            ' This name keys the field in CalculateFields, so a later partial call can find and
            ' extend it.
            Dim sResultName As String = "Value at Risk."
            If sResultName = "" Then sResultName = TechnicalVAR.INDI_SYMBOL_STRING

            Dim objDb As Database = Db
            Dim objRs As Recordset = Rs
            Dim objFSource As Field = objRs.GetField(TechnicalVAR.INDI_SYMBOL_STRING)
            LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalVAR.INDI_SYMBOL_STRING, getOptionalString())
            Dim iPeriods As Single = Parameters(0).Value
            Dim iRecordCount, iStartIndex As Integer
            iRecordCount = objDb.GetRecordCount
            iStartIndex = 0
            Dim objResultField As Field = Nothing
            ' In PartialRecords mode the cached field gets one NULL_VALUE slot when the record
            ' count changed, and only the last record is in range; otherwise every record is.
            If CalculateMode = Technical.CalculationModes.PartialRecords Then
                If CalculateFields.ContainsKey(sResultName) Then
                    objResultField = CalculateFields(sResultName)
                    If iRecordCount <> objResultField.Items.Count Then
                        objResultField.Items.Add(Technical.NULL_VALUE)
                    End If
                    iStartIndex = iRecordCount - 1
                Else
                    objResultField = New Field(sResultName, iRecordCount)
                End If
            Else
                objResultField = New Field(sResultName, iRecordCount)
            End If

            Dim oTmpTIndi As New TechnicalTempFundIndicator
            Dim sChartPeriod As String = Me.ChartPeriod
            ' The helper's returned field replaces the one prepared above. It gets the start
            ' index, record count, period rounded by CInt, symbol, result name and chart period.
            objResultField = oTmpTIndi.Calculate(objRs, iStartIndex, iRecordCount, CInt(iPeriods), TechnicalVAR.INDI_SYMBOL_STRING, sResultName, sChartPeriod)

            ' The loop writes each value back unchanged and sets IsNotNullResult at the first
            ' non-null value; it is skipped when Disabled.
            If Not Me.Disabled Then
                Dim i As Integer
                For i = iStartIndex To iRecordCount - 1
                    Dim dbValue As Double = objResultField.GetValue(i)
                    If Not Me.IsNotNullResult AndAlso dbValue <> Technical.NULL_VALUE Then Me.IsNotNullResult = True
                    objResultField.SetValue(i, dbValue)
                Next
            End If

            Dim objResult As Recordset = New Recordset
            ' The old Result is disposed before the new recordset holding the returned field takes
            ' its place.
            If Not Me.Result Is Nothing Then Me.Result.Dispose()
            objResult.AddField(objResultField)
            If Me.CalculateFields.ContainsKey(objResultField.Fieldname) Then
                Me.CalculateFields(objResultField.Fieldname) = objResultField
            Else
                Me.CalculateFields.Add(objResultField.Fieldname, objResultField)
            End If
            Me.Result = objResult
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
