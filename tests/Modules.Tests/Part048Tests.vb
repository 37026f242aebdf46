Imports TorneRel.Windows.Forms.PriceSETAdvance
Imports Xunit

<Collection("SmartWS")>
Public Class Part048Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 PriceSETAdvance does for a user with the SET board.</summary>
    Private Function NewBoard(Optional ByVal strSaveColumn As String = "Symbol;80#Last;60#Prev;60#Ceiling;60#Floor;60#BoardLot;60") As wcPriceSETAdvance
        Dim oBoard As New wcPriceSETAdvance With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .IsPermissionSET = True, .IsPermissionTFEX = False,
                                                  .SymbolSetAndMai = New List(Of String) From {"PTT", "AOT", "KBANK", "BE8"}, .SymbolTfex = New List(Of String)}
        ' The user's column profile, as the window hands on the saved template: name;width#...
        oBoard.SaveColumn = strSaveColumn
        Host(oBoard)
        oBoard.InnitialPages(1, 5)
        oBoard.LoadControl()
        Return oBoard
    End Function

    <Fact>
    Public Sub ShowsAPageOfStocksInTheProfilesColumnsFromTheServer()
        Dim oBoard As wcPriceSETAdvance = NewBoard()
        oBoard.LoadSymbolList("PTT;AOT;;", 0)
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(2, idx.Prev) <> ""))
        ' data/symbols.txt: PTT closed at 34.25 the day before; the limits are +-30 % on the tick.
        Assert.Equal("PTT", oBoard.oGridList.TextMatrix(1, idx.Symbol))
        Assert.Equal(34.25, CDbl(oBoard.oGridList.TextMatrix(1, idx.Prev)))
        Assert.Equal(44.5, CDbl(oBoard.oGridList.TextMatrix(1, idx.Ceiling)))
        Assert.Equal(24.0, CDbl(oBoard.oGridList.TextMatrix(1, idx.Floor)))
        ' data/trades.txt: PTT last traded at 34.75.
        Assert.Equal(34.75, CDbl(oBoard.oGridList.TextMatrix(1, idx.Last)))
        Assert.Equal("AOT", oBoard.oGridList.TextMatrix(2, idx.Symbol))
        Assert.Equal(61.5, CDbl(oBoard.oGridList.TextMatrix(2, idx.Prev)))
        Assert.Equal("", oBoard.oGridList.TextMatrix(3, idx.Symbol))
    End Sub

    <Fact>
    Public Sub ASymbolTheServerDoesNotKnowLeavesItsRowEmpty()
        Dim oBoard As wcPriceSETAdvance = NewBoard()
        oBoard.LoadSymbolList("NOSUCH;KBANK", 0)
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(2, idx.Prev) <> ""))
        Assert.Equal("KBANK", oBoard.oGridList.TextMatrix(2, idx.Symbol))
        Assert.Equal("", oBoard.oGridList.TextMatrix(1, idx.Prev))
    End Sub

    <Fact>
    Public Sub TheColumnDialogSetsTheColumnsShownAndFetched()
        Dim oBoard As wcPriceSETAdvance = NewBoard()
        oBoard.LoadSymbolList("PTT", 0)
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(1, idx.Prev) <> ""))
        ' What the dialog hands back when the user keeps Symbol, Last and High, in that order, and presses OK.
        Dim oDialog As frmCustomizeColumn = CType(FieldOf(oBoard, "FrmCustomize"), frmCustomizeColumn)
        oDialog.lBoxSelect.Items.AddRange(New Object() {"Symbol", "Last", "High"})
        oDialog.ClickOK()
        Assert.Equal({"Symbol", "Last", "High"}, oBoard.oGridList.ListColumnName.Select(Function(c) c.Name).ToArray())
        Assert.True(PumpUntil(Function() Val(oBoard.oGridList.TextMatrix(1, idx.High)) <> 0))
        Assert.Equal(34.75, CDbl(oBoard.oGridList.TextMatrix(1, idx.High)))
    End Sub

    <Fact>
    Public Sub ADoubleClickOnABidPricePrefillsOneOrder()
        Dim oBoard As wcPriceSETAdvance = NewBoard("Symbol;80#Last;60#Bid1;60")
        oBoard.TradingSet = True
        oBoard.LoadSymbolList("PTT", 0)
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(1, idx.Bid1) <> "" AndAlso CBool(FieldOf(oBoard, "bGetWs"))))
        oBoard.PictureBox.Refresh()
        Dim lstOrders As New List(Of String)
        AddHandler oBoard.SendBidOff, Sub(strSymbol, strPrice, strType) lstOrders.Add(strSymbol & " " & strType & " " & strPrice)
        ' As the mouse gives a double-click: a press, then a second press that counts two clicks.
        For intClicks As Integer = 1 To 2
            Dim oPress As New MouseEventArgs(MouseButtons.Left, intClicks, oBoard.oGridList.GetCellLeft(1, idx.Bid1) + 5, oBoard.oGridList.GetCellTop(1, idx.Bid1) + 5, 0)
            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oBoard.PictureBox, {oPress})
        Next
        ' data/orderbook.txt: PTT's best bid is 34.50.
        Assert.Equal({"PTT BID 34.50"}, lstOrders)
    End Sub

End Class
