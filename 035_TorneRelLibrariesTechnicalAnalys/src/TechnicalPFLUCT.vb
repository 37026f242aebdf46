''' <summary>
''' Computes the percent fluctuation of each record: the High-Low range as a percentage of the
''' average price from a TechnicalAVGPrice instance. That helper is kept in CalculateTechnicals
''' under "AVGPrice". A partial run recalculates the cached helper in partial mode; otherwise a new
''' helper is computed in full and cached. The first field of the helper's result is read record by
''' record alongside this instance's High and Low fields, and the result field is cached in
''' CalculateFields.
''' </summary>
Public Class TechnicalPFLUCT
    Inherits Technical
    Public Const PFLUCT_STRING As String = "PFLUCT"
    Public Sub New()
        MyBase.New()
        MyBase.Name = "Percent Fluct"
        MyBase.Symbol = PFLUCT_STRING
        MyBase.Group = Technical.GroupTypes.General

        Dim PFLUCT As New LineSerie(PFLUCT_STRING, System.Drawing.Color.OrangeRed)
        MyBase.LineSeries.Add(PFLUCT)
        MyBase.LineSize = LineSizes.Thin
        MyBase.CreateOnDefaultPanel = False
        MyBase.Description = "Percent fluct : (High-Low)*100/Avg"
        MyBase.UsingPRSTFEX = True
    End Sub
    Public Overrides Sub Calculate()
        On Error GoTo errHandler
        Dim RsResult As Recordset
        Dim FieldPFLUCTs As Field
        Dim tmpDB As Database
        Dim Rs As Recordset
        Dim i As Integer, n As Integer
        Dim RecAmount As Integer
        Dim tmpReturnName As String
        If Me.FieldResult Is Nothing Then
            tmpReturnName = PFLUCT_STRING
        Else
            tmpReturnName = Me.FieldResult.Fieldname
        End If
        tmpDB = Me.DB
        Rs = Me.Rs
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", PFLUCT_STRING, getOptionalString())
        RecAmount = tmpDB.GetRecordCount
        Dim tmpTech As Technical = Nothing
        ' The helper gets this instance's DB before each Calculate so both read the same records.
        ' In partial mode it only has to refresh its last record.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("AVGPrice") Then
            tmpTech = Me.CalculateTechnicals.Item("AVGPrice")
            tmpTech.CalculateMode = Technical.CalculationModes.PartialRecords
            tmpTech.DB = Me.DB
            tmpTech.Calculate()
        Else
            tmpTech = New TechnicalAVGPrice
            With tmpTech
                .DB = Me.DB
                .Calculate()
            End With
            If Me.CalculateTechnicals.ContainsKey("AVGPrice") Then
                Me.CalculateTechnicals.Item("AVGPrice") = tmpTech
            Else
                Me.CalculateTechnicals.Add("AVGPrice", tmpTech)
            End If
        End If
        ' Fields(0) of the helper's result holds the average price at the same index as the High
        ' and Low records.
        Dim RsHighLow As Recordset = tmpTech.Result
        n = 0
        'Using existing FieldResult
        FieldPFLUCTs = Nothing
        ' As with the helper, partial mode reuses the cached field, adds a slot if needed, and
        ' recomputes only the last index.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(tmpReturnName) AndAlso Not Me.CalculateFields.Item(tmpReturnName) Is Nothing Then
            FieldPFLUCTs = Me.CalculateFields.Item(tmpReturnName)
            If RecAmount <> FieldPFLUCTs.Items.Count Then
                FieldPFLUCTs.Items.Add(Technical.NULL_VALUE)
            End If
            n = RecAmount - 1
        Else
            FieldPFLUCTs = New Field(tmpReturnName, RecAmount)
        End If
        Dim tmpAVGPrice As Double
        Dim tmpHigh As Double, tmpLow As Double
        Dim tmpValue As Double
        For i = n To RecAmount - 1
            tmpAVGPrice = RsHighLow.Fields(0).GetValue(i)
            tmpHigh = Rs.GetField("High").Items(i)
            tmpLow = Rs.GetField("Low").Items(i)
            ' Example: High 110, Low 90 and an average of 100 give 20. Any NULL_VALUE input yields
            ' NULL_VALUE.
            If tmpAVGPrice = Technical.NULL_VALUE OrElse tmpHigh = Technical.NULL_VALUE OrElse tmpLow = Technical.NULL_VALUE Then
                tmpValue = Technical.NULL_VALUE
            Else
                tmpValue = (tmpHigh - tmpLow) * 100 / tmpAVGPrice
            End If

            If Not Me.IsNotNullResult AndAlso tmpValue <> Technical.NULL_VALUE Then
                Me.IsNotNullResult = True
            End If
            FieldPFLUCTs.SetValue(i, tmpValue)
        Next i
        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        RsResult = New Recordset
        RsResult.AddField(FieldPFLUCTs)
        ' The field is cached so that a later partial call continues from it rather than
        ' recomputing every record.
        If Not Me.CalculateFields.ContainsKey(FieldPFLUCTs.Fieldname) Then
            Me.CalculateFields.Add(FieldPFLUCTs.Fieldname, FieldPFLUCTs)
        Else
            Me.CalculateFields.Item(FieldPFLUCTs.Fieldname) = FieldPFLUCTs
        End If
        Me.Result = RsResult
        Exit Sub
errHandler:
        Err.Raise(1105, "General.HHV.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
