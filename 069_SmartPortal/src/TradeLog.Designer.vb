Partial Class TradeLog
    Inherits SmartPortal.frmMainModule

    Friend WithEvents TradeLog1 As TorneRel.Windows.Forms.TradeLog.wcTradeLog
End Class
