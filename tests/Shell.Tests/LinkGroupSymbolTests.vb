Imports SmartPortal
Imports Xunit

''' <summary>
''' The newer windows on a link group send a typed symbol to it, take
''' Return while their box suggests, answer Space and Esc, and keep their symbol in the title.
''' </summary>
<Collection("SmartWS")>
Public Class LinkGroupSymbolTests

    Public Sub New(ByVal fixture As ServerFixture)
        Dim oSetUp As New ModuleWindowTests(fixture)
        arrSymbolListSet.Clear()
        arrSymbolListSet.AddRange({"ADVANC", "CPALL", "KBANK"})
        ' The main window's link worker, as its start makes it.
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        If frmMain.bgWorkerSendSymbolLink Is Nothing Then frmMain.bgWorkerSendSymbolLink = New ComponentModel.BackgroundWorker
    End Sub

    ''' <summary>A window opened from the menus, put on Link 1 as a user does (Link > Link 1), its symbol list loaded.</summary>
    Private Shared Function OpenOnLink1(ByVal oFeature As FeatureType) As frmMainModule
        Dim oForm As frmMainModule = ModuleWindowTests.Open(oFeature, "").Form
        oForm.BackGroundProcess()
        If Not oForm.FormLink Then oForm.LinkToolStripMenuItem.DropDownItems(0).PerformClick()
        Return oForm
    End Function

    Private Shared Sub PressReturn(ByVal oBox As ComboBox, ByVal bKeyDown As Boolean)
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        If bKeyDown Then GetType(Control).GetMethod("OnKeyDown", Flags).Invoke(oBox, {New KeyEventArgs(Keys.Enter)})
        ' Return as the box gives it also while its suggestions show: a key press.
        GetType(Control).GetMethod("OnKeyPress", Flags).Invoke(oBox, {New KeyPressEventArgs(ChrW(Keys.Enter))})
    End Sub

    ''' <summary>A symbol typed in Price &amp; Fundamental on Link 1 moves the Best Bid Offer on Link 1.</summary>
    <Fact>
    Public Sub ASymbolTypedInPriceAndFundamentalMovesTheLinkedBestBidOffer()
        ' The Best Bid Offer takes a symbol of its box's suggestions (the start's list).
        AutoCPCustomSourceSet.AddRange(arrSymbolListSet.ToArray())
        Dim oBBO As frmMainModule = OpenOnLink1(FeatureType.ThreeBestBidOffer)
        Dim oInfo As StockInfo = CType(OpenOnLink1(FeatureType.PriceANDFundamental), StockInfo)
        ' The link worker drops a symbol while it is busy (with another window's).
        PumpUntil(Function() Not SmartPortal.My.MyProject.Forms.mdiPortal.bgWorkerSendSymbolLink.IsBusy)
        oInfo.wcStockInfo1.ComboBox.Text = "CPALL"
        PressReturn(oInfo.wcStockInfo1.ComboBox, True)
        Assert.True(PumpUntil(Function() CStr(oBBO.RefControl.SymbolList) = "CPALL"), ModuleWindowTests.Logs())
    End Sub

    ''' <summary>Fundamental loads a symbol typed and Return that comes only as a key press.</summary>
    <Fact>
    Public Sub FundamentalLoadsASymbolTypedAndReturn()
        Dim oWindow As Fundamental = CType(ModuleWindowTests.Open(FeatureType.Fundamental, "").Form, Fundamental)
        oWindow.BackGroundProcess()
        oWindow.wcFundamental1.ComboBox.Text = "ADVANC"
        PressReturn(oWindow.wcFundamental1.ComboBox, False)
        Assert.Equal("ADVANC", oWindow.wcFundamental1.SymbolList)
    End Sub

    ''' <summary>Esc (the host's hot key 300) in Price &amp; Fundamental drops the text typed for the symbol shown.</summary>
    <Fact>
    Public Sub PriceAndFundamentalAnswersEsc()
        Dim oInfo As StockInfo = CType(ModuleWindowTests.Open(FeatureType.PriceANDFundamental, "").Form, StockInfo)
        oInfo.BackGroundProcess()
        oInfo.wcStockInfo1.SymbolList = "KBANK"
        oInfo.wcStockInfo1.ComboBox.Text = "CP"
        oInfo.PressHotKey(300)
        Assert.Equal("KBANK", oInfo.wcStockInfo1.ComboBox.Text)
    End Sub

    ''' <summary>Fundamental's title keeps its symbol when the window is activated again.</summary>
    <Fact>
    Public Sub FundamentalsTitleKeepsItsSymbol()
        Dim oWindow As Fundamental = CType(ModuleWindowTests.Open(FeatureType.Fundamental, "").Form, Fundamental)
        oWindow.BackGroundProcess()
        oWindow.wcFundamental1.ComboBox.Text = "KBANK"
        PressReturn(oWindow.wcFundamental1.ComboBox, False)
        Assert.True(PumpUntil(Function() oWindow.Text.Contains("KBANK") AndAlso Not oWindow.Text.Contains("Loading")), oWindow.Text & " " & ModuleWindowTests.Logs())
        ' The user goes to another window and back.
        ModuleWindowTests.Open(FeatureType.PriceANDFundamental, "").Form.Active()
        oWindow.Active()
        Assert.Contains("KBANK", oWindow.Text)
    End Sub

End Class
