Partial Class BetaViewBySector
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcBetaViewBySector1 As TorneRel.Windows.Forms.BetaViewBySector.wcBetaViewBySector

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'BetaView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(291, 266)
        Me.Name = "BetaView"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
