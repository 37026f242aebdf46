''' <summary>
''' Computes the price rate of change: each result record holds the percent change of the source
''' value from the record Period positions earlier. Calculation starts Period records after the
''' index that GetStartRecord returns for the source field, and a partial run recomputes only the
''' last record. The result field is cached in CalculateFields under the symbol. Calculate has no
''' error handler, so errors reach the caller unchanged.
''' </summary>
Public Class TechnicalPROC
    Inherits Technical

    Public Const PROC_STRING As String = "PROC"
    Public Sub New()
        MyBase.New()
        MyBase.Name = "Price Rate Of Change"
        MyBase.Symbol = PROC_STRING
        MyBase.Group = Technical.GroupTypes.General
        Me.Source = SourceTypes.Close

        Dim p As New Parameter("Periods", 12, 65500, 1, 1)
        MyBase.Parameters.Add(p)

        Dim FCeil As New LineSerie(PROC_STRING, System.Drawing.Color.CadetBlue)
        MyBase.LineSeries.Add(FCeil)
        MyBase.LineSize = LineSizes.Thin
        MyBase.CreateOnDefaultPanel = False
        MyBase.Description = "The Price ROC shows the difference between the current price AndAlso the price one OrElse more periods in the past."
        MyBase.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim tmpName As String = PROC_STRING
        Dim tmpDB As Database = Me.DB
        Dim Period As Single = MyBase.Parameters.Item(0).Value
        Dim FSource As Field = Me.FieldSource 'Get field source
        Dim PosPeriodFrom As Integer = Me.GetStartRecord(FSource)

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", PROC_STRING, getOptionalString())
        Dim RecAmount As Integer = tmpDB.GetRecordCount

        Dim i As Integer
        Dim tmpStartPosition As Integer
        Dim tmpOldValue As Double
        tmpStartPosition = 0

        ' Starting Period records after the start keeps i - Period at or beyond it, so the
        ' lookback never reads before the first usable record.
        i = CInt(PosPeriodFrom + Period)

        Dim tmpResult As Field = Nothing
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(tmpName) AndAlso Not Me.CalculateFields.Item(tmpName) Is Nothing Then
            tmpResult = Me.CalculateFields.Item(tmpName)

            If RecAmount <> tmpResult.Items.Count Then
                tmpResult.Items.Add(Technical.NULL_VALUE)
            End If
            i = RecAmount - 1
        Else
            tmpResult = New Field(tmpName, RecAmount)
        End If

        Dim tmpValue As Double
        ' The loop reuses i as its own start value: either the first full-run index or
        ' RecAmount-1.
        For i = i To RecAmount - 1
            tmpOldValue = FSource.GetValue(CInt(i - Period))
            ' Example: an old value of 50 and a current value of 55 give 10. An old value of
            ' NULL_VALUE gives NULL_VALUE, while an old value of 0 or a current NULL_VALUE gives
            ' 0.
            If tmpOldValue <> 0 AndAlso tmpOldValue <> Technical.NULL_VALUE AndAlso FSource.GetValue(i) <> Technical.NULL_VALUE Then
                tmpValue = (FSource.GetValue(i) - tmpOldValue) / tmpOldValue * 100.0
            ElseIf tmpOldValue = Technical.NULL_VALUE Then
                tmpValue = Technical.NULL_VALUE
            Else
                tmpValue = 0
            End If

            If Not Me.IsNotNullResult AndAlso tmpValue <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            tmpResult.Items.Item(i) = tmpValue
        Next i

        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        Dim RsResult As New Recordset
        RsResult.Fields.Add(tmpResult)

        If Not Me.CalculateFields.ContainsKey(tmpResult.Fieldname) Then
            Me.CalculateFields.Add(tmpResult.Fieldname, tmpResult)
        Else
            Me.CalculateFields.Item(tmpResult.Fieldname) = tmpResult
        End If

        Me.Result = RsResult
    End Sub
End Class
