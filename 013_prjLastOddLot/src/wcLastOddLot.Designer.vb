<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcLastOddLot
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox
    Me.btnFirst = New System.Windows.Forms.Button
    Me.btnPrev = New System.Windows.Forms.Button
    Me.btnNext = New System.Windows.Forms.Button
    Me.btnLast = New System.Windows.Forms.Button
    Me.lblPageNumber = New System.Windows.Forms.Label
    Me.pnlAll = New System.Windows.Forms.Panel
    Me.pnlRefresh = New System.Windows.Forms.Panel
    Me.btnRefresh = New System.Windows.Forms.Button
    Me.pnlGoPage = New System.Windows.Forms.Panel
    Me.lblPage = New System.Windows.Forms.Label
    Me.btnGo = New System.Windows.Forms.Button
    Me.txtPage = New System.Windows.Forms.TextBox
    Me.pnlButton = New System.Windows.Forms.Panel
    Me.pnlLeft = New System.Windows.Forms.Panel
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlAll.SuspendLayout()
    Me.pnlRefresh.SuspendLayout()
    Me.pnlGoPage.SuspendLayout()
    Me.pnlButton.SuspendLayout()
    Me.pnlLeft.SuspendLayout()
    Me.SuspendLayout()
    '
    'PictureBox1
    '
    Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PictureBox1.Location = New System.Drawing.Point(0, 27)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(1028, 637)
    Me.PictureBox1.TabIndex = 0
    Me.PictureBox1.TabStop = False
    '
    'btnFirst
    '
    Me.btnFirst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.btnFirst.Location = New System.Drawing.Point(6, 3)
    Me.btnFirst.Name = "btnFirst"
    Me.btnFirst.Size = New System.Drawing.Size(75, 23)
    Me.btnFirst.TabIndex = 1
    Me.btnFirst.Text = "First Page"
    Me.btnFirst.UseVisualStyleBackColor = True
    '
    'btnPrev
    '
    Me.btnPrev.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.btnPrev.Location = New System.Drawing.Point(85, 3)
    Me.btnPrev.Name = "btnPrev"
    Me.btnPrev.Size = New System.Drawing.Size(71, 23)
    Me.btnPrev.TabIndex = 2
    Me.btnPrev.Text = "Prev Page"
    Me.btnPrev.UseVisualStyleBackColor = True
    '
    'btnNext
    '
    Me.btnNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.btnNext.Location = New System.Drawing.Point(160, 3)
    Me.btnNext.Name = "btnNext"
    Me.btnNext.Size = New System.Drawing.Size(75, 23)
    Me.btnNext.TabIndex = 3
    Me.btnNext.Text = "Next Page"
    Me.btnNext.UseVisualStyleBackColor = True
    '
    'btnLast
    '
    Me.btnLast.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.btnLast.Location = New System.Drawing.Point(239, 3)
    Me.btnLast.Name = "btnLast"
    Me.btnLast.Size = New System.Drawing.Size(75, 23)
    Me.btnLast.TabIndex = 4
    Me.btnLast.Text = "Last Page"
    Me.btnLast.UseVisualStyleBackColor = True
    '
    'lblPageNumber
    '
    Me.lblPageNumber.AutoSize = True
    Me.lblPageNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.lblPageNumber.Location = New System.Drawing.Point(6, 7)
    Me.lblPageNumber.Name = "lblPageNumber"
    Me.lblPageNumber.Size = New System.Drawing.Size(68, 13)
    Me.lblPageNumber.TabIndex = 5
    Me.lblPageNumber.Text = "Page 1 / 1"
    Me.lblPageNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'pnlAll
    '
    Me.pnlAll.Controls.Add(Me.pnlRefresh)
    Me.pnlAll.Controls.Add(Me.pnlGoPage)
    Me.pnlAll.Controls.Add(Me.pnlButton)
    Me.pnlAll.Controls.Add(Me.pnlLeft)
    Me.pnlAll.Dock = System.Windows.Forms.DockStyle.Top
    Me.pnlAll.Location = New System.Drawing.Point(0, 0)
    Me.pnlAll.Name = "pnlAll"
    Me.pnlAll.Size = New System.Drawing.Size(1028, 27)
    Me.pnlAll.TabIndex = 6
    '
    'pnlRefresh
    '
    Me.pnlRefresh.Controls.Add(Me.btnRefresh)
    Me.pnlRefresh.Dock = System.Windows.Forms.DockStyle.Left
    Me.pnlRefresh.Location = New System.Drawing.Point(636, 0)
    Me.pnlRefresh.Name = "pnlRefresh"
    Me.pnlRefresh.Size = New System.Drawing.Size(90, 27)
    Me.pnlRefresh.TabIndex = 7
    '
    'btnRefresh
    '
    Me.btnRefresh.Location = New System.Drawing.Point(12, 3)
    Me.btnRefresh.Name = "btnRefresh"
    Me.btnRefresh.Size = New System.Drawing.Size(65, 23)
    Me.btnRefresh.TabIndex = 8
    Me.btnRefresh.Text = "Refresh"
    Me.btnRefresh.UseVisualStyleBackColor = True
    '
    'pnlGoPage
    '
    Me.pnlGoPage.Controls.Add(Me.lblPage)
    Me.pnlGoPage.Controls.Add(Me.btnGo)
    Me.pnlGoPage.Controls.Add(Me.txtPage)
    Me.pnlGoPage.Dock = System.Windows.Forms.DockStyle.Left
    Me.pnlGoPage.Location = New System.Drawing.Point(450, 0)
    Me.pnlGoPage.Name = "pnlGoPage"
    Me.pnlGoPage.Size = New System.Drawing.Size(186, 27)
    Me.pnlGoPage.TabIndex = 8
    '
    'lblPage
    '
    Me.lblPage.AutoSize = True
    Me.lblPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.lblPage.Location = New System.Drawing.Point(6, 7)
    Me.lblPage.Name = "lblPage"
    Me.lblPage.Size = New System.Drawing.Size(44, 13)
    Me.lblPage.TabIndex = 7
    Me.lblPage.Text = "Page :"
    '
    'btnGo
    '
    Me.btnGo.Location = New System.Drawing.Point(101, 3)
    Me.btnGo.Name = "btnGo"
    Me.btnGo.Size = New System.Drawing.Size(46, 23)
    Me.btnGo.TabIndex = 1
    Me.btnGo.Text = "Go To"
    Me.btnGo.UseVisualStyleBackColor = True
    '
    'txtPage
    '
    Me.txtPage.Location = New System.Drawing.Point(53, 4)
    Me.txtPage.Name = "txtPage"
    Me.txtPage.Size = New System.Drawing.Size(40, 20)
    Me.txtPage.TabIndex = 0
    '
    'pnlButton
    '
    Me.pnlButton.Controls.Add(Me.btnFirst)
    Me.pnlButton.Controls.Add(Me.btnPrev)
    Me.pnlButton.Controls.Add(Me.btnLast)
    Me.pnlButton.Controls.Add(Me.btnNext)
    Me.pnlButton.Dock = System.Windows.Forms.DockStyle.Left
    Me.pnlButton.Location = New System.Drawing.Point(87, 0)
    Me.pnlButton.Name = "pnlButton"
    Me.pnlButton.Size = New System.Drawing.Size(363, 27)
    Me.pnlButton.TabIndex = 7
    '
    'pnlLeft
    '
    Me.pnlLeft.Controls.Add(Me.lblPageNumber)
    Me.pnlLeft.Dock = System.Windows.Forms.DockStyle.Left
    Me.pnlLeft.Location = New System.Drawing.Point(0, 0)
    Me.pnlLeft.Name = "pnlLeft"
    Me.pnlLeft.Size = New System.Drawing.Size(87, 27)
    Me.pnlLeft.TabIndex = 7
    '
    'wcLastOddLot
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.PictureBox1)
    Me.Controls.Add(Me.pnlAll)
    Me.Name = "wcLastOddLot"
    Me.Size = New System.Drawing.Size(1028, 664)
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlAll.ResumeLayout(False)
    Me.pnlRefresh.ResumeLayout(False)
    Me.pnlGoPage.ResumeLayout(False)
    Me.pnlGoPage.PerformLayout()
    Me.pnlButton.ResumeLayout(False)
    Me.pnlLeft.ResumeLayout(False)
    Me.pnlLeft.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
  Friend WithEvents btnFirst As System.Windows.Forms.Button
  Friend WithEvents btnPrev As System.Windows.Forms.Button
  Friend WithEvents btnNext As System.Windows.Forms.Button
  Friend WithEvents btnLast As System.Windows.Forms.Button
  Friend WithEvents lblPageNumber As System.Windows.Forms.Label
  Friend WithEvents pnlAll As System.Windows.Forms.Panel
  Friend WithEvents pnlLeft As System.Windows.Forms.Panel
  Friend WithEvents pnlButton As System.Windows.Forms.Panel
  Friend WithEvents pnlGoPage As System.Windows.Forms.Panel
  Friend WithEvents txtPage As System.Windows.Forms.TextBox
  Friend WithEvents btnGo As System.Windows.Forms.Button
  Friend WithEvents lblPage As System.Windows.Forms.Label
  Friend WithEvents btnRefresh As System.Windows.Forms.Button
  Friend WithEvents pnlRefresh As System.Windows.Forms.Panel

End Class
