' Lays out a 580 by 600 user control and declares its fields and public events. Every child
' control is created first, then configured and placed while layout is suspended, so each panel
' and the control itself perform a single layout pass when resumed. PictureBox1 is added to
' Controls last, so docking handles it first: it takes the top 175 pixels and PictureBox2 fills
' the remaining 425. The period panel, page panel, combo box, name label and DataIn button sit
' inside that top band and, being added earlier, draw in front of PictureBox1.
Imports clsGridList
Imports System.Threading
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.StockGridView

Partial Public Class wcTradeLog
    Inherits System.Windows.Forms.UserControl

    'wcTradeLog overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is disposed only when disposing is True, meaning the call came from Dispose()
        ' rather than finalization, when managed objects may already have been collected.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' This must run in every case so the base control releases its window handle and its child
        ' controls.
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
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.txtSearchPage = New System.Windows.Forms.TextBox
        Me.lbPage = New System.Windows.Forms.Label
        Me.pnlPeriod = New System.Windows.Forms.Panel
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnDone = New System.Windows.Forms.Button
        Me.btnResetTimeEnd = New System.Windows.Forms.Button
        Me.btnResetTimeStart = New System.Windows.Forms.Button
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker
        Me.lbTo = New System.Windows.Forms.Label
        Me.dtpStart = New System.Windows.Forms.DateTimePicker
        Me.lbPeriod = New System.Windows.Forms.Label
        Me.pnlPage = New System.Windows.Forms.Panel
        Me.btnLastPage = New System.Windows.Forms.Button
        Me.btnNextPage = New System.Windows.Forms.Button
        Me.btnFirstPage = New System.Windows.Forms.Button
        Me.btnPrevPage = New System.Windows.Forms.Button
        Me.btnSearch = New System.Windows.Forms.Button
        Me.ComboBox_AutoComplete = New System.Windows.Forms.ComboBox
        Me.lbFullName = New System.Windows.Forms.Label
        Me.btnDataIn = New System.Windows.Forms.Button
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPeriod.SuspendLayout()
        Me.pnlPage.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(580, 175)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox2.Location = New System.Drawing.Point(0, 175)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(580, 425)
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        '
        'txtSearchPage
        '
        Me.txtSearchPage.Location = New System.Drawing.Point(138, 2)
        Me.txtSearchPage.Name = "txtSearchPage"
        Me.txtSearchPage.Size = New System.Drawing.Size(37, 20)
        Me.txtSearchPage.TabIndex = 1
        '
        'lbPage
        '
        Me.lbPage.AutoSize = True
        Me.lbPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbPage.Location = New System.Drawing.Point(239, 2)
        Me.lbPage.Name = "lbPage"
        Me.lbPage.Size = New System.Drawing.Size(26, 16)
        Me.lbPage.TabIndex = 9
        Me.lbPage.Text = "0/0"
        '
        'pnlPeriod
        '
        Me.pnlPeriod.Controls.Add(Me.btnRefresh)
        Me.pnlPeriod.Controls.Add(Me.btnDone)
        Me.pnlPeriod.Controls.Add(Me.btnResetTimeEnd)
        Me.pnlPeriod.Controls.Add(Me.btnResetTimeStart)
        Me.pnlPeriod.Controls.Add(Me.dtpEnd)
        Me.pnlPeriod.Controls.Add(Me.lbTo)
        Me.pnlPeriod.Controls.Add(Me.dtpStart)
        Me.pnlPeriod.Controls.Add(Me.lbPeriod)
        Me.pnlPeriod.Location = New System.Drawing.Point(1, 69)
        Me.pnlPeriod.Name = "pnlPeriod"
        Me.pnlPeriod.Size = New System.Drawing.Size(538, 23)
        Me.pnlPeriod.TabIndex = 10
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnRefresh.Location = New System.Drawing.Point(470, 0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(64, 23)
        Me.btnRefresh.TabIndex = 3
        Me.btnRefresh.Text = "GO"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnDone
        '
        Me.btnDone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnDone.Location = New System.Drawing.Point(310, 0)
        Me.btnDone.Name = "btnDone"
        Me.btnDone.Size = New System.Drawing.Size(55, 23)
        Me.btnDone.TabIndex = 1
        Me.btnDone.Text = "Done"
        Me.btnDone.UseVisualStyleBackColor = True
        '
        'btnResetTimeEnd
        '
        Me.btnResetTimeEnd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnResetTimeEnd.Location = New System.Drawing.Point(260, 0)
        Me.btnResetTimeEnd.Name = "btnResetTimeEnd"
        Me.btnResetTimeEnd.Size = New System.Drawing.Size(49, 23)
        Me.btnResetTimeEnd.TabIndex = 1
        Me.btnResetTimeEnd.Text = "Reset"
        Me.btnResetTimeEnd.UseVisualStyleBackColor = True
        '
        'btnResetTimeStart
        '
        Me.btnResetTimeStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnResetTimeStart.Location = New System.Drawing.Point(111, 0)
        Me.btnResetTimeStart.Name = "btnResetTimeStart"
        Me.btnResetTimeStart.Size = New System.Drawing.Size(49, 23)
        Me.btnResetTimeStart.TabIndex = 1
        Me.btnResetTimeStart.Text = "Reset"
        Me.btnResetTimeStart.UseVisualStyleBackColor = True
        '
        'dtpEnd
        '
        Me.dtpEnd.CustomFormat = "HH:mm"
        Me.dtpEnd.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpEnd.Location = New System.Drawing.Point(192, 2)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.ShowUpDown = True
        Me.dtpEnd.Size = New System.Drawing.Size(65, 20)
        Me.dtpEnd.TabIndex = 1
        '
        'lbTo
        '
        Me.lbTo.AutoSize = True
        Me.lbTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbTo.Location = New System.Drawing.Point(164, 5)
        Me.lbTo.Name = "lbTo"
        Me.lbTo.Size = New System.Drawing.Size(27, 16)
        Me.lbTo.TabIndex = 2
        Me.lbTo.Text = "To"
        '
        'dtpStart
        '
        Me.dtpStart.CustomFormat = "HH:mm"
        Me.dtpStart.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpStart.Location = New System.Drawing.Point(43, 2)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.ShowUpDown = True
        Me.dtpStart.Size = New System.Drawing.Size(65, 20)
        Me.dtpStart.TabIndex = 1
        '
        'lbPeriod
        '
        Me.lbPeriod.AutoSize = True
        Me.lbPeriod.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbPeriod.Location = New System.Drawing.Point(3, 5)
        Me.lbPeriod.Name = "lbPeriod"
        Me.lbPeriod.Size = New System.Drawing.Size(54, 16)
        Me.lbPeriod.TabIndex = 0
        Me.lbPeriod.Text = "Period"
        '
        'pnlPage
        '
        Me.pnlPage.Controls.Add(Me.btnLastPage)
        Me.pnlPage.Controls.Add(Me.btnNextPage)
        Me.pnlPage.Controls.Add(Me.btnFirstPage)
        Me.pnlPage.Controls.Add(Me.btnPrevPage)
        Me.pnlPage.Controls.Add(Me.btnSearch)
        Me.pnlPage.Controls.Add(Me.lbPage)
        Me.pnlPage.Controls.Add(Me.txtSearchPage)
        Me.pnlPage.Location = New System.Drawing.Point(3, 112)
        Me.pnlPage.Name = "pnlPage"
        Me.pnlPage.Size = New System.Drawing.Size(354, 23)
        Me.pnlPage.TabIndex = 12
        '
        'btnLastPage
        '
        Me.btnLastPage.BackColor = System.Drawing.SystemColors.Control
        Me.btnLastPage.Enabled = False
        Me.btnLastPage.Location = New System.Drawing.Point(101, 0)
        Me.btnLastPage.Name = "btnLastPage"
        Me.btnLastPage.Size = New System.Drawing.Size(31, 23)
        Me.btnLastPage.TabIndex = 13
        Me.btnLastPage.Text = ">>"
        Me.btnLastPage.UseVisualStyleBackColor = False
        '
        'btnNextPage
        '
        Me.btnNextPage.BackColor = System.Drawing.SystemColors.Control
        Me.btnNextPage.Enabled = False
        Me.btnNextPage.Location = New System.Drawing.Point(68, 0)
        Me.btnNextPage.Name = "btnNextPage"
        Me.btnNextPage.Size = New System.Drawing.Size(31, 23)
        Me.btnNextPage.TabIndex = 12
        Me.btnNextPage.Text = ">"
        Me.btnNextPage.UseVisualStyleBackColor = False
        '
        'btnFirstPage
        '
        Me.btnFirstPage.BackColor = System.Drawing.SystemColors.Control
        Me.btnFirstPage.Location = New System.Drawing.Point(2, 0)
        Me.btnFirstPage.Name = "btnFirstPage"
        Me.btnFirstPage.Size = New System.Drawing.Size(31, 23)
        Me.btnFirstPage.TabIndex = 11
        Me.btnFirstPage.Text = "<<"
        Me.btnFirstPage.UseVisualStyleBackColor = False
        '
        'btnPrevPage
        '
        Me.btnPrevPage.BackColor = System.Drawing.SystemColors.Control
        Me.btnPrevPage.Location = New System.Drawing.Point(35, 0)
        Me.btnPrevPage.Name = "btnPrevPage"
        Me.btnPrevPage.Size = New System.Drawing.Size(31, 23)
        Me.btnPrevPage.TabIndex = 10
        Me.btnPrevPage.Text = "<"
        Me.btnPrevPage.UseVisualStyleBackColor = False
        '
        'btnSearch
        '
        Me.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSearch.Location = New System.Drawing.Point(181, 0)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(46, 23)
        Me.btnSearch.TabIndex = 1
        Me.btnSearch.Text = "Go To"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'ComboBox_AutoComplete
        '
        Me.ComboBox_AutoComplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_AutoComplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_AutoComplete.FormattingEnabled = True
        Me.ComboBox_AutoComplete.Location = New System.Drawing.Point(0, 3)
        Me.ComboBox_AutoComplete.Name = "ComboBox_AutoComplete"
        Me.ComboBox_AutoComplete.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_AutoComplete.TabIndex = 15
        Me.ComboBox_AutoComplete.Text = "ENTER"
        '
        'lbFullName
        '
        Me.lbFullName.AutoSize = True
        Me.lbFullName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbFullName.ForeColor = System.Drawing.Color.Black
        Me.lbFullName.Location = New System.Drawing.Point(221, 10)
        Me.lbFullName.Name = "lbFullName"
        Me.lbFullName.Size = New System.Drawing.Size(0, 13)
        Me.lbFullName.TabIndex = 19
        '
        'btnDataIn
        '
        Me.btnDataIn.Location = New System.Drawing.Point(282, 3)
        Me.btnDataIn.Name = "btnDataIn"
        Me.btnDataIn.Size = New System.Drawing.Size(75, 23)
        Me.btnDataIn.TabIndex = 20
        Me.btnDataIn.Text = "DataIn"
        Me.btnDataIn.UseVisualStyleBackColor = True
        Me.btnDataIn.Visible = False
        '
        'wcTradeLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnDataIn)
        Me.Controls.Add(Me.lbFullName)
        Me.Controls.Add(Me.ComboBox_AutoComplete)
        Me.Controls.Add(Me.pnlPage)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.pnlPeriod)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "wcTradeLog"
        Me.Size = New System.Drawing.Size(580, 600)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPeriod.ResumeLayout(False)
        Me.pnlPeriod.PerformLayout()
        Me.pnlPage.ResumeLayout(False)
        Me.pnlPage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Assigning a new instance to a WithEvents field detaches Handles-clause handlers from the old
    ''' object and attaches them to the new one, so replacing a control through its field keeps its
    ''' handlers wired.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Docked Fill, so its height is whatever PictureBox1 leaves: at design size, 600 minus 175
    ''' gives 425.
    ''' </summary>
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents txtSearchPage As System.Windows.Forms.TextBox
    Friend WithEvents lbPage As System.Windows.Forms.Label
    ''' <summary>
    ''' At y 69 and 23 pixels high, this panel covers rows 69 to 91, while pnlPage at y 112 covers
    ''' rows 112 to 134, so the two panels do not overlap.
    ''' </summary>
    Friend WithEvents pnlPeriod As System.Windows.Forms.Panel
    Friend WithEvents lbPeriod As System.Windows.Forms.Label
    ''' <summary>
    ''' With the HH:mm custom format and ShowUpDown, the user edits only the time of day. The date
    ''' part of Value is never shown and keeps whatever it was set to.
    ''' </summary>
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents lbTo As System.Windows.Forms.Label
    Friend WithEvents btnResetTimeStart As System.Windows.Forms.Button
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnResetTimeEnd As System.Windows.Forms.Button
    Friend WithEvents btnDone As System.Windows.Forms.Button
    Friend WithEvents pnlPage As System.Windows.Forms.Panel
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnPrevPage As System.Windows.Forms.Button
    Friend WithEvents btnFirstPage As System.Windows.Forms.Button
    ''' <summary>
    ''' Starts with ENTER as its text, and its suggestions come from a custom source rather than
    ''' from its Items list.
    ''' </summary>
    Friend WithEvents ComboBox_AutoComplete As System.Windows.Forms.ComboBox
    Friend WithEvents lbFullName As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts disabled, as does btnNextPage, while the first and previous page buttons start
    ''' enabled.
    ''' </summary>
    Friend WithEvents btnLastPage As System.Windows.Forms.Button
    Friend WithEvents btnNextPage As System.Windows.Forms.Button
    ''' <summary>
    ''' Created hidden, so a user does not see it until Visible is set to True.
    ''' </summary>
    Friend WithEvents btnDataIn As System.Windows.Forms.Button
    ''' <summary>
    ''' Anchored top, bottom and right, so it keeps its 4-pixel gap from the right edge of pnlPeriod
    ''' (538 minus 470 minus 64) when the panel is resized.
    ''' </summary>
    Friend WithEvents btnRefresh As System.Windows.Forms.Button

#Region "Declaration"
    Public oGridGraph As clsGridList.clsGridList

    Dim gDC1 As System.Drawing.Graphics

    Private bKeyDown As Boolean
    Private bLoaded As Boolean
    Private bMouseWheel As Boolean

    Public SymbolListSET As List(Of String)
    Public SymbolListTFEX As List(Of String)
    Private oSymbol As clsSymbol
    Private oItemTrade As clsItemTrade
    Public Pic3Height As Integer

    Private strFeatureIdSet As String
    Private strFeatureIdTfex As String
    Private strUserId As String

    Private dblGetSet As Double
    Private dblGetTfex As Double

#End Region

#Region "Event"
    Public Event Drag As DragEventHandler
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    Public Event ItemChanged As ItemChangedEventHandler
    Public Event LoadComplete As LoadCompleteEventHandler
    Public Event StartGetWs As StartGetWsEventHandler
    Public Event Active As ActiveEventHandler
    Public Event OpenWith As OpenWithEventHandler
    Public Event MouseOverColumn As MouseOverColumnEventHandler
    Public Event MouseLeaveColumn As MouseLeaveColumnEventHandler
    Public Event SendStartEndTime As SendStartEndTimeEventHandler
    Public Event GetParameter As GetParameterEventHandler
#End Region

#Region "Property"

    Private m_DisplayVolume As Boolean

    Private m_StartTime As String
    Private m_EndTime As String

    Private bDisplayBuySell As Boolean

    Private m_BgTextBoxColor As System.Drawing.Color
    Private m_FontTextBoxColor As System.Drawing.Color

#End Region

End Class
