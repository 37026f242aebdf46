<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XDRanking
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcXDRanking As TorneRel.Windows.Forms.XDRanking.wcXDRanking
End Class
