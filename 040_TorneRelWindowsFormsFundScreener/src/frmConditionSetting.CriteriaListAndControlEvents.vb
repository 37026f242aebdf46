' Fills the criteria combo box from the main form's criteria collection and lets the user remove
' custom criteria, then reacts to control events on this form. Standard criteria are listed first,
' de-duplicated by number. Custom criteria follow a separator, de-duplicated by name and sorted by
' name. The flags bDefault, bAdded, bRemoved, bDoProcess and bActionChecked are shared form state
' that stops handlers from running during changes made in code. Value combo boxes put a parameter
' id in gbInformations.Tag, which the TextChanged and See More handlers read to show or open help
' text.
Imports TorneRel.Libraries.StockGridView

Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parameterless delegate signatures for the initial loading routines, and signatures that take
    ''' a control as Object plus the value to apply.
    ''' </summary>
    Private Delegate Sub InitialBrokerHandler()
    Private Delegate Sub InitialChargeFeeParamsHandler01()
    Private Delegate Sub InitialChargeFeeParamsHandler02()
    Private Delegate Sub InitialFundTypeHandler()
    Private Delegate Sub InitialFundamentalParamsHandler01()
    Private Delegate Sub InitialFundamentalParamsHandler02()
    Private Delegate Sub InitialOperatorHandler()
    Private Delegate Sub InitialPerformanceParamsHandler01()
    Private Delegate Sub InitialPerformanceParamsHandler02()
    Private Delegate Sub InitialSpecialParamsHandler()
    Private Delegate Sub InitialValuationParamsHandler01()
    Private Delegate Sub InitialValuationParamsHandler02()
    Private Delegate Sub SetControlBackColorHandler(oitem As Object, oRet As Color)
    Private Delegate Sub SetControlEnabledHandler(oitem As Object, bRet As Boolean)
    Private Delegate Sub SetControlFocusHandler(oitem As Object)
    Private Delegate Sub SetControlForeColorHandler(oitem As Object, oRet As Color)
    Private Delegate Sub SetControlTextHandler(oitem As Object, strRet As String)
    Private Delegate Sub SetControlVisibleHandler(oitem As Object, bRet As Boolean)


