''' <summary>
''' Computes a rolling minimum: each result record from index Period-1 onward holds the lowest
''' source value among the Period records ending at it. A full run fills all such records, while a
''' partial run redoes only the newest one on the cached field. The field is then put back into
''' CalculateFields so that the next partial run picks it up.
''' </summary>
Public Class TechnicalLLV
    Inherits Technical
    Public Const LLV_STRING As String = "LLV"
    Public Sub New()
        MyBase.New()
        MyBase.Name = "Low Low Value"
        MyBase.Symbol = LLV_STRING
        MyBase.Group = Technical.GroupTypes.General
        MyBase.Source = SourceTypes.Low

        Dim p As New Parameter("Periods", 14, 65500, 1, 1)
        MyBase.Parameters.Add(p)

        Dim FCeil As New LineSerie(LLV_STRING, System.Drawing.Color.BurlyWood)
        MyBase.LineSeries.Add(FCeil)
        MyBase.LineSize = LineSizes.Thin
        MyBase.CreateOnDefaultPanel = True
        MyBase.Description = "No detail."
        MyBase.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo errHandler
        Dim RsResult As Recordset
        Dim FieldLLVs As Field
        Dim FCeil As Field
        Dim tmpCurrValue As Double, tmpPrevValue As Double
        Dim Period As Single
        Dim p As Integer, i As Integer, e As Integer
        Dim tmpStartPosition As Integer
        Dim ResultField As Database
        Dim tmpReturnName As String
        If Me.FieldResult Is Nothing Then
            tmpReturnName = LLV_STRING
        Else
            tmpReturnName = Me.FieldResult.Fieldname
        End If
        ResultField = DB
        FCeil = Me.FieldSource
        Period = MyBase.Parameters.Item(0).Value
        Me.LineSeries(0).DisplayName = String.Format(".{0}({1}) {2}", LLV_STRING, Period, getOptionalString())
        e = ResultField.GetRecordCount
        ' Indices below Period-1 are skipped because their window would start before index 0. They
        ' keep the field's existing contents.
        tmpStartPosition = CInt(Period - 1)
        FieldLLVs = Nothing
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(tmpReturnName) AndAlso Not Me.CalculateFields.Item(tmpReturnName) Is Nothing Then
            FieldLLVs = Me.CalculateFields.Item(tmpReturnName)
            If e <> FieldLLVs.Items.Count Then
                FieldLLVs.Items.Add(Technical.NULL_VALUE)
            End If
            ' Only the newest record is redone. If there are fewer than Period records, the start
            ' remains Period-1 and nothing is computed.
            tmpStartPosition = Math.Max(e - 1, CInt(Period - 1))
        Else
            FieldLLVs = New Field(tmpReturnName, e)
        End If
        For i = tmpStartPosition To e - 1
            tmpCurrValue = FCeil.GetValue(i)
            ' The window covers i down to i-(Period-1). Example: Period = 3 and values 9, 7, 8 at
            ' indices 5 to 7 give 7 at index 7. About Period reads are made per record.
            For p = 0 To CInt(Period - 1)
                tmpPrevValue = FCeil.GetValue(i - p)
                If tmpPrevValue < tmpCurrValue Then
                    tmpCurrValue = tmpPrevValue
                End If
            Next p
            If Not Me.IsNotNullResult AndAlso tmpCurrValue <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
            FieldLLVs.SetValue(i, tmpCurrValue)
        Next i

        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        RsResult = New Recordset
        RsResult.AddField(FieldLLVs)

        ' Keeping the field under its name lets a later partial call with the same key continue
        ' from it.
        If Not Me.CalculateFields.ContainsKey(FieldLLVs.Fieldname) Then
            Me.CalculateFields.Add(FieldLLVs.Fieldname, FieldLLVs)
        Else
            Me.CalculateFields.Item(FieldLLVs.Fieldname) = FieldLLVs
        End If
        Me.Result = RsResult
        Exit Sub
errHandler:
        Err.Raise(1105, "General.LLV.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
