Partial Class PePbvZoneAnalysis
    Inherits frmMainModule

    'Windows Form Designer support

    'NOTE: the following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer

    Private WithEvents wcPePbvZoneAnalysis As TorneRel.Windows.Forms.PE_PBVZoneAnalysis.ucPePbvZone_Analysis

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container


        Me.SuspendLayout()
        '
        'PePbvZoneAnalysis
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "PePbvZoneAnalysis"
        Me.ResumeLayout(False)

    End Sub

End Class
