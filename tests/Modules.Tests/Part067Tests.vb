Imports prjPriceHL
Imports Xunit

<Collection("SmartWS")>
Public Class Part067Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 PriceHighLow does: one page holding the symbol list.</summary>
    Private Function LoadPriceHL(ByVal strSymbolList As String) As wcPriceHL
        Dim oControl As New wcPriceHL With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        Dim bDone As Boolean
        AddHandler oControl.LoadComplete, Sub(s, t) bDone = True
        Host(oControl)
        ' RefreshProperties: the module's font (mdlMain's TAHOMA 8) and colours
        oControl.FontName = "TAHOMA"
        oControl.FontSize = 8
        oControl.BgColor = Color.Black
        oControl.GridColor = Color.DimGray
        oControl.FlashColor = Color.Yellow
        oControl.InnitialPages(1, 5)
        oControl.nPageIndex = 0
        oControl.SymbolList = strSymbolList
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return oControl
    End Function

    <Fact>
    Public Sub ShowsTheDaysRangeOfStocksAndIndicesAndFollowsTrades()
        ' AOT traded 61.75 then 61.50 on a prev of 61.50 (trades.txt); SET moved by its members' trades (1,385.42 to 1,388.71, high 1,389.12).
        Dim oControl As wcPriceHL = LoadPriceHL("AOT;SET")
        Dim oGrid As clsGridList.clsGridList = oControl.oGridList
        Assert.Equal({"AOT", "61.50", "61.75", "61.75", "61.50", "61.50"},
                     {oGrid.TextMatrix(2, 1), oGrid.TextMatrix(2, 2), oGrid.TextMatrix(2, 3), oGrid.TextMatrix(2, 4), oGrid.TextMatrix(2, 5), oGrid.TextMatrix(2, 6)})
        Assert.Equal("SET", oGrid.TextMatrix(3, 1))
        Assert.Equal(1389.12, CDbl(oGrid.TextMatrix(3, 4)))
        Assert.Equal(1388.71, CDbl(oGrid.TextMatrix(3, 6)))

        ' A trade at 62.00 on the feed raises high and last.
        oControl.DataIn(Part012Tests.LeLine("AOT", "62.00", "0.50", "61.50", "0"))
        Assert.Equal(62.0, CDbl(oGrid.TextMatrix(2, 4)))
        Assert.Equal(62.0, CDbl(oGrid.TextMatrix(2, 6)))
    End Sub

    <Fact>
    Public Sub ASymbolTypedIntoARowIsLoadedThere()
        ' As 069 PriceHighLow fills the editor's list (BackGroundProcess), then space (the row after AOT), "cpall", Enter.
        Dim oControl As wcPriceHL = LoadPriceHL("AOT")
        Dim oChanged As String = Nothing
        AddHandler oControl.ItemChange, Sub(p, s, r) oChanged = s
        oControl.ComBoBox.AutoCompleteCustomSource = New AutoCompleteStringCollection From {"AOT", "CPALL"}
        oControl.OnSpacebar()
        TypeAndEnter(oControl.ComBoBox, "cpall")
        Assert.True(PumpUntil(Function() oChanged IsNot Nothing))
        Assert.Equal("CPALL", oChanged)
        Assert.Equal("CPALL", oControl.oGridList.TextMatrix(3, 1))
        Assert.Equal(58.75, CDbl(oControl.oGridList.TextMatrix(3, 6)))
    End Sub

    <Fact>
    Public Sub AListLongerThanThePageLeavesTheBoardFollowingTrades()
        ' Six symbols for the page's five rows: the list is not loaded, and AOT's row still follows the feed.
        Dim oControl As wcPriceHL = LoadPriceHL("AOT")
        oControl.LoadSymbolList("AOT;SET;PTT;CPALL;KBANK;DELTA", 0)
        oControl.DataIn(Part012Tests.LeLine("AOT", "62.00", "0.50", "61.50", "0"))
        Assert.Equal(62.0, CDbl(oControl.oGridList.TextMatrix(2, 6)))
    End Sub

    <Fact>
    Public Sub LeavesTheRowOfAnUnknownSymbolBlank()
        Dim oGrid As clsGridList.clsGridList = LoadPriceHL("NOSUCH;AOT").oGridList
        Assert.Equal("", oGrid.TextMatrix(2, 1))
        Assert.Equal("AOT", oGrid.TextMatrix(3, 1))
    End Sub

    ''' <summary>Text typed into a board's row editor, then Enter.</summary>
    Friend Shared Sub TypeAndEnter(ByVal oCombo As ComboBox, ByVal strText As String)
        oCombo.Text = strText
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oCombo, {New KeyEventArgs(Keys.Enter)})
    End Sub

End Class
