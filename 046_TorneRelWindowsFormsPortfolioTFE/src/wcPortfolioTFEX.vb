' Lays out a portfolio user control as a tab control with three pages (Main, OffSet, Avg. Cost),
' each holding a docked panel that a PictureBox fills, with hidden editor controls placed over it
' at fixed positions. InitializeComponent suspends layout on every container and begins init on
' each PictureBox, sets all properties, then resumes and ends init, so layout is computed once at
' the end instead of after each property change. The remaining declarations hold the grids,
' Graphics objects, events and property backing values that the control's other members share.
Imports TorneRel.Libraries

Imports clsGridList
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only managed components are released when called from Dispose(); on the finalizer path
        ' other objects may already be gone. components stays Nothing when the designer added no
        ' non-visual components.
        If disposing AndAlso components IsNot Nothing Then
            ' Disposing the container also disposes every component that was registered in it.
            components.Dispose()
        End If
        ' The base call must run on both paths so the control's own window handle and child
        ' controls are released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ComboBox_AutoComplete = New System.Windows.Forms.ComboBox()
        Me.ComboBox_LS = New System.Windows.Forms.ComboBox()
        Me.dtpMain = New System.Windows.Forms.DateTimePicker()
        Me.TextBox_Contract = New System.Windows.Forms.TextBox()
        Me.btnSetting = New System.Windows.Forms.Button()
        Me.TextBox_CashBalance = New System.Windows.Forms.TextBox()
        Me.tabPortfolio = New System.Windows.Forms.TabControl()
        Me.tabMain = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TextBox_Price = New System.Windows.Forms.TextBox()
        Me.SpaceBar = New System.Windows.Forms.Button()
        Me.Esc = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.tabOffSet = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.dtpOffSet = New System.Windows.Forms.DateTimePicker()
        Me.TextBox_OffSetPrice = New System.Windows.Forms.TextBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.tabAvgCost = New System.Windows.Forms.TabPage()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.tabPortfolio.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabOffSet.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabAvgCost.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboBox_AutoComplete
        '
        Me.ComboBox_AutoComplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_AutoComplete.FormattingEnabled = True
        Me.ComboBox_AutoComplete.Location = New System.Drawing.Point(12, 292)
        Me.ComboBox_AutoComplete.Name = "ComboBox_AutoComplete"
        Me.ComboBox_AutoComplete.Size = New System.Drawing.Size(98, 21)
        Me.ComboBox_AutoComplete.TabIndex = 2
        Me.ComboBox_AutoComplete.Visible = False
        '
        'ComboBox_LS
        '
        Me.ComboBox_LS.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_LS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_LS.FormattingEnabled = True
        Me.ComboBox_LS.Items.AddRange(New Object() {"L", "S"})
        Me.ComboBox_LS.Location = New System.Drawing.Point(135, 292)
        Me.ComboBox_LS.Name = "ComboBox_LS"
        Me.ComboBox_LS.Size = New System.Drawing.Size(98, 21)
        Me.ComboBox_LS.TabIndex = 3
        Me.ComboBox_LS.Visible = False
        '
        'dtpMain
        '
        Me.dtpMain.CustomFormat = "dd/MM/yy"
        Me.dtpMain.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpMain.Location = New System.Drawing.Point(256, 291)
        Me.dtpMain.Name = "dtpMain"
        Me.dtpMain.Size = New System.Drawing.Size(98, 20)
        Me.dtpMain.TabIndex = 4
        Me.dtpMain.Visible = False
        '
        'TextBox_Contract
        '
        Me.TextBox_Contract.Location = New System.Drawing.Point(460, 292)
        Me.TextBox_Contract.Name = "TextBox_Contract"
        Me.TextBox_Contract.Size = New System.Drawing.Size(97, 20)
        Me.TextBox_Contract.TabIndex = 6
        Me.TextBox_Contract.Visible = False
        '
        'btnSetting
        '
        Me.btnSetting.Enabled = False
        Me.btnSetting.Location = New System.Drawing.Point(3, 541)
        Me.btnSetting.Name = "btnSetting"
        Me.btnSetting.Size = New System.Drawing.Size(75, 23)
        Me.btnSetting.TabIndex = 8
        Me.btnSetting.Text = "Setting"
        Me.btnSetting.UseVisualStyleBackColor = True
        Me.btnSetting.Visible = False
        '
        'TextBox_CashBalance
        '
        Me.TextBox_CashBalance.Location = New System.Drawing.Point(12, 14)
        Me.TextBox_CashBalance.Multiline = True
        Me.TextBox_CashBalance.Name = "TextBox_CashBalance"
        Me.TextBox_CashBalance.Size = New System.Drawing.Size(98, 23)
        Me.TextBox_CashBalance.TabIndex = 1
        Me.TextBox_CashBalance.Visible = False
        '
        'tabPortfolio
        '
        Me.tabPortfolio.Controls.Add(Me.tabMain)
        Me.tabPortfolio.Controls.Add(Me.tabOffSet)
        Me.tabPortfolio.Controls.Add(Me.tabAvgCost)
        Me.tabPortfolio.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabPortfolio.Location = New System.Drawing.Point(0, 0)
        Me.tabPortfolio.Name = "tabPortfolio"
        Me.tabPortfolio.SelectedIndex = 0
        Me.tabPortfolio.Size = New System.Drawing.Size(820, 616)
        Me.tabPortfolio.TabIndex = 15
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.Panel1)
        Me.tabMain.Controls.Add(Me.Panel2)
        Me.tabMain.Location = New System.Drawing.Point(4, 22)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMain.Size = New System.Drawing.Size(812, 590)
        Me.tabMain.TabIndex = 0
        Me.tabMain.Text = "Main"
        Me.tabMain.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TextBox_CashBalance)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(806, 86)
        Me.Panel1.TabIndex = 16
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(806, 86)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.TextBox_Price)
        Me.Panel2.Controls.Add(Me.SpaceBar)
        Me.Panel2.Controls.Add(Me.Esc)
        Me.Panel2.Controls.Add(Me.btnSetting)
        Me.Panel2.Controls.Add(Me.TextBox_Contract)
        Me.Panel2.Controls.Add(Me.dtpMain)
        Me.Panel2.Controls.Add(Me.ComboBox_LS)
        Me.Panel2.Controls.Add(Me.ComboBox_AutoComplete)
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(806, 584)
        Me.Panel2.TabIndex = 15
        '
        'TextBox_Price
        '
        Me.TextBox_Price.Location = New System.Drawing.Point(357, 291)
        Me.TextBox_Price.Name = "TextBox_Price"
        Me.TextBox_Price.Size = New System.Drawing.Size(97, 20)
        Me.TextBox_Price.TabIndex = 25
        Me.TextBox_Price.Visible = False
        '
        'SpaceBar
        '
        Me.SpaceBar.Location = New System.Drawing.Point(3, 512)
        Me.SpaceBar.Name = "SpaceBar"
        Me.SpaceBar.Size = New System.Drawing.Size(75, 23)
        Me.SpaceBar.TabIndex = 24
        Me.SpaceBar.Text = "SpaceBar"
        Me.SpaceBar.UseVisualStyleBackColor = True
        Me.SpaceBar.Visible = False
        '
        'Esc
        '
        Me.Esc.Location = New System.Drawing.Point(84, 512)
        Me.Esc.Name = "Esc"
        Me.Esc.Size = New System.Drawing.Size(75, 23)
        Me.Esc.TabIndex = 23
        Me.Esc.Text = "Esc"
        Me.Esc.UseVisualStyleBackColor = True
        Me.Esc.Visible = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(806, 584)
        Me.PictureBox2.TabIndex = 15
        Me.PictureBox2.TabStop = False
        '
        'tabOffSet
        '
        Me.tabOffSet.Controls.Add(Me.Panel3)
        Me.tabOffSet.Location = New System.Drawing.Point(4, 22)
        Me.tabOffSet.Name = "tabOffSet"
        Me.tabOffSet.Padding = New System.Windows.Forms.Padding(3)
        Me.tabOffSet.Size = New System.Drawing.Size(812, 590)
        Me.tabOffSet.TabIndex = 1
        Me.tabOffSet.Text = "OffSet"
        Me.tabOffSet.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.dtpOffSet)
        Me.Panel3.Controls.Add(Me.TextBox_OffSetPrice)
        Me.Panel3.Controls.Add(Me.PictureBox3)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(806, 584)
        Me.Panel3.TabIndex = 11
        '
        'dtpOffSet
        '
        Me.dtpOffSet.CustomFormat = "dd/MM/yy"
        Me.dtpOffSet.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpOffSet.Location = New System.Drawing.Point(150, 16)
        Me.dtpOffSet.Name = "dtpOffSet"
        Me.dtpOffSet.Size = New System.Drawing.Size(98, 20)
        Me.dtpOffSet.TabIndex = 10
        Me.dtpOffSet.Visible = False
        '
        'TextBox_OffSetPrice
        '
        Me.TextBox_OffSetPrice.Location = New System.Drawing.Point(25, 16)
        Me.TextBox_OffSetPrice.Name = "TextBox_OffSetPrice"
        Me.TextBox_OffSetPrice.Size = New System.Drawing.Size(100, 20)
        Me.TextBox_OffSetPrice.TabIndex = 8
        Me.TextBox_OffSetPrice.Visible = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox3.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(806, 584)
        Me.PictureBox3.TabIndex = 6
        Me.PictureBox3.TabStop = False
        '
        'tabAvgCost
        '
        Me.tabAvgCost.Controls.Add(Me.Panel4)
        Me.tabAvgCost.Location = New System.Drawing.Point(4, 22)
        Me.tabAvgCost.Name = "tabAvgCost"
        Me.tabAvgCost.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAvgCost.Size = New System.Drawing.Size(812, 590)
        Me.tabAvgCost.TabIndex = 2
        Me.tabAvgCost.Text = "Avg. Cost"
        Me.tabAvgCost.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.PictureBox4)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(3, 3)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(806, 584)
        Me.Panel4.TabIndex = 0
        '
        'PictureBox4
        '
        Me.PictureBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox4.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(806, 584)
        Me.PictureBox4.TabIndex = 0
        Me.PictureBox4.TabStop = False
        '
        'wcPortfolioTFEX
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tabPortfolio)
        Me.Name = "wcPortfolioTFEX"
        Me.Size = New System.Drawing.Size(820, 616)
        Me.tabPortfolio.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabOffSet.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabAvgCost.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' These names are bound by InitializeComponent and by any Handles clauses. Renaming one here
    ''' alone breaks both.
    ''' </summary>
    Friend WithEvents ComboBox_AutoComplete As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' DropDownList style limits the choice to the two listed items, "L" and "S"; typed text is not
    ''' accepted.
    ''' </summary>
    Friend WithEvents ComboBox_LS As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The custom format "dd/MM/yy" shows only a two-digit year, so the picker must be read through
    ''' its Value rather than its text.
    ''' </summary>
    Friend WithEvents dtpMain As System.Windows.Forms.DateTimePicker
    Friend WithEvents TextBox_Contract As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The button starts both disabled and hidden, so showing it alone still leaves it unclickable.
    ''' </summary>
    Friend WithEvents btnSetting As System.Windows.Forms.Button
    Friend WithEvents TextBox_CashBalance As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The pages are added in the order Main, OffSet, Avg. Cost, giving them the indexes 0, 1 and 2
    ''' used by SelectedIndex.
    ''' </summary>
    Friend WithEvents tabPortfolio As System.Windows.Forms.TabControl
    Friend WithEvents tabMain As System.Windows.Forms.TabPage
    Friend WithEvents tabOffSet As System.Windows.Forms.TabPage
    Friend WithEvents tabAvgCost As System.Windows.Forms.TabPage
    Friend WithEvents TextBox_OffSetPrice As System.Windows.Forms.TextBox
    Friend WithEvents dtpOffSet As System.Windows.Forms.DateTimePicker
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents SpaceBar As System.Windows.Forms.Button
    Friend WithEvents Esc As System.Windows.Forms.Button
    ''' <summary>
    ''' The hidden editors on Panel2 form one row near y 291: AutoComplete at x 12, LS at 135,
    ''' dtpMain at 256, Price at 357 and Contract at 460.
    ''' </summary>
    Friend WithEvents TextBox_Price As System.Windows.Forms.TextBox

#Region "DECLARE"

    ''' <summary>
    ''' Public WithEvents lets outside code replace a grid. Handlers then follow the new instance.
    ''' </summary>
    Public WithEvents oGridHead As clsGridList.clsGridList
    Public WithEvents oGridMain As clsGridList.clsGridList
    Public WithEvents oGridOffSet As clsGridList.clsGridList
    Public WithEvents oGridAvgCost As clsGridList.clsGridList
    ''' <summary>
    ''' Graphics objects hold a drawing surface and are disposable, so whatever assigns these fields
    ''' owns their lifetime.
    ''' </summary>
    Public gDCHead As Graphics
    Public gDCMain As Graphics
    ''' <summary>
    ''' Declared with Dim, this one is private, unlike the other three Graphics fields, so outside
    ''' code cannot reach it.
    ''' </summary>
    Dim gDCOffSet As Graphics
    Public gDCAvgCost As Graphics
    Public oPages As ListOfPage
    Private bIsKeyDown As Boolean
    Private Loaded As Boolean
    ''' <summary>
    ''' Arrays stay Nothing until ReDim or assignment, so any use before loading needs a Nothing
    ''' check.
    ''' </summary>
    Private strAutoCP() As String
    Private bIsMouseWheel As Boolean

    Private m_Row As Integer

    Private oComm As clsCommission
    Private m_NETCost As Double
    Public SumComm As Double
    Public SumCommNoOffSet As Double
    ''' <summary>
    ''' Byte only holds 0 to 255. With integer overflow checks on, incrementing past 255 throws
    ''' OverflowException instead of wrapping.
    ''' </summary>
    Private GetWS_Count As Byte
    ''' <summary>
    ''' This field is distinct from m_SymbolList below; writing one does not change the other.
    ''' </summary>
    Private _SymbolList As String
    Public FlagDataIn As Boolean
    Private bUpdateDataIn As Boolean
    Private rrow_ As Integer
    Private FlagPainGrid As Boolean

    'VARIABLE FOR CONTROL GRID COLUMN SIZE
    Private Const SizeCol As Double = 12.5
    ''' <summary>
    ''' As constants these values are fixed when compiled and cannot be changed at run time.
    ''' </summary>
    Private Const SizeCol1 As Double = 10.5
    Private Const SizeCol2 As Double = 14.5
