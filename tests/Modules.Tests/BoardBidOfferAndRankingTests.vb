' Hosts board, bid/offer, ranking and warrant controls with the shared service and drives them as
' a user would. The tests enter a warrant symbol, and widen windows to see that column widths fill
' what the scroll bar leaves. They also check that ranking cells stay readable and formatted, and
' that a ranking loaded while its window is still being made queries on the UI thread. Each test
' waits with PumpUntil on the control's own events, such as LoadComplete, before reading the grid.
Imports TorneRel.Libraries.StockGridView
Imports Xunit
Imports Bbo = TorneRel.Windows.Forms.ThreeBestBidOffer
Imports Bbo10 = TorneRel.Windows.Forms.ThreeBestBidOffer10

''' <summary>
''' Boards, bid/offer and rankings that could not be used or read: each
''' control set up as its 069 window sets it and used as a user does.
''' </summary>
<Collection("SmartWS")>
Public Class BoardBidOfferAndRankingTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>
    ''' Sums ColumnWidth over columns 1 to intCols; intCols = 8 adds columns 1 through 8 and leaves
    ''' column 0 out.
    ''' </summary>
    Private Shared Function Width(ByVal oGrid As StockGridList, ByVal intCols As Integer) As Integer
        Return Enumerable.Range(1, intCols).Sum(Function(c) oGrid.ColumnWidth(c))
    End Function

    <Fact>
    Public Sub WarrantTakesARealWarrantTypedAndEnter()
        Dim wc As New prjWarrantMultiPage.wcWarrant With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .AutoComplete = True}
        wc.Combobox.AutoCompleteCustomSource.AddRange({"PTT-W1", "AOT-W2"})
        Host(wc)
        wc.LoadControl()
        Dim bLoaded As Boolean
        ' The handler is added after LoadControl, so only the load started by the later Enter is
        ' caught.
        AddHandler wc.LoadComplete, Sub(s, t) bLoaded = True
        ' The private BeginEdit is invoked with (1, 2), the same row and column whose text is
        ' checked afterwards.
        GetType(prjWarrantMultiPage.wcWarrant).GetMethod("BeginEdit", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc, {1, 2})
        wc.Combobox.Text = "AOT-W2"
        ' Enter as the box gives it while its suggestions show: a key press, no key down.
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc.Combobox, {New KeyPressEventArgs(ChrW(Keys.Enter))})
        Assert.True(PumpUntil(Function() bLoaded))
        ' Enter must hide the editing box once the symbol is taken.
        Assert.False(wc.Combobox.Visible)
        ' Row 1, column 2 holds the warrant, and row 4, column 2 holds its underlying symbol.
        Assert.Equal({"AOT-W2", "AOT"}, {wc.gridlist.TextMatrix(1, 2), wc.gridlist.TextMatrix(4, 2)})
        wc.FindForm().Close()
    End Sub

    <Fact>
    Public Sub BestBidOfferAndBest10ColumnsShareTheWindowsWidth()
        Dim wc As New Bbo.wcThreeBBO With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .Parameter = 5, .dictIPO = New Dictionary(Of String, Single),
            .SymbolListSet = New List(Of String) From {"PTT"}, .SymbolListTfex = New List(Of String), .oListOfSymbolDR = New List(Of String), .oListOfSymbolDRx = New List(Of String)}
        Dim oForm As Form = Host(wc)
        wc.LoadControl()
        ' Widening by 100 px makes the grid resize, and the checks that follow are on the new
        ' width.
        oForm.Width += 100
        Dim oBox As PictureBox = CType(FieldOf(wc, "PictureBox1"), PictureBox)
        ' Beside the vertical scroll bar that fewer rows than its 12 bring (each share rounded).
        Dim intRoom As Integer = oBox.Width - wc.oGridList.VScorllBar.Width
        ' The band lets eight columns each round by about a pixel, from 8 px short of the room to
        ' 4 px over it.
        Assert.InRange(Width(wc.oGridList, 8), intRoom - 8, intRoom + 4)
        oForm.Close()

        Dim wc10 As New Bbo10.wcThreeBBO With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .Parameter = 10, .dictIPO = New Dictionary(Of String, Single),
            .SymbolListSet = New List(Of String) From {"PTT"}, .SymbolListTfex = New List(Of String), .oListOfSymbolDR = New List(Of String), .oListOfSymbolDRx = New List(Of String),
            .arrSign = New List(Of String), .arrRightBenefit = New List(Of String)}
        oForm = Host(wc10)
        wc10.LoadControl()
        oForm.Width += 100
        oBox = CType(FieldOf(wc10, "PictureBox1"), PictureBox)
        ' Beside its vertical scroll bar, which its 27 rows need (each share rounded).
        intRoom = oBox.Width - wc10.oGridList.VScorllBar.Width
        ' With four columns, the rounding band narrows to 4 px under and 3 px over.
        Assert.InRange(Width(wc10.oGridList, 4), intRoom - 4, intRoom + 3)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub MarketInfoAndTop30PeKeepTheirLastColumnBesideTheScrollBar()
        Dim wc As New prjMarketInfo.wcMarketInfo With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        Dim oForm As Form = Host(wc)
        Dim bLoaded As Boolean
        AddHandler wc.LoadComplete, Sub(s, t) bLoaded = True
        wc.LoadControl()
        ' Waiting for LoadComplete before widening means the widths come from the loaded layout.
        Assert.True(PumpUntil(Function() bLoaded))
        oForm.Width += 100
        Dim oGrid As StockGridList = CType(FieldOf(wc, "oGridList"), StockGridList)
        Dim oBox As PictureBox = CType(FieldOf(wc, "PictureBox1"), PictureBox)
        ' The bar must be showing for the room reckoned below to be the space left beside it.
        Assert.True(oGrid.VScorllBar.Visible)
        ' Five columns must fit inside the picture box less the scroll bar, with no slack over.
        Assert.InRange(Width(oGrid, 5), 0, oBox.Width - oGrid.VScorllBar.Width)
        oForm.Close()

        Dim oPE As New TorneRel.Windows.Forms.Top30PE.wcTop30PE With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .DisplayAdvanceMode = TorneRel.Windows.Forms.Top30PE.enumPermission.AdvancerMode,
            .MaxAvgVal5 = 1000, .DefaultAvgVal5 = 20, .SymbolType = TorneRel.Windows.Forms.Top30PE.enumSymbolType.TypeAll, .SortType = TorneRel.Windows.Forms.Top30PE.enumSortType.Ascending}
        oForm = Host(oPE)
        oPE.LoadControl()
        oForm.Width += 100
        ' Each column's share of what the bar leaves, rounded: a pixel or so over it at most.
        oBox = CType(FieldOf(oPE, "PictureBox1"), PictureBox)
        Assert.InRange(Width(oPE.oGridList, 7), 0, oBox.Width - oPE.oGridList.VScorllBar.Width + 3)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub NvdrRankingsDrawEveryRowAndFormatTheirPrices()
        Dim oControl As New prjPercentNvdrTradeValueRanking.ucPercentNvdrTradeValueRanking With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .ValueColor = Color.White}
        Host(oControl)
        oControl.BgColor = Color.Black
        oControl.LoadControl()
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridRanking"), DataGridView)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 1))
        oGrid.ClearSelection()
        ' Unlike BlankCells, this check includes cells that are not visible.
        Assert.Empty(From r In oGrid.Rows.Cast(Of DataGridViewRow)() From c In r.Cells.Cast(Of DataGridViewCell)()
                     Where c.InheritedStyle.ForeColor.ToArgb() = c.InheritedStyle.BackColor.ToArgb() Select c.OwningColumn.HeaderText)
        oControl.FindForm().Close()

        ' Accumulate NVDR Ranking's Last, Chg and %Chg as drawn: CPALL's last day, 58.75 against 58.83.
        Dim oAcc As New AccumulateNvdrRanking.ucAccumulateNvdrRanking With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .FontName = "Tahoma", .FontSize = 9}
        Dim bDone As Boolean
        AddHandler oAcc.LoadComplete, Sub(s, t) bDone = True
        Host(oAcc)
        oAcc.RankingPeriods = "1 Day(s);1|5 Day(s);5"
        oAcc.SaveRankingMode = "1"
        oAcc.SaveRankingPeriod = "1"
        oAcc.SaveRankingModeType = "1"
        oAcc.LoadControl()
        Assert.True(PumpUntil(Function() bDone))
        Dim oList As StockGridList = oAcc.oGridlist
        ' Columns is indexed c - 1 for matrix column c, and each cell is formatted by its column's
        ' type. Here -0.08 is 58.75 - 58.83, and -0.14 is -0.08 / 58.83 as a percent, rounded from
        ' -0.136.
        Assert.Equal({"CPALL", "58.75", "-0.08", "-0.14"}, {2, 3, 4, 5}.Select(Function(c) oList.GetItemMatrix(2, c).SetFormat(oList.Columns(c - 1).TypeColumn)).ToArray())
        oAcc.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ARankingWhoseWindowIsStillBeingMadeAsksOnItsOwnThreadAndTakesTheButtons()
        Dim oControl As New prjRanking.wcRanking With {.Type = prjRanking.wcRanking.enumRankingType.MainboardGainer, .KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        Dim intAskedOn As Integer = -1, bLoaded As Boolean, bShown As Boolean
        AddHandler oControl.StartGetWs, Sub(s, t) intAskedOn = Threading.Thread.CurrentThread.ManagedThreadId
        AddHandler oControl.EnableLoading, Sub() bShown = True
        AddHandler oControl.DisableLoading, Sub() bShown = False
        AddHandler oControl.LoadComplete, Sub(s, t) bLoaded = True
        ' The control's Load starts its worker; the window is still being made while this runs.
        AddHandler oControl.Load, Sub(s, e) Threading.Thread.Sleep(500)
        ' Show raises Load, so the half-second sleep runs inside Host before it returns.
        Host(oControl)
        Assert.True(PumpUntil(Function() bLoaded))
        ' StartGetWs must have fired on the test thread, the one running the message loop, not on
        ' a worker.
        Assert.Equal(Threading.Thread.CurrentThread.ManagedThreadId, intAskedOn)
        Assert.True(oControl.FlagGetWS)
        ' The handlers must leave no loading indicator shown at the end.
        Assert.False(bShown)
        oControl.FindForm().Close()
    End Sub

End Class
