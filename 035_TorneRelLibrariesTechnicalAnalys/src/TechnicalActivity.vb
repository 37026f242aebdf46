''' <summary>
''' A collection of price and/or volume technical indicators (and overlays) for the
''' knowledge of Trading/Investing and Computer Programming.
''' </summary>
Public Class TechnicalActivity
    Inherits Technical

    Public Const ACTIVITY_STRING As String = "Activity"

    ''' <summary>
    ''' Sets up a label-style output with one dash-dot series and an up-arrow marker, placed on the
    ''' default panel rather than the active one, with ticks hidden.
    ''' </summary>
    Public Sub New()
        Name = ACTIVITY_STRING
        Symbol = "ACTIVITY"
        Group = Technical.GroupTypes.eFin
        LabelName = "A"
        Source = Technical.SourceTypes.Symbol
        SourceName = "{0}"


        Dim o2 As LineSerie
        o2 = New LineSerie(ACTIVITY_STRING, System.Drawing.ColorTranslator.FromHtml("#00FF00"))
        o2.DisplayType = LineSerie.LineSerieTypes.Label
        o2.LineStyle = Technical.LineStyles.DashDot
        LineSeries.Add(o2)

        LineSize = Technical.LineSizes.Thin
        CreateOnDefaultPanel = True
        Description = ACTIVITY_STRING
        TickVisibled = False
        CreateOnActivePanel = False

        LabelType = LabelTypes.UpArrow

        UsingIR = True
    End Sub

    ''' <summary>
    ''' Copies the Close price into the result at each record where the Activity field holds a
    ''' value, and leaves NULL_VALUE elsewhere. Any error is rethrown to the caller as an exception
    ''' by the handler at the end.
    ''' </summary>
    Public Overrides Sub Calculate()

        MyBase.Calculate()

        'Variables
        Dim dbLocal As Database
        Dim Last As Integer
        Dim Pos As Integer
        Dim s As String
        Dim objRSLocal As Field
        Dim objIR As Recordset
        Dim oPrice As Recordset
        Dim FieldPrice As Field
        Dim CurrValue As Double

        '*** INITIALIZATIONS ***
        s = ACTIVITY_STRING
        If s = "" Then
            s = ACTIVITY_STRING
        End If

        'Get Virtual DB
        On Error GoTo ERR_Renamed

        ' Errors from here on are passed on to the caller by the ERR_Renamed handler.
        dbLocal = Db

        'Get Price
        oPrice = Rs
        FieldPrice = oPrice.GetField(ACTIVITY_STRING)

        ' The display name is rebuilt on every calculation, so it reflects whatever
        ' getOptionalString returns at that time.
        LineSeries(0).DisplayName = String.Format(".{0} {1}", ACTIVITY_STRING, getOptionalString())

        Last = dbLocal.GetRecordCount()

        Pos = 0

        objRSLocal = Nothing

        'Read data from DB
        If CalculateMode = CalculationModes.PartialRecords _
                        AndAlso CalculateFields.ContainsKey(s) Then
            ' In PartialRecords mode the cached field is reused and only the last record is
            ' recomputed. If the database grew since the last call, a NULL slot is appended first
            ' so the field length matches Last.
            objRSLocal = CalculateFields(s)

            If Last <> objRSLocal.Items.Count Then
                objRSLocal.Items.Add(NULL_VALUE)
            End If

            Pos = Last - 1
        Else
            ' A full recalculation allocates a field sized to the record count and walks every
            ' record from 0.
            objRSLocal = New Field(s, Last)
        End If

        For i As Integer = Pos To Last - 1
            CurrValue = FieldPrice.GetValue(i)
            ' Example: if Activity at record i is NULL_VALUE, the null is kept; if it is 3 and
            ' Close is 12.5, then 12.5 is stored.
            If CurrValue <> NULL_VALUE Then
                CurrValue = oPrice.GetField("Close").Items(i)
            End If

            'Not Null?
            If IsNotNullResult = False AndAlso CBool(CurrValue <> NULL_VALUE) Then
                IsNotNullResult = True
            End If

            objRSLocal.SetValue(i, CurrValue)
        Next

        '>>>>>>>>>>>>>>>
        objIR = New Recordset

        'Dispose old results
        If Not Result Is Nothing Then Result.Dispose()

        objIR.AddField(objRSLocal)

        ' Caching the field under its name lets the next PartialRecords call pick it up instead of
        ' rebuilding it.
        If CalculateFields.ContainsKey(objRSLocal.Fieldname) Then
            CalculateFields(objRSLocal.Fieldname) = objRSLocal
        Else
            CalculateFields.Add(objRSLocal.Fieldname, objRSLocal)
        End If

        Result = objIR
        Exit Sub

ERR_Renamed:
        Throw Err.GetException()
    End Sub

End Class
