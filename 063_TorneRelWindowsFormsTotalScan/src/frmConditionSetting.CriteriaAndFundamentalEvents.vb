' Manages saved scan criteria, each a name plus its conditions, symbol type, industry and sector,
' along with the form's load handler, fundamental and operator combo events and grid clicks.
' LoadCriteria pushes a chosen criteria into RefTotalScan and maps its stored symbol type onto the
' combo's text. AddCriteria either saves the grid's conditions under a new name typed into
' frmInputBox or, after a Yes answer, overwrites the selected custom criteria through
' AddReplaceCriteria. Both save paths turn each grid row's tagged clsCondition into a record,
' append ":" and RefTotalScan.SavePeriod, update dictCriteria and add a clsTemp entry to Temp,
' which SetTempToDefault clears on load. InitialCriteria rebuilds the criteria combo that all
' these methods read from.
Imports TorneRel
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.EncryptCharacter

Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Acts only when bLoaded is True, the combo holds a clsCriteria rather than the "Select
    ''' Criteria" or separator strings, and the user answers Yes; otherwise it only moves focus.
    ''' </summary>
    Private Sub LoadCriteria()
        Try
            If bLoaded Then
                If cmbDefaultCriteria.SelectedItem IsNot Nothing AndAlso TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria Then
                    If MsgBox("Do you want to load criteria " & Chr(39) & cmbDefaultCriteria.Text & Chr(39) & " ?", vbQuestion + vbYesNo, "Confirm") = vbYes Then
                        Dim oCriteria As clsCriteria = cmbDefaultCriteria.SelectedItem

                        ' Backup old scan condition
                        strOldScanCondition = RefTotalScan.Conditions


                        ' Reset to default condition
                        RefTotalScan.Conditions = ""

                        ' The criteria's Criteria value, not its Conditions string, is what is
                        ' handed to LoadConditions, right after Conditions has been emptied.
                        RefTotalScan.LoadConditions(oCriteria.Criteria)

                        If Not oCriteria Is Nothing Then
                            ' The symbol type is turned into text and then mapped to the spelling
                            ' the symbol type combo shows, e.g. "ALL_MARKET" or "ALL" becomes "ALL
                            ' MARKET".
                            Dim strSymbolType As String = oCriteria.SymbolType.ToString()
                            If strSymbolType <> "" Then
                                Dim s As String = strSymbolType
                                ' For CUSTOMIZE and ELEMENTS4 the combo shows a favorites name, so
                                ' MyCurFavorite is selected instead; both save paths fill that
                                ' field only for these two types.
                                If oCriteria.SymbolType = enumSymbolType.CUSTOMIZE OrElse oCriteria.SymbolType = enumSymbolType.ELEMENTS4 Then
                                    s = oCriteria.MyCurFavorite
                                Else
                                    ' Values not listed here pass through unchanged to the checks
                                    ' below.
                                    Select Case s
                                        Case "ALL", "ALL_MARKET", "ALL MARKET"
                                            s = "ALL MARKET"
                                        Case "ALL SECTOR", "ALL_SECTOR"
                                            s = "ALL SECTOR"
                                    End Select
                                End If

                                ' The checks are trimmed and case-insensitive, and they also apply
                                ' to a favorites name taken from the branch above; "SETEXCLUDEDW"
                                ' maps to strSETNotDW and "DERIVATIVEWARRANT" to "DERIVATIVE
                                ' WARRANT".
                                If s.Trim.ToUpper = "SETEXCLUDEDW" Then
                                    s = strSETNotDW
                                ElseIf s.Trim.ToUpper = "DERIVATIVEWARRANT" Then
                                    s = "DERIVATIVE WARRANT"
                                End If

                                If s.Trim.ToUpper = "L_I_ETF" Then
                                    s = "L&I ETF"
                                End If

                                cmbSymbolType.SelectedItem = s
                            Else
                                cmbSymbolType.SelectedIndex = 0
                            End If

                            ' An empty industry or sector falls back to index 0, the first entry
                            ' of that combo.
                            If oCriteria.Industry <> "" Then
                                cmbIndustry.SelectedItem = oCriteria.Industry
                            Else
                                cmbIndustry.SelectedIndex = 0
                            End If

                            If oCriteria.Sector <> "" Then
                                cmbSector.SelectedItem = oCriteria.Sector
                            Else
                                cmbSector.SelectedIndex = 0
                            End If

                        End If

                        oCriteria = Nothing

                        SetDoneEditCondition()
                    End If
                End If
            End If

            ' Runs on every path, including a cancelled prompt or a form that is not yet loaded.
            btnScanValue.Focus()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the selected criteria in place with the grid's conditions and the three filter
    ''' combos; AddCriteria calls it after a Yes answer. If dictCriteria has no entry for the
    ''' trimmed name, nothing changes and no Temp entry is added.
    ''' </summary>
    Private Sub AddReplaceCriteria()
        Try
            Dim oCondition As clsCondition
            Dim oCriteria As clsCriteria
            Dim strCondition As String = ""

            If cmbDefaultCriteria.SelectedItem IsNot Nothing AndAlso TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria Then

                For Each row As DataGridViewRow In dgvConditions.Rows
                    If TypeOf row.Tag Is clsCondition Then
                        oCondition = row.Tag
                        ' Each record is
                        ' Active;Condition;;ConditionType;IndicatorType;FieldType1;FieldType2;Sql1;Sql2
                        ' followed by "|", with an empty third field; two rows give
                        ' "True;A;;...|False;B;;...|". Rows whose Tag is not a clsCondition are
                        ' skipped.
                        strCondition += oCondition.Active & ";" & oCondition.Condition & ";;" & oCondition.ConditionType & ";" & oCondition.IndicatorType & ";" & oCondition.FieldType1 & ";" & oCondition.FieldType2 & ";" & oCondition.Sql1 & ";" & oCondition.Sql2 & "|"
                    End If
                Next

                ' Runs once on the whole joined string after every row has been appended.
                NormalizeString(strCondition)

                oCriteria = cmbDefaultCriteria.SelectedItem

                Dim strCriteria As String = oCriteria.Criteria.Trim

                If dictCriteria.ContainsKey(strCriteria) Then
                    ' Reassigning the name keeps the stored Criteria equal to the trimmed
                    ' dictionary key.
                    dictCriteria.Item(strCriteria).Criteria = strCriteria

                    ' SetPeriod is called before SavePeriod is read, and the stored Conditions
                    ' becomes the records, a colon, then that period value.
                    RefTotalScan.SetPeriod()

                    dictCriteria.Item(strCriteria).Conditions = strCondition & ":" & RefTotalScan.SavePeriod
                    ' The combo item itself is passed here, while AddCriteria passes its ToString
                    ' text.
                    dictCriteria.Item(strCriteria).SymbolType = GetSymbolType(cmbSymbolType.SelectedItem, RefTotalScan.CurMyFavorite)
                    dictCriteria.Item(strCriteria).Industry = cmbIndustry.SelectedItem
                    dictCriteria.Item(strCriteria).Sector = cmbSector.SelectedItem

                    ' Every stored field is copied back onto the combo's selected item, so the
                    ' item shows the saved values whether or not it is the same object as the
                    ' dictionary entry.
                    CType(cmbDefaultCriteria.SelectedItem, clsCriteria).Criteria = dictCriteria.Item(strCriteria).Criteria
                    CType(cmbDefaultCriteria.SelectedItem, clsCriteria).Conditions = dictCriteria.Item(strCriteria).Conditions
                    CType(cmbDefaultCriteria.SelectedItem, clsCriteria).SymbolType = dictCriteria.Item(strCriteria).SymbolType
                    CType(cmbDefaultCriteria.SelectedItem, clsCriteria).Industry = dictCriteria.Item(strCriteria).Industry
                    CType(cmbDefaultCriteria.SelectedItem, clsCriteria).Sector = dictCriteria.Item(strCriteria).Sector
                    CType(cmbDefaultCriteria.SelectedItem, clsCriteria).Period = dictCriteria.Item(strCriteria).Period
                    ' MyCurFavorite is cleared and refilled with the combo text only for CUSTOMIZE
                    ' or ELEMENTS4, matching what LoadCriteria reads back.
                    CType(cmbDefaultCriteria.SelectedItem, clsCriteria).MyCurFavorite = ""

                    If CType(cmbDefaultCriteria.SelectedItem, clsCriteria).SymbolType = enumSymbolType.CUSTOMIZE OrElse CType(cmbDefaultCriteria.SelectedItem, clsCriteria).SymbolType = enumSymbolType.ELEMENTS4 Then
                        CType(cmbDefaultCriteria.SelectedItem, clsCriteria).MyCurFavorite = cmbSymbolType.SelectedItem.ToString()
                    End If


                    ' The REPLACE entry joins Temp, which the load handler empties through
                    ' SetTempToDefault.
                    Dim oNewTemp As New clsTemp
                    oNewTemp.Action = enumAction.REPLACE
                    oNewTemp.Criteria = cmbDefaultCriteria.SelectedItem

                    Temp.Add(oNewTemp)
                End If
            End If

            oCriteria = Nothing
            oCondition = Nothing

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Needs a selected combo item and at least one grid row, otherwise it shows an alert; picking
    ''' the separator line exits at once.
    ''' </summary>
    Private Sub AddCriteria()

        Try
            If cmbDefaultCriteria.SelectedItem IsNot Nothing AndAlso dgvConditions.Rows.Count > 0 Then

                Dim oSelectedCriteria As clsCriteria = Nothing
                Dim ibDefaultCriteria As Boolean

                If TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria Then
                    oSelectedCriteria = cmbDefaultCriteria.SelectedItem
                End If

                If Not TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria Then
                    If cmbDefaultCriteria.Text = "-------------------------------------------------------" Then
                        Exit Sub
                    End If
                End If

                ' A standard criteria or the "Select Criteria" placeholder goes straight to naming
                ' a new criteria. A custom criteria prompts: Yes replaces it in place, No saves a
                ' new copy under a new name, Cancel does nothing.
                If oSelectedCriteria IsNot Nothing AndAlso oSelectedCriteria.IsStandard Then
                    ibDefaultCriteria = True
                ElseIf Not TypeOf cmbDefaultCriteria.SelectedItem Is clsCriteria AndAlso cmbDefaultCriteria.Text = "Select Criteria" Then
                    ibDefaultCriteria = True
                Else
                    Dim objResult As DialogResult

                    objResult = MessageBox.Show("Do you want replace criteria " & Chr(39) & cmbDefaultCriteria.Text.Trim & Chr(39) & " ?", "Confirm", _
                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                    Select Case objResult
                        Case System.Windows.Forms.DialogResult.No
                            ibDefaultCriteria = True

                        Case System.Windows.Forms.DialogResult.Yes
                            AddReplaceCriteria()
                    End Select
                End If

                ' After a Yes answer ibDefaultCriteria stays False, so no name is asked for and no
                ' new criteria is added.
                If ibDefaultCriteria Then

                    Dim strCondition As String = ""

                    Dim oNewCriteria As New clsCriteria

                    ' The input form is created once and reused on later calls.
                    If frmInputBox Is Nothing Then
                        frmInputBox = New frmInput
                    End If

                    frmInputBox.ShowDialog()

                    If frmInputBox.DialogResult = System.Windows.Forms.DialogResult.OK Then

                        Dim strCriteria As String
                        Dim strIndustry As String
                        Dim strSector As String
                        Dim strSymbolType As String

                        strCriteria = frmInputBox.Input
                        bAdded = True

                        Dim oCondition As clsCondition
                        For Each row As DataGridViewRow In dgvConditions.Rows
                            If TypeOf row.Tag Is clsCondition Then
                                oCondition = row.Tag
                                strCondition += oCondition.Active & ";" & oCondition.Condition & ";;" & oCondition.ConditionType & ";" & oCondition.IndicatorType & ";" & oCondition.FieldType1 & ";" & oCondition.FieldType2 & ";" & oCondition.Sql1 & ";" & oCondition.Sql2 & "|"
                            End If
                        Next

                        NormalizeString(strCondition)

                        strSymbolType = GetSymbolType(cmbSymbolType.SelectedItem.ToString, RefTotalScan.CurMyFavorite)
                        strIndustry = cmbIndustry.SelectedItem
                        strSector = cmbSector.SelectedItem

                        RefTotalScan.SetPeriod()

                        oNewCriteria.Criteria = strCriteria
                        oNewCriteria.Conditions = strCondition & ":" & RefTotalScan.SavePeriod
                        oNewCriteria.Industry = strIndustry
                        oNewCriteria.Sector = strSector
                        oNewCriteria.SymbolType = strSymbolType
                        oNewCriteria.MyCurFavorite = ""
                        If oNewCriteria.SymbolType = enumSymbolType.ELEMENTS4 OrElse oNewCriteria.SymbolType = enumSymbolType.CUSTOMIZE Then
                            oNewCriteria.MyCurFavorite = cmbSymbolType.SelectedItem.ToString()
                        End If

                        ' Dictionary.Add throws when the name already exists. The catch then logs
                        ' it, and the criteria is neither added to Temp nor shown in the combo.
                        dictCriteria.Add(oNewCriteria.Criteria, oNewCriteria)

                        Dim oNewTemp As New clsTemp
                        oNewTemp.Action = enumAction.ADD
                        oNewTemp.Criteria = oNewCriteria

                        Temp.Add(oNewTemp)

                        ' Rebuilds the combo and selects the new criteria by its name.
                        InitialCriteria(oNewCriteria.Criteria)

                        SetDoneEditCondition()
                        bAdded = False

                    End If


                End If

            Else
                MsgBox("Please select a condition.", MsgBoxStyle.Exclamation, "Alert Warning")
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the combo in this order: the "Select Criteria" placeholder, then standard criteria
    ''' keyed by No, keeping the first for each No. If any custom criteria exist, a separator line
    ''' follows, then the custom criteria, one per Criteria name, sorted by SortCriteriaNameAsc.
    ''' When RefTotalScan.Criteria is Nothing or empty, only the placeholder is added and nothing is
    ''' selected.
    ''' </summary>
    Private Sub InitialCriteria(Optional ByVal strAdded As String = "")
        Dim lstCriteria As New List(Of clsCriteria)

        Try
            cmbDefaultCriteria.Items.Clear()
            cmbDefaultCriteria.Items.Add("Select Criteria")

            If Not RefTotalScan.Criteria Is Nothing Then
                If RefTotalScan.Criteria.Count > 0 Then

                    Dim objStandardCriteria As Dictionary(Of String, clsCriteria) = New Dictionary(Of String, clsCriteria)
                    Dim objCustomizeCriteria As Dictionary(Of String, clsCriteria) = New Dictionary(Of String, clsCriteria)
                    Dim lstCustomize As List(Of clsCriteria) = New List(Of clsCriteria)

                    Dim oCriteria As clsCriteria

                    For Each strKey As String In RefTotalScan.Criteria.Keys

                        oCriteria = RefTotalScan.Criteria.Item(strKey)

                        If oCriteria.IsStandard Then
                            If Not objStandardCriteria.ContainsKey(oCriteria.No) Then
                                objStandardCriteria.Add(oCriteria.No, oCriteria)
                            End If
                        Else
                            If Not objCustomizeCriteria.ContainsKey(oCriteria.Criteria) Then
                                objCustomizeCriteria.Add(oCriteria.Criteria, oCriteria)
                                lstCustomize.Add(oCriteria)
                            End If
                        End If

                    Next

                    For Each oCriteria In objStandardCriteria.Values
                        cmbDefaultCriteria.Items.Add(oCriteria)
                    Next

                    If objCustomizeCriteria.Count > 0 Then
                        lstCriteria.Clear()

                        cmbDefaultCriteria.Items.Add("-------------------------------------------------------")

                        lstCustomize.Sort(AddressOf SortCriteriaNameAsc)

                        For Each oCriteria In lstCustomize
                            lstCriteria.Add(oCriteria)
                        Next

                        lstCriteria.Sort(AddressOf SortCriteriaNameAsc)

                        cmbDefaultCriteria.Items.AddRange(lstCriteria.ToArray)
                    End If

                    ' With no new name: a saved "Select Criteria", or an empty saved name with a
                    ' symbol type other than ALL_MARKET, selects index 0. A saved name found in
                    ' dictCriteria is selected by text, and anything else falls back to
                    ' DefaultCriteria. An empty saved name with ALL_MARKET shows DefaultCriteria.
                    If strAdded = "" Then
                        If RefTotalScan.SaveCriteria = "Select Criteria" OrElse (RefTotalScan.SaveCriteria = "" AndAlso Not RefTotalScan.SymbolType = enumSymbolType.ALL_MARKET) Then
                            cmbDefaultCriteria.SelectedIndex = 0
                        ElseIf RefTotalScan.SaveCriteria <> "" AndAlso dictCriteria.ContainsKey(RefTotalScan.SaveCriteria) Then
                            cmbDefaultCriteria.Text = RefTotalScan.SaveCriteria
                        Else
                            cmbDefaultCriteria.Text = RefTotalScan.DefaultCriteria
                        End If
                    Else
                        cmbDefaultCriteria.Text = strAdded
                    End If
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other methods here, it rethrows a wrapped exception instead of logging; the load
    ''' handler's catch then logs it.
    ''' </summary>
    Private Sub SetTempToDefault()
        Try
            Temp.Clear()
        Catch ex As Exception
            Throw (New Exception("frmCondition Sub SetTempToDefault " & ex.Message))
        End Try
    End Sub

