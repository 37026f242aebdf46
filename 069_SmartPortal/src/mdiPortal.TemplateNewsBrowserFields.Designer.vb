Partial Class mdiPortal
    Inherits System.Windows.Forms.Form

    Friend WithEvents KagiMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThreeLineBreakMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CandleVolumeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EQVolumeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EQVolumeShadowMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PointFigureMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents PanelTemplate As System.Windows.Forms.Panel
    Friend WithEvents ToolStripQBTOP As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabelQBTOP As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ButtonCloseTemplate As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelQBTemplate As System.Windows.Forms.Panel
    Friend WithEvents ToolStripSeparator38 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator39 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PanelNewsDetail As System.Windows.Forms.Panel
    Friend WithEvents ContextMenutemplateBar As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PanelNewsBroker As System.Windows.Forms.Panel
    Friend WithEvents MostActiveButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator41 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMostActiveTFEX As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonFuture As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonOption As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TabControlTemplate As SmartPortal.CustomTabControl
    Friend WithEvents ButtonWebBrowser As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents SmartProgressbar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents TimerProgessbar As System.Windows.Forms.Timer
    Friend WithEvents ToolStripGroupBrowser As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator28 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PanelBrowser As System.Windows.Forms.Panel
    Friend WithEvents PanelTabCustomControl As System.Windows.Forms.Panel
    Friend WithEvents ToolStripBrowser As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents PanelRight As System.Windows.Forms.Panel
    Friend WithEvents menuchgset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menulastset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menunameset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menunametfex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menudealtfex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuvoltfex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerIpport As System.Windows.Forms.Timer
    Friend WithEvents btZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents btZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator34 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton


End Class
