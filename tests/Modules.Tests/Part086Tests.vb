' Runs the dividend analysis control. NewControl sets the Buddhist-date flag, the year range, the
' symbol and the interval before LoadControl, then waits for the year grid. Column reads one
' column from every row as text. Tests check the dividend rows, the yearly totals, and how an
' empty, reversed or user-chosen range is handled.
Imports prjDividendAnalysis
Imports Xunit

<Collection("SmartWS")>
Public Class Part086Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 DividendAnalysis's LoadTemplate sets it: the saved years, the symbol, the interval.</summary>
    Private Function NewControl(ByVal strFromYear As String, ByVal strToYear As String, ByVal intInterval As Integer, Optional ByVal bBuddhist As Boolean = False) As wcDividendAnalysis
        Dim oControl As New wcDividendAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        oControl.ComboBox.Items.AddRange({"PTT", "KBANK"})
        Host(oControl)
        oControl.IsBuddhistDate = bBuddhist
        oControl.FromYear = strFromYear
        oControl.ToYear = strToYear
        oControl.SymbolList = "PTT"
        ' The interval matters when no years are given, as
        ' WithoutSavedYearsTheIntervalCountsBackFromThisYearInTheBuddhistEra shows.
        oControl.Interval = intInterval
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() Grid(oControl, "gridYear").Rows.Count > 0))
        Return oControl
    End Function

    Private Function Grid(ByVal oControl As wcDividendAnalysis, ByVal strName As String) As DataGridView
        Return CType(FieldOf(oControl, strName), DataGridView)
    End Function

    Private Function Column(ByVal oGrid As DataGridView, ByVal intColumn As Integer) As List(Of String)
        Return oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(intColumn).Value)).ToList()
    End Function

    <Fact>
    Public Sub ListsTheDividendsOfTheYearRangeWithTheirYieldsAndYearTotals()
        Dim oControl As wcDividendAnalysis = NewControl("2025", "2026", 5)
        Dim oGrid As DataGridView = Grid(oControl, "gridDividend")
        ' data/dividends.txt: PTT paid twice in each year; history.txt reaches back to 2025-11-28 only
        Assert.Equal({"2025-04-28", "2025-08-25", "2026-05-04", "2026-09-01"}, Column(oGrid, 1))
        ' Column 5 is the dividend × 100 / price. Payments from before the price history starts
        ' show "-". The other two give 1.2 × 100 / 36.93 = 3.25 and 0.8 × 100 / 30.74 = 2.60.
        Assert.Equal({"-", "-", (1.2 * 100 / 36.93).ToString("0.00"), (0.8 * 100 / 30.74).ToString("0.00")}, Column(oGrid, 5))
        Dim oYears As DataGridView = Grid(oControl, "gridYear")
        Assert.Equal({"2025", "2026"}, Column(oYears, 0))
        Assert.Equal({"2.00", "2.00"}, Column(oYears, 2))
        ' Both years total 2.00, so the later year's row is drawn in NoChgColor.
        Assert.Equal(oControl.NoChgColor, oYears.Rows(1).DefaultCellStyle.ForeColor)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub WithoutSavedYearsTheIntervalCountsBackFromThisYearInTheBuddhistEra()
        Dim oControl As wcDividendAnalysis = NewControl("", "", 3, True)
        Dim intYear As Integer = Date.Today.Year
        Dim oYears As DataGridView = Grid(oControl, "gridYear")
        ' The expected years come from the same dividends data: PTT's years later than this year −
        ' 3, shown as year + 543. Distinct is needed because PTT appears more than once in a year.
        Dim lstExpected As List(Of String) = SmartWS.DataStore.Rows("dividends.txt").Where(Function(a) a(0) = "PTT" AndAlso CInt(a(1).Substring(0, 4)) > intYear - 3).
            Select(Function(a) CStr(CInt(a(1).Substring(0, 4)) + 543)).Distinct().ToList()
        Assert.Equal(lstExpected, Column(oYears, 0))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AYearChosenByTheUserIsKeptByTheHostAndAskedFor()
        Dim oControl As wcDividendAnalysis = NewControl("2025", "2026", 5)
        Dim strChange As String = ""
        AddHandler oControl.ItemChange, Sub(s, i, f, t) strChange = String.Join(" ", s, i, f, t)
        ' Picking 2024 raises ItemChange with the symbol, interval, from year and to year, then
        ' reloads three years.
        CType(FieldOf(oControl, "ComboFromYear"), ToolStripComboBox).SelectedItem = "2024"
        Assert.Equal("PTT 5 2024 2026", strChange)
        Assert.True(PumpUntil(Function() Grid(oControl, "gridYear").Rows.Count = 3))
        Assert.Equal({"2024", "2025", "2026"}, Column(Grid(oControl, "gridYear"), 0))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AReversedRangeIsTurnedRound()
        ' A from year after the to year is swapped, so the years are still listed oldest first.
        Dim oControl As wcDividendAnalysis = NewControl("2026", "2025", 5)
        Assert.Equal({"2025", "2026"}, Column(Grid(oControl, "gridYear"), 0))
        oControl.FindForm().Close()
    End Sub

End Class
