''' <summary>
''' Draws one horizontal line at the lowest source value among the last Period records. Calculate
''' walks that window backward keeping the smallest value, then copies that minimum into every
''' record of the result field. The constructor sets up the Periods parameter and a dash-dot line
''' series. Calculate takes that parameter, the source field and the record count from the base
''' class and swaps in a new recordset of one field as Result.
''' </summary>
Public Class TechnicalHLP
    Inherits Technical
    Public Const HLP_STRING As String = "HLP"
    Public Sub New()
        MyBase.New()
        MyBase.Name = "Horizontal Low Period"
        MyBase.Symbol = HLP_STRING
        MyBase.Group = Technical.GroupTypes.General
        MyBase.Source = SourceTypes.Low

        Dim p As New Parameter("Periods", 14, 65500, 1, 1)
        MyBase.Parameters.Add(p)

        Dim FCeil As New LineSerie(HLP_STRING, System.Drawing.Color.DarkOrange)
        FCeil.LineStyle = LineStyles.DashDot
        MyBase.LineSeries.Add(FCeil)
        MyBase.LineSize = LineSizes.Thin
        MyBase.CreateOnDefaultPanel = True
        MyBase.Description = "Finding lowest value in specified period AndAlso display as horizontal line."
        MyBase.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo errHandler
        Dim RsResult As Recordset
        Dim FieldHLPs As Field
        Dim FCeil As Field
        Dim tmpMinValue As Double
        Dim Period As Single
        Dim i As Integer, e As Integer
        Dim tmpPos As Integer
        Dim ResultField As Database
        Dim tmpReturnName As String
        ' The key defaults to the symbol and is only replaced when a result field was assigned.
        ' Partial mode looks up the cached field by this key.
        If Me.FieldResult Is Nothing Then
            tmpReturnName = HLP_STRING
        Else
            tmpReturnName = Me.FieldResult.Fieldname
        End If
        ResultField = DB
        FCeil = Me.FieldSource
        Period = MyBase.Parameters.Item(0).Value
        Me.LineSeries(0).DisplayName = String.Format(".{0}({1}) {2}", HLP_STRING, Period, getOptionalString())
        e = ResultField.GetRecordCount
        FieldHLPs = Nothing
        ' In partial mode the cached field is extended by one slot if a record was added;
        ' otherwise a fresh field of e slots is created. Either way, all slots are rewritten
        ' below.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(tmpReturnName) AndAlso Not Me.CalculateFields.Item(tmpReturnName) Is Nothing Then
            FieldHLPs = Me.CalculateFields.Item(tmpReturnName)
            If e <> FieldHLPs.Items.Count Then
                FieldHLPs.Items.Add(Technical.NULL_VALUE)
            End If
        Else
            FieldHLPs = New Field(tmpReturnName, e)
        End If
        ' Both modes scan only the last Period records. Example: e = 100 and Period = 14
        ' give tmpPos = 86, so indices 99 down to 86 are scanned. With fewer records than
        ' that, the scan starts at 0. A partial run rescans them too, because the minimum of the
        ' previous call may come from a record that is no longer in that range.
        If e - 1 - Period < 0 Then
            tmpPos = 0
        Else
            tmpPos = e - 1 - (Period - 1)
        End If
        ' The minimum begins at this fixed value and drops to any scanned value below it. When e
        ' is 0, neither the scan nor the fill runs.
        tmpMinValue = 9999999999
        For i = e - 1 To tmpPos Step -1
            If FCeil.GetValue(i) < tmpMinValue Then
                tmpMinValue = FCeil.GetValue(i)
            End If
            If Not Me.IsNotNullResult AndAlso tmpMinValue <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
        Next i
        ' The same minimum goes into all records, producing a flat line.
        For i = 0 To e - 1
            FieldHLPs.SetValue(i, tmpMinValue)
        Next
        If Me.Result IsNot Nothing Then Me.Result.Dispose()
        RsResult = New Recordset
        RsResult.AddField(FieldHLPs)
        Me.Result = RsResult
        Exit Sub
' Any runtime error becomes error 1105 with a generic text, and the original cause is not passed
' on.
errHandler:
        Err.Raise(1105, "General.HLP.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
