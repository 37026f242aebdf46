Imports Xunit

''' <summary>
''' Cmd 037 gives the TFEX series' underlying (tfex_series.txt) at fields 34-38
''' (last, % change, prev, ceiling, floor), as 059 wcThreeBBO reads them for the underlying row;
''' the day is over.
''' </summary>
<Collection("SmartWS")>
Public Class TfexUnderlyingTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub TheSeriesGivesItsUnderlyingAsTheIndexAndTheStockRepliesDo()
        Dim oService As TorneRel.Libraries.WebService.wsRef.Service = oFixture.NewService()
        ' S50Z26 on SET50: Cmd 0161's level and % change on indices.txt's 872.15, no ceiling or floor.
        Dim arrIndex As String() = oService.ReturnValue("USER", "0161", "SET50").Split(";"c)
        Dim arrSeries As String() = oService.ReturnValue("USER", "037", "S50Z26").Split(";"c)
        Assert.Equal({arrIndex(1), arrIndex(3), "872.15", "0", "0"}, arrSeries.Skip(34).Take(5))
        ' PTTZ26 on PTT: last 34.75 on prev 34.25 (trades.txt, symbols.txt), ceiling and floor +/- 30% to the tick.
        arrSeries = oService.ReturnValue("USER", "037", "PTTZ26").Split(";"c)
        Assert.Equal({"34.75", "1.46", "34.25", "44.50", "24.00"}, arrSeries.Skip(34).Take(5))
    End Sub

End Class