#Region "Function"
    ''' <summary>
    ''' Index 0 is always the "Select Criteria" placeholder. When strAdded is non-empty it picks the
    ''' selection; otherwise the saved or default criteria name does.
    ''' </summary>
    Private Sub InitialCriteria(Optional strAdded As String = "")
        Try
            Dim colsRet As List(Of Criteria) = New List(Of Criteria)()


            ' Clearing and refilling the items can raise SelectedValueChanged. Callers that must
            ' not trigger LoadCriteria set bDefault, bAdded or bRemoved around this call.
            cmbCriteria.Items.Clear()
            cmbCriteria.Items.Add("Select Criteria")
            If Not frmMainApp.Criterias Is Nothing AndAlso frmMainApp.Criterias.Count > 0 Then
                Dim openCrit As Criteria = Nothing, dictCrits As Dictionary(Of String, Criteria) = Nothing, dictCustoms As Dictionary(Of String, Criteria) = Nothing
                dictCrits = New Dictionary(Of String, Criteria)()
                dictCustoms = New Dictionary(Of String, Criteria)
                Dim listCrits As List(Of Criteria) = New List(Of Criteria)()
                For Each strCriteriaName As String In frmMainApp.Criterias.Keys
                    openCrit = frmMainApp.Criterias(strCriteriaName)
                    ' Standard entries are keyed by no and custom entries by name. When a key
                    ' repeats, the first criteria met is kept and later ones are dropped.
                    If openCrit.is_standard Then
                        If Not dictCrits.ContainsKey(openCrit.no) Then dictCrits.Add(openCrit.no, openCrit)
                    Else
                        If Not dictCustoms.ContainsKey(openCrit.name) Then
                            dictCustoms.Add(openCrit.name, openCrit)
                            listCrits.Add(openCrit)
                        End If
                    End If
                Next

                For Each openCrit In dictCrits.Values
                    cmbCriteria.Items.Add(openCrit)
                Next

                ' The separator string is added only when at least one custom criteria exists, so
                ' a list with only standard entries has no trailing divider.
                If dictCustoms.Count > 0 Then
                    colsRet.Clear()
                    cmbCriteria.Items.Add("-------------------------------------------------------")
                    ' Custom entries end up after the separator in the order given by
                    ' SortCriteriaNameAsc.
                    listCrits.Sort(New Comparison(Of Criteria)(AddressOf SortCriteriaNameAsc))
                    For Each openCrit In listCrits
                        colsRet.Add(openCrit)
                    Next

                    colsRet.Sort(New Comparison(Of Criteria)(AddressOf SortCriteriaNameAsc))
                    cmbCriteria.Items.AddRange(colsRet.ToArray)
                End If

                If strAdded = "" Then
                    ' The placeholder is chosen when the saved name is "select criteria" in any
                    ' case with spaces trimmed, or is blank while a broker or fund type id is set.
                    ' For example, SaveCriteriaName "" with BrokerId "B1" gives index 0, while ""
                    ' with both ids empty falls through to DefaultCriteriaName.
                    If frmMainApp.SaveCriteriaName.Trim.ToLower = "Select Criteria".Trim.ToLower OrElse
                        (frmMainApp.SaveCriteriaName.Trim = "" AndAlso (frmMainApp.BrokerId <> "" OrElse frmMainApp.FundTypeId <> "")) Then
                        cmbCriteria.SelectedIndex = 0
                    ElseIf frmMainApp.SaveCriteriaName.Trim <> "" AndAlso dictCriterias.ContainsKey(frmMainApp.SaveCriteriaName) Then
                        SetControlText(cmbCriteria, frmMainApp.SaveCriteriaName)
                    Else
                        SetControlText(cmbCriteria, frmMainApp.DefaultCriteriaName)
                    End If
                Else
                    SetControlText(cmbCriteria, strAdded)
                End If
            Else
                ' With no criteria loaded the placeholder is the only item, so it is selected.
                cmbCriteria.SelectedIndex = 0
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only a selected custom criteria that is present in dictCriterias can be removed, and only
    ''' after the user answers Yes. Standard ones are refused with a warning.
    ''' </summary>
    Private Sub RemoveCriteria()
        Try
            If Not cmbCriteria.SelectedItem Is Nothing AndAlso TypeOf cmbCriteria.SelectedItem Is Criteria Then
                Dim cri As Criteria = Nothing
                cri = cmbCriteria.SelectedItem
                If cri.is_standard Then
                    MessageBox.Show("Can not to remove criteria '" & cri.name & "', this is default criteria.", "Alert Warning",
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Return
                Else
                    If dictCriterias.ContainsKey(cri.name) Then
                        If MessageBox.Show("Do you want to remove criteria '" & cri.name & "' ?", "Confirm",
                                                  MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                            ' bRemoved is held True while the list is rebuilt. This makes
                            ' cmbCriteria_SelectedValueChanged return early instead of loading
                            ' whatever item becomes selected during the refill.
                            bRemoved = True
                            dictCriterias.Remove(cri.name)
                            ' The removal is recorded in TempCriterias as a remove action that
                            ' carries the removed criteria object.
                            Dim tmpCriteria As TempCriteria = New TempCriteria()
                            tmpCriteria.action = enumAction.remove
                            tmpCriteria.criteria = cri
                            TempCriterias.Add(tmpCriteria)
                            ' Resetting the saved name to the placeholder makes InitialCriteria
                            ' select index 0 rather than a criteria that no longer exists.
                            If frmMainApp.SaveCriteriaName = cri.name Then frmMainApp.SaveCriteriaName = "Select Criteria"

                            'Remove value on combo box here.
                            InitialCriteria()
                            SetDoneEditCondition()
                            bRemoved = False
                        Else
                            Return
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Button"
    Private Sub btnAdd_Click(sender As System.Object, e As System.EventArgs) Handles btnAdd.Click
        Try
            ' Adding is handled entirely by AddCriteria.
            Call AddCriteria()
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub btnRemove_Click(sender As System.Object, e As System.EventArgs) Handles btnRemove.Click
        Try
            Call RemoveCriteria()
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
#End Region

#Region "Control Events"
    Private Sub chkSpecialConditions_CheckedChanged(sender As System.Object, e As System.EventArgs)
        ' bActionChecked suppresses this handler while checkboxes are being set in code.
        If bActionChecked Then Return
        Dim openParam As Param = Nothing

        Try
            ' The whole SpecialConditions list is rebuilt on every change. It holds one Condition
            ' per checkbox whose Tag is a Param, with active taken from its checked state. Because
            ' the loop runs backwards, the list is in reverse panel order.
            frmMainApp.SpecialConditions.Clear()
            Dim chkBox As Object = Nothing
            For i = pnlSpecialConditions.Controls.Count - 1 To 0 Step -1
                chkBox = pnlSpecialConditions.Controls(i)
                If TypeOf chkBox Is CheckBox Then
                    If TypeOf CType(chkBox, CheckBox).Tag Is Param Then
                        openParam = CType(CType(chkBox, CheckBox).Tag, Param)
                        Dim conRet As Condition = New Condition()
                        With conRet
                            .param_type = openParam.param_type
                            .id = openParam.id
                            .active = CType(chkBox, CheckBox).Checked
                        End With
                        frmMainApp.SpecialConditions.Add(conRet)
                    End If
                End If
            Next
            Call CheckCanPressScanButton()
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub cmbCriteria_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbCriteria.SelectedValueChanged
        Try
            ' Selection changes made during default loading, adding or removing are ignored, so
            ' only a user's choice reloads the criteria.
            If bDefault OrElse bAdded OrElse bRemoved Then Return

            Call LoadCriteria()
            ' Clears every grid row selection after LoadCriteria, so no condition row appears
            ' highlighted for the new criteria.
            For i = 0 To dgvConditions.Rows.Count - 1
                dgvConditions.Rows(i).Selected = False
            Next

            Call SetToolTip()
            ' The scan button state is rechecked after the new criteria's conditions are loaded.
            Call CheckCanPressScanButton()
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub lblSeeMore_Click(sender As System.Object, e As System.EventArgs) Handles lblSeeMore.Click
        Dim strId As String = ""

        Try
            ' gbInformations.Tag holds the id of the parameter currently described. A missing Tag
            ' becomes "" because Dictionary.ContainsKey throws on a Nothing key.
            strId = gbInformations.Tag
            If strId Is Nothing Then strId = ""
            If dictInformations.ContainsKey(strId) Then
                ' The information form is created once and reused on later clicks. Its id and
                ' keyword are refreshed before each modal display.
                If frmInformation Is Nothing Then frmInformation = New frmInformations()
                frmInformation.strId = strId
                frmInformation.strKeyword = gbInformations.Text
                frmInformation.ShowDialog()
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub gbInformations_TextChanged(sender As System.Object, e As System.EventArgs) Handles gbInformations.TextChanged
        Try
            ' When no information is loaded, the See More panel keeps whatever visibility it
            ' already had.
            If dictInformations IsNot Nothing AndAlso dictInformations.Count > 0 Then
                Dim strId As String = gbInformations.Tag
                If strId Is Nothing Then strId = ""
                ' The panel is shown only when the current id has help text. This relies on the
                ' Tag being set before the group box text changes.
                If dictInformations.ContainsKey(strId) Then
                    pnlSeeMore.Visible = True
                Else
                    pnlSeeMore.Visible = False
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                                System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    Private Sub cmbValue02_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbValuationValue02.SelectedValueChanged, _
        cmbFundamentalValue02.SelectedValueChanged, cmbPerformanceValue02.SelectedValueChanged, cmbChargeFeeValue02.SelectedValueChanged
        ' bDoProcess gates this handler so that filling the value combo boxes in code does not
        ' rewrite the information box.
        If dictInformations Is Nothing Then Return
        If Not bDoProcess Then Return
        Try
            Dim strId As String = ""
            Dim cmbValue As ComboBox = Nothing
            If TypeOf sender Is ComboBox Then
                cmbValue = sender
                Dim openItem As Param = cmbValue.SelectedItem
                ' With no item selected, the typed text is used as the id.
                If openItem Is Nothing Then strId = CType(sender, ComboBox).Text.Trim
                If openItem IsNot Nothing Then
                    strId = openItem.id
                    ' A Param that has help text shows its name as the title and its text as the
                    ' body. Any other id is shown as its own title with "n/a" as the body. For
                    ' example, a Param whose id has no entry displays that id and "n/a".
                    If dictInformations IsNot Nothing AndAlso (strId <> "") AndAlso dictInformations.ContainsKey(strId) Then
                        ' The Tag is assigned before the text so that gbInformations_TextChanged,
                        ' raised by the text change, sees the new id.
                        gbInformations.Tag = openItem.id

                        SetControlText(gbInformations, openItem.name)
                        SetControlText(txtInformations, dictInformations.Item(strId))
                    Else
                        gbInformations.Tag = strId
                        SetControlText(gbInformations, strId)
                        SetControlText(txtInformations, "n/a")
                    End If
                Else
                    gbInformations.Tag = strId
                    SetControlText(gbInformations, strId)
                    SetControlText(txtInformations, "n/a")
                End If
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub
#End Region
End Class
