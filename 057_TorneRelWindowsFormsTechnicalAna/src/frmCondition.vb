''' <summary>
''' The criteria dialog of wcTechnicalAnalysis: pick a default or saved criteria, edit its conditions
''' (one "column op value" a line), scan with them, save them as a profile (named in frmInput) or
''' remove a saved profile. The host fills Criteria with the saved profiles' names.
''' </summary>
Public Class frmCondition
    Inherits Form

    Public RefTechnical As wcTechnicalAnalysis
    ''' <summary>True once the user scanned or saved from this dialog.</summary>
    Public bClickScan As Boolean
    ''' <summary>The name the user gave the profile to save.</summary>
    Public strSaveProfileName As String = ""
    Public ReadOnly ComboBoxCriteria As New ComboBox With {.Dock = DockStyle.Top, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly txtConditions As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True}
    Private ReadOnly pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32}
    Private WithEvents btnScan As New Button With {.Text = "Scan"}
    Private WithEvents btnSave As New Button With {.Text = "Save"}
    Private WithEvents btnRemove As New Button With {.Text = "Remove"}
    Private m_Criteria As New Dictionary(Of String, String)

    Public Sub New()
        Text = "Condition"
        Size = New Size(360, 300)
        pnlButtons.Controls.AddRange({btnScan, btnSave, btnRemove})
        Controls.Add(txtConditions)
        Controls.Add(ComboBoxCriteria)
        Controls.Add(pnlButtons)
        AddHandler ComboBoxCriteria.SelectionChangeCommitted, AddressOf ComboBoxCriteria_SelectionChangeCommitted
    End Sub

    ''' <summary>The saved profiles by name; the criteria box lists the default ones, then these.</summary>
    Public Property Criteria() As Dictionary(Of String, String)
        Get
            Return m_Criteria
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            m_Criteria = value
            dictFileCriteriaXML = value
            ComboBoxCriteria.Items.Clear()
            ComboBoxCriteria.Items.AddRange(RefTechnical.dictDefaultCriteria.Keys.ToArray())
            ComboBoxCriteria.Items.AddRange(value.Keys.ToArray())
        End Set
    End Property

    ''' <summary>The criteria in force in the control.</summary>
    Public ReadOnly Property CriteriaSelected() As String
        Get
            Return RefTechnical.ConditionID
        End Get
    End Property

    ''' <summary>The host picked a default criteria in the profile box: its conditions are scanned.</summary>
    Public Sub ScanDefaultCriteriaFromMain(ByVal strName As String)
        RefTechnical.ConditionID = strName
        RefTechnical.ApplyConditions()
    End Sub

    ''' <summary>Shows the control's criteria and conditions.</summary>
    Friend Sub ShowConditions()
        ComboBoxCriteria.Text = RefTechnical.ConditionID
        txtConditions.Lines = RefTechnical.ConditionList.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
    End Sub

    Private Function EditedConditions() As String
        Return String.Join(";", txtConditions.Lines.Select(Function(s) s.Trim()).Where(Function(s) s <> ""))
    End Function

    Private Sub ComboBoxCriteria_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs)
        Dim strName As String = CStr(ComboBoxCriteria.SelectedItem)
        If RefTechnical.dictDefaultCriteria.ContainsKey(strName) Then
            txtConditions.Lines = RefTechnical.dictDefaultCriteria(strName).CustomCondition.Select(Function(c) c.Condition).ToArray()
        Else
            RefTechnical.RaiseLoadProfile(strName)
            txtConditions.Lines = RefTechnical.ConditionList.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
        End If
    End Sub

    ''' <summary>Scans with the conditions as edited, under the criteria picked (or as custom ones when edited).</summary>
    Private Sub btnScan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnScan.Click
        Dim strName As String = If(ComboBoxCriteria.Text, "")
        Dim strConditions As String = EditedConditions()
        RefTechnical.ConditionID = strName
        If RefTechnical.ConditionList <> strConditions Then RefTechnical.ConditionID = If(strName.StartsWith("@"), "", strName)
        RefTechnical.ConditionList = strConditions
        bClickScan = True
        RefTechnical.ApplyConditions()
        Hide()
    End Sub

    ''' <summary>Saves the edited conditions as a profile named in frmInput; the host writes it.</summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Using frm As New frmInput
            If frm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            strSaveProfileName = frm.Input
        End Using
        RefTechnical.ConditionID = strSaveProfileName
        RefTechnical.ConditionList = EditedConditions()
        bClickScan = True
        RefTechnical.RaiseAddProfile(Me)
        If Not ComboBoxCriteria.Items.Contains(strSaveProfileName) Then ComboBoxCriteria.Items.Add(strSaveProfileName)
        dictFileCriteriaXML(strSaveProfileName) = strSaveProfileName
        RefTechnical.ApplyConditions()
    End Sub

    ''' <summary>Removes the saved profile picked; the default criteria can't be removed.</summary>
    Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.Click
        Dim strName As String = If(ComboBoxCriteria.Text, "")
        If strName = "" OrElse strName.StartsWith("@") Then Exit Sub
        RefTechnical.RaiseRemoveProfile(strName)
        ComboBoxCriteria.Items.Remove(strName)
        dictFileCriteriaXML.Remove(strName)
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        ' The dialog belongs to the control: closing it by the user only hides it.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Hide()
        End If
        MyBase.OnFormClosing(e)
    End Sub

End Class
