' Computes a variable moving average, an exponential average whose smoothing factor for each
' record is the absolute value of the CMO field of a TechnicalCMO indicator of length 9, divided
' by 100. It seeds the average with a plain mean of the first period source records from
' StartDate, then steps forward one record at a time. Between calls it keeps the averages before
' and at the last record in CalculateValues as PrevVMA and LastVMA, so a partial run can recompute
' only the final slot from the right base. The output field, shifted if asked, becomes the result,
' and any runtime error becomes error 1105.
Imports TorneRel.Libraries
Imports TorneRel.Libraries.Security
Imports TorneRel.Libraries.Instrument


''' <summary>
''' Determining the Variable Moving Average
''' </summary>
Public Class TechnicalVMAV : Inherits Technical

    Public Const VMAV_STRING As String = "VMAV"

    Sub New()
        Name = "Variable Moving Average"
        Symbol = VMAV_STRING
        Group = GroupTypes.MovingAverage
        Source = SourceTypes.Close

        Dim param As Parameter
        Dim ls As LineSerie

        '  Setup Parameters

        param = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(param)

        param = New Parameter("Shifts", 0, 65500, 1, 1)
        Me.Parameters.Add(param)

        ' Setup OK Parameter

        'Setup OK Lines

        ls = New LineSerie(VMAV_STRING, System.Drawing.Color.AliceBlue)
        Me.LineSeries.Add(ls)
        Me.LineSize = LineSizes.Thin

        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True

        Me.Description = "A Variable Moving Average is an exponential moving average that adjusts to volatility."

        Me.UsingPRSTFEX = True
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub

    'Calculate the signal. Use custom Success code for error description
    Public Overrides Sub Calculate()
        Dim db As Database
        Dim period, shiftValue As Single
        Dim CMO As String = "CMO"
        Dim S1 As String
        Dim tcmo As Technical
        Dim data, start As Integer
        Dim alpha As Double

        If FieldResult Is Nothing Then
            S1 = VMAV_STRING
        Else
            S1 = FieldResult.Fieldname
        End If

        On Error GoTo l_Err
        db = Me.Db
        Dim FieldSource As Field = Me.FieldSource

        period = Me.Parameters(0).Value
        shiftValue = Me.Parameters(1).Value
        Me.LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", VMAV_STRING, GetStringShortSource(FieldSource.Fieldname), period, _
                                                     getOptionalString())
        Dim siz As Integer = db.GetRecordCount()

        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If
        Dim rsItem As Field
        Dim dCMO As Double
        Dim priceValue As Double
        Dim VMA As Double
        Dim rs As Recordset = New Recordset()

        ' A partial run recalculates the cached CMO indicator with the current database; a full
        ' run builds one with length 9, fixed rather than taken from the period parameter.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
              Me.CalculateTechnicals.ContainsKey("TCMO") Then
            tcmo = Me.CalculateTechnicals("TCMO")

            tcmo.CalculateMode = CalculationModes.PartialRecords
            tcmo.Db = Me.Db
            tcmo.Calculate()
        Else

            tcmo = New TechnicalCMO

            tcmo.Db = db
            tcmo.CustomFieldSource = FieldSource
            tcmo.Parameters(0).Value = 9
            tcmo.Calculate()

            If Me.CalculateTechnicals.ContainsKey("TCMO") Then
                Me.CalculateTechnicals("TCMO") = tcmo
            Else
                Me.CalculateTechnicals.Add("TCMO", tcmo)
            End If
            start = 0
        End If
        Dim rscmo As Recordset = tcmo.Result
        Dim StartDate As Integer = GetStartRecord(FieldSource)
        ' The first smoothed slot follows the seed window: StartDate 0 and period 14 seed from
        ' records 0 to 13 and start at 14.
        start = CInt(StartDate + period)

        db.SetPosition(start)
        Dim SUM As Double = 0
        ' The seed average reads the period records from StartDate. Nulls add nothing but
        ' still count in the divisor; for example, 10, null and 14 with period 3 give 8.
        For data = StartDate To StartDate + period - 1
            If FieldSource.GetValue(data) <> NULL_VALUE Then
                SUM = SUM + FieldSource.GetValue(data)
            End If

        Next

        VMA = SUM / period
        rsItem = Nothing
        ' When a record has been added, LastVMA, the average at the old final slot, becomes both
        ' PrevVMA and the base for the new slot; when the count is unchanged, the final slot is
        ' being recomputed from PrevVMA. Both keys must already exist from an earlier run.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso _
                 Me.CalculateFields.ContainsKey(S1) Then
            rsItem = Me.CalculateFields(S1)
            If siz <> rsItem.Items.Count Then
                rsItem.Items.Add(NULL_VALUE)
                VMA = CalculateValues("LastVMA")
                CalculateValues("PrevVMA") = CalculateValues("LastVMA")

            Else
                VMA = CalculateValues("PrevVMA")

            End If
            ' In a partial run only the final slot is recomputed.
            start = siz - 1

        Else
            rsItem = New Field(S1, siz)
        End If


        For data = start To siz - 1
            ' Records with no CMO value are skipped and leave VMA unchanged, so the next record
            ' still builds on the last average.
            If rscmo.GetValue(CMO, data) <> NULL_VALUE Then

                alpha = CDbl(rscmo.GetValue(CMO, data) / 100)
                priceValue = FieldSource.GetValue(data)
                If priceValue <> NULL_VALUE Then
                    ' With CMO 40 the factor is 0.4: a price of 110 over an average of 100 gives
                    ' 0.4 * 110 + 0.6 * 100 = 104, and a null price drops its term, giving 60. CMO
                    ' -40 gives the same results because of Abs.
                    dCMO = (Math.Abs(alpha) * priceValue) + ((1 - Math.Abs(alpha)) * VMA)
                Else
                    dCMO = (1 - Math.Abs(alpha)) * VMA
                End If

                ' Slot 0 is never written, though VMA still advances past it.
                If data >= 1 AndAlso _
                    data <= siz Then
                    If IsNotNullResult = False AndAlso dCMO <> NULL_VALUE Then
                        IsNotNullResult = True
                    End If
                    rsItem.SetValue(data, dCMO)
                End If
                VMA = dCMO
            End If
            ' PrevVMA ends up holding the average after the second-to-last record and LastVMA the
            ' one after the last, the two bases the partial branch above relies on.
            If data <> siz - 1 Then
                If CalculateValues.ContainsKey("PrevVMA") Then
                    CalculateValues("PrevVMA") = VMA
                Else
                    CalculateValues.Add("PrevVMA", VMA)

                End If
            Else
                If CalculateValues.ContainsKey("LastVMA") Then
                    CalculateValues("LastVMA") = VMA

                Else
                    CalculateValues.Add("LastVMA", VMA)
                End If

            End If

        Next
        If Me.CalculateFields.ContainsKey(S1) Then
            Me.CalculateFields(S1) = rsItem
        Else
            Me.CalculateFields.Add(S1, rsItem)
        End If

        Dim invest As Field
        invest = rsItem
        If shiftValue <> 0 Then
            ReplaceShift(invest, shiftValue)
        End If
        rs.AddField(invest)
        UpdateFiledInfo(invest)

        Me.Result = rs
        Exit Sub
' Any runtime error above jumps here and is replaced by error 1105 without the original details.
l_Err:
        Err.Raise(1105, "MovingAverage.VariableMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub

End Class
