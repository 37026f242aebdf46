Partial Class frmIndicatorDialog2
    Inherits TorneRel.Windows.Forms.StockChart.MasterForm

    Friend WithEvents TreeViewIndicator As System.Windows.Forms.TreeView
    Friend WithEvents TextBoxDescription As System.Windows.Forms.TextBox
    Friend WithEvents cmbSource As System.Windows.Forms.ComboBox
    Friend WithEvents lblSource As System.Windows.Forms.Label
    Friend WithEvents cmbMAType As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaType As System.Windows.Forms.Label
    Friend WithEvents lblParam3 As System.Windows.Forms.Label
    Friend WithEvents lblParam2 As System.Windows.Forms.Label
    Friend WithEvents lblParam4 As System.Windows.Forms.Label
    Friend WithEvents lblParam1 As System.Windows.Forms.Label
    Friend WithEvents btnDec1 As System.Windows.Forms.Button
    Friend WithEvents btnInc1 As System.Windows.Forms.Button
    Friend WithEvents txtParam1 As System.Windows.Forms.TextBox
    Friend WithEvents btnColor1 As System.Windows.Forms.Button
    Friend WithEvents btnDec4 As System.Windows.Forms.Button
    Friend WithEvents btnInc4 As System.Windows.Forms.Button
    Friend WithEvents txtParam4 As System.Windows.Forms.TextBox
    Friend WithEvents btnDec3 As System.Windows.Forms.Button
    Friend WithEvents btnInc3 As System.Windows.Forms.Button
    Friend WithEvents txtParam3 As System.Windows.Forms.TextBox
    Friend WithEvents btnDec2 As System.Windows.Forms.Button
    Friend WithEvents btnInc2 As System.Windows.Forms.Button
    Friend WithEvents txtParam2 As System.Windows.Forms.TextBox
    Friend WithEvents btnColor4 As System.Windows.Forms.Button
    Friend WithEvents btnColor3 As System.Windows.Forms.Button
    Friend WithEvents btnColor2 As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents cmbMAType2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaType2 As System.Windows.Forms.Label
    Friend WithEvents cmbSource2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblSource2 As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents cmbLineSize1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblLineSize As System.Windows.Forms.Label
    Friend WithEvents chkTickVisibled As System.Windows.Forms.CheckBox
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents lblParameter As System.Windows.Forms.Label
    Friend WithEvents lblAdjust As System.Windows.Forms.Label
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents lblMASource As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public Sub New()

        ' This call is required by the Windows Form Designer.


        InitializeComponent()

        Me.pnlClient = Panel1
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents cmbDecimal As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecimal As System.Windows.Forms.Label
    Friend WithEvents chkSimulate As System.Windows.Forms.CheckBox
    Friend WithEvents btnColor5 As System.Windows.Forms.Button
    Friend WithEvents chkSignalPrice As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlertBS As System.Windows.Forms.CheckBox
    Friend WithEvents chkRealtimePortal As System.Windows.Forms.CheckBox
    Friend WithEvents LabelUpDownStyle As Label
    Friend WithEvents cbUpDownStyle As ComboBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabControl2 As TabControl
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TreeViewOverlays As TreeView
    Friend WithEvents TextBoxSearch As TextBox
    Friend WithEvents Button1 As Button
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents TreeViewSearch As TreeView
    Friend WithEvents cmbLineType1 As ComboBox
    Friend WithEvents cmbLineType4 As ComboBox
    Friend WithEvents cmbLineType3 As ComboBox
    Friend WithEvents cmbLineType2 As ComboBox
    Friend WithEvents cmbLineType5 As ComboBox
    Friend WithEvents lblDisplayType As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents txtParam6 As TextBox
    Friend WithEvents btnDec6 As Button
End Class
