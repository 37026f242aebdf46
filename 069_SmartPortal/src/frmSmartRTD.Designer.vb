<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSmartRTD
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
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.Application = New System.Windows.Forms.TabPage
        Me.Log = New System.Windows.Forms.TabPage
        Me.ListBoxRTD = New System.Windows.Forms.ListBox
        Me.TabControl1.SuspendLayout()
        Me.Application.SuspendLayout()
        Me.Log.SuspendLayout()
        Me.SuspendLayout()
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebBrowser1.Location = New System.Drawing.Point(3, 3)
        Me.WebBrowser1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(433, 459)
        Me.WebBrowser1.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Application)
        Me.TabControl1.Controls.Add(Me.Log)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(447, 491)
        Me.TabControl1.TabIndex = 2
        '
        'Application
        '
        Me.Application.Controls.Add(Me.WebBrowser1)
        Me.Application.Location = New System.Drawing.Point(4, 22)
        Me.Application.Name = "Application"
        Me.Application.Padding = New System.Windows.Forms.Padding(3)
        Me.Application.Size = New System.Drawing.Size(439, 465)
        Me.Application.TabIndex = 0
        Me.Application.Text = "Application"
        Me.Application.UseVisualStyleBackColor = True
        '
        'Log
        '
        Me.Log.Controls.Add(Me.ListBoxRTD)
        Me.Log.Location = New System.Drawing.Point(4, 22)
        Me.Log.Name = "Log"
        Me.Log.Padding = New System.Windows.Forms.Padding(3)
        Me.Log.Size = New System.Drawing.Size(439, 465)
        Me.Log.TabIndex = 1
        Me.Log.Text = "Description"
        Me.Log.UseVisualStyleBackColor = True
        '
        'ListBoxRTD
        '
        Me.ListBoxRTD.BackColor = System.Drawing.Color.Black
        Me.ListBoxRTD.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListBoxRTD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBoxRTD.ForeColor = System.Drawing.Color.White
        Me.ListBoxRTD.FormattingEnabled = True
        Me.ListBoxRTD.HorizontalScrollbar = True
        Me.ListBoxRTD.Location = New System.Drawing.Point(3, 3)
        Me.ListBoxRTD.Name = "ListBoxRTD"
        Me.ListBoxRTD.ScrollAlwaysVisible = True
        Me.ListBoxRTD.Size = New System.Drawing.Size(433, 457)
        Me.ListBoxRTD.TabIndex = 0
        '
        'frmSmartRTD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(447, 491)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "frmSmartRTD"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " SmartRTD"
        Me.TabControl1.ResumeLayout(False)
        Me.Application.ResumeLayout(False)
        Me.Log.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Application As System.Windows.Forms.TabPage
    Friend WithEvents Log As System.Windows.Forms.TabPage
    Friend WithEvents ListBoxRTD As System.Windows.Forms.ListBox

End Class
