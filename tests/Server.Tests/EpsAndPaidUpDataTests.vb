Imports Xunit

''' <summary>
''' The data files agree. Stock Info's EPS (Cmd 0171) is the last four quarters'
''' net profit of the same reply (million baht) over the listed shares (set_book.txt), as the Stock
''' Focus Financial page works it out, and F-Score's "no new shares" (Cmd 0181, F7) holds on each
''' quarter, no paid-up capital (paidup.txt) having changed in the years statements.txt covers.
''' </summary>
<Collection("SmartWS")>
Public Class EpsAndPaidUpDataTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub EpsIsTheLastFourQuartersOverTheListedSharesAndNoSharesWereIssued()
        Dim oService = oFixture.NewService()
        Dim dictBook As Dictionary(Of String, String()) = SmartWS.Quotes.ByFirstField("set_book.txt")
        For Each arrFinancial As String() In SmartWS.DataStore.Rows("financials.txt")
            Dim arrRecords As String() = oService.ReturnValue("USER", "0171", arrFinancial(0)).Split("|"c)
            Dim dblProfit As Double = arrRecords.Skip(1).Take(4).Sum(Function(s) CDbl(s.Split(";"c)(4)))
            Assert.Equal((dblProfit * 1000000.0 / CDbl(dictBook(arrFinancial(0))(1))).ToString("0.00"), arrRecords(0).Split(";"c)(2))
            Assert.All(oService.ReturnValue("USER", "0181", arrFinancial(0) & "|12").Split("|"c), Sub(s) Assert.Equal("1", s.Split(";"c)(7)))
        Next
    End Sub

End Class
