Partial Class efinTradeBuySellWidgetF
    Inherits frmMainModule

    Friend WithEvents wcefinBarTrade1 As eFinBarTrade.BarTrade_NewDesign

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        '
        'efinTradeBuySellWidgetF
        '
        Me.ClientSize = New System.Drawing.Size(658, 394)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "efinTradeBuySellWidgetF"
        Me.ResumeLayout(False)

    End Sub
End Class
