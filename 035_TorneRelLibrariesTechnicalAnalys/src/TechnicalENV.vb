''' <summary>
''' Draws a moving-average envelope: a center line equal to a moving average of the chosen source,
''' plus upper and lower lines shifted from it by a fixed fraction. Calculate gets the average from
''' a child technical cached under "Moving" and writes the three lines record by record. It stores
''' them in CalculateFields, so a partial-records pass can extend them by one entry and recompute
''' only the newest record. Result holds the top, center and bottom fields in that order.
''' </summary>
Public Class TechnicalENV
    Inherits Technical
    Private Const ENV_TOP_STRING As String = "ENV.Top"
    Private Const ENV_BOTTOM_STRING As String = "ENV.Btm"
    Private Const ENV_MEDIAN_STRING As String = "ENV.Avg"
    Public Sub New()
        MyBase.New()
        Name = "Moving Average Envelop"
        Symbol = "ENV"
        _IndicatorGroup = GroupTypes.Band
        _MAType = MATypes.Simple
        _Source = SourceTypes.Close

        Dim p As Parameter
        p = New Parameter("Periods", 10, 65500, 1, 1) : Parameters.Add(p)
        ' Parameters(1) is used as a fraction, not a percentage: 0.03 moves each band 3% away from
        ' the average.
        p = New Parameter("Shifts", 0.03, 99, 0.01, 0.01) : Parameters.Add(p)
        Dim band1 As LineSerie = New LineSerie(ENV_TOP_STRING, System.Drawing.ColorTranslator.FromHtml("#FFC0FF"))
        LineSeries.Add(band1)

        band1 = New LineSerie(ENV_MEDIAN_STRING, System.Drawing.Color.White)
        LineSeries.Add(band1)

        band1 = New LineSerie(ENV_BOTTOM_STRING, System.Drawing.ColorTranslator.FromHtml("#FFC0FF"))
        LineSeries.Add(band1)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True
        CreateOnActivePanel = True
        SupportOverlays = True
        isOverlaysOnly = True
        Description = "Moving Average Envelopes consist of moving averages calculated from the underling price, shifted up AndAlso down by a fixed percentage."
        UsingPRSTFEX = True
        isSignal = True
    End Sub
    Public Overrides Sub Calculate()
        'Parameters 

        Dim Periods As Single = Parameters(0).Value, shifts As Single = Parameters(1).Value, _
        Db As Database = Me.Db, i As Integer, rCount As Integer, MaTech As Technical = Nothing, MARcds As Recordset = Nothing
        Dim tmpMa As Double, t As String, m As String, b As String, lowModes As Recordset, _
        btmBoll As Field = Nothing, topBoll As Field = Nothing, centerBoll As Field = Nothing, src As Field = Me.FieldSource
        t = ENV_TOP_STRING : m = ENV_MEDIAN_STRING : b = ENV_BOTTOM_STRING
        rCount = Db.GetRecordCount()


        ' Display names include the short source name and the period.
        LineSeries(0).DisplayName = String.Format(".{0}({1},{2}) {3}", ENV_TOP_STRING, GetStringShortSource(src.Fieldname), Periods, getOptionalString())
        LineSeries(1).DisplayName = String.Format(".{0}({1},{2}) {3}", ENV_MEDIAN_STRING, GetStringShortSource(src.Fieldname), Periods, getOptionalString())
        LineSeries(2).DisplayName = String.Format(".{0}({1},{2}) {3}", ENV_BOTTOM_STRING, GetStringShortSource(src.Fieldname), Periods, getOptionalString())

        On Error GoTo ErrM
        MaTech = Nothing : MARcds = Nothing
        ' In partial mode a cached average is reused after being pointed at the current database
        ' and source. Otherwise a new average of MAType over Periods is built and replaces any
        ' cached one.
        If CalculateMode = CalculationModes.PartialRecords _
        AndAlso Me.CalculateTechnicals.ContainsKey("Moving") = True Then
            MaTech = CalculateTechnicals("Moving")
            MaTech.CalculateMode = CalculationModes.PartialRecords
            MaTech.Db = Db
            MaTech.CustomFieldSource = src
            MaTech.Calculate()

        Else
            MaTech = GetMovingTechnical(CType(MAType, MovingAverageType), Db, src, Periods, 0.65, New Field("Temp"), 0D, CalculateMode, False, False, 0)
            If Me.CalculateTechnicals.ContainsKey("Moving") = True Then
                Me.CalculateTechnicals("Moving") = MaTech
            Else : Me.CalculateTechnicals.Add("Moving", MaTech)
            End If
        End If
        MARcds = MaTech.Result
        ' From here on, errors raise 1105 instead of the moving-average error 1104.
        On Error GoTo ErrA
        'Start 
        Dim start As Integer = 0
        'create the recorsets
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(t) = True Then
            ' A cached field gets a NULL placeholder when a new record has arrived, and the loop
            ' then recomputes only the last index; the center and bottom fields follow the same
            ' rule.
            topBoll = CalculateFields(t)
            If rCount <> topBoll.Items.Count Then topBoll.Items.Add(Technical.NULL_VALUE)
            start = rCount - 1
        Else        'create a new one
            topBoll = New Field(t, rCount)
        End If
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(m) = True Then
            centerBoll = CalculateFields(m)
            If rCount <> centerBoll.Items.Count Then centerBoll.Items.Add(Technical.NULL_VALUE)
            start = rCount - 1

        Else     'create a new one
            centerBoll = New Field(m, rCount)
        End If
        If CalculateMode = CalculationModes.PartialRecords AndAlso CalculateFields.ContainsKey(b) = True Then
            btmBoll = CalculateFields(b)
            If rCount <> btmBoll.Items.Count Then btmBoll.Items.Add(Technical.NULL_VALUE)
            start = rCount - 1
        Else        'create a new one
            btmBoll = New Field(b, rCount)
        End If

        For i = start To rCount - 1
            ' The average is read from the child's first result field, whatever that field is
            ' named.
            tmpMa = MARcds.Fields(0).GetValue(i)
            ' IsNotNullResult is set once any record has a real average and is not reset in this
            ' method.
            If Me.IsNotNullResult = False Then If tmpMa <> Technical.NULL_VALUE Then Me.IsNotNullResult = True
            If tmpMa <> Technical.NULL_VALUE Then
                ' Example: an average of 50 with a shift of 0.03 gives top 51.5, center 50 and
                ' bottom 48.5; a NULL average leaves all three items as they were.
                topBoll.Items(i) = tmpMa + (tmpMa * shifts)
                centerBoll.Items(i) = tmpMa
                btmBoll.Items(i) = tmpMa - (tmpMa * shifts)
            End If

        Next
        lowModes = New Recordset
        If Result IsNot Nothing Then Result.Dispose()
        lowModes.Fields.Add(topBoll)
        lowModes.Fields.Add(centerBoll)
        lowModes.Fields.Add(btmBoll)
        'and save them in the fields
        If CalculateFields.ContainsKey(t) Then CalculateFields(t) = topBoll Else CalculateFields.Add(t, topBoll)
        If CalculateFields.ContainsKey(m) Then CalculateFields(m) = centerBoll Else CalculateFields.Add(m, centerBoll)
        If CalculateFields.ContainsKey(b) Then CalculateFields(b) = btmBoll Else CalculateFields.Add(b, btmBoll)

        Result = lowModes
        Return

ErrM:       Err.Raise(1104, "Bands.MovingAverageEnvelope.MAError", "Error calculating moving average")
        Return
ErrA:       Err.Raise(1105, "Bands.MovingAverageEnvelope.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
