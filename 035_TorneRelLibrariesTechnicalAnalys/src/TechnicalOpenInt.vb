' Shows the symbol's OpenInt field from the price recordset as a one-series histogram coloured by
' value. Calculate copies values unchanged into a Field and publishes it as Result. It also caches
' the Field in CalculateFields, so a PartialRecords run reuses it and rewrites only the newest
' record.
Imports System.Drawing

Public Class TechnicalOpenInt
    Inherits Technical
    
    Public Const OPENINT_STRING As String = "OpenInt"
    Public Sub New()
        Name = "Open Interest"
        Symbol = OPENINT_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        Dim serie1 As New LineSerie(OPENINT_STRING, ColorTranslator.FromHtml("#F0EDC8"))
        serie1.DisplayType = LineSerie.LineSerieTypes.Histogram
        Me.LineSeries.Add(serie1)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        Description = "Open Interest of symbol."
        UsingPRSTFEX = True
        SupportDisplayUpDownColor = True
        EnabledDisplayUpDownColor = True
        SupportOverlays = True
        isOverlaysOnly = False
        DisplayUpDownType = "DISPLAY_COLOR_BY_VALUE"
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim db As Database
        Dim dataField As Field
        Dim i As Integer
        Dim recordTotal As Integer
        Dim rsPrice As Recordset
        Dim cOpenInt As Field
        Dim rsResult As Recordset
        Dim openint As Double
        Dim lStart As Integer = 0

        Dim serieName As String = OPENINT_STRING

        If serieName = "" Then
            serieName = OPENINT_STRING
        End If

        ' This runs before On Error is set, so a failure here reaches the caller as the original
        ' error rather than as error 1105.
        LineSeries(0).DisplayName = String.Format(".{0} {1}", OPENINT_STRING, getOptionalString())

        On Error GoTo Exception_Handler
        db = Me.Db
        rsPrice = Me.Rs
        cOpenInt = rsPrice.GetField(OPENINT_STRING)

        recordTotal = db.GetRecordCount
        lStart = 0
        dataField = Nothing
        ' Partial mode adds one NULL_VALUE slot when the cached count differs, then starts at the
        ' last record.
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
            openint = cOpenInt.GetValue(i)
            ' Unlike the other data series here, zero does not count: a series of only zeros and
            ' nulls leaves IsNotNullResult off.
            If Me.IsNotNullResult = False AndAlso openint <> NULL_VALUE AndAlso openint <> 0 Then
                Me.IsNotNullResult = True
            End If
            dataField.SetValue(i, openint)
            ' The database cursor advances once per computed record, while the value itself comes
            ' from cOpenInt by index.
            db.MoveNext()
        Next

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
        Err.Raise(1105, "General.Volume.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
