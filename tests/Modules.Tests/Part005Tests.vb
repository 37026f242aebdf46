' Tests a hosted fund price board that pages lists of fund codes and fills each row from the fund
' API. NewBoard sets up paging and loads the control. LoadSymbolList then takes a semicolon list
' and a page index. Rows are filled asynchronously from row 2, so each test first waits for a
' known symbol in a known row. It then checks the columns named by idx.
Imports TorneRel.Windows.Forms.PriceFundMultiPage
Imports Xunit

<Collection("SmartWS")>
Public Class Part005Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created, paged and loaded as 069 wcFundPriceNormal does, on the stand-in's fund API.</summary>
    Private Function NewBoard() As ucPriceFundMultiPage
        Dim oBoard As New ucPriceFundMultiPage With {.KeyAuth = "USER", .URL = "http://127.0.0.1:" & oFixture.Port & "/FundAPI"}
        Host(oBoard)
        ' The paging test calls InnitialPages again with 2 before it loads page index 1.
        oBoard.InnitialPages(1, 4)
        oBoard.LoadControl()
        Return oBoard
    End Function

    <Fact>
    Public Sub ShowsEachFundOfTheListWithItsNavChangeAndReturns()
        Dim oBoard As ucPriceFundMultiPage = NewBoard()
        ' Empty entries leave their rows blank: KFSDIV goes to row 2, SCBSET to row 3, and row 4
        ' stays empty.
        oBoard.LoadSymbolList("KFSDIV;SCBSET;;", 0)
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(3, 1) = "SCBSET"))
        ' data/funds.txt: KFSDIV NAV 18.2520 on 18.1105, Equity General, 1Y 9.12 %, risk 6.
        Assert.Equal("KFSDIV", oBoard.oGridList.TextMatrix(2, idx.Symbol))
        Assert.Equal("Equity General", oBoard.oGridList.TextMatrix(2, idx.FundTypeName))
        Assert.Equal(18.252, CDbl(oBoard.oGridList.TextMatrix(2, idx.NAV)))
        ' The change column shows %Chg by default: 0.1415 / 18.1105 = 0.7813 %.
        Assert.Equal("0.7813", oBoard.oGridList.TextMatrix(2, idx.ChgPChg))
        Assert.Equal(9.12, CDbl(oBoard.oGridList.TextMatrix(2, idx.Return1Y)))
        Assert.Equal("Download", oBoard.oGridList.TextMatrix(2, idx.FactSheet))
        ' SCBSET fell from 22.4895 to 22.4010: -0.3935 %.
        Assert.Equal("-0.3935", oBoard.oGridList.TextMatrix(3, idx.ChgPChg))
        Assert.Equal("", oBoard.oGridList.TextMatrix(4, idx.Symbol))
    End Sub

    <Fact>
    Public Sub ACodeThatIsNoFundLeavesItsRowEmpty()
        Dim oBoard As ucPriceFundMultiPage = NewBoard()
        oBoard.LoadSymbolList("NOFUND;KT-FIXED", 0)
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(3, 1) = "KT-FIXED"))
        ' An unknown code keeps its row but gets no NAV. KT-FIXED shows "-" instead of a fact
        ' sheet link.
        Assert.Equal("", oBoard.oGridList.TextMatrix(2, idx.NAV))
        Assert.Equal("-", oBoard.oGridList.TextMatrix(3, idx.FactSheet))
    End Sub

    <Fact>
    Public Sub ClearingARowAndTurningThePageLeavesTheNewPageAlone()
        Dim oBoard As ucPriceFundMultiPage = NewBoard()
        oBoard.InnitialPages(2, 4)
        ' Page 1 gets KFSDIV and page 0 gets SCBSET. Row 2 shows whichever list was loaded last.
        oBoard.LoadSymbolList("KFSDIV;;;", 1)
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(2, 1) = "KFSDIV"))
        oBoard.LoadSymbolList("SCBSET;;;", 0)
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(2, 1) = "SCBSET"))
        ' Enter on the empty editor of the first row clears it; the next page is shown at once.
        CType(FieldOf(oBoard, "ComboBox_Autocomplete"), ComboBox).Visible = True
        oBoard.GetType().GetMethod("ComboBox_Autocomplete_KeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(oBoard, New Object() {Nothing, New KeyEventArgs(Keys.Return)})
        ' After page 0's first row is cleared, turning to page 1 must still show KFSDIV a second
        ' later.
        oBoard.SetPageIndex(1)
        PumpUntil(Function() False, 1000)
        Assert.Equal("KFSDIV", oBoard.oGridList.TextMatrix(2, 1))
    End Sub

End Class
