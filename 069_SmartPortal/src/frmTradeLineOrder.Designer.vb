Partial Class frmTradeLineOrder
    Inherits SmartPortal.frmMainModule

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents wcTradeLineOrder1 As TorneRel.Windows.Forms.TradeLineOrder.ucTradeLineOrder
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        '
        'frmTradeLineOrder
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "frmTradeLineOrder"
        Me.ResumeLayout(False)

    End Sub

End Class
