' Builds a fixed 558 by 556 pixel bid and offer display as a Windows Forms user control and
' declares the state its runtime code works with. InitializeComponent creates every child,
' suspends layout on each panel and on the control, sets positions and sizes, then resumes layout
' so all placement is applied in one pass. A hidden combo box and a name panel share the top row,
' BID and OFFER header panels sit at y 86, and value panels starting at 0.00 sit at y 167. The
' other fields hold a grid list, colors, market lookups and per-level flash holders, and the
' public events let a host subscribe.
#Region "Imports"
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports TorneRel.Libraries.WebService
Imports clsGridList.clsGridList
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.BroadcastMsg
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class wcBidOfferVol
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components can be Nothing because InitializeComponent never assigns it, and it is
        ' released only on an explicit Dispose, not during finalization.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Always runs, so the child controls added to Controls are disposed by the base class even
        ' when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ComboBox_AutoComplete = New System.Windows.Forms.ComboBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblFullName = New System.Windows.Forms.Label()
        Me.pnlFullname = New System.Windows.Forms.Panel()
        Me.pnlBid = New System.Windows.Forms.Panel()
        Me.lblBid = New System.Windows.Forms.Label()
        Me.pnlOff = New System.Windows.Forms.Panel()
        Me.lblOffer = New System.Windows.Forms.Label()
        Me.pnlBid1 = New System.Windows.Forms.Panel()
        Me.lblBid1 = New System.Windows.Forms.Label()
        Me.pnlOff1 = New System.Windows.Forms.Panel()
        Me.lblOff1 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFullname.SuspendLayout()
        Me.pnlBid.SuspendLayout()
        Me.pnlOff.SuspendLayout()
        Me.pnlBid1.SuspendLayout()
        Me.pnlOff1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(558, 556)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ComboBox_AutoComplete
        '
        Me.ComboBox_AutoComplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_AutoComplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_AutoComplete.FormattingEnabled = True
        Me.ComboBox_AutoComplete.Location = New System.Drawing.Point(4, 4)
        Me.ComboBox_AutoComplete.Name = "ComboBox_AutoComplete"
        Me.ComboBox_AutoComplete.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_AutoComplete.TabIndex = 1
        Me.ComboBox_AutoComplete.Visible = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Blue
        Me.PictureBox2.Location = New System.Drawing.Point(4, 312)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(551, 21)
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        '
        'lblFullName
        '
        Me.lblFullName.AutoSize = True
        Me.lblFullName.BackColor = System.Drawing.SystemColors.Control
        Me.lblFullName.Location = New System.Drawing.Point(0, 0)
        Me.lblFullName.Name = "lblFullName"
        Me.lblFullName.Size = New System.Drawing.Size(0, 13)
        Me.lblFullName.TabIndex = 3
        '
        'pnlFullname
        '
        Me.pnlFullname.Controls.Add(Me.lblFullName)
        Me.pnlFullname.Location = New System.Drawing.Point(131, 4)
        Me.pnlFullname.Name = "pnlFullname"
        Me.pnlFullname.Size = New System.Drawing.Size(424, 21)
        Me.pnlFullname.TabIndex = 4
        '
        'pnlBid
        '
        Me.pnlBid.Controls.Add(Me.lblBid)
        Me.pnlBid.Location = New System.Drawing.Point(4, 86)
        Me.pnlBid.Name = "pnlBid"
        Me.pnlBid.Size = New System.Drawing.Size(270, 21)
        Me.pnlBid.TabIndex = 5
        '
        'lblBid
        '
        Me.lblBid.AutoSize = True
        Me.lblBid.Location = New System.Drawing.Point(4, 5)
        Me.lblBid.Name = "lblBid"
        Me.lblBid.Size = New System.Drawing.Size(25, 13)
        Me.lblBid.TabIndex = 0
        Me.lblBid.Text = "BID"
        '
        'pnlOff
        '
        Me.pnlOff.Controls.Add(Me.lblOffer)
        Me.pnlOff.Location = New System.Drawing.Point(280, 86)
        Me.pnlOff.Name = "pnlOff"
        Me.pnlOff.Size = New System.Drawing.Size(275, 21)
        Me.pnlOff.TabIndex = 6
        '
        'lblOffer
        '
        Me.lblOffer.AutoSize = True
        Me.lblOffer.Location = New System.Drawing.Point(4, 5)
        Me.lblOffer.Name = "lblOffer"
        Me.lblOffer.Size = New System.Drawing.Size(42, 13)
        Me.lblOffer.TabIndex = 0
        Me.lblOffer.Text = "OFFER"
        '
        'pnlBid1
        '
        Me.pnlBid1.Controls.Add(Me.lblBid1)
        Me.pnlBid1.Location = New System.Drawing.Point(4, 167)
        Me.pnlBid1.Name = "pnlBid1"
        Me.pnlBid1.Size = New System.Drawing.Size(270, 21)
        Me.pnlBid1.TabIndex = 7
        '
        'lblBid1
        '
        Me.lblBid1.AutoSize = True
        Me.lblBid1.Location = New System.Drawing.Point(4, 5)
        Me.lblBid1.Name = "lblBid1"
        Me.lblBid1.Size = New System.Drawing.Size(28, 13)
        Me.lblBid1.TabIndex = 0
        Me.lblBid1.Text = "0.00"
        '
        'pnlOff1
        '
        Me.pnlOff1.Controls.Add(Me.lblOff1)
        Me.pnlOff1.Location = New System.Drawing.Point(280, 167)
        Me.pnlOff1.Name = "pnlOff1"
        Me.pnlOff1.Size = New System.Drawing.Size(275, 21)
        Me.pnlOff1.TabIndex = 8
        '
        'lblOff1
        '
        Me.lblOff1.AutoSize = True
        Me.lblOff1.Location = New System.Drawing.Point(4, 5)
        Me.lblOff1.Name = "lblOff1"
        Me.lblOff1.Size = New System.Drawing.Size(28, 13)
        Me.lblOff1.TabIndex = 0
        Me.lblOff1.Text = "0.00"
        '
        'wcBidOfferVol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlOff1)
        Me.Controls.Add(Me.pnlBid1)
        Me.Controls.Add(Me.pnlOff)
        Me.Controls.Add(Me.pnlBid)
        Me.Controls.Add(Me.pnlFullname)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.ComboBox_AutoComplete)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "wcBidOfferVol"
        Me.Size = New System.Drawing.Size(558, 556)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFullname.ResumeLayout(False)
        Me.pnlFullname.PerformLayout()
        Me.pnlBid.ResumeLayout(False)
        Me.pnlBid.PerformLayout()
        Me.pnlOff.ResumeLayout(False)
        Me.pnlOff.PerformLayout()
        Me.pnlBid1.ResumeLayout(False)
        Me.pnlBid1.PerformLayout()
        Me.pnlOff1.ResumeLayout(False)
        Me.pnlOff1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' PictureBox1 docks to Fill and is added to Controls last, so it sits behind the panels,
    ''' labels and combo box; changing that add order changes which control is drawn on top.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Starts hidden, and with AutoCompleteSource set to CustomSource its suggestions come only
    ''' from its AutoCompleteCustomSource list, which nothing here fills, so typing offers no
    ''' completions until that list is populated.
    ''' </summary>
    Friend WithEvents ComboBox_AutoComplete As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A blue strip 551 pixels wide at y 312; because it is added to Controls before PictureBox1,
    ''' it stays visible above the fill-docked background.
    ''' </summary>
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' AutoSize with no text gives a zero width; as text is set the label widens, and anything past
    ''' the 424-pixel pnlFullname is clipped by that panel.
    ''' </summary>
    Friend WithEvents lblFullName As System.Windows.Forms.Label
    Friend WithEvents pnlFullname As System.Windows.Forms.Panel
    ''' <summary>
    ''' Bid and offer columns share one row: pnlBid covers x 4 to 274 and pnlOff x 280 to 555,
    ''' matching PictureBox2's span of 4 to 555, so resizing one column means moving the other.
    ''' </summary>
    Friend WithEvents pnlBid As System.Windows.Forms.Panel
    Friend WithEvents lblBid As System.Windows.Forms.Label
    Friend WithEvents pnlOff As System.Windows.Forms.Panel
    Friend WithEvents lblOffer As System.Windows.Forms.Label
    ''' <summary>
    ''' Value panels reuse the header columns' x positions and widths at y 167, so each value lines
    ''' up under its BID or OFFER heading.
    ''' </summary>
    Friend WithEvents pnlBid1 As System.Windows.Forms.Panel
    Friend WithEvents pnlOff1 As System.Windows.Forms.Panel
    Friend WithEvents lblBid1 As System.Windows.Forms.Label
    Friend WithEvents lblOff1 As System.Windows.Forms.Label

