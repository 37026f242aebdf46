<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConditionScan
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConditionScan))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.gbConditionsSetting = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlConditions = New System.Windows.Forms.Panel()
        Me.tsHeader = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblSeq = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblOption = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblCondition = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblValue = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblOrder = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
        Me.pnlProfile = New System.Windows.Forms.Panel()
        Me.lblProfile = New System.Windows.Forms.Label()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.cmbProfile = New System.Windows.Forms.ComboBox()
        Me.pnlSymbolGroup = New System.Windows.Forms.Panel()
        Me.cmbSector = New System.Windows.Forms.ComboBox()
        Me.cmbIndustry = New System.Windows.Forms.ComboBox()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.cmbSymbolType = New System.Windows.Forms.ComboBox()
        Me.btnDefault = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.gbConditionsSetting.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tsHeader.SuspendLayout()
        Me.pnlProfile.SuspendLayout()
        Me.pnlSymbolGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(741, 415)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 33)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "arrow_0.gif")
        Me.ImageList1.Images.SetKeyName(1, "arrow_1.gif")
        Me.ImageList1.Images.SetKeyName(2, "PushpinHS.gif")
        Me.ImageList1.Images.SetKeyName(3, "arrow_none_up.gif")
        Me.ImageList1.Images.SetKeyName(4, "arrow_none_down.gif")
        Me.ImageList1.Images.SetKeyName(5, "Add a Selection Rule1.png")
        '
        'gbConditionsSetting
        '
        Me.gbConditionsSetting.Controls.Add(Me.Panel1)
        Me.gbConditionsSetting.Controls.Add(Me.pnlProfile)
        Me.gbConditionsSetting.Controls.Add(Me.pnlSymbolGroup)
        Me.gbConditionsSetting.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.gbConditionsSetting.Location = New System.Drawing.Point(7, 6)
        Me.gbConditionsSetting.Margin = New System.Windows.Forms.Padding(4)
        Me.gbConditionsSetting.Name = "gbConditionsSetting"
        Me.gbConditionsSetting.Padding = New System.Windows.Forms.Padding(4)
        Me.gbConditionsSetting.Size = New System.Drawing.Size(844, 401)
        Me.gbConditionsSetting.TabIndex = 7
        Me.gbConditionsSetting.TabStop = False
        Me.gbConditionsSetting.Text = "Setting"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.pnlConditions)
        Me.Panel1.Controls.Add(Me.tsHeader)
        Me.Panel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.Panel1.Location = New System.Drawing.Point(8, 111)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(827, 283)
        Me.Panel1.TabIndex = 9
        '
        'pnlConditions
        '
        Me.pnlConditions.AutoScroll = True
        Me.pnlConditions.BackColor = System.Drawing.Color.White
        Me.pnlConditions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlConditions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlConditions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.pnlConditions.Location = New System.Drawing.Point(0, 25)
        Me.pnlConditions.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlConditions.Name = "pnlConditions"
        Me.pnlConditions.Size = New System.Drawing.Size(825, 256)
        Me.pnlConditions.TabIndex = 2
        '
        'tsHeader
        '
        Me.tsHeader.BackColor = System.Drawing.SystemColors.Control
        Me.tsHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsHeader.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsHeader.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsHeader.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator25, Me.tslblSeq, Me.ToolStripSeparator26, Me.tslblOption, Me.ToolStripSeparator27, Me.tslblCondition, Me.ToolStripSeparator28, Me.tslblValue, Me.ToolStripSeparator29, Me.tslblOrder, Me.ToolStripSeparator30})
        Me.tsHeader.Location = New System.Drawing.Point(0, 0)
        Me.tsHeader.Name = "tsHeader"
        Me.tsHeader.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tsHeader.Size = New System.Drawing.Size(825, 25)
        Me.tsHeader.TabIndex = 1
        Me.tsHeader.Text = "ToolStrip1"
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(6, 25)
        '
        'tslblSeq
        '
        Me.tslblSeq.AutoSize = False
        Me.tslblSeq.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblSeq.Name = "tslblSeq"
        Me.tslblSeq.Size = New System.Drawing.Size(52, 22)
        Me.tslblSeq.Text = "Seq"
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(6, 25)
        '
        'tslblOption
        '
        Me.tslblOption.AutoSize = False
        Me.tslblOption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblOption.Name = "tslblOption"
        Me.tslblOption.Size = New System.Drawing.Size(175, 22)
        Me.tslblOption.Text = "Option"
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(6, 25)
        '
        'tslblCondition
        '
        Me.tslblCondition.AutoSize = False
        Me.tslblCondition.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblCondition.Name = "tslblCondition"
        Me.tslblCondition.Size = New System.Drawing.Size(90, 22)
        Me.tslblCondition.Text = "Condition"
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(6, 25)
        '
        'tslblValue
        '
        Me.tslblValue.AutoSize = False
        Me.tslblValue.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblValue.Name = "tslblValue"
        Me.tslblValue.Size = New System.Drawing.Size(160, 22)
        Me.tslblValue.Text = "Value"
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(6, 25)
        '
        'tslblOrder
        '
        Me.tslblOrder.AutoSize = False
        Me.tslblOrder.Name = "tslblOrder"
        Me.tslblOrder.Size = New System.Drawing.Size(85, 22)
        Me.tslblOrder.Text = "Order"
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(6, 25)
        '
        'pnlProfile
        '
        Me.pnlProfile.Controls.Add(Me.lblProfile)
        Me.pnlProfile.Controls.Add(Me.btnRemove)
        Me.pnlProfile.Controls.Add(Me.btnAdd)
        Me.pnlProfile.Controls.Add(Me.cmbProfile)
        Me.pnlProfile.Location = New System.Drawing.Point(4, 28)
        Me.pnlProfile.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlProfile.Name = "pnlProfile"
        Me.pnlProfile.Size = New System.Drawing.Size(512, 34)
        Me.pnlProfile.TabIndex = 8
        '
        'lblProfile
        '
        Me.lblProfile.AutoSize = True
        Me.lblProfile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblProfile.Location = New System.Drawing.Point(4, 10)
        Me.lblProfile.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProfile.Name = "lblProfile"
        Me.lblProfile.Size = New System.Drawing.Size(99, 17)
        Me.lblProfile.TabIndex = 9
        Me.lblProfile.Text = "Select Profile :"
        '
        'btnRemove
        '
        Me.btnRemove.Image = My.Resources.Resources.DeleteHS
        Me.btnRemove.Location = New System.Drawing.Point(408, 2)
        Me.btnRemove.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(99, 31)
        Me.btnRemove.TabIndex = 8
        Me.btnRemove.Text = "Remove"
        Me.btnRemove.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Image = My.Resources.Resources.Add_a_Selection_Rule1
        Me.btnAdd.Location = New System.Drawing.Point(301, 2)
        Me.btnAdd.Margin = New System.Windows.Forms.Padding(4)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(99, 31)
        Me.btnAdd.TabIndex = 7
        Me.btnAdd.Text = "Add"
        Me.btnAdd.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'cmbProfile
        '
        Me.cmbProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProfile.FormattingEnabled = True
        Me.cmbProfile.Location = New System.Drawing.Point(133, 5)
        Me.cmbProfile.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbProfile.Name = "cmbProfile"
        Me.cmbProfile.Size = New System.Drawing.Size(160, 25)
        Me.cmbProfile.TabIndex = 5
        '
        'pnlSymbolGroup
        '
        Me.pnlSymbolGroup.Controls.Add(Me.cmbSector)
        Me.pnlSymbolGroup.Controls.Add(Me.cmbIndustry)
        Me.pnlSymbolGroup.Controls.Add(Me.lblSelect)
        Me.pnlSymbolGroup.Controls.Add(Me.cmbSymbolType)
        Me.pnlSymbolGroup.Location = New System.Drawing.Point(4, 66)
        Me.pnlSymbolGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlSymbolGroup.Name = "pnlSymbolGroup"
        Me.pnlSymbolGroup.Size = New System.Drawing.Size(577, 41)
        Me.pnlSymbolGroup.TabIndex = 6
        '
        'cmbSector
        '
        Me.cmbSector.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.cmbSector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSector.FormattingEnabled = True
        Me.cmbSector.IntegralHeight = False
        Me.cmbSector.Location = New System.Drawing.Point(408, 5)
        Me.cmbSector.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbSector.Name = "cmbSector"
        Me.cmbSector.Size = New System.Drawing.Size(160, 25)
        Me.cmbSector.Sorted = True
        Me.cmbSector.TabIndex = 7
        '
        'cmbIndustry
        '
        Me.cmbIndustry.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.cmbIndustry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIndustry.FormattingEnabled = True
        Me.cmbIndustry.Location = New System.Drawing.Point(408, 5)
        Me.cmbIndustry.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbIndustry.Name = "cmbIndustry"
        Me.cmbIndustry.Size = New System.Drawing.Size(160, 25)
        Me.cmbIndustry.Sorted = True
        Me.cmbIndustry.TabIndex = 6
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Location = New System.Drawing.Point(4, 9)
        Me.lblSelect.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Size = New System.Drawing.Size(123, 17)
        Me.lblSelect.TabIndex = 4
        Me.lblSelect.Text = "Create condition : "
        '
        'cmbSymbolType
        '
        Me.cmbSymbolType.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.cmbSymbolType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSymbolType.FormattingEnabled = True
        Me.cmbSymbolType.IntegralHeight = False
        Me.cmbSymbolType.Location = New System.Drawing.Point(133, 5)
        Me.cmbSymbolType.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbSymbolType.Name = "cmbSymbolType"
        Me.cmbSymbolType.Size = New System.Drawing.Size(265, 25)
        Me.cmbSymbolType.TabIndex = 5
        '
        'btnDefault
        '
        Me.btnDefault.Location = New System.Drawing.Point(21, 415)
        Me.btnDefault.Margin = New System.Windows.Forms.Padding(4)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(100, 33)
        Me.btnDefault.TabIndex = 6
        Me.btnDefault.Text = "Default"
        Me.btnDefault.UseVisualStyleBackColor = True
        Me.btnDefault.Visible = False
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Image = My.Resources.Resources.ZoomHS
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(633, 415)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(4)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 33)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "Scan"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmConditionScan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(859, 453)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gbConditionsSetting)
        Me.Controls.Add(Me.btnDefault)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConditionScan"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Top Fundamental Scan : Condition Scan   "
        Me.gbConditionsSetting.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.tsHeader.ResumeLayout(False)
        Me.tsHeader.PerformLayout()
        Me.pnlProfile.ResumeLayout(False)
        Me.pnlProfile.PerformLayout()
        Me.pnlSymbolGroup.ResumeLayout(False)
        Me.pnlSymbolGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents gbConditionsSetting As System.Windows.Forms.GroupBox
    Friend WithEvents pnlSymbolGroup As System.Windows.Forms.Panel
    Friend WithEvents cmbSector As System.Windows.Forms.ComboBox
    Friend WithEvents cmbIndustry As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelect As System.Windows.Forms.Label
    Friend WithEvents cmbSymbolType As System.Windows.Forms.ComboBox
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents pnlProfile As System.Windows.Forms.Panel
    Friend WithEvents cmbProfile As System.Windows.Forms.ComboBox
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents lblProfile As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlConditions As System.Windows.Forms.Panel
    Friend WithEvents tsHeader As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblSeq As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblOption As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblCondition As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator28 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblValue As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblOrder As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator30 As System.Windows.Forms.ToolStripSeparator
End Class
