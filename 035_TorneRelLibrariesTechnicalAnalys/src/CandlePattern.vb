''' <summary>
''' Five candlestick detectors that scan the open, high, low and close series of Me.Rs and mark
''' every record where a two- or three-candle pattern completes. Each constructor sets the chart
''' metadata and one LineSerie. Each Calculate walks the records by index, looking back one or two
''' records, and skips any record whose needed values include NULL_VALUE. On a match it writes the
''' current close at that index into a Field sized to the record count. That Field is wrapped in a
''' new Recordset and assigned to Result. Db and Rs must be set before Calculate runs, since every
''' Calculate reads them from Me.
''' </summary>
Public Class TechnicalBearishEngulfing
    Inherits Technical

    ''' <summary>
    ''' Used both as the LineSerie name and as the name of the Field that Calculate fills.
    ''' </summary>
    Public Const ENGULFING_STRING As String = "Engulfing"

    Public Sub New()
        Name = "Bearish Engulfing"
        Symbol = "BEAR_ENGULF"
        Group = GroupTypes.Candle


        LabelName = "Engulf"
        Source = SourceTypes.Symbol
        SourceName = "{0}"

        ' The pattern is drawn as a dotted label series and is hidden on the point line.
        Dim ls As New LineSerie(ENGULFING_STRING, System.Drawing.Color.BurlyWood)
        ls.DisplayType = LineSerie.LineSerieTypes.Label
        ls.LineStyle = LineStyles.Dot
        ls.HiddenOnPointLine = True
        LineSeries.Add(ls)

        LineSize = LineSizes.Thin

        IsSellSignalPoint = False

        LabelType = LabelTypes.Bearish

        CreateOnDefaultPanel = True


        Description = "Canndle Pattern : Engulfing Bearish"
    End Sub

    Public Overrides Sub Calculate()
        'Bearish Engulfing:
        'System should match record(n-1:open<close, and record(n):open>close and close < record(n-1):open

        Dim rsTechnical As New Recordset()
        Dim fdResult As Field
        Dim fieldName = ENGULFING_STRING

        Dim Db As Database = Me.Db
        Dim Rs As Recordset = Me.Rs

        ' One result slot per record, so a marker's index lines up with the candle it flags.
        Dim recCount As Integer = Db.GetRecordCount()

        Dim currO, currC, prevO, prevC As Double
        Dim i As Int32

        fdResult = New Field(fieldName, recCount)

        Db.MoveFirst()

        ' Starts at 1 because each test reads record i-1; with fewer than two records the loop
        ' never runs and the field stays as constructed.
        For i = 1 To recCount - 1


            currO = Rs.GetField("Open").GetValue(i)
            currC = Rs.GetField("Close").GetValue(i)
            prevO = Rs.GetField("Open").GetValue((i - 1))
            prevC = Rs.GetField("Close").GetValue((i - 1))

            ' Needs a bullish previous candle whose body is swallowed by the current one: previous
            ' open 10 and close 11, current open 11.5 (above 11) and close 9.5 (below 10), so 9.5
            ' is stored at i. The current candle is bearish because currO > prevC > prevO > currC.
            If currO <> NULL_VALUE AndAlso currC <> NULL_VALUE AndAlso prevO <> NULL_VALUE AndAlso prevC <> NULL_VALUE AndAlso prevO < prevC AndAlso currO > prevC AndAlso currC < prevO Then
                ' Storing the current close places the marker at that candle's price level.
                fdResult.SetValue(i, currC)
            End If

        Next

        Db.MoveFirst()


        ' Only the single pattern field goes into the result; the input recordset is left
        ' untouched.
        rsTechnical.AddField(fdResult)
        Me.Result = rsTechnical

    End Sub
End Class

