' Tests the PE/PBV average control on a symbol and feature, loaded as the host does and awaited
' through LoadComplete. Each row's expected PBV values are the daily closes divided by 213.5 and
' rounded to two places, over the trading dates from today minus the row's day count. The average,
' the minimum and the price at the average are compared. A loss-making symbol must show no P/E
' rows.
Imports TorneRel.Windows.Forms.PePbvAvgAnalysis
Imports Xunit

<Collection("SmartWS")>
Public Class Part093Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 frmPePbvAvgAnalysis does (NewControl, initialParameter, LoadTemplate).</summary>
    Private Function NewControl(ByVal strSymbol As String, ByVal strFeature As String) As ucPePbvAvgAnalysis
        Dim oControl As New ucPePbvAvgAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        oControl.ComboBoxAutoComplete.Items.AddRange({"PTT", "KBANK", "SCC"})
        Host(oControl)
        oControl.PermissionDay = "30,90,120,180"
        oControl.PermissionYear = "1"
        oControl.SymbolList = strSymbol
        oControl.Feature = strFeature
        oControl.DisplayMode = True
        oControl.StrCmb90Day = ""
        oControl.StrCmb120Day = "30D"
        ' The row order checked below, 90D then 30D then 180D, follows from these three settings.
        oControl.StrCmb180Day = ""
        oControl.LoadControl()
        Return oControl
    End Function

    Private Shared Function Grid(ByVal oControl As ucPePbvAvgAnalysis) As DataGridView
        Return CType(FieldOf(oControl, "gridAvg"), DataGridView)
    End Function

    <Fact>
    Public Sub EachPeriodShowsTheAveragePBVAndThePriceAtIt()
        Dim oControl As ucPePbvAvgAnalysis = NewControl("KBANK", "PBV")
        Dim bLoaded As Boolean = False
        AddHandler oControl.LoadComplete, Sub(s, t) bLoaded = True
        Assert.True(PumpUntil(Function() bLoaded))
        Dim arrCloses As Double() = SmartWS.DailyHistory.Closes("KBANK")
        ' Positions in the dates list are taken to match positions in the closes.
        Dim lstDates As List(Of Date) = SmartWS.DailyHistory.TradingDates(arrCloses.Length)
        Assert.Equal(3, Grid(oControl).Rows.Count)
        For Each oRow As DataGridViewRow In Grid(oControl).Rows
            ' Val reads the leading digits, so "90D" gives 90 and the window starts 90 days before
            ' today.
            Dim dtmFrom As Date = Date.Today.AddDays(-CInt(Val(CStr(oRow.Cells(0).Value))))
            ' Each day is rounded before averaging; for example, a close of 427 gives 2.00.
            Dim arrPBV As Double() = Enumerable.Range(0, arrCloses.Length).Where(Function(i) lstDates(i) >= dtmFrom).Select(Function(i) Math.Round(arrCloses(i) / 213.5, 2)).ToArray()
            Assert.Equal(arrPBV.Average().ToString("0.00"), oRow.Cells(1).Value)
            Assert.Equal(arrPBV.Min().ToString("0.00"), oRow.Cells(4).Value)
            ' The price at the average is the average PBV times 213.5.
            Assert.Equal((arrPBV.Average() * 213.5).ToString("0.00"), oRow.Cells(6).Value)
        Next
        Assert.Equal({"90D", "30D", "180D"}, Grid(oControl).Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ALossMakingSymbolShowsNoPEBands()
        Dim oControl As ucPePbvAvgAnalysis = NewControl("SCC", "PE")
        Dim bLoaded As Boolean = False
        AddHandler oControl.LoadComplete, Sub(s, t) bLoaded = True
        Assert.True(PumpUntil(Function() bLoaded))
        Assert.Equal(0, Grid(oControl).Rows.Count)
        ' Instead of bands, the info label must end with "no P/E".
        Assert.EndsWith("no P/E", CType(FieldOf(oControl, "lblInfo"), Label).Text)
        oControl.FindForm().Close()
    End Sub

End Class
