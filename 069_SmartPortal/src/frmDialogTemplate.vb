' Declares the controls, state fields and Dispose override of a designer-managed dialog form that
' inherits MasterForm. The controls are Friend WithEvents fields, so Handles clauses can bind
' their events. The state fields have no initializers, so Booleans start False and object
' references start Nothing until assigned.
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Public Class frmDialogTemplate
    Inherits MasterForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed objects are released only on an explicit dispose (disposing True), not during
        ' finalization, and the Nothing check covers a form whose container was never created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base cleanup runs last and in both disposing modes, after this form's own components
        ' are released.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a new instance to a WithEvents field moves its Handles-clause event handlers to
    ''' that instance.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxTemplateName As System.Windows.Forms.TextBox
    Friend WithEvents buttonLoad As System.Windows.Forms.Button
    Friend WithEvents buttonSave As System.Windows.Forms.Button
    Friend WithEvents buttonDelete As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ListViewTemplate As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelStartUpTemplate As System.Windows.Forms.Label
    ''' <summary>
    ''' DoWork runs on a thread-pool thread, so controls must only be updated from ProgressChanged
    ''' or RunWorkerCompleted, which return to the UI thread.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkAlwayUseDefault As System.Windows.Forms.CheckBox
    Friend WithEvents lblAlwaysUseDefault As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents gbLocal As System.Windows.Forms.GroupBox
    Friend WithEvents gbHotkey As System.Windows.Forms.GroupBox
    Friend WithEvents gbRemote As System.Windows.Forms.GroupBox
    Friend WithEvents chkSyncronize As System.Windows.Forms.CheckBox
    Friend WithEvents chkSelectAllTemplate As System.Windows.Forms.CheckBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents TabControlRemote As System.Windows.Forms.TabControl
    Friend WithEvents TabPageUser As System.Windows.Forms.TabPage
    Friend WithEvents TabPageBroker As System.Windows.Forms.TabPage
    Friend WithEvents TabPageSystem As System.Windows.Forms.TabPage
    Friend WithEvents TabPageSpecial As System.Windows.Forms.TabPage
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnDownload As System.Windows.Forms.Button
    Friend WithEvents btnUpload As System.Windows.Forms.Button
    Friend WithEvents lblDetailTemplate As System.Windows.Forms.Label
    Friend WithEvents txtDetialTemplate As System.Windows.Forms.TextBox
    Friend WithEvents pnlUser As System.Windows.Forms.Panel
    Friend WithEvents pnlBroker As System.Windows.Forms.Panel
    Friend WithEvents pnlSpecial As System.Windows.Forms.Panel
    Friend WithEvents pnlSystem As System.Windows.Forms.Panel
    Friend WithEvents lblNotAuthUser As System.Windows.Forms.Label
    Friend WithEvents lblNotAuthSpecial As System.Windows.Forms.Label
    Friend WithEvents lblDescLimitTemplate As System.Windows.Forms.Label
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnDeletefromServer As System.Windows.Forms.Button
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handler can touch controls
    ''' directly.
    ''' </summary>
    Friend WithEvents TimerDragDrop As System.Windows.Forms.Timer
    Friend WithEvents cbAlwayChecktemplateserver As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Dim at class level makes this field Private.
    ''' </summary>
    Dim b_load As Boolean
    Public PanelActive As System.Windows.Forms.Panel
    Public bFirstload As Boolean

    ''' <summary>
    ''' WithEvents lets Handles clauses bind this service object's events once it is assigned.
    ''' </summary>
    Friend WithEvents wsAddTemplateServer As wsRef.Service

    ''' <summary>
    ''' Each template type maps to a list of ucTemplateUpload controls. The dictionary is Nothing
    ''' until created with New, and calling Add with a key that is already present throws
    ''' ArgumentException.
    ''' </summary>
    Dim dictListSelect As Dictionary(Of UploadDownloadTemplateType, List(Of ucTemplateUpload))
    ''' <summary>
    ''' Holds a single ucTemplateUpload reference, separate from the lists in dictListSelect.
    ''' </summary>
    Dim ucCurrent As ucTemplateUpload

    ''' <summary>
    ''' Private and False until set, like the other Dim fields.
    ''' </summary>
    Dim bDragDrop As Boolean
End Class
