' Drives the condition-setting form, where a user picks a parameter, an operator and compare
' values in four parallel groups (valuation, fundamental, performance, charge fee) and collects
' the resulting conditions in a grid. Each group chains three steps. The first combo lists
' parameter groups. Its change handler refills the second combo with parameters. The second
' combo's change resets the operator and enables inputs by the parameter's compare type, and the
' operator's change enables one or two value boxes. The shared flags bActionEdit and
' bActionEditing let edit code fill the controls without the operator handlers rewriting them.
' RefreshConditions mirrors frmMainApp.Conditions into dgvConditions, and AddCondition appends to
' both.
Imports Microsoft.Win32
Imports System.ComponentModel
Imports TorneRel.Common
Imports TorneRel.Libraries.WebServiceAPI

Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the first charge-fee combo with every ParamGroup in oParams.charge_fees, in the
    ''' collection's enumeration order. It then selects the first entry, which raises
    ''' SelectedIndexChanged and so cascades into refilling the second combo. If the collection is
    ''' empty, setting SelectedIndex to 0 throws ArgumentOutOfRangeException, which the Catch
    ''' reports.
    ''' </summary>
    Private Sub InitialChargeFeeParamsProcess01()
        Try
            cmbChargeFeeValue01.Items.Clear()
            Dim oParamGrp As ParamGroup
            For Each oParamGrp In oParams.charge_fees.Values
                cmbChargeFeeValue01.Items.Add(oParamGrp)
            Next
            cmbChargeFeeValue01.SelectedIndex = 0
        Catch ex As Exception
            ' Every handler in this form reports errors the same way: the declaring type name and
            ' the method signature are joined with ", " and passed to DetectErrorMsg with the
            ' exception, so the failure is not rethrown to the caller.
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the second charge-fee combo from the params of whichever group is selected in the
    ''' first combo. With no group selected the list stays empty, and the SelectedIndex assignment
    ''' below throws and is reported.
    ''' </summary>
    Private Sub InitialChargeFeeParamsProcess02()
        Try
            cmbChargeFeeValue02.Items.Clear()
            Dim oParamGrpSelected As ParamGroup = Nothing
            ' SelectedItem is typed Object, so this relies on an implicit narrowing conversion. An
            ' item that is not a ParamGroup would raise InvalidCastException.
            oParamGrpSelected = cmbChargeFeeValue01.SelectedItem
            If Not oParamGrpSelected Is Nothing Then
                Dim oParam As Param
                For Each oParam In oParamGrpSelected.params.Values
                    cmbChargeFeeValue02.Items.Add(oParam)
                Next
            End If
            ' Selecting index 0 raises the second combo's SelectedIndexChanged, so operator and
            ' value-box states are recalculated for the first parameter.
            cmbChargeFeeValue02.SelectedIndex = 0
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Setup order matters. The parameter combos are filled first (their SelectedIndex assignments
    ''' fire the cascading handlers), then the criteria, broker and fund-type lists. The problems
    ''' check runs next, and RefreshConditions comes last because it reads each condition's problems
    ''' flag when styling rows.
    ''' </summary>
    Private Sub frmConditionSetting_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' bDoProcess is cleared outside the Try, so it is False even if any of the setup calls
        ' below throws.
        bDoProcess = False
        Try
            bLoaded = False
            bDefault = False
            bAdded = False
            bRemoved = False
            'Parameters
            InitialSpecialParams()
            InitialOperator()
            InitialValuationParams01()
            InitialFundamentalParams01()
            InitialPerformanceParams01()
            InitialChargeFeeParams01()
            ' Empties TempCriterias so a reopened form starts without leftover temporary criteria.
            SetTempToDefault()

            ''CriteriaPool
            InitialCriteria("")

            ''BrokerPool
            InitialBroker()

            ''Fund's Types
            InitialFundType()

            '' Check the Problems
            frmMainApp.InitializeProblemsCondition(False)

            Call RefreshConditions()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' A new valuation group invalidates the parameter list, so the second combo is rebuilt; the
    ''' other three first-combo handlers below do the same for their groups.
    ''' </summary>
    Private Sub cmbValuationValue01_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbValuationValue01.SelectedIndexChanged
        Try
            InitialValuationParams02()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub cmbFundamentalValue01_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbFundamentalValue01.SelectedIndexChanged
        Try
            InitialFundamentalParams02()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub cmbPerformanceValue01_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbPerformanceValue01.SelectedIndexChanged
        Try
            InitialPerformanceParams02()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub cmbChargeFeeValue01_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbChargeFeeValue01.SelectedIndexChanged
        Try
            InitialChargeFeeParams02()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Called whenever the valuation parameter changes. It resets the operator to the first entry,
    ''' then enables or disables the operator and both value boxes as a block. Pattern-type
    ''' parameters take no operator or typed value, so all three are disabled; any other type
    ''' enables all three. With no parameter selected, the enabled states are left as they were.
    ''' </summary>
    Private Sub CheckValuationOperator()
        Dim oParam As Param = Nothing
        Try
            ' Setting SelectedIndex only raises the operator's SelectedIndexChanged when the index
            ' actually changes. So, unless an edit flag is set, this may already run
            ' CheckValuationCompareValue once before the parameter is read.
            cmbValuationOperator.SelectedIndex = 0
            oParam = cmbValuationValue02.SelectedItem
            If Not oParam Is Nothing Then
                If oParam.compare_type = enumCompareTypes.pattern Then
                    SetControlEnabled(cmbValuationOperator, False)
                    SetControlEnabled(txtValuationValue01, False)
                    SetControlEnabled(txtValuationValue02, False)
                Else
                    SetControlEnabled(cmbValuationOperator, True)
                    SetControlEnabled(txtValuationValue01, True)
                    SetControlEnabled(txtValuationValue02, True)
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Narrows the value boxes to the chosen operator for non-pattern parameters. For example, with
    ''' between or not_between both boxes are enabled for a lower and upper bound; with any other
    ''' operator only the first box is enabled and the second is disabled. Focus moves to the first
    ''' box. Pattern parameters and a missing operator or parameter leave the controls untouched.
    ''' </summary>
    Private Sub CheckValuationCompareValue()
        Dim osSelected As OperatorSignItem = Nothing
        Dim oParam As Param = Nothing
        osSelected = Nothing
        Try
            osSelected = cmbValuationOperator.SelectedItem
            oParam = cmbValuationValue02.SelectedItem
            If osSelected IsNot Nothing AndAlso oParam IsNot Nothing Then
                If oParam.compare_type <> enumCompareTypes.pattern Then
                    Select Case osSelected.sign
                        Case enumOperators.between, enumOperators.not_between
                            SetControlEnabled(txtValuationValue01, True)
                            SetControlEnabled(txtValuationValue02, True)
                        Case Else
                            SetControlEnabled(txtValuationValue01, True)
                            SetControlEnabled(txtValuationValue02, False)
                    End Select
                    SetControlFocus(txtValuationValue01)
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' CheckValuationOperator must run first. It resets the operator and enables both boxes for a
    ''' non-pattern parameter, and CheckValuationCompareValue then disables the second box when the
    ''' reset operator is not a range operator.
    ''' </summary>
    Private Sub cmbValuationValue02_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbValuationValue02.SelectedIndexChanged
        Try
            CheckValuationOperator()
            CheckValuationCompareValue()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' bActionEdit suppresses this handler for as long as it is set. bActionEditing is a one-shot:
    ''' it swallows exactly one operator change and then clears itself, so the next user change is
    ''' processed normally. The same guard appears on the other operator handlers.
    ''' </summary>
    Private Sub cmbValuationOperator_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbValuationOperator.SelectedIndexChanged
        Try
            If bActionEdit Then Return
            If bActionEditing Then
                bActionEditing = False
                Return
            End If
            CheckValuationCompareValue()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same reset-and-enable rule as CheckValuationOperator, applied to the fundamental operator
    ''' combo and its two value boxes.
    ''' </summary>
    Private Sub CheckFundamentalOperator()
        Dim oParam As Param = Nothing
        Try
            cmbFundamentalOperator.SelectedIndex = 0
            oParam = cmbFundamentalValue02.SelectedItem
            If Not oParam Is Nothing Then
                If oParam.compare_type = enumCompareTypes.pattern Then
                    SetControlEnabled(cmbFundamentalOperator, False)
                    SetControlEnabled(txtFundamentalValue01, False)
                    SetControlEnabled(txtFundamentalValue02, False)
                Else
                    SetControlEnabled(cmbFundamentalOperator, True)
                    SetControlEnabled(txtFundamentalValue01, True)
                    SetControlEnabled(txtFundamentalValue02, True)
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fundamental counterpart of CheckValuationCompareValue: range operators enable both boxes,
    ''' any other operator only the first, and pattern parameters are skipped.
    ''' </summary>
    Private Sub CheckFundamentalCompareValue()
        Dim osSelected As OperatorSignItem = Nothing
        Dim oParam As Param = Nothing
        osSelected = Nothing
        Try
            osSelected = cmbFundamentalOperator.SelectedItem
            oParam = cmbFundamentalValue02.SelectedItem
            If osSelected IsNot Nothing AndAlso oParam IsNot Nothing Then
                If oParam.compare_type <> enumCompareTypes.pattern Then
                    Select Case osSelected.sign
                        Case enumOperators.between, enumOperators.not_between
                            SetControlEnabled(txtFundamentalValue01, True)
                            SetControlEnabled(txtFundamentalValue02, True)
                        Case Else
                            SetControlEnabled(txtFundamentalValue01, True)
                            SetControlEnabled(txtFundamentalValue02, False)
                    End Select
                    SetControlFocus(txtFundamentalValue01)
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the operator before narrowing the value boxes, for the same ordering reason as the
    ''' valuation handler.
    ''' </summary>
    Private Sub cmbFundamentalValue02_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbFundamentalValue02.SelectedIndexChanged
        Try
            CheckFundamentalOperator()
            CheckFundamentalCompareValue()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub cmbFundamentalOperator_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbFundamentalOperator.SelectedIndexChanged
        Try
            If bActionEdit Then Return
            If bActionEditing Then
                bActionEditing = False
                Return
            End If
            CheckFundamentalCompareValue()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Performance counterpart of the operator reset: pattern parameters disable the operator and
    ''' both boxes, any other type enables them.
    ''' </summary>
    Private Sub CheckPerformanceOperator()
        Dim oParam As Param = Nothing
        Try
            cmbPerformanceOperator.SelectedIndex = 0
            oParam = cmbPerformanceValue02.SelectedItem
            If Not oParam Is Nothing Then
                If oParam.compare_type = enumCompareTypes.pattern Then
                    SetControlEnabled(cmbPerformanceOperator, False)
                    SetControlEnabled(txtPerformanceValue01, False)
                    SetControlEnabled(txtPerformanceValue02, False)
                Else
                    SetControlEnabled(cmbPerformanceOperator, True)
                    SetControlEnabled(txtPerformanceValue01, True)
                    SetControlEnabled(txtPerformanceValue02, True)
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Performance counterpart of the compare-value rule, with between and not_between enabling the
    ''' second box.
    ''' </summary>
    Private Sub CheckPerformanceCompareValue()
        Dim osSelected As OperatorSignItem = Nothing
        Dim oParam As Param = Nothing
        osSelected = Nothing
        Try
            osSelected = cmbPerformanceOperator.SelectedItem
            oParam = cmbPerformanceValue02.SelectedItem
            If osSelected IsNot Nothing AndAlso oParam IsNot Nothing Then
                If oParam.compare_type <> enumCompareTypes.pattern Then
                    Select Case osSelected.sign
                        Case enumOperators.between, enumOperators.not_between
                            SetControlEnabled(txtPerformanceValue01, True)
                            SetControlEnabled(txtPerformanceValue02, True)
                        Case Else
                            SetControlEnabled(txtPerformanceValue01, True)
                            SetControlEnabled(txtPerformanceValue02, False)
                    End Select
                    SetControlFocus(txtPerformanceValue01)
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Charge-fee counterpart of the operator reset; only the parameter's compare_type decides
    ''' whether the inputs are usable.
    ''' </summary>
    Private Sub CheckChargeFeeOperator()
        Dim oParam As Param = Nothing
        Try
            cmbChargeFeeOperator.SelectedIndex = 0
            oParam = cmbChargeFeeValue02.SelectedItem
            If Not oParam Is Nothing Then
                If oParam.compare_type = enumCompareTypes.pattern Then
                    SetControlEnabled(cmbChargeFeeOperator, False)
                    SetControlEnabled(txtChargeFeeValue01, False)
                    SetControlEnabled(txtChargeFeeValue02, False)
                Else
                    SetControlEnabled(cmbChargeFeeOperator, True)
                    SetControlEnabled(txtChargeFeeValue01, True)
                    SetControlEnabled(txtChargeFeeValue02, True)
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Charge-fee counterpart of the compare-value rule; focus ends on the first value box after a
    ''' non-pattern change.
    ''' </summary>
    Private Sub CheckChargeFeeCompareValue()
        Dim osSelected As OperatorSignItem = Nothing
        Dim oParam As Param = Nothing
        osSelected = Nothing
        Try
            osSelected = cmbChargeFeeOperator.SelectedItem
            oParam = cmbChargeFeeValue02.SelectedItem
            If osSelected IsNot Nothing AndAlso oParam IsNot Nothing Then
                If oParam.compare_type <> enumCompareTypes.pattern Then
                    Select Case osSelected.sign
                        Case enumOperators.between, enumOperators.not_between
                            SetControlEnabled(txtChargeFeeValue01, True)
                            SetControlEnabled(txtChargeFeeValue02, True)
                        Case Else
                            SetControlEnabled(txtChargeFeeValue01, True)
                            SetControlEnabled(txtChargeFeeValue02, False)
                    End Select
                    SetControlFocus(txtChargeFeeValue01)
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Operator reset precedes the compare-value check so the second box reflects the operator at
    ''' index 0.
    ''' </summary>
    Private Sub cmbPerformanceValue02_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbPerformanceValue02.SelectedIndexChanged
        Try
            CheckPerformanceOperator()
            CheckPerformanceCompareValue()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub cmbPerformanceOperator_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbPerformanceOperator.SelectedIndexChanged
        Try
            If bActionEdit Then Return
            If bActionEditing Then
                bActionEditing = False
                Return
            End If
            CheckPerformanceCompareValue()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other three parameter handlers, this one also honours the edit flags. While
    ''' bActionEdit is set, changing the charge-fee parameter does not reset the operator. A pending
    ''' bActionEditing is consumed here rather than by the operator handler.
    ''' </summary>
    Private Sub cmbChargeFeeValue02_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbChargeFeeValue02.SelectedIndexChanged
        Try
            If bActionEdit Then Return
            If bActionEditing Then
                bActionEditing = False
                Return
            End If

            CheckChargeFeeOperator()
            CheckChargeFeeCompareValue()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub cmbChargeFeeOperator_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbChargeFeeOperator.SelectedIndexChanged
        Try
            If bActionEdit Then Return
            If bActionEditing Then
                bActionEditing = False
                Return
            End If
            CheckChargeFeeCompareValue()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the special-condition checkbox whose Tag is a Param with a matching id, comparing
    ''' trimmed, lower-cased text. Controls that are not checkboxes, or have no Param tag, are
    ''' skipped. The scan runs from the last control to the first, so if two checkboxes carry the
    ''' same id the later-added one is returned. It returns Nothing when none matches or when an
    ''' exception is caught before a match.
    ''' </summary>
    Private Function GetCheckBoxSpecialConditionById(id As String) As CheckBox
        Dim oSpecialCondition As Param = Nothing
        Dim oCheckBox As CheckBox = Nothing
        Try
            Dim oControl As Object = Nothing
            For idx As Integer = pnlSpecialConditions.Controls.Count - 1 To 0 Step -1
                oControl = pnlSpecialConditions.Controls(idx)
                If (TypeOf oControl Is CheckBox) Then
                    If Not CType(oControl, CheckBox).Tag Is Nothing Then
                        If (TypeOf CType(oControl, CheckBox).Tag Is Param) Then
                            oSpecialCondition = CType(CType(oControl, CheckBox).Tag, Param)
                            If oSpecialCondition.id.Trim.ToLower = id.Trim.ToLower Then
                                oCheckBox = CType(oControl, CheckBox)
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return oCheckBox
    End Function

    ''' <summary>
    ''' Copies the active state of each condition in frmMainApp.SpecialConditions onto its checkbox.
    ''' A condition is skipped when GetParamById finds no special param for its id or when no
    ''' checkbox carries that param.
    ''' </summary>
    Public Sub RefreshSpecialConditions()
        Dim oParam As Param = Nothing
        Dim oCheckBox As CheckBox = Nothing
        oCheckBox = Nothing

        Try
            For Each oCondition As Condition In frmMainApp.SpecialConditions
                oParam = GetParamById(oCondition.id, enumParamTypes.special)
                If Not oParam Is Nothing Then
                    oCheckBox = GetCheckBoxSpecialConditionById(oParam.id)
                    If Not oCheckBox Is Nothing Then
                        ' bActionChecked is True only for the duration of this Checked assignment,
                        ' marking the resulting CheckedChanged as raised by this refresh.
                        bActionChecked = True
                        oCheckBox.Checked = oCondition.active
                        bActionChecked = False
                    End If
                End If
            Next
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Two modes. Without an argument it resyncs the special checkboxes, clears the grid and
    ''' rebuilds one row per entry of frmMainApp.Conditions. With a condition it only appends a row
    ''' for that condition, so the caller must already have added it to the list. Each row's Tag
    ''' holds its condition, and the condition's lvitem points back to its row.
    ''' </summary>
    Public Sub RefreshConditions(Optional oCondition As Condition = Nothing)
        Dim ocolor As Color = Color.Firebrick
        Dim dt As New DataTable
        Dim dgvr As DataGridViewRow = Nothing
        Dim dgccActive As DataGridViewCheckBoxCell = Nothing
        Dim dgtcCondition As DataGridViewTextBoxCell = Nothing
        Dim dgbcEdit As DataGridViewButtonCell = Nothing
        Dim dgbcDelete As DataGridViewButtonCell = Nothing

        Try
            dgvr = Nothing
            dgccActive = Nothing
            dgtcCondition = Nothing
            dgbcEdit = Nothing
            dgbcDelete = Nothing

            If oCondition Is Nothing Then
                Call RefreshSpecialConditions()
                dgvConditions.Rows.Clear()
                For Each oCondition In frmMainApp.Conditions
                    dgvr = New DataGridViewRow
                    dgccActive = New DataGridViewCheckBoxCell
                    dgccActive.Value = oCondition.active
                    dgccActive.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    dgvr.Cells.Add(dgccActive)

                    dgtcCondition = New DataGridViewTextBoxCell
                    dgtcCondition.Value = oCondition.display
                    ' Conditions whose problems flag is False are drawn in firebrick with a
                    ' strikeout copy of the grid's default font; others keep the default style.
                    If Not oCondition.problems Then
                        dgtcCondition.Style.ForeColor = ocolor
                        dgtcCondition.Style.Font = New Font(dgvConditions.DefaultCellStyle.Font.Name, dgvConditions.DefaultCellStyle.Font.Size, FontStyle.Strikeout)
                    End If
                    dgvr.Cells.Add(dgtcCondition)

                    dgbcEdit = New DataGridViewButtonCell
                    dgbcDelete = New DataGridViewButtonCell
                    ' The delete button cell is added before the edit button cell, so a row's
                    ' cells run active, text, delete, edit. The grid's column order must match
                    ' this sequence.
                    dgvr.Cells.Add(dgbcDelete)
                    dgbcEdit.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                    dgvr.Cells.Add(dgbcEdit)
                    dgvr.Tag = oCondition

                    dgvConditions.Rows.Add(dgvr)

                    ' Two-way link: the row carries the condition in Tag, and the condition keeps
                    ' its row in lvitem.
                    oCondition.lvitem = dgvr
                Next
            Else
                ' Single-condition path: builds the same four-cell row as the loop above and
                ' appends it at the end of the grid.
                dgvr = New DataGridViewRow
                dgccActive = New DataGridViewCheckBoxCell
                dgccActive.Value = oCondition.active
                dgccActive.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                dgvr.Cells.Add(dgccActive)

                dgtcCondition = New DataGridViewTextBoxCell
                dgtcCondition.Value = oCondition.display
                If Not oCondition.problems Then
                    dgtcCondition.Style.ForeColor = ocolor
                    dgtcCondition.Style.Font = New Font(dgvConditions.DefaultCellStyle.Font.Name, dgvConditions.DefaultCellStyle.Font.Size, FontStyle.Strikeout)
                End If
                dgvr.Cells.Add(dgtcCondition)

                dgbcEdit = New DataGridViewButtonCell
                dgbcDelete = New DataGridViewButtonCell
                dgvr.Cells.Add(dgbcDelete)
                dgbcEdit.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

                dgvr.Cells.Add(dgbcEdit)
                dgvr.Tag = oCondition

                dgvConditions.Rows.Add(dgvr)

            End If

            ' In the full rebuild the loop variable still holds the last condition and dgvr its
            ' row, so this repeats the link already made in the loop. For the single-condition
            ' path it makes the only link.
            If Not oCondition Is Nothing Then
                oCondition.lvitem = dgvr
            End If

            ' Re-evaluated after every refresh, since adding, restyling or clearing rows can
            ' change whether a scan is possible.
            CheckCanPressScanButton()

        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a condition from the current inputs and rejects it with a warning when
    ''' CheckIsDuplicate reports a duplicate. Otherwise it appends it to frmMainApp.Conditions,
    ''' appends its grid row and shows the success message. bAddSuccess is cleared first and set
    ''' True only at the end of the success path, so callers see False after a duplicate, a Nothing
    ''' condition or a caught exception.
    ''' </summary>
    Private Sub AddCondition()
        Dim oCondition As Condition = Nothing
        Dim eResult As enumDuplicateResult = enumDuplicateResult.none
        bAddSuccess = False
        Try
            oCondition = InitialCondition()
            eResult = CheckIsDuplicate(oCondition)
            If Not oCondition Is Nothing Then
                If eResult = enumDuplicateResult.true Then
                    MsgBox("Duplicate condition : '" & oCondition.display & "'!", MsgBoxStyle.Exclamation, "Alert Warning")
                    Return
                Else
                    frmMainApp.Conditions.Add(oCondition)
                    ' Passes the new condition so only its row is appended rather than the whole
                    ' grid being rebuilt.
                    RefreshConditions(oCondition)
                    DisplayAddConditionSuccess()
                    bAddSuccess = True
                    ' The new row is always appended last, so scrolling to RowCount - 1 brings it
                    ' into view.
                    dgvConditions.FirstDisplayedScrollingRowIndex = dgvConditions.RowCount - 1
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empties TempCriterias; any failure is reported and the form carries on.
    ''' </summary>
    Private Sub SetTempToDefault()
        Try
            TempCriterias.Clear()
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the grid row at the given zero-based index; frmMainApp.Conditions is not changed
    ''' here. An index outside the row range throws ArgumentOutOfRangeException, which is caught and
    ''' reported.
    ''' </summary>
    Private Sub DeleteCondition(ByVal Index As Integer)
        Try
            dgvConditions.Rows.RemoveAt(Index)
        Catch ex As Exception
            Call DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

End Class
