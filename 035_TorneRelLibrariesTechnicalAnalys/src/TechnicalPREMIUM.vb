''' <summary>
''' Computes, for each record, by how many percent the ClosePremium field exceeds the Close field.
''' Where ClosePremium is 0 or NULL_VALUE, the last nonzero ClosePremium is carried forward. That
''' carried premium survives between calls in CalculateValues: "PrevValue" holds it as it stood
''' before the newest record, and "LastValue" as it stood after it. Calculate first calls the base
''' Calculate, then either fills records from index 1 or, in partial mode, recomputes only the last
''' one on the cached field.
''' </summary>
Public Class TechnicalPREMIUM
    Inherits Technical
    Public Const PREMIUM_STRING As String = "PREMIUM"
    Public Sub New()
        MyBase.New()
        MyBase.Name = "Premium"
        MyBase.Symbol = "Premium"
        MyBase.Group = Technical.GroupTypes.General

        Dim PREMIUM As New LineSerie(PREMIUM_STRING, System.Drawing.Color.PaleGreen)
        MyBase.LineSeries.Add(PREMIUM)
        MyBase.LineSize = LineSizes.Thin
        MyBase.CreateOnDefaultPanel = False
        MyBase.Description = "The premium price ."
        MyBase.UsingPRSTFEX = True
        MyBase.RequiredPremium = True
    End Sub
    Public Overrides Sub Calculate()
        MyBase.Calculate()
        Dim RsResult As Recordset
        Dim FieldLPs As Field
        Dim tmpDB As Database
        Dim Rs As Recordset
        Dim i As Integer, n As Integer
        Dim RecAmount As Integer
        Dim tmpReturnName As String = PREMIUM_STRING
        On Error GoTo errHandler
        Dim tmpCurrValue As Double, tmpPrevValue As Double
        tmpDB = Me.DB
        Rs = Me.Rs
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", PREMIUM_STRING, getOptionalString())
        RecAmount = tmpDB.GetRecordCount
        tmpPrevValue = 0
        n = 1
        'Using existing FieldResult
        FieldLPs = Nothing
        ' If a record was added, the old last record is now second to last, so its carry in
        ' LastValue becomes both the starting carry and the new PrevValue. If the count is
        ' unchanged, the last record is being recomputed, so it starts from PrevValue rather than
        ' from its own earlier premium.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(tmpReturnName) AndAlso Not Me.CalculateFields.Item(tmpReturnName) Is Nothing Then
            FieldLPs = Me.CalculateFields.Item(tmpReturnName)
            If RecAmount <> FieldLPs.Items.Count Then
                FieldLPs.Items.Add(Technical.NULL_VALUE)
                tmpPrevValue = Me.CalculateValues.Item("LastValue")
                Me.CalculateValues.Item("PrevValue") = Me.CalculateValues.Item("LastValue")
            Else
                tmpPrevValue = Me.CalculateValues.Item("PrevValue")
            End If
            n = RecAmount - 1
        Else
            FieldLPs = New Field(tmpReturnName, RecAmount)
        End If
        For i = n To RecAmount - 1
            ' When Close is 0 no branch assigns tmpCurrValue, so the value from the previous
            ' record (0 on the first pass) is written again.
            If Rs.GetField("Close").GetValue(i) <> 0 Then
                If Rs.GetField("ClosePremium").GetValue(i) <> 0 AndAlso _
                   Rs.GetField("ClosePremium").GetValue(i) <> Technical.NULL_VALUE Then
                    ' Example: Close 50 and ClosePremium 55 give 10. If the next record has Close
                    ' 40 and ClosePremium 0, the carried 55 gives 37.5.
                    tmpCurrValue = ((Rs.GetField("ClosePremium").GetValue(i) - Rs.GetField("Close").GetValue(i)) * 100) / Rs.GetField("Close").GetValue(i)
                    Me.IsNotNullResult = True
                ElseIf tmpPrevValue <> 0 Then
                    tmpCurrValue = ((tmpPrevValue - Rs.GetField("Close").GetValue(i)) * 100) / Rs.GetField("Close").GetValue(i)
                    Me.IsNotNullResult = True
                Else
                    tmpCurrValue = Technical.NULL_VALUE
                End If
            End If
            If Rs.GetField("ClosePremium").GetValue(i) <> 0 Then
                tmpPrevValue = Rs.GetField("ClosePremium").GetValue(i)
            End If
            FieldLPs.SetValue(i, tmpCurrValue)
            ' Only the final index sets LastValue and earlier indices set PrevValue, so after a
            ' full run PrevValue holds the carry entering the last record.
            If i <> RecAmount - 1 Then
                If Me.CalculateValues.ContainsKey("PrevValue") Then
                    Me.CalculateValues.Item("PrevValue") = tmpPrevValue
                Else
                    Me.CalculateValues.Add("PrevValue", tmpPrevValue)
                End If
            Else
                If Me.CalculateValues.ContainsKey("LastValue") Then
                    Me.CalculateValues.Item("LastValue") = tmpPrevValue
                Else
                    Me.CalculateValues.Add("LastValue", tmpPrevValue)
                End If
            End If

        Next i
        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        RsResult = New Recordset
        RsResult.AddField(FieldLPs)

        If Not Me.CalculateFields.ContainsKey(FieldLPs.Fieldname) Then
            Me.CalculateFields.Add(FieldLPs.Fieldname, FieldLPs)
        Else
            Me.CalculateFields.Item(FieldLPs.Fieldname) = FieldLPs
        End If
        Me.Result = RsResult
        Exit Sub
errHandler:
        Err.Raise(1105, "General.PREMIUM.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
