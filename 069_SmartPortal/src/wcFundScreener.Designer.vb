<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcFundScreener
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcFundScreener1 As TorneRel.Windows.Forms.FundScreener.wcFundScreener

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public Sub New()

    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SuspendLayout()
        '
        'wcFundScreener
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "wcFundScreener"
        Me.ResumeLayout(False)

    End Sub

End Class
