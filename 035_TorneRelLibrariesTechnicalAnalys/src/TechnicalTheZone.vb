''' <summary>
''' Classifies each bar as buy, sell or neutral from the direction of two derived oscillators. AO is
''' a short simple average of the median price minus a long one, and AC is AO minus its own simple
''' average. Calculate builds the median, AO and AC fields in that order, then three marker fields
''' holding the close on buy or sell bars and the low on neutral bars. Averaging technicals are
''' cached in CalculateTechnicals and fields in CalculateFields, so a PartialRecords run reuses
''' them, appends a slot for a new bar and recomputes only the last index. The markers are returned
''' in buy, sell, neutral order, matching BuyFieldIndex 0 and SellFieldIndex 1.
''' </summary>
Public Class TechnicalTheZone
    Inherits Technical
    ''' <summary>
    ''' Default name of the median-price field, used when FieldResult is Nothing; AO_STRING is
    ''' likewise the default AO field name.
    ''' </summary>
    Public Const AO_SMA_STRING As String = "AO_SMA"
    Public Const AO_STRING As String = "AO"
    ''' <summary>
    ''' AC and the three marker names are fixed, and they also serve as the fields' CalculateFields
    ''' keys.
    ''' </summary>
    Public Const AC_STRING As String = "AC_Line"
    Public Const AREA_B_STRING As String = "AREA_B"
    Public Const AREA_S_STRING As String = "AREA_S"
    Public Const AREA_N_STRING As String = "AREA_N"

    Sub New()
        Me.Name = "The Zone"
        Me.Symbol = "THEZONE"
        Me.Group = GroupTypes.Oscillator

        Dim SMA1_parameter As Parameter
        Dim SMA2_parameter As Parameter
        Dim SMAAC_parameter As Parameter

        ' Calculate reads parameters by position: index 0 is the short average length, 1 the long
        ' one, and 2 the length of the average subtracted from AO.
        SMA1_parameter = New Parameter("SMA1", 5, 65500, 1, 1)
        Me.Parameters.Add(SMA1_parameter)

        SMA2_parameter = New Parameter("SMA2", 34, 65500, 1, 1)
        Me.Parameters.Add(SMA2_parameter)

        SMAAC_parameter = New Parameter("SMAAC", 5, 65500, 1, 1)
        Me.Parameters.Add(SMAAC_parameter)

        Dim lineBarArea As LineSerie

        ' Series order matches the returned fields (buy, sell, neutral); Calculate sets display
        ' names by these indexes.
        lineBarArea = New LineSerie(TechnicalTheZone.AREA_B_STRING, System.Drawing.Color.LimeGreen)
        lineBarArea.DisplayType = LineSerie.LineSerieTypes.CandleBuySignal
        Me.LineSeries.Add(lineBarArea)

        lineBarArea = New LineSerie(TechnicalTheZone.AREA_S_STRING, System.Drawing.Color.Red)
        lineBarArea.DisplayType = LineSerie.LineSerieTypes.CandleSellSignal
        Me.LineSeries.Add(lineBarArea)

        lineBarArea = New LineSerie(TechnicalTheZone.AREA_N_STRING, System.Drawing.Color.Gray)
        lineBarArea.DisplayType = LineSerie.LineSerieTypes.MarkUp
        Me.LineSeries.Add(lineBarArea)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = True
        ' Indexes into the returned recordset: field 0 holds buy markers and field 1 holds sell
        ' markers.
        Me.BuyFieldIndex = 0
        Me.SellFieldIndex = 1
        Me.Simulation = True
        Me.SupportSimulation = True


        Me.Description = "TheZone System identifies buy or sell signals. When both AO and AC rise the system."
        Me.UsingPRSTFEX = True
    End Sub
    ''' <summary>
    ''' Runs the median, AO, AC and classification stages in that order, each feeding the next; any
    ''' error ends in error 1105.
    ''' </summary>
    Public Overrides Sub Calculate()
        On Error GoTo ErrHandle
        Dim Db As Database
        Dim closeField As Field
        Dim highField As Field
        Dim lowField As Field

        Dim field1, field2 As String

        Dim parmValue, parmLenK, parmLenD As Single

        Dim recordCount As Integer

        Dim minusSma5_34, minusSma5_34_AC As Field
        Dim varPriceMed As Field

        Dim varSMA5 As Technical
        Dim varSMA34 As Technical
        Dim varSMA5AC As Technical

        Dim varAreaB, varAreaS, varAreaN As Field

        Dim i As Integer

        ' With a FieldResult the median field takes its name and AO gets that name plus _AO; e.g.
        ' X gives X and X_AO.
        If Me.FieldResult Is Nothing Then
            field1 = TechnicalTheZone.AO_SMA_STRING
            field2 = TechnicalTheZone.AO_STRING
        Else
            field1 = Me.FieldResult.Fieldname
            field2 = Me.FieldResult.Fieldname & "_" & TechnicalTheZone.AO_STRING

        End If

        Db = Me.Db

        ' Prices come straight from Rs by the names Close, High and Low.
        closeField = Rs.GetField("Close")

        highField = Rs.GetField("High")
        lowField = Rs.GetField("Low")
        parmValue = Me.Parameters(0).Value
        parmLenK = Me.Parameters.Item(1).Value
        parmLenD = Me.Parameters.Item(2).Value
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}",
                                                     TechnicalTheZone.AREA_B_STRING,
                                                     Me.getOptionalString
                                                     )
        Me.LineSeries(1).DisplayName = String.Format(".{0} {1}",
                                                     TechnicalTheZone.AREA_S_STRING,
                                                     Me.getOptionalString
                                                     )
        Me.LineSeries(2).DisplayName = String.Format(".{0} {1}",
                                                     TechnicalTheZone.AREA_N_STRING,
                                                     Me.getOptionalString
                                                     )

        recordCount = Db.GetRecordCount
        ' In a full run values are computed from the first bar, index 0.
        Dim startPosition As Integer = 0

        varPriceMed = Nothing
        ' Partial reuse: a cached median field gets a NULL_VALUE slot when the database has grown,
        ' and startPosition moves to the last index. The AO and AC fields below follow the same
        ' rule.
        If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(field1) AndAlso _
            Not Me.CalculateFields(field1) Is Nothing Then
            varPriceMed = Me.CalculateFields(field1)
            If recordCount <> varPriceMed.Items.Count Then
                varPriceMed.Items.Add(NULL_VALUE)
            End If
            startPosition = recordCount - 1
        Else
            varPriceMed = New Field(field1, recordCount)
        End If



        minusSma5_34 = Nothing

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(field2) AndAlso
              Not Me.CalculateFields(field2) Is Nothing Then

            minusSma5_34 = Me.CalculateFields(field2)
            If recordCount <> minusSma5_34.Items.Count Then
                minusSma5_34.Items.Add(NULL_VALUE)
            End If
            startPosition = recordCount - 1
        Else
            minusSma5_34 = New Field(field2, recordCount)
        End If

        minusSma5_34_AC = Nothing

        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(TechnicalTheZone.AC_STRING) AndAlso
                   Not Me.CalculateFields(TechnicalTheZone.AC_STRING) Is Nothing Then

            minusSma5_34_AC = Me.CalculateFields(TechnicalTheZone.AC_STRING)
            If recordCount <> minusSma5_34_AC.Items.Count Then
                minusSma5_34_AC.Items.Add(NULL_VALUE)
            End If
            startPosition = recordCount - 1
        Else
            minusSma5_34_AC = New Field(TechnicalTheZone.AC_STRING, recordCount)
        End If

        Dim sum As Double
        For i = startPosition To recordCount - 1
            ' Median price, e.g. high 12 and low 8 give 10.
            sum = (CDbl(highField.Items(i)) + CDbl(lowField.Items(i))) / 2

            ' Within this method IsNotNullResult is only ever set to True, once any computed value
            ' differs from NULL_VALUE.
            If Not Me.IsNotNullResult AndAlso sum <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            varPriceMed.SetValue(i, sum)
        Next

        varSMA5 = Nothing
        ' The short-average technical is taken from the cache in PartialRecords mode, otherwise
        ' created. Either way it is pointed at the median field, calculated and stored under SMA5,
        ' whatever length parmValue holds.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA5") Then

            varSMA5 = Me.CalculateTechnicals("SMA5")
            varSMA5.CalculateMode = CalculationModes.PartialRecords
        Else
            varSMA5 = New TechnicalSMAV
        End If

        With varSMA5
            .Db = Db
            .CustomFieldSource = varPriceMed
            .Parameters.Item(0).Value = parmValue
            .Calculate()
        End With

        If Me.CalculateTechnicals.ContainsKey("SMA5") Then
            Me.CalculateTechnicals("SMA5") = varSMA5
        Else
            Me.CalculateTechnicals.Add("SMA5", varSMA5)
        End If


        varSMA34 = Nothing
        ' Long average over parmLenK bars, with the same reuse rule, cached under SMA34.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA34") Then

            varSMA34 = Me.CalculateTechnicals("SMA34")
            varSMA34.CalculateMode = CalculationModes.PartialRecords
        Else
            varSMA34 = New TechnicalSMAV
        End If

        With varSMA34
            .Db = Db
            .CustomFieldSource = varPriceMed
            .Parameters.Item(0).Value = parmLenK
            .Calculate()
        End With

        If Me.CalculateTechnicals.ContainsKey("SMA34") Then
            Me.CalculateTechnicals("SMA34") = varSMA34
        Else
            Me.CalculateTechnicals.Add("SMA34", varSMA34)
        End If

        'Calculate minusSma5_34 (AO)
        For i = startPosition To recordCount - 1
            ' AO stays NULL_VALUE unless both averages have a value at i; e.g. 10.4 - 9.9 = 0.5.
            sum = NULL_VALUE
            If varSMA5.Result.GetField("SMA5").Items(i) <> NULL_VALUE Then
                If varSMA34.Result.GetField("SMA34").Items(i) <> NULL_VALUE Then
                    sum = varSMA5.Result.GetField("SMA5").Items(i) - varSMA34.Result.GetField("SMA34").Items(i)
                End If
            End If

            If Not Me.IsNotNullResult AndAlso sum <> NULL_VALUE Then
                Me.IsNotNullResult = True
            End If

            minusSma5_34.SetValue(i, sum)
        Next


        'AC (SMA of AO)

        varSMA5AC = Nothing
        ' Average of AO over parmLenD bars, with the same reuse rule, cached under SMA5AC.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("SMA5AC") Then

            varSMA5AC = Me.CalculateTechnicals("SMA5AC")
            varSMA5AC.CalculateMode = CalculationModes.PartialRecords
        Else
            varSMA5AC = New TechnicalSMAV
        End If

        With varSMA5AC
            .Db = Db
            .CustomFieldSource = minusSma5_34
            .Parameters.Item(0).Value = parmLenD
            .Calculate()
        End With

        If Me.CalculateTechnicals.ContainsKey("SMA5AC") Then
            Me.CalculateTechnicals("SMA5AC") = varSMA5AC
        Else
            Me.CalculateTechnicals.Add("SMA5AC", varSMA5AC)
        End If

        For i = startPosition To recordCount - 1
            ' AC is AO minus its average and stays NULL_VALUE unless both exist; e.g. AO 0.5 with
            ' an average of 0.3 gives 0.2.
            sum = NULL_VALUE

            If varSMA5AC.Result.GetField("SMA5AC").Items(i) <> NULL_VALUE Then
                If minusSma5_34.GetValue(i) <> NULL_VALUE Then
                    sum = minusSma5_34.GetValue(i) - varSMA5AC.Result.GetField("SMA5AC").Items(i)
                End If
            End If

            If Not Me.IsNotNullResult AndAlso sum <> NULL_VALUE Then
                Me.IsNotNullResult = True

            End If

            minusSma5_34_AC.SetValue(i, sum)
        Next


        varAreaB = Nothing
        ' The three marker fields use the same partial-reuse rule as the earlier fields.
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(TechnicalTheZone.AREA_B_STRING) AndAlso Not Me.CalculateFields(TechnicalTheZone.AREA_B_STRING) Is Nothing Then
            varAreaB = Me.CalculateFields(TechnicalTheZone.AREA_B_STRING)
            If recordCount <> varAreaB.Items.Count Then
                varAreaB.Items.Add(NULL_VALUE)
            End If
            startPosition = recordCount - 1
        Else
            varAreaB = New Field(TechnicalTheZone.AREA_B_STRING, recordCount)
        End If

        varAreaS = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(TechnicalTheZone.AREA_S_STRING) AndAlso Not Me.CalculateFields(TechnicalTheZone.AREA_S_STRING) Is Nothing Then
            varAreaS = Me.CalculateFields(TechnicalTheZone.AREA_S_STRING)
            If recordCount <> varAreaS.Items.Count Then
                varAreaS.Items.Add(NULL_VALUE)
            End If
            startPosition = recordCount - 1
        Else
            varAreaS = New Field(TechnicalTheZone.AREA_S_STRING, recordCount)
        End If

        varAreaN = Nothing
        If Me.CalculateMode = CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(TechnicalTheZone.AREA_N_STRING) AndAlso Not Me.CalculateFields(TechnicalTheZone.AREA_N_STRING) Is Nothing Then
            varAreaN = Me.CalculateFields(TechnicalTheZone.AREA_N_STRING)
            If recordCount <> varAreaN.Items.Count Then
                varAreaN.Items.Add(NULL_VALUE)
            End If
            startPosition = recordCount - 1
        Else
            varAreaN = New Field(TechnicalTheZone.AREA_N_STRING, recordCount)
        End If

        ' Each bar is compared with the one before it, so the loop starts no earlier
        ' than the second bar.
        For i = Math.Max(startPosition, 1) To recordCount - 1
            ' A bar is classed only when AO and AC exist at both i and i - 1; otherwise all three
            ' markers at i are set to NULL_VALUE.
            If minusSma5_34_AC.GetValue(i) <> NULL_VALUE AndAlso minusSma5_34.GetValue(i) <> NULL_VALUE AndAlso
               minusSma5_34_AC.GetValue(i - 1) <> NULL_VALUE AndAlso minusSma5_34.GetValue(i - 1) <> NULL_VALUE Then

                ' Both AO and AC rising gives a buy marker at the close. Example: AO 0.5 after 0.4
                ' and AC 0.2 after 0.1 marks a buy.
                If CDbl(minusSma5_34.GetValue(i)) > CDbl(minusSma5_34.GetValue(i - 1)) AndAlso
                CDbl(minusSma5_34_AC.GetValue(i)) > CDbl(minusSma5_34_AC.GetValue(i - 1)) Then
                    varAreaB.SetValue(i, closeField.Items(i))

                ElseIf CDbl(minusSma5_34.GetValue(i)) < CDbl(minusSma5_34.GetValue(i - 1)) AndAlso
CDbl(minusSma5_34_AC.GetValue(i)) < CDbl(minusSma5_34_AC.GetValue(i - 1)) Then
                    ' Both falling gives a sell marker at the close.
                    varAreaS.SetValue(i, closeField.Items(i))

                ElseIf CDbl(minusSma5_34.GetValue(i)) < CDbl(minusSma5_34.GetValue(i - 1)) AndAlso
CDbl(minusSma5_34_AC.GetValue(i)) > CDbl(minusSma5_34_AC.GetValue(i - 1)) Then
                    ' AO falling while AC rises, or the reverse case below, gives a neutral marker
                    ' at the low.
                    varAreaN.SetValue(i, lowField.Items(i))
                ElseIf CDbl(minusSma5_34.GetValue(i)) > CDbl(minusSma5_34.GetValue(i - 1)) AndAlso
CDbl(minusSma5_34_AC.GetValue(i)) < CDbl(minusSma5_34_AC.GetValue(i - 1)) Then
                    ' When AO or AC equals its previous value no branch matches, so no marker is
                    ' written at i.
                    varAreaN.SetValue(i, lowField.Items(i))
                End If
            Else
                varAreaB.SetValue(i, NULL_VALUE)
                varAreaS.SetValue(i, NULL_VALUE)
                varAreaN.SetValue(i, NULL_VALUE)
            End If
        Next

        ' The previous Result is disposed before it is replaced.
        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If

        Dim returnRs As New Recordset

        ' This order fixes which fields BuyFieldIndex and SellFieldIndex refer to.
        returnRs.AddField(varAreaB)
        returnRs.AddField(varAreaS)
        returnRs.AddField(varAreaN)

        ' Each field is cached under its own Fieldname, which is how the next PartialRecords run
        ' finds the AO, AC, median and marker fields.
        If Me.CalculateFields.ContainsKey(minusSma5_34.Fieldname) Then
            Me.CalculateFields.Item(minusSma5_34.Fieldname) = minusSma5_34
        Else
            Me.CalculateFields.Add(minusSma5_34.Fieldname, minusSma5_34)
        End If

        If Me.CalculateFields.ContainsKey(minusSma5_34_AC.Fieldname) Then
            Me.CalculateFields.Item(minusSma5_34_AC.Fieldname) = minusSma5_34_AC
        Else
            Me.CalculateFields.Add(minusSma5_34_AC.Fieldname, minusSma5_34_AC)
        End If

        If Me.CalculateFields.ContainsKey(varPriceMed.Fieldname) Then
            Me.CalculateFields.Item(varPriceMed.Fieldname) = varPriceMed
        Else
            Me.CalculateFields.Add(varPriceMed.Fieldname, varPriceMed)
        End If

        If Me.CalculateFields.ContainsKey(varAreaB.Fieldname) Then
            Me.CalculateFields.Item(varAreaB.Fieldname) = varAreaB
        Else
            Me.CalculateFields.Add(varAreaB.Fieldname, varAreaB)
        End If

        If Me.CalculateFields.ContainsKey(varAreaS.Fieldname) Then
            Me.CalculateFields.Item(varAreaS.Fieldname) = varAreaS
        Else
            Me.CalculateFields.Add(varAreaS.Fieldname, varAreaS)
        End If

        If Me.CalculateFields.ContainsKey(varAreaN.Fieldname) Then
            Me.CalculateFields.Item(varAreaN.Fieldname) = varAreaN
        Else
            Me.CalculateFields.Add(varAreaN.Fieldname, varAreaN)
        End If

        Me.Result = returnRs
        Exit Sub

ErrHandle:
        ' Any failure surfaces as error 1105 with a fixed message; the original error details are
        ' not passed on.
        Err.Raise(1105, "General.QSTICK_SMA.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
