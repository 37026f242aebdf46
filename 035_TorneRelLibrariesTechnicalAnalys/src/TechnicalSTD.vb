' Computes a rolling standard deviation of the source field, scaled by a multiplier, centred on a
' moving average obtained from GetMovingTechnical (simple by default). The average is written to a
' field named Temp and cached under Moving in CalculateTechnicals. Calculate reads it back record
' by record while summing squared deviations over the preceding Periods values. The output is
' cached in CalculateFields under STD, so partial-records runs can pad the field and recompute
' only the final record.
Imports DrawingColor = System.Drawing.Color

Public Class TechnicalSTD
    Inherits Technical

    Private Const STD_STRING As String = "STD"

    Public Sub New()
        Me.Name = "Standard deviation"
        Me.Symbol = STD_STRING
        Me.Group = Technical.GroupTypes.General
        Me.MAType = Technical.MATypes.Simple
        Me.Source = Technical.SourceTypes.Close
        ' Periods sets both the moving-average length and the window of squared deviations.
        ' Standard Deviations is a plain multiplier applied to the final value.
        Dim aParameter As Parameter = New Parameter("Periods", 14, 65500, 2, 1)
        Me.Parameters.Add(aParameter)
        aParameter = New Parameter("Standard Deviations", 2, 100, -5, 5)
        Me.Parameters.Add(aParameter)
        Dim aLineSerie As LineSerie = New LineSerie(STD_STRING, DrawingColor.BurlyWood)
        Me.LineSeries.Add(aLineSerie)
        Me.LineSize = Technical.LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.Description = "Standard Deviation is a common statistical calculation that measures volatility. Other technical indicators are often calculated using standard deviations."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        Dim db As Database
        Dim aFieldSource As Field
        Dim aField As Field

        Dim aAvPeriods As Single
        Dim aStdPeriods As Single

        Dim dSumSquare As Double
        Dim dAverage As Double
        Dim dValue As Double

        Dim i, j As Integer

        Dim iLength As Integer
        Dim rs As New Recordset

        ' The output name is always STD here, whatever FieldResult holds.
        Dim sFName As String = STD_STRING
        Dim iStartRecord As Integer

        ' -----------------------------------------------------
        ' Load Function-wide Variables From Base Technical:

        db = Me.Db
        aFieldSource = Me.FieldSource

        aAvPeriods = Me.Parameters.Item(0).Value
        aStdPeriods = Me.Parameters.Item(1).Value

        ' Runtime errors up to this point are not routed to either handler, because On Error is
        ' first set on the next statement.
        iStartRecord = Me.GetStartRecord(aFieldSource)

        On Error GoTo ErrHandler

        Me.LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", STD_STRING, Me.getOptionalString)

        ' -----------------------------------------------------
        ' Retrieve auxiliary sub-results:

        iLength = CInt(db.GetRecordCount())

        ' While the moving average is obtained, errors go to SMAError and surface as 1102. The
        ' handler switches back to ErrHandler once the result is in hand.
        On Error GoTo SMAError

        Dim aMATechnical As Technical = Nothing
        Dim aField1 As Field = Nothing

        ' In partial mode a cached moving-average technical is rerun in place with the current
        ' database and source. Otherwise a new one is built with output field Temp and cached
        ' under Moving.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving") Then
            aMATechnical = Me.CalculateTechnicals.Item("Moving")
            aMATechnical.CalculateMode = CalculationModes.PartialRecords
            aMATechnical.Db = Me.Db
            aMATechnical.CustomFieldSource = aFieldSource
            aMATechnical.Calculate()
        Else
            aField1 = New Field("Temp", iLength)
            aMATechnical = Technical.GetMovingTechnical(Me.MAType, Me.Db, aFieldSource, aAvPeriods, 0.65, _
                                                        aField1, 0, Me.CalculateMode, False, False, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving") Then
                Me.CalculateTechnicals.Item("Moving") = aMATechnical
            Else
                Me.CalculateTechnicals.Add("Moving", aMATechnical)
            End If
        End If

        With aMATechnical.Result

            On Error GoTo ErrHandler

            Dim iCurrentRec As Integer
            ' The first computed record is the start record plus Periods minus one; for example,
            ' start 0 and Periods 14 gives 13, the first full window.
            iCurrentRec = CInt(iStartRecord + aAvPeriods - 1)
            j = 0

            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sFName) Then
                aField = Me.CalculateFields.Item(sFName)

                ' Appends as many NULL_VALUE entries as the recordset has grown (none when the
                ' lengths already match), then recomputes only the last record.
                For i = 1 To iLength - aField.Items.Count
                    aField.Items.Add(CStr(Technical.NULL_VALUE))
                Next

                iCurrentRec = iLength - 1
            Else
                aField = New Field(sFName, iLength)
            End If

            ' j tracks i. The inner loop walks it back Periods steps, the line after that loop
            ' restores it, and the increment at the end of the outer loop keeps it level with i.
            j = iCurrentRec

            ' -----------------------------------------------------
            ' Start calculating the result
            For i = iCurrentRec To iLength - 1
                dSumSquare = 0
                dAverage = .GetField("Temp").GetValue(j)

                ' A null average leaves the record as NULL_VALUE and skips the window walk
                ' entirely.
                If dAverage <> Technical.NULL_VALUE Then

                    ' Calculate  Standard deviation
                    For s As Integer = 1 To CInt(aAvPeriods)
                        ' Null source values add nothing to the sum but still count in the divisor
                        ' below.
                        If aFieldSource.GetValue(j) <> Technical.NULL_VALUE Then
                            dSumSquare = dSumSquare + (Math.Pow((aFieldSource.GetValue(j) - dAverage), 2))
                        End If
                        j = j - 1
                    Next s

                    j = CInt(j + aAvPeriods)

                    ' Mount Field
                    dValue = aStdPeriods * (Math.Sqrt(dSumSquare / aAvPeriods))
                    If (Not Me.IsNotNullResult AndAlso dValue <> Technical.NULL_VALUE) Then
                        Me.IsNotNullResult = True
                    End If
                Else
                    dValue = Technical.NULL_VALUE
                End If
                aField.Items.Item(i) = CStr(dValue)
                j = j + 1
            Next i
        End With

        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        ' Add Field to Recordset
        rs.Fields.Clear()
        rs.Fields.Add(aField)

        ' Calculations will be stored in the Technical object
        If Me.CalculateFields.ContainsKey(sFName) Then
            Me.CalculateFields.Item(sFName) = aField
        Else
            Me.CalculateFields.Add(sFName, aField)
        End If

        Me.Result = rs

        Exit Sub

' Error 1102 marks failures while obtaining the moving average; ErrHandler covers every other step
' after the handlers are set.
SMAError:
        Err.Raise(1102, "General.StandardDeviation.MAError", "Error calculating moving average")
        Exit Sub
ErrHandler:
        Err.Raise(1105, "General.StandardDeviation.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
