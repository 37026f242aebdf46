Imports Xunit

''' <summary>
''' A TFEX class's or market's continuous chart, as 069 MarketInfoTfex opens the Graph of a row's
''' id with "_CON" after it: Cmd 0056 (as 056 StockChart.RefreshData asks for it) gives its nearest series' chart,
''' the first series of the class or market in tfex_series.txt, under the symbol asked for, as a continuous contract
''' (symbol type 14) of that series (field 7). The day is over.
''' </summary>
<Collection("SmartWS")>
Public Class ContinuousChartReplyTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function Reply(ByVal strParam As String) As String()
        Return oFixture.NewService().ReturnValue("USER", "0056", strParam).Split("#"c)
    End Function

    <Fact>
    Public Sub AClasssContinuousChartIsItsNearestSeriesChart()
        ' TXIF's first series S50Z26: its days, today's bar and five-minute bars, titled TXIF_CON, continuous, of S50Z26.
        For Each strParam As String In {"|3|1||", "|1|5||"}
            Dim arrSeries As String() = Reply("S50Z26" & strParam)
            Dim arrCon As String() = Reply("TXIF_CON" & strParam)
            Assert.NotEqual("", arrCon(0))
            arrSeries(1) = "TXIF_CON" : arrSeries(3) = "14" : arrSeries(7) = "S50Z26"
            Assert.Equal(arrSeries, arrCon)
        Next
    End Sub

End Class
