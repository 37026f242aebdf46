Imports SmartPortal
Imports Xunit

''' <summary>
''' The windows that take a typed symbol under Mono: Trade Log Analysis (its time
''' pickers and its totals) and the 3 best bids/offers (its symbol box opens on Space), each opened
''' from its menu after a start of the program as StartSymbolDataTests starts it.
''' </summary>
<Collection("SmartWS")>
Public Class TypedSymbolWindowTests

    Friend ReadOnly oStart As ProgramStartTests

    Public Sub New(ByVal oServer As ServerFixture)
        oStart = New ProgramStartTests(oServer)
    End Sub

    ''' <summary>Starts the program for a user who bought the features; the main window the windows open in.</summary>
    Friend Function Start(ByVal strUser As String, ByRef frm As mdiPortal, ByVal ParamArray arrFeatures As String()) As mdiPortal
        ' The start's own template: not one that a start before left active.
        TemplateList.ActiveTemplate = Nothing
        frm = oStart.StartBought(strUser, arrFeatures)
        Dim frmParent As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        frmParent.Show()
        PumpUntil(Function() frmParent.TimerStartApplication.Enabled, 3000)
        frmParent.TimerStartApplication.Stop()
        ' Once its windows are in (CreateStandardTemplate first makes an empty one of that name active).
        Assert.True(PumpUntil(Function() TemplateList.ActiveTemplate IsNot Nothing AndAlso TemplateList.ActiveTemplate.Name = "Stockquote" AndAlso TemplateList.ActiveTemplate.Windows.Count > 0, 60000), "no template")
        Return frmParent
    End Function

    Private Shared Function Find(Of T As Control)(ByVal oControl As Control, ByVal strName As String) As T
        Return CType(oControl.Controls.Find(strName, True).First(), T)
    End Function

    Friend Shared Sub Enter(ByVal oCombo As ComboBox, ByVal strText As String)
        oCombo.Text = strText
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oCombo, {New KeyEventArgs(Keys.Enter)})
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oCombo, {New KeyPressEventArgs(ChrW(13))})
    End Sub

    <Fact>
    Public Sub TradeLogAnalysisShowsTheTradesOfTheSymbolInItsDefaultPeriod()
        Dim frm As mdiPortal = Nothing
        Start("trade-log", frm, "TradeLog")
        Try
            ' Price > Analysis > SET > Trade Log Analysis, PTT typed.
            frm.TradeLogAnalysisToolStripMenuItem1.PerformClick()
            Dim oWindow As TradeLog = CType(TemplateList.ActiveTemplate.Windows.Last().Form, TradeLog)
            Dim oCombo As ComboBox = oWindow.TradeLog1.ComboBox
            Assert.True(PumpUntil(Function() oCombo.AutoCompleteCustomSource.Count > 0), "the window was not loaded")
            Enter(oCombo, "PTT")
            ' trades.txt: PTT's three trades of the day, on one page; the period is the SET default.
            Assert.True(PumpUntil(Function() Find(Of Label)(oWindow, "lbPage").Text = "1/1", 20000), "no trades shown")
            Assert.Equal("09:40", Find(Of DateTimePicker)(oWindow, "dtpStart").Text)
            Assert.Equal("17:00", Find(Of DateTimePicker)(oWindow, "dtpEnd").Text)
            ' Each row's volume in shares (the reply's board lots times 100), and the newest trade
            ' (34.75 after 34.25) marked by an up arrow, drawn centred in its cell, not as text.
            Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = oWindow.TradeLog1.oGridlist
            For i As Integer = 1 To oGrid.Rows
                If oGrid.TextMatrix(i, 1) <> "" Then Assert.Contains(oGrid.TextMatrix(i, 2), {"200,000", "60,000", "120,000"})
            Next
            ' (The loaded row: the feed, replaying the day, may list the same trade again above it.)
            Dim intRow As Integer = Enumerable.Range(1, oGrid.Rows).Last(Function(i) oGrid.TextMatrix(i, 2) = "200,000")
            Assert.Equal("&arrowup;", oGrid.TextMatrix(intRow, 4))
            Dim intLeft As Integer = oGrid.ColumnWidth(1) + oGrid.ColumnWidth(2) + oGrid.ColumnWidth(3), intWidth As Integer = oGrid.ColumnWidth(4)
            Dim intArrow As Integer = oGrid.ForeColorMatrix(intRow, 4).ToArgb()
            Using oBitmap As New Bitmap(oGrid.PictureBox.Width, oGrid.PictureBox.Height)
                oGrid.PictureBox.DrawToBitmap(oBitmap, New Rectangle(0, 0, oBitmap.Width, oBitmap.Height))
                Dim fnArrowPixels = Function(x0 As Integer, x1 As Integer) Enumerable.Range(x0, x1 - x0).Sum(Function(x) Enumerable.Range(oGrid.RowItemHeight * intRow, oGrid.RowItemHeight).Count(Function(y) oBitmap.GetPixel(x, y).ToArgb() = intArrow))
                Assert.True(fnArrowPixels(intLeft + intWidth \ 3, intLeft + intWidth * 2 \ 3) > 0, "no arrow")
                Assert.Equal(0, fnArrowPixels(intLeft, intLeft + intWidth \ 4))
            End Using
        Finally
            oStart.Close(frm)
        End Try
    End Sub

    <Fact>
    Public Sub BestBidOfferTakesTheSymbolTypedAfterSpaceAndShowsItsLadder()
        Dim frm As mdiPortal = Nothing
        Dim frmParent As mdiPortal = Start("best-bid-offer", frm, "ThreeBestBidOffer")
        Try
            ' Price > Bid Offer > SET > Best Bid Offer; Space opens its symbol box (Mono has no
            ' RegisterHotKey: the key reaches the main window), PTT typed.
            frm.BestBidOfferToolStripMenuItem.PerformClick()
            Dim oWindow As BidOfferSET = CType(TemplateList.ActiveTemplate.Windows.Last().Form, BidOfferSET)
            Dim oCombo As ComboBox = oWindow.wcBidOfferSET1.ComboBox
            ' The window takes a symbol once its start reply (LoadComplete) is in.
            Dim bLoaded As Boolean = False
            AddHandler oWindow.wcBidOfferSET1.LoadComplete, Sub(s, t) bLoaded = True
            Assert.True(PumpUntil(Function() bLoaded AndAlso oCombo.AutoCompleteCustomSource.Count > 0, 20000), "the window was not loaded")
            ' The user's default auto-complete (an earlier test's user may have switched it off).
            oWindow.wcBidOfferSET1.AutoComplete = True
            RegisterHotKeyCodes(frmParent.Handle)
            frmParent.PreProcessMessage(Message.Create(frmParent.Handle, &H100, New IntPtr(Keys.Space), IntPtr.Zero))
            Assert.True(oCombo.Visible, "Space did not open the symbol box")
            Enter(oCombo, "PTT")
            Assert.Equal("PTT", oWindow.wcBidOfferSET1.SymbolList)
            ' orderbook.txt: PTT's best bid 34.50 and offer 34.75.
            Assert.True(PumpUntil(Function() oWindow.wcBidOfferSET1.oGridList.TextMatrix(2, 6) = "34.50", 20000), "no PTT ladder")
            Assert.Equal("34.75", oWindow.wcBidOfferSET1.oGridList.TextMatrix(2, 7))
        Finally
            oStart.Close(frm)
        End Try
    End Sub

End Class
