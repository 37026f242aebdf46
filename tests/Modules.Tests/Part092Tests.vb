' Tests the F-Score/G-Score control on PTT. The grid holds a symbol column plus the last four
' quarters. Its rows are nine F tests, the F total, eight G tests and the G total. Two F tests are
' checked against statements.txt and quarters.txt, and the F total against the sum of the nine
' test cells. A symbol outside oListSymbols must be refused without a request.
Imports F_Score_G_Score_Analysis
Imports Xunit

<Collection("SmartWS")>
Public Class Part092Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 frmFScoreGScoreAnalysis does (NewControl, LoadTemplate) on PTT.</summary>
    Friend Function NewControl(ByVal bDisplayGscore As Boolean) As ucFScoreGScoreAnalysis
        Dim oControl As New ucFScoreGScoreAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        Host(oControl)
        oControl.oListSymbols.AddRange({"PTT", "KBANK"})
        oControl.SymbolList = "PTT"
        oControl.TypeList = "12"
        oControl.DisplayFscore = True
        oControl.DisplayGscore = bDisplayGscore
        oControl.LoadControls()
        Assert.True(PumpUntil(Function() Grid(oControl).Rows.Count > 0))
        Return oControl
    End Function

    Private Shared Function Grid(ByVal oControl As ucFScoreGScoreAnalysis) As DataGridView
        Return CType(FieldOf(oControl, "gridScore"), DataGridView)
    End Function

    <Fact>
    Public Sub TheScoresOfTheLastFourQuartersAreShownWithTheirTests()
        Dim oControl As ucFScoreGScoreAnalysis = NewControl(True)
        Dim oGrid As DataGridView = Grid(oControl)
        Assert.Equal({"PTT", "Q4/2025", "Q1/2026", "Q2/2026", "Q3/2026"}, oGrid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText).ToArray())
        ' Rows 0 to 8 are F tests and row 9 their total; rows 10 to 17 are G tests and row 18
        ' their total.
        Assert.Equal(9 + 1 + 8 + 1, oGrid.Rows.Count)
        ' Q3/2026 from the data: operating cash flow (statements.txt) above 0 and above the net profit (quarters.txt).
        Dim dblCash As Double = CDbl(SmartWS.DataStore.Rows("statements.txt").First(Function(r) r(0) = "PTT" AndAlso r(1) = "2026" AndAlso r(2) = "3")(9))
        Dim dblProfit As Double = CDbl(SmartWS.DataStore.Rows("quarters.txt").First(Function(r) r(0) = "PTT" AndAlso r(1) = "2026" AndAlso r(2) = "3")(4))
        ' Cell 4 is the last quarter column, Q3/2026.
        Assert.Equal(If(dblCash > 0, "1", "0"), oGrid.Rows(1).Cells(4).Value)
        Assert.Equal(If(dblCash > dblProfit, "1", "0"), oGrid.Rows(3).Cells(4).Value)
        ' Row 12 of the G tests must score the same as row 3, the cash-above-profit test.
        Assert.Equal(oGrid.Rows(3).Cells(4).Value, oGrid.Rows(12).Cells(4).Value)
        Dim intSum As Integer = Enumerable.Range(0, 9).Sum(Function(i) CInt(oGrid.Rows(i).Cells(4).Value))
        ' For example, six passing tests give "6/9".
        Assert.Equal(intSum & "/9", oGrid.Rows(9).Cells(4).Value)
        Assert.Equal("F-Score", oGrid.Rows(9).Cells(0).Value)
        Assert.Equal("G-Score", oGrid.Rows(18).Cells(0).Value)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub WithoutTheGScoreOnlyTheFScoreIsShown()
        Dim oControl As ucFScoreGScoreAnalysis = NewControl(False)
        ' Nine F tests plus their total.
        Assert.Equal(10, Grid(oControl).Rows.Count)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ASymbolOutsideTheListIsNotAskedForAndTheTableKeepsItsSymbol()
        Dim oControl As ucFScoreGScoreAnalysis = NewControl(True)
        Dim bAsked As Boolean = False
        AddHandler oControl.StartGetWs, Sub(s, t) bAsked = True
        ' The set must raise no request and leave both the property and the header on PTT.
        oControl.SymbolList = "NOSUCH"
        Assert.False(bAsked)
        Assert.Equal("PTT", oControl.SymbolList)
        Assert.Equal("PTT", Grid(oControl).Columns(0).HeaderText)
        oControl.FindForm().Close()
    End Sub

End Class
