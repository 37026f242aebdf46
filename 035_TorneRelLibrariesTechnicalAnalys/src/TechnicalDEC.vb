' Publishes the symbol's Dec field from the price recordset as a one-series line indicator, with
' missing values drawn as 0. Calculate copies the field record by record into a Field that becomes
' Result. That Field is also cached in CalculateFields, where a PartialRecords run picks it up and
' rewrites only the newest record.
Imports System.Drawing

Public Class TechnicalDEC
    Inherits Technical
    
    Public Const DEC_STRING As String = "DEC"
    Public Sub New()
        Name = "Declines"
        Symbol = DEC_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        Dim serie1 As New LineSerie(DEC_STRING, ColorTranslator.FromHtml("#CC0000"))
        serie1.DisplayType = LineSerie.LineSerieTypes.Line
        Me.LineSeries.Add(serie1)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        SupportOverlays = True
        isOverlaysOnly = False
        DecimalPlaces = 3
        Description = "Decline shares"
        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim db As Database
        Dim dataField As Field
        Dim i As Integer
        Dim recordTotal As Integer
        Dim rsPrice As Recordset
        Dim [cDec] As Field
        Dim rsResult As Recordset
        Dim drReturn As DataRow
        Dim dec As Double
        Dim lStart As Integer = 0

        Dim serieName As String = DEC_STRING

        If serieName = "" Then
            serieName = DEC_STRING
        End If
        On Error GoTo Exception_Handler
        db = Me.Db
        rsPrice = Me.Rs
        [cDec] = rsPrice.GetField("Dec")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", DEC_STRING, getOptionalString())

        recordTotal = db.GetRecordCount
        lStart = 0
        dataField = Nothing
        ' Partial mode appends at most one NULL_VALUE slot to the cached field before the last
        ' index is overwritten; a full run builds a new field sized to the record count.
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
            dec = [cDec].GetValue(i)

            ' Replacing NULL_VALUE with 0 makes the line continuous: a missing record plots as
            ' zero declines instead of a gap.
            If dec = NULL_VALUE Then
                dec = 0.0
            End If

            If Me.IsNotNullResult = False AndAlso dec <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            dataField.SetValue(i, dec)
        Next

        ' Creating the recordset
        rsResult = New Recordset
        If (Not Me.Result Is Nothing) Then Me.Result.Dispose()

        rsResult.AddField(dataField)
        ' Storing the field under its own name is what the partial-mode lookup above relies on the
        ' next time.
        If Me.CalculateFields.ContainsKey(dataField.Fieldname) Then
            Me.CalculateFields.Item(dataField.Fieldname) = dataField
        Else
            Me.CalculateFields.Add(dataField.Fieldname, dataField)
        End If

        Me.Result = rsResult

        Exit Sub
Exception_Handler:
        ' Any error in the method reaches the caller as error 1105 with this source string.
        Err.Raise(1105, "General.ADV.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
