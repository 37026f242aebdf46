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
    ''' Created as 069 Ranking does for the SET gainers, with historical days allowed, and loaded
    ''' until the first ranking and the list of past days have come.
    ''' </summary>
    Private Function LoadGainers() As wcRanking
        Dim oControl As New wcRanking With {.Type = wcRanking.enumRankingType.MainboardGainer, .KeyAuth = "USER", .URL = oFixture.ServiceUrl, .AllowGetHistorical = True}
        Dim iCount As Integer
        AddHandler oControl.LoadComplete, Sub(s, t) iCount += 1
        Host(oControl)
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() iCount = 1 AndAlso oControl.ListOfHistoricalDay.Count > 0))
        Return oControl
    End Function

    <Fact>
    Public Sub ListsTheDaysGainersAndThoseOfAnEarlierDay()
        ' history.txt, 2026-12-11: SCC +1.01%, DELTA +0.59%, ADVANC +0.31%; the day before:
        ' ADVANC, DELTA, CPALL, SCC.
        Dim oControl As wcRanking = LoadGainers()
        Assert.Equal({"SCC", "DELTA", "ADVANC", ""}, Symbols(oControl, 4))
        Assert.Equal("212.00", oControl.oGridList.TextMatrix(2, 2))
        Assert.Equal("2026-12-11", oControl.ListOfHistoricalDay(0))

        Dim iCount As Integer
        AddHandler oControl.LoadComplete, Sub(s, t) iCount += 1
        oControl.GetPrevProcess()
        Assert.True(PumpUntil(Function() iCount = 1))
        Assert.Equal({"ADVANC", "DELTA", "CPALL", "SCC"}, Symbols(oControl, 4))
    End Sub

    <Fact>
    Public Sub NextOnTheLatestDayAsksForNothing()
        Dim oControl As wcRanking = LoadGainers()
        Dim iCount As Integer
        AddHandler oControl.LoadComplete, Sub(s, t) iCount += 1
        oControl.GetNextProcess()
        Assert.False(PumpUntil(Function() iCount > 0, 2000))
        Assert.Equal(0, oControl.IndexListOfHistoricalDay)
        Assert.Equal("SCC", oControl.oGridList.TextMatrix(2, 1))
    End Sub

End Class
