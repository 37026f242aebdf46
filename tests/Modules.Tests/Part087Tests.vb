' Runs the net profit analysis control. NewControl sets the accepted symbols, the maximum years,
' the symbol, last year to this year, and the net-profit-growth mode, then loads without waiting;
' each test waits on the grid itself. Profits reads the quarters data into year, then quarter,
' then net profit, and the expected cells are computed from that.
Imports System.Globalization
Imports prjNetProfitAnalysis
Imports Xunit

<Collection("SmartWS")>
Public Class Part087Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 NetProfitAnalysis does (NewControl, LoadTemplate), the last two years.</summary>
    Private Function NewControl(ByVal strSymbol As String) As wcNetProfitAnalysis
        Dim oControl As New wcNetProfitAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        ' Only symbols in this list are accepted, as OnlyASymbolOfTheHostsListsIsAskedFor checks.
        oControl.oListOfSymbolSetMai.AddRange({"PTT", "KBANK"})
        Host(oControl)
        oControl.MaxDataYear = 5
        oControl.SymbolList = strSymbol
        oControl.FromYear = CStr(Date.Today.Year - 1)
        oControl.ToYear = CStr(Date.Today.Year)
        oControl.TypeValue = DisplayValue.NetProfit
        oControl.TypeCompare = CompareBy.Growth
        oControl.LoadControl()
        Return oControl
    End Function

    ''' <summary>PTT's net profit (million baht) by year and quarter in quarters.txt.</summary>
    Private Shared Function Profits() As Dictionary(Of Integer, Dictionary(Of Integer, Double))
        Dim dict As New Dictionary(Of Integer, Dictionary(Of Integer, Double))
        For Each arr As String() In SmartWS.DataStore.Rows("quarters.txt")
            If arr(0) <> "PTT" Then Continue For
            If Not dict.ContainsKey(CInt(arr(1))) Then dict(CInt(arr(1))) = New Dictionary(Of Integer, Double)
            ' Field 1 is the year, field 2 the quarter and field 4 the profit. The profit is
            ' parsed with the invariant culture so "." is always the decimal point, and a repeated
            ' year and quarter keeps the last value.
            dict(CInt(arr(1)))(CInt(arr(2))) = Double.Parse(arr(4), CultureInfo.InvariantCulture)
        Next
        Return dict
    End Function

    <Fact>
    Public Sub EachYearShowsItsQuartersNetProfitAndItsGrowthOverTheYearBefore()
        Dim oControl As wcNetProfitAnalysis = NewControl("PTT")
        Dim oGrid As DataGridView = oControl.Controls.OfType(Of DataGridView)().First()
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        Dim intYear As Integer = Date.Today.Year - 1
        Dim dict As Dictionary(Of Integer, Dictionary(Of Integer, Double)) = Profits()
        Dim oRow As DataGridViewRow = oGrid.Rows(0)
        Assert.Equal(CStr(intYear), CStr(oRow.Cells(0).Value))
        For q As Integer = 1 To 4
            ' A quarter missing from the data shows "N/A".
            Assert.Equal(If(dict(intYear).ContainsKey(q), dict(intYear)(q).ToString("#,##0.00"), "N/A"), CStr(oRow.Cells(q).Value))
        Next
        Dim dblYear As Double = dict(intYear).Values.Sum(), dblBefore As Double = dict(intYear - 1).Values.Sum()
        Assert.Equal(dblYear.ToString("#,##0.00"), CStr(oRow.Cells(5).Value))
        ' Growth is (year sum − previous sum) × 100 / previous sum, so 120 on 100 gives 20.00.
        ' dict(intYear - 1) throws if the data has no year before.
        Assert.Equal(((dblYear - dblBefore) * 100 / dblBefore).ToString("#,##0.00"), CStr(oRow.Cells(6).Value))
        ' The year before FromYear only gives the growth: a row and four bars a year shown.
        Assert.Equal(2, oGrid.Rows.Count)
        Assert.Equal(8, CType(FieldOf(oControl, "lstBars"), IList).Count)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub OnlyASymbolOfTheHostsListsIsAskedFor()
        Dim oControl As wcNetProfitAnalysis = NewControl("PTT")
        Dim oGrid As DataGridView = oControl.Controls.OfType(Of DataGridView)().First()
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        Dim lstAsked As New List(Of String)
        AddHandler oControl.StartGetWs, Sub(s, t) lstAsked.Add(s)
        ' A symbol outside the list is refused without a request. "kbank" is accepted and
        ' requested as KBANK, so the check ignores case.
        oControl.SymbolList = "NOSUCH"
        Assert.Equal("PTT", oControl.SymbolList)
        oControl.SymbolList = "kbank"
        Assert.Equal({"KBANK"}, lstAsked.ToArray())
        oControl.FindForm().Close()
    End Sub

End Class
