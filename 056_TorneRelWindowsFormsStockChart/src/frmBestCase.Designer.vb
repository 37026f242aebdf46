<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBestCase
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.ExecuteWorker = New System.ComponentModel.BackgroundWorker
        Me.lblExecute = New System.Windows.Forms.Label
        Me.GenerateReportWorker = New System.ComponentModel.BackgroundWorker
        Me.Label2 = New System.Windows.Forms.Label
        Me.nmMax = New System.Windows.Forms.NumericUpDown
        Me.btnExecute = New System.Windows.Forms.Button
        Me.lblIndName = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.nmMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ExecuteWorker
        '
        Me.ExecuteWorker.WorkerReportsProgress = True
        Me.ExecuteWorker.WorkerSupportsCancellation = True
        '
        'lblExecute
        '
        Me.lblExecute.AutoSize = True
        Me.lblExecute.Location = New System.Drawing.Point(6, 82)
        Me.lblExecute.Name = "lblExecute"
        Me.lblExecute.Size = New System.Drawing.Size(10, 13)
        Me.lblExecute.TabIndex = 1
        Me.lblExecute.Text = "-"
        Me.lblExecute.Visible = False
        '
        'GenerateReportWorker
        '
        Me.GenerateReportWorker.WorkerReportsProgress = True
        Me.GenerateReportWorker.WorkerSupportsCancellation = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Max Periods"
        '
        'nmMax
        '
        Me.nmMax.Location = New System.Drawing.Point(78, 44)
        Me.nmMax.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nmMax.Name = "nmMax"
        Me.nmMax.Size = New System.Drawing.Size(53, 20)
        Me.nmMax.TabIndex = 3
        Me.nmMax.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(137, 44)
        Me.btnExecute.Name = "btnExecute"
        Me.btnExecute.Size = New System.Drawing.Size(70, 23)
        Me.btnExecute.TabIndex = 4
        Me.btnExecute.Text = "Start"
        Me.btnExecute.UseVisualStyleBackColor = True
        '
        'lblIndName
        '
        Me.lblIndName.AutoSize = True
        Me.lblIndName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblIndName.Location = New System.Drawing.Point(1, 7)
        Me.lblIndName.Name = "lblIndName"
        Me.lblIndName.Size = New System.Drawing.Size(11, 13)
        Me.lblIndName.TabIndex = 5
        Me.lblIndName.Text = "-"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(6, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "(Maximum 60)"
        '
        'frmBestCase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(268, 109)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblIndName)
        Me.Controls.Add(Me.btnExecute)
        Me.Controls.Add(Me.nmMax)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblExecute)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBestCase"
        Me.Text = "Best Case Simulate"
        CType(Me.nmMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ExecuteWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents lblExecute As System.Windows.Forms.Label
    Friend WithEvents GenerateReportWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents nmMax As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnExecute As System.Windows.Forms.Button
    Friend WithEvents lblIndName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
