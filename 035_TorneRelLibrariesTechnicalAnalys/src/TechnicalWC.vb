' Computes the weighted close, (High + Low + 2 * Close) / 4, for each record and publishes it as a
' one-field recordset. The output name comes from FieldResult when set, otherwise WC. The field is
' cached in CalculateFields under that name, so partial-records runs append one entry and
' recompute only the final record.
Imports DrawingColor = System.Drawing.Color

Public Class TechnicalWC
    Inherits Technical

    Public Const WC_STRING As String = "WC"

    Public Sub New()
        Me.Name = "Weighted Close"
        Me.Symbol = WC_STRING
        Me.Group = Technical.GroupTypes.General
        Dim aLineSerie As LineSerie = New LineSerie(WC_STRING, DrawingColor.DarkGoldenrod)
        Me.LineSeries.Add(aLineSerie)
        Me.LineSize = Technical.LineSizes.Thin
        Me.CreateOnDefaultPanel = True
        Me.Description = "Weighted Close is an average of each day’s open, high, low, AndAlso close, where more weight is placed on the close."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        ' Any runtime error in the method jumps to ErrHandler and is raised as error 1105.
        On Error GoTo ErrHandler

        Dim db As Database
        Dim rs As Recordset
        Dim dtotal, Close As Double
        Dim dLow As Double
        Dim dHigh As Double
        Dim aField As Field
        Dim i As Integer, aLength As Integer
        Dim aNewRs As Recordset
        Dim sFName As String
        Dim iStartRecord As Integer

        ' The chosen name is also the key used to find the cached field in partial mode.
        If Me.FieldResult Is Nothing Then
            sFName = WC_STRING
        Else
            sFName = Me.FieldResult.Fieldname
        End If

        db = Me.Db
        rs = Me.Rs

        Me.LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", WC_STRING, Me.getOptionalString)

        aLength = CInt(db.GetRecordCount())
        ' Full runs start at record 0, because each value depends only on its own bar.
        iStartRecord = 0
        aField = Nothing

        ' -----------------------------------------------------
        ' Check if it has to expand existing results:
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sFName) AndAlso Me.CalculateFields.Item(sFName) IsNot Nothing Then
            aField = Me.CalculateFields.Item(sFName)

            ' A recordset one record longer than the cached field gets one NULL_VALUE placeholder,
            ' and only that last record is recomputed.
            If aLength <> aField.Items.Count Then
                aField.Items.Add(CStr(Technical.NULL_VALUE))
            End If

            iStartRecord = aLength - 1
        Else
            aField = New Field(sFName, aLength)
        End If

        ' Start calculation of result
        For i = iStartRecord To aLength - 1
            dHigh = rs.GetField("High").GetValue(i)
            dLow = rs.GetField("Low").GetValue(i)
            Close = rs.GetField("Close").GetValue(i)
            ' If any input is null, the record becomes NULL_VALUE rather than a partial weighting.
            If dHigh = Technical.NULL_VALUE OrElse dLow = Technical.NULL_VALUE OrElse Close = Technical.NULL_VALUE Then
                dtotal = Technical.NULL_VALUE
            Else
                ' Close counts twice. For example, High 12, Low 8 and Close 11 give (12 + 8 + 22)
                ' / 4 = 10.5.
                dtotal = (dHigh + dLow + (Close * 2)) / 4
            End If
            ' IsNotNullResult only moves from False to True, on the first non-null value.
            If (Not Me.IsNotNullResult AndAlso dtotal <> Technical.NULL_VALUE) Then
                Me.IsNotNullResult = True
            End If
            aField.SetValue(i, dtotal)
        Next i

        ' Clear result object
        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        ' Add Field to Recordset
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
        Err.Raise(1105, "General.WeightedClose.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
