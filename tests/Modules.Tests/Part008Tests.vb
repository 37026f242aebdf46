' Checks the net-profit-margin control against the server fixture. NewControl sets the control up
' on PTT for last year and this year, hosts it and calls LoadControl. The tests pump messages
' until the grid fills, then recompute the expected margins from PTT's rows in quarters.txt and
' read the private bar list through FieldOf. A margin is net profit times 100 over revenue,
' formatted "0.00". A year's figure is the ratio of its summed profits and revenues. A reversed
' year range must be rejected before any request is started.
Imports System.Globalization
Imports TorneRel.Windows.Forms.PercentNetProfitMarginAnalysis
Imports Xunit

<Collection("SmartWS")>
Public Class Part008Tests

    ''' <summary>
    ''' Injected through the "SmartWS" collection; it supplies the service URL every control here is
    ''' pointed at.
    ''' </summary>
    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 PerNetProfitMarginAnalysis does (NewControl, LoadTemplate) on PTT, the last two years.</summary>
    Private Function NewControl(ByVal oCompare As CompareBy) As wcPercentNetProfitMarginAnalysis
        Dim oControl As New wcPercentNetProfitMarginAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .bIsBuddhistDate = False}
        oControl.ComboBox.Items.AddRange({"PTT", "KBANK"})
        Host(oControl)
        oControl.MaxDataYear = 5
        oControl.SymbolList = "PTT"
        ' One year back to this year gives two years, so the first grid row is expected to be last
        ' year.
        oControl.FromYear = CStr(Date.Today.Year - 1)
        oControl.ToYear = CStr(Date.Today.Year)
        oControl.TypeValue = DisplayValue.Cons
        oControl.TypeCompare = oCompare
        oControl.LoadControl()
        Return oControl
    End Function

    Private Shared Function Grid(ByVal oControl As wcPercentNetProfitMarginAnalysis) As DataGridView
        Return oControl.Controls.OfType(Of DataGridView)().First()
    End Function

    ''' <summary>PTT's quarters of a year in quarters.txt: quarter to {net profit, revenue}.</summary>
    Private Shared Function Quarters(ByVal intYear As Integer) As Dictionary(Of Integer, Double())
        ' Keys are quarter numbers from column 2, and a repeated quarter overwrites the earlier
        ' one. Columns 4 and 5 are parsed with the invariant culture as net profit and revenue. A
        ' quarter missing from the data is simply absent, which the test maps to "N/A".
        Dim dict As New Dictionary(Of Integer, Double())
        For Each arr As String() In SmartWS.DataStore.Rows("quarters.txt")
            If arr(0) = "PTT" AndAlso CInt(arr(1)) = intYear Then dict(CInt(arr(2))) = {Double.Parse(arr(4), CultureInfo.InvariantCulture), Double.Parse(arr(5), CultureInfo.InvariantCulture)}
        Next
        Return dict
    End Function

    <Fact>
    Public Sub EachQuarterShowsItsNetProfitOverRevenueAndTheYearItsSums()
        Dim oControl As wcPercentNetProfitMarginAnalysis = NewControl(CompareBy.Quarter)
        Dim oGrid As DataGridView = Grid(oControl)
        ' The load completes asynchronously. PumpUntil keeps messages flowing until rows exist,
        ' and the assert fails if they never do.
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        Dim intYear As Integer = Date.Today.Year - 1
        Dim dict As Dictionary(Of Integer, Double()) = Quarters(intYear)
        Dim oRow As DataGridViewRow = oGrid.Rows(0)
        Assert.Equal(CStr(intYear), CStr(oRow.Cells(0).Value))
        For q As Integer = 1 To 4
            ' Example: net profit 20 on revenue 400 gives 20*100/400 = 5, shown as "5.00".
            Assert.Equal(If(dict.ContainsKey(q), (dict(q)(0) * 100 / dict(q)(1)).ToString("0.00"), "N/A"), CStr(oRow.Cells(q).Value))
        Next
        ' The year column sums before dividing. Quarters (20, 400) and (30, 200) give 5000/600 =
        ' "8.33", not the mean of 5.00 and 15.00.
        Assert.Equal((dict.Values.Sum(Function(a) a(0)) * 100 / dict.Values.Sum(Function(a) a(1))).ToString("0.00"), CStr(oRow.Cells(5).Value))
        ' A bar a quarter of each year; the company-only figures the data lack show N/A.
        Dim lstBars As IList = CType(FieldOf(oControl, "lstBars"), IList)
        ' Four bars per grid row, one for each quarter.
        Assert.Equal(oGrid.Rows.Count * 4, lstBars.Count)
        ' No pumping follows, so changing TypeValue is expected to refill the grid at once.
        oControl.TypeValue = DisplayValue.Comp
        Assert.Equal("N/A", CStr(oGrid.Rows(0).Cells(1).Value))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ByYearEachYearIsOneBarOfItsMargin()
        Dim oControl As wcPercentNetProfitMarginAnalysis = NewControl(CompareBy.Year)
        Dim oGrid As DataGridView = Grid(oControl)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        Dim lstBars As List(Of Tuple(Of String, Double, RectangleF)) = CType(FieldOf(oControl, "lstBars"), List(Of Tuple(Of String, Double, RectangleF)))
        ' By year there is one bar per grid row, labelled with that row's year and in the same
        ' order.
        Assert.Equal(oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray(), lstBars.Select(Function(b) b.Item1).ToArray())
        ' The bar's value is the same whole-year margin shown in column 5.
        Assert.Equal(CStr(oGrid.Rows(0).Cells(5).Value), lstBars(0).Item2.ToString("0.00"))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AStartYearAfterTheEndYearAsksNothing()
        ' Only the URL, symbol and years are set, because the reversed range must stop the load
        ' before anything else is used.
        Dim oControl As New wcPercentNetProfitMarginAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        Host(oControl)
        Dim bAsked As Boolean = False
        ' StartGetWs being raised would mean a service request was started.
        AddHandler oControl.StartGetWs, Sub(s, t) bAsked = True
        oControl.SymbolList = "PTT"
        oControl.FromYear = CStr(Date.Today.Year)
        oControl.ToYear = CStr(Date.Today.Year - 2)
        oControl.LoadControl()
        Assert.False(bAsked)
        ' The message is expected in the first Label of the control's first FlowLayoutPanel.
        Assert.Equal("Invalid Selection Year", oControl.Controls.OfType(Of FlowLayoutPanel)().First().Controls.OfType(Of Label)().First().Text)
        oControl.FindForm().Close()
    End Sub

End Class
