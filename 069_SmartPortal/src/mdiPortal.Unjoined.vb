' Handlers of the main window that nothing joined (shared/UNJOINED.md): the most-active board
' buttons, the chart toolbar's remove, refresh and period buttons, the template tabs and their
' menu, the "(n) Browsers" and Smart Browser buttons, the work area's menu, the window's own
' resize, show, activation and clicks, and the menu bar once the start is done.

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

    ''' <summary>
    ''' The main window has the user: the program's hot keys (templates, Space, Esc) are its again.
    ''' Where the system has no RegisterHotKey the keys reach PressHotKey through ProcessCmdKey.
    ''' On this window's own handle: frmMainAppRef can be another main window made on another
    ''' thread (a default instance), and RegisterHotKeyApp would wait on that thread.
    ''' </summary>
    Private Sub mdiPortal_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        If Not bHotKeyNotRegistered Then RegisterHotKeyCodes(Me.Handle)
    End Sub

    ''' <summary>Another program or a dialog has the user: the hot keys go back, so that its keys are its own.</summary>
    Private Sub mdiPortal_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Deactivate
        If Not bHotKeyNotRegistered Then UnregisterHotKey(Me.Handle)
    End Sub

    ''' <summary>A click beside the bars: the template panel that slid out (not pinned) slides back, as its Close button does.</summary>
    Private Sub mdiPortal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        If Not doPinQuickbar AndAlso ObjectPanel IsNot Nothing Then StatePanel = StatePanelEnumeration.Hide
    End Sub

    ''' <summary>
    ''' A right click beside the bars opens the work area's menu there. The same click raises Click,
    ''' which hides the template panel; this handler does no more than the right button's menu.
    ''' </summary>
    Private Sub mdiPortal_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseClick
        If e.Button = MouseButtons.Right Then ContextMenuMdl.Show(Me, e.Location)
    End Sub

    ''' <summary>
    ''' The work area's menu (a right click beside the windows): each window of the active template,
    ''' brought forward by its item, and Clear Screen. Without a template it has nothing to act on.
    ''' </summary>
    Private Sub ContextMenuMdl_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuMdl.Opening
        ContextMenuMdl.Items.Clear()
        If TemplateList Is Nothing OrElse TemplateList.ActiveTemplate Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If
        For Each oWindow As ModuleController In TemplateList.ActiveTemplate.Windows
            Dim oTarget As ModuleController = oWindow
            If oTarget.Form IsNot Nothing Then ContextMenuMdl.Items.Add(oTarget.Form.Text.Trim, Nothing, Sub() oTarget.Form.Active())
        Next
        If ContextMenuMdl.Items.Count > 0 Then ContextMenuMdl.Items.Add(New ToolStripSeparator)
        ContextMenuMdl.Items.Add(My.Resources.resContextMenu.TEXT_MENU_CLEAR_SCREEN, Nothing, AddressOf CloseAllToolStripMenuItem1_Click)
    End Sub

    ''' <summary>While a menu is open, Space and Esc are the menu's (as for a web page), and the portal's again when it closes.</summary>
    Private Sub ContextMenuMdl_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenuMdl.VisibleChanged
        If bHotKeyNotRegistered Then Exit Sub
        If ContextMenuMdl.Visible Then
            UnRegisterHotKeyForWebBrowser()
        Else
            RegisterHotKeyCodes(Me.Handle)
        End If
    End Sub

    ''' <summary>
    ''' The template tabs' menu acts on the tab under the pointer (TabControlTemplate_MouseUp has
    ''' selected it): Reset only for a standard template; no menu without a tab.
    ''' </summary>
    Private Sub ContextMenutemplateBar_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenutemplateBar.Opening
        If TabControlTemplate.SelectedTab Is Nothing OrElse TemplateList Is Nothing OrElse TemplateList.ActiveTemplate Is Nothing Then
            e.Cancel = True
        Else
            CheckForDisableContextMenuDelete(TabControlTemplate.SelectedTab.Name)
        End If
    End Sub

    ''' <summary>
    ''' The Smart Browser button's list: Favorites holds the user's Internet shortcuts (*.url of the
    ''' Favorites folder), each opening its page in a browser window, for a user who has FavoriteLinkIE.
    ''' </summary>
    Private Sub ButtonWebBrowser_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonWebBrowser.DropDownOpening
        ToolStripFavorites.DropDownItems.Clear()
        Dim strFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.Favorites)
        If dictPermission.ContainsKey(FeatureType.FavoriteLinkIE) AndAlso strFolder <> "" AndAlso IO.Directory.Exists(strFolder) Then
            For Each strFile As String In IO.Directory.GetFiles(strFolder, "*.url", IO.SearchOption.AllDirectories)
                Dim strUrl As String = IO.File.ReadAllLines(strFile).FirstOrDefault(Function(s) s.StartsWith("URL=", StringComparison.OrdinalIgnoreCase))
                If strUrl IsNot Nothing Then ToolStripFavorites.DropDownItems.Add(IO.Path.GetFileNameWithoutExtension(strFile), Nothing, Sub() DetectOpenLinkUrl(strUrl.Substring(4)))
            Next
        End If
        ToolStripFavorites.Enabled = ToolStripFavorites.DropDownItems.Count > 0
    End Sub

End Class
