<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConditionControl
    Inherits System.Windows.Forms.UserControl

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConditionControl))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "arrow_0.gif")
        Me.ImageList1.Images.SetKeyName(1, "arrow_1.gif")
        Me.ImageList1.Images.SetKeyName(2, "PushpinHS_Original.gif")
        '
        'Test
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "Test"
        Me.Size = New System.Drawing.Size(503, 25)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tsControl As System.Windows.Forms.ToolStrip
    Friend WithEvents tsSeparatStart As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnImg1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSeparatButton As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnImg2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents CheckBoxHost As System.Windows.Forms.ToolStripControlHost
    Friend WithEvents CheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents tsSeparatConditionName As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblConditionName As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsSeparatConditionList As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tscmbConditionList As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsSeparatValue1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tstxtConditionValue1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsSeparatValue2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tstxtConditionValue2 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsSeparatSortType As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tscboSortType As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tslblSortType As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsSeparatDropDown As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tscboDropDown As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsSeparatorEnd As System.Windows.Forms.ToolStripSeparator

End Class
