Partial Class efinTradeBuySellF
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcefinTradeBuySell As eFinBarTrade.BarTrade_NewDesign = Nothing
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer


    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        SuspendLayout()
        ' 
        ' efinTradeBuySellF
        ' 
        ClientSize = New Size(433, 345)
        Margin = New Padding(3, 2, 3, 2)
        Name = "efinTradeBuySellF"
        ResumeLayout(False)

    End Sub
End Class
