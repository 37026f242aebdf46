' Projects a price by multiplying each record's BVS value by the Periods parameter and shows it as
' one overlay line on the active panel. Calculate writes the products into a field cached in
' CalculateFields under the name "Expect Price PBV.". A partial run can then pad that field and
' recompute just the last record. The field is published as a new one-field Result recordset.
Imports System.Drawing

Public Class TechnicalEP_PBV
    Inherits Technical
    Public Const EP_PBV_STRING As String = "EXPBV"
    Public Sub New()
        Me.Name = "Expect Price PBV."
        Me.Symbol = EP_PBV_STRING
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol

        Me.SourceName = "{0}"
        Dim serieAvg As LineSerie
        serieAvg = New LineSerie(EP_PBV_STRING, ColorTranslator.FromHtml("#9FE475"))
        serieAvg.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serieAvg)

        ' Despite its name, this parameter's value is used in Calculate as the multiplier applied
        ' to BVS, not as a window length.
        Dim param = New Parameter("Periods", 2, 65500, 1, 1)
        Me.Parameters.Add(param)

        Me.LineSize = LineSizes.Medium

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.DecimalPlaces = 3
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True
        Me.Description = "Expect Price PBV."
        UsingPSIMS = True
    End Sub
    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim dbSource As Database
        Dim resultField As Field
        Dim rsSource As Recordset
        Dim mlValueArea As Single
        Dim mlRecCount As Integer

        Dim field_balue As Field
        Dim mlStartCalcIdx As Integer

        Dim fieldCode As String = "Expect Price PBV."

        If fieldCode = "" Then
            fieldCode = EP_PBV_STRING
        End If

        On Error GoTo ErrorHandler
        dbSource = Me.Db
        rsSource = Me.Rs
        field_balue = rsSource.GetField("BVS")
        mlValueArea = Me.Parameters(0).Value
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", EP_PBV_STRING, getOptionalString)

        mlRecCount = dbSource.GetRecordCount()
        mlStartCalcIdx = 0

        resultField = Nothing
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldCode) Then
            resultField = CalculateFields.Item(fieldCode)

            ' Only one slot is padded; if more records were appended, SetValue grows the list with
            ' NULL_VALUE when the last index is written.
            If Not mlRecCount = resultField.Items.Count Then
                resultField.Items.Add(NULL_VALUE)
            End If

            mlStartCalcIdx = mlRecCount - 1
        Else
            resultField = New Field(fieldCode, mlRecCount)
        End If

        For i As Integer = mlStartCalcIdx To (mlRecCount - 1)
            Dim currentValue_Bvs As Double
            currentValue_Bvs = field_balue.GetValue(i)
            If Me.IsNotNullResult = False AndAlso currentValue_Bvs <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            ' A missing BVS counts as zero, so its product becomes 0 and is then stored as
            ' NULL_VALUE.
            If currentValue_Bvs = NULL_VALUE Then currentValue_Bvs = 0

            Dim Pe As Double
            ' Until the first non-null BVS has been seen, the result stays NULL_VALUE.
            If Me.IsNotNullResult = False Then
                Pe = NULL_VALUE
            Else
                ' Example: a BVS of 12.5 and a multiplier of 2 give 25.
                Pe = currentValue_Bvs * mlValueArea
            End If

            ' A product of exactly zero, including one from a real BVS of 0, is shown as a gap.
            If Pe = 0 Then
                resultField.SetValue(i, NULL_VALUE)
            Else
                resultField.SetValue(i, Pe)
            End If
        Next

        Dim rs_EXPBV As New Recordset()

        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If
        rs_EXPBV.AddField(resultField)

        If CalculateFields.ContainsKey(resultField.Fieldname) Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            'Add a field code into the calculation
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If
        Me.Result = rs_EXPBV

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "General.EXPBV.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub
End Class