#Region "Event form"

    ''' <summary>
    ''' Flags and Temp are reset before any combo is filled, and the criteria combo is filled before
    ''' the symbol type, industry and sector combos. bDoProcess is cleared even before the Try.
    ''' </summary>
    Private Sub frmConditionSetting_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        bDoProcess = False
        Try
            ToolTipHelp.SetToolTip(pbHelpOnline, "Click for open Total Scan help online.")
            ToolTipContinue.SetToolTip(lblSeeMore, "Continue Reading...")
            bLoaded = False
            bDefault = False
            bAdded = False
            bRemoved = False
            strOldScanCondition = ""

            SetTempToDefault()

            InitialCriteria()
            InitialIndicatorProcess()
            InitialSymbolType()
            InitialIndustry()
            InitialSector()

            SetDefaultControl()

            ' Problem flags on conditions are set up before the grid is refreshed.
            RefTotalScan.InitializeProblemsCondition(False)

            RefreshConditons(Nothing)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
        End Try
    End Sub

    Private Sub cmbIndicatorFund_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbIndicatorFund.SelectedIndexChanged

        If cmbIndicatorFund.SelectedItem Is Nothing AndAlso TypeOf cmbIndicatorFund.SelectedItem Is clsPricePatternDisplay Then
            Exit Sub
        End If

        InitialDisplayFundamentalValue()

    End Sub


    Private Sub cmbFundamentalValue_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFundamentalValue.SelectedIndexChanged
        If cmbFundamentalValue.SelectedItem Is Nothing AndAlso TypeOf cmbFundamentalValue.SelectedItem Is clsConfiguration Then
            Exit Sub
        End If
        ' bDoFlagFixBug is True only while InitialDisplayFundamentalCompareValue runs; there is no
        ' Try here, so an exception would leave it True.
        bDoFlagFixBug = True
        InitialDisplayFundamentalCompareValue()
        bDoFlagFixBug = False

    End Sub

