' Keeps the condition editor's dependent drop-downs in step with what the user has picked, and
' tells whether the grid still matches a saved preset. Each Initial* method reads the current
' selection of one combo box, clears the combo that depends on it and refills it. The new items
' come from the selected item's own collections or, when those are empty, from the shared
' configuration table in RefTotalScan.oConfigurations; the first entry is then selected. The
' technical chain runs in order: InitialDisplayIndicatorPeriods fills
' cmbIndicatorTechnicalPeriods1, whose selection InitialIndicatorFullNameValue and
' InitialIndicatorTech then read to build the compare-indicator and period lists.
' CheckIsSelectedCriteria compares the grid rows and filter combos with the chosen preset and
' writes either the preset name or "Select Criteria" into RefTotalScan.SaveCriteria, while the
' bDefault and doFlag fields hold set values during selection changes made in code.
Partial Public Class frmConditionSettingCloud
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets RefTotalScan.SaveCriteria to the preset name only when the selected preset agrees with
    ''' the grid and the filter combos; any difference gives "Select Criteria". The preset's
    ''' Conditions string holds one "|"-separated entry per grid row, and each entry is
    ''' "active;condition". For example "True;A &gt; 5|False;B &lt; 3" matches only a two-row grid
    ''' whose first row is active with condition A &gt; 5 and whose second is inactive with B &lt;
    ''' 3.
    ''' </summary>
    Private Sub CheckIsSelectedCriteria()
        Dim sRetCriteria() As String
        Dim arrSelectedCriteria() As String
        Dim bSelectedActive As Boolean
        Dim bSelectedCriteriaActive As Boolean
        Dim row As DataGridViewRow
        Dim oCon As clsCondition
        Dim oCriteria As clsCriteria
        Dim sSelectedCondition As String
        Dim sRetSelectedCondition As String
        Dim sConditions As String
        Dim Index As Integer

        Try
            ' With no preset selected, or a selected item of another class, the Else branch below
            ' gives "Select Criteria" at once.
            If Me.cmbDefaultCriteria.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbDefaultCriteria.SelectedItem Is clsCriteria Then
                oCriteria = CType(Me.cmbDefaultCriteria.SelectedItem, clsCriteria)
                sConditions = oCriteria.Conditions
                sRetCriteria = Split(sConditions, "|", -1, CompareMethod.Text)
                ' The preset name is assumed to match first, and every later check can only reset
                ' it. An exception partway through is logged and resets it to "Select Criteria".
                Me.RefTotalScan.SaveCriteria = Me.cmbDefaultCriteria.Text

                ' Rows and entries are paired by position, so a count mismatch rules out a match
                ' before any row is compared, and the order of the grid rows matters as well as
                ' their content.
                If sRetCriteria.Length = dgvConditions.Rows.Count Then
                    For Index = 0 To Me.dgvConditions.Rows.Count - 1
                        row = Me.dgvConditions.Rows(Index)

                        ' A row without a Tag still counts toward the length check above, but it
                        ' is not compared, so its paired entry is never read.
                        If row.Tag IsNot Nothing Then
                            oCon = CType(row.Tag, clsCondition)

                            'Active Check, Condition Check
                            arrSelectedCriteria = Split(sRetCriteria(Index), ";", -1, CompareMethod.Text)
                            ' CBool throws on a first field that is not a boolean. The Catch below
                            ' then logs it and sets SaveCriteria to "Select Criteria".
                            bSelectedCriteriaActive = CBool(arrSelectedCriteria(0))

                            bSelectedActive = oCon.Active

                            ' Both conditions go through the same steps: a ";" prefix and trailing
                            ' space are added, ReplaceIndicatorToNew is applied, then every ";" is
                            ' removed and the result trimmed. A grid condition and a stored one
                            ' therefore compare equal when they differ only in surrounding spaces
                            ' or in what that helper rewrites.
                            sSelectedCondition = ReplaceIndicatorToNew(";" & oCon.Condition.Trim & " ").ToString.Replace(";", "").Trim
                            sRetSelectedCondition = ReplaceIndicatorToNew(";" & arrSelectedCriteria(1).Trim & " ").ToString.Replace(";", "").Trim

                            ' The first row that differs in either condition text or active flag
                            ' decides the result, and later rows are not examined.
                            If sSelectedCondition <> sRetSelectedCondition OrElse bSelectedActive <> bSelectedCriteriaActive Then
                                Me.RefTotalScan.SaveCriteria = "Select Criteria"
                                Exit Sub
                            End If

                        End If
                    Next
                Else
                    Me.RefTotalScan.SaveCriteria = "Select Criteria"
                    Exit Sub
                End If

                ' Reaching here means every tagged row matched, so SaveCriteria still holds the
                ' preset name. The symbol type is checked next; on a mismatch GoTo LineExit skips
                ' the industry, sector and period checks because the result is already settled.
                If Not Me.RefTotalScan.SaveCriteria = "Select Criteria" Then
                    'Check SymbolType
                    If Not oCriteria.SymbolType = GetSymbolType(cmbSymbolType.SelectedItem, Me.RefTotalScan.CurMyFavorite) Then
                        Me.RefTotalScan.SaveCriteria = "Select Criteria"
                        GoTo LineExit
                    End If
                End If

                'Check Industry
                If Not oCriteria.Industry = "" AndAlso oCriteria.Industry <> Me.cmbIndustry.SelectedItem Then
                    ' An empty Industry, Sector or Period in the preset places no constraint on
                    ' that combo. Only a non-empty value that differs from the current selection
                    ' resets the result, and the ElseIf chain stops at the first such difference.
                    Me.RefTotalScan.SaveCriteria = "Select Criteria"
                ElseIf Not oCriteria.Sector = "" AndAlso oCriteria.Sector <> Me.cmbSector.SelectedItem Then
                    Me.RefTotalScan.SaveCriteria = "Select Criteria"
                    'Check Period
                ElseIf Not oCriteria.Period = "" AndAlso oCriteria.Period <> Me.cmbPeriod.SelectedItem Then
                    Me.RefTotalScan.SaveCriteria = "Select Criteria"
                End If

