Imports System.Globalization
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The Stock Focus pages Sign History, Security Statistic,
''' Financial, Investment and Fact Sheet, asked as the module menu's Open With (symbol) and the
''' Best Bid Offer's sign cell (com_id) ask for them, computed from the data files; the day is over.
''' </summary>
<Collection("SmartWS")>
Public Class StockFocusStatisticPageTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function Page(ByVal strPage As String, ByVal strQuery As String) As String
        Using oClient As New WebClient()
            Return oClient.DownloadString("http://127.0.0.1:" & oFixture.Port & "/stockfocus/" & strPage & ".aspx?userid=USER&" & strQuery)
        End Using
    End Function

    ''' <summary>The cells of a page's rows, each trimmed, one row a line ("|" between cells).</summary>
    Private Shared Function Cells(ByVal strPage As String) As String()
        Return strPage.Split({vbLf}, StringSplitOptions.None).Where(Function(s) s.StartsWith("<tr>")).Select(Function(s) String.Join("|", Regex.Matches(s, "<t[dh]>(.*?)</t[dh]>").Cast(Of Match).Select(Function(m) m.Groups(1).Value.Trim()))).ToArray()
    End Function

    <Fact>
    Public Sub SignHistoryByComIdListsTheSymbolsXDSigns()
        ' com_id 1103 is KBANK (symbols.txt); its XD of 2025-04-21 (dividends.txt) and the XD that financials.txt announces 5 days on.
        Dim strPage As String = Page("history", "com_id=1103")
        Assert.Contains("<title>Sign History KBANK</title>", strPage)
        Assert.Contains("2025-04-21|XD|6.50|2025-05-09|Excluding Dividend", Cells(strPage))
        Assert.Contains(Date.Today.AddDays(5).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "|XD|-|announced|Excluding Dividend", Cells(strPage))
    End Sub

    <Fact>
    Public Sub SecurityStatisticTakesTheYearsDaysAndToday()
        ' PTT today: 34.50 to 34.75 on 380,000 shares; history.txt's highest within a year 38.89 (2026-02-27), lowest 30.03 (2026-09-30).
        Dim arrCells As String() = Cells(Page("security_statistic", "symbol=PTT"))
        Assert.Contains("Today|Open 34.50|High 34.75|Low 34.25|Last 34.75|Volume 380,000", arrCells)
        Assert.Contains("52-week high|38.89|2026-02-27|52-week low|30.03|2026-09-30", arrCells)
    End Sub

    <Fact>
    Public Sub FinancialGivesEachQuartersResultsAndStatements()
        ' KBANK 2026 Q3: net profit 15,277.8 on revenue 122,222.4 (quarters.txt), EPS on 2,369,327,593 listed shares (set_book.txt).
        Dim arrCells As String() = Cells(Page("financial", "symbol=KBANK"))
        Assert.Contains("2026 Q3|2026-11-14|122,222.4|52,409.7|15,277.8|12.50|6.45", arrCells)
        Assert.Contains("2026 Q3|745,975.1|233,658.0|168,768.0|155,035.2|22,720.6|15,570.1", arrCells)
    End Sub

    <Fact>
    Public Sub InvestmentRatiosAreOnTheLastTrade()
        ' PTT last traded 34.75: on EPS 2.79, book value 38.10 and dividend 2.00 (financials.txt); no P/E on SCC's loss.
        Dim arrCells As String() = Cells(Page("investment", "symbol=PTT"))
        Assert.Equal({"P/E|12.46", "P/BV|0.91", "Dividend yield %|5.76"}, arrCells.Where(Function(s) s.StartsWith("P/") OrElse s.StartsWith("Dividend yield")).ToArray())
        Assert.Contains("P/E|-", Cells(Page("investment", "symbol=SCC")))
    End Sub

    <Fact>
    Public Sub FactSheetSumsUpTheCompanyAndAnUnknownSymbolIsSaid()
        Dim arrCells As String() = Cells(Page("factsheet", "symbol=PTT"))
        Assert.Contains("Company|PTT Public Company Limited", arrCells)
        Assert.Contains("Year 2025|Revenue 573,291.0|Net profit 95,548.5", arrCells)
        Assert.Equal({"No symbol XYZ"}, Cells(Page("factsheet", "symbol=XYZ")))
    End Sub

End Class
