' Computes the slow stochastic by running a TechnicalSTO child with this indicator's three
' parameters, then exposes the child's %K and %D lines renamed with the SSTO symbol. When
' simulation is on, it scans those lines for crossovers and writes the bar's close into a buy or
' sell field. The child, the signal fields and the holding flag are kept in the
' CalculateTechnicals, CalculateFields and CalculateValues dictionaries, so a partial-records call
' can reuse them and recompute only the newest bar.
Imports System.Drawing
Imports System.Math

Public Class TechnicalSSTO : Inherits Technical

    ''' <summary>
    ''' These names label both the line series and the result fields; in Calculate, %K and %D are
    ''' prefixed with the symbol, giving SSTO%K and SSTO%D.
    ''' </summary>
    Public Const STO_K_STRING As String = "%K"
    Public Const STO_D_STRING As String = "%D"
    Public Const BUY_STRING As String = "SSTO.Buy"
    Public Const SELL_STRING As String = "SSTO.Sell"

    Public Sub New()

        Name = "Slow Stochastics Oscillator"
        Symbol = "SSTO"
        Group = GroupTypes.Oscillator
        MAType = MATypes.Modified

        ' Calculate reads parameters by position: 0 is %K periods, 1 is %K slowing and 2 is %D
        ' periods. Reordering them changes what is copied into the child TechnicalSTO.
        Dim parameter As Parameter
        Dim aLine As LineSerie

        ' slow sto param
        parameter = New Parameter("%K Periods", 9, 65500, 1, 1)
        Parameters.Add(parameter)
        ' default 3
        parameter = New Parameter("%K Slowing", 3, 65500, 1, 1)
        Parameters.Add(parameter)

        parameter = New Parameter("%D Periods", 3, 120, 1, 1)
        Parameters.Add(parameter)

        aLine = New LineSerie(STO_K_STRING, Color.Cyan)
        LineSeries.Add(aLine)

        ' data line %D
        aLine = New LineSerie(STO_D_STRING, Color.Red)
        LineSeries.Add(aLine)

        aLine = New LineSerie(BUY_STRING, ColorTranslator.FromHtml("#002D00"))
        aLine.DisplayType = LineSerie.LineSerieTypes.BuySignal
        LineSeries.Add(aLine)

        aLine = New LineSerie(SELL_STRING, ColorTranslator.FromHtml("#750000"))
        aLine.DisplayType = LineSerie.LineSerieTypes.SellSignal
        LineSeries.Add(aLine)

        LineSize = LineSizes.Thin
        SupportSimulation = True
        ' These are positions in the result recordset built in Calculate, where buy is added third
        ' and sell fourth, after %K and %D.
        BuyFieldIndex = 2
        SellFieldIndex = 3
        CreateOnDefaultPanel = False

        ' Description of Indicators :
        Description = "The Stochastic Oscillator is a popular indicator that shows where a security’s price has closed in proportion to its closing price range over a specified period of time."

        UsingPRSTFEX = True
        SupportRealtimePortalCalculation = True
        exceptUsing = False

    End Sub

    Public Overrides Sub Calculate()

        Dim data As Database = Me.Db
        Dim aSTO As Technical = Nothing

        Me.LineSeries(0).DisplayName = [String].Format(".SSTO.{0} {1}", STO_K_STRING, Me.getOptionalString())
        Me.LineSeries(1).DisplayName = [String].Format(".SSTO.{0} {1}", STO_D_STRING, Me.getOptionalString())
        ' Both branches leave aSTO calculated with this indicator's parameters and MA type. The
        ' first reuses the cached child only in partial-records mode. The second builds a new
        ' child and caches it under STO for later partial calls.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("STO") AndAlso Not Me.CalculateTechnicals("STO") Is Nothing Then
            aSTO = Me.CalculateTechnicals("STO")
            aSTO.CalculateMode = CalculationModes.PartialRecords

            ' In realtime portal mode, slowing and %D periods are forced to 3 on this indicator
            ' itself before being copied, so the user's values for those two parameters are
            ' overwritten.
            If SupportRealtimePortalCalculation AndAlso EnabledRealtimePortalCalculation Then
                Me.Parameters(1).Value = 3
                Me.Parameters(2).Value = 3
            End If

            aSTO.Parameters(0).Value = Me.Parameters(0).Value
            aSTO.Parameters(1).Value = Me.Parameters(1).Value
            aSTO.Parameters(2).Value = Me.Parameters(2).Value
            aSTO.MAType = Me.MAType
            aSTO.EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
            aSTO.Db = Db
            aSTO.Calculate()
        Else
            aSTO = New TechnicalSTO
            With aSTO
                .Db = data
                .isSTO = True
                If Me.SupportRealtimePortalCalculation AndAlso Me.EnabledRealtimePortalCalculation Then
                    Me.Parameters(1).Value = 3
                    Me.Parameters(2).Value = 3
                End If

                .Parameters(0).Value = Me.Parameters(0).Value
                .Parameters(1).Value = Me.Parameters(1).Value
                .Parameters(2).Value = Me.Parameters(2).Value
                .MAType = Me.MAType
                .EnabledRealtimePortalCalculation = Me.EnabledRealtimePortalCalculation
                .Calculate()
            End With

            If CalculateTechnicals.ContainsKey("STO") Then
                CalculateTechnicals("STO") = aSTO
            Else
                CalculateTechnicals.Add("STO", aSTO)
            End If
        End If

        With aSTO
            If .IsNotNullResult Then
                Me.IsNotNullResult = True
            End If
            ' Renaming the child's fields lets the lookups below find them as SSTO%K and SSTO%D;
            ' those fields are then added to this indicator's result.
            .Result.GetField(STO_K_STRING).SetName(Symbol & STO_K_STRING)
            .Result.GetField(STO_D_STRING).SetName(Symbol & STO_D_STRING)
        End With

        Dim count As Integer = CInt(Db.GetRecordCount)

        Dim fieldK As Field = aSTO.Result.GetField(Symbol & STO_K_STRING)
        Dim fieldD As Field = aSTO.Result.GetField(Symbol & STO_D_STRING)
        Dim BuyLabel As String = BUY_STRING
        Dim SellLabel As String = SELL_STRING

        Dim buyFlag As Boolean = False

        ' The holding flag is stored as a Double (CDbl gives 0 for False and -1 for True) so it
        ' persists between calls. PrevBuyFlag is the state before the last bar and LastBuyFlag the
        ' state after it.
        If Not CalculateValues.ContainsKey("PrevBuyFlag") Then CalculateValues.Add("PrevBuyFlag", CDbl(buyFlag))
        If Not CalculateValues.ContainsKey("LastBuyFlag") Then CalculateValues.Add("LastBuyFlag", CDbl(buyFlag))

        ' Default X axis subscript which will be start calculate 
        Dim StartCalculateCount As Integer = 1

        ' Buy Field Calculate Start
        Dim buyField As Field = Nothing
        ' Starting at 1 lets the loop read bar i-1. If the record count grew, an empty slot is
        ' appended and the run continues from LastBuyFlag, which also becomes PrevBuyFlag. If the
        ' count is unchanged, the last bar is being redone, so its signal is cleared and the run
        ' restarts from PrevBuyFlag.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BuyLabel) Then
            buyField = CalculateFields(BuyLabel)
            If count <> buyField.Items.Count Then
                buyField.Items.Add(NULL_VALUE)
                buyFlag = CBool(CalculateValues.Item("LastBuyFlag"))
                CalculateValues("PrevBuyFlag") = CalculateValues.Item("LastBuyFlag")
            Else
                buyFlag = CBool(CalculateValues.Item("PrevBuyFlag"))
                buyField.Items(count - 1) = NULL_VALUE
            End If
            StartCalculateCount = count - 1
        Else
            buyField = New Field(BuyLabel, count)
        End If
        ' Buy Field Calculate End
        ' Sell Field Calculate Start
        Dim SellField As Field = Nothing
        ' The sell field follows the same append-or-clear rule for the last bar but has no flag of
        ' its own; buyFlag alone tracks an open position.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(SellLabel) Then
            SellField = CalculateFields(SellLabel)
            If count <> SellField.Items.Count Then
                SellField.Items.Add(NULL_VALUE)
            Else
                SellField.Items(count - 1) = NULL_VALUE
            End If
            StartCalculateCount = count - 1
        Else
            SellField = New Field(SellLabel, count)
        End If
        'Simulation Calculate
        Dim closeField As Field = GetFieldSource(SourceTypes.Close)
        ' A buy needs no open position and %K crossing up through %D. For example, %K 20 under %D
        ' 25 on the previous bar and %K 30 at or above %D 28 now records the close of bar i. A
        ' sell needs an open position and the mirror crossing.
        If Me.Simulation Then
            For i As Integer = StartCalculateCount To count - 1

                If Not buyFlag AndAlso fieldK.GetValue(i) >= fieldD.GetValue(i) AndAlso fieldK.GetValue(i - 1) < fieldD.GetValue(i - 1) Then
                    'buy 
                    buyField.SetValue(i, closeField.GetValue(i))
                    buyFlag = True
                End If
                If buyFlag AndAlso fieldK.GetValue(i) <= fieldD.GetValue(i) AndAlso fieldK.GetValue(i - 1) > fieldD.GetValue(i - 1) Then
                    'sell
                    SellField.SetValue(i, closeField.GetValue(i))
                    buyFlag = False
                End If

                ' Every bar but the last writes PrevBuyFlag, and the last writes LastBuyFlag; the
                ' partial-mode branches above read these back on the next call.
                If i <> count - 1 Then
                    If CalculateValues.ContainsKey("PrevBuyFlag") Then
                        CalculateValues.Item("PrevBuyFlag") = CDbl(buyFlag)
                    Else
                        CalculateValues.Add("PrevBuyFlag", CDbl(buyFlag))
                    End If
                Else
                    If CalculateValues.ContainsKey("LastBuyFlag") Then
                        CalculateValues.Item("LastBuyFlag") = CDbl(buyFlag)
                    Else
                        CalculateValues.Add("LastBuyFlag", CDbl(buyFlag))
                    End If
                End If

                If data.GetPosition < data.GetRecordCount Then
                    data.MoveNext()
                End If

            Next
        End If
        'Technical result
        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If
        ' Field order fixes the result indexes: %K 0, %D 1, buy 2, sell 3. These match the line
        ' series and BuyFieldIndex and SellFieldIndex.
        Dim rs As Recordset = New Recordset()

        rs.AddField(fieldK)
        rs.AddField(fieldD)
        rs.AddField(buyField)
        rs.AddField(SellField)

        ' Calculate End
        If CalculateFields.ContainsKey(BuyLabel) Then
            CalculateFields.Item(BuyLabel) = buyField
        Else
            CalculateFields.Add(BuyLabel, buyField)
        End If

        If CalculateFields.ContainsKey(SellLabel) Then
            CalculateFields.Item(SellLabel) = SellField
        Else
            CalculateFields.Add(SellLabel, SellField)
        End If

        Me.Result = rs
        aSTO.Dispose()

    End Sub

End Class
