' Copies each record's value from the source field named EXPBV_INDUS into a result field named
' "Expect Price PBV With Industry.", shown as one overlay line on the active panel. Calculate
' caches that field in CalculateFields, so a partial run can pad it and recompute only the last
' record. It then publishes the field as a new one-field Result recordset.
Imports System.Drawing

Public Class TechnicalEP_PBV_INDUS
    Inherits Technical
    Public Const EP_PBV_STRING As String = "EXPBV_INDUS"
    Public Sub New()
        Me.Name = EP_PBV_STRING
        Me.Symbol = EP_PBV_STRING
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol

        Me.SourceName = "{0}"
        Dim serieAvg As LineSerie
        serieAvg = New LineSerie(EP_PBV_STRING, ColorTranslator.FromHtml("#9FE475"))
        serieAvg.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serieAvg)

        Dim param = New Parameter("Periods", 15, 65500, 1, 1)
        Me.Parameters.Add(param)

        Me.LineSize = LineSizes.Medium

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.DecimalPlaces = 3
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True
        Me.Description = "Expect Price PBV With Industry."
        UsingPSIMS = True
    End Sub
    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim dbSource As Database
        Dim resultField As Field
        Dim rsSource As Recordset
        Dim mlRecCount As Integer

        Dim field_balue As Field
        Dim mlStartCalcIdx As Integer

        Dim currentValue_Bvs As Double
        ' The cache key and result name differ from the source field name read below.
        Dim fieldCode As String = "Expect Price PBV With Industry."

        If fieldCode = "" Then
            fieldCode = EP_PBV_STRING
        End If

        On Error GoTo ErrorHandler
        dbSource = Me.Db
        rsSource = Me.Rs
        field_balue = rsSource.GetField(EP_PBV_STRING)
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", EP_PBV_STRING, getOptionalString)

        mlRecCount = dbSource.GetRecordCount()
        mlStartCalcIdx = 0

        resultField = Nothing
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldCode) Then
            resultField = CalculateFields.Item(fieldCode)

            ' Only one slot is padded; if several records were appended, SetValue grows the list
            ' with NULL_VALUE when the last index is written.
            If Not mlRecCount = resultField.Items.Count Then
                resultField.Items.Add(NULL_VALUE)
            End If

            ' Earlier records are not recomputed in partial mode.
            mlStartCalcIdx = mlRecCount - 1
        Else
            resultField = New Field(fieldCode, mlRecCount)
        End If

        For i As Integer = mlStartCalcIdx To (mlRecCount - 1)
            currentValue_Bvs = field_balue.GetValue(i)
            ' IsNotNullResult becomes true at the first non-null value and is not reset here.
            If Me.IsNotNullResult = False AndAlso currentValue_Bvs <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            ' No arithmetic is applied; NULL_VALUE is copied as it is.
            resultField.SetValue(i, currentValue_Bvs)
        Next

        Dim rs_EXPBV__INDUS As New Recordset()

        ' The previous Result recordset is disposed before being replaced.
        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If
        rs_EXPBV__INDUS.AddField(resultField)

        If CalculateFields.ContainsKey(resultField.Fieldname) Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            'Add a field code into the calculation
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If
        Me.Result = rs_EXPBV__INDUS

        Exit Sub
ErrorHandler:
        ' Any error after On Error is replaced by error 1105.
        Err.Raise(1105, "General.EP_PBV_INDUS.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub
End Class
