' Drives the revenue-analysis control against the shared test server and checks its grid and chart
' against the server's own data file. NewControl builds and hosts the control with two symbols in
' its allowed list. Each data test then sets the symbol, the year range and the comparison mode,
' calls LoadControl and pumps messages until the grid or the axis fills. Expected values are
' recomputed from quarters.txt through SmartWS.DataStore, so the tests follow the data rather than
' fixed numbers. The last test draws a hand-built axis on a bitmap and never contacts the server.
Imports System.Globalization
Imports TorneRel.Windows.Forms.RevenueAnalysis
Imports Xunit

<Collection("SmartWS")>
Public Class Part053Tests

    ''' <summary>
    ''' The server fixture that xUnit injects; its ServiceUrl is the address every control here is
    ''' pointed at.
    ''' </summary>
    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 RevenueAnalysis does: quarters, consolidated, AD years.</summary>
    Private Function NewControl() As wcRevenueAnalysis
        Dim oControl As New wcRevenueAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .bIsBuddhistDate = False, .MaxDataYear = 5}
        ' Only symbols in this list are accepted; ASymbolOutsideTheListIsIgnored relies on
        ' "NOSUCH" being absent from it.
        oControl.oListOfSymbolSetMai.AddRange({"PTT", "KBANK"})
        Host(oControl)
        Return oControl
    End Function

    <Fact>
    Public Sub ASymbolShowsItsRevenueByQuarterForEachYear()
        Dim oControl As wcRevenueAnalysis = NewControl()
        oControl.SymbolList = "PTT"
        oControl.FromYear = CStr(Date.Today.Year - 2)
        oControl.ToYear = CStr(Date.Today.Year)
        oControl.TypeValue = DisplayValue.Cons
        oControl.TypeCompare = CompareBy.Quarter
        ' Loading runs asynchronously, so the grid is read only after the pump loop below sees
        ' data.
        oControl.LoadControl()
        Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = CType(FieldOf(oControl, "oGridList"), TorneRel.Libraries.StockGridView.StockGridList)
        ' Row 2 is the first data row. Waiting until its year cell is neither blank nor "No Data"
        ' means the reply has really been drawn and not just the empty grid.
        Assert.True(PumpUntil(Function() oGrid.Rows >= 2 AndAlso oGrid.TextMatrix(2, 1) <> "" AndAlso oGrid.TextMatrix(2, 1) <> "No Data"))

        ' The newest year comes first; each quarter is the data's revenue in million baht, as the chart's "M Baht".
        Dim dictRevenue As New Dictionary(Of String, Double)
        For Each arr As String() In SmartWS.DataStore.Rows("quarters.txt")
            ' Keys join year and quarter, so a row with 2024 and 1 in columns 1 and 2 gives
            ' "2024Q1" and its column-5 revenue.
            If arr(0) = "PTT" Then dictRevenue(arr(1) & "Q" & arr(2)) = Double.Parse(arr(5), CultureInfo.InvariantCulture)
        Next
        Dim strYear As String = oGrid.TextMatrix(2, 1)
        For intQuarter As Integer = 1 To 4
            Dim strKey As String = strYear & "Q" & intQuarter
            ' A quarter missing from the data file must show "N/A" rather than zero; quarter n
            ' sits in grid column n + 1.
            Assert.Equal(If(dictRevenue.ContainsKey(strKey), CStr(dictRevenue(strKey)), "N/A"), oGrid.TextMatrix(2, intQuarter + 1))
        Next
        ' The chart holds the four quarters, one bar per year.
        Dim oAxis As clsAxis = CType(FieldOf(oControl, "oAxis"), clsAxis)
        Assert.Equal({"Q1", "Q2", "Q3", "Q4"}, oAxis.ListGroup.Select(Function(o) o.Name).ToArray())
        ' Rows - 1 is compared with the number of series, one bar per year row.
        Assert.Equal(oGrid.Rows - 1, oAxis.ListGroup(0).ListSeries.Count)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ByYearEachYearIsOneBarOfItsQuartersSum()
        Dim oControl As wcRevenueAnalysis = NewControl()
        oControl.SymbolList = "PTT"
        oControl.FromYear = CStr(Date.Today.Year - 2)
        oControl.ToYear = CStr(Date.Today.Year)
        oControl.TypeCompare = CompareBy.Year
        oControl.LoadControl()
        Dim oAxis As clsAxis = CType(FieldOf(oControl, "oAxis"), clsAxis)
        ' By-year mode is checked through the axis, so the wait is for its first group and not for
        ' grid text.
        Assert.True(PumpUntil(Function() oAxis.ListGroup.Count > 0))

        ' One group a year of the data in the range, oldest first, worth the year's revenue in million baht.
        Dim dictYears As New SortedDictionary(Of String, Double)
        For Each arr As String() In SmartWS.DataStore.Rows("quarters.txt")
            ' The year filter matches FromYear, the current year minus 2. The SortedDictionary
            ' keeps the years oldest first, the same order as the groups.
            If arr(0) = "PTT" AndAlso CInt(arr(1)) >= Date.Today.Year - 2 Then
                ' Each quarter is added to its year's running total, starting from 0 the first
                ' time the year is seen.
                dictYears(arr(1)) = If(dictYears.ContainsKey(arr(1)), dictYears(arr(1)), 0) + Double.Parse(arr(5), CultureInfo.InvariantCulture)
            End If
        Next
        Assert.Equal(dictYears.Keys.ToArray(), oAxis.ListGroup.Select(Function(o) o.Name).ToArray())
        ' The totals are cast to Single so the array types match the Single values the groups
        ' return.
        Assert.Equal(dictYears.Values.Select(Function(d) CSng(d)).ToArray(), oAxis.ListGroup.Select(Function(o) o(DisplayValue.Cons)).ToArray())
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ASymbolOutsideTheListIsIgnored()
        Dim oControl As wcRevenueAnalysis = NewControl()
        oControl.LoadControl()
        Dim bAsked As Boolean = False
        ' The handler is attached only after LoadControl, so it counts requests caused by the
        ' symbol change alone.
        AddHandler oControl.StartGetWs, Sub(s, t) bAsked = True
        oControl.SymbolList = "NOSUCH"
        ' The condition is always false, so this simply pumps messages for the whole 500 window
        ' and gives any request time to be raised.
        PumpUntil(Function() False, 500)
        Assert.False(bAsked)
        ' The rejected symbol is not kept; SymbolList reads back empty.
        Assert.Equal("", oControl.SymbolList)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ABarBesideASmallLossStaysInsideThePlot()
        ' The control is the one the chart reads its era from and reports to.
        Using oControl As New wcRevenueAnalysis()
            Dim oAxis As New clsAxis With {.Width = 600, .Height = 600}
            oAxis.ListGroup.Add(New clsGroup With {.Name = "2024", .ValueCons = 900})
            ' A loss of -10 next to 900 forces the value scale below zero, which moves the zero
            ' line and the bar tops.
            oAxis.ListGroup.Add(New clsGroup With {.Name = "2025", .ValueCons = -10})
            Using oBitmap As New Bitmap(600, 600)
                Dim g As Graphics = Graphics.FromImage(oBitmap)
                oAxis.DrawAxis(g, DisplayValue.Cons, CompareBy.Year, False, 1, False, "", New PaintEventArgs(g, New Rectangle(0, 0, 600, 600)))
                ' The plot starts a label's height and 10 px down, under the "M Baht" line.
                Dim sngPlotTop As Single = CSng(Math.Round(g.MeasureString("I", New Font("ARIAL", 8)).Height) + 10)
                ' The 2024 bar's top must lie between the plot's top edge and the bitmap's bottom
                ' edge of 600.
                Assert.InRange(oAxis.ListGroup(0).Top, sngPlotTop, 600.0F)
                g.Dispose()
            End Using
        End Using
    End Sub

End Class
