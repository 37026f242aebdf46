Partial Class frmTradeLineOrderLog
    Inherits SmartPortal.frmMainModule

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    Friend WithEvents wcNews1 As prjNews.wcNews

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        SuspendLayout()
        ' 
        ' frmTradeLineOrderLog
        ' 
        ClientSize = New Size(761, 545)
        Margin = New Padding(3, 2, 3, 2)
        Name = "frmTradeLineOrderLog"
        ResumeLayout(False)

    End Sub
End Class
