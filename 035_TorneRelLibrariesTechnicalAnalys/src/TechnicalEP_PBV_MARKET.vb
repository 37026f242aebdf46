' Copies each record's value from the source field named EXPBV_MARKET into a result field named
' "Expect Price PBV With MARKET.", drawn as one overlay line on the active panel. The field is
' cached in CalculateFields, so a partial run pads it and recomputes only the last record. It is
' then published as a new one-field Result recordset.
Imports System.Drawing

Public Class TechnicalEP_PBV_MARKET
    Inherits Technical
    Public Const EP_PE_STRING As String = "EXPBV_MARKET"
    Public Sub New()
        Me.Name = "Expect Price PBV With MARKET."
        Me.Symbol = EP_PE_STRING
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol

        Me.SourceName = "{0}"
        Dim serieAvg As LineSerie
        serieAvg = New LineSerie(EP_PE_STRING, ColorTranslator.FromHtml("#9FE475"))
        serieAvg.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serieAvg)

        Dim param = New Parameter("Periods", 15, 65500, 1, 1)
        Me.Parameters.Add(param)

        Me.LineSize = LineSizes.Medium

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.DecimalPlaces = 3
        Me.Description = "Expect Price PBV With MARKET."
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True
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
        ' This string is both the cache key and the result field name, and it differs from the
        ' source field name read below.
        Dim fieldCode As String = "Expect Price PBV With MARKET."

        If fieldCode = "" Then
            fieldCode = EP_PE_STRING
        End If

        On Error GoTo ErrorHandler
        dbSource = Me.Db
        rsSource = Me.Rs
        field_balue = rsSource.GetField(EP_PE_STRING)
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", EP_PE_STRING, getOptionalString)

        mlRecCount = dbSource.GetRecordCount()
        mlStartCalcIdx = 0

        resultField = Nothing
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldCode) Then
            resultField = CalculateFields.Item(fieldCode)

            ' A single slot is padded when counts differ; SetValue grows the list further with
            ' NULL_VALUE if the last index lies beyond it.
            If Not mlRecCount = resultField.Items.Count Then
                resultField.Items.Add(NULL_VALUE)
            End If

            ' In partial mode only the newest record is rewritten.
            mlStartCalcIdx = mlRecCount - 1
        Else
            resultField = New Field(fieldCode, mlRecCount)
        End If

        For i As Integer = mlStartCalcIdx To (mlRecCount - 1)
            currentValue_Bvs = field_balue.GetValue(i)
            ' IsNotNullResult is set at the first non-null value and never cleared here.
            If Me.IsNotNullResult = False AndAlso currentValue_Bvs <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            ' The value is stored unchanged, NULL_VALUE included.
            resultField.SetValue(i, currentValue_Bvs)
        Next

        Dim rs_EXPBV_MARKET As New Recordset()

        ' The earlier Result recordset is disposed before the new one is assigned.
        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If
        rs_EXPBV_MARKET.AddField(resultField)

        If CalculateFields.ContainsKey(resultField.Fieldname) Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            'Add a field code into the calculation
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If
        Me.Result = rs_EXPBV_MARKET

        Exit Sub
ErrorHandler:
        ' Any error after On Error surfaces as error 1105 instead of the original.
        Err.Raise(1105, "General.EXPBV_MARKET.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub
End Class
