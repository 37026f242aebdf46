' Runs the condition grid and the add and edit workflow of the condition-setting form. A click on
' the grid toggles a condition's active flag, deletes it, or starts editing it. Editing starts in
' InitialEditCondition, which loads the condition into the controls of its tab. SetEditMode then
' stores the condition in oEditCondition, which CheckIsDuplicate, txtValue_KeyPress and
' EditConditions read later. InitialCondition builds a Condition from the current tab's controls,
' and short-lived status labels are hidden by Windows Forms timers after 1500 ms. Every method
' sends its exceptions to DetectErrorMsg with the declaring type and method name.
Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses its action by column, and header clicks (RowIndex -1) are ignored. Column 0 toggles
    ''' the check box, column 3 asks to delete the row, and column 2 opens the row for editing.
    ''' Column 2 only opens rows whose Tag is a Condition with problems set to True; any other such
    ''' row shows the not-found label instead.
    ''' </summary>
    Private Sub dgvConditions_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvConditions.CellClick
        Dim oCheckCell As DataGridViewCheckBoxCell
        Try
            If e.RowIndex >= 0 AndAlso e.ColumnIndex = 0 Then
                oCheckCell = DirectCast(dgvConditions.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewCheckBoxCell)
                ' The click handler flips the check value itself, then copies it into the row's
                ' Condition so the stored active flag follows the grid.
                oCheckCell.Value = Not oCheckCell.Value
                If TypeOf dgvConditions.Rows(e.RowIndex).Tag Is Condition Then
                    DirectCast(dgvConditions.Rows(e.RowIndex).Tag, Condition).active = CBool(oCheckCell.Value)
                End If
            ElseIf e.RowIndex >= 0 AndAlso e.ColumnIndex = 3 Then
                Dim oCondition As Condition
                oCondition = DirectCast(dgvConditions.Rows(e.RowIndex).Tag, Condition)
                ' The confirmation shows the condition's display text on its own line, in quotes.
                Dim mssg As String = vbNewLine & "'" & oCondition.display() & "'"
                ' Button2 is the default, so pressing Enter in the dialog answers No and keeps the
                ' condition.
                If MessageBox.Show("Do you want to delete this condition ?" & mssg, "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ' The condition is removed from the main form's list first, and then the grid
                    ' row at the clicked index is deleted, so both collections lose the same
                    ' entry.
                    frmMainApp.Conditions.Remove(oCondition)

                    DeleteCondition(e.RowIndex)
                    frmMainApp.InitializeProblemsCondition(False)

                    ' No row is left highlighted after a deletion.
                    For Idx As Integer = 0 To dgvConditions.Rows.Count - 1
                        dgvConditions.Rows(Idx).Selected = False
                    Next

                    ' After the deletion SetToolTip, SetDoneEditCondition and
                    ' CheckCanPressScanButton run in this order, so the form reflects the shorter
                    ' list.
                    SetToolTip()
                    SetDoneEditCondition()

                    CheckCanPressScanButton()
                End If
            ElseIf e.RowIndex >= 0 AndAlso e.ColumnIndex = 2 AndAlso TypeOf dgvConditions.Rows(e.RowIndex).Tag Is Condition Then
                Dim oCondition As Condition
                oCondition = DirectCast(dgvConditions.Rows(e.RowIndex).Tag, Condition)
                ' A condition with problems = False never enters edit mode; the not-found label
                ' shows for 1.5 s and the handler returns.
                If oCondition.problems = False Then
                    SetNotFoundCondition()
                    Exit Sub
                End If
                InitialEditCondition(DirectCast(dgvConditions.Rows(e.RowIndex).Tag, Condition))
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Loads a stored condition into the controls of the tab that matches its param_type, and sets
    ''' bActionEdit and bActionEditing. The Finally block always calls SetEditMode and clears
    ''' bActionEdit. This happens after a normal end, after the early Exit Sub for pattern
    ''' parameters, and after an exception. bActionEditing stays True.
    ''' </summary>
    Private Sub InitialEditCondition(ByVal oCondition As Condition)
        Dim TabIndex As enumConditionTabIndexs = enumConditionTabIndexs.valuation
        Dim oParam As Param = Nothing
        Dim oParamGroup As ParamGroup = Nothing
        Dim cmbGroup, cmbItem As ComboBox
        Dim cmbOperator As ComboBox = Nothing
        Dim txtOperatorValue01 As TextBox = Nothing
        Dim txtOperatorValue02 As TextBox = Nothing
        Try
            bActionEdit = True
            bActionEditing = True

            Dim mssg As String
            mssg = "Edit your condition and click 'Save Edit Condition' button for save condition," & vbNewLine & "or click 'Cancel Edit Condition' button for cancel edit condition mode."
            ToolTipEditInfo.Show(mssg, dgvConditions)

            ' Maps the parameter type to a tab. A param_type that matches no case leaves the
            ' valuation tab as the default.
            Select Case oCondition.param_type
                Case enumParamTypes.valuation
                    TabIndex = enumConditionTabIndexs.valuation
                Case enumParamTypes.fundamental
                    TabIndex = enumConditionTabIndexs.fundamental
                Case enumParamTypes.performance
                    TabIndex = enumConditionTabIndexs.performance
                Case enumParamTypes.charge_fees
                    TabIndex = enumConditionTabIndexs.charge_fee
            End Select
            ' The tab is selected before its controls are filled.
            tcConditions.SelectedIndex = TabIndex
            ' The Param is found by the condition's id and type, and its group by the Param's
            ' parent name. The group name and item name are written into the tab's two combo boxes
            ' below.
            oParam = GetParamById(oCondition.id, oCondition.param_type)
            oParamGroup = GetGroupByName(oParam.parent, oCondition.param_type)
            ' All four tabs share one layout, so the tab's controls are bound to these locals once
            ' and the rest of the method works only through them.
            Select Case TabIndex
                Case enumConditionTabIndexs.valuation
                    cmbGroup = cmbValuationValue01
                    cmbItem = cmbValuationValue02
                    cmbOperator = cmbValuationOperator
                    txtOperatorValue01 = txtValuationValue01
                    txtOperatorValue02 = txtValuationValue02
                Case enumConditionTabIndexs.fundamental
                    cmbGroup = cmbFundamentalValue01
                    cmbItem = cmbFundamentalValue02
                    cmbOperator = cmbFundamentalOperator
                    txtOperatorValue01 = txtFundamentalValue01
                    txtOperatorValue02 = txtFundamentalValue02
                Case enumConditionTabIndexs.performance
                    cmbGroup = cmbPerformanceValue01
                    cmbItem = cmbPerformanceValue02
                    cmbOperator = cmbPerformanceOperator
                    txtOperatorValue01 = txtPerformanceValue01
                    txtOperatorValue02 = txtPerformanceValue02
                Case enumConditionTabIndexs.charge_fee
                    cmbGroup = cmbChargeFeeValue01
                    cmbItem = cmbChargeFeeValue02
                    cmbOperator = cmbChargeFeeOperator
                    txtOperatorValue01 = txtChargeFeeValue01
                    txtOperatorValue02 = txtChargeFeeValue02
            End Select

            SetControlText(cmbGroup, oParamGroup.name)
            SetControlText(cmbItem, oParam.name)

            ' A condition with no operator leaves the operator combo as it is.
            If oCondition.operator IsNot Nothing Then
                SetControlText(cmbOperator, oCondition.operator.desc)
            End If

            ' Both value boxes start empty, disabled and painted with txtDisabled's back color.
            ' The operator check below then re-enables the boxes the condition needs and paints
            ' them with txtEnabled's color.
            SetControlText(txtOperatorValue01, "")
            SetControlText(txtOperatorValue02, "")

            SetControlEnabled(txtOperatorValue01, False)
            SetControlEnabled(txtOperatorValue02, False)

            SetControlBackColor(txtOperatorValue01, txtDisabled.BackColor)
            SetControlBackColor(txtOperatorValue02, txtDisabled.BackColor)

            SetControlFocus(txtOperatorValue01)

            ' Pattern parameters take no operator or values, so the operator combo is disabled and
            ' both boxes stay empty and disabled. Exit Sub still runs the Finally block, so edit
            ' mode is entered.
            Select Case oParam.compare_type
                Case enumCompareTypes.pattern
                    SetControlEnabled(cmbOperator, False)
                    Exit Sub
                Case Else
                    ' A condition saved without an operator is edited as a one-value condition.
                    Select Case If(oCondition.operator Is Nothing, enumOperators.grater_than, oCondition.operator.sign)
                        ' Two-value operators enable both boxes and refill them from value01 and
                        ' value02.
                        Case enumOperators.between, enumOperators.not_between
                            SetControlEnabled(cmbOperator, True)
                            SetControlEnabled(txtOperatorValue01, True)
                            SetControlEnabled(txtOperatorValue02, True)
                            SetControlText(txtOperatorValue01, oCondition.value01)
                            SetControlText(txtOperatorValue02, oCondition.value02)

                            SetControlBackColor(txtOperatorValue01, txtEnabled.BackColor)
                            SetControlBackColor(txtOperatorValue02, txtEnabled.BackColor)

                            SetControlFocus(txtOperatorValue01)
                        ' Every other operator uses only the first box, so the second box stays
                        ' disabled and empty.
                        Case Else
                            SetControlEnabled(cmbOperator, True)
                            SetControlEnabled(txtOperatorValue01, True)

                            SetControlText(txtOperatorValue01, oCondition.value01)
                            SetControlBackColor(txtOperatorValue01, txtEnabled.BackColor)
                            SetControlFocus(txtOperatorValue01)
                    End Select
            End Select
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        Finally
            ' Runs on every exit path, so an error while filling the controls still leaves the
            ' form in edit mode for this condition.
            SetEditMode(oCondition)
            bActionEdit = False
        End Try
    End Sub
    ''' <summary>
    ''' Switches the buttons to edit mode: Add is disabled, Save and Cancel are enabled, and the
    ''' info label is shown. A Nothing condition changes nothing. oEditCondition is cleared first
    ''' and assigned last, so it stays Nothing if a control call in between throws.
    ''' </summary>
    Private Sub SetEditMode(ByRef oCondition As Condition)
        Try
            If oCondition Is Nothing Then Exit Sub
            oEditCondition = Nothing
            SetControlEnabled(btnAddCondition, False)
            SetControlEnabled(btnSaveEdit, True)
            SetControlEnabled(btnCancelEdit, True)
            SetControlVisible(lblEditConditionInfo, True)
            oEditCondition = oCondition
            SetControlFocus(btnSaveEdit)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' For rows of columns 3 and 2, paints the default cell first, then draws a 13x13 icon over it.
    ''' Column 3 gets the delete icon at offset (11,5) and column 2 the edit icon at offset (7,5).
    ''' Handled = True stops the grid from painting the cell again over the icon.
    ''' </summary>
    Private Sub dgvConditions_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvConditions.CellPainting
        Dim oImage As Image
        Try
            If e.ColumnIndex = 3 AndAlso e.RowIndex >= 0 Then
                e.Paint(e.CellBounds, DataGridViewPaintParts.All)
                oImage = Nothing
                oImage = My.Resources.Resources.DeleteHS
                e.Graphics.DrawImage(oImage, e.CellBounds.Left + 11, e.CellBounds.Top + 5, 13, 13)
                ' The image is disposed after it is drawn into each cell.
                oImage.Dispose()
                e.Handled = True
            ElseIf e.ColumnIndex = 2 AndAlso e.RowIndex >= 0 Then
                e.Paint(e.CellBounds, DataGridViewPaintParts.All)
                oImage = Nothing
                oImage = My.Resources.Resources.edit
                e.Graphics.DrawImage(oImage, e.CellBounds.Left + 7, e.CellBounds.Top + 5, 13, 13)
                oImage.Dispose()
                e.Handled = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the display text of column 1 into the cell's tooltip, so hovering shows the whole
    ''' condition text.
    ''' </summary>
    Private Sub dgvConditions_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvConditions.CellFormatting
        Dim value As String
        Try
            If e.ColumnIndex = 1 AndAlso e.RowIndex >= 0 Then
                value = dgvConditions.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()
                dgvConditions.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = value
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the add-success label and starts a new 1500 ms timer. Each call creates its own timer,
    ''' and that timer's first Tick hides the label and stops it.
    ''' </summary>
    Private Sub DisplayAddConditionSuccess()
        Try
            SetControlVisible(lblAddConditionSuccess, True)

            Dim tm As New Timer()
            AddHandler tm.Tick, AddressOf tmAddConditionSuccess_Tick
            tm.Interval = 1500
            tm.Enabled = True
            tm.Start()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Hides the add-success label and stops the timer that raised the Tick, so it fires only once.
    ''' </summary>
    Private Sub tmAddConditionSuccess_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            SetControlVisible(lblAddConditionSuccess, False)
            DirectCast(sender, Timer).Stop()
            sender = Nothing
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as the add-success tick, for the not-found label.
    ''' </summary>
    Private Sub tmNotFoundCondition_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            SetControlVisible(lblNotFoundCondition, False)
            DirectCast(sender, Timer).Stop()
            sender = Nothing
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern, for the edit-success label.
    ''' </summary>
    Private Sub tmEditConditionSuccess_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            SetControlVisible(lblEditConditionSuccess, False)
            DirectCast(sender, Timer).Stop()
            sender = Nothing
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other two display helpers, this one does not show its label; EditConditions makes
    ''' lblEditConditionSuccess visible just before calling it.
    ''' </summary>
    Private Sub DisplayEditConditionSuccess()
        Try
            Dim tm As New Timer()
            AddHandler tm.Tick, AddressOf tmEditConditionSuccess_Tick
            tm.Interval = 1500
            tm.Enabled = True
            tm.Start()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the not-found label for one 1500 ms timer period.
    ''' </summary>
    Private Sub SetNotFoundCondition()
        Try
            SetControlVisible(lblNotFoundCondition, True)

            Dim tm As New Timer()
            AddHandler tm.Tick, AddressOf tmNotFoundCondition_Tick
            tm.Interval = 1500
            tm.Enabled = True
            tm.Start()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs from the Add button and from Enter in a value box while no condition is being edited.
    ''' Selection is cleared before AddCondition runs. On success the last grid row is selected, and
    ''' the scan button state is checked again on every path.
    ''' </summary>
    Private Sub btnAddCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCondition.Click
        Try
            For Idx As Integer = 0 To dgvConditions.Rows.Count - 1
                dgvConditions.Rows(Idx).Selected = False
            Next
            AddCondition()
            If bAddSuccess = True AndAlso dgvConditions.Rows.Count > 0 Then
                dgvConditions.Rows(dgvConditions.Rows.Count - 1).Selected = True
            End If
            CheckCanPressScanButton()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Compares the trimmed, lower-cased display text of the candidate with each row's Condition
    ''' and stops at the first match. If the match is the row being edited, the result is none
    ''' instead of true. For example, while row 2 is edited, text equal to row 2's (ignoring case
    ''' and outer spaces) gives none. Text equal to row 0's gives true and re-selects row 2. A
    ''' Nothing candidate gives false.
    ''' </summary>
    Private Function CheckIsDuplicate(ByVal oCondition As Condition) As enumDuplicateResult
        Dim res As enumDuplicateResult = enumDuplicateResult.false
        Dim iConditionIndex As Integer = 0
        Dim iEditConditionIndex As Integer = 0
        Dim oCmpCondition As Condition = Nothing
        Try
            If oCondition IsNot Nothing Then
                For Each oRow As DataGridViewRow In dgvConditions.Rows
                    oCmpCondition = CType(oRow.Tag, Condition)
                    If oCmpCondition.display().Trim().ToLower() = oCondition.display().Trim().ToLower() Then
                        res = enumDuplicateResult.true
                        Exit For
                    End If
                    ' After an early Exit For, iConditionIndex is the matching row's index.
                    iConditionIndex += 1
                Next
            End If
            If oEditCondition IsNot Nothing AndAlso res = enumDuplicateResult.true Then
                ' The edited row is found through the DataGridViewRow kept in lvitem, not through
                ' the condition object.
                iEditConditionIndex = dgvConditions.Rows.IndexOf(oEditCondition.lvitem)
                If iEditConditionIndex = iConditionIndex Then res = enumDuplicateResult.none
            End If
            ' On a duplicate the matching row is highlighted when adding. When editing, the edited
            ' row is highlighted instead.
            If res = enumDuplicateResult.true Then
                If oEditCondition Is Nothing Then
                    dgvConditions.Rows(iConditionIndex).Selected = True
                Else
                    dgvConditions.Rows(iEditConditionIndex).Selected = True
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
        Return res
    End Function
    ''' <summary>
    ''' Builds a new Condition from the current tab's controls. It returns Nothing when a required
    ''' value is missing or when an exception is caught. Validation applies only to the value
    ''' compare type. Two-value operators need both boxes filled, and the others need the first box.
    ''' Pattern parameters and any other compare type skip the check.
    ''' </summary>
    Private Function InitialCondition() As Condition
        Dim oCondition As Condition = Nothing
        Dim TabIndex As enumConditionTabIndexs = enumConditionTabIndexs.valuation
        Dim cmbGroup, cmbItem As ComboBox
        Dim cmbOperator As ComboBox
        Dim strValue01 As String = ""
        Dim strValue02 As String = ""
        Dim txtOperatorValue01 As TextBox = Nothing
        Dim txtOperatorValue02 As TextBox = Nothing
        Dim oParamGroup As ParamGroup = Nothing
        Dim oParam As Param = Nothing
        Dim oOperator As OperatorSignItem = Nothing

        cmbGroup = Nothing
        cmbItem = Nothing
        cmbOperator = Nothing
        Try
            ' Casts the selected tab index to the tab enum, so the order of the tab pages must
            ' match the enumConditionTabIndexs values. InitialEditCondition relies on the same
            ' mapping in reverse.
            TabIndex = CType(tcConditions.SelectedIndex, enumConditionTabIndexs)
            Select Case TabIndex
                Case enumConditionTabIndexs.valuation
                    cmbGroup = cmbValuationValue01
                    cmbItem = cmbValuationValue02
                    cmbOperator = cmbValuationOperator
                    txtOperatorValue01 = txtValuationValue01
                    txtOperatorValue02 = txtValuationValue02

                Case enumConditionTabIndexs.fundamental
                    cmbGroup = cmbFundamentalValue01
                    cmbItem = cmbFundamentalValue02
                    cmbOperator = cmbFundamentalOperator
                    txtOperatorValue01 = txtFundamentalValue01
                    txtOperatorValue02 = txtFundamentalValue02

                Case enumConditionTabIndexs.performance
                    cmbGroup = cmbPerformanceValue01
                    cmbItem = cmbPerformanceValue02
                    cmbOperator = cmbPerformanceOperator
                    txtOperatorValue01 = txtPerformanceValue01
                    txtOperatorValue02 = txtPerformanceValue02

                Case enumConditionTabIndexs.charge_fee
                    cmbGroup = cmbChargeFeeValue01
                    cmbItem = cmbChargeFeeValue02
                    cmbOperator = cmbChargeFeeOperator
                    txtOperatorValue01 = txtChargeFeeValue01
                    txtOperatorValue02 = txtChargeFeeValue02
            End Select
            ' If no parameter or operator is selected, a member access below throws, the Catch
            ' reports it, and the function returns Nothing.
            oParamGroup = DirectCast(cmbGroup.SelectedItem, ParamGroup)
            oParam = DirectCast(cmbItem.SelectedItem, Param)
            oOperator = DirectCast(cmbOperator.SelectedItem, OperatorSignItem)

            strValue01 = txtOperatorValue01.Text.Trim()
            strValue02 = txtOperatorValue02.Text.Trim()

            If oParam.compare_type <> enumCompareTypes.pattern Then
                If oParam.compare_type = enumCompareTypes.value Then
                    Select Case oOperator.sign
                        Case enumOperators.between, enumOperators.not_between
                            If strValue01 = "" Then
                                ' Each failed check clears the offending box, focuses it and
                                ' returns Nothing, so the caller adds or saves nothing.
                                MsgBox("Invalid condition value!", MsgBoxStyle.Exclamation, "Alert Warning")
                                SetControlText(txtOperatorValue01, "")
                                SetControlFocus(txtOperatorValue01)
                                Exit Function
                            End If
                            If strValue02 = "" Then
                                MsgBox("Invalid condition value!", MsgBoxStyle.Exclamation, "Alert Warning")
                                SetControlText(txtOperatorValue02, "")
                                SetControlFocus(txtOperatorValue02)
                                Exit Function
                            End If
                        Case Else
                            If strValue01 = "" Then
                                MsgBox("Invalid condition value!", MsgBoxStyle.Exclamation, "Alert Warning")
                                SetControlText(txtOperatorValue01, "")
                                SetControlFocus(txtOperatorValue01)
                                Exit Function
                            End If
                    End Select
                End If
            End If

            ' Once validation passes, the boxes are cleared for the next entry. The Condition
            ' keeps the trimmed copies taken above.
            SetControlText(txtOperatorValue01, "")
            SetControlText(txtOperatorValue02, "")
            SetControlFocus(txtOperatorValue01)

            ' param_type and id come from the selected Param. A new condition starts active, and
            ' EditConditions overrides that with the edited condition's flag.
            oCondition = New Condition
            With oCondition
                .param_type = oParam.param_type
                .id = oParam.id
                .active = True
                .operator = oOperator
                .value01 = strValue01
                .value02 = strValue02
            End With
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
        Return oCondition
    End Function
    ''' <summary>
    ''' Uses the same control selection and rules as InitialCondition, but shows no message. It only
    ''' moves focus to the first required value box that is empty, or to the item combo for pattern
    ''' parameters.
    ''' </summary>
    Private Sub CheckForTextBoxFocus()
        Dim TabIndex As enumConditionTabIndexs = enumConditionTabIndexs.valuation
        Dim cmbGroup, cmbItem As ComboBox
        Dim cmbOperator As ComboBox = Nothing
        Dim strValue01 As String = ""
        Dim strValue02 As String = ""
        Dim txtOperatorValue01 As TextBox = Nothing
        Dim txtOperatorValue02 As TextBox = Nothing
        Dim oParamGroup As ParamGroup = Nothing
        Dim oParam As Param = Nothing
        Dim oOperator As OperatorSignItem = Nothing

        cmbGroup = Nothing
        cmbItem = Nothing
        cmbOperator = Nothing
        Try
            TabIndex = CType(tcConditions.SelectedIndex, enumConditionTabIndexs)
            Select Case TabIndex
                Case enumConditionTabIndexs.valuation
                    cmbGroup = cmbValuationValue01
                    cmbItem = cmbValuationValue02
                    cmbOperator = cmbValuationOperator
                    txtOperatorValue01 = txtValuationValue01
                    txtOperatorValue02 = txtValuationValue02
                Case enumConditionTabIndexs.fundamental
                    cmbGroup = cmbFundamentalValue01
                    cmbItem = cmbFundamentalValue02
                    cmbOperator = cmbFundamentalOperator
                    txtOperatorValue01 = txtFundamentalValue01
                    txtOperatorValue02 = txtFundamentalValue02

                Case enumConditionTabIndexs.performance
                    cmbGroup = cmbPerformanceValue01
                    cmbItem = cmbPerformanceValue02
                    cmbOperator = cmbPerformanceOperator
                    txtOperatorValue01 = txtPerformanceValue01
                    txtOperatorValue02 = txtPerformanceValue02

                Case enumConditionTabIndexs.charge_fee
                    cmbGroup = cmbChargeFeeValue01
                    cmbItem = cmbChargeFeeValue02
                    cmbOperator = cmbChargeFeeOperator
                    txtOperatorValue01 = txtChargeFeeValue01
                    txtOperatorValue02 = txtChargeFeeValue02
            End Select
            oParamGroup = DirectCast(cmbGroup.SelectedItem, ParamGroup)
            oParam = DirectCast(cmbItem.SelectedItem, Param)
            oOperator = DirectCast(cmbOperator.SelectedItem, OperatorSignItem)

            strValue01 = txtOperatorValue01.Text.Trim()
            strValue02 = txtOperatorValue02.Text.Trim()

            If oParam.compare_type = enumCompareTypes.pattern Then
                SetControlFocus(cmbItem)
            ElseIf oParam.compare_type = enumCompareTypes.value Then
                Select Case oOperator.sign
                    Case enumOperators.between, enumOperators.not_between
                        If strValue01 = "" Then
                            SetControlText(txtOperatorValue01, "")
                            SetControlFocus(txtOperatorValue01)
                            Exit Sub
                        End If
                        If strValue02 = "" Then
                            SetControlText(txtOperatorValue02, "")
                            SetControlFocus(txtOperatorValue02)
                            Exit Sub
                        End If
                    Case Else
                        If strValue01 = "" Then
                            SetControlText(txtOperatorValue01, "")
                            SetControlFocus(txtOperatorValue01)
                            Exit Sub
                        End If
                End Select
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Lets through only digits, '.', '-', Backspace (8) and Enter (13) in all eight value boxes;
    ''' every other key is swallowed by Handled = True. A '.' or '-' is rejected if the box already
    ''' contains one, wherever it is. Enter saves the edit when oEditCondition is set, and adds a
    ''' condition otherwise.
    ''' </summary>
    Private Sub txtValue_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
        txtValuationValue01.KeyPress, txtValuationValue02.KeyPress, txtFundamentalValue01.KeyPress, txtFundamentalValue02.KeyPress, _
            txtPerformanceValue01.KeyPress, txtPerformanceValue02.KeyPress, txtChargeFeeValue01.KeyPress, txtChargeFeeValue02.KeyPress
        Dim ValidArray() As Char
        Try
            ' New Char(13) declares an upper bound of 13, giving the fourteen allowed characters.
            ValidArray = New Char(13) {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, "-"c, Convert.ToChar(8), Convert.ToChar(13)}
            If Array.IndexOf(ValidArray, e.KeyChar) <> -1 Then
                ' These empty branches fall through to Handled = True, which drops a second '.' or
                ' '-'.
                If CStr(e.KeyChar) = "." AndAlso InStr(CType(sender, TextBox).Text, ".", CompareMethod.Text) > 0 Then
                ElseIf CStr(e.KeyChar) = "-" AndAlso InStr(CType(sender, TextBox).Text, "-", CompareMethod.Text) > 0 Then
                Else
                    ' The click handlers are called directly with Nothing as EventArgs, which they
                    ' do not read.
                    If e.KeyChar = Convert.ToChar(13) Then
                        If oEditCondition Is Nothing Then
                            btnAddCondition_Click(btnAddCondition, Nothing)
                        Else
                            btnSaveEdit_Click(btnSaveEdit, Nothing)
                        End If
                    End If
                    Exit Sub
                End If
            End If
            e.Handled = True
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the form's values over the condition being edited. A validation failure or a duplicate
    ''' leaves edit mode active. A result of false replaces the row's condition, and none changes
    ''' nothing; both then finish editing through SetDoneEditCondition. CheckIsDuplicate runs before
    ''' the Nothing check and returns false for Nothing.
    ''' </summary>
    Private Sub EditConditions()
        Dim oCondition As Condition
        Dim isDuplicate As enumDuplicateResult
        Dim iConditionIndex As Integer

        Try
            oCondition = InitialCondition()
            isDuplicate = CheckIsDuplicate(oCondition)

            If oCondition Is Nothing Then Exit Sub
            If isDuplicate = enumDuplicateResult.true Then
                MsgBox("Duplicate condition : '" & oCondition.display & "'!", MsgBoxStyle.Exclamation, "Alert Warning")
                Exit Sub
            ElseIf isDuplicate = enumDuplicateResult.false Then
                Dim oRow As DataGridViewRow
                ' The new condition takes over the edited condition's grid row and active flag,
                ' and becomes oEditCondition.
                oRow = oEditCondition.lvitem

                oCondition.lvitem = oRow
                oCondition.active = oEditCondition.active
                oEditCondition = oCondition

                SetControlVisible(lblEditConditionSuccess, True)
                DisplayEditConditionSuccess()

                ' The row's position in the grid is used as the index into frmMainApp.Conditions,
                ' so the grid rows and that list must stay in the same order.
                iConditionIndex = dgvConditions.Rows.IndexOf(oRow)
                frmMainApp.Conditions(iConditionIndex) = oCondition
                ' The grid cell, the row Tag and the main list are all updated to the new
                ' condition, and the row is selected and scrolled to the top.
                oRow.Cells(1).Value = oCondition.display()
                oRow.Tag = oCondition
                oRow.Selected = True
                dgvConditions.FirstDisplayedScrollingRowIndex = iConditionIndex
            End If
            SetDoneEditCondition()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs from the Save button and from Enter in a value box while a condition is being edited.
    ''' </summary>
    Private Sub btnSaveEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveEdit.Click
        Try
            EditConditions()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

End Class
