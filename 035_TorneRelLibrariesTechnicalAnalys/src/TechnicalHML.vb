''' <summary>
''' Produces the high-low range of every record: the result at i is the High field minus the Low
''' field at i, both read by name from the base class recordset. A full run fills all records and a
''' partial run fills only the last one. The result field is cached in CalculateFields for the next
''' partial run.
''' </summary>
Public Class TechnicalHML
    Inherits Technical
    Public Const HML_STRING As String = "HML"
    Public Sub New()
        MyBase.New()
        MyBase.Name = "High Minus Low"
        MyBase.Symbol = HML_STRING
        MyBase.Group = Technical.GroupTypes.General

        Dim HML As New LineSerie(HML_STRING, System.Drawing.Color.BurlyWood)
        MyBase.LineSeries.Add(HML)
        MyBase.LineSize = LineSizes.Thin
        MyBase.CreateOnDefaultPanel = False
        MyBase.Description = "No detail."
        MyBase.UsingPRSTFEX = True
    End Sub
    Public Overrides Sub Calculate()
        Dim tmpDB As Database = Me.DB
        Dim FieldHMLs As Field
        Dim Rs As Recordset
        Dim i As Integer
        ' The record count is read before the error handler is enabled, so an error here is not
        ' turned into error 1105.
        Dim RecAmount As Integer = tmpDB.GetRecordCount

        On Error GoTo errHandler
        Dim RsResult As Recordset
        Dim n As Integer
        Dim tmpReturnName As String
        If Me.FieldResult Is Nothing Then
            tmpReturnName = HML_STRING
        Else
            tmpReturnName = Me.FieldResult.Fieldname
        End If
        Rs = Me.Rs
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", HML_STRING, getOptionalString())
        n = 0
        'Using existing FieldResult
        FieldHMLs = Nothing
        ' Partial mode extends the cached field by one slot when a record was added, and sets n so
        ' that only the last record is recomputed.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(tmpReturnName) AndAlso Not Me.CalculateFields.Item(tmpReturnName) Is Nothing Then
            FieldHMLs = Me.CalculateFields.Item(tmpReturnName)
            If RecAmount <> FieldHMLs.Items.Count Then
                FieldHMLs.Items.Add(Technical.NULL_VALUE)
            End If
            n = RecAmount - 1
        Else
            FieldHMLs = New Field(tmpReturnName, RecAmount)
        End If
        Dim tmpCurrValue As Double
        For i = n To RecAmount - 1
            ' Example: High 105.5 and Low 101 give 4.5.
            tmpCurrValue = Rs.GetField("High").GetValue(i) - Rs.GetField("Low").GetValue(i)
            If Not Me.IsNotNullResult AndAlso tmpCurrValue <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
            FieldHMLs.SetValue(i, tmpCurrValue)
        Next i
        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        RsResult = New Recordset
        RsResult.AddField(FieldHMLs)

        ' Caching the field under its name is what lets the partial branch above find it on the
        ' next call.
        If Not Me.CalculateFields.ContainsKey(FieldHMLs.Fieldname) Then
            Me.CalculateFields.Add(FieldHMLs.Fieldname, FieldHMLs)
        Else
            Me.CalculateFields.Item(FieldHMLs.Fieldname) = FieldHMLs
        End If
        Me.Result = RsResult
        Exit Sub
errHandler:
        Err.Raise(1105, "General.HighMinusLow.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
