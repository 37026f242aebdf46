' Event handlers for a form that builds scan conditions: combo, radio, key, grid and button events
' each lead into form methods that refresh displays, toggle related inputs, or add, edit and
' remove criteria. bLoaded is set only when the form is shown, and most combo handlers do nothing
' until then, so selections made while the lists are filled trigger no refresh. bDoProcess is set
' last in the Shown handler, and bDoFlagFixBug is raised around some refresh calls so the
' SelectedValueChanged handlers that test them return early. bDoValueFund and bDoFieldsFund keep
' the two fundamental radio handlers from running inside each other. When not in cloud mode and no
' information dictionary exists yet, an 800 ms timer fetches it once.
Partial Public Class frmConditionSettingCloud
    Inherits System.Windows.Forms.Form

    'this one check enable/disable combobox seletect period 2 valuation
    Private Sub SetPeriod2Value()
        Try
            ' cmbPeriod2 is enabled only when all three hold: the selection is a clsConfiguration,
            ' rdbIndicator2 is checked, and its Type is TECHNICAL; for example a TECHNICAL
            ' configuration with rdbValue2 checked still disables it, and so does no selection at
            ' all.
            If Me.cmbIndicatorDisplayPeriods3.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbIndicatorDisplayPeriods3.SelectedItem Is clsConfiguration Then
                Dim oSelected As clsConfiguration = Me.cmbIndicatorDisplayPeriods3.SelectedItem
                If Me.rdbIndicator2.Checked AndAlso oSelected.Type = enumConditionType.TECHNICAL Then
                    'the one set enable combobox period 2 for valuation
                    Me.cmbPeriod2.Enabled = True
                Else
                    'the one set disable combobox period 2 for valuation
                    Me.cmbPeriod2.Enabled = False
                End If
            Else
                'the one set disable combobox period 2 for valuation
                Me.cmbPeriod2.Enabled = False
            End If
        Catch ex As Exception
            ' The log entry is tagged with the declaring type's name, the form class, not the
            ' method name; the same pattern is used by every logging Catch in these handlers.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub cmbOperatorVal_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOperatorVal.SelectedIndexChanged
        ' While bActionEdit is True, changing the operator leaves the dependent controls as the
        ' edit loaded them.
        If Me.bActionEdit Then
            Return
        End If
        ' The order matters: the period combos are checked and the previous-compare state is set
        ' first, so SetPeriod2Value decides cmbPeriod2's state last, from the controls as the
        ' first two calls left them.
        Me.CheckDisableIndicatorPeriods()
        Me.SetPrevCompare()
        SetPeriod2Value()
    End Sub

    Private Sub cmbIndicatorVal_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicatorVal.SelectedIndexChanged
        ' Before the Shown handler sets bLoaded, index changes raised while the combo is being
        ' filled are ignored, and only a clsPricePatternDisplay item triggers the refresh.
        If Me.bLoaded = True Then
            If Me.cmbIndicatorVal.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbIndicatorVal.SelectedItem Is clsPricePatternDisplay Then
                Me.InitialDisplayValuationValue()
            End If
        End If
    End Sub

    Private Sub cmbValuationValue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbValuationValue.SelectedIndexChanged
        ' bDoFlagFixBug stays True while InitialIndicatorVal runs, so
        ' cmbIndicatorTechnicalPeriods2_SelectedValueChanged returns at once for any change it
        ' raises; the flag is cleared again after the period 2 state is recomputed.
        Me.bDoFlagFixBug = True
        Me.InitialIndicatorVal()
        SetPeriod2Value()
        Me.bDoFlagFixBug = False
    End Sub

    Private Sub cmbIndicatorPricePattern_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicatorPricePattern.SelectedIndexChanged
        If Me.bLoaded = True Then
            If Me.cmbIndicatorPricePattern.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbIndicatorPricePattern.SelectedItem Is clsPricePatternDisplay Then
                Me.InitialDisplayPricePatternValue()
            End If
        End If
    End Sub

    Private Sub cmbComparison_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbComparison.SelectedIndexChanged
        If Me.bLoaded = True Then
            If Me.cmbComparison.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbComparison.SelectedItem Is clsPricePatternDisplay Then
                Me.InitialDisplayAnalysisValue()
            End If
        End If
    End Sub

    Private Sub cmbIndicatorTech_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicatorTech.SelectedIndexChanged
        ' The two ROP labels are hidden on every change, even before the form is loaded, so a new
        ' selection never keeps labels shown for the previous one.
        lblRopPeriods.Visible = False
        lblROPOnly.Visible = False
        If Me.bLoaded = True Then
            If Me.cmbIndicatorTech.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbIndicatorTech.SelectedItem Is clsDisplayIndicator Then
                Me.InitialDisplayIndicatorPeriods()
            End If
        End If
    End Sub

    Private Sub cmbValueTech_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbValueTech.SelectedValueChanged
        If Me.bLoaded = True Then
            ' Unlike the other combo handlers, this one only needs a non-Nothing item, with no
            ' type check, before refreshing the periods value.
            If Me.cmbValueTech.SelectedItem IsNot Nothing Then
                Me.InitialDisplayIndicatorPeriodsValue()
            End If
        End If
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only when attached with AddHandler; it stays idle
    ''' until dictInformations exists and the Shown handler has set bDoProcess.
    ''' </summary>
    Private Sub cmbIndicatorTech_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If dictInformations Is Nothing Then
            Return
        End If
        If Me.bDoProcess = False Then
            Return
        End If
        Try
            If Me.doFlag = True AndAlso Me.bLoaded = True Then
                Dim sValue As String = CType(sender, ComboBox).Text.Trim()
                ' InStr returns 0 when the run of dashes is absent, so a selected separator line
                ' is skipped and only real entries go on to the dictionary lookup.
                If InStr(sValue, "-------------------------------------", CompareMethod.Text) <= 0 Then
                    If Not dictInformations Is Nothing AndAlso sValue <> "" Then
                        If dictInformations.ContainsKey(sValue) Then

                        End If
                    End If
                End If
            End If
            ' Any call that passes the two guards sets doFlag True, so if doFlag was False the
            ' first such call skips the lookup and only later calls reach it.
            Me.doFlag = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetPeriodSelect2()
        Try
            ' Unlike SetPeriod2Value, this ignores the radio buttons and decides from the
            ' configuration's Name: IsTypeOf against RefTotalScan.oConfigurations enables
            ' cmbPeriod2, anything else, including a non-clsConfiguration item, disables it.
            If Not Me.cmbIndicatorDisplayPeriods3.SelectedItem Is Nothing AndAlso TypeOf Me.cmbIndicatorDisplayPeriods3.SelectedItem Is clsConfiguration Then
                Dim sPeriods As String = CType(Me.cmbIndicatorDisplayPeriods3.SelectedItem, clsConfiguration).Name
                If IsTypeOf(sPeriods, RefTotalScan.oConfigurations) Then
                    Me.cmbPeriod2.Enabled = True
                Else
                    Me.cmbPeriod2.Enabled = False
                End If
            Else
                Me.cmbPeriod2.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmbDefaultCriteria_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDefaultCriteria.SelectedValueChanged
        ' While bDefault, bAdded or bRemoved is True, a change of default criteria is ignored;
        ' otherwise the criteria are reloaded and the grid is shown with no row selected.
        If Not Me.bDefault AndAlso Not Me.bAdded AndAlso Not Me.bRemoved Then
            Me.LoadCriteria()
            For i As Integer = 0 To Me.dgvConditions.Rows.Count - 1
                Me.dgvConditions.Rows(i).Selected = False
            Next
            ' The tooltip and the scan button state are recomputed after the reload, because both
            ' depend on the conditions just loaded.
            Me.SetToolTip()
            CheckCanPressScanButton()
        End If
    End Sub

    Private Sub btnAdd_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Me.AddCriteria()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Me.RemoveCriteria()
    End Sub

    Private Sub CheckGetWebServiceInformations()
        ' In cloud mode no web service information is fetched, so no timer is ever created.
        If RefTotalScan.IsCloud Then
            Return
        End If
        Try
            If dictInformations Is Nothing Then
                ' The timer is created and its Tick handler attached only once, so repeated calls
                ' never add a second handler; later calls only restart it.
                If Me.tmTimer Is Nothing Then
                    Me.tmTimer = New Timer()
                    AddHandler Me.tmTimer.Tick, AddressOf tmTimer_Tick
                    ' The fetch in tmTimer_Tick runs 800 ms after Start rather than inside this
                    ' call.
                    Me.tmTimer.Interval = 800
                    Me.tmTimer.Enabled = True
                End If
                Me.tmTimer.Start()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub frmConditionSetting_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' bLoaded is set first, so the combo handlers raised by the initialisation calls below do
        ' their refresh work.
        Me.bLoaded = True
        Me.SetDoneEditCondition()
        Me.InitialIndicatorFullNameValue()
        Me.InitialIndicatorVal()
        For i As Integer = 0 To Me.dgvConditions.Rows.Count - 1
            Me.dgvConditions.Rows(i).Selected = False
        Next
        Me.SetToolTip()
        Me.CheckGetWebServiceInformations()
        ' The favorites button starts disabled and is enabled only when
        ' RefTotalScan.AllowUseFavorite is True.
        Me.btnFavorites.Enabled = False
        If RefTotalScan.AllowUseFavorite Then
            Me.btnFavorites.Enabled = True
        End If
        Me.cmbIndicatorTechnicalPeriods2.Focus()
        ' bDoProcess is set last, so the SelectedValueChanged handlers guarded by it stay idle
        ' through all the setup above.
        Me.bDoProcess = True
    End Sub

    Private Sub cmbValueVal_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbValueVal.SelectedValueChanged
        ' Only after the form is loaded and an item is selected does the third periods value
        ' display refresh.
        If Me.bLoaded Then
            If Not Me.cmbValueVal.SelectedItem Is Nothing Then
                Me.InitialDisplayIndicatorPeriodsValue3()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by txtFields1 and txtFields2: setting e.Handled to True drops the key, so only
    ''' digits, one '.', one '-', Backspace and Return reach the box.
    ''' </summary>
    Private Sub txtFields2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFields2.KeyPress, txtFields1.KeyPress
        Try
            Dim aryAllow As Char() = _
                {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", ".", "-", _
                 Convert.ToChar(Keys.Back), Convert.ToChar(Keys.Return)}
            If Array.IndexOf(aryAllow, e.KeyChar) <> -1 Then
                ' A second '.' or '-' is dropped wherever it would go; for example, with the text
                ' "1.5", typing '.' is ignored while '7' is accepted.
                If e.KeyChar = "." Then
                    If InStr(CType(sender, TextBox).Text, ".", CompareMethod.Text) > 0 Then
                        e.Handled = True
                    End If
                ElseIf e.KeyChar = "-" Then
                    If InStr(CType(sender, TextBox).Text, "-", CompareMethod.Text) > 0 Then
                        e.Handled = True
                    End If
                ElseIf e.KeyChar = Convert.ToChar(Keys.Return) Then
                    ' Return submits the condition: it adds a new one when no condition is being
                    ' edited and saves the edit otherwise.
                    If Me.oEditCondition Is Nothing Then
                        Me.btnAddCondition_Click(Me.btnAddCondition, Nothing)
                    Else
                        Me.btnSaveEdit_Click(Me.btnSaveEdit, Nothing)
                    End If
                End If

            Else
                e.Handled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub cmbIndicatorTechnicalPeriods1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicatorTechnicalPeriods1.SelectedIndexChanged
        lblRopPeriods.Visible = False
        lblROPOnly.Visible = False
        If Me.bLoaded = True Then
            If Me.cmbIndicatorTechnicalPeriods1.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbIndicatorTechnicalPeriods1.SelectedItem Is clsConfiguration Then
                ' The indicator list is rebuilt first, then the full name is refreshed with
                ' bDoFlagFixBug raised, so cmbIndicatorTechnicalPeriods2_SelectedValueChanged
                ' ignores changes that refresh raises.
                Me.InitialIndicatorTech()
                bDoFlagFixBug = True
                Me.InitialIndicatorFullNameValue()
                bDoFlagFixBug = False
            End If
        End If
    End Sub

    Private Sub cmbIndicatorDisplayPeriods3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicatorDisplayPeriods3.SelectedIndexChanged
        If Me.bLoaded = True Then
            If Not Me.cmbIndicatorDisplayPeriods3.SelectedItem Is Nothing Then
                ' SetPeriodSelect2 decides cmbPeriod2's state from the selected configuration each
                ' time the selection changes after load.
                Me.SetPeriodSelect2()
                If Me.cmbPeriod2.Enabled = True Then

                Else

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this runs only when attached with AddHandler; besides the
    ''' dictInformations and bDoProcess guards, it also returns while bDoFlagFixBug is raised by the
    ''' refresh handlers.
    ''' </summary>
    Private Sub cmbIndicatorTechnicalPeriods2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        If dictInformations Is Nothing Then
            Return
        End If
        If Me.bDoProcess = False Then
            Return
        End If
        Try
            If Me.bDoFlagFixBug = True Then
                Return
            End If
            ' The lookup key is the combo's trimmed display text, so a blank selection never
            ' reaches the dictionary.
            Dim sIndicator As String = CType(sender, ComboBox).Text.Trim()
            If Not dictInformations Is Nothing AndAlso sIndicator <> "" Then
                If dictInformations.ContainsKey(sIndicator) Then

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub tcConditions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tcConditions.SelectedIndexChanged
        If Me.cmbIndicatorDisplayPeriods3.Enabled = False Then
        End If
        ' Focus goes to the first input of the tab just shown: tab 0 picks the value box or the
        ' indicator periods combo by rdbValue1, tab 1 the first fundamental value, tab 2 the
        ' periods combo or txtFields1 by rdbIndicator2; any other index moves no focus.
        Select Case Me.tcConditions.SelectedIndex
            Case 0
                If Me.rdbValue1.Checked = True Then
                    Me.txtValueIndicator.Focus()
                Else
                    Me.cmbIndicatorTechnicalPeriods2.Focus()
                End If
            Case 1
                Me.txtValue1.Focus()
            Case 2
                If Me.rdbIndicator2.Checked = True Then
                    Me.cmbIndicatorDisplayPeriods3.Focus()
                Else
                    Me.txtFields1.Focus()
                End If
        End Select
    End Sub

    Private Sub rdbIndicator1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbIndicator1.CheckedChanged
        Try
            ' The enabled or disabled look is shown by copying BackColor from the txtEnabled and
            ' txtDisabled boxes; the periods combo is enabled only if it has at least one item,
            ' but cmbValueTech is always enabled here.
            If CType(sender, RadioButton).Checked = True Then
                If Me.cmbIndicatorTechnicalPeriods2.Items.Count >= 1 Then
                    Me.cmbIndicatorTechnicalPeriods2.Enabled = True
                    Me.cmbIndicatorTechnicalPeriods2.BackColor = Me.txtEnabled.BackColor
                End If
                Me.cmbValueTech.Enabled = True
                Me.cmbValueTech.BackColor = Me.txtEnabled.BackColor
            Else
                Me.cmbIndicatorTechnicalPeriods2.Enabled = False
                Me.cmbValueTech.Enabled = False
                Me.cmbIndicatorTechnicalPeriods2.BackColor = Me.txtDisabled.BackColor
                Me.cmbValueTech.BackColor = Me.txtDisabled.BackColor
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub rdbValue1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbValue1.CheckedChanged
        Try
            If CType(sender, RadioButton).Checked = True Then
                Me.txtValueIndicator.BackColor = Me.txtEnabled.BackColor
                Me.txtValueIndicator.Enabled = True
                ' Selecting the plain value option clears any earlier text and puts the cursor in
                ' the box.
                Me.txtValueIndicator.Text = ""
                Me.txtValueIndicator.Focus()
            Else
                Me.txtValueIndicator.Enabled = False
                Me.txtValueIndicator.BackColor = Me.txtDisabled.BackColor
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub rdbValue1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbValue1.MouseUp
        If CType(sender, RadioButton).Enabled = True Then
            If CType(sender, RadioButton).Checked = True Then
                Me.txtValueIndicator.Focus()
            End If
        End If
    End Sub

    Private Sub rdbIndicator2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbIndicator2.CheckedChanged
        Try
            If CType(sender, RadioButton).Checked = True Then
                ' Resetting the operator to index 0 raises cmbOperatorVal_SelectedIndexChanged
                ' when the index actually changes and bActionEdit is False.
                Me.cmbOperatorVal.SelectedIndex = 0
                Me.cmbValueVal.Enabled = True
                Me.cmbValueVal.BackColor = Me.txtEnabled.BackColor

                ' The periods combo's Tag holds whether it may be enabled, so it is enabled from
                ' Tag rather than always; the back colour then follows that result.
                Me.cmbIndicatorDisplayPeriods3.Enabled = Me.cmbIndicatorDisplayPeriods3.Tag
                If Me.cmbIndicatorDisplayPeriods3.Enabled Then
                    Me.cmbIndicatorDisplayPeriods3.BackColor = Me.txtEnabled.BackColor
                Else
                    Me.cmbIndicatorDisplayPeriods3.BackColor = Me.txtDisabled.BackColor
                End If
                Me.txtFields1.Enabled = False
                Me.txtFields2.Enabled = False
                Me.txtFields2.BackColor = Me.txtDisabled.BackColor
                Me.txtFields1.BackColor = Me.txtDisabled.BackColor
                Me.CheckDisableIndicatorPeriods()
                Me.cmbIndicatorDisplayPeriods3.Focus()
            Else
                ' When the indicator option is cleared, the value fields take over: only
                ' txtFields1 is enabled, and the combos, including cmbPeriod2, are disabled.
                Me.cmbPeriod2.Enabled = False
                Me.txtFields1.Enabled = True
                Me.txtFields2.Enabled = False
                Me.txtFields2.BackColor = Me.txtDisabled.BackColor
                Me.txtFields1.BackColor = Me.txtEnabled.BackColor
                Me.cmbValueVal.Enabled = False
                Me.cmbValueVal.BackColor = Me.txtDisabled.BackColor
                Me.cmbIndicatorDisplayPeriods3.Enabled = False
                Me.cmbIndicatorDisplayPeriods3.BackColor = Me.txtDisabled.BackColor
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub rdbValue2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbValue2.CheckedChanged
        Try
            If CType(sender, RadioButton).Checked = True Then
                Me.txtFields1.Enabled = True
                Me.txtFields2.Enabled = False
                Me.cmbValueVal.Enabled = False
                Me.txtFields1.BackColor = Me.txtEnabled.BackColor
                Me.txtFields2.BackColor = Me.txtDisabled.BackColor
                Me.cmbValueVal.BackColor = Me.txtDisabled.BackColor
                Me.cmbIndicatorDisplayPeriods3.Enabled = False
                Me.cmbIndicatorDisplayPeriods3.BackColor = Me.txtDisabled.BackColor
                ' The second value box is needed only for a range: with "Between" or "Not Between"
                ' both boxes are enabled, and with any other operator only txtFields1 is.
                If Me.cmbOperatorVal.SelectedItem = "Between" OrElse Me.cmbOperatorVal.SelectedItem = "Not Between" Then
                    Me.txtFields2.Enabled = True
                    Me.txtFields2.BackColor = Me.txtEnabled.BackColor
                End If
                Me.cmbPeriod2.Enabled = False
                Me.txtFields1.Focus()
            Else
                Me.txtFields1.Enabled = False
                Me.txtFields2.Enabled = False
                Me.cmbValueVal.Enabled = True
                Me.txtFields1.BackColor = Me.txtDisabled.BackColor
                Me.txtFields2.BackColor = Me.txtDisabled.BackColor
                Me.cmbValueVal.BackColor = Me.txtEnabled.BackColor
                ' When the plain value option is cleared, the indicator side is restored, again
                ' with the periods combo's Tag deciding whether it is enabled.
                Me.cmbIndicatorDisplayPeriods3.Enabled = Me.cmbIndicatorDisplayPeriods3.Tag
                If Me.cmbIndicatorDisplayPeriods3.Enabled Then
                    Me.cmbIndicatorDisplayPeriods3.BackColor = Me.txtEnabled.BackColor
                Else
                    Me.cmbIndicatorDisplayPeriods3.BackColor = Me.txtDisabled.BackColor
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub rdbIndicator1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbIndicator1.MouseUp
        If Me.rdbIndicator1.Enabled Then
            Me.cmbIndicatorTechnicalPeriods2.Focus()
        End If
    End Sub

    Private Sub rdbValue2_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbValue2.MouseUp
        If Me.rdbValue2.Enabled Then
            Me.txtFields1.Focus()
        End If
    End Sub

    Private Sub rdbIndicator2_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbIndicator2.MouseUp
        Try

            If Me.rdbIndicator2.Enabled Then
                ' For a range operator, focus goes to the value indicator combo; otherwise the
                ' selected periods item is read as a clsConfiguration to check its Mode.
                If Me.cmbOperatorVal.SelectedItem = "Between" OrElse Me.cmbOperatorVal.SelectedItem = "Not Between" Then
                    Me.cmbValueVal.Focus()
                Else
                    Dim oSelected As clsConfiguration = Me.cmbIndicatorDisplayPeriods3.SelectedItem
                    If oSelected.Mode = enumCompareMode.BOTH Then
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub rdbValueFund_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbValueFund.CheckedChanged
        ' While rdbFieldsFund's handler is running, any CheckedChanged of this button is ignored,
        ' and this handler sets bDoValueFund so the reverse holds too.
        If Me.bDoFieldsFund Then Return
        Try
            Me.bDoValueFund = True
            If CType(sender, RadioButton).Checked = True Then

                Me.cmbFieldsFundamentalCompareValue.Enabled = False
                Me.cmbFieldsFundamentalCompareValue.BackColor = Me.txtDisabled.BackColor
                ' The operator is reset only for a new condition, so an edit keeps the operator it
                ' loaded.
                If Me.bActionEdit = False Then
                    Me.cmbOperatorFund.SelectedIndex = 0
                End If
                Me.txtValue1.Enabled = True
                Me.txtValue2.Enabled = False

                Me.txtValue1.BackColor = Me.txtEnabled.BackColor
                Me.txtValue2.BackColor = Me.txtDisabled.BackColor
                Me.txtValue1.Focus()
            End If
            Me.bDoValueFund = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub rdbFieldsFund_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbFieldsFund.CheckedChanged
        ' The mirror of rdbValueFund's guard: no re-entry while that handler has bDoValueFund set.
        If Me.bDoValueFund Then Return
        Try
            Me.bDoFieldsFund = True
            If CType(sender, RadioButton).Checked = True Then

                Me.cmbFieldsFundamentalCompareValue.Enabled = True
                Me.cmbFieldsFundamentalCompareValue.BackColor = Me.txtEnabled.BackColor
                If Me.bActionEdit = False Then
                    Me.cmbOperatorFund.SelectedIndex = 0
                End If
                ' The value boxes are greyed out only when the value option itself is enabled.
                If Me.rdbValueFund.Enabled = True Then
                    Me.txtValue1.Enabled = False
                    Me.txtValue2.Enabled = False
                    Me.txtValue1.BackColor = Me.txtDisabled.BackColor
                    Me.txtValue2.BackColor = Me.txtDisabled.BackColor
                End If
                Me.cmbFieldsFundamentalCompareValue.Focus()
            End If
            Me.bDoFieldsFund = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub tmTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' The timer is stopped before the fetch, so each Start leads to at most one call of
            ' GetSmartWsInformation; the Tick event runs it on the form's thread.
            Me.tmTimer.Enabled = False
            Me.tmTimer.Stop()
            RefTotalScan.GetSmartWsInformation()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub dgvConditions_CellFormatting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvConditions.CellFormatting
        Try
            ' Column 1's tooltip repeats its own text, so a value cut off by the column width can
            ' still be read in full; header cells (row -1) are skipped.
            If e.ColumnIndex = 1 AndAlso e.RowIndex >= 0 Then
                Dim sValue As String = dgvConditions.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()
                Me.dgvConditions.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = sValue
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub dgvConditions_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvConditions.CellPainting
        Try
            ' Columns 3 and 2 are drawn as icon buttons: the default cell is painted first, then a
            ' 13 by 13 image at a fixed offset (23 and 11 pixels from the left, 5 from the top),
            ' and e.Handled stops the grid painting over it.
            If e.ColumnIndex = 3 AndAlso e.RowIndex >= 0 Then
                e.Paint(e.CellBounds, DataGridViewPaintParts.All)

                Dim btnImage As Image = Nothing
                btnImage = My.Resources.DeleteHS
                e.Graphics.DrawImage(btnImage, e.CellBounds.Left + 23, e.CellBounds.Top + 5, 13, 13)
                ' Each read of a My.Resources image property returns a new Image, so it is
                ' disposed once drawn, on every paint.
                btnImage.Dispose()

                e.Handled = True
                Return
            End If
            If e.ColumnIndex = 2 AndAlso e.RowIndex >= 0 Then
                e.Paint(e.CellBounds, DataGridViewPaintParts.All)

                Dim btnImage As Image = Nothing
                btnImage = My.Resources.edit
                e.Graphics.DrawImage(btnImage, e.CellBounds.Left + 11, e.CellBounds.Top + 5, 13, 13)
                btnImage.Dispose()

                e.Handled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub btnCancelEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelEdit.Click
        Try
            ' Cancelling clears the edit state through SetDoneEditCondition and puts focus back on
            ' the add button.
            Me.SetDoneEditCondition()
            Me.btnAddCondition.Focus()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Private Sub btnSaveEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveEdit.Click
        ' The Return key in txtFields1 or txtFields2 also reaches this handler while a condition
        ' is being edited.
        Me.EditConditions()
    End Sub

    Private Sub btnFavorites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFavorites.Click
        Try
            Me.RefTotalScan.DisplayManageFavorite()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

End Class
