' Publishes the symbol's PBV field from the price recordset as a one-series line indicator.
' Calculate copies values unchanged into a Field, publishes it as Result and caches it in
' CalculateFields. A PartialRecords run then reuses the cached field and rewrites only the newest
' record.
Imports System.Drawing

Public Class TechnicalPBV
    Inherits Technical
    
    Public Const PBV_STRING As String = "PBV"
    Public Sub New()
        Name = PBV_STRING
        Symbol = PBV_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        Dim serie1 As New LineSerie(PBV_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie1.DisplayType = LineSerie.LineSerieTypes.Line
        Me.LineSeries.Add(serie1)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        DecimalPlaces = 3
        SupportOverlays = True
        isOverlaysOnly = False
        Description = "Price/ Book Values"
        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim db As Database
        Dim dataField As Field
        Dim i As Integer
        Dim recordTotal As Integer
        Dim rsPrice As Recordset
        Dim cPBV As Field
        Dim rsResult As Recordset
        Dim PBV As Double
        Dim drReturn As DataRow
        Dim lStart As Integer = 0

        Dim serieName As String = PBV_STRING

        If serieName = "" Then
            serieName = PBV_STRING
        End If

        On Error GoTo Exception_Handler
        db = Me.Db
        rsPrice = Me.Rs
        ' PBV_STRING serves as the source column name, the series name and the result field name.
        cPBV = rsPrice.GetField(PBV_STRING)
        LineSeries(0).DisplayName = String.Format(".{0} {1}", PBV_STRING, getOptionalString())

        recordTotal = db.GetRecordCount
        lStart = 0
        dataField = Nothing
        ' A cached field grows by at most one NULL_VALUE slot before the last index is recomputed;
        ' without a cached field, a new field of recordTotal items is built.
        If ((CalculateMode = CalculationModes.PartialRecords) AndAlso CalculateFields.ContainsKey(serieName)) Then
            dataField = CalculateFields.Item(serieName)
            If recordTotal <> dataField.Items.Count Then
                dataField.Items.Add(NULL_VALUE)
            End If
            lStart = recordTotal - 1
        Else
            dataField = New Field(serieName, recordTotal)
        End If

        ' When Disabled is set, no values are written, yet the field is still published and
        ' cached, holding whatever it held when it was created or cached.
        If Me.Disabled = False Then
            For i = lStart To recordTotal - 1
                PBV = cPBV.GetValue(i)
                ' IsNotNullResult becomes true at the first non-null PBV value and stays true for
                ' the rest of the run.
                If Me.IsNotNullResult = False AndAlso PBV <> NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If

                dataField.SetValue(i, PBV)
            Next
        End If
        ' Creating the recordset
        rsResult = New Recordset
        If (Not Me.Result Is Nothing) Then Me.Result.Dispose()

        rsResult.AddField(dataField)
        If Me.CalculateFields.ContainsKey(dataField.Fieldname) Then
            Me.CalculateFields.Item(dataField.Fieldname) = dataField
        Else
            Me.CalculateFields.Add(dataField.Fieldname, dataField)
        End If

        Me.Result = rsResult

        Exit Sub
Exception_Handler:
        Err.Raise(1105, "General.PBV.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
