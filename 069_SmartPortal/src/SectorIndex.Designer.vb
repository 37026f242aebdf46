Partial Class SectorIndex
    Inherits frmMainModule

    Private components As System.ComponentModel.IContainer
    Friend WithEvents wcSectorIndex1 As prjSectorIndex.wcSectorIndex

    Private Sub InitializeComponent()

        Me.components = New System.ComponentModel.Container
        Me.SuspendLayout()
        '
        'SectorIndex
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(291, 266)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "SectorIndex"
        Me.ResumeLayout(False)

    End Sub
End Class
