' Loads the combination series control against the shared SmartWS server and checks the grid that
' shows a combination, its two legs with their class status, and its depth book. Loaded hosts the
' control and registers the combination in both the autocomplete source and SymbolList. It then
' waits for LoadComplete, because the data arrives only after LoadControl returns. Each test
' disposes the control through Using.
Imports SmartWS
Imports TorneRel.Windows.Forms.CombinationSeries
Imports Xunit

''' <summary>
''' Tests in one xUnit collection share the server fixture and do not run in parallel with each
''' other.
''' </summary>
<Collection("SmartWS")>
Public Class Part023Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 CombinationSeries does, loaded on a combination.</summary>
    Private Function Loaded() As wcCombinationSeries
        Dim wc As New wcCombinationSeries With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        ControlDriver.Host(wc)
        wc.FontName = "Arial"
        wc.FontSize = 9
        wc.AutoComplete = True
        ' With AutoComplete on, only symbols in this source are accepted; the second test shows
        ' another symbol is refused.
        wc.ComboBox.AutoCompleteCustomSource.Add("S50Z26H27")
        Dim bLoaded As Boolean
        AddHandler wc.LoadComplete, Sub(s, t) bLoaded = True
        wc.SymbolList = "S50Z26H27"
        wc.LoadControl()
        Assert.True(ControlDriver.PumpUntil(Function() bLoaded))
        Return wc
    End Function

    <Fact>
    Public Sub ShowsTheLegsTheirStatusAndTheBookAndFollowsLiveDepth()
        Using wc As wcCombinationSeries = Loaded()
            Dim oGrid As clsGridList.clsGridList = ControlDriver.FieldOf(wc, "oGridList")
            Assert.Equal("S50Z26H27", oGrid.TextMatrix(1, 2))
            ' The expected text is built from the same OrderBook status lookup, so the check
            ' follows the fixture's data.
            Assert.Equal("S50Z26 (" & OrderBook.ClassStatus("TXIF") & ")", oGrid.TextMatrix(2, 2))
            Assert.Equal("S50H27 (" & OrderBook.ClassStatus("TXIF") & ")", oGrid.TextMatrix(2, 4))
            ' Level 1 and 3 of data/orderbook.txt: bid 3.2 x 10, ask 3.4 x 12; bid 3.0 x 8, ask 3.7 x 5.
            Assert.Equal({"10", "3.20", "3.40", "12"}, {oGrid.TextMatrix(4, 1), oGrid.TextMatrix(4, 2), oGrid.TextMatrix(4, 3), oGrid.TextMatrix(4, 4)})
            Assert.Equal({"8", "3.00", "3.70", "5"}, {oGrid.TextMatrix(6, 1), oGrid.TextMatrix(6, 2), oGrid.TextMatrix(6, 3), oGrid.TextMatrix(6, 4)})

            ' A bid-side line carries five price and volume pairs, then a time. Rows 4 to 8 are
            ' levels 1 to 5, so 3.3 x 7 lands in row 4 and 2.9 x 4 in row 8.
            wc.DataIn("3Q,S50Z26H27;B;3.3;7;3.2;10;3.1;25;3.0;8;2.9;4;10:45:00")
            Assert.Equal({"7", "3.30"}, {oGrid.TextMatrix(4, 1), oGrid.TextMatrix(4, 2)})
            Assert.Equal({"4", "2.90"}, {oGrid.TextMatrix(8, 1), oGrid.TextMatrix(8, 2)})
            ' Only bids came in, so the ask column keeps 3.40.
            Assert.Equal("3.40", oGrid.TextMatrix(4, 3))
        End Using
    End Sub

    <Fact>
    Public Sub ASymbolOutsideTheListKeepsTheShownCombination()
        Using wc As wcCombinationSeries = Loaded()
            Dim bRequested As Boolean
            AddHandler wc.StartGetWs, Sub(s, t) bRequested = True
            ' The symbol is not in the autocomplete source, so SymbolList keeps the shown
            ' combination and no StartGetWs request is raised.
            wc.SymbolList = "S50Z26M27"
            Assert.Equal("S50Z26H27", wc.SymbolList)
            Assert.False(bRequested)
        End Using
    End Sub

End Class
