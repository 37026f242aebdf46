' Partial designer half of a ticker properties form built on MasterForm: it declares the form's
' controls and the private state the rest of the class works with. Dispose releases the designer's
' component container before handing off to the base form. The check box, combo box and text box
' sets for buy/sell value and volume filters sit in panels, alongside check boxes for index and
' security-type selections.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmTickerProperties
    Inherits MasterForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components can be Nothing when no designer components were added. disposing is False on
        ' the finalizer path, where managed objects must not be touched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs on both paths, so the base form always gets to release its own resources.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses bind to these controls, and Friend exposes them
    ''' to the rest of the assembly.
    ''' </summary>
    Friend WithEvents chkSETCLMV As System.Windows.Forms.CheckBox
    Friend WithEvents chkSETTHSI As System.Windows.Forms.CheckBox
    Friend WithEvents chkSETWB As System.Windows.Forms.CheckBox
    Friend WithEvents lblBoardExcludeDW As System.Windows.Forms.Label
    Friend WithEvents lblAllSymbolExcludeDW As System.Windows.Forms.Label
    Friend WithEvents lblPortfolioExcludeDW As System.Windows.Forms.Label
    Friend WithEvents lblStockExcludeDW As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents pnlFilterCondition As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    ''' <summary>
    ''' Each buy/sell, value/volume filter has a matching check box, combo box and text box, paired
    ''' by name.
    ''' </summary>
    Friend WithEvents chkFilterBuyVal As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilterSellVal As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilterBuyVol As System.Windows.Forms.CheckBox
    Friend WithEvents chkFilterSellVol As System.Windows.Forms.CheckBox
    Friend WithEvents cmbFilterSellVol As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFilterBuyVal As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFilterSellVal As System.Windows.Forms.ComboBox
    Friend WithEvents cmbFilterBuyVol As System.Windows.Forms.ComboBox
    Friend WithEvents txtFilterBuyVal As System.Windows.Forms.TextBox
    Friend WithEvents txtFilterSellVal As System.Windows.Forms.TextBox
    Friend WithEvents txtFilterBuyVol As System.Windows.Forms.TextBox
    Friend WithEvents txtFilterSellVol As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkSET100FF As System.Windows.Forms.CheckBox
    Friend WithEvents chkSET50FF As System.Windows.Forms.CheckBox
    Friend WithEvents pnlConditionFilterRight As System.Windows.Forms.Panel
    Friend WithEvents pnlConditionFilterMiddle As System.Windows.Forms.Panel
    Friend WithEvents pnlConditionFilterLeft As System.Windows.Forms.Panel
    Friend WithEvents chkDR As System.Windows.Forms.CheckBox
    Friend WithEvents chkETF As System.Windows.Forms.CheckBox
    Friend WithEvents chkLIETF As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Declared without an initializer, so it is Nothing until assigned.
    ''' </summary>
    Private oTicker As TorneRel.Windows.Forms.Tickers.wcTickers
    Private ModuleController As Ticker
    ''' <summary>
    ''' Flags default to False.
    ''' </summary>
    Private bIsChkCol As Boolean
    Private bGetIndustry As Boolean
    Private bSet As Boolean
    Private bIndustry As Boolean
    Private bSet50 As Boolean
    Private bSet100 As Boolean
    Private bLoadedIndustry As Boolean
    ''' <summary>
    ''' Starts as Nothing and must be created before items are added.
    ''' </summary>
    Private arrListSectors As List(Of String)
    Private strMaxRow As String
    Private strMinRow As String
    Private bLoaded As Boolean
    Private bSETHD As Boolean
    Private bsSET As Boolean
    Private bSETCLMV As Boolean
    Private bSETTHSI As Boolean
    Private bSETWB As Boolean
    ''' <summary>
    ''' Public, unlike the nearby flags, so code outside the form can read or set them directly.
    ''' </summary>
    Public bSET50FF As Boolean
    Public bSET100FF As Boolean
    Private bLoadFilterCondition As Boolean
End Class
