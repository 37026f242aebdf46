' Tests the ranking by the NVDR share of traded value. NewControl sets the SET market and a saved
' index, loads the control, and waits for rows. The expected share is buy plus sell NVDR value
' over twice the traded value in history.txt on the same day. A live trade must update price and
' change in place.
Imports prjPercentNvdrTradeValueRanking
Imports Xunit

<Collection("SmartWS")>
Public Class Part091Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 PercentNVDRTradeRanking does (NewControl, LoadTemplate), on the saved market index.</summary>
    Friend Function NewControl(ByVal strIndex As String) As ucPercentNvdrTradeValueRanking
        Dim oControl As New ucPercentNvdrTradeValueRanking With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        Host(oControl)
        oControl.SymbolType = "SET"
        ' A saved index of "1" switches the market to SET50, while "9", outside the list, leaves
        ' SET.
        oControl.IndexSaveSymbolType = strIndex
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() Grid(oControl).Rows.Count > 0))
        Return oControl
    End Function

    Private Shared Function Grid(ByVal oControl As ucPercentNvdrTradeValueRanking) As DataGridView
        Return CType(FieldOf(oControl, "gridRanking"), DataGridView)
    End Function

    <Fact>
    Public Sub TheIndexMembersAreRankedByTheNvdrShareOfTheirTradedValue()
        Dim oControl As ucPercentNvdrTradeValueRanking = NewControl("1")
        Dim oGrid As DataGridView = Grid(oControl)
        Assert.Equal("SET50", oControl.SymbolType)
        ' Last day: buy + sell NVDR value over twice the traded value of data/history.txt.
        Dim dictPercent As New Dictionary(Of String, Double)
        For Each r As String() In SmartWS.DataStore.Rows("nvdr.txt").Where(Function(x) x(0) = "2026-12-11")
            ' First throws when history.txt lacks the symbol on that day, which fails the test.
            Dim h As String() = SmartWS.DataStore.Rows("history.txt").First(Function(x) x(0) = "2026-12-11" AndAlso x(1) = r(1))
            ' For example, buys of 30 and sells of 20 on a traded value of 500 give 50*100/1000 =
            ' 5.00.
            dictPercent(r(1)) = (CDbl(r(3)) + CDbl(r(5))) * 100 / (2 * CDbl(h(7)))
        Next
        Dim arrExpected As String() = {"PTT", "AOT", "KBANK", "CPALL", "ADVANC"}.OrderByDescending(Function(s) dictPercent(s)).ToArray()
        Assert.Equal(arrExpected, oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray())
        ' Column 9 of the top row holds the share, with two decimals.
        Assert.Equal(dictPercent(arrExpected(0)).ToString("0.00"), oGrid.Rows(0).Cells(9).Value)
        oControl.DataIn(LeLine("PTT", 35.25, 10, 34.25))
        Dim oRow As DataGridViewRow = oGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = "PTT")
        Assert.Equal("35.25", oRow.Cells(2).Value)
        ' The change must equal 35.25 minus 34.25.
        Assert.Equal("1.00", oRow.Cells(3).Value)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ASavedIndexOutsideTheListKeepsTheMarket()
        Dim oControl As ucPercentNvdrTradeValueRanking = NewControl("9")
        Assert.Equal("SET", oControl.SymbolType)
        ' The unchanged SET market must list seven rows.
        Assert.Equal(7, Grid(oControl).Rows.Count)
        oControl.FindForm().Close()
    End Sub

End Class
