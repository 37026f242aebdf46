Imports System.Globalization
Imports Xunit

''' <summary>
''' The other indices Market Info shows have a level that moves with their
''' members' trades; each index with a level has a Graph history, and an index's bar of today has
''' its members' volume and value. The day is over.
''' </summary>
<Collection("SmartWS")>
Public Class OtherIndexLevelTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function Reply(ByVal strCmd As String, ByVal strParam As String) As String
        Return oFixture.NewService().ReturnValue("USER", strCmd, strParam)
    End Function

    <Fact>
    Public Sub MarketInfoGivesTheOtherIndicesLevelsTheirMembersTradesMade()
        ' The names 074 wcMarketInfo asks for (SETESG is the program's SETTHSI). SETHD: 1098.34 * 626.75 / 625.25,
        ' its members PTT, KBANK, ADVANC and SCC last against their previous closes (index_members.txt); the others likewise.
        Dim arrRows As String()() = Reply("0161", "SETHD;sSET;SETCLMV;SETESG;SETWB").Split("|"c).Select(Function(r) r.Split(";"c)).ToArray()
        Assert.Equal({"1100.97", "841.30", "820.67", "953.21", "771.57"}, arrRows.Select(Function(r) r(1)).ToArray())
    End Sub

    <Fact>
    Public Sub TheSet100GraphHasTheIndexsHistory()
        ' The weekday before today closes at SET100's previous level; the chart's symbol type 11 is SET100's.
        Dim arrReply As String() = Reply("0056", "SET100|3|1||").Split("#"c)
        Dim arrBars As String() = arrReply(0).Split("|"c)
        Assert.EndsWith(",1938.62,1938.62,1938.62,1938.62,0,0", arrBars(arrBars.Length - 2))
        Assert.Equal({"SET100", "11"}, {arrReply(1), arrReply(3)})
    End Sub

    <Fact>
    Public Sub AnIndexsBarOfTodayHasItsMembersVolumeAndValue()
        ' SET50's members traded 511,000 shares (in thousands, as the chart reads the IU and IS lines) for 22,742,250 baht.
        Dim strBars As String = Reply("0056", "SET50|3|1||").Split("#"c)(0)
        Assert.Equal(Date.Today.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & ",872.56,876.24,872.56,876.24,511,22742250", strBars.Split("|"c).Last())
    End Sub

End Class
