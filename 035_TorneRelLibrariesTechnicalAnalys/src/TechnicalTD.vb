' Computes TD Sequential style marks over a price database. A setup is marked when nine closes in
' a row each end above, or below, the close four bars earlier. Each setup arms a thirteen-bar
' countdown and a separate thirteen-bar combo count on that side. The constructor registers eight
' LineSeries in a fixed order, and Calculate relies on that order for display names and for the
' indices 4 to 7 it tests to skip hidden counts. Calculate walks the bars once and publishes eight
' named Fields as Result and in CalculateFields, so a later PartialRecords call can extend them by
' one bar.
Imports System.Drawing
''' <summary>
''' Plain holder pairing a command name with its mapping string; nothing here validates or links the
''' two values.
''' </summary>
Public Class Command
    Private _Name As String
    Private _Mapping As String
    Public Sub New()
    End Sub
    Public Property Mapping() As String
        Get
            Return _Mapping
        End Get
        Set(value As String)
            _Mapping = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    ' "Y" marks an optional feature (third field of the command list).
    Public Property IsOptional As String = ""
End Class
Public Class TechnicalTD
    Inherits Technical

    ''' <summary>
    ''' These strings are both the series labels and the keys under which Calculate stores each
    ''' Field in CalculateFields, so renaming one stops PartialRecords calls from finding the Field
    ''' calculated earlier.
    ''' </summary>
    Const TD_BULL_STRING As String = "TD.DOWN"
    Const TD_BEAR_STRING As String = "TD.UP"
    Const TD_BULL_SETUP_STRING As String = "TD.DOWN setup"
    Const TD_BEAR_SETUP_STRING As String = "TD.UP setup"
    Const TD_COUNTDOWN_BUY As String = "TD.DOWN CountDown"
    Const TD_COUNTDOWN_SELL As String = "TD.UP CountDown"
    Const TD_COMBO_BUY As String = "TD.DOWN Combo"
    Const TD_COMBO_SELL As String = "TD.UP Combo"


    Public Sub New()
        Name = "TD Squential"
        Symbol = "TD"
        Group = GroupTypes.Candle
        MAType = MATypes.Simple
        Source = SourceTypes.Close
        Dim ser As LineSerie

        ' Series order matters: Calculate addresses the series by index 0 to 7, and indices 4 to 7
        ' must stay the countdown and combo series because their DisplayType decides whether those
        ' counts are computed at all.
        ser = New LineSerie(TD_BULL_STRING, ColorTranslator.FromHtml("#3466C4"))
        ser.ShowHideOnly = True
        ser.FixType = LineSerie.LineSerieTypes.TDUP
        ser.DisplayType = LineSerie.LineSerieTypes.TDUP
        LineSeries.Add(ser)

        ser = New LineSerie(TD_BEAR_STRING, ColorTranslator.FromHtml("#3466C4"))
        ser.ShowHideOnly = True
        ser.FixType = LineSerie.LineSerieTypes.TDDOWN
        ser.DisplayType = LineSerie.LineSerieTypes.TDDOWN
        LineSeries.Add(ser)

        ser = New LineSerie(TD_BULL_SETUP_STRING, ColorTranslator.FromHtml("#FFC0C0"))
        ser.ShowHideOnly = True
        ser.FixType = LineSerie.LineSerieTypes.TDSTup
        ser.DisplayType = LineSerie.LineSerieTypes.TDSTup
        LineSeries.Add(ser)

        ser = New LineSerie(TD_BEAR_SETUP_STRING, ColorTranslator.FromHtml("#FFC0C0"))
        ser.ShowHideOnly = True
        ser.FixType = LineSerie.LineSerieTypes.TDSTdown
        ser.DisplayType = LineSerie.LineSerieTypes.TDSTdown
        LineSeries.Add(ser)

        ser = New LineSerie(TD_COUNTDOWN_BUY, ColorTranslator.FromHtml("#DB00D2"))
        ser.ShowHideOnly = True
        ser.FixType = LineSerie.LineSerieTypes.tdTextup
        ser.DisplayType = LineSerie.LineSerieTypes.tdTextup
        LineSeries.Add(ser)

        ser = New LineSerie(TD_COUNTDOWN_SELL, ColorTranslator.FromHtml("#DB00D2"))
        ser.ShowHideOnly = True
        ser.FixType = LineSerie.LineSerieTypes.tdTextdown
        ser.DisplayType = LineSerie.LineSerieTypes.tdTextdown
        LineSeries.Add(ser)

        ser = New LineSerie(TD_COMBO_BUY, ColorTranslator.FromHtml("#DB991C"))
        ser.ShowHideOnly = True
        ser.FixType = LineSerie.LineSerieTypes.tdTextup
        ser.DisplayType = LineSerie.LineSerieTypes.tdTextup
        LineSeries.Add(ser)

        ser = New LineSerie(TD_COMBO_SELL, ColorTranslator.FromHtml("#DB991C"))
        ser.ShowHideOnly = True
        ser.FixType = LineSerie.LineSerieTypes.tdTextdown
        ser.DisplayType = LineSerie.LineSerieTypes.tdTextdown
        LineSeries.Add(ser)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True
        CreateOnActivePanel = True
        SupportOverlays = True
        isOverlaysOnly = True
        Description = "TD Sequantial rules."
        UsingPRSTFEX = True
        exceptUsing = False
        isSignal = True
    End Sub

    ''' <summary>
    ''' Fills eight Fields in one pass over the bars. On each bar it first tests for a completed
    ''' nine-bar setup on either side, which arms that side's countdown and combo and cancels the
    ''' opposite side's, then advances whichever countdowns and combos are armed. Counted bars are
    ''' held in dictionaries keyed by bar index and are written into the Fields only when a count
    ''' reaches 13 or when the loop ends.
    ''' </summary>
    Public Overrides Sub Calculate()
        Dim mRecordSize, i As Integer
        ' TDBuySETUP and TDSBuySETUP receive the rising nine-bar setup, TDSellSETUP and
        ' TDSSellSETUP the falling one, BuyCountDownH1 and CountClosebar the two countdowns, and
        ' BuyComboH1 and TDSellBuy1 the two combo counts.
        Dim TDSBuySETUP, TDSSellSETUP, TDBuySETUP, TDSellSETUP, VarH1, VarL1, VarC1, BuyComboH1, BuyCountDownH1, TDSellBuy1, CountClosebar As Field
        Dim sourceField As Field
        Dim currentDb As Database
        Dim rec As Recordset
        Dim Convering As Double
        Dim realHigh1, realLow1, range1 As Double
        Dim realHigh2, realLow2, range2 As Double
        ' ConveringBuy and ConveringSell remember the high-low range of an earlier setup on that
        ' side, with zero meaning none is remembered.
        Dim ConveringBuy, ConveringSell As Double
        Dim istdsellstup, istdbuystup, isTDBuysetup, isTDSellsetup, isRTDBuy, isRTDSell As Boolean
        Dim CountdownBuy, CountdownSell, ComboCountBuy, ComboCountSell As Integer
        Dim isTDB, isTDS, comboBarBuy, comboBarSell As Integer
        ' listCoundown and listCoundownSell hold the bars of the countdown in progress until they
        ' are written; listCounDown1 and listCounDownSell1 also keep bars already written, so the
        ' range test at the next setup can blank them again.
        Dim listCoundown As Dictionary(Of Integer, Integer), listCounDown1 As Dictionary(Of Integer, Integer)
        Dim listCoundownSell As Dictionary(Of Integer, Integer), listCounDownSell1 As Dictionary(Of Integer, Integer)
        Dim listComboBuy As Dictionary(Of Integer, Integer), listComboSell As Dictionary(Of Integer, Integer)

        ' The setup test reads closes back to i - 13, so 13 is the first bar index that can be
        ' evaluated.
        Dim startValue As Integer = 13

        Dim TDBuySETUPName As String = TD_BULL_STRING
        Dim TDSellSETUPName As String = TD_BEAR_STRING
        Dim TDSBuySETUPName As String = TD_BULL_SETUP_STRING
        Dim TDSSellSETUPName As String = TD_BEAR_SETUP_STRING

        Dim BuyCountDownH1Name As String = TD_COUNTDOWN_BUY
        Dim BuyComboH1Name, TDSellBuy1Name As String
        Dim CountClosebarName As String = TD_COUNTDOWN_SELL
        BuyComboH1Name = TD_COMBO_BUY

        TDSellBuy1Name = TD_COMBO_SELL

        ' Display names are rebuilt on every call as a dot, a name constant and getOptionalString.
        LineSeries.Item(0).DisplayName = String.Format(".{0} {1}", TDSellSETUPName, getOptionalString)
        LineSeries.Item(1).DisplayName = String.Format(".{0} {1}", TDBuySETUPName, getOptionalString)
        LineSeries.Item(2).DisplayName = String.Format(".{0} {1}", TDSSellSETUPName, getOptionalString)
        LineSeries.Item(3).DisplayName = String.Format(".{0} {1}", TDSBuySETUPName, getOptionalString)
        LineSeries.Item(4).DisplayName = String.Format(".{0} {1}", CountClosebarName, getOptionalString)
        LineSeries.Item(5).DisplayName = String.Format(".{0} {1}", BuyCountDownH1Name, getOptionalString)
        LineSeries.Item(6).DisplayName = String.Format(".{0} {1}", TDSellBuy1Name, getOptionalString)
        LineSeries.Item(7).DisplayName = String.Format(".{0} {1}", BuyComboH1Name, getOptionalString)


        ' High, Low and Close are fetched once, and every comparison below indexes them by bar
        ' number.
        mRecordSize = CInt(Db.GetRecordCount)
        currentDb = Db
        sourceField = Me.FieldSource
        VarH1 = GetFieldSource(SourceTypes.High)
        VarL1 = GetFieldSource(SourceTypes.Low)
        VarC1 = GetFieldSource(SourceTypes.Close)


        TDBuySETUP = Nothing
        TDSellSETUP = Nothing
        TDSBuySETUP = Nothing
        TDSSellSETUP = Nothing

        BuyCountDownH1 = Nothing
        CountClosebar = Nothing

        BuyComboH1 = Nothing
        TDSellBuy1 = Nothing


        Convering = 0
        ' With eight or fewer records nothing is calculated. With 9 to 13 records the loop below
        ' also runs zero times, because it cannot start before index 13; for example, 13 records
        ' give a loop from 13 to 12.
        If Not Disabled AndAlso mRecordSize > 8 Then
            ' In PartialRecords mode an existing Field is reused, and startValue moves to the last
            ' bar, so only the newest bar is evaluated. Otherwise a fresh Field of mRecordSize
            ' items is made. The same pattern repeats for all eight Fields.
            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(TDBuySETUPName) Then
                TDBuySETUP = CalculateFields(TDBuySETUPName)
                If mRecordSize <> TDBuySETUP.Items.Count Then
                    ' When the database has gained a record, one NULL_VALUE is appended so the
                    ' Field's item count lines up with the new last bar before it is written.
                    TDBuySETUP.Items.Add(CStr(NULL_VALUE))
                End If
                startValue = mRecordSize - 1
            Else
                TDBuySETUP = New Field(TDBuySETUPName, mRecordSize)
            End If


            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(TDSellSETUPName) Then
                TDSellSETUP = CalculateFields(TDSellSETUPName)
                If mRecordSize <> TDSellSETUP.Items.Count Then
                    TDSellSETUP.Items.Add(CStr(NULL_VALUE))
                End If
                startValue = mRecordSize - 1
            Else
                TDSellSETUP = New Field(TDSellSETUPName, mRecordSize)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(TDSBuySETUPName) Then
                TDSBuySETUP = CalculateFields(TDSBuySETUPName)
                If mRecordSize <> TDSBuySETUP.Items.Count Then
                    TDSBuySETUP.Items.Add(CStr(NULL_VALUE))
                End If
                startValue = mRecordSize - 1
            Else
                TDSBuySETUP = New Field(TDSBuySETUPName, mRecordSize)
            End If


            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(TDSSellSETUPName) Then
                TDSSellSETUP = CalculateFields(TDSSellSETUPName)
                If mRecordSize <> TDSSellSETUP.Items.Count Then
                    TDSSellSETUP.Items.Add(CStr(NULL_VALUE))
                End If
                startValue = mRecordSize - 1
            Else
                TDSSellSETUP = New Field(TDSSellSETUPName, mRecordSize)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BuyCountDownH1Name) Then
                BuyCountDownH1 = CalculateFields(BuyCountDownH1Name)
                If mRecordSize <> BuyCountDownH1.Items.Count Then
                    BuyCountDownH1.Items.Add(CStr(NULL_VALUE))
                End If
                startValue = mRecordSize - 1
            Else
                BuyCountDownH1 = New Field(BuyCountDownH1Name, mRecordSize)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(CountClosebarName) Then
                CountClosebar = CalculateFields(CountClosebarName)
                If mRecordSize <> CountClosebar.Items.Count Then
                    CountClosebar.Items.Add(CStr(NULL_VALUE))
                End If
                startValue = mRecordSize - 1
            Else
                CountClosebar = New Field(CountClosebarName, mRecordSize)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(BuyComboH1Name) Then
                BuyComboH1 = CalculateFields(BuyComboH1Name)
                If mRecordSize <> BuyComboH1.Items.Count Then
                    BuyComboH1.Items.Add(CStr(NULL_VALUE))
                End If
                startValue = mRecordSize - 1
            Else
                BuyComboH1 = New Field(BuyComboH1Name, mRecordSize)
            End If

            If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(TDSellBuy1Name) Then
                TDSellBuy1 = CalculateFields(TDSellBuy1Name)
                If mRecordSize <> TDSellBuy1.Items.Count Then
                    TDSellBuy1.Items.Add(CStr(NULL_VALUE))
                End If
                startValue = mRecordSize - 1
            Else
                TDSellBuy1 = New Field(TDSellBuy1Name, mRecordSize)
            End If

            ' Every counter, flag and dictionary starts empty on each call, including
            ' PartialRecords calls that evaluate only the last bar.
            isTDBuysetup = False
            listCoundown = New Dictionary(Of Integer, Integer)
            listCounDown1 = New Dictionary(Of Integer, Integer)
            CountdownBuy = 0
            istdbuystup = False
            isTDB = 0
            ConveringBuy = 0
            isTDSellsetup = False
            listCoundownSell = New Dictionary(Of Integer, Integer)
            listCounDownSell1 = New Dictionary(Of Integer, Integer)
            CountdownSell = 0
            istdsellstup = False
            isTDS = 0
            ConveringSell = 0
            isRTDBuy = False
            listComboBuy = New Dictionary(Of Integer, Integer)
            ComboCountBuy = 0
            comboBarBuy = 0
            isRTDSell = False
            listComboSell = New Dictionary(Of Integer, Integer)
            ComboCountSell = 0
            comboBarSell = 0

            ' Keeps the first evaluated bar at 13 or later so that the index i - 13 is never
            ' negative.
            If startValue < 13 Then startValue = 13
            For i = startValue To mRecordSize - 1
                ' Rising setup as coded: the close at i - 9 is not above the close at i - 13, and
                ' each of the nine closes from i - 8 to i is strictly above the close four bars
                ' before it. Example at i = 20: C(11) <= C(7), then C(12) > C(8) and so on through
                ' C(20) > C(16).
                If CDbl(VarC1.Items.Item(i - 9)) <= CDbl(VarC1.Items.Item(i - 13)) AndAlso CDbl(VarC1.Items.Item(i - 8)) > CDbl(VarC1.Items.Item(i - 12)) AndAlso CDbl(VarC1.Items.Item(i - 7)) > CDbl(VarC1.Items.Item(i - 11)) AndAlso CDbl(VarC1.Items.Item(i - 6)) > CDbl(VarC1.Items.Item(i - 10)) AndAlso CDbl(VarC1.Items.Item(i - 5)) > CDbl(VarC1.Items.Item(i - 9)) AndAlso _
                    CDbl(VarC1.Items.Item(i - 4)) > CDbl(VarC1.Items.Item(i - 8)) AndAlso CDbl(VarC1.Items.Item(i - 3)) > CDbl(VarC1.Items.Item(i - 7)) AndAlso CDbl(VarC1.Items.Item(i - 2)) > CDbl(VarC1.Items.Item(i - 6)) AndAlso CDbl(VarC1.Items.Item(i - 1)) > CDbl(VarC1.Items.Item(i - 5)) AndAlso CDbl(VarC1.Items.Item(i)) > CDbl(VarC1.Items.Item(i - 4)) Then
                    ' Both setup Fields get 9 at the completing bar only; the other bars keep
                    ' whatever the Field already held.
                    TDBuySETUP.SetValue(i, 9)
                    TDSBuySETUP.SetValue(i, 9)

                    isTDBuysetup = True
                    ' Highest high and lowest low over the ten bars from i - 9 to i. Zero is the
                    ' not-yet-set marker, so a bar whose value is exactly zero is replaced by the
                    ' next bar's value.
                    realHigh1 = 0
                    realLow1 = 0
                    For j = i - 9 To i
                        If realHigh1 = 0 Then
                            realHigh1 = CDbl(VarH1.Items.Item(j))

                        Else
                            If realHigh1 < CDbl(VarH1.Items.Item(j)) Then
                                realHigh1 = CDbl(VarH1.Items.Item(j))

                            End If
                        End If
                    Next
                    For j = i - 9 To i
                        If realLow1 = 0 Then
                            realLow1 = CDbl(VarL1.Items.Item(j))

                        Else
                            If realLow1 > CDbl(VarL1.Items.Item(j)) Then
                                realLow1 = CDbl(VarL1.Items.Item(j))

                            End If
                        End If
                    Next

                    range1 = realHigh1 - realLow1
                    ' A new setup whose range is at least the remembered range and at most 1.618
                    ' times it cancels the buy countdown. Bars recorded in listCounDown1 are
                    ' blanked in BuyCountDownH1 and counting restarts. Example: remembered 10, new
                    ' range 15 gives 15 / 10 = 1.5, so it cancels; a new range of 20 gives 2.0, so
                    ' it does not.
                    If ConveringBuy <> 0 AndAlso ConveringBuy <= range1 AndAlso range1 / ConveringBuy <= 1.618 Then
                        ConveringBuy = 0
                        For Each item1 As Integer In listCounDown1.Keys
                            BuyCountDownH1.Items(item1) = CStr(NULL_VALUE)
                        Next
                        listCounDown1.Clear()

                        listCounDownSell1.Clear()
                        isTDBuysetup = True
                        listCoundown.Clear()
                        CountdownBuy = 0
                        istdbuystup = False
                        isTDB = 0
                    Else
                        ' Otherwise earlier countdown bars can no longer be blanked, and
                        ' ConveringBuy toggles: it stores this range when empty and is cleared
                        ' when it already held one. In the 10 then 20 example, the next setup
                        ' therefore starts with no remembered range.
                        isTDBuysetup = True
                        listCounDown1.Clear()

                        listCounDownSell1.Clear()

                        If ConveringBuy = 0 Then
                            ConveringBuy = range1

                        Else
                            ConveringBuy = 0

                        End If
                    End If


                    ' A completed rising setup always arms the buy combo. Because isTDBuysetup is
                    ' True at this point, the sell countdown state and the remembered sell range
                    ' are always discarded.
                    isRTDBuy = True

                    If isTDBuysetup = True Then
                        isTDSellsetup = False
                        listCoundownSell.Clear()
                        listCounDown1.Clear()
                        listCounDownSell1.Clear()
                        CountdownSell = 0
                        istdsellstup = False
                        isTDS = 0
                        ConveringSell = 0

                    End If


                    ' The new setup abandons any sell combo in progress; its unwritten bars in
                    ' listComboSell are dropped and never reach TDSellBuy1.
                    If isRTDSell = True Then
                        isRTDSell = False
                        listComboSell.Clear()

                        ComboCountSell = 0
                        comboBarSell = 0
                    End If
                End If

                ' Mirror of the rising setup: the close at i - 9 is not below the close at i - 13,
                ' then nine closes are each strictly below the close four bars earlier. Both tests
                ' cannot pass on one bar, because C(i) cannot be both above and below C(i - 4).
                If CDbl(VarC1.Items.Item(i - 9)) >= CDbl(VarC1.Items.Item(i - 13)) AndAlso CDbl(VarC1.Items.Item(i - 8)) < CDbl(VarC1.Items.Item(i - 12)) AndAlso CDbl(VarC1.Items.Item(i - 7)) < CDbl(VarC1.Items.Item(i - 11)) AndAlso CDbl(VarC1.Items.Item(i - 6)) < CDbl(VarC1.Items.Item(i - 10)) AndAlso CDbl(VarC1.Items.Item(i - 5)) < CDbl(VarC1.Items.Item(i - 9)) AndAlso _
                    CDbl(VarC1.Items.Item(i - 4)) < CDbl(VarC1.Items.Item(i - 8)) AndAlso CDbl(VarC1.Items.Item(i - 3)) < CDbl(VarC1.Items.Item(i - 7)) AndAlso CDbl(VarC1.Items.Item(i - 2)) < CDbl(VarC1.Items.Item(i - 6)) AndAlso CDbl(VarC1.Items.Item(i - 1)) < CDbl(VarC1.Items.Item(i - 5)) AndAlso CDbl(VarC1.Items.Item(i)) < CDbl(VarC1.Items.Item(i - 4)) Then
                    TDSellSETUP.SetValue(i, 9)
                    TDSSellSETUP.SetValue(i, 9)

                    isTDSellsetup = True
                    realHigh2 = 0
                    realLow2 = 0
                    ' Same ten-bar range as the rising side, held separately in realHigh2 and
                    ' realLow2.
                    For j = i - 9 To i
                        If realHigh2 = 0 Then
                            realHigh2 = CDbl(VarH1.Items.Item(j))

                        Else
                            If realHigh2 < CDbl(VarH1.Items.Item(j)) Then
                                realHigh2 = CDbl(VarH1.Items.Item(j))

                            End If
                        End If
                    Next
                    For j = i - 9 To i
                        If realLow2 = 0 Then
                            realLow2 = CDbl(VarL1.Items.Item(j))

                        Else
                            If realLow2 > CDbl(VarL1.Items.Item(j)) Then
                                realLow2 = CDbl(VarL1.Items.Item(j))

                            End If
                        End If
                    Next

                    range2 = realHigh2 - realLow2

                    ' Same cancel rule as the rising side, tested against ConveringSell;
                    ' cancelling blanks CountClosebar at the bars in listCounDownSell1.
                    If ConveringSell <> 0 AndAlso ConveringSell <= range2 AndAlso range2 / ConveringSell <= 1.618 Then

                        ConveringSell = 0
                        For Each item1 As Integer In listCounDownSell1.Keys
                            CountClosebar.Items(item1) = CStr(NULL_VALUE)
                        Next
                        listCounDown1.Clear()

                        listCounDownSell1.Clear()
                        isTDSellsetup = True
                        listCoundownSell.Clear()

                        CountdownSell = 0
                        istdsellstup = False

                        isTDS = 0
                    Else
                        isTDSellsetup = True
                        listCounDown1.Clear()

                        listCounDownSell1.Clear()


                        ' Unlike the rising side, the remembered sell range is simply replaced by
                        ' the latest range and never toggles back to zero here.
                        ConveringSell = range2

                    End If


                    isRTDSell = True

                    ' Arms the sell combo and discards buy countdown progress and the remembered
                    ' buy range.
                    If isTDSellsetup = True Then
                        isTDBuysetup = False
                        listCoundown.Clear()

                        listCounDown1.Clear()
                        listCounDownSell1.Clear()
                        CountdownBuy = 0
                        istdbuystup = False

                        isTDB = 0
                        ConveringBuy = 0
                    End If

                    ' Drops unfinished buy combo bars held in listComboBuy, so they are never
                    ' written to BuyComboH1.
                    If isRTDBuy = True Then
                        isRTDBuy = False
                        listComboBuy.Clear()

                        ComboCountBuy = 0
                        comboBarBuy = 0

                    End If


                End If

                ' The buy countdown runs only while a rising setup is armed and series 4 is not
                ' hidden; when that series is hidden, BuyCountDownH1 keeps its initial values. A
                ' bar counts when its close is at or above the high two bars back.
                If isTDBuysetup AndAlso LineSeries(4).DisplayType <> LineSerie.LineSerieTypes.Hide Then

                    If CDbl(VarC1.Items.Item(i)) >= CDbl(VarH1.Items.Item(i - 2)) Then

                        ' The count never passes 13; once it is there, each further qualifying bar
                        ' retests the condition below.
                        If CountdownBuy < 13 Then CountdownBuy = CountdownBuy + 1

                        If CountdownBuy = 13 Then

                            If Not istdbuystup Then
                                istdbuystup = True
                            End If

                            ' Count 13 is accepted only if this bar's high reaches the close of
                            ' the bar counted 8th (isTDB). Acceptance writes every pending bar
                            ' with its count into BuyCountDownH1 and disarms the countdown until
                            ' the next setup. listCounDown1 keeps those bars, so a following
                            ' cancelling setup can still blank them.
                            If CDbl(VarH1.Items.Item(i)) >= CDbl(VarC1.Items.Item(isTDB)) Then

                                listCoundown.Add(i, CountdownBuy)
                                listCounDown1.Add(i, CountdownBuy)


                                isTDBuysetup = False

                                For Each item As Integer In listCoundown.Keys
                                    BuyCountDownH1.Items(item) = CStr(listCoundown(item))
                                Next
                                listCoundown.Clear()

                                CountdownBuy = 0
                                istdbuystup = False
                                isTDB = 0
                            Else
                                ' A bar that fails this test is recorded as 99, and that value is
                                ' what BuyCountDownH1 shows once the countdown is written out.
                                listCoundown.Add(i, 99)
                                listCounDown1.Add(i, 99)

                            End If

                        Else
                            ' isTDB remembers the bar index of count 8 for the test at 13. Counts
                            ' rise one at a time, so every countdown that reaches 13 has set it.
                            If CountdownBuy = 8 Then

                                isTDB = i
                            End If
                            listCoundown.Add(i, CountdownBuy)

                            listCounDown1.Add(i, CountdownBuy)
                        End If
                    End If
                End If

                ' Sell countdown mirror, gated by series 5: a bar counts when its close is at or
                ' below the low two bars back. Count 13 is accepted when that bar's low reaches
                ' the close of the 8th counted bar (isTDS), and the results go to CountClosebar.
                If isTDSellsetup AndAlso LineSeries(5).DisplayType <> LineSerie.LineSerieTypes.Hide Then

                    If CDbl(VarC1.Items.Item(i)) <= CDbl(VarL1.Items.Item(i - 2)) Then
                        If CountdownSell < 13 Then CountdownSell = CountdownSell + 1

                        If CountdownSell = 13 Then

                            If Not istdsellstup Then
                                istdsellstup = True
                            End If

                            If CDbl(VarL1.Items.Item(i)) <= CDbl(VarC1.Items.Item(isTDS)) Then
                                listCoundownSell.Add(i, CountdownSell)
                                listCounDownSell1.Add(i, CountdownSell)

                                isTDSellsetup = False
                                For Each item As Integer In listCoundownSell.Keys
                                    CountClosebar.Items(item) = CStr(listCoundownSell(item))
                                Next
                                listCoundownSell.Clear()
                                CountdownSell = 0
                                istdsellstup = False
                                isTDS = 0
                            Else
                                ' As on the buy side, a bar that fails the test is kept as 99
                                ' while the count stays at 13.
                                listCoundownSell.Add(i, 99)
                                listCounDownSell1.Add(i, 99)

                            End If
                        Else
                            If CountdownSell = 8 Then

                                isTDS = i
                            End If


                            listCoundownSell.Add(i, CountdownSell)
                            listCounDownSell1.Add(i, CountdownSell)
                        End If
                    End If
                End If

                ' The buy combo, gated by series 6, judges bar i - 8 rather than bar i, so on the
                ' bar that completes a setup it starts at the first of the nine setup bars. A bar
                ' counts when its close is at or above the high two bars before it, its high is at
                ' or above the previous high and its close is above the previous close.
                If isRTDBuy AndAlso LineSeries(6).DisplayType <> LineSerie.LineSerieTypes.Hide Then
                    If CDbl(VarC1.Items.Item(i - 8)) >= CDbl(VarH1.Items.Item(i - 10)) AndAlso CDbl(VarH1.Items.Item(i - 8)) >= CDbl(VarH1.Items.Item(i - 9)) AndAlso CDbl(VarC1.Items.Item(i - 8)) > CDbl(VarC1.Items.Item(i - 9)) Then
                        ' After the first counted bar, each new bar must also close above the last
                        ' counted combo bar (comboBarBuy), where zero means none yet. Example: if
                        ' the last counted bar closed at 50, a bar closing at 50 is skipped even
                        ' when the other tests pass.
                        If comboBarBuy = 0 OrElse CDbl(VarC1.Items.Item(i - 8)) > CDbl(VarC1.Items.Item(comboBarBuy)) Then
                            If ComboCountBuy < 13 Then ComboCountBuy = ComboCountBuy + 1
                            ' At 13 the pending bars are written to BuyComboH1, and the combo
                            ' stays disarmed until the next rising setup.
                            If ComboCountBuy = 13 Then
                                listComboBuy.Add(i - 8, ComboCountBuy)

                                isRTDBuy = False

                                For Each item As Integer In listComboBuy.Keys
                                    BuyComboH1.Items(item) = CStr(listComboBuy(item))
                                Next

                                listComboBuy.Clear()
                                ComboCountBuy = 0
                                comboBarBuy = 0
                            Else
                                comboBarBuy = i - 8
                                listComboBuy.Add(i - 8, ComboCountBuy)

                            End If
                        End If
                    End If
                End If

                ' Sell combo mirror on bar i - 8, gated by series 7: its close is at or below the
                ' low two bars earlier, its low at or below the previous low and its close below
                ' the previous close. Each later bar must also close below the last counted one,
                ' and the results go to TDSellBuy1.
                If isRTDSell AndAlso LineSeries(7).DisplayType <> LineSerie.LineSerieTypes.Hide Then
                    If CDbl(VarC1.Items.Item(i - 8)) <= CDbl(VarL1.Items.Item(i - 10)) AndAlso CDbl(VarL1.Items.Item(i - 8)) <= CDbl(VarL1.Items.Item(i - 9)) AndAlso CDbl(VarC1.Items.Item(i - 8)) < CDbl(VarC1.Items.Item(i - 9)) Then
                        If comboBarSell = 0 OrElse CDbl(VarC1.Items.Item(i - 8)) < CDbl(VarC1.Items.Item(comboBarSell)) Then
                            If ComboCountSell <= 13 Then ComboCountSell = ComboCountSell + 1
                            If ComboCountSell = 13 Then
                                listComboSell.Add(i - 8, ComboCountSell)

                                isRTDSell = False

                                For Each item As Integer In listComboSell.Keys
                                    TDSellBuy1.Items(item) = CStr(listComboSell(item))
                                Next
                                listComboSell.Clear()
                                ComboCountSell = 0
                                comboBarSell = 0
                            Else
                                comboBarSell = i - 8
                                listComboSell.Add(i - 8, ComboCountSell)

                            End If
                        End If
                    End If
                End If


            Next
            ' Counts still in progress when the bars run out are written as they stand, so a chart
            ' can show a partial countdown such as 1 to 7 with no 13.
            If listCoundown.Count > 0 Then

                For Each item As Integer In listCoundown.Keys

                    BuyCountDownH1.Items(item) = CStr(listCoundown(item))
                Next

                isTDBuysetup = False
                listCoundown.Clear()

                CountdownBuy = 0
                istdbuystup = False
                isTDB = 0
            End If


            ' Same write-out for an unfinished sell countdown, including any 99 entries.
            If listCoundownSell.Count > 0 Then

                For Each item As Integer In listCoundownSell.Keys
                    CountClosebar.Items(item) = CStr(listCoundownSell(item))
                Next

                isTDSellsetup = False
                listCoundownSell.Clear()

                CountdownSell = 0
                istdsellstup = False
                isTDS = 0
            End If
            ' Same write-out for unfinished buy and sell combo counts.
            If listComboBuy.Count > 0 Then
                For Each item As Integer In listComboBuy.Keys
                    BuyComboH1.Items(item) = CStr(listComboBuy(item))
                Next

                isRTDBuy = False
                listComboBuy.Clear()
                ComboCountBuy = 0
                comboBarBuy = 0
            End If
            If listComboSell.Count > 0 Then

                For Each item As Integer In listComboSell.Keys
                    TDSellBuy1.Items(item) = CStr(listComboSell(item))

                Next
                isRTDSell = False
                listComboSell.Clear()
                ComboCountSell = 0
                comboBarSell = 0

            End If

        End If

        ' The previous Result is disposed before a new Recordset holding the eight Fields replaces
        ' it.
        If Not Result Is Nothing Then Result.Dispose()

        rec = New Recordset
        rec.AddField(TDBuySETUP)
        rec.AddField(TDSellSETUP)
        rec.AddField(TDSBuySETUP)
        rec.AddField(TDSSellSETUP)

        rec.AddField(BuyCountDownH1)
        rec.AddField(CountClosebar)

        rec.AddField(BuyComboH1)
        rec.AddField(TDSellBuy1)



        UpdateFiledInfo(TDBuySETUP)
        UpdateFiledInfo(TDSellSETUP)
        UpdateFiledInfo(TDSSellSETUP)
        UpdateFiledInfo(TDSBuySETUP)
        UpdateFiledInfo(BuyCountDownH1)
        UpdateFiledInfo(CountClosebar)
        UpdateFiledInfo(BuyComboH1)
        UpdateFiledInfo(TDSellBuy1)

        ' Each Field is stored under its name so that the next PartialRecords call finds it with
        ' ContainsKey and extends it instead of recalculating every bar.
        If CalculateFields.ContainsKey(TDBuySETUPName) Then
            CalculateFields(TDBuySETUPName) = TDBuySETUP
        Else
            CalculateFields.Add(TDBuySETUPName, TDBuySETUP)
        End If
        If CalculateFields.ContainsKey(TDSellSETUPName) Then
            CalculateFields(TDSellSETUPName) = TDSellSETUP
        Else
            CalculateFields.Add(TDSellSETUPName, TDSellSETUP)
        End If
        If CalculateFields.ContainsKey(TDSBuySETUPName) Then
            CalculateFields(TDSBuySETUPName) = TDSBuySETUP
        Else
            CalculateFields.Add(TDSBuySETUPName, TDSBuySETUP)
        End If

        If CalculateFields.ContainsKey(TDSSellSETUPName) Then
            CalculateFields(TDSSellSETUPName) = TDSSellSETUP
        Else
            CalculateFields.Add(TDSSellSETUPName, TDSSellSETUP)
        End If

        If CalculateFields.ContainsKey(BuyCountDownH1Name) Then
            CalculateFields(BuyCountDownH1Name) = BuyCountDownH1
        Else
            CalculateFields.Add(BuyCountDownH1Name, BuyCountDownH1)
        End If
        If CalculateFields.ContainsKey(CountClosebarName) Then
            CalculateFields(CountClosebarName) = CountClosebar
        Else
            CalculateFields.Add(CountClosebarName, CountClosebar)
        End If
        If CalculateFields.ContainsKey(BuyComboH1Name) Then
            CalculateFields(BuyComboH1Name) = BuyComboH1
        Else
            CalculateFields.Add(BuyComboH1Name, BuyComboH1)
        End If

        If CalculateFields.ContainsKey(TDSellBuy1Name) Then
            CalculateFields(TDSellBuy1Name) = TDSellBuy1
        Else
            CalculateFields.Add(TDSellBuy1Name, TDSellBuy1)
        End If



        Result = rec


    End Sub

End Class
