' Adds a user-built condition to the scan's shared condition list after rejecting duplicates, and
' briefly shows confirmation labels that hide themselves through one-shot timers. It also decides
' whether the grid still matches the saved criteria chosen in cmbDefaultCriteria, resets the entry
' controls, and fills the cascading value and period combo boxes from configuration objects.
' AddConditions builds the new condition, asks CheckDuplicate (which reads the grid and
' oEditCondition), then appends to RefTotalScan.oConfigurations' sibling list and refreshes. Order
' matters in the fundamental chain: InitialDisplayFundamentalValue fills cmbFundamentalValue,
' whose selection InitialDisplayFundamentalCompareValue reads before handing sub-fields to
' InitialFundamentalValue. InitialIndicatorCompareValue builds the grouped display-indicator list
' that the period loaders later read through the Periods and Name of each entry.
Imports System.Drawing.Image
Imports System.IO
Imports System.Threading
Imports System.Reflection
Imports TorneRel.Windows.Forms.TotalScan.clsCriteria
Imports TorneRel.Windows.Forms.TotalScan.GlobalVariables
Imports TorneRel.Windows.Forms.TotalScan.TotalScanVariables
Imports TorneRel.Windows.Forms.TotalScan.clsCondition
Imports TorneRel.Windows.Forms.TotalScan.mdlFunctions
Imports TorneRel.Windows.Forms.TotalScan.arrComparison
Imports TorneRel.Windows.Forms.TotalScan.arrNewIndicatorName
Imports TorneRel.Windows.Forms.StockGridView
Imports System.Text.RegularExpressions

Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bAddSuccess is cleared first so that a duplicate, a Nothing condition or any exception
    ''' leaves it False; it becomes True only after the condition is added and the confirmation
    ''' timer is running. The sender argument is not used.
    ''' </summary>
    Private Sub AddConditions(ByVal sender As Object)
        bAddSuccess = False
        Try
            Dim oNewCondition As clsCondition = InitialCondition()
            Dim bDup As enumResult

            ' The duplicate check runs before the Nothing test, and the add below happens only
            ' when a condition was actually built.
            bDup = CheckDuplicate(oNewCondition)

            If Not oNewCondition Is Nothing Then

                ' Only enumResult.True counts as a duplicate; False, and None (the match is the
                ' row being edited), both fall through to the add branch.
                If bDup = enumResult.True Then
                    'duplicate
                    Dim tmpCondition As String = ""

                    ' An empty period or "Day" is treated as the default and left out of the
                    ' message, matching the text format CheckDuplicate compares against; e.g.
                    ' Condition "MACD > 0" with Period "Week" shows "MACD > 0 (Period : Week)".
                    If oNewCondition.Period <> "" AndAlso oNewCondition.Period <> "Day" Then
                        tmpCondition = oNewCondition.Condition & " (Period : " & oNewCondition.Period & ")"
                    Else
                        tmpCondition = oNewCondition.Condition
                    End If

                    MsgBox("Duplicate condition : '" & tmpCondition & "'", MsgBoxStyle.Exclamation, "Alert Warning")
                Else
                    'not duplicate...add to list of condition
                    RefTotalScan.oConditions.Conditions.Add(oNewCondition)

                    ' The condition is appended to the shared list before the refresh so that the
                    ' refresh call sees the new entry.
                    RefreshConditons(oNewCondition)

                    lblAddConditionSuccess.Visible = True

                    ' A fresh timer is created per success; its Tick handler hides the label and
                    ' disposes the timer, so the label stays up for one 1500 ms interval and the
                    ' timer fires once.
                    Dim tm As New System.Windows.Forms.Timer
                    AddHandler tm.Tick, AddressOf tmAddConditionSuccess_Tick
                    tm.Interval = 1500
                    tm.Enabled = True
                    tm.Start()
                    ' Set before the scroll below so that a failed scroll is only logged and does
                    ' not turn a completed add into a reported failure.
                    bAddSuccess = True

                    Try
                        ' Scrolls so the last row, where the new condition is expected to appear,
                        ' is visible.
                        dgvConditions.FirstDisplayedScrollingRowIndex = dgvConditions.RowCount - 1
                    Catch ex As Exception
                        AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
                    End Try
                End If
            End If

            oNewCondition = Nothing

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Hides the add-confirmation label; sender is the timer that raised the tick, and disposing it
    ''' stops any further ticks and releases it.
    ''' </summary>
    Private Sub tmAddConditionSuccess_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            lblAddConditionSuccess.Visible = False
            CType(sender, System.Windows.Forms.Timer).Dispose()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same one-shot pattern as the add handler, for the not-found label.
    ''' </summary>
    Private Sub tmNotFoundCondition_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            lblNotFoundCondition.Visible = False
            CType(sender, System.Windows.Forms.Timer).Dispose()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same one-shot pattern as the add handler, for the edit-confirmation label.
    ''' </summary>
    Private Sub tmEditConditionSuccess_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            lblEditConditionSuccess.Visible = False
            CType(sender, System.Windows.Forms.Timer).Dispose()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Compares the trimmed, lower-cased text in grid column 1 against the candidate's text.
    ''' Returns True on a match, None when the only match is the row under edit, False otherwise,
    ''' and selects a row when a duplicate remains.
    ''' </summary>
    Private Function CheckDuplicate(ByVal oCondition As clsCondition) As enumResult
        Dim bFound As enumResult = enumResult.False
        Dim index As Integer = 0
        Dim tmpCondition As String = ""
        Dim rowEditIndex As Integer = 0

        Try
            Dim row As DataGridViewRow

            ' index counts the rows passed before a match; Exit For leaves it pointing at the
            ' matched row.
            For Each row In dgvConditions.Rows
                tmpCondition = ""

                ' For a non-default period the suffix is appended and the whole string
                ' lower-cased, so " MACD > 0 " with Period "Week" becomes "macd > 0 (period :
                ' week)" and matches a cell "MACD > 0 (Period : Week)".
                If oCondition.Period <> "" AndAlso oCondition.Period <> "Day" Then
                    tmpCondition = oCondition.Condition.ToLower.Trim & " (Period : " & oCondition.Period & ")"
                    ' Empty cells are skipped rather than compared.
                    If row.Cells(1).Value <> "" Then
                        If row.Cells(1).Value.ToString.ToLower.Trim = tmpCondition.ToLower Then
                            bFound = enumResult.True
                            Exit For
                        End If
                    End If

                Else
                    ' Default-period conditions are stored in the grid without a suffix, so only
                    ' the bare condition text is compared.
                    If row.Cells(1).Value <> "" Then
                        If row.Cells(1).Value.ToString.ToLower.Trim = oCondition.Condition.ToLower.Trim Then
                            bFound = enumResult.True
                            Exit For
                        End If
                    End If
                End If

                index += 1
            Next

            ' While editing, matching the very row being edited is not a duplicate; its position
            ' is found through oEditCondition.lvitem and compared with the matched index.
            If Not oEditCondition Is Nothing AndAlso bFound = enumResult.True Then
                rowEditIndex = dgvConditions.Rows.IndexOf(oEditCondition.lvitem)
                If rowEditIndex = index Then
                    bFound = enumResult.None
                End If
            End If

        Catch ex As Exception
        End Try

        ' Exceptions above are swallowed, so bFound keeps whatever value it had reached. In edit
        ' mode the edited row is selected; otherwise the matched row is.
        If bFound = enumResult.True Then
            If oEditCondition Is Nothing Then
                dgvConditions.Rows.Item(index).Selected = True
            Else
                dgvConditions.Rows.Item(rowEditIndex).Selected = True
            End If

        End If
        Return bFound
    End Function
    ''' <summary>
    ''' Keeps RefTotalScan.SaveCriteria as the selected criteria's text only while the grid and the
    ''' filter combos still match it exactly; any mismatch, missing selection or exception sets it
    ''' to "Select Criteria" and returns at once. The criteria's Conditions string holds
    ''' "|"-separated entries of "enabled;condition", e.g. "True;RSI(14) &gt; 70|False;MACD &gt; 0"
    ''' is two entries.
    ''' </summary>
    Private Sub CheckIsSelectedCriteria()
        Try

            If Not cmbDefaultCriteria.SelectedItem Is Nothing Then
                If TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria Then

                    Dim oCriteria As clsCriteria = Nothing
                    Dim oRow As DataGridViewRow = Nothing
                    Dim tmpCriteria As String = ""
                    Dim oCurCondition As clsCondition = Nothing
                    Dim tmpCurCondition() As String = Nothing
                    Dim tmpChangeCondition() As String = Nothing
                    Dim CurCondition As String = ""
                    Dim ChangeCondition As String = ""
                    Dim CurEnable As Boolean = False
                    Dim ChangeEnable As Boolean = False

                    oCriteria = cmbDefaultCriteria.SelectedItem
                    tmpCriteria = oCriteria.Conditions
                    tmpCurCondition = Split(tmpCriteria, "|", -1, CompareMethod.Text)

                    ' Set optimistically to the current text; every mismatch path below overwrites
                    ' it and exits.
                    RefTotalScan.SaveCriteria = cmbDefaultCriteria.Text

                    ' The entry count must equal the grid row count; with the two-entry example
                    ' above, a grid of three rows fails at once.
                    If tmpCurCondition.Length = dgvConditions.Rows.Count Then
                        For i As Integer = 0 To dgvConditions.Rows.Count - 1
                            oRow = dgvConditions.Rows(i)

                            ' Rows without a Tag are skipped, though they still count toward the
                            ' row total checked above.
                            If Not oRow.Tag Is Nothing Then
                                oCurCondition = oRow.Tag
                                ' Entry i is paired with row i, so order matters. CBool requires
                                ' the first part to be a Boolean string such as "True"; anything
                                ' else throws and the catch resets the selection.
                                tmpChangeCondition = Split(tmpCurCondition(i), ";", -1, CompareMethod.Text)
                                ChangeEnable = CBool(tmpChangeCondition(0))

                                CurEnable = oCurCondition.Active

                                ' Both the grid text and the stored text go through the same ";"
                                ' prefix, trailing space, ReplaceIndicatorToNew, semicolon removal
                                ' and trim, so the two are compared in one normalized form.
                                CurCondition = ReplaceIndicatorToNew(";" & oCurCondition.Condition.Trim & " ").ToString.Replace(";", "").Trim
                                ChangeCondition = ReplaceIndicatorToNew(";" & tmpChangeCondition(1).Trim & " ").ToString.Replace(";", "").Trim

                                'check enable
                                If CurCondition <> ChangeCondition OrElse CurEnable <> ChangeEnable Then
                                    RefTotalScan.SaveCriteria = "Select Criteria"
                                    Exit Sub
                                End If
                            End If
                        Next

                    Else    'no match conditions between criteria and grid condition
                        RefTotalScan.SaveCriteria = "Select Criteria"
                        Exit Sub
                    End If

                    ' Once every row matches, the filters are checked. Symbol type is always
                    ' compared; Industry, Sector and Period are compared only when the criteria
                    ' stores a non-empty value, so an empty one accepts any selection.
                    If RefTotalScan.SaveCriteria <> "Select Criteria" Then
                        'check symbol type
                        Dim ocriteriaSymbolType As enumSymbolType = oCriteria.SymbolType
                        ' The combo text and the current favorite are turned into an
                        ' enumSymbolType by GetSymbolType before being compared with the stored
                        ' type.
                        If ocriteriaSymbolType <> GetSymbolType(CStr(cmbSymbolType.SelectedItem), RefTotalScan.CurMyFavorite) Then
                            RefTotalScan.SaveCriteria = "Select Criteria"
                            Exit Sub
                        End If

                        'check industry
                        If oCriteria.Industry <> "" Then
                            If oCriteria.Industry <> cmbIndustry.SelectedItem Then
                                RefTotalScan.SaveCriteria = "Select Criteria"
                                Exit Sub
                            End If
                        End If

                        'check sector
                        If oCriteria.Sector <> "" Then
                            If oCriteria.Sector <> cmbSector.SelectedItem Then
                                RefTotalScan.SaveCriteria = "Select Criteria"
                                Exit Sub
                            End If
                        End If

                        'check period
                        If oCriteria.Period <> "" Then
                            If oCriteria.Period <> cmbPeriod.SelectedItem Then
                                RefTotalScan.SaveCriteria = "Select Criteria"
                                Exit Sub
                            End If
                        End If
                    End If

                    oCriteria = Nothing
                    oRow = Nothing
                    oCurCondition = Nothing
                    tmpCurCondition = Nothing
                    tmpChangeCondition = Nothing
                Else
                    RefTotalScan.SaveCriteria = "Select Criteria"
                    Exit Sub
                End If
            Else
                RefTotalScan.SaveCriteria = "Select Criteria"
                Exit Sub
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
            ' The reset is guarded because RefTotalScan itself may be the cause of the exception.
            If RefTotalScan IsNot Nothing Then RefTotalScan.SaveCriteria = "Select Criteria"
        End Try
    End Sub
    ''' <summary>
    ''' Returns the entry controls to their first items and clears both value boxes. bDefault is
    ''' raised for the whole reset and cleared in Finally, so it never stays True even when an
    ''' assignment throws.
    ''' </summary>
    Private Sub SetDefaultControl()
        Try
            bDefault = True

            If cmbIndicatorTech.Items.Count > 0 Then
                cmbIndicatorTech.SelectedIndex = 0
            End If

            If cmbIndicatorFund.Items.Count > 0 Then
                cmbIndicatorFund.SelectedIndex = 0
            End If

            If cmbIndicatorVal.Items.Count > 0 Then
                cmbIndicatorVal.SelectedIndex = 0
            End If

            cmbOperatorTech.SelectedIndex = 0
            cmbOperatorFund.SelectedIndex = 0
            cmbOperatorVal.SelectedIndex = 0

            ' The criteria, symbol type, sector and industry combos are reset only once bLoaded is
            ' set.
            If bLoaded Then
                cmbDefaultCriteria.SelectedIndex = 0

                cmbSymbolType.SelectedIndex = 0

                cmbSector.SelectedIndex = 0
                cmbIndustry.SelectedIndex = 0
            End If

            cmbPeriod.SelectedIndex = 0
            cmbPeriod2.SelectedIndex = 0
            ' cmbPeriod2 starts disabled; CheckDisableIndicatorPeriods re-enables it for technical
            ' selections.
            cmbPeriod2.Enabled = False

            If cmbComparison.Items.Count > 0 Then
                cmbComparison.SelectedIndex = 0
            End If

            If cmbIndicatorPricePattern.Items.Count > 0 Then
                cmbIndicatorPricePattern.SelectedIndex = 0
            End If

            txtValue1.Text = ""
            txtValue2.Text = ""

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            bDefault = False
        End Try
    End Sub
    ''' <summary>
    ''' Enables the second period combo only when the chosen display-period configuration is
    ''' TECHNICAL, and disables it for any other type. With no selection it leaves the combo as it
    ''' is.
    ''' </summary>
    Private Sub CheckDisableIndicatorPeriods()
        Try
            If Not cmbIndicatorDisplayPeriods3.SelectedItem Is Nothing Then
                Dim oConfig As clsConfiguration
                oConfig = cmbIndicatorDisplayPeriods3.SelectedItem

                If oConfig.Type = enumConditionType.TECHNICAL Then
                    cmbPeriod2.Enabled = True
                Else
                    cmbPeriod2.Enabled = False
                End If

                oConfig = Nothing
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the period list for the indicator chosen in cmbValueVal: one item per configured
    ''' period, or, when the indicator has no periods, the single configuration looked up by its
    ''' Name. The combo is left enabled, list-only and tagged True whether or not anything was
    ''' selected.
    ''' </summary>
    Private Sub InitialDisplayIndicatorPeriodsValue3()
        Try
            Dim oDisplay As clsDisplayIndicator = Nothing

            cmbIndicatorDisplayPeriods3.Text = ""
            cmbIndicatorDisplayPeriods3.Items.Clear()


            If Not cmbValueVal.SelectedItem Is Nothing AndAlso TypeOf cmbValueVal.SelectedItem Is clsDisplayIndicator Then
                oDisplay = cmbValueVal.SelectedItem
                Dim tmpConfig As clsConfiguration = Nothing

                If oDisplay.Periods.Count > 0 Then
                    For Each ocon As clsConfiguration In oDisplay.Periods.Values
                        cmbIndicatorDisplayPeriods3.Items.Add(ocon)
                        If ocon.Type = enumConditionType.TECHNICAL Then
                            tmpConfig = ocon
                        End If
                    Next
                Else
                    'has no period
                    tmpConfig = RefTotalScan.oConfigurations.Configurations.Item(oDisplay.Name)
                    cmbIndicatorDisplayPeriods3.Items.Add(tmpConfig)
                    If tmpConfig.Type = enumConditionType.TECHNICAL Then

                    End If
                End If

                cmbIndicatorDisplayPeriods3.DropDownStyle = ComboBoxStyle.DropDownList

            Else
                cmbIndicatorDisplayPeriods3.DropDownStyle = ComboBoxStyle.DropDownList
            End If

            cmbIndicatorDisplayPeriods3.Enabled = True
            cmbIndicatorDisplayPeriods3.BackColor = txtEnabled.BackColor
            cmbIndicatorDisplayPeriods3.Tag = True

            If cmbIndicatorDisplayPeriods3.Items.Count > 0 Then
                cmbIndicatorDisplayPeriods3.SelectedIndex = 0

            End If

            oDisplay = Nothing

            ' With zero or one period there is nothing to choose, so focus returns to the
            ' indicator combo.
            If cmbIndicatorDisplayPeriods3.Items.Count <= 1 Then
                cmbValueVal.Focus()
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Technical counterpart of the loader above, fed from cmbValueTech. Without a selected
    ''' indicator the combo becomes Simple style, an editable text box, instead of a list. It is
    ''' enabled only while cmbValueTech is enabled.
    ''' </summary>
    Private Sub InitialDisplayIndicatorPeriodsValue()
        Try
            Dim oDisplay As clsDisplayIndicator = Nothing

            cmbIndicatorTechnicalPeriods2.Text = ""
            cmbIndicatorTechnicalPeriods2.Items.Clear()

            If Not cmbValueTech.SelectedItem Is Nothing AndAlso TypeOf cmbValueTech.SelectedItem Is clsDisplayIndicator Then
                oDisplay = cmbValueTech.SelectedItem
                Dim oConfig As clsConfiguration = Nothing

                If oDisplay.Periods.Count > 0 Then
                    For Each ocon As clsConfiguration In oDisplay.Periods.Values
                        cmbIndicatorTechnicalPeriods2.Items.Add(ocon)
                    Next
                Else
                    'has no period
                    oConfig = RefTotalScan.oConfigurations.Configurations.Item(oDisplay.Name)
                    cmbIndicatorTechnicalPeriods2.Items.Add(oConfig)
                End If

                cmbIndicatorTechnicalPeriods2.DropDownStyle = ComboBoxStyle.DropDownList
            Else
                cmbIndicatorTechnicalPeriods2.DropDownStyle = ComboBoxStyle.Simple
            End If


            If cmbIndicatorTechnicalPeriods2.Items.Count > 0 Then
                cmbIndicatorTechnicalPeriods2.SelectedIndex = 0
            End If

            oDisplay = Nothing

            If cmbValueTech.Enabled Then
                cmbIndicatorTechnicalPeriods2.Enabled = True
                cmbIndicatorTechnicalPeriods2.BackColor = txtEnabled.BackColor
            End If

            cmbIndicatorTechnicalPeriods2.Focus()

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds to the compare-field combo each sub-field of oConfig that also exists in the global
    ''' configuration set; unknown keys are skipped and items already listed are not repeated. The
    ''' combo is not cleared here; InitialDisplayFundamentalCompareValue clears it first.
    ''' </summary>
    Private Sub InitialFundamentalValue(ByVal oConfig As clsConfiguration)
        Try
            Dim oLoadConfig As clsConfiguration = Nothing
            For Each fieldname As String In oConfig.Configurations.Keys
                If RefTotalScan.oConfigurations.Configurations.ContainsKey(fieldname) Then
                    oLoadConfig = RefTotalScan.oConfigurations.Configurations.Item(fieldname)
                    If Not cmbFieldsFundamentalCompareValue.Items.Contains(oLoadConfig) Then
                        cmbFieldsFundamentalCompareValue.Items.Add(oLoadConfig)
                    End If
                End If
            Next
            oLoadConfig = Nothing

            If cmbFieldsFundamentalCompareValue.Items.Count > 0 Then
                cmbFieldsFundamentalCompareValue.SelectedIndex = 0
            End If

            ' When no sub-field resolves, the form falls back to value mode and disables the field
            ' option, so the user cannot pick from an empty list.
            If cmbFieldsFundamentalCompareValue.Items.Count <= 0 Then
                rdbValueFund.Checked = True
                rdbFieldsFund.Checked = False
                rdbValueFund.Enabled = True
                rdbFieldsFund.Enabled = False
            End If

            cmbFieldsFundamentalCompareValue.Focus()

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the chosen fundamental value: with sub-fields it switches to field comparison and
    ''' loads them; without them it switches to value comparison, updates the operator controls and
    ''' moves focus to the first value box.
    ''' </summary>
    Private Sub InitialDisplayFundamentalCompareValue()
        Try
            cmbFieldsFundamentalCompareValue.Items.Clear()

            Dim oConfig As clsConfiguration = cmbFundamentalValue.SelectedItem
            If Not oConfig Is Nothing Then
                If oConfig.Configurations.Count > 0 Then
                    'have sub fields (Last/High/Low/Open and etc)
                    rdbValueFund.Checked = False
                    rdbFieldsFund.Checked = True
                    rdbFieldsFund.Enabled = True
                    rdbValueFund.Enabled = True

                    InitialFundamentalValue(oConfig)
                Else
                    'no sub field
                    rdbValueFund.Checked = True
                    rdbFieldsFund.Checked = False
                    rdbValueFund.Enabled = True
                    rdbFieldsFund.Enabled = False

                    SetOperatorChange()

                    txtValue1.Focus()
                End If
            End If

            oConfig = Nothing

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the patterns of the selected price-pattern display. The count of ListOfPatterns gates
    ''' the loop, while the items come from the values of dictListOfPatterns. The first item is
    ''' selected when any exist.
    ''' </summary>
    Private Sub InitialDisplayPricePatternValue()
        Try
            Dim oDisplay As clsPricePatternDisplay = cmbIndicatorPricePattern.SelectedItem

            cmbPatternValue.Items.Clear()
            If Not oDisplay Is Nothing Then
                If oDisplay.ListOfPatterns.Count > 0 Then
                    For Each config As clsConfiguration In oDisplay.dictListOfPatterns.Values
                        cmbPatternValue.Items.Add(config)
                    Next
                End If
            End If

            If cmbPatternValue.Items.Count > 0 Then
                cmbPatternValue.SelectedIndex = 0
            End If

            oDisplay = Nothing

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern as the price-pattern loader, fed from the valuation indicator combo into
    ''' cmbValuationValue.
    ''' </summary>
    Private Sub InitialDisplayValuationValue()
        Try
            Dim oDisplay As clsPricePatternDisplay = cmbIndicatorVal.SelectedItem

            cmbValuationValue.Items.Clear()
            If Not oDisplay Is Nothing Then
                If oDisplay.ListOfPatterns.Count > 0 Then
                    For Each config As clsConfiguration In oDisplay.dictListOfPatterns.Values
                        cmbValuationValue.Items.Add(config)
                    Next
                End If
            End If

            oDisplay = Nothing

            If cmbValuationValue.Items.Count > 0 Then
                cmbValuationValue.SelectedIndex = 0
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern, filling cmbFundamentalValue, whose selection
    ''' InitialDisplayFundamentalCompareValue then reads.
    ''' </summary>
    Private Sub InitialDisplayFundamentalValue()
        Try
            Dim oDisplay As clsPricePatternDisplay = cmbIndicatorFund.SelectedItem

            cmbFundamentalValue.Items.Clear()

            If Not oDisplay Is Nothing Then
                If oDisplay.ListOfPatterns.Count > 0 Then
                    For Each config As clsConfiguration In oDisplay.dictListOfPatterns.Values
                        cmbFundamentalValue.Items.Add(config)
                    Next
                End If
            End If

            oDisplay = Nothing

            If cmbFundamentalValue.Items.Count > 0 Then
                cmbFundamentalValue.SelectedIndex = 0
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern, fed from cmbComparison into cmbAnalysisValue.
    ''' </summary>
    Private Sub InitialDisplayAnalysisValue()
        Try
            Dim oDisplay As clsPricePatternDisplay = cmbComparison.SelectedItem

            cmbAnalysisValue.Items.Clear()
            If Not oDisplay Is Nothing Then
                If oDisplay.ListOfPatterns.Count > 0 Then
                    For Each config As clsConfiguration In oDisplay.dictListOfPatterns.Values
                        cmbAnalysisValue.Items.Add(config)
                    Next
                End If
            End If

            oDisplay = Nothing

            If cmbAnalysisValue.Items.Count > 0 Then
                cmbAnalysisValue.SelectedIndex = 0
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Lists the periods of the selected technical indicator. oDisplay is read outside the Try, but
    ''' it is first dereferenced inside, so an empty selection throws there and is only logged.
    ''' </summary>
    Private Sub InitialDisplayIndicatorPeriods()
        Dim oDisplay As clsDisplayIndicator = cmbIndicatorTech.SelectedItem

        Try
            cmbIndicatorTechnicalPeriods1.Items.Clear()
            Dim oConfiguration As clsConfiguration
            oConfiguration = Nothing
            If oDisplay.Periods.Count > 0 Then
                'display follow config.ini
                For Each config As clsConfiguration In oDisplay.Periods.Values
                    cmbIndicatorTechnicalPeriods1.Items.Add(config)
                Next
            Else
                'display follow additional config and display indicator feature no display follow config.ini
                oConfiguration = RefTotalScan.oConfigurations.Configurations.Item(oDisplay.Name)
                cmbIndicatorTechnicalPeriods1.Items.Add(oConfiguration)
            End If

            If cmbIndicatorTechnicalPeriods1.Items.Count > 0 Then
                cmbIndicatorTechnicalPeriods1.SelectedIndex = 0
            End If

            ' oConfiguration is set only in the no-period branch, so the compare mode is switched
            ' only there: VALUEONLY selects the value option and enables its text box, any other
            ' mode selects the indicator option and greys it out.
            If Not oConfiguration Is Nothing Then
                If oConfiguration.Mode = enumCompareMode.VALUEONLY Then

                    rdbIndicator1.Checked = False
                    rdbValue1.Checked = True
                    txtValueIndicator.Enabled = True
                    txtValueIndicator.BackColor = txtEnabled.BackColor
                Else
                    rdbIndicator1.Checked = True
                    rdbValue1.Checked = False
                    txtValueIndicator.Enabled = False
                    txtValueIndicator.BackColor = txtDisabled.BackColor
                End If
            End If


            oConfiguration = Nothing
            oDisplay = Nothing

            cmbIndicatorTechnicalPeriods2.Focus()

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Groups configurations into dictRet by field name, so the caller's list gains new entries or
    ''' new periods. "SMA(20)" splits into field "SMA" and period "20"; "MA(X)" gives "X", which is
    ''' not numeric, so the period key becomes "(X)". A period already present keeps its first
    ''' configuration.
    ''' </summary>
    Private Sub InitialIndicatorCompareValue(ByRef dictRet As SortedList(Of String, clsDisplayIndicator), _
                                             ByVal oConfiguration As clsConfiguration)
        Try
            Dim oConfig As clsConfiguration = oConfiguration

            ' Only a Display containing both "(" and ")" is split. Anything else becomes an entry
            ' with no periods, whose Name comes from oConfig.Name; the period loaders handle that
            ' case by looking up the configuration by Name.
            If InStr(oConfig.Display, "(", CompareMethod.Text) > 0 AndAlso InStr(oConfig.Display, ")", CompareMethod.Text) > 0 Then
                'condition followed config.ini file
                Dim tmpConditions() As String = Split(oConfig.Display, "(", -1, CompareMethod.Text)
                Dim tmpFieldName As String = tmpConditions(0)

                Dim TmpPeriod As String = tmpConditions(1)
                ' The number is the text between the first "(" and the first ")", e.g. "20" from
                ' "20)".
                Dim tmpNumberValue As String = TmpPeriod.Substring(0, TmpPeriod.IndexOf(")"))

                'check if the period is number
                If Not IsNumeric(tmpNumberValue) Then
                    'period is special field -> X...use complete field name
                    TmpPeriod = "(" & TmpPeriod
                Else
                    TmpPeriod = tmpNumberValue
                End If

                If Not dictRet.ContainsKey(tmpFieldName) Then
                    'add new display indicator in list
                    Dim oDisplay As New clsDisplayIndicator
                    oDisplay.DisplayName = tmpFieldName

                    oDisplay.Periods.Add(TmpPeriod, oConfiguration)
                    oDisplay.DisplayFullName = RefTotalScan.GetIndicatorFullName(tmpFieldName)
                    ' For parenthesized displays, Name is the field name rather than oConfig.Name.
                    oDisplay.Name = tmpFieldName

                    dictRet.Add(tmpFieldName, oDisplay)
                Else
                    'display indicator was exist
                    If Not dictRet.Item(tmpFieldName).Periods.ContainsKey(TmpPeriod) Then
                        dictRet.Item(tmpFieldName).Periods.Add(TmpPeriod, oConfiguration)
                    End If
                End If

            Else
                'name of condition = display name config.ini
                If Not dictRet.ContainsKey(oConfig.Display) Then
                    'add new display indicator in list
                    dictRet.Add(oConfig.Display, New clsDisplayIndicator)
                    dictRet.Item(oConfig.Display).DisplayName = oConfig.Display
                    dictRet.Item(oConfig.Display).Name = oConfig.Name

                    dictRet.Item(oConfig.Display).DisplayFullName = RefTotalScan.GetIndicatorFullName(oConfig.Display)
                End If
            End If

            oConfig = Nothing
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

End Class
