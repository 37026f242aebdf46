' Handles the condition-setting form's tab focus, its Clear, Scan, Cancel and edit buttons, and
' the saving and loading of named criteria. Grid rows carry Condition objects in their Tag, and
' the special-conditions panel holds checkboxes tagged with Param. AddCriteria and
' AddReplaceCriteria turn both into a Criteria, register new ones in dictCriterias, and queue an
' add or replace entry in TempCriterias. LoadCriteria clones frmMainApp's current lists into
' OldConditions and OldSpecialConditions before asking frmMainApp to load the chosen criteria. The
' flags bLoaded, bDefault, bActionEditing and bAdded are set around these steps, with bLoaded
' raised in the Shown handler, and each method reports exceptions through DetectErrorMsg.
Imports TorneRel.Shared
Imports TorneRel.Libraries.WebService

Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves focus to the input that fits the newly selected tab. The tab's Tag is compared
    ''' case-insensitively with the enum names, so a Tag of "Performance" selects the performance
    ''' controls; a missing or unmatched Tag keeps the valuation default.
    ''' </summary>
    Private Sub tcConditions_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tcConditions.SelectedIndexChanged
        Dim oCmb As ComboBox = Nothing
        Dim oCmbOpt As ComboBox = Nothing
        Dim oParam As Param = Nothing
        Dim oOpt As OperatorSignItem = Nothing
        Dim oTabPage As TabPage = Nothing
        Dim oTxt As TextBox = Nothing
        Dim eTabIndex As enumConditionTabIndexs = enumConditionTabIndexs.valuation

        Try
            oTabPage = tcConditions.SelectedTab
            If Not oTabPage.Tag Is Nothing Then
                Select Case oTabPage.Tag.ToString().ToLower()
                    Case enumConditionTabIndexs.valuation.ToString.Trim.ToLower : eTabIndex = enumConditionTabIndexs.valuation
                    Case enumConditionTabIndexs.fundamental.ToString.Trim.ToLower : eTabIndex = enumConditionTabIndexs.fundamental
                    Case enumConditionTabIndexs.performance.ToString.Trim.ToLower : eTabIndex = enumConditionTabIndexs.performance
                    Case enumConditionTabIndexs.charge_fee.ToString.Trim.ToLower : eTabIndex = enumConditionTabIndexs.charge_fee
                End Select
            End If

            ' Each tab has its own second-value combo, first-value text box and operator combo,
            ' and all three are picked together so the focus logic below is shared.
            Select Case eTabIndex
                Case enumConditionTabIndexs.valuation
                    oCmb = cmbValuationValue02
                    oTxt = txtValuationValue01
                    oCmbOpt = cmbValuationOperator
                Case enumConditionTabIndexs.fundamental
                    oCmb = cmbFundamentalValue02
                    oTxt = txtFundamentalValue01
                    oCmbOpt = cmbFundamentalOperator
                Case enumConditionTabIndexs.performance
                    oCmb = cmbPerformanceValue02
                    oTxt = txtPerformanceValue01
                    oCmbOpt = cmbPerformanceOperator
                Case enumConditionTabIndexs.charge_fee
                    oCmb = cmbChargeFeeValue02
                    oTxt = txtChargeFeeValue01
                    oCmbOpt = cmbChargeFeeOperator
            End Select
            ' With no selection these are Nothing, and reading compare_type or sign below throws
            ' into the Catch.
            oParam = oCmb.SelectedItem
            oOpt = oCmbOpt.SelectedItem

            ' A pattern parameter focuses the combo, while a value parameter focuses the first
            ' text box for every operator, between ranges included; other compare types leave
            ' focus where it is.
            If oParam.compare_type = enumCompareTypes.pattern Then
                SetControlFocus(oCmb)
            ElseIf oParam.compare_type = enumCompareTypes.value Then
                Select Case oOpt.sign
                    Case enumOperators.between, enumOperators.not_between
                        SetControlFocus(oTxt)
                    Case Else
                        SetControlFocus(oTxt)
                End Select
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when the form is first displayed. bLoaded is raised first, so SetDefaultControls and
    ''' LoadCriteria treat the form as loaded from here on. bDoProcess is raised last, after the
    ''' edit state, focus, row selection and tooltip are settled.
    ''' </summary>
    Private Sub frmConditionSetting_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim i As Integer
        Try
            bLoaded = True
            SetDoneEditCondition()
            CheckForTextBoxFocus()
            ' Deselects every row so that no condition starts out highlighted.
            For i = 0 To dgvConditions.Rows.Count - 1
                dgvConditions.Rows(i).Selected = False
            Next
            SetToolTip()
            bDoProcess = True
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The grid tooltip shows the problem parameters from frmMainApp.GetProblemsParams only while
    ''' dictProblemsCondition holds entries; otherwise an empty text removes the tooltip.
    ''' </summary>
    Private Sub SetToolTip()
        Try
            If Not dictProblemsCondition Is Nothing AndAlso dictProblemsCondition.Count > 0 Then
                ToolTip1.SetToolTip(dgvConditions, frmMainApp.GetProblemsParams)
            Else
                ToolTip1.SetToolTip(dgvConditions, "")
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Try
            ' Confirmation is asked only when there is something to clear: grid rows, a checked
            ' special condition, or an empty special panel, which CheckSpecialConditionHasChecked
            ' counts as true.
            If dgvConditions.Rows.Count > 0 OrElse CheckSpecialConditionHasChecked() Then
                If MsgBox("Do you want to clear all conditions?", vbQuestion + vbYesNo, "Confirm") = MsgBoxResult.Yes Then
                    ' The grid, frmMainApp's shared Conditions list and the problem list are
                    ' cleared together, so the tooltip and button state computed below match the
                    ' empty form.
                    dgvConditions.Rows.Clear()
                    frmMainApp.Conditions.Clear()
                    dictProblemsCondition.Clear()
                    SetDefaultControls()
                    SetDoneEditCondition()
                End If
            End If
            ' The tooltip is refreshed even when the user declines or there was nothing to clear.
            SetToolTip()
            CheckForTextBoxFocus()
            CheckCanPressScanButton()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Both buttons are disabled first and re-enabled together only when the grid has rows or
    ''' CheckSpecialConditionHasChecked returns True, so Clear and Scan always share one state.
    ''' </summary>
    Public Sub CheckCanPressScanButton()
        Try
            SetControlEnabled(btnClear, False)
            SetControlEnabled(btnScanValue, False)
            If dgvConditions.Rows.Count > 0 OrElse CheckSpecialConditionHasChecked() Then
                SetControlEnabled(btnScanValue, True)
                SetControlEnabled(btnClear, True)
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when any checkbox in pnlSpecialConditions whose Tag is a Param is checked. An
    ''' empty panel also returns True, so with no special conditions Scan and Clear stay enabled and
    ''' AddCriteria proceeds even with an empty grid. On an exception the result is False.
    ''' </summary>
    Private Function CheckSpecialConditionHasChecked() As Boolean
        Dim ctr As Object
        Dim bResult As Boolean

        bResult = False
        Try
            If pnlSpecialConditions.Controls.Count <= 0 Then Return True

            For Each ctr In pnlSpecialConditions.Controls
                ' Other controls in the panel, such as labels or checkboxes without a Param tag,
                ' are ignored.
                If TypeOf ctr Is CheckBox AndAlso CType(ctr, CheckBox).Tag IsNot Nothing AndAlso TypeOf CType(ctr, CheckBox).Tag Is Param Then
                    If CType(ctr, CheckBox).Checked Then
                        bResult = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Leaves edit mode: only Add stays enabled, the edited condition reference and bActionEditing
    ''' are cleared, and focus returns to btnAddCondition. Called after loading, clearing, saving as
    ''' new and cancelling an edit.
    ''' </summary>
    Private Sub SetDoneEditCondition()
        Try
            SetControlEnabled(btnAddCondition, True)
            SetControlEnabled(btnSaveEdit, False)
            SetControlEnabled(btnCancelEdit, False)
            SetControlVisible(lblEditConditionInfo, False)
            oEditCondition = Nothing
            SetControlFocus(btnAddCondition)
            bActionEditing = False
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' bDefault stays True for the whole reset, including any change events raised by the
    ''' SelectedIndex assignments, and the Finally lowers it even if a step throws.
    ''' </summary>
    Private Sub SetDefaultControls()
        bDefault = True
        Try
            ' Each combo is moved to its first item only when it has items, because setting index
            ' 0 on an empty ComboBox throws.
            If cmbValuationValue01.Items.Count > 0 Then cmbValuationValue01.SelectedIndex = 0
            If cmbFundamentalValue01.Items.Count > 0 Then cmbFundamentalValue01.SelectedIndex = 0
            If cmbPerformanceValue01.Items.Count > 0 Then cmbPerformanceValue01.SelectedIndex = 0
            If cmbChargeFeeValue01.Items.Count > 0 Then cmbChargeFeeValue01.SelectedIndex = 0
            If cmbValuationOperator.Items.Count > 0 Then cmbValuationOperator.SelectedIndex = 0
            If cmbFundamentalOperator.Items.Count > 0 Then cmbFundamentalOperator.SelectedIndex = 0
            If cmbPerformanceOperator.Items.Count > 0 Then cmbPerformanceOperator.SelectedIndex = 0
            If cmbChargeFeeOperator.Items.Count > 0 Then cmbChargeFeeOperator.SelectedIndex = 0
            ' Criteria, broker, fund type and the special checkboxes are reset only once the form
            ' has been shown; before that bLoaded is False and they keep their current values.
            If bLoaded Then
                If cmbCriteria.Items.Count > 0 Then cmbCriteria.SelectedIndex = 0
                If cmbBroker.Items.Count > 0 Then cmbBroker.SelectedIndex = 0
                If cmbFundType.Items.Count > 0 Then cmbFundType.SelectedIndex = 0
                Dim ctr As Object
                For Each ctr In pnlSpecialConditions.Controls
                    If TypeOf ctr Is CheckBox AndAlso TypeOf CType(ctr, CheckBox).Tag Is Param Then CType(ctr, CheckBox).Checked = False
                Next
            End If
            SetControlText(txtValuationValue01, "")
            SetControlText(txtValuationValue02, "")
            SetControlText(txtFundamentalValue01, "")
            SetControlText(txtFundamentalValue02, "")
            SetControlText(txtPerformanceValue01, "")
            SetControlText(txtPerformanceValue02, "")
            SetControlText(txtChargeFeeValue01, "")
            SetControlText(txtChargeFeeValue02, "")
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            bDefault = False
        End Try
    End Sub

    ''' <summary>
    ''' Setting DialogResult on a modally shown form closes it with a Cancel result.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub btnScanValue_Click(sender As Object, e As EventArgs) Handles btnScanValue.Click
        Try
            Scan()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub btnCancelEdit_Click(sender As Object, e As EventArgs) Handles btnCancelEdit.Click
        Try
            SetDoneEditCondition()
            SetControlFocus(btnAddCondition)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the selected Criteria in place. Its conditions are rebuilt from clones of the
    ''' grid rows' Condition tags, and rows without one are skipped. Broker, fund type and special
    ''' conditions are written, and a replace action is queued, only when dictCriterias has the
    ''' criteria's name; otherwise only the condition list changes.
    ''' </summary>
    Private Sub AddReplaceCriteria()
        Dim oCon As Condition = Nothing
        Dim sCriteriaName As String = ""
        Dim oRow As DataGridViewRow
        Dim oControl As Object
        Dim intIndex As Integer

        Try
            If Not cmbCriteria.SelectedItem Is Nothing Then
                If TypeOf cmbCriteria.SelectedItem Is Criteria Then
                    sCriteriaName = CType(cmbCriteria.SelectedItem, Criteria).name
                    CType(cmbCriteria.SelectedItem, Criteria).conditions.Clear()

                    For Each oRow In dgvConditions.Rows
                        If TypeOf oRow.Tag Is Condition Then
                            oCon = CType(CType(oRow.Tag, Condition).clone, Condition)
                            CType(cmbCriteria.SelectedItem, Criteria).conditions.Add(oCon)
                        End If
                    Next

                    If dictCriterias.ContainsKey(sCriteriaName) Then

                        ' The id is reset to empty first, so a missing or non-Broker selection
                        ' leaves no stale id.
                        dictCriterias(sCriteriaName).broker_id = ""
                        If Not cmbBroker.SelectedItem Is Nothing AndAlso TypeOf cmbBroker.SelectedItem Is Broker Then dictCriterias(sCriteriaName).broker_id = CType(cmbBroker.SelectedItem, Broker).id

                        ' The fund type id depends on the item's type: a FundTypeItem gives its
                        ' id, a FundType its trimmed text, and a clsFundTaxAllowanceItem its
                        ' tax_type. Any other item gives its text only when it matches
                        ' strFixFundOther or strFixFundTaxAllowance, ignoring case; everything
                        ' else stays empty.
                        dictCriterias(sCriteriaName).fund_type_id = ""
                        If Not cmbFundType.SelectedItem Is Nothing AndAlso TypeOf cmbFundType.SelectedItem Is FundTypeItem Then
                            dictCriterias(sCriteriaName).fund_type_id = CType(cmbFundType.SelectedItem, FundTypeItem).id
                        ElseIf Not cmbFundType.SelectedItem Is Nothing AndAlso TypeOf cmbFundType.SelectedItem Is FundType Then
                            dictCriterias(sCriteriaName).fund_type_id = cmbFundType.SelectedItem.ToString.Trim
                        ElseIf Not cmbFundType.SelectedItem Is Nothing AndAlso TypeOf cmbFundType.SelectedItem Is clsFundTaxAllowanceItem Then
                            dictCriterias(sCriteriaName).fund_type_id = CType(cmbFundType.SelectedItem, clsFundTaxAllowanceItem).tax_type
                        ElseIf Not cmbFundType.SelectedItem Is Nothing Then
                            If cmbFundType.SelectedItem.ToString.Trim.ToLower = strFixFundOther.Trim.ToLower OrElse cmbFundType.SelectedItem.ToString.Trim.ToLower = strFixFundTaxAllowance.Trim.ToLower Then
                                dictCriterias(sCriteriaName).fund_type_id = cmbFundType.SelectedItem.ToString.Trim
                            End If
                        End If

                        CType(cmbCriteria.SelectedItem, Criteria).special_conditions.Clear()

                        oControl = Nothing
                        ' Walks the panel backwards, so special conditions are stored in reverse
                        ' of the panel's control order. Every Param-tagged checkbox is recorded,
                        ' unchecked ones with active False, each carrying the Param's type and id
                        ' but no values or operator.
                        For intIndex = pnlSpecialConditions.Controls.Count - 1 To 0 Step -1
                            oControl = pnlSpecialConditions.Controls(intIndex)
                            If TypeOf oControl Is CheckBox AndAlso CType(oControl, CheckBox).Tag IsNot Nothing AndAlso TypeOf CType(oControl, CheckBox).Tag Is Param Then
                                oCon = New Condition
                                With oCon
                                    .active = CType(oControl, CheckBox).Checked
                                    .param_type = CType(CType(oControl, CheckBox).Tag, Param).param_type
                                    .id = CType(CType(oControl, CheckBox).Tag, Param).id
                                    .value01 = ""
                                    .value02 = ""
                                    .[operator] = Nothing
                                End With
                                CType(cmbCriteria.SelectedItem, Criteria).special_conditions.Add(oCon)
                            End If
                        Next

                        ' Queues a replace action for the selected Criteria in TempCriterias.
                        Dim oTemp As New TempCriteria
                        oTemp.action = enumAction.replace
                        oTemp.criteria = CType(cmbCriteria.SelectedItem, Criteria)
                        TempCriterias.Add(oTemp)

                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the chosen criteria after confirmation, and only once the form has been shown and a
    ''' Criteria item is selected. frmMainApp's current conditions and special conditions are first
    ''' cloned into OldConditions and OldSpecialConditions. Both main lists are then cleared and
    ''' refilled by frmMainApp.LoadConditions for the criteria's name. Focus moves to btnScanValue
    ''' whether or not the user confirms.
    ''' </summary>
    Private Sub LoadCriteria()
        Dim oCriteria As Criteria
        Dim oCon As Condition
        Dim oSpeCon As Condition
        Dim oBroker As Broker
        Dim oFundType As Object
        Dim sBrokerId, sFundTypeId As String

        Try
            If bLoaded AndAlso Not cmbCriteria.SelectedItem Is Nothing AndAlso TypeOf cmbCriteria.SelectedItem Is Criteria Then
                If MsgBox("Do you want to load criteria '" & cmbCriteria.Text & "' ?", vbQuestion + vbYesNo, "Confirm") = MsgBoxResult.Yes Then
                    oCriteria = Nothing
                    oCriteria = CType(cmbCriteria.SelectedItem, Criteria)

                    OldConditions.Clear()
                    OldSpecialConditions.Clear()

                    For Each oCon In frmMainApp.Conditions
                        OldConditions.Add(CType(oCon.clone, Condition))
                    Next

                    For Each oSpeCon In frmMainApp.SpecialConditions
                        OldSpecialConditions.Add(CType(oSpeCon.clone, Condition))
                    Next

                    frmMainApp.Conditions.Clear()
                    frmMainApp.SpecialConditions.Clear()

                    frmMainApp.LoadConditions(oCriteria.name)

                    If Not oCriteria Is Nothing Then

                        sBrokerId = ""
                        sFundTypeId = ""
                        oBroker = Nothing
                        oFundType = Nothing

                        sBrokerId = oCriteria.broker_id
                        sFundTypeId = oCriteria.fund_type_id

                        ' An empty or unknown broker id leaves oBroker as Nothing, which resets
                        ' the broker combo to its first item below.
                        If sBrokerId <> "" AndAlso oParams.brokers.ContainsKey(sBrokerId) Then
                            oBroker = oParams.brokers(sBrokerId)
                        End If

                        oFundType = GetFundTypeById(sFundTypeId)

                        If Not oBroker Is Nothing Then
                            SetControlText(cmbBroker, oBroker.ToString)
                        Else
                            cmbBroker.SelectedIndex = 0
                        End If

                        ' A fund type found by GetFundTypeById is shown by its text. Otherwise an
                        ' id containing "- - - -", compared as text ignoring case, is written
                        ' straight into the combo text; anything else resets the combo to its
                        ' first item.
                        If Not oFundType Is Nothing Then
                            SetControlText(cmbFundType, oFundType.ToString)
                        ElseIf sFundTypeId.Trim <> "" AndAlso InStr(sFundTypeId, "- - - -", CompareMethod.Text) > 0 Then
                            SetControlText(cmbFundType, sFundTypeId.Trim)
                        Else
                            cmbFundType.SelectedIndex = 0
                        End If
                    End If

                    oCriteria = Nothing
                    SetDoneEditCondition()
                End If
            End If
            SetControlFocus(btnScanValue)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the grid's conditions as a new named criteria or replaces the selected one. It needs a
    ''' selected item and either grid rows or a True result from CheckSpecialConditionHasChecked;
    ''' otherwise it shows an alert.
    ''' </summary>
    Private Sub AddCriteria()
        Dim oControl As Object
        Dim oCriteria As Criteria
        Dim oCon As Condition
        Dim oNewCriteria As Criteria
        Dim ans As DialogResult
        Dim bCanSave As Boolean
        Dim sCriteriaName, sBrokerId, sFundTypeId As String
        Dim oTemp As TempCriteria
        Dim oRow As DataGridViewRow
        Dim intIndex As Integer

        Try
            If Not cmbCriteria.SelectedItem Is Nothing AndAlso (dgvConditions.Rows.Count > 0 OrElse CheckSpecialConditionHasChecked()) Then
                oCriteria = Nothing
                bCanSave = False
                If TypeOf cmbCriteria.SelectedItem Is Criteria Then oCriteria = CType(cmbCriteria.SelectedItem, Criteria)
                ' The dashed separator entry is not a Criteria and ends the save silently.
                If Not TypeOf cmbCriteria.SelectedItem Is Criteria AndAlso cmbCriteria.Text.Trim = "-------------------------------------------------------".Trim.ToLower Then Exit Sub
                ' A standard Criteria is never overwritten and always goes to save-as-new. For a
                ' non-standard Criteria, or any text other than the "Select Criteria" placeholder,
                ' the user chooses: Yes replaces in place and then exits because bCanSave stays
                ' False, No saves as new, and Cancel exits. The placeholder itself goes straight
                ' to save-as-new.
                If Not oCriteria Is Nothing AndAlso oCriteria.is_standard Then
                    bCanSave = True
                ElseIf TypeOf cmbCriteria.SelectedItem Is Criteria OrElse cmbCriteria.Text.Trim.ToLower <> "Select Criteria".Trim.ToLower Then
                    ans = DialogResult.No
                    ans = MessageBox.Show("Do you want replace criteria '" & cmbCriteria.Text.Trim & "' ?", "Confirm", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    Select Case ans
                        Case DialogResult.Yes : AddReplaceCriteria()
                        Case DialogResult.No : bCanSave = True
                    End Select
                Else
                    bCanSave = True
                End If
                If Not bCanSave Then Exit Sub
                sBrokerId = ""
                oCon = Nothing
                oNewCriteria = New Criteria
                sCriteriaName = "" : sFundTypeId = ""

                ' The input dialog is created once and reused on later saves. Only an OK result
                ' continues, and the trimmed input becomes the name.
                If frmInputBox Is Nothing Then frmInputBox = New frmInput
                frmInputBox.ShowDialog()

                If frmInputBox.DialogResult = System.Windows.Forms.DialogResult.OK Then

                    sCriteriaName = frmInputBox.Input.Trim
                    ' bAdded is True while the new criteria is built, registered and passed to
                    ' InitialCriteria, and it is lowered after SetDoneEditCondition.
                    bAdded = True

                    ' As in a replace, the conditions are clones of each row's Condition tag, and
                    ' rows without one are skipped.
                    For Each oRow In dgvConditions.Rows
                        If TypeOf oRow.Tag Is Condition Then
                            oCon = CType(CType(oRow.Tag, Condition).clone, Condition)
                            oNewCriteria.conditions.Add(oCon)
                        End If
                    Next

                    oNewCriteria.name = sCriteriaName
                    oNewCriteria.broker_id = ""
                    If Not cmbBroker.SelectedItem Is Nothing AndAlso TypeOf cmbBroker.SelectedItem Is Broker Then oNewCriteria.broker_id = CType(cmbBroker.SelectedItem, Broker).id

                    ' Fund type and special conditions follow the same rules as
                    ' AddReplaceCriteria, so new and replaced criteria store the same fields.
                    oNewCriteria.fund_type_id = ""
                    If Not cmbFundType.SelectedItem Is Nothing AndAlso TypeOf cmbFundType.SelectedItem Is FundTypeItem Then
                        oNewCriteria.fund_type_id = CType(cmbFundType.SelectedItem, FundTypeItem).id
                    ElseIf Not cmbFundType.SelectedItem Is Nothing AndAlso TypeOf cmbFundType.SelectedItem Is FundType Then
                        oNewCriteria.fund_type_id = cmbFundType.SelectedItem.ToString.Trim
                    ElseIf Not cmbFundType.SelectedItem Is Nothing AndAlso TypeOf cmbFundType.SelectedItem Is clsFundTaxAllowanceItem Then
                        oNewCriteria.fund_type_id = CType(cmbFundType.SelectedItem, clsFundTaxAllowanceItem).tax_type
                    ElseIf Not cmbFundType.SelectedItem Is Nothing Then
                        If cmbFundType.SelectedItem.ToString.Trim.ToLower = strFixFundOther.Trim.ToLower OrElse cmbFundType.SelectedItem.ToString.Trim.ToLower = strFixFundTaxAllowance.Trim.ToLower Then
                            oNewCriteria.fund_type_id = cmbFundType.SelectedItem.ToString.Trim
                        End If
                    End If

                    oNewCriteria.special_conditions.Clear()

                    oControl = Nothing
                    For intIndex = pnlSpecialConditions.Controls.Count - 1 To 0 Step -1
                        oControl = pnlSpecialConditions.Controls(intIndex)
                        If TypeOf oControl Is CheckBox AndAlso CType(oControl, CheckBox).Tag IsNot Nothing AndAlso TypeOf CType(oControl, CheckBox).Tag Is Param Then
                            oCon = New Condition
                            With oCon
                                .active = CType(oControl, CheckBox).Checked
                                .param_type = CType(CType(oControl, CheckBox).Tag, Param).param_type
                                .id = CType(CType(oControl, CheckBox).Tag, Param).id
                                .value01 = ""
                                .value02 = ""
                                .[operator] = Nothing
                            End With
                            oNewCriteria.special_conditions.Add(oCon)
                        End If
                    Next

                    ' The criteria is registered under the trimmed input name before the add
                    ' action is queued in TempCriterias and the name is passed to InitialCriteria.
                    dictCriterias.Add(oNewCriteria.name, oNewCriteria)

                    oTemp = New TempCriteria
                    oTemp.action = enumAction.add
                    oTemp.criteria = oNewCriteria
                    TempCriterias.Add(oTemp)

                    InitialCriteria(oNewCriteria.name)
                    SetDoneEditCondition()
                    bAdded = False
                End If
            Else
                MsgBox("Please select a condition.", vbExclamation, "Alert Warning")
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

End Class
