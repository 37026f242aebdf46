' Builds a user control whose surface is a picture box filling the whole 834×564 area. Over it sit
' a hidden flat autocomplete combo box, two buttons and a red picture box, and the control also
' holds an inactive balloon tooltip and a timer enabled at a 1 ms interval. It declares the fields
' the rest of the class reads and writes: symbol lists, dictionaries keyed by symbol string,
' display colours and flags, two web-service client instances, a 9-entry column header table and
' twenty earlier bid and offer volumes. InitializeComponent must run before any child control
' field is used, because each one starts as Nothing.
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base UserControl dispose even if disposing the container throws.
        Try
            ' components is Nothing when InitializeComponent never ran, and disposing is False on
            ' a finalizer call, where managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposes ToolTip1 and Timer1, which were created with this container; the child
                ' controls themselves are disposed through the Controls collection by the base
                ' Control.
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
        Me.pbOpenPriceDialog.Location = New System.Drawing.Point(289, 402)
        Me.pbOpenPriceDialog.Name = "pbOpenPriceDialog"
        Me.pbOpenPriceDialog.Size = New System.Drawing.Size(243, 68)
        Me.pbOpenPriceDialog.TabIndex = 5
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
    ''' Docked to Fill at the control's full size and added to Controls last, so it sits beneath
    ''' every other child in the z-order.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Created with Active False, so it shows no tip until Active is set True; with ShowAlways it
    ''' can show even when its form is not the active one.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Hidden, and with a CustomSource it suggests only strings placed in its
    ''' AutoCompleteCustomSource.
    ''' </summary>
    Friend WithEvents ComboBox_AutoComplete As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Enabled with Interval 1, so Tick fires on the UI thread as soon as the message loop runs,
    ''' paced by the system timer's real resolution rather than every millisecond.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnSSNew As System.Windows.Forms.Button
    Friend WithEvents btnOldSS As System.Windows.Forms.Button
    ''' <summary>
    ''' Added to Controls first, so it draws above PictureBox1 and both buttons.
    ''' </summary>
    Friend WithEvents pbOpenPriceDialog As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Both start as Nothing; assigning another instance to a WithEvents field moves its event
    ''' handlers to that instance.
    ''' </summary>
    Public WithEvents oGridListOpenPrice As StockGridList
    Public WithEvents oGridList As StockGridList

#Region "Constant"
    ''' <summary>
    ''' Like every Boolean field in this class, starts False.
    ''' </summary>
    Private FlagGetWs As Boolean
    Private bIsFirstLoad As Boolean
    Private bIsKeyDown As Boolean
    Private bIsMouseWheel As Boolean
#End Region

    ''' <summary>
    ''' Nothing until assigned, as are dictIPO, dictClassId, dictMarketId and the other lists
    ''' declared without New.
    ''' </summary>
    Public SymbolListTfex As List(Of String)
    Public SymbolListSet As List(Of String)
    Public arrSign As List(Of String)
    Public arrRightBenefit As List(Of String)

    ''' <summary>
    ''' Two separate instances are created with the control, so the events of each can be handled
    ''' apart.
    ''' </summary>
    Private WithEvents ws As New wsRef.Service
    Private WithEvents wsDesc As New wsRef.Service
    Public bLoaded As Boolean

    ''' <summary>
    ''' With an upper bound of 8, each array has 9 slots, indexes 0 to 8, matching the 9 entries of
    ''' arrColTName, where index 0 is blank and 1 to 8 are the column titles.
    ''' </summary>
    Private arrTextColumn(8) As String
    Private arrMinWidthColumn(8) As Double
    Private arrColTName() As String = {"", "Symbol", "Last", "Chg", "%Chg", "BidVol", "Bid", "Off", "OffVol"}

    Private gDC As Graphics
    Public o3BBO As cls3BBO
    ''' <summary>Each of the 8 columns' share of the box's width, in percent.</summary>
    Private dblColWidth As Double = 100 / 8
    Public dictIPO As Dictionary(Of String, Single)
    ''' <summary>
    ''' Starts empty, unlike dictIPO, which stays Nothing until assigned.
    ''' </summary>
    Public dictETFFunds As New Dictionary(Of String, String)
    Dim oEncryptDecrypt As New EncryptCharacter

