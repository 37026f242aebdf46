' Loads a saved condition back into the condition editor and manages the buttons, key filters and
' focus around adding, editing and clearing conditions. InitialEditCondition splits the
' condition's ReplaceString into operator, left side and right side, fills the matching tab, and
' then SetEditMode swaps Add for Save and Cancel; SetDoneEditCondition switches back, and clearing
' the grid or removing a criteria also calls it. The shared field oEditCondition decides whether
' Enter in the numeric key filters calls the add handler or the save handler. bActionEdit and
' bActionEditing stop the technical operator change handler from resetting controls while they are
' filled by code. CheckCanPressScanButton matches the Clear and Scan buttons to the grid's row
' count after each change.
Imports TorneRel.Libraries.StockGridView.clsStockGridView
Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form
#Region "Initiail Edit Condition"
    ''' <summary>
    ''' Both flags are raised before any control is set, so change handlers fired by the assignments
    ''' below skip their resetting logic. bActionEdit is lowered in Finally, but bActionEditing
    ''' stays set until the next technical operator change or SetDoneEditCondition.
    ''' </summary>
    Private Sub InitialEditCondition(ByVal oCondition As clsCondition)
        Try
            bActionEdit = True
            bActionEditing = True
            Dim nPanelIndex As Integer = -1
            Dim strToolTipInfo As String = "Edit your condition and click 'Save Edit Condition' button for save condition,"
            strToolTipInfo &= vbCrLf & "or click 'Cancel Edit Condition' button for cancel edit condition mode."
            ' The hint is shown next to the conditions grid while the user edits.
            ToolTipEditInfo.Show(strToolTipInfo, dgvConditions)
            ' Maps the condition kind to a tab index: technical 0, fundamental 1, valuation 2,
            ' price pattern 3, comparison 4. Any other kind leaves -1, so no control is filled,
            ' but Finally still enters edit mode.
            Select Case oCondition.IndicatorType
                Case enumConditionType.TECHNICAL
                    nPanelIndex = 0
                Case enumConditionType.FUNDAMENTAL
                    nPanelIndex = 1
                Case enumConditionType.VALUATION
                    nPanelIndex = 2
                Case enumConditionType.PRICEPATTERN
                    nPanelIndex = 3
                Case enumConditionType.COMPARISON
                    nPanelIndex = 4
            End Select

            If nPanelIndex <> -1 Then
                tcConditions.SelectedIndex = nPanelIndex

                Dim strReplaceString As String = oCondition.ReplaceString
                Dim oConfig As clsConfiguration = Nothing
                Dim arrString As String() = Nothing
                Dim strSign As String = ""
                Dim bBetween As Boolean
                Dim str1 As String = ""
                Dim str2 As String = ""
                ' The order of the tests matters. 'not between' is tested before 'between' because
                ' it contains it, and the two-character operators come before '=', '>' and '<'.
                ' For example, 'Close >= 20' gives '>=' instead of '='. If no operator is found,
                ' strSign stays empty.
                If InStr(strReplaceString.ToLower, "not between", CompareMethod.Text) > 0 Then
                    strSign = "Not Between"
                    bBetween = True
                ElseIf InStr(strReplaceString.ToLower, "between", CompareMethod.Text) > 0 Then
                    strSign = "Between"
                    bBetween = True
                ElseIf InStr(strReplaceString.ToLower, ">=", CompareMethod.Text) > 0 Then
                    strSign = ">="
                ElseIf InStr(strReplaceString.ToLower, "<=", CompareMethod.Text) > 0 Then
                    strSign = "<="
                ElseIf InStr(strReplaceString.ToLower, "<>", CompareMethod.Text) > 0 Then
                    strSign = "<>"
                ElseIf InStr(strReplaceString.ToLower, "=", CompareMethod.Text) > 0 Then
                    strSign = "="
                ElseIf InStr(strReplaceString.ToLower, ">", CompareMethod.Text) > 0 Then
                    strSign = ">"
                ElseIf InStr(strReplaceString.ToLower, "<", CompareMethod.Text) > 0 Then
                    strSign = "<"
                End If
                ' Splits on the operator text, ignoring case. For example, 'Close >= 20' gives
                ' 'Close ' and ' 20'. With an empty strSign, VB's Split returns the whole string
                ' as one element, so str1 is the whole expression and str2 stays empty.
                arrString = Split(strReplaceString, strSign, -1, CompareMethod.Text)
                str1 = arrString(0).Trim

                ' A left side that is not numeric is treated as an indicator display name and
                ' looked up. A numeric or unknown left side leaves the left controls as they are.
                If str1 <> "" AndAlso Not IsNumeric(str1) Then
                    oConfig = GetConfiguration(str1)
                    If oConfig IsNot Nothing Then
                        Select Case oCondition.IndicatorType
                            Case enumConditionType.VALUATION
                                ' Shows the parent group name when there is one, otherwise the
                                ' configuration's own display text. The two value boxes are
                                ' cleared and disabled here and are enabled again below only when
                                ' the right side is a plain number.
                                If oConfig.MyParentOthers.DisplayName = "" Then
                                    cmbIndicatorVal.Text = oConfig.Display
                                Else
                                    cmbIndicatorVal.Text = oConfig.MyParentOthers.DisplayName
                                End If
                                cmbValuationValue.Text = oConfig.Display
                                cmbOperatorVal.SelectedItem = strSign
                                txtFields1.Text = ""
                                txtFields2.Text = ""
                                txtFields1.Enabled = False
                                txtFields2.Enabled = False
                                txtFields1.BackColor = txtDisabled.BackColor
                                txtFields2.BackColor = txtDisabled.BackColor
                                ' Resets the period to the first item; it is overwritten below
                                ' when the right side is a technical indicator.
                                cmbPeriod2.SelectedIndex = 0
                            Case enumConditionType.FUNDAMENTAL
                                cmbIndicatorFund.Text = oConfig.MyParentOthers.DisplayName
                                ' Selects the configuration object itself, so the combo must hold
                                ' that same object for the selection to take effect.
                                cmbFundamentalValue.SelectedItem = oConfig
                                cmbOperatorFund.SelectedItem = strSign
                                txtValue1.Text = ""
                                txtValue2.Text = ""
                                txtValue1.Enabled = False
                                txtValue2.Enabled = False
                                txtValue1.BackColor = txtDisabled.BackColor
                                txtValue2.BackColor = txtDisabled.BackColor
                            Case enumConditionType.TECHNICAL
                                cmbIndicatorTech.Text = oConfig.MyParentIndicator.DisplayFullName
                                cmbIndicatorTechnicalPeriods1.Text = oConfig.Display
                                cmbOperatorTech.SelectedItem = strSign
                                ' The period comes from the condition, not from the parsed text.
                                cmbPeriod.Text = oCondition.Period
                                txtValueIndicator.Text = ""
                                txtValueIndicator.Enabled = False
                                txtValueIndicator.BackColor = txtDisabled.BackColor
                            Case enumConditionType.PRICEPATTERN
                                cmbIndicatorPricePattern.Text = oConfig.MyParentOthers.DisplayName
                                cmbPatternValue.SelectedItem = oConfig
                            Case enumConditionType.COMPARISON
                                ' Selects the parent object rather than its name, so the combo
                                ' must contain that same instance.
                                cmbComparison.SelectedItem = oConfig.MyParentOthers
                                cmbAnalysisValue.Text = oConfig.Display
                        End Select
                    End If
                End If

                ' Resets both values before the right side is parsed, so nothing from the
                ' left-side lookup carries over.
                str2 = ""
                oConfig = Nothing
                ' Without an operator the split has one element, so str2 stays empty and no
                ' right-hand control is touched.
                If arrString.Length >= 2 Then
                    str2 = arrString(1).Trim
                End If
                ' For Between conditions the right side is 'low To high'. For example, '10 To 20'
                ' is split on ' To ' into '10' and '20'; str2 takes the low bound, and arrString
                ' keeps both parts for the high bound set further down.
                If bBetween Then
                    arrString = Nothing
                    arrString = Split(str2, " To ", -1, CompareMethod.Text)
                    str2 = arrString(0).Trim
                End If

                If str2 <> "" Then
                    ' A right side that is not numeric names another indicator, so the Indicator
                    ' radio is checked and the compare combos are filled. Price pattern and
                    ' comparison have no case here, so their right side fills nothing.
                    If Not IsNumeric(str2) Then
                        oConfig = GetConfiguration(str2)
                        If oConfig IsNot Nothing Then
                            Select Case oCondition.IndicatorType
                                Case enumConditionType.VALUATION
                                    rdbValue2.Checked = False
                                    rdbIndicator2.Checked = True
                                    ' A technical right side shows the full indicator name in the
                                    ' value combo and its periods in the separate periods combo;
                                    ' any other kind shows its display text in both.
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
                        ' A numeric right side checks the Value radio, then enables, fills and
                        ' focuses the first value box of the tab.
                        Select Case oCondition.IndicatorType
                            Case enumConditionType.VALUATION
                                rdbIndicator2.Checked = False
                                rdbValue2.Checked = True
                                txtFields1.Enabled = True
                                txtFields1.BackColor = txtEnabled.BackColor
                                txtFields1.Text = str2
                                txtFields1.Focus()
                            Case enumConditionType.FUNDAMENTAL
                                rdbFieldsFund.Checked = False
                                rdbValueFund.Checked = True
                                txtValue1.Enabled = True
                                txtValue1.BackColor = txtEnabled.BackColor
                                txtValue1.Text = str2
                                txtValue1.Focus()
                            Case enumConditionType.TECHNICAL
                                rdbIndicator1.Checked = False
                                rdbValue1.Checked = True
                                txtValueIndicator.Enabled = True
                                txtValueIndicator.BackColor = txtEnabled.BackColor
                                txtValueIndicator.Text = str2
                                txtValueIndicator.Focus()
                        End Select
                    End If
                End If

                ' Puts the high bound, for example '20' from '10 To 20', into the second value box
                ' of the valuation or fundamental tab. If the text had no ' To ', arrString(1)
                ' throws; the exception is logged and Finally still enters edit mode.
                If bBetween Then
                    str2 = ""
                    str2 = arrString(1).Trim
                    ' Here the case is chosen by ConditionType, and a technical condition sets no
                    ' second-bound control.
                    Select Case oCondition.ConditionType
                        Case enumConditionType.TECHNICAL
                        Case enumConditionType.VALUATION
                            txtFields2.Enabled = True
                            txtFields2.BackColor = txtEnabled.BackColor
                            txtFields2.Text = str2
                            txtFields2.Focus()
                        Case enumConditionType.FUNDAMENTAL
                            txtValue2.Enabled = True
                            txtValue2.BackColor = txtEnabled.BackColor
                            txtValue2.Text = str2
                            txtValue2.Focus()
                    End Select
                End If
            End If
        Catch ex As Exception
            ' Logs under the declaring type's name. Finally runs after this, so a failed parse
            ' still leaves the form in edit mode.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' Edit mode is entered whether or not the fields were filled.
            SetEditMode(oCondition)
            bActionEdit = False
        End Try

    End Sub
#End Region
#Region "Set Edit Condition"
    ''' <summary>
    ''' Returns early for Nothing without touching the buttons. Once oEditCondition is set, Enter in
    ''' the key filters calls btnSaveEdit_Click instead of adding a new condition.
    ''' </summary>
    Private Sub SetEditMode(ByVal oCondition As clsCondition)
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
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the form to add mode. Clearing oEditCondition sends Enter back to the add handler,
    ''' and clearing bActionEditing lets the next technical operator change reset its controls
    ''' normally.
    ''' </summary>
    Private Sub SetDoneEditCondition()
        Try
            btnAddCondition.Enabled = True
            btnSaveEdit.Enabled = False
            btnCancelEdit.Enabled = False
            lblEditConditionInfo.Visible = False
            oEditCondition = Nothing
            btnAddCondition.Focus()
            bActionEditing = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region
