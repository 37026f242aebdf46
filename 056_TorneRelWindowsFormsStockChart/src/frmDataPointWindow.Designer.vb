<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataPointWindow
    Inherits MasterForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataPointWindow))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.chkAlwayTop = New System.Windows.Forms.CheckBox()
        Me.pbDataView = New System.Windows.Forms.PictureBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.pbDataView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.pbDataView)
        Me.Panel1.Location = New System.Drawing.Point(2, 19)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(212, 197)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel2.Controls.Add(Me.chkAlwayTop)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(210, 26)
        Me.Panel2.TabIndex = 2
        '
        'chkAlwayTop
        '
        Me.chkAlwayTop.AutoSize = True
        Me.chkAlwayTop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkAlwayTop.ForeColor = System.Drawing.Color.RoyalBlue
        Me.chkAlwayTop.Location = New System.Drawing.Point(5, 5)
        Me.chkAlwayTop.Name = "chkAlwayTop"
        Me.chkAlwayTop.Size = New System.Drawing.Size(72, 17)
        Me.chkAlwayTop.TabIndex = 1
        Me.chkAlwayTop.Text = "TopMost"
        Me.chkAlwayTop.UseVisualStyleBackColor = True
        '
        'pbDataView
        '
        Me.pbDataView.BackColor = System.Drawing.Color.White
        Me.pbDataView.Location = New System.Drawing.Point(3, 28)
        Me.pbDataView.Name = "pbDataView"
        Me.pbDataView.Size = New System.Drawing.Size(204, 160)
        Me.pbDataView.TabIndex = 0
        Me.pbDataView.TabStop = False
        '
        'frmDataPointWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(218, 220)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmDataPointWindow"
        Me.Text = "Data Point"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.pbDataView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.pnlClient = Panel1
        ' Add any initialization after the InitializeComponent() call.

    End Sub
  
    Friend WithEvents pbDataView As System.Windows.Forms.PictureBox
    Friend WithEvents chkAlwayTop As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
