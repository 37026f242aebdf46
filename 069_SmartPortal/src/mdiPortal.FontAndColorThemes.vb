' Pushes the current global font settings (mdlMain.MainFont) and colour settings (MainColor) out
' to the portal's open module windows, index bars, stand-alone forms and quick bar. SetFontConfig
' and SetColorFormClients walk the ModuleController windows of the templates in
' mdlMain.TemplateList. A doChangeAllTemplate flag decides whether they touch every template or
' only the active one, and then they refresh the news bar, the alert popup and the trade bar.
' SetIndexBoardColor, SetColorForms and SetColorQuickBar copy MainColor values onto fixed controls
' and forms, and SetColorForms also creates the Smart Alert form and starts its timer. Every
' method wraps its work in Try and logs failures through AddErrorToLog, so an exception ends that
' method's remaining steps without reaching the caller.
Imports SmartPortal.clsDataDefined
Imports SmartPortal.IndexBar
Imports SmartPortal.BarTrade
Imports SmartPortal.SmartAlert
Imports System.Reflection
Imports SmartPortal.Utility
Imports SmartPortal.Constant
Imports SmartPortal.SearchSymbol
Imports SmartPortal.mdcPortalMDIAddInControl
Partial Public Class mdiPortal
    ''' <summary>
    ''' Applies MainFont to windows; the scope depends on MainFont.doChangeAllTemplate. When it is
    ''' True, every window of every template is updated, plus the news bar and the alert popup. When
    ''' it is False, only the active template's windows are updated. Each form gets UpdateFont
    ''' before SettingFontController, in that order.
    ''' </summary>
    Public Sub SetFontConfig()
        Try
            With mdlMain.MainFont
                If mdlMain.MainFont.doChangeAllTemplate Then
                    ' Nested walk over all templates and their windows; with no templates or empty
                    ' templates the loops simply do nothing.
                    For Each templateItem As Template In mdlMain.TemplateList.Templates
                        For Each mc As ModuleController In templateItem.Windows
                            mc.Form.UpdateFont()
                            mc.Form.SettingFontController()
                        Next
                    Next
                    ' The news bar takes its font name from FontNameProperty, but its size is
                    ' fixed at 11 whatever MainFont.FontSize holds.
                    If formNewBareFin IsNot Nothing AndAlso formNewBareFin.wcNewBareFin IsNot Nothing Then
                        formNewBareFin.wcNewBareFin.FontName = mdlMain.MainFont.FontNameProperty
                        formNewBareFin.wcNewBareFin.FontSize = 11
                    End If
                    ' The alert popup is refreshed only on the all-templates path; the
                    ' active-template path leaves it as it was.
                    mdlMain.frmAlertPopupWindow.SetFontValue()
                Else
                    ' ActiveTemplate is used here without a Nothing check. If it is Nothing, the
                    ' NullReferenceException is logged below and the trade-bar steps that follow
                    ' are skipped.
                    For Each mc As ModuleController In mdlMain.TemplateList.ActiveTemplate.Windows
                        mc.Form.UpdateFont()
                        mc.Form.SettingFontController()
                    Next
                End If
                ' The active template is re-stored by name and LabelSymbol gets a fresh Font, but
                ' only while the main trade bar exists.
                If mdlMain.BarTradeMain IsNot Nothing Then
                    If mdlMain.TemplateList.ActiveTemplate IsNot Nothing Then
                        mdlMain.TemplateList.UpdateTemplate(mdlMain.TemplateList.ActiveTemplate.Name)
                    End If
                    ' A new Font is built on each call from FontName and FontSize, so LabelSymbol
                    ' follows later font changes.
                    LabelSymbol.Font = New Font(mdlMain.MainFont.FontName, mdlMain.MainFont.FontSize)
                End If
                ' BarTrade1 is checked separately from BarTradeMain, so it is refreshed even when
                ' the main trade bar is Nothing.
                If BarTrade1 IsNot Nothing Then
                    BarTrade1.BarTradeFont = New Font(mdlMain.MainFont.FontName, mdlMain.MainFont.FontSize)
                End If
            End With
        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the exception message
            ' and the line number that GetErrorLineNumber extracts from the exception.
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Recolours the SET and TFEX index boards and their menu strips from MainColor. Each board is
    ''' touched only when dictPermission holds its FeatureType key, so a user without index-bar
    ''' permission leaves those controls untouched.
    ''' </summary>
    Private Sub SetIndexBoardColor()
        Try
            If mdlMain.dictPermission.ContainsKey(FeatureType.IndexBarSET) Then
                IndexBoardSET.UpColor = MainColor.Up
                IndexBoardSET.DownColor = MainColor.Down
                IndexBoardSET.NoChgColor = MainColor.NoChg
                IndexBoardSET.NormalColor = MainColor.Normal
                IndexBoardSET.DateTimeColor = MainColor.DateTime
                IndexBoardSET.ValueColor = MainColor.Value
                IndexBoardSET.VolumeColor = MainColor.Volume

                ' The name menu alone gets the IndexSelectFont fore colour; the last, PO and
                ' change menus only get the IndexBar background.
                menunameset.ForeColor = MainColor.IndexSelectFont
                menunameset.BackColor = MainColor.IndexBar
                menulastset.BackColor = MainColor.IndexBar
                menuPOSET.BackColor = MainColor.IndexBar
                menuchgset.BackColor = MainColor.IndexBar

                ' Only the first level of the SET name menu's items is recoloured; typing them as
                ' ToolStripItem accepts any item kind, separators included.
                For Each item As ToolStripItem In menunameset.DropDownItems
                    item.ForeColor = MainColor.IndexSelectFont
                    item.BackColor = MainColor.IndexBar
                Next


            End If
            '============index TFEX ================================================
            If mdlMain.dictPermission.ContainsKey(FeatureType.IndexBarTFEX) Then
                ' The TFEX block mirrors the SET block, plus a status menu that takes both fore
                ' and back colours.
                IndexBoardTFEX.UpColor = MainColor.Up
                IndexBoardTFEX.DownColor = MainColor.Down
                IndexBoardTFEX.NoChgColor = MainColor.NoChg
                IndexBoardTFEX.NormalColor = MainColor.Normal
                IndexBoardTFEX.DateTimeColor = MainColor.DateTime
                IndexBoardTFEX.ValueColor = MainColor.Value
                IndexBoardTFEX.VolumeColor = MainColor.Volume

                menunametfex.ForeColor = MainColor.IndexSelectFont
                menuStatustfex.ForeColor = MainColor.IndexSelectFont
                menuStatustfex.BackColor = MainColor.IndexBar
                menunametfex.BackColor = MainColor.IndexBar
                menudealtfex.BackColor = MainColor.IndexBar
                menuvoltfex.BackColor = MainColor.IndexBar

                ' Items are typed as ToolStripMenuItem, so any other item kind in this menu raises
                ' InvalidCastException. That exception is logged below and leaves the remaining
                ' TFEX items unstyled.
                For Each item As ToolStripMenuItem In menunametfex.DropDownItems
                    item.ForeColor = MainColor.IndexSelectFont
                    item.BackColor = MainColor.IndexBar

                    ' Besides the items themselves, the drop-down of each of the two levels gets
                    ' the colours and Professional render mode, so an opened submenu matches the
                    ' bar. Items on a third level keep their own colours.
                    item.DropDown.ForeColor = MainColor.IndexSelectFont
                    item.DropDown.BackColor = MainColor.IndexBar
                    item.DropDown.RenderMode = ToolStripRenderMode.Professional
                    For Each itemsub As ToolStripMenuItem In item.DropDownItems
                        itemsub.ForeColor = MainColor.IndexSelectFont
                        itemsub.BackColor = MainColor.IndexBar

                        itemsub.DropDown.ForeColor = MainColor.IndexSelectFont
                        itemsub.DropDown.BackColor = MainColor.IndexBar
                        itemsub.DropDown.RenderMode = ToolStripRenderMode.Professional

                    Next
                Next


            End If

        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Applies MainColor to module windows in two passes. The first pass follows
    ''' MainColor.doChangeAllTemplate: the active template only, or every template plus the news bar
    ''' and alert popup. The second pass always sets the title-bar colours of the active template's
    ''' windows and of the windows listed in the browser menu.
    ''' </summary>
    Private Sub SetColorFormClients()
        Try
            If Not MainColor.doChangeAllTemplate Then
                If mdlMain.TemplateList.ActiveTemplate IsNot Nothing Then
                    ' Indexed loop over the active template's windows; with zero windows the
                    ' bounds are 0 To -1 and the body never runs.
                    For i As Integer = 0 To mdlMain.TemplateList.ActiveTemplate.Windows.Count - 1
                        Dim mc As ModuleController = mdlMain.TemplateList.ActiveTemplate.Windows.Item(i)
                        ' Each window has its own Try with an empty Catch, so one form failing in
                        ' SettingColorController or UpdateColor is dropped and the loop moves on
                        ' to the next window.
                        Try
                            mc.Form.SettingColorController()
                            mc.Form.UpdateColor()
                        Catch ex As Exception

                        End Try
                    Next
                End If
            Else
                ' The news bar takes the four MainColor values and then saves three of them to
                ' MainGeneral as HTML colour strings. For example, an unnamed colour made by
                ' Color.FromArgb(255, 0, 0) is stored as "#FF0000".
                If formNewBareFin IsNot Nothing AndAlso formNewBareFin.wcNewBareFin IsNot Nothing Then
                    With formNewBareFin
                        .wcNewBareFin.HotNewsColor = MainColor.HotNews
                        .wcNewBareFin.BgColor = MainColor.Bg
                        .wcNewBareFin.FontColor = MainColor.FontNews
                        .wcNewBareFin.FlashColor = MainColor.Flash

                        ' The strings are read back from the control's properties after
                        ' assignment, so MainGeneral stores whatever the control holds.
                        MainGeneral.FontNewsColoreFin = ColorTranslator.ToHtml(.wcNewBareFin.FontColor)
                        MainGeneral.BgColorNewsBareFin = ColorTranslator.ToHtml(.wcNewBareFin.BgColor)
                        MainGeneral.HotNewsColorNewsBareFin = ColorTranslator.ToHtml(.wcNewBareFin.HotNewsColor)
                    End With
                End If
                mdlMain.frmAlertPopupWindow.SetColorValue()
                ' Every window of every template is recoloured with the same per-window Try, so a
                ' failing form never stops the others.
                For i As Integer = 0 To mdlMain.TemplateList.Templates.Count - 1
                    Dim templateItem As Template = mdlMain.TemplateList.Templates.Item(i)
                    For j As Integer = 0 To templateItem.Windows.Count - 1
                        Dim mc As ModuleController = templateItem.Windows.Item(j)
                        Try
                            mc.Form.SettingColorController()
                            mc.Form.UpdateColor()
                        Catch ex As Exception

                        End Try
                    Next
                Next
            End If

            ' This pass runs whatever the flag says. Each window is compared by reference with
            ' CurrentForm: the match gets ActiveFormColor, the rest get DeActiveFormColor. When
            ' CurrentForm is Nothing, every window is drawn as inactive.
            If mdlMain.TemplateList.ActiveTemplate IsNot Nothing Then
                For i As Integer = 0 To mdlMain.TemplateList.ActiveTemplate.Windows.Count - 1
                    Dim mc As ModuleController = mdlMain.TemplateList.ActiveTemplate.Windows.Item(i)
                    mc.Form.FontColor = MainColor.TitleFontColor
                    If mdlMain.TemplateList.ActiveTemplate.CurrentForm IsNot Nothing Then
                        If mc Is mdlMain.TemplateList.ActiveTemplate.CurrentForm Then
                            mc.Form.FormColor = MainColor.ActiveFormColor
                        Else
                            mc.Form.FormColor = MainColor.DeActiveFormColor
                        End If
                    Else
                        mc.Form.FormColor = MainColor.DeActiveFormColor
                    End If
                    mc.Form.BorderColor = MainColor.BorderFormColor
                    mc.Form.Invalidate() ' the whole window: Mono throws on Invalidate(Region) with no Region set
                Next
                ' Each browser menu item carries its ModuleController in Tag. An item whose Tag is
                ' Nothing throws at the FontColor assignment, which is logged by the outer Catch
                ' and ends this pass.
                For Each itm As ToolStripDropDownItem In ToolStripBrowser.DropDownItems
                    Dim mc As ModuleController = itm.Tag
                    mc.Form.FontColor = MainColor.TitleFontColor
                    If mdlMain.TemplateList.ActiveTemplate.CurrentForm IsNot Nothing Then
                        If mc Is mdlMain.TemplateList.ActiveTemplate.CurrentForm Then
                            mc.Form.FormColor = MainColor.ActiveFormColor
                        Else
                            mc.Form.FormColor = MainColor.DeActiveFormColor
                        End If
                    Else
                        mc.Form.FormColor = MainColor.DeActiveFormColor
                    End If
                    mc.Form.BorderColor = MainColor.BorderFormColor
                    mc.Form.Invalidate() ' the whole window: Mono throws on Invalidate(Region) with no Region set
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Styles the stand-alone forms that are not module windows and enables Smart Alert when
    ''' permitted. A single bold title Font built from objFontName and objFontSize is shared by
    ''' every form styled here.
    ''' </summary>
    Private Sub SetColorForms()
        Try
            Dim fontTitle As Font = New Font(objFontName, objFontSize, FontStyle.Bold)
            ' Each form is styled only if it already exists. ResizepnlClient is called after
            ' TitleHeight and GripSize are assigned, so it works from the new sizes.
            If Not mdlMain.frmAlert Is Nothing Then
                mdlMain.frmAlert.FormColor = MainColor.ActiveFormColor
                mdlMain.frmAlert.BorderColor = MainColor.BorderFormColor
                mdlMain.frmAlert.FontColor = MainColor.TitleFontColor
                mdlMain.frmAlert.titleFont = fontTitle
                mdlMain.frmAlert.TitleHeight = SizeTitleBar
                mdlMain.frmAlert.GripSize = SizeGripBorder
                mdlMain.frmAlert.ResizepnlClient()
            End If

            ' The connection form gets only the three colours; its title font, title height and
            ' grip size are not changed here.
            If Not frmConnection Is Nothing Then
                frmConnection.FormColor = MainColor.ActiveFormColor
                frmConnection.BorderColor = MainColor.BorderFormColor
                frmConnection.FontColor = MainColor.TitleFontColor
            End If

            If Not mdlMain.frmHotKeyListView Is Nothing Then
                mdlMain.frmHotKeyListView.FormColor = MainColor.ActiveFormColor
                mdlMain.frmHotKeyListView.BorderColor = MainColor.BorderFormColor
                mdlMain.frmHotKeyListView.FontColor = MainColor.TitleFontColor
                mdlMain.frmHotKeyListView.titleFont = fontTitle
                mdlMain.frmHotKeyListView.TitleHeight = SizeTitleBar
                mdlMain.frmHotKeyListView.GripSize = SizeGripBorder
                mdlMain.frmHotKeyListView.ResizepnlClient()
            End If

            ' The standard-template form gets border, font and sizes but no FormColor, so its body
            ' colour is left as it was.
            If Not mdlMain.frmStandardTemplate Is Nothing Then
                mdlMain.frmStandardTemplate.BorderColor = MainColor.BorderFormColor
                mdlMain.frmStandardTemplate.FontColor = MainColor.TitleFontColor
                mdlMain.frmStandardTemplate.titleFont = fontTitle
                mdlMain.frmStandardTemplate.TitleHeight = SizeTitleBar
                mdlMain.frmStandardTemplate.GripSize = SizeGripBorder
                mdlMain.frmStandardTemplate.ResizepnlClient()
            End If

            If Not mdlMain.frmAlertPopupWindow Is Nothing Then
                mdlMain.frmAlertPopupWindow.FormColor = MainColor.ActiveFormColor
                mdlMain.frmAlertPopupWindow.BorderColor = MainColor.BorderFormColor
                mdlMain.frmAlertPopupWindow.FontColor = MainColor.TitleFontColor
                mdlMain.frmAlertPopupWindow.titleFont = fontTitle
                mdlMain.frmAlertPopupWindow.TitleHeight = SizeTitleBar
                mdlMain.frmAlertPopupWindow.GripSize = SizeGripBorder
                mdlMain.frmAlertPopupWindow.ResizepnlClient()
            End If

            If Not mdlFunctions.frmLoggingWindow Is Nothing Then
                mdlFunctions.frmLoggingWindow.FormColor = MainColor.ActiveFormColor
                mdlFunctions.frmLoggingWindow.BorderColor = MainColor.BorderFormColor
                mdlFunctions.frmLoggingWindow.FontColor = MainColor.TitleFontColor
                mdlFunctions.frmLoggingWindow.titleFont = fontTitle
                mdlFunctions.frmLoggingWindow.TitleHeight = SizeTitleBar
                mdlFunctions.frmLoggingWindow.GripSize = SizeGripBorder
                mdlFunctions.frmLoggingWindow.ResizepnlClient()
            End If

            ' Each call creates a new frmSmartAlert and replaces the reference held in frmSAlert.
            ' The timer, in contrast, is created only once and then reused with a 5000 ms
            ' interval, i.e. one tick every five seconds.
            If mdlMain.dictPermission.ContainsKey(FeatureType.SmartAlert) Then
                SmartAlertToolStripMenuItem.Enabled = True
                frmSAlert = New frmSmartAlert
                frmSAlert.FormColor = MainColor.ActiveFormColor
                frmSAlert.BorderColor = MainColor.BorderFormColor
                frmSAlert.FontColor = MainColor.TitleFontColor
                frmSAlert.titleFont = fontTitle
                frmSAlert.TitleHeight = SizeTitleBar
                frmSAlert.GripSize = SizeGripBorder
                frmSAlert.ResizepnlClient()
                If TimerSmartAlert Is Nothing Then
                    TimerSmartAlert = New Timer
                End If
                TimerSmartAlert.Enabled = True
                TimerSmartAlert.Interval = 5000
                TimerSmartAlert.Start()
            End If
        Catch ex As Exception
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#Region "SET MODULE BORDER FOR OTHER NON-MDI CHILD SCREEN."
    ''' <summary>
    ''' Declared WithEvents so the timer's events can be bound by Handles clauses in this class.
    ''' </summary>
    Private WithEvents TimerSmartAlert As Timer
#End Region
    ''' <summary>
    ''' Applies MainColor and the objFontName/objFontSize fonts to the quick bar and its panels,
    ''' buttons, grids and tool strips. The menu colouring runs only once QuickBarMenu exists and
    ''' LoadSuccess is set; the rest runs in any case.
    ''' </summary>
    Private Sub SetColorQuickBar()
        Try
            If QuickBarMenu IsNot Nothing AndAlso LoadSuccess Then
                PanelLeft.BackColor = MainColor.BgColorQuickBar
                QuickBarMenu.BackColor = MainColor.BgColorQuickBar
                ToolStripMenuSmall.BackColor = MainColor.BgColorQuickBar
                QuickBarMenu.bgColor = MainColor.BgTabColorQuickBar
                QuickBarMenu.BorderColor = MainColor.BorderColorQuickBar
                QuickBarMenu.FontColor = MainColor.FontColorQuickBar
                QuickBarMenu.HoverColor = MainColor.HoverColorQuickBar
                ' RefreshColorQuickBar is called after all the colour properties are set, then
                ' Refresh repaints the control.
                QuickBarMenu.RefreshColorQuickBar()
                QuickBarMenu.Refresh()
            End If
            Try
                ' Titles, buttons and tool strips use the bold font; grid contents use the regular
                ' font of the same name and size.
                Dim fontTitle As Font = New Font(objFontName, objFontSize, FontStyle.Bold)
                Dim fontREG As Font = New Font(objFontName, objFontSize, FontStyle.Regular)

                PanelQBTemplate.Font = fontTitle
                ToolStripQBTOP.Font = fontTitle
                TabControlQBTemplate.Font = fontTitle

                If mdlMain.dictQuickTabControl.Count > 0 Then
                    For Each tabcontain As TabControl In mdlMain.dictQuickTabControl
                        tabcontain.Font = fontTitle
                    Next
                End If

                PanelCustomize.BackColor = MainColor.BgTabColorQuickBar
                PanelCustomize.ForeColor = MainColor.FontColorQuickBar
                PanelStandard.BackColor = MainColor.BgTabColorQuickBar
                PanelStandard.ForeColor = MainColor.FontColorQuickBar

                ' Every control in the panel is cast to Button. Any other control type throws
                ' InvalidCastException, which is logged at the outer Catch and skips the customize
                ' panel, grids and tool strips too.
                If PanelStandard.Controls.Count > 0 Then
                    For i As Integer = 0 To PanelStandard.Controls.Count - 1
                        Dim btn As Button = CType(PanelStandard.Controls.Item(i), Button)
                        btn.Font = fontTitle
                        ' Button height follows the title font size. With objFontSize 9, the size
                        ' is below 10 and the button takes SizeDefault; with 10 or more it takes
                        ' SizeTouchScreen.
                        If fontTitle.Size < 10 Then
                            btn.Height = SizeDefault
                        Else
                            btn.Height = SizeTouchScreen
                        End If
                        btn.BackColor = MainColor.BgColorQuickBar
                        btn.ForeColor = MainColor.FontColorQuickBar
                        btn.FlatAppearance.BorderColor = MainColor.BorderColorQuickBar
                        btn.FlatAppearance.MouseOverBackColor = MainColor.HoverColorQuickBar
                        btn.AutoEllipsis = True
                        btn.Refresh()
                        btn = Nothing
                    Next
                End If

                ' Same styling as the standard panel, applied to the customize panel's buttons.
                If PanelCustomize.Controls.Count > 0 Then
                    For i As Integer = 0 To PanelCustomize.Controls.Count - 1
                        Dim btn As Button = CType(PanelCustomize.Controls.Item(i), Button)
                        btn.Font = fontTitle
                        If fontTitle.Size < 10 Then
                            btn.Height = SizeDefault
                        Else
                            btn.Height = SizeTouchScreen
                        End If
                        btn.BackColor = MainColor.BgColorQuickBar
                        btn.ForeColor = MainColor.FontColorQuickBar
                        btn.FlatAppearance.BorderColor = MainColor.BorderColorQuickBar
                        btn.FlatAppearance.MouseOverBackColor = MainColor.HoverColorQuickBar
                        btn.AutoEllipsis = True
                        btn.Refresh()
                        btn = Nothing
                    Next
                End If

                ' Grid styling has its own Try, so a failure here is logged but the tool-strip
                ' styling below still runs.
                Try
                    If mdlMain.dictQuickBarGridView.Count > 0 Then
                        For Each grid As DataGridView In mdlMain.dictQuickBarGridView
                            grid.Font = fontREG
                            With grid
                                .BackgroundColor = MainColor.BgTabColorQuickBar
                                .GridColor = MainColor.BorderColorQuickBar
                                .Font = fontREG
                                .RowsDefaultCellStyle.SelectionForeColor = MainColor.FontColorQuickBar
                                .RowsDefaultCellStyle.ForeColor = MainColor.FontColorQuickBar
                                .RowsDefaultCellStyle.SelectionBackColor = MainColor.BgColorQuickBar
                                .RowsDefaultCellStyle.BackColor = MainColor.BgColorQuickBar
                                .RowsDefaultCellStyle.Font = fontREG
                                ' The inner Try covers one grid's rows; a row failure is logged
                                ' and the loop moves on to the next grid.
                                Try
                                    ' Rows are walked from last to first. The first cell is
                                    ' restyled only when its ToolTipText is empty, so cells
                                    ' carrying a tooltip keep their own colours. Restyled cells
                                    ' take the tab background, while the rows take the bar
                                    ' background.
                                    For i As Integer = .Rows.Count - 1 To 0 Step -1
                                        .Rows(i).DefaultCellStyle.Font = fontREG
                                        If .Rows(i).Cells(0).ToolTipText = "" Then
                                            .Rows(i).Cells(0).Style.SelectionForeColor = MainColor.FontColorQuickBar
                                            .Rows(i).Cells(0).Style.ForeColor = MainColor.FontColorQuickBar
                                            .Rows(i).Cells(0).Style.SelectionBackColor = MainColor.BgTabColorQuickBar
                                            .Rows(i).Cells(0).Style.BackColor = MainColor.BgTabColorQuickBar
                                            .Rows(i).Cells(0).Style.Font = fontREG
                                        End If

                                    Next
                                Catch ex As Exception
                                    AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                                End Try
                            End With
                        Next
                    End If
                Catch ex As Exception
                    AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                End Try

                ' Quick-bar tool strips use the window title-bar colours (ActiveFormColor and
                ' TitleFontColor) rather than the quick-bar palette. An exception in this block is
                ' caught and dropped without logging.
                Try
                    If mdlMain.dictQuickBarToolStrip.Count > 0 Then
                        For Each menu As ToolStrip In mdlMain.dictQuickBarToolStrip
                            menu.BackColor = MainColor.ActiveFormColor
                            menu.ForeColor = MainColor.TitleFontColor
                            For Each item As ToolStripItem In menu.Items
                                item.BackColor = MainColor.ActiveFormColor
                                item.ForeColor = MainColor.TitleFontColor
                                item.Font = fontTitle
                            Next
                        Next
                    End If
                    ' The top strip is styled even when dictQuickBarToolStrip is empty.
                    ToolStripQBTOP.BackColor = MainColor.ActiveFormColor
                    ToolStripQBTOP.ForeColor = MainColor.TitleFontColor
                    For Each item As ToolStripItem In ToolStripQBTOP.Items
                        item.BackColor = MainColor.ActiveFormColor
                        item.ForeColor = MainColor.TitleFontColor
                        item.Font = fontTitle
                    Next
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Catches failures in the font, panel and button steps, such as a non-Button
                ' control in either panel.
                AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        Catch ex As Exception
            ' Outer Catch; it is reached only by failures in the quick-bar menu block, because the
            ' nested Try above handles everything after it.
            AddErrorToLog(MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