Public Class TechnicalBullishEngulfing
    Inherits Technical

    Public Const ENGULFING_STRING As String = "Engulfing"

    Public Sub New()
        Name = "Bullish Engulfing"
        Symbol = "BULL_ENGULF"
        Group = GroupTypes.Candle


        Source = SourceTypes.Symbol
        SourceName = "{0}"

        Dim ls As New LineSerie(ENGULFING_STRING, System.Drawing.Color.BurlyWood)
        ls.DisplayType = LineSerie.LineSerieTypes.Point
        LineSeries.Add(ls)

        LineSize = LineSizes.Thin

        IsBuySignalPoint = True

        CreateOnDefaultPanel = True


        Description = "Canndle Pattern : Engulfing Bullish"
    End Sub

    Public Overrides Sub Calculate()
        'Bullish Engulfing:
        'System should match record(n-1:open>close, and record(n):open<close and close > record(n-1):open

        Dim rsTechnical As New Recordset()
        Dim fdResult As Field
        Dim fieldName = ENGULFING_STRING

        Dim Db As Database = Me.Db
        Dim Rs As Recordset = Me.Rs

        Dim recCount As Integer = Db.GetRecordCount()

        Dim currO, currC, prevO, prevC As Double
        Dim i As Int32

        fdResult = New Field(fieldName, recCount)

        Db.MoveFirst()

        ' Starts at 1 because each test reads record i-1.
        For i = 1 To recCount - 1


            currO = Rs.GetField("Open").GetValue(i)
            currC = Rs.GetField("Close").GetValue(i)
            prevO = Rs.GetField("Open").GetValue((i - 1))
            prevC = Rs.GetField("Close").GetValue((i - 1))

            ' Mirror of the bearish test: previous open 11 and close 10 (bearish), current open
            ' 9.5 (below 10) and close 11.5 (above 11), so 11.5 is marked at i.
            If currO <> NULL_VALUE AndAlso currC <> NULL_VALUE AndAlso prevO <> NULL_VALUE AndAlso prevC <> NULL_VALUE AndAlso prevO > prevC AndAlso currO < prevC AndAlso currC > prevO Then
                fdResult.SetValue(i, currC)
            End If

        Next

        Db.MoveFirst()


        rsTechnical.AddField(fdResult)
        Me.Result = rsTechnical

    End Sub

End Class

Public Class TechnicalDarkCloud
    Inherits Technical

    Public Const DARK_STRING As String = "DarkCloud"

    Public Sub New()
        Name = "Dark Clound"
        Symbol = "DARK_CLOUND"
        Group = GroupTypes.Candle


        Source = SourceTypes.Symbol
        SourceName = "{0}"
        LabelName = "Dark Clound"


        Dim ls As New LineSerie(DARK_STRING, System.Drawing.Color.BurlyWood)
        ls.DisplayType = LineSerie.LineSerieTypes.Point
        LineSeries.Add(ls)

        LineSize = LineSizes.Thin

        LabelType = LabelTypes.Bearish

        CreateOnDefaultPanel = True


        Description = "Canndle Pattern : Dark Clound Cover"
    End Sub

    Public Overrides Sub Calculate()
        'Dark Cloud Cover:
        'System should match record(n-2):high<record(n-1):high, record(n-1):open<close, record(n):open>record(n-1):close and record(n):close<record(n-1):open+(record(n-1):close-record(n-1):open)/2

        Dim rsTechnical As New Recordset()
        Dim fdResult As Field
        Dim fieldName = DARK_STRING

        Dim Db As Database = Me.Db
        Dim Rs As Recordset = Me.Rs

        Dim recCount As Integer = Db.GetRecordCount()

        Dim currO, currC, currH, prevO, prevC, prevH As Double
        Dim i As Int32

        fdResult = New Field(fieldName, recCount)

        Db.MoveFirst()

        ' Starts at 2 because the test reads the high two records back.
        For i = 2 To recCount - 1


            currO = Rs.GetField("Open").GetValue(i)
            currC = Rs.GetField("Close").GetValue(i)
            prevO = Rs.GetField("Open").GetValue((i - 1))
            prevC = Rs.GetField("Close").GetValue((i - 1))
            prevH = Rs.GetField("High").GetValue((i - 1))
            ' Despite its name, currH holds the high of record i-2, so the test below compares the
            ' highs of i-2 and i-1.
            currH = Rs.GetField("High").GetValue((i - 2))

            ' Example: highs rising from record i-2 to i-1, previous open 10 and close 12
            ' (midpoint 11), current open 12.5 (above 12) and close 10.8 (below 11), so 10.8 is
            ' marked at i.
            If currO <> NULL_VALUE AndAlso currC <> NULL_VALUE AndAlso prevO <> NULL_VALUE AndAlso prevH <> NULL_VALUE AndAlso currH <> NULL_VALUE AndAlso prevC <> NULL_VALUE AndAlso currH < prevH AndAlso prevO < prevC AndAlso currO > prevC AndAlso currC < prevO + ((prevC - prevO) / 2) Then
                fdResult.SetValue(i, currC)
            End If

        Next

        Db.MoveFirst()


        rsTechnical.AddField(fdResult)
        Me.Result = rsTechnical

    End Sub
