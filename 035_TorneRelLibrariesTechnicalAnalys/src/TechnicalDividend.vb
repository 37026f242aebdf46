' Publishes the symbol's PDividend field from the price recordset as a one-series line indicator.
' Calculate copies each record unchanged, keeping NULL_VALUE gaps and applying no board lot
' scaling. The values go into a Field that becomes Result and is cached in CalculateFields, so a
' PartialRecords run can reuse it and rewrite only the last record.
Imports System.Drawing

Public Class TechnicalDividend
    Inherits Technical
    
    Public Const DIVIDEND_STRING As String = "DIVIDEND"
    Public Sub New()
        Name = "%Dividend"
        Symbol = DIVIDEND_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        Dim serie1 As New LineSerie(DIVIDEND_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie1.DisplayType = LineSerie.LineSerieTypes.Line
        Me.LineSeries.Add(serie1)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 3
        Description = "% Dividend."
        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim db As Database
        Dim dataField As Field
        Dim i As Integer
        Dim recordTotal As Integer
        Dim rsPrice As Recordset
        Dim cDividend As Field
        Dim rsResult As Recordset
        Dim drReturn As DataRow
        Dim Dividend As Double
        Dim lStart As Integer = 0

        Dim serieName As String = DIVIDEND_STRING

        If serieName = "" Then
            serieName = DIVIDEND_STRING
        End If
        On Error GoTo Exception_Handler
        db = Me.Db
        rsPrice = Me.Rs
        cDividend = rsPrice.GetField("PDividend")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", DIVIDEND_STRING, getOptionalString())

        recordTotal = db.GetRecordCount
        lStart = 0
        dataField = Nothing
        ' A cached field is extended by at most one NULL_VALUE slot, and lStart then points at the
        ' newest record only; otherwise all records are copied into a new field.
        If ((CalculateMode = CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName)) Then
            dataField = CalculateFields.Item(serieName)
            If recordTotal <> dataField.Items.Count Then
                dataField.Items.Add(NULL_VALUE)
            End If
            lStart = recordTotal - 1
        Else
            dataField = New Field(serieName, recordTotal)
        End If

        For i = lStart To recordTotal - 1
            Dividend = cDividend.GetValue(i)
            ' IsNotNullResult turns on at the first record that has a dividend value and is not
            ' cleared here.
            If Me.IsNotNullResult = False AndAlso Dividend <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
            dataField.SetValue(i, Dividend)
        Next

        ' Creating the recordset
        rsResult = New Recordset
        If (Not Me.Result Is Nothing) Then Me.Result.Dispose()

        rsResult.AddField(dataField)
        ' Replacing or adding by Fieldname keeps a single cached entry per series across repeated
        ' runs.
        If Me.CalculateFields.ContainsKey(dataField.Fieldname) Then
            Me.CalculateFields.Item(dataField.Fieldname) = dataField
        Else
            Me.CalculateFields.Add(dataField.Fieldname, dataField)
        End If

        Me.Result = rsResult

        Exit Sub
Exception_Handler:
        ' Every failure after On Error is reported as error 1105 with the PDividend source string.
        Err.Raise(1105, "General.PDividend.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
