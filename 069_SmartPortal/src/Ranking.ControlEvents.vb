' Connects the ranking grid control wcRanking1 to its hosting portal window and keeps the window's
' toolbar buttons, link menu and shared filter state in step with the grid. After each grid load,
' the LoadComplete handler counts loaded windows per category in shared counters and refreshes the
' filter button. It may start TmTimer once a category's count reaches its threshold, and it copies
' the grid's exclusion settings into the controller and into shared dictionaries keyed by feature
' type. Double-clicking a grid column either opens a chart or sends the symbol to linked windows
' through the portal's background worker. The remaining handlers forward grid events to the base
' form, and AddContextMenu builds the right-click menu.
Imports System.Windows.Forms
Imports System.Diagnostics.CodeAnalysis
Imports System.Threading

Partial Public Class Ranking
    Inherits SmartPortal.frmMainModule
#Region "Declare"
    'Required by the Windows Form Designer

    Private WithEvents tmReCheckButtonType As System.Timers.Timer
#End Region
#Region "Private Methods"

    ''' <summary>
    ''' Runs when tmReCheckButtonType elapses and re-enables toolbar buttons, but only for the
    ''' derivative-board loser feature when bytMainboard is 0 or 4. A System.Timers.Timer raises
    ''' Elapsed on a pool thread unless a synchronizing object is set, so the UI work is marshalled
    ''' with Invoke when needed.
    ''' </summary>
    Private Sub tmReCheckButtonType_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmReCheckButtonType.Elapsed
        Try
            ' Stopping first makes each Start of the timer give at most one recheck, even if the
            ' work below throws.
            tmReCheckButtonType.Stop()
            If bytMainboard = 0 OrElse bytMainboard = 4 Then
                If Me.Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardLoser Then
                    If Me.InvokeRequired Then
                        Me.Invoke(New EnableToolStripButtonHandler(AddressOf EnableToolStripButtonProcess))
                    Else
                        EnableToolStripButtonProcess()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Writes "declaring type, method signature : message, line" to the error log and
            ' swallows the exception; the other handlers in this class use the same pattern.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Syncs the filter toolbar button with the grid's FilterAvgValue5 flag and permission mode:
    ''' green or red check icons when enabled, gray variants when only visible, and hidden when
    ''' disabled. LoadComplete calls it after every load.
    ''' </summary>
    Private Sub CheckButtonFilter()
        Try
            ToolButton.doChecked = wcRanking1.FilterAvgValue5
            GetParameter()
            ' The three modes are tested in turn; if PermisionMode matches none of them, the
            ' button's visibility and icon are left as they were.
            If wcRanking1.PermisionMode = prjRanking.wcRanking.enumPermissionMode.Enable Then
                ToolButton.Enable = True
                ToolButton.Visible = True
                ToolButton.BackColor = Color.MidnightBlue
                If wcRanking1.FilterAvgValue5 Then
                    ToolButton.myIconImage = My.Resources.check_green_14x14
                Else
                    ToolButton.myIconImage = My.Resources.check_red_14x14
                End If
            ElseIf wcRanking1.PermisionMode = prjRanking.wcRanking.enumPermissionMode.Visible Then
                ToolButton.Visible = True
                ToolButton.Enable = False
                ToolButton.BackColor = Color.Gray
                If wcRanking1.FilterAvgValue5 Then
                    ToolButton.myIconImage = My.Resources.check_green_gray_14x14
                Else
                    ToolButton.myIconImage = My.Resources.check_red_gray_14x14
                End If
            ElseIf wcRanking1.PermisionMode = prjRanking.wcRanking.enumPermissionMode.Disable Then
                ToolButton.Visible = False
            End If
            ' Applied after the permission branches so an open not-authorised panel always hides
            ' and disables the button, whatever the permission mode set above.
            If pnlAuthorize.Visible = True Then
                ToolButton.Enable = False
                ToolButton.Visible = False
            End If
            ' Forces a repaint so the changed button state and icon appear right away.
            Me.Invalidate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Shows the not-authorised overlay. Once pnlAuthorize is visible, CheckButtonFilter keeps the
    ''' filter button hidden.
    ''' </summary>
    Private Sub ShowNotAuthorize()
        Try
            ' Centres PanelShowNotAuth in the form. The / operator gives Doubles that are
            ' converted to Integers for Point, e.g. a form 800 wide and a panel 300 wide give x =
            ' 400 - 150 = 250.
            Me.PanelShowNotAuth.Location = New Point(Me.Width / 2 - Me.PanelShowNotAuth.Width / 2, Me.Height / 2 - Me.PanelShowNotAuth.Height / 2)
            Me.pnlAuthorize.BringToFront()
            Me.pnlAuthorize.Visible = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Adds nothing to the base handling, so all context-menu clicks are handled by frmMainModule.
    ''' </summary>
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

