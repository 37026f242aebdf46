Imports prjCompareAVGVol
Imports Xunit

<Collection("SmartWS")>
Public Class Part066Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 CompareAvgVol does for the vertical window.</summary>
    Private Function LoadCompareAvgVol(ByRef intRequests As Integer) As wcCompareAVGVol
        Dim oControl As New wcCompareAVGVol With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .CurDate = Date.Today.ToString("yyyy/MM/dd"),
                                                  .SymbolDWList = New List(Of String), .SymbolDRList = New List(Of String), .SymbolWList = New List(Of String),
                                                  .Type = enumCompareAvgType.Vertical, .DisplayAdvanceMode = enumPermission.Useable,
                                                  .DefaultAvgVal5 = "20", .MaxAvgVal5 = "1000", .MaxPCMPR = "1000", .MaxPChg = "100", .DisplayVolume = False}
        Dim intLoaded As Integer, intStarted As Integer
        AddHandler oControl.LoadComplete, Sub(s, t) intLoaded += 1
        AddHandler oControl.StartGetWs, Sub(s, t) intStarted += 1
        Host(oControl)
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() intLoaded = 1))
        intRequests = intStarted
        Return oControl
    End Function

    Private Function Column(ByVal oControl As wcCompareAVGVol, ByVal intCol As Integer) As String()
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridVertical"), clsGridList.clsGridList)
        Return Enumerable.Range(2, 30).Select(Function(r) oGrid.TextMatrix(r, intCol)).Where(Function(s) s <> "").ToArray()
    End Function

    <Fact>
    Public Sub RanksTodayAndEarlierDaysByVolumeAgainstTheFiveDayAverage()
        ' Today (trades.txt) against days 1-5 of daily.txt, AvgVal5 20 M฿ or more: PTT 3,800 of
        ' 28,186 lots = 13.48 %, DELTA 9.97 %, CPALL 8.92 %, KBANK 8.34 %, AOT 7.34 %.
        Dim intRequests As Integer
        Dim oControl As wcCompareAVGVol = LoadCompareAvgVol(intRequests)
        Assert.Equal({"PTT", "DELTA", "CPALL", "KBANK", "AOT"}, Column(oControl, idx.Symbol))
        Assert.Equal("13.48", Column(oControl, idx.PCMPR)(0))
        Assert.Equal("34.75", Column(oControl, idx.Last)(0))
        ' Prev: the day before today against days 2-6, AvgVal5 of 10 M฿ or more.
        Assert.True(PumpUntil(Function() CType(FieldOf(oControl, "tsbtnPrev"), ToolStripButton).Enabled))
        CType(FieldOf(oControl, "tsbtnPrev"), ToolStripButton).PerformClick()
        Assert.True(PumpUntil(Function() Column(oControl, idx.Symbol).Length = 6))
        Assert.Equal({"PTT", "DELTA", "AOT", "CPALL", "KBANK", "ADVANC"}, Column(oControl, idx.Symbol))
        Assert.Equal("144.20", Column(oControl, idx.PCMPR)(0))
        Assert.Equal(CDate(FieldOf(oControl, "arrCompareAvgDay")(1)).ToString("dd/MM/yy"), CType(FieldOf(oControl, "tslblDescription"), ToolStripLabel).Text)
    End Sub

    <Fact>
    Public Sub NextOnTodaysPageAsksForNothing()
        Dim intRequests As Integer
        Dim oControl As wcCompareAVGVol = LoadCompareAvgVol(intRequests)
        Dim intStarted As Integer
        AddHandler oControl.StartGetWs, Sub(s, t) intStarted += 1
        PumpUntil(Function() CType(FieldOf(oControl, "tsbtnPrev"), ToolStripButton).Enabled)
        CType(FieldOf(oControl, "tsbtnNext"), ToolStripButton).PerformClick()
        Application.DoEvents()
        Assert.Equal(0, intStarted)
        Assert.Equal({"PTT", "DELTA", "CPALL", "KBANK", "AOT"}, Column(oControl, idx.Symbol))
    End Sub

End Class
