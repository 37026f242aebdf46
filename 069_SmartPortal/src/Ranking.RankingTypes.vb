' Handles a board change for a built-in ranking window: the chosen group name and the measure
' already in the feature type pick a new feature type, and the dictPermission lookup decides
' whether the ranking control is enabled or the not-authorized state stays. Branches that may run
' without a control build one through NewControlRanking, which also loads the receive-message keys
' and copies colors and fonts. After the switch, CheckExcludeWPermission and its siblings restyle
' the exclusion buttons, and SetGetHistoricalPermission recomputes AllowGetHistorical, which
' decides both whether a saved historical-day index is restored and whether the Next, Prev and
' TextDay buttons stay on the toolbar. Stored exclusion settings are compared with the control's
' flags, and any difference triggers one GetWebservice reload. The counters bytMainboard and
' bytTfexMainBoard, the per-feature dictionaries and the visibility of pnlAuthorize carry state
' between these steps and across calls.
Imports prjRanking

Partial Public Class Ranking
    Inherits frmMainModule

    ''' <summary>
    ''' Maps GroupName, together with the measure already named in Controller.FeatureTypeId, to that
    ''' board's feature type and ranking type. It then checks dictPermission, sets the window
    ''' caption, and in Finally updates the exclusion flags and the historical-day toolbar. The
    ''' measure is read from the current enum name and carried over, so a window showing one board's
    ''' Gainer list switches to the new board's Gainer list.
    ''' </summary>
    Public Overrides Sub SetRankingType(ByVal GroupName As String)
        ' Returns early only when a controller exists and is not built-in. A Nothing controller
        ' does not return here.
        If Not Controller Is Nothing AndAlso Controller.Builtin = False Then Exit Sub

        ' This call sits outside the Try, so an exception here reaches the caller and skips the
        ' Finally block below.
        InitialTimerForDisableButton()
        ' Used only by the DW Board case. The DR and ETF cases declare their own locals for the
        ' same purpose, so setting this one has no effect on those boards.
        Dim eFeatureType As FeatureType
        ' The button disabling, the board switch and the caption update all sit inside this Try,
        ' so an exception at any point is logged and the Finally block still restyles the buttons,
        ' recomputes historical access and adjusts the toolbar.
        Try
            ' DisableButtonProcess touches controls, so it is marshalled to the UI thread. Invoke
            ' is synchronous, which means the buttons are already disabled before the board switch
            ' below begins.
            If InvokeRequired Then
                ' The delegate wraps DisableButtonProcess with no arguments, matching the direct
                ' call in the Else branch, so both paths run the same routine.
                Invoke(New DisableButtonHandler(AddressOf DisableButtonProcess))
            Else
                ' Taken when the caller is already on the form's thread, where the routine can
                ' touch the controls directly without marshalling.
                DisableButtonProcess()
            End If

            ' GroupName must equal one of these captions exactly. Any other value leaves every
            ' setting unchanged, but the Finally block still runs.
            Select Case GroupName
                ' The Main Board branches never create wcRanking1 and read wcRanking1.oList on the
                ' permitted path without a Nothing check, so a control is expected to exist before
                ' this group is chosen.
                Case Is = "Main Board"
                    ' InStr with CompareMethod.Text matches case-insensitively, and the first
                    ' measure found wins in the order Value, Volume, Gainer, Loser. Stock boards
                    ' never test "OpenInt", so an open-interest feature type matches none of these
                    ' branches and this board's settings are left unchanged.
                    If InStr(Controller.FeatureTypeId.ToString, "Value", CompareMethod.Text) > 0 Then
                        ' Controller.FeatureTypeId and the form's FeatureTypeID are set together
                        ' and before the permission check, so both hold the new feature type even
                        ' when access is denied.
                        Controller.FeatureTypeId = FeatureType.MostActiveMainBoardValue
                        ' For example, a window on MostActiveMAIValue matches "Value" here, so
                        ' both IDs become MostActiveMainBoardValue before the lookup below.
                        FeatureTypeID = FeatureType.MostActiveMainBoardValue
                        ' The lookup uses the new Main Board feature, so permission held only for
                        ' the board the window came from does not carry over to this one.
                        If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardValue) Then
                            ' The counter goes up only when the main-board list is Nothing or
                            ' empty.
                            If wcRanking1.oList.ListMainboard Is Nothing OrElse wcRanking1.oList.ListMainboard.Count <= 0 Then bytMainboard += 1
                            ' bPermissionAuthen is set to the same result NewControlRanking would
                            ' record for this feature, so an existing control is brought in line
                            ' without being rebuilt.
                            wcRanking1.bPermissionAuthen = True
                            ' Type is assigned after bPermissionAuthen in each permitted branch of
                            ' this method, so the control switches lists only once it has been
                            ' marked as permitted.
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveMainBoardValue
                            ' Hiding the panel here marks this path as permitted. The Finally
                            ' block reads the panel's visibility to decide whether the historical
                            ' buttons stay on the toolbar.
                            Me.pnlAuthorize.Visible = False
                        Else
                            ' ShowNotAuthorize runs even when no ranking control exists yet.
                            If Not Me.wcRanking1 Is Nothing Then
                                ' An existing control keeps running but is marked as not permitted
                                ' for the new feature, while its Type still follows the switch.
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveMainBoardValue
                            End If
                            ' The denied path leaves pnlAuthorize as ShowNotAuthorize leaves it,
                            ' and the Finally block later reads that visibility to take the
                            ' historical buttons off the toolbar.
                            ShowNotAuthorize()
                        End If
                        ' The caption is set on both paths, so a window without permission still
                        ' names the feature it was switched to.
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveMainBoardValue)
                        ' The form title and Controller.Caption are kept identical;
                        ' CheckEnableButton at the end of the Finally block also receives this
                        ' caption.
                        SetTextForm(Controller.Caption)
                        ' Only the stock boards call CheckButtonFilter. The TFEX branches do not.
                        CheckButtonFilter()
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Volume", CompareMethod.Text) > 0 Then
                        ' Reached only when the old name lacks "Value"; for example
                        ' MostActiveDRBoardVolume maps to MostActiveMainBoardVolume here.
                        Controller.FeatureTypeId = FeatureType.MostActiveMainBoardVolume
                        FeatureTypeID = FeatureType.MostActiveMainBoardVolume
                        ' Permission is checked after both IDs have changed, so a denied switch
                        ' still leaves the window on the Main Board Volume feature.
                        If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardVolume) Then
                            ' bytMainboard is not declared in this method and keeps its count
                            ' between calls, so repeated switches onto an empty main-board list
                            ' keep adding to it.
                            If wcRanking1.oList.ListMainboard Is Nothing OrElse wcRanking1.oList.ListMainboard.Count <= 0 Then bytMainboard += 1
                            wcRanking1.bPermissionAuthen = True
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveMainBoardVolume
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveMainBoardVolume
                            End If
                            ' Same denied handling as the Value branch: the control, if any, is
                            ' marked not permitted and the not-authorized state is shown.
                            ShowNotAuthorize()
                        End If
                        ' GetWindowCaption receives the constant, which equals
                        ' Controller.FeatureTypeId here because the ID was assigned at the top of
                        ' this branch.
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveMainBoardVolume)
                        SetTextForm(Controller.Caption)
                        ' CheckButtonFilter runs after both the caption and the control's Type
                        ' have been updated.
                        CheckButtonFilter()
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Gainer", CompareMethod.Text) > 0 Then
                        ' MostActiveETFBoardGainer contains "Gainer" but neither "Value" nor
                        ' "Volume", so it arrives here and becomes MostActiveMainBoardGainer.
                        Controller.FeatureTypeId = FeatureType.MostActiveMainBoardGainer
                        FeatureTypeID = FeatureType.MostActiveMainBoardGainer
                        If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardGainer) Then
                            If wcRanking1.oList.ListMainboard Is Nothing OrElse wcRanking1.oList.ListMainboard.Count <= 0 Then bytMainboard += 1
                            wcRanking1.bPermissionAuthen = True
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveMainBoardGainer
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveMainBoardGainer
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveMainBoardGainer)
                        SetTextForm(Controller.Caption)
                        CheckButtonFilter()
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Loser", CompareMethod.Text) > 0 Then
                        ' Loser is tested last. A name holding none of the four words, such as
                        ' MostSwingMainboard, skips every branch here, and only the Finally
                        ' block's work happens.
                        Controller.FeatureTypeId = FeatureType.MostActiveMainBoardLoser
                        FeatureTypeID = FeatureType.MostActiveMainBoardLoser
                        If dictPermission.ContainsKey(FeatureType.MostActiveMainBoardLoser) Then
                            If wcRanking1.oList.ListMainboard Is Nothing OrElse wcRanking1.oList.ListMainboard.Count <= 0 Then bytMainboard += 1
                            wcRanking1.bPermissionAuthen = True
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveMainBoardLoser
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveMainBoardLoser
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveMainBoardLoser)
                        SetTextForm(Controller.Caption)
                        CheckButtonFilter()
                    End If
                ' For example, a window on MostActiveMainBoardVolume fails the Value test below
                ' and takes the Volume branch, ending on MostActiveForeignVolume when permitted.
                Case Is = "Foreign Board"
                    If InStr(Controller.FeatureTypeId.ToString, "Value", CompareMethod.Text) > 0 Then
                        ' Permission is tested against the Foreign Value feature while
                        ' Controller.FeatureTypeId still holds the previous board's feature.
                        If dictPermission.ContainsKey(FeatureType.MostActiveForeignValue) Then
                            ' OrElse stops at a missing control, so a control that does not exist
                            ' yet counts as an empty list. The control is created on the next
                            ' line, before any property is assigned.
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListForeign Is Nothing OrElse wcRanking1.oList.ListForeign.Count <= 0 Then bytMainboard += 1
                            If Me.wcRanking1 Is Nothing Then
                                ' Besides building the control, NewControlRanking records the
                                ' permission flag, loads the receive-message keys for
                                ' MostActiveForeignValue and copies colors, fonts and links into
                                ' the new control.
                                NewControlRanking(wcRanking.enumRankingType.MostActiveForeignValue, FeatureType.MostActiveForeignValue)
                            End If
                            ' Assigned even right after NewControlRanking, so a control that
                            ' already existed and was denied earlier is switched back to
                            ' permitted.
                            wcRanking1.bPermissionAuthen = True
                            ' On this board, FeatureTypeId is assigned only after the control
                            ' exists. In the denied branch it is assigned only when a control is
                            ' already present; otherwise it keeps its previous value, while the
                            ' caption below still names the foreign feature.
                            Controller.FeatureTypeId = FeatureType.MostActiveForeignValue
                            FeatureTypeID = FeatureType.MostActiveForeignValue
                            ' The Foreign ranking type is set after both IDs, the same order used
                            ' in each Foreign branch.
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveForeignValue
                            pnlAuthorize.Visible = False
                            ' The start flag is set only on the permitted path, after Type has
                            ' been assigned.
                            wcRanking1.FlagStartForeign = True
                        Else
                            ' No control is created on the denied path, so a window without
                            ' wcRanking1 stays without one and only the caption and the
                            ' not-authorized state change.
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveForeignValue
                                Controller.FeatureTypeId = FeatureType.MostActiveForeignValue
                                FeatureTypeID = FeatureType.MostActiveForeignValue
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveForeignValue)
                        SetTextForm(Controller.Caption)
                        ' CheckButtonFilter runs on both the permitted and the denied path of the
                        ' Foreign board.
                        CheckButtonFilter()
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Volume", CompareMethod.Text) > 0 Then
                        ' Reached for names with "Volume" but not "Value", such as
                        ' MostActiveETFBoardVolume, and keyed on MostActiveForeignVolume.
                        If dictPermission.ContainsKey(FeatureType.MostActiveForeignVolume) Then
                            ' The Foreign, DW, DR, ETF and MAI boards all add to this same
                            ' bytMainboard counter; the TFEX boards use bytTfexMainBoard instead.
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListForeign Is Nothing OrElse wcRanking1.oList.ListForeign.Count <= 0 Then bytMainboard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveForeignVolume, FeatureType.MostActiveForeignVolume)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveForeignVolume
                            FeatureTypeID = FeatureType.MostActiveForeignVolume
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveForeignVolume
                            pnlAuthorize.Visible = False
                            ' On the denied path FlagStartForeign is left at whatever value it
                            ' already had.
                            wcRanking1.FlagStartForeign = True
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveForeignVolume
                                Controller.FeatureTypeId = FeatureType.MostActiveForeignVolume
                                FeatureTypeID = FeatureType.MostActiveForeignVolume
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveForeignVolume)
                        SetTextForm(Controller.Caption)
                        CheckButtonFilter()
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Gainer", CompareMethod.Text) > 0 Then
                        ' MostActiveDRBoardGainer, for example, reaches this branch and is mapped
                        ' to MostActiveForeignGainer when permitted.
                        If dictPermission.ContainsKey(FeatureType.MostActiveForeignGainer) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListForeign Is Nothing OrElse wcRanking1.oList.ListForeign.Count <= 0 Then bytMainboard += 1
                            If Me.wcRanking1 Is Nothing Then
                                ' A missing control is created with the Foreign Gainer types, so
                                ' its receive-message keys are built for that feature.
                                NewControlRanking(wcRanking.enumRankingType.MostActiveForeignGainer, FeatureType.MostActiveForeignGainer)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveForeignGainer
                            FeatureTypeID = FeatureType.MostActiveForeignGainer
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveForeignGainer
                            pnlAuthorize.Visible = False
                            wcRanking1.FlagStartForeign = True
                        Else
                            ' When a control exists, the denied path still moves both IDs to the
                            ' Foreign Gainer feature so they match the caption set below.
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveForeignGainer
                                Controller.FeatureTypeId = FeatureType.MostActiveForeignGainer
                                FeatureTypeID = FeatureType.MostActiveForeignGainer
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveForeignGainer)
                        SetTextForm(Controller.Caption)
                        CheckButtonFilter()
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Loser", CompareMethod.Text) > 0 Then
                        ' Loser is the last measure tried; a name with none of the four words,
                        ' such as an open-interest or Most Swing type, leaves the Foreign board
                        ' unchanged.
                        If dictPermission.ContainsKey(FeatureType.MostActiveForeignLoser) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListForeign Is Nothing OrElse wcRanking1.oList.ListForeign.Count <= 0 Then bytMainboard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveForeignLoser, FeatureType.MostActiveForeignLoser)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveForeignLoser
                            FeatureTypeID = FeatureType.MostActiveForeignLoser
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveForeignLoser
                            pnlAuthorize.Visible = False
                            wcRanking1.FlagStartForeign = True
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveForeignLoser
                                Controller.FeatureTypeId = FeatureType.MostActiveForeignLoser
                                FeatureTypeID = FeatureType.MostActiveForeignLoser
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveForeignLoser)
                        SetTextForm(Controller.Caption)
                        ' After this switch CheckExcludeWPermission in the Finally block hides the
                        ' W button, since the Foreign features are on its hidden list and a
                        ' feature without permission is hidden too.
                        CheckButtonFilter()
                    End If
                Case Is = "DW Board"
                    ' The ranking type starts at Volume. eFeatureType is declared once for the
                    ' whole method and is assigned only in the branches below, so a name with none
                    ' of the four measures leaves the ranking type at Volume and the feature type
                    ' unassigned.
                    Dim eRankingType As wcRanking.enumRankingType = wcRanking.enumRankingType.MostActiveDerivativeBoardVolume
                    ' For example, a window on MostActiveETFBoardLoser fails the first three tests
                    ' and picks the DW Loser pair here.
                    If InStr(Controller.FeatureTypeId.ToString, "Value", CompareMethod.Text) > 0 Then
                        ' The feature type and ranking type are chosen together, so the control's
                        ' list and the controller's feature name the same measure on this board.
                        eFeatureType = FeatureType.MostActiveDerivativeBoardValue
                        eRankingType = wcRanking.enumRankingType.MostActiveDerivativeBoardValue
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Volume", CompareMethod.Text) > 0 Then
                        eFeatureType = FeatureType.MostActiveDerivativeBoardVolume
                        eRankingType = wcRanking.enumRankingType.MostActiveDerivativeBoardVolume
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Gainer", CompareMethod.Text) > 0 Then
                        eFeatureType = FeatureType.MostActiveDerivativeBoardGainer
                        eRankingType = wcRanking.enumRankingType.MostActiveDerivativeBoardGainer
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Loser", CompareMethod.Text) > 0 Then
                        eFeatureType = FeatureType.MostActiveDerivativeBoardLoser
                        eRankingType = wcRanking.enumRankingType.MostActiveDerivativeBoardLoser
                    End If
                    ' Unlike the Foreign and MAI boards, this board assigns the feature type
                    ' before the permission check, whether or not the control exists.
                    Controller.FeatureTypeId = eFeatureType
                    FeatureTypeID = eFeatureType
                    ' Because the ID was assigned first, this lookup and the value stored on the
                    ' controller are the same feature type.
                    If dictPermission.ContainsKey(eFeatureType) Then
                        ' This board reads ListDerivative, and the same counter used by the other
                        ' stock boards goes up when that list is empty.
                        If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListDerivative Is Nothing OrElse wcRanking1.oList.ListDerivative.Count <= 0 Then bytMainboard += 1
                        If Me.wcRanking1 Is Nothing Then
                            ' eRankingType and eFeatureType are passed as a pair, so the new
                            ' control's receive-message keys match the feature set above.
                            NewControlRanking(eRankingType, eFeatureType)
                        End If
                        wcRanking1.bPermissionAuthen = True
                        ' Type is set even when the control already existed, moving it from its
                        ' previous board's list to the DW list.
                        wcRanking1.Type = eRankingType
                        pnlAuthorize.Visible = False
                        ' FlagStartDerivative is raised only on the permitted path; the denied
                        ' branch leaves it as it was.
                        wcRanking1.FlagStartDerivative = True
                    Else
                        If Not Me.wcRanking1 Is Nothing Then
                            wcRanking1.bPermissionAuthen = False
                            wcRanking1.Type = eRankingType
                        End If
                        ShowNotAuthorize()
                    End If
                    ' GetWindowCaption receives the same eFeatureType stored on the controller, so
                    ' the caption and the feature ID agree.
                    Controller.Caption = GetWindowCaption(eFeatureType)
                    SetTextForm(Controller.Caption)
                    CheckButtonFilter()
                Case Is = "DR Board"
                    ' Local to this case, separate from the method-level eFeatureType that the DW
                    ' board uses.
                    Dim eFeatureTypeDR As FeatureType
                    ' This works the same way as the DW board, but on ListDR and FlagStartDR, with
                    ' Volume as the starting ranking type.
                    Dim eRankingTypeDR As wcRanking.enumRankingType = wcRanking.enumRankingType.MostActiveDRBoardVolume
                    ' For example, MostActiveMainBoardValue matches here and maps to
                    ' MostActiveDRBoardValue.
                    If InStr(Controller.FeatureTypeId.ToString, "Value", CompareMethod.Text) > 0 Then
                        eFeatureTypeDR = FeatureType.MostActiveDRBoardValue
                        eRankingTypeDR = wcRanking.enumRankingType.MostActiveDRBoardValue
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Volume", CompareMethod.Text) > 0 Then
                        eFeatureTypeDR = FeatureType.MostActiveDRBoardVolume
                        eRankingTypeDR = wcRanking.enumRankingType.MostActiveDRBoardVolume
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Gainer", CompareMethod.Text) > 0 Then
                        eFeatureTypeDR = FeatureType.MostActiveDRBoardGainer
                        eRankingTypeDR = wcRanking.enumRankingType.MostActiveDRBoardGainer
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Loser", CompareMethod.Text) > 0 Then
                        eFeatureTypeDR = FeatureType.MostActiveDRBoardLoser
                        eRankingTypeDR = wcRanking.enumRankingType.MostActiveDRBoardLoser
                    End If
                    Controller.FeatureTypeId = eFeatureTypeDR
                    FeatureTypeID = eFeatureTypeDR
                    ' The DR lookup uses the value already stored on the controller, so a denied
                    ' switch still leaves the window on the DR feature.
                    If dictPermission.ContainsKey(eFeatureTypeDR) Then
                        If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListDR Is Nothing OrElse wcRanking1.oList.ListDR.Count <= 0 Then bytMainboard += 1
                        If Me.wcRanking1 Is Nothing Then
                            NewControlRanking(eRankingTypeDR, eFeatureTypeDR)
                        End If
                        wcRanking1.bPermissionAuthen = True
                        wcRanking1.Type = eRankingTypeDR
                        pnlAuthorize.Visible = False
                        wcRanking1.FlagStartDR = True
                    Else
                        If Not Me.wcRanking1 Is Nothing Then
                            wcRanking1.bPermissionAuthen = False
                            wcRanking1.Type = eRankingTypeDR
                        End If
                        ShowNotAuthorize()
                    End If
                    ' The DR caption is chosen from eFeatureTypeDR, the value stored on the
                    ' controller on both paths.
                    Controller.Caption = GetWindowCaption(eFeatureTypeDR)
                    SetTextForm(Controller.Caption)
                    CheckButtonFilter()
                ' The ETF exclusion comparisons in the Finally block are keyed on the feature type
                ' chosen in this case.
                Case Is = "ETF Board"
                    ' This works the same way as the DW board, but on ListETF and FlagStartETF.
                    Dim eRankingTypeETF As wcRanking.enumRankingType = wcRanking.enumRankingType.MostActiveETFBoardVolume
                    Dim eFeatureTypeETF As FeatureType
                    ' For example, MostActiveForeignVolume fails the Value test, matches Volume
                    ' and maps to MostActiveETFBoardVolume.
                    If InStr(Controller.FeatureTypeId.ToString, "Value", CompareMethod.Text) > 0 Then
                        eFeatureTypeETF = FeatureType.MostActiveETFBoardValue
                        eRankingTypeETF = wcRanking.enumRankingType.MostActiveETFBoardValue
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Volume", CompareMethod.Text) > 0 Then
                        eFeatureTypeETF = FeatureType.MostActiveETFBoardVolume
                        eRankingTypeETF = wcRanking.enumRankingType.MostActiveETFBoardVolume
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Gainer", CompareMethod.Text) > 0 Then
                        eFeatureTypeETF = FeatureType.MostActiveETFBoardGainer
                        eRankingTypeETF = wcRanking.enumRankingType.MostActiveETFBoardGainer
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Loser", CompareMethod.Text) > 0 Then
                        eFeatureTypeETF = FeatureType.MostActiveETFBoardLoser
                        eRankingTypeETF = wcRanking.enumRankingType.MostActiveETFBoardLoser
                    End If
                    Controller.FeatureTypeId = eFeatureTypeETF
                    FeatureTypeID = eFeatureTypeETF
                    ' The lookup runs after both IDs hold the ETF feature, so the dictPermission
                    ' test in the Finally block's ETF section checks the same key.
                    If dictPermission.ContainsKey(eFeatureTypeETF) Then
                        If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListETF Is Nothing OrElse wcRanking1.oList.ListETF.Count <= 0 Then bytMainboard += 1
                        If Me.wcRanking1 Is Nothing Then
                            NewControlRanking(eRankingTypeETF, eFeatureTypeETF)
                        End If
                        wcRanking1.bPermissionAuthen = True
                        wcRanking1.Type = eRankingTypeETF
                        pnlAuthorize.Visible = False
                        wcRanking1.FlagStartETF = True
                    Else
                        If Not Me.wcRanking1 Is Nothing Then
                            wcRanking1.bPermissionAuthen = False
                            wcRanking1.Type = eRankingTypeETF
                        End If
                        ShowNotAuthorize()
                    End If
                    Controller.Caption = GetWindowCaption(eFeatureTypeETF)
                    SetTextForm(Controller.Caption)
                    CheckButtonFilter()
                ' MAI features appear in both IsPermissionOfExcludeDW and IsPermissionOfExcludeW,
                ' so after a MAI switch the Finally block compares both the DW and the W exclusion
                ' settings.
                Case Is = "MAI Board"
                    ' This works the same way as the Foreign board, with FeatureTypeId assigned
                    ' after the control exists and FlagStartMAI set only on the permitted path.
                    If InStr(Controller.FeatureTypeId.ToString, "Value", CompareMethod.Text) > 0 Then
                        ' Permission for the MAI Value feature is tested before either ID is
                        ' changed.
                        If dictPermission.ContainsKey(FeatureType.MostActiveMAIValue) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListMAI Is Nothing OrElse wcRanking1.oList.ListMAI.Count <= 0 Then bytMainboard += 1
                            If Me.wcRanking1 Is Nothing Then
                                ' A missing control is built with the MAI Value types, which also
                                ' loads its receive-message keys for that feature.
                                NewControlRanking(wcRanking.enumRankingType.MostActiveMAIValue, FeatureType.MostActiveMAIValue)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveMAIValue
                            FeatureTypeID = FeatureType.MostActiveMAIValue
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveMAIValue
                            pnlAuthorize.Visible = False
                            ' FlagStartMAI is raised after Type, the same order used for the
                            ' Foreign flag.
                            wcRanking1.FlagStartMAI = True
                        Else
                            ' With an existing control, the denied path moves both IDs to MAI
                            ' Value; without one, they keep the previous board's feature.
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveMAIValue
                                Controller.FeatureTypeId = FeatureType.MostActiveMAIValue
                                FeatureTypeID = FeatureType.MostActiveMAIValue
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveMAIValue)
                        SetTextForm(Controller.Caption)
                        CheckButtonFilter()
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Volume", CompareMethod.Text) > 0 Then
                        ' For example, MostActiveDerivativeBoardVolume reaches this branch and
                        ' maps to MostActiveMAIVolume.
                        If dictPermission.ContainsKey(FeatureType.MostActiveMAIVolume) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListMAI Is Nothing OrElse wcRanking1.oList.ListMAI.Count <= 0 Then bytMainboard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveMAIVolume, FeatureType.MostActiveMAIVolume)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveMAIVolume
                            FeatureTypeID = FeatureType.MostActiveMAIVolume
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveMAIVolume
                            pnlAuthorize.Visible = False
                            wcRanking1.FlagStartMAI = True
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveMAIVolume
                                Controller.FeatureTypeId = FeatureType.MostActiveMAIVolume
                                FeatureTypeID = FeatureType.MostActiveMAIVolume
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveMAIVolume)
                        SetTextForm(Controller.Caption)
                        CheckButtonFilter()
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Gainer", CompareMethod.Text) > 0 Then
                        ' MostActiveForeignGainer, for example, is mapped here to
                        ' MostActiveMAIGainer when permitted.
                        If dictPermission.ContainsKey(FeatureType.MostActiveMAIGainer) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListMAI Is Nothing OrElse wcRanking1.oList.ListMAI.Count <= 0 Then bytMainboard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveMAIGainer, FeatureType.MostActiveMAIGainer)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveMAIGainer
                            FeatureTypeID = FeatureType.MostActiveMAIGainer
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveMAIGainer
                            pnlAuthorize.Visible = False
                            wcRanking1.FlagStartMAI = True
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveMAIGainer
                                Controller.FeatureTypeId = FeatureType.MostActiveMAIGainer
                                FeatureTypeID = FeatureType.MostActiveMAIGainer
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveMAIGainer)
                        SetTextForm(Controller.Caption)
                        CheckButtonFilter()
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Loser", CompareMethod.Text) > 0 Then
                        If dictPermission.ContainsKey(FeatureType.MostActiveMAILoser) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListMAI Is Nothing OrElse wcRanking1.oList.ListMAI.Count <= 0 Then bytMainboard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveMAILoser, FeatureType.MostActiveMAILoser)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveMAILoser
                            FeatureTypeID = FeatureType.MostActiveMAILoser
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveMAILoser
                            pnlAuthorize.Visible = False
                            wcRanking1.FlagStartMAI = True
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveMAILoser
                                Controller.FeatureTypeId = FeatureType.MostActiveMAILoser
                                FeatureTypeID = FeatureType.MostActiveMAILoser
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveMAILoser)
                        SetTextForm(Controller.Caption)
                        ' CheckButtonFilter closes each MAI branch on both the permitted and the
                        ' denied path.
                        CheckButtonFilter()
                    End If
                ' All three TFEX groups clear FlagStartTFEXOption at entry, and no branch in this
                ' method sets it back to True. TFEX boards also test an "OpenInt" measure between
                ' Volume and Gainer.
                Case Is = "TFEX Future"
                    'TFEX Future
                    wcRanking1.FlagStartTFEXOption = False
                    ' The Future board never creates a control and reads wcRanking1.oList.ListTfex
                    ' on the permitted path, so wcRanking1 has to exist already.
                    If InStr(Controller.FeatureTypeId.ToString, "Value", CompareMethod.Text) > 0 Then
                        ' For example, MostActiveValueTFEXOption maps back to the plain
                        ' MostActiveValueTFEX here, with both IDs set before the lookup.
                        Controller.FeatureTypeId = FeatureType.MostActiveValueTFEX
                        FeatureTypeID = FeatureType.MostActiveValueTFEX
                        ' Permission is looked up on the plain TFEX feature, so holding only the
                        ' option or single-stock permission does not unlock it.
                        If dictPermission.ContainsKey(FeatureType.MostActiveValueTFEX) Then
                            ' TFEX boards count empty lists in bytTfexMainBoard rather than
                            ' bytMainboard.
                            If wcRanking1.oList.ListTfex Is Nothing OrElse wcRanking1.oList.ListTfex.Count <= 0 Then bytTfexMainBoard += 1
                            ' bytTfexMainBoard keeps its count between calls, just as bytMainboard
                            ' does for the stock boards.
                            wcRanking1.bPermissionAuthen = True
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveValueTFEX
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveValueTFEX
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveValueTFEX)
                        SetTextForm(Controller.Caption)
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Volume", CompareMethod.Text) > 0 Then
                        ' The feature type is assigned before the permission check, just as on the
                        ' main board.
                        Controller.FeatureTypeId = FeatureType.MostActiveVolumeTFEX
                        FeatureTypeID = FeatureType.MostActiveVolumeTFEX
                        If dictPermission.ContainsKey(FeatureType.MostActiveVolumeTFEX) Then
                            If wcRanking1.oList.ListTfex Is Nothing OrElse wcRanking1.oList.ListTfex.Count <= 0 Then bytTfexMainBoard += 1
                            wcRanking1.bPermissionAuthen = True
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveVolumeTFEX
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveVolumeTFEX
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveVolumeTFEX)
                        SetTextForm(Controller.Caption)

                    ElseIf InStr(Controller.FeatureTypeId.ToString, "OpenInt", CompareMethod.Text) > 0 Then
                        ' OpenInt is tested after Volume and before Gainer, so for example
                        ' MostActiveOpenIntTfexSingleStk maps here to MostActiveOpenIntTFEX.
                        Controller.FeatureTypeId = FeatureType.MostActiveOpenIntTFEX
                        FeatureTypeID = FeatureType.MostActiveOpenIntTFEX
                        If dictPermission.ContainsKey(FeatureType.MostActiveOpenIntTFEX) Then
                            If wcRanking1.oList.ListTfex Is Nothing OrElse wcRanking1.oList.ListTfex.Count <= 0 Then bytTfexMainBoard += 1
                            wcRanking1.bPermissionAuthen = True
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveOpenIntTFEX
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveOpenIntTFEX
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveOpenIntTFEX)
                        SetTextForm(Controller.Caption)
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Gainer", CompareMethod.Text) > 0 Then
                        ' MostActiveGainerTFEXOption, for example, reaches this branch and becomes
                        ' MostActiveGainerTFEX.
                        Controller.FeatureTypeId = FeatureType.MostActiveGainerTFEX
                        FeatureTypeID = FeatureType.MostActiveGainerTFEX
                        If dictPermission.ContainsKey(FeatureType.MostActiveGainerTFEX) Then
                            If wcRanking1.oList.ListTfex Is Nothing OrElse wcRanking1.oList.ListTfex.Count <= 0 Then bytTfexMainBoard += 1
                            wcRanking1.bPermissionAuthen = True
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveGainerTFEX
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveGainerTFEX
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveGainerTFEX)
                        SetTextForm(Controller.Caption)
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Loser", CompareMethod.Text) > 0 Then
                        ' Loser is the last TFEX measure tried; a stock-board name such as
                        ' MostSwingMainboard matches none and leaves the Future board's IDs
                        ' unchanged.
                        Controller.FeatureTypeId = FeatureType.MostActiveLoserTFEX
                        FeatureTypeID = FeatureType.MostActiveLoserTFEX
                        If dictPermission.ContainsKey(FeatureType.MostActiveLoserTFEX) Then
                            If wcRanking1.oList.ListTfex Is Nothing OrElse wcRanking1.oList.ListTfex.Count <= 0 Then bytTfexMainBoard += 1
                            wcRanking1.bPermissionAuthen = True
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveLoserTFEX
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveLoserTFEX
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveLoserTFEX)
                        SetTextForm(Controller.Caption)
                    End If
                Case Is = "TFEX Option"
                    wcRanking1.FlagStartTFEXOption = False
                    If InStr(Controller.FeatureTypeId.ToString, "Value", CompareMethod.Text) > 0 Then
                        ' Permission on the option Value feature is tested before either ID
                        ' changes, as on the Foreign and MAI boards.
                        If dictPermission.ContainsKey(FeatureType.MostActiveValueTFEXOption) Then
                            ' OrElse stops at a missing control, so it counts as an empty option
                            ' list, and the control is created just below.
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListTfexOption Is Nothing OrElse wcRanking1.oList.ListTfexOption.Count <= 0 Then bytTfexMainBoard += 1
                            If Me.wcRanking1 Is Nothing Then
                                ' NewControlRanking also fills SymbolTfexOptionList from
                                ' arrListTfexOptionSymbol, so a control created here carries the
                                ' option symbol list.
                                NewControlRanking(wcRanking.enumRankingType.MostActiveValueTFEXOption, FeatureType.MostActiveValueTFEXOption)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            ' FeatureTypeId is assigned only on the permitted path of the option
                            ' board; the denied branch leaves both IDs on the previous feature
                            ' even when a control exists.
                            Controller.FeatureTypeId = FeatureType.MostActiveValueTFEXOption
                            FeatureTypeID = FeatureType.MostActiveValueTFEXOption
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveValueTFEXOption
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveValueTFEXOption
                            End If
                            ShowNotAuthorize()
                        End If
                        ' Assigned again after both branches, so the option Value type is set
                        ' whichever way the permission check went.
                        wcRanking1.Type = wcRanking.enumRankingType.MostActiveValueTFEXOption
                        ' The option constant is passed, so the caption names the option Value
                        ' feature even when the IDs were left unchanged.
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveValueTFEXOption)
                        SetTextForm(Controller.Caption)
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Volume", CompareMethod.Text) > 0 Then
                        ' For example, MostActiveVolumeTFEX matches "Volume" here and is keyed on
                        ' MostActiveVolumeTFEXOption.
                        If dictPermission.ContainsKey(FeatureType.MostActiveVolumeTFEXOption) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListTfexOption Is Nothing OrElse wcRanking1.oList.ListTfexOption.Count <= 0 Then bytTfexMainBoard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveVolumeTFEXOption, FeatureType.MostActiveVolumeTFEXOption)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveVolumeTFEXOption
                            FeatureTypeID = FeatureType.MostActiveVolumeTFEXOption
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveVolumeTFEXOption
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveVolumeTFEXOption
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveVolumeTFEXOption)
                        SetTextForm(Controller.Caption)
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "OpenInt", CompareMethod.Text) > 0 Then
                        ' The option OpenInt feature is reached, for example, from a window on
                        ' MostActiveOpenIntTFEX.
                        If dictPermission.ContainsKey(FeatureType.MostActiveOpenIntTFEXOption) Then
                            ' ListTfexOption is the list inspected, and an empty one adds to
                            ' bytTfexMainBoard, the same counter the Future board uses.
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListTfexOption Is Nothing OrElse wcRanking1.oList.ListTfexOption.Count <= 0 Then bytTfexMainBoard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveOpenIntTFEXOption, FeatureType.MostActiveOpenIntTFEXOption)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveOpenIntTFEXOption
                            ' The option OpenInt feature is stored only after the control exists
                            ' and permission is confirmed.
                            FeatureTypeID = FeatureType.MostActiveOpenIntTFEXOption
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveOpenIntTFEXOption
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveOpenIntTFEXOption
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveOpenIntTFEXOption)
                        SetTextForm(Controller.Caption)
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Gainer", CompareMethod.Text) > 0 Then
                        If dictPermission.ContainsKey(FeatureType.MostActiveGainerTFEXOption) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListTfexOption Is Nothing OrElse wcRanking1.oList.ListTfexOption.Count <= 0 Then bytTfexMainBoard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveGainerTFEXOption, FeatureType.MostActiveGainerTFEXOption)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveGainerTFEXOption
                            FeatureTypeID = FeatureType.MostActiveGainerTFEXOption
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveGainerTFEXOption
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveGainerTFEXOption
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveGainerTFEXOption)
                        SetTextForm(Controller.Caption)
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Loser", CompareMethod.Text) > 0 Then
                        If dictPermission.ContainsKey(FeatureType.MostActiveLoserTFEXOption) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListTfexOption Is Nothing OrElse wcRanking1.oList.ListTfexOption.Count <= 0 Then bytTfexMainBoard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveLoserTFEXOption, FeatureType.MostActiveLoserTFEXOption)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveLoserTFEXOption
                            FeatureTypeID = FeatureType.MostActiveLoserTFEXOption
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveLoserTFEXOption
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveLoserTFEXOption
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveLoserTFEXOption)
                        SetTextForm(Controller.Caption)
                    End If
                ' Works like the option board: permission first, the control built when missing,
                ' and the IDs changed only on the permitted path.
                Case Is = "TFEX Single Stock"
                    wcRanking1.FlagStartTFEXOption = False
                    ' For example, MostActiveValueTFEX matches "Value" and maps to
                    ' MostActiveValueTfexSingleStk.
                    If InStr(Controller.FeatureTypeId.ToString, "Value", CompareMethod.Text) > 0 Then
                        If dictPermission.ContainsKey(FeatureType.MostActiveValueTfexSingleStk) Then
                            ' The single-stock list is checked the same way, and the control is
                            ' created when missing.
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListTfexSingleStk Is Nothing OrElse wcRanking1.oList.ListTfexSingleStk.Count <= 0 Then bytTfexMainBoard += 1
                            If Me.wcRanking1 Is Nothing Then
                                ' NewControlRanking runs SetSymbolTfexSingleStock as part of
                                ' building the control, before it is added to the form.
                                NewControlRanking(wcRanking.enumRankingType.MostActiveValueTfexSingleStk, FeatureType.MostActiveValueTfexSingleStk)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveValueTfexSingleStk
                            FeatureTypeID = FeatureType.MostActiveValueTfexSingleStk
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveValueTfexSingleStk
                            pnlAuthorize.Visible = False
                        Else
                            ' Unlike the option Value branch, no Type assignment follows the If,
                            ' so the denied path sets Type only when a control exists.
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveValueTfexSingleStk
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveValueTfexSingleStk)
                        SetTextForm(Controller.Caption)
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Volume", CompareMethod.Text) > 0 Then
                        If dictPermission.ContainsKey(FeatureType.MostActiveVolumeTfexSingleStk) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListTfexSingleStk Is Nothing OrElse wcRanking1.oList.ListTfexSingleStk.Count <= 0 Then bytTfexMainBoard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveVolumeTfexSingleStk, FeatureType.MostActiveVolumeTfexSingleStk)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveVolumeTfexSingleStk
                            FeatureTypeID = FeatureType.MostActiveVolumeTfexSingleStk
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveVolumeTfexSingleStk
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveVolumeTfexSingleStk
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveVolumeTfexSingleStk)
                        SetTextForm(Controller.Caption)

                    ElseIf InStr(Controller.FeatureTypeId.ToString, "OpenInt", CompareMethod.Text) > 0 Then
                        ' OpenInt is tested between Volume and Gainer, the same order used on the
                        ' other TFEX boards.
                        If dictPermission.ContainsKey(FeatureType.MostActiveOpenIntTfexSingleStk) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListTfexSingleStk Is Nothing OrElse wcRanking1.oList.ListTfexSingleStk.Count <= 0 Then bytTfexMainBoard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveOpenIntTfexSingleStk, FeatureType.MostActiveOpenIntTfexSingleStk)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveOpenIntTfexSingleStk
                            FeatureTypeID = FeatureType.MostActiveOpenIntTfexSingleStk
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveOpenIntTfexSingleStk
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveOpenIntTfexSingleStk
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveOpenIntTfexSingleStk)
                        SetTextForm(Controller.Caption)
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Gainer", CompareMethod.Text) > 0 Then
                        ' MostActiveGainerTFEX, for example, is mapped here to
                        ' MostActiveGainerTfexSingleStk when permitted.
                        If dictPermission.ContainsKey(FeatureType.MostActiveGainerTfexSingleStk) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListTfexSingleStk Is Nothing OrElse wcRanking1.oList.ListTfexSingleStk.Count <= 0 Then bytTfexMainBoard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveGainerTfexSingleStk, FeatureType.MostActiveGainerTfexSingleStk)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveGainerTfexSingleStk
                            FeatureTypeID = FeatureType.MostActiveGainerTfexSingleStk
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveGainerTfexSingleStk
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveGainerTfexSingleStk
                            End If
                            ShowNotAuthorize()
                        End If
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveGainerTfexSingleStk)
                        SetTextForm(Controller.Caption)
                    ElseIf InStr(Controller.FeatureTypeId.ToString, "Loser", CompareMethod.Text) > 0 Then
                        If dictPermission.ContainsKey(FeatureType.MostActiveLoserTfexSingleStk) Then
                            If (Me.wcRanking1 Is Nothing) OrElse wcRanking1.oList.ListTfexSingleStk Is Nothing OrElse wcRanking1.oList.ListTfexSingleStk.Count <= 0 Then bytTfexMainBoard += 1
                            If Me.wcRanking1 Is Nothing Then
                                NewControlRanking(wcRanking.enumRankingType.MostActiveLoserTfexSingleStk, FeatureType.MostActiveLoserTfexSingleStk)
                            End If
                            wcRanking1.bPermissionAuthen = True
                            Controller.FeatureTypeId = FeatureType.MostActiveLoserTfexSingleStk
                            FeatureTypeID = FeatureType.MostActiveLoserTfexSingleStk
                            wcRanking1.Type = wcRanking.enumRankingType.MostActiveLoserTfexSingleStk
                            pnlAuthorize.Visible = False
                        Else
                            If Not Me.wcRanking1 Is Nothing Then
                                wcRanking1.bPermissionAuthen = False
                                wcRanking1.Type = wcRanking.enumRankingType.MostActiveLoserTfexSingleStk
                            End If
                            ShowNotAuthorize()
                        End If
                        ' The caption names the single-stock Loser feature even when the denied
                        ' path left the IDs unchanged.
                        Controller.Caption = GetWindowCaption(FeatureType.MostActiveLoserTfexSingleStk)
                        SetTextForm(Controller.Caption)
                    End If
            End Select
        Catch ex As Exception
            ' The exception is logged and not rethrown. Whatever settings were changed before the
            ' failure stay in place.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & _
                          Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Finally runs after both a normal switch and a logged exception, so the exclusion
            ' checks, historical index and toolbar are refreshed either way. It reads
            ' Controller.FeatureTypeId and wcRanking1 without a Nothing check.
            CheckExcludeDWPermission()
            ' CheckExcludeWPermission hides the W button when the new feature has no
            ' dictPermission entry, and shows it gray and disabled for permitted features outside
            ' Main Board and MAI unless they are on its hidden list.
            CheckExcludeWPermission()
            ' The ETF exclusion button is restyled after the W button and before
            ' SetGetHistoricalPermission recomputes historical access.
            CheckExcludeETFPermission()
            ' Receives Controller.FeatureTypeId as the Select left it, which may still be the
            ' previous value if an exception happened before it was assigned.
            SetGetHistoricalPermission(Controller.FeatureTypeId)
            ' Only built-in controllers keep a remembered historical-day index for each feature
            ' type. Each template has its own dictionary, so returning to a feature type restores
            ' the day that was last shown for it.
            If Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                ' AllowGetHistorical was just recomputed by SetGetHistoricalPermission from the
                ' new feature's permission parameters, so features without historical support
                ' neither restore nor record an index.
                If wcRanking1.AllowGetHistorical Then
                    If dictMostActiveSetCurIdx.ContainsKey(Controller.FeatureTypeId) Then
                        ' For example, a feature whose stored index is 2 resumes on historical day
                        ' 2 when the window returns to it.
                        wcRanking1.IndexListOfHistoricalDay = dictMostActiveSetCurIdx.Item(Controller.FeatureTypeId)
                    Else
                        ' This key has not been seen before, so it is recorded starting at index
                        ' 0. Add runs only after ContainsKey has reported the key missing, so the
                        ' same key is never added twice.
                        dictMostActiveSetCurIdx.Add(Controller.FeatureTypeId, 0)
                        ' The control starts on index 0, matching the entry just added to the
                        ' dictionary.
                        wcRanking1.IndexListOfHistoricalDay = 0
                    End If
                End If
            ElseIf Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                ' The TFEX template uses dictMostActiveTfexCurIdx, which keeps its indices
                ' separate from the stock template's.
                If wcRanking1.AllowGetHistorical Then
                    ' Same restore-or-record step as the stock template, keyed on the final TFEX
                    ' feature type.
                    If dictMostActiveTfexCurIdx.ContainsKey(Controller.FeatureTypeId) Then
                        wcRanking1.IndexListOfHistoricalDay = dictMostActiveTfexCurIdx.Item(Controller.FeatureTypeId)
                    Else
                        dictMostActiveTfexCurIdx.Add(Controller.FeatureTypeId, 0)
                        wcRanking1.IndexListOfHistoricalDay = 0
                    End If
                End If
            End If

            ' Gathers any mismatch between the stored exclusion settings for this feature type and
            ' the ranking control's current flags. All mismatches lead to a single GetWebservice
            ' call rather than one call per flag.
            Dim NeedChangeConfig As Boolean = False

            ' After a switch to the DW, DR, ETF, Foreign or TFEX boards this test is False and the
            ' DW exclusion is not compared.
            If IsPermissionOfExcludeDW(Controller.FeatureTypeId) Then
                Dim bCurExcludeDW As Boolean = False
                ' When no entry is stored for this feature type, the DW exclusion counts as off.
                ' DW settings are stored as Boolean, while W and the ETF variants are stored as
                ' numbers.
                If dictMostActiveSetExcludeDW.ContainsKey(Controller.FeatureTypeId) Then
                    ' For example, a stored True against a control whose ExcludeDW is False counts
                    ' as a mismatch and marks the configuration for reload.
                    bCurExcludeDW = dictMostActiveSetExcludeDW.Item(Controller.FeatureTypeId)
                End If
                ' The comparison only happens when the toolbar button exists. Without the button,
                ' a differing flag does not trigger a reload.
                If Not ToolButtonExcludeDW Is Nothing Then
                    Dim bRankExcludeDW As Boolean = wcRanking1.ExcludeDW
                    ' Any single mismatch is enough; the later comparisons can only set
                    ' NeedChangeConfig to True and never reset it.
                    If bRankExcludeDW <> bCurExcludeDW Then
                        NeedChangeConfig = True
                    End If
                End If
            End If

            ' A Most Swing feature passes the DW test above but fails this one, so only its DW
            ' flag is compared.
            If IsPermissionOfExcludeW(Controller.FeatureTypeId) Then
                Dim bCurExcludeW As Boolean = False
                If dictMostActiveSetExcludeW.ContainsKey(Controller.FeatureTypeId) Then
                    ' A stored number counts as excluded when it is non-zero, so 0 means off and 1
                    ' (or any other non-zero value) means on.
                    bCurExcludeW = (dictMostActiveSetExcludeW.Item(Controller.FeatureTypeId) <> 0)
                End If
                If Not ToolButtonExcludeW Is Nothing Then
                    ' Example: a stored 0 gives bCurExcludeW False; if the control's ExcludeW is
                    ' True the two differ and NeedChangeConfig becomes True.
                    Dim bRankExcludeW As Boolean = wcRanking1.ExcludeW
                    If bRankExcludeW <> bCurExcludeW Then
                        NeedChangeConfig = True
                    End If
                End If
            End If

            ' Each of the four ETF-related flags below is compared against its own dictionary, and
            ' a single difference is enough to request a reload.
            If IsPermissionOfExcludeETF(Controller.FeatureTypeId) Then
                ' ETF exclusions are compared only when the user also holds permission for the
                ' feature type itself, in addition to IsPermissionOfExcludeETF.
                If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                    Dim bCurExcludeETF As Boolean = False
                    ' A missing dictionary entry counts as not excluded, the same default used for
                    ' the DW and W settings.
                    If dictMostActiveExcludeETF.ContainsKey(Controller.FeatureTypeId) Then
                        bCurExcludeETF = (dictMostActiveExcludeETF.Item(Controller.FeatureTypeId) <> 0)
                    End If
                    If Not ToolButtonExcludeETF Is Nothing Then
                        Dim bRankExcludeETF As Boolean = wcRanking1.ExcludeETF
                        If bRankExcludeETF <> bCurExcludeETF Then
                            NeedChangeConfig = True
                        End If
                    End If
                    ' Reset to False before each lookup, so a value found for the previous ETF
                    ' variant does not carry over when this variant has no stored entry.
                    bCurExcludeETF = False
                    ' 1R_ETF, 2R_ETF and 2L_ETF follow the same read-then-compare steps, each
                    ' skipped when its toolbar button is Nothing.
                    If dictMostActiveExclude1R_ETF.ContainsKey(Controller.FeatureTypeId) Then
                        bCurExcludeETF = (dictMostActiveExclude1R_ETF.Item(Controller.FeatureTypeId) <> 0)
                    End If
                    If Not ToolButtonExclude1R_ETF Is Nothing Then
                        ' bRankExcludeETF is declared inside each If block, so the repeated name
                        ' does not clash between the blocks.
                        Dim bRankExcludeETF As Boolean = wcRanking1.Exclude1R_ETF
                        If bRankExcludeETF <> bCurExcludeETF Then
                            NeedChangeConfig = True
                        End If
                    End If
                    bCurExcludeETF = False
                    If dictMostActiveExclude2R_ETF.ContainsKey(Controller.FeatureTypeId) Then
                        bCurExcludeETF = (dictMostActiveExclude2R_ETF.Item(Controller.FeatureTypeId) <> 0)
                    End If
                    If Not ToolButtonExclude2R_ETF Is Nothing Then
                        Dim bRankExcludeETF As Boolean = wcRanking1.Exclude2R_ETF
                        If bRankExcludeETF <> bCurExcludeETF Then
                            NeedChangeConfig = True
                        End If
                    End If
                    bCurExcludeETF = False
                    If dictMostActiveExclude2L_ETF.ContainsKey(Controller.FeatureTypeId) Then
                        bCurExcludeETF = (dictMostActiveExclude2L_ETF.Item(Controller.FeatureTypeId) <> 0)
                    End If
                    If Not ToolButtonExclude2L_ETF Is Nothing Then
                        Dim bRankExcludeETF As Boolean = wcRanking1.Exclude2L_ETF
                        If bRankExcludeETF <> bCurExcludeETF Then
                            NeedChangeConfig = True
                        End If
                    End If
                End If
            End If

            ' This method only reads the stored exclusion dictionaries; the reload itself is left
            ' to the control's GetWebservice.
            If NeedChangeConfig Then
                ' Runs at most once per call and only when at least one exclusion flag differs
                ' from its stored value.
                wcRanking1.GetWebservice()
            End If


            ' The authorization panel was hidden on every permitted path above. When it is still
            ' visible, the historical-day buttons are taken off the toolbar.
            If pnlAuthorize.Visible Then
                '---reset toolbar---
                If Not ToolButtonNext Is Nothing Then ListButtons.Remove(ToolButtonNext)
                ' Next, Prev and TextDay are taken off in turn, each only when that button object
                ' exists.
                If Not (ToolButtonPrev Is Nothing) Then
                    ListButtons.Remove(ToolButtonPrev)
                End If
                If Not ToolButtonTextDay Is Nothing Then
                    ListButtons.Remove(ToolButtonTextDay)
                End If
            Else
                ' On the permitted path the buttons are still removed when
                ' SetGetHistoricalPermission left AllowGetHistorical False, and ListButtons is
                ' tested for Nothing first.
                If wcRanking1.AllowGetHistorical = False AndAlso ListButtons IsNot Nothing Then
                    If Not ToolButtonNext Is Nothing Then ListButtons.Remove(ToolButtonNext)
                    If Not (ToolButtonPrev Is Nothing) Then
                        ListButtons.Remove(ToolButtonPrev)
                    End If
                    If Not ToolButtonTextDay Is Nothing Then
                        ListButtons.Remove(ToolButtonTextDay)
                    End If
                Else
                    ' IndexOf = -1 guards each Add, so repeated switches never put the same button
                    ' on the toolbar twice. The buttons go back in the order Next, Prev, TextDay.
                    If Not ToolButtonNext Is Nothing AndAlso ListButtons.IndexOf(ToolButtonNext) = -1 Then ListButtons.Add(ToolButtonNext)
                    If Not (ToolButtonPrev Is Nothing) AndAlso ListButtons.IndexOf(ToolButtonPrev) = -1 Then
                        ListButtons.Add(ToolButtonPrev)
                    End If
                    If Not (ToolButtonTextDay Is Nothing) AndAlso ListButtons.IndexOf(ToolButtonTextDay) = -1 Then
                        ListButtons.Add(ToolButtonTextDay)
                    End If
                    ' Reloads only after the historical buttons are back on the toolbar, and only
                    ' when historical data is allowed.
                    ReloadHistoricalRanking()
                End If
            End If
            ' Started last, after the toolbar buttons have been adjusted.
            If Not tmReCheckButtonType Is Nothing Then tmReCheckButtonType.Start()
            ' Uses the caption set in the Select. If no branch set one, the previous caption is
            ' used.
            CheckEnableButton(Controller.Caption)
        End Try
    End Sub
End Class
