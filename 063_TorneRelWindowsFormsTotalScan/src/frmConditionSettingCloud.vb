' Holds part of a Windows Forms form: a Dispose override that releases the designer's component
' container before base disposal, WithEvents fields for the form's condition-editing controls and
' grid columns, and private flags, a timer and indicator lookups kept as form state.
Imports System.IO.MemoryStream
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmConditionSettingCloud
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is released only on an explicit Dispose (disposing True), and the Nothing
        ' check keeps this from failing when no container was ever created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Base disposal runs last and regardless of the branch above, so the form's own resources
        ' are still freed when there is no container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls; assigning a new instance to a field
    ''' moves those handlers to it.
    ''' </summary>
    Friend WithEvents rdbValueFund As System.Windows.Forms.RadioButton
    Friend WithEvents lblRopPeriods As System.Windows.Forms.Label
    Friend WithEvents cmbPatternValue As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAnalysisValue As System.Windows.Forms.ComboBox
    Friend WithEvents lblAddConditionSuccess As System.Windows.Forms.Label
    Friend WithEvents cmbFundamentalValue As System.Windows.Forms.ComboBox
    Friend WithEvents cmbValuationValue As System.Windows.Forms.ComboBox
    Friend WithEvents btnSaveEdit As System.Windows.Forms.Button
    Friend WithEvents btnCancelEdit As System.Windows.Forms.Button
    Friend WithEvents lblEditConditionInfo As System.Windows.Forms.Label
    Friend WithEvents lblEditConditionSuccess As System.Windows.Forms.Label
    Friend WithEvents lblNotFoundCondition As System.Windows.Forms.Label
    Friend WithEvents ToolTipEditInfo As System.Windows.Forms.ToolTip
    Friend WithEvents btnFavorites As Button
    Friend WithEvents lblROPOnly As Label
    Friend WithEvents Active As DataGridViewCheckBoxColumn
    Friend WithEvents Condition As DataGridViewTextBoxColumn
    Friend WithEvents colEdit As DataGridViewButtonColumn
    Friend WithEvents Delete As DataGridViewButtonColumn

    Private bLoaded As Boolean
    Private bDefault As Boolean
    Private bAdded As Boolean
    Private bRemoved As Boolean
    Private tmTimer As Timer
    ''' <summary>
    ''' Public, so code outside the form can read or set it directly.
    ''' </summary>
    Public strOldScanCondition As String
    Private bInitialIndustry As Boolean
    Private bInitialSector As Boolean
    Private bAddSuccess As Boolean
    ''' <summary>
    ''' SortedList keeps entries ordered by key, and Add throws on a duplicate key.
    ''' </summary>
    Private dictIndicatorCompareValueFullName As SortedList(Of String, clsDisplayIndicator)
    Private dictIndicatorCompareValueFullNameVal As SortedList(Of String, clsDisplayIndicator)
    Private bInitialIndicator As Boolean
    Private bDoProcess As Boolean

    'Property for Action Edit
    Private bActionEdit As Boolean
    Private oEditCondition As clsCondition

    Private bDoFlagFixBug As Boolean
    Private bDoValueFund As Boolean
    Private bDoFieldsFund As Boolean
End Class
