''' <summary>
''' Produces simulated buy and sell signals from the Relative Strength Index. Calculate runs a
''' TechnicalRSI, or reuses the one cached under "TRSI", then walks its RSI values. It marks the
''' closing price where RSI falls to the buy level while no position is held, and where RSI reaches
''' the sell level while one is. Whether a position is held is carried between calls in
''' CalculateValues as "PrevBuyFlag" and "LastBuyFlag", so a partial recalculation can redo only the
''' newest bar. The two signal fields are kept in CalculateFields and published as Result in buy,
''' sell order, matching BuyFieldIndex 0 and SellFieldIndex 1.
''' </summary>
Public Class TechnicalSIMRSI
    Inherits Technical

#Region "Define variables"
    ''' <summary>
    ''' Also the fallback for sSourceField when FieldResult is Nothing, and the field name read from
    ''' the RSI result at each bar.
    ''' </summary>
    Public Const RSI_STRING As String = "RSI"
    ''' <summary>
    ''' The buy and sell names serve both as line series names and as the CalculateFields keys that
    ''' let a partial recalculation find the fields the previous call built.
    ''' </summary>
    Public Const RSI_BUY_STRING As String = "SIM_RSI.Buy"
    Public Const RSI_SELL_STRING As String = "SIM_RSI.Sell"
#End Region


    'constructor
    Public Sub New()
        'Set parameter for indicator
        Me.Name = "Simulate Relative Strength Index"
        Me.Symbol = "SIM_RSI"
        Me.Group = Technical.GroupTypes.Simulate
        Dim p As Parameter
        ' Calculate reads parameters by position, so this order fixes index 0 as the RSI period, 1
        ' as the buy level and 2 as the sell level.
        p = New Parameter("Periods", 14, 65500, 2, 1)
        Me.Parameters.Add(p)

        p = New Parameter("%Buy", 30, 100, -100, 1)
        Me.Parameters.Add(p)

        p = New Parameter("%Sell", 70, 100, -100, 1)
        Me.Parameters.Add(p)

        'Add runtime linemart.
        Dim ls As LineSerie
        ls = New LineSerie(RSI_BUY_STRING, System.Drawing.ColorTranslator.FromHtml("#40838A"))
        ls.DisplayType = LineSerie.LineSerieTypes.BuySignal
        Me.LineSeries.Add(ls)

        ls = New LineSerie(RSI_SELL_STRING, System.Drawing.ColorTranslator.FromHtml("#FF5C0F"))
        ls.DisplayType = LineSerie.LineSerieTypes.SellSignal
        Me.LineSeries.Add(ls)

        Me.LineSize = Technical.LineSizes.Thin

        'definition field index
        Me.BuyFieldIndex = 0
        Me.SellFieldIndex = 1

        'Support calculate simulation
        Me.Simulation = True
        Me.SupportSimulation = True
        Me.SupportAlert = True

        'Description indicator
        Me.CreateOnDefaultPanel = True
        Me.Description = "Simulate with RSI indicator.BUY when RSI <=BuyLevel AndAlso SELLwhen RSI >=SellLevel"

        Me.UsingPRSTFEX = True
    End Sub

#Region "Calculate data"
    ''' <summary>
    ''' Fills the buy and sell fields from the RSI result and the Close field of Rs. A signal cell
    ''' holds the close price of the bar that triggered it.
    ''' </summary>
    Public Overrides Sub Calculate()
        '---------------------------------------------------
        '	Calculate Relative Strength Index
        '---------------------------------------------------
        'Relative Strength Index
        'Similar to the Relative Strength Index except Wilder's 
        'Original formula is used. Interpretation and formation
        'are the same as RSI.

        Dim RSI_BUY_Array, RSI_SELL_Array As Field
        Dim bFlag As Boolean
        Dim BuyLevel, SellLevel As Single
        Dim Db As TorneRel.Libraries.TechnicalAnalysis.Database
        Dim Rs As TorneRel.Libraries.TechnicalAnalysis.Recordset
        Dim RsRSI As TorneRel.Libraries.TechnicalAnalysis.Recordset
        Dim dRSI As Double
        Dim nCount As Integer
        Dim i As Integer
        Dim Returns As TorneRel.Libraries.TechnicalAnalysis.Recordset
        Dim PrevField As Field
        Dim PeriodRSI As Single
        Dim sSourceField As String
        Dim iStart As Integer
        Dim RSI_BuyName As String = RSI_BUY_STRING
        Dim RSI_SellName As String = RSI_SELL_STRING

        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", RSI_BUY_STRING, getOptionalString)
        Me.LineSeries(1).DisplayName = String.Format(".{0} {1}", RSI_SELL_STRING, getOptionalString)

        Rs = Me.Rs
        If Me.FieldResult Is Nothing Then
            sSourceField = RSI_STRING
        Else
            sSourceField = Me.FieldResult.Fieldname
        End If

        Db = Me.Db

        PrevField = Me.FieldSource

        PeriodRSI = Me.Parameters(0).Value
        BuyLevel = Me.Parameters(1).Value
        SellLevel = Me.Parameters(2).Value

        nCount = Db.GetRecordCount
        ' Any runtime error from here on is replaced by error 1105 with a generic message, so the
        ' original error number and text do not reach the caller.
        On Error GoTo ErrHandler

        Dim tmpTechnical As Technical
        tmpTechnical = Nothing
        ' In partial mode the cached RSI is itself updated in partial mode. Otherwise, or when
        ' nothing is cached yet, a fresh RSI over the whole database is built with the Periods
        ' value and stored under "TRSI".
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("TRSI") Then
            tmpTechnical = CalculateTechnicals("TRSI")
            tmpTechnical.CalculateMode = Technical.CalculationModes.PartialRecords
            tmpTechnical.Db = Me.Db
            tmpTechnical.Calculate()
        Else
            tmpTechnical = New TechnicalRSI
            With tmpTechnical
                .Db = Me.Db
                .Parameters.Item(0).Value = PeriodRSI
                .Calculate()
            End With
            If CalculateTechnicals.ContainsKey("TRSI") Then
                CalculateTechnicals("TRSI") = tmpTechnical
            Else
                CalculateTechnicals.Add("TRSI", tmpTechnical)

            End If
        End If

        'calculate RSI
        RsRSI = tmpTechnical.Result

        bFlag = False

        ' A full run starts at the first bar that can carry an RSI; with Periods 14 this is index
        ' 13.
        iStart = PeriodRSI - 1

        ' -(False) is 0, so both flags start as not holding. A stored flag is 1 when holding and 0
        ' otherwise, and it is read back with <> 0.
        If Not Me.CalculateValues.ContainsKey("PrevBuyFlag") Then Me.CalculateValues.Add("PrevBuyFlag", -(bFlag))
        If Not Me.CalculateValues.ContainsKey("LastBuyFlag") Then Me.CalculateValues.Add("LastBuyFlag", -(bFlag))

        ' If the record count grew, a NULL_VALUE slot is appended and the walk resumes from
        ' LastBuyFlag, the state after the old last bar, which also becomes PrevBuyFlag. If the
        ' count is unchanged, the last bar is being revised: its cell is reset and the walk
        ' resumes from PrevBuyFlag, the state before that bar. Example: with 100 bars stored, a
        ' tick on bar 99 starts from PrevBuyFlag, while a 101st bar starts from LastBuyFlag.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(RSI_BuyName) Then
            RSI_BUY_Array = CalculateFields(RSI_BuyName)
            If nCount <> RSI_BUY_Array.Items.Count Then
                RSI_BUY_Array.Items.Add(Technical.NULL_VALUE)
                bFlag = CalculateValues("LastBuyFlag") <> 0
                Me.CalculateValues("PrevBuyFlag") = CalculateValues("LastBuyFlag")
            Else
                bFlag = CalculateValues("PrevBuyFlag") <> 0
                RSI_BUY_Array.Items.Item(nCount - 1) = Technical.NULL_VALUE
            End If
            iStart = nCount - 1
        Else
            RSI_BUY_Array = New Field(RSI_BuyName, nCount)
        End If

        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(RSI_SellName) Then
            RSI_SELL_Array = CalculateFields(RSI_SellName)
            If nCount <> RSI_SELL_Array.Items.Count Then
                RSI_SELL_Array.Items.Add(Technical.NULL_VALUE)
            Else
                RSI_SELL_Array.Items.Item(nCount - 1) = Technical.NULL_VALUE
            End If
            iStart = nCount - 1
        Else
            RSI_SELL_Array = New Field(RSI_SellName, nCount)
        End If

        ' Worked example with levels 30 and 70: RSI values 45, 28, 25, 60, 72 give a buy at the 28
        ' bar, nothing at 25 because a position is already held, and a sell at 72.
        For i = iStart To nCount - 1
            dRSI = Convert.ToDouble(RsRSI.GetValue(RSI_STRING, i))

            ' A bar whose RSI is NULL_VALUE gives no signal, but its flag is still saved below.
            If Not dRSI = Technical.NULL_VALUE Then
                If dRSI <= BuyLevel AndAlso bFlag = False Then
                    RSI_BUY_Array.SetValue(i, Rs.GetValue("Close", i)) 'Simulate Buy
                    bFlag = True
                ElseIf dRSI >= SellLevel Then
                    If bFlag = True Then
                        bFlag = False
                        RSI_SELL_Array.SetValue(i, Rs.GetValue("Close", i)) 'Simulate Sell
                    End If
                End If
            End If

            ' PrevBuyFlag ends as the state after the next-to-last bar and LastBuyFlag as the
            ' state after the last bar, which are what the partial branches above resume from.
            If Not i = nCount - 1 Then
                If Me.CalculateValues.ContainsKey("PrevBuyFlag") Then
                    Me.CalculateValues("PrevBuyFlag") = -(bFlag)
                Else
                    Me.CalculateValues.Add("PrevBuyFlag", -(bFlag))
                End If
            Else
                If Me.CalculateValues.ContainsKey("LastBuyFlag") Then
                    Me.CalculateValues("LastBuyFlag") = -(bFlag)
                Else
                    Me.CalculateValues.Add("LastBuyFlag", -(bFlag))
                End If

            End If

        Next i

        'show in graph
        Me.IsNotNullResult = True

        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        '-----------------------------
        ' Build Recordset of result
        '-----------------------------
        Returns = New TorneRel.Libraries.TechnicalAnalysis.Recordset
        Returns.AddField(RSI_BUY_Array)
        Returns.AddField(RSI_SELL_Array)

        ' Keeping the fields lets the next partial call extend or revise them instead of
        ' rebuilding them.
        If Me.CalculateFields.ContainsKey(RSI_BuyName) Then
            Me.CalculateFields(RSI_BuyName) = RSI_BUY_Array
        Else
            Me.CalculateFields.Add(RSI_BuyName, RSI_BUY_Array)
        End If

        'Add sell array
        If Me.CalculateFields.ContainsKey(RSI_SellName) Then
            Me.CalculateFields(RSI_SellName) = RSI_SELL_Array
        Else
            Me.CalculateFields.Add(RSI_SellName, RSI_SELL_Array)
        End If

        Me.Result = Returns
   
        Exit Sub
ErrHandler:
        Err.Raise(1105, "Index.RelativeStrenghIndex.UnexpectedError", _
                  "An unexpected error has occured")

    End Sub

#End Region

End Class
