Partial Class RevenueAnalysis
    Inherits frmMainModule

#Region "Windows Form Designer generated code "
    Friend WithEvents wcRevenueAnalysis1 As TorneRel.Windows.Forms.RevenueAnalysis.wcRevenueAnalysis
#End Region

End Class
