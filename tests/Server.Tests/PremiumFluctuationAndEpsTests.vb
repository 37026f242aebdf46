Imports System.Net
Imports Xunit

''' <summary>
''' Cmd 005's %Premium of the foreign board, #092_C's High, Low and
''' average price with every row (048 computes %Fluct with them), and the Stock Focus Financial
''' page's EPS on the listed shares; the day is over.
''' </summary>
<Collection("SmartWS")>
Public Class PremiumFluctuationAndEpsTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub TheQuoteGivesThePremiumOfTheForeignBoard()
        ' trades.txt: KBANK last 149.00, KBANK-F last 151.00; (151 - 149) * 100 / 149 = 1.342.
        Dim arrQuote As String() = oFixture.NewService().ReturnValue("USER", "005", "KBANK").Split(";"c)
        Assert.Equal({"1.342", "151.00"}, {arrQuote(31), arrQuote(37)})
    End Sub

    <Fact>
    Public Sub TheAdvancedBoardSendsHighLowAndAverageWithARowOfOtherColumns()
        ' Only %Fluct (54) asked; PTT today: high 34.75, low 34.25 (trades.txt).
        Dim oPack As New TorneRel.Libraries.Compression.CompressString(Text.Encoding.UTF8) With {.Passphrase = "USER"}
        oPack.UnCompressed = "'PTT'|'54'|True"
        oPack.Compressed = oFixture.NewService().ReturnValue("USER", "#092_C", oPack.Compressed)
        Dim arrFields As String() = oPack.UnCompressed.Split("#"c)
        Assert.Contains("7;34.75", arrFields)
        Assert.Contains("8;34.25", arrFields)
        Assert.Contains(arrFields, Function(f) f.StartsWith("30;34."))
    End Sub

    <Fact>
    Public Sub FinancialEpsIsOnTheListedShares()
        ' PTT 2026 Q3: net profit 19,779.4 million (quarters.txt) on 28,562,996,250 listed shares (set_book.txt).
        Using oClient As New WebClient()
            Dim strPage As String = oClient.DownloadString("http://127.0.0.1:" & oFixture.Port & "/stockfocus/financial.aspx?userid=USER&symbol=PTT")
            Assert.Matches("<tr><td>2026 Q3 +</td>(<td>[^<]*</td>){5}<td>0\.69 +</td></tr>", strPage)
        End Using
    End Sub

End Class
