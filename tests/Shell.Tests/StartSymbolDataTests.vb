Imports SmartPortal
Imports Xunit

''' <summary>
''' The symbol data of the start: the lists that the windows check a typed symbol
''' against, the TFEX series of the stand-in's Cmd 0127 and the real-time feed's bid/offer lines,
''' each through a start of the program as ProgramStartTests starts it.
''' </summary>
<Collection("SmartWS")>
Public Class StartSymbolDataTests

    Private ReadOnly oStart As ProgramStartTests

    Public Sub New(ByVal oServer As ServerFixture)
        oStart = New ProgramStartTests(oServer)
    End Sub

    Private Function Start(ByVal strUser As String, ByVal ParamArray arrFeatures As String()) As mdiPortal
        Return oStart.StartBought(strUser, arrFeatures)
    End Function

    Private Shared Function Label(ByVal oControl As Control, ByVal strName As String) As String
        Return oControl.Controls.Find(strName, True).First().Text
    End Function

    <Fact>
    Public Sub BidOfferVolTakesASetAndATfexSymbolAndItsLadderMovesWithTheFeed()
        ' A server whose day runs (the shared one's day is over).
        Dim oDay As New ServerFixture(False)
        Dim oStart As New ProgramStartTests(oDay)
        Dim frm As mdiPortal = oStart.StartBought("bid-offer-vol", "BidOfferVolume", "BidOfferVolumeTFEX")
        Try
            ' Price > Bid Offer > SET > %Vol, the window shown in the main window (the windows'
            ' parent is the program's default instance, which its start made).
            Dim frmParent As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
            frmParent.Show()
            PumpUntil(Function() frmParent.TimerStartApplication.Enabled, 3000)
            frmParent.TimerStartApplication.Stop()
            ' The start's template (the stand-in's Stockquote) opens after the start is loaded.
            Assert.True(PumpUntil(Function() TemplateList.ActiveTemplate IsNot Nothing AndAlso TemplateList.ActiveTemplate.Name = "Stockquote", 60000), "no template")
            frm.VolToolStripMenuItem.PerformClick()
            Assert.True(TemplateList.ActiveTemplate.Windows.Count > 0, "no window")
            Dim oWindow As BidOfferVol = CType(TemplateList.ActiveTemplate.Windows.Last().Form, BidOfferVol)
            Dim oCombo As ComboBox = oWindow.wcBidOfferVol1.ComBoBox
            Assert.True(PumpUntil(Function() oCombo.AutoCompleteCustomSource.Count > 0), "the window was not loaded")
            For Each strSymbol As String In {"PTT", "S50Z26"}
                oCombo.Text = strSymbol
                ' Enter as a key gives it: KeyDown, then KeyPress (the box takes it on the one its
                ' auto-complete setting names; an earlier test may have switched that off).
                GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oCombo, {New KeyEventArgs(Keys.Enter)})
                GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oCombo, {New KeyPressEventArgs(ChrW(13))})
                Assert.Equal(strSymbol, oWindow.wcBidOfferVol1.SymbolList)
            Next
            ' orderbook.txt: S50Z26 best bid 863.7, best ask 863.9 (52 contracts); the feed's trade
            ' of 85 contracts bought at 864.2 (tfex_trades.txt, 09:50:40) takes them, its 3P line
            ' moves the ask to 864.0.
            Assert.True(PumpUntil(Function() Label(oWindow, "lblBid1") = "863.70", 20000), "no S50Z26 book")
            Assert.True(PumpUntil(Function() Label(oWindow, "lblOff1") = "864.00", 60000), "the ask did not move: " & Label(oWindow, "lblOff1"))
        Finally
            oStart.Close(frm)
            oDay.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub TheSymbolTreeListsTheTfexSeriesByTypeTheWarrantsAndTheDRs()
        Dim frm As mdiPortal = Start("symbol-tree")
        Try
            ' File > View > Symbol.
            frm.SymbolToolStripMenuItem.PerformClick()
            Dim oTree As TreeView = Application.OpenForms.OfType(Of frmAllSymbol).Single().TreeViewCustom
            Dim oTfex As TreeNode = oTree.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Thailand Future Exchange(TFEX)")
            ' tfex_classes.txt and tfex_series.txt: the SET50 futures and single stock futures.
            Dim fnSeries = Function(strType As String) oTfex.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = strType).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
            Assert.Equal({"S50Z26", "S50H27"}, fnSeries("SET50 Index Futures"))
            Assert.Equal({"PTTZ26"}, fnSeries("Single Stock Futures"))
            ' warrants.txt and listed_others.txt: W, DW and DR under their share types of the SET part.
            Dim oSet As TreeNode = oTree.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Stock Exchange of Thailand (SET)")
            Assert.Equal({"PTT-W1", "AOT-W2", "BE8-W1"}, oSet.Nodes("W").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
            Assert.Contains("KBANK13C2409A", oSet.Nodes("V").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal({"AAPL80", "TENCENT80"}, oSet.Nodes("DR").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Finally
            oStart.Close(frm)
        End Try
    End Sub

    <Fact>
    Public Sub TheSymbolTreeKeepsTheEtfsAfterTheIndexAndDropsAnEmptyShareType()
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        GetType(mdiPortal).GetMethod("ClearListSymbols", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frmMain, Nothing)
        ' Cmd 0127's share types with an index type before the ETFs and a type with no symbol after a filled one.
        dictShareType = New Dictionary(Of String, String) From {{"S", "Common stock"}, {"W", "Warrant"}, {"IDX", "Index"}, {"ETF", "ETF"}}
        dictShareTypeSymbol = New Dictionary(Of String, List(Of String)) From {{"S", New List(Of String) From {"PTT"}}, {"IDX", New List(Of String) From {"SET50"}}, {"ETF", New List(Of String) From {"TDEX"}}}
        Using frmTree As New frmAllSymbol
            GetType(mdiPortal).GetField("frmAllSymbol", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(frmMain, frmTree)
            GetType(mdiPortal).GetMethod("CreateTSet", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(frmMain, Nothing)
            Dim oSet As TreeNode = frmTree.TreeViewCustom.Nodes(0)
            Assert.Equal({"", "S", "ETF"}, oSet.Nodes.Cast(Of TreeNode).Select(Function(n) n.Name).ToArray())
            Assert.Equal({"TDEX"}, oSet.Nodes("ETF").Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        End Using
    End Sub

End Class
