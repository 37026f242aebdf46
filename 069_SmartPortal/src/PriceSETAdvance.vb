' Holds the per-instance state of a form derived from frmMainModule: paging values, an optional
' timer, a wcPriceSETAdvance control field, and many toolbar, panel and combo-box references. Most
' control fields are declared WithEvents and start as Nothing, so nothing is wired or shown until
' other code assigns them. Only TextBoxName and cmbVisibled are created when an instance is
' constructed. The constructor does no setup of its own.
Imports System.Timers
Imports nsoftware.IPWorksSSL
Imports TorneRel.Windows.Forms.PriceSETAdvance.wcPriceSETAdvance
Partial Public Class PriceSETAdvance
    Inherits frmMainModule


    ''' <summary>
    ''' With no body and no explicit MyBase.New call, the base class's parameterless constructor
    ''' runs first, then the field initializers below apply.
    ''' </summary>
    Sub New()

    End Sub

#Region "Private Variables"
    Dim curPageName As String = ""
    Dim curPageIndex As Integer = 0
    ''' <summary>
    ''' Created during field initialization, before the constructor body, so it exists even before
    ''' any toolbar hosts it; WithEvents lets Handles clauses bind to its events.
    ''' </summary>
    Dim WithEvents TextBoxName As New ToolStripTextBox
    ''' <summary>
    ''' These defaults and bounds are kept as strings rather than numbers, so any arithmetic or
    ''' range check needs a conversion first; all six start at "1".
    ''' </summary>
    Dim DefaultP As String = "1"
    Dim MinP As String = "1"
    Dim MaxP As String = "1"
    Dim DefaultR As String = "1"
    Dim MinR As String = "1"
    Dim MaxR As String = "1"
    Dim DefaultRowTemplate As String = ""

    Dim RowPPage As Integer = 0
    ''' <summary>
    ''' Stays Nothing until a timer is assigned. A System.Timers.Timer raises Elapsed on a
    ''' thread-pool thread unless SynchronizingObject is set, so handlers that touch controls must
    ''' marshal to the UI thread.
    ''' </summary>
    Dim WithEvents tmReInitialProfile As System.Timers.Timer = Nothing
    Friend WithEvents ToolStripComboBox As System.Windows.Forms.ToolStripComboBox = Nothing
    Friend WithEvents ToolStripSeparator4AfterComboBox As ToolStripSeparator = Nothing
#End Region 'Private Variables

    ''' <summary>
    ''' Because the field is WithEvents, assigning a new control moves any Handles-bound handlers
    ''' from the old instance to the new one.
    ''' </summary>
    Friend WithEvents wcPriceSETAdvance1 As TorneRel.Windows.Forms.PriceSETAdvance.wcPriceSETAdvance = Nothing
    Friend WithEvents Panel1 As System.Windows.Forms.Panel = Nothing
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip = Nothing
    Friend WithEvents ToolStripPrice As System.Windows.Forms.ToolStrip = Nothing
    Friend WithEvents AddButton As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents ToolStripLabel1Page As System.Windows.Forms.ToolStripLabel = Nothing
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripSeparator3AfterAddButton As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripButton3AfterRemoveButton As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ClearButton As System.Windows.Forms.ToolStripButton = Nothing
    Dim components As System.ComponentModel.IContainer = Nothing
    Friend WithEvents ToolStripCustomize As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents ToolStripSeparatorLastPriceA As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripSeparator1AfterClearButton As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents pnlMenuPriceAdvance As System.Windows.Forms.Panel = Nothing
    Friend WithEvents pnlMenuSmartRanking As System.Windows.Forms.Panel = Nothing
    Friend WithEvents ToolStripSmartRanking As System.Windows.Forms.ToolStrip = Nothing
    Friend WithEvents ToolStripButtonSetting As System.Windows.Forms.ToolStripButton = Nothing
    ''' <summary>
    ''' Has no explicit initializer, but as a reference-type field it still starts as Nothing like
    ''' its neighbours.
    ''' </summary>
    Friend WithEvents ToolStripSeparator111 As System.Windows.Forms.ToolStripSeparator

    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel = Nothing
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents tslCurrentSortColumn As System.Windows.Forms.ToolStripLabel = Nothing
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip = Nothing
    Friend WithEvents ToolStripButtonAddSmartRanking As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripButtonRemoveSmartRanking As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripButtonClearSmartRanking As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripButtonUnsorted As System.Windows.Forms.ToolStripButton = Nothing
    Friend WithEvents ToolStripComboBoxFavoritesColumn As System.Windows.Forms.ToolStripComboBox = Nothing
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents ToolStripComboBoxSelectGroupSmartRanking As System.Windows.Forms.ToolStripComboBox = Nothing
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator = Nothing
    Friend WithEvents RemoveButton As System.Windows.Forms.ToolStripButton = Nothing

    ''' <summary>
    ''' Not declared WithEvents, so its events can only be handled through AddHandler, not Handles
    ''' clauses.
    ''' </summary>
    Dim cmbVisibled As New ComboBox
#Region "Variables (Button Current Page)"
    ''' <summary>
    ''' Also not WithEvents, so its Click handling needs AddHandler.
    ''' </summary>
    Dim btnCurPage As System.Windows.Forms.ToolStripButton = Nothing
#End Region
    ''' <summary>
    ''' The only Boolean field here; it begins True rather than the language default of False.
    ''' </summary>
    Dim bAction As Boolean = True

End Class
