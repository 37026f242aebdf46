' Tests for ucPriceFundAdvance, built by NewBoard with four permitted funds and a saved
' five-column profile. Each test loads two codes with LoadSymbolList, waits for the second row's
' NAV, and then reads cells by column ID through ColumIDColumn, so the tests do not depend on
' column order.
Imports TorneRel.Windows.Forms.PriceFundAdvance
Imports Xunit

<Collection("SmartWS")>
Public Class Part047Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 PriceFundAdvance does, with a saved column profile.</summary>
    Private Function NewBoard() As ucPriceFundAdvance
        ' The fund service is reached at /FundAPI on the fixture's port, not at ServiceUrl.
        Dim oBoard As New ucPriceFundAdvance With {.KeyAuth = "USER", .URL = "http://127.0.0.1:" & oFixture.Port & "/FundAPI", .FontName = "Tahoma", .FontSize = 9,
                                                   .SymbolFund = New List(Of String) From {"KFSDIV", "SCBSET", "KT-FIXED", "TMBGOLD"}}
        ' The profile is name;width entries joined by #, which fixes which columns exist and are
        ' fetched.
        oBoard.SaveColumn = "Symbol;80#NAV;60#Chg;60#Return (%) 1Y;60#Sharp Ratio YTD;60"
        Host(oBoard)
        oBoard.InnitialPages(1, 4)
        oBoard.LoadControl()
        Return oBoard
    End Function

    <Fact>
    Public Sub ShowsEachFundWithTheRiskAndReturnColumnsOfTheProfile()
        Dim oBoard As ucPriceFundAdvance = NewBoard()
        oBoard.LoadSymbolList("TMBGOLD;KFSDIV", 0)
        ' Waiting on row 2 is the last step before the asserts, so row 1 is read only after the
        ' later row has filled.
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(2, oBoard.ColumIDColumn("col_nav")) <> ""))
        ' data/funds.txt and fund_indicators.txt: TMBGOLD NAV 15.8800 (16.0420 before), 1Y return
        ' 19.75 %, Sharpe ratio year to date 1.30.
        Assert.Equal("TMBGOLD", oBoard.oGridList.TextMatrix(1, oBoard.ColumIDColumn("col_Symbol")))
        Assert.Equal(15.88, CDbl(oBoard.oGridList.TextMatrix(1, oBoard.ColumIDColumn("col_nav"))))
        ' The change is 15.88 − 16.042 = −0.162, compared to 4 decimal places.
        Assert.Equal(-0.162, CDbl(oBoard.oGridList.TextMatrix(1, oBoard.ColumIDColumn("col_chg"))), 4)
        Assert.Equal(19.75, CDbl(oBoard.oGridList.TextMatrix(1, oBoard.ColumIDColumn("col_return_1y"))))
        Assert.Equal(1.3, CDbl(oBoard.oGridList.TextMatrix(1, oBoard.ColumIDColumn("colSharpRatio"))))
        Assert.Equal("KFSDIV", oBoard.oGridList.TextMatrix(2, oBoard.ColumIDColumn("col_Symbol")))
    End Sub

    <Fact>
    Public Sub ACodeThatIsNoFundLeavesItsRowEmpty()
        Dim oBoard As ucPriceFundAdvance = NewBoard()
        oBoard.LoadSymbolList("NOFUND;SCBSET", 0)
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(2, oBoard.ColumIDColumn("col_nav")) <> ""))
        ' Row 1 stays empty for NOFUND while SCBSET on row 2 is filled.
        Assert.Equal("", oBoard.oGridList.TextMatrix(1, oBoard.ColumIDColumn("col_nav")))
    End Sub

End Class
