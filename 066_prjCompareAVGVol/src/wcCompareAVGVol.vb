' Declares the fields of a Windows Forms user control: its toolbar items, exclusion check boxes,
' panels, a timer, a tooltip and three grid list objects, plus state, settings and colour fields
' and the public events the control can raise. Dispose releases the designer component container
' before the base control cleans up.
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class wcCompareAVGVol
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Release the component container only on an explicit dispose (disposing True) and only if
        ' it was created; it stays Nothing when no component needed a container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs whether disposing is True or False, so the underlying control always
        ' gets its own cleanup.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tsSeparatorAftertstxtAvgVal5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblPBuyVol As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tstxtPBuyVol As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsSeparatorAftertstxtPBuyVol As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblPSellVol As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tstxtPSellVol As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsSeparatorAftertstxtPSellVol As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblPChg As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tstxtPChg As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsSeparatorAftertstxtPChg As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbtnGo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsGeneral As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbtnPrev As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbtnNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tslblDescription As System.Windows.Forms.ToolStripLabel
    ''' <summary>
    ''' Declared WithEvents, so a Tick handler can be bound with a Handles clause rather than
    ''' AddHandler.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnltsTopMenu As System.Windows.Forms.Panel
    Friend WithEvents pnlFilterShareType As System.Windows.Forms.Panel
    Friend WithEvents chkExcludeDW As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Sits on the toolbar as a drop-down, separate from the tstxtPChg text box.
    ''' </summary>
    Friend WithEvents tscmbPChg As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents chkExcludeDR As System.Windows.Forms.CheckBox
    Friend WithEvents chkExcludeW As System.Windows.Forms.CheckBox
    Friend WithEvents chkExcludeETF As System.Windows.Forms.CheckBox

#Region "Declare variable"
    ''' <summary>
    ''' Booleans start False, so these flags read False until code sets them.
    ''' </summary>
    Private bLoaded As Boolean

    Private gDC As Graphics

    Private oListOfSymbol As clsListOfSymbols

    Private FlagAddData As Boolean

    ''' <summary>
    ''' A Byte only holds 0 to 255, and incrementing past 255 throws an OverflowException under
    ''' default checked arithmetic.
    ''' </summary>
    Private bytPage As Byte

    Private strFeatureId As String
    Private strUserId As String
    ''' <summary>
    ''' Also a Byte, limited to the range 0 to 255.
    ''' </summary>
    Private bytGetPermission As Byte

    Private bIsToDay As Boolean
    Private bDoDataIn As Boolean

    Private oToolStripRenderMode As ToolStripRenderMode

    ''' <summary>
    ''' There are three style fields, one for each of the three grid fields declared below.
    ''' </summary>
    Private eChgPChgVerticalStyle As enumChgPChgStyle
    Private eChgPChgHorizontalLeftStyle As enumChgPChgStyle
    Private eChgPChgHorizontalRightStyle As enumChgPChgStyle

    ''' <summary>
    ''' WithEvents lets handlers for each grid's events be bound with Handles clauses; the three
    ''' grids are separate instances.
    ''' </summary>
    Private WithEvents oGridVertical As clsGridList.clsGridList
    Private WithEvents oGridHorizonLeft As clsGridList.clsGridList
    Private WithEvents oGridHorizonRight As clsGridList.clsGridList

    Private m_KeyAuth As String
    Private m_URL As String
    ''' <summary>
    ''' Colour fields are structures that default to Color.Empty until assigned, not to a visible
    ''' colour.
    ''' </summary>
    Private m_BgColor As Color
    Private m_GridColor As Color
    Private m_FontName As String
    Private m_UpColor As Color
    Private m_NoChgColor As Color
    Private m_DownColor As Color
    Private m_ValueColor As Color
    Private m_AvgColor As Color
    Private m_VolumeColor As Color
    ''' <summary>
    ''' Defaults to False until assigned.
    ''' </summary>
    Private m_DisplayVolume As Boolean
    Private m_SortHeaderBgColor As Color
    Private m_FontHeaderColor As Color
    Private m_HeaderBgColor As Color
    Private m_CeilingColor As Color
    Private m_FloorColor As Color
    Private m_FontRemarkColor As Color
    Private m_TextBoxBgColor As Color
    Private m_TextBoxForeColor As Color
    Private m_ToolStripBgColor As Color
    Private m_ToolStripForeColor As Color

    ''' <summary>
    ''' These values are kept as strings, so any numeric use needs parsing first.
    ''' </summary>
    Private strPCMPR As String
    Private strPBuyVol As String
    Private strPSellVol As String
    Private strPChg As String
    Private strCurDate As String

    ''' <summary>
    ''' The list reference stays Nothing until an instance is assigned.
    ''' </summary>
    Private m_SymbolDWList As List(Of String)

    Private bExcludeDW As Boolean
    Private strPChgSymbol As String

    ''' <summary>
    ''' RaiseEvent on any of these events does nothing when no handler is subscribed, so raising
    ''' them needs no null check.
    ''' </summary>
    Public Event Activated As ActivatedEventHandler
    Public Event Drag As DragEventHandler
    Public Event DoubleClickColumn As DoubleClickColumnEventHandler
    Public Event SendErrorMsg As SendErrorMsgEventHandler
    Public Event StartGetWs As StartGetWsEventHandler
    Public Event LoadComplete As LoadCompleteEventHandler
    Public Event OpenWith As OpenWithEventHandler
    Public Event MouseOverColumn As MouseOverColumnEventHandler
    Public Event MouseLeaveColumn As MouseLeaveColumnEventHandler
    Public Event EnableLoading As EnableLoadingEventHandler
    Public Event DisableLoading As DisableLoadingEventHandler
    Public Event ItemChange As ItemChangeEventHandler
    Public Event ExcludeFilter As ExcludeFilterEventHandler

    ''' <summary>
    ''' Like the other Boolean flags, this starts False.
    ''' </summary>
    Private bPageChg As Boolean

#End Region

End Class
