' Computes Aroon Up and Aroon Down over a Periods window of high and low prices. Calculate makes
' three passes. The first stores, for each bar, how many bars back the window's highest high lies.
' The second does the same for the lowest low. The third turns both offsets into percentages. The
' offset fields, cached as High and Low, and both output fields are stored in CalculateFields, so
' a PartialRecords pass recomputes only the last bar. Any runtime error is raised again as error
' 1105 with a generic message.
Imports System.Drawing

Public Class TechnicalAROON
    Inherits Technical

    Public Const AROON_UP_STRING As String = "AROON_UP"
    Public Const AROON_DOWN_STRING As String = "AROON_DOWN"

    Public Sub New()
        MyBase.New()
        '-----------------------------------------------------------------------------
        ' default properties and parameters
        '-----------------------------------------------------------------------------
        Me.Name = "Aroon Up/Down"
        Me.Symbol = "AROON"
        Me.Group = Technical.GroupTypes.Oscillator
        Dim par As Parameter

        ' Periods sets both the lookback window and the divisor used to turn offsets into
        ' percentages.
        par = New Parameter("Periods", 25, 65500, 1, 1)
        Me.Parameters.Add(par)

        '-----------------------------------------------------------------------------
        '  default line and plot style
        '-----------------------------------------------------------------------------
        Dim ls As LineSerie

        ls = New LineSerie(AROON_UP_STRING, Color.GreenYellow)
        Me.LineSeries.Add(ls)

        ls = New LineSerie(AROON_DOWN_STRING, Color.Red)
        Me.LineSeries.Add(ls)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False

        Me.Description = "Developed by Tushar Chande in 1995, Aroon is an indicator system that determines whether a stock is trending or not and how strong the trend is. 'Aroon' means 'Dawn's Early Light' in Sanskrit. Chande chose this name because the indicators are designed to reveal the beginning of a new trend. The Aroon indicators measure the number of periods since price recorded an x-day high or low. There are two separate indicators: Aroon-Up and Aroon-Down. A 25-day Aroon-Up measures the number of days since a 25-day high. A 25-day Aroon-Down measures the number of days since a 25-day low. In this sense, the Aroon indicators are quite different from typical momentum oscillators, which focus on price relative to time. Aroon is unique because it focuses on time relative to price. Chartists can use the Aroon indicators to spot emerging trends, identify consolidations, define correction periods and anticipate reversals."
        Me.UsingPRSTFEX = True
    End Sub

    Public Overrides Sub Calculate()
        On Error GoTo ERROR_HANDLER

        Dim currentDb As Database
        Dim currentHighIdx, currentLowIdx, currentHighValue, currentLowValue As Double
        Dim loop_idx As Integer
        Dim aroonPeriods As Single
        Dim highField As Field
        Dim lowField As Field
        Dim highValue As Double
        Dim lowValue As Double
        Dim rsResult As Recordset
        Dim periodIdx As Integer
        Dim startRecIdx As Integer
        Dim aroonUpField As Field
        Dim aroonDnField As Field

        ' Up uses the caller's result field name directly, while Down appends _AROON_DOWN to it,
        ' so the two cached fields get distinct keys.
        Dim aroonUpFldResult As String
        If Me.FieldResult Is Nothing Then
            aroonUpFldResult = TechnicalAROON.AROON_UP_STRING
        Else
            aroonUpFldResult = Me.FieldResult.Fieldname
        End If

        Dim aroonDownFldResult As String
        If Me.FieldResult Is Nothing Then
            aroonDownFldResult = TechnicalAROON.AROON_DOWN_STRING
        Else
            aroonDownFldResult = Me.FieldResult.Fieldname & "_" & TechnicalAROON.AROON_DOWN_STRING
        End If

        currentDb = Me.Db
        Dim highPriceField As Field
        Dim lowPriceField As Field
        highPriceField = Me.getFieldSource(Technical.SourceTypes.High)
        lowPriceField = Me.getFieldSource(Technical.SourceTypes.Low)
        aroonPeriods = Me.Parameters(0).Value
        Dim totalRecords As Integer = currentDb.GetRecordCount()
        Me.LineSeries(0).DisplayName = String.Format(".{0}({1}) {2}", TechnicalAROON.AROON_UP_STRING, aroonPeriods, Me.getOptionalString())
        Me.LineSeries(1).DisplayName = String.Format(".{0}({1}) {2}", TechnicalAROON.AROON_DOWN_STRING, aroonPeriods, Me.getOptionalString())
        ' A full run starts at Periods-1, the first bar whose window fits, so loop_idx - periodIdx
        ' below stays at 0 or above. Partial runs use the last record but never go below
        ' Periods-1.
        startRecIdx = aroonPeriods - 1
        highField = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey("High") AndAlso Not Me.CalculateFields.Item("High") Is Nothing Then
            highField = Me.CalculateFields.Item("High")
            If totalRecords <> highField.Items.Count Then
                highField.Items.Add(Technical.NULL_VALUE)
            End If
            startRecIdx = Math.Max(totalRecords - 1, aroonPeriods - 1)
        Else
            highField = New Field("High", totalRecords)
        End If

        Dim highest As Double
        currentHighIdx = 0

        ' The scan covers offsets 0 to Periods-1 back from the current bar, starting with offset 0
        ' as the current bar. The strict > comparison keeps the smallest offset on ties, so an
        ' equal older high does not move the offset back.
        For loop_idx = startRecIdx To totalRecords - 1
            highest = highPriceField.GetValue(loop_idx)
            currentHighIdx = 0
            For periodIdx = 0 To aroonPeriods - 1
                highValue = highPriceField.GetValue(loop_idx - periodIdx)
                If (highValue > highest) Then
                    highest = highValue
                    currentHighIdx = periodIdx
                End If
            Next
            If Not Me.IsNotNullResult Then
                If highest <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If
            End If
            ' The High field holds offsets, not prices; for example, 5 means the highest high was
            ' five bars ago.
            highField.SetValue(loop_idx, currentHighIdx)
        Next loop_idx

        ' startRecIdx is reset so the low pass chooses its start on its own, independent of the
        ' high pass.
        startRecIdx = aroonPeriods - 1
        lowField = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey("Low") AndAlso Not Me.CalculateFields.Item("Low") Is Nothing Then
            lowField = Me.CalculateFields.Item("Low")
            If totalRecords <> lowField.Items.Count Then
                lowField.Items.Add(Technical.NULL_VALUE)
            End If
            startRecIdx = Math.Max(totalRecords - 1, aroonPeriods - 1)
        Else
            lowField = New Field("Low", totalRecords)
        End If
        Dim Lowest As Double
        currentLowIdx = 0

        For loop_idx = startRecIdx To totalRecords - 1
            Lowest = lowPriceField.GetValue(loop_idx)
            currentLowIdx = 0
            For periodIdx = 0 To aroonPeriods - 1
                lowValue = lowPriceField.GetValue(loop_idx - periodIdx)
                ' This mirrors the high scan using strict <, which yields the offset of the most
                ' recent lowest low.
                If (lowValue < Lowest) Then
                    Lowest = lowValue
                    currentLowIdx = periodIdx
                End If
            Next
            If Not Me.IsNotNullResult Then
                If Lowest <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If
            End If
            lowField.SetValue(loop_idx, currentLowIdx)
        Next loop_idx

        startRecIdx = aroonPeriods - 1

        aroonUpField = Nothing
        aroonDnField = Nothing
        ' Only the Up key is checked. The Down field is fetched on the basis that both were cached
        ' together, since this method stores them in the same run; if it is missing, the failed
        ' lookup goes to the handler.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(aroonUpFldResult) AndAlso Not Me.CalculateFields.Item(aroonUpFldResult) Is Nothing Then
            aroonUpField = Me.CalculateFields.Item(aroonUpFldResult)
            aroonDnField = Me.CalculateFields.Item(aroonDownFldResult)
            If totalRecords <> aroonUpField.Items.Count Then
                aroonUpField.Items.Add(Technical.NULL_VALUE)
            End If
            If totalRecords <> aroonDnField.Items.Count Then
                aroonDnField.Items.Add(Technical.NULL_VALUE)
            End If
            startRecIdx = Math.Max(totalRecords - 1, aroonPeriods - 1)
        Else
            aroonUpField = New Field(aroonUpFldResult, totalRecords)
            aroonDnField = New Field(aroonDownFldResult, totalRecords)
        End If

        For loop_idx = startRecIdx To totalRecords - 1
            currentHighIdx = highField.GetValue(loop_idx)
            currentLowIdx = lowField.GetValue(loop_idx)
            ' Offset to percentage: with Periods 25 and the high 5 bars back, (25-5)/25*100 = 80.
            ' Offset 0 gives 100 and the largest offset, 24, gives 4, so values never reach 0.
            currentHighValue = (aroonPeriods - currentHighIdx) / aroonPeriods * 100
            currentLowValue = (aroonPeriods - currentLowIdx) / aroonPeriods * 100
            If Not Me.IsNotNullResult Then
                If currentHighValue <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If
            End If
            If Not Me.IsNotNullResult Then
                If currentLowValue <> Technical.NULL_VALUE Then
                    Me.IsNotNullResult = True
                End If
            End If
            aroonUpField.SetValue(loop_idx, currentHighValue)
            aroonDnField.SetValue(loop_idx, currentLowValue)
        Next loop_idx

        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If

        rsResult = New Recordset()
        rsResult.AddField((aroonUpField))
        rsResult.AddField((aroonDnField))

        ' Caching the offset fields with the outputs lets the next partial pass recompute just the
        ' last bar of each.
        If Me.CalculateFields.ContainsKey(highField.Fieldname) Then
            Me.CalculateFields.Item(highField.Fieldname) = highField
        Else
            Me.CalculateFields.Add(highField.Fieldname, highField)
        End If

        If Me.CalculateFields.ContainsKey(lowField.Fieldname) Then
            Me.CalculateFields.Item(lowField.Fieldname) = lowField
        Else
            Me.CalculateFields.Add(lowField.Fieldname, lowField)
        End If
        If Me.CalculateFields.ContainsKey(aroonUpField.Fieldname) Then
            Me.CalculateFields.Item(aroonUpField.Fieldname) = aroonUpField
        Else
            Me.CalculateFields.Add(aroonUpField.Fieldname, aroonUpField)
        End If
        If Me.CalculateFields.ContainsKey(aroonDnField.Fieldname) Then
            Me.CalculateFields.Item(aroonDnField.Fieldname) = aroonDnField
        Else
            Me.CalculateFields.Add(aroonDnField.Fieldname, aroonDnField)
        End If
        Me.Result = rsResult
        Exit Sub
' Any runtime error in Calculate lands here and is replaced by error 1105 with a generic message.
ERROR_HANDLER:
        Err.Raise(1000 + 105, "General.AROON_STRING.UnexpectedError", "An unexpected error has occured")

    End Sub

End Class