#Region "Set Message Not Found Condition"
    ''' <summary>
    ''' Shows the label and starts a new WinForms timer on every call, so repeated calls each create
    ''' their own timer and Tick subscription. Tick is raised on the UI thread about 1500 ms later.
    ''' </summary>
    Private Sub SetNotFoundCondition()
        Try
            lblNotFoundCondition.Visible = True

            Dim oTimer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer()
            AddHandler oTimer.Tick, AddressOf tmNotFoundCondition_Tick
            oTimer.Interval = 1500
            oTimer.Enabled = True
            oTimer.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region
#Region "Get Configuration"
    ''' <summary>
    ''' The key is trimmed and lower-cased, so ' Abc ' and 'abc' find the same entry; the lookup
    ''' only matches keys stored in that form. Returns Nothing when the key is missing. Any
    ''' exception, such as Trim on a Nothing argument, is ignored and also gives Nothing.
    ''' </summary>
    Private Function GetConfiguration(ByVal strRet As String) As clsConfiguration
        Dim oConfig As clsConfiguration = Nothing
        Try
            strRet = strRet.Trim.ToLower
            If dictAllDisplayIndicators.ContainsKey(strRet) Then
                oConfig = dictAllDisplayIndicators(strRet)
            End If
        Catch ex As Exception
        End Try
        Return oConfig
    End Function
#End Region
#Region "Set Tooltip By Problem Tecnhical"
    ''' <summary>
    ''' Clears the grid tooltip when the problem dictionary is Nothing or empty; otherwise shows the
    ''' text built by RefTotalScan.GetProblemsIndicator.
    ''' </summary>
    Private Sub SetToolTip()
        Try
            If dictProblemsCondition Is Nothing OrElse dictProblemsCondition.Count <= 0 Then
                ToolTip1.SetToolTip(Me.dgvConditions, "")
            Else
                ToolTip1.SetToolTip(Me.dgvConditions, RefTotalScan.GetProblemsIndicator())
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region
#Region "RemoveCriteria"
    ''' <summary>
    ''' Acts only when the selected item is a clsCriteria. Standard criteria are refused with a
    ''' warning and are never removed.
    ''' </summary>
    Private Sub RemoveCriteria()
        Try
            If cmbDefaultCriteria.SelectedItem IsNot Nothing AndAlso TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria Then
                Dim oCriteria As clsCriteria
                oCriteria = cmbDefaultCriteria.SelectedItem
                If oCriteria.IsStandard Then
                    MessageBox.Show("Can not to remove criteria '" & oCriteria.Criteria & "', this is default criteria.", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Sub
                End If
                If dictCriteria.ContainsKey(oCriteria.Criteria) Then
                    ' The confirmation defaults to No, so pressing Enter on it keeps the criteria.
                    If MessageBox.Show("Do you want to remove criteria '" & oCriteria.Criteria & "' ?", "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        ' bRemoved is raised around the removal and the InitialCriteria refresh,
                        ' and lowered once both are done.
                        bRemoved = True
                        dictCriteria.Remove(oCriteria.Criteria)
                        ' Each removal is recorded in Temp as a REMOVE entry that holds the
                        ' criteria object.
                        Dim oitem As clsTemp = New clsTemp
                        oitem.Action = enumAction.REMOVE
                        oitem.Criteria = oCriteria
                        Temp.Add(oitem)
                        ' If the removed criteria was the saved selection, the selection falls
                        ' back to the placeholder 'Select Criteria'.
                        If RefTotalScan.SaveCriteria = oCriteria.Criteria Then
                            RefTotalScan.SaveCriteria = "Select Criteria"
                        End If
                        InitialCriteria("")
                        ' After the criteria list is rebuilt, any open edit is ended and the
                        ' buttons return to add mode.
                        SetDoneEditCondition()
                        bRemoved = False
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region
#Region "btnClear"
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Try
            ' Asks for confirmation only when rows exist. The grid rows, the control defaults and
            ' RefTotalScan's condition collection are cleared together, so the grid and the
            ' collection stay in step.
            If Me.dgvConditions.Rows.Count > 0 Then
                If MsgBox("Do you want to clear all conditions?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                    Me.dgvConditions.Rows.Clear()
                    SetDefaultControl()
                    RefTotalScan.oConditions.Conditions.Clear()
                    txtValueIndicator.Text = ""
                    txtValue1.Text = ""
                    txtValue2.Text = ""
                    txtFields1.Text = ""
                    txtFields2.Text = ""
                    SetDoneEditCondition()
                End If
            End If
            ' This runs even when the grid was empty or the user answered No, so the problem
            ' tooltip is always reset.
            dictProblemsCondition.Clear()
            SetToolTip()
            ' Moves focus to the main input of the current tab, using the same indices as
            ' InitialEditCondition: 0 technical, 1 fundamental, 2 valuation. Other tabs keep their
            ' focus.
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
            ' The row count may have changed, so the Clear and Scan buttons are checked again.
            CheckCanPressScanButton()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region
#Region "btnAddConditions"
    ''' <summary>
    ''' Every row is deselected before adding, so afterwards only the new last row is selected, and
    ''' only if AddConditions set bAddSuccess.
    ''' </summary>
    Private Sub btnAddCondition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddCondition.Click
        Dim n As Integer
        For n = 0 To dgvConditions.Rows.Count - 1
            dgvConditions.Rows(n).Selected = False
        Next
        AddConditions(sender)
        Try
            ' Any error while selecting the row is ignored, and the buttons are still updated
            ' below.
            If bAddSuccess AndAlso dgvConditions.Rows.Count > 0 Then dgvConditions.Rows(dgvConditions.Rows.Count - 1).Selected = True
        Catch ex As Exception
        End Try
        CheckCanPressScanButton()
    End Sub
#End Region
#Region "Check Can Press Scan Button"
    ''' <summary>
    ''' Both buttons are disabled first and enabled again only when the grid has at least one row;
    ''' an error leaves both disabled.
    ''' </summary>
    Private Sub CheckCanPressScanButton()
        Try
            btnClear.Enabled = False
            btnScanValue.Enabled = False
            If dgvConditions.Rows.Count > 0 Then
                btnScanValue.Enabled = True
                btnClear.Enabled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region
#Region "cmbIndicatorDisplayPeriods3_KeyPress"
    ''' <summary>
    ''' Filters keys only when the valuation indicator's configuration has Mode VALUEONLY; otherwise
    ''' every key passes. Allowed keys are digits, one '.', one '-', Backspace and Enter. For
    ''' example, typing '.' into '1.5' is rejected because the text already has a '.'; '-' is
    ''' accepted at any position as long as none is present yet.
    ''' </summary>
    Private Sub cmbIndicatorDisplayPeriods3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbIndicatorDisplayPeriods3.KeyPress
        Try
            If Me.cmbIndicatorVal.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbIndicatorVal.SelectedItem Is clsConfiguration Then
                Dim config As clsConfiguration = Me.cmbIndicatorVal.SelectedItem
                If config.Mode = enumCompareMode.VALUEONLY Then
                    Dim validKeys() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, "-"c, Convert.ToChar(Keys.Back), Convert.ToChar(Keys.Return)}
                    If Array.IndexOf(validKeys, e.KeyChar) <> -1 Then
                        ' The empty branches let a repeated '.' or '-' fall through to e.Handled =
                        ' True, which discards the key.
                        If e.KeyChar = "." AndAlso InStr(CType(sender, System.Windows.Forms.ComboBox).Text, ".", CompareMethod.Text) > 0 Then
                        ElseIf e.KeyChar = "-" AndAlso InStr(CType(sender, System.Windows.Forms.ComboBox).Text, "-", CompareMethod.Text) > 0 Then
                        Else
                            ' Enter adds a new condition or saves the edited one, depending on
                            ' oEditCondition; the key itself is not marked handled.
                            If e.KeyChar = Convert.ToChar(Keys.Return) Then
                                If oEditCondition Is Nothing Then
                                    btnAddCondition_Click(btnAddCondition, Nothing)
                                Else
                                    btnSaveEdit_Click(btnSaveEdit, Nothing)
                                End If
                            End If
                            ' An accepted key leaves e.Handled False, so the combo receives it.
                            Exit Sub
                        End If
                    End If
                    e.Handled = True
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region
#Region "cmbValueTech_KeyPress"
    ''' <summary>
    ''' Applies the same numeric filter to txtValueIndicator, with no mode check, so it is always
    ''' filtered.
    ''' </summary>
    Private Sub cmbValueTech_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValueIndicator.KeyPress
        Try
            Dim validKeys() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, "-"c, Convert.ToChar(Keys.Back), Convert.ToChar(Keys.Return)}
            If Array.IndexOf(validKeys, e.KeyChar) <> -1 Then
                If e.KeyChar = "." AndAlso InStr(CType(sender, System.Windows.Forms.TextBox).Text, ".", CompareMethod.Text) > 0 Then
                ElseIf e.KeyChar = "-" AndAlso InStr(CType(sender, System.Windows.Forms.TextBox).Text, "-", CompareMethod.Text) > 0 Then
                Else
                    If e.KeyChar = Convert.ToChar(Keys.Return) Then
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
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region
#Region "cmbValueVal_KeyPress"
    ''' <summary>
    ''' Same rule as the periods combo: only a VALUEONLY valuation indicator restricts the keys
    ''' typed into cmbValueVal.
    ''' </summary>
    Private Sub cmbValueVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbValueVal.KeyPress
        Try
            If Me.cmbIndicatorVal.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbIndicatorVal.SelectedItem Is clsConfiguration Then
                Dim config As clsConfiguration = Me.cmbIndicatorVal.SelectedItem
                If config.Mode = enumCompareMode.VALUEONLY Then
                    Dim validKeys() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, "-"c, Convert.ToChar(Keys.Back), Convert.ToChar(Keys.Return)}
                    If Array.IndexOf(validKeys, e.KeyChar) <> -1 Then
                        If e.KeyChar = "." AndAlso InStr(CType(sender, System.Windows.Forms.ComboBox).Text, ".", CompareMethod.Text) > 0 Then
                        ElseIf e.KeyChar = "-" AndAlso InStr(CType(sender, System.Windows.Forms.ComboBox).Text, "-", CompareMethod.Text) > 0 Then
                        Else
                            If e.KeyChar = Convert.ToChar(Keys.Return) Then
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
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region
#Region "txtValue1_KeyPress"
    ''' <summary>
    ''' One handler filters both fundamental value boxes, so each box checks its own text for an
    ''' existing '.' or '-'.
    ''' </summary>
    Private Sub txtValue1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtValue1.KeyPress, txtValue2.KeyPress
        Try
            Dim validKeys() As Char = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, "-"c, Convert.ToChar(Keys.Back), Convert.ToChar(Keys.Return)}
            If Array.IndexOf(validKeys, e.KeyChar) <> -1 Then
                If e.KeyChar = "." AndAlso InStr(CType(sender, System.Windows.Forms.TextBox).Text, ".", CompareMethod.Text) > 0 Then
                ElseIf e.KeyChar = "-" AndAlso InStr(CType(sender, System.Windows.Forms.TextBox).Text, "-", CompareMethod.Text) > 0 Then
                Else
                    If e.KeyChar = Convert.ToChar(Keys.Return) Then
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
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region
#Region "btnScan.Click"
    ''' <summary>
    ''' The Scan button hands control to Scan.
    ''' </summary>
    Private Sub btnScan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnScanValue.Click
        Scan()
    End Sub
