' Holds the designer-built layout and the shared state of a user control. A picture box fills the
' whole 834 by 564 surface, and a hidden autocomplete combo box, two buttons, a red picture box
' and a timer sit above it. InitializeComponent alone creates the Friend WithEvents controls and
' adds them to Controls, so it must run before any of them is touched. Two properties forward to
' dictionaries in the shared mdlFunction module, so every instance sees the same data, and each
' keeps only the first non-null value assigned. The other fields hold colours, fonts, lookups,
' timers and the last seen bid and offer volumes per level for each market.
Imports System.Windows.Forms.Control
Imports Newtonsoft.Json
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.StockGridView
Imports System.Timers
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class is still disposed even if disposing the container
        ' throws.
        Try
            ' components owns Timer1 and ToolTip1, which were created with it as their container;
            ' it is released only on an explicit Dispose, where disposing is True.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboBox_AutoComplete = New System.Windows.Forms.ComboBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnSSNew = New System.Windows.Forms.Button()
        Me.btnOldSS = New System.Windows.Forms.Button()
        Me.pbOpenPriceDialog = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbOpenPriceDialog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(834, 564)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ToolTip1
        '
        Me.ToolTip1.Active = False
        Me.ToolTip1.AutomaticDelay = 1000
        Me.ToolTip1.AutoPopDelay = 5000
        Me.ToolTip1.BackColor = System.Drawing.Color.White
        Me.ToolTip1.ForeColor = System.Drawing.Color.DarkBlue
        Me.ToolTip1.InitialDelay = 100
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.StripAmpersands = True
        Me.ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTip1.ToolTipTitle = "Info guide"
        Me.ToolTip1.UseAnimation = False
        Me.ToolTip1.UseFading = False
        '
        'ComboBox_AutoComplete
        '
        Me.ComboBox_AutoComplete.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.ComboBox_AutoComplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_AutoComplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_AutoComplete.FormattingEnabled = True
        Me.ComboBox_AutoComplete.Location = New System.Drawing.Point(411, 42)
        Me.ComboBox_AutoComplete.Name = "ComboBox_AutoComplete"
        Me.ComboBox_AutoComplete.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_AutoComplete.TabIndex = 1
        Me.ComboBox_AutoComplete.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1
        '
        'btnSSNew
        '
        Me.btnSSNew.Location = New System.Drawing.Point(517, 295)
        Me.btnSSNew.Name = "btnSSNew"
        Me.btnSSNew.Size = New System.Drawing.Size(125, 23)
        Me.btnSSNew.TabIndex = 2
        Me.btnSSNew.Text = "New Msg : SS"
        Me.btnSSNew.UseVisualStyleBackColor = True
        '
        'btnOldSS
        '
        Me.btnOldSS.Location = New System.Drawing.Point(648, 295)
        Me.btnOldSS.Name = "btnOldSS"
        Me.btnOldSS.Size = New System.Drawing.Size(125, 23)
        Me.btnOldSS.TabIndex = 3
        Me.btnOldSS.Text = "Old Msg : SS"
        Me.btnOldSS.UseVisualStyleBackColor = True
        '
        'pbOpenPriceDialog
        '
        Me.pbOpenPriceDialog.BackColor = System.Drawing.Color.Red
        Me.pbOpenPriceDialog.Location = New System.Drawing.Point(446, 361)
        Me.pbOpenPriceDialog.Name = "pbOpenPriceDialog"
        Me.pbOpenPriceDialog.Size = New System.Drawing.Size(243, 68)
        Me.pbOpenPriceDialog.TabIndex = 4
        Me.pbOpenPriceDialog.TabStop = False
        '
        'wcThreeBBO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pbOpenPriceDialog)
        Me.Controls.Add(Me.btnOldSS)
        Me.Controls.Add(Me.btnSSNew)
        Me.Controls.Add(Me.ComboBox_AutoComplete)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "wcThreeBBO"
        Me.Size = New System.Drawing.Size(834, 564)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbOpenPriceDialog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Docked to Fill and added to Controls last, so it sits at the back of the z-order and the
    ''' other controls draw on top of it.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Active is False, so no tip appears until something sets it to True.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Hidden by default; with CustomSource, suggestions come only from the combo box's
    ''' AutoCompleteCustomSource collection.
    ''' </summary>
    Friend WithEvents ComboBox_AutoComplete As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Enabled from construction with a 1 ms interval, so its Tick fires as often as the UI message
    ''' loop allows, which is coarser than 1 ms in practice.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnSSNew As System.Windows.Forms.Button
    Friend WithEvents btnOldSS As System.Windows.Forms.Button
    Friend WithEvents pbOpenPriceDialog As System.Windows.Forms.PictureBox

    Public dictCheckIsOpenStatus As New Dictionary(Of String, String)

    Public WithEvents oGridListOpenPrice As Libraries.StockGridView.StockGridList
    Public WithEvents oGridList As Libraries.StockGridView.StockGridList
    Public oGraphList As Libraries.StockGridView.StockGridList
    ''' <summary>
    ''' ws and wsDesc are separate proxy instances, so their calls and WithEvents handlers run
    ''' independently of each other.
    ''' </summary>
    Private WithEvents ws As New Libraries.WebService.wsRef.Service
    Private WithEvents wsDesc As New Libraries.WebService.wsRef.Service
    Public bLoaded As Boolean
    Private FlagGetWs As Boolean
    Private bIsFirstLoad As Boolean
    Private bIsKeyDown As Boolean
    Private bIsMouseWheel As Boolean


    ''Used for Insert SymbolList into combobox item.
    Public SymbolListTfex As List(Of String)
    Public SymbolListSet As List(Of String)

    Public arrSign As List(Of String)
    Public arrRightBenefit As List(Of String)
    ''' <summary>
    ''' A VB bound of 4 gives five slots, indexes 0 to 4, which match the five entries of
    ''' arrColTName and arrColTNameBid.
    ''' </summary>
    Dim arrTextColumn(4) As String ''store text of Header column
    Dim arrMinWidthColumn(4) As Double
    ''' <summary>
    ''' Index 0 is blank, so the named columns take indexes 1 to 4, the same four columns that
    ''' dblColWidth divides the width among.
    ''' </summary>
    Dim arrColTName() As String = {"", "Symbol", "Last", "Chg", "%Chg"} ''store string of Column Name
    ''' <summary>
    ''' Same layout as arrColTName: a blank at index 0, then four bid and offer column names.
    ''' </summary>
    Dim arrColTNameBid() As String = {"", "BidVol", "Bid", "Off", "OffVol"}
    Private gDC As Graphics


    Public o3BBO As cls3BBO

    ''' <summary>Each of the 4 columns' share of the box's width, in percent.</summary>
    Private dblColWidth As Double = 100 / 4
    Public dictIPO As Dictionary(Of String, Single)
    Public dictETFFunds As New Dictionary(Of String, String)
    Private oEncryptDecrypt As New Libraries.EncryptCharacter.EncryptCharacter
    Private dictDisplayPOPC As New Dictionary(Of String, String)
    Private dictDisplayATOATC As New Dictionary(Of String, clsItemATOATCMP)
    Private dictDisplayMP As New Dictionary(Of String, clsItemATOATCMP)
    Private dictClassId As Dictionary(Of String, String)
    Private dictMarketId As Dictionary(Of String, String)
    Private strCurMarketStatus As String
    Private dictDisplayPOPCTfex As New Dictionary(Of String, String)
    ' The time (ms) a changed bid or offer volume keeps its flash colour, as 015's FlashActive.
    Private timeFlashActive As Integer = 500

    ''Event that will be passed to 3BBO Manager
    Public Event Activated As ActivatedEventHandler
    Public Event GetDateTimeServer As GetDateTimeServerEventHandler
    Public Event GetUnderLying As GetUnderLyingEventHandler
    Public Event StartGetWs As StartGetWsEventHandler
    Public Event DoubleClickColumn As DoubleClickColumnEventHandler
    Public Event LoadComplete As LoadCompleteEventHandler
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    Public Event ItemChange As ItemChangeEventHandler
    Public Event Drag As DragEventHandler
    Public Event GetParameter As GetParameterEventHandler
    Public Event OpenWith As OpenWithEventHandler
    Public Event MouseOverColumn As MouseOverColumnEventHandler
    Public Event MouseLeaveColumn As MouseLeaveColumnEventHandler
    Public Event SendBidOff As SendBidOffEventHandler
    Public Event OpenBidOffPVol As OpenBidOffPVolEventHandler
    Public Event TextFormChange As TextFormChangeEventHandler
    Public Event UpdateMarketStatusSET As UpdateMarketStatusSETEventHandler

    ''' <summary>
    ''' Getter and setter both use mdlFunction.dictMarketStatusSET, so all instances share one
    ''' dictionary, and the getter returns Nothing until a value is set.
    ''' </summary>
    Public Property MarketStatusSET() As Dictionary(Of String, String)
        Get
            Return mdlFunction.dictMarketStatusSET
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            ' Only the first non-null assignment is stored. Later assignments, and any Nothing,
            ' are ignored, so the shared dictionary cannot be replaced through this property.
            If mdlFunction.dictMarketStatusSET Is Nothing AndAlso value IsNot Nothing Then
                mdlFunction.dictMarketStatusSET = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same first-wins rule as MarketStatusSET, but on mdlFunction.dictFlagDesc.
    ''' </summary>
    Public Property FlagDesc() As Dictionary(Of String, String)
        Get
            Return mdlFunction.dictFlagDesc
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            If mdlFunction.dictFlagDesc Is Nothing AndAlso value IsNot Nothing Then
                mdlFunction.dictFlagDesc = value
            End If
        End Set
    End Property

    Private m_Flash As Boolean

    Private m_SymbolList As String
    Private m_DisplayVolume As Boolean
    Private m_AutoComplete As Boolean
    Private m_ToolTip As Boolean


    Private strMaxPoTimeStamp As String

    Private m_KeyAuth As String
    Private m_URL As String
    Private m_BgColor As Color
    Private m_GridColor As Color
    Private m_FontName As String
    Private m_FontSize As Integer
    Private m_UpColor As Color
    Private m_NoChgColor As Color
    Private m_DownColor As Color
    Private m_CeilingColor As Color
    Private m_FloorColor As Color
    Private m_PoColor As Color
    Private m_FlashColor As Color
    Private m_PrevColor As Color
    Private m_BgLinkColor As Color
    Private m_VolumeColor As Color
    Private m_ValueColor As Color
    Private m_DateTimeColor As Color
    Private m_BuyColor As Color
    Private m_SellColor As Color
    Private m_PremiumColor As Color
    Private m_NormalColor As Color

    Private m_BidOfferType As enumBidOfferType

    Private m_HeaderBgColor As Color
    Private m_SubHeaderBgColor As Color
    Private m_FontHeaderColor As Color
    Private m_Parameter As Integer

    Private bDisplayBuySell As Boolean
    Private strTimeOfServer As String
    Private oPOBgColor As Color
    Private bDisplayPOVol As Boolean
    Private bDisplayPoTime As Boolean
    Private ePOVolAccVolStyle As enumPOVolAccVol

    Private oPremiumOrderBookState As enumPremiumOrderBookState
    Private oTimeDisplayHilightPOSET As List(Of clsItemATOATCMP)

    Private m_FlashBidOffVol As Boolean
    Private m_BidOffVolUpColor As Color
    Private m_BidOffVolDownColor As Color

    Private strUnderlyingId As String
    Private strInstrumentTypeId As String
    Private strDisplayUnderlyingId As String

    Private brFontHeadColor As SolidBrush
    Private brDownColor As SolidBrush
    Private brUpColor As SolidBrush

    Public oListOfSymbolDRx As List(Of String)
    Public oListOfSymbolDR As List(Of String)
    Private oMsg As New Libraries.BroadcastMsg.Message

    ''Add Update color Flash BidVol,OffVol On May 10, 2013
    Private oldBidVolSET1 As Double
    ''' <summary>
    ''' Levels 2 to 5 follow level 1, one field per level rather than an array, so any code reading
    ''' them must name each level explicitly.
    ''' </summary>
    Private oldBidVolSET2 As Double
    Private oldBidVolSET3 As Double
    Private oldBidVolSET4 As Double
    Private oldBidVolSET5 As Double

    ''' <summary>
    ''' Offer-side counterparts of the five SET bid levels above.
    ''' </summary>
    Private oldOffVolSET1 As Double
    Private oldOffVolSET2 As Double
    Private oldOffVolSET3 As Double
    Private oldOffVolSET4 As Double
    Private oldOffVolSET5 As Double

    ' Bid/Off TFEX , Add On 06/09/2017
    Private oldBidVolTFEX1 As Double
    Private oldBidVolTFEX2 As Double
    Private oldBidVolTFEX3 As Double
    Private oldBidVolTFEX4 As Double
    Private oldBidVolTFEX5 As Double

    ''' <summary>
    ''' Offer-side counterparts of the five TFEX bid levels above.
    ''' </summary>
    Private oldOffVolTFEX1 As Double
    Private oldOffVolTFEX2 As Double
    Private oldOffVolTFEX3 As Double
    Private oldOffVolTFEX4 As Double
    Private oldOffVolTFEX5 As Double

    ''' <summary>
    ''' SET bid levels 6 to 10 extend the set above to ten levels, while TFEX keeps five.
    ''' </summary>
    Private oldBidVolSET6 As Double
    Private oldBidVolSET7 As Double
    Private oldBidVolSET8 As Double
    Private oldBidVolSET9 As Double
    Private oldBidVolSET10 As Double

    ''' <summary>
    ''' Offer-side counterparts of SET levels 6 to 10.
    ''' </summary>
    Private oldOffVolSET6 As Double
    Private oldOffVolSET7 As Double
    Private oldOffVolSET8 As Double
    Private oldOffVolSET9 As Double
    Private oldOffVolSET10 As Double

    Private colorBidOffVol As Color

    ''Add for clear PO backgrondcolor PO update no change/// 07/07/2014
    Private WithEvents tmClearPoBgColor As System.Windows.Forms.Timer

    ''' <summary>
    ''' Unlike the two Windows Forms timers, a System.Timers.Timer raises Elapsed on a thread-pool
    ''' thread unless SynchronizingObject is set. Any handler that touches controls must therefore
    ''' marshal back to the UI thread.
    ''' </summary>
    Private tmHideOpenPriceDialog As System.Timers.Timer
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, so its handler can touch controls directly.
    ''' </summary>
    Private tmInitialOpenPriceDialog As System.Windows.Forms.Timer

    ' Add column
    Private bDisplayRowUnderlyingExchange As Boolean

End Class
