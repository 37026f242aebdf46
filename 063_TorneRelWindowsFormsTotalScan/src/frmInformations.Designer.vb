<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInformations
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInformations))
        Me.pnlButtom = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.lblKeyword = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pnlBorder = New System.Windows.Forms.Panel()
        Me.txtInformations = New System.Windows.Forms.TextBox()
        Me.pnlBlank = New System.Windows.Forms.Panel()
        Me.pnlLeft = New System.Windows.Forms.Panel()
        Me.pnlRight = New System.Windows.Forms.Panel()
        Me.pnlBorderButtom = New System.Windows.Forms.Panel()
        Me.pnlDisplay = New System.Windows.Forms.Panel()
        Me.pnlButtom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlButtom
        '
        Me.pnlButtom.BackColor = System.Drawing.SystemColors.Control
        Me.pnlButtom.Controls.Add(Me.btnClose)
        Me.pnlButtom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtom.Location = New System.Drawing.Point(0, 293)
        Me.pnlButtom.Name = "pnlButtom"
        Me.pnlButtom.Size = New System.Drawing.Size(570, 30)
        Me.pnlButtom.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(6, 3)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.SystemColors.Control
        Me.pnlTop.Controls.Add(Me.lblKeyword)
        Me.pnlTop.Controls.Add(Me.PictureBox1)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(570, 24)
        Me.pnlTop.TabIndex = 1
        '
        'lblKeyword
        '
        Me.lblKeyword.AutoSize = True
        Me.lblKeyword.BackColor = System.Drawing.SystemColors.Control
        Me.lblKeyword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblKeyword.ForeColor = System.Drawing.Color.Black
        Me.lblKeyword.Location = New System.Drawing.Point(24, 5)
        Me.lblKeyword.Name = "lblKeyword"
        Me.lblKeyword.Size = New System.Drawing.Size(88, 13)
        Me.lblKeyword.TabIndex = 0
        Me.lblKeyword.Text = "[Informations] "
        Me.lblKeyword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.info15x15
        Me.PictureBox1.Location = New System.Drawing.Point(5, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(16, 16)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'pnlBorder
        '
        Me.pnlBorder.BackColor = System.Drawing.Color.Silver
        Me.pnlBorder.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBorder.Location = New System.Drawing.Point(0, 24)
        Me.pnlBorder.Name = "pnlBorder"
        Me.pnlBorder.Size = New System.Drawing.Size(570, 1)
        Me.pnlBorder.TabIndex = 2
        '
        'txtInformations
        '
        Me.txtInformations.BackColor = System.Drawing.Color.White
        Me.txtInformations.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtInformations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtInformations.ForeColor = System.Drawing.Color.Black
        Me.txtInformations.Location = New System.Drawing.Point(0, 0)
        Me.txtInformations.Multiline = True
        Me.txtInformations.Name = "txtInformations"
        Me.txtInformations.ReadOnly = True
        Me.txtInformations.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInformations.Size = New System.Drawing.Size(558, 256)
        Me.txtInformations.TabIndex = 3
        Me.txtInformations.Text = "n/a"
        '
        'pnlBlank
        '
        Me.pnlBlank.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBlank.Location = New System.Drawing.Point(0, 25)
        Me.pnlBlank.Name = "pnlBlank"
        Me.pnlBlank.Size = New System.Drawing.Size(570, 5)
        Me.pnlBlank.TabIndex = 4
        '
        'pnlLeft
        '
        Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 30)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(5, 263)
        Me.pnlLeft.TabIndex = 5
        '
        'pnlRight
        '
        Me.pnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlRight.Location = New System.Drawing.Point(565, 30)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(5, 263)
        Me.pnlRight.TabIndex = 6
        '
        'pnlBorderButtom
        '
        Me.pnlBorderButtom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBorderButtom.Location = New System.Drawing.Point(5, 288)
        Me.pnlBorderButtom.Name = "pnlBorderButtom"
        Me.pnlBorderButtom.Size = New System.Drawing.Size(560, 5)
        Me.pnlBorderButtom.TabIndex = 7
        '
        'pnlDisplay
        '
        Me.pnlDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlDisplay.Controls.Add(Me.txtInformations)
        Me.pnlDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDisplay.Location = New System.Drawing.Point(5, 30)
        Me.pnlDisplay.Name = "pnlDisplay"
        Me.pnlDisplay.Size = New System.Drawing.Size(560, 258)
        Me.pnlDisplay.TabIndex = 8
        '
        'frmInformations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 323)
        Me.Controls.Add(Me.pnlDisplay)
        Me.Controls.Add(Me.pnlBorderButtom)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.pnlBlank)
        Me.Controls.Add(Me.pnlButtom)
        Me.Controls.Add(Me.pnlBorder)
        Me.Controls.Add(Me.pnlTop)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInformations"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Total Scan : Informations"
        Me.pnlButtom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDisplay.ResumeLayout(False)
        Me.pnlDisplay.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlButtom As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents pnlBorder As System.Windows.Forms.Panel
    Friend WithEvents lblKeyword As System.Windows.Forms.Label
    Friend WithEvents txtInformations As System.Windows.Forms.TextBox
    Friend WithEvents pnlBlank As System.Windows.Forms.Panel
    Friend WithEvents pnlLeft As System.Windows.Forms.Panel
    Friend WithEvents pnlRight As System.Windows.Forms.Panel
    Friend WithEvents pnlBorderButtom As System.Windows.Forms.Panel
    Friend WithEvents pnlDisplay As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