#Region "Operator Behavior"

    Private Sub cmbOperatorFund_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbOperatorFund.SelectedIndexChanged

        'INC0018566 - Changing operator is not allowed when edit condition
        If bActionEdit Then
            Exit Sub
        End If

        ' bActionEditing acts once. The next operator change only enables both value boxes when
        ' the operator text contains "between", e.g. "Between", giving them txtEnabled's back
        ' color, and then the flag is cleared. Later changes go through SetOperatorChange.
        If bActionEditing Then
            If Not cmbOperatorFund.SelectedItem Is Nothing Then
                If cmbOperatorFund.SelectedItem.ToString.Trim <> "" Then
                    Dim strOperator As String = cmbOperatorFund.SelectedItem.ToString.Trim.ToLower
                    If InStr(strOperator, "between", CompareMethod.Text) > 0 Then
                        txtValue1.Enabled = True
                        txtValue2.Enabled = True
                        txtValue1.BackColor = txtEnabled.BackColor
                        txtValue2.BackColor = txtEnabled.BackColor
                        txtValue1.Focus()
                    End If
                End If
            End If
        End If

        If bActionEditing Then
            bActionEditing = False
        Else
            SetOperatorChange()
            txtValue1.Focus()
        End If
    End Sub
#End Region
#End Region

