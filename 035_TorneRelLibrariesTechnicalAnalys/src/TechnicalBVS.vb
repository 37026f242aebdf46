' Republishes the symbol's BVS field unchanged as a single line series. Calculate copies each
' record's value into a result field named BVS and caches that field in CalculateFields, so a
' later partial run can extend it. It then wraps the field in a new one-field recordset that
' replaces Result.
Imports System.Drawing

Public Class TechnicalBVS
    Inherits Technical
    Public Const BVS_STRING As String = "BVS"
    ''' <summary>
    ''' Sets up a single data series drawn as a line with three decimal places, created on neither
    ''' the default nor the active panel.
    ''' </summary>
    Public Sub New()
        Me.Name = BVS_STRING
        Me.Symbol = BVS_STRING
        Me.Group = GroupTypes.Data
        Me.Source = SourceTypes.Symbol

        Me.SourceName = "{0}" 'Label={CATEGORY}
        Dim serieAvg As LineSerie
        serieAvg = New LineSerie(BVS_STRING, ColorTranslator.FromHtml("#DABF34"))
        serieAvg.DisplayType = LineSerie.LineSerieTypes.Line
        LineSeries.Add(serieAvg)

        Me.LineSize = LineSizes.Medium

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False
        Me.DecimalPlaces = 3
        Me.Description = "Book Value Per Share."
        UsingPSIMS = True
    End Sub
    Public Overrides Sub Calculate()
        MyBase.Calculate()

        Dim dbSource As Database
        Dim resultField As Field
        Dim rsSource As Recordset
        Dim mlRecCount As Integer

        Dim field_BVS As Field
        Dim mlStartCalcIdx As Integer

        Dim currentValue As Double
        Dim fieldCode As String = BVS_STRING

        If fieldCode = "" Then
            fieldCode = BVS_STRING
        End If

        ' From here on, any failure jumps to ErrorHandler, which raises error 1105 in place of the
        ' original error.
        On Error GoTo ErrorHandler
        dbSource = Me.Db
        rsSource = Me.Rs
        field_BVS = rsSource.GetField(BVS_STRING)
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", BVS_STRING, getOptionalString)

        mlRecCount = dbSource.GetRecordCount()
        mlStartCalcIdx = 0

        resultField = Nothing
        ' Partial mode reuses the cached field, adds one slot for each appended record, and
        ' recomputes only the last record.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(fieldCode) Then
            resultField = CalculateFields.Item(fieldCode)

            While resultField.Items.Count < mlRecCount
                resultField.Items.Add(NULL_VALUE)
            End While

            ' Example: a cached field of 100 items with 102 records gets two NULL_VALUE slots, and
            ' the loop runs only for index 101, so index 100 keeps NULL_VALUE.
            mlStartCalcIdx = mlRecCount - 1
        Else
            resultField = New Field(fieldCode, mlRecCount)
        End If

        For i As Integer = mlStartCalcIdx To (mlRecCount - 1)
            currentValue = field_BVS.GetValue(i)

            ' IsNotNullResult turns true at the first non-null value and is never reset here.
            If Me.IsNotNullResult = False AndAlso currentValue <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
            ' Values, including NULL_VALUE, are stored as read; no arithmetic is applied.
            resultField.SetValue(i, currentValue)
        Next

        Dim rs_BVS As New Recordset()

        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If
        rs_BVS.AddField(resultField)

        If CalculateFields.ContainsKey(resultField.Fieldname) Then
            CalculateFields(resultField.Fieldname) = resultField
        Else
            'Add a field code into the calculation
            CalculateFields.Add(resultField.Fieldname, resultField)
        End If
        Me.Result = rs_BVS

        Exit Sub
ErrorHandler:
        Err.Raise(1105, "General.BVS.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)

    End Sub
End Class
