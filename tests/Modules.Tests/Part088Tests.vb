' Tests the short-financial control against the stub service by building it as the host does,
' waiting for its grid, and recomputing each shown figure from the quarters.txt rows. Figures keys
' every quarter as year*10+quarter, so \ 10 gives the year and Mod 10 the quarter, and Cell reads
' a cell by its row label and column header. Yearly cells are checked against sums of that year's
' quarters, and quarter cells against single keys. A start year after the end year must stop the
' load before any request is raised.
Imports System.Globalization
Imports prjShortFinancial
Imports Xunit

<Collection("SmartWS")>
Public Class Part088Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>
    ''' The control set up as 069 ShortFinancial does (NewControl, SetParamPermission, LoadTemplate
    ''' with the initial symbol): the last MaxColumn years to next year.
    ''' </summary>
    Private Function NewControl(ByVal oMode As enumPermission, ByVal intMaxColumn As Integer) As wcShortFinancial
        Dim oControl As New wcShortFinancial With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .IsBuddhistDate = False}
        oControl.CheckAutoCompleteSymbolLists = New List(Of String) From {"PTT", "KBANK"}
        Host(oControl)
        oControl.DisplayAdvanceMode = oMode
        oControl.MaxColumn = intMaxColumn
        oControl.DefaultColumn = 3
        oControl.SymbolList = "PTT"
        ' With MaxColumn 3 in year Y, FromYear is Y-2 and ToYear is Y+1, so the range spans
        ' MaxColumn past years plus next year.
        oControl.FromYear = Now.Year - (oControl.MaxColumn - 1)
        oControl.ToYear = Now.Year + 1
        oControl.LoadControl()
        Return oControl
    End Function

    ''' <summary>PTT's {revenue, net profit} (million baht) by year and quarter in quarters.txt.</summary>
    Private Shared Function Figures() As SortedDictionary(Of Integer, Double())
        Dim dict As New SortedDictionary(Of Integer, Double())
        For Each arr As String() In SmartWS.DataStore.Rows("quarters.txt")
            ' Year 2024, quarter 3 becomes key 20243, and the SortedDictionary keeps keys in time
            ' order, which the quarter test relies on. Slot 0 takes column 5 (revenue) and slot 1
            ' takes column 4 (net profit), so the slots are in the reverse of the file's column
            ' order. A repeated symbol, year and quarter overwrites the earlier row.
            If arr(0) = "PTT" Then dict(CInt(arr(1)) * 10 + CInt(arr(2))) = {Double.Parse(arr(5), CultureInfo.InvariantCulture), Double.Parse(arr(4), CultureInfo.InvariantCulture)}
        Next
        Return dict
    End Function

    Private Shared Function Cell(ByVal oGrid As DataGridView, ByVal strRow As String, ByVal strColumn As String) As String
        ' First throws when no row carries the label, so a missing row fails the test with an
        ' exception rather than an assertion.
        Dim oRow As DataGridViewRow = oGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = strRow)
        Return CStr(oRow.Cells(strColumn).Value)
    End Function

    <Fact>
    Public Sub EachYearShowsItsRevenueNetProfitMarginAndGrowthOverTheYearBefore()
        Dim oControl As wcShortFinancial = NewControl(enumPermission.Basic, 3)
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridData"), DataGridView)
        ' Rows arrive only after the service reply is handled, so the test waits for them and
        ' fails if none come.
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        Dim dict As SortedDictionary(Of Integer, Double()) = Figures()
        Dim intYear As Integer = Now.Year - 1
        ' A year's figure is the sum of its quarters; for example, keys 20241 to 20244 all give
        ' 2024 under \ 10.
        Dim dblRevenue As Double = dict.Where(Function(k) k.Key \ 10 = intYear).Sum(Function(k) k.Value(0))
        Dim dblProfit As Double = dict.Where(Function(k) k.Key \ 10 = intYear).Sum(Function(k) k.Value(1))
        Dim dblProfitBefore As Double = dict.Where(Function(k) k.Key \ 10 = intYear - 1).Sum(Function(k) k.Value(1))
        Assert.Equal(dblRevenue.ToString("#,##0.00"), Cell(oGrid, "Revenue", CStr(intYear)))
        Assert.Equal(dblProfit.ToString("#,##0.00"), Cell(oGrid, "Net Profit", CStr(intYear)))
        ' Margin is profit*100/revenue; for example, a profit of 50 on revenue of 1,000 gives
        ' "5.00".
        Assert.Equal((dblProfit * 100 / dblRevenue).ToString("#,##0.00"), Cell(oGrid, "% Net Profit Margin", CStr(intYear)))
        ' Growth is measured over the previous year's profit; for example, 110 after 100 gives
        ' "10.00". A previous profit of 0 would make the expected value infinite.
        Assert.Equal(((dblProfit - dblProfitBefore) * 100 / dblProfitBefore).ToString("#,##0.00"), Cell(oGrid, "% Net Profit Growth", CStr(intYear)))
        ' The years of the data from FromYear on, a column each; the rows the host saved.
        Assert.Equal(dict.Keys.Select(Function(k) k \ 10).Where(Function(y) y >= oControl.FromYear).Distinct().Select(Function(y) CStr(y)).ToArray(),
                     oGrid.Columns.Cast(Of DataGridViewColumn).Skip(1).Select(Function(c) c.HeaderText).ToArray())
        ' Setting the list must leave exactly these rows, in this order.
        oControl.ListRowDisplay = "Revenue,Net Profit"
        Assert.Equal({"Revenue", "Net Profit"}, oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray())
        ' Under Basic permission, the quarter view cannot be chosen.
        Assert.False(CType(FieldOf(oControl, "optQuarter"), RadioButton).Enabled)
        ' Closes the form holding the control, so the next test starts on a fresh one.
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AdvanceShowsTheLastMaxColumnQuartersEachGrowingOverTheQuarterBefore()
        ' Under Advance with MaxColumn 4, the quarter view must show four quarter columns.
        Dim oControl As wcShortFinancial = NewControl(enumPermission.Advance, 4)
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridData"), DataGridView)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        ' Switching to quarters happens after the yearly load has filled the grid.
        CType(FieldOf(oControl, "optQuarter"), RadioButton).Checked = True
        Dim dict As SortedDictionary(Of Integer, Double()) = Figures()
        ' Takes the last four keys, oldest first; for example, keys ending 20243, 20244, 20251,
        ' 20252 give headers Q3/2024, Q4/2024, Q1/2025, Q2/2025.
        Dim arrKeys As Integer() = dict.Keys.Skip(dict.Count - 4).ToArray()
        Assert.Equal(arrKeys.Select(Function(k) "Q" & k Mod 10 & "/" & k \ 10).ToArray(), oGrid.Columns.Cast(Of DataGridViewColumn).Skip(1).Select(Function(c) c.HeaderText).ToArray())
        ' The quarter just before the first shown column is the fifth key from the end, so the
        ' data must hold at least five quarters for this base to exist.
        Dim intBefore As Integer = dict.Keys(dict.Count - 5)
        ' Header of the first, oldest shown column, i.e. arrKeys(0).
        Dim strLast As String = "Q" & arrKeys(0) Mod 10 & "/" & arrKeys(0) \ 10
        Assert.Equal(dict(arrKeys(0))(0).ToString("#,##0.00"), Cell(oGrid, "Revenue", strLast))
        ' Growth is measured over the quarter before; for example, revenue 105 after 100 gives
        ' "5.00".
        Assert.Equal(((dict(arrKeys(0))(0) - dict(intBefore)(0)) * 100 / dict(intBefore)(0)).ToString("#,##0.00"), Cell(oGrid, "% Revenue Growth", strLast))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AStartYearAfterTheEndYearAsksNothing()
        Dim oControl As New wcShortFinancial With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .MaxColumn = 3}
        Host(oControl)
        Dim bAsked As Boolean = False
        ' StartGetWS marks the start of a request, so the flag shows whether any request began.
        AddHandler oControl.StartGetWS, Sub(s, t) bAsked = True
        oControl.SymbolList = "PTT"
        oControl.FromYear = Now.Year
        oControl.ToYear = Now.Year - 2
        oControl.LoadControl()
        Assert.False(bAsked)
        ' Instead of a request, the control must report the bad range in its note label.
        Assert.Equal("Invalid Selection Year", CType(FieldOf(oControl, "lblNote"), Label).Text)
        oControl.FindForm().Close()
    End Sub

End Class
