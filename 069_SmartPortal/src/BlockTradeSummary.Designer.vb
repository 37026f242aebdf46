Partial Class BlockTradeSummary
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcBlockTrade1 As TorneRel.Windows.Forms.BlockTradeSummary.wcBlockTrade
End Class
