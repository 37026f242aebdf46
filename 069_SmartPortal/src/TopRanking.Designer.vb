Partial Class TopRanking
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcTopRanking1 As TorneRel.Windows.Forms.TopRanking.wcTopRanking

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'TopRanking
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(625, 409)
        Me.Name = "TopRanking"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
