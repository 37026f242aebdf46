Imports System.Globalization
Imports Xunit

''' <summary>
''' Cmd 0179 ends a row with the symbol's last price so far today where it has
''' traded (090 ucNVDRCostAvgAnalysis shows it as Last), not its last close.
''' </summary>
<Collection("SmartWS")>
Public Class NvdrCostAverageLastTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub TheNvdrCostAveragesLastIsTodaysTradedLast()
        ' Asked as 090 asks (mode 2, its last 5 days); PTT last 34.75 (trades.txt) on a close of 34.25.
        Dim strToday As String = Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
        Dim strReply As String = oFixture.NewService().ReturnValue("USER", "0179", String.Join("|", "2", "PTT", strToday, strToday, "5"))
        Assert.Equal(34.75, Val(strReply.Split("#"c)(2).Split(";"c)(10)))
    End Sub

End Class
