' Computes a running Williams' Accumulation/Distribution total from each bar's Close, High and Low
' and the previous Close, and returns it as a single field. The constructor registers one line
' series and no parameters. Calculate walks the records with the db cursor, adds each bar's
' contribution to the running total and stores the field in CalculateFields. The totals are also
' kept in CalculateValues as PrevValue and LastValue, so partial mode can resume from them and
' process only the last record.
Imports System.Drawing

Public Class TechnicalWLAD
    Inherits Technical

    Public Const WLAD_STRING As String = "WLAD"

    Sub New()
        Name = "Williams’ Accumulation/Distribution"
        Symbol = WLAD_STRING
        Group = GroupTypes.Oscillator

        Dim l As LineSerie
        l = New LineSerie(WLAD_STRING, Color.BurlyWood)
        Me.LineSeries.Add(l)
        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False

        Me.Description = "The Accumulation/Distribution indicator shows a relationship of price AndAlso volume."

        Me.UsingPRSTFEX = True
    End Sub
    Public Overrides Sub Calculate()
        On Error GoTo errHandler
        Dim db As Database
        Dim outputField As Field
        Dim rs As Recordset
        Dim i, recordCount As Integer
        Dim outputRs As Recordset
        Dim value, tmp1, tmp2 As Double
        Dim startIndex As Integer
        Dim resultFieldname As String

        If FieldResult Is Nothing Then
            resultFieldname = WLAD_STRING
        Else
            resultFieldname = FieldResult.Fieldname
        End If
        db = Me.Db
        rs = Me.Rs
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", WLAD_STRING, getOptionalString)

        recordCount = db.GetRecordCount
        ' Starts at 1 because every step reads the previous bar's Close at position - 1.
        startIndex = 1
        outputField = Nothing
        ' For a new record in partial mode, the total resumes from LastValue, which is also copied
        ' to PrevValue. When the same last record is recalculated, it resumes from PrevValue so
        ' that bar's contribution is not added twice. Either way only the last index is processed;
        ' in full mode the total starts at 0.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(resultFieldname) AndAlso CalculateFields.Item(resultFieldname) IsNot Nothing Then 'partial calculation
            outputField = CalculateFields.Item(resultFieldname)
            If recordCount <> outputField.Items.Count Then 'add 1 record
                outputField.Items.Add(Technical.NULL_VALUE)
                value = CalculateValues.Item("LastValue")
                CalculateValues.Item("PrevValue") = CalculateValues.Item("LastValue")
            Else
                value = CalculateValues.Item("PrevValue")
            End If
            startIndex = recordCount - 1
        Else
            outputField = New Field(resultFieldname, recordCount)
        End If
        ' The reads below index by db.GetPosition rather than i, so the cursor must start at
        ' startIndex and advance once per pass through MoveNext to stay equal to i.
        db.SetPosition(startIndex)
        For i = startIndex To recordCount - 1
            ' If any of the four inputs is NULL_VALUE, the bar adds nothing, the previous total is
            ' written unchanged, and CalculateValues is not updated for that bar.
            If rs.GetField("Close").GetValue(db.GetPosition - 1) <> Technical.NULL_VALUE AndAlso rs.GetField("Close").GetValue(db.GetPosition) <> Technical.NULL_VALUE AndAlso rs.GetField("High").GetValue(db.GetPosition) <> Technical.NULL_VALUE AndAlso rs.GetField("Low").GetValue(db.GetPosition) <> Technical.NULL_VALUE Then
                ' tmp1 becomes the true high, the larger of High and the previous Close, and tmp2
                ' the true low, the smaller of Low and the previous Close.
                tmp1 = rs.GetField("Close").GetValue(db.GetPosition - 1)
                If rs.GetField("High").GetValue(db.GetPosition) > tmp1 Then
                    tmp1 = rs.GetField("High").GetValue(db.GetPosition)
                End If
                tmp2 = rs.GetField("Close").GetValue(db.GetPosition - 1)
                If rs.GetField("Low").GetValue(db.GetPosition) < tmp2 Then
                    tmp2 = rs.GetField("Low").GetValue(db.GetPosition)
                End If

                ' An up close adds Close - true low, a down close adds Close - true high (zero or
                ' negative), and an unchanged close adds nothing. Example: previous Close 10, High
                ' 12, Low 9 and Close 11 add 11 - 9 = 2; previous Close 10, High 10.5, Low 8 and
                ' Close 9 add 9 - 10.5 = -1.5.
                If rs.GetField("Close").GetValue(db.GetPosition) > rs.GetField("Close").GetValue(db.GetPosition - 1) Then
                    value += rs.GetField("Close").GetValue(db.GetPosition) - tmp2
                ElseIf rs.GetField("Close").GetValue(db.GetPosition) < rs.GetField("Close").GetValue(db.GetPosition - 1) Then
                    value += rs.GetField("Close").GetValue(db.GetPosition) - tmp1
                End If
                If Not IsNotNullResult AndAlso value <> Technical.NULL_VALUE Then
                    IsNotNullResult = True
                End If
                ' Stores the total after every bar but the last as PrevValue and after the last as
                ' LastValue, which is what the partial-mode restore reads.
                If i <> recordCount - 1 Then
                    If CalculateValues.ContainsKey("PrevValue") Then
                        CalculateValues.Item("PrevValue") = value
                    Else
                        CalculateValues.Add("PrevValue", value)
                    End If
                Else
                    If CalculateValues.ContainsKey("LastValue") Then
                        CalculateValues.Item("LastValue") = value
                    Else
                        CalculateValues.Add("LastValue", value)
                    End If
                End If

            End If

            ' Written at the cursor position, which equals i.
            outputField.SetValue(db.GetPosition, value)
            db.MoveNext()
        Next i
        If Result IsNot Nothing Then Result.Dispose()
        outputRs = New Recordset
        outputRs.AddField(outputField)
        ' Cached under its name so the next partial run can extend it.
        If CalculateFields.ContainsKey(outputField.Fieldname) Then
            CalculateFields.Item(outputField.Fieldname) = outputField
        Else
            CalculateFields.Add(outputField.Fieldname, outputField)
        End If
        Me.Result = outputRs

        Exit Sub
errHandler:
        ' Any runtime error in the method lands here and is replaced by error 1105 with a generic
        ' message.
        Err.Raise(1105, "Oscillator.WilliamsAccumultaionDistribution.UnexpectedError", "An unexpected error has occured", Nothing, Nothing)
    End Sub
End Class
