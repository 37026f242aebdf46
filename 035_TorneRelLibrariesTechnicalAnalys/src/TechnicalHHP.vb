''' <summary>
''' Draws one horizontal line at the highest source value among the last Period records. Calculate
''' scans that window backward for its maximum, then writes that single maximum into every record of
''' the result field. The constructor registers the Periods parameter and one dash-dot line series.
''' Calculate reads that parameter, the source field and the record count from the base class, then
''' replaces Result with a recordset of one field.
''' </summary>
Public Class TechnicalHHP
    Inherits Technical
    Public Const HHP_STRING As String = "HHP"
    Public Sub New()
        MyBase.New()
        MyBase.Name = "Horizontal High Period"
        MyBase.Symbol = HHP_STRING
        MyBase.Group = Technical.GroupTypes.General
        MyBase.Source = SourceTypes.High

        Dim p As New Parameter("Periods", 14, 65500, 1, 1)
        MyBase.Parameters.Add(p)

        Dim FCeil As New LineSerie(HHP_STRING, System.Drawing.Color.Cyan)
        FCeil.LineStyle = LineStyles.DashDot
        MyBase.LineSeries.Add(FCeil)
        MyBase.LineSize = LineSizes.Thin
        MyBase.CreateOnDefaultPanel = True
        MyBase.Description = "Finding highest value in specified period AndAlso display as horizontal line."
        MyBase.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo errHandler
        Dim RsResult As Recordset
        Dim FieldHHPs As Field
        Dim FCeil As Field
        Dim tmpMaxValue As Double
        Dim Period As Single
        Dim i As Integer, e As Integer
        Dim tmpPos As Integer
        Dim ResultField As Database
        Dim tmpReturnName As String
        ' The result key is the symbol unless a result field was assigned, and the same key
        ' selects the cached field in partial mode.
        If Me.FieldResult Is Nothing Then
            tmpReturnName = HHP_STRING
        Else
            tmpReturnName = Me.FieldResult.Fieldname
        End If
        ResultField = DB
        FCeil = Me.FieldSource
        Period = MyBase.Parameters.Item(0).Value
        Me.LineSeries(0).DisplayName = String.Format(".{0}({1}) {2}", HHP_STRING, Period, getOptionalString())
        e = ResultField.GetRecordCount
        FieldHHPs = Nothing
        ' Partial mode reuses the cached field and grows it by one slot when the record count has
        ' moved ahead. Otherwise a new field of e slots is made. Both paths then overwrite every
        ' slot.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(tmpReturnName) AndAlso Not Me.CalculateFields.Item(tmpReturnName) Is Nothing Then
            FieldHHPs = Me.CalculateFields.Item(tmpReturnName)
            If e <> FieldHHPs.Items.Count Then
                FieldHHPs.Items.Add(Technical.NULL_VALUE)
            End If
        Else
            FieldHHPs = New Field(tmpReturnName, e)
        End If
        ' Both modes scan only the last Period records. Example: e = 100 and Period = 14
        ' give tmpPos = 86, so indices 99 down to 86 are scanned. With fewer records than
        ' that, the scan starts at 0. A partial run rescans them too, because the maximum of the
        ' previous call may come from a record that is no longer in that range.
        If e - 1 - Period < 0 Then
            tmpPos = 0
        Else
            tmpPos = e - 1 - (Period - 1)
        End If
        ' The running maximum starts at this fixed value and is replaced by any scanned value
        ' above it. With no records, both the scan and the fill below do nothing.
        tmpMaxValue = -99999999
        For i = e - 1 To tmpPos Step -1
            If FCeil.GetValue(i) > tmpMaxValue Then
                tmpMaxValue = FCeil.GetValue(i)
            End If
            If Not Me.IsNotNullResult AndAlso tmpMaxValue <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
        Next i
        ' Every record gets the same value, which is what makes the plotted line flat across the
        ' whole chart.
        For i = 0 To e - 1
            FieldHHPs.SetValue(i, tmpMaxValue)
        Next
        If Me.Result IsNot Nothing Then Me.Result.Dispose()
        RsResult = New Recordset
        RsResult.AddField(FieldHHPs)
        Me.Result = RsResult
        Exit Sub
' Any runtime error in Calculate is replaced by error 1105 with a generic message, so the original
' error details do not reach the caller.
errHandler:
        Err.Raise(1105, "General.HHP.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