#Region "Inmplement Asset"

#Region "Member"
    ''' <summary>
    ''' Declared Public WithEvents so a Handles clause can bind this instance's events, and
    ''' assigning a new object to the field moves those handlers to it.
    ''' </summary>
    Public WithEvents oGridList As clsGridList.clsGridList
    Private gGridlist As clsGridList.clsGridList
    Private oBidOfferVol As clsBidOfferVol
#Region "Property"
#End Region

    Private gDC As Graphics
    Public SymbolListTfex As List(Of String)
    Public SymbolListSet As List(Of String)
    Dim strCurMarketStatus As String
    Dim dictClassId As Dictionary(Of String, String)
    Dim dictMarketId As Dictionary(Of String, String)

#End Region

#Region "Event"
    Public Event Activated As ActivatedEventHandler
    Public Event GetDateTimeServer As GetDateTimeServerEventHandler
    Public Event GetFullName As GetFullNameEventHandler
    Public Event Drag As DragEventHandler
    Public Event GetParameter As GetParameterEventHandler
    Public Event DoubleClickColumn As DoubleClickColumnEventHandler
    Public Event ItemChange As ItemChangeEventHandler
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    Public Event StartGetWs As StartGetWsEventHandler
    Public Event LoadComplete As LoadCompleteEventHandler
    Public Event OpenWith As OpenWithEventHandler
    Public Event MouseOverColumn As MouseOverColumnEventHandler
    Public Event MouseLeaveColumn As MouseLeaveColumnEventHandler
    Public Event SendBidOff As SendBidOffEventHandler
    Public Event OpenBidOffPVol As OpenBidOffPVolEventHandler

