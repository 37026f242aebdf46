''' <summary>
''' A STOM collection of price and/or volume technical indicators (and overlays) for the
''' knowledge of Trading/Investing and Computer Programming.
''' </summary>
Public Class TechnicalSTOM
    Inherits Technical

    Public Const STOM_K_STRING As String = "STOM.%K"
    Public Const STOM_D_STRING As String = "STOM.%D"

    ''' <summary>
    ''' Registers four parameters that Calculate reads by position as %K Periods, %K Smoothing, %K
    ''' Dbl Smoothing and %D Periods. The %K smoothing stages use exponential averaging and %D uses
    ''' simple averaging.
    ''' </summary>
    Public Sub New()
        Name = "Stochastic Momentum"
        Symbol = "STOM"
        Group = GroupTypes.Index
        MAType = MATypes.Exponential
        MAType2 = MATypes.Simple

        Dim o As Parameter

        'Periods
        o = New Parameter("%K Periods", 5, 65500, 1, 1)
        Parameters.Add(o)

        o = New Parameter("%K Smoothing", 3, 65500, 1, 1)
        Parameters.Add(o)

        o = New Parameter("%K Dbl Smoothing", 3, 65500, 1, 1)
        Parameters.Add(o)

        o = New Parameter("%D Periods", 3, 120, 1, 1)
        Parameters.Add(o)

        Dim o2 As LineSerie

        '%K
        o2 = New LineSerie(STOM_K_STRING, System.Drawing.Color.BurlyWood)
        LineSeries.Add(o2)

        '%D
        o2 = New LineSerie(STOM_D_STRING, System.Drawing.Color.Red)
        LineSeries.Add(o2)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = False
        Description = "The Stochastic Momentum Index, developed by William Blau, first appeared in the January 1993 issue of Stocks & Commodities magazine. This indicator plots the closeness relative to the midpoint of the recent high/low range."
        UsingPRSTFEX = True
    End Sub

    ''' <summary>
    ''' Builds %K from two series: the high-low range (HHV - LLV) and the close's distance from that
    ''' range's midpoint. Both are smoothed twice with MAType and then turned into a ratio, and %D
    ''' is a MAType2 average of %K. Each stage is a child technical kept in CalculateTechnicals and
    ''' each intermediate field is kept in CalculateFields, so a PartialRecords call reuses them and
    ''' refreshes only the newest record. The stages must run in this order because each one feeds
    ''' the next.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim rsLocal As Recordset
        Dim dbLocal As Database
        Dim oMoving5 As Technical
        Dim oFieldPriceK As Field
        Dim oResultHHV As Technical
        Dim oResultLLV As Technical
        Dim oFieldHH As Field
        Dim oFieldLL As Field
        Dim iÌndex As Integer
        Dim iLastIndex As Integer
        Dim D As Field
        Dim Periods As Single
        Dim KS As Single
        Dim KDS As Single
        Dim DS As Single
        Dim oMoving1 As Technical
        Dim oMoving2 As Technical
        Dim oMoving3 As Technical
        Dim oMoving4 As Technical
        Dim oHHLL As Field
        Dim oCHHLL As Field
        Dim RSICHHLL As Double
        Dim rsIndex As Recordset = Nothing
        Dim FieldnameK As String
        Dim FieldnameD As String
        Dim vhigh As Double
        Dim m As Recordset
        Dim nM As Integer
        Dim nLastIndex As Integer

        dbLocal = Db
        rsLocal = Rs
        ' Parameters are read by index, so their order in the constructor must stay the same.
        Periods = Parameters(0).Value
        KS = Parameters(1).Value
        KDS = Parameters(2).Value
        DS = Parameters(3).Value
        FieldnameK = STOM_K_STRING
        FieldnameD = STOM_D_STRING
        LineSeries(0).DisplayName = String.Format(".{0} {1}", STOM_K_STRING, getOptionalString())
        LineSeries(1).DisplayName = String.Format(".{0} {1}", STOM_D_STRING, getOptionalString())

        '%D Field
        D = Nothing

        'Moving
        nLastIndex = dbLocal.GetRecordCount
        ' nM is the first record where %K can exist: the HHV/LLV window plus each extra smoothing
        ' lag. With Periods 5, KS 3 and KDS 3 it is 4 + 2 + 2 = 8, so records 0 to 7 stay
        ' NULL_VALUE in a full calculation.
        nM = Periods - 1
        If KS > 1 Then nM += KS - 1
        If KDS > 1 Then nM += KDS - 1

        ' From here on, any runtime error jumps to the handler at the end and surfaces as error
        ' 1105 with a generic message.
        On Error GoTo ERR_Renamed
        '>>>>>>>>>>>>>>>>>>>


        'HHV
        oResultHHV = Nothing

        'Existing Results
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateTechnicals.ContainsKey("GN_HHV") Then

            'Existing field                                        
            oResultHHV = CalculateTechnicals("GN_HHV")
            ' A cached HHV child only needs the current database and PartialRecords mode; its
            ' period was set once, when it was first created.
            With oResultHHV
                .Db = Db
                .CalculateMode = CalculationModes.PartialRecords
                .Calculate()
            End With
        Else
            'Create Result
            oResultHHV = New TechnicalHHV

            'Calculate
            With oResultHHV
                .Db = Db
                ' The child's field is named "HHV" because the range step below fetches it by that
                ' name; LLV follows the same rule.
                .FieldResult = New Field("HHV")
                .Parameters(0).Value = Periods

                .Calculate()
            End With

            'Save 
            If CalculateTechnicals.ContainsKey("GN_HHV") Then
                CalculateTechnicals("GN_HHV") = oResultHHV
            Else
                CalculateTechnicals.Add("GN_HHV", oResultHHV)
            End If
        End If

        'LLV
        oResultLLV = Nothing

        'Existing Results
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateTechnicals.ContainsKey("GN_LLV") Then

            'Existing field                                        
            oResultLLV = CalculateTechnicals("GN_LLV")
            With oResultLLV
                .Db = Db
                .CalculateMode = CalculationModes.PartialRecords
                .Calculate()
            End With
        Else
            'Create Result
            oResultLLV = New TechnicalLLV

            'Calculate
            With oResultLLV
                .Db = Db
                .FieldResult = New Field("LLV")
                .Parameters(0).Value = Periods

                .Calculate()
            End With

            'Save 
            If CalculateTechnicals.ContainsKey("GN_LLV") Then
                CalculateTechnicals("GN_LLV") = oResultLLV
            Else
                CalculateTechnicals.Add("GN_LLV", oResultLLV)
            End If
        End If

        'Get HHV-LLV and C-(HHV+LLV)/2
        oFieldHH = oResultHHV.Result.GetField("HHV")
        ' Both bounds come from the child results, so each stays NULL_VALUE until its child has a
        ' full window.
        oFieldLL = oResultLLV.Result.GetField("LLV")

        'HHLL
        iLastIndex = 0
        oHHLL = Nothing

        'Existing results
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateFields.ContainsKey("HHLL") AndAlso Not CalculateFields("HHLL") Is Nothing Then

            'Existing field
            oHHLL = CalculateFields("HHLL")

            ' When a live record has been appended since the last call, the cached field is one
            ' item short. A NULL slot is added so the newest index exists before it is written.
            If nLastIndex <> oHHLL.Items.Count Then
                oHHLL.Items.Add(NULL_VALUE)
            End If

            ' In partial mode only the newest record is recomputed.
            iLastIndex = nLastIndex - 1
        Else
            'New result
            oHHLL = New Field("HHLL", nLastIndex)
        End If

        '1.5.
        For iÌndex = iLastIndex To nLastIndex - 1
            ' Records where either bound is still NULL_VALUE are left untouched, so the range
            ' starts at index Periods - 1 or later. Example: HHV 110 and LLV 90 give a range of
            ' 20.
            If oFieldHH.GetValue(iÌndex) <> NULL_VALUE AndAlso oFieldLL.GetValue(iÌndex) <> NULL_VALUE Then
                vhigh = oFieldHH.GetValue(iÌndex) - oFieldLL.GetValue(iÌndex)
                oHHLL.SetValue(iÌndex, vhigh)
            End If
        Next iÌndex


        'CHHLL
        oCHHLL = Nothing

        'Existing results
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateFields.ContainsKey("CHHLL") AndAlso Not CalculateFields("CHHLL") Is Nothing Then

            'Existing field
            oCHHLL = CalculateFields("CHHLL")

            If nLastIndex <> oCHHLL.Items.Count Then
                oCHHLL.Items.Add(NULL_VALUE)
            End If

            ' Same live-mode handling as the range field: only the last record is refreshed.
            iLastIndex = nLastIndex - 1
        Else
            'New result
            oCHHLL = New Field("CHHLL", nLastIndex)
        End If

        For iÌndex = iLastIndex To nLastIndex - 1
            If oFieldHH.GetValue(iÌndex) <> NULL_VALUE AndAlso oFieldLL.GetValue(iÌndex) <> NULL_VALUE Then
                ' This is the close's distance from the midpoint of the range. Example: HHV 110,
                ' LLV 90 and Close 105 give 105 - 0.5 * 200 = 5; a close below the midpoint gives
                ' a negative value.
                RSICHHLL = Convert.ToDouble(rsLocal.GetValue("Close", iÌndex)) - 0.5 * (oFieldHH.GetValue(iÌndex) + oFieldLL.GetValue(iÌndex))
                oCHHLL.SetValue(iÌndex, RSICHHLL)
            End If
        Next iÌndex


        '2) EMA of EMA of Change; EMA of EMA of Range
        'Moving1
        oMoving1 = Nothing

        'Existing Results
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateTechnicals.ContainsKey("Moving1") Then

            'Existing field 
            oMoving1 = CalculateTechnicals("Moving1")

            'Calculate
            With oMoving1
                ' A cached average is given the current distance field, which in a partial call is
                ' the one just rebuilt, and is then recalculated for the newest record only.
                .CalculateMode = CalculationModes.PartialRecords
                .Db = Db
                .CustomFieldSource = oCHHLL
                .Calculate()
            End With
        Else
            'Create Result
            oMoving1 = GetMovingTechnical(MAType, Db, oCHHLL, KS, 0.65, New Field("CHHLL"), 0, CalculateMode, False, False, 0)

            'Save 
            If CalculateTechnicals.ContainsKey("Moving1") Then
                CalculateTechnicals("Moving1") = oMoving1
            Else
                CalculateTechnicals.Add("Moving1", oMoving1)
            End If
        End If
        ' With KS of 1 the unsmoothed distance is kept. Otherwise the KS-period output, also named
        ' CHHLL, replaces oCHHLL and becomes the input of the second pass, which gives an average
        ' of an average.
        If KS > 1 Then
            rsIndex = oMoving1.Result
            oCHHLL = rsIndex.GetField("CHHLL")
        End If

        'Moving2
        oMoving2 = Nothing

        'Existing Results
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateTechnicals.ContainsKey("Moving2") Then

            'Existing field 
            oMoving2 = CalculateTechnicals("Moving2")

            'Calculate
            With oMoving2
                .CalculateMode = CalculationModes.PartialRecords
                .Db = Db
                .CustomFieldSource = oCHHLL
                .Calculate()
            End With
        Else
            'Create Result
            oMoving2 = GetMovingTechnical(MAType, Db, oCHHLL, KDS, 0.65, New Field("CHHLL"), 0, CalculateMode, False, False, 0)

            'Save 
            If CalculateTechnicals.ContainsKey("Moving2") Then
                CalculateTechnicals("Moving2") = oMoving2
            Else
                CalculateTechnicals.Add("Moving2", oMoving2)
            End If
        End If
        ' The second pass runs over KDS records under the same rule; a KDS of 1 leaves the
        ' once-smoothed distance in place.
        If KDS > 1 Then
            rsIndex = oMoving2.Result
            oCHHLL = rsIndex.GetField("CHHLL")
        End If

        'Moving3
        oMoving3 = Nothing

        'Existing Results
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateTechnicals.ContainsKey("Moving3") Then

            'Existing field 
            oMoving3 = CalculateTechnicals("Moving3")

            'Calculate
            With oMoving3
                .CalculateMode = CalculationModes.PartialRecords
                .Db = Db
                ' The range goes through the same two passes as the distance, KS then KDS, so the
                ' numerator and denominator of %K carry the same lag.
                .CustomFieldSource = oHHLL
                .Calculate()
            End With
        Else
            'Create Result
            oMoving3 = GetMovingTechnical(MAType, Db, oHHLL, KS, 0.65, New Field("HHLL"), 0, CalculateMode, False, False, 0)

            'Save 
            If CalculateTechnicals.ContainsKey("Moving3") Then
                CalculateTechnicals("Moving3") = oMoving3
            Else
                CalculateTechnicals.Add("Moving3", oMoving3)
            End If
        End If
        If KS > 1 Then
            rsIndex = oMoving3.Result
            oHHLL = rsIndex.GetField("HHLL")
        End If

        'Moving4
        oMoving4 = Nothing

        'Existing Results
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateTechnicals.ContainsKey("Moving4") Then

            'Existing field 
            oMoving4 = CalculateTechnicals("Moving4")

            'Calculate
            With oMoving4
                .CalculateMode = CalculationModes.PartialRecords
                .Db = Db
                .CustomFieldSource = oHHLL
                .Calculate()
            End With
        Else
            'Create Result
            oMoving4 = GetMovingTechnical(MAType, Db, oHHLL, KDS, 0.65, New Field("HHLL"), 0, CalculateMode, False, False, 0)

            'Save 
            If CalculateTechnicals.ContainsKey("Moving4") Then
                CalculateTechnicals("Moving4") = oMoving4
            Else
                CalculateTechnicals.Add("Moving4", oMoving4)
            End If
        End If
        ' After this step, oCHHLL and oHHLL hold the fully smoothed distance and range used to
        ' build %K.
        If KDS > 1 Then
            rsIndex = oMoving4.Result
            oHHLL = rsIndex.GetField("HHLL")
        End If

        'Get Price K
        oFieldPriceK = Nothing

        'Existing results
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateFields.ContainsKey(FieldnameK) AndAlso Not CalculateFields(FieldnameK) Is Nothing Then

            'Existing field
            oFieldPriceK = CalculateFields(FieldnameK)
            ' In partial mode the loop restarts at the last item the cached field already held, so
            ' that record is recomputed along with any newly appended ones. Example: 100 cached
            ' items and 101 records give a start at 99 and add one NULL slot.
            nM = oFieldPriceK.Items.Count - 1

            'Items was added at live mode
            For i As Integer = 1 To nLastIndex - oFieldPriceK.Items.Count
                oFieldPriceK.Items.Add(NULL_VALUE)
            Next
        Else
            'New result
            oFieldPriceK = New Field(FieldnameK, nLastIndex)
        End If

        'iniÌcio
        For iÌndex = nM To nLastIndex - 1

            ' Where the smoothed range is still NULL_VALUE, the %K entry stays NULL_VALUE.
            If oHHLL.GetValue(iÌndex) <> NULL_VALUE Then

                ' %K is the distance as a percentage of half the range, so before smoothing it
                ' runs from -100 with the close at LLV to +100 at HHV. Example: a distance of 5
                ' over a half-range of 10 gives 50.
                vhigh = 0.5 * oHHLL.GetValue(iÌndex)

                ' A flat range, where HHV equals LLV, would divide by zero, so %K is set to 0
                ' there.
                If vhigh <> 0 Then
                    vhigh = 100 * (oCHHLL.GetValue(iÌndex) / vhigh)
                Else
                    vhigh = 0
                End If

                oFieldPriceK.SetValue(iÌndex, vhigh)

            End If
        Next

        '3
        oMoving5 = Nothing

        'Existing Results
        If CalculateMode = CalculationModes.PartialRecords _
            AndAlso CalculateTechnicals.ContainsKey("Moving5") Then

            'Existing field 
            oMoving5 = CalculateTechnicals("Moving5")

            'Calculate
            With oMoving5
                .CalculateMode = CalculationModes.PartialRecords
                .Db = Db
                .CustomFieldSource = oFieldPriceK
                .Calculate()
            End With
        Else
            'Create Result
            oMoving5 = GetMovingTechnical(MAType2, Db, oFieldPriceK, DS, 0.65, New Field(FieldnameD), 0, CalculateMode, False, False, 0)

            'Save 
            If CalculateTechnicals.ContainsKey("Moving5") Then
                CalculateTechnicals("Moving5") = oMoving5
            Else
                CalculateTechnicals.Add("Moving5", oMoving5)
            End If
        End If
        ' %D is a MAType2 average of %K over DS records (simple, as set in the constructor), and
        ' its output field is named STOM.%D.
        D = oMoving5.Result.GetField(FieldnameD)

        'Dispose old results
        If Not Result Is Nothing Then Result.Dispose()

        'Create recordset
        m = New Recordset
        ' Result holds %K then %D, matching the order of LineSeries. Both fields are also stored
        ' in CalculateFields so the next partial call can extend them.
        m.AddField(oFieldPriceK)
        m.AddField(D)

        'Add result to fields
        If CalculateFields.ContainsKey(oFieldPriceK.Fieldname) Then
            CalculateFields(oFieldPriceK.Fieldname) = oFieldPriceK
        Else
            CalculateFields.Add(oFieldPriceK.Fieldname, oFieldPriceK)
        End If
        If CalculateFields.ContainsKey(D.Fieldname) Then
            CalculateFields(D.Fieldname) = D
        Else
            CalculateFields.Add(D.Fieldname, D)
        End If

        Result = m
        Exit Sub

        '<<<<<<<<<<<<<<<<<<<
ERR_Renamed:
        ' Whatever failed above is reported only as error 1105 with this source and message.
        Err.Raise(1105, "Index.StochasticMomentumIndex.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
