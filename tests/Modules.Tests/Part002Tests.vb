' Tests a hosted comparative relative strength control that ranks stocks against their index over
' a period. The helper sets ranking size, periods, market groups, sort direction and real-time
' permission before LoadControl. It then pumps until the control raises Disableloading, which
' marks the end of a load. Ranked stocks start at row 3 of the grid. The index's own change is
' read from the Value label.
Imports ComparativeRelativeStrength
Imports TorneRel.Libraries.StockGridView
Imports Xunit

<Collection("SmartWS")>
Public Class Part002Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 frmComparativeRelativeStrength does.</summary>
    Private Function LoadRanking(ByVal strMarkets As String, ByVal intSort As Integer, ByRef oControl As ucComparativeRelativeStrength,
                                 Optional ByVal bRealtime As Boolean = False) As StockGridList
        ' RowRanking 5 caps the list. Three outperformers leave row 6 empty.
        oControl = New ucComparativeRelativeStrength With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .RowRanking = 5}
        Dim bDone As Boolean
        AddHandler oControl.Disableloading, Sub() bDone = True
        Host(oControl)
        oControl.PeriodTime = "30;90"
        oControl.MarketType = strMarkets
        ' Sort index 0 lists the stocks that beat the index, and 1 lists those below it.
        oControl.comboBoxSortReturn.SelectedIndex = intSort
        ' Only the live-trade test passes True, and it is the only one that feeds DataIn.
        oControl.PermissionRealtime = bRealtime
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Return oControl.oGridList
    End Function

    <Fact>
    Public Sub ListsTheStocksThatBeatTheIndexOverThirtyDays()
        ' history.txt: SET50 (the sum of its members) went from 545.43 to 533.50, -2.19%; PTT
        ' +11.45%, AOT +7.88% and KBANK +0.24% did better, CPALL (-2.25%) and ADVANC did not.
        Dim oControl As ucComparativeRelativeStrength = Nothing
        Dim oGrid As StockGridList = LoadRanking("SET50;SET100", 0, oControl)
        Assert.Equal({"PTT", "AOT", "KBANK", ""}, {oGrid.TextMatrix(3, 2), oGrid.TextMatrix(4, 2), oGrid.TextMatrix(5, 2), oGrid.TextMatrix(6, 2)})
        Assert.Equal("11.45", oGrid.TextMatrix(3, 3))
        Assert.Equal("19,779.40", oGrid.TextMatrix(3, 6))
        Assert.Equal("14/11/2026", oGrid.TextMatrix(3, 7))
        ' 533.50 - 545.43 = -11.93 points, and -11.93 / 545.43 = -2.19 %.
        Assert.Equal("-11.93(-2.19%)", CType(FieldOf(oControl, "Value"), Label).Text)
    End Sub

    <Fact>
    Public Sub ALiveTradeMovesAStockAboveTheIndex()
        ' CPALL at 62.00 against 60.10 thirty days ago is +3.16%, now above the index's -2.19%.
        Dim oControl As ucComparativeRelativeStrength = Nothing
        Dim oGrid As StockGridList = LoadRanking("SET50", 0, oControl, True)
        oControl.DataIn(LeLine("CPALL", 62, 10, 58.75))
        ' Re-ranking may lag the trade, so the test allows up to 5 seconds for CPALL to reach row
        ' 5, between AOT and KBANK.
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(5, 2) = "CPALL", 5000))
        Assert.Equal({"PTT", "AOT", "CPALL", "KBANK"}, {oGrid.TextMatrix(3, 2), oGrid.TextMatrix(4, 2), oGrid.TextMatrix(5, 2), oGrid.TextMatrix(6, 2)})
        Assert.Equal("3.16", oGrid.TextMatrix(5, 3))
    End Sub

    <Fact>
    Public Sub UnderperformListsOnlyTheStocksBelowTheIndex()
        Dim oControl As ucComparativeRelativeStrength = Nothing
        Dim oGrid As StockGridList = LoadRanking("SET50", 1, oControl)
        ' Only two SET50 stocks trail the index, so the third row is empty.
        Assert.Equal({"ADVANC", "CPALL", ""}, {oGrid.TextMatrix(3, 2), oGrid.TextMatrix(4, 2), oGrid.TextMatrix(5, 2)})
    End Sub

    <Fact>
    Public Sub AnUnknownGroupLeavesTheTableEmpty()
        Dim oControl As ucComparativeRelativeStrength = Nothing
        Dim oGrid As StockGridList = LoadRanking("NOSUCHINDEX", 0, oControl)
        Assert.Equal("", oGrid.TextMatrix(3, 2))
        ' The toolbar that owns the market combo must be enabled again after a load that found
        ' nothing.
        Assert.True(oControl.comboBoxMarketReturn.Owner.Enabled)
    End Sub

    <Fact>
    Public Sub AFortyFiveDayPeriodIsListedAsFortyFiveDays()
        ' Setting PeriodTime alone fills the period combo, with no hosting or load. 30 shows as 1
        ' Month(s) and 45 as 45 Day(s).
        Dim oControl As New ucComparativeRelativeStrength With {.PeriodTime = "30;45"}
        Assert.Equal({"1 Month(s)", "45 Day(s)"}, CType(FieldOf(oControl, "comboBoxPeriod"), ToolStripComboBox).Items.Cast(Of String)())
    End Sub

End Class
