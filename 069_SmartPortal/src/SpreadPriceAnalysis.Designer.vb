Partial Class SpreadPriceAnalysis
    Inherits frmMainModule

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents wcSpreadPriceAnalysis1 As prjSpreadPriceAnalysis.wcSpreadPriceAnalysis

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SuspendLayout()
        '
        'SpreadPriceAnalysis
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "SpreadPriceAnalysis"
        Me.ResumeLayout(False)

    End Sub
End Class
