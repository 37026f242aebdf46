<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConditionControl
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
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
        'ConditionControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "ConditionControl"
        Me.Size = New System.Drawing.Size(887, 31)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tsControl As System.Windows.Forms.ToolStrip = Nothing
    Friend WithEvents tsSeparatStart As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents tsbtnImg1 As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents tsSeparatButton As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents tsbtnImg2 As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents CheckBoxHost As System.Windows.Forms.ToolStripControlHost = Nothing
    Friend WithEvents CheckBox As System.Windows.Forms.CheckBox = Nothing
    Friend WithEvents tsSeparatConditionName As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents tslblConditionName As System.Windows.Forms.ToolStripLabel = Nothing
    Friend WithEvents tsSeparatConditionList As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents tscmbConditionList As System.Windows.Forms.ToolStripComboBox = Nothing
    Friend WithEvents tsSeparatValue1 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents tstxtConditionValue1 As System.Windows.Forms.ToolStripTextBox = Nothing
    Friend WithEvents tsSeparatValue2 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents tstxtConditionValue2 As System.Windows.Forms.ToolStripTextBox = Nothing
    Friend WithEvents tsSeparatSortType As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents tscboSortType As System.Windows.Forms.ToolStripComboBox = Nothing
    Friend WithEvents tslblSortType As System.Windows.Forms.ToolStripLabel = Nothing
    Friend WithEvents tsSeparatHideCol As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents tscboHideCol As System.Windows.Forms.ToolStripComboBox = Nothing
    Friend WithEvents tsSeparatDropDown As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents tscboDropDown As System.Windows.Forms.ToolStripComboBox = Nothing
    Friend WithEvents tsSeparatorEnd As System.Windows.Forms.ToolStripSeparator = Nothing
End Class
