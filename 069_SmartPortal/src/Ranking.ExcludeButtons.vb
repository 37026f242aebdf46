' Builds and runs the toolbar of a ranking view. When the form is first shown, CreateButtonFilter
' styles each filter, paging and remark button, attaches its click handler and appends it to
' ListButtons in display order, gated by feature permissions and by the flags already on
' wcRanking1. Each exclude click handler flips one exclude flag on wcRanking1 and swaps its icon:
' green means True, red means False. For built-in MOSTACTIVE_TEMPLATE views, each handler also
' records the new value per FeatureTypeId in a matching dictionary. tsmenuNext_Click and
' ReloadHistoricalRanking share wcRanking1's historical-day list and index to show the selected
' trading day on ToolButtonTextDay. Resize keeps the authorization panel filling the form and the
' not-authorized panel centred.
Partial Public Class Ranking
    Inherits SmartPortal.frmMainModule

    ''' <summary>
    ''' Runs on every resize so the not-authorized panel stays centred as the form changes size; any
    ''' exception here is logged and the panels keep their previous layout.
    ''' </summary>
    Private Sub Ranking_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            Me.pnlAuthorize.Dock = DockStyle.Fill
            ' The / operator yields Doubles, which are narrowed to Integer when passed to Point,
            ' rounding halves to even. For example, form width 801 and panel width 200 give 400.5
            ' - 100 = 300.5, which becomes 300. Width and Height are the form's outer size,
            ' including any border and caption.
            Me.PanelShowNotAuth.Location = New Point((Me.Width / 2) - (Me.PanelShowNotAuth.Width / 2),
                                                     (Me.Height / 2) - (Me.PanelShowNotAuth.Height / 2))
        Catch ex As Exception
            ' Every handler in this class uses this same pattern: the error is logged with the
            ' declaring type, method signature, message and GetErrorLineNumber's result, and is
            ' never rethrown.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#Region "Version 7.4.0"

    ''' <summary>
    ''' The toolbar is built when the form first appears, so the initial icons reflect wcRanking1's
    ''' exclude flags and permission mode at that moment.
    ''' </summary>
    Private Sub Ranking_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CreateButtonFilter()
    End Sub

    ''' <summary>
    ''' Toggles ExcludeW and mirrors it in the icon. The ETF, 1R_ETF, 2R_ETF, 2L_ETF and DW handlers
    ''' below repeat this shape, each with its own flag, button and dictionary.
    ''' </summary>
    Public Sub ToolButtonExcludeW_Click(sender As Object, e As System.EventArgs)
        Try
            ' Clicks are ignored while wcRanking1.FlagGetWS is False, so the flag, the icon and
            ' the stored value all stay unchanged.
            If Not wcRanking1.FlagGetWS Then Exit Sub
            If wcRanking1.ExcludeW Then
                wcRanking1.ExcludeW = False
                Me.ToolButtonExcludeW.myIconImage = My.Resources.check_red_14x14
            Else
                wcRanking1.ExcludeW = True
                Me.ToolButtonExcludeW.myIconImage = My.Resources.check_green_14x14
            End If
            ' Only built-in views under MOSTACTIVE_TEMPLATE remember the choice per feature; in
            ' other views it lives only on wcRanking1.
            If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin = True Then
                ' ContainsKey followed by Add keeps a single entry per FeatureTypeId. CInt of a
                ' Boolean gives -1 for True and 0 for False, so switching the exclusion on stores
                ' -1, not 1.
                If dictMostActiveSetExcludeW.ContainsKey(Controller.FeatureTypeId) Then
                    dictMostActiveSetExcludeW(Controller.FeatureTypeId) = CInt(wcRanking1.ExcludeW)
                Else
                    dictMostActiveSetExcludeW.Add(Controller.FeatureTypeId, CInt(wcRanking1.ExcludeW))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Same toggle as above, for ExcludeETF. CreateButtonFilter builds this button's caption from
    ''' str1L_ETFName.
    ''' </summary>
    Public Sub ToolButtonExcludeETF_Click(sender As Object, e As System.EventArgs)
        Try
            If Not wcRanking1.FlagGetWS Then Exit Sub
            If wcRanking1.ExcludeETF Then
                wcRanking1.ExcludeETF = False
                Me.ToolButtonExcludeETF.myIconImage = My.Resources.check_red_14x14
            Else
                wcRanking1.ExcludeETF = True
                Me.ToolButtonExcludeETF.myIconImage = My.Resources.check_green_14x14
            End If
            If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin = True Then
                ' This dictionary name has no "Set" in it, unlike the W and DW dictionaries, so a
                ' search on that pattern will not find it.
                If dictMostActiveExcludeETF.ContainsKey(Controller.FeatureTypeId) Then
                    dictMostActiveExcludeETF(Controller.FeatureTypeId) = CInt(wcRanking1.ExcludeETF)
                Else
                    dictMostActiveExcludeETF.Add(Controller.FeatureTypeId, CInt(wcRanking1.ExcludeETF))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Toggles Exclude1R_ETF. This button, together with the 2R and 2L buttons, is only added when
    ''' the ETF permission check in CreateButtonFilter passes.
    ''' </summary>
    Public Sub ToolButtonExclude1R_ETF_Click(sender As Object, e As System.EventArgs)
        Try
            If Not wcRanking1.FlagGetWS Then Exit Sub
            If wcRanking1.Exclude1R_ETF Then
                wcRanking1.Exclude1R_ETF = False
                Me.ToolButtonExclude1R_ETF.myIconImage = My.Resources.check_red_14x14
            Else
                wcRanking1.Exclude1R_ETF = True
                Me.ToolButtonExclude1R_ETF.myIconImage = My.Resources.check_green_14x14
            End If
            If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin = True Then
                ' Stores -1 or 0 per FeatureTypeId, in the same way as the other integer-valued
                ' exclude dictionaries.
                If dictMostActiveExclude1R_ETF.ContainsKey(Controller.FeatureTypeId) Then
                    dictMostActiveExclude1R_ETF(Controller.FeatureTypeId) = CInt(wcRanking1.Exclude1R_ETF)
                Else
                    dictMostActiveExclude1R_ETF.Add(Controller.FeatureTypeId, CInt(wcRanking1.Exclude1R_ETF))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Toggles Exclude2R_ETF, following the same guard, icon and storage steps as the other exclude
    ''' handlers.
    ''' </summary>
    Public Sub ToolButtonExclude2R_ETF_Click(sender As Object, e As System.EventArgs)
        Try
            If Not wcRanking1.FlagGetWS Then Exit Sub
            If wcRanking1.Exclude2R_ETF Then
                wcRanking1.Exclude2R_ETF = False
                Me.ToolButtonExclude2R_ETF.myIconImage = My.Resources.check_red_14x14
            Else
                wcRanking1.Exclude2R_ETF = True
                Me.ToolButtonExclude2R_ETF.myIconImage = My.Resources.check_green_14x14
            End If
            If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin = True Then
                If dictMostActiveExclude2R_ETF.ContainsKey(Controller.FeatureTypeId) Then
                    dictMostActiveExclude2R_ETF(Controller.FeatureTypeId) = CInt(wcRanking1.Exclude2R_ETF)
                Else
                    dictMostActiveExclude2R_ETF.Add(Controller.FeatureTypeId, CInt(wcRanking1.Exclude2R_ETF))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Toggles Exclude2L_ETF, following the same guard, icon and storage steps as the other exclude
    ''' handlers.
    ''' </summary>
    Public Sub ToolButtonExclude2L_ETF_Click(sender As Object, e As System.EventArgs)
        Try
            If Not wcRanking1.FlagGetWS Then Exit Sub
            If wcRanking1.Exclude2L_ETF Then
                wcRanking1.Exclude2L_ETF = False
                Me.ToolButtonExclude2L_ETF.myIconImage = My.Resources.check_red_14x14
            Else
                wcRanking1.Exclude2L_ETF = True
                Me.ToolButtonExclude2L_ETF.myIconImage = My.Resources.check_green_14x14
            End If
            If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin = True Then
                If dictMostActiveExclude2L_ETF.ContainsKey(Controller.FeatureTypeId) Then
                    dictMostActiveExclude2L_ETF(Controller.FeatureTypeId) = CInt(wcRanking1.Exclude2L_ETF)
                Else
                    dictMostActiveExclude2L_ETF.Add(Controller.FeatureTypeId, CInt(wcRanking1.Exclude2L_ETF))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Toggles ExcludeDW, following the same guard and icon steps as the other exclude handlers.
    ''' </summary>
    Public Sub ToolButtonExcludeDW_Click(sender As Object, e As System.EventArgs)
        Try
            If Not wcRanking1.FlagGetWS Then Exit Sub
            If wcRanking1.ExcludeDW Then
                wcRanking1.ExcludeDW = False
                Me.ToolButtonExcludeDW.myIconImage = My.Resources.check_red_14x14
            Else
                wcRanking1.ExcludeDW = True
                Me.ToolButtonExcludeDW.myIconImage = My.Resources.check_green_14x14
            End If
            If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin = True Then
                If dictMostActiveSetExcludeDW.ContainsKey(Controller.FeatureTypeId) Then
                    ' Unlike the other five handlers, this one stores the Boolean directly,
                    ' without CInt, so readers of this dictionary see True or False rather than -1
                    ' or 0.
                    dictMostActiveSetExcludeDW(Controller.FeatureTypeId) = wcRanking1.ExcludeDW
                Else
                    dictMostActiveSetExcludeDW.Add(Controller.FeatureTypeId, wcRanking1.ExcludeDW)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Appends buttons in this order: DW, warrant, the ETF group, the AvgVal5 filter, the PO
    ''' remark, Next, Prev and the trading-day label. It then trims the paging items and finishes
    ''' with CheckExcludeETFPermission. An exception stops every later button from being added.
    ''' </summary>
    Private Sub CreateButtonFilter()
        Try
            ' The permission function is evaluated before the Nothing test, so it runs even when
            ' wcRanking1 is missing; in that case the DW button is skipped.
            If IsPermissionOfExcludeDW(Controller.FeatureTypeId) AndAlso Not IsNothing(wcRanking1) Then
                With Me.ToolButtonExcludeDW
                    ' The starting icon follows the current flag, using the same green-for-True,
                    ' red-for-False rule that the click handler keeps.
                    If wcRanking1.ExcludeDW Then
                        .myIconImage = My.Resources.check_green_14x14
                    Else
                        .myIconImage = My.Resources.check_red_14x14
                    End If

                    .Text = "Exclude DW"
                    .IsDisplayIcon = True
                    .BackColor = Color.MidnightBlue
                    .BorderColor = Color.DimGray
                    .FontOfText = New Font("arial", 8)
                    .ForeColor = Color.White
                End With
                ' Each run of this method attaches one more handler. Shown, which is raised only
                ' on the first display, calls it once.
                AddHandler Me.ToolButtonExcludeDW.Click, AddressOf ToolButtonExcludeDW_Click

                ListButtons.Add(Me.ToolButtonExcludeDW)
            End If
            If IsPermissionOfExcludeW(Controller.FeatureTypeId) AndAlso Not IsNothing(wcRanking1) Then
                With Me.ToolButtonExcludeW
                    If wcRanking1.ExcludeW Then
                        .myIconImage = My.Resources.check_green_14x14
                    Else
                        .myIconImage = My.Resources.check_red_14x14
                    End If

                    .Text = "Exclude Warrant"
                    .IsDisplayIcon = True
                    .BackColor = Color.MidnightBlue
                    .BorderColor = Color.DimGray
                    .FontOfText = New Font("arial", 8)
                    .ForeColor = Color.White
                End With
                AddHandler Me.ToolButtonExcludeW.Click, AddressOf ToolButtonExcludeW_Click

                ListButtons.Add(Me.ToolButtonExcludeW)
            End If

            ' One check gates four buttons: ETF plus the 1R, 2R and 2L buttons in the region
            ' below. If it fails, none of the four is added or wired.
            If IsPermissionOfExcludeETF(Me.Controller.FeatureTypeId) AndAlso Not (wcRanking1 Is Nothing) Then
                With Me.ToolButtonExcludeETF
                    If wcRanking1.ExcludeETF Then
                        .myIconImage = My.Resources.check_green_14x14
                    Else
                        .myIconImage = My.Resources.check_red_14x14
                    End If
                    ' The caption is "Exclude " followed by whatever str1L_ETFName holds at this
                    ' moment; the next three buttons use their own name fields in the same way.
                    .Text = "Exclude " & str1L_ETFName
                    .IsDisplayIcon = True
                    .BackColor = Color.MidnightBlue
                    .BorderColor = Color.DimGray
                    .FontOfText = New Font("arial", 8)
                    .ForeColor = Color.White
                End With
                AddHandler Me.ToolButtonExcludeETF.Click, AddressOf ToolButtonExcludeETF_Click
                ListButtons.Add(Me.ToolButtonExcludeETF)

                #Region "Permission Exclude 2R-ETF 1R-ETF , 2L -ETF"
                With Me.ToolButtonExclude1R_ETF
                    If wcRanking1.Exclude1R_ETF Then
                        .myIconImage = My.Resources.check_green_14x14
                    Else
                        .myIconImage = My.Resources.check_red_14x14
                    End If
                    .Text = "Exclude " & str1R_ETFName
                    .IsDisplayIcon = True
                    .BackColor = Color.MidnightBlue
                    .BorderColor = Color.DimGray
                    .FontOfText = New Font("arial", 8)
                    .ForeColor = Color.White
                End With
                AddHandler Me.ToolButtonExclude1R_ETF.Click, AddressOf ToolButtonExclude1R_ETF_Click
                ListButtons.Add(Me.ToolButtonExclude1R_ETF)

                With Me.ToolButtonExclude2R_ETF
                    If wcRanking1.Exclude2R_ETF Then
                        .myIconImage = My.Resources.check_green_14x14
                    Else
                        .myIconImage = My.Resources.check_red_14x14
                    End If
                    .Text = "Exclude " & str2R_ETFName
                    .IsDisplayIcon = True
                    .BackColor = Color.MidnightBlue
                    .BorderColor = Color.DimGray
                    .FontOfText = New Font("arial", 8)
                    .ForeColor = Color.White
                End With
                AddHandler Me.ToolButtonExclude2R_ETF.Click, AddressOf ToolButtonExclude2R_ETF_Click
                ListButtons.Add(Me.ToolButtonExclude2R_ETF)

                With Me.ToolButtonExclude2L_ETF
                    If wcRanking1.Exclude2L_ETF Then
                        .myIconImage = My.Resources.check_green_14x14
                    Else
                        .myIconImage = My.Resources.check_red_14x14
                    End If
                    .Text = "Exclude " & str2L_ETFName
                    .IsDisplayIcon = True
                    .BackColor = Color.MidnightBlue
                    .BorderColor = Color.DimGray
                    .FontOfText = New Font("arial", 8)
                    .ForeColor = Color.White
                End With
                AddHandler Me.ToolButtonExclude2L_ETF.Click, AddressOf ToolButtonExclude2L_ETF_Click
                ListButtons.Add(Me.ToolButtonExclude2L_ETF)

                #End Region

            End If

            ' The AvgVal5 filter button is offered only for the feature types listed here; any
            ' other FeatureTypeId skips it entirely.
            If Me.Controller.FeatureTypeId = FeatureType.MostActiveMainBoardGainer OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveMainBoardLoser OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveForeignGainer OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveForeignLoser OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveMAIGainer OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveMAILoser OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostSwingMainboard OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostSwingForeign OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostSwingMAI OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardGainer OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardLoser OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardValue OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveDerivativeBoardVolume OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveMainBoardValue OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveMainBoardVolume OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveDRBoardGainer OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveDRBoardLoser OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveDRBoardValue OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveDRBoardVolume OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveETFBoardGainer OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveETFBoardLoser OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveETFBoardValue OrElse
                Me.Controller.FeatureTypeId = FeatureType.MostActiveETFBoardVolume Then
                If Not wcRanking1 Is Nothing Then
                    With ToolButton
                        ' Unlike the exclude buttons, this button reflects FilterAvgValue5, and
                        ' its clicks go to btnFilter_Click.
                        If wcRanking1.FilterAvgValue5 Then
                            .myIconImage = My.Resources.check_green_14x14
                        Else
                            .myIconImage = My.Resources.check_red_14x14
                        End If
                        .Text = "AvgVal5 >10 M฿"
                        .IsDisplayIcon = True
                        .BackColor = Color.MidnightBlue
                        .BorderColor = Color.DimGray
                        .FontOfText = New Font("arial", 8)
                        .ForeColor = Color.White
                        ' In Limit mode the button stays listed but is disabled and grey, and gray
                        ' icon variants still show the flag. In NoPermission mode it stays in the
                        ' list but is hidden.
                        If wcRanking1.PermisionMode = prjRanking.wcRanking.enumPermissionMode.Limit Then
                            ToolButton.Enable = False
                            ToolButton.BackColor = Color.Gray
                            If wcRanking1.FilterAvgValue5 Then
                                ToolButton.myIconImage = My.Resources.check_green_gray_14x14
                            Else
                                ToolButton.myIconImage = My.Resources.check_red_gray_14x14
                            End If
                        ElseIf wcRanking1.PermisionMode = prjRanking.wcRanking.enumPermissionMode.NoPermission Then
                            ToolButton.Visible = False
                        End If
                        ' A FeatureTypeId missing from dictPermission overrides both modes: the
                        ' button is disabled and hidden, yet it is still added to ListButtons and
                        ' wired to its handler below.
                        If dictPermission.ContainsKey(Me.Controller.FeatureTypeId) = False Then
                            Me.ToolButton.Enable = False
                            Me.ToolButton.Visible = False
                        End If
                    End With
                    ListButtons.Add(ToolButton)
                    AddHandler ToolButton.Click, AddressOf btnFilter_Click
                End If

            End If

            ' The remark appears only for ProjectOpen gainer or loser views, and only when
            ' SupportPOVolume is permitted and oListATOATC exists. It is created on the first
            ' pass; later passes only refresh its text.
            If Controller.FeatureTypeId = FeatureType.ProjectOpenGainer OrElse Controller.FeatureTypeId = FeatureType.ProjectOpenLoser Then
                If dictPermission.ContainsKey(FeatureType.SupportPOVolume) Then
                    If Not wcRanking1.oListATOATC Is Nothing Then
                        If ToolButtonPO Is Nothing Then
                            ToolButtonPO = New ButtonItem
                            With ToolButtonPO
                                'change logic to be fix time 4:30pm 
                                If CDate(Now.ToShortTimeString).ToString("HH:mm:ss") >= CDate("16:30:00").ToString("HH:mm:ss") Then
                                    .Text = "* Remark : Chg, %Chg Compare Between PC and Last Excprice"
                                Else
                                    .Text = "* Remark : Chg, %Chg Compare Between PO and Last Excprice"
                                End If

                                ' This item gets no back or border colour and, unlike the filter
                                ' buttons, no click handler.
                                .isCheckbox = True
                                .isTitleText = True
                                .BackColor = Nothing
                                .BorderColor = Nothing
                                .FontOfText = New Font("Arial", 8)
                                .ForeColor = MainColor.FontRemark
                            End With
                            ListButtons.Add(ToolButtonPO)
                        Else
                            ' On later passes the existing item is reused and only the 16:30
                            ' cut-off is evaluated again; the item is not added to ListButtons a
                            ' second time.
                            If CDate(Now.ToShortTimeString).ToString("HH:mm:ss") >= CDate("16:30:00").ToString("HH:mm:ss") Then
                                ToolButtonPO.Text = "* Remark : Chg, %Chg Compare Between PC and Last Excprice"
                            Else
                                ToolButtonPO.Text = "* Remark : Chg, %Chg Compare Between PO and Last Excprice"
                            End If

                        End If
                    End If
                End If
            End If

            ' The paging buttons and the day label are always added here. The check at the end
            ' removes them again when history is unavailable.
            With Me.ToolButtonNext
                .Text = ">>|"
                .BackColor = Color.DarkBlue
                .BorderColor = Color.Gray
                .FontOfText = New Font("TAHOMA", 8)
                .ForeColor = Color.White
            End With
            AddHandler ToolButtonNext.Click, AddressOf tsmenuNext_Click
            ListButtons.Add(ToolButtonNext)

            With Me.ToolButtonPrev
                .Text = "|<<"
                .BackColor = Color.DarkBlue
                .BorderColor = Color.Gray
                .FontOfText = New Font("TAHOMA", 8)
                .ForeColor = Color.White
            End With
            AddHandler ToolButtonPrev.Click, AddressOf tsmenuPrev_Click
            ListButtons.Add(ToolButtonPrev)

            ' Starts as "Trading Day"; ReloadHistoricalRanking and tsmenuNext_Click later replace
            ' this text with the selected historical day.
            With ToolButtonTextDay
                .Text = "Trading Day"
                .isCheckbox = True
                .isTitleText = True
                .BackColor = Nothing
                .BorderColor = Nothing
                .FontOfText = New Font("TAHOMA", 8)
                .ForeColor = MainColor.FontRemark
            End With
            ListButtons.Add(ToolButtonTextDay)

            ' Either an unauthorized form or AllowGetHistorical being False removes all three
            ' paging items, each guarded against Nothing.
            If Me.Authorize = False OrElse Me.wcRanking1.AllowGetHistorical = False Then
                If Not ToolButtonNext Is Nothing Then ListButtons.Remove(ToolButtonNext)
                If Not ToolButtonPrev Is Nothing Then ListButtons.Remove(ToolButtonPrev)
                If Not Me.ToolButtonTextDay Is Nothing Then ListButtons.Remove(ToolButtonTextDay)
            End If

            ' Runs last, after every exclude button has been added to ListButtons.
            CheckExcludeETFPermission()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shows the day at IndexListOfHistoricalDay, then calls CheckButtonHistoricalRanking. An empty
    ''' list or an empty entry both fall back to "Trading Day". Nothing happens when wcRanking1 is
    ''' Nothing or history is not allowed.
    ''' </summary>
    Private Sub ReloadHistoricalRanking()
        Try
            If Not wcRanking1 Is Nothing AndAlso wcRanking1.AllowGetHistorical = True Then
                Dim strTradingDate As String = ""
                If wcRanking1.ListOfHistoricalDay.Count > 0 Then
                    ' The index must lie between 0 and Count - 1. If it does not, the exception is
                    ' logged and the label keeps its old text.
                    strTradingDate = wcRanking1.ListOfHistoricalDay(wcRanking1.IndexListOfHistoricalDay)
                End If
                If strTradingDate = "" Then strTradingDate = "Trading Day"
                If Not ToolButtonTextDay Is Nothing Then ToolButtonTextDay.Text = strTradingDate
                CheckButtonHistoricalRanking()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Steps forward through wcRanking1.GetNextProcess, then reads the new index to update the
    ''' label and, for built-in views, to remember that index per feature. Nothing happens when the
    ''' list is Nothing or empty.
    ''' </summary>
    Public Sub tsmenuNext_Click(sender As Object, e As EventArgs)
        Try
            ' AndAlso short-circuits, so Count is read only after the list is known to exist.
            If Not (wcRanking1.ListOfHistoricalDay Is Nothing) AndAlso wcRanking1.ListOfHistoricalDay.Count > 0 Then
                wcRanking1.GetNextProcess()
                ' The inner Try keeps failures after the step separate from failures before it, so
                ' a failed label or index update still logs from inside this block.
                Try
                    If Not wcRanking1 Is Nothing AndAlso wcRanking1.AllowGetHistorical = True AndAlso wcRanking1.ListOfHistoricalDay.Count > 0 Then
                        Dim strTradingDate As String = wcRanking1.ListOfHistoricalDay(wcRanking1.IndexListOfHistoricalDay)
                        ' An empty entry for the selected day falls back to the default label, as
                        ' in ReloadHistoricalRanking.
                        If strTradingDate = "" Then strTradingDate = "Trading Day"
                        If Not ToolButtonTextDay Is Nothing Then
                            With ToolButtonTextDay
                                .Text = strTradingDate
                            End With
                        Else
                            ListButtons.Add(ToolButtonTextDay)
                        End If

                        If Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin = True Then
                            ' MOSTACTIVE and TFEXMOSTACTIVE views write to different dictionaries.
                            ' The value is set through the indexer rather than through the
                            ' ContainsKey and Add pair used by the exclude handlers.
                            dictMostActiveSetCurIdx(Controller.FeatureTypeId) = wcRanking1.IndexListOfHistoricalDay
                        ElseIf Me.Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso Me.Controller.Builtin = True Then
                            dictMostActiveTfexCurIdx(Controller.FeatureTypeId) = wcRanking1.IndexListOfHistoricalDay
                        End If
                    End If
                    ' This runs even when history is not allowed, so the buttons are still updated
                    ' after a step. Errors from here on are logged and swallowed, like the
                    ' outer handler.
                    DisableButtonHistoricalRanking()
                Catch ex As Exception
                    AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

                End Try
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

End Class
