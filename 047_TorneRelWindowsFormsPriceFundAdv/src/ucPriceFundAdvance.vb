' Lays out the price control: a timer ticking every 300 ms, a background worker, a balloon
' tooltip, a picture box covering the whole 934 by 450 surface, and a hidden combo box and seven
' hidden buttons. Dispose releases the components container first and then the base control. The
' fields after InitializeComponent hold state for the rest of the class: public lists and
' dictionaries, five events with their own delegate types, the customize form and drawing colors.
' InitializeComponent assigns none of this state, so it stays Nothing or empty until other code
' sets it.
Imports RestSharp
Imports System.Web
Imports Newtonsoft.Json
Imports System.Threading
Imports System.ComponentModel
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.Compression
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucPriceFundAdvance
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even when disposing the container throws.
        Try
            ' Components is only set by InitializeComponent. On the finalizer path (disposing
            ' False) managed objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                ' This releases Timer1 and ToolTip1, the two objects created with the components
                ' container.
                components.Dispose()
            End If
        Finally
            ' Child controls such as PictureBox1 and the buttons are released here through the
            ' Controls collection.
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
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ComboBox_Autocomplete = New System.Windows.Forms.ComboBox()
        Me.btnSaveColumn = New System.Windows.Forms.Button()
        Me.btnCustomize = New System.Windows.Forms.Button()
        Me.btnDataIn = New System.Windows.Forms.Button()
        Me.btnLoadSymbolPage1 = New System.Windows.Forms.Button()
        Me.btnLoadSymbolPage2 = New System.Windows.Forms.Button()
        Me.btnPage1 = New System.Windows.Forms.Button()
        Me.btnPage2 = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 300
        '
        'BackgroundWorker1
        '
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
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(934, 450)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'ComboBox_Autocomplete
        '
        Me.ComboBox_Autocomplete.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ComboBox_Autocomplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_Autocomplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Autocomplete.FormattingEnabled = True
        Me.ComboBox_Autocomplete.Location = New System.Drawing.Point(406, 215)
        Me.ComboBox_Autocomplete.Name = "ComboBox_Autocomplete"
        Me.ComboBox_Autocomplete.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_Autocomplete.TabIndex = 2
        Me.ComboBox_Autocomplete.Visible = False
        '
        'btnSaveColumn
        '
        Me.btnSaveColumn.Location = New System.Drawing.Point(56, 364)
        Me.btnSaveColumn.Name = "btnSaveColumn"
        Me.btnSaveColumn.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveColumn.TabIndex = 3
        Me.btnSaveColumn.Text = "SaveColumn"
        Me.btnSaveColumn.UseVisualStyleBackColor = True
        Me.btnSaveColumn.Visible = False
        '
        'btnCustomize
        '
        Me.btnCustomize.Location = New System.Drawing.Point(161, 364)
        Me.btnCustomize.Name = "btnCustomize"
        Me.btnCustomize.Size = New System.Drawing.Size(75, 23)
        Me.btnCustomize.TabIndex = 4
        Me.btnCustomize.Text = "Customize"
        Me.btnCustomize.UseVisualStyleBackColor = True
        Me.btnCustomize.Visible = False
        '
        'btnDataIn
        '
        Me.btnDataIn.Location = New System.Drawing.Point(260, 364)
        Me.btnDataIn.Name = "btnDataIn"
        Me.btnDataIn.Size = New System.Drawing.Size(75, 23)
        Me.btnDataIn.TabIndex = 5
        Me.btnDataIn.Text = "DataInLE"
        Me.btnDataIn.UseVisualStyleBackColor = True
        Me.btnDataIn.Visible = False
        '
        'btnLoadSymbolPage1
        '
        Me.btnLoadSymbolPage1.Location = New System.Drawing.Point(464, 401)
        Me.btnLoadSymbolPage1.Name = "btnLoadSymbolPage1"
        Me.btnLoadSymbolPage1.Size = New System.Drawing.Size(145, 23)
        Me.btnLoadSymbolPage1.TabIndex = 6
        Me.btnLoadSymbolPage1.Text = "LoadSymbolPage 1"
        Me.btnLoadSymbolPage1.UseVisualStyleBackColor = True
        Me.btnLoadSymbolPage1.Visible = False
        '
        'btnLoadSymbolPage2
        '
        Me.btnLoadSymbolPage2.Location = New System.Drawing.Point(497, 353)
        Me.btnLoadSymbolPage2.Name = "btnLoadSymbolPage2"
        Me.btnLoadSymbolPage2.Size = New System.Drawing.Size(143, 23)
        Me.btnLoadSymbolPage2.TabIndex = 9
        Me.btnLoadSymbolPage2.Text = "LoadSymbolPage 2"
        Me.btnLoadSymbolPage2.UseVisualStyleBackColor = True
        Me.btnLoadSymbolPage2.Visible = False
        '
        'btnPage1
        '
        Me.btnPage1.Location = New System.Drawing.Point(369, 364)
        Me.btnPage1.Name = "btnPage1"
        Me.btnPage1.Size = New System.Drawing.Size(75, 23)
        Me.btnPage1.TabIndex = 10
        Me.btnPage1.Text = "Page 1"
        Me.btnPage1.UseVisualStyleBackColor = True
        Me.btnPage1.Visible = False
        '
        'btnPage2
        '
        Me.btnPage2.Location = New System.Drawing.Point(662, 364)
        Me.btnPage2.Name = "btnPage2"
        Me.btnPage2.Size = New System.Drawing.Size(75, 23)
        Me.btnPage2.TabIndex = 11
        Me.btnPage2.Text = "Page 2"
        Me.btnPage2.UseVisualStyleBackColor = True
        Me.btnPage2.Visible = False
        '
        'ucPriceFundAdvance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnPage2)
        Me.Controls.Add(Me.btnPage1)
        Me.Controls.Add(Me.btnLoadSymbolPage1)
        Me.Controls.Add(Me.btnLoadSymbolPage2)
        Me.Controls.Add(Me.btnDataIn)
        Me.Controls.Add(Me.btnCustomize)
        Me.Controls.Add(Me.btnSaveColumn)
        Me.Controls.Add(Me.ComboBox_Autocomplete)
        Me.Controls.Add(Me.PictureBox1)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "ucPriceFundAdvance"
        Me.Size = New System.Drawing.Size(934, 450)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' It is enabled at design time with a 300 ms interval, so Tick fires on the UI thread from the
    ''' moment the control is built.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    ''' <summary>
    ''' It is created without the components container, so the Dispose above does not release it.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Active is False at design time, so no tip appears until code turns it on.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' It is docked to Fill and added to Controls last, so it sits behind every other child and any
    ''' control that is made visible draws on top of it.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' With Suggest mode and CustomSource, suggestions come only from AutoCompleteCustomSource, and
    ''' InitializeComponent leaves that source empty.
    ''' </summary>
    Friend WithEvents ComboBox_Autocomplete As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' All buttons start hidden, so they only act when code calls them or shows them.
    ''' </summary>
    Friend WithEvents btnSaveColumn As System.Windows.Forms.Button
    Friend WithEvents btnCustomize As System.Windows.Forms.Button
    Friend WithEvents btnDataIn As System.Windows.Forms.Button
    Friend WithEvents btnLoadSymbolPage1 As System.Windows.Forms.Button
    Friend WithEvents btnLoadSymbolPage2 As System.Windows.Forms.Button
    Friend WithEvents btnPage1 As System.Windows.Forms.Button
    Friend WithEvents btnPage2 As System.Windows.Forms.Button

    ''' <summary>
    ''' No collection field below is created here, so using a member of one before other code
    ''' assigns it throws NullReferenceException.
    ''' </summary>
    Public oPages As clsPagesCollection
    ''' <summary>
    ''' Values are stored as Single, which keeps only about seven significant digits.
    ''' </summary>
    Public dictIPO As Dictionary(Of String, Single)
    ''' <summary>
    ''' The three ArrayList fields are untyped, so their items come back as Object and must be cast
    ''' by the reader.
    ''' </summary>
    Public listColumnDefault As ArrayList
    Public listColumnBacklist As ArrayList
    Public listValueColumnDefault As ArrayList
    Public arrSign As List(Of String)
    Public arrRightBenefit As List(Of String)
    Private ListShowColumn As List(Of String)
    Public listIsWarrant As List(Of String)
    ''' <summary>
    ''' Each key maps to a whole list, so one key can hold many strings.
    ''' </summary>
    Public dictShareTypeSymbol As Dictionary(Of String, List(Of String))
    Private dictClassId As Dictionary(Of String, String)
    Private dictMarketId As Dictionary(Of String, String)
    ''' <summary>
    ''' RaiseEvent on these events does nothing when no handler is attached, so raising one never
    ''' fails for lack of a listener.
    ''' </summary>
    Public Event GetDateTimeServer As GetDateTimeServerEventHandler
    Public Event Activated As ActivatedEventHandler
    Public Event Drag As DragEventHandler
    Public Event StartGetWs As StartGetWsEventHandler
    Public Event SendAlertMsg As SendAlertMsgEventHandler
    ''' <summary>
    ''' Because it is WithEvents, any Handles FrmCustomize handlers attach when a form is assigned
    ''' and detach when the field is reassigned or set to Nothing.
    ''' </summary>
    Private WithEvents FrmCustomize As frmCustomizeColumn

    ''' <summary>
    ''' Color is a structure, so until these fields are assigned each holds Color.Empty.
    ''' </summary>
    Private m_HeaderBgColor As System.Drawing.Color
    Private m_FontHeaderColor As System.Drawing.Color
    Private oPOBgColor As System.Drawing.Color
    ''' <summary>
    ''' This is the only String among these fields, and it stays Nothing until assigned.
    ''' </summary>
    Private strMaxPOTimeTFEX As String
    Private m_BgColor As System.Drawing.Color
    Private m_CeilingColor As System.Drawing.Color
    Private m_FloorColor As System.Drawing.Color
    Private m_DateTimeColor As System.Drawing.Color
    Private m_DownColor As System.Drawing.Color
    Private m_UpColor As System.Drawing.Color
    Private m_NoChgColor As System.Drawing.Color
    Private m_FlashColor As System.Drawing.Color
    Private m_GridColor As System.Drawing.Color
    Private m_PoColor As System.Drawing.Color
    Private m_ValueColor As System.Drawing.Color
    Private m_VolumeColor As System.Drawing.Color
    Private m_NormalColor As System.Drawing.Color
    Private m_PrevColor As System.Drawing.Color
    Private m_BuyColor As System.Drawing.Color
    Private m_SellColor As System.Drawing.Color
    Private m_PremiumColor As System.Drawing.Color
    Private m_AvgColor As System.Drawing.Color
    Private m_SortHeaderBgColor As System.Drawing.Color
    Private m_BidOffVolUpColor As System.Drawing.Color
    Private m_BidOffVolDownColor As System.Drawing.Color
End Class
