Imports System.Net
Imports Xunit

''' <summary>
''' The Stock Focus pages Overview, Director, Holder, Right Benefits
''' and Paid Up Capital/Par Change, asked as the module menu's Open With asks them (by symbol) and
''' as a Best Bid Offer's sign cell asks Right Benefits (by com_id).
''' </summary>
<Collection("SmartWS")>
Public Class StockFocusCompanyPageTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function Page(ByVal strPageAndQuery As String) As String
        Using oClient As New WebClient()
            Return oClient.DownloadString("http://127.0.0.1:" & oFixture.Port & "/stockfocus/" & strPageAndQuery)
        End Using
    End Function

    <Fact>
    Public Sub OverviewGivesTheCapitalAndTheDaysMarketCap()
        ' PTT: par 1.00 on 28,562,996,250 listed shares (paidup.txt, set_book.txt); last 34.75 after the day's trades.
        Dim strPage As String = Page("overview.aspx?userid=USER&symbol=PTT")
        Assert.Contains("<title>Stock Focus: Overview PTT</title>", strPage)
        Assert.Contains("<td>28,562,996,250", strPage)
        Assert.Contains("<td>Market value (M)  </td><td>992,564", strPage)
    End Sub

    <Fact>
    Public Sub DirectorListsTheBoard()
        Assert.Contains("<td>Mr. Pakorn Thongchai", Page("director.aspx?userid=USER&symbol=KBANK"))
    End Sub

    <Fact>
    Public Sub HolderGivesEachHoldersShareOfTheListedShares()
        ' The last Form 246-2 filing of GLOBAL PENSION FUND left it 9.89% of PTT.
        Assert.Matches("<td>2 +</td><td>GLOBAL PENSION FUND +</td><td>2,824,880,000 +</td><td>9.89 ", Page("holder.aspx?userid=USER&symbol=PTT"))
    End Sub

    <Fact>
    Public Sub RightBenefitsByComIdGivesTheCompanysDividendsAndWarrants()
        ' com_id 1101 is PTT's Secnum; 9999 is no company's.
        Dim strPage As String = Page("right_benefit.aspx?userid=USER&com_id=1101")
        Assert.Contains("<title>Stock Focus: Right Benefits PTT</title>", strPage)
        Assert.Matches("<td>2026-09-01 +</td><td>2026-09-17 +</td><td>Cash dividend +</td><td>0.80 ", strPage)
        Assert.Contains("<td>PTT-W1", strPage)
        Assert.Contains("<td>No company 9999", Page("right_benefit.aspx?userid=USER&com_id=9999"))
    End Sub

    <Fact>
    Public Sub PaidUpCapitalGivesEachChange()
        Dim strPage As String = Page("paidup_capital.aspx?userid=USER&symbol=PTT")
        Assert.Matches("<td>2010-06-15 +</td><td>10.00 +</td><td>2,856,299,625 +</td><td>28,562,996,250 +</td><td>Shares \+156,299,625", strPage)
        Assert.Contains("<td>Par 10.00 to 1.00", strPage)
    End Sub

End Class
