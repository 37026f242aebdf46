' Drives the fund-screening condition dialog: it lays out the special-condition check boxes,
' checks that something is selected, and hands the choices to the main form's scan. Scan copies
' the grid's check states into frmMainApp.Conditions, records the broker and fund-type keys, and
' decides whether the chosen saved criteria still match the screen. It then rebuilds
' frmMainApp.SpecialConditions from the check boxes and starts the scan. Several methods map
' dgvConditions row indexes straight onto list positions, so grid rows must stay in the same order
' as those lists. Failures are passed to DetectErrorMsg instead of being thrown, so each method
' returns its default result after an error.
Imports TorneRel.Windows.Forms.FundScreener.clsAPI
Imports System.Runtime.InteropServices
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Libraries.Compression
Imports Newtonsoft.Json
Imports System.ComponentModel

Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

#End Region

    Dim bLoaded As Boolean = False
    Dim bDoProcess As Boolean = False
    Dim bDefault As Boolean = False
    Dim bActionEditing As Boolean = False
    Dim bRemoved As Boolean = False
    Dim bAdded As Boolean = False
    Dim bAddSuccess As Boolean = False
    Dim bActionEdit As Boolean = False

    ''' <summary>
    ''' Backing list for TempCriterias; the property returns and replaces this same reference, so
    ''' callers share one list with the form.
    ''' </summary>
    Private oTempCriterias As List(Of TempCriteria) = New List(Of TempCriteria)
    Private oOldSpecialConditions As List(Of Condition) = New List(Of Condition)
    Private oOldConditions As List(Of Condition) = New List(Of Condition)
    Dim bActionChecked As Boolean = False

    ''' <summary>
    ''' Get hands out the stored list itself, so changes a caller makes to it are seen here too.
    ''' </summary>
    Public Property OldConditions As List(Of Condition)
        Get
            Return oOldConditions
        End Get
        Set(value As List(Of Condition))
            oOldConditions = value
        End Set
    End Property

    Public Property OldSpecialConditions As List(Of Condition)
        Get
            Return oOldSpecialConditions
        End Get
        Set(value As List(Of Condition))
            oOldSpecialConditions = value
        End Set
    End Property

    Public Property TempCriterias As List(Of TempCriteria)
        Get
            Return oTempCriterias
        End Get
        Set(value As List(Of TempCriteria))
            oTempCriterias = value
        End Set
    End Property

    ''' <summary>
    ''' Errors during setup are reported rather than thrown, so the form is still created even if
    ''' grid setup fails.
    ''' </summary>
    Public Sub New()
        Try
            Me.InitializeComponent()

            ' Must run after InitializeComponent, because the grid's columns exist only once the
            ' designer code has created them.
            Me.GentDataGridView()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Turns off sorting and resizing on every condition column. Sorting would change row Index
    ''' values, and SetActiveConditions and CheckIsSelectedCriteria use those indexes as positions
    ''' in condition lists.
    ''' </summary>
    Private Sub GentDataGridView()

        Try

            For Each oCol As DataGridViewColumn In Me.dgvConditions.Columns
                With oCol
                    .SortMode = DataGridViewColumnSortMode.NotSortable
                    .Resizable = DataGridViewTriState.False 'Prevent the user from resizing the column.
                End With
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes every dash and trims the key, then looks it up in
    ''' frmMainApp.dictFundCategoryByAsset. On a hit the entry goes back through oitem and the
    ''' result is True; an empty or unknown key gives False.
    ''' </summary>
    Private Function CheckIsFundCategoryKey(strTempKey As String, ByRef oitem As Dictionary(Of String, clsFundCategoryItem), ByRef strKeyId As String) As Boolean
        Dim blnResult As Boolean = False
        Try
            ' Example: "- - Equity - -" becomes "  Equity  " after the dashes go and "Equity"
            ' after the final Trim; spaces inside the key are kept.
            strTempKey = strTempKey.Trim().Replace("-", "").Trim()
            If Not (strTempKey = String.Empty) Then
                If frmMainApp.dictFundCategoryByAsset.ContainsKey(strTempKey) Then
                    oitem = frmMainApp.dictFundCategoryByAsset(strTempKey)
                    blnResult = True
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Normalises the key the same way as CheckIsFundCategoryKey and then tests it against
    ''' frmMainApp.dictFundTaxAllowance.
    ''' </summary>
    Private Function CheckIsFundTaxAllowanceKey(strTempKey As String, ByRef oitem As Object, ByRef strKeyId As String) As Boolean
        Dim blnResult As Boolean = False
        Try
            strTempKey = strTempKey.Trim().Replace("-", "").Trim()
            If Not (strTempKey = String.Empty) Then
                If frmMainApp.dictFundTaxAllowance.ContainsKey(strTempKey) Then
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Entry point for running a screen from this dialog: validates the selection, pushes broker,
    ''' fund type and special conditions to frmMainApp, then calls its Scan and closes with
    ''' DialogResult.Yes.
    ''' </summary>
    Private Sub Scan()
        Dim strKeyId As String = ""
        Dim strBrokerKey As String = ""
        Dim oFundCategory As Dictionary(Of String, clsFundCategoryItem) = Nothing
        Dim strFundCategoryKey As String = ""
        Try
            ' AndAlso binds tighter than OrElse, so this reads (rows exist AndAlso a grid row is
            ' checked) OrElse a special condition is checked. A checked special box alone is
            ' enough to scan.
            If Me.dgvConditions.RowCount > 0 AndAlso CheckedItems() OrElse CheckSpecialConditionHasChecked() Then
                ' Grid check states are copied into frmMainApp.Conditions first, so the main form
                ' scans with the current ticks.
                Me.SetActiveConditions()

                Me.frmMainApp.InitializeProblemsCondition(True)
                ' Cleared before each scan so a broker from an earlier run is not reused when
                ' nothing is selected now.
                Me.frmMainApp.BrokerId = ""
                If Me.cmbBroker.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbBroker.SelectedItem Is clsFundBrokerItem Then
                    Me.frmMainApp.BrokerId = DirectCast(Me.cmbBroker.SelectedItem, clsFundBrokerItem).sPCID
                    strBrokerKey = Me.frmMainApp.BrokerId
                End If

                ' Reset for the same reason. The branches below pick the first item kind that
                ' matches, and FundTypeId stays empty if none do.
                Me.frmMainApp.FundTypeId = ""
                If Me.cmbFundType.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbFundType.SelectedItem Is clsFundCategoryItem Then
                    Me.frmMainApp.FundTypeId = DirectCast(Me.cmbFundType.SelectedItem, clsFundCategoryItem).sAIMCID
                    strFundCategoryKey = Me.frmMainApp.FundTypeId
                ElseIf Not (Me.cmbFundType.SelectedItem Is Nothing) AndAlso Not (Me.cmbFundType.SelectedItem.ToString.Trim() = String.Empty) AndAlso (InStr(Me.cmbFundType.SelectedItem.ToString, "- -", CompareMethod.Text) > 0) AndAlso Me.CheckIsFundCategoryKey(Me.cmbFundType.SelectedItem.ToString.Trim(), oFundCategory, strKeyId) Then

                    Me.frmMainApp.FundTypeId = Me.cmbFundType.SelectedItem.ToString.Trim()
                    strFundCategoryKey = Me.frmMainApp.FundTypeId

                ElseIf Me.cmbFundType.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbFundType.SelectedItem Is clsFundTaxAllowanceItem Then
                    Me.frmMainApp.FundTypeId = DirectCast(Me.cmbFundType.SelectedItem, clsFundTaxAllowanceItem).tax_type
                    strFundCategoryKey = Me.frmMainApp.FundTypeId
                ElseIf cmbFundType.SelectedItem IsNot Nothing Then
                    ' A text entry equal to strFixFundTaxAllowance (ignoring case and outer
                    ' spaces), or containing "other", is passed on as typed.
                    If (cmbFundType.SelectedItem.ToString().Trim().ToLower() = strFixFundTaxAllowance.Trim().ToLower()) OrElse (InStr(Me.cmbFundType.SelectedItem.ToString.ToLower, "other", CompareMethod.Text) > 0) Then
                        Me.frmMainApp.FundTypeId = Me.cmbFundType.SelectedItem.ToString().Trim()
                        strFundCategoryKey = Me.frmMainApp.FundTypeId
                    End If
                End If

                ' Must come after BrokerId and FundTypeId are set, because the saved-criteria
                ' match compares against them.
                Me.CheckIsSelectedCriteria()

                ' Emptied and rebuilt on every scan so repeated scans do not pile up entries.
                Me.frmMainApp.SpecialConditions.Clear()
                Dim objAdd As Object = Nothing
                ' Walks the panel from its last control to its first, so SpecialConditions ends up
                ' in reverse collection order. Spacer labels have no Tag and are skipped.
                For intNo As Integer = Me.pnlSpecialConditions.Controls.Count - 1 To 0 Step -1
                    objAdd = Me.pnlSpecialConditions.Controls(intNo)
                    If TypeOf objAdd Is CheckBox AndAlso CType(objAdd, CheckBox).Tag IsNot Nothing Then
                        Dim oSpecialCondition As Condition = Nothing
                        Dim oParam As Param = Nothing
                        ' Every tagged box gives a condition, unchecked ones included, with active
                        ' carrying the tick state.
                        oSpecialCondition = New Condition
                        oParam = CType(objAdd, CheckBox).Tag
                        With oSpecialCondition
                            .id = oParam.id
                            .param_type = oParam.param_type
                            .active = CType(objAdd, CheckBox).Checked
                        End With
                        Me.frmMainApp.SpecialConditions.Add(oSpecialCondition)
                    End If
                Next

                Me.frmMainApp.Scan(strBrokerKey, strFundCategoryKey)
                ' Setting DialogResult on a modally shown form closes it and returns Yes to the
                ' caller.
                Me.DialogResult = DialogResult.Yes
            Else
                MsgBox("Please select a condition!", MsgBoxStyle.Exclamation, "Alert Warning")
                Exit Sub
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves frmMainApp.SaveCriteriaName as the chosen criteria's name only if the screen still
    ''' matches that criteria exactly. On the first difference it sets the name to "Select Criteria"
    ''' and exits.
    ''' </summary>
    Private Sub CheckIsSelectedCriteria()
        Try
            If Me.cmbCriteria.SelectedItem IsNot Nothing AndAlso TypeOf Me.cmbCriteria.SelectedItem Is Criteria Then
                Dim oCriteria As Criteria = Nothing
                Dim oRow As DataGridViewRow = Nothing
                Dim strBeforeKeyId As String = ""
                Dim oCon_Key_ID As Condition = Nothing
                Dim blnActiveBefore As Boolean = False
                Dim blnActiveAfter As Boolean = False
                Dim strString3 As String = ""
                Dim strString4 As String = ""

                oCriteria = CType(Me.cmbCriteria.SelectedItem, Criteria)
                Me.frmMainApp.SaveCriteriaName = CType(Me.cmbCriteria.SelectedItem, Criteria).name

                ' A different number of rows counts as a mismatch at once. Otherwise each row is
                ' compared with the criteria condition at the same index.
                If oCriteria.conditions.Count = Me.dgvConditions.Rows.Count Then
                    For Each oRow In Me.dgvConditions.Rows
                        If oRow.Tag IsNot Nothing AndAlso TypeOf oRow.Tag Is Condition Then
                            oCon_Key_ID = CType(oRow.Tag, Condition)
                            blnActiveBefore = oCon_Key_ID.active
                            blnActiveAfter = oCriteria.conditions(oRow.Index).active
                            strString3 = oCon_Key_ID.display()
                            strString4 = oCriteria.conditions(oRow.Index).display()

                            ' Display text is compared trimmed and ignoring case. Example: "PE <
                            ' 10 " and "pe < 10" match, but the same text with a different active
                            ' flag does not.
                            If strString3.Trim.ToLower() <> strString4.Trim.ToLower() OrElse blnActiveBefore <> blnActiveAfter Then
                                Me.frmMainApp.SaveCriteriaName = "Select Criteria"
                                Exit Sub
                            End If
                        End If
                    Next

                    ' Only the first true branch of this chain runs. Whenever the name survived
                    ' the row checks, the broker id must equal the criteria's broker_id ignoring
                    ' case, and an empty BrokerId only matches an empty broker_id.
                    If Not (Me.frmMainApp.SaveCriteriaName.Trim.ToLower = "Select Criteria".Trim.ToLower) AndAlso Not (Me.frmMainApp.BrokerId.Trim.ToLower = oCriteria.broker_id.Trim.ToLower) Then
                        Me.frmMainApp.SaveCriteriaName = "Select Criteria"
                        Exit Sub
                    ElseIf Not (Me.frmMainApp.BrokerId.Trim = String.Empty) AndAlso TypeOf Me.cmbBroker.SelectedItem Is Broker AndAlso Not (CType(Me.cmbBroker.SelectedItem, Broker).id.Trim.ToLower = oCriteria.broker_id.Trim.ToLower) Then
                        Me.frmMainApp.SaveCriteriaName = "Select Criteria"
                        Exit Sub
                    ElseIf Not (Me.frmMainApp.FundTypeId.Trim = String.Empty) AndAlso TypeOf Me.cmbFundType.SelectedItem Is FundTypeItem AndAlso Not (CType(Me.cmbFundType.SelectedItem, FundTypeItem).id.Trim.ToLower = oCriteria.fund_type_id.Trim.ToLower) Then
                        Me.frmMainApp.SaveCriteriaName = "Select Criteria"
                        Exit Sub
                    ElseIf Not (Me.frmMainApp.FundTypeId.Trim = String.Empty) AndAlso TypeOf Me.cmbFundType.SelectedItem Is FundType AndAlso Not (Me.cmbFundType.SelectedItem.ToString.Trim.ToLower = oCriteria.fund_type_id.Trim.ToLower) Then
                        Me.frmMainApp.SaveCriteriaName = "Select Criteria"
                        Exit Sub
                    ElseIf Not (Me.frmMainApp.FundTypeId.Trim = String.Empty) AndAlso TypeOf Me.cmbFundType.SelectedItem Is clsFundTaxAllowanceItem AndAlso Not (CType(Me.cmbFundType.SelectedItem, clsFundTaxAllowanceItem).tax_type.Trim.ToLower = oCriteria.fund_type_id.Trim.ToLower) Then
                        Me.frmMainApp.SaveCriteriaName = "Select Criteria"
                        Exit Sub
                    ElseIf Not (Me.frmMainApp.FundTypeId.Trim = String.Empty) AndAlso (InStr(Me.frmMainApp.FundTypeId.ToLower, "-", CompareMethod.Text) > 0) Then
                        If (Me.frmMainApp.FundTypeId.Trim.ToLower <> oCriteria.fund_type_id.Trim.ToLower) Then
                            Me.frmMainApp.SaveCriteriaName = "Select Criteria"
                            Exit Sub
                        End If
                    End If

                    ' The special check boxes must agree with the criteria's special conditions as
                    ' the last test.
                    If CheckIsSelectSpecialConditions(oCriteria.special_conditions) = False Then
                        Me.frmMainApp.SaveCriteriaName = "Select Criteria"
                        Exit Sub
                    End If
                Else
                    Me.frmMainApp.SaveCriteriaName = "Select Criteria"
                    Exit Sub
                End If
            Else
                Me.frmMainApp.SaveCriteriaName = "Select Criteria"
                Exit Sub
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when each tagged check box's tick equals whether the list holds an active
    ''' condition with the same id. An id missing from the list counts as inactive, and an empty
    ''' panel gives True.
    ''' </summary>
    Private Function CheckIsSelectSpecialConditions(oSpecialConditions As List(Of Condition)) As Boolean
        Dim blnResult As Boolean = True
        Dim oTempCondition As Condition = Nothing
        Try
            If Me.pnlSpecialConditions.Controls.Count > 0 Then
                For Each oControl As Object In Me.pnlSpecialConditions.Controls
                    If TypeOf oControl Is CheckBox AndAlso CType(oControl, CheckBox).Tag IsNot Nothing Then

                        oTempCondition = GetSpecialConditionByKeyCode(CType(CType(oControl, CheckBox).Tag, Param).id, oSpecialConditions)
                        ' Example: a box ticked while its condition is absent compares True <>
                        ' False, so the result is False and the loop stops.
                        If CType(oControl, CheckBox).Checked <> (oTempCondition IsNot Nothing AndAlso oTempCondition.active) Then
                            blnResult = False
                            Exit For
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Returns the first condition whose id equals the key, ignoring case and outer spaces, or
    ''' Nothing when none matches. An exception is reported and whatever was found so far is
    ''' returned.
    ''' </summary>
    Private Function GetSpecialConditionByKeyCode(strKeyCode As String, oSpecialConditions As List(Of Condition)) As Condition
        Dim oResult As Condition = Nothing
        Try
            For Each oSpecialCondition As Condition In oSpecialConditions
                If oSpecialCondition.id.Trim.ToLower = strKeyCode.Trim.ToLower Then
                    oResult = oSpecialCondition
                    Exit For
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return oResult
    End Function

    ''' <summary>
    ''' Copies each row's first-cell tick into frmMainApp.Conditions at the row's own index. This
    ''' relies on the grid rows being in the same order as that list.
    ''' </summary>
    Private Sub SetActiveConditions()
        Try
            For Each orow As DataGridViewRow In Me.dgvConditions.Rows
                ' Rows whose Tag is not in the main list are left alone.
                If Me.frmMainApp.Conditions.Contains(CType(orow.Tag, Condition)) Then
                    If TypeOf orow.Cells(0) Is DataGridViewCheckBoxCell Then
                        Me.frmMainApp.Conditions(orow.Index).active = CBool(orow.Cells(0).Value)
                    End If
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' True as soon as one row's first cell is a ticked check box cell. An empty grid or
    ''' all-unticked rows give False, and CBool turns an unset (Nothing) value into False.
    ''' </summary>
    Private Function CheckedItems() As Boolean
        Dim blnResult As Boolean = False
        Dim ockb As DataGridViewCheckBoxCell = Nothing
        Try
            For Each oRow As DataGridViewRow In Me.dgvConditions.Rows
                If TypeOf oRow.Cells(0) Is DataGridViewCheckBoxCell Then
                    ockb = CType(oRow.Cells(0), DataGridViewCheckBoxCell)
                    If CBool(ockb.Value) Then
                        blnResult = True
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return blnResult
    End Function

    ''' <summary>
    ''' Focus must be set on the control's own thread, so a call from another thread is marshalled
    ''' with Invoke, which waits for it to finish.
    ''' </summary>
    Private Sub SetControlFocus(ByVal oitem As Object)
        Try
            If Me.InvokeRequired Then
                Dim d As New SetControlFocusHandler(AddressOf Me.SetControlFocusProcess)
                Me.Invoke(d, New Object() {oitem})
            Else
                SetControlFocusProcess(oitem)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only TextBox, ComboBox and Button get focus; any other object is ignored without error.
    ''' </summary>
    Private Sub SetControlFocusProcess(oitem As Object)
        Try
            If TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Focus()
            ElseIf TypeOf oitem Is ComboBox Then
                CType(oitem, ComboBox).Focus()
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Focus()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same thread marshalling as SetControlFocus, for building the special-condition check boxes.
    ''' </summary>
    Private Sub InitialSpecialParams()
        Try
            If Me.InvokeRequired Then
                Dim d As New InitialSpecialParamsHandler(AddressOf Me.InitialSpecialParamsProcess)
                Me.Invoke(d, New Object() {})
            Else
                InitialSpecialParamsProcess()
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the special-condition panel from oParams.specials. Each Param becomes a docked
    ''' check box carrying the Param in its Tag, which Scan and CheckIsSelectSpecialConditions read
    ''' back, plus a spacer label.
    ''' </summary>
    Private Sub InitialSpecialParamsProcess()
        Try
            Dim oSpecials As List(Of Param) = New List(Of Param)

            ' Cleared first so repeated calls replace the boxes instead of adding a second set.
            Me.pnlSpecialConditions.Controls.Clear()
            For Each oParam As Param In oParams.specials.Values
                oSpecials.Add(oParam)
            Next

            Dim chk As CheckBox = Nothing
            Dim lbl As Label = Nothing
            ' Params are added from last to first, so with left docking the order on screen
            ' depends on this reversed add order.
            For intNo As Integer = oSpecials.Count - 1 To 0 Step -1
                Dim oParam As Param = oSpecials(intNo)

                chk = New CheckBox
                With chk
                    .Name = "chk_" & oParam.id
                    .Text = oParam.name
                    .Tag = oParam
                    .Dock = DockStyle.Left
                    .AutoSize = True
                    ' Each new box gets the shared handler, so ticking any special condition goes
                    ' through one method.
                    AddHandler .CheckedChanged, AddressOf chkSpecialConditions_CheckedChanged
                End With
                Me.pnlSpecialConditions.Controls.Add(chk)

                lbl = New Label
                With lbl
                    .Dock = DockStyle.Left

                    ' The spacer added for the first Param (index 0) is 15 wide and all the others
                    ' are 20. AutoSize is off so these widths are kept.
                    If intNo = 0 Then
                        .Width = 15
                    Else
                        .Width = 20
                    End If
                    .AutoSize = False
                End With
                Me.pnlSpecialConditions.Controls.Add(lbl)

            Next

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marshals fund-type setup to the UI thread the same way as the other Initial methods, calling
    ''' InitialFundTypeProcess directly when already on it.
    ''' </summary>
    Private Sub InitialFundType()
        Try
            If Me.InvokeRequired Then
                Dim d As New InitialFundTypeHandler(AddressOf Me.InitialFundTypeProcess)
                Me.Invoke(d, New Object() {})
            Else
                InitialFundTypeProcess()
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

End Class
