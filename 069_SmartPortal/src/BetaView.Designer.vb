Partial Class BetaView
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcBetaView1 As TorneRel.Windows.Forms.BetaView.wcBetaView
    
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.SuspendLayout()
        '
        'BetaView
        '
        Me.ClientSize = New System.Drawing.Size(291, 266)
        Me.Name = "BetaView"
        Me.ResumeLayout(False)

    End Sub
End Class
