Imports prjRanking
Imports Xunit

<Collection("SmartWS")>
Public Class Part019Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Shared Function Symbols(ByVal oControl As wcRanking, ByVal intCount As Integer) As String()
        Return Enumerable.Range(2, intCount).Select(Function(r) oControl.oGridList.TextMatrix(r, 1)).ToArray()
    End Function

    ''' <summary>
    ''' Created as 069 Ranking does for a ranking (the SET gainers by default), with historical days
    ''' allowed, and loaded until the first ranking and the list of past days have come.
    ''' </summary>
    Private Function LoadGainers(Optional ByVal eType As wcRanking.enumRankingType = wcRanking.enumRankingType.MainboardGainer) As wcRanking
        Dim oControl As New wcRanking With {.Type = eType, .KeyAuth = "USER", .URL = oFixture.ServiceUrl, .AllowGetHistorical = True}
        Dim iCount As Integer
        AddHandler oControl.LoadComplete, Sub(s, t) iCount += 1
        Host(oControl)
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() iCount >= 1 AndAlso oControl.ListOfHistoricalDay.Count > 0))
        Return oControl
    End Function

    <Fact>
    Public Sub ListsTheDaysGainersAndThoseOfAnEarlierDay()
        ' Today (trades.txt against symbols.txt): PTT +1.46%, KBANK +0.68%, DELTA +0.52%, ADVANC
        ' +0.43%; the day before (history.txt, 2026-12-11): SCC +1.01%, DELTA +0.59%, ADVANC +0.31%.
        Dim oControl As wcRanking = LoadGainers()
        Assert.Equal({"PTT", "KBANK", "DELTA", "ADVANC"}, Symbols(oControl, 4))
        Assert.Equal("34.75", oControl.oGridList.TextMatrix(2, 2))
        Assert.Equal({"", "2026-12-11"}, oControl.ListOfHistoricalDay.Take(2).ToArray())

        Dim iCount As Integer
        AddHandler oControl.LoadComplete, Sub(s, t) iCount += 1
        oControl.GetPrevProcess()
        Assert.True(PumpUntil(Function() iCount = 1))
        Assert.Equal({"SCC", "DELTA", "ADVANC", ""}, Symbols(oControl, 4))
    End Sub

    <Fact>
    Public Sub ALiveTradeBringsANewGainerToTheTop()
        ' CPALL at 60.00 against 58.75 is +2.13%, ahead of PTT's +1.46%.
        Dim oControl As wcRanking = LoadGainers()
        oControl.DataIn(LeLine("CPALL", 60, 10, 58.75))
        Assert.True(PumpUntil(Function() oControl.oGridList.TextMatrix(2, 1) = "CPALL", 5000))
        Assert.Equal({"CPALL", "PTT", "KBANK", "DELTA"}, Symbols(oControl, 4))
    End Sub

    <Fact>
    Public Sub AnImpactTradeDroppedForItsFallbackChangeListsNoSymbolTwice()
        Dim oControl As wcRanking = LoadGainers(wcRanking.enumRankingType.ImpactGainer)
        ' CPALL comes without Prev; against the fallback 35.00 its 30.00 is a fall, so it is dropped.
        oControl.DataIn(Part012Tests.LeLine("CPALL", "30.00", "0", "0", "0.50"))
        oControl.DataIn(Part012Tests.LeLine("PTT", "34.75", "0.50", "34.25", "1.20"))
        Assert.Equal(1, Symbols(oControl, oControl.oGridList.Rows - 1).Count(Function(s) s = "PTT"))
    End Sub

    <Fact>
    Public Sub ABoardLotTurnedToItsReciprocalAndBackIsKept()
        ' SetBoardLot stores 1 / BoardLot while the volume display is on; a second call gives the lot back.
        Dim oControl As wcRanking = LoadGainers()
        Dim oFirst As clsMainboard = oControl.oList.ListMainboard(0)
        Dim dblLot As Double = oFirst.BoardLot
        Assert.True(dblLot >= 2)
        Dim oSetBoardLot As Reflection.MethodInfo = GetType(wcRanking).GetMethod("SetBoardLot", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        oSetBoardLot.Invoke(oControl, Nothing)
        Assert.Equal(1 / dblLot, oFirst.BoardLot)
        oSetBoardLot.Invoke(oControl, Nothing)
        Assert.Equal(dblLot, oFirst.BoardLot)
    End Sub

    <Fact>
    Public Sub AnAtoAtcTimeTextEndingInTheSeparatorIsSortedByEndTime()
        Using oControl As New wcRanking
            oControl.SetAtoAtcTime("16:30:00;16:40:00;ATC|09:30:00;09:55:00;ATO|")
            Dim oList As clsListATOATC = CType(ControlDriver.FieldOf(oControl, "oListATOATC"), clsListATOATC)
            Assert.Equal({"ATO", "ATC"}, oList.ListATOATC.Select(Function(o) o.NameTime).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ListsTheProjectedOpenGainers()
        ' The first trades of trades.txt against the Prev closes of symbols.txt: DELTA +0.78%,
        ' PTT +0.73%, ADVANC +0.43%, AOT +0.41%, KBANK +0.34%; CPALL and SCC open lower.
        Dim oControl As wcRanking = LoadGainers(wcRanking.enumRankingType.ProjectOpenGainer)
        Assert.Equal({"DELTA", "PTT", "ADVANC", "AOT", "KBANK", ""}, Symbols(oControl, 6))
        Assert.Equal("97.00", oControl.oGridList.TextMatrix(2, 2))
    End Sub

    <Fact>
    Public Sub ListsTheTfexFuturesGainersAndTheSingleStockFuturesByValue()
        ' tfex_trades.txt against tfex_series.txt: S50Z26 +0.17%, GOZ26 +0.17%, S50H27 +0.10%,
        ' USDZ26 +0.09%; options and single stock futures are ranked apart.
        Dim oControl As wcRanking = LoadGainers(wcRanking.enumRankingType.TfexGainer)
        Assert.Equal({"S50Z26", "GOZ26", "S50H27", "USDZ26", ""}, Symbols(oControl, 5))
        Dim oStock As wcRanking = LoadGainers(wcRanking.enumRankingType.TfexValue_SingleStk)
        Assert.Equal({"PTTZ26", ""}, Symbols(oStock, 2))
    End Sub

    <Fact>
    Public Sub NextOnTheLatestDayAsksForNothing()
        Dim oControl As wcRanking = LoadGainers()
        Dim iCount As Integer
        AddHandler oControl.LoadComplete, Sub(s, t) iCount += 1
        oControl.GetNextProcess()
        Assert.False(PumpUntil(Function() iCount > 0, 2000))
        Assert.Equal(0, oControl.IndexListOfHistoricalDay)
        Assert.Equal("PTT", oControl.oGridList.TextMatrix(2, 1))
    End Sub

End Class
