<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTradeLineOrder
    Inherits System.Windows.Forms.UserControl

    'Component overrides dispose to clean up the component list.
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

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgvBuySellOrders = New System.Windows.Forms.DataGridView()
        Me.colStatusAction = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Account = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSide = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSymbol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCondition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPrice = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colVol = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTimestamp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDelete = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lblBuySellOrderTransectionNumber = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblLoginBeforeUseFeature = New System.Windows.Forms.Label()
        CType(Me.dgvBuySellOrders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvBuySellOrders
        '
        Me.dgvBuySellOrders.AllowUserToAddRows = False
        Me.dgvBuySellOrders.AllowUserToDeleteRows = False
        Me.dgvBuySellOrders.AllowUserToResizeColumns = False
        Me.dgvBuySellOrders.AllowUserToResizeRows = False
        Me.dgvBuySellOrders.BackgroundColor = System.Drawing.Color.White
        Me.dgvBuySellOrders.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvBuySellOrders.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvBuySellOrders.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvBuySellOrders.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colStatusAction, Me.Account, Me.colSide, Me.colSymbol, Me.colCondition, Me.colPrice, Me.colVol, Me.colTimestamp, Me.colDelete})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvBuySellOrders.DefaultCellStyle = DataGridViewCellStyle8
        Me.dgvBuySellOrders.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvBuySellOrders.Location = New System.Drawing.Point(0, 0)
        Me.dgvBuySellOrders.MultiSelect = False
        Me.dgvBuySellOrders.Name = "dgvBuySellOrders"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvBuySellOrders.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.dgvBuySellOrders.RowHeadersVisible = False
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.dgvBuySellOrders.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.dgvBuySellOrders.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvBuySellOrders.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvBuySellOrders.ShowCellErrors = False
        Me.dgvBuySellOrders.ShowEditingIcon = False
        Me.dgvBuySellOrders.ShowRowErrors = False
        Me.dgvBuySellOrders.Size = New System.Drawing.Size(884, 418)
        Me.dgvBuySellOrders.TabIndex = 20
        '
        'colStatusAction
        '
        Me.colStatusAction.HeaderText = "Status"
        Me.colStatusAction.Name = "colStatusAction"
        Me.colStatusAction.Width = 50
        '
        'Account
        '
        Me.Account.HeaderText = "Account"
        Me.Account.Name = "Account"
        Me.Account.Width = 117
        '
        'colSide
        '
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.colSide.DefaultCellStyle = DataGridViewCellStyle3
        Me.colSide.HeaderText = "B/S"
        Me.colSide.Name = "colSide"
        Me.colSide.ReadOnly = True
        Me.colSide.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colSide.Width = 50
        '
        'colSymbol
        '
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.colSymbol.DefaultCellStyle = DataGridViewCellStyle4
        Me.colSymbol.HeaderText = "Symbol"
        Me.colSymbol.Name = "colSymbol"
        Me.colSymbol.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colSymbol.Width = 117
        '
        'colCondition
        '
        Me.colCondition.HeaderText = "Condition"
        Me.colCondition.Name = "colCondition"
        Me.colCondition.Width = 117
        '
        'colPrice
        '
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.colPrice.DefaultCellStyle = DataGridViewCellStyle5
        Me.colPrice.HeaderText = "Price"
        Me.colPrice.Name = "colPrice"
        Me.colPrice.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colPrice.Width = 117
        '
        'colVol
        '
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.colVol.DefaultCellStyle = DataGridViewCellStyle6
        Me.colVol.HeaderText = "Vol"
        Me.colVol.Name = "colVol"
        Me.colVol.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colVol.Width = 117
        '
        'colTimestamp
        '
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.colTimestamp.DefaultCellStyle = DataGridViewCellStyle7
        Me.colTimestamp.HeaderText = "Time"
        Me.colTimestamp.Name = "colTimestamp"
        Me.colTimestamp.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.colTimestamp.Width = 117
        '
        'colDelete
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.colDelete.DefaultCellStyle = DataGridViewCellStyle2
        Me.colDelete.HeaderText = "Cancel"
        Me.colDelete.Name = "colDelete"
        Me.colDelete.ReadOnly = True
        Me.colDelete.Width = 56
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Panel5.Controls.Add(Me.lblLoginBeforeUseFeature)
        Me.Panel5.Controls.Add(Me.dgvBuySellOrders)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(5, 35)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(884, 418)
        Me.Panel5.TabIndex = 11
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 35)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(5, 418)
        Me.Panel3.TabIndex = 9
        '
        'Panel7
        '
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(9, 35)
        Me.Panel7.TabIndex = 1
        '
        'lblBuySellOrderTransectionNumber
        '
        Me.lblBuySellOrderTransectionNumber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBuySellOrderTransectionNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblBuySellOrderTransectionNumber.Location = New System.Drawing.Point(0, 0)
        Me.lblBuySellOrderTransectionNumber.Name = "lblBuySellOrderTransectionNumber"
        Me.lblBuySellOrderTransectionNumber.Size = New System.Drawing.Size(519, 35)
        Me.lblBuySellOrderTransectionNumber.TabIndex = 0
        Me.lblBuySellOrderTransectionNumber.Text = "Trade Line Order : 0 Record(s)"
        Me.lblBuySellOrderTransectionNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.lblBuySellOrderTransectionNumber)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel6.Location = New System.Drawing.Point(9, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(519, 35)
        Me.Panel6.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel6)
        Me.Panel2.Controls.Add(Me.Panel7)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(889, 35)
        Me.Panel2.TabIndex = 8
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Location = New System.Drawing.Point(889, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(5, 453)
        Me.Panel4.TabIndex = 10
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 453)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(894, 5)
        Me.Panel1.TabIndex = 7
        '
        'lblLoginBeforeUseFeature
        '
        Me.lblLoginBeforeUseFeature.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblLoginBeforeUseFeature.AutoSize = True
        Me.lblLoginBeforeUseFeature.BackColor = System.Drawing.Color.Firebrick
        Me.lblLoginBeforeUseFeature.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblLoginBeforeUseFeature.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblLoginBeforeUseFeature.ForeColor = System.Drawing.Color.LightGray
        Me.lblLoginBeforeUseFeature.Location = New System.Drawing.Point(278, 201)
        Me.lblLoginBeforeUseFeature.Name = "lblLoginBeforeUseFeature"
        Me.lblLoginBeforeUseFeature.Size = New System.Drawing.Size(331, 18)
        Me.lblLoginBeforeUseFeature.TabIndex = 21
        Me.lblLoginBeforeUseFeature.Text = "Please login efin BarTrade for use this feature."
        Me.lblLoginBeforeUseFeature.Visible = False
        '
        'ucTradeLineOrder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ucTradeLineOrder"
        Me.Size = New System.Drawing.Size(894, 458)
        CType(Me.dgvBuySellOrders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvBuySellOrders As System.Windows.Forms.DataGridView
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents lblBuySellOrderTransectionNumber As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents colStatusAction As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Account As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSide As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSymbol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCondition As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPrice As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colVol As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTimestamp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDelete As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents lblLoginBeforeUseFeature As System.Windows.Forms.Label

End Class
