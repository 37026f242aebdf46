''' <summary>
''' The "Set condition" dialog of the ranking (the form mdlMain and ucFundRanking name; written for
''' this part from its callers). One ConditionControl a condition: comparison, values, sort order
''' and show/hide; a profile list with Save and Remove (frmInput asks for the name). Profile
''' changes wait in Temp until the control hands them to the host after the dialog closes.
''' </summary>
Public Class frmConditionScan
    Inherits Form

    Public wcFundRanking As ucFundRanking
    Public Temp As New List(Of clsTemp)
    Public cmbProfile As New ComboBox
    Private pnlConditions As New FlowLayoutPanel
    Private WithEvents btnSave As New Button
    Private WithEvents btnRemove As New Button
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button
    Private nIndicator As Integer = 0

    Public Sub New(ByVal oRef As ucFundRanking)
        wcFundRanking = oRef
        Text = "Set Condition"
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(560, 360)
        pnlConditions.Dock = DockStyle.Fill
        pnlConditions.FlowDirection = FlowDirection.TopDown
        pnlConditions.WrapContents = False
        pnlConditions.AutoScroll = True
        Dim pnlBottom As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32}
        cmbProfile.DropDownStyle = ComboBoxStyle.DropDownList
        cmbProfile.Width = 160
        btnSave.Text = "Save"
        btnRemove.Text = "Remove"
        btnOK.Text = "OK"
        btnCancel.Text = "Cancel"
        pnlBottom.Controls.AddRange(New Control() {cmbProfile, btnSave, btnRemove, btnOK, btnCancel})
        Controls.Add(pnlConditions)
        Controls.Add(pnlBottom)
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ''' <summary>
    ''' Fills the profile list from the saved criteria.
    ''' </summary>
    Public Sub InitialIndicatorProcess()
        cmbProfile.Items.Clear()
        For Each oCriteria As clsCriteria In dictCriteria.Values
            cmbProfile.Items.Add(oCriteria)
        Next
    End Sub

    Public Sub NewControlCondition(ByVal oCondition As clsCondition)
        Try
            Dim oControl As New ConditionControl
            With oControl
                .ConditionName = oCondition.strDisplay
                .ConditionList = Join(arrCondition, ",")
                .ControlType = oCondition.ControlType
                .Sortable = oCondition.Sortable
                .ComparisionName = GetComparisionString(oCondition.Comparision)
                .ValueCondition1 = oCondition.Value1
                .ValueCondition2 = oCondition.Value2
                .SortType = oCondition.SortType
                .HideCol = oCondition.HideCol
                .Checked = oCondition.Display
                .Tag = oCondition
                .Width = pnlConditions.ClientSize.Width - 25
                .Height = 27
            End With
            pnlConditions.Controls.Add(oControl)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' One row a condition of the control's current set.
    ''' </summary>
    Public Sub LoadConditionSetting()
        pnlConditions.Controls.Clear()
        For Each oCondition As clsCondition In wcFundRanking.oConditions.Conditions
            NewControlCondition(oCondition)
        Next
    End Sub

    Public Sub SeletedIndicator(ByVal index As Integer)
        nIndicator = index
    End Sub

    ''' <summary>
    ''' The fund type changed: the profile list shows the profiles again.
    ''' </summary>
    Public Sub SetSymbolType()
        InitialIndicatorProcess()
    End Sub

    ''' <summary>
    ''' Writes the rows back into their conditions.
    ''' </summary>
    Private Sub ApplyControls()
        For Each oControl As ConditionControl In pnlConditions.Controls
            Dim oCondition As clsCondition = DirectCast(oControl.Tag, clsCondition)
            oCondition.Comparision = ConvertToComparision(CStr(oControl.tscmbConditionList.SelectedItem))
            oCondition.Value1 = oControl.tstxtConditionValue1.Text
            oCondition.Value2 = oControl.tstxtConditionValue2.Text
            If oControl.tscboSortType.SelectedItem IsNot Nothing Then
                oCondition.SortType = ConvertSortType(oControl.tscboSortType.SelectedItem.ToString)
            End If
            oCondition.HideCol = oControl.HideCol
            oCondition.Display = oControl.CheckBox.Checked
        Next
    End Sub

    ''' <summary>
    ''' The rows in the string form that InitialConditions parses and GetIndicatorList writes.
    ''' </summary>
    Private Function GetConditionList() As String
        Dim sb As New System.Text.StringBuilder
        For Each oControl As ConditionControl In pnlConditions.Controls
            Dim oCondition As clsCondition = DirectCast(oControl.Tag, clsCondition)
            wcFundRanking.AppendCondition(sb, oCondition.Seq, oCondition)
        Next
        Dim strRet As String = sb.ToString
        NormalizeString(strRet)
        Return strRet
    End Function

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ApplyControls()
        ' The conditions as set become the ranking's Condition, which Screener reads while no
        ' profile is selected; conditions other than the selected profile's leave it unsaved.
        Dim strConditions As String = GetConditionList()
        Dim oCriteria As clsCriteria = TryCast(wcFundRanking.ComboBoxProfile.SelectedItem, clsCriteria)
        If oCriteria Is Nothing OrElse Not oCriteria.Conditions.ToLower.Equals(strConditions.ToLower) Then
            wcFundRanking.SaveCriteria = "Select Criteria"
        End If
        wcFundRanking.InitialConditions(strConditions)
        ' The ranking is screened again on the conditions as set.
        wcFundRanking.GetWebService()
        DialogResult = DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Using oInput As New frmInput
            If oInput.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            ApplyControls()
            Dim oCriteria As New clsCriteria With {
                .CriteriaName = oInput.Input,
                .Conditions = GetConditionList(),
                .FundTypeId = wcFundRanking.FundTypeId,
                .FundIndicator = nIndicator.ToString}
            dictCriteria(oCriteria.CriteriaName) = oCriteria
            Temp.Add(New clsTemp With {.Action = enumAction.ADD, .Criteria = oCriteria})
            InitialIndicatorProcess()
            cmbProfile.SelectedItem = oCriteria
        End Using
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        Dim oCriteria As clsCriteria = TryCast(cmbProfile.SelectedItem, clsCriteria)
        If oCriteria Is Nothing OrElse oCriteria.IsDefault Then Exit Sub
        dictCriteria.Remove(oCriteria.CriteriaName)
        Temp.Add(New clsTemp With {.Action = enumAction.REMOVE, .Criteria = oCriteria})
        InitialIndicatorProcess()
    End Sub
End Class
