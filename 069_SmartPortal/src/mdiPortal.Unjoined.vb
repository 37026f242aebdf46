' Handlers of the main window that nothing joined (shared/UNJOINED.md): the most-active board
' buttons, the chart toolbar's remove, refresh and period buttons, the template tabs, the
' "(n) Browsers" button, the window's own resize and show, and the menu bar once the start is done.

Partial Public Class mdiPortal

    ''' <summary>
    ''' A board button of the most-active toolbars: it alone stays checked, and the windows of the
    ''' active template switch to its board (the button's text is the board's group name, as
    ''' TemplateCollection.LoadTemplate sets it).
    ''' </summary>
    Private Sub MostActiveBoardButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MostActiveButton1.Click, MostActiveButton2.Click, MostActiveButton3.Click, MostActiveButton4.Click, MostActiveButtonDR.Click, MostActiveButtonETF.Click, ToolStripButtonFuture.Click, ToolStripButtonOption.Click, ToolStripButtonSingleStk.Click
        Dim oButton As ToolStripButton = CType(sender, ToolStripButton)
        For Each oItem As ToolStripItem In oButton.Owner.Items
            If TypeOf oItem Is ToolStripButton Then CType(oItem, ToolStripButton).Checked = oItem Is oButton
        Next
        If TemplateList.ActiveTemplate IsNot Nothing Then TemplateList.ActiveTemplate.SetRankingType(oButton.Text)
    End Sub

    ''' <summary>Remove Tool Selected / Remove Tool All: the drawn tools of the active chart.</summary>
    Private Sub RemoveToolToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveToolSelectedToolStripMenuItem1.Click, RemoveToolAllToolStripMenuItem1.Click
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.RemoveTool(sender Is RemoveToolAllToolStripMenuItem1)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Refresh Active Data: the active chart loads its data again.</summary>
    Private Sub ToolStripRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripRefresh.Click
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.GraphRefreshData()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Go (Select Data): the active chart shows the period of the two date pickers.</summary>
    Private Sub btGo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btGo.Click
        Try
            TemplateList.ActiveTemplate.CurrentForm.Form.ChangeChartPeriod(dtStartDate.Value, dtEndDate.Value)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A click on a template tab opens its template (the tab's key is the template name); a right
    ''' click first picks the tab under the pointer, so that the tab menu acts on its template.
    ''' MouseUp alone: the MouseClick that follows it would run the same once more.
    ''' </summary>
    Private Sub TabControlTemplate_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles TabControlTemplate.MouseUp
        For i As Integer = 0 To TabControlTemplate.TabCount - 1
            If TabControlTemplate.GetTabRect(i).Contains(e.Location) Then TabControlTemplate.SelectedIndex = i
        Next
        Dim oTab As TabPage = TabControlTemplate.SelectedTab
        If oTab IsNot Nothing AndAlso (TemplateList.ActiveTemplate Is Nothing OrElse TemplateList.ActiveTemplate.Name <> oTab.Name) Then LoadTemplateByClick(oTab.Name)
    End Sub

    ''' <summary>The "(n) Browsers" button lists the open browsers (an item brings its browser forward).</summary>
    Private Sub ToolStripBrowser_ShowList(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripBrowser.Click, ToolStripBrowser.MouseHover
        If ToolStripBrowser.DropDownItems.Count > 0 Then ToolStripBrowser.ShowDropDown()
    End Sub

    ''' <summary>
    ''' The start is done: the menu bar's top menus, disabled by the designer until then, open.
    ''' The items that stand for a feature of the shell follow the user's permissions, as the
    ''' Smart RTD and Smart Alert items do; a module window shows its own not-authorized panel.
    ''' </summary>
    Private Sub EnableMenuBar()
        For Each oMenu As ToolStripItem In New ToolStripItem() {FileMenu, MarketMenu, PriceMenu, RankingMenu, ScanMenu, FundamentalMenu, MenuefinTradeBar, PortfolioTradeMenu, GraphMenuNew, NewsMediaMenu, FundDataMenuItem, ViewMenu, NormalScreenToolStripMenuItem}
            oMenu.Enabled = True
        Next
        ImportToolStripMenuItem.Enabled = dictPermission.ContainsKey(FeatureType.ImportTemplate)
        ImportChartToolStripMenuItem.Enabled = dictPermission.ContainsKey(FeatureType.ImportTemplate)
        ExportToolStripMenuItem.Enabled = dictPermission.ContainsKey(FeatureType.ExportTemplate)
        SendFeedbackToolStripMenuItem.Enabled = dictPermission.ContainsKey(FeatureType.SendFeesBack)
        FeedbackMenuItem.Enabled = dictPermission.ContainsKey(FeatureType.SendFeesBack)
        BuyPackageItem.Enabled = dictPermission.ContainsKey(FeatureType.BuyPackage)
        ServicesMenuiTem.Enabled = dictPermission.ContainsKey(FeatureType.Services)
    End Sub

    Private szLaidOut As Size = Size.Empty

    ''' <summary>
    ''' The work area (MainVar) and the active template's windows follow the main window's size
    ''' once the start has measured it (FlagReadyLoadTemplate, as SetGeneralConfigProcess asks): a
    ''' maximize, restore or set size raises Resize; a user's drag raises Resize at each step and
    ''' ResizeEnd at its end, which finds that size already laid out and does not lay it out again.
    ''' </summary>
    Private Sub mdiPortal_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize, Me.ResizeEnd
        If Not FlagReadyLoadTemplate OrElse WindowState = FormWindowState.Minimized OrElse ClientSize = szLaidOut Then Exit Sub
        szLaidOut = ClientSize
        SetSizeClient()
    End Sub

    ''' <summary>Shown again: the bars' Visible read False while it was hidden; it is measured anew.</summary>
    Private Sub mdiPortal_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        szLaidOut = Size.Empty
        If Visible Then mdiPortal_Resize(sender, e)
    End Sub

End Class