#End Region
#Region "ComponentEvents"

    ''' <summary>
    ''' Activating the grid activates the hosting window through the base class.
    ''' </summary>
    Private Sub wcRanking1_Activated() Handles wcRanking1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Handles a double-click on a grid cell. The feature type decides which column holds the
    ''' symbol, which column acts as the link column, and the market prefix for the link. A click in
    ''' the symbol column opens a chart; a click in the link column sends the symbol to linked
    ''' windows. Feature types not listed leave the handler without any action.
    ''' </summary>
    Private Sub wcRanking1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Column As Integer) Handles wcRanking1.DoubleClickColumn
        Try
            Dim strSET As String = ""
            Dim intColumnSymbol As Byte
            Dim intColumnLink As Byte
            Select Case Me.Controller.FeatureTypeId
                Case FeatureType.MostActiveMainBoardValue, FeatureType.MostActiveMainBoardVolume, _
                    FeatureType.MostActiveMainBoardGainer, FeatureType.MostActiveMainBoardLoser,
                    FeatureType.MostActiveMAIValue, FeatureType.MostActiveMAIVolume,
                    FeatureType.MostActiveMAIGainer, FeatureType.MostActiveMAILoser,
                    FeatureType.MostActiveForeignValue, FeatureType.MostActiveForeignVolume,
                    FeatureType.MostActiveForeignGainer, FeatureType.MostActiveForeignLoser,
                    FeatureType.ProjectOpenGainer, FeatureType.ProjectOpenLoser,
                    FeatureType.MostSwingMainboard, FeatureType.MostSwingForeign, FeatureType.MostSwingMAI,
                    FeatureType.MostActiveDerivativeBoardGainer, FeatureType.MostActiveDerivativeBoardLoser, FeatureType.MostActiveDerivativeBoardValue, FeatureType.MostActiveDerivativeBoardVolume,
                    FeatureType.MostActiveDRBoardGainer, FeatureType.MostActiveDRBoardLoser, FeatureType.MostActiveDRBoardVolume, FeatureType.MostActiveDRBoardValue,
                    FeatureType.MostActiveETFBoardGainer, FeatureType.MostActiveETFBoardLoser, FeatureType.MostActiveETFBoardValue, FeatureType.MostActiveETFBoardVolume
                    ' For these SET boards the symbol is in column 2 and the link column is 3.
                    intColumnSymbol = 2
                    intColumnLink = 3
                    strSET = "SET"
                ' TFEX feature types use the same columns as the SET boards but send the "TFEX"
                ' prefix.
                Case FeatureType.MostActiveValueTFEX, FeatureType.MostActiveValueTFEXOption, FeatureType.MostActiveVolumeTFEX, _
                    FeatureType.MostActiveVolumeTFEXOption, FeatureType.MostActiveGainerTFEX,
                    FeatureType.MostActiveGainerTFEXOption, FeatureType.MostActiveLoserTFEX,
                    FeatureType.MostActiveLoserTFEXOption, FeatureType.MostActiveOpenIntTFEX,
                    FeatureType.MostActiveOpenIntTFEXOption, FeatureType.MostActiveGainerTfexSingleStk, FeatureType.MostActiveLoserTfexSingleStk, FeatureType.MostActiveOpenIntTfexSingleStk, FeatureType.MostActiveVolumeTfexSingleStk, FeatureType.MostActiveValueTfexSingleStk
                    intColumnSymbol = 2
                    intColumnLink = 3
                    strSET = "TFEX"
                ' Impact rankings have one extra leading column, so both target columns shift
                ' right by one.
                Case FeatureType.ImpactGainer, FeatureType.ImpactLoser
                    intColumnSymbol = 3
                    intColumnLink = 4
                    strSET = "SET"
                Case Else
                    Exit Sub
            End Select

            ' Example: for ImpactGainer, a double-click on column 4 with only FormLink2 set makes
            ' LinkModuleNumber 2 and sends "SET;ABC" for symbol " ABC ", after trimming.
            If Column = intColumnSymbol Then
                mdiPortal.OpenGraph(Symbol)
            ElseIf Column = intColumnLink Then
                ' The first link flag that is set wins, in order 1 to 4. If none is set,
                ' LinkModuleNumber is -1 and nothing is sent.
                If Me.FormLink Then
                    LinkModuleNumber = 1
                ElseIf Me.FormLink2 Then
                    LinkModuleNumber = 2
                ElseIf Me.FormLink3 Then
                    LinkModuleNumber = 3
                ElseIf Me.FormLink4 Then
                    LinkModuleNumber = 4
                Else
                    LinkModuleNumber = -1
                End If
                If LinkModuleNumber <> -1 Then
                    ' If the worker is still sending an earlier link, this request is dropped, not
                    ' queued.
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync(strSET & ";" & Symbol.Trim)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Passes the dragged symbol and its colour to the main application window, which handles the
    ''' drop.
    ''' </summary>
    Private Sub wcRanking1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcRanking1.Drag
        Try
            frmMainAppRef.Drag(Symbol, Color)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the grid finishes loading data. It records the load in the shared per-category
    ''' counters, then refreshes the buttons and publishes the grid's exclusion settings. Caption
    ''' stays empty for windows that are not built-in TFEX or SET most-active templates, and that
    ''' makes CheckEnableButton do nothing.
    ''' </summary>
    Private Sub wcRanking1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcRanking1.LoadComplete
        ' Clears the refresh flag at the start of the load so the next StartGetWs disables the
        ' buttons again.
        bActionRefresh = False
        Dim intType As Integer
        Dim Caption As String = ""
        Try
            If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin Then
                intType = 1
                Caption = (Me.Controller.Caption).ToUpper
                ' Checks run in order and only the first match counts, so a caption containing
                ' more than one keyword is counted once.
                If InStr(Caption, "FUTURE", CompareMethod.Text) > 0 Then
                    bytMostActiveTfexFuture += 1
                ElseIf InStr(Caption, "OPTION", CompareMethod.Text) > 0 Then
                    bytMostActiveTfexOption += 1
                ElseIf InStr(Caption, "SINGLE STOCK", CompareMethod.Text) > 0 Then
                    bytMostActiveTfexSingleStk += 1
                End If
            ElseIf Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin Then
                intType = 2
                Caption = (Me.Controller.Caption).ToUpper
                ' MAINBOARD is tested before MAI because "MAI" is also a substring of "MAINBOARD";
                ' swapping them would count mainboard windows as MAI.
                If InStr(Caption, "MAINBOARD", CompareMethod.Text) > 0 Then
                    bytMostActiveMainboard += 1
                ElseIf InStr(Caption, "FOREIGN", CompareMethod.Text) > 0 Then
                    bytMostActiveForeign += 1
                ElseIf InStr(Caption, "MAI", CompareMethod.Text) > 0 Then
                    bytMostActiveMAI += 1
                ElseIf InStr(Caption, "DW", CompareMethod.Text) > 0 Then
                    bytMostActiveDW += 1
                ElseIf InStr(Caption, "DR", CompareMethod.Text) > 0 Then
                    bytMostActiveDR += 1
                ElseIf InStr(Caption, "ETF", CompareMethod.Text) > 0 Then
                    bytMostActiceETF += 1
                End If
            End If
            ' Hands the loaded symbol and type to the base form's own load handling.
            LoadComplete(Symbol, TypeSymbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' The steps below sit outside the Try, so they still run after a logged exception above,
        ' and the buttons become clickable even if counting failed.
        bCanClickButton = True
        CheckButtonFilter()

        CheckEnableButton(Caption)
        ' The historical-ranking button is refreshed only when the grid allows historical data.
        If wcRanking1.AllowGetHistorical Then CheckButtonHistoricalRanking()
        'Permission Exclude DW

        If IsPermissionOfExcludeDW(Me.Controller.FeatureTypeId) Then
            ' Saves the grid's current Exclude DW choice into the controller's parameters for
            ' features that have this permission.
            Me.Controller.SetParameter("SETExcludeDW", wcRanking1.ExcludeDW)
        End If

        ' For built-in SET most-active windows, the setting is also kept in a shared dictionary
        ' keyed by feature type. It is updated if present and added if not, so each feature keeps
        ' one entry and the last load wins.
        If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin Then
            If dictMostActiveSetExcludeDW.ContainsKey(Me.Controller.FeatureTypeId) Then
                dictMostActiveSetExcludeDW.Item(Me.Controller.FeatureTypeId) = wcRanking1.ExcludeDW
            Else
                dictMostActiveSetExcludeDW.Add(Me.Controller.FeatureTypeId, wcRanking1.ExcludeDW)
            End If
        End If

        'Permission Exclude W

        If IsPermissionOfExcludeW(Me.Controller.FeatureTypeId) Then
            ' Same pattern as Exclude DW, for the Exclude W setting under parameter "SETExcludeW".
            Me.Controller.SetParameter("SETExcludeW", wcRanking1.ExcludeW)
        End If

        If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin Then
            If dictMostActiveSetExcludeW.ContainsKey(Me.Controller.FeatureTypeId) Then
                ' Unlike ExcludeDW, this value and the ETF values below are stored through CInt.
                dictMostActiveSetExcludeW.Item(Me.Controller.FeatureTypeId) = CInt(wcRanking1.ExcludeW)
            Else
                dictMostActiveSetExcludeW.Add(Me.Controller.FeatureTypeId, CInt(wcRanking1.ExcludeW))
            End If
        End If
        'Permission Exclude ETF
        If IsPermissionOfExcludeETF(Me.Controller.FeatureTypeId) Then
            ' The ETF-related parameters here and below, ExcludeETF, Exclude1R_ETF, Exclude2R_ETF
            ' and Exclude2L_ETF, are all gated by the same ETF permission check.
            Me.Controller.SetParameter("ExcludeETF", wcRanking1.ExcludeETF)
        End If

        If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin Then
            If dictMostActiveExcludeETF.ContainsKey(Me.Controller.FeatureTypeId) Then
                dictMostActiveExcludeETF.Item(Me.Controller.FeatureTypeId) = CInt(wcRanking1.ExcludeETF)
            Else
                dictMostActiveExcludeETF.Add(Me.Controller.FeatureTypeId, CInt(wcRanking1.ExcludeETF))
            End If
        End If
        'Permission Exclude ETF
        If IsPermissionOfExcludeETF(Me.Controller.FeatureTypeId) Then
            ' Publishes Exclude1R_ETF, then mirrors it into its dictionary for built-in SET
            ' most-active windows, following the same pattern as ExcludeETF.
            Me.Controller.SetParameter("Exclude1R_ETF", wcRanking1.Exclude1R_ETF)
        End If

        If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin Then
            If dictMostActiveExclude1R_ETF.ContainsKey(Me.Controller.FeatureTypeId) Then
                dictMostActiveExclude1R_ETF.Item(Me.Controller.FeatureTypeId) = CInt(wcRanking1.Exclude1R_ETF)
            Else
                dictMostActiveExclude1R_ETF.Add(Me.Controller.FeatureTypeId, CInt(wcRanking1.Exclude1R_ETF))
            End If
        End If
        'Permission Exclude ETF
        If IsPermissionOfExcludeETF(Me.Controller.FeatureTypeId) Then
            ' Publishes Exclude2R_ETF and mirrors it into dictMostActiveExclude2R_ETF in the same
            ' way.
            Me.Controller.SetParameter("Exclude2R_ETF", wcRanking1.Exclude2R_ETF)
        End If

        If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin Then
            If dictMostActiveExclude2R_ETF.ContainsKey(Me.Controller.FeatureTypeId) Then
                dictMostActiveExclude2R_ETF.Item(Me.Controller.FeatureTypeId) = CInt(wcRanking1.Exclude2R_ETF)
            Else
                dictMostActiveExclude2R_ETF.Add(Me.Controller.FeatureTypeId, CInt(wcRanking1.Exclude2R_ETF))
            End If
        End If
        'Permission Exclude ETF
        If IsPermissionOfExcludeETF(Me.Controller.FeatureTypeId) Then
            ' Publishes Exclude2L_ETF and mirrors it into dictMostActiveExclude2L_ETF in the same
            ' way.
            Me.Controller.SetParameter("Exclude2L_ETF", wcRanking1.Exclude2L_ETF)
        End If

        If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin Then
            If dictMostActiveExclude2L_ETF.ContainsKey(Me.Controller.FeatureTypeId) Then
                dictMostActiveExclude2L_ETF.Item(Me.Controller.FeatureTypeId) = CInt(wcRanking1.Exclude2L_ETF)
            Else
                dictMostActiveExclude2L_ETF.Add(Me.Controller.FeatureTypeId, CInt(wcRanking1.Exclude2L_ETF))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Starts TmTimer once enough windows of a category have loaded. Mainboard, foreign and MAI
    ''' windows compare their counter with bytMainboard, the TFEX categories compare with
    ''' bytTfexMainBoard, and DW, DR and ETF windows start it at once. Example: with bytMainboard =
    ''' 2, the first mainboard load leaves the counter at 1 and nothing starts; the second makes it
    ''' 2 and starts the timer.
    ''' </summary>
    Private Sub CheckEnableButton(ByVal strMyCaption As String)
        ' An empty caption means the window is not a built-in most-active template, so there is
        ' nothing to check.
        If strMyCaption = "" Then Exit Sub
        Try
            If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin Then
                ' Keyword order matches the counting in wcRanking1_LoadComplete, so a caption
                ' reaches the same branch that incremented its counter.
                If InStr(strMyCaption, "MAINBOARD", CompareMethod.Text) > 0 Then
                    If bytMostActiveMainboard >= bytMainboard Then TmTimer.Start()
                ElseIf InStr(strMyCaption, "FOREIGN", CompareMethod.Text) > 0 Then
                    If bytMostActiveForeign >= bytMainboard Then TmTimer.Start()
                ElseIf InStr(strMyCaption, "MAI", CompareMethod.Text) > 0 Then
                    If bytMostActiveMAI >= bytMainboard Then TmTimer.Start()
                ElseIf InStr(strMyCaption, "DW", CompareMethod.Text) > 0 Then
                    TmTimer.Start()
                ElseIf InStr(strMyCaption, "DR", CompareMethod.Text) > 0 Then
                    TmTimer.Start()
                ElseIf InStr(strMyCaption, "ETF", CompareMethod.Text) > 0 Then
                    TmTimer.Start()
                End If
            ElseIf Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin Then
                If InStr(strMyCaption, "FUTURE", CompareMethod.Text) > 0 Then
                    If bytMostActiveTfexFuture >= bytTfexMainBoard Then TmTimer.Start()
                ElseIf InStr(strMyCaption, "OPTION", CompareMethod.Text) > 0 Then
                    If bytMostActiveTfexOption >= bytTfexMainBoard Then TmTimer.Start()
                ElseIf InStr(strMyCaption, "SINGLE STOCK", CompareMethod.Text) > 0 Then
                    If bytMostActiveTfexSingleStk >= bytTfexMainBoard Then TmTimer.Start()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Forwards errors reported by the grid to the base form's error handler.
    ''' </summary>
    Private Sub wcRanking1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcRanking1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Runs when the grid starts a web-service fetch. It forwards the fetch to the base form and,
    ''' unless the fetch is a refresh, disables the buttons until LoadComplete turns them back on.
    ''' </summary>
    Private Sub wcRanking1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcRanking1.StartGetWs
        Try
            StartGetWs(Symbol, TypeSymbol)
            If bActionRefresh = False Then
                ' Invoke is called directly here, with no InvokeRequired check, so the button work
                ' runs on the form's UI thread.
                Me.Invoke(New DisableButtonHandler(AddressOf DisableButtonProcess))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region
#Region "Overrides Method"
    ''' <summary>
    ''' Builds the window's context menu. The arrange, link and appearance sub-items each share one
    ''' click handler per group.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        Try
            With Me.ContextMenuStrip1
                'sub menu bring to font
                Me.RangeToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_BRING_TO_FRONT, Me.ImageList1.Images(0), AddressOf Me.ArrangeToolStriptMenuItem_Click)
                'sub menu send to back
                Me.RangeToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_SEND_TO_BACK, Me.ImageList1.Images(1), AddressOf Me.ArrangeToolStriptMenuItem_Click)
                'send link
                .Items.Add("SendLink", Me.ImageList1.Images(5)).Name = "SendLink"
                ' On a ToolStrip, the text "-" creates a separator, not a clickable item.
                .Items.Add("-")
                Me.LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_1, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                Me.LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_2, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                Me.LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_3, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                Me.LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_4, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                'setting
                .Items.Add(My.Resources.resContextMenu.TEXT_MENU_CLONE).Name = My.Resources.resContextMenu.TEXT_MENU_CLONE
                .Items.Add("-")
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_FONT, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_BG_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_GRID_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                'Refresh
                .Items.Add(My.Resources.resContextMenu.TEXT_REFRESH_WINDOWS)
                CreateCommunity()
                CreateMenuHelpOnline()

                ' Clone stays in the menu but is disabled for ranking windows.
                .Items.Item(My.Resources.resContextMenu.TEXT_MENU_CLONE).Enabled = False
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.SuspendLayout()
        '
        'Ranking
        '
        Me.ClientSize = New System.Drawing.Size(291, 266)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "Ranking"
        Me.ResumeLayout(False)

    End Sub

End Class
