' Hosts a ranking grid control on a portal form, configures it from shared application settings,
' and keeps the form's toolbar buttons and context-menu items in step with the grid's ranking type
' and the user's permissions. NewControl builds the grid, fills its TFEX symbol collections
' through SetSymbolTfexSingleStock, and registers it with the form as RefControl. Events raised by
' the grid come back through the Handles methods, which forward to the form or to mdiPortal. The
' Check… methods read mdlMain.dictPermission, Controller.FeatureTypeId and the grid's exclude
' flags to pick each button's icon, visibility and enabled state. Every method catches its own
' exceptions and logs them instead of passing them on.
Option Strict Off
Imports Microsoft.VisualBasic.CompilerServices
Imports SmartPortal.SocketIS.Lib.Consts
Imports SmartPortal.Constants
Imports SmartPortal.Common
Imports SmartPortal.SocketIS.Lib
Imports SmartPortal.SocketIS
Imports SmartPortal.Extend
Imports SmartPortal.Util


Partial Public Class Ranking
    Inherits frmMainModule

    Private components As System.ComponentModel.IContainer
    Private bCanClickButton As Boolean
    ''' <summary>
    ''' Declared WithEvents, so every Handles wcRanking1.… method in this class is attached to
    ''' whatever instance is assigned here, including the new one NewControl creates.
    ''' </summary>
    Friend WithEvents wcRanking1 As prjRanking.wcRanking
    Friend WithEvents TmTimer As System.Timers.Timer
    Private bActionRefresh As Boolean


    Private ToolButtonPO As ButtonItem


    Private bgWorker As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Sorts every TFEX future instrument into one of two symbol collections on the grid, keyed and
    ''' valued by its symbol. An instrument whose type ID is "SF" goes to SymbolTfexSingleStk, and
    ''' any other ID goes to SymbolTfexFuture. Because the Try wraps the whole loop, an Add that
    ''' throws (for example on a key already present) stops the loop, and the symbols after it are
    ''' not added to either collection.
    ''' </summary>
    Private Sub SetSymbolTfexSingleStock()
        Try
            For Each objInstrument As clsSymbolTFEX In mdlMain.m_TFEX.SymbolFuture
                ' Example: a type ID of "SF" goes to the single-stock collection, while "IF" or an
                ' empty ID falls through to the future collection.
                If objInstrument.InStrumentTypeID = "SF" Then
                    Me.wcRanking1.SymbolTfexSingleStk.Add(objInstrument.Symbol, objInstrument.Symbol)
                Else
                    Me.wcRanking1.SymbolTfexFuture.Add(objInstrument.Symbol, objInstrument.Symbol)
                End If
            Next
        Catch ex As Exception
            ' Log text has the form "DeclaringType, Method : message, line". The same pattern is
            ' used by every catch in this class.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                         & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub


    ''' <summary>
    ''' Creates and wires a fresh ranking grid. It copies the user ID, proxy, HTTP version,
    ''' keep-alive, SOAP version, timeout and service URL from MainConfig, then adds the grid and
    ''' the authorize panel to the form. After that it loads TFEX interest-rate symbols, sets
    ''' RefControl, builds the context menu and sets the queue state. Because the outer Try covers
    ''' all steps, a throw stops everything after it. For example, a failure in AddControl leaves
    ''' RefControl unset and no context menu added.
    ''' </summary>
    Public Overrides Sub NewControl()

        Try
            ' A new instance on each call. Settings and symbol lists applied to a previous
            ' instance are not carried over, so everything below must be set again.
            wcRanking1 = New prjRanking.wcRanking()
            wcRanking1.Name = "wcRanking"
            wcRanking1.KeyAuth = mdlMain.MainConfig.UserID
            wcRanking1.SetIProxy = mdlMain.MainConfig.Myproxy
            wcRanking1.SetMyHttpVersion = mdlMain.MainConfig.ProtocalVersion
            wcRanking1.SetMyKeepAlive = mdlMain.MainConfig.KeepAlive
            wcRanking1.SetMySoapVersion = mdlMain.MainConfig.SoapVersion
            wcRanking1.SetMyTimeOut = mdlMain.MainConfig.TimeoutWS
            wcRanking1.URL = mdlMain.MainConfig.WebService
            ' The grid shares the form's own context menu, whose Open-with items are toggled by
            ' DisableToolStripMenuOpenWith.
            wcRanking1.ContextMenuStrip = Me.ContextMenuStrip1

            wcRanking1.dictIPO = mdlMain.dictIPO

            ' Must run after the grid is created, because it adds directly into the grid's symbol
            ' collections.
            SetSymbolTfexSingleStock()
            wcRanking1.SymbolTfexOptionList = mdlMain.arrListTfexOptionSymbol

            ' The grid is added before the authorize panel, and then the panel is hidden.
            AddControl(wcRanking1)
            AddControl(Me.pnlAuthorize)
            'Disable Authorize
            Me.pnlAuthorize.Visible = False

            ' Docking is set after the control is added, so the grid fills the form's client area.
            wcRanking1.Dock = DockStyle.Fill

            ' Interest-rate loading has its own catch. A failure there is logged, and the rest of
            ' setup (RefControl, context menu, UseQueue) still runs. In that case
            ' ListOfTFEXInterest on the control is not assigned.
            Try

                ' Called before mdlMain.ListOfTFEXInterest is read on the next line.
                mdlFunctions.GetTFEXInterestRateSymbol()
                wcRanking1.ListOfTFEXInterest = mdlMain.ListOfTFEXInterest

            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try


            ' RefControl is assigned before AddContextMenu runs and before UseQueue is called.
            RefControl = wcRanking1
            AddContextMenu()

            'System will Unauthorize when launching
            UseQueue(1, False)

            ' Drag-and-drop onto this form is switched off after setup.
            Me.AllowDrop = False

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                        & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Only for the GainerATO and LoserATO ranking types, it fetches the ATO/ATC time string,
    ''' decodes it and hands it to the grid. An empty reply is skipped, so the grid keeps whatever
    ''' time it had. Other ranking types do nothing here.
    ''' </summary>
    Private Sub SetGetTradingHours()
        Dim strData As String = ""
        Try
            If wcRanking1.Type = prjRanking.wcRanking.enumRankingType.GainerATO Or _
            wcRanking1.Type = prjRanking.wcRanking.enumRankingType.LoserATO Then
                strData = mdlFunctions.GetATOATCTIME()
                If strData <> "" Then wcRanking1.SetAtoAtcTime(mdlFunctions.Decode(strData))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                        & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Resets the toolbar toggle group to its first button, but only for built-in layouts. For the
    ''' most-active template with feature MostActiveMainBoardValue, it checks MostActiveButton1 and
    ''' unchecks buttons 2–4, the DR button and the ETF button on the main form. For the TFEX
    ''' most-active template with MostActiveValueTFEX, it checks Future and unchecks Option and
    ''' Single Stock. Any other template or feature, or a non-built-in layout, leaves every button
    ''' unchanged.
    ''' </summary>
    Private Sub CheckForResetButtonToStart()
        Try

            If Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso _
                                    Controller.Builtin Then


                If Controller.FeatureTypeId = FeatureType.MostActiveMainBoardValue Then

                    mdiPortal.MostActiveButton1.Checked = True
                    mdiPortal.MostActiveButton2.Checked = False
                    mdiPortal.MostActiveButton3.Checked = False
                    mdiPortal.MostActiveButton4.Checked = False
                    mdiPortal.MostActiveButtonDR.Checked = False
                    ' The ETF button is reached through mdlMain.frmMainAppRef rather than
                    ' mdiPortal, unlike the buttons above it.
                    mdlMain.frmMainAppRef.MostActiveButtonETF.Checked = False

                End If


            ElseIf Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso _
                Controller.Builtin Then

                If Controller.FeatureTypeId = FeatureType.MostActiveValueTFEX Then

                    mdiPortal.ToolStripButtonFuture.Checked = True
                    mdiPortal.ToolStripButtonOption.Checked = False
                    mdiPortal.ToolStripButtonSingleStk.Checked = False

                End If

            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                         & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Grid event that asks the host form to hide its loading indicator.
    ''' </summary>
    Private Sub wcRanking1_DisableLoading() Handles wcRanking1.DisableLoading
        Try
            SetHideLoading()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                                & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Supplies the server clock to the grid on request. When the form is not authorized,
    ''' TimeServer is left as it was.
    ''' </summary>
    Private Sub wcRanking1_GetDateTimeServer() Handles wcRanking1.GetDateTimeServer
        Try
            If Authorize Then wcRanking1.TimeServer = mdlMain.MainConfig.DateTimeServer
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                                & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether the grid shows the PO volume column. strData starts as "N" and becomes "Y"
    ''' only when the ranking type is GainerATO or LoserATO and the permission table holds
    ''' SupportPOVolume. Example: LoserATO with that permission gives True, while GainerBigLot with
    ''' the permission gives False. When the form is not authorized, DisplayPOVol is not touched at
    ''' all.
    ''' </summary>
    Private Sub SetGetDisplayPO()
        Dim strData As String = "N"
        Try
            If Authorize Then
                If wcRanking1.Type = prjRanking.wcRanking.enumRankingType.GainerATO Or _
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.LoserATO Then
                    If mdlMain.dictPermission.ContainsKey(FeatureType.SupportPOVolume) = True Then
                        strData = "Y"
                    End If
                End If
                If strData = "Y" Then
                    wcRanking1.DisplayPOVol = True
                Else
                    wcRanking1.DisplayPOVol = False
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                        & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the grid's column-leave event to mdiPortal, passing on whether a tooltip was
    ''' active.
    ''' </summary>
    Private Sub wcRanking1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcRanking1.MouseLeaveColumn
        Try
            If Not wcRanking1 Is Nothing Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                              & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Forwards the hovered column name to mdiPortal, with the grid's PictureBox as the element the
    ''' tooltip is placed against.
    ''' </summary>
    Private Sub wcRanking1_MouseOverColumn(ByVal strColumn As String) Handles wcRanking1.MouseOverColumn
        Try
            If Not wcRanking1 Is Nothing Then
                mdiPortal.MouseOverColumn(wcRanking1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                                & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sets the three analysis items of the Open-with menu by ranking type. Big-lot, XD/XR/XB/XP,
    ''' ATO and broker rankings enable all three. Foreign, TFEX, DW and investor rankings disable
    ''' all three. The TFEX most-active types and any unlisted type assign nothing, so the items
    ''' keep the state left by the previous call.
    ''' </summary>
    Private Sub DisableToolStripMenuOpenWith()

        Try

            'FG and SW is N/A
            Select Case wcRanking1.Type

                Case prjRanking.wcRanking.enumRankingType.GainerBigLot, prjRanking.wcRanking.enumRankingType.LoserBigLot, prjRanking.wcRanking.enumRankingType.VolumeBigLot, prjRanking.wcRanking.enumRankingType.ValueBigLot, _
                         prjRanking.wcRanking.enumRankingType.XD_GAINER, prjRanking.wcRanking.enumRankingType.XD_LOSER, prjRanking.wcRanking.enumRankingType.XD_VALUE, prjRanking.wcRanking.enumRankingType.XD_VOLUME, _
                         prjRanking.wcRanking.enumRankingType.XR_GAINER, prjRanking.wcRanking.enumRankingType.XR_LOSER, prjRanking.wcRanking.enumRankingType.XR_VALUE, prjRanking.wcRanking.enumRankingType.XR_VOLUME, _
                         prjRanking.wcRanking.enumRankingType.XB_GAINER, prjRanking.wcRanking.enumRankingType.XB_LOSER, prjRanking.wcRanking.enumRankingType.XB_VALUE, prjRanking.wcRanking.enumRankingType.XB_VOLUME, _
                         prjRanking.wcRanking.enumRankingType.XP_GAINER, prjRanking.wcRanking.enumRankingType.XP_LOSER, prjRanking.wcRanking.enumRankingType.XP_VALUE, prjRanking.wcRanking.enumRankingType.XP_VOLUME, _
                         prjRanking.wcRanking.enumRankingType.GainerATO, prjRanking.wcRanking.enumRankingType.LoserATO, _
                         prjRanking.wcRanking.enumRankingType.MostUsedByValueBroker, prjRanking.wcRanking.enumRankingType.MostUsedByCompanyBroker
                    NetProfitToolStripMenuItem.Enabled = True
                    DividendAnalysisToolStripMenuItem.Enabled = True
                    FundamentalToolStripMenuItem.Enabled = True

                Case prjRanking.wcRanking.enumRankingType.GainerForeign, prjRanking.wcRanking.enumRankingType.LoserForeign, prjRanking.wcRanking.enumRankingType.VolumeForeign, prjRanking.wcRanking.enumRankingType.ValueForeign, _
                         prjRanking.wcRanking.enumRankingType.GainerTFEX, prjRanking.wcRanking.enumRankingType.LoserTFEX, prjRanking.wcRanking.enumRankingType.VolumeTFEX, prjRanking.wcRanking.enumRankingType.ValueTFEX, _
                         prjRanking.wcRanking.enumRankingType.OpenInterestTFEX, prjRanking.wcRanking.enumRankingType.SwingTFEX, _
                         prjRanking.wcRanking.enumRankingType.GainerDW, prjRanking.wcRanking.enumRankingType.LoserDW, prjRanking.wcRanking.enumRankingType.VolumeDW, _
                         prjRanking.wcRanking.enumRankingType.MostUsedByDomesticInvestor, prjRanking.wcRanking.enumRankingType.MostUsedByForeignInvestor
                    NetProfitToolStripMenuItem.Enabled = False
                    DividendAnalysisToolStripMenuItem.Enabled = False
                    FundamentalToolStripMenuItem.Enabled = False

                ' Deliberately empty: the menu items keep their current Enabled values.
                Case prjRanking.wcRanking.enumRankingType.MostActiveFuture, prjRanking.wcRanking.enumRankingType.MostActiveOption, prjRanking.wcRanking.enumRankingType.MostActiveSingleStk

                Case Else

            End Select

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                                     & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try


    End Sub

    ''' <summary>
    ''' Runs when the grid raises OpenWith for a symbol. The menu items are updated first so their
    ''' Enabled states are already set when the base handler runs with the same symbol.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcRanking1.OpenWith
        Try
            DisableToolStripMenuOpenWith()

            MyBase.SetValue_OpenWith(Symbol)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                                     & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the exclude-DW toolbar button, and only if that button exists. When the current
    ''' feature is in the permission table, the icon is green or red from the grid's ExcludeDW flag,
    ''' or red-gray without exclude-DW permission. Visibility then depends on the feature, and
    ''' Enable and BackColor follow the permission. When the feature is not in the permission table,
    ''' the button is simply hidden.
    ''' </summary>
    Private Sub CheckExcludeDWPermission()
        Try


            If Not ToolButtonExcludeDW Is Nothing Then

                If mdlMain.dictPermission.ContainsKey(Controller.FeatureTypeId) Then

                    If Me.IsPermissionOfExcludeDW(Controller.FeatureTypeId) Then
                        ' Default icon when the grid is Nothing. If the grid exists, the check
                        ' below replaces it with red (ExcludeDW False) or green (True).
                        Me.ToolButtonExcludeDW.myIconImage = My.Resources.Resources.check_green_14x14

                        If Not wcRanking1 Is Nothing Then
                            If Not wcRanking1.ExcludeDW Then
                                Me.ToolButtonExcludeDW.myIconImage = My.Resources.Resources.check_red_14x14
                            Else
                                Me.ToolButtonExcludeDW.myIconImage = My.Resources.Resources.check_green_14x14
                            End If
                        End If

                    Else
                        Me.ToolButtonExcludeDW.myIconImage = My.Resources.Resources.check_red_gray_14x14
                    End If

                    ' These 16 derivative, DR, foreign and ETF board features hide the button even
                    ' when permission is granted. Every other permitted feature shows it.
                    Select Case Controller.FeatureTypeId
                        Case _
                           FeatureType.MostActiveDerivativeBoardGainer _
                               , FeatureType.MostActiveDerivativeBoardLoser _
                               , FeatureType.MostActiveDerivativeBoardValue _
                               , FeatureType.MostActiveDerivativeBoardVolume _
                               , FeatureType.MostActiveDRBoardGainer _
                               , FeatureType.MostActiveDRBoardLoser _
                               , FeatureType.MostActiveDRBoardVolume _
                               , FeatureType.MostActiveDRBoardValue _
                               , FeatureType.MostActiveForeignGainer _
                               , FeatureType.MostActiveForeignLoser _
                               , FeatureType.MostActiveForeignVolume _
                               , FeatureType.MostActiveForeignValue _
                               , FeatureType.MostActiveETFBoardGainer _
                               , FeatureType.MostActiveETFBoardLoser _
                               , FeatureType.MostActiveETFBoardValue _
                               , FeatureType.MostActiveETFBoardVolume
                            Me.ToolButtonExcludeDW.Visible = False

                        Case Else
                            Me.ToolButtonExcludeDW.Visible = True
                    End Select

                    ' The permission is asked again here. Example: permitted gives Enable True
                    ' with a MidnightBlue back colour, and not permitted gives Enable False with
                    ' Gray, so the red-gray icon is shown on a disabled button.
                    If Me.IsPermissionOfExcludeDW(Controller.FeatureTypeId) Then
                        Me.ToolButtonExcludeDW.Enable = True
                        Me.ToolButtonExcludeDW.BackColor = Color.MidnightBlue
                    Else
                        Me.ToolButtonExcludeDW.Enable = False
                        Me.ToolButtonExcludeDW.BackColor = Color.Gray
                    End If
                Else
                    Me.ToolButtonExcludeDW.Visible = False
                End If


            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                                     & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Same pattern as the DW method, applied to four ETF exclude buttons: plain ETF, 1R, 2R and
    ''' 2L. Here the permission-table check is the outer test and each button's Nothing check is
    ''' inside it. Each button gets its icon from exclude-ETF permission and its own grid flag, and
    ''' is visible only for the four ETF board features.
    ''' </summary>
    Private Sub CheckExcludeETFPermission()

        Try

            If mdlMain.dictPermission.ContainsKey(Controller.FeatureTypeId) Then

                If Not ToolButtonExcludeETF Is Nothing Then

                    If Me.IsPermissionOfExcludeETF(Controller.FeatureTypeId) Then
                        ' Green is a placeholder that the grid's ExcludeETF flag overrides when
                        ' the grid exists. Without exclude-ETF permission the icon is red-gray
                        ' instead.
                        Me.ToolButtonExcludeETF.myIconImage = My.Resources.Resources.check_green_14x14

                        If Not wcRanking1 Is Nothing Then
                            If Not wcRanking1.ExcludeETF Then
                                Me.ToolButtonExcludeETF.myIconImage = My.Resources.Resources.check_red_14x14
                            Else
                                Me.ToolButtonExcludeETF.myIconImage = My.Resources.Resources.check_green_14x14
                            End If
                        End If

                    Else
                        Me.ToolButtonExcludeETF.myIconImage = My.Resources.Resources.check_red_gray_14x14
                    End If


                    ' Only the four ETF board features (Volume, Value, Gainer, Loser) show this
                    ' button. All other features hide it even with permission.
                    Select Case Controller.FeatureTypeId

                        Case FeatureType.MostActiveETFBoardVolume _
                            , FeatureType.MostActiveETFBoardValue _
                            , FeatureType.MostActiveETFBoardGainer _
                            , FeatureType.MostActiveETFBoardLoser
                            Me.ToolButtonExcludeETF.Visible = True

                        Case Else
                            Me.ToolButtonExcludeETF.Visible = False

                    End Select


                End If

                ' The 1R button uses the same exclude-ETF permission as the plain ETF button, but
                ' its colour follows the separate grid flag Exclude1R_ETF.
                If Not ToolButtonExclude1R_ETF Is Nothing Then

                    If Me.IsPermissionOfExcludeETF(Controller.FeatureTypeId) Then
                        Me.ToolButtonExclude1R_ETF.myIconImage = My.Resources.Resources.check_green_14x14

                        If Not wcRanking1 Is Nothing Then
                            If Not wcRanking1.Exclude1R_ETF Then
                                Me.ToolButtonExclude1R_ETF.myIconImage = My.Resources.Resources.check_red_14x14
                            Else
                                Me.ToolButtonExclude1R_ETF.myIconImage = My.Resources.Resources.check_green_14x14
                            End If
                        End If

                    Else
                        Me.ToolButtonExclude1R_ETF.myIconImage = My.Resources.Resources.check_red_gray_14x14
                    End If


                    Select Case Controller.FeatureTypeId
                        Case _
                            FeatureType.MostActiveETFBoardVolume _
                            , FeatureType.MostActiveETFBoardValue _
                            , FeatureType.MostActiveETFBoardGainer _
                            , FeatureType.MostActiveETFBoardLoser
                            Me.ToolButtonExclude1R_ETF.Visible = True

                        Case Else
                            Me.ToolButtonExclude1R_ETF.Visible = False

                    End Select


                End If

                ' The 2R button follows grid flag Exclude2R_ETF, with the same permission and
                ' visibility rules as above.
                If Not ToolButtonExclude2R_ETF Is Nothing Then

                    If Me.IsPermissionOfExcludeETF(Controller.FeatureTypeId) Then
                        Me.ToolButtonExclude2R_ETF.myIconImage = My.Resources.Resources.check_green_14x14

                        If Not wcRanking1 Is Nothing Then
                            If Not wcRanking1.Exclude2R_ETF Then
                                Me.ToolButtonExclude2R_ETF.myIconImage = My.Resources.Resources.check_red_14x14
                            Else
                                Me.ToolButtonExclude2R_ETF.myIconImage = My.Resources.Resources.check_green_14x14
                            End If
                        End If

                    Else
                        Me.ToolButtonExclude2R_ETF.myIconImage = My.Resources.Resources.check_red_gray_14x14
                    End If


                    Select Case Controller.FeatureTypeId
                        Case _
                            FeatureType.MostActiveETFBoardVolume _
                            , FeatureType.MostActiveETFBoardValue _
                            , FeatureType.MostActiveETFBoardGainer _
                            , FeatureType.MostActiveETFBoardLoser
                            Me.ToolButtonExclude2R_ETF.Visible = True

                        Case Else
                            Me.ToolButtonExclude2R_ETF.Visible = False

                    End Select


                End If


                ' The 2L button follows grid flag Exclude2L_ETF. Example: ETF board Value with
                ' permission and Exclude2L_ETF False gives a red icon on a visible button.
                If Not ToolButtonExclude2L_ETF Is Nothing Then

                    If Me.IsPermissionOfExcludeETF(Controller.FeatureTypeId) Then
                        Me.ToolButtonExclude2L_ETF.myIconImage = My.Resources.Resources.check_green_14x14

                        If Not wcRanking1 Is Nothing Then
                            If Not wcRanking1.Exclude2L_ETF Then
                                Me.ToolButtonExclude2L_ETF.myIconImage = My.Resources.Resources.check_red_14x14
                            Else
                                Me.ToolButtonExclude2L_ETF.myIconImage = My.Resources.Resources.check_green_14x14
                            End If
                        End If

                    Else
                        Me.ToolButtonExclude2L_ETF.myIconImage = My.Resources.Resources.check_red_gray_14x14

                    End If

                    Select Case Controller.FeatureTypeId
                        Case _
                            FeatureType.MostActiveETFBoardVolume _
                            , FeatureType.MostActiveETFBoardValue _
                            , FeatureType.MostActiveETFBoardGainer _
                            , FeatureType.MostActiveETFBoardLoser
                            Me.ToolButtonExclude2L_ETF.Visible = True

                        Case Else
                            Me.ToolButtonExclude2L_ETF.Visible = False

                    End Select

                End If


            Else


                ' The feature is not in the permission table, so each existing ETF button is
                ' hidden. Icons are left as they were, because a hidden button's icon is not
                ' shown.
                If Not ToolButtonExcludeETF Is Nothing Then
                    Me.ToolButtonExcludeETF.Visible = False
                End If

                If Not ToolButtonExclude1R_ETF Is Nothing Then
                    Me.ToolButtonExclude1R_ETF.Visible = False
                End If

                If Not ToolButtonExclude2R_ETF Is Nothing Then
                    Me.ToolButtonExclude2R_ETF.Visible = False
                End If

                If Not ToolButtonExclude2L_ETF Is Nothing Then
                    Me.ToolButtonExclude2L_ETF.Visible = False
                End If


            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString _
                                     & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

End Class
