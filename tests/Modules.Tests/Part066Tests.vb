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
    Public Sub LiveVolumeReranksTodaysPage()
        Dim intRequests As Integer
        Dim oControl As wcCompareAVGVol = LoadCompareAvgVol(intRequests)
        ' An LE line for AOT as the real-time port sends it: 2,100 lots traded, 20.54 % of its
        ' 10,224 lots five-day average, AvgVal5 62,600 K฿.
        Dim f(44) As String
        For i As Integer = 0 To 44 : f(i) = "" : Next
        f(0) = "AOT" : f(1) = "61.75" : f(2) = "2100" : f(9) = "61.50" : f(10) = "0.25" : f(11) = "0.41" : f(14) = "20.54" : f(15) = "10224"
        f(17) = "62600" : f(19) = "1200" : f(20) = "900" : f(38) = "42.00" : f(40) = "100" : f(41) = "A" : f(42) = "79.75" : f(43) = "43.25"
        oControl.DataIn("LE," & String.Join(";", f))
        oControl.DataIn("LE," & String.Join(";", f))
        Assert.Equal({"AOT", "PTT", "DELTA", "CPALL", "KBANK"}, Column(oControl, idx.Symbol))
        Assert.Equal("20.54", Column(oControl, idx.PCMPR)(0))
    End Sub

    <Fact>
    Public Sub AVolumeFilterWithTheAverageBoxBlankKeepsALiveSymbolThatPasses()
        Dim intRequests As Integer
        Dim oControl As wcCompareAVGVol = LoadCompareAvgVol(intRequests)
        ' No AvgVal5 bound, %CMPR of 10 or more: AOT's trade at 20.54 % passes and leads.
        oControl.AvgVal5 = ""
        oControl.PCMPR = "10"
        Dim f(44) As String
        For i As Integer = 0 To 44 : f(i) = "" : Next
        f(0) = "AOT" : f(1) = "61.75" : f(2) = "2100" : f(9) = "61.50" : f(10) = "0.25" : f(11) = "0.41" : f(14) = "20.54" : f(15) = "10224"
        f(17) = "62600" : f(19) = "1200" : f(20) = "900" : f(38) = "42.00" : f(40) = "100" : f(41) = "A" : f(42) = "79.75" : f(43) = "43.25"
        oControl.DataIn("LE," & String.Join(";", f))
        oControl.DataIn("LE," & String.Join(";", f))
        Assert.Equal({"AOT", "PTT", "DELTA", "CPALL", "KBANK"}, Column(oControl, idx.Symbol))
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
