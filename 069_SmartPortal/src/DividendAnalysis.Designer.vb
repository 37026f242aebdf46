Partial Class DividendAnalysis
    Inherits SmartPortal.frmMainModule

    'ต้องการสำหรับ Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents wcDividendAnalysis1 As prjDividendAnalysis.wcDividendAnalysis
    'NOTE: ขั้นตอนต่อไปนี้ต้องใช้กับ Windows Form Designer 
    'สามารถปรับปรุงได้โดยใช้ Windows Form Designer 
    'ห้ามปรับปรุงโดยใช้ตัวแก้ไขโค้ด
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        '
        'DividendAnalysis
        '
        Me.ClientSize = New System.Drawing.Size(625, 409)
        Me.Name = "DividendAnalysis"
        Me.ResumeLayout(False)

    End Sub

End Class
