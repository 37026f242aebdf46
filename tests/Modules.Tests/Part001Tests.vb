' Tests a hosted accumulated NVDR ranking control against the shared server fixture. The helper
' wires the load-complete and description events and sets the period list, saved mode, type,
' period and dates. It then loads the control and pumps until both events have fired, handing the
' description back ByRef. Tests then read the ranking grid by row and column, with ranked stocks
' from row 2 and the rank, symbol, last price, change and amounts in fixed columns.
Imports AccumulateNvdrRanking
Imports TorneRel.Libraries.StockGridView
Imports Xunit

<Collection("SmartWS")>
Public Class Part001Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 AccNvdrRanking does, with its default period list and
    ''' the font RefreshProperties gives it.</summary>
    Private Function LoadRanking(ByVal strMode As String, ByVal strModeType As String, ByVal strStart As String, ByVal strEnd As String,
                                 ByRef strDescription As String) As ucAccumulateNvdrRanking
        Dim oControl As New ucAccumulateNvdrRanking With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .FontName = "Tahoma", .FontSize = 9}
        ' strRemark starts as Nothing so the wait can tell an empty description, which is a valid
        ' result, from no description yet.
        Dim bDone As Boolean, strRemark As String = Nothing
        AddHandler oControl.LoadComplete, Sub(s, t) bDone = True
        AddHandler oControl.SetDescription, Sub(s) strRemark = s
        Host(oControl)
        ' Entries are label;days pairs separated by pipes, and SaveRankingPeriod "5" matches the 5
        ' Day(s) entry.
        oControl.RankingPeriods = "1 Day(s);1|5 Day(s);5|10 Day(s);10|1 Month(s);30"
        oControl.SaveRankingMode = strMode
        oControl.SaveRankingPeriod = "5"
        oControl.SaveRankingModeType = strModeType
        oControl.StartDate = strStart
        oControl.EndDate = strEnd
        oControl.LoadControl()
        ' Both events are required because the description is raised separately from load
        ' completion.
        Assert.True(PumpUntil(Function() bDone AndAlso strRemark IsNot Nothing))
        strDescription = strRemark
        Return oControl
    End Function

    <Fact>
    Public Sub RanksTheNetBuyingOfTheLastFiveDays()
        ' nvdr.txt, 2026-12-07 to 12-11: CPALL, PTT, SCC and DELTA were bought on balance.
        Dim strRemark As String = Nothing
        Dim oGrid As StockGridList = LoadRanking("1", "1", "", "", strRemark).oGridlist
        Assert.Equal(5, oGrid.Rows)
        Assert.Equal({"CPALL", "PTT", "SCC", "DELTA"}, {oGrid.TextMatrix(2, 2), oGrid.TextMatrix(3, 2), oGrid.TextMatrix(4, 2), oGrid.TextMatrix(5, 2)})
        Assert.Equal("1", oGrid.TextMatrix(2, 1))
        ' Column 6 is compared as a number to two decimals, so thousands separators in the text do
        ' not matter.
        Assert.Equal(2415.54, CDbl(oGrid.TextMatrix(2, 6)), 2)
        Assert.Equal(58.99, CDbl(oGrid.TextMatrix(2, 7)), 2)
        ' Chg is the close at the period's end less the close before it: 58.75 - 55.71.
        Assert.Equal(3.04, CDbl(oGrid.TextMatrix(2, 4)), 2)
        Assert.Equal("*Remark : Data between 07/12/2026 - 11/12/2026", strRemark)
    End Sub

    <Fact>
    Public Sub ALiveTradeUpdatesTheLastPriceOfARankedStock()
        Dim strRemark As String = Nothing
        Dim oControl As ucAccumulateNvdrRanking = LoadRanking("1", "1", "", "", strRemark)
        Dim oGrid As StockGridList = oControl.oGridlist
        ' PTT is ranked on row 3, so its last price is replaced by 34.75. BE8 is not ranked, so
        ' the row count must stay 5.
        oControl.DataIn(LeLine("PTT", 34.75, 500, 34.25))
        oControl.DataIn(LeLine("BE8", 12.5, 100, 12.3))
        Assert.Equal(34.75, CDbl(oGrid.TextMatrix(3, 3)))
        Assert.Equal(5, oGrid.Rows)
    End Sub

    <Fact>
    Public Sub AStartDateAfterTheEndDateListsNothing()
        Dim strRemark As String = Nothing
        ' With a start date after the end date, only the first row remains and the description is
        ' empty.
        Dim oGrid As StockGridList = LoadRanking("2", "2", "2026-12-09", "2026-12-01", strRemark).oGridlist
        Assert.Equal(1, oGrid.Rows)
        Assert.Equal("", strRemark)
    End Sub

    <Fact>
    Public Sub AnEmptyPeriodListLeavesTheToolbarUsable()
        Dim oControl As New ucAccumulateNvdrRanking With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .FontName = "Tahoma", .FontSize = 9}
        Host(oControl)
        oControl.RankingPeriods = ""
        oControl.LoadControl()
        ' With no periods to choose from, the top menu panel must still be enabled after the load.
        Assert.True(oControl.Controls.Find("pnlTopMenu", True)(0).Enabled)
    End Sub

End Class
