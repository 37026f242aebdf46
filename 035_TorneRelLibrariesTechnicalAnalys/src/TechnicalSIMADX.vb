' Produces buy and sell signal series from crossings of the DI+ and DI- lines, which TechnicalDIP
' and TechnicalDIN compute over the Periods parameter. Calculate runs those two technicals on the
' same database, then walks the bars. It writes the closing price into the buy series when DI+
' crosses up to DI-, and into the sell series when DI+ crosses back down, so a sell only follows
' an open buy. Whether a buy is open is kept in CalculateValues between runs. The child technicals
' and output fields are kept in CalculateTechnicals and CalculateFields, so a partial
' recalculation redoes only the last bar.
#Region "Imports"

Imports System.Math

#End Region

Public Class TechnicalSIMADX
    Inherits Technical

    Public Const ADX_STRING As String = "ADX"

    Public Const ADX_UpDMI_STRING As String = "ADX.UpDMI"
    Public Const ADX_DnDMI_STRING As String = "ADX.DnDMI"

    Public Const ADX_DIN_STRING As String = "DI-"
    Public Const ADX_DIP_STRING As String = "DI+"

    Public Const ADX_DX_STRING As String = "ADX.DX"
    Public Const ADX_ADXF_STRING As String = "ADX"
    Public Const ADX_ADXR_STRING As String = "ADX.ADXR"

    Public Const ADX_BUY_STRING As String = "SIM_ADX.Buy"
    Public Const ADX_SELL_STRING As String = "SIM_ADX.Sell"

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        Name = "Simulate Average Directional Movement Index"
        Symbol = "SIM_ADX"
        Group = GroupTypes.Simulate

        'Declare the structure of parameters array
        Dim lParam As New Parameter("Periods", 14, 65500, 1, 1)
        ' Parameters(0) is the period passed on to both DI technicals in Calculate.
        Parameters.Add(lParam)

        'The number of line series
        Dim lineBuy As LineSerie

        lineBuy = New LineSerie(ADX_BUY_STRING, System.Drawing.ColorTranslator.FromHtml("#FF8000"))
        lineBuy.DisplayType = LineSerie.LineSerieTypes.BuySignal
        LineSeries.Add(lineBuy)

        lineBuy = New LineSerie(ADX_SELL_STRING, System.Drawing.ColorTranslator.FromHtml("#8000FF"))
        lineBuy.DisplayType = LineSerie.LineSerieTypes.SellSignal
        LineSeries.Add(lineBuy)

        LineSize = LineSizes.Thin

        ' Series 0 carries buy signals and series 1 carries sell signals, matching the order in
        ' which they were added.
        BuyFieldIndex = 0

        SellFieldIndex = 1

        Simulation = True

        SupportSimulation = True

        CreateOnDefaultPanel = True

        Description = "Simulate with ADX indicator. BUY when Today's DI+ >= Today's DI- AndAlso Yesterday's DI+ < Yesterday DI- , SELL when  Today 's DI+ <= Today's DI- AndAlso  Yesterday's DI+ > Yesterday DI-"

        SupportAlert = True

        UsingPRSTFEX = True
    End Sub

#End Region

