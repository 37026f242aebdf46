Imports SmartPortal
Imports Xunit

''' <summary>
''' A module window dragged by its title band, the web-view panels after the
''' theme, the IR item and panel of a typed symbol, and the sSET board's group box.
''' </summary>
<Collection("SmartWS")>
Public Class WindowDragWebViewAndIRTests

    Private ReadOnly oServer As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oServer = fixture
        Dim oSetUp As New ModuleWindowTests(fixture)
    End Sub

    ''' <summary>The real mouse and keys (xdotool, on the test's display), as a user drags or types.</summary>
    Friend Shared Sub Mouse(ByVal strArgs As String)
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", strArgs) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        PumpUntil(Function() False, 300)
    End Sub

    ''' <summary>A window dragged by its title band moves by the drag, once the button is released; a click leaves it.</summary>
    <Fact>
    Public Sub AWindowDraggedByItsTitleBandMoves()
        Dim oForm As frmMainModule = ModuleWindowTests.Open(FeatureType.News, "PTT").Form
        ' On the screen (the main window is wider than the test's display).
        Dim rectStart As New Rectangle(oForm.Parent.PointToClient(New Point(200, 300)), New Size(300, 200))
        oForm.Bounds = rectStart
        PumpUntil(Function() False, 300)
        Dim ptTitle As Point = oForm.PointToScreen(New Point(100, oForm.TitleHeight \ 2))
        ' A click on the title band (released before a drag's first tick) leaves it where it is.
        Mouse("mousemove " & ptTitle.X & " " & ptTitle.Y & " mousedown 1 mouseup 1")
        Assert.Equal(rectStart, oForm.Bounds)
        Mouse("mousedown 1")
        Mouse("mousemove " & ptTitle.X + 30 & " " & ptTitle.Y + 20)
        Mouse("mousemove " & ptTitle.X + 60 & " " & ptTitle.Y + 40)
        Mouse("mouseup 1")
        rectStart.Offset(60, 40)
        Assert.Equal(rectStart, oForm.Bounds)
    End Sub

    ''' <summary>The web views' panels take the theme's background with the start.</summary>
    <Fact>
    Public Sub TheWebViewPanelsTakeTheThemesBackground()
        Dim oStart As New ProgramStartTests(oServer)
        Dim frm As mdiPortal = oStart.StartBought("webview-panels")
        Try
            Assert.True(PumpUntil(Function() frm.PanelMdi.BackColor = MainColor.MdiBackgroundColor), "the theme was not applied")
            Assert.Equal(MainColor.MdiBackgroundColor, frm.pnlWebBrowserMain2.BackColor)
            Assert.Equal(MainColor.MdiBackgroundColor, frm.pnlWebBrowserStampSession.BackColor)
        Finally
            oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>
    ''' A typed IR symbol shows in the menu bar's IR item, not as the panel over the boards,
    ''' and only while "IR Info" is on; its trades bring the panel's values up to date.
    ''' </summary>
    <Fact>
    Public Sub ATypedIRSymbolShowsTheIRItemAsIRInfoSays()
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        ModuleWindowTests.Open(FeatureType.PriceNormal, "")
        dictPermission(FeatureType.IRLink) = New clsPermission With {.FeaturesType = FeatureType.IRLink}
        dicListedIR("KBANK") = New clsSymbol With {.Name = "KBANK"}
        dicSET("KBANK") = New clsSymbol With {.Name = "KBANK", .Last = 148}
        MainGeneral.DisplayIRInfo = "Y"
        ' What a board calls with the symbol typed into it (PriceSET.vb).
        frmMain.SetLinkIR("KBANK")
        Assert.True(frmMain.tsIR.Available)
        Assert.Equal("KBANK", frmMain.tsIR.Text)
        Assert.False(frmMain.PanelMainIR.Visible)
        ' A KBANK trade on the feed (data/trades.txt: 149.00 on 148.00).
        frmMain.DataInLoopDict("KBANK", "LE,KBANK;149.00;130;149.00;148.00;50;10:06:05;1937;148.00;148.00;1.00;0.68")
        Assert.Equal("149.00", frmMain.lbIRLast.Text)
        Assert.Equal("1.00", frmMain.lbIRChg.Text)
        MainGeneral.DisplayIRInfo = "N"
        frmMain.SetLinkIR("KBANK")
        Assert.False(frmMain.tsIR.Available)
    End Sub

    ''' <summary>Price > SET > sSET opens the board with sSET in its Select Group box.</summary>
    <Fact>
    Public Sub TheSSetBoardShowsItsGroup()
        Dim frm As mdiPortal = Nothing
        Dim oWindows As New TypedSymbolWindowTests(oServer)
        oWindows.Start("sset-board", frm, "PricesSET", "PriceNormal")
        Try
            frm.SSETToolStripMenuItem.PerformClick()
            Dim oBoard As PriceSET = CType(TemplateList.ActiveTemplate.Windows.Last().Form, PriceSET)
            Assert.True(PumpUntil(Function() oBoard.ToolStripComboBox.Items.Count > 0), "no groups")
            Assert.Equal("     sSET", oBoard.ToolStripComboBox.SelectedItem)
        Finally
            oWindows.oStart.Close(frm)
        End Try
    End Sub

End Class
