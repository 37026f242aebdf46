' Declares the state of the main MDI portal window: the designer's controls and menus, UI-thread
' and thread-pool timers, background workers, web service proxy fields, references to child forms,
' and the flags, counters and buffers that the class's methods share. No logic runs in these
' declarations. Every field starts at its type's default (False, 0, Nothing, TimeSpan.Zero, or the
' enum member whose value is 0) until a method assigns it. Fields declared WithEvents can bind
' handlers through Handles clauses, and assigning a new instance moves those handlers to it; plain
' Dim fields need AddHandler instead. The shared FlashWindow declaration imports the user32 call
' that, with a nonzero bInvert, flips the window caption between its active and inactive look.
Imports System.Linq
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Windows.Forms
Imports TorneRel.Windows.Forms.TradeLineOrder
Imports System.Drawing.Printing
Imports System.IO.Compression
Imports System.ComponentModel
Imports System.Speech
Imports nsoftware.IPWorksSSL
Imports System.Security.Principal
Imports Microsoft.Win32
Imports System.Collections.Generic
Imports Microsoft.Web.WebView2.WinForms
Imports TorneRel.Windows.Forms.WebBrowserExtend
Imports efinTrade.textmining
Imports PopupNotifier
Imports System.Management
Imports TorneRel.Libraries.Serialization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In the standard designer pattern, this container collects non-visual components such as
    ''' timers, image lists and tooltips so they are disposed together with the form. It is Private,
    ''' so only this class can reach it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Every control from here on is Friend WithEvents. Any type in the assembly can read or
    ''' replace it, and Handles clauses in this class follow whichever instance the field holds at
    ''' the time. Assigning a new control to the field therefore keeps its handlers attached.
    ''' </summary>
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TemplateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuBar As System.Windows.Forms.MenuStrip
    Friend WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WorkOfflineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The numbered ToolStripMenuItemNN names carry no meaning in their digits. Declaration order
    ''' says nothing about menu order, which comes only from the order in which items are added to a
    ''' parent's DropDownItems.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem32 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem38 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem39 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem40 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem41 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem33 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem42 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem43 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem44 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem45 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem34 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem46 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem47 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem48 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem49 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem35 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem36 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem37 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem51 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem52 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem53 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem54 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A ToolStripDropDownButton opens its DropDownItems when clicked and has no separate default
    ''' action. The ToolStripSplitButton further down differs: its main part raises ButtonClick and
    ''' only its arrow opens the list.
    ''' </summary>
    Friend WithEvents ToolStripDropDownButton_IndexBar1 As System.Windows.Forms.ToolStripDropDownButton
    ''' <summary>
    ''' This is a System.Windows.Forms.Timer, like TimerPanelTemplate, TimerIR and the other *Timer
    ''' fields below. Its Tick is raised on the UI thread through the message loop, so handlers may
    ''' touch controls directly. A slow handler, however, freezes the whole window until it returns.
    ''' </summary>
    Friend WithEvents TimerStampCookies As System.Windows.Forms.Timer
    Friend WithEvents CloseAllToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonShowStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerPanelTemplate As System.Windows.Forms.Timer
    Friend WithEvents PanelNews As System.Windows.Forms.Panel
    Friend WithEvents MenuBarPanel As System.Windows.Forms.Panel
    ''' <summary>
    ''' QuickBarMenu and the two IndexBoard fields are project control types. Being WithEvents,
    ''' their custom events can be handled with Handles in this class, just like the standard
    ''' controls.
    ''' </summary>
    Friend WithEvents QuickBarMenu As TorneRel.Windows.Forms.QuickBar.QuickBar
    Friend WithEvents IndexBoardTFEX As TorneRel.Windows.Forms.IndexBoard
    Friend WithEvents IndexBoardSET As TorneRel.Windows.Forms.IndexBoard
    Friend WithEvents NewBrowsermenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FavuritesBrowserNemu As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' ImageList entries are addressed by index or key. Removing or inserting an image shifts the
    ''' indexes of later ones, so any control bound through ImageIndex silently shows a different
    ''' picture.
    ''' </summary>
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TimerClosePanelTemplate As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMostActive As System.Windows.Forms.ToolStrip
    Friend WithEvents MostActiveButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator29 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MostActiveButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator30 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' This field is typed as the project's ucWebBrowserWebView2 wrapper rather than the WebBrowser
    ''' control used by WebBrowser1. Its members and events are therefore those of that wrapper, not
    ''' of System.Windows.Forms.WebBrowser.
    ''' </summary>
    Friend WithEvents oWebBrowserLogoNew As efinTools.Utillities.WebBrowser.ucWebBrowserWebView2
    ''' <summary>
    ''' Setting SelectedIndex or SelectedTab in code raises the same Selecting, Selected and
    ''' SelectedIndexChanged events as a user click. Switching between the standard and customize
    ''' template pages from code therefore runs those handlers too.
    ''' </summary>
    Friend WithEvents TabControlQBTemplate As System.Windows.Forms.TabControl
    Friend WithEvents tpStandardTemplate As System.Windows.Forms.TabPage
    Friend WithEvents PanelStandard As System.Windows.Forms.Panel
    Friend WithEvents tpCustomizeTemplate As System.Windows.Forms.TabPage
    Friend WithEvents ToolStripGraph1 As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' The drawing-tool buttons are independent ToolStripButtons. ToolStrip does not make their
    ''' Checked states mutually exclusive, so any one-tool-at-a-time behaviour must come from code
    ''' that clears the other buttons.
    ''' </summary>
    Friend WithEvents PointLineButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents TrendLineButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ParellelButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents HorizontalButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents EllipseButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents RectangleButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents TextButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents PanelLeft As System.Windows.Forms.Panel
    Friend WithEvents ToolStripMenuSmall As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' The four edge ToolStripPanels plus ContentPanel form the parts of a ToolStripContainer-style
    ''' layout. A user can drag a ToolStrip from one ToolStripPanel to another, so code should not
    ''' assume a strip keeps its starting panel or row.
    ''' </summary>
    Friend WithEvents BottomToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents TopToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents RightToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents LeftToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents ContentPanel As System.Windows.Forms.ToolStripContentPanel
    Friend WithEvents QuickButtonDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripGraphRight As System.Windows.Forms.ToolStrip
    Friend WithEvents BTShowData As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShowIndicatorDialogButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ShowChartPropertiesDialogButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents btAddIndicator As System.Windows.Forms.ToolStripButton
    Friend WithEvents btRemoveIndicator As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResetZoomButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator26 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator27 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents QuickButtonNewTemplate As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents ToolStripToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonNews As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator35 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PanelButtonBrowser As System.Windows.Forms.Panel
    Friend WithEvents ToolStripButtonBrowser As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator33 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NewWebBrowserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripFavorites As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The chart-style items under this drop-down are plain menu items. Checked is not exclusive
    ''' among siblings, so showing exactly one style as selected depends on code unchecking the
    ''' rest.
    ''' </summary>
    Friend WithEvents ToolStripPS As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem126 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CandlePsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinePSMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BarPSMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenClosePSMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenkoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator42 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonVa As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsCmp As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' A Splitter resizes the docked control that sits next to it in docking order, not a control
    ''' named in its properties. Changing the Dock order or z-order of PanelNews and this splitter
    ''' changes which panel the user drags.
    ''' </summary>
    Friend WithEvents SplitterNews As System.Windows.Forms.Splitter
    Friend WithEvents btdisplayVolume As System.Windows.Forms.ToolStripButton
    Friend WithEvents btFN As System.Windows.Forms.ToolStripButton
    Friend WithEvents FeedbackMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents imglstPopup As System.Windows.Forms.ImageList
    ''' <summary>
    ''' A ContextMenuStrip appears only once it is assigned to a control's ContextMenuStrip property
    ''' or shown with Show. Its Opening event can be cancelled to suppress the menu for a given
    ''' click.
    ''' </summary>
    Friend WithEvents ContextMenuBCSNewsBar As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TimerDragDrop As System.Windows.Forms.Timer
    Friend WithEvents LabelSymbol As System.Windows.Forms.Label
    ''' <summary>
    ''' SplitterQuickBar follows the same docking rule as SplitterNews: it resizes whichever docked
    ''' neighbour precedes it. The separate TimerResizeQuickBar and LineResizeBar fields mean that
    ''' resizing is not limited to what the splitter does on its own.
    ''' </summary>
    Friend WithEvents SplitterQuickBar As System.Windows.Forms.Splitter
    Friend WithEvents TimerResizeQuickBar As System.Windows.Forms.Timer
    Friend WithEvents LineResizeBar As System.Windows.Forms.PictureBox
    Friend WithEvents QuickSaveAs As System.Windows.Forms.ToolStripButton
    Friend WithEvents QuickSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelLoading As System.Windows.Forms.Panel
    ''' <summary>
    ''' System.Windows.Forms.WebBrowser hosts the Internet Explorer engine. Inside an application it
    ''' renders in an old compatibility mode unless the executable has a value under the
    ''' FEATURE_BROWSER_EMULATION key named by BrowserEmulationKey below. WebBrowserPrint is the
    ''' same control type and follows the same rule.
    ''' </summary>
    Friend WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PanelMdi As System.Windows.Forms.Panel
    Friend WithEvents menuStatustfex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PinQuickBar As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' One ToolTip component serves many controls. Text is attached per control with SetToolTip,
    ''' and a later call for the same control replaces the earlier text instead of adding to it.
    ''' </summary>
    Friend WithEvents ttDescription As System.Windows.Forms.ToolTip
    Friend WithEvents btCloseToolbarGraph As System.Windows.Forms.Button
    Friend WithEvents tsIR As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelSubMainIR As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lbIRLast As System.Windows.Forms.Label
    Friend WithEvents lbIRChg As System.Windows.Forms.Label
    Friend WithEvents lbIRSymbol As System.Windows.Forms.Label
    Friend WithEvents lbIRPerChg As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' TimerIR and TimerIR2 are separate UI-thread timers. Each has its own Interval and Enabled
    ''' state, and stopping one does not stop the other.
    ''' </summary>
    Friend WithEvents TimerIR As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator36 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TimerHotkey As System.Windows.Forms.Timer
    Friend WithEvents PanelBtNewsBars As System.Windows.Forms.Panel
    ''' <summary>
    ''' Node icons come from the ImageList assigned to the TreeView, presumably ImageListTV. If no
    ''' ImageList is assigned, ImageIndex and ImageKey on nodes are ignored and no icons are drawn.
    ''' </summary>
    Friend WithEvents TreeViewNewBars As System.Windows.Forms.TreeView
    Friend WithEvents ImageListTV As System.Windows.Forms.ImageList
    Friend WithEvents btHideTreeView As System.Windows.Forms.Button
    Friend WithEvents TmTimer As System.Windows.Forms.Timer
    Friend WithEvents BtHideBCS As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator43 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents PanelTopMenu As System.Windows.Forms.Panel
    Friend WithEvents SplitterBanner As System.Windows.Forms.Splitter
    Friend WithEvents PanelBannerBrowser As System.Windows.Forms.Panel
    Friend WithEvents CMIndexBoardSET As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' BackgroundWorker raises DoWork on a thread-pool thread. Controls may be touched only in
    ''' ProgressChanged and RunWorkerCompleted, which return to the UI thread. RunWorkerAsync throws
    ''' InvalidOperationException while IsBusy is True. The four theme workers are separate
    ''' instances, so they can run at the same time.
    ''' </summary>
    Friend WithEvents BgSetThemeControl As System.ComponentModel.BackgroundWorker
    Friend WithEvents BgSetThemeControl2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents BgSetThemeControl3 As System.ComponentModel.BackgroundWorker
    Friend WithEvents BgSetThemeControl4 As System.ComponentModel.BackgroundWorker
    Friend WithEvents LabelIRInfo As System.Windows.Forms.Label
    Friend WithEvents TimerIR2 As System.Windows.Forms.Timer
    Friend WithEvents PanelMainIR As System.Windows.Forms.Panel
    Friend WithEvents ServicesMenuiTem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubScireToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator44 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TimerFlashRealtime As System.Windows.Forms.Timer
    ''' <summary>
    ''' CMIndexBoardMainSET, CMIndexBoardMainTFEX and CMIndexBoardMainTFEXNew are three independent
    ''' menus. Which one a board shows depends only on which is assigned or passed to Show at run
    ''' time.
    ''' </summary>
    Friend WithEvents CMIndexBoardMainSET As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMIndexBoardMainTFEX As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpB As System.Windows.Forms.ToolStripButton
    Friend WithEvents DebugItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelCustomize As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents btAZ As System.Windows.Forms.Button
    Friend WithEvents btZA As System.Windows.Forms.Button
    ''' <summary>
    ''' A Forms timer does nothing until Enabled is True or Start is called. Setting Interval alone
    ''' never raises Tick.
    ''' </summary>
    Friend WithEvents TimerStartApplication As System.Windows.Forms.Timer
    Friend WithEvents tsGraphFormular As System.Windows.Forms.ToolStripButton
    Friend WithEvents QueueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataInTimmingGraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonSingleStk As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator48 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Contextdefaultview As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RecordViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DefaultViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuFB As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuTwitter As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' WebBrowserPrint is a second IE-engine WebBrowser. Navigation is asynchronous, so its
    ''' document is only complete once DocumentCompleted fires. Printing or reading Document before
    ''' then sees a partial page.
    ''' </summary>
    Friend WithEvents WebBrowserPrint As System.Windows.Forms.WebBrowser
    Friend WithEvents CrossHairBT As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator53 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HeikinashiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonRemoveXMLGraph As System.Windows.Forms.Button
    Friend WithEvents ButtonAddXMLGraph As System.Windows.Forms.Button
    Friend WithEvents LabelHideDate As System.Windows.Forms.Label
    Friend WithEvents PaneldtGraph As System.Windows.Forms.Panel
    Friend WithEvents MoveLeftChart As System.Windows.Forms.ToolStripButton
    Friend WithEvents MoveRightChart As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator57 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExpandYScaleChart As System.Windows.Forms.ToolStripButton
    Friend WithEvents CompressYScaleChart As System.Windows.Forms.ToolStripButton
    Friend WithEvents btFN2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator58 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' TimerRecieve, Timer3PB, TimerTPB, TimerTPS and Timer3PS all tick on the UI thread. If
    ''' several come due together, their handlers run one after another, never in parallel.
    ''' </summary>
    Friend WithEvents TimerRecieve As System.Windows.Forms.Timer
    Friend WithEvents Timer3PB As System.Windows.Forms.Timer
    Friend WithEvents TimerTPB As System.Windows.Forms.Timer
    Friend WithEvents TimerTPS As System.Windows.Forms.Timer
    Friend WithEvents Timer3PS As System.Windows.Forms.Timer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CMIndexBoardMainTFEXNew As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ts_maker As System.Windows.Forms.ToolStripButton
    Friend WithEvents ts_Expert As System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' bgWorkerLoadChart follows the BackgroundWorker rules above. Starting it again while it is
    ''' still busy throws instead of queueing a second load.
    ''' </summary>
    Friend WithEvents bgWorkerLoadChart As System.ComponentModel.BackgroundWorker
    Friend WithEvents MostActiveButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator59 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents menuPOSET As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' TimerTakeOver2015 is another UI-thread timer. Disabling it stops future ticks but does not
    ''' interrupt a handler that is already running.
    ''' </summary>
    Friend WithEvents TimerTakeOver2015 As System.Windows.Forms.Timer
    Friend WithEvents FiboTimeProButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HotToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewMenu_HotKeyList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewMenu_AlertPopup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SmartAlertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SymbolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TerToolStripMenuLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateDescriptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BannerBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QuickBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewsBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SmartBrownserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SmartRTD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FullScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsSettingsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AlertSettingsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HotKeySettingsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarketMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RankingMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FundamentalMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PortfolioTradeMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GraphMenuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewsMediaMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IndustryIndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SectorIndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForeignMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForeignIndexToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForeignExchangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComoditiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BankRateMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem73 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem74 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem76 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnalysisToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProbabilityAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TickerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BidOfferToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnalysisToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BetaViewToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BetaViewBySymbolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BetaViewBySectorlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SmartRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SectorSmartRankingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IndustrySmartRankingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SET50SmartRankingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SET100SmartRankingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sSETSmartRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MAISmartRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WarrantSmartRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DerivativeSmartRankingWarrantCallToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DerivativeSmartRankingWarrantPutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanBuySellTrendToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScanTopFundamentalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdvanceTechnicalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TotalScanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Form246ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StockInfoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShortFinanceialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FundamentalStatusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnalysisToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DividendAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NetProfitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RevenueAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PEPBVAVGAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NetProfitMarginAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewsMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ObviNexTVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem75 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem28 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LatOddLotSummaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TradeReportSummaryToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TFEXToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BlockTradeSummaryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NormalToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TFEXToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdvanceToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HighLowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSectorMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceSET50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceSET100 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETHDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceMai As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WarrantToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PriceTFEXNormalToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdvanceTFEXToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TFEXToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NormalToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExpandToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NormalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExpandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TFEXToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BestBidOfferToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BestBidOfferToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TradeLogAnalysisToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeAnalysisToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpreadPriceAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReturnAnalysisToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NVDRCostAverageToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TFEXToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TradeLogAnalysisToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeAnalysisToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FeatureAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImpactToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TFEXToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SectorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GainerToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoserToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MostActiveMainToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValueToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GainerToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoserToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MostActiveMaiToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValueToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GainerToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoserToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MostActiveForeignToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValueToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GainerToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoserToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MostActiveDWToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValueToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GainerToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoserToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MostActiveByPeriodToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValueToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MostSwingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MainToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaiToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForeignToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectedOpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GainerToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoserToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompareAvgVol5ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HorizontalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Top30PBVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Top30DividendYieldToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Top30PEToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Top30ActiveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Top30WarrantToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XDRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AccumulateNVDRRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MostActiveFutureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValueToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GainerToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoserToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenInterestToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MostActiveOptionToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValueToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GainerToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoserToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenInterestToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MostActiveSingleStockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValueToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GainerToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoserToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenInterestToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem58 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FiboTimeRetButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FundamentalRankingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComparativeRelativeStrengthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents txtSearchTemplate As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator40 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LockToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator47 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MarketInfoToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TFEXToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NormalScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WarrantToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CombinationSeriesToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NvdrRankingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FScoreGScoreAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SSETToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETHDSmartRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator45 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Unlike the drop-down buttons, a ToolStripSplitButton raises ButtonClick for its main face
    ''' and opens its items only from the arrow. Handling Click instead would fire for both parts.
    ''' </summary>
    Friend WithEvents ToolStripSplitButton2 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents BuyHorLineMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents SETCLMVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETTHSIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETCLMVSmartRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETTHSISmartRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PEPBVZoneAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETWBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SETWSSmartRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FundDataMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FundGraphToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator60 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator61 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FundRankingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FundScreenerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendFeedbackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator62 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BuyPackageItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NormalToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdvanceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TickerBiglotBSSet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TickerBigLotBSTfex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Best10BidOfferToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Vol10SpreadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestFormBuySellToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TestFormBuySellToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OrderLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TermsAndConditionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SET50FFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SET100FFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SET50FFSmartRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SET100FFSmartRankingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This is a ToolStripLabel rather than a Label, so it lives inside a ToolStrip's Items
    ''' collection and is laid out by that strip, not by the form.
    ''' </summary>
    Friend WithEvents lblTimeOutReadyDrawingTradeLine As System.Windows.Forms.ToolStripLabel
    Friend WithEvents pnlDrawInformationTradeLineOrder As System.Windows.Forms.Panel
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents pbHelpOnline As System.Windows.Forms.PictureBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents MenuefinTradeBar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents BarTradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoTradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TradeLineOrderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TradeLineOrderLogToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbtnTradeLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImportChartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlWebBrowserMainConfig As System.Windows.Forms.Panel
    Friend WithEvents ThailandFincialHealthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CPIVsInterestRateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DefensiveStrengthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ForeignInvestmentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OffensiveStrengthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator63 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StockAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents DRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ETFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DRToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ETFToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MostActiveButtonDR As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparatorMostActiveDR As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MostActiveDRToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValueToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GainerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlWebBrowserStampSession As System.Windows.Forms.Panel
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents pnlWebBrowserMain2 As System.Windows.Forms.Panel
    Friend WithEvents LIETFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeverageETFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InverseETFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeveragedInverseETFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MostActiveButtonETF As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparatorETF As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MostActiveETFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VolumeToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ValueToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GainerToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoserToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FundInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This is the last of the designer control fields. Everything below is hand-declared state
    ''' that the designer does not create.
    ''' </summary>
    Friend WithEvents DisclaimerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' An enum field starts at the member whose underlying value is 0, or at the raw value 0 if no
    ''' member has it. StatePanel and MouseStatePanel begin there until assigned.
    ''' </summary>
    Public StatePanel As StatePanelEnumeration
    Private MouseStatePanel As MouseStatePanelEnumeration
    ''' <summary>
    ''' These Public form references are Nothing until a form is created. After a modeless form is
    ''' closed it is disposed, but the field still holds the object, so reuse needs an IsDisposed
    ''' check, not just a Nothing test.
    ''' </summary>
    Public frmDetail As frmDetailNewsOLD
    Public frmReadNews As frmReadNewsDetailF
    Public frmReadNewsBCS As frmReadNewsDetailBCS
    Public frmSelectTemplateFolder As frmSelectTemplateFolder
    Public frmTemplate As frmDialogTemplate
    ''' <summary>
    ''' At class level, Dim declares a Private field. frmAllSymbol, frmPleaseLogin and the other Dim
    ''' fields below can be reached only from inside this class.
    ''' </summary>
    Dim frmAllSymbol As frmAllSymbol
    Dim frmPleaseLogin As frmLogineFinSmartPortalF
    Dim frmRemindUserExpired As frmRemindUserExpiredF
    Dim frmConfigHasProblem As frmLoadConfigHasProblem
    Dim frmSAlert As frmSmartAlert
    Public frmRSS As frmShowDetailRSS
    Public doGroupMSGTP As Boolean
    ''' <summary>
    ''' Here a whole form is declared WithEvents. Handles clauses on its events follow whatever
    ''' NewsBar instance is currently assigned, and setting the field to Nothing detaches them.
    ''' </summary>
    Friend WithEvents formNewBareFin As NewsBar
    ''' <summary>
    ''' Dictionary keys compare ordinally and case-sensitively by default, so "SET" and "set" are
    ''' two different entries. Add throws on a duplicate key, and the indexer throws
    ''' KeyNotFoundException for a missing key.
    ''' </summary>
    Dim dictQuickBar As Generic.Dictionary(Of String, clsQuickBarMenu)

#Region "Properties And Variable Define"
    ''' <summary>
    ''' frmDetailNewsInsight is Public like the other news forms. Code outside this class can
    ''' therefore replace or close it, and every user must allow for Nothing or a disposed instance.
    ''' </summary>
    Public frmDetailNewsInsight As frmDetailNewsInsight

    ''' <summary>
    ''' Each web service proxy is a separate WithEvents instance. A handler bound with Handles to
    ''' one proxy never fires for calls made through another, which keeps results from different
    ''' requests apart.
    ''' </summary>
    Friend WithEvents wsUserNewsSource As TorneRel.Libraries.WebService.wsRef.Service

    Friend WithEvents wsTfex As TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' wsTfex and wsTfexNewTFEX share a type but are independent instances. Settings such as a URL
    ''' or timeout made on one do not carry over to the other.
    ''' </summary>
    Friend WithEvents wsTfexNewTFEX As TorneRel.Libraries.WebService.wsRef.Service

    Friend WithEvents wsListedIR As TorneRel.Libraries.WebService.wsRef.Service
    Friend WithEvents wsGroupConfigAuthen As TorneRel.Libraries.WebService.wsRef.Service


#Region "Define object server proxy multi ipport"
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread unless SynchronizingObject is
    ''' set. Handlers must marshal to the UI thread with Invoke before touching controls. With the
    ''' default AutoReset True, a slow handler can overlap the next Elapsed.
    ''' </summary>
    Dim tmKeepLogToWebServiceRedis As Timers.Timer

    '-----‡∏ï‡∏±‡∏ß‡∏ª‡πÅ‡∏õ‡∏£‡∏õ‡∏∞‡∏Å‡∏≤‡∏®‡∏ï‡∏£‡∏ß‡∏à‡∏™‡∏≠‡∏ö doRegister ‡∏ß‡πà‡∏≤ form ‡πÇ‡∏´‡∏•‡∏î‡πÄ‡∏™‡∏£‡πá‡∏à find load template
    Dim tmCheckGetWebServiceTimestampDRx As Timers.Timer
    ''' <summary>
    ''' FlagReadyLoadTemplate is Public and starts False. Template loading that waits on it stays
    ''' blocked until some method sets it True.
    ''' </summary>
    Public FlagReadyLoadTemplate As Boolean
    Dim doCloseQuickBar As Boolean '‡πÑ‡∏ß‡πâ‡πÄ‡∏ä‡πá‡∏Ñ‡∏ß‡πà‡∏≤‡πÇ‡∏õ‡∏£‡πÅ‡∏Å‡∏£‡∏° Close Quick Bar ‡πÉ‡∏ä‡πà‡∏£‡∏∂‡πÄ‡∏õ‡∏•‡πà‡∏≤
    Dim doConvertTemplate As Boolean
    Dim doExpandNewsBar As Boolean
    Public doProgressBar As Boolean '‡πÑ‡∏ß‡πâ‡πÄ‡∏ä‡πá‡∏Ñ‡∏ß‡πà‡∏≤ ProgressBar End Task
    Dim doLoad As Boolean '‡πÑ‡∏ß‡πâ‡πÅ‡∏ó‡∏ô‡∏Å‡∏≤‡∏£ Action InitializeComponent ‡∏ß‡∏±‡∏ô‡∏ó‡∏µ‡πà 29 ‡∏ï.‡∏Ñ. 2554
    ''' <summary>
    ''' These Boolean guards all start False. Each one reads True only after a method assigns it,
    ''' and nothing in the declarations resets them.
    ''' </summary>
    Dim doStartSetIPPORT As Boolean
    Dim doSetUpProxyServer As Boolean
    Dim doStatePanelIR As Boolean
    Dim CanDragDrop As Boolean

#End Region

    ''' <summary>
    ''' SupportOldTFEX is Public, so any type that can reach the form can switch it. Its False
    ''' default applies until it is assigned.
    ''' </summary>
    Public SupportOldTFEX As Boolean
    Dim systemDirectory As String
    ''' <summary>
    ''' LoadSuccess is Public and starts False, so readers see False both before loading finishes
    ''' and after a load that never sets it.
    ''' </summary>
    Public LoadSuccess As Boolean

    ''' <summary>
    ''' These six workers follow the BackgroundWorker rules: DoWork off the UI thread, and
    ''' completion and progress back on it. Each is its own instance, so its busy state is tracked
    ''' separately.
    ''' </summary>
    Friend WithEvents bgWorkerLoadTemplate As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgWorkerSendSymbolLink As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgWorkerRegisterOCX As System.ComponentModel.BackgroundWorker
    Friend WithEvents BgWorkerLoadUserSetting As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' bgWorkerRunValuePB and bgWorkerPressHotkey are declared WithEvents, so their DoWork and
    ''' RunWorkerCompleted handlers can be bound with Handles once an instance is assigned.
    ''' </summary>
    Friend WithEvents bgWorkerRunValuePB As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgWorkerPressHotkey As System.ComponentModel.BackgroundWorker

    'QuickBar's Panel
    Dim PanelRelatedInfoQB As System.Windows.Forms.Panel
    ''' <summary>
    ''' These QuickBar panels are plain Dim fields, not designer controls. They stay Nothing and
    ''' belong to no Controls collection until code creates and adds them, and they cannot use
    ''' Handles.
    ''' </summary>
    Dim PanelBrokerQB As System.Windows.Forms.Panel
    Dim PanelStockFocusQB As System.Windows.Forms.Panel
    ''' <summary>
    ''' ObjectPanel is typed Object, so it can hold any panel or control. Reading its members needs
    ''' a cast or late binding, and a wrong cast fails only at run time.
    ''' </summary>
    Dim ObjectPanel As Object

    ''' <summary>
    ''' StartUpProxyConnection holds a clsConnectionSetting instance and is Nothing until assigned,
    ''' so any read before setup must check for Nothing.
    ''' </summary>
    Dim StartUpProxyConnection As clsConnectionSetting 'For Testing XP
    Dim strUrlConfig As String
    Dim strUrlWS As String
    Dim strAutorun As String

    ''' <summary>
    ''' This StringBuilder must be created before use. Append on a Nothing field throws
    ''' NullReferenceException, and reusing one builder requires Clear, or earlier text stays in
    ''' front.
    ''' </summary>
    Dim strTempGetStringHttpDomain As System.Text.StringBuilder 'String Get From Web Service Check
    Dim FileProxyXMLName As String
    Dim strErrorCheckingConfigProxy As String
    Dim strTempScriptSetBgColor As String
    ''' <summary>
    ''' Timestamps kept as strings sort by text, not by time. They compare correctly only when every
    ''' value has the same fixed width with the most significant part first. For example, "10" sorts
    ''' before "2" as text even though 10 is greater than 2.
    ''' </summary>
    Dim strLatestGetDataConfigTimestamp As String


    ''' <summary>
    ''' bIsFromLoginManualSuccess starts False. It reads True only after a method sets it, and it
    ''' keeps that value until another assignment clears it.
    ''' </summary>
    Dim bIsFromLoginManualSuccess As Boolean
    Dim strTempAutoSingleSignOnPath As String 'This used to keep AutoSingleSingOn temporary

    ''' <summary>
    ''' These underscore-prefixed strings follow the usual backing-field naming. Like every Dim
    ''' field they are Private and start as Nothing.
    ''' </summary>
    Dim _OpenWithSymbolMain As String
    Dim _OpenWithSymbolTFEXMain As String

    ''' <summary>
    ''' oListCustomizeTemplate is Nothing until a List is created. A List keeps insertion order and
    ''' allows duplicate names, so the same template can appear twice unless code checks with
    ''' Contains.
    ''' </summary>
    Dim oListCustomizeTemplate As List(Of String)

    Public doAboutTemplate As Boolean 'Declare to cancel templateChanged when opened About Template  

    ''' <summary>
    ''' doLogout is a Private Boolean that starts False. Methods can read it to tell a deliberate
    ''' logout apart from other closing paths only once it has been set.
    ''' </summary>
    Dim doLogout As Boolean 'Declare for judgment
    ''' <summary>
    ''' This is an Integer counter. VB checks integer overflow by default, so incrementing past
    ''' 2,147,483,647 throws OverflowException rather than wrapping to a negative number. The same
    ''' holds for the other int...Number counters below.
    ''' </summary>
    Dim intGetTradeLineOrderNumber As Integer

    Friend WithEvents wsGetTradeLineOrder As TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' A form declared WithEvents, such as FormSavingWorkSpace here, lets this class handle its
    ''' events, for example FormClosed, with Handles on the current instance.
    ''' </summary>
    Friend WithEvents frmSaveWorkSpace As FormSavingWorkSpace



    ''' <summary>
    ''' arrCopyFolderNames is a fixed-size array that is Nothing until assigned. Reading Length or
    ''' an element before that throws, and growing it needs ReDim Preserve or a new array.
    ''' </summary>
    Dim arrCopyFolderNames As String()
    ''' <summary>
    ''' Queue(Of T) is first in, first out: Dequeue returns the oldest item and throws
    ''' InvalidOperationException when the queue is empty. It is not thread-safe, so access from a
    ''' thread-pool timer and from the UI thread at the same time needs a lock.
    ''' </summary>
    Dim oListOfCopyFolders As Queue(Of CopyFolderItem)
    ''' <summary>
    ''' tmCopyFolderFromMyDocument is a System.Timers.Timer, so its Elapsed handler runs off the UI
    ''' thread.
    ''' </summary>
    Dim tmCopyFolderFromMyDocument As Timers.Timer
    Dim bCopyFolderAction As Boolean

    ' Socket Data, PB, SET, TFEX
    Dim doSetIpport As Boolean
    ''' <summary>
    ''' doActivity is Public, so callers outside this class can change it as well as read it.
    ''' </summary>
    Public doActivity As Boolean '‡πÑ‡∏ß‡πâ‡πÄ‡∏ä‡πá‡∏Ñ‡∏Ñ‡∏ß‡∏≤‡∏° activity
    ''' <summary>
    ''' value_receive_temp is an Integer that starts at 0 and follows the default overflow checking
    ''' described above.
    ''' </summary>
    Dim value_receive_temp As Integer
    ''' <summary>
    ''' CurrentTimeOnDataIn is held as a string, so the text-ordering rule for string timestamps
    ''' applies to it as well.
    ''' </summary>
    Dim CurrentTimeOnDataIn As String

    ''' <summary>
    ''' WsUpateDate is a proxy declared WithEvents. falgUpdateDate is a separate Public Boolean flag
    ''' that starts False.
    ''' </summary>
    Friend WithEvents WsUpateDate As TorneRel.Libraries.WebService.wsRef.Service
    Public falgUpdateDate As Boolean
    ''' <summary>
    ''' In VB.NET a single As clause applies to every name in the list, so oMsg and oMsg3P are both
    ''' Message fields, both Nothing at first.
    ''' </summary>
    Dim oMsg, oMsg3P As Message
    ''' <summary>
    ''' oCurrentSymbolTPBTPS is a Public List, so other types can add or remove entries. Enumerating
    ''' it while another thread changes it throws InvalidOperationException.
    ''' </summary>
    Public oCurrentSymbolTPBTPS As List(Of String)
    Dim strMsgText As String
    ''' <summary>
    ''' dict3PB and dict3PS are Public dictionaries keyed by string. They follow the Dictionary
    ''' rules: the indexer overwrites on assignment, Add throws on a duplicate, and a read of a
    ''' missing key throws. Neither is thread-safe.
    ''' </summary>
    Public dict3PB As Dictionary(Of String, String)
    Public dict3PS As Dictionary(Of String, String)
    ''' <summary>
    ''' One As Boolean covers all six names, so every bIsFirstDataIn... flag is a Boolean starting
    ''' False. A first-data check that expects True needs an explicit reset.
    ''' </summary>
    Dim bIsFirstDataInPO, bIsFirstDataInTPB, bIsFirstDataInTPS, bIsFirstDataIn3P, bIsFirstDataIn3S, bIsFirstDataInLE As Boolean
    ''' <summary>
    ''' tmGroup3PB and tmGroup3PS are both System.Timers.Timer under the shared As clause, so their
    ''' Elapsed handlers run on thread-pool threads.
    ''' </summary>
    Dim tmGroup3PB, tmGroup3PS As Timers.Timer

    ' Smart Ranking 
    Dim bIsFirstDataInSS As Boolean
    ''' <summary>
    ''' tmCheckClearSessionDR is a thread-pool timer like the other System.Timers.Timer fields.
    ''' </summary>
    Dim tmCheckClearSessionDR As Timers.Timer
    ''' <summary>
    ''' The nested dictionary needs both levels created. The outer key maps to an inner
    ''' Dictionary(Of String, String), and reading an outer key that has no inner dictionary throws
    ''' before the inner lookup happens.
    ''' </summary>
    Dim dictClearDRSessionMarketCode As Dictionary(Of String, Dictionary(Of String, String))

    'TekeOver
    Public SizeDefault As Integer
    ''' <summary>
    ''' These size values are Integers starting at 0, so any layout that uses them before assignment
    ''' works with zero sizes.
    ''' </summary>
    Public SizeTouchScreen As Integer
    Dim SizeButtonDefault As Integer
    Dim SizeButtonTouchScreen As Integer
    ''' <summary>
    ''' Font wraps a GDI+ handle and implements IDisposable. When oFont1 or oFont2 is replaced,
    ''' ownership of the previous instance decides whether it needs disposing.
    ''' </summary>
    Public oFont1 As Font
    Dim oFont2 As Font
    ''' <summary>
    ''' FlagCurrentModeControl is a plain Integer. Nothing restricts it to the three listed codes,
    ''' and it starts at 0.
    ''' </summary>
    Dim FlagCurrentModeControl As Integer '=0 Normal '=1 touch '=2 samll size
    Dim intPositionX As Integer
    ''' <summary>
    ''' doTakeOver starts False, like the other Boolean guards in this class.
    ''' </summary>
    Dim doTakeOver As Boolean

    'Change Template from MenuBar
    Dim arrDataSETTemp As String()
    ''' <summary>
    ''' These template arrays are Nothing until assigned. arrDataSETTemp and arrSETData are separate
    ''' arrays, so filling one does not fill the other.
    ''' </summary>
    Dim arrSETData As String()
    Dim arrDataTFEXTemp As String()
    Dim arrTFEXData As String()

    ''' <summary>
    ''' intGetWsNewsSourceNumber is an Integer counter and follows the default overflow checking
    ''' described above.
    ''' </summary>
    Dim intGetWsNewsSourceNumber As Integer

    Dim doGetSymbol As Boolean

    ''' <summary>
    ''' These three key strings start as Nothing. Their contents come only from assignment at run
    ''' time.
    ''' </summary>
    Dim strGetInitialDataKeyAuth As String
    Dim strGetNewsOptionKeyAuth As String
    Dim strGetUserNewsSourceKeyAuth As String

    ''' <summary>
    ''' The empty parentheses make this an array of PopupNotifier that stays Nothing until created
    ''' or ReDim'd. Even then each slot is Nothing until a notifier is stored in it.
    ''' </summary>
    Public objPopupBrokerNews() As PopupNotifier

    Dim PathSubscribeService As String

    ''' <summary>
    ''' formSmartRTO is a Private frmSmartRTD reference. Like the other form fields, closing the
    ''' form disposes it without clearing the field.
    ''' </summary>
    Dim formSmartRTO As frmSmartRTD

    Dim doEndProcessStartUp As Boolean

    'ResizeQuickBar
    Dim doResize As Boolean
    Dim bResizeBrokerNews As Boolean

    ''' <summary>
    ''' CurrentFlagAutoRun is a string flag rather than a Boolean, so any comparison with it depends
    ''' on the exact text it holds, including case under ordinal comparison.
    ''' </summary>
    Dim CurrentFlagAutoRun As String
    ''' <summary>
    ''' tmQueue is a Forms timer, so its Tick handler runs on the UI thread between other messages.
    ''' </summary>
    Friend WithEvents tmQueue As System.Windows.Forms.Timer
    ''' <summary>
    ''' qMsg is the non-generic System.Collections.Queue, so it stores Object and items must be cast
    ''' when dequeued. Like the generic version it throws on an empty Dequeue and is not
    ''' thread-safe; Queue.Synchronized returns a locked wrapper if one is needed.
    ''' </summary>
    Dim qMsg As Queue

    ''' <summary>
    ''' The stamp-session timestamp is kept as a string, and the bIsNavigate... flags that follow
    ''' all start False.
    ''' </summary>
    Dim strLatestStampSessionTimestamp As String
    Dim bIsNavigateWebBrowserStampSessionNew As Boolean
    Dim bIsNavigateWebBrowserMainNew2 As Boolean
    Dim bIsNavigateWebBrowserMainConfigNew As Boolean

    ''' <summary>
    ''' oRemindUserExpired is a Public RemindUserExpiredItem, Nothing until assigned. The Latest...
    ''' string and its Boolean partner track the re-check separately.
    ''' </summary>
    Public oRemindUserExpired As RemindUserExpiredItem
    Dim strLatestGetWebServiceReCheckRemindUserExpired As String
    Dim bGetWebServiceReCheckRemindUserExpired As Boolean
    Dim strLatestGetTempSymbolDate As String
    ''' <summary>
    ''' wsReCheckRemindUserExpired and WsCheckStampSession are declared WithEvents, so each proxy's
    ''' events are handled only for calls made on that same instance.
    ''' </summary>
    Friend WithEvents wsReCheckRemindUserExpired As TorneRel.Libraries.WebService.wsRef.Service
    Friend WithEvents WsCheckStampSession As TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' Mind the names here: this field's type is the class frmPleaseLogin, while the field called
    ''' frmPleaseLogin holds a frmLogineFinSmartPortalF. Read each use by its context.
    ''' </summary>
    Dim frmRelogin As frmPleaseLogin

    Friend WithEvents WsStampSessionLogUser As TorneRel.Libraries.WebService.wsRef.Service
    ''' <summary>
    ''' BrowserStampCookies is a plain Dim WebBrowser. It is not WithEvents, so its events such as
    ''' DocumentCompleted need AddHandler, and it is not on the form until added to a Controls
    ''' collection.
    ''' </summary>
    Dim BrowserStampCookies As System.Windows.Forms.WebBrowser
    ''' <summary>
    ''' oWebBrowserStampSessionNew is the wrapper control again, this time declared WithEvents, so
    ''' Handles clauses can follow whatever instance is assigned.
    ''' </summary>
    Friend WithEvents oWebBrowserStampSessionNew As efinTools.Utillities.WebBrowser.ucWebBrowserWebView2

    ''' <summary>
    ''' doLoadDataQB, bIsGetQuickBar and doAddFavoriteToMenu are independent Boolean guards that
    ''' start False.
    ''' </summary>
    Dim doLoadDataQB As Boolean
    Dim bIsGetQuickBar As Boolean
    Dim doAddFavoriteToMenu As Boolean
    ''' <summary>
    ''' Despite their names these are TimeSpan values, not DateTime, and both start at
    ''' TimeSpan.Zero. EndDate - StartDate gives another TimeSpan; for example, 09:30:00 to 10:15:00
    ''' yields 00:45:00.
    ''' </summary>
    Dim StartDate, EndDate As TimeSpan
    Dim StartDate2, EndDate2 As TimeSpan
    ''' <summary>
    ''' countConnection is an Integer starting at 0, and it throws on overflow rather than wrapping.
    ''' </summary>
    Dim countConnection As Integer

    ''' <summary>
    ''' frmCompareGraph and frmToolsGraph are Public form references that can be Nothing or
    ''' disposed. The two doing... flags are Public Booleans that other types can set.
    ''' </summary>
    Public frmCompareGraph As frmCompareGraph
    Public frmToolsGraph As frmTools
    Public doingSelectChangeView As Boolean
    Public doingSaveGraphTemplate As Boolean

    ''' <summary>
    ''' _LastChartData and _LastChartName start as Nothing, so using them before the first
    ''' assignment needs a Nothing check.
    ''' </summary>
    Dim _LastChartData As String
    Dim _LastChartName As String
    ''' <summary>
    ''' booDragDrop is Public, unlike the Private CanDragDrop declared earlier. The two are separate
    ''' fields, and setting one does not affect the other.
    ''' </summary>
    Public booDragDrop As Boolean
    Dim bIsGetWsTitle As Boolean
    Dim intGetWsTitleAuthenNumber As Integer
    Dim doGetAuturized As Boolean
    Dim doGroupConfigAuthen As Boolean
    Dim bGetGroupConfigAuthen As Boolean
    ''' <summary>
    ''' ListVisibleMenu is Nothing until a List(Of Integer) is created. Integers in a List can
    ''' repeat, so Contains is the only guard against duplicates.
    ''' </summary>
    Dim ListVisibleMenu As List(Of Integer)
    Dim intGetWsMaxTimestampDRxNumber As Integer
    Dim intGetWsGroupConfigAuthenNumber As Integer
    ''' <summary>
    ''' wsGetConfigDataFromWebService is another proxy declared WithEvents. The
    ''' intGetConfigDataNumber counter beside it follows the Integer overflow rule.
    ''' </summary>
    Friend WithEvents wsGetConfigDataFromWebService As TorneRel.Libraries.WebService.wsRef.Service
    Dim intGetConfigDataNumber As Integer
    ''' <summary>
    ''' UseSSL is a Private Boolean starting False, so anything that reads it gets False until it is
    ''' set.
    ''' </summary>
    Dim UseSSL As Boolean

    Dim doPinQuickbar As Boolean
    ''' <summary>
    ''' wsQueryMeaning is declared WithEvents like the other proxies, and its handlers are tied to
    ''' this instance only.
    ''' </summary>
    Friend WithEvents wsQueryMeaning As TorneRel.Libraries.WebService.wsRef.Service

    ''' <summary>
    ''' frmDownloadFactSheet holds a frmDownloadFactSheetF reference. It is Nothing before creation
    ''' and disposed but still non-Nothing after the form closes.
    ''' </summary>
    Dim frmDownloadFactSheet As frmDownloadFactSheetF

    Dim doGetLastIR As Boolean
    ''' <summary>
    ''' Int16 holds −32,768 to 32,767. Under VB's default checking, counting past 32,767 throws
    ''' OverflowException rather than wrapping.
    ''' </summary>
    Dim doFlashNumIR As Int16

    ''' <summary>
    ''' These Public dictionaries map a string key to a browser instance. Removing an entry does not
    ''' dispose the control it held, and overwriting a key through the indexer drops the old
    ''' control's reference.
    ''' </summary>
    Public oWebBrowserSystemTradeNew As Dictionary(Of String, efinTools.Utillities.WebBrowser.ucWebBrowserWebView2)
    Public webBrowserSystemTrade As Dictionary(Of String, wcWebBrowserExtended)
    ''' <summary>
    ''' ListWSTrade is keyed by the proxy object itself. With default reference equality, a lookup
    ''' finds an entry only when given the very same Service instance that was added.
    ''' </summary>
    Dim ListWSTrade As Dictionary(Of TorneRel.Libraries.WebService.wsRef.Service, String)
    ''' <summary>
    ''' Both names share the As String clause, so User_i2Trade_Value and PATH_i2InfoFile are Public
    ''' strings that start as Nothing.
    ''' </summary>
    Public User_i2Trade_Value, PATH_i2InfoFile As String
    Dim strTradeLineOrderGraphMenuValue As String
    Dim strTradeLineOrderGraphMenuTemplateParam As String
    Dim strTradeLineOrderGraphMenuTemplateName As String
    ''' <summary>
    ''' The usage record counter is a Double. Whole numbers stay exact only up to 2^53, which is
    ''' 9,007,199,254,740,992; beyond that, adding 1 may leave the value unchanged.
    ''' </summary>
    Dim bInitialTimerKeepLogUsageGraphIndicatorToWebService As Boolean
    Dim dblRecordNumberLogUsageGraphIndicator As Double
    ''' <summary>
    ''' strTimestampCheckTradeNextDate is another string timestamp, so comparisons with it order
    ''' correctly only under a fixed-width format.
    ''' </summary>
    Dim strTimestampCheckTradeNextDate As String
    Dim intGetWsMaxFundInforNumber As Integer
    ''' <summary>
    ''' wsGetWebServiceTimestampDRx is a plain Dim, not WithEvents. Its events cannot use Handles
    ''' and must be wired with AddHandler, and removed with RemoveHandler before the instance is
    ''' replaced.
    ''' </summary>
    Dim wsGetWebServiceTimestampDRx As TorneRel.Libraries.WebService.wsRef.Service
    Dim dblRecordNumberLogUsageFeature As Double

    '------2021-06-02
    Dim oTaskDeleteTemplates As List(Of Task)
    '------------

    Dim bFirstShownBCS As Boolean

    ''' <summary>
    ''' doSETeFinTradeTemplate is a Private Boolean guard that starts False.
    ''' </summary>
    Dim doSETeFinTradeTemplate As Boolean

    ''' <summary>
    ''' CreateServiceComplete starts False. Any code that waits on it waits until something assigns
    ''' True.
    ''' </summary>
    Dim CreateServiceComplete As Boolean

    ''' <summary>
    ''' i_SmartAlert is a Private Integer starting at 0, with VB's overflow checking.
    ''' </summary>
    Private i_SmartAlert As Integer
    ''' <summary>
    ''' tmFlashRealtimeData and tmReceiveData are System.Timers.Timer fields, not the Forms timers
    ''' TimerFlashRealtime and TimerRecieve declared earlier. The similarly named pairs are
    ''' independent and tick on different threads.
    ''' </summary>
    Dim tmFlashRealtimeData As Timers.Timer
    Dim tmReceiveData As Timers.Timer
    ''' <summary>
    ''' bGetWsUploadDownloadTemplate is Public and starts False. oUpdateType starts at the zero
    ''' value of UpdateTemplateType.
    ''' </summary>
    Public bGetWsUploadDownloadTemplate As Boolean
    Dim oUpdateType As UpdateTemplateType
    Dim CurrentTemplate As String
    ''' <summary>
    ''' ListTemplateClose is Nothing until created, and as a List it can hold the same template name
    ''' more than once.
    ''' </summary>
    Dim ListTemplateClose As List(Of String)

    ''' <summary>
    ''' doSortAZ starts False. Any ordering that depends on it takes the not-A-to-Z branch until it
    ''' is set.
    ''' </summary>
    Dim doSortAZ As Boolean
    Dim intAllCustomizeTemplateNumber As Integer
    ''' <summary>
    ''' Each queued item is a whole List of Buttons and is dequeued oldest first. The inner lists
    ''' are references, so changing one after enqueueing also changes the queued item.
    ''' </summary>
    Dim oListAllTemplateButtons As Queue(Of List(Of Button))
    Dim oMasterButton As Button
    ''' <summary>
    ''' bIsRenderTemplatePanel is a Boolean guard starting False. oMasterButton just above it is
    ''' Nothing until assigned.
    ''' </summary>
    Dim bIsRenderTemplatePanel As Boolean
    ''' <summary>
    ''' tmRefreshTocom is a System.Timers.Timer declared WithEvents. Its Elapsed can be bound with
    ''' Handles, but the handler still runs on a thread-pool thread unless SynchronizingObject is
    ''' set.
    ''' </summary>
    Friend WithEvents tmRefreshTocom As Timers.Timer
    '===Check IE Version
    Private boolLean As Boolean
    ''' <summary>
    ''' strHtmlColorCode is a Private string that starts as Nothing.
    ''' </summary>
    Private strHtmlColorCode As String
    ''' <summary>
    ''' These registry paths are relative. Whichever hive they are opened under, HKEY_CURRENT_USER
    ''' or HKEY_LOCAL_MACHINE, decides their scope. Values under FEATURE_BROWSER_EMULATION are named
    ''' after an executable file and select the IE rendering mode for WebBrowser controls in that
    ''' process.
    ''' </summary>
    Private Const InternetExplorerRootKey As String = "Software\Microsoft\Internet Explorer"
    Private Const BrowserEmulationKey As String = "Software\Microsoft\Internet Explorer\Main\FeatureControl\FEATURE_BROWSER_EMULATION"
    ''' <summary>
    ''' Despite the Short suffix, this constant names the Internet Explorer Main key, two levels
    ''' above FeatureControl\FEATURE_BROWSER_EMULATION, not a shorter form of the emulation key
    ''' itself.
    ''' </summary>
    Private Const BrowserEmulationKeyShort As String = "Software\Microsoft\Internet Explorer\Main"
    ''' <summary>
    ''' strTradeLineOrderDisplayInfoInterval is held as text, so using it as a timer interval needs
    ''' parsing, and a non-numeric value fails at that step.
    ''' </summary>
    Dim strTradeLineOrderDisplayInfoInterval As String
    Dim bClickButtonTradeLineOrderAction As Boolean




    'Temporary
    Private intTempCountTestNumber As Integer
    ''' <summary>
    ''' _strLatestClickLoginTimestamp is a string timestamp; ordering it chronologically relies on a
    ''' fixed-width, most-significant-first format.
    ''' </summary>
    Dim _strLatestClickLoginTimestamp As String

    'Add prop for window2022
    Dim bIsDisplayFormRestarting As Boolean
    ''' <summary>
    ''' bIsDisplayFormBuyPackage is Public and starts False, so code outside the class can both read
    ''' and clear it.
    ''' </summary>
    Public bIsDisplayFormBuyPackage As Boolean

#End Region

#Region "Flash Window BCS Recieve"
    ' Declare these functions so you can use them while flashing a window.
    <System.Runtime.InteropServices.DllImport("user32", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)>
    Private Shared Function FlashWindow(ByVal hwnd As IntPtr, ByVal bInvert As Integer) As Integer
    End Function

#End Region


End Class
