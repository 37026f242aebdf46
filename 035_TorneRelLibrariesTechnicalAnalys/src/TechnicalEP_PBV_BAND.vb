' Draws a valuation band in price terms. The centre is a moving average of PBV times the record's
' BVS, and four lines sit one and two steps of Multiple times the STD technical's first field
' times BVS above and below it. Moving-average and STD helper technicals are fed the PBV field and
' kept in CalculateTechnicals under "Moving" and "STD" for reuse on later runs. The five resulting
' fields go into Result in top2, top1, centre, bot1, bot2 order, matching LineSeries 0 to 4, and
' each is cached in CalculateFields for partial recalculation.
Imports System.Drawing

Public Class TechnicalEP_PBV_BAND
    Inherits Technical
    ''' <summary>
    ''' The top and bottom names serve both as series labels and as the CalculateFields keys of the
    ''' four band fields; the centre is cached under fieldCode instead.
    ''' </summary>
    Public Const EP_PE_STRING_TOP2 As String = "EXPBV_BAND.top2"
    Public Const EP_PE_STRING_TOP1 As String = "EXPBV_BAND.top1"
    Public Const EP_PE_STRING As String = "EXPBV_BAND"
    Public Const EP_PE_STRING_BOT1 As String = "EXPBV_BAND.bot1"
    Public Const EP_PE_STRING_BOT2 As String = "EXPBV_BAND.bot2"
    Public Sub New()
        Me.Name = "Expect Price PBV Bands."
        Me.Symbol = EP_PE_STRING
        Me.Group = GroupTypes.Data
        Me.MAType = MATypes.Simple
        Me.Source = SourceTypes.Close
        ' Only this second assignment of Source remains in effect; MAType is passed on to both
        ' helper technicals.
        Me.Source = SourceTypes.Symbol

        Me.SourceName = "{0}"
        Dim serieAvg As LineSerie
        ' Periods sets the window of both the moving average and the STD helper; Multiple scales
        ' the band width.
        Dim param = New Parameter("Periods", 200, 65500, 1, 1)
        Me.Parameters.Add(param)
        param = New Parameter("Multiple", 1, 100, 0.01, 0.01)
        Me.Parameters.Add(param)

        serieAvg = New LineSerie(EP_PE_STRING_TOP2, ColorTranslator.FromHtml("#99B4D1"))
        serieAvg.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serieAvg)
        serieAvg = New LineSerie(EP_PE_STRING_TOP1, ColorTranslator.FromHtml("#99B4D1"))
        serieAvg.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serieAvg)
        serieAvg = New LineSerie(EP_PE_STRING, ColorTranslator.FromHtml("#FFFFC0"))
        serieAvg.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serieAvg)
        serieAvg = New LineSerie(EP_PE_STRING_BOT1, ColorTranslator.FromHtml("#99B4D1"))
        serieAvg.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serieAvg)
        serieAvg = New LineSerie(EP_PE_STRING_BOT2, ColorTranslator.FromHtml("#99B4D1"))
        serieAvg.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serieAvg)

        Me.LineSize = LineSizes.Medium

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.DecimalPlaces = 3
        Me.Description = "Expect Price PBV Bands."
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True
        UsingPSIMS = True
    End Sub
    Public Overrides Sub Calculate()
        Dim mltemp As Double
        MyBase.Calculate()

        Dim dbSource As Database
        Dim field_Pe, resultField, field_Bot1, field_Bot2, fieldNeo, field_Top1, field_Top2 As Field
        Dim maTechnical As Technical
        Dim rsMoving, rsSource As Recordset
        Dim mlPeriod As Single
        Dim mlRecCount As Integer
        Dim field_balue As Field
        Dim field_PBV As Field
        Dim mlmultipleToMultiple As Single
        Dim mlStartCalcIdx As Integer
        Dim mlStd As Technical

        '//EP_PE
        Dim fieldCode_Pe As String = "Expect Price PBV."
        ' Names the centre result field and also the output field of the moving-average helper,
        ' which is read back under this name.
        Dim fieldCode As String = "Expect Price PBV Bands."

        If fieldCode_Pe = "" Then
            fieldCode_Pe = EP_PE_STRING
        End If

        On Error GoTo ErrorHandler
        dbSource = Me.Db
        rsSource = Me.Rs
        ' PBV feeds both helpers; BVS converts their PBV-scale output back into price.
        field_PBV = rsSource.GetField("PBV")
        field_balue = rsSource.GetField("BVS")
        mlPeriod = Me.Parameters(0).Value 'mlPeriod
        mlmultipleToMultiple = Me.Parameters(1).Value 'mlmultipleToMultiple 
        ' Example: with Periods 200, the first label reads ".EXPBV_BAND.top2(200) " followed by
        ' getOptionalString.
        Me.LineSeries(0).DisplayName = String.Format(".{0}({1}) {2}", EP_PE_STRING_TOP2, mlPeriod, getOptionalString)
        Me.LineSeries(1).DisplayName = String.Format(".{0}({1}) {2}", EP_PE_STRING_TOP1, mlPeriod, getOptionalString)
        Me.LineSeries(2).DisplayName = String.Format(".{0}({1}) {2}", EP_PE_STRING, mlPeriod, getOptionalString)
        Me.LineSeries(3).DisplayName = String.Format(".{0}({1}) {2}", EP_PE_STRING_BOT1, mlPeriod, getOptionalString)
        Me.LineSeries(4).DisplayName = String.Format(".{0}({1}) {2}", EP_PE_STRING_BOT2, mlPeriod, getOptionalString)

        mlRecCount = dbSource.GetRecordCount()

        field_Top2 = Nothing
        field_Top1 = Nothing
        field_Bot1 = Nothing
        field_Bot2 = Nothing
        mlStartCalcIdx = 0

        '//EPPE
        field_Pe = Nothing
        ' Partial mode expects all four band fields to be cached under their names from an earlier
        ' full run. Whether to pad is decided by field_Top2's count alone.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(EP_PE_STRING_TOP2) Then
            field_Pe = New Field(fieldCode_Pe)

            field_Top2 = CalculateFields.Item(EP_PE_STRING_TOP2)
            field_Top1 = CalculateFields.Item(EP_PE_STRING_TOP1)
            field_Bot1 = CalculateFields.Item(EP_PE_STRING_BOT1)
            field_Bot2 = CalculateFields.Item(EP_PE_STRING_BOT2)
            If Not mlRecCount = field_Top2.Items.Count Then
                field_Pe.Items.Add(NULL_VALUE)
                field_Top2.Items.Add(NULL_VALUE)
                field_Top1.Items.Add(NULL_VALUE)
                field_Bot1.Items.Add(NULL_VALUE)
                field_Bot2.Items.Add(NULL_VALUE)
            End If

            mlStartCalcIdx = mlRecCount - 1
        Else
            field_Pe = New Field(fieldCode_Pe, mlRecCount)
            ' A full run starts every band field at NULL_VALUE for each record, so records the
            ' loop does not write stay blank.
            field_Top2 = New Field(EP_PE_STRING_TOP2, mlRecCount)
            field_Top1 = New Field(EP_PE_STRING_TOP1, mlRecCount)
            field_Bot1 = New Field(EP_PE_STRING_BOT1, mlRecCount)
            field_Bot2 = New Field(EP_PE_STRING_BOT2, mlRecCount)
        End If

        '//EPBPBV
        resultField = Nothing
        ' The centre field has its own cache entry under fieldCode; in partial mode either block
        ' sets the start index to the last record.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldCode) Then
            resultField = CalculateFields.Item(fieldCode)

            If Not mlRecCount = resultField.Items.Count Then
                resultField.Items.Add(NULL_VALUE)
            End If

            mlStartCalcIdx = mlRecCount - 1
        Else
            resultField = New Field(fieldCode, mlRecCount)
        End If

        'Avg
        mlRecCount = dbSource.GetRecordCount()
        maTechnical = Nothing
        'Get the technical from the hash table
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving") Then
            maTechnical = Me.CalculateTechnicals.Item("Moving")
            'Set the relative properties to the technical
            maTechnical.CalculateMode = CalculationModes.PartialRecords
            maTechnical.Db = Me.Db
            maTechnical.CustomFieldSource = field_PBV
            maTechnical.Calculate()
        Else
            ' Otherwise a new helper averages PBV over mlPeriod records into a field named
            ' fieldCode, and it is stored under "Moving", replacing any earlier one.
            maTechnical = Technical.GetMovingTechnical(Me.MAType, Me.Db, field_PBV, mlPeriod, 0.65, New Field(fieldCode), Nothing, Me.CalculateMode, False, False, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving") Then
                Me.CalculateTechnicals.Item("Moving") = maTechnical
            Else
                Me.CalculateTechnicals.Add("Moving", maTechnical)
            End If
        End If
        rsMoving = maTechnical.Result

        ' field_Pe now refers to the helper's output field, whose value for each record is the
        ' averaged PBV that becomes the centre.
        field_Pe = rsMoving.GetField(fieldCode)

        'Get from the hash
        If Me.CalculateTechnicals.ContainsKey("STD") Then
            mlStd = Me.CalculateTechnicals.Item("STD")
        Else
            mlStd = New TechnicalSTD()
        End If

        Dim currentValue As Double
        Dim currentValue_Bvs As Double
        ' The STD helper is reused whenever cached, in any mode, but each setting below is
        ' reassigned before it calculates; Period and Multiple go to its first two parameters.
        With mlStd
            .Db = Me.Db
            .CustomFieldSource = field_PBV

            .MAType = Me.MAType
            .Parameters(0).Value = mlPeriod
            .Parameters(1).Value = mlmultipleToMultiple
            .CalculateMode = Me.CalculateMode
            .Calculate()
        End With

        If CalculateTechnicals.ContainsKey("STD") Then
            CalculateTechnicals.Item("STD") = mlStd
        Else
            CalculateTechnicals.Add("STD", mlStd)
        End If

        ' Band width per record comes from the STD helper's first result field.
        fieldNeo = mlStd.Result.Fields(0)
        ' Example: an averaged PBV of 1.8 and a BVS of 20 give a centre of 36.
        For i As Integer = mlStartCalcIdx To (mlRecCount - 1)
            currentValue_Bvs = field_balue.GetValue(i)
            currentValue = field_Pe.GetValue(i)

            If Me.IsNotNullResult = False AndAlso currentValue <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            ' If the average or BVS is missing, the centre is 0 and this record's bands are left
            ' untouched, keeping NULL_VALUE or their cached value.
            If currentValue = NULL_VALUE OrElse currentValue_Bvs = NULL_VALUE Then
                currentValue = NULL_VALUE
                mltemp = 0
            Else
                mltemp = currentValue * currentValue_Bvs
            End If

            ' Nothing is written to the bands until a non-null average has been seen, nor where
            ' the STD value is missing.
            If Me.IsNotNullResult = False Then
            ElseIf Not (fieldNeo.GetValue(i) = NULL_VALUE OrElse currentValue = NULL_VALUE) Then
                ' Example: a centre of 36, a Multiple of 1, a deviation of 0.5 and a BVS of 20 give
                ' 46, 56, 26 and 16.
                field_Top1.SetValue(i, mltemp + (1 * mlmultipleToMultiple * fieldNeo.GetValue(i) * currentValue_Bvs))
                field_Top2.SetValue(i, mltemp + (2 * mlmultipleToMultiple * fieldNeo.GetValue(i) * currentValue_Bvs))
                field_Bot1.SetValue(i, mltemp - (1 * mlmultipleToMultiple * fieldNeo.GetValue(i) * currentValue_Bvs))
                field_Bot2.SetValue(i, mltemp - (2 * mlmultipleToMultiple * fieldNeo.GetValue(i) * currentValue_Bvs))
            End If
            ' A centre of 0, including the missing-data case above, is stored as NULL_VALUE.
            If mltemp = 0 Then
                resultField.SetValue(i, NULL_VALUE)
            Else
                resultField.SetValue(i, mltemp)
            End If
        Next

        Dim rs_EP_PE As New Recordset()

        ' The previous Result recordset is disposed before the new one replaces it.
        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If
        ' Fields are added in the same top2-to-bot2 order as the LineSeries created in the
        ' constructor.
        rs_EP_PE.AddField(field_Top2)
        rs_EP_PE.AddField(field_Top1)
        rs_EP_PE.AddField(resultField)
        rs_EP_PE.AddField(field_Bot1)
        rs_EP_PE.AddField(field_Bot2)

        ' The band fields were created with their constant names, so caching by Fieldname stores
        ' them under the keys the partial-mode branch looks up.
        If CalculateFields.ContainsKey(resultField.Fieldname) Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            'Add a field code into the calculation
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If

        'Top
        If CalculateFields.ContainsKey(field_Top2.Fieldname) Then
            CalculateFields(field_Top2.Fieldname) = field_Top2
        Else
            'Add a field code into the calculation
            CalculateFields.Add(field_Top2.Fieldname, field_Top2)
        End If

        If CalculateFields.ContainsKey(field_Top1.Fieldname) Then
            CalculateFields(field_Top1.Fieldname) = field_Top1
        Else
            'Add a field code into the calculation
            CalculateFields.Add(field_Top1.Fieldname, field_Top1)
        End If

        If CalculateFields.ContainsKey(field_Bot1.Fieldname) Then
            CalculateFields(field_Bot1.Fieldname) = field_Bot1
        Else
            'Add a field code into the calculation
            CalculateFields.Add(field_Bot1.Fieldname, field_Bot1)
        End If

        If CalculateFields.ContainsKey(field_Bot2.Fieldname) Then
            CalculateFields(field_Bot2.Fieldname) = field_Bot2
        Else
            'Add a field code into the calculation
            CalculateFields.Add(field_Bot2.Fieldname, field_Bot2)
        End If
        Me.Result = rs_EP_PE

        Exit Sub
ErrorHandler:
        ' Any error raised after On Error, including one from either helper technical, is replaced
        ' by error 1105.
        Err.Raise(1105, "General.EP_PE.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub
End Class
