' Computes three band-style overlays as subclasses of Technical: the Alligator, Bollinger Bands
' and Bollinger %B. Each Calculate reads price data from Db, builds or reuses helper technicals
' (moving averages from Technical.GetMovingTechnical, and a TechnicalSTD for the two Bollinger
' classes), then derives its output fields record by record. Helpers and fields are cached by name
' in CalculateTechnicals and CalculateFields, so a later call in PartialRecords mode can reuse
' them, grow them by one NULL_VALUE slot and recompute only the newest record. Every Calculate
' disposes the previous Result, stores the fresh fields, rewinds Db with MoveFirst and assigns
' Result last.
Imports System.Drawing

''' <summary>
''' Technical - Alligator
''' </summary>
Public Class TechnicalALG
    Inherits Technical

#Region "Constants"
    ''' <summary>
    ''' Each name serves as the series label, the helper key in CalculateTechnicals, the name of the
    ''' helper's result field and the CalculateFields key, so renaming one changes all four uses.
    ''' </summary>
    Private Const JEW_STRING As String = "JAWS"
    Private Const TEETH_STRING As String = "TEETH"
    Private Const LIPS_STRING As String = "LIPS"
#End Region

#Region "Constructors"
    ''' <summary>
    ''' No parameters are added, so the periods 13, 8 and 5 used in Calculate are fixed; Calculate
    ''' addresses the series by index, and their order Jaw, Teeth, Lips matches the order of fields
    ''' in Result.
    ''' </summary>
    Public Sub New()
        Me.Name = "Alligator"
        Me.Symbol = "ALG"
        Me.Group = GroupTypes.Band
        Me.MAType = MATypes.SimpleSmooth
        Me.Source = SourceTypes.Close

        Dim JawSerie As New LineSerie(JEW_STRING, ColorTranslator.FromHtml("#3366FF"))
        Me.LineSeries.Add(JawSerie)

        Dim TeethSerie As New LineSerie(TEETH_STRING, ColorTranslator.FromHtml("#FF0000"))
        Me.LineSeries.Add(TeethSerie)

        Dim LipsSerie As New LineSerie(LIPS_STRING, ColorTranslator.FromHtml("#00DF00"))
        Me.LineSeries.Add(LipsSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = True
        Me.CreateOnActivePanel = True
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True
        Me.Description = "The Alligator indicator can be described as a compass to keep you trading in the right direction. It is a combination of three Smoothed Moving Averages at the mid price, referred to as the Alligator's Jaw (blue), the Alligator's Teeth (red) and the Alligator's Lips (green)."
        Me.UsingPRSTFEX = True
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub
#End Region

#Region "Implementation"
    Public Overrides Sub Calculate()
        'Setup Series
        Dim JAW_STRING As String = JEW_STRING
        Dim TEETH_FIELD As String = TEETH_STRING
        Dim LIPS_FIELD As String = LIPS_STRING
        ' The periods in these labels are hard-coded and separate from the values passed to the
        ' helpers below, so a change to one does not update the other.
        LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", JEW_STRING, GlobalFunctions.GetStringShortSource(FieldSource.Fieldname), 13, Me.getOptionalString)
        LineSeries(1).DisplayName = String.Format(".{0}({1},{2}) {3}", TEETH_STRING, GlobalFunctions.GetStringShortSource(FieldSource.Fieldname), 8, Me.getOptionalString)
        LineSeries(2).DisplayName = String.Format(".{0}({1},{2}) {3}", LIPS_STRING, GlobalFunctions.GetStringShortSource(FieldSource.Fieldname), 5, Me.getOptionalString)

        'Get some common variables
        Dim RecordCount As Integer = Db.GetRecordCount
        Dim Db1 As Database = Me.Db
        Dim f1 As Field = Me.FieldSource
        Dim curValue As Double = 0
        ' The Alligator input is the mid price built from the High and Low fields of Rs, not
        ' FieldSource; f1 is used only by the partial branches below.
        Dim f2 As Field = Me.Rs.GetField("High")
        Dim f3 As Field = Me.Rs.GetField("Low")
        Dim AverageField As Field = Nothing
        Dim TeethField As Field = Nothing
        Dim JawsField As Field = Nothing
        Dim LipsField As Field = Nothing

        'Calculate only if is not Disabled
        If Not Disabled Then

            Dim index As Integer
            Dim startRecord As Integer
            ' In PartialRecords mode with a cached avg field, that field is reused and grown by
            ' one NULL_VALUE slot when a new record has arrived, so its length matches RecordCount
            ' again and only the last index is recomputed; otherwise startRecord keeps its default
            ' 0 and a fresh field of RecordCount slots is filled.
            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey("avg") Then
                AverageField = Me.CalculateFields("avg")
                If RecordCount <> AverageField.Items.Count Then AverageField.Items.Add(Technical.NULL_VALUE)
                startRecord = RecordCount - 1
            Else
                AverageField = New Field("avg", RecordCount)
            End If

            ' With RecordCount 0 the range 0 to -1 runs no iterations.
            For index = startRecord To RecordCount - 1
                ' Mid price example: High 12 and Low 10 give (12 + 10) / 2 = 11.
                curValue = (f2.GetValue(index) + f3.GetValue(index)) / 2

                ' A NULL result is folded to 0 so the test below skips the record, leaving that
                ' slot of AverageField unwritten; a genuine mid price of 0 is skipped the same
                ' way.
                If curValue = Technical.NULL_VALUE Then curValue = 0

                'For the initial values setting the value
                'to Null. This is when using mov averages
                Dim value As Double = curValue

                If curValue <> 0 AndAlso curValue <> Technical.NULL_VALUE Then
                    If value = Technical.NULL_VALUE Then
                        AverageField.SetValue(index, Technical.NULL_VALUE)
                    Else
                        AverageField.SetValue(index, value)
                    End If
                End If
            Next

            Dim LipsTech As Technical = Nothing
            ' Setting AllRecords here makes every PartialRecords test below false, so each line is
            ' rebuilt from the whole AverageField through GetMovingTechnical; the setting also
            ' stays on the indicator, so the next call's avg check at the top fails too unless
            ' something sets the mode again.
            Me.CalculateMode = Technical.CalculationModes.AllRecords
            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey(LIPS_FIELD) Then
                LipsTech = Me.CalculateTechnicals(LIPS_FIELD)
                LipsTech.CalculateMode = Technical.CalculationModes.PartialRecords
                LipsTech.Db = Me.Db
                LipsTech.Parameters(0).Value = 5
                LipsTech.Parameters(1).Value = 3
                LipsTech.CustomFieldSource = f1
                LipsTech.Calculate()
            Else
                ' Lips uses period 5 and a last argument of 3. These are the same values the
                ' partial branch writes into Parameters(0) and Parameters(1).
                LipsTech = Technical.GetMovingTechnical(Me.MAType, Me.Db, AverageField, 5, 0.65, New Field(LIPS_FIELD), Decimal.Zero, Me.CalculateMode, False, False, 3)
                ' Storing the helper under the line's name, replacing any earlier one, keeps one
                ' entry per key for a later partial call to find.
                If Me.CalculateTechnicals.ContainsKey(LIPS_FIELD) Then
                    Me.CalculateTechnicals(LIPS_FIELD) = LipsTech
                Else
                    Me.CalculateTechnicals.Add(LIPS_FIELD, LipsTech)
                End If
            End If
            ' The line is read back from the helper's Result by the name of the Field handed to
            ' GetMovingTechnical, so both names must match.
            LipsField = LipsTech.Result.GetField(LIPS_FIELD)

            Dim JawsTech As Technical = Nothing
            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey(JAW_STRING) Then
                JawsTech = Me.CalculateTechnicals(JAW_STRING)
                JawsTech.CalculateMode = Technical.CalculationModes.PartialRecords
                JawsTech.Db = Me.Db
                JawsTech.Parameters(0).Value = 13
                JawsTech.Parameters(1).Value = 8
                JawsTech.CustomFieldSource = f1
                JawsTech.Calculate()
            Else
                ' Jaw uses period 13 with 8 as the final argument, the same pair the partial
                ' branch writes into Parameters(0) and Parameters(1).
                JawsTech = Technical.GetMovingTechnical(Me.MAType, Me.Db, AverageField, 13, 0.65, New Field(JAW_STRING), Decimal.Zero, Me.CalculateMode, False, False, 8)
                If Me.CalculateTechnicals.ContainsKey(JAW_STRING) Then
                    Me.CalculateTechnicals(JAW_STRING) = JawsTech
                Else
                    Me.CalculateTechnicals.Add(JAW_STRING, JawsTech)
                End If
            End If
            JawsField = JawsTech.Result.GetField(JAW_STRING)

            Dim TeethTech As Technical = Nothing
            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey(TEETH_FIELD) Then
                TeethTech = Me.CalculateTechnicals(TEETH_FIELD)
                TeethTech.CalculateMode = Technical.CalculationModes.PartialRecords
                TeethTech.Db = Me.Db
                TeethTech.Parameters(0).Value = 8
                TeethTech.Parameters(1).Value = 5
                TeethTech.CustomFieldSource = f1
                TeethTech.Calculate()
            Else
                ' Teeth uses period 8 with 5 as the final argument, matching its partial branch.
                TeethTech = Technical.GetMovingTechnical(Me.MAType, Me.Db, AverageField, 8, 0.65, New Field(TEETH_FIELD), Decimal.Zero, Me.CalculateMode, False, False, 5)
                If Me.CalculateTechnicals.ContainsKey(TEETH_FIELD) Then
                    Me.CalculateTechnicals(TEETH_FIELD) = TeethTech
                Else
                    Me.CalculateTechnicals.Add(TEETH_FIELD, TeethTech)
                End If
            End If
            TeethField = TeethTech.Result.GetField(TEETH_FIELD)

        End If ' If not Disabled then

        ' The old Result is disposed before it is replaced by the new Recordset.
        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If
        ' Fields are added Jaw, Teeth, Lips to line up with LineSeries(0) to LineSeries(2).
        Dim Rs As New Recordset
        Rs.AddField(JawsField)
        Rs.AddField(TeethField)
        Rs.AddField(LipsField)

        Me.UpdateFiledInfo(JawsField)
        Me.UpdateFiledInfo(TeethField)
        Me.UpdateFiledInfo(LipsField)

        ' Caching avg lets a PartialRecords call reuse the mid-price field and fill only its
        ' newest slot.
        If Me.CalculateFields.ContainsKey("avg") Then
            Me.CalculateFields("avg") = AverageField
        Else
            Me.CalculateFields.Add("avg", AverageField)
        End If

        If Me.CalculateFields.ContainsKey(JAW_STRING) Then
            Me.CalculateFields(JAW_STRING) = JawsField
        Else
            Me.CalculateFields.Add(JAW_STRING, JawsField)
        End If

        If Me.CalculateFields.ContainsKey(TEETH_FIELD) Then
            Me.CalculateFields(TEETH_FIELD) = TeethField
        Else
            Me.CalculateFields.Add(TEETH_FIELD, TeethField)
        End If

        If Me.CalculateFields.ContainsKey(LIPS_FIELD) Then
            Me.CalculateFields(LIPS_FIELD) = LipsField
        Else
            Me.CalculateFields.Add(LIPS_FIELD, LipsField)
        End If

        ' Leaves Db at the first record once the calculation is done, before the new Result is
        ' published.
        Db1.MoveFirst()
        Me.Result = Rs
    End Sub
#End Region
End Class

''' <summary>
''' Technical - Bollinger
''' </summary>
Public Class TechnicalBB
    Inherits Technical

#Region "Constants"
    ''' <summary>
    ''' Besides naming the output fields, each string is the CalculateFields key used to find the
    ''' field again on a partial call; BB.Avg also names the average helper's output, which
    ''' Calculate reads back by that name.
    ''' </summary>
    Private Const BB_TOP_STRING As String = "BB.Top"
    Private Const BB_BOTTOM_STRING As String = "BB.Btm"
    Private Const BB_MEDIAN_STRING As String = "BB.Avg"
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Calculate addresses LineSeries by index, so the order Top, Avg, Bottom here must match the
    ''' order fields are added to Result.
    ''' </summary>
    Public Sub New()
        Me.Name = "Bollinger"
        Me.Symbol = "BB"
        Me.Group = GroupTypes.Band
        Me.MAType = MATypes.Simple
        Me.Source = SourceTypes.Close

        ' Calculate reads the parameters by position as Parameters(0) and Parameters(1), so the
        ' order they are added in matters.
        Dim periods As New Parameter("Periods", 20, 65500, 1, 1)
        Me.Parameters.Add(periods)

        Dim std As New Parameter("Standard Deviations", 2, 100, 0.01F, 0.01F)
        Me.Parameters.Add(std)

        Dim TopLSerie As New LineSerie(BB_TOP_STRING, ColorTranslator.FromHtml("#FFAAC0"))
        Me.LineSeries.Add(TopLSerie)

        Dim MidLSerie As New LineSerie(BB_MEDIAN_STRING, ColorTranslator.FromHtml("#FFFFC0"))
        Me.LineSeries.Add(MidLSerie)

        Dim BottomLSerie As New LineSerie(BB_BOTTOM_STRING, ColorTranslator.FromHtml("#FFC0C0"))
        Me.LineSeries.Add(BottomLSerie)

        Me.LineSize = LineSizes.Thin
        Me.CreateOnDefaultPanel = True
        Me.CreateOnActivePanel = True
        Me.SupportOverlays = True
        Me.isOverlaysOnly = True
        Me.Description = "Bollinger Bands are similar in comparison to moving average envelopes. Bollinger Bands are calculated using standard deviations instead of shifting bands by a fixed percentage."
        Me.UsingPRSTFEX = True
        Me.exceptUsing = False
        Me.isSignal = True
    End Sub
#End Region

#Region "Implementation"
    Public Overrides Sub Calculate()
        'Init Variables
        Dim periods As Single = Me.Parameters(0).Value
        ' Both values are read as Single; periods is later converted implicitly to Integer, which
        ' rounds any fraction.
        Dim devs As Single = Me.Parameters(1).Value

        'Setup Series
        Dim TOP_STRING As String = BB_TOP_STRING
        Dim AVG_STRING As String = BB_MEDIAN_STRING
        Dim BOTTOM_STRING As String = BB_BOTTOM_STRING

        Me.LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", BB_TOP_STRING, GlobalFunctions.GetStringShortSource(FieldSource.Fieldname), periods, Me.getOptionalString)
        Me.LineSeries(1).DisplayName = String.Format(".{0}({1},{2}) {3}", BB_MEDIAN_STRING, GlobalFunctions.GetStringShortSource(FieldSource.Fieldname), periods, Me.getOptionalString)
        Me.LineSeries(2).DisplayName = String.Format(".{0}({1},{2}) {3}", BB_BOTTOM_STRING, GlobalFunctions.GetStringShortSource(FieldSource.Fieldname), periods, Me.getOptionalString)

        'Get some common variables
        Dim RecordCount As Integer = Db.GetRecordCount
        Dim Db1 As Database = Me.Db
        Dim f1 As Field = Me.FieldSource
        Dim UpField As Field = Nothing
        Dim DownField As Field = Nothing
        Dim AverageField As Field = Nothing

        'Calculate only if is not Disabled
        If Not Disabled Then

            Dim avrTech As Technical = Nothing
            ' A cached average helper is recalculated with only Db, mode and source updated; its
            ' own periods are left as built, so a new Periods value reaches the average only
            ' through the AllRecords branch.
            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving") Then
                avrTech = Me.CalculateTechnicals("Moving")
                avrTech.CalculateMode = Technical.CalculationModes.PartialRecords
                avrTech.Db = Me.Db
                avrTech.CustomFieldSource = f1
                avrTech.Calculate()
            Else
                ' In AllRecords mode, or when nothing is cached, a new average of f1 over periods
                ' is built into a field named BB.Avg and cached under Moving.
                avrTech = Technical.GetMovingTechnical(Me.MAType, Me.Db, f1, periods, 0.65, New Field(AVG_STRING), Decimal.Zero, Me.CalculateMode, False, False, 0)
                If Me.CalculateTechnicals.ContainsKey("Moving") Then
                    Me.CalculateTechnicals("Moving") = avrTech
                Else
                    Me.CalculateTechnicals.Add("Moving", avrTech)
                End If
            End If
            Dim avrRs As Recordset = avrTech.Result

            ' With 20 periods this positions Db at index 19, the 20th record.
            Dim Index As Integer = periods - 1
            Db1.SetPosition(Index)

            Dim curValue As Double
            Dim avgValue As Double = 0
            Dim f2 As Field = avrRs.GetField(AVG_STRING)

            Me.isNotNullResult = False

            Dim stdTech As Technical
            ' Unlike the average, the STD helper always receives the current periods, devs, MAType
            ' and mode before it calculates, so parameter changes reach it on every call.
            If Me.CalculateTechnicals.ContainsKey("STD") Then stdTech = Me.CalculateTechnicals("STD") Else stdTech = New TechnicalSTD()
            With stdTech
                .Db = Me.Db
                .CustomFieldSource = f1
                .MAType = Me.MAType
                .Parameters(0).Value = periods
                .Parameters(1).Value = devs
                .CalculateMode = Me.CalculateMode
                .Calculate()
            End With

            If Me.CalculateTechnicals.ContainsKey("STD") Then
                Me.CalculateTechnicals("STD") = stdTech
            Else
                Me.CalculateTechnicals.Add("STD", stdTech)
            End If
            ' devs reaches the bands only through this helper's Parameters(1); the loop below adds
            ' f3 without scaling it.
            Dim f3 As Field = stdTech.Result.Fields(0)

            ' A full pass starts where GetStartRecord places it on the average field; a partial
            ' pass covers only the newest record, and each cached-field block below sets that same
            ' RecordCount - 1.
            If Me.CalculateMode = Technical.CalculationModes.AllRecords Then
                Index = Me.GetStartRecord(f2)
            Else
                ' in case of partial records management
                Index = RecordCount - 1
            End If

            ' A cached band field is grown by one NULL_VALUE slot when RecordCount has moved past
            ' its item count, so writing the last index matches a field of RecordCount items.
            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(TOP_STRING) Then
                UpField = Me.CalculateFields(TOP_STRING)
                If RecordCount <> UpField.Items.Count Then UpField.Items.Add(Technical.NULL_VALUE)
                Index = RecordCount - 1
            Else
                UpField = New Field(TOP_STRING, RecordCount)
            End If

            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(BOTTOM_STRING) Then
                DownField = Me.CalculateFields(BOTTOM_STRING)
                If RecordCount <> DownField.Items.Count Then DownField.Items.Add(Technical.NULL_VALUE)
                Index = RecordCount - 1
            Else
                DownField = New Field(BOTTOM_STRING, RecordCount)
            End If

            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(AVG_STRING) Then
                AverageField = Me.CalculateFields(AVG_STRING)
                If RecordCount <> AverageField.Items.Count Then AverageField.Items.Add(Technical.NULL_VALUE)
                Index = RecordCount - 1
            Else
                AverageField = New Field(AVG_STRING, RecordCount)
            End If

            ' Worked example: an average of 100 and an STD value of 4 give Top 104 and Bottom 96.
            For A As Integer = Index To RecordCount - 1
                avgValue = f2.GetValue(A)

                ' A NULL average is folded to 0 so the test below skips the record, leaving its
                ' band slots unchanged.
                If avgValue = Technical.NULL_VALUE Then avgValue = 0

                curValue = f3.GetValue(A)

                If avgValue <> 0 AndAlso avgValue <> Technical.NULL_VALUE Then

                    ' When the STD value is NULL, the average slot is also set to NULL_VALUE, so
                    ' all three outputs hold NULL_VALUE for that record; f2 belongs to the average
                    ' helper's Result, so that helper's data changes too.
                    If curValue = Technical.NULL_VALUE Then
                        f2.SetValue(A, Technical.NULL_VALUE)
                        UpField.SetValue(A, Technical.NULL_VALUE)
                        DownField.SetValue(A, Technical.NULL_VALUE)
                    Else
                        UpField.SetValue(A, avgValue + curValue)
                        DownField.SetValue(A, avgValue - curValue)
                    End If
                End If
            Next

            ' The Avg output is the helper's own field f2, so the AverageField created or reused
            ' above is replaced and f2 is what gets cached under BB.Avg.
            AverageField = f2
        End If

        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If
        ' Fields are added Top, Avg, Bottom to line up with LineSeries(0) to LineSeries(2).
        Dim Rs As New Recordset
        Rs.AddField(UpField)
        Rs.AddField(AverageField)
        Rs.AddField(DownField)

        Me.UpdateFiledInfo(UpField)
        Me.UpdateFiledInfo(AverageField)
        Me.UpdateFiledInfo(DownField)

        ' Caching the bands under their names lets the next PartialRecords call extend them
        ' instead of rebuilding them.
        If Me.CalculateFields.ContainsKey(TOP_STRING) Then
            Me.CalculateFields(TOP_STRING) = UpField
        Else
            Me.CalculateFields.Add(TOP_STRING, UpField)
        End If

        If Me.CalculateFields.ContainsKey(AVG_STRING) Then
            Me.CalculateFields(AVG_STRING) = AverageField
        Else
            Me.CalculateFields.Add(AVG_STRING, AverageField)
        End If

        If Me.CalculateFields.ContainsKey(BOTTOM_STRING) Then
            Me.CalculateFields(BOTTOM_STRING) = DownField
        Else
            Me.CalculateFields.Add(BOTTOM_STRING, DownField)
        End If

        ' Rewinds the cursor moved by SetPosition before the new Result is published.
        Db1.MoveFirst()
        Me.Result = Rs
    End Sub
#End Region

End Class

''' <summary>
''' Rebuilds the Bollinger bands internally, then expresses the source price as a percentage of the
''' band width and publishes only that percentage.
''' </summary>
Public Class TechnicalBBPB
    Inherits Technical

#Region "Constants"
    ''' <summary>
    ''' Used as the Symbol and the series name; the percentage field itself is named BBPB inside
    ''' Calculate.
    ''' </summary>
    Private Const BBPB_STRING As String = "BB_PERCENT_B"
#End Region

#Region "Constructors"

    Public Sub New()
        Me.Name = "Bollinger Percent B"
        Me.Symbol = BBPB_STRING
        Me.Group = GroupTypes.Band
        Me.MAType = MATypes.Simple
        Me.Source = SourceTypes.Close

        Dim periods As New Parameter("Periods", 20, 65500, 1, 1)
        Me.Parameters.Add(periods)

        ' The second parameter sets the STD helper's deviations and therefore the band width that
        ' %B is measured against.
        Dim std As New Parameter("Standard Deviations1", 2, 100, 0.01F, 5)
        Me.Parameters.Add(std)

        Dim BBPBLSerie As New LineSerie(BBPB_STRING, ColorTranslator.FromHtml("#FFFF00"))
        Me.LineSeries.Add(BBPBLSerie)

        Me.LineSize = LineSizes.Medium
        Me.CreateOnDefaultPanel = False
        Me.CreateOnActivePanel = False
        Me.SupportOverlays = True
        Me.isOverlaysOnly = False
        Me.Description = "The Bollinger pct_b (%b) indicator shows the closing price in relation to the upper and lower band. It will exceed 100% when the last price is above the upper band or will fall beneath zero when the last price is below the lower band. A reading of 110 tells us that we are 10 percent of the bandwidth above the upper band. A reading of -15 means that the last price is 15 percent of the band width below the lower band."
        Me.UsingPRSTFEX = True
        Me.exceptUsing = False
    End Sub
#End Region

#Region "Implementation"
    Public Overrides Sub Calculate()
        'Init Variables
        Dim periods As Single = Me.Parameters(0).Value
        Dim devs As Single = Me.Parameters(1).Value

        'Setup Series
        Dim BBPB As String = "BBPB"
        ' These names key the internal average and band fields in CalculateFields; STR_AVG also
        ' names the average helper's output, which f2 reads back.
        Dim AVG_STRING As String = "STR_AVG"
        Dim TOP_STRING As String = "STR_TOP"
        Dim BOTTOM_STRING As String = "STR_BOTTOM"

        ' The label shows no source or periods, only BBPB and the optional string.
        Me.LineSeries(0).DisplayName = String.Format(".{0} {1}", BBPB, Me.getOptionalString)

        'Get some common variables
        Dim RecordCount As Integer = Db.GetRecordCount
        Dim Db1 As Database = Me.Db
        Dim f1 As Field = Me.FieldSource
        Dim UpField As Field = Nothing
        Dim DownField As Field = Nothing
        Dim AverageField As Field = Nothing
        Dim PBField As Field = Nothing

        'Calculate only if is not Disabled
        If Not Disabled Then

            Dim avrTech As Technical = Nothing
            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateTechnicals.ContainsKey("Moving") Then
                avrTech = Me.CalculateTechnicals("Moving")
                avrTech.CalculateMode = Technical.CalculationModes.PartialRecords
                avrTech.Db = Me.Db
                avrTech.CustomFieldSource = f1
                avrTech.Calculate()
            Else
                avrTech = Technical.GetMovingTechnical(Me.MAType, Me.Db, f1, periods, 0.65, New Field(AVG_STRING), Decimal.Zero, Me.CalculateMode, False, False, 0)
                If Me.CalculateTechnicals.ContainsKey("Moving") Then
                    Me.CalculateTechnicals("Moving") = avrTech
                Else
                    Me.CalculateTechnicals.Add("Moving", avrTech)
                End If
            End If
            Dim avrRs As Recordset = avrTech.Result

            ' The implicit Single-to-Integer conversion rounds; 20 periods put the cursor at index
            ' 19.
            Dim Index As Integer = periods - 1
            Db1.SetPosition(Index)

            Dim curValue As Double
            Dim avgValue As Double = 0
            Dim f2 As Field = avrRs.GetField(AVG_STRING)

            Me.isNotNullResult = False

            Dim stdTech As Technical
            ' As in TechnicalBB, a cached STD helper is reused but always gets the current
            ' periods, devs, MAType and mode.
            If Me.CalculateTechnicals.ContainsKey("STD") Then stdTech = Me.CalculateTechnicals("STD") Else stdTech = New TechnicalSTD()
            With stdTech
                .Db = Me.Db
                .CustomFieldSource = f1
                .MAType = Me.MAType
                .Parameters(0).Value = periods
                .Parameters(1).Value = devs
                .CalculateMode = Me.CalculateMode
                .Calculate()
            End With

            If Me.CalculateTechnicals.ContainsKey("STD") Then
                Me.CalculateTechnicals("STD") = stdTech
            Else
                Me.CalculateTechnicals.Add("STD", stdTech)
            End If
            Dim f3 As Field = stdTech.Result.Fields(0)

            If Me.CalculateMode = Technical.CalculationModes.AllRecords Then
                Index = Me.GetStartRecord(f2)
            Else
                ' in case of partial records management
                Index = RecordCount - 1
            End If

            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(TOP_STRING) Then
                UpField = Me.CalculateFields(TOP_STRING)
                If RecordCount <> UpField.Items.Count Then UpField.Items.Add(Technical.NULL_VALUE)
                Index = RecordCount - 1
            Else
                UpField = New Field(TOP_STRING, RecordCount)
            End If

            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(BOTTOM_STRING) Then
                DownField = Me.CalculateFields(BOTTOM_STRING)
                If RecordCount <> DownField.Items.Count Then DownField.Items.Add(Technical.NULL_VALUE)
                Index = RecordCount - 1
            Else
                DownField = New Field(BOTTOM_STRING, RecordCount)
            End If

            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(AVG_STRING) Then
                AverageField = Me.CalculateFields(AVG_STRING)
                If RecordCount <> AverageField.Items.Count Then AverageField.Items.Add(Technical.NULL_VALUE)
                Index = RecordCount - 1
            Else
                AverageField = New Field(AVG_STRING, RecordCount)
            End If

            ' The %B field is prepared here and again after the band loop; in AllRecords mode the
            ' second block replaces it with a new field, and in PartialRecords mode the slot
            ' appended here already matches RecordCount, so the second block adds none.
            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(BBPB) Then
                PBField = Me.CalculateFields(BBPB)
                If RecordCount <> PBField.Items.Count Then PBField.Items.Add(Technical.NULL_VALUE)
                Index = RecordCount - 1
            Else
                PBField = New Field(BBPB, RecordCount)
            End If

            ' Same band construction as TechnicalBB: Top is the average plus the STD value and
            ' Bottom the average minus it, skipped where the average is 0 or NULL.
            For A As Integer = Index To RecordCount - 1
                avgValue = f2.GetValue(A)

                If avgValue = Technical.NULL_VALUE Then avgValue = 0

                curValue = f3.GetValue(A)

                If avgValue <> 0 AndAlso avgValue <> Technical.NULL_VALUE Then

                    If curValue = Technical.NULL_VALUE Then
                        f2.SetValue(A, Technical.NULL_VALUE)
                        UpField.SetValue(A, Technical.NULL_VALUE)
                        DownField.SetValue(A, Technical.NULL_VALUE)
                    Else
                        UpField.SetValue(A, avgValue + curValue)
                        DownField.SetValue(A, avgValue - curValue)
                    End If

                End If
            Next

            AverageField = f2

            If Me.CalculateMode = Technical.CalculationModes.PartialRecords AndAlso Me.CalculateFields.ContainsKey(BBPB) Then
                PBField = Me.CalculateFields(BBPB)
                If RecordCount <> PBField.Items.Count Then PBField.Items.Add(Technical.NULL_VALUE)
                Index = RecordCount - 1
            Else
                PBField = New Field(BBPB, RecordCount)
            End If

            ' Reuses Index from the band pass, so %B covers the same records.
            For A As Integer = Index To RecordCount - 1
                ' Values pass through Decimal; the NULL tests convert them back to Double before
                ' comparing.
                Dim avg As New Decimal(f2.GetValue(A))
                Dim top As New Decimal(UpField.GetValue(A))
                Dim bottom As New Decimal(DownField.GetValue(A))

                ' A record gets %B only when average, top and bottom are all non-NULL; otherwise
                ' its slot keeps its earlier value.
                If CDbl(avg) <> Technical.NULL_VALUE AndAlso CDbl(top) <> Technical.NULL_VALUE AndAlso CDbl(bottom) <> Technical.NULL_VALUE Then
                    Dim tSTD As Decimal = (CSng(avg) + devs) * CSng(top)
                    Dim bSTD As Decimal = (CSng(avg) + (devs * -1)) * CSng(bottom)
                    ' %B is (price - bottom) / (top - bottom) * 100 with price taken from f1; for
                    ' example price 102, bottom 96 and top 104 give 6 / 8 * 100 = 75, and a price
                    ' of 106 gives 125. A zero band width makes this Double division return
                    ' infinity or NaN rather than throwing.
                    PBField.SetValue(A, (f1.GetValue(A) - CDbl(bottom)) / CDbl(top - bottom) * 100)
                End If

            Next

        End If

        If Me.Result IsNot Nothing Then
            Me.Result.Dispose()
        End If
        ' Result carries only the %B field, while the bands, average and %B stay in
        ' CalculateFields for a later partial call to extend.
        Dim Rs = New Recordset
        Rs.AddField(PBField)

        Me.UpdateFiledInfo(UpField)
        Me.UpdateFiledInfo(AverageField)
        Me.UpdateFiledInfo(DownField)

        If Me.CalculateFields.ContainsKey(TOP_STRING) Then
            Me.CalculateFields(TOP_STRING) = UpField
        Else
            Me.CalculateFields.Add(TOP_STRING, UpField)
        End If

        If Me.CalculateFields.ContainsKey(AVG_STRING) Then
            Me.CalculateFields(AVG_STRING) = AverageField
        Else
            Me.CalculateFields.Add(AVG_STRING, AverageField)
        End If

        If Me.CalculateFields.ContainsKey(BOTTOM_STRING) Then
            Me.CalculateFields(BOTTOM_STRING) = DownField
        Else
            Me.CalculateFields.Add(BOTTOM_STRING, DownField)
        End If

        If Me.CalculateFields.ContainsKey(BBPB) Then
            Me.CalculateFields(BBPB) = PBField
        Else
            Me.CalculateFields.Add(BBPB, PBField)
        End If

        ' Rewinds the cursor moved by SetPosition before the new Result is published.
        Db1.MoveFirst()
        Me.Result = Rs
    End Sub
#End Region

End Class
