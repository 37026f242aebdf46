' Computes the typical price, the mean of High, Low and Close, for each record and publishes it as
' a one-field recordset named TYP. The field is cached in CalculateFields, so a partial-records
' run can append one entry and recompute only the final record.
Imports DrawingColor = System.Drawing.Color

Public Class TechnicalTYP
    Inherits Technical

    Public Const TYP_STRING As String = "TYP"

    Public Sub New()
        Me.Name = "Typical Price"
        Me.Symbol = TYP_STRING
        Me.Group = Technical.GroupTypes.General
        Dim aLineSerie As LineSerie = New LineSerie(TYP_STRING, DrawingColor.BurlyWood)
        Me.LineSeries.Add(aLineSerie)
        Me.LineSize = Technical.LineSizes.Thin
        Me.CreateOnDefaultPanel = True
        Me.Description = "A Typical Price is simply an average of one period’s high, low AndAlso close values."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim db As Database
        Dim rs As Recordset
        Dim dtotal, Close As Double
        Dim dLow As Double
        Dim dHigh As Double
        Dim aField As Field
        Dim i As Integer, aLength As Integer
        Dim aNewRs As Recordset
        ' The output name is fixed at TYP; FieldResult is not consulted here.
        Dim sFName As String = TYP_STRING
        Dim iStartRecord As Integer

        ' Any runtime error in the method is raised again as error 1105 with a generic message.
        On Error GoTo ErrHandler
        ' Load Function-wide Variables:
        db = Me.Db
        rs = Me.Rs

        Me.LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", TYP_STRING, Me.getOptionalString)

        aLength = CInt(db.GetRecordCount())
        ' Full runs start at record 0, since each value needs only its own bar.
        iStartRecord = 0
        aField = Nothing

        ' -----------------------------------------------------
        ' Check if it has to expand existing results:
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sFName) AndAlso Me.CalculateFields.Item(sFName) IsNot Nothing Then
            aField = Me.CalculateFields.Item(sFName)

            ' When the recordset is one record longer than the cached field, one NULL_VALUE
            ' placeholder is appended before the last record is recomputed.
            If aLength <> aField.Items.Count Then
                aField.Items.Add(CStr(Technical.NULL_VALUE))
            End If

            iStartRecord = aLength - 1
        Else
            aField = New Field(sFName, aLength)
        End If

        For i = iStartRecord To aLength - 1
            dHigh = rs.GetField("High").GetValue(i)
            dLow = rs.GetField("Low").GetValue(i)
            Close = rs.GetField("Close").GetValue(i)
            ' A null in any of the three inputs makes the record NULL_VALUE instead of averaging
            ' the remaining values.
            If dHigh = Technical.NULL_VALUE OrElse dLow = Technical.NULL_VALUE OrElse Close = Technical.NULL_VALUE Then
                dtotal = Technical.NULL_VALUE
            Else
                ' For example, High 12, Low 8 and Close 10 give 30 / 3 = 10.
                dtotal = (dHigh + dLow + Close) / 3
            End If
            If (Not Me.IsNotNullResult AndAlso dtotal <> Technical.NULL_VALUE) Then
                Me.IsNotNullResult = True
            End If
            aField.SetValue(i, dtotal)
        Next i

        ' The previous result recordset is disposed before the new one replaces it.
        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        aNewRs = New Recordset
        aNewRs.AddField(aField)

        ' calculations will be stored in the Technical object
        If Me.CalculateFields.ContainsKey(aField.Fieldname) Then
            Me.CalculateFields.Item(aField.Fieldname) = aField
        Else
            Me.CalculateFields.Add(aField.Fieldname, aField)
        End If

        Me.Result = aNewRs

        Exit Sub
ErrHandler:
        Err.Raise(1105, "General.TypicalPrice.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
