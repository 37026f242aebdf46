' Builds a squeeze histogram by comparing Bollinger bands with a Keltner channel, both computed by
' child technicals over the same source field and cached in CalculateTechnicals. Each bar is put
' on an upper or lower side by where its open and close sit against the Bollinger middle line. The
' gap between the two tops or the two bottoms on that side becomes the bar's value. That value
' goes into one of four histogram fields by its change from the previous same-side bar, while two
' zero-line fields mark whether the Bollinger edge is outside or inside the channel.
Imports System.Drawing
Imports TorneRel.Libraries.Utilities

Public Class TechnicalSqueeze : Inherits Technical

    ''' <summary>
    ''' The four histogram names split each side's gap by its change from the previous same-side
    ''' bar. The two zero-line names mark 0 when the Bollinger edge is outside the channel (first)
    ''' or not (second).
    ''' </summary>
    Public Const SQUEEZEUP_TOP_STRING As String = "SQUEEZE_T_U"
    Public Const SQUEEZEUP_BOTTOM_STRING As String = "SQUEEZE_B_U"
    Public Const SQUEEZEDOWN_TOP_STRING As String = "SQUEEZE_T_D"
    Public Const SQUEEZEDOWN_BOTTOM_STRING As String = "SQUEEZE_B_D"
    Public Const ZEROBLUE_STRING As String = "SQUEEZE1"
    Public Const ZEROPINK_STRING As String = "SQUEEZE2"

    Public Sub New()

        Name = "The Squeeze"
        Symbol = "SQUEEZE"
        Group = GroupTypes.Oscillator
        Source = SourceTypes.Close

        ' Calculate reads parameters by index: 0 and 1 go to the Bollinger child, and 2 to 4 go to
        ' the Keltner child in that order.
        Dim parameter As Parameter
        Dim aLine As LineSerie

        ' bollinger bands
        parameter = New Parameter("B.Periods", 20F, 65500, 1, 1)
        Parameters.Add(parameter)

        parameter = New Parameter("B.Std", 2.0F, 100.0F, 0.01, 0.01)
        Parameters.Add(parameter)

        ' keltner channel
        parameter = New Parameter("K.Moving Periods", 20F, 65500, 1, 1)
        Parameters.Add(parameter)

        parameter = New Parameter("K.ATR Periods", 20F, 65500, 1, 1)
        Parameters.Add(parameter)

        parameter = New Parameter("K.Multiply", 1.5F, 65500, 1, 1)
        Parameters.Add(parameter)

        ' Line series positions 0 to 5 match the DisplayName assignments and the order of fields
        ' in the result recordset.
        aLine = New LineSerie(SQUEEZEUP_TOP_STRING, ColorTranslator.FromHtml("#00FFFF"))
        aLine.DisplayType = LineSerie.LineSerieTypes.Histogram
        aLine.LineSize = LineSizes.Medium
        LineSeries.Add(aLine)
        aLine = New LineSerie(SQUEEZEUP_BOTTOM_STRING, ColorTranslator.FromHtml("#FF57FF"))
        aLine.DisplayType = LineSerie.LineSerieTypes.Histogram
        aLine.LineSize = LineSizes.Medium
        LineSeries.Add(aLine)

        aLine = New LineSerie(SQUEEZEDOWN_TOP_STRING, ColorTranslator.FromHtml("#0000FF"))
        aLine.DisplayType = LineSerie.LineSerieTypes.Histogram
        aLine.LineSize = LineSizes.Medium
        LineSeries.Add(aLine)
        aLine = New LineSerie(SQUEEZEDOWN_BOTTOM_STRING, ColorTranslator.FromHtml("#C000C0"))
        aLine.DisplayType = LineSerie.LineSerieTypes.Histogram
        aLine.LineSize = LineSizes.Medium
        LineSeries.Add(aLine)

        aLine = New LineSerie(ZEROBLUE_STRING, ColorTranslator.FromHtml("#00CC00"))
        aLine.LineSize = LineSizes.Thick
        LineSeries.Add(aLine)
        aLine = New LineSerie(ZEROPINK_STRING, ColorTranslator.FromHtml("#FF0000"))
        aLine.LineSize = LineSizes.Thick
        LineSeries.Add(aLine)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False

        Description = "No detail."
        UsingPRSTFEX = True

    End Sub

    Public Overrides Sub Calculate()

        Dim aBollingerBand As TechnicalBB
        Dim bbPeriods As Single
        Dim bbStd As Single

        Dim aKeltnerChannel As TechnicalKC
        Dim kcMovingPeriods As Single
        Dim kcATRPeriods As Single
        Dim kcMultiply As Single

        Dim data As Database

        Dim bbBottom As Field
        Dim bbMiddle As Field
        Dim bbTop As Field
        Dim kcBottom As Field
        Dim closeField As Field
        Dim openField As Field
        Dim kcTop As Field

        Dim thisValue As Double
        Dim squeeze_t_u As Double
        Dim squeeze_b_d As Double

        Dim count As Integer
        Dim rsResult As Recordset

        Dim fieldSQUEEZEUP_TOP_STRING As Field
        Dim fieldSQUEEZEUP_BOTTOM_STRING As Field
        Dim fieldSQUEEZEDOWN_TOP_STRING As Field
        Dim fieldSQUEEZEDOWN_BOTTOM_STRING As Field
        Dim fieldZEROBLUE_STRING As Field
        Dim fieldZEROPINK_STRING As Field

        ' These locals share the class constants' names and hide them inside this method, which is
        ' why the defaults below are read through TechnicalSqueeze-qualified names.
        Dim SQUEEZEUP_TOP_STRING As String
        Dim SQUEEZEUP_BOTTOM_STRING As String
        Dim SQUEEZEDOWN_TOP_STRING As String
        Dim SQUEEZEDOWN_BOTTOM_STRING As String
        Dim ZEROBLUE_STRING As String
        Dim ZEROPINK_STRING As String

        Dim resRecordset As New Recordset

        ' When FieldResult is set, all six local names take its Fieldname; otherwise each keeps
        ' its class default.
        If (FieldResult Is Nothing) Then
            SQUEEZEUP_TOP_STRING = TechnicalSqueeze.SQUEEZEUP_TOP_STRING
        Else
            SQUEEZEUP_TOP_STRING = FieldResult.Fieldname
        End If

        If (FieldResult Is Nothing) Then
            SQUEEZEUP_BOTTOM_STRING = TechnicalSqueeze.SQUEEZEUP_BOTTOM_STRING
        Else
            SQUEEZEUP_BOTTOM_STRING = FieldResult.Fieldname
        End If

        If (FieldResult Is Nothing) Then
            SQUEEZEDOWN_TOP_STRING = TechnicalSqueeze.SQUEEZEDOWN_TOP_STRING
        Else
            SQUEEZEDOWN_TOP_STRING = FieldResult.Fieldname
        End If

        If (FieldResult Is Nothing) Then
            SQUEEZEDOWN_BOTTOM_STRING = TechnicalSqueeze.SQUEEZEDOWN_BOTTOM_STRING
        Else
            SQUEEZEDOWN_BOTTOM_STRING = FieldResult.Fieldname
        End If

        If (FieldResult Is Nothing) Then
            ZEROBLUE_STRING = TechnicalSqueeze.ZEROBLUE_STRING
        Else
            ZEROBLUE_STRING = FieldResult.Fieldname
        End If

        If (FieldResult Is Nothing) Then
            ZEROPINK_STRING = TechnicalSqueeze.ZEROPINK_STRING
        Else
            ZEROPINK_STRING = FieldResult.Fieldname
        End If

        data = Me.Db
        bbPeriods = Parameters(0).Value()
        bbStd = Parameters(1).Value()
        kcMovingPeriods = Parameters(2).Value()
        kcATRPeriods = Parameters(3).Value()
        kcMultiply = Parameters(4).Value()

        Dim sourceField As Field = Me.FieldSource

        Dim total As Integer = CInt(data.GetRecordCount())

        LineSeries(0).DisplayName = [String].Format(".{0} {1}", TechnicalSqueeze.SQUEEZEUP_TOP_STRING, getOptionalString())
        LineSeries(1).DisplayName = [String].Format(".{0} {1}", TechnicalSqueeze.SQUEEZEUP_BOTTOM_STRING, getOptionalString())
        LineSeries(2).DisplayName = [String].Format(".{0} {1}", TechnicalSqueeze.SQUEEZEDOWN_TOP_STRING, getOptionalString())
        LineSeries(3).DisplayName = [String].Format(".{0} {1}", TechnicalSqueeze.SQUEEZEDOWN_BOTTOM_STRING, getOptionalString())
        LineSeries(4).DisplayName = [String].Format(".{0} {1}", ZEROBLUE_STRING, getOptionalString())
        LineSeries(5).DisplayName = [String].Format(".{0} {1}", ZEROPINK_STRING, getOptionalString())

        ' CalculateMode is set to AllRecords just before the checks. As a result, each call takes
        ' the branches that create new BB and KC children and new result fields, and the loop runs
        ' over every bar.
        Me.CalculateMode = CalculationModes.AllRecords
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("BB") Then
            aBollingerBand = CType(Me.CalculateTechnicals("BB"), TechnicalBB)
            aBollingerBand.CalculateMode = CalculationModes.PartialRecords
            aBollingerBand.Db = Me.Db
            aBollingerBand.CustomFieldSource = sourceField
            aBollingerBand.Calculate()
        Else
            ' A new Bollinger child gets this indicator's periods and standard-deviation multiple
            ' and is cached under BB, replacing any earlier entry.
            aBollingerBand = New TechnicalBB()
            aBollingerBand.Db = data
            aBollingerBand.CustomFieldSource = sourceField
            aBollingerBand.Parameters(0).Value = bbPeriods
            aBollingerBand.Parameters(1).Value = bbStd
            aBollingerBand.Calculate()
            If Me.CalculateTechnicals.ContainsKey("BB") Then
                Me.CalculateTechnicals("BB") = aBollingerBand
            Else
                Me.CalculateTechnicals.Add("BB", aBollingerBand)
            End If
        End If

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("KC") Then
            aKeltnerChannel = CType(Me.CalculateTechnicals("KC"), TechnicalKC)
            aKeltnerChannel.CalculateMode = CalculationModes.PartialRecords
            aKeltnerChannel.Db = Me.Db
            aKeltnerChannel.CustomFieldSource = aKeltnerChannel.Result.GetField(SQUEEZEUP_TOP_STRING)
            aKeltnerChannel.Calculate()
        Else
            ' A new Keltner child gets moving periods, ATR periods and multiplier as its
            ' parameters 0 to 2 and is cached under KC.
            aKeltnerChannel = New TechnicalKC()
            aKeltnerChannel.Db = data
            aKeltnerChannel.CustomFieldSource = sourceField
            aKeltnerChannel.Parameters(0).Value = kcMovingPeriods
            aKeltnerChannel.Parameters(1).Value = kcATRPeriods
            aKeltnerChannel.Parameters(2).Value = kcMultiply
            aKeltnerChannel.Calculate()
            If Me.CalculateTechnicals.ContainsKey("KC") Then
                Me.CalculateTechnicals("KC") = aKeltnerChannel
            Else
                Me.CalculateTechnicals.Add("KC", aKeltnerChannel)
            End If
        End If

        ' Both children are read by field position, not name; kcTop uses position 0 like bbTop, so
        ' a change in either child's field order changes what these lines pick up.
        bbTop = aBollingerBand.Result.Fields(0) ' top of bb
        kcTop = aKeltnerChannel.Result.Fields(0)

        bbBottom = aBollingerBand.Result.Fields(2) ' bottom of bb
        kcBottom = aKeltnerChannel.Result.Fields(2) ' bottom of kc

        bbMiddle = aBollingerBand.Result.Fields(1) ' middle of bb

        ' count is the first bar the loop computes: 0 for a full run, total - 1 when a stored
        ' field is reused.
        count = 0

        fieldSQUEEZEUP_TOP_STRING = Nothing
        fieldSQUEEZEUP_BOTTOM_STRING = Nothing
        fieldSQUEEZEDOWN_TOP_STRING = Nothing
        fieldSQUEEZEDOWN_BOTTOM_STRING = Nothing
        fieldZEROBLUE_STRING = Nothing
        fieldZEROPINK_STRING = Nothing

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(SQUEEZEUP_TOP_STRING) AndAlso Not CalculateFields(SQUEEZEUP_TOP_STRING) Is Nothing Then
            fieldSQUEEZEUP_BOTTOM_STRING = CalculateFields(SQUEEZEUP_TOP_STRING)
            fieldSQUEEZEUP_TOP_STRING.Items.Add(fieldSQUEEZEUP_TOP_STRING.Items(fieldSQUEEZEUP_TOP_STRING.Items.Count - 1))
            count = total - 1
        Else
            fieldSQUEEZEUP_TOP_STRING = New Field(SQUEEZEUP_TOP_STRING, total)
        End If

        ' In partial mode with a stored field, the field is reused and its last item is appended
        ' again so it covers the new bar. count then moves to total - 1, so the loop recomputes
        ' only that bar. Otherwise a new field sized to total is created.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(SQUEEZEUP_BOTTOM_STRING) AndAlso Not CalculateFields(SQUEEZEUP_BOTTOM_STRING) Is Nothing Then
            fieldSQUEEZEUP_BOTTOM_STRING = CalculateFields(SQUEEZEUP_BOTTOM_STRING)
            fieldSQUEEZEUP_BOTTOM_STRING.Items.Add(fieldSQUEEZEUP_BOTTOM_STRING.Items(fieldSQUEEZEUP_BOTTOM_STRING.Items.Count - 1))
            count = total - 1
        Else
            fieldSQUEEZEUP_BOTTOM_STRING = New Field(SQUEEZEUP_BOTTOM_STRING, total)
        End If

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(SQUEEZEDOWN_TOP_STRING) AndAlso Not CalculateFields(SQUEEZEDOWN_TOP_STRING) Is Nothing Then
            fieldSQUEEZEDOWN_BOTTOM_STRING = CalculateFields(SQUEEZEDOWN_TOP_STRING)
            fieldSQUEEZEDOWN_TOP_STRING.Items.Add(fieldSQUEEZEDOWN_TOP_STRING.Items(fieldSQUEEZEDOWN_TOP_STRING.Items.Count - 1))
            count = total - 1
        Else
            fieldSQUEEZEDOWN_TOP_STRING = New Field(SQUEEZEDOWN_TOP_STRING, total)
        End If

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(SQUEEZEDOWN_BOTTOM_STRING) AndAlso Not CalculateFields(SQUEEZEDOWN_BOTTOM_STRING) Is Nothing Then
            fieldSQUEEZEDOWN_BOTTOM_STRING = CalculateFields(SQUEEZEDOWN_BOTTOM_STRING)
            fieldSQUEEZEDOWN_BOTTOM_STRING.Items.Add(fieldSQUEEZEDOWN_BOTTOM_STRING.Items(fieldSQUEEZEDOWN_BOTTOM_STRING.Items.Count - 1))
            count = total - 1
        Else
            fieldSQUEEZEDOWN_BOTTOM_STRING = New Field(SQUEEZEDOWN_BOTTOM_STRING, total)
        End If

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(ZEROBLUE_STRING) AndAlso Not CalculateFields(ZEROBLUE_STRING) Is Nothing Then
            fieldZEROBLUE_STRING = CalculateFields(ZEROBLUE_STRING)
            fieldZEROBLUE_STRING.Items.Add(fieldZEROBLUE_STRING.Items(fieldZEROBLUE_STRING.Items.Count - 1))
            count = total - 1
        Else
            fieldZEROBLUE_STRING = New Field(ZEROBLUE_STRING, total)
        End If

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(ZEROPINK_STRING) AndAlso Not CalculateFields(ZEROPINK_STRING) Is Nothing Then
            fieldZEROPINK_STRING = CalculateFields(ZEROPINK_STRING)
            fieldZEROPINK_STRING.Items.Add(fieldZEROPINK_STRING.Items(fieldZEROPINK_STRING.Items.Count - 1))
            count = total - 1
        Else
            fieldZEROPINK_STRING = New Field(ZEROPINK_STRING, total)
        End If

        ' squeeze_t_u and squeeze_b_d hold the previous value on the upper and lower side, with
        ' NULL_VALUE meaning no previous same-side bar. thisValue starts at 0 and keeps the last
        ' computed gap when a bar's bands are empty.
        thisValue = 0.0R
        squeeze_t_u = NULL_VALUE
        squeeze_b_d = NULL_VALUE


        ' upperSide is True while bars count as upper-side bars. It persists across bars that do
        ' not settle the side.
        Dim upperSide As Boolean = False

        ' Open and close are read by name from Rs, not from the source field the bands were
        ' computed on, and each item is parsed to Double where it is used.
        openField = Rs.GetField("Open")
        closeField = Rs.GetField("Close")
        For i As Integer = count To total - 1


            ' A bar is upper-side only when open and close are both at or above the Bollinger
            ' middle, and lower-side only when both are at or below it; a bar straddling the
            ' middle keeps the previous side. Each side clears the other side's previous value, so
            ' the first bar after a switch lands in that side's UP field.
            If (Double.Parse(openField.Items(i)) >= Double.Parse(bbMiddle.Items(i))) AndAlso (Double.Parse(closeField.Items(i)) >= Double.Parse(bbMiddle.Items(i))) Then

                upperSide = True

                squeeze_b_d = NULL_VALUE

            ElseIf (Double.Parse(openField.Items(i)) <= Double.Parse(bbMiddle.Items(i))) AndAlso (Double.Parse(closeField.Items(i)) <= Double.Parse(bbMiddle.Items(i))) Then

                upperSide = False

                squeeze_t_u = NULL_VALUE

            End If

            If upperSide Then

                ' The gap is taken only when both tops are present. For example, bbTop 105 and
                ' kcTop 103 give 2 and mark the blue zero field, while bbTop 101 and kcTop 103
                ' also give 2 but mark the pink one. If either top is NULL_VALUE, thisValue keeps
                ' the previous gap.
                If (Double.Parse(bbTop.Items(i)) <> NULL_VALUE) AndAlso (Double.Parse(kcTop.Items(i)) <> NULL_VALUE) Then

                    If (Double.Parse(bbTop.Items(i)) > Double.Parse(kcTop.Items(i))) Then
                        thisValue = Double.Parse(bbTop.Items(i)) - Double.Parse(kcTop.Items(i))
                        fieldZEROBLUE_STRING.SetValue(i, 0)
                    Else
                        thisValue = Double.Parse(kcTop.Items(i)) - Double.Parse(bbTop.Items(i))
                        fieldZEROPINK_STRING.SetValue(i, 0)
                    End If
                End If

                ' A gap at least as large as the previous upper-side gap goes to the UP top field,
                ' and a smaller one goes to the DOWN top field. For example, 1.5 then 2 gives UP,
                ' and 2 then 1.5 gives DOWN.
                If squeeze_t_u <> NULL_VALUE Then

                    If (squeeze_t_u <= thisValue) Then
                        fieldSQUEEZEUP_TOP_STRING.SetValue(i, thisValue)
                    Else
                        fieldSQUEEZEDOWN_TOP_STRING.SetValue(i, thisValue)
                    End If
                Else
                    fieldSQUEEZEUP_TOP_STRING.SetValue(i, thisValue)
                End If

                squeeze_t_u = thisValue

            Else

                ' On the lower side the sign carries the position. bbBottom 95 below kcBottom 97
                ' gives -2 and marks blue, while bbBottom 98 above kcBottom 97 gives 1 and marks
                ' pink.
                If (Double.Parse(bbBottom.Items(i)) <> NULL_VALUE) AndAlso (Double.Parse(kcBottom.Items(i)) <> NULL_VALUE) Then

                    If (Double.Parse(bbBottom.Items(i)) < Double.Parse(kcBottom.Items(i))) Then
                        thisValue = Double.Parse(bbBottom.Items(i)) - Double.Parse(kcBottom.Items(i))
                        fieldZEROBLUE_STRING.SetValue(i, 0)
                    Else
                        thisValue = Double.Parse(kcBottom.Items(i)) - Double.Parse(bbBottom.Items(i))
                        fieldZEROPINK_STRING.SetValue(i, 0)
                    End If

                End If

                ' The test mirrors the upper side: a value at or below the previous one goes to UP
                ' bottom. So a gap moving from -1 to -2 is UP, and one moving from -2 to -1 is
                ' DOWN.
                If (squeeze_b_d <> NULL_VALUE) Then

                    If (squeeze_b_d >= thisValue) Then
                        fieldSQUEEZEUP_BOTTOM_STRING.SetValue(i, thisValue)
                    Else
                        fieldSQUEEZEDOWN_BOTTOM_STRING.SetValue(i, thisValue)
                    End If
                Else
                    fieldSQUEEZEUP_BOTTOM_STRING.SetValue(i, thisValue)
                End If

                squeeze_b_d = thisValue

            End If

        Next

        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If

        ' Field order sets result columns 0 to 5 in the same order as the line series.
        rsResult = New Recordset()
        rsResult.AddField(fieldSQUEEZEUP_TOP_STRING)
        rsResult.AddField(fieldSQUEEZEUP_BOTTOM_STRING)
        rsResult.AddField(fieldSQUEEZEDOWN_TOP_STRING)
        rsResult.AddField(fieldSQUEEZEDOWN_BOTTOM_STRING)
        rsResult.AddField(fieldZEROBLUE_STRING)
        rsResult.AddField(fieldZEROPINK_STRING)


        ' The four histogram fields are stored under their own names so a partial-records call can
        ' find and extend them.
        If CalculateFields.ContainsKey(fieldSQUEEZEUP_TOP_STRING.Fieldname) Then
            CalculateFields(fieldSQUEEZEUP_TOP_STRING.Fieldname) = fieldSQUEEZEUP_TOP_STRING
        Else
            CalculateFields.Add(fieldSQUEEZEUP_TOP_STRING.Fieldname, fieldSQUEEZEUP_TOP_STRING)
        End If

        If CalculateFields.ContainsKey(fieldSQUEEZEUP_BOTTOM_STRING.Fieldname) Then
            CalculateFields(fieldSQUEEZEUP_BOTTOM_STRING.Fieldname) = fieldSQUEEZEUP_BOTTOM_STRING
        Else
            CalculateFields.Add(fieldSQUEEZEUP_BOTTOM_STRING.Fieldname, fieldSQUEEZEUP_BOTTOM_STRING)
        End If

        If CalculateFields.ContainsKey(fieldSQUEEZEDOWN_TOP_STRING.Fieldname) Then
            CalculateFields(fieldSQUEEZEDOWN_TOP_STRING.Fieldname) = fieldSQUEEZEDOWN_TOP_STRING
        Else
            CalculateFields.Add(fieldSQUEEZEDOWN_TOP_STRING.Fieldname, fieldSQUEEZEDOWN_TOP_STRING)
        End If

        If CalculateFields.ContainsKey(fieldSQUEEZEDOWN_BOTTOM_STRING.Fieldname) Then
            CalculateFields(fieldSQUEEZEDOWN_BOTTOM_STRING.Fieldname) = fieldSQUEEZEDOWN_BOTTOM_STRING
        Else
            CalculateFields.Add(fieldSQUEEZEDOWN_BOTTOM_STRING.Fieldname, fieldSQUEEZEDOWN_BOTTOM_STRING)
        End If

        Me.Result = rsResult

        aBollingerBand.Dispose()
        aKeltnerChannel.Dispose()

    End Sub

End Class
