''' <summary>
''' Computes the median price of every record, the mean of its High and Low fields, and writes
''' NULL_VALUE wherever either input is NULL_VALUE. A full run covers all records and a partial run
''' only the last one. The result field is cached in CalculateFields so that partial runs can extend
''' it.
''' </summary>
Public Class TechnicalMDP
    Inherits Technical
    Private Const MDP_STRING As String = "MDP"
    Public Sub New()
        MyBase.New()
        MyBase.Name = "Median Price"
        MyBase.Symbol = MDP_STRING
        MyBase.Group = Technical.GroupTypes.General

        Dim MDP As New LineSerie(MDP_STRING, System.Drawing.Color.Beige)
        MyBase.LineSeries.Add(MDP)
        MyBase.LineSize = LineSizes.Thin
        MyBase.CreateOnDefaultPanel = True
        MyBase.Description = "A Median Price is simply an average of one period’s high AndAlso low values."
        MyBase.UsingPRSTFEX = True
    End Sub
    Public Overrides Sub Calculate()
        Dim RsResult As Recordset
        Dim FieldMDPs As Field
        Dim tmpDB As Database
        Dim Rs As Recordset
        Dim i As Integer, n As Integer
        Dim RecAmount As Integer
        Dim tmpHigh As Double, tmpLow As Double
        ' The key is always the symbol, unlike indicators that take it from FieldResult, so an
        ' assigned result field name is not used here.
        Dim tmpReturnName As String = MDP_STRING
        On Error GoTo errHandler
        Dim tmpCurrValue As Double
        tmpDB = Me.DB
        Rs = Me.Rs
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", MDP_STRING, getOptionalString())
        RecAmount = tmpDB.GetRecordCount
        n = 0
        'Using existing FieldResult
        FieldMDPs = Nothing
        ' A partial run reuses the cached field, adds a slot if the record count grew, and
        ' recomputes only index RecAmount-1.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(tmpReturnName) AndAlso Not Me.CalculateFields.Item(tmpReturnName) Is Nothing Then
            FieldMDPs = Me.CalculateFields.Item(tmpReturnName)
            If RecAmount <> FieldMDPs.Items.Count Then
                FieldMDPs.Items.Add(Technical.NULL_VALUE)
            End If
            n = RecAmount - 1
        Else
            FieldMDPs = New Field(tmpReturnName, RecAmount)
        End If
        For i = n To RecAmount - 1
            tmpHigh = Rs.GetField("High").GetValue(i)
            tmpLow = Rs.GetField("Low").GetValue(i)

            ' Example: High 12 and Low 8 give 10. Checking both inputs keeps a NULL_VALUE from
            ' being averaged into a real-looking price.
            tmpCurrValue = If(tmpHigh = Technical.NULL_VALUE OrElse tmpLow = Technical.NULL_VALUE, Technical.NULL_VALUE, (tmpHigh + tmpLow) / 2.0)
            If Not Me.IsNotNullResult AndAlso tmpCurrValue <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
            FieldMDPs.SetValue(i, tmpCurrValue)
        Next i
        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        RsResult = New Recordset
        RsResult.AddField(FieldMDPs)
        ' The field is cached under its name so that the partial branch above can find it next
        ' time.
        If Not Me.CalculateFields.ContainsKey(FieldMDPs.Fieldname) Then
            Me.CalculateFields.Add(FieldMDPs.Fieldname, FieldMDPs)
        Else
            Me.CalculateFields.Item(FieldMDPs.Fieldname) = FieldMDPs
        End If
        Me.Result = RsResult
        Exit Sub
errHandler:
        Err.Raise(1105, "General.MedianPrice.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