End Class

Public Class TechnicalHammer
    Inherits Technical

    Public Const HAMMER_STRING As String = "Hammer"

    Public Sub New()
        Name = "Bullish Hammer"
        Symbol = "HAMMER"
        Group = GroupTypes.Candle


        LabelName = HAMMER_STRING
        Source = SourceTypes.Symbol
        SourceName = "{0}"


        Dim ls As New LineSerie(HAMMER_STRING, System.Drawing.ColorTranslator.FromHtml("#423D33"))
        ls.DisplayType = LineSerie.LineSerieTypes.Label
        ls.LineStyle = LineStyles.Dot
        ls.HiddenOnPointLine = True
        LineSeries.Add(ls)

        LineSize = LineSizes.Thin

        IsBuySignalPoint = False

        CreateOnDefaultPanel = True

        LabelType = LabelTypes.Bullish

        Description = "Canndle Pattern : Hammer (White/Black) Bullish"
    End Sub

    ''' <summary>
    ''' Marks a candle with a long lower shadow after successively lower highs, storing its close at
    ''' i.
    ''' </summary>
    Public Overrides Sub Calculate()
        'Hammer:
        'system check record(n-1).high<record(n-2).high, record(n).open<>record(n).close, record(n).high<record(n-1).high and a lower shadow longer than twice the body

        Dim rsTechnical As New Recordset()
        Dim fdResult As Field
        Dim fieldName = HAMMER_STRING

        Dim Db As Database = Me.Db
        Dim Rs As Recordset = Me.Rs

        Dim recCount As Integer = Db.GetRecordCount()

        Dim currO, currC, currH, currL As Double
        Dim prevC, prevH, prevH2, prevC2 As Double
        Dim i As Int32

        fdResult = New Field(fieldName, recCount)

        Db.MoveFirst()

        ' Starts at 2 because the test reads records i-1 and i-2.
        For i = 2 To recCount - 1


            currO = Rs.GetField("Open").GetValue(i)
            currC = Rs.GetField("Close").GetValue(i)
            currH = Rs.GetField("High").GetValue(i)
            currL = Rs.GetField("Low").GetValue(i)

            prevH = Rs.GetField("High").GetValue((i - 1))
            prevC = Rs.GetField("Close").GetValue((i - 1))
            prevH2 = Rs.GetField("High").GetValue((i - 2))
            prevC2 = Rs.GetField("Close").GetValue((i - 2))

            Dim shortD, longD As Double

            ' Highs must fall two steps in a row (i-2 above i-1, i-1 above i). A candle with open
            ' equal to close is excluded; with a zero body, any lower shadow would pass the test
            ' below.
            If currO <> NULL_VALUE AndAlso currC <> NULL_VALUE AndAlso currH <> NULL_VALUE AndAlso currL <> NULL_VALUE AndAlso prevH <> NULL_VALUE AndAlso prevC <> NULL_VALUE AndAlso prevH2 <> NULL_VALUE AndAlso prevC2 <> NULL_VALUE AndAlso prevH < prevH2 AndAlso currO <> currC AndAlso currH < prevH Then

                shortD = Math.Abs(currO - currC)
                longD = 0.0

                ' The lower shadow runs from the lower end of the body to the low: the open for a
                ' white candle, the close for a black one.
                If currO < currC Then : longD = Math.Abs(currO - currL) : Else : longD = Math.Abs(currC - currL) : End If


                ' Example: open 10, close 10.5, low 8.9 gives body 0.5 and shadow 1.1, which beats
                ' 1.0, so 10.5 is stored; a low of 9 (shadow 1.0) would not match.
                If longD > shortD * 2 Then
                    fdResult.SetValue(i, currC)
                End If

            End If

        Next

        Db.MoveFirst()


        rsTechnical.AddField(fdResult)
        Me.Result = rsTechnical

    End Sub
