' Checks the block-trade board. LoadedBoard hosts and loads the board and waits for LoadComplete.
' SummaryRow finds a symbol's row in the summary grid. The tests check today's deals and their
' summary, then live "3G" deals adding to the summary and "36" cancellations taking away from it.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.BlockTradeSummary
Imports Xunit

<Collection("SmartWS")>
Public Class Part018Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The board set up and loaded as 069 BlockTradeSummary.vb does it.</summary>
    Private Function LoadedBoard(ByVal oForm As Form) As wcBlockTrade
        Dim wc As New wcBlockTrade With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .Dock = DockStyle.Fill}
        Dim bDone As Boolean
        AddHandler wc.LoadComplete, Sub(s, t) bDone = True
        oForm.Controls.Add(wc)
        oForm.Show()
        wc.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return wc
    End Function

    Private Shared Function SummaryRow(ByVal oGrid As StockGridList, ByVal strSymbol As String) As Integer
        ' The scan covers rows 1 to Rows inclusive and returns the first match, or -1 if none.
        For intRow As Integer = 1 To oGrid.Rows
            If oGrid.TextMatrix(intRow, 1) = strSymbol Then Return intRow
        Next
        Return -1
    End Function

    <Fact>
    Public Sub ShowsTodaysDealsAndTheSummaryOfTheDealsThatStand()
        Using oForm As New Form With {.Width = 900, .Height = 400}
            Dim wc = LoadedBoard(oForm)
            ' data/blocktrades.txt: deal 3 is S50Z26 30 @ 863.1, cancelled
            Assert.Equal("S50Z26", wc.oGridDeal.TextMatrix(3, 2))
            Assert.Equal("10:40:02", wc.oGridDeal.TextMatrix(3, 6))
            Assert.Equal("Cancelled", wc.oGridDeal.TextMatrix(3, 7))
            ' PTTZ26: 200 @ 34.40 and 150 @ 34.55, multiplier 1000
            Dim intRow = SummaryRow(wc.oGridSum, "PTTZ26")
            Assert.Equal("350", wc.oGridSum.TextMatrix(intRow, 2))
            ' Value in millions: (200*34.40 + 150*34.55)*1000 = (6880 + 5182.5)*1000 = 12,062,500,
            ' shown as "12.06".
            Assert.Equal("12.06", wc.oGridSum.TextMatrix(intRow, 3))
            ' S50Z26 counts only the 50 contracts that stand
            Assert.Equal("50", wc.oGridSum.TextMatrix(SummaryRow(wc.oGridSum, "S50Z26"), 2))
        End Using
    End Sub

    <Fact>
    Public Sub LiveDealsAddToTheSummaryAndCancellationsTakeAway()
        Using oForm As New Form With {.Width = 900, .Height = 400}
            Dim wc = LoadedBoard(oForm)
            ' Symbol;Timestamp;Price;Volume;...;multiplier;last field
            wc.DataIn("3G,PTTZ26;15:20:00;34.60;100;1000;0")
            Assert.Equal("PTTZ26", wc.oGridDeal.TextMatrix(7, 2))
            Dim intRow = SummaryRow(wc.oGridSum, "PTTZ26")
            Assert.Equal("450", wc.oGridSum.TextMatrix(intRow, 2))
            Assert.Equal("15.52", wc.oGridSum.TextMatrix(intRow, 3))

            ' The "C" field marks this deal as cancelled, and row 8 shows it. S50H27's standing
            ' volume drops to zero.
            wc.DataIn("36,S50H27;15:30:00;859.2;25;C;200;0")
            Assert.Equal("Cancelled", wc.oGridDeal.TextMatrix(8, 7))
            ' all of S50H27 is cancelled: it leaves the summary
            Assert.Equal(-1, SummaryRow(wc.oGridSum, "S50H27"))
            ' Removing S50H27 must leave the other symbols' rows in place.
            Assert.NotEqual(-1, SummaryRow(wc.oGridSum, "USDZ26"))
        End Using
    End Sub

End Class
