' Tests the ten-level bid/offer control on SET symbols: the loaded levels, double-clicks routed to
' host events, refusal of unknown symbols and the volume colour rule. Loaded fills the lists,
' colours and fonts, then loads one symbol and waits for its LoadComplete. DoubleClick raises a
' real mouse double-click at a cell's position; it is Friend Shared so other tests can reuse it.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.ThreeBestBidOffer10
Imports Xunit

<Collection("SmartWS")>
Public Class Part059Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 frmBidOfferSet10 does, loaded on one SET symbol.</summary>
    Friend Function Loaded(ByVal strSymbol As String) As wcThreeBBO
        ' The symbol lists and dictionaries are all given before hosting, as the control is built
        ' here.
        Dim wc As New wcThreeBBO With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .Parameter = 10}
        wc.SymbolListSet = New List(Of String) From {"PTT", "AOT", "SCC"}
        wc.SymbolListTfex = New List(Of String)
        wc.oListOfSymbolDR = New List(Of String)
        wc.oListOfSymbolDRx = New List(Of String)
        wc.dictIPO = New Dictionary(Of String, Single)
        wc.arrSign = New List(Of String)
        wc.arrRightBenefit = New List(Of String)
        wc.ComboBox.AutoCompleteCustomSource.AddRange({"PTT", "AOT", "SCC"})
        ControlDriver.Host(wc)
        wc.FontName = "Arial"
        wc.FontSize = 9
        wc.FontHeaderColor = Color.White
        wc.UpColor = Color.Lime
        wc.DownColor = Color.Red
        Dim strLoaded As String = Nothing
        ' The market is not checked, because only SET symbols are loaded here.
        AddHandler wc.LoadComplete, Sub(s, t) If s = strSymbol Then strLoaded = s
        wc.SymbolList = strSymbol
        wc.LoadControl()
        Assert.True(ControlDriver.PumpUntil(Function() strLoaded IsNot Nothing))
        Return wc
    End Function

    Private Function Level(ByVal oGrid As StockGridList, ByVal intRow As Integer) As String()
        ' In this layout the level columns are 1 to 4, not 5 to 8 as in the five-level control.
        Return Enumerable.Range(1, 4).Select(Function(c) oGrid.TextMatrix(intRow, c)).ToArray()
    End Function

    <Fact>
    Public Sub ShowsTheTenLevelSetQuote()
        Using wc As wcThreeBBO = Loaded("PTT")
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Assert.Equal({"PTT", "34.75"}, {oGrid.TextMatrix(2, 1), oGrid.TextMatrix(2, 2)})
            ' data/orderbook.txt as the day's trades left it, levels 1 and 10.
            Assert.Equal({"1,460,000", "34.50", "34.75", "2,010,000"}, Level(oGrid, 18))
            Assert.Equal({"10,000", "32.25", "37.00", "15,000"}, Level(oGrid, 27))
        End Using
    End Sub

    ''' <summary>A double-click on a cell of the painted grid, as the mouse gives it.</summary>
    Friend Shared Sub DoubleClick(ByVal pb As PictureBox, ByVal oGrid As StockGridList, ByVal intRow As Integer, ByVal intCol As Integer)
        ' The point sits 2 pixels inside the cell's top-left corner, so it hits that cell and not
        ' a border; 2 is the click count.
        Dim e As New MouseEventArgs(MouseButtons.Left, 2, oGrid.GetCellLeft(intRow, intCol) + 2, oGrid.GetCellTop(intRow, intCol) + 2, 0)
        ' OnMouseDoubleClick is protected on Control, so it is reached through reflection and runs
        ' the PictureBox's double-click handlers.
        GetType(Control).GetMethod("OnMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pb, {e})
    End Sub

    <Fact>
    Public Sub DoubleClicksOnTheLastPriceAndOnABidLevelReachTheHost()
        Using wc As wcThreeBBO = Loaded("PTT")
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Dim pb As PictureBox = ControlDriver.FieldOf(wc, "PictureBox1")
            ' The form is sized and the picture box refreshed so that the grid lays out its cells
            ' and GetCellLeft and GetCellTop return real positions.
            wc.FindForm().ClientSize = New Size(420, 640)
            wc.Dock = DockStyle.Fill
            Application.DoEvents()
            pb.Refresh()
            Dim strCell As String = "", strVolume As String = ""
            AddHandler wc.DoubleClickColumn, Sub(s, r, c, f, id) strCell = s & ";" & r & ";" & c
            AddHandler wc.OpenBidOffPVol, Sub(s) strVolume = s
            DoubleClick(pb, oGrid, 2, 2)
            ' The last-price cell raises DoubleClickColumn with symbol, row and column, but does
            ' not raise OpenBidOffPVol.
            Assert.Equal(("PTT;2;2", ""), (strCell, strVolume))
            DoubleClick(pb, oGrid, 20, 2)
            ' The cell at row 20, column 2 raises OpenBidOffPVol with the symbol.
            Assert.Equal("PTT", strVolume)
        End Using
    End Sub

    <Fact>
    Public Sub ASymbolOutsideTheListKeepsTheShownQuote()
        Using wc As wcThreeBBO = Loaded("PTT")
            Dim bRequested As Boolean
            AddHandler wc.StartGetWs, Sub(s, t) bRequested = True
            wc.SymbolList = "XYZ"
            Assert.Equal("PTT", wc.SymbolList)
            Assert.False(bRequested)
        End Using
    End Sub

    <Fact>
    Public Sub VolumesThatRoundAlikeGetTheNoChangeColour()
        Using wc As New wcThreeBBO With {.NoChgColor = Color.Yellow}
            ' "1,500.4" and "1,500.2" both round to 1,500, so the comparison treats them as
            ' unchanged.
            Assert.Equal(Color.Yellow, wc.GetCompareBidOffVolColor("1,500.4", "1,500.2"))
        End Using
    End Sub

End Class
