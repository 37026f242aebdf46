' Applies the theme held in MainColor to the portal's main window. This covers task-bar and menu
' colors, plus a size mode (default or touch screen) that sets fonts, panel and toolbar-button
' sizes, and the title-bar and grip sizes of hosted module windows. SetColorOption is the public
' entry point: it starts a BackgroundWorker whose DoWork uses Invoke to run SetSizeMainControl on
' the UI thread. When the mode has changed, that method starts a second worker, which in turn
' invokes SetFormClientSize. SetSizeMainControl writes the shared fields oFont1, oFont2,
' objFontName, objFontSize, SizeTitleBar and SizeGripBorder, and SetFormClientSize reads them, so
' their order matters. Each Try block passes failures to AddErrorToLog instead of rethrowing.
Imports TorneRel.Windows.Forms
Imports TorneRel.Windows.Forms.WebBrowserExtend
Imports TorneRel.Windows.Forms.TradeLineOrder
Imports System.Xml.Serialization
Imports SmartPortal.Constant.ModuleConstant
Imports TorneRel.Libraries.WebService
Imports System.ComponentModel
Imports SmartPortal.Constant
Imports SmartPortal.WebService
Imports TorneRel.Libraries.Serialization
Imports SmartPortal.DataManagement.Content

Partial Public Class mdiPortal
    Inherits Form

    ''' <summary>
    ''' Gives the browser, tool, news, volume and tree-view toolstrip controls the task-bar
    ''' background and font colors. The assignments run in sequence, so an exception part-way leaves
    ''' the later controls in their previous colors.
    ''' </summary>
    Private Sub SetColorTaskBar()
        Try
            Me.ToolStripButtonBrowser.BackColor = MainColor.BgColorTaskBar
            Me.ToolStripButtonBrowser.ForeColor = MainColor.FontColorTaskBar

            Me.ToolStripGroupBrowser.BackColor = MainColor.BgColorTaskBar
            Me.ToolStripGroupBrowser.ForeColor = MainColor.FontColorTaskBar

            ButtonWebBrowser.BackColor = mdlMain.MainColor.BgColorTaskBar
            ButtonWebBrowser.ForeColor = mdlMain.MainColor.FontColorTaskBar

            ToolStripToolBar.BackColor = mdlMain.MainColor.BgColorTaskBar
            ToolStripToolBar.ForeColor = mdlMain.MainColor.FontColorTaskBar

            btdisplayVolume.BackColor = mdlMain.MainColor.BgColorTaskBar
            btdisplayVolume.ForeColor = mdlMain.MainColor.FontColorTaskBar

            ToolStripButtonNews.BackColor = mdlMain.MainColor.BgColorTaskBar
            ToolStripButtonNews.ForeColor = mdlMain.MainColor.FontColorTaskBar

            btdisplayVolume.BackColor = mdlMain.MainColor.BgColorTaskBar
            btdisplayVolume.ForeColor = mdlMain.MainColor.FontColorTaskBar

            btHideTreeView.BackColor = mdlMain.MainColor.BgColorTaskBar
            btHideTreeView.ForeColor = mdlMain.MainColor.FontColorTaskBar

            ToolStripBrowser.BackColor = MainColor.BgColorTaskBar
            ToolStripBrowser.ForeColor = MainColor.FontColorTaskBar

        Catch ex As Exception
            ' The log entry reads "declaring type, method signature : message, line" and is built
            ' from reflection on the running method. The other Catch blocks in this class use the
            ' same pattern.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Colors the drop-down panel of each listed menu item, not the top-level item itself, so any
    ''' menu opened afterwards shows the drop-down background and menu font color. The list covers
    ''' both top-level menus and nested submenus, such as the separate SET and TFEX branches. As in
    ''' SetColorTaskBar, an exception stops the sequence and the drop-downs after it keep their old
    ''' colors.
    ''' </summary>
    Private Sub SetColorMenustrip()
        Try
            ViewMenu.DropDown.BackColor = MainColor.DropDownMenuBarBg
            ViewMenu.DropDown.ForeColor = MainColor.MenuBarFontColor

            ServicesMenuiTem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            ServicesMenuiTem.DropDown.ForeColor = MainColor.MenuBarFontColor

            FileMenu.DropDown.BackColor = MainColor.DropDownMenuBarBg
            FileMenu.DropDown.ForeColor = MainColor.MenuBarFontColor

            MarketMenu.DropDown.BackColor = MainColor.DropDownMenuBarBg
            MarketMenu.DropDown.ForeColor = MainColor.MenuBarFontColor

            PriceMenu.DropDown.BackColor = MainColor.DropDownMenuBarBg
            PriceMenu.DropDown.ForeColor = MainColor.MenuBarFontColor

            RankingMenu.DropDown.BackColor = MainColor.DropDownMenuBarBg
            RankingMenu.DropDown.ForeColor = MainColor.MenuBarFontColor

            ScanMenu.DropDown.BackColor = MainColor.DropDownMenuBarBg
            ScanMenu.DropDown.ForeColor = MainColor.MenuBarFontColor

            FundamentalMenu.DropDown.BackColor = MainColor.DropDownMenuBarBg
            FundamentalMenu.DropDown.ForeColor = MainColor.MenuBarFontColor

            PortfolioTradeMenu.DropDown.BackColor = MainColor.DropDownMenuBarBg
            PortfolioTradeMenu.DropDown.ForeColor = MainColor.MenuBarFontColor

            GraphMenuNew.DropDown.BackColor = MainColor.DropDownMenuBarBg
            GraphMenuNew.DropDown.ForeColor = MainColor.MenuBarFontColor

            NewsMediaMenu.DropDown.BackColor = MainColor.DropDownMenuBarBg
            NewsMediaMenu.DropDown.ForeColor = MainColor.MenuBarFontColor

            HotToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            HotToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            SettingToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            SettingToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            AnalysisToolStripMenuItem1.DropDown.BackColor = MainColor.DropDownMenuBarBg
            AnalysisToolStripMenuItem1.DropDown.ForeColor = MainColor.MenuBarFontColor

            PriceListToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            PriceListToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            BidOfferToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            BidOfferToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            AnalysisToolStripMenuItem2.DropDown.BackColor = MainColor.DropDownMenuBarBg
            AnalysisToolStripMenuItem2.DropDown.ForeColor = MainColor.MenuBarFontColor

            BetaViewToolStripMenuItem1.DropDown.BackColor = MainColor.DropDownMenuBarBg
            BetaViewToolStripMenuItem1.DropDown.ForeColor = MainColor.MenuBarFontColor

            TickerToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            TickerToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            ToolStripMenuItem15.DropDown.BackColor = MainColor.DropDownMenuBarBg
            ToolStripMenuItem15.DropDown.ForeColor = MainColor.MenuBarFontColor

            SETToolStripMenuItem1.DropDown.BackColor = MainColor.DropDownMenuBarBg
            SETToolStripMenuItem1.DropDown.ForeColor = MainColor.MenuBarFontColor

            TFEXToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            TFEXToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            SETToolStripMenuItem2.DropDown.BackColor = MainColor.DropDownMenuBarBg
            SETToolStripMenuItem2.DropDown.ForeColor = MainColor.MenuBarFontColor

            TFEXToolStripMenuItem1.DropDown.BackColor = MainColor.DropDownMenuBarBg
            TFEXToolStripMenuItem1.DropDown.ForeColor = MainColor.MenuBarFontColor

            SETToolStripMenuItem3.DropDown.BackColor = MainColor.DropDownMenuBarBg
            SETToolStripMenuItem3.DropDown.ForeColor = MainColor.MenuBarFontColor

            TFEXToolStripMenuItem2.DropDown.BackColor = MainColor.DropDownMenuBarBg
            TFEXToolStripMenuItem2.DropDown.ForeColor = MainColor.MenuBarFontColor

            SETToolStripMenuItem4.DropDown.BackColor = MainColor.DropDownMenuBarBg
            SETToolStripMenuItem4.DropDown.ForeColor = MainColor.MenuBarFontColor

            TFEXToolStripMenuItem3.DropDown.BackColor = MainColor.DropDownMenuBarBg
            TFEXToolStripMenuItem3.DropDown.ForeColor = MainColor.MenuBarFontColor

            SETToolStripMenuItem5.DropDown.BackColor = MainColor.DropDownMenuBarBg
            SETToolStripMenuItem5.DropDown.ForeColor = MainColor.MenuBarFontColor

            TFEXToolStripMenuItem4.DropDown.BackColor = MainColor.DropDownMenuBarBg
            TFEXToolStripMenuItem4.DropDown.ForeColor = MainColor.MenuBarFontColor


            ' Submenus under the ranking and most-active branches follow, each colored the same
            ' way as the ones above.
            ImpactToolStripMenuItem1.DropDown.BackColor = MainColor.DropDownMenuBarBg
            ImpactToolStripMenuItem1.DropDown.ForeColor = MainColor.MenuBarFontColor

            MostActiveMainToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            MostActiveMainToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            SETToolStripMenuItem6.DropDown.BackColor = MainColor.DropDownMenuBarBg
            SETToolStripMenuItem6.DropDown.ForeColor = MainColor.MenuBarFontColor

            MostActiveMaiToolStripMenuItem1.DropDown.BackColor = MainColor.DropDownMenuBarBg
            MostActiveMaiToolStripMenuItem1.DropDown.ForeColor = MainColor.MenuBarFontColor

            MostActiveForeignToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            MostActiveForeignToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            MostActiveDWToolStripMenuItem1.DropDown.BackColor = MainColor.DropDownMenuBarBg
            MostActiveDWToolStripMenuItem1.DropDown.ForeColor = MainColor.MenuBarFontColor

            MostActiveByPeriodToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            MostActiveByPeriodToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            MostSwingToolStripMenuItem1.DropDown.BackColor = MainColor.DropDownMenuBarBg
            MostSwingToolStripMenuItem1.DropDown.ForeColor = MainColor.MenuBarFontColor

            ProjectedOpenToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            ProjectedOpenToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            CompareAvgVol5ToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            CompareAvgVol5ToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            TopRankingToolStripMenuItem1.DropDown.BackColor = MainColor.DropDownMenuBarBg
            TopRankingToolStripMenuItem1.DropDown.ForeColor = MainColor.MenuBarFontColor

            MostActiveFutureToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            MostActiveFutureToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            MostActiveOptionToolStripMenuItem1.DropDown.BackColor = MainColor.DropDownMenuBarBg
            MostActiveOptionToolStripMenuItem1.DropDown.ForeColor = MainColor.MenuBarFontColor

            MostActiveSingleStockToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            MostActiveSingleStockToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            TFEXToolStripMenuItem5.DropDown.BackColor = MainColor.DropDownMenuBarBg
            TFEXToolStripMenuItem5.DropDown.ForeColor = MainColor.MenuBarFontColor

            SmartRankingToolStripMenuItem1.DropDown.BackColor = MainColor.DropDownMenuBarBg
            SmartRankingToolStripMenuItem1.DropDown.ForeColor = MainColor.MenuBarFontColor

            SectorSmartRankingToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            SectorSmartRankingToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            IndustrySmartRankingToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            IndustrySmartRankingToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            AnalysisToolStripMenuItem3.DropDown.BackColor = MainColor.DropDownMenuBarBg
            AnalysisToolStripMenuItem3.DropDown.ForeColor = MainColor.MenuBarFontColor

            ScreenToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            ScreenToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            ' Top-level menus that appear later in the menu bar are colored last.
            ForeignMenu.DropDown.BackColor = MainColor.DropDownMenuBarBg
            ForeignMenu.DropDown.ForeColor = MainColor.MenuBarFontColor

            BankRateMenu.DropDown.BackColor = MainColor.DropDownMenuBarBg
            BankRateMenu.DropDown.ForeColor = MainColor.MenuBarFontColor

            ToolStripSectorMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            ToolStripSectorMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

            BetaViewBySectorlToolStripMenuItem.DropDown.BackColor = MainColor.DropDownMenuBarBg
            BetaViewBySectorlToolStripMenuItem.DropDown.ForeColor = MainColor.MenuBarFontColor

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Re-lays out the main window for the size mode in MainColor.SizeControl. It picks fonts and
    ''' dimensions, applies the fonts to the menu, quick bar, tab control, graph toolbar and
    ''' date/chart inputs, then starts BgSetThemeControl4 so hosted windows pick up the new title
    ''' and grip sizes.
    ''' </summary>
    Private Sub SetSizeMainControl()
        Try
            ' FlagCurrentModeControl holds the mode last applied. When it already equals
            ' SizeControl the whole method does nothing, so repeated SetColorOption calls without
            ' a mode change neither resize controls nor start SetFormClientSize.
            If Me.FlagCurrentModeControl <> MainColor.SizeControl Then
                If MainColor.SizeControl = CONTROL_MODE.DEFAULT Then
                    ' In default mode both fonts use the same face and size. oFont2 is a clone, so
                    ' the tab control gets its own Font object rather than sharing oFont1.
                    oFont1 = New Font("TAHOMA", 8.25F)
                    oFont2 = oFont1.Clone
                    objFontName = "TAHOMA"
                    objFontSize = oFont1.Size
                    ' In this branch the left panel uses a literal 22, while the other panels use
                    ' SizeDefault. The touch branch uses SizeTouchScreen for all of them.
                    Me.PanelLeft.Width = 22
                    For Each tsi As ToolStripItem In ToolStripMenuSmall.Items
                        tsi.Height = SizeButtonDefault
                        tsi.Width = SizeButtonDefault
                    Next
                    Me.PanelBottom.Height = SizeDefault
                    ' Switches the custom tab control to its Framework display manager in default
                    ' mode. The touch branch selects Default instead.
                    TabControlTemplate.DisplayManager = CustomTabControl.TabControlDisplayManager.Framework
                    Me.PanelTop.Height = SizeDefault
                    Me.PanelRight.Width = SizeDefault
                    Me.btCloseToolbarGraph.Width = SizeDefault
                    For Each tsi As ToolStripItem In ToolStripGraph1.Items
                        tsi.Width = SizeButtonDefault
                        tsi.Height = SizeButtonDefault
                    Next
                    For Each tsi As ToolStripItem In ToolStripGraphRight.Items
                        tsi.Width = SizeButtonDefault
                        tsi.Height = SizeButtonDefault
                    Next
                    ToolStripMostActive.Height = SizeDefault
                    ToolStripMostActiveTFEX.Height = SizeDefault
                    ' In both modes the graph panel is 38 wider than the two date pickers
                    ' together: 103 + 103 + 38 = 244 here, and 130 + 130 + 38 = 298 in touch mode.
                    ' The chart combo box matches a single picker.
                    dtStartDate.Width = 103
                    dtEndDate.Width = 103
                    ComboBoxChart.Width = 103
                    PaneldtGraph.Width = 244
                    ' These values are not applied here. SetFormClientSize later copies them into
                    ' every module window's TitleHeight and GripSize.
                    SizeTitleBar = 17
                    SizeGripBorder = 4
                ElseIf MainColor.SizeControl = CONTROL_MODE.TOUCH_SCREEN Then
                    ' Touch mode uses a larger Cordia New font for menus and toolbars and a
                    ' separate 10.25-point Tahoma for the tab control. objFontName and objFontSize
                    ' follow oFont1, so module window titles will also use Cordia New at 16.25.
                    oFont1 = New Font("Cordia New", 16.25F)
                    oFont2 = New Font("TAHOMA", 10.25F)
                    objFontName = "Cordia New"
                    objFontSize = oFont1.Size
                    Me.PanelLeft.Width = SizeTouchScreen

                    For Each tsi As ToolStripItem In ToolStripMenuSmall.Items
                        ' The small menu toolbar buttons use a literal 30 in touch mode, while the
                        ' graph toolbars below use SizeButtonTouchScreen.
                        tsi.Height = 30
                        tsi.Width = 30
                    Next
                    Me.PanelBottom.Height = SizeTouchScreen
                    TabControlTemplate.DisplayManager = CustomTabControl.TabControlDisplayManager.Default
                    Me.PanelTop.Height = SizeTouchScreen
                    Me.PanelRight.Width = SizeTouchScreen
                    Me.btCloseToolbarGraph.Width = SizeTouchScreen
                    For Each tsi As ToolStripItem In ToolStripGraph1.Items
                        tsi.Width = SizeButtonTouchScreen
                        tsi.Height = SizeButtonTouchScreen
                    Next
                    For Each tsi As ToolStripItem In ToolStripGraphRight.Items
                        tsi.Width = SizeButtonTouchScreen
                        tsi.Height = SizeButtonTouchScreen
                    Next
                    ToolStripMostActive.Height = SizeTouchScreen
                    ToolStripMostActiveTFEX.Height = SizeTouchScreen
                    dtStartDate.Width = 130
                    dtEndDate.Width = 130
                    ComboBoxChart.Width = 130
                    PaneldtGraph.Width = 298
                    ' The touch title bar is 35 against 17 by default, and the resize grip is 8
                    ' against 4, which is twice the default.
                    SizeTitleBar = 35
                    SizeGripBorder = 8
                End If
                ' The mode is recorded before the fonts are assigned and the worker is started. If
                ' a later step throws, the next call with the same mode will be skipped by the
                ' guard above. If SizeControl matches neither branch, the flag is still updated
                ' and the fonts keep their previous values.
                Me.FlagCurrentModeControl = mdlMain.MainColor.SizeControl
                Me.MenuBar.Font = oFont1
                ' The cast makes the assignment go through Control's Font member, whatever
                ' QuickBarMenu's own declared type is.
                CType(QuickBarMenu, Control).Font = oFont1
                Me.TabControlTemplate.Font = oFont2
                Me.ToolStripGraph1.Font = oFont1
                Me.dtStartDate.Font = oFont1
                Me.dtEndDate.Font = oFont1
                Me.ComboBoxChart.Font = oFont1
                ' RunWorkerAsync returns at once. The worker's Invoke can only run
                ' SetFormClientSize once the UI thread finishes the current work, so it happens
                ' after this method and SetSizeClient have returned. If the worker is still busy
                ' from an earlier run, RunWorkerAsync raises InvalidOperationException, the Catch
                ' logs it, and SetSizeClient is not reached.
                BgSetThemeControl4.RunWorkerAsync()
                ' This runs on the UI thread before SetFormClientSize gets its turn.
                SetSizeClient()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the shared title font, title height and grip size into every hosted module form. It
    ''' first walks the windows of each template, then the forms listed under the browser
    ''' toolstrip's drop-down.
    ''' </summary>
    Private Sub SetFormClientSize()
        Try
            For Each t As Template In TemplateList.Templates
                For Each m As ModuleController In t.Windows
                    ' A new bold Font is built per window from objFontName and objFontSize, so
                    ' these fields must already have been set by SetSizeMainControl.
                    m.Form.titleFont = New Font(objFontName, objFontSize, FontStyle.Bold)
                    m.Form.TitleHeight = SizeTitleBar
                    m.Form.GripSize = SizeGripBorder
                Next
            Next
            ' Each drop-down item's Tag must hold a ModuleController. A Tag that is Nothing or of
            ' another type throws, and the Catch then skips the remaining items. Only these forms
            ' are told to resize their client panel; the template windows above only get the new
            ' values.
            For Each o As ToolStripDropDownItem In ToolStripBrowser.DropDownItems
                Dim m As ModuleController = o.Tag
                m.Form.titleFont = New Font(objFontName, objFontSize, FontStyle.Bold)
                m.Form.TitleHeight = SizeTitleBar
                m.Form.GripSize = SizeGripBorder
                m.Form.ResizepnlClient()
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' DoWork runs on a worker thread, but the controls belong to the UI thread. Invoke runs
    ''' SetSizeMainControl there and blocks this thread until it completes.
    ''' </summary>
    Private Sub BgSetThemeControl_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BgSetThemeControl.DoWork
        Me.Invoke(New SetThemeControlCallBack(AddressOf SetSizeMainControl))
    End Sub

    ''' <summary>
    ''' Uses the same marshalling pattern to run SetColorQuickBar on the UI thread.
    ''' </summary>
    Private Sub BgSetThemeControl2_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BgSetThemeControl2.DoWork
        Me.Invoke(New SetThemeControlCallBack2(AddressOf SetColorQuickBar))
    End Sub

    ''' <summary>
    ''' Uses the same marshalling pattern for the task-bar coloring.
    ''' </summary>
    Private Sub BgSetThemeControl3_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BgSetThemeControl3.DoWork
        Me.Invoke(New SetThemeControlCallBack3(AddressOf SetColorMenuStripAndTaskBar))
    End Sub

    ''' <summary>
    ''' Started by SetSizeMainControl. It runs SetFormClientSize on the UI thread after the main
    ''' controls have been resized.
    ''' </summary>
    Private Sub BgSetThemeControl4_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BgSetThemeControl4.DoWork
        Me.Invoke(New SetThemeControlCallBack4(AddressOf SetFormClientSize))
    End Sub

    ''' <summary>
    ''' Runs SetColorTaskBar only; SetColorMenustrip is not called from here.
    ''' </summary>
    Private Sub SetColorMenuStripAndTaskBar()
        SetColorTaskBar()
    End Sub
    ''' <summary>
    ''' Public trigger for re-applying the size mode. Because the work goes through
    ''' BgSetThemeControl, a call made while that worker is still running raises
    ''' InvalidOperationException, which is logged, and the request is dropped.
    ''' </summary>
    Public Sub SetColorOption()
        Try
            BgSetThemeControl.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
