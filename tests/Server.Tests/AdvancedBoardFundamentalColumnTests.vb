Imports Xunit

''' <summary>
''' #092_C gives Price SET Advance's P/E, P/BV, EPS, dividend yield, listed shares
''' and market cap (M฿) from financials.txt and set_book.txt, on the last price; the day is over.
''' </summary>
<Collection("SmartWS")>
Public Class AdvancedBoardFundamentalColumnTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub TheAdvancedBoardGivesTheFundamentalColumnsFromTheData()
        ' financials.txt: Symbol;EPS;Book value per share;Dividend per share;XD. set_book.txt: Symbol;Listed shares;...
        Dim arrFinancial As String() = SmartWS.OrderBook.Row("financials.txt", "KBANK")
        Dim dblShares As Double = CDbl(SmartWS.OrderBook.Row("set_book.txt", "KBANK")(1))
        Dim oPack As New TorneRel.Libraries.Compression.CompressString(Text.Encoding.UTF8) With {.Passphrase = "USER"}
        oPack.UnCompressed = "'KBANK'|'2','49','50','52','43'|True"
        oPack.Compressed = oFixture.NewService().ReturnValue("USER", "#092_C", oPack.Compressed)
        Dim dict As Dictionary(Of Integer, Double) = oPack.UnCompressed.Split("#"c).Skip(1).ToDictionary(Function(f) CInt(f.Split(";"c)(0)), Function(f) CDbl(f.Split(";"c)(1)))
        Dim dblLast As Double = dict(2)
        ' EPS 51, book value 60 and listed shares 54 come with every row (048 works P/E, P/BV and market cap out of them on a trade).
        Assert.Equal({CDbl(arrFinancial(1)), CDbl(arrFinancial(2)), dblShares}, {dict(51), dict(60), dict(54)})
        Assert.Equal({dblLast / CDbl(arrFinancial(1)), dblLast / CDbl(arrFinancial(2)), CDbl(arrFinancial(3)) * 100 / dblLast, dblShares * dblLast / 1000000}.Select(Function(x) Math.Round(x, 2, MidpointRounding.AwayFromZero)),
                     {dict(49), dict(50), dict(52), dict(43)})
    End Sub

End Class
