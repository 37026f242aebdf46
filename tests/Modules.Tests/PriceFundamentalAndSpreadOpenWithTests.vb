Imports prjSpreadPriceAnalysis
Imports prjStockInfo
Imports Xunit

''' <summary>
''' Price &amp; Fundamental and Spread Price Analysis declared OpenWith but never
''' raised it, so a right click in them never gave the host's Open With a symbol. A right press now
''' names the card's symbol, or the symbol of the row under the pointer.
''' </summary>
<Collection("SmartWS")>
Public Class PriceFundamentalAndSpreadOpenWithTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub ARightClickOnPriceAndFundamentalOffersTheCardsSymbolToOpenWith()
        Dim oControl As wcStockInfo = New Part073Tests(oFixture).NewControl()
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridInfo"), DataGridView)
        Assert.True(PumpUntil(Function() CStr(oGrid.Rows(13).Cells(1).Value) <> ""))
        Dim strOpenWith As String = Nothing
        AddHandler oControl.OpenWith, Sub(s) strOpenWith = s
        RightPress(oGrid, 5, 1)
        Assert.Equal("PTT", strOpenWith)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ARightClickOnASpreadRowOffersThatRowsSymbolToOpenWith()
        Dim oControl As wcSpreadPriceAnalysis = Part021Tests.NewControl()
        oControl.DataIn(LeLine("PTT", 34, 10, 34.25))
        oControl.DataIn(LeLine("KBANK", 148, 10, 148))
        oControl.DataIn(LeLine("PTT", 34.5, 10, 34.25))
        oControl.DataIn(LeLine("KBANK", 149.5, 10, 148))
        PumpUntil(Function() False, 200)
        Dim oGrid As DataGridView = CType(CType(FieldOf(oControl, "arrGrids"), Object())(0), DataGridView)
        Dim strOpenWith As String = Nothing
        AddHandler oControl.OpenWith, Sub(s) strOpenWith = s
        RightPress(oGrid, 1, 2)
        Assert.Equal("PTT", strOpenWith)
        oControl.FindForm().Close()
    End Sub

End Class
