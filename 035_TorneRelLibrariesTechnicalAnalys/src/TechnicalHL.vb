''' <summary>
''' Builds high-low bands from three VIDYA moving averages. One runs over the high prices for the
''' upper band, one over the close prices at half the period for the center, and one over the low
''' prices for the lower band. Each average is a child technical cached in CalculateTechnicals under
''' "MovingTop", "MovingAvg" or "MovingBtm", and in partial-records mode it is recalculated in place
''' instead of rebuilt. Result collects the three child result fields, looked up by the names given
''' to them when they were created.
''' </summary>
Public Class TechnicalHL
    Inherits Technical

    Private Const HL_TOP_STRING As String = "HL.Top"
    Private Const HL_BOTTOM_STRING As String = "HL.Btm"
    Private Const HL_MEDIAN_STRING As String = "HL.Avg"


    Sub New()
        MyBase.New()
        Name = "HighLow"
        Symbol = "HL"
        _IndicatorGroup = GroupTypes.Band

        Dim p As Parameter
        ' Parameters(0) sets the upper and lower periods; the center line uses half of it.
        p = New Parameter("Periods", 14, 65500, 2, 1) : Parameters.Add(p)

        Dim band1 As LineSerie = New LineSerie(HL_MEDIAN_STRING, System.Drawing.ColorTranslator.FromHtml("#FFC0FF"))
        LineSeries.Add(band1)

        band1 = New LineSerie(HL_TOP_STRING, System.Drawing.ColorTranslator.FromHtml("#C0FFFF"))
        LineSeries.Add(band1)

        band1 = New LineSerie(HL_BOTTOM_STRING, System.Drawing.ColorTranslator.FromHtml("#FFC0FF"))
        LineSeries.Add(band1)

        LineSize = LineSizes.Thin
        CreateOnDefaultPanel = True
        SupportOverlays = True
        isOverlaysOnly = True
        Description = "High Low Bands consist of triangular moving averages calculated from the underling price, shifted up AndAlso down by a fixed percentage, AndAlso include a median value."
        UsingPRSTFEX = True
    End Sub
    Public Overrides Sub Calculate()
        'Parameters 
        Dim Periods As Single = Parameters(0).Value

        Dim topField As Field, centerField As Field, btmField As Field, avgField As Field, MATech As Technical
        Dim topRcd As Recordset, centerRcd As Recordset, btmRcd As Recordset
        Dim TopString As String = HL_TOP_STRING, centerString As String = HL_MEDIAN_STRING, btmString As String = HL_BOTTOM_STRING
        On Error GoTo ErrM
        'Get The Fields
        topField = GetFieldSource(Technical.SourceTypes.High)
        centerField = GetFieldSource(Technical.SourceTypes.Close)
        btmField = GetFieldSource(Technical.SourceTypes.Low)
        LineSeries(0).DisplayName = String.Format(".{0} {1}", HL_TOP_STRING, getOptionalString())
        LineSeries(1).DisplayName = String.Format(".{0} {1}", HL_MEDIAN_STRING, getOptionalString())
        LineSeries(2).DisplayName = String.Format(".{0} {1}", HL_BOTTOM_STRING, getOptionalString())
        'Calculate Moving Averages

        MATech = Nothing : topRcd = Nothing
        ' A cached child gets its source field assigned again on each partial pass, because
        ' topField is fetched anew on every call; the center and bottom children follow the same
        ' rule.
        If CalculateMode = CalculationModes.PartialRecords _
       AndAlso Me.CalculateTechnicals.ContainsKey("MovingTop") = True Then
            MATech = CalculateTechnicals("MovingTop")
            MATech.CalculateMode = CalculationModes.PartialRecords
            MATech.Db = Db
            MATech.CustomFieldSource = topField
            MATech.Calculate()

        Else
            ' The result field is named HL.Top so that it can be found by that name when Result is
            ' built; the other two children are named the same way.
            MATech = GetMovingTechnical(MovingAverageType.VIDYA, Db, topField, Periods, 0.8, New Field(TopString), 0D, CalculateMode, False, False, 0)
            If Me.CalculateTechnicals.ContainsKey("MovingTop") = True Then
                Me.CalculateTechnicals("MovingTop") = MATech
            Else : Me.CalculateTechnicals.Add("MovingTop", MATech)
            End If
        End If
        topRcd = MATech.Result
        MATech = Nothing : centerRcd = Nothing
        If CalculateMode = CalculationModes.PartialRecords _
       AndAlso Me.CalculateTechnicals.ContainsKey("MovingAvg") = True Then
            MATech = CalculateTechnicals("MovingAvg")
            MATech.CalculateMode = CalculationModes.PartialRecords
            MATech.Db = Db
            MATech.CustomFieldSource = centerField
            MATech.Calculate()

        Else
            ' Periods / 2 halves the window, so 14 gives 7. Periods is a Single, so an odd value
            ' such as 15 gives 7.5.
            MATech = GetMovingTechnical(MovingAverageType.VIDYA, Db, centerField, Periods / 2, 0.8, New Field(centerString), 0D, CalculateMode, False, False, 0)
            If Me.CalculateTechnicals.ContainsKey("MovingAvg") = True Then
                Me.CalculateTechnicals("MovingAvg") = MATech
            Else : Me.CalculateTechnicals.Add("MovingAvg", MATech)
            End If
        End If
        centerRcd = MATech.Result
        MATech = Nothing : btmRcd = Nothing
        If CalculateMode = CalculationModes.PartialRecords _
AndAlso Me.CalculateTechnicals.ContainsKey("MovingBtm") = True Then
            MATech = CalculateTechnicals("MovingBtm")
            MATech.CalculateMode = CalculationModes.PartialRecords
            MATech.Db = Db
            MATech.CustomFieldSource = btmField
            MATech.Calculate()

        Else
            MATech = GetMovingTechnical(MovingAverageType.VIDYA, Db, btmField, Periods, 0.8, New Field(btmString), 0D, CalculateMode, False, False, 0)
            If Me.CalculateTechnicals.ContainsKey("MovingBtm") = True Then
                Me.CalculateTechnicals("MovingBtm") = MATech
            Else : Me.CalculateTechnicals.Add("MovingBtm", MATech)
            End If
        End If
        btmRcd = MATech.Result
        'Return the recordset
        On Error GoTo ErrA
        'Get the moving average field
        avgField = centerRcd.GetField(centerString)
        Dim tRcd As New Recordset
        If Result IsNot Nothing Then Result.Dispose()
        ' Result is built from the three children's fields, found by name; no values are changed
        ' here.
        tRcd.AddField(topRcd.GetField(TopString))
        tRcd.AddField(centerRcd.GetField(centerString))
        tRcd.AddField(btmRcd.GetField(btmString))
        ' The database cursor is reset to the first record before Result is set.
        Db.MoveFirst()
        Result = tRcd
        Return

' Errors while computing the averages raise 1104; errors while building Result raise 1105.
ErrM:       Err.Raise(1104, "Bands.HighLowBands.MAError", "Error calculating moving average")
        Return
ErrA:       Err.Raise(1105, "Bands.HighLowBands.UnexpectedError", "An unexpected error has occured")
    End Sub
End Class
