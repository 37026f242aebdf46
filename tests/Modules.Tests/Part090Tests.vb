' Tests the NVDR cost-average control, built as the host does with dates, PreviousDay, mode and
' symbols, then loaded. NewControl waits for the ItemChange event and returns its "before - after"
' period text through the ByRef argument. Cost recomputes the average cost from nvdr.txt as net
' value over net volume from a start day on. Live trade lines must move the price and
' percent-over-cost cells. An Enter in the start box with a start after the end must raise no
' request and restore the previous start.
Imports NVDRCostAvgAnalysis
Imports Xunit

<Collection("SmartWS")>
Public Class Part090Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 NVDRCostAverageAnalysis does (NewControl, BackGroundProcess, LoadTemplate).</summary>
    Friend Function NewControl(ByVal intMode As Integer, ByRef strPeriod As String) As ucNVDRCostAvgAnalysis
        Dim oControl As New ucNVDRCostAvgAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        oControl.ComboBoxAutoComplete.Items.AddRange({"PTT", "KBANK", "SCC"})
        Host(oControl)
        Dim strShown As String = Nothing
        ' ItemChange reports the period as two texts, which are joined here exactly as the test
        ' expects them shown.
        AddHandler oControl.ItemChange, Sub(strBefore, strAfter) strShown = strBefore & " - " & strAfter
        oControl.StartDate = "2026/12/07"
        oControl.EndDate = "2026/12/11"
        oControl.PreviousDay = 3
        ' Mode 1 must cover StartDate to EndDate, and mode 2 the last PreviousDay trading days up
        ' to the end.
        oControl.ModeType = intMode
        oControl.SymbolData = "PTT,KBANK"
        oControl.LoadControl()
        ' Returns only after the period is reported, so callers get a control that has finished
        ' loading.
        Assert.True(PumpUntil(Function() strShown IsNot Nothing))
        strPeriod = strShown
        Return oControl
    End Function

    Private Shared Function Grid(ByVal oControl As ucNVDRCostAvgAnalysis) As DataGridView
        Return CType(FieldOf(oControl, "gridCost"), DataGridView)
    End Function

    ''' <summary>Net NVDR cost of the symbol over the days from dtFrom on (data/nvdr.txt).</summary>
    Private Shared Function Cost(ByVal strSymbol As String, ByVal strFrom As String) As String
        ' Ordinal comparison on year-first day strings matches date order; there is no upper
        ' bound, so every later row counts.
        Dim lst = SmartWS.DataStore.Rows("nvdr.txt").Where(Function(r) r(1) = strSymbol AndAlso String.CompareOrdinal(r(0), strFrom) >= 0).ToList()
        ' For example, a net value of 3,475,000 on a net volume of 100,000 gives "34.75". A net
        ' volume of 0 would divide by zero.
        Dim dblVolume As Double = lst.Sum(Function(r) CDbl(r(2)) - CDbl(r(4))), dblValue As Double = lst.Sum(Function(r) CDbl(r(3)) - CDbl(r(5)))
        Return (dblValue / dblVolume).ToString("#,##0.00")
    End Function

    <Fact>
    Public Sub TheChosenSymbolsShowTheirNvdrCostOverTheDateRange()
        Dim strPeriod As String = ""
        Dim oControl As ucNVDRCostAvgAnalysis = NewControl(1, strPeriod)
        Dim oGrid As DataGridView = Grid(oControl)
        Assert.Equal("2026-12-07 - 2026-12-11", strPeriod)
        ' Column 1 holds the symbol and the rows must be sorted by it, so PTT sits in row 1.
        Assert.Equal({"KBANK", "PTT"}, oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(1).Value)).ToArray())
        Assert.Equal(Cost("PTT", "2026-12-07"), oGrid.Rows(1).Cells(3).Value)
        Assert.Equal("34.75", oGrid.Rows(1).Cells(2).Value)
        oControl.DataIn(LeLine("PTT", 40, 10, 34.25))
        Dim dblCost As Double = CDbl(Cost("PTT", "2026-12-07"))
        Assert.Equal("40.00", oGrid.Rows(1).Cells(2).Value)
        ' For example, a cost of 32 and a price of 40 give (40-32)*100/32 = "25.00".
        Assert.Equal(((40 - dblCost) * 100 / dblCost).ToString("0.00"), oGrid.Rows(1).Cells(4).Value)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub PreviousDaysModeCoversTheLastTradingDays()
        Dim strPeriod As String = ""
        Dim oControl As ucNVDRCostAvgAnalysis = NewControl(2, strPeriod)
        ' Three trading days back from the end must start the period two days before it.
        Assert.Equal("2026-12-09 - 2026-12-11", strPeriod)
        Assert.Equal(Cost("KBANK", "2026-12-09"), Grid(oControl).Rows(0).Cells(3).Value)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AStartDateAfterTheEndIsNotAskedForAndTheRangeIsShownAgain()
        Dim strPeriod As String = ""
        Dim oControl As ucNVDRCostAvgAnalysis = NewControl(1, strPeriod)
        Dim bAsked As Boolean = False
        AddHandler oControl.StartGetWs, Sub(s, t) bAsked = True
        ' The text box takes day/month/year, while StartDate holds year/month/day.
        oControl.TextBoxDateStart.Text = "12/12/2026"
        ' The private Enter handler is invoked by reflection with the start box as sender.
        Dim oKeyDown = oControl.GetType().GetMethod("TextBoxPeriod_KeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        oKeyDown.Invoke(oControl, {oControl.TextBoxDateStart, New KeyEventArgs(Keys.Enter)})
        Assert.False(bAsked)
        ' The rejected start is replaced by the one shown before.
        Assert.Equal("07/12/2026", oControl.TextBoxDateStart.Text)
        Assert.Equal("2026/12/07", oControl.StartDate)
        oControl.FindForm().Close()
    End Sub

End Class
