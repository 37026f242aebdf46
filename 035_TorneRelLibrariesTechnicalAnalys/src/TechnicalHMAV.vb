' Computes a Hull-style moving average from three weighted moving averages and, when simulation is
' on, buy and sell signals priced at the close. Calculate runs one TechnicalWMAV over the source
' for Periods and another for Periods / 2. It combines them per record into a HULLSOURCE field and
' runs a third TechnicalWMAV over that field with the square root of Periods. The three WMAV
' instances and every intermediate field are cached in CalculateTechnicals and CalculateFields, so
' a PartialRecords run can recompute only the last record. The buy/sell position carried between
' runs lives in CalculateValues under PrevBuyFlag and LastBuyFlag.
#Region "Imports"

Imports System
Imports System.Drawing

#End Region

Public Class TechnicalHMAV
    Inherits Technical

    ''' <summary>
    ''' Symbol and field name of the final average, and also the key of its cached WMAV instance.
    ''' </summary>
    Public Const HMAV_STRING = "HMAV"
    ''' <summary>
    ''' Field names of the signal series, used in this order for line series 1 and 2 and for result
    ''' fields 1 and 2.
    ''' </summary>
    Public Const HMAV_BUY_STRING = "HMAV_BUY"
    Public Const HMAV_SELL_STRING = "HMAV_SELL"


    ''' <summary>
    ''' Calculate reads parameters by index, so Periods must stay at index 0 and Shifts at index 1,
    ''' and the line series must stay in the order average, buy, sell.
    ''' </summary>
    Public Sub New()
        Me.Name = "Hull Moving Average"
        Me.Symbol = HMAV_STRING
        Me.Group = GroupTypes.MovingAverage
        Me.Source = SourceTypes.Close
        Dim tParameter As Parameter
        Dim tLineSerie As LineSerie

        tParameter = New Parameter("Periods", 20, 65500, 2, 1)
        Me.Parameters.Add(tParameter)
        tParameter = New Parameter("Shifts", 0, 65500, -65500, 1)
        Me.Parameters.Add(tParameter)

        tLineSerie = New LineSerie(HMAV_STRING, Color.Aqua)
        Me.LineSeries.Add(tLineSerie)

        tLineSerie.DisplayType = LineSerie.LineSerieTypes.LineUpDown


        tLineSerie = New LineSerie(HMAV_BUY_STRING, ColorTranslator.FromHtml("#800080"))
        tLineSerie.DisplayType = LineSerie.LineSerieTypes.BuySignal

        Me.LineSeries.Add(tLineSerie)

        tLineSerie = New LineSerie(HMAV_SELL_STRING, ColorTranslator.FromHtml("#660000"))
        tLineSerie.DisplayType = LineSerie.LineSerieTypes.SellSignal

        Me.LineSeries.Add(tLineSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = True
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True
        Me.SupportSimulation = True

        ' These indexes point into the Recordset built at the end of Calculate, whose fields are
        ' added as average, buy, sell.
        Me.BuyFieldIndex = 1
        Me.SellFieldIndex = 2
        Me.Description = "The Hull Moving Average (HMAV) indicator was developed by Alan Hull, an Australian technical analyst. This indicator is a very fast Moving Average and in fact it almost eliminates lag altogether and is also improving the smoothing at the same time."
        Me.UsingPRSTFEX = True
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub

    ''' <summary>
    ''' Any runtime error jumps to errorHandler and is replaced by a single generic error raised to
    ''' the caller.
    ''' </summary>
    Overloads Overrides Sub Calculate()
        On Error GoTo errorHandler

        Dim tDB As Database
        Dim tFieldSource As Field
        Dim tFieldResult As Field
        Dim tFieldWMAV As Field
        Dim tFieldWMAV2 As Field
        Dim tFieldHullSource As Field
        Dim tFieldBuy As Field
        Dim tFieldSell As Field
        Dim tPeriods As Single
        Dim tShift As Single
        Dim tResult As Recordset
        Dim tRecordCount As Integer
        Dim tTechnical As Technical
        Dim tStartRecord As Integer
        Dim tCalcFields As Boolean
        Dim tWMAVValue As Double
        Dim tHullSourceValue As Double
        Dim tEndRecord As Integer
        Dim tValue As Double
        Dim tPrevBuyFlag As Boolean
        Dim i As Integer
        Dim tFieldnameCalculate As String


        ' Key under which the final average is stored in CalculateFields: the caller's FieldResult
        ' name if one is set, otherwise HMAV.
        If Me.FieldResult Is Nothing Then
            tFieldnameCalculate = HMAV_STRING
        Else
            tFieldnameCalculate = Me.FieldResult.Fieldname
        End If

        tDB = Db
        tFieldSource = FieldSource
        tPeriods = Parameters(0).Value
        tShift = Parameters(1).Value

        ' The label shows the unrooted Periods, because tPeriods is replaced by its square root
        ' only further down.
        LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", HMAV_STRING, GetStringShortSource(tFieldSource.Fieldname), tPeriods, getOptionalString)

        'Calculate WMAV Technical
        tRecordCount = tDB.GetRecordCount
        Dim ptTechnical As Technical = Nothing

        ' In PartialRecords mode a cached instance keeps its own parameters and result field and
        ' is only pointed at the current database and source. Otherwise a fresh instance is built
        ' for Periods and cached, replacing any older one.
        If CalculateMode = CalculationModes.PartialRecords AndAlso
          CalculateTechnicals.ContainsKey("WMAV") Then
            ptTechnical = CalculateTechnicals("WMAV")
            With ptTechnical
                .Db = Db
                .CustomFieldSource = tFieldSource
                .CalculateMode = CalculateMode
                .Calculate()
            End With
        Else
            ptTechnical = New TechnicalWMAV
            With ptTechnical
                .Db = Db
                .CustomFieldSource = tFieldSource
                .FieldResult = New Field("WMAV")
                .Parameters(0).Value = tPeriods
                .Calculate()
            End With

            If CalculateTechnicals.ContainsKey("WMAV") Then
                CalculateTechnicals("WMAV") = ptTechnical
            Else
                CalculateTechnicals.Add("WMAV", ptTechnical)
            End If
        End If

        ' Field holding the full-period weighted average; it is read per record in the HULLSOURCE
        ' loop.
        tFieldWMAV = ptTechnical.Result.GetField("WMAV")

        'Calculate WMAV with periods/2 Technical
        Dim ptTechnical1 As Technical = Nothing

        If CalculateMode = CalculationModes.PartialRecords AndAlso
          CalculateTechnicals.ContainsKey("WMAV_2") Then
            ptTechnical1 = CalculateTechnicals("WMAV_2")
            With ptTechnical1
                .Db = Db
                .CustomFieldSource = tFieldSource
                .CalculateMode = CalculateMode
                .Calculate()
            End With
        Else
            ptTechnical1 = New TechnicalWMAV
            With ptTechnical1
                .Db = Db
                .CustomFieldSource = tFieldSource
                .FieldResult = New Field("WMAV_2")
                ' tPeriods is a Single, so Periods 20 gives 10 and Periods 21 gives 10.5.
                .Parameters(0).Value = tPeriods / 2
                .Calculate()
            End With
            If CalculateTechnicals.ContainsKey("WMAV_2") Then
                CalculateTechnicals("WMAV_2") = ptTechnical1
            Else
                CalculateTechnicals.Add("WMAV_2", ptTechnical1)
            End If
        End If
        tFieldWMAV2 = ptTechnical1.Result.GetField("WMAV_2")

        ' In a full run, the HULLSOURCE loop starts at the first record where a Periods-long
        ' window fits: a start of 0 and Periods 20 give record 19.
        tStartRecord = GetStartRecord(tFieldSource)
        tEndRecord = tStartRecord + tPeriods - 1

        'Create HMAV field
        If CalculateMode = CalculationModes.PartialRecords AndAlso
           CalculateFields.ContainsKey(tFieldnameCalculate) Then
            tFieldResult = CalculateFields(tFieldnameCalculate)
            ' One record added since the last run appends one null slot, so the field length
            ' matches tRecordCount. An unchanged count means the last record is being recalculated
            ' in place.
            If Not tRecordCount = tFieldResult.Items.Count Then
                tFieldResult.Items.Add(ToString(NULL_VALUE))
            End If
            ' Partial runs touch only the last record.
            tEndRecord = tRecordCount - 1
        Else
            tFieldResult = New Field(tFieldnameCalculate, tRecordCount)
        End If
        tDB.SetPosition(tEndRecord)
        tWMAVValue = 0
        tHullSourceValue = 0
        tHullSourceValue = 0
        tValue = 0

        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey("HULLSOURCE") Then
            tFieldHullSource = CalculateFields("HULLSOURCE")
            If tRecordCount <> tFieldHullSource.Items.Count Then
                tFieldHullSource.Items.Add(ToString(NULL_VALUE))
            End If
            tEndRecord = tRecordCount - 1
        Else
            tFieldHullSource = New Field("HULLSOURCE", tRecordCount)
        End If

        'Calculate Hull Source
        tPeriods = Math.Sqrt(tPeriods)
        For i = tEndRecord To tRecordCount - 1
            ' Records where WMAV or WMAV_2 is null at i keep a null HULLSOURCE.
            If tFieldWMAV2.GetValue(i) <> NULL_VALUE AndAlso _
                tFieldWMAV.GetValue(i) <> NULL_VALUE Then
                ' tWMAVValue holds the half-period average, and tHullSourceValue first holds the
                ' full-period one.
                tWMAVValue = tFieldWMAV2.GetValue(i)
                tHullSourceValue = tFieldWMAV.GetValue(i)

                ' Worked: a WMAV_2 of 105 and a WMAV of 100 give 2 * 105 - 100 = 110.
                tHullSourceValue = (2 * tWMAVValue) - tHullSourceValue

                tFieldHullSource.SetValue(i, tHullSourceValue)
            End If
        Next

        Dim ptTechnical2 As Technical = Nothing

        ' The final pass averages HULLSOURCE rather than the price, and its instance is cached
        ' under the HMAV key.
        If CalculateMode = CalculationModes.PartialRecords AndAlso
          CalculateTechnicals.ContainsKey(HMAV_STRING) Then
            ptTechnical2 = CalculateTechnicals(HMAV_STRING)
            With ptTechnical2
                .Db = Db
                .CustomFieldSource = tFieldHullSource
                .CalculateMode = CalculateMode
                .Calculate()
            End With
        Else
            ptTechnical2 = New TechnicalWMAV
            With ptTechnical2
                .Db = Db
                .CustomFieldSource = tFieldHullSource
                .FieldResult = New Field(HMAV_STRING)
                ' tPeriods now holds the square root of Periods, about 4.47 for Periods 20, so
                ' this window is much shorter than the first two.
                .Parameters(0).Value = tPeriods
                .Calculate()
            End With
            If CalculateTechnicals.ContainsKey(HMAV_STRING) Then
                CalculateTechnicals(HMAV_STRING) = ptTechnical2
            Else
                CalculateTechnicals.Add(HMAV_STRING, ptTechnical2)
            End If
        End If
        ' This replaces the field created above, so the field returned and cached is the one
        ' produced by the final WMAV instance.
        tFieldResult = ptTechnical2.Result.GetField(HMAV_STRING)

        'Create BUY/SELL Signal
        'Initializing buy/sell field
        tFieldSource = GetFieldSource(Technical.SourceTypes.Close)
        ' Signals are priced at the close whatever Source the average uses, and the position
        ' starts flat.
        tPrevBuyFlag = False
        Dim tind_a As Double = 0

        'Checking buy flag
        If Not CalculateValues.ContainsKey("PrevBuyFlag") Then
            ' The flags are stored as numbers. Negating True, which converts to -1, gives 1, and
            ' False gives 0, so readers test for non-zero.
            CalculateValues.Add("PrevBuyFlag", -(tPrevBuyFlag))
        End If
        If Not CalculateValues.ContainsKey("LastBuyFlag") Then
            CalculateValues.Add("LastBuyFlag", -(tPrevBuyFlag))
        End If

        'Buy Field
        If CalculateMode = CalculationModes.PartialRecords AndAlso
            CalculateFields.ContainsKey(HMAV_BUY_STRING) Then
            tFieldBuy = CalculateFields(HMAV_BUY_STRING)
            If Not tRecordCount = tFieldBuy.Items.Count Then
                tFieldBuy.Items.Add(NULL_VALUE)
                ' New record: the state after the old last record becomes the starting state. It
                ' is also saved as PrevBuyFlag for later recalculations of this same record.
                tPrevBuyFlag = CalculateValues("LastBuyFlag") <> 0
                CalculateValues.Item("PrevBuyFlag") = CalculateValues.Item("LastBuyFlag")
            Else
                ' Same record count: the last record is recomputed from the state before it, and
                ' its old buy value is cleared so a stale signal does not remain.
                tPrevBuyFlag = CalculateValues("PrevBuyFlag") <> 0
                tFieldBuy.Items(tRecordCount - 1) = NULL_VALUE
            End If
            tEndRecord = tRecordCount - 1
        Else
            tFieldBuy = New Field(HMAV_BUY_STRING, tRecordCount)
        End If

        'Sell Field
        If CalculateMode = CalculationModes.PartialRecords AndAlso
            CalculateFields.ContainsKey(HMAV_SELL_STRING) Then
            tFieldSell = CalculateFields(HMAV_SELL_STRING)
            If Not tRecordCount = tFieldSell.Items.Count Then
                tFieldSell.Items.Add(NULL_VALUE)
            Else
                tFieldSell.Items(tRecordCount - 1) = NULL_VALUE
            End If
            tEndRecord = tRecordCount - 1
        Else
            tFieldSell = New Field(HMAV_SELL_STRING, tRecordCount)
        End If

        ' Signals are written only when Simulation is on.
        If Me.Simulation = True Then
            For i = tEndRecord To tRecordCount - 1
                If Not tFieldResult.GetValue(i) = NULL_VALUE Then
                    tind_a = tFieldResult.GetValue(i)
                    ' tind_b is the average at the previous record. A previous value of 0 is
                    ' treated as having no previous value and produces no signal.
                    Dim tind_b As Double = tFieldResult.GetValue(i - 1)

                    If Not tind_b = 0.0 Then
                        ' A rise buys only while flat, and a fall sells only while holding, so
                        ' buys and sells alternate. Worked: 101.2 after 100.8 while flat writes a
                        ' buy at the close of record i.
                        If tind_b < tind_a AndAlso tPrevBuyFlag = False Then
                            tFieldBuy.SetValue(i, tFieldSource.GetValue(i))
                            tPrevBuyFlag = True
                        ElseIf tind_b > tind_a Then
                            If tPrevBuyFlag = True Then
                                tFieldSell.SetValue(i, tFieldSource.GetValue(i))
                                tPrevBuyFlag = False
                            End If
                        End If
                    End If

                    ' Records before the last save the state as PrevBuyFlag, and the last record
                    ' saves it as LastBuyFlag. The next partial run reads one or the other
                    ' depending on whether a record was appended.
                    If Not i = tRecordCount - 1 Then
                        If CalculateValues.ContainsKey("PrevBuyFlag") Then
                            CalculateValues("PrevBuyFlag") = -(tPrevBuyFlag)
                        Else
                            CalculateValues.Add("PrevBuyFlag", -(tPrevBuyFlag))
                        End If
                    Else
                        If CalculateValues.ContainsKey("LastBuyFlag") Then
                            CalculateValues("LastBuyFlag") = -(tPrevBuyFlag)
                        Else
                            CalculateValues.Add("LastBuyFlag", -(tPrevBuyFlag))
                        End If
                    End If
                End If
            Next
        End If

        ' Every intermediate field is cached so that a later PartialRecords run can extend it by
        ' one record instead of rebuilding it.
        If CalculateFields.ContainsKey(tFieldnameCalculate) Then
            CalculateFields.Item(tFieldnameCalculate) = tFieldResult
        Else
            CalculateFields.Add(tFieldnameCalculate, tFieldResult)
        End If

        If CalculateFields.ContainsKey("WMAV") Then
            CalculateFields.Item("WMAV") = tFieldWMAV
        Else
            CalculateFields.Add("WMAV", tFieldWMAV)
        End If

        If CalculateFields.ContainsKey("WMAV_2") Then
            CalculateFields.Item("WMAV_2") = tFieldWMAV2
        Else
            CalculateFields.Add("WMAV_2", tFieldWMAV2)
        End If

        If CalculateFields.ContainsKey("HULLSOURCE") Then
            CalculateFields.Item("HULLSOURCE") = tFieldHullSource
        Else
            CalculateFields.Add("HULLSOURCE", tFieldHullSource)
        End If

        If CalculateFields.ContainsKey(HMAV_BUY_STRING) Then
            CalculateFields.Item(HMAV_BUY_STRING) = tFieldBuy
        Else
            CalculateFields.Add(HMAV_BUY_STRING, tFieldBuy)
        End If

        If CalculateFields.ContainsKey(HMAV_SELL_STRING) Then
            CalculateFields.Item(HMAV_SELL_STRING) = tFieldSell
        Else
            CalculateFields.Add(HMAV_SELL_STRING, tFieldSell)
        End If

        ' The variable is reused to carry the final average into the Recordset; the HULLSOURCE
        ' field has already been cached.
        tFieldHullSource = tFieldResult
        If Not tShift = 0 Then
            ' A Shifts value of 0 leaves the average where it was computed.
            ReplaceShift(tFieldResult, tShift)
        End If

        If Not Result Is Nothing Then
            Result.Dispose()
        End If

        tResult = New Recordset
        tResult.AddField(tFieldHullSource)
        tResult.AddField(tFieldBuy)
        tResult.AddField(tFieldSell)
        UpdateFiledInfo(tFieldHullSource)
        UpdateFiledInfo(tFieldBuy)
        UpdateFiledInfo(tFieldSell)
        Result = tResult
        Exit Sub

errorHandler:
        Err.Raise(vbObjectError + 1105, "MovingAverage.WeightedMovingAverage.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
