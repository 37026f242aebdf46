' Handlers of the module window that nothing joined (shared/UNJOINED.md): the menu's alert item
' and ranking groups, and the not-authorized panel.

Partial Public Class frmMainModule

    ''' <summary>Alert Setting: the alert rules open on the symbol the window last reported.</summary>
    Private Sub AlertToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AlertToolStripMenuItem.Click
        If frmAlert Is Nothing Then frmAlert = New frmAlertSetting
        frmAlert.SendToAlertSetting(OpenWithSymbol)
    End Sub

    ''' <summary>A ranking group's items follow the group's enabled state, as the bank-rate menu's do.</summary>
    Private Sub RankingGroupToolStripMenuItem_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ImpactToolStripMenuItem.EnabledChanged, ProjectedOpenToolStripMenuItem.EnabledChanged, CompareAVG5VolToolStripMenuItem.EnabledChanged
        For Each oItem As ToolStripItem In CType(sender, ToolStripMenuItem).DropDownItems
            oItem.Enabled = CType(sender, ToolStripMenuItem).Enabled
        Next
    End Sub

    ''' <summary>A click on the not-authorized panel activates the window, as a click on its control does.</summary>
    Private Sub pnlAuthorize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pnlAuthorize.Click, PanelShowNotAuth.Click
        Active()
    End Sub

End Class
