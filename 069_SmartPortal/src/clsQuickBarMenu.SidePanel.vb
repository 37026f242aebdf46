''' <summary>
''' The side panel of one quick-bar link button (mdiPortal.QuickBarReplyAndNewsBar.vb: one per entry of the 107 menu
''' reply): a title bar with close and pin buttons, the loading and refresh panels shown while its
''' links (108) are asked for, and the tabs that SetDataTopanel fills; it slides in from the left
''' like the template panel, and its width follows the quick bar's splitter.
''' </summary>
Partial Public Class clsQuickBarMenu

    ''' <summary>strEntry is the menu entry "code;encoded caption;Y|N" (the button's tag).</summary>
    Public Sub CreateQuickBar(ByVal oMain As mdiPortal, ByVal strEntry As String)
        Dim arrEntry() As String = strEntry.Split(";"c)
        ToolStripLabel.Text = If(arrEntry.Length > 1, mdlFunctions.Decode(arrEntry(1)), strEntry)
        ButtonClose.Text = "X"
        ButtonClose.Alignment = ToolStripItemAlignment.Right
        PinQuickBar.Text = "Pin"
        PinQuickBar.Alignment = ToolStripItemAlignment.Right
        ToolStrip.Items.AddRange(New ToolStripItem() {ToolStripLabel, ButtonClose, PinQuickBar})
        ToolStrip.Dock = DockStyle.Fill
        pnlTop.Height = 25
        pnlTop.Dock = DockStyle.Top
        pnlTop.Controls.Add(ToolStrip)

        pgbLoading.Style = ProgressBarStyle.Marquee
        pgbLoading.Dock = DockStyle.Top
        pnlLoading.Dock = DockStyle.Fill
        pnlLoading.Visible = False
        pnlLoading.Controls.Add(pgbLoading)

        btnRefresh.Text = "Refresh"
        btnRefresh.Tag = strEntry
        btnRefresh.Dock = DockStyle.Top
        AddHandler btnRefresh.Click, AddressOf oMain.ButtonRefresh_Click
        pnlRefresh.Dock = DockStyle.Fill
        pnlRefresh.Visible = False
        pnlRefresh.Controls.Add(btnRefresh)

        TabControl.Dock = DockStyle.Fill
        SplitterQuickBar.Dock = DockStyle.Right
        AddHandler SplitterQuickBar.MouseDown, AddressOf oMain.SplitterQuickBar_MouseDown
        AddHandler SplitterQuickBar.MouseUp, AddressOf oMain.SplitterQuickBar_MouseUp

        Panel.Tag = 0
        Panel.Visible = False
        Panel.Size = oMain.PanelTemplate.Size
        Panel.Location = oMain.PanelTemplate.Location
        Panel.Controls.AddRange(New Control() {TabControl, pnlLoading, pnlRefresh, SplitterQuickBar, pnlTop})
        oMain.Controls.Add(Panel)
        Panel.BringToFront()
    End Sub

End Class
