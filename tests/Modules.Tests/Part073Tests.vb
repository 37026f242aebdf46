' Tests that drive a hosted wcStockInfo card against the shared test server and read its grid
' back. Each test builds a control through NewControl, or inline for the index card, and pumps
' messages until a value appears. It then compares cells with figures from the server's data or
' from trade lines fed to DataIn. Shown finds an item's row by the item's position in ItemNames
' and reads column 1. Each test closes the hosting form when it is done.
Imports prjStockInfo
Imports Xunit

''' <summary>
''' The "SmartWS" collection makes xUnit run these classes one after another and share one
''' ServerFixture, whose ServiceUrl points each control at the test server.
''' </summary>
<Collection("SmartWS")>
Public Class Part073Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 StockInfo does (NewControl, BackGroundProcess, LoadTemplate) on PTT.</summary>
    Friend Function NewControl() As wcStockInfo
        Dim oControl As New wcStockInfo With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        ' The combo items act as the symbols the card accepts: the third test shows that a symbol
        ' outside them is refused, so PTT must be added before SymbolList is set.
        oControl.ComboBox.Items.AddRange({"PTT", "KBANK", "SCC"})
        Host(oControl)
        oControl.SymbolList = "PTT"
        oControl.LoadControl()
        Return oControl
    End Function

    ''' <summary>
    ''' The row index is the item's position in ItemNames split on ';'. A name that is not in the
    ''' list gives IndexOf -1, and the row lookup then throws.
    ''' </summary>
    Private Function Shown(ByVal oControl As wcStockInfo, ByVal strItem As String) As String
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridInfo"), DataGridView)
        Return CStr(oGrid.Rows(Array.IndexOf(wcStockInfo.ItemNames.Split(";"c), strItem)).Cells(1).Value)
    End Function

    <Fact>
    Public Sub TheCardShowsTheSymbolsQuoteAndFundamentalsFromTheServersData()
        Dim oControl As wcStockInfo = NewControl()
        ' EPS fills last, from the fundamentals reply, so it serves as the readiness signal.
        ' PumpUntil gives False if it never fills.
        Assert.True(PumpUntil(Function() Shown(oControl, "EPS") <> ""))
        Dim q As SmartWS.Market.Quote = SmartWS.Market.Quotes().First(Function(x) x.Symbol = "PTT")
        Assert.Equal(q.Last.ToString("0.00"), Shown(oControl, "Last"))
        ' Chg is Last − Prev, P/E is Last / 2.79 and P/BV is Last / 38.1, each formatted to two
        ' decimals.
        Assert.Equal((q.Last - q.Prev).ToString("0.00"), Shown(oControl, "Chg"))
        Assert.Equal(q.High.ToString("0.00"), Shown(oControl, "High"))
        Assert.Equal(q.Volume.ToString("#,##0"), Shown(oControl, "Volume"))
        Assert.Equal("2.79", Shown(oControl, "EPS"))
        Assert.Equal((q.Last / 2.79).ToString("0.00"), Shown(oControl, "P/E"))
        Assert.Equal((q.Last / 38.1).ToString("0.00"), Shown(oControl, "P/BV"))
        Assert.Equal("ENERG", Shown(oControl, "Sector"))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ALiveTradeOfTheSymbolUpdatesPriceChangeAndRealtimePE()
        Dim oControl As wcStockInfo = NewControl()
        Assert.True(PumpUntil(Function() Shown(oControl, "EPS") <> ""))
        ' The KBANK line shows that another symbol's trade leaves the card alone. The PTT line
        ' then gives Last 36.50 and Chg 36.50 − 34.25 = 2.25.
        oControl.DataIn(LeLine("KBANK", 150, 10, 148))
        oControl.DataIn(LeLine("PTT", 36.5, 10, 34.25))
        Assert.Equal("36.50", Shown(oControl, "Last"))
        Assert.Equal("2.25", Shown(oControl, "Chg"))
        Assert.Equal((36.5 / 2.79).ToString("0.00"), Shown(oControl, "P/E"))
        Assert.Equal("PTT", Shown(oControl, "Symbol"))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ASymbolOutsideTheListIsNotAskedForAndTheCardKeepsItsSymbol()
        Dim oControl As wcStockInfo = NewControl()
        Assert.True(PumpUntil(Function() Shown(oControl, "EPS") <> ""))
        Dim bAsked As Boolean = False
        ' Any request to the server raises StartGetWs, so the flag staying False shows that NOSUCH
        ' was never asked for.
        AddHandler oControl.StartGetWs, Sub(s, t) bAsked = True
        oControl.SymbolList = "NOSUCH"
        Assert.False(bAsked)
        Assert.Equal("PTT", oControl.SymbolList)
        Assert.Equal("2.79", Shown(oControl, "EPS"))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AnIndexCardShowsTheIndexOfTheDay()
        Dim oControl As New wcStockInfo With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        oControl.ComboBox.Items.AddRange({"SET", "SET50", "MAI"})
        Host(oControl)
        oControl.SymbolList = "SET50"
        oControl.LoadControl()
        ' SET50: prev 872.15 (data/indices.txt), moved by its five members' trades to 876.24, low 872.56
        Assert.True(PumpUntil(Function() Shown(oControl, "Last") <> ""))
        ' Chg is 876.24 − 872.15 = 4.09, and %Chg is 4.09 / 872.15 × 100 ≈ 0.47. High equals Last
        ' here.
        Assert.Equal({"SET50", "876.24", "4.09", "0.47", "872.15", "876.24", "872.56"},
                     {"Symbol", "Last", "Chg", "%Chg", "Prev", "High", "Low"}.Select(Function(s) Shown(oControl, s)))
        oControl.FindForm().Close()
    End Sub

End Class
