Partial Class TechnicalAnalysis
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcTechnicalAnalysis1 As TorneRel.Windows.Forms.TechnicalAnalysis.wcTechnicalAnalysis = Nothing
End Class