#End Region

#Region "Implement "

#End Region


#End Region
#Region "Property Public"
    Private m_KeyAuth As String

    Dim m_GridColor As Color
    ''' <summary>
    ''' In VB.NET one As clause types every name in the list, so all four are Color.
    ''' </summary>
    Dim m_BgColor, m_UpColor, m_DownColor, m_NoChgColor As Color
    Dim m_FontSize As Integer
    Dim m_VolumeColor As Color
    Dim m_CeilingColor As Color
    Dim m_FloorColor As Color
    Dim m_DisplayVolume As Boolean

#End Region

    Dim m_BidOfferVolType As enumBidOfferVolType
    Dim m_Parameter As Integer
    Dim strTimeOfServer As String

    Dim m_FlashColor As Color
    Dim m_FlashBidOffVol As Boolean
    Dim m_BidOffVolUpColor As Color
    Dim m_BidOffVolDownColor As Color


    ''' <summary>
    ''' Ten bid and ten offer flash holders for SET, and five of each for TFEX; every name in each
    ''' list is a clsFlashActive, and adding a level means adding a field here.
    ''' </summary>
    Dim oFlashBidVolSET1, oFlashBidVolSET2, oFlashBidVolSET3, oFlashBidVolSET4, oFlashBidVolSET5, oFlashBidVolSET6, oFlashBidVolSET7, oFlashBidVolSET8, oFlashBidVolSET9, oFlashBidVolSET10 As clsFlashActive
    Dim oFlashOffVolSET1, oFlashOffVolSET2, oFlashOffVolSET3, oFlashOffVolSET4, oFlashOffVolSET5, oFlashOffVolSET6, oFlashOffVolSET7, oFlashOffVolSET8, oFlashOffVolSET9, oFlashOffVolSET10 As clsFlashActive
    Dim oFlashBidVolTFEX1, oFlashBidVolTFEX2, oFlashBidVolTFEX3, oFlashBidVolTFEX4, oFlashBidVolTFEX5 As clsFlashActive
    Dim oFlashOffVolTFEX1, oFlashOffVolTFEX2, oFlashOffVolTFEX3, oFlashOffVolTFEX4, oFlashOffVolTFEX5 As clsFlashActive

    'Encrypt and decrypt 

End Class
