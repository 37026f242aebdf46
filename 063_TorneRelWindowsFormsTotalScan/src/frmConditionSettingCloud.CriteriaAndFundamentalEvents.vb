' Manages saved scan criteria and the condition grid on the condition-setting form. LoadCriteria
' applies a chosen criteria to RefTotalScan and syncs the symbol type, industry and sector combos.
' AddCriteria and AddReplaceCriteria turn the grid's conditions into one delimited string, then
' add or overwrite an entry in mdlMain.dictCriteria. Each change is also queued in Temp, which
' SetTempToDefault clears. InitialCriteria rebuilds the criteria combo after each add and on form
' load. The load handler resets the shared flags before building the lists, and the grid click
' handler toggles, deletes or opens a condition for editing.
Partial Public Class frmConditionSettingCloud
    Inherits System.Windows.Forms.Form



    Private Sub LoadCriteria()
        Try
            ' Nothing happens until bLoaded is True, so selection changes made while the form is
            ' still filling its combos do not trigger a load.
            If bLoaded = True Then
                If cmbDefaultCriteria.SelectedItem IsNot Nothing AndAlso TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria Then
                    If (MsgBox("Do you want to load criteria '" & cmbDefaultCriteria.Text & "' ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes) _
                    Then
                        Dim crit As clsCriteria
                        crit = DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria)
                        ' The scan's current conditions are copied to strOldScanCondition, then
                        ' emptied, before LoadConditions is called with the criteria's name.
                        strOldScanCondition = RefTotalScan.Conditions
                        RefTotalScan.Conditions = ""
                        RefTotalScan.LoadConditions(crit.Criteria)
                        If (crit IsNot Nothing) Then
                            Dim strSymbolType As String
                            strSymbolType = crit.SymbolType.ToString
                            If (strSymbolType <> "") Then
                                ' For CUSTOMIZE and ELEMENTS4 the combo lists a favorite's name
                                ' rather than the enum name, so the stored MyCurFavorite is shown
                                ' instead.
                                If crit.SymbolType = enumSymbolType.CUSTOMIZE OrElse crit.SymbolType = enumSymbolType.ELEMENTS4 Then
                                    strSymbolType = crit.MyCurFavorite
                                Else
                                    ' Enum names are mapped to combo display text, for example
                                    ' ALL_MARKET or ALL become "ALL MARKET" and ALL_SECTOR becomes
                                    ' "ALL SECTOR".
                                    Select Case strSymbolType
                                        Case "ALL", "ALL_MARKET"
                                            strSymbolType = "ALL MARKET"
                                        Case "ALL MARKET"
                                            strSymbolType = "ALL MARKET"
                                        Case "ALL SECTOR", "ALL_SECTOR"
                                            strSymbolType = "ALL SECTOR"
                                    End Select
                                End If
                                ' A second mapping on the trimmed upper-case text covers names
                                ' that the first mapping does not change. For example,
                                ' DERIVATIVEWARRANT becomes "DERIVATIVE WARRANT" and SETEXCLUDEDW
                                ' becomes the value of strSETNotDW.
                                Select Case strSymbolType.Trim.ToUpper
                                    Case "SETEXCLUDEDW"
                                        strSymbolType = strSETNotDW
                                    Case "DERIVATIVEWARRANT"
                                        strSymbolType = "DERIVATIVE WARRANT"
                                End Select
                                If strSymbolType.Trim.ToUpper = "L_I_ETF" Then
                                    strSymbolType = "L&I ETF"
                                End If
                                ' The string is assigned as the selected item, so it must match a
                                ' combo entry exactly, including case and spacing.
                                cmbSymbolType.SelectedItem = strSymbolType
                            Else
                                cmbSymbolType.SelectedIndex = 0
                            End If
                            ' An empty industry or sector resets that combo to its first entry
                            ' instead of leaving the previous selection.
                            If (crit.Industry <> "") Then
                                cmbIndustry.SelectedItem = crit.Industry
                            Else
                                cmbIndustry.SelectedIndex = 0
                            End If
                            If (crit.Sector <> "") Then
                                cmbSector.SelectedItem = crit.Sector
                            Else
                                cmbSector.SelectedIndex = 0
                            End If
                        End If
                        crit = Nothing
                        SetDoneEditCondition()
                    End If
                End If
            End If
            ' Focus moves to the scan button whether the load was confirmed, declined or skipped.
            btnScanValue.Focus()
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the selected saved criteria with the grid's conditions and the current filter
    ''' combos. It only acts when the selection is a clsCriteria whose trimmed name is already a key
    ''' in mdlMain.dictCriteria.
    ''' </summary>
    Private Sub AddReplaceCriteria()
        Dim oCond As clsCondition = Nothing
        Dim strConditions As String = ""
        Dim crit As clsCriteria = Nothing
        Dim xrow As DataGridViewRow
        Dim strName As String
        Try
            If cmbDefaultCriteria.SelectedItem IsNot Nothing AndAlso TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria Then
                For Each xrow In dgvConditions.Rows
                    If TypeOf xrow.Tag Is clsCondition Then
                        oCond = DirectCast(xrow.Tag, clsCondition)
                        ' One record per condition, ending in "|":
                        ' Active;Condition;;ConditionType;IndicatorType;FieldType1;FieldType2;Sql1;Sql2.
                        ' For example, an active condition "X" with types 1,2,3,4 and SQL "a","b"
                        ' gives "True;X;;1;2;3;4;a;b|". Rows whose Tag is not a clsCondition are
                        ' skipped.
                        strConditions &= oCond.Active & ";" & oCond.Condition & ";;" & CInt(oCond.ConditionType) & ";" & CInt(oCond.IndicatorType) & ";" & CInt(oCond.FieldType1) & ";" & CInt(oCond.FieldType2) & ";" & oCond.Sql1 & ";" & oCond.Sql2 & "|"
                    End If
                Next
                mdlFunctions.NormalizeString(strConditions)
                crit = DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria)
                strName = crit.Criteria.Trim
                If mdlMain.dictCriteria.ContainsKey(strName) Then
                    mdlMain.dictCriteria(strName).Criteria = strName
                    ' SetPeriod must run before SavePeriod is read, because SavePeriod is appended
                    ' after ":" as the last part of the stored conditions string.
                    RefTotalScan.SetPeriod()
                    mdlMain.dictCriteria(strName).Conditions = strConditions & ":" & RefTotalScan.SavePeriod
                    mdlMain.dictCriteria(strName).SymbolType = mdlFunctions.GetSymbolType(CStr(cmbSymbolType.SelectedItem), RefTotalScan.CurMyFavorite)
                    mdlMain.dictCriteria(strName).Industry = CType(cmbIndustry.SelectedItem, String)
                    mdlMain.dictCriteria(strName).Sector = CType(cmbSector.SelectedItem, String)
                    ' The dictionary entry's values are copied back onto the combo item, including
                    ' its Period, which this method does not set itself.
                    DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria).Criteria = mdlMain.dictCriteria(strName).Criteria
                    DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria).Conditions = mdlMain.dictCriteria(strName).Conditions
                    DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria).SymbolType = mdlMain.dictCriteria(strName).SymbolType
                    DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria).Industry = mdlMain.dictCriteria(strName).Industry
                    DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria).Sector = mdlMain.dictCriteria(strName).Sector
                    DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria).Period = mdlMain.dictCriteria(strName).Period
                    ' MyCurFavorite is cleared first and refilled only for CUSTOMIZE or ELEMENTS4,
                    ' so other symbol types never keep a stale favorite name.
                    DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria).MyCurFavorite = ""
                    If (DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria).SymbolType = enumSymbolType.CUSTOMIZE OrElse DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria).SymbolType = enumSymbolType.ELEMENTS4) Then
                        DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria).MyCurFavorite = cmbSymbolType.SelectedItem.ToString
                    End If
                    '--- add to temp for saving later if user click Save in combobox ---
                    Dim tmp As New clsTemp With {.Action = enumAction.REPLACE, .Criteria = CType(cmbDefaultCriteria.SelectedItem, clsCriteria)}
                    ' The REPLACE record stays only in Temp here, to be written out if the user
                    ' later saves from the combo.
                    Temp.Add(tmp)
                End If
            End If
            crit = Nothing
            oCond = Nothing
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the grid's conditions either as a replacement or as a new named criteria. It needs a
    ''' selection in the criteria combo and at least one grid row; otherwise the user is warned.
    ''' </summary>
    Private Sub AddCriteria()
        Dim bIsAdd As Boolean
        Dim crit As clsCriteria
        Dim oCond As clsCondition
        Dim xrow As DataGridViewRow
        Try
            If cmbDefaultCriteria.SelectedItem IsNot Nothing AndAlso dgvConditions.Rows.Count > 0 Then
                crit = Nothing
                If TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria Then
                    crit = DirectCast(cmbDefaultCriteria.SelectedItem, clsCriteria)
                End If
                ' Choosing the separator line between standard and user criteria cancels the
                ' action.
                If Not TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria AndAlso cmbDefaultCriteria.Text = "-------------------------------------------------------" Then Exit Sub
                ' The user is offered a replace only for a non-standard saved criteria or typed
                ' text other than "Select Criteria". No adds a new entry, Yes calls
                ' AddReplaceCriteria, and Cancel does neither. Standard criteria and the
                ' placeholder always go straight to adding.
                If Not (crit IsNot Nothing AndAlso crit.IsStandard) AndAlso (TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria OrElse cmbDefaultCriteria.Text <> "Select Criteria") Then
                    Select Case MessageBox.Show("Do you want replace criteria '" & cmbDefaultCriteria.Text.Trim & "' ?", "Confirm", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                        Case System.Windows.Forms.DialogResult.No
                            bIsAdd = True
                        Case System.Windows.Forms.DialogResult.Yes
                            AddReplaceCriteria()
                    End Select
                Else
                    bIsAdd = True
                End If
                If bIsAdd Then
                    Dim strConditions As String = ""
                    Dim crite As New clsCriteria
                    Dim strName As String
                    Dim strIndustry As String
                    Dim strSector As String
                    Dim strSymbolType As String
                    ' The name prompt is created once and reused on later calls, using a 14-point
                    ' font when the scan runs in cloud mode.
                    If (frmInputBox Is Nothing) Then
                        frmInputBox = New frmInput
                        If RefTotalScan.IsCloud Then
                            frmInputBox.Font = New Font(frmInputBox.Font.FontFamily.Name, 14)
                        End If
                    End If
                    frmInputBox.ShowDialog()
                    If frmInputBox.DialogResult = System.Windows.Forms.DialogResult.OK Then
                        strName = frmInputBox.Input
                        ' bAdded stays True only while the new criteria is being built and
                        ' registered.
                        bAdded = True
                        For Each xrow In dgvConditions.Rows
                            If TypeOf xrow.Tag Is clsCondition Then
                                oCond = DirectCast(xrow.Tag, clsCondition)
                                strConditions &= oCond.Active & ";" & oCond.Condition & ";;" & CInt(oCond.ConditionType) & ";" & CInt(oCond.IndicatorType) & ";" & CInt(oCond.FieldType1) & ";" & CInt(oCond.FieldType2) & ";" & oCond.Sql1 & ";" & oCond.Sql2 & "|"
                            End If
                        Next
                        mdlFunctions.NormalizeString(strConditions)
                        ' The symbol type is stored as its integer text and converted back to the
                        ' enum below, so crite.SymbolType holds the same value GetSymbolType
                        ' returned.
                        strSymbolType = CStr(CInt(mdlFunctions.GetSymbolType(cmbSymbolType.SelectedItem.ToString, RefTotalScan.CurMyFavorite)))
                        strIndustry = CType(cmbIndustry.SelectedItem, String)
                        strSector = CType(cmbSector.SelectedItem, String)
                        RefTotalScan.SetPeriod()
                        crite.Criteria = strName
                        ' The conditions string uses the same record format as AddReplaceCriteria,
                        ' followed by ":" and the saved period.
                        crite.Conditions = strConditions & ":" & RefTotalScan.SavePeriod
                        crite.Industry = strIndustry
                        crite.Sector = strSector
                        crite.SymbolType = CType(strSymbolType, enumSymbolType)
                        crite.MyCurFavorite = ""
                        If (crite.SymbolType = enumSymbolType.ELEMENTS4 OrElse crite.SymbolType = enumSymbolType.CUSTOMIZE) Then
                            crite.MyCurFavorite = cmbSymbolType.SelectedItem.ToString
                        End If
                        ' Dictionary.Add throws on a duplicate name; the exception is logged by
                        ' the Catch, so nothing is queued in Temp and the combo is not rebuilt.
                        mdlMain.dictCriteria.Add(crite.Criteria, crite)
                        '--- add to temp for saving later if user click Save in combobox ---
                        Dim tmp As New clsTemp With {.Action = enumAction.ADD, .Criteria = crite}
                        Temp.Add(tmp)
                        ' The combo is rebuilt and the new entry is selected by its name.
                        InitialCriteria(crite.Criteria)
                        SetDoneEditCondition()
                        bAdded = False
                    End If
                    Exit Sub
                End If
            Else
                MsgBox("Please select a condition.", MsgBoxStyle.Exclamation, "Alert Warning")
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the criteria combo in this order: the "Select Criteria" placeholder at index 0,
    ''' then standard criteria, then a separator line and user criteria sorted by name. If strAdded
    ''' is given, that name is selected.
    ''' </summary>
    Private Sub InitialCriteria(Optional ByVal strAdded As String = "")
        Dim lst As New List(Of clsCriteria)
        Try

            cmbDefaultCriteria.Items.Clear()
            cmbDefaultCriteria.Items.Add("Select Criteria")
            ' With no criteria in RefTotalScan, only the placeholder is added and no item is
            ' selected.
            If RefTotalScan.Criteria IsNot Nothing AndAlso RefTotalScan.Criteria.Count > 0 Then

                Dim oStandard As New Dictionary(Of String, clsCriteria)
                Dim oNormal As New Dictionary(Of String, clsCriteria)
                Dim oSort As New List(Of clsCriteria)
                Dim key As String
                Dim crit As clsCriteria

                For Each key In RefTotalScan.Criteria.Keys
                    crit = RefTotalScan.Criteria(key)
                    If crit.IsStandard Then
                        ' Standard criteria are keyed by their number, so two standard entries
                        ' with the same No keep only the first one met.
                        If Not oStandard.ContainsKey(CStr(crit.No)) Then
                            oStandard.Add(CStr(crit.No), crit)
                        End If
                    Else
                        ' User criteria are keyed by name, so a repeated name keeps only the first
                        ' one met.
                        If Not oNormal.ContainsKey(crit.Criteria) Then
                            oNormal.Add(crit.Criteria, crit)
                            oSort.Add(crit)
                        End If
                    End If
                Next

                For Each crit In oStandard.Values
                    cmbDefaultCriteria.Items.Add(crit)
                Next

                If oNormal.Count > 0 Then
                    lst.Clear()
                    cmbDefaultCriteria.Items.Add("-------------------------------------------------------")

                    oSort.Sort(AddressOf mdlFunctions.SortCriteriaNameAsc)
                    For Each crit In oSort
                        lst.Add(crit)
                    Next
                    lst.Sort(AddressOf mdlFunctions.SortCriteriaNameAsc)
                    cmbDefaultCriteria.Items.AddRange(lst.ToArray)
                End If

                If strAdded = "" Then
                    ' The placeholder is chosen when the saved choice is the placeholder itself,
                    ' or when it is empty and the symbol type is not ALL_MARKET. Otherwise the
                    ' saved name is used if mdlMain.dictCriteria holds it, and DefaultCriteria is
                    ' used if not.
                    If RefTotalScan.SaveCriteria = "Select Criteria" OrElse (RefTotalScan.SaveCriteria = "" AndAlso Not RefTotalScan.SymbolType = enumSymbolType.ALL_MARKET) Then
                        cmbDefaultCriteria.SelectedIndex = 0
                    Else
                        If RefTotalScan.SaveCriteria <> "" AndAlso mdlMain.dictCriteria.ContainsKey(RefTotalScan.SaveCriteria) Then
                            cmbDefaultCriteria.Text = RefTotalScan.SaveCriteria
                        Else
                            cmbDefaultCriteria.Text = RefTotalScan.DefaultCriteria
                        End If
                    End If
                Else
                    cmbDefaultCriteria.Text = strAdded
                End If
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the pending add/replace list, so later saves only see changes made after this point.
    ''' </summary>
    Private Sub SetTempToDefault()
        Try
            '--- when add or remove ---
            Temp.Clear()
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Flags are reset and Temp is cleared before any list is filled, so selection events raised
    ''' while building the combos see an unloaded, unchanged form.
    ''' </summary>
    Private Sub frmConditionSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        bDoProcess = False
        Try

            bLoaded = False
            bDefault = False
            bAdded = False
            bRemoved = False
            strOldScanCondition = ""
            '--- clear temp every time we press save edit ---
            SetTempToDefault()
            InitialCriteria()
            '---must before initial basic indicator---
            InitialIndicatorProcess()
            InitialSymbolType()
            InitialIndustry()
            InitialSector()
            SetDefaultControl()
            RefTotalScan.InitializeProblemsCondition(False)
            RefreshConditons(Nothing)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
        End Try
    End Sub

    Private Sub cmbIndicatorFund_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbIndicatorFund.SelectedIndexChanged
        If (cmbIndicatorFund.SelectedItem Is Nothing AndAlso (TypeOf cmbIndicatorFund.SelectedItem Is clsPricePatternDisplay)) Then
            Exit Sub
        End If
        ' Refreshes the fundamental value choices for the newly selected indicator.
        InitialDisplayFundamentalValue()
    End Sub

    Private Sub cmbFundamentalValue_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFundamentalValue.SelectedIndexChanged
        If (cmbFundamentalValue.SelectedItem Is Nothing AndAlso (TypeOf cmbFundamentalValue.SelectedItem Is clsConfiguration)) Then
            Exit Sub
        End If

        ' bDoFlagFixBug is True only while InitialDisplayFundamentalCompareValue runs from this
        ' handler.
        bDoFlagFixBug = True
        InitialDisplayFundamentalCompareValue()
        bDoFlagFixBug = False
    End Sub

    Private Sub cmbOperatorFund_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbOperatorFund.SelectedIndexChanged
        ' Changes made while a condition is being loaded for editing do not run SetOperatorChange.
        If bActionEdit = True Then Exit Sub
        SetOperatorChange()
        txtValue1.Focus()
    End Sub

    Private Sub dgvConditions_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvConditions.CellClick
        Try

            ' Column 0 is the active check box. The toggled value is copied to the condition's
            ' Active field, which is what the saved records write first.
            If e.RowIndex >= 0 AndAlso e.ColumnIndex = 0 Then
                Dim cell As DataGridViewCheckBoxCell = DirectCast(dgvConditions.Rows(e.RowIndex).Cells(e.ColumnIndex), DataGridViewCheckBoxCell)
                cell.Value = Not cell.Value
                If dgvConditions.Rows(e.RowIndex).Tag IsNot Nothing AndAlso TypeOf dgvConditions.Rows(e.RowIndex).Tag Is clsCondition Then
                    DirectCast(dgvConditions.Rows(e.RowIndex).Tag, clsCondition).Active = CType(cell.Value, Boolean)
                End If
            ElseIf e.RowIndex >= 0 AndAlso e.ColumnIndex = 3 Then
                Dim oRemove As clsCondition
                oRemove = DirectCast(dgvConditions.Rows(e.RowIndex).Tag, clsCondition)
                Dim strCond As String
                Dim strDisplayCond As String
                ' The period is shown only when it is set and not "Day", for example "X (Period :
                ' Week)".
                If oRemove.Period = "" OrElse oRemove.Period = "Day" Then
                    strDisplayCond = oRemove.Condition
                Else
                    strDisplayCond = oRemove.Condition & " (Period : " & oRemove.Period & ")"
                End If
                strCond = vbCrLf & "'" & strDisplayCond & "'"
                If MessageBox.Show("Do you want to delete this condition ?" & strCond, "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                    ' The condition is removed from the scan's list before its grid row is
                    ' removed. Then problem checks, tooltips, edit state and the scan button are
                    ' all recomputed for the shorter list.
                    RefTotalScan.oConditions.Conditions.Remove(oRemove)
                    DeleteCondition(e.RowIndex)
                    RefTotalScan.InitializeProblemsCondition(False)
                    Dim intRow As Integer
                    For intRow = 0 To dgvConditions.Rows.Count - 1
                        dgvConditions.Rows(intRow).Selected = False
                    Next
                    SetToolTip()
                    SetDoneEditCondition()
                    CheckCanPressScanButton()
                End If
            ElseIf e.RowIndex >= 0 AndAlso e.ColumnIndex = 2 Then
                If (dgvConditions.Rows(e.RowIndex).Tag IsNot Nothing) AndAlso (TypeOf dgvConditions.Rows(e.RowIndex).Tag Is clsCondition) Then
                    Dim obj As clsCondition = DirectCast(dgvConditions.Rows(e.RowIndex).Tag, clsCondition)
                    If (Not obj.Problems) Then
                        SetNotFoundCondition()
                        Exit Sub
                    End If
                    InitialEditCondition(DirectCast(dgvConditions.Rows(e.RowIndex).Tag, clsCondition))
                End If
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

End Class
