''' <summary>
''' Produces simulated buy and sell signals by comparing RSI with a simple moving average of that
''' same RSI. Calculate obtains an RSI, cached under "TRSI", and feeds its "RSI" field into a
''' TechnicalSMAV, cached under "SMABuy". It then marks the closing price where RSI is at or above
''' its average while no position is held (buy), or at or below it while one is held (sell). The
''' holding state is kept in CalculateValues as "PrevBuyFlag" and "LastBuyFlag", so partial
''' recalculation can redo just the last bar. The results go to CalculateFields, and to Result as
''' the buy field then the sell field.
''' </summary>
Public Class TechnicalSIMRSISMAV
    Inherits Technical

#Region "Define variables"
    ''' <summary>
    ''' Only the fallback for sSourceField when FieldResult is Nothing; the comparison reads the RSI
    ''' result field by the literal name "RSI".
    ''' </summary>
    Public Const RSI_STRING As String = "RSISMAV"
    Public Const RSI_BUY_STRING As String = "SIM_RSISMAV.Buy"
    Public Const RSI_SELL_STRING As String = "SIM_RSISMAV.Sell"
#End Region

    'constructor
    Public Sub New()
        'Set parameter for indicator
        Me.Name = "Simulate Relative Strength Index/Simple Moving Average"
        Me.Symbol = "SIM_RSISMAV"
        Me.Group = Technical.GroupTypes.Simulate
        Dim p As Parameter
        ' Index 0 is the RSI period and index 1 is the period of the average taken over the RSI;
        ' Calculate reads both by position.
        p = New Parameter("RSI Buy", 14, 65500, 2, 1)
        Me.Parameters.Add(p)

        p = New Parameter("SMAV Sell", 14, 65500, 2, 1)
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
        Me.SupportAlert = True
        Me.SupportSimulation = True

        'Description indicator
        Me.CreateOnDefaultPanel = True
        Me.Description = "Simulate with SIM_RSISMAV indicator.BUY when RSI >= SMAV of RSI AndAlso SELL when RSI <= SMAV of RSI"

        Me.UsingPRSTFEX = True
    End Sub

#Region "Calculate data"
    ''' <summary>
    ''' Order matters here: the RSI must be computed before the average, because the average's
    ''' CustomFieldSource is the RSI result field.
    ''' </summary>
    Public Overrides Sub Calculate()
        '---------------------------------------------------
        '	Calculate Relative Strength Index/SMAV
        '---------------------------------------------------
        'Relative Strength Index
        'Similar to the Relative Strength Index except Wilder's 
        'Original formula is used. Interpretation and formation
        'are the same as RSI.

        Dim RSI_BUY_Array, RSI_SELL_Array As Field
        Dim bFlag As Boolean
        Dim Db As TorneRel.Libraries.TechnicalAnalysis.Database
        Dim Rs As TorneRel.Libraries.TechnicalAnalysis.Recordset
        Dim i As Integer
        Dim Returns As TorneRel.Libraries.TechnicalAnalysis.Recordset
        Dim PrevField As Field
        Dim PeriodRSI As Single
        Dim nCount As Integer
        Dim sSourceField As String
        Dim iStart As Integer
        Dim cachedSMABuy As Technical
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

        nCount = Db.GetRecordCount
        ' Any runtime error from here on is turned into error 1105 with a generic message.
        On Error GoTo ErrHandler

        Dim cacheTRSI As Technical
        cacheTRSI = Nothing
        ' In partial mode the cached RSI is updated in place. Otherwise a new RSI over the whole
        ' database is built with parameter 0 and replaces the cache entry for the next partial
        ' call.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("TRSI") Then
            cacheTRSI = Me.CalculateTechnicals("TRSI")
            cacheTRSI.CalculateMode = Technical.CalculationModes.PartialRecords
            cacheTRSI.Db = Me.Db
            cacheTRSI.Calculate()
        Else
            cacheTRSI = New TechnicalRSI
            With cacheTRSI
                .Db = Me.Db
                .Parameters.Item(0).Value = PeriodRSI
                .Calculate()
            End With
            If Me.CalculateTechnicals.ContainsKey("TRSI") Then
                Me.CalculateTechnicals("TRSI") = cacheTRSI
            Else
                Me.CalculateTechnicals.Add("TRSI", cacheTRSI)

            End If
        End If

        'calculate SMA Buy
        cachedSMABuy = Nothing
        ' A reused average is handed the freshly recalculated RSI field and the current period
        ' before it recomputes, so a changed RSI or a changed parameter is picked up.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMABuy") Then
            cachedSMABuy = Me.CalculateTechnicals("SMABuy")
            cachedSMABuy.CalculateMode = Technical.CalculationModes.PartialRecords
            cachedSMABuy.Db = Me.Db
            cachedSMABuy.CustomFieldSource = cacheTRSI.Result.GetField("RSI")
            cachedSMABuy.Parameters(0).Value = Me.Parameters(1).Value
            cachedSMABuy.Calculate()
        Else
            cachedSMABuy = New TechnicalSMAV
            With cachedSMABuy
                .Db = Me.Db
                .CustomFieldSource = cacheTRSI.Result.GetField("RSI")
                .Parameters.Item(0).Value = Me.Parameters(1).Value
                .Calculate()
            End With
            If Me.CalculateTechnicals.ContainsKey("SMABuy") Then
                Me.CalculateTechnicals("SMABuy") = cachedSMABuy
            Else
                Me.CalculateTechnicals.Add("SMABuy", cachedSMABuy)

            End If
        End If

        ' "RSI" and "SMA" are the field names the two helper results expose; the loop reads both
        ' at the same index.
        Dim CachedRSIFld, CachedSMAVFld As Field
        CachedRSIFld = cacheTRSI.Result.GetField("RSI")
        CachedSMAVFld = cachedSMABuy.Result.GetField("SMA")

        bFlag = False

        ' -(False) is 0, so both flags start as not holding. A stored flag is 1 when holding and 0
        ' otherwise.
        If Not Me.CalculateValues.ContainsKey("PrevBuyFlag") Then Me.CalculateValues.Add("PrevBuyFlag", -(bFlag))
        If Not Me.CalculateValues.ContainsKey("LastBuyFlag") Then Me.CalculateValues.Add("LastBuyFlag", -(bFlag))

        ' When a new bar has arrived, a NULL_VALUE slot is appended and the state resumes from
        ' LastBuyFlag, which is copied into PrevBuyFlag. When the last bar is only being revised,
        ' its cell is reset and the state resumes from PrevBuyFlag, the state before that bar.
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
            ' In full mode iStart keeps its default of 0, so every bar is examined and leading
            ' bars lacking either value are passed over by the NULL_VALUE test.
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

        ' Example: RSI 55 over an average of 50 with no position gives a buy; a later bar with RSI
        ' 48 under an average of 51 gives a sell. An equal pair buys when flat and sells when
        ' holding.
        For i = iStart To nCount - 1
            ' The empty Then branch skips bars where either value is NULL_VALUE and leaves the
            ' flag unchanged.
            If CachedRSIFld.GetValue(i) = Technical.NULL_VALUE OrElse _
            CachedSMAVFld.GetValue(i) = Technical.NULL_VALUE Then
            Else
                If CachedRSIFld.GetValue(i) >= CachedSMAVFld.GetValue(i) AndAlso bFlag = False Then
                    RSI_BUY_Array.SetValue(i, Rs.GetValue("Close", i))
                    bFlag = True
                ElseIf CachedRSIFld.GetValue(i) <= CachedSMAVFld.GetValue(i) Then

                    If bFlag = True Then
                        bFlag = False
                        RSI_SELL_Array.SetValue(i, Rs.GetValue("Close", i))
                    End If
                End If
            End If
           
            ' PrevBuyFlag ends as the state after the next-to-last bar and LastBuyFlag as the
            ' state after the last bar, the two states the partial branches above resume from.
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

        Me.IsNotNullResult = True

        ' The previous Result is disposed before the new recordset replaces it.
        If Not Me.Result Is Nothing Then Me.Result.Dispose()
        '-----------------------------
        ' Build Recordset of result
        '-----------------------------
        Returns = New TorneRel.Libraries.TechnicalAnalysis.Recordset
        Returns.AddField(RSI_BUY_Array)
        Returns.AddField(RSI_SELL_Array)

        'Add buy array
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
