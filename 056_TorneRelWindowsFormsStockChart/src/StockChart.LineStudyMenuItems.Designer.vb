Partial Class StockChart
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents FiboArcToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EclipseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FiboFanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpeedLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FiboTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuadrantToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RaffRegressionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ErrorChannelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GannFanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TironLevelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinkPointLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTool_FibonacciOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextChart_PointLineWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTool_CustomSnap As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PararelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowSerieNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveLastIndicatorToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportTemplateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomInToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomOutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetAsDefaultNewWindowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveToolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveDefaultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnalysisToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DarvasBoxesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTool_Method As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTool_Midpoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextTool_Mean As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DisplayDefaultViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FeedRealtimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextChart_PriceStyleProperties As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HorizontalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PointLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents rtSource As System.Windows.Forms.RichTextBox
    Friend WithEvents UpdateProxyWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents CompareWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents AddIndicatorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextChart_RemoveSymbol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangePriceStyleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CandleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
