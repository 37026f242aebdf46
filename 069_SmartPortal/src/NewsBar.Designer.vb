Partial Class NewsBar
    Inherits SmartPortal.frmMainModule

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents wcNewBareFin As TorneRel.Windows.Forms.NewsBar.wcNewsBar
    Private components As System.ComponentModel.IContainer
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.SuspendLayout()
        '
        'NewsBar
        '
        Me.ClientSize = New System.Drawing.Size(761, 545)
        Me.Name = "NewsBar"
        Me.ResumeLayout(False)

    End Sub

    Public Enum PermissionString

        TEXT_LIMIT_ROW_PER_PAGE

    End Enum
End Class
