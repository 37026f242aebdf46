' A designer-generated partial of a Windows Forms UserControl that builds a scan screen: a toolbar
' panel docked at the top over a black picture box that fills the rest. The toolbar holds a
' condition button, filter labels, a profile combo box, a scan button, a right-aligned ranking
' button and a status label. Alongside the layout, the class declares fields for conditions,
' configurations, a stock grid, colours and two web service proxies. It also declares many public
' events, so the hosting application can react to this control through them.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.EncryptCharacter

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class wcTotalScan
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components is never assigned in InitializeComponent, so this Nothing check is what keeps
        ' Dispose from throwing; managed cleanup runs only when disposing is True.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base dispose runs last, on both the disposing and finalizer paths.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlTopMenu = New System.Windows.Forms.Panel()
        Me.tsTopMenu = New System.Windows.Forms.ToolStrip()
        Me.tsbtnCondition = New System.Windows.Forms.ToolStripButton()
        Me.tsSeparatorBeforetsbtnCondition = New System.Windows.Forms.ToolStripSeparator()
        Me.tslblFilter = New System.Windows.Forms.ToolStripLabel()
        Me.tslblCondition = New System.Windows.Forms.ToolStripLabel()
        Me.tsSeparatorBeforetsbtnRemove = New System.Windows.Forms.ToolStripSeparator()
        Me.tscmbProfile = New System.Windows.Forms.ToolStripComboBox()
        Me.tsSeparatorBeforetslblFilter = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbtnLoad = New System.Windows.Forms.ToolStripButton()
        Me.tsSeparatorAftertsbtnLoad = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSmartRanking = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblBlank = New System.Windows.Forms.ToolStripLabel()
        Me.lblResult = New System.Windows.Forms.ToolStripLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pnlTopMenu.SuspendLayout()
        Me.tsTopMenu.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTopMenu
        '
        Me.pnlTopMenu.Controls.Add(Me.tsTopMenu)
        Me.pnlTopMenu.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.pnlTopMenu.Name = "pnlTopMenu"
        Me.pnlTopMenu.Size = New System.Drawing.Size(890, 25)
        Me.pnlTopMenu.TabIndex = 1
        '
        'tsTopMenu
        '
        Me.tsTopMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbtnCondition, Me.tsSeparatorBeforetsbtnCondition, Me.tslblFilter, Me.tslblCondition, Me.tsSeparatorBeforetsbtnRemove, Me.tscmbProfile, Me.tsSeparatorBeforetslblFilter, Me.tsbtnLoad, Me.tsSeparatorAftertsbtnLoad, Me.tsbSmartRanking, Me.ToolStripSeparator1, Me.lblBlank, Me.lblResult})
        Me.tsTopMenu.Location = New System.Drawing.Point(0, 0)
        Me.tsTopMenu.Name = "tsTopMenu"
        Me.tsTopMenu.Size = New System.Drawing.Size(890, 25)
        Me.tsTopMenu.TabIndex = 3
        '
        'tsbtnCondition
        '
        Me.tsbtnCondition.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsbtnCondition.Image = My.Resources.Resources.Extract1
        Me.tsbtnCondition.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnCondition.Name = "tsbtnCondition"
        Me.tsbtnCondition.Size = New System.Drawing.Size(101, 22)
        Me.tsbtnCondition.Text = "  Condition...  "
        Me.tsbtnCondition.ToolTipText = "Create your conditions."
        '
        'tsSeparatorBeforetsbtnCondition
        '
        Me.tsSeparatorBeforetsbtnCondition.Name = "tsSeparatorBeforetsbtnCondition"
        Me.tsSeparatorBeforetsbtnCondition.Size = New System.Drawing.Size(6, 25)
        '
        'tslblFilter
        '
        Me.tslblFilter.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tslblFilter.Name = "tslblFilter"
        Me.tslblFilter.Size = New System.Drawing.Size(42, 22)
        Me.tslblFilter.Text = "Filter :"
        '
        'tslblCondition
        '
        Me.tslblCondition.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.tslblCondition.Name = "tslblCondition"
        Me.tslblCondition.Size = New System.Drawing.Size(90, 22)
        Me.tslblCondition.Text = "[ ALL MARKET ]"
        '
        'tsSeparatorBeforetsbtnRemove
        '
        Me.tsSeparatorBeforetsbtnRemove.Name = "tsSeparatorBeforetsbtnRemove"
        Me.tsSeparatorBeforetsbtnRemove.Size = New System.Drawing.Size(6, 25)
        '
        'tscmbProfile
        '
        Me.tscmbProfile.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.tscmbProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tscmbProfile.MaxLength = 30
        Me.tscmbProfile.Name = "tscmbProfile"
        Me.tscmbProfile.Size = New System.Drawing.Size(230, 25)
        '
        'tsSeparatorBeforetslblFilter
        '
        Me.tsSeparatorBeforetslblFilter.Name = "tsSeparatorBeforetslblFilter"
        Me.tsSeparatorBeforetslblFilter.Size = New System.Drawing.Size(6, 25)
        '
        'tsbtnLoad
        '
        Me.tsbtnLoad.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsbtnLoad.Image = My.Resources.Resources.ZoomHS1
        Me.tsbtnLoad.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbtnLoad.Name = "tsbtnLoad"
        Me.tsbtnLoad.Size = New System.Drawing.Size(54, 22)
        Me.tsbtnLoad.Text = "Scan"
        '
        'tsSeparatorAftertsbtnLoad
        '
        Me.tsSeparatorAftertsbtnLoad.Name = "tsSeparatorAftertsbtnLoad"
        Me.tsSeparatorAftertsbtnLoad.Size = New System.Drawing.Size(6, 25)
        '
        'tsbSmartRanking
        '
        Me.tsbSmartRanking.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbSmartRanking.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.tsbSmartRanking.Image = My.Resources.Resources.sort_decrease
        Me.tsbSmartRanking.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSmartRanking.Name = "tsbSmartRanking"
        Me.tsbSmartRanking.Size = New System.Drawing.Size(111, 22)
        Me.tsbSmartRanking.Text = "Smart Ranking"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'lblBlank
        '
        Me.lblBlank.AutoSize = False
        Me.lblBlank.Name = "lblBlank"
        Me.lblBlank.Size = New System.Drawing.Size(50, 22)
        '
        'lblResult
        '
        Me.lblResult.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(74, 22)
        Me.lblResult.Text = "Please wait..."
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 25)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(890, 454)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'wcTotalScan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.pnlTopMenu)
        Me.Name = "wcTotalScan"
        Me.Size = New System.Drawing.Size(890, 479)
        Me.pnlTopMenu.ResumeLayout(False)
        Me.pnlTopMenu.PerformLayout()
        Me.tsTopMenu.ResumeLayout(False)
        Me.tsTopMenu.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' PictureBox1 is added to Controls before pnlTopMenu, so the panel is docked first and takes
    ''' the top 25 pixels; the picture then fills the remaining 479 - 25 = 454 pixels from Y = 25.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlTopMenu As System.Windows.Forms.Panel
    Friend WithEvents tsTopMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbtnCondition As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSeparatorBeforetsbtnCondition As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsSeparatorBeforetsbtnRemove As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' DropDownList style lets the user pick only existing profile entries, not type new ones.
    ''' </summary>
    Friend WithEvents tscmbProfile As System.Windows.Forms.ToolStripComboBox
    ''' <summary>
    ''' Starts as "[ ALL MARKET ]" in dark blue until another condition is shown.
    ''' </summary>
    Friend WithEvents tslblCondition As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tslblFilter As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsSeparatorBeforetslblFilter As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnLoad As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsSeparatorAftertsbtnLoad As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Right alignment places this button and ToolStripSeparator1 from the toolbar's right edge,
    ''' apart from the left-aligned items.
    ''' </summary>
    Friend WithEvents tsbSmartRanking As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Shows "Please wait..." from construction until other code changes it.
    ''' </summary>
    Friend WithEvents lblResult As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' AutoSize is off, so this empty label stays a fixed 50-pixel spacer in front of lblResult.
    ''' </summary>
    Friend WithEvents lblBlank As System.Windows.Forms.ToolStripLabel

#Region " Declare Variables "

    Private oMsg As TorneRel.Libraries.BroadcastMsg.Message
    Public bLoaded As Boolean
    Public oConditions As clsConditions
    Public oConfigurations As clsConfigurations
    'TOPMENU
    Public oDisplays As List(Of String)
    Public oSavePeriod As List(Of String)
    ''' <summary>
    ''' Both dictionaries map a String key to an Integer and stay Nothing until assigned.
    ''' </summary>
    Private dictIndustry As Dictionary(Of String, Integer), dictSector As Dictionary(Of String, Integer) 'Danh sách các sectors, industry.

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to the grid's events, and they rebind whenever a new
    ''' grid is assigned.
    ''' </summary>
    Public WithEvents oGridlist As TorneRel.Libraries.StockGridView.StockGridList
    ''' <summary>
    ''' The array is Nothing until dimensioned, so its length must be set before use.
    ''' </summary>
    Private arrColWidth() As Double

    'Default criteria
    'Cờ kiểm tra xem đang chạy theo trang web hay windows
    'Biến dùng để truyền tham số vào bước scan (do bước scan phải chờ acction ProfileChange hoàn thành)

    'Biến dùng để kiểm tra có cho phép chọn sử dụng Myfavorite hay ko
    'Biến kiểm tra có cho phép sử dụng tham số thứ 4 của profile (dùng cho lợi nhuận của elearning)
    '20200218 - bổ sung delegate funtion SendErrorMsg
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    '20200218 - bỏ sung delegate function Enable loading
    Public Event EnableLoading As EnableLoadingEventHandler
    '20200218 - bỏ sung delegate function Disable loading
    Public Event Disableloading As DisableloadingEventHandler
    ''' <summary>
    ''' Each event uses its own handler delegate type, so a subscriber's method must match that
    ''' delegate's signature.
    ''' </summary>
    Public Event Drag As DragEventHandler
    Public Event Activated As ActivatedEventHandler
    Public Event MouseOverColumn As MouseOverColumnEventHandler
    Public Event OpenWith As OpenWithEventHandler
    Public Event DoubleClickColumn As DoubleClickColumnEventHandler
    Public Event MouseLeaveColumn As MouseLeaveColumnEventHandler
    Public Event StartGetWs As StartGetWsEventHandler
    '20200323 - bỏ sung delegate để thực hiện thay đổi profile nhưng k cần thực hiện scan
    Public Event SelectProfileChange As SelectProfileChangeEventHandler
    '20200415 - bỏ sung delegate để thực hiện load complete
    Public Event LoadComplete As LoadCompleteEventHandler
    '20200527 - bỏ sung delegate item change
    Public Event ItemChange As ItemChangeEventHandler
    '20200610 - bỏ sung delegate mở ranking
    Public Event OpenWithRanking As OpenWithRankingEventHandler
    '20200610 - bỏ sung delegate mở help online
    Public Event OpenHelpOnline As OpenHelpOnlineEventHandler
    Public Event StartInitialFavoriteForDisplayConditionSetting As StartInitialFavoriteForDisplayConditionSettingEventHandler
    Public Event DisplayWindowManageMyFavorite As DisplayWindowManageMyFavoriteEventHandler
    Public Event ReCheckMyFavoriteForGetWebService As ReCheckMyFavoriteForGetWebServiceEventHandler
    '20210417 - Add GetCriteriaCompleted() event when completing Web Service for outside calling
    Public Event GetCriteriaCompleted As GetCriteriaCompletedEventHandler

#End Region

#Region " Public Variables "
    'Authencate

    'Appearance
    ''' <summary>
    ''' Color is a structure, so these fields hold Color.Empty until they are assigned.
    ''' </summary>
    Dim oGridColor As System.Drawing.Color
    ''' <summary>
    ''' Dim at class level gives Private access, so these colours are reachable only inside the
    ''' class.
    ''' </summary>
    Dim oBgColor As System.Drawing.Color, oHeaderBgColor As System.Drawing.Color, oFontHeaderColor As System.Drawing.Color, oSortHeaderBgColor As System.Drawing.Color
    Dim oPrevColor As System.Drawing.Color, oValueColor As System.Drawing.Color
    Dim oFlashColor As System.Drawing.Color

    'Variables
    'SavePeriod
    Private oNormalColor As System.Drawing.Color
    'Get Date Time Server (Microsoft)
    Public Event GetDateTimeServer As GetDateTimeServerEventHandler
    Private arrHeadTableColName() As String

    'Event SetDisplayCriteria gán Criteria được truyền sang cho mainApp để đồng bộ tên (Ghi vào Criteria_Temp.txt)
    Public Event SetDisplayCriteria As SetDisplayCriteriaEventHandler

#End Region

#Region " Events "
    ''' <summary>
    ''' AddCriteria and RemoveCriteria are a public pair for adding and removing criteria.
    ''' </summary>
    Public Event AddCriteria As AddCriteriaEventHandler
    Public Event RemoveCriteria As RemoveCriteriaEventHandler
#End Region

#Region " Subs "

#End Region

#Region " Services "
    ''' <summary>
    ''' Being WithEvents, assigning a new proxy instance here moves any Handles-clause handlers to
    ''' that instance.
    ''' </summary>
    Private WithEvents ws As TorneRel.Libraries.WebService.wsRef.Service '2013/03/06 - TotalScanExtend service.

    ''' <summary>
    ''' A second field of the same proxy type, so its calls and completion events are kept apart
    ''' from ws.
    ''' </summary>
    Private WithEvents wsInformation As TorneRel.Libraries.WebService.wsRef.Service
    '2014/08/06 - get GetIndicator Name

#End Region

#Region " Event Asynchronous "

#End Region

#Region " Functions "

#End Region


#Region " Public Properties "
    'Security
#End Region

End Class