#Region "Variable for 3BBO AutoAdjustColumn AutoComplete"
    ''' <summary>
    ''' Created empty with the control, as are dictDisplayATOATC, dictDisplayMP and
    ''' dictDisplayPOPCTfex.
    ''' </summary>
    Dim dictDisplayPOPC As New Dictionary(Of String, String)
    Dim dictDisplayATOATC As New Dictionary(Of String, clsItemATOATCMP)
    Dim dictDisplayMP As New Dictionary(Of String, clsItemATOATCMP)
    Dim dictClassId As Dictionary(Of String, String)
    Dim dictMarketId As Dictionary(Of String, String)
    Dim strCurMarketStatus As String
    Dim dictDisplayPOPCTfex As New Dictionary(Of String, String)

#End Region

    ' The time (ms) a changed bid or offer volume keeps its flash colour, as 015's FlashActive.
    Private timeFlashActive As Integer = 500

#Region "Property"
    Public oGraphList As StockGridList

    Private strMaxPoTimeStamp As String
    Private m_Flash As Boolean
    Private m_SymbolList As String
    Private m_DisplayVolume As Boolean
    Private m_AutoComplete As Boolean
    Private m_ToolTip As Boolean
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
#End Region

    Private bDisplayBuySell As Boolean
    Private strTimeOfServer As String
    Private oPOBgColor As Color
    Private bDisplayPOVol As Boolean
    Private bDisplayPoTime As Boolean
    Private ePOVolAccVolStyle As enumPOVolAccVol
    Private oPremiumOrderBookState As enumPremiumOrderBookState
    Public dictCheckIsOpenStatus As New Dictionary(Of String, String)

    ''' <summary>
    ''' Nothing until assigned.
    ''' </summary>
    Private oTimeDisplayHilightPOSET As List(Of clsItemATOATCMP)

#Region "Property declaration for IsValid update"
    Private m_FlashBidOffVol As Boolean
    Private m_BidOffVolUpColor As Color
    Private m_BidOffVolDownColor As Color

    Private strUnderlyingId As String
    Private strInstrumentTypeId As String

    Private strDisplayUnderlyingId As String

#End Region
#Region "Declare variable used in RefreshTbb(Drawing)"
    Private brFontHeadColor As SolidBrush
    Private brDownColor As SolidBrush
    Private brUpColor As SolidBrush
    Private oMsg As New TorneRel.Libraries.BroadcastMsg.Message
    Public oListOfSymbolDR As List(Of String)
    Public oListOfSymbolDRx As List(Of String)
#End Region

#Region "[Clean] Update Bid Vol. Off.Vol"
    'SET
    Private oldBidVolSET1 As Double
    Private oldBidVolSET2 As Double
    Private oldBidVolSET3 As Double
    Private oldBidVolSET4 As Double
    Private oldBidVolSET5 As Double
    Private oldOffVolSET1 As Double
    Private oldOffVolSET2 As Double
    Private oldOffVolSET3 As Double
    Private oldOffVolSET4 As Double
    Private oldOffVolSET5 As Double

    ''' <summary>
    ''' TFEX counterparts of the SET fields above, five per side; all twenty Double values start at
    ''' 0.
    ''' </summary>
    Private oldBidVolTFEX1 As Double
    Private oldBidVolTFEX2 As Double
    Private oldBidVolTFEX3 As Double
    Private oldBidVolTFEX4 As Double
    Private oldBidVolTFEX5 As Double
    Private oldOffVolTFEX1 As Double
    Private oldOffVolTFEX2 As Double
    Private oldOffVolTFEX3 As Double
    Private oldOffVolTFEX4 As Double
    Private oldOffVolTFEX5 As Double

    ''' <summary>
    ''' Holds Color.Empty until assigned.
    ''' </summary>
    Dim colorBidOffVol As Color

#End Region

#Region "[Clean] Event and Property"
    ''' <summary>
    ''' Each event has its own delegate type; raising one with no subscriber does nothing.
    ''' </summary>
    Public Event ClickOpenLinkUrl As ClickOpenLinkUrlEventHandler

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

#End Region
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a thread-pool thread unless SynchronizingObject is
    ''' set, so code it runs must marshal to the UI thread before touching pbOpenPriceDialog or any
    ''' other control.
    ''' </summary>
    Private tmHideOpenPriceDialog As System.Timers.Timer
    ''' <summary>
    ''' A Windows Forms timer, so its Tick runs on the UI thread and may touch controls directly.
    ''' </summary>
    Private tmInitialOpenPriceDialog As System.Windows.Forms.Timer
End Class
