''' <summary>
''' Produces an up-capture overlay whose values come from TechnicalTempFundIndicator rather than
''' being computed here. The constructor registers one line series, a Periods parameter defaulting
''' to 100 and the fund-data flag. Calculate prepares the result field for full or partial mode and
''' lets the helper produce the field for the range. It then records whether any value is non-null
''' and publishes the field through Result and CalculateFields.
''' </summary>
Public Class TechnicalUCAP
    Inherits Technical

    Public Const INDI_SYMBOL_STRING As String = "UCAP"

    Public Sub New()
        Me.Name = "Up Capture."
        Me.Symbol = TechnicalUCAP.INDI_SYMBOL_STRING
        Me.Group = Technical.GroupTypes.Data
        Me.Source = Technical.SourceTypes.Symbol
        Me.SourceName = "{0}"

        Dim tmpLs1 As LineSerie
        tmpLs1 = New LineSerie(TechnicalUCAP.INDI_SYMBOL_STRING, oFundIndicatorColor)
        tmpLs1.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(tmpLs1)

        Dim objParam As Parameter
        objParam = New Parameter("Periods", 100, 65500, 1, 1)
        Parameters.Add(objParam)

        LineSize = Technical.LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 5
        Description = "Up Capture."
        SupportOverlays = True
        isOverlaysOnly = True 'Chi ve Overlays
        UsingFundDataIndi = True
    End Sub

    ''' <summary>
    ''' Every exception is passed on to the caller.
    ''' </summary>
    Public Overrides Sub Calculate()
        Try
            MyBase.Calculate()

            ' The field is stored in CalculateFields under this name, which is how a later partial
            ' call finds it again.
            Dim sResultName As String = "Up Capture."
            If sResultName = "" Then sResultName = TechnicalUCAP.INDI_SYMBOL_STRING

            Dim objDb As Database = Db
            Dim objRs As Recordset = Rs
            Dim objFSource As Field = objRs.GetField(TechnicalUCAP.INDI_SYMBOL_STRING)
            LineSeries(0).DisplayName = String.Format(".{0} {1}", TechnicalUCAP.INDI_SYMBOL_STRING, getOptionalString())
            Dim iPeriods As Single = Parameters(0).Value
            Dim iRecordCount, iStartIndex As Integer
            iRecordCount = objDb.GetRecordCount
            iStartIndex = 0
            Dim objResultField As Field = Nothing
            ' Partial mode reuses the cached field, appending one NULL_VALUE slot when the record
            ' count changed, and narrows the range to the last record.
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
            ' The returned field replaces the one prepared above. The helper receives the range
            ' bounds, the period rounded by CInt, the UCAP symbol, the result name and the chart
            ' period.
            objResultField = oTmpTIndi.Calculate(objRs, iStartIndex, iRecordCount, CInt(iPeriods), TechnicalUCAP.INDI_SYMBOL_STRING, sResultName, sChartPeriod)

            ' Each value is written back unchanged, so the loop only sets IsNotNullResult at the
            ' first non-null value, and it is skipped when Disabled.
            If Not Me.Disabled Then
                Dim i As Integer
                For i = iStartIndex To iRecordCount - 1
                    Dim dbValue As Double = objResultField.GetValue(i)
                    If Not Me.IsNotNullResult AndAlso dbValue <> Technical.NULL_VALUE Then Me.IsNotNullResult = True
                    objResultField.SetValue(i, dbValue)
                Next
            End If

            Dim objResult As Recordset = New Recordset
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
