' Builds and checks scan conditions from the controls on the condition-setting form, and fills the
' symbol-type list. InitialSymbolType builds a semicolon-separated menu from feature flags and
' from the element and favorite groups. It then selects the entry that matches RefTotalScan's
' current symbol type. InitialCondition reads the selected tab and runs the matching
' Is...Condition check, which shows an alert and focuses the control at fault when it fails. It
' then builds a clsCondition, whose condition type SetConditionType resolves through
' dictAllDisplayIndicators. EditConditions uses InitialCondition, rejects duplicates, and writes
' the result into both the grid row and RefTotalScan.oConditions at the same index.
Partial Public Class frmConditionSetting
    Inherits Form

#Region "Functions"

#Region "Set Condition"
    ''' <summary>
    ''' Rebuilds cmbSymbolType from scratch and selects the current symbol type, so call it whenever
    ''' the support flags, the element groups or the favorites change. Any exception is logged and
    ''' leaves the combo as far as it got.
    ''' </summary>
    Public Sub InitialSymbolType()
        Dim strSymbolType As String = Nothing
        Dim arrySymbolType As String() = Nothing
        ' The enum name is the starting point for the selection, and it is mapped to a display
        ' string further down.
        Dim strName As String = RefTotalScan.SymbolType.ToString
        Dim enumValue As String

        ' The literal sSET is placed in the list as is, between the SET100 entries and SETCLMV.
        enumValue = "sSET"
        Dim SET50FF As String = ""
        Dim SET100FF As String = ""
        Try
            ' The optional SET50FF and SET100FF entries carry their own leading ";", so each one
            ' goes straight after SET50 or SET100 and adds nothing when its flag is off.
            If bIsSupportSET50FF = True Then
                SET50FF = ";" + strSET50FFUseName
            End If
            If bIsSupportSET100FF = True Then
                SET100FF = ";" + strSET100FFUseName
            End If

            ' The two branches differ only in the trailing TFEX entry. The DR and DRx entries are
            ' added after it in the same way in both branches.
            If bSupportTfex = True Then
                strSymbolType = "ALL MARKET;ALL SECTOR;SET;" + strSETNotDW + ";MAI;SET50" + SET50FF + ";SET100" + SET100FF + ";" + enumValue + ";SETCLMV;SETHD;" + strSETTHSIUseName + ";SETWB;INDUSTRY;SECTOR;WARRANT;DERIVATIVE WARRANT;TFEX"
                If bIsSupportDRGroup = True Then
                    strSymbolType += ";DR"
                End If
                If bIsSupportDRxGroup Then
                    strSymbolType += ";DRx"
                End If
            Else
                strSymbolType = "ALL MARKET;ALL SECTOR;SET;" + strSETNotDW + ";MAI;SET50" + SET50FF + ";SET100" + SET100FF + ";" + enumValue + ";SETCLMV;SETHD;" + strSETTHSIUseName + ";SETWB;INDUSTRY;SECTOR;WARRANT;DERIVATIVE WARRANT"
                If bIsSupportDRGroup = True Then
                    strSymbolType += ";DR"
                End If
                If bIsSupportDRxGroup Then
                    strSymbolType += ";DRx"
                End If
            End If

            ' ETF and L&I ETF always follow the fixed market entries, ahead of any group section.
            strSymbolType += ";ETF;L&I ETF"

            ' Each group section starts with a dashed separator entry. Every key is then appended
            ' with a trailing ";", and that last ";" is cut by the Substring. For example, keys A
            ' and B give ";----...;A;B", so Split yields no empty entry at the end.
            If RefTotalScan.AllowUseElement4 AndAlso Not dictElementSymbolGroup Is Nothing AndAlso dictElementSymbolGroup.Count > 0 Then
                strSymbolType += ";----------------------------------------------;"
                For Each item As String In dictElementSymbolGroup.Keys
                    strSymbolType = strSymbolType & item & ";"
                Next
                strSymbolType = strSymbolType.Substring(0, strSymbolType.Length - 1)
            End If

            If RefTotalScan.AllowUseFavorite AndAlso Not dictMyFavorite Is Nothing AndAlso dictMyFavorite.Count > 0 Then
                strSymbolType += ";----------------------------------------------;"
                For Each item As String In dictMyFavorite.Keys
                    strSymbolType = strSymbolType & item & ";"
                Next
                strSymbolType = strSymbolType.Substring(0, strSymbolType.Length - 1)
            End If

            ' A limit of -1 keeps every piece. The list now holds the fixed entries, then each
            ' enabled group section in order: element groups first, then favorites.
            arrySymbolType = Split(strSymbolType, ";", -1, CompareMethod.Text)
            ' Maps enum spellings to the display text used in the list. For example, ALL_MARKET or
            ' ALL becomes "ALL MARKET" so that the selection below can find it.
            Select Case strName.ToUpper
                Case "ALL_MARKET", "ALL MARKET", "ALL"
                    strName = "ALL MARKET"
                Case "ALL_SECTOR"
                    strName = "ALL SECTOR"
            End Select

            ' For a favorite or element-group scan, the stored group name is selected. If that
            ' name is no longer a key of its dictionary, the selection falls back to ALL MARKET.
            If RefTotalScan.SymbolType = enumSymbolType.CUSTOMIZE Then
                If dictMyFavorite.ContainsKey(RefTotalScan.CurMyFavorite) = True Then
                    strName = RefTotalScan.CurMyFavorite
                Else
                    strName = "ALL MARKET"
                End If
            ElseIf RefTotalScan.SymbolType = enumSymbolType.ELEMENTS4 Then
                If dictElementSymbolGroup.ContainsKey(RefTotalScan.CurMyFavorite) = True Then
                    strName = RefTotalScan.CurMyFavorite
                Else
                    strName = "ALL MARKET"
                End If
            End If

            'Set Text
            Me.cmbSymbolType.Items.Clear()
            Me.cmbSymbolType.Items.AddRange(arrySymbolType)

            ' Turns the remaining enum names into their display text. SETEXCLUDEDW uses the
            ' configurable strSETNotDW text that was put into the list above.
            If strName.Trim.ToUpper = "SETEXCLUDEDW" Then
                strName = strSETNotDW
            ElseIf strName.Trim.ToUpper = "DERIVATIVEWARRANT" Then
                strName = "DERIVATIVE WARRANT"
            End If

            If strName.Trim.ToUpper = "L_I_ETF" Then
                strName = "L&I ETF"
            End If

            ' The list always shows strSETTHSIUseName. The plain SETTHSI name is swapped for it
            ' only when the rename flag is on.
            If bIsSupportSETTHSIChangeName Then
                If strName = "SETTHSI" Then
                    strName = strSETTHSIUseName
                End If
            End If

            Me.cmbSymbolType.SelectedItem = strName

            arrySymbolType = Nothing
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the fundamental tab before InitialCondition builds a condition. It returns False
    ''' after alerting and focusing the first control at fault. Operator indexes 6 and 7 are the
    ''' range operators, which InitialCondition writes as Between and Not Between.
    ''' </summary>
    Private Function IsFundamentalConditons() As Boolean
        Dim bResult As Boolean = True
        Try


            ' A fundamental field must be chosen as a clsConfiguration. Anything else fails, and
            ' focus moves to cmbIndicatorFund.
            If TypeOf cmbFundamentalValue.SelectedItem Is clsConfiguration Then
                ' Ranges need both bounds numeric and the lower bound not above the upper. For
                ' example, 5 and 10 pass, 10 and 10 pass, and 10 and 5 fail with focus on
                ' txtValue1.
                If cmbOperatorFund.SelectedIndex = 6 OrElse cmbOperatorFund.SelectedIndex = 7 Then
                    If IsNumeric(txtValue1.Text) = False Then
                        bResult = False
                        MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                        txtValue1.Focus()
                        Return bResult
                    End If
                    If IsNumeric(txtValue2.Text) = False Then
                        bResult = False
                        MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                        txtValue2.Focus()
                        Return bResult
                    End If
                    If CDbl(txtValue1.Text) <= CDbl(txtValue2.Text) Then
                    Else
                        bResult = False
                        MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                        txtValue1.Focus()
                        Return bResult
                    End If
                Else
                    ' For other operators, the enabled and checked radio decides what is checked:
                    ' a clsConfiguration field to compare against, or a numeric value in
                    ' txtValue1. If neither radio is both enabled and checked, the check passes.
                    If rdbFieldsFund.Enabled = True AndAlso rdbFieldsFund.Checked = True Then
                        If cmbFieldsFundamentalCompareValue.SelectedItem Is Nothing OrElse (TypeOf Me.cmbFieldsFundamentalCompareValue.SelectedItem Is clsConfiguration) = False Then
                            bResult = False
                            MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                            cmbFieldsFundamentalCompareValue.Focus()
                        End If
                    ElseIf rdbValueFund.Enabled = True AndAlso rdbValueFund.Checked = True _
                        AndAlso IsNumeric(txtValue1.Text) = False Then
                        bResult = False
                        MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                        txtValue1.Focus()
                    End If
                End If
            Else
                bResult = False
                MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                cmbIndicatorFund.Focus()
            End If
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Checks the technical tab. The first indicator must be a clsConfiguration, and its Mode
    ''' decides whether the right side must be a value, a second indicator, or either one.
    ''' </summary>
    Private Function IsTechnicalConditions()
        Dim bResult As Boolean = True
        Dim vbOption As Boolean
        Dim cfg As clsConfiguration = Nothing
        Try
            If Me.cmbIndicatorTechnicalPeriods1.SelectedItem IsNot Nothing AndAlso TypeOf cmbIndicatorTechnicalPeriods1.SelectedItem Is clsConfiguration Then

                cfg = CType(cmbIndicatorTechnicalPeriods1.SelectedItem, clsConfiguration)
                Select Case cfg.Mode

                    ' In BOTH mode the text box must be filled when the value radio is checked,
                    ' the second indicator when it is not, and any text entered must be numeric
                    ' even when comparing against an indicator.
                    Case enumCompareMode.BOTH
                        If rdbValue1.Checked = True AndAlso txtValueIndicator.Text = "" Then
                            bResult = False
                        ElseIf rdbValue1.Checked = False AndAlso Me.cmbIndicatorTechnicalPeriods2.Text = "" Then
                            bResult = False
                        ElseIf txtValueIndicator.Text <> "" AndAlso Not IsNumeric(txtValueIndicator.Text) Then
                            bResult = False
                        End If
                    ' INDICATORONLY needs a selected second indicator, while VALUEONLY needs
                    ' numeric text. Failures here only set bResult, and the alert after the Try
                    ' reports them.
                    Case enumCompareMode.INDICATORONLY
                        If Me.cmbIndicatorTechnicalPeriods2.SelectedItem Is Nothing Then
                            bResult = False
                        End If

                    Case enumCompareMode.VALUEONLY
                        If Not IsNumeric(txtValueIndicator.Text) Then
                            bResult = False
                        End If

                End Select

            Else
                ' vbOption is set to enumOptions.True; the alert after the Try runs only when vbOption
                ' equals enumOptions.False.
                vbOption = enumOptions.True
                bResult = False
                MsgBox("Invalid condition value.", vbExclamation, "Alert Warning")
                If cfg IsNot Nothing Then
                    If cfg.Mode = enumCompareMode.VALUEONLY Then
                        txtValueIndicator.Focus()
                    ElseIf cfg.Mode = enumCompareMode.INDICATORONLY Then
                        cmbIndicatorTechnicalPeriods2.Focus()
                    Else
                        If rdbValue1.Checked = True Then
                            txtValueIndicator.Focus()
                        Else
                            cmbIndicatorTechnicalPeriods2.Focus()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

        ' Reports failures from the Mode checks. Focus goes to the control that the Mode needs,
        ' and in BOTH mode the value radio picks between the text box and the second indicator.
        If bResult = False AndAlso vbOption = enumOptions.False Then
            MsgBox("Invalid condition value.", vbExclamation, "Alert Warning")
            If cfg IsNot Nothing Then
                If cfg.Mode = enumCompareMode.VALUEONLY Then
                    txtValueIndicator.Focus()
                ElseIf cfg.Mode = enumCompareMode.INDICATORONLY Then
                    cmbIndicatorTechnicalPeriods2.Focus()
                Else
                    If rdbValue1.Checked = True Then
                        txtValueIndicator.Focus()
                    Else
                        cmbIndicatorTechnicalPeriods2.Focus()
                    End If
                End If
            End If
        End If
        cfg = Nothing
        Return bResult
    End Function

    ''' <summary>
    ''' Checks the valuation tab. Non-range operators follow the selected field's Mode, and Between
    ''' and Not Between need two numeric bounds in order.
    ''' </summary>
    Private Function IsValuationConditions() As Boolean
        Dim bResult As Boolean = True
        Try
            Dim cfg As clsConfiguration = Nothing
            Dim bEnable As Boolean = Me.cmbIndicatorDisplayPeriods3.Enabled
            If Me.cmbValuationValue.SelectedItem IsNot Nothing Then
                If TypeOf Me.cmbValuationValue.SelectedItem Is clsConfiguration Then
                    ' SelectedItem is compared to the operator text directly, so these checks
                    ' depend on the items in cmbOperatorVal being exactly "Between" and "Not
                    ' Between".
                    If Me.cmbOperatorVal.SelectedItem <> "Between" AndAlso Me.cmbOperatorVal.SelectedItem <> "Not Between" Then

                        cfg = CType(Me.cmbValuationValue.SelectedItem, clsConfiguration)
                        Select Case cfg.Mode
                            ' In BOTH mode, a checked value radio needs text in txtFields1. Any
                            ' text that is entered must be numeric whichever radio is checked.
                            Case enumCompareMode.BOTH
                                If rdbValue2.Checked = True AndAlso txtFields1.Text = "" Then
                                    MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                                    txtFields1.Focus()
                                    bResult = False
                                ElseIf txtFields1.Text <> "" AndAlso Not IsNumeric(txtFields1.Text) Then
                                    MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                                    txtFields1.Focus()
                                    bResult = False
                                End If
                            Case enumCompareMode.INDICATORONLY
                                If Me.cmbIndicatorDisplayPeriods3.SelectedItem Is Nothing Then
                                    bResult = False
                                    MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                                    cmbIndicatorDisplayPeriods3.Focus()
                                End If

                            Case enumCompareMode.VALUEONLY
                                If Not IsNumeric(txtFields1.Text) Then
                                    bResult = False
                                    MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                                    txtFields1.Focus()
                                End If
                            Case Else

                        End Select
                    Else
                        ' Range bounds are checked in order: the first bound numeric, then the
                        ' second numeric, then first not above second. For example, 5 To 3 fails
                        ' with focus on txtFields1, while 3 To 5 passes.
                        If Not IsNumeric(txtFields1.Text) Then
                            bResult = False
                            MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                            txtFields1.Focus()
                        ElseIf Not IsNumeric(txtFields2.Text) Then
                            bResult = False
                            MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                            txtFields2.Focus()
                        ElseIf IsNumeric(txtFields1.Text) _
                            AndAlso IsNumeric(txtFields2.Text) _
                            AndAlso CDbl(txtFields1.Text) > CDbl(txtFields2.Text) Then
                            bResult = False
                            MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                            txtFields1.Focus()
                        End If

                    End If
                Else

                End If
            Else
                ' No valuation field is selected at all.
                bResult = False
                MsgBox("Invalid condition value.", MsgBoxStyle.Exclamation, "Alert Warning")
                txtFields1.Focus()
            End If
            cfg = Nothing
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
        Return bResult
    End Function

    ''' <summary>
    ''' Works out whether a condition compares like with like. It also writes the Sql and field type
    ''' of each side into oCondition. It returns eType unchanged when either side is empty, when the
    ''' first name is unknown, or when the second name is unknown.
    ''' </summary>
    Private Function SetConditionType(ByVal eType As enumConditionType, ByRef oCondition As clsCondition) As enumConditionType
        Dim eMixType As enumConditionType = eType
        Dim cfgType As clsConfiguration
        Dim sSqlCom1 As String = ""
        Dim sSqlCom2 As String = ""

        ' Reads the left and right sides from the tab's controls. The value radio decides whether
        ' the right side is an indicator name or typed text. FUNDAMENTAL leaves both sides empty,
        ' so eType comes back unchanged.
        Select Case eType
            Case enumConditionType.TECHNICAL
                sSqlCom1 = cmbIndicatorTechnicalPeriods1.Text

                If rdbValue1.Checked = False Then
                    sSqlCom2 = cmbIndicatorTechnicalPeriods2.Text
                Else
                    sSqlCom2 = txtValueIndicator.Text
                End If
            Case enumConditionType.VALUATION

                sSqlCom1 = cmbValuationValue.Text

                If rdbValue2.Checked = False Then
                    sSqlCom2 = cmbIndicatorDisplayPeriods3.Text

                Else
                    sSqlCom2 = txtFields1.Text

                End If
            Case enumConditionType.FUNDAMENTAL

            Case Else
                sSqlCom1 = ""
                sSqlCom2 = ""
        End Select

        Try
            If sSqlCom2 <> "" AndAlso sSqlCom1 <> "" Then
                ' Dictionary keys are the trimmed, lower-cased names wrapped in single quotes. For
                ' example, "RSI " is looked up as "'rsi'".
                If dictAllDisplayIndicators.ContainsKey("'" & sSqlCom1.Trim.ToLower & "'") = True Then
                    cfgType = dictAllDisplayIndicators("'" & sSqlCom1.Trim.ToLower & "'")
                    oCondition.FieldType1 = cfgType.Type
                    oCondition.Sql1 = cfgType.Sql

                    ' A numeric right side, or a VALUEONLY field, takes the first indicator's
                    ' type. An indicator on the right gives MIXED when the two types differ. For
                    ' example, a TECHNICAL field against a VALUATION field gives MIXED.
                    If cfgType.Mode = enumCompareMode.INDICATORONLY OrElse cfgType.Mode = enumCompareMode.BOTH Then
                        If Not IsNumeric(sSqlCom2) Then
                            If dictAllDisplayIndicators.ContainsKey("'" & sSqlCom2.Trim.ToLower & "'") = True Then
                                Dim cfg2 As clsConfiguration = dictAllDisplayIndicators("'" & sSqlCom2.Trim.ToLower & "'")
                                oCondition.FieldType2 = cfg2.Type
                                oCondition.Sql2 = cfg2.Sql

                                If cfg2.Type <> cfgType.Type Then
                                    eMixType = enumConditionType.MIXED
                                Else
                                    eMixType = cfgType.Type
                                End If
                            End If

                        Else
                            eMixType = cfgType.Type
                        End If
                    Else
                        eMixType = cfgType.Type
                    End If

                End If

            End If
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

        Return eMixType
    End Function

    ''' <summary>
    ''' Replaces the condition being edited with one rebuilt from the form. It keeps the grid row
    ''' and Active flag of the old condition.
    ''' </summary>
    Private Sub EditConditions()
        Try
            Dim vResult As enumResult
            Dim pCond As clsCondition
            ' When the form fails its checks, pCond is Nothing and nothing below changes, though
            ' CheckDuplicate still receives it.
            pCond = InitialCondition()

            vResult = CheckDuplicate(pCond)

            If pCond IsNot Nothing Then
                If vResult = enumResult.True Then
                    Dim sCondition As String = ""
                    ' A period other than empty or Day is shown after the condition text. For
                    ' example, "Close > 10" with Week becomes "Close > 10 (Period : Week)". The
                    ' same format is used for the grid cell below.
                    If pCond.Period <> "" AndAlso pCond.Period <> "Day" Then
                        sCondition = pCond.Condition & " (Period : " & pCond.Period & ")"
                    Else
                        sCondition = pCond.Condition
                    End If

                    MsgBox("Duplicate condition : '" & sCondition & "'", vbExclamation, "Alert Warning")
                Else
                    If vResult = enumResult.False Then
                        ' The new condition inherits the old row and Active state, so the grid row
                        ' keeps pointing at the condition it shows.
                        Dim lvitem As DataGridViewRow = Me.oEditCondition.lvitem
                        pCond.lvitem = lvitem
                        pCond.Active = oEditCondition.Active

                        oEditCondition = pCond

                        lblEditConditionSuccess.Visible = True
                        ' This shows the success label and starts a 1.5-second timer that raises
                        ' tmEditConditionSuccess_Tick.
                        Dim EditConditionSuccess_Timer As New Timer
                        AddHandler EditConditionSuccess_Timer.Tick, AddressOf tmEditConditionSuccess_Tick
                        EditConditionSuccess_Timer.Interval = 1500
                        EditConditionSuccess_Timer.Enabled = True
                        EditConditionSuccess_Timer.Start()

                        ' The row's grid index is used as the index into
                        ' RefTotalScan.oConditions.Conditions, so the grid rows and that list must
                        ' stay in the same order.
                        Dim intIndex As Integer = Me.dgvConditions.Rows.IndexOf(lvitem)
                        RefTotalScan.oConditions.Conditions(intIndex) = pCond

                        Dim strCondition As String

                        If pCond.Period = "" OrElse pCond.Period = "Day" Then
                            strCondition = pCond.Condition
                        Else
                            strCondition = pCond.Condition & " (Period : " & pCond.Period & ")"
                        End If
                        lvitem.Cells(1).Value = strCondition
                        lvitem.Tag = pCond

                        lvitem.Selected = True


                        ' A scrolling failure is rethrown with context. The outer Catch logs it,
                        ' and SetDoneEditCondition is then skipped.
                        Try
                            dgvConditions.FirstDisplayedScrollingRowIndex = intIndex
                        Catch ex As Exception
                            Throw New Exception("frmCondition Sub EditConditions " & ex.Message)
                        End Try

                    End If

                    ' Runs whenever the result is not a duplicate, including results that are
                    ' neither True nor False, where nothing has been changed.
                    Call SetDoneEditCondition()
                End If
            End If
            pCond = Nothing

        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a clsCondition from the controls on the selected tab. It returns Nothing when the
    ''' tab's checks fail, because the check has already alerted the user.
    ''' </summary>
    Private Function InitialCondition() As clsCondition
        Dim ptCond As clsCondition = Nothing
        Dim eCondType As enumConditionType
        Dim Value1 As String
        Dim Value2 As String

        Try
            ' Tab order fixes the condition kind: 0 is technical, 1 fundamental, 2 valuation, 3
            ' price pattern and 4 comparison.
            Select Case tcConditions.SelectedIndex
                Case 0 '"technical"
                    eCondType = enumConditionType.TECHNICAL
                Case 1 ' "fundamental"
                    eCondType = enumConditionType.FUNDAMENTAL
                Case 2 ' "valuation"
                    eCondType = enumConditionType.VALUATION
                Case 3 ' "price pattern"
                    eCondType = enumConditionType.PRICEPATTERN
                Case 4 ' "comparison value"
                    eCondType = enumConditionType.COMPARISON
            End Select

            ' Value1 and Value2 are strings, so these lines store the text "0".
            Value1 = 0
            Value2 = 0

            Select Case eCondType
                Case enumConditionType.TECHNICAL

                    If IsTechnicalConditions() = False Then
                        Exit Function
                    End If

                    ptCond = New clsCondition
                    With ptCond
                        .IndicatorType = eCondType
                        .Active = True
                        .Period = cmbPeriod.Text
                        ' The condition text is "first operator second". For example, an indicator
                        ' with ">" and a typed value of 50 reads "RSI > 50" after
                        ' SetValueToDouble.
                        If rdbValue1.Checked = False Then

                            .Condition = Me.cmbIndicatorTechnicalPeriods1.Text & " " & Me.cmbOperatorTech.Text & _
                                " " & Me.cmbIndicatorTechnicalPeriods2.Text
                        Else
                            Value1 = Me.txtValueIndicator.Text

                            Value1 = SetValueToDouble(Value1)

                            .Condition = Me.cmbIndicatorTechnicalPeriods1.Text & " " & Me.cmbOperatorTech.Text & " " & Value1


                        End If
                        ' SetConditionType reads txtValueIndicator, so it must run before the text
                        ' box is cleared below.
                        .ConditionType = SetConditionType(eCondType, ptCond)
                        Call SetReplaceString(ptCond)

                        txtValueIndicator.Text = ""
                    End With

                Case enumConditionType.FUNDAMENTAL

                    If IsFundamentalConditons() = False Then
                        Exit Function
                    End If

                    ptCond = New clsCondition

                    With ptCond
                        .Active = True
                        .IndicatorType = eCondType

                        ' The fundamental type is fixed rather than resolved by SetConditionType.
                        ' No period is set for this kind.
                        .ConditionType = enumConditionType.FUNDAMENTAL

                        ' Index 6 gives "Field Between a To b" and index 7 gives "Field Not
                        ' Between a To b", using both text boxes.
                        If Me.cmbOperatorFund.SelectedIndex = 6 Then
                            Value1 = Me.txtValue1.Text

                            Value1 = SetValueToDouble(Value1)

                            Value2 = Me.txtValue2.Text

                            Value2 = SetValueToDouble(Value2)

                            .Condition = Me.cmbFundamentalValue.Text & " Between " & Value1 & " To " & Value2

                        ElseIf Me.cmbOperatorFund.SelectedIndex = 7 Then
                            Value1 = Me.txtValue1.Text

                            Value1 = SetValueToDouble(Value1)

                            Value2 = Me.txtValue2.Text

                            Value2 = SetValueToDouble(Value2)

                            .Condition = Me.cmbFundamentalValue.Text & " Not Between " & Value1 & " To " & Value2

                        Else
                            ' If neither radio is both enabled and checked, Condition is left
                            ' unset.
                            If rdbValueFund.Enabled = True AndAlso rdbValueFund.Checked = True Then
                                Value1 = Me.txtValue1.Text

                                Value1 = SetValueToDouble(Value1)

                                .Condition = Me.cmbFundamentalValue.Text & " " & Me.cmbOperatorFund.Text & " " & Value1

                            ElseIf rdbFieldsFund.Enabled = True AndAlso rdbFieldsFund.Checked = True Then
                                .Condition = Me.cmbFundamentalValue.Text & " " & Me.cmbOperatorFund.Text & " " & Me.cmbFieldsFundamentalCompareValue.Text

                            End If
                        End If
                        Call SetReplaceString(ptCond)
                    End With

                Case enumConditionType.VALUATION

                    If IsValuationConditions() = False Then
                        Exit Function
                    End If

                    ptCond = New clsCondition
                    With ptCond
                        .Active = True
                        .IndicatorType = eCondType
                        ' Non-range operators take either a numeric value or an indicator on the
                        ' right. Range operators give text such as "PE Between 5 To 10".
                        If Me.cmbOperatorVal.SelectedItem <> "Between" AndAlso Me.cmbOperatorVal.SelectedItem <> "Not Between" Then

                            If rdbValue2.Checked = True Then
                                Value1 = Me.txtFields1.Text

                                Value1 = SetValueToDouble(Value1)

                                .Condition = Me.cmbValuationValue.Text & " " & Me.cmbOperatorVal.Text & " " & Value1
                            Else
                                .Condition = Me.cmbValuationValue.Text & " " & Me.cmbOperatorVal.Text & " " & Me.cmbIndicatorDisplayPeriods3.Text
                            End If


                            ' A period is attached only when the right side is an indicator
                            ' configuration whose name IsTypeOf accepts against
                            ' RefTotalScan.oConfigurations, and it is taken from cmbPeriod2.
                            If rdbValue2.Checked = False _
                                AndAlso (Me.cmbIndicatorDisplayPeriods3.SelectedItem Is Nothing) = False _
                                AndAlso TypeOf Me.cmbIndicatorDisplayPeriods3.SelectedItem Is clsConfiguration Then
                                Dim cfgIndi As clsConfiguration = Me.cmbIndicatorDisplayPeriods3.SelectedItem
                                If IsTypeOf(cfgIndi.Name, RefTotalScan.oConfigurations) = True Then
                                    .Period = Me.cmbPeriod2.Text
                                End If
                            End If

                        Else
                            Value1 = Me.txtFields1.Text

                            Value1 = SetValueToDouble(Value1)

                            Value2 = Me.txtFields2.Text

                            Value2 = SetValueToDouble(Value2)

                            .Condition = Me.cmbValuationValue.Text & " " & Me.cmbOperatorVal.Text & " " & Value1 & " To " & Value2
                        End If
                        ' SetConditionType reads txtFields1, so it must run before both text boxes
                        ' are cleared.
                        .ConditionType = SetConditionType(eCondType, ptCond)

                        Me.txtFields1.Text = ""
                        Me.txtFields2.Text = ""

                        Call SetReplaceString(ptCond)
                    End With

                Case enumConditionType.COMPARISON

                    ' Comparison and price-pattern conditions are checked in place: the chosen
                    ' item must be a clsConfiguration, and its text becomes the whole condition.
                    If Me.cmbAnalysisValue.SelectedItem IsNot Nothing _
                        AndAlso TypeOf Me.cmbAnalysisValue.SelectedItem Is clsConfiguration Then
                        ptCond = New clsCondition
                        With ptCond
                            .Active = True
                            .IndicatorType = enumConditionType.COMPARISON
                            .Condition = Me.cmbAnalysisValue.Text
                            .ConditionType = enumConditionType.COMPARISON

                            Call SetReplaceString(ptCond)
                        End With
                    Else
                        MsgBox("Invalid condition value.", vbExclamation, "Alert Warning")
                        cmbComparison.Focus()
                    End If

                Case enumConditionType.PRICEPATTERN
                    If Me.cmbPatternValue.SelectedItem IsNot Nothing _
                        AndAlso TypeOf Me.cmbPatternValue.SelectedItem Is clsConfiguration Then
                        ptCond = New clsCondition
                        With ptCond
                            .Active = True
                            .IndicatorType = enumConditionType.PRICEPATTERN
                            .Condition = Me.cmbPatternValue.Text
                            .ConditionType = enumConditionType.PRICEPATTERN

                            Call SetReplaceString(ptCond)
                        End With
                    Else
                        MsgBox("Invalid condition value.", vbExclamation, "Alert Warning")
                        Me.cmbIndicatorPricePattern.Focus()
                    End If
            End Select
        Catch ex As Exception
            Call AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
        Return ptCond
    End Function
#End Region

#End Region

End Class
