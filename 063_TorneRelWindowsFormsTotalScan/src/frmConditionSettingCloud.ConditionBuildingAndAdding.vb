' Validates the inputs on the selected tab of the condition editor, turns them into a
' clsCondition, and either appends it to or replaces it in RefTotalScan.oConditions.Conditions and
' the dgvConditions grid. AddConditions and EditConditions both call InitialCondition, which maps
' tcConditions.SelectedIndex to a condition type, runs the matching validator, builds the
' condition text, and calls SetConditionType and SetReplaceString. CheckDuplicate then compares
' that text with column 1 of every grid row. The condition list and the grid rows are kept aligned
' by index: an edit replaces the list entry at the edited row's grid index. Each success label is
' hidden by a new timer that disposes itself on its first tick. Editing depends on oEditCondition
' holding the condition, and its grid row, that is being changed.
Partial Public Class frmConditionSettingCloud
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts True and only turns False when a check fails; each failing check shows the same
    ''' alert, focuses the control at fault and leaves through Exit Try. Operator indices 6 and 7
    ''' are the range operators (InitialCondition writes them as Between and Not Between): both
    ''' bounds must be numeric and the first must not exceed the second, so 10 and 5 fails while 5
    ''' and 5 passes. Any other operator checks the field combo or txtValue1, depending on which
    ''' radio is both enabled and checked; if neither is, no value check is made. Exceptions are
    ''' logged and the current bResult is returned.
    ''' </summary>
    Private Function IsFundamentalConditons() As Boolean
        Dim bResult As Boolean = True
        Try
            ' The fundamental value must be a clsConfiguration item; otherwise focus goes to
            ' cmbIndicatorFund and the method fails.
            If TypeOf cmbFundamentalValue.SelectedItem Is clsConfiguration Then


                If cmbOperatorFund.SelectedIndex = 6 OrElse cmbOperatorFund.SelectedIndex = 7 Then '+++ Between +++                    
                    If Not IsNumeric(txtValue1.Text) Then
                        bResult = False
                        MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                        txtValue1.Focus()
                        Exit Try
                    End If
                    If Not IsNumeric(txtValue2.Text) Then
                        bResult = False
                        MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                        txtValue2.Focus()
                        Exit Try
                    End If
                    ' The bounds are compared as numbers rather than as text, so "9" and "10" are
                    ' ordered 9 before 10.
                    If CDbl(txtValue1.Text) > CDbl(txtValue2.Text) Then
                        bResult = False
                        MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                        txtValue1.Focus()
                        Exit Try
                    End If
                Else '+++ Normal compare type +++                                    
                    ' Field comparison needs a clsConfiguration selected in the compare combo; an
                    ' empty selection or a plain item both fail.
                    If rdbFieldsFund.Enabled AndAlso rdbFieldsFund.Checked Then
                        If cmbFieldsFundamentalCompareValue.SelectedItem Is Nothing OrElse Not TypeOf cmbFieldsFundamentalCompareValue.SelectedItem Is clsConfiguration Then
                            bResult = False
                            MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                            cmbFieldsFundamentalCompareValue.Focus()
                            Exit Try
                        End If
                    ElseIf rdbValueFund.Enabled AndAlso rdbValueFund.Checked Then
                        If Not IsNumeric(txtValue1.Text) Then
                            bResult = False
                            MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                            txtValue1.Focus()
                            Exit Try
                        End If
                    End If
                End If
            Else
                bResult = False
                MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                cmbIndicatorFund.Focus()
                Exit Try
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Declared without a return type, so the Boolean comes back as Object, and callers apply Not
    ''' to it directly. The Mode of the first indicator's configuration chooses the rule. Failures
    ''' inside the Select Case leave silently through Exit Try, and the single alert is shown after
    ''' the Try block. Failures in the no-selection branch show their alert at once.
    ''' </summary>
    Private Function IsTechnicalConditions()

        ' Set when the no-selection branch has already shown its alert, so the check after the Try
        ' block does not show a second one.
        Dim bMessageShown As Boolean
        Dim bResult As Boolean = True
        Dim oConfig As clsConfiguration = Nothing
        Try
            ' oConfig is assigned only on this path; in the Else branch it stays Nothing.
            If cmbIndicatorTechnicalPeriods1.SelectedItem IsNot Nothing AndAlso TypeOf cmbIndicatorTechnicalPeriods1.SelectedItem Is clsConfiguration Then
                oConfig = CType(cmbIndicatorTechnicalPeriods1.SelectedItem, clsConfiguration)
                Select Case oConfig.Mode
                    Case enumCompareMode.BOTH
                        ' BOTH mode: an empty value is rejected only when the value radio is
                        ' checked, and an empty second indicator only when it is not. Otherwise
                        ' empty or numeric text passes, and non-numeric text always fails.
                        If rdbValue1.Checked = True AndAlso txtValueIndicator.Text = "" Then
                            bResult = False
                            Exit Try
                        ElseIf rdbValue1.Checked = False AndAlso cmbIndicatorTechnicalPeriods2.Text = "" Then
                            bResult = False
                            Exit Try
                        ElseIf txtValueIndicator.Text = "" OrElse IsNumeric(txtValueIndicator.Text) Then

                        Else
                            bResult = False
                            Exit Try
                        End If
                    ' Comparing against another indicator requires an item to be selected in the
                    ' second indicator combo.
                    Case enumCompareMode.INDICATORONLY
                        If cmbIndicatorTechnicalPeriods2.SelectedItem Is Nothing Then
                            bResult = False
                            Exit Try
                        End If
                    ' An empty box fails here, because IsNumeric returns False for an empty
                    ' string.
                    Case enumCompareMode.VALUEONLY
                        If Not IsNumeric(txtValueIndicator.Text) Then
                            bResult = False
                            Exit Try
                        End If
                End Select
            Else
                bMessageShown = True
                bResult = False
                MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                If oConfig IsNot Nothing Then
                    If oConfig.Mode = enumCompareMode.VALUEONLY Then
                        txtValueIndicator.Focus()
                    ElseIf oConfig.Mode = enumCompareMode.INDICATORONLY Then
                        cmbIndicatorTechnicalPeriods2.Focus()
                    Else
                        If rdbValue1.Checked Then
                            txtValueIndicator.Focus()
                        Else
                            cmbIndicatorTechnicalPeriods2.Focus()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

        ' Handles the silent failures from the Select Case. Focus follows the mode: the value box
        ' for VALUEONLY, the second indicator for INDICATORONLY, and for BOTH whichever control
        ' the value radio selects.
        If bResult = False AndAlso bMessageShown = False Then
            MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
            If oConfig IsNot Nothing Then
                If oConfig.Mode = enumCompareMode.VALUEONLY Then
                    txtValueIndicator.Focus()
                ElseIf oConfig.Mode = enumCompareMode.INDICATORONLY Then
                    cmbIndicatorTechnicalPeriods2.Focus()
                Else
                    If rdbValue1.Checked Then
                        txtValueIndicator.Focus()
                    Else
                        cmbIndicatorTechnicalPeriods2.Focus()
                    End If
                End If
            End If
        End If
        ' Only the Boolean result reaches the caller; the alert and focus have already been
        ' handled here.
        oConfig = Nothing
        Return bResult

    End Function

    ''' <summary>
    ''' Fails with an alert when no valuation value is selected. If the selected item is not a
    ''' clsConfiguration, the method passes with no further checks. Otherwise the operator text
    ''' selects the rule: Between and Not Between need two numeric bounds with the lower first, so 3
    ''' To 8 passes and 8 To 3 fails; any other operator is checked by the configuration's Mode.
    ''' </summary>
    Private Function IsValuationConditions() As Boolean
        Dim bResult As Boolean = True
        Try
            Dim oConfig As clsConfiguration = Nothing

            Dim bVisible As Boolean = cmbIndicatorDisplayPeriods3.Enabled

            If cmbValuationValue.SelectedItem Is Nothing Then
                IsValuationConditions = True
                bResult = False
                MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                txtFields1.Focus()
                Exit Try
            End If

            If TypeOf cmbValuationValue.SelectedItem Is clsConfiguration Then
                ' The operator is compared as the selected item's text, so only these two exact
                ' strings are treated as range operators.
                If cmbOperatorVal.SelectedItem <> "Between" AndAlso cmbOperatorVal.SelectedItem <> "Not Between" Then
                    oConfig = CType(cmbValuationValue.SelectedItem, clsConfiguration)
                    Select Case oConfig.Mode
                        ' In BOTH mode, an empty box with the value radio checked fails, because
                        ' its empty branch falls through to the alert. Empty or numeric text
                        ' otherwise passes through Exit Try, and non-numeric text fails. An empty
                        ' box with the indicator radio checked passes even when no indicator is
                        ' selected.
                        Case enumCompareMode.BOTH '+++ Normal compare type +++    
                            If rdbValue2.Checked = True AndAlso txtFields1.Text = "" Then
                            ElseIf txtFields1.Text = "" OrElse IsNumeric(txtFields1.Text) Then
                                Exit Try
                            End If
                            MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                            txtFields1.Focus()
                            bResult = False
                            Exit Try
                        ' Comparing against an indicator requires an item in
                        ' cmbIndicatorDisplayPeriods3; the value box is not checked in this mode.
                        Case enumCompareMode.INDICATORONLY
                            If cmbIndicatorDisplayPeriods3.SelectedItem Is Nothing Then
                                bResult = False
                                MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                                cmbIndicatorDisplayPeriods3.Focus()
                                Exit Try
                            End If
                        Case enumCompareMode.VALUEONLY
                            If Not IsNumeric(txtFields1.Text) Then
                                bResult = False
                                MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                                txtFields1.Focus()
                                Exit Try
                            End If

                    End Select
                Else
                    ' Range bounds are checked one at a time so that focus lands on the first box
                    ' that is wrong.
                    If Not IsNumeric(txtFields1.Text) Then
                        bResult = False
                        MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                        txtFields1.Focus()
                        Exit Try
                    End If
                    If Not IsNumeric(txtFields2.Text) Then
                        bResult = False
                        MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                        txtFields2.Focus()
                        Exit Try
                    End If
                    If IsNumeric(txtFields1.Text) AndAlso IsNumeric(txtFields2.Text) Then
                        ' Equal bounds are accepted; only a lower bound that is greater than the
                        ' upper bound fails.
                        If CDbl(txtFields1.Text) > CDbl(txtFields2.Text) Then
                            bResult = False
                            MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                            txtFields1.Focus()
                            Exit Try
                        End If
                    End If
                End If
            End If
            oConfig = Nothing

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Chooses the first and second operand texts from the tab's controls and the value or
    ''' indicator radio. Both are looked up in dictAllDisplayIndicators under the key made by
    ''' trimming, lowercasing and wrapping the text in single quotes, e.g. " RSI " becomes "'rsi'".
    ''' Type and Sql are copied onto the ByRef oCondition. The first indicator's Type is returned,
    ''' or MIXED when a second indicator is found with a different Type. eType is returned unchanged
    ''' when either text is empty or the first text is not a key. FUNDAMENTAL and all other types
    ''' fall into that case, because both of their texts are empty.
    ''' </summary>
    Private Function SetConditionType(ByVal eType As enumConditionType, ByRef oCondition As clsCondition) As enumConditionType
        Dim ConditionType As enumConditionType = eType
        Dim oConfigObj1 As clsConfiguration
        Dim oConfigObj2 As clsConfiguration
        Dim sValue1 As String
        Dim sValue2 As String

        Select Case eType
            Case enumConditionType.TECHNICAL
                sValue1 = cmbIndicatorTechnicalPeriods1.Text
                If rdbValue1.Checked = False Then
                    sValue2 = cmbIndicatorTechnicalPeriods2.Text
                Else
                    sValue2 = txtValueIndicator.Text
                End If
            Case enumConditionType.VALUATION
                sValue1 = cmbValuationValue.Text
                If rdbValue2.Checked = False Then
                    sValue2 = cmbIndicatorDisplayPeriods3.Text
                Else
                    sValue2 = txtFields1.Text

                End If
            Case enumConditionType.FUNDAMENTAL
                sValue1 = ""
                sValue2 = ""
            Case Else
                sValue1 = ""
                sValue2 = ""
        End Select


        Try

            If Not sValue2 = "" AndAlso Not sValue1 = "" Then

                ' Only a dictionary hit for the first operand changes the result or fills
                ' FieldType1 and Sql1.
                If dictAllDisplayIndicators.ContainsKey("'" & sValue1.Trim.ToLower & "'") Then
                    oConfigObj1 = dictAllDisplayIndicators.Item("'" & sValue1.Trim.ToLower & "'")
                    oCondition.FieldType1 = oConfigObj1.Type
                    oCondition.Sql1 = oConfigObj1.Sql

                    If oConfigObj1.Mode = enumCompareMode.INDICATORONLY OrElse oConfigObj1.Mode = enumCompareMode.BOTH Then
                        ' A numeric second operand is a literal value, so the condition takes the
                        ' first indicator's type and FieldType2 and Sql2 are left untouched.
                        If Not IsNumeric(sValue2) Then
                            ' If a non-numeric second operand is not a key, ConditionType stays as
                            ' eType even though Sql1 has already been set.
                            If dictAllDisplayIndicators.ContainsKey("'" & sValue2.Trim.ToLower & "'") Then
                                oConfigObj2 = dictAllDisplayIndicators.Item("'" & sValue2.Trim.ToLower & "'")
                                oCondition.FieldType2 = oConfigObj2.Type
                                oCondition.Sql2 = oConfigObj2.Sql
                                ' Example: a first indicator of one type compared with a second of
                                ' another type gives MIXED; if the two types are the same, that
                                ' shared type is returned.
                                If oConfigObj2.Type <> oConfigObj1.Type Then
                                    ConditionType = enumConditionType.MIXED
                                Else
                                    ConditionType = oConfigObj1.Type
                                End If
                            End If
                        Else
                            ConditionType = oConfigObj1.Type
                        End If

                    Else
                        ConditionType = oConfigObj1.Type
                    End If
                End If

            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
        Return ConditionType
    End Function

    ''' <summary>
    ''' Builds a condition from the current inputs and checks it for duplicates. If InitialCondition
    ''' returns Nothing, nothing further happens; CheckDuplicate has already run by then, and its
    ''' own handler absorbs any error. A True result shows a duplicate alert and leaves the edit
    ''' open. False replaces the edited condition. None means the only match was the row being
    ''' edited, so no replacement is made, but the edit is still closed. Exceptions are rethrown
    ''' with a prefix instead of being logged.
    ''' </summary>
    Private Sub EditConditions()
        Try
            Dim oTempCondition As clsCondition
            oTempCondition = InitialCondition()
            Dim oResult As enumResult = CheckDuplicate(oTempCondition)
            If Not oTempCondition Is Nothing Then
                If oResult = enumResult.True Then
                    Dim sCon As String = ""
                    If Not oTempCondition.Period = "" AndAlso Not oTempCondition.Period = "Day" Then
                        sCon = oTempCondition.Condition & " (Period : " & oTempCondition.Period & ")"
                    Else
                        sCon = oTempCondition.Condition
                    End If
                    MsgBox("Duplicate condition : " & "'" & sCon & "'", MsgBoxStyle.Exclamation, "Alert Warning")
                Else
                    If oResult = enumResult.False Then
                        Dim iIndex As Integer

                        ' The new object takes over the edited condition's grid row and Active
                        ' flag, so editing neither moves the row nor reactivates a deactivated
                        ' condition.
                        Dim lvitem As System.Windows.Forms.DataGridViewRow = oEditCondition.lvitem
                        oTempCondition.lvitem = lvitem
                        oTempCondition.Active = oEditCondition.Active
                        oEditCondition = oTempCondition
                        lblEditConditionSuccess.Visible = True
                        ' A new timer is created for each edit; its Tick handler hides the label
                        ' after 1500 ms and disposes the timer.
                        Dim tmEditConditionSuccess As New System.Windows.Forms.Timer
                        AddHandler tmEditConditionSuccess.Tick, AddressOf tmEditConditionSuccess_Tick
                        tmEditConditionSuccess.Interval = 1500
                        tmEditConditionSuccess.Enabled = True
                        tmEditConditionSuccess.Start()
                        ' The row's grid position is used as the index into the condition list,
                        ' which relies on the list and the grid rows being in the same order.
                        iIndex = dgvConditions.Rows.IndexOf(lvitem)
                        RefTotalScan.oConditions.Conditions(iIndex) = oTempCondition
                        Dim sCondition As String
                        ' The period suffix is left out for an empty period and for "Day", e.g.
                        ' "RSI > 70" with period "Week" shows as "RSI > 70 (Period : Week)";
                        ' CheckDuplicate rebuilds this same format to compare rows.
                        If oTempCondition.Period = "" OrElse oTempCondition.Period = "Day" Then
                            sCondition = oTempCondition.Condition
                        Else
                            sCondition = oTempCondition.Condition & " (Period : " & oTempCondition.Period & ")"
                        End If

                        lvitem.Cells(1).Value = sCondition
                        ' The row's Tag is pointed at the new condition object as well, so the Tag
                        ' matches the replaced list entry.
                        lvitem.Tag = oTempCondition
                        lvitem.Selected = True

                        Try
                            ' An error while scrolling is wrapped here and then wrapped again by
                            ' the outer handler, so its message carries the prefix twice.
                            dgvConditions.FirstDisplayedScrollingRowIndex = iIndex
                        Catch ex As Exception
                            Throw New Exception("frmCondition Sub EditConditions " & ex.Message)
                        End Try


                    End If
                    SetDoneEditCondition()
                End If

            End If
            oTempCondition = Nothing
        Catch ex As Exception
            Throw New Exception("frmCondition Sub EditConditions " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps tab indices 0 to 4 to TECHNICAL, FUNDAMENTAL, VALUATION, PRICEPATTERN and COMPARISON;
    ''' any other index leaves the enum at its default value. Returns Nothing when validation fails;
    ''' the validators, or the comparison and pattern branches, have already shown the alert. MIXED
    ''' and NUMBER build nothing. The Technical and Valuation branches clear their value boxes after
    ''' a condition is built, even if the caller then rejects it as a duplicate.
    ''' </summary>
    Private Function InitialCondition() As clsCondition
        Dim oCondition As clsCondition = Nothing
        Dim IndicatorType As enumConditionType

        Try
            Select Case tcConditions.SelectedIndex
                ' Case order follows the tab order, so reordering the tabs changes which builder
                ' runs.
                Case 0 : IndicatorType = enumConditionType.TECHNICAL
                Case 1 : IndicatorType = enumConditionType.FUNDAMENTAL
                Case 2 : IndicatorType = enumConditionType.VALUATION
                Case 3 : IndicatorType = enumConditionType.PRICEPATTERN
                Case 4 : IndicatorType = enumConditionType.COMPARISON
            End Select

            ' Both values are overwritten before use in every branch that reads them.
            Dim sValue1 As String = "0"
            Dim sValue2 As String = "0"

            Select Case IndicatorType
                Case enumConditionType.TECHNICAL

                    If Not IsTechnicalConditions() Then
                        Return Nothing
                    Else

                        oCondition = New clsCondition
                        With oCondition

                            .IndicatorType = IndicatorType
                            .Active = True
                            .Period = cmbPeriod.Text

                            ' The condition text is built as first indicator, operator and then
                            ' either the second indicator or the converted value, separated by
                            ' single spaces.
                            If rdbValue1.Checked = False Then
                                .Condition = cmbIndicatorTechnicalPeriods1.Text & " " & cmbOperatorTech.Text & " " & cmbIndicatorTechnicalPeriods2.Text
                            Else
                                sValue1 = txtValueIndicator.Text
                                sValue1 = SetValueToDouble(sValue1)
                                .Condition = cmbIndicatorTechnicalPeriods1.Text & " " & cmbOperatorTech.Text & " " & sValue1
                            End If
                            ' Runs after .Condition is set and may fill FieldType1/2 and Sql1/2 on
                            ' this same object through its ByRef parameter.
                            .ConditionType = SetConditionType(IndicatorType, oCondition)
                            SetReplaceString(oCondition)

                            txtValueIndicator.Text = ""

                        End With

                    End If

                Case enumConditionType.FUNDAMENTAL
                    If Not IsFundamentalConditons() Then
                        Return Nothing
                    Else
                        oCondition = New clsCondition
                        With oCondition
                            .Active = True
                            .IndicatorType = IndicatorType
                            ' Fundamental conditions get their type directly, skip
                            ' SetConditionType and never set Period.
                            .ConditionType = enumConditionType.FUNDAMENTAL

                            If cmbOperatorFund.SelectedIndex = 6 Then '+++ Between +++
                                sValue1 = txtValue1.Text
                                sValue1 = SetValueToDouble(sValue1)
                                sValue2 = txtValue2.Text
                                sValue2 = SetValueToDouble(sValue2)
                                ' Range text takes the form "<value> Between 5 To 10". Both bounds
                                ' have already passed validation as numeric.
                                .Condition = cmbFundamentalValue.Text & " Between " & sValue1 & " To " & sValue2

                            ElseIf cmbOperatorFund.SelectedIndex = 7 Then '+++ Not Between +++
                                sValue1 = txtValue1.Text
                                sValue1 = SetValueToDouble(sValue1)
                                sValue2 = txtValue2.Text
                                sValue2 = SetValueToDouble(sValue2)
                                .Condition = cmbFundamentalValue.Text & " Not Between " & sValue1 & " To " & sValue2

                            ElseIf rdbValueFund.Enabled AndAlso rdbValueFund.Checked Then
                                sValue1 = txtValue1.Text
                                sValue1 = SetValueToDouble(sValue1)
                                .Condition = cmbFundamentalValue.Text & " " & cmbOperatorFund.Text & " " & sValue1
                            ElseIf rdbFieldsFund.Enabled AndAlso rdbFieldsFund.Checked Then
                                .Condition = cmbFundamentalValue.Text & " " & cmbOperatorFund.Text & " " & cmbFieldsFundamentalCompareValue.Text
                            End If

                            SetReplaceString(oCondition)
                        End With
                    End If

                Case enumConditionType.VALUATION
                    If Not IsValuationConditions() Then
                        Return Nothing
                    Else

                        oCondition = New clsCondition
                        With oCondition
                            .Active = True
                            .IndicatorType = IndicatorType
                            If cmbOperatorVal.SelectedItem <> "Between" AndAlso cmbOperatorVal.SelectedItem <> "Not Between" Then
                                If rdbValue2.Checked Then
                                    sValue1 = txtFields1.Text
                                    sValue1 = SetValueToDouble(sValue1)
                                    .Condition = cmbValuationValue.Text & " " & cmbOperatorVal.Text & " " & sValue1
                                Else
                                    .Condition = cmbValuationValue.Text & " " & cmbOperatorVal.Text & " " & cmbIndicatorDisplayPeriods3.Text
                                End If

                                ' A period is attached only when comparing against an indicator
                                ' whose name IsTypeOf accepts against
                                ' RefTotalScan.oConfigurations; otherwise Period is left as
                                ' clsCondition initialises it.
                                If Not rdbValue2.Checked AndAlso cmbIndicatorDisplayPeriods3.SelectedItem IsNot Nothing AndAlso TypeOf cmbIndicatorDisplayPeriods3.SelectedItem Is clsConfiguration Then

                                    If IsTypeOf(CType(cmbIndicatorDisplayPeriods3.SelectedItem, clsConfiguration).Name, RefTotalScan.oConfigurations) Then
                                        .Period = cmbPeriod2.Text
                                    End If
                                End If
                            Else
                                sValue1 = txtFields1.Text
                                sValue1 = SetValueToDouble(sValue1)
                                sValue2 = txtFields2.Text
                                sValue2 = SetValueToDouble(sValue2)
                                ' Range text reuses the operator text, giving e.g. "<value> Not
                                ' Between 3 To 8".
                                .Condition = cmbValuationValue.Text & " " & cmbOperatorVal.Text & " " & sValue1 & " To " & sValue2
                            End If
                            .ConditionType = SetConditionType(IndicatorType, oCondition)
                            txtFields1.Text = ""
                            txtFields2.Text = ""
                            SetReplaceString(oCondition)
                        End With
                    End If
                Case enumConditionType.COMPARISON

                    ' Comparison and price-pattern conditions have no separate validator: a
                    ' selected clsConfiguration is the only requirement, and its text becomes the
                    ' whole condition.
                    If cmbAnalysisValue.SelectedItem IsNot Nothing AndAlso TypeOf cmbAnalysisValue.SelectedItem Is clsConfiguration Then
                        oCondition = New clsCondition
                        With oCondition
                            .Active = True
                            .IndicatorType = enumConditionType.COMPARISON
                            .Condition = cmbAnalysisValue.Text
                            .ConditionType = enumConditionType.COMPARISON
                            SetReplaceString(oCondition)
                        End With
                    Else
                        MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                        cmbComparison.Focus()
                    End If

                Case enumConditionType.PRICEPATTERN
                    If cmbPatternValue.SelectedItem IsNot Nothing AndAlso TypeOf cmbPatternValue.SelectedItem Is clsConfiguration Then
                        oCondition = New clsCondition
                        With oCondition
                            .Active = True
                            .IndicatorType = enumConditionType.PRICEPATTERN
                            .Condition = cmbPatternValue.Text
                            .ConditionType = enumConditionType.PRICEPATTERN
                            SetReplaceString(oCondition)
                        End With
                    Else
                        MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                        cmbIndicatorPricePattern.Focus()
                    End If

                ' These types have no tab mapping and no builder, so they return Nothing without
                ' an alert.
                Case enumConditionType.MIXED

                Case enumConditionType.NUMBER

            End Select

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
        Return oCondition
    End Function

    ''' <summary>
    ''' bAddSuccess is reset first, so the caller sees False for invalid input, duplicates and
    ''' errors. It turns True only after the condition has been appended, the grid refreshed and the
    ''' label timer started. Errors are logged, not rethrown.
    ''' </summary>
    Private Sub AddConditions(ByVal sender As Object)
        bAddSuccess = False
        Try
            Dim oTempCondition As clsCondition
            oTempCondition = InitialCondition()

            ' CheckDuplicate runs before the Nothing check; with a new condition oEditCondition is
            ' expected to be Nothing, so a match returns True rather than None.
            Dim oResult As enumResult = CheckDuplicate(oTempCondition)
            If Not oTempCondition Is Nothing Then

                If oResult = enumResult.True Then
                    Dim sCon As String = ""
                    If Not oTempCondition.Period = "" AndAlso Not oTempCondition.Period = "Day" Then
                        sCon = oTempCondition.Condition & " (Period : " & oTempCondition.Period & ")"
                    Else
                        sCon = oTempCondition.Condition
                    End If
                    MsgBox("Duplicate condition : " & "'" & sCon & "'", MsgBoxStyle.Exclamation, "Alert Warning")
                Else
                    ' New conditions go to the end of the list. EditConditions later indexes this
                    ' list by grid row, so the grid must keep the same order.
                    RefTotalScan.oConditions.Conditions.Add(oTempCondition)

                    RefreshConditons(oTempCondition)

                    lblAddConditionSuccess.Visible = True
                    Dim tmAddConditionSuccess As New System.Windows.Forms.Timer
                    AddHandler tmAddConditionSuccess.Tick, AddressOf tmAddConditionSuccess_Tick
                    tmAddConditionSuccess.Interval = 1500
                    tmAddConditionSuccess.Enabled = True
                    tmAddConditionSuccess.Start()

                    bAddSuccess = True

                    Try
                        ' Scrolls the new last row into view. An error here is logged by the outer
                        ' handler after bAddSuccess is already True.
                        dgvConditions.FirstDisplayedScrollingRowIndex = dgvConditions.RowCount - 1
                    Catch ex As Exception
                        Throw New Exception("frmCondition Sub AddConditions " & ex.Message)
                    End Try
                End If
            End If
            oTempCondition = Nothing
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Each timer fires only once, because disposing it in its first tick stops further ticks.
    ''' </summary>
    Private Sub tmAddConditionSuccess_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            lblAddConditionSuccess.Visible = False
            CType(sender, System.Windows.Forms.Timer).Dispose()

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the not-found label once, then disposes the timer that raised the tick.
    ''' </summary>
    Private Sub tmNotFoundCondition_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            lblNotFoundCondition.Visible = False
            CType(sender, System.Windows.Forms.Timer).Dispose()

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same one-shot pattern for the edit success label started in EditConditions.
    ''' </summary>
    Private Sub tmEditConditionSuccess_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            lblEditConditionSuccess.Visible = False
            CType(sender, System.Windows.Forms.Timer).Dispose()

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Compares the condition text with column 1 of every grid row, trimmed and case-insensitive.
    ''' The comparison text gets the " (Period : X)" suffix unless the period is empty or "Day". It
    ''' stops at the first match and returns True, returns False when nothing matches, and returns
    ''' None when editing and that first match is the row being edited. On True it selects the
    ''' matching row for a new condition, or the edited row during an edit.
    ''' </summary>
    Private Function CheckDuplicate(ByVal oCondition As clsCondition) As enumResult
        Dim Result As enumResult = enumResult.False
        Dim oRowIndex As Integer
        Dim index As Integer
        Try


            For Each row As System.Windows.Forms.DataGridViewRow In dgvConditions.Rows
                Dim sCheck As String = ""
                If Not oCondition.Period = "" AndAlso Not oCondition.Period = "Day" Then

                    ' Example: "RSI > 70" with period "Week" gives "rsi > 70 (Period : Week)",
                    ' which is lowercased again when compared, so the period's case is ignored.
                    sCheck = oCondition.Condition.ToLower.Trim & " (Period : " & oCondition.Period & ")"
                    ' Rows with an empty text cell are skipped and never count as duplicates.
                    If row.Cells(1).Value <> "" Then
                        If row.Cells(1).Value.ToString.ToLower.Trim = sCheck.ToLower Then
                            Result = enumResult.True
                            Exit For
                        End If
                    End If
                Else
                    If row.Cells(1).Value <> "" Then
                        If row.Cells(1).Value.ToString.ToLower.Trim = oCondition.Condition.ToLower.Trim Then
                            Result = enumResult.True
                            Exit For
                        End If
                    End If
                End If
                ' Exit For comes before this increment, so after a match index equals the matched
                ' row's position.
                index = index + 1
            Next
            If Not oEditCondition Is Nothing Then
                If Result = enumResult.True Then
                    ' Editing a condition into its own current text is not a duplicate, so a match
                    ' on the edited row itself is downgraded to None.
                    oRowIndex = dgvConditions.Rows.IndexOf(oEditCondition.lvitem)
                    If oRowIndex = index Then
                        Result = enumResult.None
                    End If
                End If
            End If
        Catch ex As Exception

        End Try


        ' Only a True result changes the selection; both None and False leave it as it is.
        If Result = enumResult.True Then
            If oEditCondition Is Nothing Then
                dgvConditions.Rows(index).Selected = True
            Else
                dgvConditions.Rows(oRowIndex).Selected = True
            End If
        End If
        Return Result
    End Function

End Class
