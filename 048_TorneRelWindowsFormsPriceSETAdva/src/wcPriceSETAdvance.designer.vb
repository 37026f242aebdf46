<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ComboBox_Autocomplete = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnSaveColumn = New System.Windows.Forms.Button()
        Me.btnCustomize = New System.Windows.Forms.Button()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.btnDataIn = New System.Windows.Forms.Button()
        Me.btnLoadSymbolPage1 = New System.Windows.Forms.Button()
        Me.btnPage1 = New System.Windows.Forms.Button()
        Me.btnPage2 = New System.Windows.Forms.Button()
        Me.btnLoadSymbolPage2 = New System.Windows.Forms.Button()
        Me.btnDataInPO = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.btnOldSS = New System.Windows.Forms.Button()
        Me.btnSSNew = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(980, 495)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'ComboBox_Autocomplete
        '
        Me.ComboBox_Autocomplete.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ComboBox_Autocomplete.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.ComboBox_Autocomplete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBox_Autocomplete.FormattingEnabled = True
        Me.ComboBox_Autocomplete.Location = New System.Drawing.Point(307, 243)
        Me.ComboBox_Autocomplete.Name = "ComboBox_Autocomplete"
        Me.ComboBox_Autocomplete.Size = New System.Drawing.Size(121, 21)
        Me.ComboBox_Autocomplete.TabIndex = 1
        Me.ComboBox_Autocomplete.Visible = False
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
        'btnSaveColumn
        '
        Me.btnSaveColumn.Location = New System.Drawing.Point(34, 452)
        Me.btnSaveColumn.Name = "btnSaveColumn"
        Me.btnSaveColumn.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveColumn.TabIndex = 2
        Me.btnSaveColumn.Text = "SaveColumn"
        Me.btnSaveColumn.UseVisualStyleBackColor = True
        Me.btnSaveColumn.Visible = False
        '
        'btnCustomize
        '
        Me.btnCustomize.Location = New System.Drawing.Point(115, 452)
        Me.btnCustomize.Name = "btnCustomize"
        Me.btnCustomize.Size = New System.Drawing.Size(75, 23)
        Me.btnCustomize.TabIndex = 3
        Me.btnCustomize.Text = "Customize"
        Me.btnCustomize.UseVisualStyleBackColor = True
        Me.btnCustomize.Visible = False
        '
        'BackgroundWorker1
        '
        '
        'btnDataIn
        '
        Me.btnDataIn.Location = New System.Drawing.Point(196, 452)
        Me.btnDataIn.Name = "btnDataIn"
        Me.btnDataIn.Size = New System.Drawing.Size(75, 23)
        Me.btnDataIn.TabIndex = 4
        Me.btnDataIn.Text = "DataInLE"
        Me.btnDataIn.UseVisualStyleBackColor = True
        Me.btnDataIn.Visible = False
        '
        'btnLoadSymbolPage1
        '
        Me.btnLoadSymbolPage1.Location = New System.Drawing.Point(277, 452)
        Me.btnLoadSymbolPage1.Name = "btnLoadSymbolPage1"
        Me.btnLoadSymbolPage1.Size = New System.Drawing.Size(145, 23)
        Me.btnLoadSymbolPage1.TabIndex = 5
        Me.btnLoadSymbolPage1.Text = "LoadSymbolPage 1"
        Me.btnLoadSymbolPage1.UseVisualStyleBackColor = True
        Me.btnLoadSymbolPage1.Visible = False
        '
        'btnPage1
        '
        Me.btnPage1.Location = New System.Drawing.Point(587, 452)
        Me.btnPage1.Name = "btnPage1"
        Me.btnPage1.Size = New System.Drawing.Size(75, 23)
        Me.btnPage1.TabIndex = 6
        Me.btnPage1.Text = "Page 1"
        Me.btnPage1.UseVisualStyleBackColor = True
        Me.btnPage1.Visible = False
        '
        'btnPage2
        '
        Me.btnPage2.Location = New System.Drawing.Point(677, 452)
        Me.btnPage2.Name = "btnPage2"
        Me.btnPage2.Size = New System.Drawing.Size(75, 23)
        Me.btnPage2.TabIndex = 7
        Me.btnPage2.Text = "Page 2"
        Me.btnPage2.UseVisualStyleBackColor = True
        Me.btnPage2.Visible = False
        '
        'btnLoadSymbolPage2
        '
        Me.btnLoadSymbolPage2.Location = New System.Drawing.Point(428, 452)
        Me.btnLoadSymbolPage2.Name = "btnLoadSymbolPage2"
        Me.btnLoadSymbolPage2.Size = New System.Drawing.Size(143, 23)
        Me.btnLoadSymbolPage2.TabIndex = 8
        Me.btnLoadSymbolPage2.Text = "LoadSymbolPage 2"
        Me.btnLoadSymbolPage2.UseVisualStyleBackColor = True
        Me.btnLoadSymbolPage2.Visible = False
        '
        'btnDataInPO
        '
        Me.btnDataInPO.Location = New System.Drawing.Point(782, 451)
        Me.btnDataInPO.Name = "btnDataInPO"
        Me.btnDataInPO.Size = New System.Drawing.Size(75, 23)
        Me.btnDataInPO.TabIndex = 9
        Me.btnDataInPO.Text = "DataPO"
        Me.btnDataInPO.UseVisualStyleBackColor = True
        Me.btnDataInPO.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 300
        '
        'btnOldSS
        '
        Me.btnOldSS.Location = New System.Drawing.Point(165, 411)
        Me.btnOldSS.Name = "btnOldSS"
        Me.btnOldSS.Size = New System.Drawing.Size(125, 23)
        Me.btnOldSS.TabIndex = 12
        Me.btnOldSS.Text = "Old Msg : SS"
        Me.btnOldSS.UseVisualStyleBackColor = True
        '
        'btnSSNew
        '
        Me.btnSSNew.Location = New System.Drawing.Point(34, 411)
        Me.btnSSNew.Name = "btnSSNew"
        Me.btnSSNew.Size = New System.Drawing.Size(125, 23)
        Me.btnSSNew.TabIndex = 11
        Me.btnSSNew.Text = "New Msg : SS"
        Me.btnSSNew.UseVisualStyleBackColor = True
        '
        'wcPriceSETAdvance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnOldSS)
        Me.Controls.Add(Me.btnSSNew)
        Me.Controls.Add(Me.btnDataInPO)
        Me.Controls.Add(Me.btnLoadSymbolPage2)
        Me.Controls.Add(Me.btnPage2)
        Me.Controls.Add(Me.btnPage1)
        Me.Controls.Add(Me.btnLoadSymbolPage1)
        Me.Controls.Add(Me.btnDataIn)
        Me.Controls.Add(Me.btnCustomize)
        Me.Controls.Add(Me.btnSaveColumn)
        Me.Controls.Add(Me.ComboBox_Autocomplete)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "wcPriceSETAdvance"
        Me.Size = New System.Drawing.Size(980, 495)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox_Autocomplete As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnSaveColumn As System.Windows.Forms.Button
    Friend WithEvents btnCustomize As System.Windows.Forms.Button
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents btnDataIn As System.Windows.Forms.Button
    Friend WithEvents btnLoadSymbolPage1 As System.Windows.Forms.Button
    Friend WithEvents btnPage1 As System.Windows.Forms.Button
    Friend WithEvents btnPage2 As System.Windows.Forms.Button
    Friend WithEvents btnLoadSymbolPage2 As System.Windows.Forms.Button
    Friend WithEvents btnDataInPO As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnOldSS As System.Windows.Forms.Button
    Friend WithEvents btnSSNew As System.Windows.Forms.Button

    Public oPages As clsPagesCollection
    Public dictIPO As System.Collections.Generic.Dictionary(Of String, Single)
    Private oMsg As TorneRel.Libraries.BroadcastMsg.Message
    Public listColumnDefault As System.Collections.ArrayList
    Public listColumnBacklist As System.Collections.ArrayList
    Public listValueColumnDefault As System.Collections.ArrayList
    Public arrSign As System.Collections.Generic.List(Of String)
    Public arrRightBenefit As System.Collections.Generic.List(Of String)
    Private ListShowColumn As System.Collections.Generic.List(Of String)
    Public listIsWarrant As System.Collections.Generic.List(Of String)
    Public dictShareTypeSymbol As System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.List(Of String))
    Private dictClassId As System.Collections.Generic.Dictionary(Of String, String)
    Private dictMarketId As System.Collections.Generic.Dictionary(Of String, String)
    Public Event GetDateTimeServer As GetDateTimeServerEventHandler
    Public Event Activated As ActivatedEventHandler
    Public Event Drag As DragEventHandler
    Public Event StartGetWs As StartGetWsEventHandler
    Public Event SendAlertMsg As SendAlertMsgEventHandler
    Public Event ItemChange As ItemChangeEventHandler
    Public Event DoubleClickColumn As DoubleClickColumnEventHandler
    Public Event LoadComplete As LoadCompleteEventHandler
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    Public Event OpenWith As OpenWithEventHandler
    Public Event MouseOverColumn As MouseOverColumnEventHandler
    Public Event MouseLeaveColumn As MouseLeaveColumnEventHandler
    Public Event EnableLoading As EnableLoadingEventHandler
    Public Event Disableloading As DisableloadingEventHandler
    Public Event SendBidOff As SendBidOffEventHandler
    Public Event OpenBidOffPVol As OpenBidOffPVolEventHandler
    Public Event SetLoadPageStatus As SetLoadPageStatusEventHandler
    Public Event SaveSortColumn As SaveSortColumnEventHandler
    Public Event GetSymbolListByGroup As GetSymbolListByGroupEventHandler
    Public Event SetCutomizeSymbolGroup As SetCutomizeSymbolGroupEventHandler
    Public Event AddProfileEvent As AddProfileEventEventHandler
    Public Event RemoveProfileEvent As RemoveProfileEventEventHandler
    Private m_HeaderBgColor As System.Drawing.Color
    Private m_FontHeaderColor As System.Drawing.Color
    Private oPOBgColor As System.Drawing.Color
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
    Private oOpenType As enumSymbolType

End Class
