' Backs the condition editor's edit mode, the clear/add/scan buttons, criteria removal and numeric
' key filtering on the value inputs. InitialEditCondition parses a stored condition's text back
' into the tab controls, then SetEditMode records it in oEditCondition and swaps the Add button
' for Save/Cancel. The Enter-key handlers read oEditCondition to choose between adding a new
' condition and saving the edited one. SetDoneEditCondition clears that state again. bActionEdit
' is raised while controls are filled programmatically, so change handlers such as
' cmbOperatorTech_SelectedIndexChanged skip their own resets.
Imports System.ComponentModel
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService

Partial Public Class frmConditionSettingCloud
    Inherits System.Windows.Forms.Form

#Region "Edit Condition"
    ''' <summary>
    ''' Loads an existing condition into the editor by choosing the tab from IndicatorType and
    ''' parsing ReplaceString into left side, operator and right side. Non-numeric sides are
    ''' resolved through GetConfiguration and shown in the combos; a numeric right side goes into
    ''' the value text box. A "Between" condition yields a second bound for the second text box.
    ''' </summary>
    Private Sub InitialEditCondition(oCondition As clsCondition)
        Try
            ' Kept True for the whole fill so handlers that react to programmatic combo changes
            ' return early instead of overwriting the values being loaded.
            bActionEdit = True
            Dim intTab As Integer = -1
            Dim strInfo As String = "Edit your condition and click 'Save Edit Condition' button for save condition," & vbCrLf & "or click 'Cancel Edit Condition' button for cancel edit condition mode."
            ToolTipEditInfo.Show(strInfo, dgvConditions)
            Select Case oCondition.IndicatorType
                Case enumConditionType.TECHNICAL
                    intTab = 0
                Case enumConditionType.FUNDAMENTAL
                    intTab = 1
                Case enumConditionType.VALUATION
                    intTab = 2
                Case enumConditionType.PRICEPATTERN
                    intTab = 3
                Case enumConditionType.COMPARISON
                    intTab = 4
            End Select
            ' An unrecognised type leaves the form untouched here, but the Finally block still
            ' runs, so SetEditMode is called and edit mode is entered anyway.
            If intTab = -1 Then Exit Sub
            tcConditions.SelectedIndex = intTab
            Dim strSplit() As String = Nothing
            Dim bBetween As Boolean = False
            Dim strReplace As String = oCondition.ReplaceString
            Dim oConfig As clsConfiguration = Nothing
            Dim strOperator As String = ""
            Dim strValue As String = ""
            ' Order matters because the operators overlap: "not between" must be tested before
            ' "between", and ">=", "<=" and "<>" before "=", ">" and "<". For example "X >= 70"
            ' would otherwise match "=" and split into "X >" and "70".
            If InStr(strReplace.ToLower, "not between", CompareMethod.Text) > 0 Then
                strOperator = "Not Between"
                bBetween = True
            ElseIf InStr(strReplace.ToLower, "between", CompareMethod.Text) > 0 Then
                strOperator = "Between"
                bBetween = True
            ElseIf InStr(strReplace.ToLower, ">=", CompareMethod.Text) > 0 Then
                strOperator = ">="
            ElseIf InStr(strReplace.ToLower, "<=", CompareMethod.Text) > 0 Then
                strOperator = "<="
            ElseIf InStr(strReplace.ToLower, "<>", CompareMethod.Text) > 0 Then
                strOperator = "<>"
            ElseIf InStr(strReplace.ToLower, "=", CompareMethod.Text) > 0 Then
                strOperator = "="
            ElseIf InStr(strReplace.ToLower, ">", CompareMethod.Text) > 0 Then
                strOperator = ">"
            ElseIf InStr(strReplace.ToLower, "<", CompareMethod.Text) > 0 Then
                strOperator = "<"
            End If
            ' Split is case-insensitive here, so "x BETWEEN 1 To 2" still splits. If no operator
            ' was found, the empty delimiter makes Split return the whole text as a single
            ' element, leaving only a left side.
            strSplit = Split(strReplace, strOperator, -1, CompareMethod.Text)
            ' Left side of the operator. A non-empty, non-numeric left side is treated as an
            ' indicator display name; a numeric one is ignored.
            strValue = strSplit(0).Trim
            If strValue <> "" Then
                If Not IsNumeric(strValue) Then
                    oConfig = GetConfiguration(strValue)
                    If oConfig IsNot Nothing Then
                        ' Each tab fills its indicator combo from the configuration's parent
                        ' (MyParentOthers or MyParentIndicator) and its value combo from the
                        ' configuration itself. The right-hand value boxes are then cleared and
                        ' disabled until the right side is parsed below.
                        Select Case oCondition.IndicatorType
                            Case enumConditionType.VALUATION
                                ' A configuration whose parent has an empty DisplayName shows its
                                ' own Display text in the indicator combo instead.
                                If oConfig.MyParentOthers.DisplayName = "" Then
                                    cmbIndicatorVal.Text = oConfig.Display
                                Else
                                    cmbIndicatorVal.Text = oConfig.MyParentOthers.DisplayName
                                End If
                                cmbValuationValue.Text = oConfig.Display
                                cmbOperatorVal.SelectedItem = strOperator
                                txtFields1.Text = ""
                                txtFields2.Text = ""
                                txtFields1.Enabled = False
                                txtFields2.Enabled = False
                                txtFields1.BackColor = txtDisabled.BackColor
                                txtFields2.BackColor = txtDisabled.BackColor
                                cmbPeriod2.SelectedIndex = 0
                            Case enumConditionType.FUNDAMENTAL
                                cmbIndicatorFund.Text = oConfig.MyParentOthers.DisplayName
                                cmbFundamentalValue.SelectedItem = oConfig
                                cmbOperatorFund.SelectedItem = strOperator
                                txtValue1.Text = ""
                                txtValue2.Text = ""
                                txtValue1.Enabled = False
                                txtValue2.Enabled = False
                                txtValue1.BackColor = txtDisabled.BackColor
                                txtValue2.BackColor = txtDisabled.BackColor
                            Case enumConditionType.TECHNICAL
                                cmbIndicatorTech.Text = oConfig.MyParentIndicator.DisplayFullName
                                cmbIndicatorTechnicalPeriods1.Text = oConfig.Display
                                cmbOperatorTech.SelectedItem = strOperator
                                cmbPeriod.Text = oCondition.Period
                                txtValueIndicator.Text = ""
                                txtValueIndicator.Enabled = False
                                txtValueIndicator.BackColor = txtDisabled.BackColor
                            Case enumConditionType.PRICEPATTERN
                                cmbIndicatorPricePattern.Text = oConfig.MyParentOthers.DisplayName
                                cmbPatternValue.SelectedItem = oConfig
                            Case enumConditionType.COMPARISON
                                cmbComparison.SelectedItem = oConfig.MyParentOthers
                                cmbAnalysisValue.Text = oConfig.Display
                        End Select
                    End If
                End If
            End If
            ' Resets the working values so the right side is parsed independently of the left.
            strValue = ""
            oConfig = Nothing
            ' A one-element split (no operator) leaves strValue empty, so the right-side block
            ' below does nothing.
            If strSplit.Length >= 2 Then
                strValue = strSplit(1).Trim
            End If
            ' For "X Between 10 To 20" the right side is "10 To 20"; splitting on " To " gives
            ' "10" here and keeps "20" in strSplit(1) for the upper-bound step at the end.
            If bBetween Then
                Erase strSplit
                strSplit = Split(strValue, " To ", -1, CompareMethod.Text)
                strValue = strSplit(0).Trim
            End If
            ' A non-numeric right side that names a known configuration selects the indicator
            ' radio option and fills the comparison combos. A numeric right side selects the value
            ' option and enables the value text box. An unknown name leaves the right side
            ' unchanged.
            If strValue <> "" Then
                If Not IsNumeric(strValue) Then
                    oConfig = GetConfiguration(strValue)
                    If oConfig IsNot Nothing Then
                        Select Case oCondition.IndicatorType
                            Case enumConditionType.VALUATION
                                rdbValue2.Checked = False
                                rdbIndicator2.Checked = True
                                ' Technical configurations are shown by their parent indicator's
                                ' full name; others are shown by their own Display text.
                                If oConfig.Type = enumConditionType.TECHNICAL Then
                                    cmbValueVal.Text = oConfig.MyParentIndicator.DisplayFullName
                                Else
                                    cmbValueVal.Text = oConfig.Display
                                End If
                                cmbIndicatorDisplayPeriods3.Text = oConfig.Display
                                If oConfig.Type = enumConditionType.TECHNICAL Then
                                    cmbPeriod2.Text = oCondition.Period
                                End If
                            Case enumConditionType.FUNDAMENTAL
                                rdbValueFund.Checked = False
                                rdbFieldsFund.Checked = True
                                cmbFieldsFundamentalCompareValue.Text = oConfig.Display
                                cmbFieldsFundamentalCompareValue.Focus()
                            Case enumConditionType.TECHNICAL
                                rdbValue1.Checked = False
                                rdbIndicator1.Checked = True
                                If oConfig.Type = enumConditionType.TECHNICAL Then
                                    cmbValueTech.Text = oConfig.MyParentIndicator.DisplayFullName
                                Else
                                    cmbValueTech.Text = oConfig.Display
                                End If
                                cmbIndicatorTechnicalPeriods2.Text = oConfig.Display
                                cmbIndicatorTechnicalPeriods2.Focus()
                        End Select
                    End If
                Else
                    ' Only the Valuation, Fundamental and Technical tabs have a numeric right-side
                    ' box; Price Pattern and Comparison conditions are left as filled above.
                    Select Case oCondition.IndicatorType
                        Case enumConditionType.VALUATION
                            rdbIndicator2.Checked = False
                            rdbValue2.Checked = True
                            txtFields1.Enabled = True
                            txtFields1.BackColor = txtEnabled.BackColor
                            txtFields1.Text = strValue
                            txtFields1.Focus()
                        Case enumConditionType.FUNDAMENTAL
                            rdbFieldsFund.Checked = False
                            rdbValueFund.Checked = True
                            txtValue1.Enabled = True
                            txtValue1.BackColor = txtEnabled.BackColor
                            txtValue1.Text = strValue
                            txtValue1.Focus()
                        Case enumConditionType.TECHNICAL
                            rdbIndicator1.Checked = False
                            rdbValue1.Checked = True
                            txtValueIndicator.Enabled = True
                            txtValueIndicator.BackColor = txtEnabled.BackColor
                            txtValueIndicator.Text = strValue
                            txtValueIndicator.Focus()
                    End Select
                End If
            End If
            ' Upper bound of a Between/Not Between range, taken from the " To " split. This branch
            ' selects by ConditionType rather than IndicatorType, and its TECHNICAL case leaves
            ' the controls as they are.
            If bBetween Then
                strValue = ""
                strValue = strSplit(1).Trim
                Select Case oCondition.ConditionType
                    Case enumConditionType.TECHNICAL
                    Case enumConditionType.VALUATION
                        txtFields2.Enabled = True
                        txtFields2.BackColor = txtEnabled.BackColor
                        txtFields2.Text = strValue
                        txtFields2.Focus()
                    Case enumConditionType.FUNDAMENTAL
                        txtValue2.Enabled = True
                        txtValue2.BackColor = txtEnabled.BackColor
                        txtValue2.Text = strValue
                        txtValue2.Focus()
                End Select
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            ' Runs in Finally so edit mode is entered even if parsing threw or exited early.
            ' bActionEdit is dropped only after this, keeping handlers quiet until the fill is
            ' complete.
            Call SetEditMode(oCondition)
            bActionEdit = False
        End Try
    End Sub

    ''' <summary>
    ''' Enters edit mode: Add is disabled, Save/Cancel are enabled, and oEditCondition is set so the
    ''' Enter-key handlers route to btnSaveEdit_Click. A Nothing argument leaves the current mode
    ''' unchanged.
    ''' </summary>
    Private Sub SetEditMode(oCondition As clsCondition)
        Try
            If oCondition Is Nothing Then Exit Sub
            oEditCondition = Nothing
            btnAddCondition.Enabled = False
            btnSaveEdit.Enabled = True
            btnCancelEdit.Enabled = True
            lblEditConditionInfo.Visible = True
            oEditCondition = oCondition
            btnSaveEdit.Focus()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves edit mode and restores the Add button. Clearing oEditCondition sends Enter-key
    ''' presses back to btnAddCondition_Click.
    ''' </summary>
    Private Sub SetDoneEditCondition()
        Try
            btnAddCondition.Enabled = True
            btnSaveEdit.Enabled = False
            btnCancelEdit.Enabled = False
            lblEditConditionInfo.Visible = False
            oEditCondition = Nothing
            btnAddCondition.Focus()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the not-found label and starts a new timer that raises tmNotFoundCondition_Tick after
    ''' 1500 ms. Each call creates and wires a separate timer.
    ''' </summary>
    Private Sub SetNotFoundCondition()
        Try
            lblNotFoundCondition.Visible = True
            Dim tmNotFound As New Timer
            AddHandler tmNotFound.Tick, AddressOf tmNotFoundCondition_Tick
            tmNotFound.Interval = 1500
            tmNotFound.Enabled = True
            tmNotFound.Start()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Finds a configuration by display text. The lookup key is trimmed and lower-cased, so
    ''' dictAllDisplayIndicators must be keyed the same way for a match. It returns Nothing on a
    ''' miss, and also when the lookup throws (for example on a Nothing argument), because the
    ''' exception is swallowed.
    ''' </summary>
    Private Function GetConfiguration(strRet As String) As clsConfiguration
        Dim oRet As clsConfiguration = Nothing
        Try
            strRet = strRet.Trim.ToLower
            If dictAllDisplayIndicators.ContainsKey(strRet) Then
                oRet = dictAllDisplayIndicators.Item(strRet)
            End If
        Catch ex As Exception

        End Try
        Return oRet
    End Function

#End Region

#Region "Tooltip Problems Condition"

    ''' <summary>
    ''' The grid tooltip lists problem conditions only while dictProblemsCondition holds entries; a
    ''' Nothing or empty dictionary clears it.
    ''' </summary>
    Private Sub SetToolTip()
        Try
            If dictProblemsCondition Is Nothing OrElse dictProblemsCondition.Count <= 0 Then
                ToolTip1.SetToolTip(dgvConditions, "")
            Else
                ToolTip1.SetToolTip(dgvConditions, RefTotalScan.GetProblemsIndicator)
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region

#Region "Remove Criteria"

    ''' <summary>
    ''' Deletes the criteria selected in cmbDefaultCriteria after confirmation, and records the
    ''' deletion in Temp as a clsTemp with action REMOVE.
    ''' </summary>
    Private Sub RemoveCriteria()
        Try
            ' Returns quietly when nothing is selected or the selected item is not a clsCriteria,
            ' such as a placeholder entry.
            If cmbDefaultCriteria.SelectedItem Is Nothing OrElse Not TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria Then Exit Sub
            Dim oCriteria As clsCriteria = CType(cmbDefaultCriteria.SelectedItem, clsCriteria)
            ' Standard criteria can never be removed; the user only gets a warning.
            If oCriteria.IsStandard Then
                MessageBox.Show("Can not to remove criteria '" & oCriteria.Criteria & "', this is default criteria.", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Sub
            End If
            ' Only criteria present in dictCriteria, keyed by the criteria name, can be removed.
            ' The confirmation dialog defaults to No (Button2).
            If dictCriteria.ContainsKey(oCriteria.Criteria) Then
                'Remove Criteria
                If MessageBox.Show("Do you want to remove criteria '" & oCriteria.Criteria & "' ?", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                    ' bRemoved stays True while the list is rebuilt and edit mode is closed, and
                    ' is reset afterwards.
                    bRemoved = True
                    dictCriteria.Remove(oCriteria.Criteria)
                    'Set Temp Criteria
                    Dim oTemp As New clsTemp
                    oTemp.Action = enumAction.REMOVE
                    oTemp.Criteria = oCriteria
                    Temp.Add(oTemp)
                    ' If the removed criteria was the one last saved, the saved selection falls
                    ' back to the "Select Criteria" placeholder.
                    If RefTotalScan.SaveCriteria = oCriteria.Criteria Then
                        RefTotalScan.SaveCriteria = "Select Criteria"
                    End If
                    ' Rebuilds the criteria list with an empty argument, then leaves any active
                    ' edit.
                    InitialCriteria("")
                    Call Me.SetDoneEditCondition()
                    bRemoved = False
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' After confirmation, empties the condition grid, the scan's condition collection and all
    ''' value boxes, and leaves edit mode. The steps after the confirmation block run even when
    ''' there were no rows or the user declined.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As System.EventArgs) Handles btnClear.Click
        Try
            If Me.dgvConditions.Rows.Count > 0 Then
                If MsgBox("Do you want to clear all conditions?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                    ' The grid rows and RefTotalScan.oConditions.Conditions are cleared together
                    ' so the scan does not keep conditions that are no longer shown.
                    Me.dgvConditions.Rows.Clear()
                    Call SetDefaultControl()
                    RefTotalScan.oConditions.Conditions.Clear()
                    txtValueIndicator.Text = ""
                    txtValue1.Text = ""
                    txtValue2.Text = ""
                    txtFields1.Text = ""
                    txtFields2.Text = ""
                    Me.SetDoneEditCondition()
                End If
            End If
            ' Problem markers are cleared and the tooltip refreshed even if the user answered No.
            ' dictProblemsCondition must not be Nothing here.
            dictProblemsCondition.Clear()
            Call Me.SetToolTip()
            ' Focus goes to the active input of the current tab: 0 is Technical, 1 Fundamental, 2
            ' Valuation. Tabs 3 and 4 keep focus where it is.
            Select Case tcConditions.SelectedIndex
                Case 0
                    If rdbValue1.Checked Then
                        txtValueIndicator.Focus()
                    Else
                        cmbIndicatorTechnicalPeriods2.Focus()
                    End If
                Case 1
                    txtValue1.Focus()
                Case 2
                    If rdbValue2.Checked Then
                        txtFields1.Focus()
                    Else
                        If cmbIndicatorDisplayPeriods3.Enabled Then
                            cmbIndicatorDisplayPeriods3.Focus()
                        Else
                            cmbValueVal.Focus()
                        End If
                    End If
            End Select
            ' Re-evaluated last so the Scan and Clear buttons match the final row count.
            CheckCanPressScanButton()
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Deselects every row before adding a condition. If AddConditions reports success through
    ''' bAddSuccess, the new last row is selected, and errors during that selection are ignored.
    ''' </summary>
    Private Sub btnAddCondition_Click(sender As Object, e As System.EventArgs) Handles btnAddCondition.Click
        For i As Integer = 0 To dgvConditions.Rows.Count - 1
            dgvConditions.Rows(i).Selected = False
        Next
        Call AddConditions(sender)
        Try
            If bAddSuccess AndAlso dgvConditions.Rows.Count > 0 Then
                dgvConditions.Rows(dgvConditions.Rows.Count - 1).Selected = True
            End If
        Catch ex As Exception

        End Try
        CheckCanPressScanButton()
    End Sub

    ''' <summary>
    ''' Scan and Clear are disabled first and re-enabled only when the grid has at least one row, so
    ''' zero rows always leaves both off.
    ''' </summary>
    Private Sub CheckCanPressScanButton()
        Try
            btnClear.Enabled = False
            btnScanValue.Enabled = False
            If Me.dgvConditions.Rows.Count > 0 Then
                btnScanValue.Enabled = True
                btnClear.Enabled = True
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Numeric filter for the Valuation period combo, applied only while the selected valuation
    ''' configuration has Mode VALUEONLY; any other mode lets every key through.
    ''' </summary>
    Private Sub cmbIndicatorDisplayPeriods3_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbIndicatorDisplayPeriods3.KeyPress
        Try
            If cmbIndicatorVal.SelectedItem IsNot Nothing AndAlso TypeOf cmbIndicatorVal.SelectedItem Is clsConfiguration Then
                Dim oConfig As clsConfiguration = CType(cmbIndicatorVal.SelectedItem, clsConfiguration)
                If oConfig.Mode = enumCompareMode.VALUEONLY Then
                    ' Allowed keys are the digits, '.', '-', Backspace (8) and Enter (13).
                    Dim allowedChars() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, "-"c, Convert.ToChar(8), Convert.ToChar(13)}
                    If Array.IndexOf(allowedChars, e.KeyChar) <> -1 Then
                        ' A second '.' or '-' is rejected if one already appears anywhere in the
                        ' text. For example, typing '.' into "1.5" falls through to Handled = True
                        ' and is dropped.
                        If e.KeyChar <> "." OrElse InStr(CType(sender, ComboBox).Text, ".", CompareMethod.Text) <= 0 Then
                            If e.KeyChar <> "-" OrElse InStr(CType(sender, ComboBox).Text, "-", CompareMethod.Text) <= 0 Then
                                ' Enter submits as a new condition, or saves the edited one when
                                ' oEditCondition is set.
                                If e.KeyChar = Convert.ToChar(13) Then
                                    If oEditCondition Is Nothing Then
                                        btnAddCondition_Click(btnAddCondition, Nothing)
                                    Else
                                        btnSaveEdit_Click(btnSaveEdit, Nothing)
                                    End If
                                End If
                                ' Leaving here keeps Handled False, so the key is accepted.
                                Exit Sub
                            End If
                        End If
                    End If
                    ' Any key that failed a check is swallowed.
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same numeric and Enter rules as the combo filter to txtValueIndicator, but
    ''' unconditionally, because it is always a value-only box.
    ''' </summary>
    Private Sub cmbValueTech_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtValueIndicator.KeyPress
        Try
            Dim allowedChars() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, "-"c, Convert.ToChar(8), Convert.ToChar(13)}
            If Array.IndexOf(allowedChars, e.KeyChar) <> -1 Then
                If e.KeyChar <> "." OrElse InStr(CType(sender, TextBox).Text, ".", CompareMethod.Text) <= 0 Then
                    If e.KeyChar <> "-" OrElse InStr(CType(sender, TextBox).Text, "-", CompareMethod.Text) <= 0 Then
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
            End If
            e.Handled = True
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same VALUEONLY-gated numeric filter as the period combo, attached to the Valuation value
    ''' combo.
    ''' </summary>
    Private Sub cmbValueVal_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles cmbValueVal.KeyPress
        Try
            If cmbIndicatorVal.SelectedItem IsNot Nothing AndAlso TypeOf cmbIndicatorVal.SelectedItem Is clsConfiguration Then
                Dim oConfig As clsConfiguration = CType(cmbIndicatorVal.SelectedItem, clsConfiguration)
                If oConfig.Mode = enumCompareMode.VALUEONLY Then
                    Dim allowedChars() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, "-"c, Convert.ToChar(8), Convert.ToChar(13)}
                    If Array.IndexOf(allowedChars, e.KeyChar) <> -1 Then
                        If e.KeyChar <> "." OrElse InStr(CType(sender, ComboBox).Text, ".", CompareMethod.Text) <= 0 Then
                            If e.KeyChar <> "-" OrElse InStr(CType(sender, ComboBox).Text, "-", CompareMethod.Text) <= 0 Then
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
                    End If
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared numeric filter for both Fundamental value boxes; Enter adds or saves depending on
    ''' whether a condition is being edited.
    ''' </summary>
    Private Sub txtValue1_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtValue2.KeyPress, txtValue1.KeyPress
        Try
            Dim allowedChars() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, "-"c, Convert.ToChar(8), Convert.ToChar(13)}
            If Array.IndexOf(allowedChars, e.KeyChar) <> -1 Then
                If e.KeyChar <> "." OrElse InStr(CType(sender, TextBox).Text, ".", CompareMethod.Text) <= 0 Then
                    If e.KeyChar <> "-" OrElse InStr(CType(sender, TextBox).Text, "-", CompareMethod.Text) <= 0 Then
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
            End If
            e.Handled = True
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Scan is only reachable while the grid has rows, because CheckCanPressScanButton enables this
    ''' button.
    ''' </summary>
    Private Sub btnScan_Click(sender As Object, e As System.EventArgs) Handles btnScanValue.Click
        Call Scan()
    End Sub


    ''' <summary>
    ''' When the user changes the Technical operator, the value combo is reset and focus moves to
    ''' the active right-hand input.
    ''' </summary>
    Private Sub cmbOperatorTech_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbOperatorTech.SelectedIndexChanged
        ' Skipped during InitialEditCondition so the loaded comparison value is not reset to the
        ' first item.
        If bActionEdit Then Exit Sub
        ' An empty item list leaves a blank text entry; otherwise the first item is preselected.
        If Me.cmbValueTech.Items.Count = 0 Then
            cmbValueTech.Text = ""
            cmbValueTech.Focus()
        Else
            cmbValueTech.SelectedIndex = 0
        End If
        If rdbIndicator1.Checked Then
            cmbIndicatorTechnicalPeriods2.Focus()
        Else
            txtValueIndicator.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Sets up the Valuation tab's right-hand inputs for the chosen operator and radio option.
    ''' Between/Not Between opens both value boxes, value mode opens only the first, and indicator
    ''' mode opens the comparison combos.
    ''' </summary>
    Private Sub SetPrevCompare()
        Try
            ' SelectedItem is compared late-bound, so an unselected combo (Nothing) compares equal
            ' to "" and skips to the radio-based layout.
            If cmbOperatorVal.SelectedItem <> "" Then
                ' A range needs two numbers, so both boxes are cleared and enabled and value mode
                ' is forced on.
                If cmbOperatorVal.SelectedItem = "Between" OrElse cmbOperatorVal.SelectedItem = "Not Between" Then
                    txtFields1.Text = ""
                    txtFields2.Text = ""
                    txtFields1.Enabled = True
                    txtFields2.Enabled = True
                    txtFields1.BackColor = txtEnabled.BackColor
                    txtFields2.BackColor = txtEnabled.BackColor
                    rdbValue2.Checked = True
                    rdbIndicator2.Checked = False
                    txtFields1.Focus()
                    Exit Sub
                End If
            End If
            ' With a single value only txtFields1 is open; with an indicator the comparison combos
            ' are open and both text boxes are closed.
            If rdbValue2.Checked Then
                txtFields2.Enabled = False
                txtFields1.Enabled = True
                cmbValueVal.Enabled = False
                txtFields2.BackColor = txtDisabled.BackColor
                txtFields1.BackColor = txtEnabled.BackColor
                cmbValueVal.BackColor = txtDisabled.BackColor
                cmbIndicatorDisplayPeriods3.Enabled = False
                cmbIndicatorDisplayPeriods3.BackColor = txtDisabled.BackColor
                txtFields1.Focus()
            Else
                cmbValueVal.Enabled = True
                cmbValueVal.BackColor = txtEnabled.BackColor
                ' The period combo's Tag decides whether it can be enabled in indicator mode, and
                ' its colour follows that result.
                cmbIndicatorDisplayPeriods3.Enabled = CBool(cmbIndicatorDisplayPeriods3.Tag)
                If cmbIndicatorDisplayPeriods3.Enabled Then
                    cmbIndicatorDisplayPeriods3.BackColor = txtEnabled.BackColor
                Else
                    cmbIndicatorDisplayPeriods3.BackColor = txtDisabled.BackColor
                End If
                txtFields2.Enabled = False
                txtFields1.Enabled = False
                txtFields1.BackColor = txtDisabled.BackColor
                txtFields2.BackColor = txtDisabled.BackColor
                cmbIndicatorDisplayPeriods3.Focus()
            End If
        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub


End Class
