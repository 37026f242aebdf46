Partial Class Ticker
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcTickerSET1 As TorneRel.Windows.Forms.Tickers.wcTickers = Nothing
    Private components As System.ComponentModel.IContainer = Nothing

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        '
        'Ticker
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(433, 345)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "Ticker"
        Me.ResumeLayout(False)

    End Sub
End Class
