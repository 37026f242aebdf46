Imports F_Score_G_Score_Analysis
Imports NVDRCostAvgAnalysis
Imports prjPercentNvdrTradeValueRanking
Imports Xunit

''' <summary>
''' F-Score/G-Score, NVDR Cost Average and % NVDR Trade Value Ranking:
''' a right press names the symbol under the pointer (a row's) or the window's symbol for the
''' host's Open With (its window hides Open With while no symbol is named); F-Score answers the
''' host's Space and Esc (frmMainModule.PressHotKey calls OnspaceBar and OnEsc late-bound).
''' </summary>
<Collection("SmartWS")>
Public Class ScoreAndNvdrOpenWithTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub ARightPressOffersTheRowsOrTheWindowsSymbolToOpenWith()
        Dim strPeriod As String = "", strSymbol As String = Nothing
        Dim oCost As ucNVDRCostAvgAnalysis = New Part090Tests(oFixture).NewControl(1, strPeriod)
        AddHandler oCost.OpenWith, Sub(s) strSymbol = s
        RightPress(CType(FieldOf(oCost, "gridCost"), DataGridView), 1, 1)
        Assert.Equal("PTT", strSymbol)
        oCost.FindForm().Close()

        Dim oRanking As ucPercentNvdrTradeValueRanking = New Part091Tests(oFixture).NewControl("1")
        Dim oGrid As DataGridView = CType(FieldOf(oRanking, "gridRanking"), DataGridView)
        strSymbol = Nothing
        AddHandler oRanking.OpenWith, Sub(s) strSymbol = s
        RightPress(oGrid, 1, 1)
        Assert.Equal(CStr(oGrid.Rows(1).Cells(1).Value), strSymbol)
        oRanking.FindForm().Close()

        strSymbol = Nothing
        Dim oScore As ucFScoreGScoreAnalysis = New Part092Tests(oFixture).NewControl(True)
        AddHandler oScore.OpenWith, Sub(s) strSymbol = s
        RightPress(CType(FieldOf(oScore, "gridScore"), DataGridView), 0, 1)
        Assert.Equal("PTT", strSymbol)
        oScore.FindForm().Close()
    End Sub

    <Fact>
    Public Sub FScoreTakesTheTypingInTheSymbolBoxOnSpaceAndDropsItOnEsc()
        Dim oControl As ucFScoreGScoreAnalysis = New Part092Tests(oFixture).NewControl(True)
        CType(FieldOf(oControl, "gridScore"), DataGridView).Focus()
        Dim oRef As Object = oControl
        oRef.OnspaceBar()
        Assert.True(PumpUntil(Function() oControl.ComboBox.ComboBox.Focused, 2000))
        oControl.ComboBox.Text = "KBA"
        oRef.OnEsc()
        Assert.Equal("PTT", oControl.ComboBox.Text)
        oControl.FindForm().Close()
    End Sub

End Class
