' Computes the percentage change in volume between each record and the record Periods earlier,
' always reading the volume field regardless of the Source setting. Results go into a field cached
' in CalculateFields under VROC. A partial-records run appends one entry and recomputes only the
' last record.
Imports DrawingColor = System.Drawing.Color

Public Class TechnicalVROC
    Inherits Technical

    Private Const VROC_STRING As String = "VROC"

    Public Sub New()
        Me.Name = "Volume Rate Of Change"
        Me.Symbol = VROC_STRING
        Me.Group = Technical.GroupTypes.General

        ' Periods is the lag, in records, between the two volumes compared.
        Dim aParameter As Parameter = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(aParameter)
        Dim aLineSerie As LineSerie = New LineSerie(VROC_STRING, DrawingColor.Crimson)
        Me.LineSeries.Add(aLineSerie)
        Me.LineSize = Technical.LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "The Volume Rate of Change indicator shows clearly whether OrElse not volume is trending in one direction OrElse another."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim db As Database
        Dim aField As Field
        Dim aFieldVolume As Field
        Dim aAvPeriods As Single
        Dim dDelta As Double
        Dim dValue As Double
        Dim i, iLength, x As Integer
        Dim rs As Recordset
        Dim sFName As String = VROC_STRING

        ' -----------------------------------------------------
        ' Load Function-wide Variables:
        On Error GoTo ErrHandler
        db = Me.Db

        aAvPeriods = Me.Parameters.Item(0).Value
        aFieldVolume = Me.GetFieldSource(Technical.SourceTypes.Volume)
        Me.LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", VROC_STRING, Me.getOptionalString)

        ' Get number of records in the list
        iLength = CInt(db.GetRecordCount())

        ' Full runs start at index Periods, so i minus Periods is never negative; for example,
        ' Periods 14 starts at record 14.
        x = CInt(aAvPeriods)
        aField = Nothing

        ' -----------------------------------------------------
        ' Check if it has to expand existing results:
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sFName) AndAlso Me.CalculateFields.Item(sFName) IsNot Nothing Then
            aField = Me.CalculateFields.Item(sFName)

            ' When the recordset is one record longer than the cached field, one NULL_VALUE
            ' placeholder is appended and only the last record is recomputed.
            If iLength <> aField.Items.Count Then
                aField.Items.Add(CStr(Technical.NULL_VALUE))
            End If

            x = iLength - 1
        Else
            aField = New Field(sFName, iLength)
        End If

        For i = x To iLength - 1
            ' dDelta is the earlier volume and serves as the base of the percentage.
            dDelta = aFieldVolume.GetValue(CInt(i - aAvPeriods))
            ' When the earlier volume is zero, no new value is computed, and dValue keeps whatever
            ' the previous record produced (0 on the first pass).
            If dDelta <> 0 Then
                ' A null current volume counts as zero, which gives -100.
                If aFieldVolume.GetValue(i) = Technical.NULL_VALUE Then
                    dValue = ((0 - dDelta) / dDelta) * 100
                Else
                    ' For example, an earlier volume of 200 and a current volume of 250 give (250
                    ' - 200) / 200 * 100 = 25.
                    dValue = ((aFieldVolume.GetValue(i) - dDelta) / dDelta) * 100
                End If
            End If
            ' IsNotNullResult is only switched on here, on the first non-null value.
            If (Not Me.IsNotNullResult AndAlso dValue <> Technical.NULL_VALUE) Then
                Me.IsNotNullResult = True
            End If
            aField.SetValue(i, dValue)
        Next i

        ' Add Field to Recordset
        rs = New Recordset
        rs.AddField(aField)

        ' calculations will be stored in the Technical object
        If Me.CalculateFields.ContainsKey(aField.Fieldname) Then
            Me.CalculateFields.Item(aField.Fieldname) = aField
        Else
            Me.CalculateFields.Add(aField.Fieldname, aField)
        End If

        Me.Result = rs
        Exit Sub
ErrHandler:
        Err.Raise(1105, "General.VolumeROC.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
