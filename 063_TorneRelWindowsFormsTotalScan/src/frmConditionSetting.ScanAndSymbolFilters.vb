' Collects scan settings on this form (ticked conditions, period, symbol type, sector or industry)
' and hands them to the referenced wcTotalScan before running its scan. RefreshConditons builds
' one grid row per condition, tags the row with that clsCondition and points the condition's
' lvitem back at the row. SetActiveConditions copies the ticks back into those conditions, and
' Scan pushes everything to RefTotalScan and sets DialogResult to Yes. RefTotalScan must be
' assigned before these methods run, since nearly all of them dereference it. Errors are caught
' and logged, never rethrown.
#Region "Import"
Imports Microsoft.VisualBasic
Imports TorneRel.Strings
Imports TorneRel.Base64
Imports TorneRel.Windows.Forms
Imports TorneRel.Compression.IO
Imports TorneRel.Public.Constants
Imports TorneRel.Public.ApplicationFunctions
Imports TorneRel.Windows.Forms.ApplicationFunctions
#End Region

Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

#Region "Controls"
#End Region

    ''' <summary>
    ''' Reads and writes oTemp with no checks, so a Nothing value is stored as given.
    ''' </summary>
    Public Property Temp As List(Of clsTemp)
        Get
            Return oTemp
        End Get
        Set(value As List(Of clsTemp))
            oTemp = value
        End Set
    End Property

#Region "Property"

    ''' <summary>
    ''' InitialIndustry and InitialSector use the wcRefTotalScan field directly while other methods
    ''' go through this property; both reach the same object.
    ''' </summary>
    Public Property RefTotalScan As wcTotalScan
        Set(value As wcTotalScan)
            wcRefTotalScan = value
        End Set
        Get
            Return wcRefTotalScan
        End Get
    End Property

#End Region

#Region "Main Function"
    'Kiem tra condition da duoc checked neu co thi tra ve True
    Private Function CheckedItems() As Boolean
        ' Stops at the first row whose first cell is a ticked checkbox and skips rows whose first
        ' cell is another type, so an empty grid yields False.
        Dim bChecked As Boolean = False
        Dim cbCell As DataGridViewCheckBoxCell = Nothing
        Try
            For Each row As DataGridViewRow In dgvConditions.Rows
                If TypeOf row.Cells(0) Is DataGridViewCheckBoxCell Then
                    cbCell = CType(row.Cells(0), DataGridViewCheckBoxCell)
                    ' A cell value of Nothing converts to False, so a box that was never set
                    ' counts as unticked.
                    If CType(cbCell.Value, Boolean) Then
                        bChecked = True
                        Exit For
                    End If
                End If
            Next
            cbCell = Nothing
        Catch ex As Exception
            ' The exception is swallowed, and the function returns whatever bChecked held when the
            ' failure happened.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
        Return bChecked
    End Function
    'cap nhat active increate
    Private Sub SetActiveConditions()
        Try
            For Each row As DataGridViewRow In dgvConditions.Rows
                ' Each row's Tag holds its condition, so the tick is written to that condition
                ' whatever order the grid rows are in.
                If RefTotalScan.oConditions.Conditions.Contains(CType(row.Tag, clsCondition)) Then
                    ' Only column 0 is read; a row whose first cell is not a checkbox leaves its
                    ' condition's Active flag unchanged.
                    If TypeOf row.Cells(0) Is DataGridViewCheckBoxCell Then
                        CType(row.Tag, clsCondition).Active = CType(row.Cells(0).Value, Boolean)
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    Private Sub Scan()
        Try
            ' All settings, active flags first, are written to RefTotalScan before its Scan call,
            ' which gets the sector and industry selections as strings.
            If dgvConditions.RowCount > 0 Then
                If CheckedItems() = True Then
                    SetActiveConditions()
                    RefTotalScan.InitializeProblemsCondition(True)
                    RefTotalScan.PeriodTechnical = cmbPeriod.Text
                    RefTotalScan.SymbolType = GetSymbolType(CType(cmbSymbolType.SelectedItem, String), RefTotalScan.CurMyFavorite)

                    CheckIsSelectedCriteria()
                    RefTotalScan.Scan(CStr(cmbSector.SelectedItem), CStr(cmbIndustry.SelectedItem))

                    ' Khi Scan xong se show form result
                    Me.DialogResult = System.Windows.Forms.DialogResult.Yes
                    ' Exit Sub skips the warning, so reaching the MsgBox means the grid was empty
                    ' or no box was ticked.
                    Exit Sub
                End If
            End If

            MsgBox("Please select a condition.", MsgBoxStyle.Exclamation, "Alert Warning")
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

#End Region

#Region "Initial"
    Private Sub InitialIndustry()
        Try
            ' The list is "|"-separated entries whose first ";" field is the name; for example
            ' "Banks;x|Oil;y|" adds Banks and Oil, and the trailing empty entry is skipped.
            If wcRefTotalScan.ListOfIndustry <> "" Then
                ' The flag stops the items from being rebuilt on later calls, but the selection
                ' below is reapplied every time the list is non-empty.
                If bInitialIndustry = False Then
                    cmbIndustry.Items.Clear()
                    Dim vName() As String = Nothing
                    Dim vOneArray() As String = Split(wcRefTotalScan.ListOfIndustry, "|", -1, CompareMethod.Text)
                    For i As Integer = 0 To vOneArray.Length - 1
                        If vOneArray(i) <> "" Then
                            vName = Split(vOneArray(i), ";", -1, CompareMethod.Text)
                            If vName(0) <> "" Then
                                cmbIndustry.Items.Add(vName(0))
                            End If
                        End If
                    Next
                    vName = Nothing
                    vOneArray = Nothing
                End If

                If wcRefTotalScan.Industry <> "" Then
                    cmbIndustry.SelectedItem = wcRefTotalScan.Industry
                Else
                    ' If no names were added, index 0 throws; the catch logs it, and
                    ' bInitialIndustry stays False, so the next call rebuilds the items.
                    cmbIndustry.SelectedIndex = 0
                End If

                bInitialIndustry = True
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    Private Sub InitialSector()
        Try
            ' Same parsing and one-time guard as InitialIndustry, using ListOfSectors, Sector and
            ' bInitialSector.
            If wcRefTotalScan.ListOfSectors <> "" Then
                If bInitialSector = False Then
                    cmbSector.Items.Clear()
                    Dim vName() As String = Nothing
                    Dim vOneArray() As String = Split(wcRefTotalScan.ListOfSectors, "|", -1, CompareMethod.Text)
                    For i As Integer = 0 To vOneArray.Length - 1
                        If vOneArray(i) <> "" Then
                            vName = Split(vOneArray(i), ";", -1, CompareMethod.Text)
                            If vName(0) <> "" Then
                                cmbSector.Items.Add(vName(0))
                            End If
                        End If
                    Next
                    vName = Nothing
                    vOneArray = Nothing
                End If

                If wcRefTotalScan.Sector <> "" Then
                    cmbSector.SelectedItem = wcRefTotalScan.Sector
                Else
                    cmbSector.SelectedIndex = 0
                End If

                bInitialSector = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region

#Region "Symbol Type Function"
    Public Sub SetSymbolType()
        Dim strSymbolType As String
        Dim oSymbol As enumSymbolType = enumSymbolType.ALL_MARKET
        Try
            ' The scan button is switched off first, so it stays off when a separator entry is
            ' chosen or when the selection fails.
            btnScanValue.Enabled = False
            ' With no selection, ToString throws; the catch logs it and the scan button stays
            ' disabled.
            strSymbolType = cmbSymbolType.SelectedItem.ToString
            ' Entries containing a run of dashes act as separators and are rejected, returning
            ' focus to the combo.
            If InStr(strSymbolType, "----------", CompareMethod.Text) > 0 Then
                MsgBox("Please re-check your symbol type agian !", MsgBoxStyle.Exclamation, "Warning!")
                cmbSymbolType.Focus()
                Exit Sub
            End If
            If dgvConditions.Rows.Count > 0 Then
                btnScanValue.Enabled = True
            End If

            oSymbol = GetSymbolType(CType(cmbSymbolType.SelectedItem, String), RefTotalScan.CurMyFavorite)
            ' INDUSTRY shows only the industry combo and SECTOR only the sector combo, each
            ' enabled and focused. Any other value shows both combos disabled.
            Select Case oSymbol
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
                Case Else 'enumSymbolType.ALL_MARKET

                    cmbIndustry.Visible = True
                    cmbSector.Visible = True

                    cmbIndustry.Enabled = False
                    cmbSector.Enabled = False

            End Select
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

#End Region


    Private Sub SetOperatorChange()
        Try
            ' Without a selected fundamental field nothing changes, not even the text boxes.
            If cmbFundamentalValue.SelectedItem IsNot Nothing Then
                Select Case cmbOperatorFund.SelectedIndex
                    ' Operators 6 and 7 force value mode and enable both value boxes. Every other
                    ' operator follows the value or field radio button and needs only txtValue1.
                    Case 6, 7   'Highest (or Lowest) X days
                        rdbFieldsFund.Checked = False
                        rdbValueFund.Checked = True
                        txtValue1.Enabled = True
                        txtValue2.Enabled = True
                        ' The colours are copied from the txtEnabled and txtDisabled controls, so
                        ' those two controls set the look of the enabled and disabled boxes.
                        txtValue1.BackColor = txtEnabled.BackColor
                        txtValue2.BackColor = txtEnabled.BackColor
                    Case Else
                        If rdbValueFund.Checked = True Then
                            txtValue1.Enabled = True
                            txtValue2.Enabled = False
                            txtValue1.BackColor = txtEnabled.BackColor
                            txtValue2.BackColor = txtDisabled.BackColor
                        Else
                            ' Field-compare mode enables the compare combo; no branch here
                            ' disables it again.
                            cmbFieldsFundamentalCompareValue.Enabled = True
                            txtValue1.Enabled = False
                            txtValue2.Enabled = False
                            txtValue1.BackColor = txtDisabled.BackColor
                            txtValue2.BackColor = txtDisabled.BackColor
                        End If
                End Select
                ' Both boxes are cleared on every operator change, so stale input never carries
                ' over to the new operator.
                txtValue1.Text = ""
                txtValue2.Text = ""
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' With no argument, clears the grid and rebuilds it from every condition. With a condition,
    ''' appends just its row. The order of Cells.Add fixes the columns: checkbox, text, edit button,
    ''' delete button.
    ''' </summary>
    Public Sub RefreshConditons(Optional oCondition As clsCondition = Nothing)
        Try
            Dim btnEditCell, btnDeleteCell As DataGridViewButtonCell
            Dim cbCell As DataGridViewCheckBoxCell
            Dim txtCell As DataGridViewTextBoxCell
            Dim row As DataGridViewRow
            Dim clrProblem As Color = Color.Firebrick
            row = Nothing
            cbCell = Nothing
            txtCell = Nothing
            btnDeleteCell = Nothing
            btnEditCell = Nothing
            If oCondition Is Nothing Then
                dgvConditions.Rows.Clear()
                ' The loop reuses the parameter as its variable, so after a non-empty loop
                ' oCondition holds the last condition.
                For Each oCondition In RefTotalScan.oConditions.Conditions
                    row = New DataGridViewRow()
                    cbCell = New DataGridViewCheckBoxCell()
                    cbCell.Value = oCondition.Active
                    cbCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    row.Cells.Add(cbCell)
                    txtCell = New DataGridViewTextBoxCell()
                    ' An empty or "Day" period shows the bare condition text; for example, a
                    ' period of Week shows "text (Period : Week)".
                    If oCondition.Period = "" OrElse oCondition.Period = "Day" Then
                        txtCell.Value = oCondition.Condition
                    Else
                        txtCell.Value = oCondition.Condition & " (Period : " & oCondition.Period & ")"
                    End If
                    ' A condition whose Problems flag is False is drawn in Firebrick with
                    ' strike-through, using the grid's default font name and size.
                    If Not oCondition.Problems Then
                        txtCell.Style.ForeColor = clrProblem
                        txtCell.Style.Font = New Font(dgvConditions.DefaultCellStyle.Font.Name, dgvConditions.DefaultCellStyle.Font.Size, FontStyle.Strikeout)
                    End If
                    row.Cells.Add(txtCell)
                    btnDeleteCell = New DataGridViewButtonCell()
                    btnEditCell = New DataGridViewButtonCell()
                    row.Cells.Add(btnEditCell)
                    btnDeleteCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    row.Cells.Add(btnDeleteCell)
                    row.Tag = oCondition
                    dgvConditions.Rows.Add(row)
                    ' Each condition keeps a link to its row in lvitem, and the row's Tag links
                    ' back to the condition.
                    oCondition.lvitem = row
                Next
            Else
                row = New DataGridViewRow()
                cbCell = New DataGridViewCheckBoxCell()
                cbCell.Value = oCondition.Active
                cbCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                row.Cells.Add(cbCell)
                txtCell = New DataGridViewTextBoxCell()
                If oCondition.Period = "" OrElse oCondition.Period = "Day" Then
                    txtCell.Value = oCondition.Condition
                Else
                    txtCell.Value = oCondition.Condition & " (Period : " & oCondition.Period & ")"
                End If
                If Not oCondition.Problems Then
                    txtCell.Style.ForeColor = clrProblem
                    txtCell.Style.Font = New Font(dgvConditions.DefaultCellStyle.Font.Name, dgvConditions.DefaultCellStyle.Font.Size, FontStyle.Strikeout)
                End If
                row.Cells.Add(txtCell)
                btnDeleteCell = New DataGridViewButtonCell()
                btnEditCell = New DataGridViewButtonCell()
                row.Cells.Add(btnEditCell)
                btnDeleteCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                row.Cells.Add(btnDeleteCell)
                row.Tag = oCondition
                dgvConditions.Rows.Add(row)
            End If
            ' After a full rebuild, this repeats the last condition's lvitem assignment with its
            ' own row. With an empty list both variables are Nothing, so the assignment is
            ' skipped.
            If oCondition IsNot Nothing Then
                oCondition.lvitem = row
            End If
            row = Nothing
            cbCell = Nothing
            txtCell = Nothing
            btnDeleteCell = Nothing
            clrProblem = Nothing
            ' Clear and Scan are enabled only while the grid has at least one row.
            btnClear.Enabled = False
            btnScanValue.Enabled = False
            If dgvConditions.Rows.Count > 0 Then
                btnScanValue.Enabled = True
                btnClear.Enabled = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
End Class
