' Holds the designer-declared controls and the working state of an indicator settings dialog built
' on MasterForm. The tree views on the tab pages list indicators to choose from, and the numbered
' parameter rows (label, text box, increase and decrease buttons) hold up to six parameter values.
' The numbered line rows (color button, line type, size and visibility combos) cover up to eight
' plotted lines. Every control is a WithEvents field, so Handles clauses elsewhere in the partial
' class can attach to it without explicit AddHandler calls. The public fields and the MainChart
' property are the surface a caller uses to pass a Technical object, a symbol and the target chart
' in and out.
Imports TorneRel.Libraries.TechnicalAnalysis

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmIndicatorDialog
    Inherits MasterForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is released only on an explicit Dispose (disposing True) and
        ' only if it was created. On the finalizer path (disposing False), managed objects may
        ' already be collected, so they are left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths and after the container cleanup, so MasterForm and Form
        ' still release their own resources even when there is no container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These WithEvents fields stay Nothing until InitializeComponent assigns them, so touching
    ''' them from a constructor before that call would fail.
    ''' </summary>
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
    ''' <summary>
    ''' The parameter rows are numbered 1 to 4 here and 5 to 6 further down. A change to one row's
    ''' behavior usually needs the same change on its numbered siblings.
    ''' </summary>
    Friend WithEvents btnDec1 As System.Windows.Forms.Button
    Friend WithEvents btnInc1 As System.Windows.Forms.Button
    Friend WithEvents txtParam1 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Color buttons are numbered to match the line rows, running 1 to 4 here, 5 at 66, 6 at 98, 7
    ''' at 115 and 8 at 124.
    ''' </summary>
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
    ''' <summary>
    ''' Line size combos run 1 here and 2 to 8 later, declared out of order (6 down to 2 at 109,
    ''' then 7 and 8). The designer's declaration order has no effect on layout or tab order.
    ''' </summary>
    Friend WithEvents cmbLineSize1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblLineSize As System.Windows.Forms.Label
    Friend WithEvents chkTickVisibled As System.Windows.Forms.CheckBox
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents lblParameter As System.Windows.Forms.Label
    Friend WithEvents lblAdjust As System.Windows.Forms.Label
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents lblMASource As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents cmbDecimal As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecimal As System.Windows.Forms.Label
    Friend WithEvents chkSimulate As System.Windows.Forms.CheckBox
    Friend WithEvents btnColor5 As System.Windows.Forms.Button
    Friend WithEvents chkSignalPrice As System.Windows.Forms.CheckBox
    Friend WithEvents chkAlertBS As System.Windows.Forms.CheckBox
    Friend WithEvents chkRealtimePortal As System.Windows.Forms.CheckBox
    Friend WithEvents LabelUpDownStyle As System.Windows.Forms.Label
    Friend WithEvents cbUpDownStyle As System.Windows.Forms.ComboBox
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
    ''' <summary>
    ''' Line type combos 1 to 5 sit here, with 6 to 8 added beside their color buttons below.
    ''' </summary>
    Friend WithEvents cmbLineType1 As ComboBox
    Friend WithEvents cmbLineType4 As ComboBox
    Friend WithEvents cmbLineType3 As ComboBox
    Friend WithEvents cmbLineType2 As ComboBox
    Friend WithEvents cmbLineType5 As ComboBox
    Friend WithEvents lblDisplayType As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents txtParam6 As TextBox
    Friend WithEvents btnDec6 As Button
    Friend WithEvents btnInc6 As Button
    Friend WithEvents lblParam6 As Label
    Friend WithEvents txtParam5 As TextBox
    Friend WithEvents btnDec5 As Button
    Friend WithEvents btnInc5 As Button
    Friend WithEvents lblParam5 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents btnColor6 As Button
    Friend WithEvents cmbLineType6 As ComboBox
    Friend WithEvents btnAddNew As Button
    Friend WithEvents GBSimulate As GroupBox
    Friend WithEvents cbSimulate As ComboBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents lblParamDetail As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents PanelListIndy As System.Windows.Forms.Panel
    Friend WithEvents PanelEdit As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmbLineSize6 As ComboBox
    Friend WithEvents cmbLineSize5 As ComboBox
    Friend WithEvents cmbLineSize4 As ComboBox
    Friend WithEvents cmbLineSize3 As ComboBox
    Friend WithEvents cmbLineSize2 As ComboBox
    Friend WithEvents cmbLineSize7 As ComboBox
    Friend WithEvents btnColor7 As Button
    Friend WithEvents cmbLineType7 As ComboBox
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents TreeViewCustom As TreeView
    Friend WithEvents Button3 As Button
    Friend WithEvents TabPage8 As TabPage
    Friend WithEvents Button4 As Button
    Friend WithEvents TreeViewExpert As TreeView
    Friend WithEvents cmbLineSize8 As ComboBox
    Friend WithEvents btnColor8 As Button
    Friend WithEvents cmbLineType8 As ComboBox
    ''' <summary>
    ''' Visibility combos are declared in a mixed order (8, 7, 6, 5, 1, 4, 2, 3). Code that walks
    ''' them should address them by number, not by declaration position.
    ''' </summary>
    Friend WithEvents cmbLineTypeVisible8 As ComboBox
    Friend WithEvents cmbLineTypeVisible7 As ComboBox
    Friend WithEvents cmbLineTypeVisible6 As ComboBox
    Friend WithEvents cmbLineTypeVisible5 As ComboBox
    Friend WithEvents cmbLineTypeVisible1 As ComboBox
    Friend WithEvents cmbLineTypeVisible4 As ComboBox
    Friend WithEvents cmbLineTypeVisible2 As ComboBox
    Friend WithEvents cmbLineTypeVisible3 As ComboBox

    ''' <summary>
    ''' The Technical object and symbol are public fields, so any caller can set or read them
    ''' directly without validation.
    ''' </summary>
    Public objProp As Technical
    Public Symbol As String
    ''' <summary>
    ''' Submitted starts as False because it is a Boolean field with no initializer.
    ''' </summary>
    Private Submitted As Boolean

    Private _MainChart As StockChart
    ''' <summary>
    ''' The property is a plain pass-through over _MainChart with no checks, so it accepts Nothing,
    ''' and readers must allow for that.
    ''' </summary>
    Public Property MainChart() As StockChart
        Get
            Return _MainChart
        End Get
        Set(ByVal value As StockChart)
            _MainChart = value
        End Set
    End Property
    ''' <summary>
    ''' SelectedIndicatorIndex holds 0 until assigned, which is indistinguishable from a real
    ''' selection at index 0.
    ''' </summary>
    Private SelectedIndicatorIndex As Integer
    ''' <summary>
    ''' Because this is WithEvents, assigning a new frmIndicatorCustom automatically detaches
    ''' Handles-bound handlers from the old instance and attaches them to the new one. Setting it to
    ''' Nothing detaches them.
    ''' </summary>
    Private WithEvents frmIndyBuilderList As frmIndicatorCustom
    ''' <summary>
    ''' The same WithEvents rewiring applies to the frmExpertConsult reference whenever it is
    ''' reassigned.
    ''' </summary>
    Private WithEvents frmIndyExpert As frmExpertConsult
End Class
