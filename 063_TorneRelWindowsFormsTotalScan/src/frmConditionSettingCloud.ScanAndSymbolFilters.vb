' Collects the scan settings a user picks on this form and runs the scan through the shared
' wcRefTotalScan object, which RefTotalScan exposes and the sector and industry loaders read
' directly. InitialSymbolType fills the symbol-type list and selects the scan's current type.
' SetSymbolType then checks the pick and switches the sector and industry combos on or off.
' RefreshConditons draws one grid row per condition and ties each row to its condition through the
' row's Tag. Scan needs at least one ticked row; it writes the ticks back to the conditions,
' copies the combo choices to the scan object, runs it and closes the form with Yes. Each method
' catches its own exceptions and sends them to AddErrorToLog instead of rethrowing them.
Partial Public Class frmConditionSettingCloud
    Inherits System.Windows.Forms.Form

#Region "Property"
    Public Property Temp() As List(Of clsTemp)
        Set(ByVal value As List(Of clsTemp))
            oTemp = value
        End Set
        Get
            Return oTemp
        End Get
    End Property

    ''' <summary>
    ''' InitialIndustry and InitialSector read the same wcRefTotalScan field directly, so this
    ''' property must be set before they run.
    ''' </summary>
    Public Property RefTotalScan() As wcTotalScan
        Set(ByVal value As wcTotalScan)
            wcRefTotalScan = value
        End Set
        Get
            Return wcRefTotalScan
        End Get
    End Property
#End Region

