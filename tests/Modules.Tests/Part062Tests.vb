' Checks the top-ranking control's P/E ranking against the shared server and its handling of a
' hand-built reply. LoadTopRanking hosts the control without showing it, sets ranking and sort
' before LoadControl and waits for LoadComplete. The tests then read the private grid, date label
' and item list through FieldOf; the last one clears both, then calls the private reply handler
' through reflection to feed a crafted reply.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.TopRanking
Imports Xunit

<Collection("SmartWS")>
Public Class Part062Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 TopRanking does for a feature's ranking and sort.</summary>
    Private Function LoadTopRanking(ByVal eRanking As enumRankingType, ByVal eSort As enumSortType) As wcTopRanking
        Dim oControl As New wcTopRanking With {.URL = oFixture.ServiceUrl, .KeyAuth = "USER"}
        Dim bDone As Boolean
        AddHandler oControl.LoadComplete, Sub(s, t) bDone = True
        ' HostUnshown hosts the control without showing it; the ranking and sort are set before
        ' LoadControl, which reads them.
        HostUnshown(oControl)
        oControl.RankingType = eRanking
        oControl.SortType = eSort
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return oControl
    End Function

    <Fact>
    Public Sub RanksByPEFromTheLowestWithTheDate()
        ' P/E = last price / EPS (trades.txt, financials.txt): KBANK 149.00 / 24.09, PTT 34.75 / 2.79.
        Dim oControl As wcTopRanking = LoadTopRanking(enumRankingType.PE, enumSortType.Asc)
        Dim oGrid As StockGridList = CType(FieldOf(oControl, "oGridList"), StockGridList)
        Assert.Equal("1. KBANK", oGrid.TextMatrix(2, 1))
        ' 149.00 / 24.09 = 6.185, shown as 6.19.
        Assert.Equal(6.19, CDbl(oGrid.TextMatrix(2, 2)))
        Assert.Equal("2. PTT", oGrid.TextMatrix(3, 1))
        ' 34.75 / 2.79 = 12.455, shown as 12.46.
        Assert.Equal(12.46, CDbl(oGrid.TextMatrix(3, 2)))
        ' The date label uses the day/month/two-digit-year format.
        Assert.Equal(Date.Today.ToString("dd/MM/yy"), CType(FieldOf(oControl, "LabelDate"), Label).Text)
    End Sub

    <Fact>
    Public Sub LowestFirstDropsLossMakersButHighestFirstKeepsThem()
        ' SCC has a negative EPS, so its P/E is below zero.
        Dim oGrid As StockGridList = CType(FieldOf(LoadTopRanking(enumRankingType.PE, enumSortType.Asc), "oGridList"), StockGridList)
        ' Rows 2 through Rows are searched, so SCC's absence holds for the whole list.
        Assert.DoesNotContain(Enumerable.Range(2, oGrid.Rows - 1).Select(Function(r) oGrid.TextMatrix(r, 1)), Function(s) s.EndsWith("SCC"))
        oGrid = CType(FieldOf(LoadTopRanking(enumRankingType.PE, enumSortType.Desc), "oGridList"), StockGridList)
        ' Highest first puts AOT on top, and the negative P/E of SCC stays in the list.
        Assert.Equal("1. AOT", oGrid.TextMatrix(2, 1))
        Assert.Contains(Enumerable.Range(2, oGrid.Rows - 1).Select(Function(r) oGrid.TextMatrix(r, 1)), Function(s) s.EndsWith("SCC"))
    End Sub

    <Fact>
    Public Sub BlankEntriesOfTheReplyAddNoRow()
        Dim oControl As wcTopRanking = LoadTopRanking(enumRankingType.PE, enumSortType.Desc)
        Dim oGrid As StockGridList = CType(FieldOf(oControl, "oGridList"), StockGridList)
        ' Cleared as a refresh does, then a reply with an empty entry and a trailing comma.
        CType(FieldOf(oControl, "oListOfItemDesc"), clsListOfItems).Items.Clear()
        oGrid.RemoveAllItem()
        Dim oEncode As New TorneRel.Libraries.EncryptCharacter.EncryptCharacter()
        ' The reply is a date, "#", then comma-separated entries of encoded symbol ";" value. The
        ' double comma and the trailing comma make two empty entries.
        Dim strReply = Date.Today.ToString("yyyy-MM-dd") & "#" & oEncode.Encode("PTT") & ";12.46,," & oEncode.Encode("KBANK") & ";6.19,"
        Dim oArgs = Activator.CreateInstance(GetType(TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic, Nothing, {New Object() {strReply}, Nothing, False, Nothing}, Nothing)
        oControl.GetType().GetMethod("ws_ReturnValueCompleted", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oControl, {Nothing, oArgs})
        ' The ranks run 1 and 2 in reply order; the empty entries use up no number.
        Assert.Equal({"1. PTT", "2. KBANK"}, {oGrid.TextMatrix(2, 1), oGrid.TextMatrix(3, 1)})
        ' Only two items are stored, so the empty entries add no item to the list either.
        Assert.Equal(2, CType(FieldOf(oControl, "oListOfItemDesc"), clsListOfItems).Items.Count)
    End Sub

End Class
