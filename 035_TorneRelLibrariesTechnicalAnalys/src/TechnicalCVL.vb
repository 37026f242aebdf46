' Produces a one-series indicator in which each point is the change in closing price from the
' previous record, multiplied by that record's volume in units. Calculate reads Close and Volume
' from the price recordset and fills one Field. It publishes that Field as Result and caches it in
' CalculateFields, so a PartialRecords run can recompute only the newest record.
Imports System.Drawing

Public Class TechnicalCVL
    Inherits Technical
    
    Public Const CVL_STRING As String = "CVL"
    Public Sub New()
        Name = "Cumulative Volume"
        Symbol = CVL_STRING
        Group = GroupTypes.Data
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        Dim serie1 As New LineSerie(CVL_STRING, Color.Yellow)
        serie1.DisplayType = LineSerie.LineSerieTypes.Line
        Me.LineSeries.Add(serie1)

        LineSize = LineSizes.Medium
        CreateOnDefaultPanel = False
        CreateOnActivePanel = False
        SupportOverlays = True
        isOverlaysOnly = False
        DecimalPlaces = 3
        Description = "Cumulative Volume"
        UsingPSIMS = True
    End Sub

    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim db As Database
        Dim dataField As Field
        Dim i As Integer
        Dim recordTotal As Integer
        Dim rsPrice As Recordset
        Dim cVol As Field
        Dim cClose As Field
        Dim rsResult As Recordset
        Dim cvl As Double
        Dim close As Double
        Dim drReturn As DataRow
        Dim lStart As Integer = 0

        Dim serieName As String = CVL_STRING

        If serieName = "" Then
            serieName = CVL_STRING
        End If
        On Error GoTo Exception_Handler
        db = Me.Db
        rsPrice = Me.Rs
        cClose = rsPrice.GetField("Close")
        cVol = rsPrice.GetField("Volume")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", CVL_STRING, getOptionalString())

        recordTotal = db.GetRecordCount
        lStart = 0
        dataField = Nothing
        ' In partial mode a cached field is extended by a single NULL_VALUE slot when its count
        ' differs from the record count, and only the last record is recomputed.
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
            close = 0
            ' Record 0 has no previous close, and records with missing volume get NULL_VALUE,
            ' leaving a gap in the line.
            If (i <> 0) AndAlso (cVol.GetValue(i) <> NULL_VALUE) Then
                close = cClose.GetValue(i - 1)
                ' Each point uses only records i and i-1, and no running total is carried between
                ' records. For example, close 10 then 10.5, volume 200 and BoardLot 100 give 0.5 *
                ' 20000 = 10000. BoardLot is applied whatever DisplayAsBoardLot is set to.
                cvl = (cClose.GetValue(i) - close) * (cVol.GetValue(i) * Me.BoardLot)
                ' A product that happens to equal NULL_VALUE is stored as 0 so that it is not
                ' mistaken for a missing value.
                If cvl = NULL_VALUE Then
                    cvl = 0.0
                End If
                If Me.IsNotNullResult = False AndAlso cvl <> NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If
            Else
                cvl = NULL_VALUE
            End If
            dataField.SetValue(i, cvl)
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
        Err.Raise(1105, "General.CVL.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
