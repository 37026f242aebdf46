' Computes floor pivot levels for each bar from the previous bar's high, low and close, and plots
' them as seven stair-step overlay lines. The constructor registers the series in the order R3,
' R2, R1, Pivot, S1, S2, S3. Calculate builds one output field per level and adds them to the
' result recordset in that same order, so each series index matches a field index. Prices come
' from Rs, but the output sizes come from the Db record count, and only the Pivot field is kept in
' CalculateFields.
Imports System.Drawing

Public Class TechnicalPIVOT
    Inherits Technical

    ''' <summary>
    ''' Each name serves as both the LineSerie name and the output field name, and also as the label
    ''' in the display name.
    ''' </summary>
    Private Const PP_PIVOT_STRING As String = "Pivot"
    Private Const PP_R1_STRING As String = "R1"
    Private Const PP_R2_STRING As String = "R2"
    Private Const PP_R3_STRING As String = "R3"
    Private Const PP_S1_STRING As String = "S1"
    Private Const PP_S2_STRING As String = "S2"
    Private Const PP_S3_STRING As String = "S3"

    ''' <summary>
    ''' Series are added top to bottom. Calculate relies on positions 0 to 6 when it sets display
    ''' names, and the AddField sequence follows the same order, so a reorder here must be repeated
    ''' in both places.
    ''' </summary>
    Public Sub New()
        Name = "Pivot Points Level"
        Symbol = "PIVOT"
        _IndicatorGroup = GroupTypes.Index 'Level
        Dim NewSerie As New LineSerie(PP_R3_STRING, ColorTranslator.FromHtml("#008000"))
        LineSeries.Add(NewSerie)
        NewSerie.DisplayType = LineSerie.LineSerieTypes.Stair
        '-----
        NewSerie = New LineSerie(PP_R2_STRING, ColorTranslator.FromHtml("#8080FF"))
        LineSeries.Add(NewSerie)
        NewSerie.DisplayType = LineSerie.LineSerieTypes.Stair
        '-----
        NewSerie = New LineSerie(PP_R1_STRING, ColorTranslator.FromHtml("#FF8000"))
        LineSeries.Add(NewSerie)
        NewSerie.DisplayType = LineSerie.LineSerieTypes.Stair
        '-----
        NewSerie = New LineSerie(PP_PIVOT_STRING, ColorTranslator.FromHtml("#00FFFF"))
        LineSeries.Add(NewSerie)
        NewSerie.DisplayType = LineSerie.LineSerieTypes.Stair
        '-----
        NewSerie = New LineSerie(PP_S1_STRING, ColorTranslator.FromHtml("#FF8000"))
        LineSeries.Add(NewSerie)
        NewSerie.DisplayType = LineSerie.LineSerieTypes.Stair
        '-----
        NewSerie = New LineSerie(PP_S2_STRING, ColorTranslator.FromHtml("#8080FF"))
        LineSeries.Add(NewSerie)
        NewSerie.DisplayType = LineSerie.LineSerieTypes.Stair
        '-----
        NewSerie = New LineSerie(PP_S3_STRING, ColorTranslator.FromHtml("#008000"))
        LineSeries.Add(NewSerie)
        NewSerie.DisplayType = LineSerie.LineSerieTypes.Stair

        LineSize = TechnicalPIVOT.LineSizes.Thin
        CreateOnDefaultPanel = True
        SupportOverlays = True
        isOverlaysOnly = True
        Description = "A technical analysis indicator used to determine the overall trend of the market over different time frames. The pivot point itself is simply the average of the high, low and closing prices from the previous trading day. On the subsequent day, trading above the pivot point is thought to indicate ongoing bullish sentiment, while trading below the pivot point indicates bearish sentiment."
        UsingPRSTFEX = True
        isSignal = True
    End Sub

    Public Overrides Sub Calculate()
        Dim oDb As Database = Me.Db
        Dim FPivot, FR1, FR2, FR3, FS1, FS2, FS3 As Field
        Dim fClose, fHigh, fLow, Pivot, resistance1, resistance2, curHigh, curLow As Double
        Dim I, iRecordCount, SI As Integer
        Dim oRs As Recordset
        Dim _pivot As Double
        Dim f, fDayHigh, fDayLow As Field

        Dim _sPivot As String = PP_PIVOT_STRING
        Dim _sR1 As String = PP_R1_STRING
        Dim _sR2 As String = PP_R2_STRING
        Dim _sR3 As String = PP_R3_STRING
        Dim _sS1 As String = PP_S1_STRING
        Dim _sS2 As String = PP_S2_STRING
        Dim _sS3 As String = PP_S3_STRING

        iRecordCount = oDb.GetRecordCount()
        ' Errors from here on jump to err_ and come back out as error 1104; the first
        ' GetRecordCount call above runs before the handler is active.
        On Error GoTo err_
        f = Rs.GetField("Close")
        fDayHigh = Rs.GetField("High")
        fDayLow = Rs.GetField("Low")

        LineSeries(0).DisplayName = String.Format(".{0} {1}", _sR3, getOptionalString)
        LineSeries(1).DisplayName = String.Format(".{0} {1}", _sR2, getOptionalString)
        LineSeries(2).DisplayName = String.Format(".{0} {1}", _sR1, getOptionalString)

        LineSeries(3).DisplayName = String.Format(".{0} {1}", _sPivot, getOptionalString)

        LineSeries(4).DisplayName = String.Format(".{0} {1}", _sS1, getOptionalString)
        LineSeries(5).DisplayName = String.Format(".{0} {1}", _sS2, getOptionalString)
        LineSeries(6).DisplayName = String.Format(".{0} {1}", _sS3, getOptionalString)

        iRecordCount = oDb.GetRecordCount()
        SI = 1

        FPivot = Nothing
        FR1 = Nothing
        FR2 = Nothing
        FR3 = Nothing
        FS1 = Nothing
        FS2 = Nothing
        FS3 = Nothing

        ' Every output field spans the full record count. Index 0 is never written, because each
        ' level needs a prior bar.
        FPivot = New Field(_sPivot, iRecordCount)
        FR1 = New Field(_sR1, iRecordCount)
        FR2 = New Field(_sR2, iRecordCount)
        FR3 = New Field(_sR3, iRecordCount)
        FS1 = New Field(_sS1, iRecordCount)
        FS2 = New Field(_sS2, iRecordCount)
        FS3 = New Field(_sS3, iRecordCount)

        _pivot = 0
        curHigh = 0
        curLow = 0
        fClose = 0
        fHigh = 0
        fLow = 0
        Pivot = 0
        resistance1 = 0
        resistance2 = 0

        ' The loop starts at 1 so that I - 1 is always a valid previous bar; the levels are
        ' derived only from that previous bar's close, high and low.
        For I = SI To iRecordCount - 1
            'Get from dataset
            _pivot = f.GetValue(I)
            curHigh = fDayHigh.GetValue(I)
            curLow = fDayLow.GetValue(I)

            'Previous period
            fClose = f.GetValue(I - 1)
            fHigh = fDayHigh.GetValue(I - 1)
            fLow = fDayLow.GetValue(I - 1)
            ' If the previous close, high or low is missing, the bar gets no levels, and none of
            ' the seven fields is written for it.
            If fClose = NULL_VALUE OrElse fHigh = NULL_VALUE OrElse fLow = NULL_VALUE Then Continue For

            'Pivot points: 
            Pivot = (fClose + fHigh + fLow) / 3
            ' Pivot is the plain mean of the previous close, high and low. For H=12, L=8, C=10 it
            ' is 30 / 3 = 10.
            FPivot.SetValue(I, Pivot)

            'R1 = This really adds great value to the trader 
            'as resistance one should only be used as profit target not as short sell Price:
            resistance1 = 2 * Pivot - fLow
            ' resistance2 holds the S1 level, which mirrors R1 about the pivot. With the example,
            ' R1 = 20 - 8 = 12 and S1 = 20 - 12 = 8.
            resistance2 = 2 * Pivot - fHigh
            ' R2 and S2 below sit one previous range (R1 - S1 = H - L) either side of the pivot.
            ' R3 and S3 extend twice the pivot's distance from the low or the high. The example
            ' gives R2 14, S2 6, R3 12 + 4 = 16 and S3 8 - 4 = 4.
            FR1.SetValue(I, resistance1)
            FS1.SetValue(I, resistance2)

            'R2
            FR2.SetValue(I, Pivot + ((resistance1) - resistance2))

            'S2
            FS2.SetValue(I, Pivot + ((resistance2) - resistance1))

            'R3
            FR3.SetValue(I, fHigh + (2 * (Pivot - fLow)))

            'S3
            FS3.SetValue(I, fLow - (2 * (fHigh - Pivot)))
        Next I

        If Result IsNot Nothing Then
            Result.Dispose()
        End If
        oRs = New Recordset

        ' Fields go in the same R3-to-S3 order as the line series, so each series maps onto the
        ' field at its own index.
        oRs.AddField(FR3)
        oRs.AddField(FR2)
        oRs.AddField(FR1)
        oRs.AddField(FPivot)

        oRs.AddField(FS1)
        oRs.AddField(FS2)
        oRs.AddField(FS3)

        ' Only Pivot is cached, keyed by its field name; the other six levels exist only in
        ' Result.
        If Me.CalculateFields.ContainsKey(FPivot.Fieldname) Then
            Me.CalculateFields(FPivot.Fieldname) = FPivot
        Else : Me.CalculateFields.Add(FPivot.Fieldname, FPivot)
        End If

        Result = oRs
        Exit Sub

err_:
        ' Any runtime error after the handler is armed is rethrown as 1104 with a fixed message.
        Err.Raise(1104, "Pivot Point", "Error calculating")
    End Sub

End Class
