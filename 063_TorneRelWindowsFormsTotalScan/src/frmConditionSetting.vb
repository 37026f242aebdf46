' Partial Windows Forms class that declares the condition-setting form's controls and private
' state. The controls include radio buttons, combo boxes, labels, panels, a text box, tooltips,
' buttons, a picture box and four grid column definitions. Dispose releases the designer's
' component container before handing off to the base Form. The private fields hold boolean flags,
' a UI timer, two sorted indicator lookups and one condition object.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.Compression
Imports TorneRel.Libraries.BroadcastMsg

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Container for non-control components such as the tooltips; it stays Nothing if none were
    ''' ever added, which is why Dispose checks it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbFieldsFund As System.Windows.Forms.RadioButton
    Friend WithEvents cmbFieldsFundamentalCompareValue As System.Windows.Forms.ComboBox
    Friend WithEvents rdbValueFund As System.Windows.Forms.RadioButton
    Friend WithEvents lblRopPeriods As System.Windows.Forms.Label
    Friend WithEvents ToolTipHelp As System.Windows.Forms.ToolTip
    Friend WithEvents cmbPatternValue As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAnalysisValue As System.Windows.Forms.ComboBox
    Friend WithEvents lblAddConditionSuccess As System.Windows.Forms.Label
    Friend WithEvents cmbFundamentalValue As System.Windows.Forms.ComboBox
    Friend WithEvents cmbValuationValue As System.Windows.Forms.ComboBox
    Friend WithEvents lblInitializing As System.Windows.Forms.Label
    Friend WithEvents lblSeeMore As System.Windows.Forms.Label
    Friend WithEvents ToolTipContinue As System.Windows.Forms.ToolTip
    Friend WithEvents pnlDisplay As System.Windows.Forms.Panel
    Friend WithEvents txtInformations As System.Windows.Forms.TextBox
    Friend WithEvents pnlSeeMore As System.Windows.Forms.Panel
    Friend WithEvents lblNotFoundCondition As System.Windows.Forms.Label
    Friend WithEvents lblEditConditionSuccess As System.Windows.Forms.Label
    Friend WithEvents btnSaveEdit As System.Windows.Forms.Button
    Friend WithEvents btnCancelEdit As System.Windows.Forms.Button
    Friend WithEvents lblEditConditionInfo As System.Windows.Forms.Label
    ''' <summary>
    ''' Grid columns are one check box column, one text column and two button columns.
    ''' </summary>
    Friend WithEvents Active As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Condition As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Edit As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Delete As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ToolTipEditInfo As System.Windows.Forms.ToolTip
    Friend WithEvents lblROPOnly As System.Windows.Forms.Label
    Friend WithEvents btnFavorites As System.Windows.Forms.Button
    Friend WithEvents pbHelpOnline As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call (disposing True), not
        ' during finalization.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both cases so the Form still frees its window handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub

#End Region

    Private bLoaded As Boolean
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so handlers can touch controls directly.
    ''' </summary>
    Private tmTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' SortedList keeps its string keys in order and throws on Add with a duplicate key.
    ''' </summary>
    Private dictIndicatorCompareValueFullName As SortedList(Of String, clsDisplayIndicator)
    Private dictIndicatorCompareValueFullNameVal As SortedList(Of String, clsDisplayIndicator)
    Private bInitialIndicator As Boolean
    Private bDoProcess As Boolean
    Private bActionEditing As Boolean
    Private bActionEdit As Boolean
    Private oEditCondition As clsCondition
    Private bDoFlagFixBug As Boolean
    Private bDoValueFund As Boolean
    Private bDoFieldsFund As Boolean

End Class
