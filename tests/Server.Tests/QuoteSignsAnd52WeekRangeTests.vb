Imports Xunit

''' <summary>
''' The quote of Cmd 005 gives the symbol's signs (field 32), its company id
''' (36) and its 52-week high and low (38/39), which 058 wcThreeBBO shows and opens Stock Focus by.
''' </summary>
<Collection("SmartWS")>
Public Class QuoteSignsAnd52WeekRangeTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function Quote(ByVal strSymbol As String, Optional ByVal oServer As ServerFixture = Nothing) As String()
        Return If(oServer, oFixture).NewService().ReturnValue("USER", "005", strSymbol).Split(";"c)
    End Function

    <Fact>
    Public Sub TheQuoteGivesTheSymbolsSigns()
        ' signs.txt posts C on SCC; PTT has no XD date today (dividends.txt, financials.txt).
        Assert.Equal({"C", ""}, {Quote("SCC")(32), Quote("PTT")(32)})
    End Sub

    <Fact>
    Public Sub TheCompanyIdLeadsTheStockFocusPagesBackToTheSymbol()
        Dim strComId As String = Quote("SCC")(36)
        Assert.Equal("1107", strComId)
        Assert.Equal("SCC", SmartWS.CompanyPages.SymbolOf(New Specialized.NameValueCollection From {{"com_id", strComId}}))
    End Sub

    <Fact>
    Public Sub The52WeekRangeIsOfTheYearsHistoryAndTodaysTrades()
        ' history.txt since a year ago: PTT 38.89 (2026-02-27) / 30.03 (2026-09-30); KBANK 172.68 / 129.40.
        Assert.Equal({"38.89", "30.03", "172.68", "129.40"}, Quote("PTT").Skip(38).Take(2).Concat(Quote("KBANK").Skip(38).Take(2)).ToArray())
    End Sub

    <Fact>
    Public Sub The52WeekLowBeforeTheFirstTradeIsTheHistorys()
        ' No client has connected: no trade yet, whose day low (0) must not be taken.
        Using oDay As New ServerFixture(False)
            Assert.Equal("30.03", Quote("PTT", oDay)(39))
        End Using
    End Sub

End Class