#Region "Methods"

    ''' <summary>
    ''' Looks only at column 0, where RefreshConditons always puts the checkbox cell, and returns
    ''' True at the first ticked row. It keeps the function's default of False when the grid is
    ''' empty, when no box is ticked, or when an exception is logged. CBool turns an unset cell
    ''' value into False.
    ''' </summary>
    Private Function CheckedItems() As Boolean
        Try
            Dim chkcell As DataGridViewCheckBoxCell

            For Each row As DataGridViewRow In dgvConditions.Rows
                If TypeOf row.Cells(0) Is DataGridViewCheckBoxCell Then
                    chkcell = DirectCast(row.Cells(0), DataGridViewCheckBoxCell)
                    If CBool(chkcell.Value) Then
                        CheckedItems = True
                        Exit For
                    End If
                End If
            Next
            chkcell = Nothing

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Function
    ''' <summary>
    ''' Rows whose Tag is not in RefTotalScan's condition list are skipped, so only conditions the
    ''' scan object still owns are updated.
    ''' </summary>
    Private Sub SetActiveConditions()
        Try

            For Each row As DataGridViewRow In dgvConditions.Rows
                If RefTotalScan.oConditions.Conditions.Contains(CType(row.Tag, clsCondition)) Then
                    If TypeOf row.Cells(0) Is DataGridViewCheckBoxCell Then
                        ' Each row's Tag holds its condition, so the tick is written to that
                        ' condition whatever order the grid rows are in.
                        CType(row.Tag, clsCondition).Active = CBool(row.Cells(0).Value)
                    End If
                End If
            Next row

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Runs when at least one condition is ticked. SetActiveConditions comes first so the scan
    ''' object sees the current ticks before InitializeProblemsCondition and Scan run.
    ''' </summary>
    Private Sub Scan()
        Try

            ' AndAlso skips the row walk in CheckedItems when the grid has no rows.
            If dgvConditions.RowCount > 0 AndAlso CheckedItems() Then
                SetActiveConditions()
                RefTotalScan.InitializeProblemsCondition(True)
                RefTotalScan.PeriodTechnical = cmbPeriod.Text
                RefTotalScan.SymbolType = GetSymbolType(CStr(cmbSymbolType.SelectedItem), RefTotalScan.CurMyFavorite)
                CheckIsSelectedCriteria()
                ' The sector and industry selections are passed even when SetSymbolType has
                ' disabled those combos. The scan object gets whatever item is still selected in
                ' each one.
                RefTotalScan.Scan(CStr(cmbSector.SelectedItem), CStr(cmbIndustry.SelectedItem))
                ' Setting DialogResult closes the form when it was shown modally, and the caller
                ' receives Yes.
                DialogResult = System.Windows.Forms.DialogResult.Yes
            Else
                MsgBox("Please select a condition.", MsgBoxStyle.Exclamation, "Alert Warning")
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' ListOfIndustry holds entries separated by "|", and only the first ";" field of each entry is
    ''' shown. For example, "Agro;1|Food;2|" adds "Agro" and "Food" and skips the empty trailing
    ''' entry. bInitialIndustry makes the list load only once, but the selection is applied again on
    ''' every call.
    ''' </summary>
    Private Sub InitialIndustry()
        Dim strSplitAll(), strSplit() As String
        Try

            If wcRefTotalScan.ListOfIndustry <> "" Then
                If bInitialIndustry = False Then
                    cmbIndustry.Items.Clear()

                    'Add industry to combobox
                    strSplitAll = Split(wcRefTotalScan.ListOfIndustry, "|", , CompareMethod.Text)
                    Dim n As Integer
                    For n = 0 To strSplitAll.Length - 1
                        If strSplitAll(n) <> "" Then
                            strSplit = Split(strSplitAll(n), ";", , CompareMethod.Text)
                            If strSplit(0) <> "" Then cmbIndustry.Items.Add(strSplit(0))
                        End If
                    Next
                    strSplit = Nothing
                    strSplitAll = Nothing
                End If

                If wcRefTotalScan.Industry <> "" Then
                    cmbIndustry.SelectedItem = wcRefTotalScan.Industry
                Else
                    ' With no saved industry, the first item is picked. If no entry produced a
                    ' name, this index is out of range, the catch logs it, and bInitialIndustry
                    ' stays False so the next call rebuilds the list.
                    cmbIndustry.SelectedIndex = 0
                End If
                bInitialIndustry = True
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Works like InitialIndustry, but uses ListOfSectors, Sector and bInitialSector. Entries are
    ''' split on "|" and the first ";" field of each becomes a combo item.
    ''' </summary>
    Private Sub InitialSector()
        Dim strSplitAll(), strSplit() As String
        Try
            If wcRefTotalScan.ListOfSectors <> "" Then
                If bInitialSector = False Then
                    cmbSector.Items.Clear()

                    'Add sector to combobox
                    strSplitAll = Split(wcRefTotalScan.ListOfSectors, "|", , CompareMethod.Text)
                    Dim n As Integer
                    For n = 0 To strSplitAll.Length - 1
                        If strSplitAll(n) <> "" Then
                            strSplit = Split(strSplitAll(n), ";", , CompareMethod.Text)
                            If strSplit(0) <> "" Then cmbSector.Items.Add(strSplit(0))
                        End If
                    Next
                    strSplit = Nothing
                    strSplitAll = Nothing
                End If

                If wcRefTotalScan.Sector <> "" Then
                    cmbSector.SelectedItem = wcRefTotalScan.Sector
                Else
                    cmbSector.SelectedIndex = 0
                End If
                bInitialSector = True
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' The scan button is disabled first, so picking a dashed separator row leaves it off. It is
    ''' turned back on only for a real choice when the grid has conditions.
    ''' </summary>
    Public Sub SetSymbolType()
        Dim enumSymbol As enumSymbolType
        Dim strSymbol As String
        Try
            ' Clear first
            btnScanValue.Enabled = False

            strSymbol = cmbSymbolType.SelectedItem.ToString
            ' The dashed rows that InitialSymbolType adds between item groups contain this run of
            ' dashes. They only separate groups and cannot be used as a symbol type.
            If InStr(strSymbol, "----------", CompareMethod.Text) > 0 Then
                MsgBox("Please re-check your symbol type agian !", MsgBoxStyle.Exclamation, "Warning!")
                cmbSymbolType.Focus()
                Exit Sub
            End If

            ' Check scan condition enable
            If dgvConditions.Rows.Count > 0 Then btnScanValue.Enabled = True

            enumSymbol = GetSymbolType(CStr(cmbSymbolType.SelectedItem), RefTotalScan.CurMyFavorite)

            ' INDUSTRY shows only the industry combo and SECTOR only the sector combo. Every other
            ' type shows both combos but disables them.
            Select Case enumSymbol
                Case enumSymbolType.INDUSTRY
                    cmbIndustry.Enabled = True
                    cmbSector.Visible = False
                    cmbIndustry.Visible = True
                    cmbIndustry.Focus()
                Case enumSymbolType.SECTOR
                    cmbSector.Enabled = True
                    cmbIndustry.Visible = False
                    cmbSector.Visible = True
                    cmbSector.Focus()
                Case Else
                    cmbIndustry.Visible = True
                    cmbSector.Visible = True
                    cmbIndustry.Enabled = False
                    cmbSector.Enabled = False
            End Select
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing until a fundamental value is chosen. Operator indexes 6 and 7 force value mode
    ''' and open both text boxes. Any other operator opens only the first box in value mode, or only
    ''' the compare-field combo in field mode. Both boxes are cleared afterwards, so changing the
    ''' operator always drops any values already typed.
    ''' </summary>
    Private Sub SetOperatorChange()
        Try

            If cmbFundamentalValue.SelectedItem Is Nothing Then Exit Sub

            Select Case cmbOperatorFund.SelectedIndex
                Case 6, 7
                    rdbFieldsFund.Checked = False
                    rdbValueFund.Checked = True
                    txtValue1.Enabled = True
                    txtValue2.Enabled = True
                    ' The colours are copied from the txtEnabled and txtDisabled controls, so
                    ' restyling those two controls changes these boxes too.
                    txtValue1.BackColor = txtEnabled.BackColor
                    txtValue2.BackColor = txtEnabled.BackColor
                Case Else
                    If rdbValueFund.Checked Then
                        txtValue1.Enabled = True
                        txtValue2.Enabled = False
                        txtValue1.BackColor = txtEnabled.BackColor
                        txtValue2.BackColor = txtDisabled.BackColor
                    Else
                        cmbFieldsFundamentalCompareValue.Enabled = True
                        txtValue1.Enabled = False
                        txtValue2.Enabled = False
                        txtValue1.BackColor = txtDisabled.BackColor
                        txtValue2.BackColor = txtDisabled.BackColor
                    End If
            End Select

            txtValue1.Text = ""
            txtValue2.Text = ""

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' With no argument, the grid is rebuilt from RefTotalScan's whole condition list. With a
    ''' condition, one row is added for it. Cells are always the checkbox, label, edit button and
    ''' delete button in that order, and CheckedItems and SetActiveConditions rely on the checkbox
    ''' being at index 0.
    ''' </summary>
    Public Sub RefreshConditons(Optional ByVal oCondition As clsCondition = Nothing)
        Try

            Dim newDataCellBtnEdit As DataGridViewButtonCell
            Dim newDataCellBtnDelete As DataGridViewButtonCell
            Dim newDataCellCheck As DataGridViewCheckBoxCell
            Dim newDataCellLabel As DataGridViewTextBoxCell
            Dim row As DataGridViewRow
            Dim colorProblem As New Color

            colorProblem = Color.Firebrick
            row = Nothing
            If oCondition Is Nothing Then
                dgvConditions.Rows.Clear()
                For Each oCondition In RefTotalScan.oConditions.Conditions
                    row = New DataGridViewRow()
                    newDataCellCheck = New DataGridViewCheckBoxCell()
                    newDataCellCheck.Value = oCondition.Active
                    newDataCellCheck.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    row.Cells.Add(newDataCellCheck)
                    newDataCellLabel = New DataGridViewTextBoxCell()
                    ' A period that is empty or "Day" shows the condition text alone. Any other
                    ' period is added as a suffix, so a period of "Week" gives "<condition>
                    ' (Period : Week)".
                    If oCondition.Period = "" OrElse oCondition.Period = "Day" Then
                        newDataCellLabel.Value = oCondition.Condition
                    Else
                        newDataCellLabel.Value = oCondition.Condition & " (Period : " & oCondition.Period & ")"
                    End If
                    ' A condition whose Problems flag is False is drawn in firebrick with a
                    ' strikeout copy of the grid's default font.
                    If oCondition.Problems = False Then
                        newDataCellLabel.Style.ForeColor = colorProblem
                        newDataCellLabel.Style.Font = New Font(dgvConditions.DefaultCellStyle.Font.Name, dgvConditions.DefaultCellStyle.Font.Size, FontStyle.Strikeout)
                    End If
                    row.Cells.Add(newDataCellLabel)
                    newDataCellBtnDelete = New DataGridViewButtonCell()
                    newDataCellBtnEdit = New DataGridViewButtonCell()
                    row.Cells.Add(newDataCellBtnEdit)
                    newDataCellBtnDelete.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    row.Cells.Add(newDataCellBtnDelete)
                    ' The row holds its condition in Tag, and the condition holds its row in
                    ' lvitem. SetActiveConditions uses this link in one direction and lvitem gives
                    ' the other.
                    row.Tag = oCondition
                    dgvConditions.Rows.Add(row)
                    oCondition.lvitem = row
                Next
            Else
                row = New DataGridViewRow()
                newDataCellCheck = New DataGridViewCheckBoxCell()
                newDataCellCheck.Value = oCondition.Active
                newDataCellCheck.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                row.Cells.Add(newDataCellCheck)
                newDataCellLabel = New DataGridViewTextBoxCell()
                If oCondition.Period = "" OrElse oCondition.Period = "Day" Then
                    newDataCellLabel.Value = oCondition.Condition
                Else
                    newDataCellLabel.Value = oCondition.Condition & " (Period : " & oCondition.Period & ")"
                End If
                If oCondition.Problems = False Then
                    newDataCellLabel.Style.ForeColor = colorProblem
                    newDataCellLabel.Style.Font = New Font(dgvConditions.DefaultCellStyle.Font.Name, dgvConditions.DefaultCellStyle.Font.Size, FontStyle.Strikeout)
                End If
                row.Cells.Add(newDataCellLabel)
                newDataCellBtnDelete = New DataGridViewButtonCell()
                newDataCellBtnEdit = New DataGridViewButtonCell()
                row.Cells.Add(newDataCellBtnEdit)
                newDataCellBtnDelete.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                row.Cells.Add(newDataCellBtnDelete)
                row.Tag = oCondition
                dgvConditions.Rows.Add(row)
            End If
            ' The For Each above reuses the parameter as its loop variable. After a full rebuild
            ' it therefore holds the last condition, whose lvitem is set to the last row again.
            ' When the list is empty it stays Nothing and is skipped.
            If Not oCondition Is Nothing Then oCondition.lvitem = row
            row = Nothing
            newDataCellCheck = Nothing
            newDataCellLabel = Nothing
            newDataCellBtnDelete = Nothing
            colorProblem = Nothing

            ' Clear and scan are both disabled when the grid ends up empty and both enabled when
            ' it has rows.
            btnClear.Enabled = False
            btnScanValue.Enabled = False
            If dgvConditions.Rows.Count > 0 Then
                btnScanValue.Enabled = True
                btnClear.Enabled = True
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one ";"-separated string of combo items. TFEX, DR, DRx, SET50FF and SET100FF are
    ''' added only when their flags are set. Element groups and favourites follow, each group after
    ''' a dashed separator item.
    ''' </summary>
    Public Sub InitialSymbolType()
        Dim strSplit() As String = Nothing
        Dim strSelection As String = RefTotalScan.SymbolType.ToString
        Dim strType, strItem, strSeparate As String
        Dim strSET50FFItem As String = ""
        Dim strSET100FFItem As String = ""

        strSeparate = "sSET"

        Try


            If bIsSupportSET50FF = True Then strSET50FFItem = ";" & strSET50FFUseName
            If bIsSupportSET100FF = True Then strSET100FFItem = ";" & strSET100FFUseName

            If bSupportTfex Then
                strType = "ALL MARKET;ALL SECTOR;SET;" & strSETNotDW & _
                    ";MAI;SET50;SET100;" & strSeparate & ";SETWB;SETCLMV;SETHD;" & _
                    strSETTHSIUseName & strSET50FFItem & strSET100FFItem & ";INDUSTRY;SECTOR;WARRANT;DERIVATIVE WARRANT;TFEX"
                If bIsSupportDRGroup Then strType &= ";DR"
                If bIsSupportDRxGroup Then strType &= ";DRx"
            Else
                strType = "ALL MARKET;ALL SECTOR;SET;" & strSETNotDW & _
                   ";MAI;SET50;SET100;" & strSeparate & ";SETWB;SETCLMV;SETHD;" & _
                    strSETTHSIUseName & strSET50FFItem & strSET100FFItem & ";INDUSTRY;SECTOR;WARRANT;DERIVATIVE WARRANT"
                If bIsSupportDRGroup Then strType &= ";DR"
                If bIsSupportDRxGroup Then strType &= ";DRx"
            End If

            If RefTotalScan.AllowUseElement4 AndAlso dictElementSymbolGroup IsNot Nothing AndAlso dictElementSymbolGroup.Count > 0 Then
                strType &= ";----------------------------------------------;"
                For Each strItem In dictElementSymbolGroup.Keys
                    strType &= strItem & ";"
                Next
                ' The key loop leaves a trailing ";" that would otherwise split into an empty
                ' combo item.
                strType = strType.Substring(0, strType.Length - 1)
            End If
            If RefTotalScan.AllowUseFavorite AndAlso dictMyFavorite IsNot Nothing AndAlso dictMyFavorite.Count > 0 Then
                strType &= ";----------------------------------------------;"
                For Each strItem In dictMyFavorite.Keys
                    strType &= strItem & ";"
                Next
                strType = strType.Substring(0, strType.Length - 1)
            End If
            strSplit = Split(strType, ";", , CompareMethod.Text)

            ' The scan's SymbolType name is mapped to the text shown in the combo, so
            ' "ALL_MARKET", "ALL MARKET" and "ALL" all select "ALL MARKET".
            If strSelection.ToUpper = "ALL_MARKET" OrElse strSelection.ToUpper = "ALL MARKET" OrElse strSelection.ToUpper = "ALL" Then
                strSelection = "ALL MARKET"
            ElseIf strSelection.ToUpper = "ALL_SECTOR" Then
                strSelection = "ALL SECTOR"
            End If

            ' For custom and element-group types, the item to select is the stored group name in
            ' CurMyFavorite. If that name is no longer a key of its dictionary, ALL MARKET is
            ' selected instead.
            If RefTotalScan.SymbolType = enumSymbolType.CUSTOMIZE Then
                If dictMyFavorite.ContainsKey(RefTotalScan.CurMyFavorite) Then
                    strSelection = RefTotalScan.CurMyFavorite
                Else
                    strSelection = "ALL MARKET"
                End If
            ElseIf RefTotalScan.SymbolType = enumSymbolType.ELEMENTS4 Then
                If dictElementSymbolGroup.ContainsKey(RefTotalScan.CurMyFavorite) Then
                    strSelection = RefTotalScan.CurMyFavorite
                Else
                    strSelection = "ALL MARKET"
                End If
            End If

            ' The items are replaced before the selection is assigned, so SelectedItem can match
            ' an entry from the new list.
            cmbSymbolType.Items.Clear()
            cmbSymbolType.Items.AddRange(strSplit)

            ' Maps enum-style names to their display labels. For example, SETEXCLUDEDW becomes the
            ' configured strSETNotDW text and DERIVATIVEWARRANT becomes "DERIVATIVE WARRANT".
            If strSelection.Trim.ToUpper = "SETEXCLUDEDW" Then
                strSelection = strSETNotDW
            ElseIf strSelection.Trim.ToUpper = "DERIVATIVEWARRANT" Then
                strSelection = "DERIVATIVE WARRANT"
            End If

            If strSelection.Trim.ToUpper = "L_I_ETF" Then strSelection = "L&I ETF"
            ' When renaming is on, "SETTHSI" is shown under the strSETTHSIUseName text that was
            ' used when the list was built, so the selection matches an existing item.
            If bIsSupportSETTHSIChangeName = True AndAlso strSelection = "SETTHSI" Then strSelection = strSETTHSIUseName
            cmbSymbolType.SelectedItem = strSelection
            strSplit = Nothing

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

End Class