#End Region

#Region "EVENT"
    ''' <summary>
    ''' RaiseEvent with no subscribed handler does nothing, so these events can be raised before a
    ''' host attaches.
    ''' </summary>
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    Public Event StartGetWs As StartGetWsEventHandler
    Public Event ItemChanged As ItemChangedEventHandler
    Public Event DoubleClickColumn As DoubleClickColumnEventHandler
    Public Event Active As ActiveEventHandler
    Public Event Drag As DragEventHandler
    Public Event OpenWith As OpenWithEventHandler
    Public Event MouseOverColumn As MouseOverColumnEventHandler
    Public Event MouseLeaveColumn As MouseLeaveColumnEventHandler
    Public Event UpdateVate As UpdateVateEventHandler
    Public Event UpdateNETIM As UpdateNETIMEventHandler
    Public Event UpdateNETMM As UpdateNETMMEventHandler
    Public Event UpdateNETCM As UpdateNETCMEventHandler
    Public Event UpdateCashBalance As UpdateCashBalanceEventHandler
    Public Event UpdateCommissionCollection As UpdateCommissionCollectionEventHandler

#End Region

#Region "PROPERTIES"

    ''' <summary>
    ''' Color is a structure, so every Color field starts as Color.Empty until it is assigned.
    ''' </summary>
    Private m_GridColor As Color

    ''' <summary>
    ''' Double fields start at 0, so totals read before the first update are zero, not missing.
    ''' </summary>
    Private m_NETIM As Double
    Private m_NETMM As Double
    Private m_Vate As Double
    Private m_CommVate As Double
    Private m_CashBalance As Double

    Private m_BgColor As Color

    Private m_HeaderBgColor As Color
    Private m_FontHeaderColor As Color

    Private m_NETPL As Double
    Private m_NETCash As Double
    Private m_NETCM As Double
    Private m_FlashColor As Color
    ''' <summary>
    ''' Starts at 0 until assigned.
    ''' </summary>
    Private m_MaxContract As Integer
    ''' <summary>
    ''' String fields start as Nothing, not an empty string, so reads before assignment need a
    ''' Nothing check.
    ''' </summary>
    Private m_User As String
    Private m_ValueColor As Color
    Private m_DateTimeColor As Color
    Private m_VolumeColor As Color
    Private m_CeilingColor As Color
    Private m_FloorColor As Color

    Private m_SymbolList As String

    Private strDragSymbol As String

    Public ActivePicturebox As String
    Private m_BgTextBoxColor As Color
    Private m_FontTextBoxColor As Color

#End Region

End Class