End Class

Public Class TechnicalHanging
    Inherits Technical

    Public Const HANGING_STRING As String = "Hanging"

    Public Sub New()
        Name = "Bearish Hanging man"
        Symbol = "HANGING"
        Group = GroupTypes.Candle


        Source = SourceTypes.Symbol
        SourceName = "{0}"

        Dim ls As New LineSerie(HANGING_STRING, System.Drawing.Color.BurlyWood)
        ls.DisplayType = LineSerie.LineSerieTypes.Point
        LineSeries.Add(ls)

        LineSize = LineSizes.Thin

        IsSellSignalPoint = True

        CreateOnDefaultPanel = True


        Description = "Canndle Pattern : Hanging Man (White/Black) Bearish"
    End Sub

    Public Overrides Sub Calculate()
        'Hanging Man
        'Same as Hammer, but record(n-1).high>record(n-2).high and record(n).high>record(n-1).high

        Dim rsTechnical As New Recordset()
        Dim fdResult As Field
        Dim fieldName = HANGING_STRING

        Dim Db As Database = Me.Db
        Dim Rs As Recordset = Me.Rs

        Dim recCount As Integer = Db.GetRecordCount()

        Dim currO, currC, currH, currL As Double
        Dim prevC, prevH, prevH2, prevC2 As Double
        Dim i As Int32

        fdResult = New Field(fieldName, recCount)

        Db.MoveFirst()

        For i = 2 To recCount - 1


            currO = Rs.GetField("Open").GetValue(i)
            currC = Rs.GetField("Close").GetValue(i)
            currH = Rs.GetField("High").GetValue(i)
            currL = Rs.GetField("Low").GetValue(i)

            prevH = Rs.GetField("High").GetValue((i - 1))
            prevC = Rs.GetField("Close").GetValue((i - 1))
            prevH2 = Rs.GetField("High").GetValue((i - 2))
            prevC2 = Rs.GetField("Close").GetValue((i - 2))

            Dim shortD, longD As Double

            ' Same body and shadow test as the hammer, but the highs must rise two steps in a row
            ' (i-2 below i-1, i-1 below i).
            If currO <> NULL_VALUE AndAlso currC <> NULL_VALUE AndAlso currH <> NULL_VALUE AndAlso currL <> NULL_VALUE AndAlso prevH <> NULL_VALUE AndAlso prevC <> NULL_VALUE AndAlso prevH2 <> NULL_VALUE AndAlso prevC2 <> NULL_VALUE AndAlso prevH > prevH2 AndAlso currO <> currC AndAlso currH > prevH Then

                shortD = Math.Abs(currO - currC)
                longD = 0.0

                If currO < currC Then : longD = Math.Abs(currO - currL) : Else : longD = Math.Abs(currC - currL) : End If

                ' Example: open 20.5, close 20, low 18.8 gives body 0.5 and shadow 1.2, above 1.0,
                ' so 20 is marked.
                If longD > shortD * 2 Then
                    fdResult.SetValue(i, currC)
                End If

            End If

        Next

        Db.MoveFirst()


        rsTechnical.AddField(fdResult)
        Me.Result = rsTechnical

    End Sub

End Class
