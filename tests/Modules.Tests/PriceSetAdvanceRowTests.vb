Imports TorneRel.Windows.Forms.PriceSETAdvance
Imports Xunit

''' <summary>
''' The Advance board (048) repaints a row on a live trade, and each field
''' of ParamPriceSETAdvance that it uses as a grid column meets its column (idx, one up).
''' </summary>
<Collection("SmartWS")>
Public Class PriceSetAdvanceRowTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Created and loaded as 069 PriceSETAdvance does, with PTT on its first row.</summary>
    Private Function NewBoard(ByVal strSaveColumn As String) As wcPriceSETAdvance
        Dim oBoard As New wcPriceSETAdvance With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .IsPermissionSET = True, .IsPermissionTFEX = False,
                                                  .SymbolSetAndMai = New List(Of String) From {"PTT", "AOT"}, .SymbolTfex = New List(Of String)}
        oBoard.SaveColumn = strSaveColumn
        Host(oBoard)
        oBoard.InnitialPages(1, 5)
        oBoard.LoadControl()
        oBoard.LoadSymbolList("PTT", 0)
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(1, idx.Symbol) = "PTT" AndAlso CBool(FieldOf(oBoard, "bGetWs"))))
        Return oBoard
    End Function

    ''' <summary>A trade of PTT on the feed repaints its whole row, not only the flashing Last cell.</summary>
    <Fact>
    Public Sub ALiveTradeRepaintsTheRow()
        Dim oBoard As wcPriceSETAdvance = NewBoard("Symbol;80#Last;60#Chg;60#AccVol;80")
        ' Until the load's own repaints (the one-shot timer, the repaint worker) are done.
        Dim oTimer As Timer = CType(FieldOf(oBoard, "Timer1"), Timer)
        Dim oWorker As System.ComponentModel.BackgroundWorker = CType(FieldOf(oBoard, "BackgroundWorker1"), System.ComponentModel.BackgroundWorker)
        Assert.True(PumpUntil(Function() Not oTimer.Enabled AndAlso Not oWorker.IsBusy))
        oBoard.PictureBox.Refresh()
        Dim oChg As New Rectangle(oBoard.oGridList.GetCellLeft(1, idx.Chg) + 2, oBoard.oGridList.GetCellTop(1, idx.Chg) + 2, 2, 2)
        Dim lstPainted As New List(Of Rectangle)
        AddHandler oBoard.PictureBox.Paint, Sub(s, e) lstPainted.Add(e.ClipRectangle)
        oBoard.DataIn(LeLine("PTT", 35.0, 100, 34.25))
        Assert.True(PumpUntil(Function() lstPainted.Any(Function(r) r.Contains(oChg)), 3000), String.Join(" ", lstPainted))
        Assert.Equal("0.75", oBoard.oGridList.TextMatrix(1, idx.Chg))
        oBoard.FindForm().Close()
    End Sub

    ''' <summary>The default columns: PO and Avg head their own columns, Avg is fetched, and the column dialog's "PO/C" keeps PO.</summary>
    <Fact>
    Public Sub PoAndAvgMeetTheirColumns()
        Dim oBoard As wcPriceSETAdvance = NewBoard("")
        Assert.Equal("PO", oBoard.oGridList.TextMatrix(0, idx.PO))
        Assert.Equal("Avg", oBoard.oGridList.TextMatrix(0, idx.Avg))
        ' data/trades.txt: PTT's 380,000 shares traded for 13,145,000 baht.
        Assert.True(PumpUntil(Function() IsNumeric(oBoard.oGridList.TextMatrix(1, idx.Avg))), oBoard.oGridList.TextMatrix(1, idx.Avg))
        Assert.Equal(34.59, CDbl(oBoard.oGridList.TextMatrix(1, idx.Avg)))
        ' The dialog lists the PO column as "PO/C"; kept and OK pressed.
        Dim oDialog As frmCustomizeColumn = CType(FieldOf(oBoard, "FrmCustomize"), frmCustomizeColumn)
        oDialog.lBoxSelect.Items.AddRange(New Object() {"Symbol", "PO/C", "Avg"})
        oDialog.ClickOK()
        Assert.Equal({"Symbol", "PO", "Avg"}, oBoard.oGridList.ListColumnName.Select(Function(c) c.Name).ToArray())
        oBoard.FindForm().Close()
    End Sub

    ''' <summary>A double-click on PTT's Industry cell hands on its industry with the Industry column (069 opens its sectors).</summary>
    <Fact>
    Public Sub ADoubleClickOnTheIndustryCellHandsOnTheIndustry()
        Dim oBoard As wcPriceSETAdvance = NewBoard("Symbol;80#Industry;80#Sector;80")
        oBoard.PictureBox.Refresh()
        Dim strGot As String = ""
        AddHandler oBoard.DoubleClickColumn, Sub(Symbol, Row, Col, Flag, CommID) strGot = Symbol & "@" & Col
        Dim oArgs As New MouseEventArgs(MouseButtons.Left, 2, oBoard.oGridList.GetCellLeft(1, idx.Industry) + 5, oBoard.oGridList.GetCellTop(1, idx.Industry) + 5, 0)
        GetType(wcPriceSETAdvance).GetMethod("PictureBox1_MouseDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oBoard, {oBoard.PictureBox, oArgs})
        ' data/symbols.txt: PTT is in RESOURC (sector ENERG).
        Assert.Equal("RESOURC@" & CInt(idx.Industry), strGot)
        oBoard.FindForm().Close()
    End Sub

End Class