#Region "Event of Grid View*************************************************************************Start !!!"
    ''' <summary>
    ''' Header clicks (RowIndex -1) are ignored. Column 0 toggles Active, column 3 offers deletion
    ''' and column 2 opens a clsCondition for editing.
    ''' </summary>
    Private Sub dgvConditions_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvConditions.CellClick

        Try
            If e.RowIndex >= 0 AndAlso e.ColumnIndex = 0 Then

                Dim chkActive As DataGridViewCheckBoxCell = dgvConditions.Rows(e.RowIndex).Cells(e.ColumnIndex)
                ' The checkbox is flipped by hand and copied onto the tag with CBool, so Active
                ' and the shown value stay equal.
                chkActive.Value = Not chkActive.Value

                If TypeOf dgvConditions.Rows(e.RowIndex).Tag Is clsCondition Then
                    CType(dgvConditions.Rows(e.RowIndex).Tag, clsCondition).Active = CBool(chkActive.Value)
                End If

            ElseIf e.RowIndex >= 0 AndAlso e.ColumnIndex = 3 Then

                Dim strSummary As String

                Dim oCondition As clsCondition
                oCondition = dgvConditions.Rows(e.RowIndex).Tag

                ' The period is left out of the prompt for "" or "Day"; Period "Week" gives "X
                ' (Period : Week)".
                If oCondition.Period = "" OrElse oCondition.Period = "Day" Then
                    strSummary = oCondition.Condition
                Else
                    strSummary = oCondition.Condition & " (Period : " & oCondition.Period & ")"
                End If

                Dim strCriteria As String = Constants.vbNewLine & Chr(39) & strSummary & Chr(39)

                Dim objResult As DialogResult

                ' No (Button2) is the default button, so pressing Enter keeps the condition.
                objResult = MessageBox.Show("Do you want to delete this condition ?" & strCriteria, "Confirm", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

                If objResult = System.Windows.Forms.DialogResult.Yes Then

                    ' The condition leaves RefTotalScan.oConditions before its row is deleted.
                    ' Problems are then recomputed, the grid selection is cleared, and the tooltip
                    ' and scan button state are refreshed.
                    RefTotalScan.oConditions.Conditions.Remove(oCondition)

                    DeleteCondition(e.RowIndex)

                    RefTotalScan.InitializeProblemsCondition(False)

                    For index As Integer = 0 To dgvConditions.Rows.Count - 1
                        dgvConditions.Rows(index).Selected = False
                    Next

                    SetToolTip()

                    SetDoneEditCondition()
                    CheckCanPressScanButton()

                End If
            ElseIf e.RowIndex >= 0 AndAlso e.ColumnIndex = 2 AndAlso TypeOf dgvConditions.Rows(e.RowIndex).Tag Is clsCondition Then
                Dim oCondition As clsCondition = dgvConditions.Rows(e.RowIndex).Tag

                ' Only conditions with Problems True reach InitialEditCondition; others show
                ' SetNotFoundCondition instead.
                If oCondition.Problems = False Then
                    SetNotFoundCondition()
                    Exit Sub
                End If

                InitialEditCondition(dgvConditions.Rows(e.RowIndex).Tag)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub


#End Region

End Class
