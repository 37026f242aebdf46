Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.ThreeBestBidOffer10
Imports Xunit

''' <summary>
''' Best 10 reports a double-click on its sign cell (4,3) and on its big lot cell
''' (14,4), which frmBidOfferSet10 answers with Sign History and the summary window, as 058's grid does.
''' </summary>
<Collection("SmartWS")>
Public Class Best10DoubleClickTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub DoubleClicksOnTheSignAndTheBigLotCellsReachTheHost()
        ' data/signs.txt: SCC carries the sign C.
        Using wc As wcThreeBBO = New Part059Tests(oFixture).Loaded("SCC")
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Dim pb As PictureBox = ControlDriver.FieldOf(wc, "PictureBox1")
            wc.FindForm().ClientSize = New Size(420, 640)
            Application.DoEvents()
            pb.Refresh()
            Dim lstCells As New List(Of String)
            AddHandler wc.DoubleClickColumn, Sub(s, r, c, f, id) lstCells.Add(s & ";" & r & ";" & c & ";" & f)
            Part059Tests.DoubleClick(pb, oGrid, 14, 4)
            ' A buy-side big lot of SCC (secnum 1107): 500,000 shares, shown in shares.
            wc.DataIn("PD,900301;1107;500000;213.00;B;10:20:11")
            Assert.Equal("500,000", oGrid.TextMatrix(14, 4))
            Part059Tests.DoubleClick(pb, oGrid, 4, 3)
            Part059Tests.DoubleClick(pb, oGrid, 14, 4)
            Assert.Equal({"SCC;4;3;C", "SCC;14;4;C"}, lstCells)
        End Using
    End Sub

End Class
