' Handlers of the main window that nothing joined (shared/UNJOINED.md): the most-active board
' buttons, the chart toolbar's remove, refresh and period buttons, the template tabs and the
' "(n) Browsers" button.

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

End Class
