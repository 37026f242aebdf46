' Runs the fundamental control on PTT. NewControl fills the symbol combo, adds the excepted news
' category, hosts the control, sets the symbol and loads. It then waits until both the EPS figure
' and a headline are shown. Shown finds an item's row by its position in wcFundamental.ItemNames
' split on ";" and reads column 1. News returns the names of the news list items, which the
' assertions treat as news ids. Lines built by LeLine, and NH headline lines, go in through
' DataIn.
Imports prjFundamental
Imports Xunit

<Collection("SmartWS")>
Public Class Part083Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 Fundamental does (NewControl, BackGroundProcess, the news permission's excepted category 6700, LoadTemplate) on PTT.</summary>
    Private Function NewControl() As wcFundamental
        Dim oControl As New wcFundamental With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        ' The combo holds the symbols the control accepts. ASymbolOutsideTheListIsNotAskedFor
        ' relies on NOSUCH not being among them.
        oControl.ComboBox.Items.AddRange({"PTT", "KBANK", "SCC"})
        oControl.ExceptCatgory.Add("6700")
        Host(oControl)
        oControl.SymbolList = "PTT"
        oControl.LoadControl()
        ' Waits for both conditions, so neither the figures nor the news list is read before it is
        ' filled.
        Assert.True(PumpUntil(Function() Shown(oControl, "EPS") <> "" AndAlso News(oControl).Count > 0))
        Return oControl
    End Function

    Private Function Shown(ByVal oControl As wcFundamental, ByVal strItem As String) As String
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridInfo"), DataGridView)
        ' The row index comes from the item's position in ItemNames, so the grid rows follow that
        ' order. An unknown name gives -1, and Rows(-1) throws.
        Return CStr(oGrid.Rows(Array.IndexOf(wcFundamental.ItemNames.Split(";"c), strItem)).Cells(1).Value)
    End Function

    Private Function News(ByVal oControl As wcFundamental) As List(Of String)
        Return CType(FieldOf(oControl, "ListViewNews"), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Name).ToList()
    End Function

    <Fact>
    Public Sub ShowsTheSymbolsFiguresQuartersAndNewsLessTheExceptedCategories()
        Dim oControl As wcFundamental = NewControl()
        Dim q As SmartWS.Market.Quote = SmartWS.Market.Quotes().First(Function(x) x.Symbol = "PTT")
        Assert.Equal(q.Price.ToString("0.00"), Shown(oControl, "Price"))
        Assert.Equal("2.79", Shown(oControl, "EPS"))
        ' P/E is price / 2.79 and the yield is 2.0 × 100 / price, both rounded to two places. For
        ' example, a price of 34.25 gives a P/E of 12.28 and a yield of 5.84.
        Assert.Equal((q.Price / 2.79).ToString("0.00"), Shown(oControl, "P/E"))
        Assert.Equal((2.0 * 100 / q.Price).ToString("0.00"), Shown(oControl, "Yield %"))
        ' data/quarters.txt: 8 quarters of PTT, newest first
        Dim oQuarters As DataGridView = CType(FieldOf(oControl, "gridQuarter"), DataGridView)
        Assert.Equal(8, oQuarters.Rows.Count)
        ' The last column is profit × 100 / revenue, so 19,779.4 × 100 / 118,676.4 gives 16.67.
        Assert.Equal({"2026 Q3", "2026-11-14", "118,676.4", "19,779.4", (19779.4 * 100 / 118676.4).ToString("0.00")},
                     oQuarters.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))
        ' N1007 (category 6700) is excepted
        Assert.Equal({"N1001"}, News(oControl))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub LiveTradesMoveTheRatiosAndLiveHeadlinesOfTheSymbolGoOnTop()
        Dim oControl As wcFundamental = NewControl()
        oControl.DataIn(LeLine("KBANK", 150, 10, 148))
        ' The KBANK line leaves PTT's figures alone. The PTT line moves the price to 36.50 and the
        ' P/E to 36.5 / 2.79 = 13.08.
        oControl.DataIn(LeLine("PTT", 36.5, 10, 34.25))
        Assert.Equal("36.50", Shown(oControl, "Price"))
        Assert.Equal((36.5 / 2.79).ToString("0.00"), Shown(oControl, "P/E"))
        Dim strNow As String = Date.Today.ToString("yyyy-MM-dd") & " 11:30:00"
        oControl.DataIn("NH,AOT#AOT other news#" & strNow & "#N2001#0200#6800#TRANS#E#")
        oControl.DataIn("NH,PTT#PTT excepted news#" & strNow & "#N2003#0500#6700#ENERG#E#")
        oControl.DataIn("NH,PTT#PTT signs a gas contract#" & strNow & "#N2002#0200#6800#ENERG#E#")
        ' Of the three headlines, AOT's is for another symbol and N2003 is in the excepted
        ' category 6700. So only N2002 is added, and it goes above the loaded N1001.
        Assert.Equal({"N2002", "N1001"}, News(oControl))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub TheButtonsAskTheHostToOpenForecastAndForm246OnTheSymbol()
        Dim oControl As wcFundamental = NewControl()
        Dim lstOpened As New List(Of String)
        AddHandler oControl.OpenForecast, Sub(s) lstOpened.Add("Forecast " & s)
        AddHandler oControl.OpenForm246, Sub(s) lstOpened.Add("Form246 " & s)
        CType(FieldOf(oControl, "ButtonForecast"), Button).PerformClick()
        CType(FieldOf(oControl, "ButtonForm246"), Button).PerformClick()
        ' Each button raises its event with the current symbol, and the events fire in click
        ' order.
        Assert.Equal({"Forecast PTT", "Form246 PTT"}, lstOpened)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ASymbolOutsideTheListIsNotAskedFor()
        Dim oControl As wcFundamental = NewControl()
        Dim bAsked As Boolean = False
        AddHandler oControl.StartGetWs, Sub(s, t) bAsked = True
        ' NOSUCH is not in the combo. No request starts and SymbolList stays PTT, which is checked
        ' right away without pumping.
        oControl.SymbolList = "NOSUCH"
        Assert.False(bAsked)
        Assert.Equal("PTT", oControl.SymbolList)
        oControl.FindForm().Close()
    End Sub

End Class
