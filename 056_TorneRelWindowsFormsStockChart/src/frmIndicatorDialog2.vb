' Designer-side partial of an indicator dialog form: it releases the designer's component
' container on disposal, declares the WithEvents controls, and holds the dialog's state. The
' numbered controls (parameter text boxes with increment and decrement buttons and labels, and
' line colour, type and size pickers) sit beside lists that can hold them. The other state
' comprises an indicator object, a symbol, a chart reference, a selection index and loading,
' submitted and hide flags.
Imports TorneRel.Libraries.TechnicalAnalysis

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmIndicatorDialog2
    Inherits MasterForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit Dispose (disposing True) touches the container, since other managed
        ' objects may already be finalized otherwise; components stays Nothing when no component
        ' needed a container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in every case so the form's own window resources are released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach handlers; the numeric suffix pairs controls belonging
    ''' to the same parameter or line slot.
    ''' </summary>
    Friend WithEvents btnInc6 As System.Windows.Forms.Button
    Friend WithEvents lblParam6 As System.Windows.Forms.Label
    Friend WithEvents txtParam5 As System.Windows.Forms.TextBox
    Friend WithEvents btnDec5 As System.Windows.Forms.Button
    Friend WithEvents btnInc5 As System.Windows.Forms.Button
    Friend WithEvents lblParam5 As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents btnColor6 As System.Windows.Forms.Button
    Friend WithEvents cmbLineType6 As System.Windows.Forms.ComboBox
    Friend WithEvents btnAddNew As System.Windows.Forms.Button
    Friend WithEvents GBSimulate As System.Windows.Forms.GroupBox
    Friend WithEvents cbSimulate As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lblParamDetail As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents PanelListIndy As System.Windows.Forms.Panel
    Friend WithEvents PanelEdit As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmbLineSize6 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLineSize5 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLineSize4 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLineSize3 As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLineSize2 As System.Windows.Forms.ComboBox
    Friend WithEvents TabControl3 As System.Windows.Forms.TabControl
    Friend WithEvents TPParameter As System.Windows.Forms.TabPage
    Friend WithEvents TPDisplayType As System.Windows.Forms.TabPage
    Friend WithEvents tpOther As System.Windows.Forms.TabPage
    Friend WithEvents cmbLineSize7 As System.Windows.Forms.ComboBox
    Friend WithEvents btnColor7 As System.Windows.Forms.Button
    Friend WithEvents cmbLineType7 As System.Windows.Forms.ComboBox


    Public objProp As Technical


    Public Symbol As String


    ''' <summary>
    ''' Starts False until code assigns it.
    ''' </summary>
    Private Submitted As Boolean
    ''' <summary>
    ''' Without an explicit assignment this holds Loading, the first member of PropertiesState
    ''' (frmIndicatorDialog2.SimulateAndSearch.vb) with value 0.
    ''' </summary>
    Private FormStatus As PropertiesState


    ''' <summary>
    ''' No initializer, so these lists are Nothing until assigned; once filled, slots can be reached
    ''' by index rather than by numbered name.
    ''' </summary>
    Private txtParams As Collections.Generic.List(Of TextBox)
    Private lblParams As Collections.Generic.List(Of Label)
    Private btnIncParams As Collections.Generic.List(Of Button)
    Private btnDecParams As Collections.Generic.List(Of Button)
    Private btnColorParams As Collections.Generic.List(Of Button)


    Private _MainChart As StockChart


    ''' <summary>
    ''' Defaults to 0, which is also the first position of a zero-based list.
    ''' </summary>
    Private SelectedIndicatorIndex As Integer

    Private b_load As Boolean

    ''' <summary>
    ''' A class-level Dim is a private field; it is Nothing until assigned.
    ''' </summary>
    Dim oListTempIndy As Collections.Generic.List(Of Indicator)

    Dim HideIndyList As Boolean


End Class
