' Loads the bid/offer volume ladder on a SET stock or a TFEX series from the shared server, reads
' grid rows through Row, and simulates a click on the drawing surface. Loaded fills both market
' symbol lists and the autocomplete source before hosting. It then waits for a LoadComplete that
' names the same symbol and market, so a completion for any other pair does not end the wait. The
' last test uses a bare instance to check how trading hours text is split.
Imports prjBidOfferVol10Spread
Imports Xunit

<Collection("SmartWS")>
Public Class Part024Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 frmBidOfferVol10 does, loaded on one symbol.</summary>
    Private Function Loaded(ByVal strSymbol As String, ByVal strMarket As String) As wcBidOfferVol
        ' With Parameter 10 the SET ladder fills rows 7 to 16, as the first test reads.
        Dim wc As New wcBidOfferVol With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .Parameter = 10}
        wc.SymbolListSet = New List(Of String) From {"PTT", "AOT"}
        wc.SymbolListTfex = New List(Of String) From {"S50Z26"}
        wc.ComBoBox.AutoCompleteCustomSource.AddRange({"PTT", "AOT", "S50Z26"})
        ControlDriver.Host(wc)
        wc.FontName = "Arial"
        wc.FontSize = 9
        Dim strLoaded As String = Nothing
        ' Both the symbol and the market must match before strLoaded is set.
        AddHandler wc.LoadComplete, Sub(s, t) If s = strSymbol AndAlso t = strMarket Then strLoaded = s
        wc.SymbolList = strSymbol
        wc.LoadControl()
        Assert.True(ControlDriver.PumpUntil(Function() strLoaded IsNot Nothing))
        Return wc
    End Function

    Private Function Row(ByVal oGrid As clsGridList.clsGridList, ByVal intRow As Integer) As String()
        ' Columns 1 to 4 are bid volume, bid, offer and offer volume, as the asserted rows show.
        Return Enumerable.Range(1, 4).Select(Function(c) oGrid.TextMatrix(intRow, c)).ToArray()
    End Function

    <Fact>
    Public Sub ShowsTheTenLevelSetLadderAndAClickedPricePrefillsAnOrder()
        Using wc As wcBidOfferVol = Loaded("PTT", "SET")
            Dim oGrid As clsGridList.clsGridList = ControlDriver.FieldOf(wc, "oGridList")
            Assert.Equal("PTT", oGrid.TextMatrix(1, 1))
            ' data/orderbook.txt: the two bids at 34.50 add up; offers 35.00 too.
            Assert.Equal({"1,460,000", "34.50", "34.75", "2,010,000"}, Row(oGrid, 7))
            Assert.Equal({"320,000", "34.25", "35.00", "300,000"}, Row(oGrid, 8))
            Assert.Equal({"10,000", "32.25", "37.00", "15,000"}, Row(oGrid, 16))

            Dim arrOrder As String() = Nothing
            AddHandler wc.SendBidOff, Sub(strSymbol, strPrice, strType) arrOrder = {strSymbol, strPrice, strType}
            Dim oPicture As PictureBox = ControlDriver.FieldOf(wc, "PictureBox1")
            ' The press lands 3 pixels inside the cell at row 8, column 3, which holds the 35.00
            ' offer.
            Dim oPress As New MouseEventArgs(MouseButtons.Left, 1, CInt(oGrid.GetCellLeft(8, 3)) + 3, CInt(oGrid.GetCellTop(8, 3)) + 3, 0)
            ' OnMouseDown is protected on Control, so it is invoked by reflection on the picture
            ' box. The control then reads the clicked cell and raises SendBidOff with symbol,
            ' price and the OFF side.
            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oPicture, {oPress})
            Assert.Equal({"PTT", "35.00", "OFF"}, arrOrder)
        End Using
    End Sub

    <Fact>
    Public Sub ShowsTheFiveLevelTfexLadder()
        Using wc As wcBidOfferVol = Loaded("S50Z26", "TFEX")
            Dim oGrid As clsGridList.clsGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' A TFEX symbol switches the control to the TFEX ladder type, with volumes in
            ' contracts and no thousands separators.
            Assert.Equal(enumBidOfferVolType.BOVolTFEX, wc.BidOfferVolType)
            Assert.Equal({"46", "863.70", "864.00", "47"}, Row(oGrid, 7))
            Assert.Equal({"60", "863.40", "864.30", "22"}, Row(oGrid, 10))
        End Using
    End Sub

    <Fact>
    Public Sub ASymbolOutsideTheListKeepsTheShownLadder()
        Using wc As wcBidOfferVol = Loaded("PTT", "SET")
            Dim bRequested As Boolean
            AddHandler wc.StartGetWs, Sub(s, t) bRequested = True
            ' XYZ is in neither symbol list, so it is refused without a request.
            wc.SymbolList = "XYZ"
            Assert.Equal("PTT", wc.SymbolList)
            Assert.False(bRequested)
        End Using
    End Sub

    <Fact>
    Public Sub AnMpTimeTextEndingInTheSeparatorIsTakenWhole()
        ' The control is neither hosted nor loaded; SetTradingHours works on a fresh instance.
        Using wc As New wcBidOfferVol
            ' As a permission text may end: "start;end;name|" leaves a blank last entry.
            wc.SetTradingHours("09:15:00;09:45:00;MP|14:00:00;14:35:00;MP|")
            ' Splitting on "|" yields two windows, 09:15 to 09:45 and 14:00 to 14:35; the empty
            ' piece after the last separator adds none.
            Assert.Equal(2, CType(ControlDriver.FieldOf(wc, "oListMP"), clsMP).ListMP.Count)
            Assert.True(CBool(ControlDriver.FieldOf(wc, "bGetMP")))
        End Using
    End Sub

End Class
