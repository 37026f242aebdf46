' Wires up the events of the condition-setting form: combo-box selections, radio-button toggles,
' numeric key filtering, grid painting and the startup sequence. Most selection handlers return
' early until the Shown handler sets bLoaded. Form-level flags (bActionEdit, bActionEditing,
' bDoProcess, bDoFlagFixBug, doFlag, bDoValueFund, bDoFieldsFund) gate or suppress the cascades
' that start when one handler changes another control. Information combos look their trimmed text
' up in dictInformations and write it to gbInformations, whose TextChanged shows pnlSeeMore when
' the key exists. Enabled and disabled inputs copy BackColor from the txtEnabled and txtDisabled
' template boxes.
Imports System.Threading
Imports System.Reflection
Imports System.Drawing.Design

Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enables cmbPeriod2 only when rdbIndicator2 is checked and the third-tab period combo holds a
    ''' clsConfiguration whose Type is TECHNICAL. Every other case disables it, including no
    ''' selection and an item of another type. Example: a TECHNICAL configuration with rdbValue2
    ''' checked leaves cmbPeriod2 disabled.
    ''' </summary>
    Private Sub SetPeriod2Value()
        Try
            If cmbIndicatorDisplayPeriods3.SelectedItem IsNot Nothing AndAlso TypeOf cmbIndicatorDisplayPeriods3.SelectedItem Is clsConfiguration Then
                Dim oConfig As clsConfiguration = CType(cmbIndicatorDisplayPeriods3.SelectedItem, clsConfiguration)
                If rdbIndicator2.Checked AndAlso oConfig.Type = enumConditionType.TECHNICAL Then
                    cmbPeriod2.Enabled = True
                Else
                    cmbPeriod2.Enabled = False
                End If
            Else
                cmbPeriod2.Enabled = False
            End If
        Catch ex As Exception
            ' As in every handler here, the exception is logged under the declaring type's name
            ' and swallowed, so cmbPeriod2 keeps whatever Enabled state it had when the failure
            ' happened.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub cmbOperatorVal_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOperatorVal.SelectedIndexChanged
        ' While bActionEdit is True, operator changes have no side effects at all.
        If bActionEdit Then
            Exit Sub
        End If
        If bActionEditing AndAlso Not cmbOperatorVal.SelectedItem Is Nothing AndAlso cmbOperatorVal.SelectedItem.ToString.Trim <> "" Then
            Dim sValue As String = cmbOperatorVal.SelectedItem.ToString.Trim.ToLower
            ' InStr with CompareMethod.Text matches a substring without regard to case, so both
            ' "Between" and "Not Between" enable the second bound box.
            If InStr(sValue, "between", CompareMethod.Text) > 0 Then
                txtFields1.Enabled = True
                txtFields2.Enabled = True

                txtFields1.BackColor = txtEnabled.BackColor
                txtFields2.BackColor = txtEnabled.BackColor

                txtFields1.Focus()
            End If
        End If
        ' bActionEditing is used up by one event: the first change after it is set clears it and
        ' skips the refresh. Later changes run CheckDisableIndicatorPeriods, SetPrevCompare and
        ' SetPeriod2Value in that order, so cmbPeriod2's state is decided last.
        If bActionEditing Then
            bActionEditing = False
        Else
            CheckDisableIndicatorPeriods()
            SetPrevCompare()
            SetPeriod2Value()
        End If
    End Sub

    Private Sub cmbIndicatorVal_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicatorVal.SelectedIndexChanged
        ' Until the Shown handler sets bLoaded, selections made while the lists are filled do not
        ' rebuild the valuation values.
        If Not bLoaded Then
            Exit Sub
        End If
        If cmbIndicatorVal.SelectedItem IsNot Nothing AndAlso TypeOf cmbIndicatorVal.SelectedItem Is clsPricePatternDisplay Then
            InitialDisplayValuationValue()
        End If
    End Sub

    Private Sub cmbValuationValue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbValuationValue.SelectedIndexChanged
        ' bDoFlagFixBug stays True while InitialIndicatorVal and SetPeriod2Value change other
        ' combos. The shared SelectedValueChanged handler below returns while it is set, so those
        ' changes leave the information panel alone. cmbValuationValue is one of the combos wired
        ' to that handler.
        bDoFlagFixBug = True
        InitialIndicatorVal()
        SetPeriod2Value()
        bDoFlagFixBug = False
    End Sub

    Private Sub cmbIndicatorPricePattern_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicatorPricePattern.SelectedIndexChanged
        If Not bLoaded Then
            Exit Sub
        End If
        ' Only a clsPricePatternDisplay item rebuilds the price-pattern values; a cleared or
        ' different item is ignored.
        If cmbIndicatorPricePattern.SelectedItem IsNot Nothing AndAlso TypeOf cmbIndicatorPricePattern.SelectedItem Is clsPricePatternDisplay Then
            InitialDisplayPricePatternValue()
        End If
    End Sub

    Private Sub cmbComparison_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbComparison.SelectedIndexChanged
        If Not bLoaded Then
            Exit Sub
        End If
        ' Same gate as the pattern combo: the analysis values are rebuilt only for a loaded form
        ' and a clsPricePatternDisplay selection.
        If cmbComparison.SelectedItem IsNot Nothing AndAlso TypeOf cmbComparison.SelectedItem Is clsPricePatternDisplay Then
            InitialDisplayAnalysisValue()
        End If
    End Sub

    Private Sub cmbIndicatorTech_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicatorTech.SelectedIndexChanged
        ' The ROP labels are hidden on every change, even before bLoaded is set and even when the
        ' new item is not a clsDisplayIndicator.
        lblRopPeriods.Visible = False
        lblROPOnly.Visible = False
        If Not bLoaded Then
            Exit Sub
        End If
        If cmbIndicatorTech.SelectedItem IsNot Nothing AndAlso TypeOf cmbIndicatorTech.SelectedItem Is clsDisplayIndicator Then
            InitialDisplayIndicatorPeriods()
        End If
    End Sub

    Private Sub cmbValueTech_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbValueTech.SelectedValueChanged
        If Not bLoaded Then
            Exit Sub
        End If
        ' Unlike the other combos, the item's type is not checked here; any non-null selection
        ' refreshes the period values.
        If cmbValueTech.SelectedItem IsNot Nothing Then
            InitialDisplayIndicatorPeriodsValue()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves three combos and reads the text of whichever one raised the event. It
    ''' does nothing until dictInformations exists and the Shown handler has set bDoProcess.
    ''' </summary>
    Private Sub cmbIndicatorTech_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
                                                        cmbAnalysisValue.SelectedValueChanged,
                                                        cmbIndicatorTechnicalPeriods1.SelectedValueChanged,
                                                        cmbPatternValue.SelectedValueChanged

        If mdlMain.dictInformations Is Nothing Then
        Else
            If Not bDoProcess Then
                Exit Sub
            End If

            Try

                ' doFlag is set back to True at the end of every pass, so a False value set
                ' elsewhere suppresses only the next update.
                If doFlag = True AndAlso bLoaded Then
                    Dim strValue As String = CType(sender, ComboBox).Text.Trim()
                    ' InStr returns the match position and any non-zero value counts as True, so
                    ' text containing the dashed separator leaves the panel unchanged.
                    If InStr(strValue, "-------------------------------------", CompareMethod.Text) Then
                    Else
                        ' With empty text or an unknown key, the caption still shows the text and
                        ' the body shows " n/a". The leading space matches the found case.
                        If dictInformations IsNot Nothing AndAlso strValue <> "" Then
                            If dictInformations.ContainsKey(strValue) Then
                                gbInformations.Text = strValue
                                txtInformations.Text = " " & dictInformations.Item(strValue)
                            Else
                                gbInformations.Text = strValue
                                txtInformations.Text = " n/a"
                            End If
                        Else
                            gbInformations.Text = strValue
                            txtInformations.Text = " n/a"
                        End If
                    End If
                End If
                doFlag = True
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sibling of SetPeriod2Value that decides by the configuration's Name, checked with IsTypeOf
    ''' against RefTotalScan.oConfigurations. It does not look at rdbIndicator2.
    ''' </summary>
    Private Sub SetPeriodSelect2()
        Try
            If cmbIndicatorDisplayPeriods3.SelectedItem IsNot Nothing AndAlso TypeOf cmbIndicatorDisplayPeriods3.SelectedItem Is clsConfiguration Then
                Dim sValue As String = (CType(cmbIndicatorDisplayPeriods3.SelectedItem, clsConfiguration)).Name
                If IsTypeOf(sValue, RefTotalScan.oConfigurations) Then
                    cmbPeriod2.Enabled = True
                Else
                    cmbPeriod2.Enabled = False
                End If
            Else
                cmbPeriod2.Enabled = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub cmbDefaultCriteria_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDefaultCriteria.SelectedValueChanged
        ' The criteria list is reloaded only when bDefault, bAdded and bRemoved are all False.
        ' After the reload every grid row is deselected, so no condition looks chosen, and then
        ' the tooltip and the scan button state are refreshed.
        If Not bDefault Then
            If Not bAdded AndAlso Not bRemoved Then
                LoadCriteria()
                For i As Integer = 0 To dgvConditions.Rows.Count - 1 Step 1
                    dgvConditions.Rows(i).Selected = False
                Next
                SetToolTip()
                CheckCanPressScanButton()
            End If
        End If
    End Sub

    Private Sub btnAdd_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
        AddCriteria()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        RemoveCriteria()
    End Sub

    Private Sub CheckGetWebServiceInformations()
        ' In cloud mode no information request is scheduled.
        If RefTotalScan.IsCloud Then
            Exit Sub
        End If
        Try
            If dictInformations Is Nothing Then
                ' The timer is created and wired once and then reused. Its Tick stops it, so each
                ' Start leads to a single GetSmartWsInformation call about 800 ms later.
                If tmTimer Is Nothing Then
                    tmTimer = New System.Windows.Forms.Timer
                    AddHandler tmTimer.Tick, AddressOf tmTimer_Tick
                    tmTimer.Interval = 800
                    tmTimer.Enabled = True
                End If
                tmTimer.Start()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub frmConditionSetting_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' bLoaded is set first so the initialisation calls below reach the selection handlers.
        ' bDoProcess is set last so the information-panel handlers ignore the events these calls
        ' raise.
        bLoaded = True
        SetDoneEditCondition()
        InitialIndicatorFullNameValue()

        InitialIndicatorVal()
        ' Rows are deselected after the grid is populated so no condition starts out highlighted.
        For i As Integer = 0 To dgvConditions.Rows.Count - 1 Step 1
            dgvConditions.Rows(i).Selected = False
        Next
        SetToolTip()
        CheckGetWebServiceInformations()
        btnFavorites.Enabled = False
        ' Favorites stays disabled unless RefTotalScan.AllowUseFavorite is True.
        If RefTotalScan.AllowUseFavorite Then
            btnFavorites.Enabled = True
        End If
        cmbIndicatorTechnicalPeriods2.Focus()
        bDoProcess = True
    End Sub

    Private Sub cmbValueVal_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbValueVal.SelectedValueChanged
        If Not bLoaded Then
            Exit Sub
        End If
        ' As with cmbValueTech, any non-null item triggers the refresh, with no type check.
        If cmbValueVal.SelectedItem IsNot Nothing Then
            InitialDisplayIndicatorPeriodsValue3()
        End If

    End Sub

    ''' <summary>
    ''' Key filter shared by both bound value boxes. Digits, '.', '-', backspace (8) and Enter (13)
    ''' pass, and any other key is discarded through e.Handled.
    ''' </summary>
    Private Sub txtFields2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFields2.KeyPress, txtFields1.KeyPress

        Try
            Dim chain As Char() = {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, "."c, "-"c, Convert.ToChar(8), Convert.ToChar(13)}
            If Array.IndexOf(chain, e.KeyChar) <> -1 Then
                ' A second '.' or '-' is rejected wherever the caret is: typing '.' into "1.5" is
                ' dropped. A '-' is accepted at any position as long as the text has none yet.
                If e.KeyChar = "." AndAlso InStr(CType(sender, TextBox).Text, ".", CompareMethod.Text) > 0 Then
                    e.Handled = True
                Else
                    If e.KeyChar = "-" AndAlso InStr(CType(sender, TextBox).Text, "-", CompareMethod.Text) > 0 Then
                        e.Handled = True
                    Else
                        ' Enter submits the condition. It adds a new one when oEditCondition is
                        ' Nothing and saves the edit otherwise; the key itself is not marked
                        ' handled.
                        If e.KeyChar = Chr(13) Then
                            If oEditCondition Is Nothing Then
                                btnAddCondition_Click(btnAddCondition, Nothing)
                            Else
                                btnSaveEdit_Click(btnSaveEdit, Nothing)
                            End If
                        End If
                    End If
                End If
            Else
                e.Handled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub cmbIndicatorTechnicalPeriods1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicatorTechnicalPeriods1.SelectedIndexChanged
        lblRopPeriods.Visible = False
        lblROPOnly.Visible = False
        If Not bLoaded Then
            Exit Sub
        End If
        ' A new period configuration first rebuilds the technical-indicator list. The full-name
        ' value is then refreshed with bDoFlagFixBug raised so the information panel is not
        ' overwritten.
        If cmbIndicatorTechnicalPeriods1.SelectedItem IsNot Nothing AndAlso TypeOf cmbIndicatorTechnicalPeriods1.SelectedItem Is clsConfiguration Then
            InitialIndicatorTech()
            bDoFlagFixBug = True
            InitialIndicatorFullNameValue()
            bDoFlagFixBug = False
        End If
    End Sub

    Private Sub cmbIndicatorDisplayPeriods3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicatorDisplayPeriods3.SelectedIndexChanged
        If Not bLoaded Then
            Exit Sub
        End If
        ' A cleared selection returns without calling SetPeriodSelect2, so cmbPeriod2 keeps its
        ' previous Enabled state.
        If cmbIndicatorDisplayPeriods3.SelectedItem Is Nothing Then
            Exit Sub
        Else
            SetPeriodSelect2()
            If cmbPeriod2.Enabled = False Then
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by five combos. It does the same lookup as the handler above, without the separator
    ''' check and without doFlag. It returns while bDoFlagFixBug is True so programmatic refreshes
    ''' do not replace what the panel shows.
    ''' </summary>
    Private Sub cmbIndicatorTechnicalPeriods2_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbIndicatorTechnicalPeriods2.SelectedValueChanged,
       cmbFundamentalValue.SelectedValueChanged,
       cmbValuationValue.SelectedValueChanged,
       cmbIndicatorDisplayPeriods3.SelectedValueChanged,
       cmbFieldsFundamentalCompareValue.SelectedValueChanged

        If dictInformations Is Nothing Then
        Else
            If Not bDoProcess Then
                Exit Sub
            End If

            Try
                If bDoFlagFixBug Then
                    Exit Sub
                Else
                    Dim strValue As String = CType(sender, ComboBox).Text.Trim()
                    If dictInformations IsNot Nothing AndAlso strValue <> "" Then
                        If dictInformations.ContainsKey(strValue) Then
                            gbInformations.Text = strValue
                            txtInformations.Text = " " & dictInformations.Item(strValue)
                        Else
                            gbInformations.Text = strValue
                            txtInformations.Text = " n/a"
                        End If
                    Else
                        gbInformations.Text = strValue
                        txtInformations.Text = " n/a"
                    End If
                End If
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
            End Try
        End If
    End Sub

    Private Sub tcConditions_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tcConditions.SelectedIndexChanged
        If cmbIndicatorDisplayPeriods3.Enabled = False Then
        Else
        End If
        ' Moves focus to the first usable input of the chosen tab. Tab 0 and tab 2 depend on which
        ' radio button is checked; any other index changes nothing.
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
                If rdbIndicator2.Checked Then
                    cmbIndicatorDisplayPeriods3.Focus()
                Else
                    txtFields1.Focus()
                End If
        End Select
    End Sub

    Private Sub rdbIndicator1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbIndicator1.CheckedChanged
        Try
            If CType(sender, RadioButton).Checked Then
                ' The period combo is enabled only when it has at least one item. When the button
                ' is unchecked both combos are disabled regardless of their contents.
                If cmbIndicatorTechnicalPeriods2.Items.Count >= 1 Then
                    cmbIndicatorTechnicalPeriods2.Enabled = True
                    cmbIndicatorTechnicalPeriods2.BackColor = txtEnabled.BackColor
                End If
                cmbValueTech.Enabled = True
                cmbValueTech.BackColor = txtEnabled.BackColor
            Else
                cmbIndicatorTechnicalPeriods2.Enabled = False
                cmbValueTech.Enabled = False

                cmbIndicatorTechnicalPeriods2.BackColor = txtDisabled.BackColor
                cmbValueTech.BackColor = txtDisabled.BackColor

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub rdbValue1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbValue1.CheckedChanged
        Try
            ' Checking the button clears the typed value each time, so a value from the other mode
            ' never carries over.
            If CType(sender, RadioButton).Checked Then
                txtValueIndicator.BackColor = txtEnabled.BackColor
                txtValueIndicator.Enabled = True
                txtValueIndicator.Text = ""
                txtValueIndicator.Focus()
            Else
                txtValueIndicator.Enabled = False
                txtValueIndicator.BackColor = txtDisabled.BackColor
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub rdbValue1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbValue1.MouseUp
        If CType(sender, RadioButton).Enabled Then
            If CType(sender, RadioButton).Checked Then
                txtValueIndicator.Focus()
            Else
            End If
        End If
    End Sub

    Private Sub rdbIndicator2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbIndicator2.CheckedChanged
        Try
            If CType(sender, RadioButton).Checked Then
                ' Setting SelectedIndex to 0 raises cmbOperatorVal_SelectedIndexChanged. Unless
                ' bActionEdit or bActionEditing is set, that handler runs the period refresh,
                ' including SetPeriod2Value.
                cmbOperatorVal.SelectedIndex = 0
                cmbValueVal.Enabled = True
                cmbValueVal.BackColor = txtEnabled.BackColor
                ' The display-period combo gets back the enablement stored in its Tag instead of
                ' being forced on. The Tag Object is converted to Boolean, and Nothing becomes
                ' False.
                cmbIndicatorDisplayPeriods3.Enabled = cmbIndicatorDisplayPeriods3.Tag
                If cmbIndicatorDisplayPeriods3.Enabled Then
                    cmbIndicatorDisplayPeriods3.BackColor = txtEnabled.BackColor
                Else
                    cmbIndicatorDisplayPeriods3.BackColor = txtDisabled.BackColor
                End If
                txtFields1.Enabled = False
                txtFields2.Enabled = False
                txtFields2.BackColor = txtDisabled.BackColor
                txtFields1.BackColor = txtDisabled.BackColor
                CheckDisableIndicatorPeriods()
                cmbIndicatorDisplayPeriods3.Focus()
            Else
                ' Switching away from the indicator comparison moves to the value path: txtFields1
                ' becomes editable, txtFields2 waits for a between operator, and the indicator
                ' controls and cmbPeriod2 are disabled.
                cmbPeriod2.Enabled = False
                txtFields1.Enabled = True
                txtFields2.Enabled = False

                txtFields2.BackColor = txtDisabled.BackColor
                txtFields1.BackColor = txtEnabled.BackColor

                cmbValueVal.Enabled = False
                cmbValueVal.BackColor = txtDisabled.BackColor

                cmbIndicatorDisplayPeriods3.Enabled = False
                cmbIndicatorDisplayPeriods3.BackColor = txtDisabled.BackColor
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub rdbValue2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbValue2.CheckedChanged
        Try
            If CType(sender, RadioButton).Checked Then
                txtFields1.Enabled = True
                txtFields2.Enabled = False
                cmbValueVal.Enabled = False
                txtFields1.BackColor = txtEnabled.BackColor
                txtFields2.BackColor = txtDisabled.BackColor
                cmbValueVal.BackColor = txtDisabled.BackColor
                cmbIndicatorDisplayPeriods3.Enabled = False

                cmbIndicatorDisplayPeriods3.BackColor = txtDisabled.BackColor
                ' Here the operator is compared with exact strings, whereas
                ' cmbOperatorVal_SelectedIndexChanged uses a case-insensitive substring match.
                If cmbOperatorVal.SelectedItem = "Between" OrElse cmbOperatorVal.SelectedItem = "Not Between" Then
                    txtFields2.Enabled = True
                    txtFields2.BackColor = txtEnabled.BackColor
                End If
                cmbPeriod2.Enabled = False
                txtFields1.Focus()
            Else
                txtFields1.Enabled = False
                txtFields2.Enabled = False
                cmbValueVal.Enabled = True

                txtFields1.BackColor = txtDisabled.BackColor
                txtFields2.BackColor = txtDisabled.BackColor
                cmbValueVal.BackColor = txtEnabled.BackColor
                ' Mirrors rdbIndicator2: the display-period combo gets back its stored Tag state
                ' rather than being enabled outright.
                cmbIndicatorDisplayPeriods3.Enabled = cmbIndicatorDisplayPeriods3.Tag
                If cmbIndicatorDisplayPeriods3.Enabled Then
                    cmbIndicatorDisplayPeriods3.BackColor = txtEnabled.BackColor
                Else
                    cmbIndicatorDisplayPeriods3.BackColor = txtDisabled.BackColor
                End If

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub rdbIndicator1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbIndicator1.MouseUp
        ' Focus is also set on mouse-up because clicking an already-checked radio button raises no
        ' CheckedChanged.
        If rdbIndicator1.Enabled Then
            cmbIndicatorTechnicalPeriods2.Focus()
        End If
    End Sub

    Private Sub rdbValue2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbValue2.MouseUp
        If rdbValue2.Enabled Then
            txtFields1.Focus()
        End If
    End Sub

    Private Sub rdbIndicator2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rdbIndicator2.MouseUp
        Try
            If rdbIndicator2.Enabled Then
                ' For a between operator, focus goes to the indicator value combo; otherwise focus
                ' is left where it is.
                If cmbOperatorVal.SelectedItem = "Between" OrElse cmbOperatorVal.SelectedItem = "Not Between" Then
                    cmbValueVal.Focus()
                Else
                    Dim oConfiguration As clsConfiguration = CType(cmbIndicatorDisplayPeriods3.SelectedItem, clsConfiguration)
                    If oConfiguration.Mode = enumCompareMode.BOTH Then

                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub rdbValueFund_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbValueFund.CheckedChanged
        ' bDoValueFund and bDoFieldsFund guard each other. While one of the pair runs its own flag
        ' is set, so a CheckedChanged raised on the other during that work returns at once.
        If bDoFieldsFund Then
            Exit Sub
        End If
        Try
            bDoValueFund = True
            If CType(sender, RadioButton).Checked Then
                cmbFieldsFundamentalCompareValue.Enabled = False
                cmbFieldsFundamentalCompareValue.BackColor = txtDisabled.BackColor
                If bActionEdit = False Then
                    cmbOperatorFund.SelectedIndex = 0
                End If
                txtValue1.Enabled = True
                txtValue2.Enabled = False
                txtValue1.BackColor = txtEnabled.BackColor
                txtValue2.BackColor = txtDisabled.BackColor
                txtValue1.Focus()
            End If
            bDoValueFund = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub rdbFieldsFund_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbFieldsFund.CheckedChanged
        If bDoValueFund Then
            Exit Sub
        End If
        Try
            bDoFieldsFund = True
            If CType(sender, RadioButton).Checked Then
                cmbFieldsFundamentalCompareValue.Enabled = True
                cmbFieldsFundamentalCompareValue.BackColor = txtEnabled.BackColor
                ' Here too the operator resets only when not editing.
                If bActionEdit = False Then
                    cmbOperatorFund.SelectedIndex = 0
                End If
                ' The value boxes are disabled only when rdbValueFund itself is enabled; otherwise
                ' they are left as they are.
                If rdbValueFund.Enabled Then
                    txtValue1.Enabled = False
                    txtValue2.Enabled = False
                    txtValue1.BackColor = txtDisabled.BackColor
                    txtValue2.BackColor = txtDisabled.BackColor
                End If
                cmbFieldsFundamentalCompareValue.Focus()
            End If
            bDoFieldsFund = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub HelpOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbHelpOnline.Click
        RefTotalScan.ClickOpenHelpOnline()
    End Sub

    ''' <summary>
    ''' Public, so code outside the form can hide the initializing label once loading is done.
    ''' </summary>
    Public Sub DisableInitializingLabel()
        Try
            lblInitializing.Visible = False
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub tmTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try

            ' The timer stops itself before making the request, so each Start yields exactly one
            ' GetSmartWsInformation call.
            tmTimer.Enabled = False
            tmTimer.Stop()
            RefTotalScan.GetSmartWsInformation()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub lblSeeMore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSeeMore.Click
        Dim sName As String = ""
        Try
            sName = gbInformations.Text.Trim
            ' The detail dialog opens only for a caption that is a dictionary key. The
            ' frmInformations instance is created on first use, reused afterwards and shown
            ' modally.
            If dictInformations.ContainsKey(sName) Then
                If frmInformation Is Nothing Then
                    frmInformation = New frmInformations
                End If
                frmInformation.strKeyword = sName
                frmInformation.ShowDialog()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub

    Private Sub gbInformations_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gbInformations.TextChanged
        Try
            ' pnlSeeMore is updated only when the dictionary exists and has entries; otherwise its
            ' visibility stays as it was.
            If dictInformations IsNot Nothing Then
                If dictInformations.Count > 0 Then
                    Dim sName As String = gbInformations.Text.Trim
                    If dictInformations.ContainsKey(sName) Then
                        pnlSeeMore.Visible = True
                    Else
                        pnlSeeMore.Visible = False
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub dgvConditions_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvConditions.CellFormatting
        Try
            ' The full text of column 1 is copied into the cell tooltip so text cut off by the
            ' column width can still be read.
            If e.ColumnIndex = 1 AndAlso e.RowIndex >= 0 Then
                Dim strValue As String = dgvConditions.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString
                dgvConditions.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText = strValue
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub dgvConditions_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles dgvConditions.CellPainting
        Try
            ' Columns 3 and 2 get 13x13 delete and edit icons, 11 and 7 pixels from the left edge
            ' and 5 from the top. Setting e.Handled stops the default painting from drawing over
            ' them. The resource image is fetched on each paint and disposed right after drawing.
            If e.ColumnIndex = 3 AndAlso e.RowIndex >= 0 Then
                e.Paint(e.CellBounds, DataGridViewPaintParts.All) ' this fix the highlight of selected row
                Dim imgDelete As Image = Nothing
                imgDelete = My.Resources.DeleteHS
                e.Graphics.DrawImage(imgDelete, e.CellBounds.Left + 11, e.CellBounds.Top + 5, 13, 13)
                imgDelete.Dispose()
                e.Handled = True
            ElseIf e.ColumnIndex = 2 AndAlso e.RowIndex >= 0 Then
                e.Paint(e.CellBounds, DataGridViewPaintParts.All) ' this fix the highlight of selected row
                Dim imgEdit As Image = Nothing
                imgEdit = My.Resources.edit
                e.Graphics.DrawImage(imgEdit, e.CellBounds.Left + 7, e.CellBounds.Top + 5, 13, 13)
                imgEdit.Dispose()
                e.Handled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub btnCancelEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancelEdit.Click
        Try
            ' Cancel resets the edit state through SetDoneEditCondition and returns focus to the
            ' add button.
            SetDoneEditCondition()
            btnAddCondition.Focus()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub btnSaveEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveEdit.Click
        EditConditions()
    End Sub

    Private Sub btnFavorites_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFavorites.Click
        Try
            RefTotalScan.DisplayManageFavorite()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
End Class