#Region "Methods"

    Public Overrides Sub Calculate()
        Dim bFlag As Boolean

        Dim sBuy As String = ADX_BUY_STRING
        Dim sSell As String = ADX_SELL_STRING

        Dim fDIP As Field
        Dim fDIN As Field

        Dim oDIP As Double
        Dim oDIN As Double

        Dim oNDIP As Double
        Dim oNDIN As Double

        Dim lDb As Database = Db

        Dim lRs As Recordset = Rs

        Dim lBeginSize As Integer

        Dim lCounts As Integer

        Dim lParam1 As Single = Parameters(0).Value

        LineSeries(0).DisplayName = String.Format(".{0} {1}", ADX_BUY_STRING, getOptionalString)
        LineSeries(1).DisplayName = String.Format(".{0} {1}", ADX_SELL_STRING, getOptionalString)

        lCounts = lDb.GetRecordCount

        Dim tDIP As Technical = Nothing
        ' In partial mode the cached DI+ technical is reused so it updates only its newest bar;
        ' otherwise a new one computes the full history.
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("TDIP") Then
            tDIP = CalculateTechnicals("TDIP")
            tDIP.CalculateMode = CalculationModes.PartialRecords
        Else
            tDIP = New TechnicalDIP
        End If

        With tDIP
            .Db = Db
            .Parameters(0).Value = lParam1
            .Calculate()
            fDIP = .Result.GetField(ADX_DIP_STRING)
        End With

        ' Cached under a fixed key so the next partial run can reuse it.
        If CalculateTechnicals.ContainsKey("TDIP") Then
            CalculateTechnicals("TDIP") = tDIP
        Else
            CalculateTechnicals.Add("TDIP", tDIP)
        End If

        Dim tDIN As Technical = Nothing
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateTechnicals.ContainsKey("TDIN") Then
            tDIN = CalculateTechnicals("TDIN")
            tDIN.CalculateMode = CalculationModes.PartialRecords
        Else
            tDIN = New TechnicalDIN
        End If

        With tDIN
            .Db = Db
            .Parameters(0).Value = lParam1
            .Calculate()
            fDIN = .Result.GetField(ADX_DIN_STRING)
        End With

        If CalculateTechnicals.ContainsKey("TDIN") Then
            CalculateTechnicals("TDIN") = tDIN
        Else
            CalculateTechnicals.Add("TDIN", tDIN)
        End If

        ' First bar evaluated in a full run: with Periods 14 the loop starts at index 13.
        lBeginSize = lParam1 - 1

        Dim psize As Integer = lBeginSize

        bFlag = False
        ' Flags are stored as -1 for an open buy and 0 for none. PrevBuyFlag is the state after
        ' the second-to-last bar, and LastBuyFlag is the state after the last bar.
        If CalculateValues.ContainsKey("PrevBuyFlag") = False Then
            CalculateValues.Add("PrevBuyFlag", If(bFlag, -1, 0))
        End If

        If CalculateValues.ContainsKey("LastBuyFlag") = False Then
            CalculateValues.Add("LastBuyFlag", If(bFlag, -1, 0))
        End If

        Dim fBuy As Field
        Dim fSell As Field

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(sBuy) Then
            fBuy = CalculateFields(sBuy)

            ' A larger record count means a new bar: a slot is appended, and the state carries
            ' over from the last completed bar, which also becomes the new previous state. An
            ' equal count means the last bar changed, so its signal is cleared and the state is
            ' taken from before that bar.
            If lCounts <> fBuy.Items.Count Then

                fBuy.Items.Add(NULL_VALUE)

                bFlag = If(CalculateValues("LastBuyFlag") <> 0, True, False)
                CalculateValues("PrevBuyFlag") = CalculateValues("LastBuyFlag")

            Else

                bFlag = If(CalculateValues("PrevBuyFlag") <> 0, True, False)
                fBuy.Items(lCounts - 1) = NULL_VALUE

            End If

            ' Partial runs evaluate only the final bar.
            psize = lCounts - 1

        Else
            fBuy = New Field(sBuy, lCounts)
        End If

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(sSell) Then
            fSell = CalculateFields(sSell)

            If lCounts <> fSell.Items.Count Then

                fSell.Items.Add(NULL_VALUE)

            Else

                fSell.Items(lCounts - 1) = NULL_VALUE

            End If

            psize = lCounts - 1

        Else
            fSell = New Field(sSell, lCounts)

        End If

        'Calculate from lBeginSize point to total records 
        For j As Integer = psize To lCounts - 1
            oDIP = fDIP.GetValue(j)
            oDIN = fDIN.GetValue(j)

            oNDIP = fDIP.GetValue(j - 1)
            oNDIN = fDIN.GetValue(j - 1)

            ' Each test needs today's and yesterday's DI values. Bars where any of them is
            ' undefined produce no signal and leave the state unchanged.
            If oDIP <> NULL_VALUE AndAlso oDIN <> NULL_VALUE AndAlso oNDIP <> NULL_VALUE AndAlso oNDIN <> NULL_VALUE Then

                ' Buys on an upward cross only when no buy is open. For example, DI+ 25 against
                ' DI- 22 today, after 20 against 23 yesterday, is a buy.
                If oDIP >= oDIN AndAlso oNDIP < oNDIN AndAlso bFlag = False Then

                    fBuy.SetValue(j, lRs.GetField("Close").GetValue(j))
                    bFlag = True

                ElseIf oDIP <= oDIN AndAlso oNDIP > oNDIN Then

                    ' A downward cross sells only an open buy; with no buy open, the cross is
                    ' ignored.
                    If bFlag Then
                        fSell.SetValue(j, lRs.GetField("Close").GetValue(j))
                        bFlag = False
                    End If

                End If

            End If

            ' The state is saved after every bar, but the last bar writes LastBuyFlag, so a later
            ' partial run can redo that bar starting from PrevBuyFlag.
            If j <> lCounts - 1 Then
                If CalculateValues.ContainsKey("PrevBuyFlag") Then
                    CalculateValues("PrevBuyFlag") = If(bFlag, -1, 0)
                Else
                    CalculateValues.Add("PrevBuyFlag", If(bFlag, -1, 0))
                End If
            Else
                If CalculateValues.ContainsKey("LastBuyFlag") Then
                    CalculateValues("LastBuyFlag") = If(bFlag, -1, 0)
                Else
                    CalculateValues.Add("LastBuyFlag", If(bFlag, -1, 0))
                End If
            End If

        Next j

        ' The previous result recordset is disposed before it is replaced.
        If Result IsNot Nothing Then
            Result.Dispose()
        End If

        'Create the result
        Dim lResult As New Recordset

        lResult.AddField(fBuy)
        lResult.AddField(fSell)

        ' Fields are cached for the next partial run, which extends them in place.
        If CalculateFields.ContainsKey(sBuy) Then
            CalculateFields(sBuy) = fBuy
        Else
            CalculateFields.Add(sBuy, fBuy)
        End If

        If CalculateFields.ContainsKey(sSell) Then
            CalculateFields(sSell) = fSell
        Else
            CalculateFields.Add(sSell, fSell)
        End If

        IsNotNullResult = True

        Result = lResult

    End Sub

#End Region

End Class