#End Region
#Region "cmbOperatorTech_SelectedIndexChanged"
    ''' <summary>
    ''' bActionEdit ignores every change while InitialEditCondition is running. bActionEditing then
    ''' swallows exactly one more change and clears itself, so the compare value loaded for an edit
    ''' is not reset.
    ''' </summary>
    Private Sub cmbOperatorTech_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbOperatorTech.SelectedIndexChanged
        If bActionEdit Then Exit Sub
        If bActionEditing Then
            bActionEditing = False
            Exit Sub
        End If
        ' Otherwise the compare combo is reset: blank and focused when it has no items, else set
        ' to its first item.
        If cmbValueTech.Items.Count = 0 Then
            cmbValueTech.Text = ""
            cmbValueTech.Focus()
        Else
            cmbValueTech.SelectedIndex = 0
        End If
        ' Focus goes to the periods combo when the Indicator radio is checked, or to the value box
        ' when Value is checked.
        If rdbIndicator1.Checked Then
            cmbIndicatorTechnicalPeriods2.Focus()
        Else
            txtValueIndicator.Focus()
        End If
    End Sub
#End Region

#Region "Set Prev Compare"
    ''' <summary>
    ''' Arranges the valuation tab's right-hand controls for the chosen operator and radio: both
    ''' value boxes for a range, one value box for a number, or the indicator combos.
    ''' </summary>
    Private Sub SetPrevCompare()
        Try
            ' In VB a missing selection compares equal to an empty string, so no selection skips
            ' the range branch.
            If cmbOperatorVal.SelectedItem <> "" Then
                If cmbOperatorVal.SelectedItem = "Between" OrElse cmbOperatorVal.SelectedItem = "Not Between" Then
                    ' The boxes are cleared only outside edit mode, so values that
                    ' InitialEditCondition loaded are kept.
                    If oEditCondition Is Nothing Then
                        txtFields1.Text = ""
                        txtFields2.Text = ""
                    End If
                    txtFields1.Enabled = True
                    txtFields2.Enabled = True
                    txtFields1.BackColor = txtEnabled.BackColor
                    txtFields2.BackColor = txtEnabled.BackColor
                    ' A range always compares against two numbers, so the Value radio is forced
                    ' and the indicator combos are left as they are.
                    rdbValue2.Checked = True
                    rdbIndicator2.Checked = False
                    txtFields1.Focus()
                    Exit Sub
                End If
            End If
            ' A single numeric compare enables only the first value box and disables the indicator
            ' and periods combos.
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
                ' Tag decides whether the periods combo applies to the current indicator; its
                ' value is converted to Boolean and also picks the back color.
                cmbIndicatorDisplayPeriods3.Enabled = cmbIndicatorDisplayPeriods3.Tag

                If cmbIndicatorDisplayPeriods3.Enabled Then
                    cmbIndicatorDisplayPeriods3.BackColor = txtEnabled.BackColor
                Else
                    cmbIndicatorDisplayPeriods3.BackColor = txtDisabled.BackColor
                End If

                ' When comparing against an indicator, both value boxes are disabled and greyed.
                txtFields2.Enabled = False
                txtFields1.Enabled = False
                txtFields1.BackColor = txtDisabled.BackColor
                txtFields2.BackColor = txtDisabled.BackColor
                cmbIndicatorDisplayPeriods3.Focus()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region
End Class
