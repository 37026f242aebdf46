Partial Class frmComparativeRelativeStrength
    Inherits frmMainModule

    Friend WithEvents ucComparativeRelativeStrength As ComparativeRelativeStrength.ucComparativeRelativeStrength

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        SuspendLayout()
        ' 
        ' frmComparativeRelativeStrength
        ' 
        ClientSize = New Size(761, 545)
        Name = "frmComparativeRelativeStrength"
        ResumeLayout(False)

    End Sub

End Class
