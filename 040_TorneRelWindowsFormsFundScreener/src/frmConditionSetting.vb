' Declares the condition-setting form's controls, keeps a link to the main screener window and the
' condition being edited, and releases the form's component container when the form is disposed.
Imports TorneRel.Windows.Forms.Framework.ParentForm
Imports wcMainApp = TorneRel.Windows.Forms.FundScreener.wcFundScreener

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbChargeFeeOperator As System.Windows.Forms.ComboBox
    Friend WithEvents cmbChargeFeeValue01 As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Active As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Condition As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Edit As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Delete As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Label12 As System.Windows.Forms.Label

    ''' <summary>
    ''' Public, so code outside this class can set the link to the main screener window.
    ''' </summary>
    Public frmMainApp As wcMainApp
    ''' <summary>
    ''' Private, so only this class's own code reads or replaces the condition held here.
    ''' </summary>
    Private oEditCondition As Condition

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Skipped when called from a finalizer (disposing False), or when no component
            ' container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