' LineExit is reached both by falling through and by the GoTo above, while the Exit Sub paths skip
' it; the Nothing assignments only drop local references.
LineExit:
                oCriteria = Nothing
                row = Nothing
                oCon = Nothing
                sRetCriteria = Nothing
                arrSelectedCriteria = Nothing
            Else
                Me.RefTotalScan.SaveCriteria = "Select Criteria"
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
            ' The IsNot Nothing test keeps the reset itself from throwing inside the Catch when
            ' RefTotalScan is not set.
            If Me.RefTotalScan IsNot Nothing Then Me.RefTotalScan.SaveCriteria = "Select Criteria"
        End Try
    End Sub

    ''' <summary>
    ''' Returns the editor's combo boxes to their first entries and empties both value text boxes.
    ''' bDefault stays True for the whole run, and a SelectedIndex assignment that changes the index
    ''' raises that combo's SelectedIndexChanged event synchronously, so handlers running meanwhile
    ''' see bDefault as True.
    ''' </summary>
    Private Sub SetDefaultControl()
        Try
            Me.bDefault = True

            'Selected Default value at index = 0
            If Me.cmbIndicatorTech.Items.Count > 0 Then Me.cmbIndicatorTech.SelectedIndex = 0
            If Me.cmbIndicatorFund.Items.Count > 0 Then Me.cmbIndicatorFund.SelectedIndex = 0
            If Me.cmbIndicatorVal.Items.Count > 0 Then Me.cmbIndicatorVal.SelectedIndex = 0

            Me.cmbOperatorTech.SelectedIndex = 0
            Me.cmbOperatorFund.SelectedIndex = 0
            Me.cmbOperatorVal.SelectedIndex = 0

            ' The preset, symbol type, sector and industry combos are reset only once bLoaded is
            ' True; before that they keep their current selection.
            If Me.bLoaded Then
                Me.cmbDefaultCriteria.SelectedIndex = 0
                Me.cmbSymbolType.SelectedIndex = 0
                Me.cmbSector.SelectedIndex = 0
                Me.cmbIndustry.SelectedIndex = 0
            End If

            Me.cmbPeriod.SelectedIndex = 0
            Me.cmbPeriod2.SelectedIndex = 0
            ' cmbPeriod2 starts disabled here, and CheckDisableIndicatorPeriods enables it again
            ' when a technical entry is chosen in cmbIndicatorDisplayPeriods3.
            Me.cmbPeriod2.Enabled = False

            If Me.cmbComparison.Items.Count > 0 Then Me.cmbComparison.SelectedIndex = 0
            If Me.cmbIndicatorPricePattern.Items.Count > 0 Then Me.cmbIndicatorPricePattern.SelectedIndex = 0

            Me.txtValue1.Text = ""
            Me.txtValue2.Text = ""

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            ' Clearing bDefault in Finally returns it to False even when one of the resets above
            ' throws.
            Me.bDefault = False
        End Try
    End Sub

    ''' <summary>
    ''' Enables cmbPeriod2 only while the entry selected in cmbIndicatorDisplayPeriods3 is of type
    ''' TECHNICAL, and disables it for any other type. With nothing selected, the current Enabled
    ''' state is left unchanged.
    ''' </summary>
    Private Sub CheckDisableIndicatorPeriods()
        Try
            If Not Me.cmbIndicatorDisplayPeriods3.SelectedItem Is Nothing Then
                Dim oIndicatorPeriods3 As clsConfiguration = CType(Me.cmbIndicatorDisplayPeriods3.SelectedItem, clsConfiguration)

                If oIndicatorPeriods3.Type = enumConditionType.TECHNICAL Then
                    Me.cmbPeriod2.Enabled = True
                Else
                    Me.cmbPeriod2.Enabled = False
                End If
                oIndicatorPeriods3 = Nothing
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds cmbIndicatorDisplayPeriods3 from the indicator chosen in cmbValueVal. It uses the
    ''' indicator's Periods entries when it has any, otherwise the single shared configuration
    ''' stored under the indicator's Name. The combo is set to DropDownList and enabled on both
    ''' paths, so with no indicator selected it ends up enabled but empty.
    ''' </summary>
    Private Sub InitialDisplayIndicatorPeriodsValue3()
        Try

            Dim oIndicator As clsDisplayIndicator = Nothing
            Me.cmbIndicatorDisplayPeriods3.Text = ""
            Me.cmbIndicatorDisplayPeriods3.Items.Clear()

            If Me.cmbValueVal.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbValueVal.SelectedItem Is clsDisplayIndicator Then
                oIndicator = CType(Me.cmbValueVal.SelectedItem, clsDisplayIndicator)
                Dim oIndicatorDisplayTechnicalDefault As clsConfiguration
                If oIndicator.Periods.Count > 0 Then
                    For Each oEach As clsConfiguration In oIndicator.Periods.Values
                        Me.cmbIndicatorDisplayPeriods3.Items.Add(oEach)
                        If oEach.Type = enumConditionType.TECHNICAL Then oIndicatorDisplayTechnicalDefault = oEach
                    Next
                Else

                    ' Indicators without their own period list arrive here and are looked up in
                    ' the shared table by Name. These include the ones built in
                    ' InitialIndicatorCompareValue from a display name with no parentheses.
                    oIndicatorDisplayTechnicalDefault = Me.RefTotalScan.oConfigurations.Configurations(oIndicator.Name)
                    Me.cmbIndicatorDisplayPeriods3.Items.Add(oIndicatorDisplayTechnicalDefault)
                    If oIndicatorDisplayTechnicalDefault.Type = enumConditionType.TECHNICAL Then
                    End If
                End If
                Me.cmbIndicatorDisplayPeriods3.DropDownStyle = ComboBoxStyle.DropDownList
            Else
                Me.cmbIndicatorDisplayPeriods3.DropDownStyle = ComboBoxStyle.DropDownList
            End If
            Me.cmbIndicatorDisplayPeriods3.Enabled = True
            Me.cmbIndicatorDisplayPeriods3.BackColor = Me.txtEnabled.BackColor
            Me.cmbIndicatorDisplayPeriods3.Tag = True

            If Me.cmbIndicatorDisplayPeriods3.Items.Count > 0 Then Me.cmbIndicatorDisplayPeriods3.SelectedIndex = 0
            oIndicator = Nothing
            ' With more than one period to choose from, focus stays where it is so one can be
            ' picked; with zero or one entry, focus returns to cmbValueVal.
            If Me.cmbIndicatorDisplayPeriods3.Items.Count > 1 Then Exit Sub
            Me.cmbValueVal.Focus()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds cmbIndicatorTechnicalPeriods2 from the indicator chosen in cmbValueTech, using the
    ''' same Periods-or-shared-configuration rule as InitialDisplayIndicatorPeriodsValue3.
    ''' </summary>
    Private Sub InitialDisplayIndicatorPeriodsValue()
        Try
            Dim oIndicator As clsDisplayIndicator = Nothing
            Me.cmbIndicatorTechnicalPeriods2.Text = ""
            Me.cmbIndicatorTechnicalPeriods2.Items.Clear()

            If Me.cmbValueTech.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbValueTech.SelectedItem Is clsDisplayIndicator Then

                oIndicator = CType(Me.cmbValueTech.SelectedItem, clsDisplayIndicator)

                Dim oIndicatorDisplayTechnicalDefault As clsConfiguration

                If oIndicator.Periods.Count > 0 Then
                    For Each oEach As clsConfiguration In oIndicator.Periods.Values
                        Me.cmbIndicatorTechnicalPeriods2.Items.Add(oEach)
                    Next
                Else
                    oIndicatorDisplayTechnicalDefault = Me.RefTotalScan.oConfigurations.Configurations(oIndicator.Name)
                    Me.cmbIndicatorTechnicalPeriods2.Items.Add(oIndicatorDisplayTechnicalDefault)
                End If
                Me.cmbIndicatorTechnicalPeriods2.DropDownStyle = ComboBoxStyle.DropDownList
            Else
                ' With no indicator selected the combo switches to Simple style, which accepts
                ' typed text; selecting an indicator switches it back to DropDownList.
                Me.cmbIndicatorTechnicalPeriods2.DropDownStyle = ComboBoxStyle.Simple
            End If

            If Me.cmbIndicatorTechnicalPeriods2.Items.Count > 0 Then
                Me.cmbIndicatorTechnicalPeriods2.SelectedIndex = 0
            End If

            oIndicator = Nothing

            ' The periods combo is enabled only when cmbValueTech itself is enabled. Otherwise its
            ' Enabled state and colour are left as they were, for example as
            ' InitialIndicatorFullNameValue sets them for VALUEONLY mode.
            If Me.cmbValueTech.Enabled Then
                Me.cmbIndicatorTechnicalPeriods2.Enabled = True
                Me.cmbIndicatorTechnicalPeriods2.BackColor = Me.txtEnabled.BackColor
            End If
            Me.cmbIndicatorTechnicalPeriods2.Focus()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds to cmbFieldsFundamentalCompareValue the shared configuration for each key of
    ''' oConfig.Configurations. Keys with no shared entry are skipped, and Items.Contains keeps an
    ''' object from being listed twice. The combo is not cleared here;
    ''' InitialDisplayFundamentalCompareValue clears it before calling.
    ''' </summary>
    Private Sub InitialFundamentalValue(oConfig As clsConfiguration)
        Try

            Dim oConfiguration As clsConfiguration
            For Each key As String In oConfig.Configurations.Keys
                If Me.RefTotalScan.oConfigurations.Configurations.ContainsKey(key) Then
                    oConfiguration = Me.RefTotalScan.oConfigurations.Configurations(key)
                    If Not Me.cmbFieldsFundamentalCompareValue.Items.Contains(oConfiguration) Then Me.cmbFieldsFundamentalCompareValue.Items.Add(oConfiguration)
                End If
            Next
            oConfiguration = Nothing
            If Me.cmbFieldsFundamentalCompareValue.Items.Count > 0 Then Me.cmbFieldsFundamentalCompareValue.SelectedIndex = 0

            ' The caller has already switched to field comparison. If none of the keys resolved,
            ' this reverts to plain value comparison and disables the field option, since there is
            ' nothing to compare against.
            If Not Me.cmbFieldsFundamentalCompareValue.Items.Count > 0 Then
                Me.rdbValueFund.Checked = True
                Me.rdbFieldsFund.Checked = False
                Me.rdbValueFund.Enabled = True
                Me.rdbFieldsFund.Enabled = False
            End If
            Me.cmbFieldsFundamentalCompareValue.Focus()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses whether the selected fundamental is compared against another field or against a
    ''' typed value. A fundamental that lists related configurations gets field mode and a filled
    ''' compare list; one that lists none gets value mode, an operator refresh and focus in
    ''' txtValue1.
    ''' </summary>
    Private Sub InitialDisplayFundamentalCompareValue()
        Try
            Me.cmbFieldsFundamentalCompareValue.Items.Clear()
            ' SelectedItem is assigned straight to a clsConfiguration, so a selected item of
            ' another class throws at run time and is logged. An empty selection leaves the radio
            ' buttons unchanged.
            Dim oFundamental As clsConfiguration = Me.cmbFundamentalValue.SelectedItem

            If oFundamental IsNot Nothing Then
                If oFundamental.Configurations.Count > 0 Then
                    Me.rdbValueFund.Checked = False
                    Me.rdbFieldsFund.Checked = True
                    Me.rdbFieldsFund.Enabled = True
                    Me.rdbValueFund.Enabled = True
                    Me.InitialFundamentalValue(oFundamental)
                Else
                    Me.rdbValueFund.Checked = True
                    Me.rdbFieldsFund.Checked = False
                    Me.rdbValueFund.Enabled = True
                    Me.rdbFieldsFund.Enabled = False
                    Me.SetOperatorChange()
                    Me.txtValue1.Focus()
                End If
            End If

            oFundamental = Nothing

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills cmbPatternValue with the configurations of the pattern group chosen in
    ''' cmbIndicatorPricePattern. The list is emptied first, so an empty selection leaves it empty.
    ''' Entries are taken from dictListOfPatterns, but only when ListOfPatterns reports at least one
    ''' item.
    ''' </summary>
    Private Sub InitialDisplayPricePatternValue()
        Dim oDisplayPattern As clsPricePatternDisplay
        Dim oEach As clsConfiguration
        Try
            ' CType of an empty selection yields Nothing, which the test below handles; an item of
            ' another class throws InvalidCastException, which is logged.
            oDisplayPattern = CType(Me.cmbIndicatorPricePattern.SelectedItem, clsPricePatternDisplay)
            Me.cmbPatternValue.Items.Clear()

            If oDisplayPattern IsNot Nothing Then
                If oDisplayPattern.ListOfPatterns.Count > 0 Then
                    For Each oEach In oDisplayPattern.dictListOfPatterns.Values
                        Me.cmbPatternValue.Items.Add(oEach)
                    Next
                End If
                oEach = Nothing
            End If

            If Me.cmbPatternValue.Items.Count > 0 Then Me.cmbPatternValue.SelectedIndex = 0

            oDisplayPattern = Nothing

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps as InitialDisplayPricePatternValue, reading the group chosen in
    ''' cmbIndicatorVal and filling cmbValuationValue.
    ''' </summary>
    Private Sub InitialDisplayValuationValue()
        Dim oDisplayValuation As clsPricePatternDisplay
        Dim oEach As clsConfiguration
        Try
            oDisplayValuation = CType(Me.cmbIndicatorVal.SelectedItem, clsPricePatternDisplay)
            Me.cmbValuationValue.Items.Clear()

            If oDisplayValuation IsNot Nothing Then
                If oDisplayValuation.ListOfPatterns.Count > 0 Then
                    For Each oEach In oDisplayValuation.dictListOfPatterns.Values
                        Me.cmbValuationValue.Items.Add(oEach)
                    Next
                End If
                oEach = Nothing
            End If

            oDisplayValuation = Nothing

            If Me.cmbValuationValue.Items.Count > 0 Then Me.cmbValuationValue.SelectedIndex = 0

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps for the group chosen in cmbIndicatorFund, filling
    ''' cmbFundamentalValue, whose selected item InitialDisplayFundamentalCompareValue reads.
    ''' </summary>
    Private Sub InitialDisplayFundamentalValue()
        Dim oDisplayFundamental As clsPricePatternDisplay
        Dim oEach As clsConfiguration
        Try
            oDisplayFundamental = CType(Me.cmbIndicatorFund.SelectedItem, clsPricePatternDisplay)
            Me.cmbFundamentalValue.Items.Clear()

            If oDisplayFundamental IsNot Nothing Then
                If oDisplayFundamental.ListOfPatterns.Count > 0 Then
                    For Each oEach In oDisplayFundamental.dictListOfPatterns.Values
                        Me.cmbFundamentalValue.Items.Add(oEach)
                    Next
                End If
                oEach = Nothing
            End If

            oDisplayFundamental = Nothing

            If Me.cmbFundamentalValue.Items.Count > 0 Then Me.cmbFundamentalValue.SelectedIndex = 0
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same steps for the group chosen in cmbComparison, filling cmbAnalysisValue.
    ''' </summary>
    Private Sub InitialDisplayAnalysisValue()
        Dim oDisplayAnalysis As clsPricePatternDisplay
        Dim oEach As clsConfiguration
        Try
            oDisplayAnalysis = CType(Me.cmbComparison.SelectedItem, clsPricePatternDisplay)
            Me.cmbAnalysisValue.Items.Clear()

            If oDisplayAnalysis IsNot Nothing Then
                If oDisplayAnalysis.ListOfPatterns.Count > 0 Then
                    For Each oEach In oDisplayAnalysis.dictListOfPatterns.Values
                        Me.cmbAnalysisValue.Items.Add(oEach)
                    Next
                End If
                oEach = Nothing
            End If

            oDisplayAnalysis = Nothing

            If Me.cmbAnalysisValue.Items.Count > 0 Then Me.cmbAnalysisValue.SelectedIndex = 0
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills cmbIndicatorTechnicalPeriods1 with the periods of the indicator chosen in
    ''' cmbIndicatorTech, falling back to the shared configuration under the indicator's Name when
    ''' it has none. The cast sits before the Try, so a selected item of another class raises out of
    ''' this method to its caller. An empty selection fails inside the Try on oIndicator.Periods and
    ''' is logged.
    ''' </summary>
    Private Sub InitialDisplayIndicatorPeriods()
        Dim oIndicator As clsDisplayIndicator = CType(Me.cmbIndicatorTech.SelectedItem, clsDisplayIndicator)

        Try
            Me.cmbIndicatorTechnicalPeriods1.Items.Clear()

            Dim oConfig As clsConfiguration = Nothing

            If oIndicator.Periods.Count > 0 Then
                For Each oEach As clsConfiguration In oIndicator.Periods.Values
                    Me.cmbIndicatorTechnicalPeriods1.Items.Add(oEach)
                Next
            Else
                oConfig = Me.RefTotalScan.oConfigurations.Configurations(oIndicator.Name)
                Me.cmbIndicatorTechnicalPeriods1.Items.Add(oConfig)
            End If

            If Me.cmbIndicatorTechnicalPeriods1.Items.Count > 0 Then Me.cmbIndicatorTechnicalPeriods1.SelectedIndex = 0

            ' Only the fallback path sets oConfig, so the radio buttons and txtValueIndicator are
            ' adjusted only for indicators without their own period list. VALUEONLY selects the
            ' typed value, and any other mode selects the indicator.
            If Not oConfig Is Nothing Then

                If oConfig.Mode = enumCompareMode.VALUEONLY Then
                    Me.rdbIndicator1.Checked = False
                    Me.rdbValue1.Checked = True
                    Me.txtValueIndicator.Enabled = True
                    Me.txtValueIndicator.BackColor = Me.txtEnabled.BackColor
                Else
                    Me.rdbIndicator1.Checked = True
                    Me.rdbValue1.Checked = False
                    Me.txtValueIndicator.Enabled = False
                    Me.txtValueIndicator.BackColor = Me.txtDisabled.BackColor
                End If
            End If

            oConfig = Nothing
            oIndicator = Nothing

            Me.cmbIndicatorTechnicalPeriods2.Focus()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one configuration to dictRet, grouped by the text before "(" in its Display. For
    ''' "RSI(14)" the key is "RSI" and sPeriod starts as "14)"; the part before ")" is numeric, so
    ''' the period key becomes "14". For "MA(Close)" the part "Close" is not numeric, so the period
    ''' key becomes "(Close)". A later configuration with the same key and period is ignored.
    ''' </summary>
    Private Sub InitialIndicatorCompareValue(ByRef dictRet As SortedList(Of String, clsDisplayIndicator), oConfiguration As clsConfiguration)
        Try
            Dim oEach As clsConfiguration = oConfiguration
            If InStr(oEach.Display, "(", CompareMethod.Text) > 0 AndAlso InStr(oEach.Display, ")", CompareMethod.Text) > 0 Then
                Dim arr() As String = Split(oEach.Display, "(", -1, CompareMethod.Text)
                Dim key As String = arr(0)
                Dim sPeriod As String = arr(1)
                Dim sFirst As String = sPeriod.Substring(0, sPeriod.IndexOf(")"))
                If Not IsNumeric(sFirst) Then
                    sPeriod = "(" & sPeriod
                Else
                    sPeriod = sFirst
                End If

                If Not dictRet.ContainsKey(key) Then
                    Dim oIndicator As New clsDisplayIndicator
                    oIndicator.DisplayName = key
                    oIndicator.Periods.Add(sPeriod, oConfiguration)
                    oIndicator.DisplayFullName = Me.RefTotalScan.GetIndicatorFullName(key)
                    oIndicator.Name = key
                    dictRet.Add(key, oIndicator)
                Else
                    If Not dictRet(key).Periods.ContainsKey(sPeriod) Then dictRet(key).Periods.Add(sPeriod, oConfiguration)
                End If
            Else
                ' A Display without both parentheses becomes its own entry keyed by the whole
                ' Display, with an empty Periods list and Name taken from the configuration. The
                ' periods methods then fall back to the shared table under that Name.
                If Not dictRet.ContainsKey(oEach.Display) Then

                    dictRet.Add(oEach.Display, New clsDisplayIndicator)
                    dictRet(oEach.Display).DisplayName = oEach.Display
                    dictRet(oEach.Display).Name = oEach.Name
                    dictRet(oEach.Display).DisplayFullName = Me.RefTotalScan.GetIndicatorFullName(oEach.Display)
                End If
            End If
            oEach = Nothing

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds cmbValueTech, the list of compare indicators for the entry chosen in
    ''' cmbIndicatorTechnicalPeriods1, and sets the value/indicator options from that entry's Mode.
    ''' VALUEONLY allows only a typed value and disables the indicator combos, INDICATORONLY allows
    ''' only an indicator, and BOTH enables both and starts on the indicator. Related TECHNICAL or
    ''' VALUATION configurations are grouped into the SortedList dictIndicatorCompareValueFullName,
    ''' so cmbValueTech lists them in key order.
    ''' </summary>
    Private Sub InitialIndicatorFullNameValue()
        Dim oTechnicalCon As clsConfiguration
        Dim oConfiguration As clsConfiguration
        Dim key As String
        Dim oIndicator As clsDisplayIndicator
        Try
            Me.cmbValueTech.Items.Clear()
            Me.dictIndicatorCompareValueFullName.Clear()
            Me.cmbIndicatorTechnicalPeriods2.Items.Clear()
            Me.txtValueIndicator.Text = ""
            oTechnicalCon = Me.cmbIndicatorTechnicalPeriods1.SelectedItem
            If oTechnicalCon.Mode = enumCompareMode.VALUEONLY Then
                Me.rdbValue1.Checked = True
                Me.rdbIndicator1.Enabled = False
                Me.rdbValue1.Enabled = True
                Me.cmbValueTech.Enabled = False
                Me.cmbIndicatorTechnicalPeriods2.Enabled = False
                Me.cmbIndicatorTechnicalPeriods2.BackColor = Me.txtDisabled.BackColor
                Me.cmbValueTech.BackColor = Me.txtDisabled.BackColor
                Me.txtValueIndicator.Focus()
            ElseIf oTechnicalCon.Mode = enumCompareMode.BOTH Then
                Me.rdbIndicator1.Checked = True
                Me.rdbValue1.Checked = False
                Me.rdbIndicator1.Enabled = True
                Me.rdbValue1.Enabled = True
            ElseIf oTechnicalCon.Mode = enumCompareMode.INDICATORONLY Then

                Me.rdbIndicator1.Enabled = True
                Me.rdbValue1.Enabled = False
                Me.cmbValueTech.Enabled = True
                Me.rdbIndicator1.Enabled = True
                Me.rdbValue1.Checked = False
                Me.rdbIndicator1.Checked = True
                Me.cmbIndicatorTechnicalPeriods2.Enabled = True
                Me.cmbIndicatorTechnicalPeriods2.BackColor = Me.txtEnabled.BackColor
                Me.cmbValueTech.BackColor = Me.txtEnabled.BackColor

            End If

            If oTechnicalCon IsNot Nothing AndAlso oTechnicalCon.Configurations.Count > 0 Then
                ' Here the collection's values, not its keys, are the names looked up in the
                ' shared table; names with no shared entry are skipped.
                For Each key In oTechnicalCon.Configurations.Values
                    If Me.RefTotalScan.oConfigurations.Configurations.ContainsKey(key) Then
                        oConfiguration = Me.RefTotalScan.oConfigurations.Configurations(key)
                        If oConfiguration.Type = enumConditionType.TECHNICAL OrElse oConfiguration.Type = enumConditionType.VALUATION Then
                            Me.InitialIndicatorCompareValue(Me.dictIndicatorCompareValueFullName, oConfiguration)
                        End If
                    End If
                Next
            End If

            If Me.dictIndicatorCompareValueFullName.Count > 0 Then
                oConfiguration = Nothing
                For Each oIndicator In Me.dictIndicatorCompareValueFullName.Values
                    Me.cmbValueTech.Items.Add(oIndicator)
                Next
            End If

            ' For VALUEONLY and BOTH the text of the second periods combo is cleared, so no period
            ' shows until one is chosen.
            If oTechnicalCon.Mode = enumCompareMode.VALUEONLY OrElse oTechnicalCon.Mode = enumCompareMode.BOTH Then
                Me.cmbIndicatorTechnicalPeriods2.Text = ""
            End If

            oTechnicalCon = Nothing
            oConfiguration = Nothing
            ' doFlag is False only while the first compare indicator is being selected, so a
            ' SelectedIndexChanged handler run by that assignment sees False; it is set back to
            ' True straight after.
            doFlag = False
            If Me.cmbValueTech.Items.Count > 0 Then Me.cmbValueTech.SelectedIndex = 0
            doFlag = True
            Me.cmbIndicatorTechnicalPeriods2.Focus()


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills cmbPeriod with the periods allowed for the entry chosen in
    ''' cmbIndicatorTechnicalPeriods1: its SpecialPeriods when it has any, otherwise the values of
    ''' RefTotalScan.dictPeriodTechnical. "Day" is added when that table is missing, and appended
    ''' after whatever was already added if enumerating it throws.
    ''' </summary>
    Private Sub InitialIndicatorTech()
        Try
            Dim oTechnicalCon As clsConfiguration = Me.cmbIndicatorTechnicalPeriods1.SelectedItem
            Me.cmbPeriod.Items.Clear()
            If oTechnicalCon IsNot Nothing AndAlso oTechnicalCon.SpecialPeriods.Count > 0 Then
                For Each sPeriod As String In oTechnicalCon.SpecialPeriods.Values
                    Me.cmbPeriod.Items.Add(sPeriod)
                Next
            Else
                If Me.RefTotalScan.dictPeriodTechnical IsNot Nothing Then
                    Try
                        For Each sKey As String In Me.RefTotalScan.dictPeriodTechnical.Values
                            Me.cmbPeriod.Items.Add(sKey)
                        Next
                    Catch ex As Exception
                        Me.cmbPeriod.Items.Add("Day")
                    End Try
                Else
                    Me.cmbPeriod.Items.Add("Day")
                End If
            End If

            Me.cmbPeriod.SelectedIndex = 0
            ' The two ROP labels are made visible only when the chosen entry's Name is exactly
            ' "ROP"; this method does not hide them for other entries.
            If oTechnicalCon IsNot Nothing AndAlso oTechnicalCon.Name = "ROP" Then

                Me.lblRopPeriods.Visible = True
                Me.lblROPOnly.Visible = True
            End If
            oTechnicalCon = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

End Class
