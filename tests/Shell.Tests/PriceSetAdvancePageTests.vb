Imports SmartPortal
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.PriceSETAdvance
Imports Xunit

''' <summary>
''' Price SET Advance's page buttons: a page shown again keeps its symbols' quotes.
''' </summary>
<Collection("SmartWS")>
Public Class PriceSetAdvancePageTests

    Public Sub New(ByVal fixture As ServerFixture)
        ' The program's settings and lists pointed at the stand-in, as for ModuleWindowTests' windows.
        Dim oSetUp As New ModuleWindowTests(fixture)
        arrSymbolListSet = New List(Of String) From {"PTT", "AOT", "KBANK"}
        AutoCPCustomSourceSet.AddRange({"PTT", "AOT", "KBANK"})
    End Sub

    ''' <summary>The user's click on a grid cell, then the symbol typed in its box and Enter.</summary>
    Private Shared Sub TypeIn(ByVal oBoard As wcPriceSETAdvance, ByVal intRow As Integer, ByVal strSymbol As String)
        Assert.True(PumpUntil(Function() oBoard.bGetWs AndAlso Not oBoard.oGridList.GetItemMatrix(intRow, 1).RectTemp.IsEmpty), ModuleWindowTests.Logs())
        Dim r As Rectangle = oBoard.oGridList.GetItemMatrix(intRow, 1).RectTemp
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.Left + r.Width \ 2, r.Top + r.Height \ 2, 0)
        For Each strEvent As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(strEvent, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oBoard.oGridList.PictureBox, {e})
        Next
        TypedSymbolWindowTests.Enter(oBoard.ComboBox, strSymbol)
        Assert.True(PumpUntil(Function() oBoard.bGetWs AndAlso oBoard.oGridList.TextMatrix(intRow, idx.Bid1) <> ""), ModuleWindowTests.Logs())
    End Sub

    ''' <summary>PTT and KBANK on page 1, AOT in row 1 of an added page, page 1 clicked: PTT's row shows its quote again.</summary>
    <Fact>
    Public Sub PageOneShowsItsQuotesAgainAfterAnotherPage()
        Dim oWindow As PriceSETAdvance = CType(ModuleWindowTests.Open(FeatureType.PriceSETAdvance, "").Form, PriceSETAdvance)
        ' At a module window's size, as the program opens it.
        oWindow.Size = New Size(1453, 441)
        Dim oBoard As wcPriceSETAdvance = oWindow.wcPriceSETAdvance1
        oBoard.AutoComplete = True
        TypeIn(oBoard, 1, "PTT")
        TypeIn(oBoard, 2, "KBANK")
        Dim strBid As String = oBoard.oGridList.TextMatrix(1, idx.Bid1)
        oWindow.AddButton.PerformClick()
        Dim arrPages As ToolStripButton() = oWindow.ToolStripPrice.Items.OfType(Of ToolStripButton)().ToArray()
        arrPages.Last().PerformClick()
        TypeIn(oBoard, 1, "AOT")
        arrPages.First().PerformClick()
        Assert.True(PumpUntil(Function() oBoard.bGetWs AndAlso oBoard.oGridList.TextMatrix(1, 1) = "PTT" AndAlso oBoard.oGridList.TextMatrix(1, idx.Bid1) <> ""), ModuleWindowTests.Logs())
        ' data/set_book.txt: PTT's best bid, as the page showed it before.
        Assert.Equal(strBid, oBoard.oGridList.TextMatrix(1, idx.Bid1))
        Assert.NotEqual(0.0, CDbl(strBid))
    End Sub

End Class
