' Computes the ADX line and DI-crossover buy and sell signals. Calculate runs a TechnicalDX
' sub-indicator, or reuses a cached one, and reads its DX field. It also reads the DI+ and DI-
' fields from the TDIP and TDIN technicals that the DX technical keeps. It smooths DX into ADX,
' then marks buy and sell bars where DI+ and DI- cross. Fields, sub-technicals and running values
' for the last and previous bar are kept in CalculateFields, CalculateTechnicals and
' CalculateValues, so a PartialRecords pass recomputes only the newest bar. The result recordset
' holds ADX, DI+, DI-, buy and sell, in that order.
Imports System.Drawing

''' <summary>
''' The Welles Wilder's Directional Movement System contains five indicators; ADX, DI+, DI-, DX, and ADXR.
''' The ADX (Average Directional Movement Index) is an indicator of how much the market is trending, either up or down: the higher the ADX line, the more the market is trending and the more suitable it becomes for a trend-following system. This indicator consists of two lines: DI+ and DI-, the first one being a measure of uptrend and the second one a measure of downtrend.Detailed information about this indicator and formulas can be found in Welles Wilder's book, New Concepts in Technical Trading Systems.The standard Directional Movement System draws a 14 period DI+ and a 14 period DI- in the same chart panel. ADX is also sometimes shown in the same chart panel.
''' </summary>
Public Class TechnicalADX
    Inherits Technical

    Public Const ADX_STRING As String = "ADX"
    Public Const ADX_UpDMI_STRING As String = "ADX.UpDMI"
    Public Const ADX_DnDMI_STRING As String = "ADX.DnDMI"
    Public Const ADX_DIN_STRING As String = "DI-"
    Public Const ADX_DIP_STRING As String = "DI+"
    Public Const ADX_DX_STRING As String = "DX"
    Public Const ADX_ADXF_STRING As String = "ADX"
    Public Const ADX_ADXR_STRING As String = "ADX.ADXR"
    Public Const ADX_BUY_STRING As String = "ADX.Buy"
    Public Const ADX_SELL_STRING As String = "ADX.Sell"

    Public Sub New()
        MyBase.New()
        '-----------------------------------------------------------------------------
        ' default properties and parameters
        '-----------------------------------------------------------------------------
        Me.Name = "Average Directional Movement Index"
        Me.Symbol = ADX_STRING
        Me.Group = Technical.GroupTypes.Oscillator

        Dim par As Parameter
        par = New Parameter("Periods", 14, 65500, 1, 1)
        Me.Parameters.Add(par)

        '-----------------------------------------------------------------------------
        '  default line and plot style
        '-----------------------------------------------------------------------------
        Dim ls As LineSerie
        ' The five series are added in the same order as the five fields Calculate puts in the
        ' result recordset, so LineSeries(0) through LineSeries(4) line up with ADX, DI+, DI-, buy
        ' and sell.
        ls = New LineSerie(ADX_STRING, ColorTranslator.FromHtml("#FFFFC0"))
        Me.LineSeries.Add(ls)
        ls = New LineSerie(ADX_DIP_STRING, ColorTranslator.FromHtml("#C0FFC0"))
        Me.LineSeries.Add(ls)
        ls = New LineSerie(ADX_DIN_STRING, ColorTranslator.FromHtml("#FF8080"))
        Me.LineSeries.Add(ls)
        ls = New LineSerie(ADX_BUY_STRING, ColorTranslator.FromHtml("#FF8000"))
        ls.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(ls)
        ls = New LineSerie(ADX_SELL_STRING, ColorTranslator.FromHtml("#8000FF"))
        ls.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(ls)
        Me.LineSize = LineSizes.Thin

        Me.SupportSimulation = True
        ' Indexes 3 and 4 match the buy and sell fields, which Calculate adds fourth and fifth to
        ' the result recordset.
        Me.BuyFieldIndex = 3
        Me.SellFieldIndex = 4

        Me.CreateOnDefaultPanel = False
        Me.Description = "The Welles Wilder's Directional Movement System contains five indicators; ADX, DI+, DI-, DX, AndAlso ADXR." & Chr(13) & Chr(10) _
        & "The ADX (Average Directional Movement Index) is an indicator of how much the market is trending, either up OrElse down: the higher the ADX line, the more the market is trending AndAlso the more suitable it becomes for a trend-following system. This indicator consists of two lines: DI+ AndAlso DI-, the first one being a measure of uptrend AndAlso the second one a measure of downtrend.Detailed information about this indicator AndAlso formulas can be found in Welles Wilder's book, New Concepts in Technical Trading Systems.The standard Directional Movement System draws a 14 period DI+ AndAlso a 14 period DI- in the same chart panel. ADX is also sometimes shown in the same chart panel."
        Me.UsingPRSTFEX = True
    End Sub
    ''' <summary>
    ''' A full run rebuilds every field from record 0. In PartialRecords mode with cached state,
    ''' only the last record is recomputed: a slot is appended for a new bar, or the current bar is
    ''' redone.
    ''' </summary>
    Public Overrides Sub Calculate()

        Dim dx_Fld As Field
        Dim isup As Boolean
        Dim currentDb As Database
        Dim diupFld, didnFld As Field
        Dim highPrice, lowPrice As Double
        Dim cdsClose As Field
        Dim dxField As Field
        Dim period As Single
        Dim adx_TmpValue As Double
        Dim adx_Value As Double
        Dim i As Integer
        Dim rs As Recordset
        Dim buyFld, sellFld As Field
        Dim totalRecords As Integer
        Dim startRecIdx As Integer
        Dim buySignal, sellSignal As String
        Dim adxFldResult As String
        If Me.FieldResult Is Nothing Then
            adxFldResult = ADX_STRING
        Else
            adxFldResult = Me.FieldResult.Fieldname
        End If

        currentDb = Db
        period = Parameters(0).Value

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", ADX_STRING, getOptionalString())
        Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", ADX_DIP_STRING, getOptionalString())
        Me.LineSeries(2).DisplayName = String.Format(".{0} {1}", ADX_DIN_STRING, getOptionalString())

        totalRecords = currentDb.GetRecordCount

        Dim dxTechnical As Technical
        Dim dinTechnical As Technical
        Dim dipTechnical As Technical
        ' A cached DX technical keeps its own running state and is rerun in partial mode.
        ' Otherwise a new TechnicalDX is built with the same period and cached under TDX for later
        ' partial passes.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("TDX") Then
            dxTechnical = Me.CalculateTechnicals.Item("TDX")
            dxTechnical.CalculateMode = CalculationModes.PartialRecords
            dxTechnical.Db = Me.Db
            dxTechnical.Calculate()
            startRecIdx = totalRecords - 1
        Else
            dxTechnical = New TechnicalDX
            dxTechnical.Parameters(0).Value = period
            dxTechnical.Db = Db
            dxTechnical.Calculate()
            If Me.CalculateTechnicals.ContainsKey("TDX") Then
                Me.CalculateTechnicals.Item("TDX") = dxTechnical
            Else
                Me.CalculateTechnicals.Add("TDX", dxTechnical)
            End If
            startRecIdx = 0
        End If

        dxField = dxTechnical.Result.GetField(ADX_DX_STRING)
        ' DI+ and DI- are not computed here; they come from the TDIP and TDIN technicals held in
        ' the DX technical's CalculateTechnicals, so those keys must exist once
        ' dxTechnical.Calculate has run.
        dipTechnical = dxTechnical.CalculateTechnicals("TDIP")
        dinTechnical = dxTechnical.CalculateTechnicals("TDIN")

        diupFld = dipTechnical.Result.GetField(ADX_DIP_STRING)
        didnFld = dinTechnical.Result.GetField(ADX_DIN_STRING)

        ' A grown record count means a new bar: a slot is appended, smoothing continues from
        ' LastADX, and that value becomes PrevADX. An unchanged count means the last bar is being
        ' redone, so smoothing restarts from PrevADX and the same DX is not folded in twice.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey("ADX") Then
            dx_Fld = Me.CalculateFields.Item("ADX")
            If totalRecords <> dx_Fld.Items.Count Then
                dx_Fld.Items.Add(NULL_VALUE)
                adx_TmpValue = Me.CalculateValues.Item("LastADX")
                Me.CalculateValues("PrevADX") = Me.CalculateValues.Item("LastADX")
            Else
                adx_TmpValue = Me.CalculateValues.Item("PrevADX")

            End If
            startRecIdx = totalRecords - 1
        Else
            ' On a full run adx_TmpValue starts at zero, so early smoothed values are pulled
            ' toward zero until enough DX values accumulate.
            dx_Fld = New Field("ADX", totalRecords)
            startRecIdx = 0
        End If

        For i = startRecIdx To totalRecords - 1
            If dxField.GetValue(i) = NULL_VALUE Then
            Else
                ' Smoothing step: with period 14, a previous ADX of 20 and a DX of 34 give
                ' (20*13+34)/14 = 21. Bars with a null DX are skipped and leave adx_Value
                ' unchanged.
                adx_Value = (adx_TmpValue * (period - 1) + dxField.GetValue(i)) / period
                adx_TmpValue = adx_Value
                ' The second-to-last and last smoothed values are saved as PrevADX and LastADX,
                ' which the partial branch above reads on the next pass.
                If i = totalRecords - 2 Then
                    'previous date value
                    If Me.CalculateValues.ContainsKey("PrevADX") Then
                        Me.CalculateValues("PrevADX") = adx_TmpValue
                    Else
                        Me.CalculateValues.Add("PrevADX", adx_TmpValue)
                    End If
                End If
                If i = totalRecords - 1 Then
                    'current date value
                    If Me.CalculateValues.ContainsKey("LastADX") Then
                        Me.CalculateValues("LastADX") = adx_TmpValue
                    Else
                        Me.CalculateValues.Add("LastADX", adx_TmpValue)
                    End If
                End If
            End If

            ' Values are written only from index 2*period-1, which is 27 for period 14; earlier
            ' bars keep the new field's initial contents. Past that point, a null DX repeats the
            ' previous ADX.
            If i >= period * 2 - 1 Then
                dx_Fld.SetValue(i, adx_Value)
            End If
        Next
        If Not Me.Result Is Nothing Then
            Me.Result.Dispose()
        End If

        ' The order in which fields are added here fixes the result layout that LineSeries,
        ' BuyFieldIndex and SellFieldIndex rely on.
        rs = New Recordset
        rs.AddField((dx_Fld))
        rs.AddField((diupFld))
        rs.AddField((didnFld))

        Me.UpdateFiledInfo(dx_Fld)
        Me.UpdateFiledInfo(diupFld)
        Me.UpdateFiledInfo(didnFld)
        If Me.CalculateFields.ContainsKey("ADX") Then
            Me.CalculateFields.Item("ADX") = dx_Fld
        Else
            Me.CalculateFields.Add("ADX", dx_Fld)

        End If

        buySignal = ADX_BUY_STRING
        sellSignal = ADX_SELL_STRING
        ' isup tracks whether a buy is open. It is persisted as -1 for true and 0 for false under
        ' PrevBuyFlag and LastBuyFlag, and both flags default to 0.
        isup = False
        Me.LineSeries(3).DisplayName = String.Format(".{0}", ADX_BUY_STRING)
        Me.LineSeries(4).DisplayName = String.Format(".{0}", ADX_SELL_STRING)

        If Not Me.CalculateValues.ContainsKey("PrevBuyFlag") Then Me.CalculateValues.Add("PrevBuyFlag", If(isup, -1, 0))
        If Not Me.CalculateValues.ContainsKey("LastBuyFlag") Then Me.CalculateValues.Add("LastBuyFlag", If(isup, -1, 0))

        ' This follows the ADX new-bar versus same-bar logic. A new bar restores the open state
        ' from LastBuyFlag. A redone bar restores it from PrevBuyFlag and clears the last buy
        ' slot, so no stale signal is left.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(buySignal) Then
            buyFld = Me.CalculateFields.Item(buySignal)
            If totalRecords <> buyFld.Items.Count Then
                buyFld.Items.Add(NULL_VALUE)
                isup = Me.CalculateValues.Item("LastBuyFlag") <> 0
                Me.CalculateValues.Item("PrevBuyFlag") = Me.CalculateValues.Item("LastBuyFlag")
            Else
                isup = Me.CalculateValues.Item("PrevBuyFlag") <> 0
                buyFld.Items(totalRecords - 1) = NULL_VALUE
            End If
            startRecIdx = totalRecords - 1
        Else
            buyFld = New Field(buySignal, totalRecords)
            ' A full run starts signals at period-1. The sell block below sets startRecIdx again,
            ' so its branch decides the final start index.
            startRecIdx = period - 1
        End If

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(sellSignal) Then
            sellFld = Me.CalculateFields.Item(sellSignal)
            If totalRecords <> sellFld.Items.Count Then
                sellFld.Items.Add(NULL_VALUE)
            Else
                sellFld.Items.Item(totalRecords - 1) = NULL_VALUE
            End If
            startRecIdx = totalRecords - 1

        Else
            sellFld = New Field(sellSignal, totalRecords)
            startRecIdx = period - 1
        End If

        cdsClose = Me.getFieldSource(SourceTypes.Close)
        ' Signals are produced only in simulation mode; otherwise the buy and sell fields get no
        ' values here.
        If Me.Simulation Then
            For i = startRecIdx To totalRecords - 1
                'comparing the current DI values with one bar back
                highPrice = diupFld.GetValue(i)
                lowPrice = didnFld.GetValue(i)
                Dim hp_1 As Double = diupFld.GetValue(i - 1)
                Dim lp_1 As Double = didnFld.GetValue(i - 1)
                If highPrice <> NULL_VALUE AndAlso lowPrice <> NULL_VALUE AndAlso hp_1 <> NULL_VALUE AndAlso lp_1 <> NULL_VALUE Then
                    ' A buy needs DI+ to move from below DI- to at or above it, with no position
                    ' open and a non-zero close. For example, DI+ 18 against DI- 22 on the
                    ' previous bar and 25 against 21 now. A sell needs the opposite cross plus an
                    ' open position; both signals record the close.
                    If (highPrice >= lowPrice) AndAlso (hp_1 < lp_1) AndAlso (Not isup) AndAlso (cdsClose.GetValue(i) <> 0) Then
                        buyFld.SetValue(i, cdsClose.GetValue(i))
                        isup = True
                    ElseIf (highPrice <= lowPrice) AndAlso (hp_1 > lp_1) Then
                        If isup AndAlso (cdsClose.GetValue(i) <> 0) Then
                            sellFld.SetValue(i, cdsClose.GetValue(i))
                            isup = False
                        End If
                    End If
                End If
                ' Every bar except the last overwrites PrevBuyFlag, so it ends holding the state
                ' after the second-to-last bar, which a same-bar recompute needs. The last bar
                ' writes LastBuyFlag.
                If i <> totalRecords - 1 Then
                    'previous date value
                    If Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
                        Me.CalculateValues.Item("PrevBuyFlag") = If(isup, -1, 0)
                    Else
                        Me.CalculateValues.Add("PrevBuyFlag", If(isup, -1, 0))
                    End If
                Else
                    'current date value
                    If Me.CalculateValues.ContainsKey("LastBuyFlag") Then
                        Me.CalculateValues.Item("LastBuyFlag") = If(isup, -1, 0)
                    Else
                        Me.CalculateValues.Add("LastBuyFlag", If(isup, -1, 0))
                    End If
                End If
            Next
        End If

        rs.AddField(buyFld)
        rs.AddField(sellFld)
        ' Caching the signal fields lets the next partial pass extend them rather than rebuild
        ' them.
        If Me.CalculateFields.ContainsKey(buySignal) Then
            Me.CalculateFields.Item(buySignal) = buyFld
        Else
            Me.CalculateFields.Add(buySignal, buyFld)
        End If

        If Me.CalculateFields.ContainsKey(sellSignal) Then
            Me.CalculateFields.Item(sellSignal) = sellFld
        Else
            Me.CalculateFields.Add(sellSignal, sellFld)
        End If

        Me.Result = rs
    End Sub
End Class
