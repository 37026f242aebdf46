' Edits a table of commission tiers, each a contract-count range with a commission, plus initial
' margin, maintenance margin, cash balance and VAT values, and hands the result back through the
' SentCommission event. Tiers live in _NewSetting. RefreshNewSetting mirrors them into lvContract
' with each row's Tag pointing at the same clsCommission object, so edits made through a row
' change the collection directly. Add and Save build a candidate tier in oCommission and check it
' for overlap before inserting or editing. OK and Apply then require the tiers to cover every
' count from 1 to MAX_CONTRACT_LIMIT, sort them, save them to ClassTFEXSetting.xml in the config
' folder and raise the event. Closing only hides the form, so its state survives between showings.
Imports TorneRel.Libraries.Serialization

Public Class frmSetting
    Inherits MasterForm

#Region "Variable"
    Public OldSetting As New clsCommissionCollection
    ''' <summary>
    ''' Candidate tier built by the Add, Save, OK and Apply handlers. CheckContract and
    ''' CheckContractEdit read it, so it must be filled in before either is called.
    ''' </summary>
    Private oCommission As clsCommission
    ''' <summary>
    ''' Row last selected in lvContract. CheckContractEdit skips it when collecting taken counts,
    ''' and btnSave_Click writes the edited values into it and its Tag. It stays Nothing until a row
    ''' has been selected.
    ''' </summary>
    Private objItem As ListViewItem
    Public FlagLoad As Boolean
    ''' <summary>
    ''' Set True by Cancel, by a successful OK or Apply, and by the first reload in FormClosing.
    ''' While it is True, FormClosing skips its reload-and-raise step. Only frmSetting_Load sets it
    ''' back to False.
    ''' </summary>
    Private FlagCancel As Boolean
    ''' <summary>
    ''' False while frmSetting_Load fills the controls, so the TextChanged and KeyDown handlers
    ''' don't enable buttons for values the form wrote itself.
    ''' </summary>
    Private FlagLoadSetting As Boolean

#End Region


#Region "Event"
    ''' <summary>
    ''' Raised after a successful OK or Apply, and from FormClosing while FlagCancel is False. It
    ''' carries the tier collection and the four scalar values as stored in the fields, not as typed
    ''' in the boxes.
    ''' </summary>
    Public Event SentCommission(ByVal newsetting As clsCommissionCollection, ByVal init As Double, ByVal mar As Double, ByVal cash As Double, ByVal vat As Double)
#End Region

#Region "Property"
    Private _MaxContract As Integer
    ''' <summary>
    ''' Upper bound for the contract counts CheckContract accepts when adding a tier.
    ''' CheckContractEdit uses MAX_CONTRACT_LIMIT instead.
    ''' </summary>
    Property MaxContract() As Integer
        Get
            Return _MaxContract
        End Get
        Set(ByVal Value As Integer)
            _MaxContract = Value
        End Set
    End Property

    Private _InitialValue As Double
    ''' <summary>
    ''' InitialValue, MarginValue, Cashbalance and Vat are shown by RefreshNewSetting and
    ''' ResetValue, and are replaced from the text boxes only when OK or Apply passes that value's
    ''' check.
    ''' </summary>
    Property InitialValue() As Double
        Get
            Return _InitialValue
        End Get
        Set(ByVal Value As Double)
            _InitialValue = Value
        End Set
    End Property

    Private _MarginValue As Double
    Property MarginValue() As Double
        Get
            Return _MarginValue
        End Get
        Set(ByVal value As Double)
            _MarginValue = value
        End Set
    End Property

    Private _CashBalance As Double
    Property Cashbalance() As Double
        Get
            Return _CashBalance
        End Get
        Set(ByVal Value As Double)
            _CashBalance = Value
        End Set
    End Property

    Private _Vat As Double
    Property Vat() As Double
        Get
            Return _Vat
        End Get
        Set(ByVal value As Double)
            _Vat = value
        End Set
    End Property

    Private _NewSetting As New clsCommissionCollection
    ''' <summary>
    ''' Tier collection being edited. frmSetting_Load saves whatever is here to
    ''' ClassTFEXSetting.xml, so a caller should set it before the form is first shown.
    ''' </summary>
    Property NewSetting() As clsCommissionCollection

        Get
            Return _NewSetting
        End Get
        Set(ByVal value As clsCommissionCollection)
            _NewSetting = value
        End Set
    End Property

    Private _SUser As String
    Property SUser() As String
        Get
            Return _SUser
        End Get
        Set(ByVal value As String)
            _SUser = value
        End Set
    End Property

#End Region

#Region "Procedure"
    ''' <summary>
    ''' Rebuilds lvContract from _NewSetting, fills the four value boxes from the fields and resets
    ''' the range editors to 1. Each row's Tag is the tier object itself, so later edits and
    ''' removals through rows reach the collection by reference.
    ''' </summary>
    Public Sub RefreshNewSetting()
        Try
            lvContract.BeginUpdate()
            lvContract.Items.Clear()

            Dim lvItem As ListViewItem
            For Each com As clsCommission In _NewSetting.Setting
                lvItem = lvContract.Items.Add(com.ShowContract)
                lvItem.SubItems.Add(com.Commission)
                lvItem.Tag = com
            Next

            ' Setting these boxes fires their TextChanged handlers, which enable Apply once
            ' FlagLoadSetting is True. Apply and FormClosing turn Apply off again in their Finally
            ' blocks.
            txtCashBalance.Text = _CashBalance
            txtIM.Text = _InitialValue
            txtMM.Text = _MarginValue
            txtVat.Text = _Vat

            lvContract.EndUpdate()
            SetStartCommission()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the tiers with the defaults from ClassTFEX.xml in the config folder, shows them,
    ''' and then overwrites ClassTFEXSetting.xml with them, so a reset is saved without OK or Apply.
    ''' The four scalar values are not reloaded: the boxes get the current field values.
    ''' </summary>
    Public Sub ResetValue()
        Try
            lvContract.BeginUpdate()
            lvContract.Items.Clear()

            Dim strFileName As String = System.IO.Path.Combine(frmMainAppRef.strConfigPath, "ClassTFEX.xml")

            ' The loaded object replaces _NewSetting outright. The previous collection is dropped,
            ' including any unsaved edits.
            _NewSetting = SerializeProvider.Load(strFileName, GetType(clsCommissionCollection))

            Dim lvItem As ListViewItem
            For Each com As clsCommission In _NewSetting.Setting
                lvItem = lvContract.Items.Add(com.ShowContract)
                lvItem.SubItems.Add(com.Commission)
                lvItem.Tag = com
            Next

            txtCashBalance.Text = _CashBalance
            txtIM.Text = _InitialValue
            txtMM.Text = _MarginValue
            txtVat.Text = _Vat

            lvContract.EndUpdate()
            SetStartCommission()
            strFileName = System.IO.Path.Combine(frmMainAppRef.strConfigPath, "ClassTFEXSetting.xml")
            ' Filename is set before Save so the defaults are written to the user settings file,
            ' not back over ClassTFEX.xml.
            _NewSetting.Filename = strFileName
            _NewSetting.Save()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Empties the tier list in place, keeping the collection object and its Filename. Indexes run
    ''' from the end so RemoveAt never shifts an index still to be visited. The list view is not
    ''' refreshed here.
    ''' </summary>
    Public Sub ClearNewSetting()
        Try
            Dim i As Integer
            For i = _NewSetting.Setting.Count - 1 To 0 Step -1
                _NewSetting.Setting.RemoveAt(i)
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Both range editors go back to 1 after every rebuild, so the next tier starts as a
    ''' one-contract range.
    ''' </summary>
    Private Sub SetStartCommission()
        Try
            NumStart.Value = 1
            NumEnd.Value = 1
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False when the candidate in oCommission overlaps an existing tier or reaches outside
    ''' 1.._MaxContract. Every count covered by the existing tiers goes into ListContract, and then
    ''' each count of the candidate range is looked up. Example: tiers 1-10 and 11 to the limit,
    ''' candidate 5-12: count 5 is already listed, so the result is False. If an exception is
    ''' raised, it is reported and the function then returns True.
    ''' </summary>
    Private Function CheckContract() As Boolean
        Try
            Dim ListContract As New List(Of Integer)
            Dim strResult As String
            Dim MaxContract As Integer
            For i As Integer = 0 To _NewSetting.Setting.Count - 1
                If _NewSetting.Setting(i).MaxContract = MAX_CONTRACT_LIMIT Then
                    ' Open tiers are stored with MaxContract equal to MAX_CONTRACT_LIMIT, so this
                    ' branch and the Else branch list the same counts.
                    For iMin As Integer = _NewSetting.Setting(i).MinContract To MAX_CONTRACT_LIMIT
                        ListContract.Add(iMin)
                    Next
                Else
                    For iMin As Integer = _NewSetting.Setting(i).MinContract To _NewSetting.Setting(i).MaxContract
                        ListContract.Add(iMin)
                    Next
                End If
            Next
            strResult = ""
            MaxContract = 0
            ListContract.Sort()
            If oCommission.MaxContract = MAX_CONTRACT_LIMIT Then
                MaxContract = MAX_CONTRACT_LIMIT
            Else
                MaxContract = oCommission.MaxContract
            End If

            ' Walks each count of the candidate range. The first count that collides or falls out
            ' of range ends the check with False.
            For i As Integer = oCommission.MinContract To MaxContract

                If strResult <> "" Then
                    Exit For
                End If
                If ListContract.Contains(i) Then
                    Return False
                Else
                    ' Counts below 1 or above the MaxContract property are rejected. A candidate
                    ' ending at MAX_CONTRACT_LIMIT therefore passes only when _MaxContract is at
                    ' least that limit.
                    If i < 1 Or i > _MaxContract Then
                        Return False
                    End If
                    ListContract.Add(i)
                End If
            Next
            If strResult <> "" Then
                Return True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Same overlap test as CheckContract, for an edit of the selected row. The counts of every row
    ''' except objItem are listed, so the tier's own old range doesn't collide with its new one.
    ''' Rows are read from lvContract Tags rather than from _NewSetting, and the upper bound is
    ''' MAX_CONTRACT_LIMIT instead of _MaxContract. Example: rows 1-10, 11-20 and 21 to the limit,
    ''' with 11-20 selected; candidate 11-25 hits 21, so the result is False.
    ''' </summary>
    Private Function CheckContractEdit() As Boolean
        Try
            Dim ListContract As New List(Of Integer)
            Dim strResult As String
            Dim MaxContract As Integer
            Dim step1 As Integer = 0
            For i As Integer = 0 To lvContract.Items.Count - 1
                ' Is compares references, so only the exact selected row is skipped, even if
                ' another row shows the same range.
                If Not (objItem Is lvContract.Items(i)) Then
                    If CType(lvContract.Items(i).Tag, clsCommission).MaxContract = MAX_CONTRACT_LIMIT Then
                        For iMin As Integer = CType(lvContract.Items(i).Tag, clsCommission).MinContract To MAX_CONTRACT_LIMIT
                            ListContract.Add(iMin)
                        Next
                    Else
                        ' Ranges ending past the limit are clipped to it, so the list holds no
                        ' counts beyond MAX_CONTRACT_LIMIT.
                        If (CType(lvContract.Items(i).Tag, clsCommission).MaxContract) > MAX_CONTRACT_LIMIT Then
                            step1 = MAX_CONTRACT_LIMIT
                        Else
                            step1 = CType(lvContract.Items(i).Tag, clsCommission).MaxContract
                        End If
                        For iMin As Integer = CType(lvContract.Items(i).Tag, clsCommission).MinContract To step1
                            ListContract.Add(iMin)
                        Next
                    End If
                End If
            Next
            strResult = ""
            MaxContract = 0
            ListContract.Sort()
            If oCommission.MaxContract = MAX_CONTRACT_LIMIT Then
                MaxContract = MAX_CONTRACT_LIMIT
            Else
                MaxContract = oCommission.MaxContract
            End If

            For i As Integer = oCommission.MinContract To MaxContract

                If strResult <> "" Then
                    Exit For
                End If
                If ListContract.Contains(i) Then
                    Return False
                Else
                    If i < 1 Or i > MAX_CONTRACT_LIMIT Then
                        Return False
                    End If
                    ListContract.Add(i)
                End If
            Next
            If strResult <> "" Then
                Return True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

        Return True
    End Function
#End Region

#Region "Event Form"


    ''' <summary>
    ''' Cancels the close and hides the form instead, so fields and controls survive for the next
    ''' Show. While FlagCancel is False, the saved ClassTFEXSetting.xml is reloaded over any unsaved
    ''' edits, shown, and reported through SentCommission.
    ''' </summary>
    Private Sub frmSetting_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim _exists As Boolean
            e.Cancel = True

            Me.Visible = False
            If FlagCancel = False Then

                _NewSetting = SerializeProvider.Load(frmMainAppRef.strConfigPath + "\ClassTFEXSetting.xml", GetType(clsCommissionCollection))
                RefreshNewSetting()
                FlagCancel = True
                _exists = My.Computer.FileSystem.FileExists(frmMainAppRef.strConfigPath + "\ClassTFEXSetting.xml")

                ' If the settings file is missing, the current collection is saved to create it,
                ' so later reloads find it.
                If Not _exists Then
                    Me.NewSetting.Filename = frmMainAppRef.strConfigPath + "\ClassTFEXSetting.xml"
                    Me.NewSetting.Save()
                End If

                RaiseEvent SentCommission(_NewSetting, _InitialValue, _MarginValue, _CashBalance, _Vat)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)

        Finally
            ' RefreshNewSetting above rewrites the value boxes, whose TextChanged handlers enable
            ' Apply. Turning Apply off here leaves nothing pending after the form is hidden.
            btnApply.Enabled = False
        End Try

    End Sub
    ''' <summary>
    ''' Runs when the form is first loaded. It resets the flags and buttons, writes the incoming
    ''' collection to ClassTFEXSetting.xml and shows it. FlagLoadSetting is set True only in
    ''' Finally, after RefreshNewSetting has filled the boxes, so those writes don't enable Apply.
    ''' </summary>
    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            FlagLoadSetting = False
            FlagCancel = False
            btnApply.Enabled = False
            btnAdd.Enabled = True
            btnSave.Enabled = False
            btnSave.Enabled = False

            FlagLoad = True

            ' Saving here makes ClassTFEXSetting.xml match the collection the caller passed in,
            ' which is the file FormClosing later reloads.
            _NewSetting.Filename = frmMainAppRef.strConfigPath + "\ClassTFEXSetting.xml"
            _NewSetting.Save()
            RefreshNewSetting()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        Finally
            FlagLoadSetting = True
        End Try

    End Sub
#End Region

#Region "Button Cancel"

    ''' <summary>
    ''' Setting FlagCancel before Close makes FormClosing skip the reload and the SentCommission
    ''' event. In-memory edits stay in _NewSetting and lvContract.
    ''' </summary>
    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            FlagCancel = True
            Me.Close()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

    End Sub

#End Region

#Region "Button Add"
    ''' <summary>
    ''' Builds a candidate tier from the editors. The start comes from NumStart. The end comes from
    ''' NumEnd, where 0 means open-ended and is stored as MAX_CONTRACT_LIMIT, and values above the
    ''' limit are clamped to it. The tier is appended only if CheckContract finds no overlap. The
    ''' list is then rebuilt unsorted, because sorting waits for OK or Apply.
    ''' </summary>
    Private Sub btAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            btnRemove.Enabled = False
            oCommission = New clsCommission
            If IsNumeric(NumStart.Value) Then
                oCommission.MinContract = Convert.ToInt32(NumStart.Value)
            Else
                MsgBox(STRING_INVALID_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                NumStart.Focus()
                Return
            End If


            If IsNumeric(NumEnd.Value) Then
                ' An end below the start is accepted only when it is 0, the open-end marker.
                ' Example: start 11, end 0 gives 11 to MAX_CONTRACT_LIMIT; start 11, end 5 shows
                ' the warning.
                If NumEnd.Value < NumStart.Value Then
                    If NumEnd.Value = 0 Then
                    Else
                        MsgBox(STRING_INVALID_STARTEND_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                        NumEnd.Focus()
                        Return
                    End If
                End If

                If NumEnd.Value = 0 Then
                    oCommission.MaxContract = MAX_CONTRACT_LIMIT
                Else
                    If NumEnd.Value > MAX_CONTRACT_LIMIT Then
                        oCommission.MaxContract = MAX_CONTRACT_LIMIT
                    Else
                        oCommission.MaxContract = Convert.ToInt32(NumEnd.Value)
                    End If
                End If
            Else
                MsgBox(STRING_INVALID_STARTEND_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                NumEnd.Focus()
                Return
            End If

            If IsNumeric(txtCommission.Text) Then
                oCommission.Commission = txtCommission.Text
            Else
                MsgBox(STRING_INVALID_COMMISION, MsgBoxStyle.Exclamation, "Warning")
                txtCommission.SelectionLength = Len(txtCommission.Text)
                txtCommission.Focus()
                Return
            End If
            ' ShowContract is the row's display text, built by BulidContract from the final min
            ' and max after clamping.
            oCommission.ShowContract = BulidContract(oCommission.MinContract, oCommission.MaxContract)

            If CheckContract() Then
                _NewSetting.Setting.Add(oCommission)
                RefreshNewSetting()
            Else
                MsgBox(STRING_INVALID_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                Return
            End If

            ' Resets the editors for the next entry; the commission box is set back to 450.
            NumStart.Value = 1
            NumEnd.Value = 1
            txtCommission.Text = 450
            btnRemove.Enabled = False

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)

        Finally
            ' Finally runs on the early Returns too, so Apply is enabled even when a check fails.
            btnApply.Enabled = True
        End Try
    End Sub

#End Region

#Region "ButtonRmove"
    ''' <summary>
    ''' Acts on all checked rows, not on the selected one, and leaves Apply enabled so the removal
    ''' can be saved.
    ''' </summary>
    Private Sub btRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Try
            btnRemove.Enabled = False
            RemoveNewSetting()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        Finally
            btnApply.Enabled = True
        End Try

    End Sub


    ''' <summary>
    ''' Deletes each checked row from lvContract and its tier from _NewSetting. The tier is found by
    ''' the object reference stored in the row's Tag, so the two stay matched without index
    ''' bookkeeping.
    ''' </summary>
    Private Sub RemoveNewSetting()
        Try
            Dim objItem As ListViewItem
            For Each objItem In lvContract.Items
                If objItem.Checked = True Then
                    lvContract.Items.Remove(objItem)
                    _NewSetting.Setting.Remove(objItem.Tag)
                End If
            Next

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub
#End Region

#Region "_ListView_"
    ''' <summary>
    ''' Fires on any check or uncheck, so Remove becomes enabled even when nothing is left checked.
    ''' </summary>
    Private Sub lvContract_ItemCheck(sender As Object, e As System.Windows.Forms.ItemCheckEventArgs) Handles lvContract.ItemCheck
        Try
            btnRemove.Enabled = True
            btnApply.Enabled = True
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' When a row becomes selected, the handler remembers it in objItem for Save and loads its tier
    ''' into the editors. The tier must be found in _NewSetting by reference first, so a row whose
    ''' tier has left the collection loads nothing.
    ''' </summary>
    Private Sub lvContract_ItemSelectionChanged(sender As Object, e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lvContract.ItemSelectionChanged
        Try
            If e.IsSelected Then
                objItem = e.Item
                For Each oItem In _NewSetting.Setting
                    If oItem Is e.Item.Tag Then
                        NumStart.Value = CType(e.Item.Tag, clsCommission).MinContract
                        ' An open tier is shown as end 0, the value that Add and Save turn back
                        ' into MAX_CONTRACT_LIMIT. A stored end of 999999 is shown the same way.
                        If (CType(e.Item.Tag, clsCommission).MaxContract = MAX_CONTRACT_LIMIT) _
                            OrElse CType(e.Item.Tag, clsCommission).MaxContract = 999999 Then
                            NumEnd.Value = 0
                        ElseIf CType(e.Item.Tag, clsCommission).MaxContract <= NumEnd.Maximum Then
                            NumEnd.Value = CType(e.Item.Tag, clsCommission).MaxContract
                        Else
                            ' An end larger than NumEnd can hold also becomes 0, so saving this
                            ' row unchanged turns it into an open tier.
                            NumEnd.Value = 0
                        End If
                        txtCommission.Text = CType(e.Item.Tag, clsCommission).Commission
                        btnSave.Enabled = True
                        btnAdd.Enabled = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)

        Finally

            btnApply.Enabled = True
        End Try
    End Sub

#End Region

#Region "Button OK"

    ''' <summary>
    ''' Checks that the tiers cover each count from 1 to MAX_CONTRACT_LIMIT, filling a missing tail
    ''' with a new open tier. It then checks the four value boxes, sorts the tiers, saves them to
    ''' ClassTFEXSetting.xml, raises SentCommission and hides the form.
    ''' </summary>
    Private Sub btOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Try
            Dim ListContract As New List(Of Integer)
            Dim MaxContract As Integer
            ' Lists every covered count up to the limit. With no gaps and no overlaps, the list
            ' holds exactly MAX_CONTRACT_LIMIT entries, which is the test below.
            For i As Integer = 0 To _NewSetting.Setting.Count - 1
                If _NewSetting.Setting(i).MaxContract = MAX_CONTRACT_LIMIT Then
                    For iMin As Integer = _NewSetting.Setting(i).MinContract To MAX_CONTRACT_LIMIT
                        ListContract.Add(iMin)
                    Next
                Else
                    For iMin As Integer = _NewSetting.Setting(i).MinContract To _NewSetting.Setting(i).MaxContract
                        If iMin <= MAX_CONTRACT_LIMIT Then
                            ListContract.Add(iMin)
                        End If
                    Next
                End If
            Next
            MaxContract = 0

            ' When coverage is not full and the highest tier end already reaches the limit, the
            ' shortfall lies inside the table and OK stops. Otherwise a tier from that end plus
            ' one up to the limit is appended. Example: tiers 1-5 and 6-10 list 10 counts; the new
            ' tier from 11 to the limit brings the recount to exactly the limit.
            If ListContract.Count <> MAX_CONTRACT_LIMIT Then
                For i As Integer = _NewSetting.Setting.Count - 1 To 0 Step -1
                    If _NewSetting.Setting(i).MaxContract > MaxContract Then
                        MaxContract = _NewSetting.Setting(i).MaxContract
                    End If
                Next
                ' Counting entries means overlapping tiers, which add repeated counts, also end
                ' here when the table already reaches the limit.
                If MaxContract = MAX_CONTRACT_LIMIT Then
                    MsgBox(STRING_INVALID_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                    Return
                Else
                    oCommission = New clsCommission
                    oCommission.MinContract = MaxContract + 1
                    oCommission.MaxContract = MAX_CONTRACT_LIMIT
                    ' The tail tier takes whatever commission is currently in txtCommission.
                    oCommission.Commission = txtCommission.Text
                    oCommission.ShowContract = BulidContract(oCommission.MinContract, oCommission.MaxContract)
                    _NewSetting.Setting.Add(oCommission)
                    Dim ListContract2 As New List(Of Integer)
                    For i As Integer = 0 To _NewSetting.Setting.Count - 1
                        If _NewSetting.Setting(i).MaxContract = MAX_CONTRACT_LIMIT Then
                            For iMin As Integer = _NewSetting.Setting(i).MinContract To MAX_CONTRACT_LIMIT
                                ListContract2.Add(iMin)
                            Next
                        Else

                            For iMin As Integer = _NewSetting.Setting(i).MinContract To _NewSetting.Setting(i).MaxContract
                                If iMin <= MAX_CONTRACT_LIMIT Then
                                    ListContract2.Add(iMin)
                                End If
                            Next
                        End If
                    Next
                    ' Still short means a gap below the old highest end. The appended tier is the
                    ' last item, so it is removed again and the error is shown. Full coverage goes
                    ' on to the value checks and saving below.
                    If ListContract2.Count <> MAX_CONTRACT_LIMIT Then
                        _NewSetting.Setting.Remove(_NewSetting.Setting(_NewSetting.Setting.Count - 1))
                        MsgBox(STRING_INVALID_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                        Return
                    End If
                End If
            End If

            ' From here on, a failed check returns with any tail tier appended above still in
            ' _NewSetting.
            If IsNumeric(txtIM.Text) Then
                _InitialValue = txtIM.Text
            Else
                MsgBox(STRING_INVALID_INITIAL_MARGIN, MsgBoxStyle.Exclamation, "Warning")
                Return
            End If
            If IsNumeric(txtMM.Text) Then
                _MarginValue = txtMM.Text
            Else
                MsgBox(STRING_INVALID_MAINTENANCE_MARGIN, MsgBoxStyle.Exclamation, "Warning")
                Return
            End If
            Dim CashBalance_num As Double = 0
            If IsNumeric(txtCashBalance.Text) Then
                CashBalance_num = CDbl(txtCashBalance.Text)
                ' Only OK enforces this range: greater than 0 and at most 1000000000. Out-of-range
                ' text is put back to the last accepted value. Apply checks only that the text is
                ' numeric.
                If (CashBalance_num > 0 And CashBalance_num <= 1000000000) Then

                    _CashBalance = txtCashBalance.Text
                Else
                    MsgBox(STRING_INVALID_CASH_BALANCE, MsgBoxStyle.Exclamation, "Warning")
                    txtCashBalance.Text = _CashBalance
                    txtCashBalance.Focus()
                    Return

                End If
            Else

                MsgBox(STRING_INVALID_CASH_BALANCE, MsgBoxStyle.Exclamation, "Warning")

                txtCashBalance.Focus()
                Return
            End If
            If IsNumeric(txtVat.Text) Then
                _Vat = txtVat.Text
            Else
                MsgBox(STRING_INVALID_VAT, MsgBoxStyle.Exclamation, "Warning")
                txtVat.Focus()
                Return
            End If

            ' Sorting with SortMinListView before RefreshNewSetting makes both the rows and the
            ' saved file run in order of start count.
            _NewSetting.Setting.Sort(AddressOf SortMinListView)
            RefreshNewSetting()
            ' FlagCancel stops FormClosing from reloading the file and raising the event a second
            ' time when Close runs below.
            FlagCancel = True
            _NewSetting.Filename = frmMainAppRef.strConfigPath + "\ClassTFEXSetting.xml"
            _NewSetting.Save()
            RaiseEvent SentCommission(_NewSetting, _InitialValue, _MarginValue, _CashBalance, _Vat)
            ' FormClosing cancels the close, so this hides the form.
            Me.Close()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Orders tiers by MinContract and breaks ties by ShowContract text. The explicit zero branches
    ''' give the same order as plain numeric comparison, except that two zero starts compare equal
    ''' without the text tie-break. Example: starts 11 and 1 sort as 1, 11. If an exception is
    ''' reported, the function returns the default 0.
    ''' </summary>
    Private Function SortMinListView(ByVal x As clsCommission, ByVal y As clsCommission) As Integer
        Try
            If x.MinContract = 0 Then
                If y.MinContract = 0 Then
                    Return 0
                ElseIf y.MinContract > 0 Then
                    Return -1
                Else
                    Return 1
                End If

            ElseIf y.MinContract = 0 AndAlso x.MinContract > 0 Then
                Return 1
            ElseIf y.MinContract = 0 AndAlso x.MinContract < 0 Then
                Return -1
            Else
                Dim returnValue As Integer = x.MinContract.CompareTo(y.MinContract)

                If returnValue <> 0 Then
                    Return returnValue
                End If

                Return x.ShowContract.CompareTo(y.ShowContract)
            End If


        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Function

#End Region

#Region "Button Reset"
    ''' <summary>
    ''' Reset saves the defaults straight away through ResetValue, and the Reset button is left
    ''' enabled afterwards.
    ''' </summary>
    Private Sub btReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Try
            ResetValue()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        Finally

            btnReset.Enabled = True
        End Try

    End Sub

#End Region

#Region "Button Save"

    ''' <summary>
    ''' Applies the editors to the selected row. Parsing is the same as in Add, the overlap test is
    ''' done by CheckContractEdit, and then the row text and its Tag tier are changed in place. The
    ''' tier is the object held in _NewSetting, so the collection changes without RefreshNewSetting.
    ''' Row order is not fixed until OK or Apply sorts it.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            btnRemove.Enabled = False
            ' Save stays disabled until another row is selected.
            btnSave.Enabled = False
            oCommission = New clsCommission
            If IsNumeric(NumStart.Value) Then
                oCommission.MinContract = Convert.ToInt32(NumStart.Value)
            Else
                MsgBox(STRING_INVALID_STARTEND_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                NumStart.Focus()
                Return
            End If
            If IsNumeric(NumEnd.Value) Then
                If NumEnd.Value < NumStart.Value Then
                    If NumEnd.Value = 0 Then
                    Else
                        MsgBox(STRING_INVALID_STARTEND_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                        NumEnd.Focus()
                        Return
                    End If
                End If

                If NumEnd.Value = 0 Then
                    oCommission.MaxContract = MAX_CONTRACT_LIMIT
                Else
                    If NumEnd.Value > MAX_CONTRACT_LIMIT Then
                        oCommission.MaxContract = MAX_CONTRACT_LIMIT
                    Else
                        oCommission.MaxContract = Convert.ToInt32(NumEnd.Value)
                    End If
                End If
            Else
                MsgBox(STRING_INVALID_STARTEND_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                NumEnd.Focus()
                Return
            End If
            If IsNumeric(txtCommission.Text) Then
                oCommission.Commission = txtCommission.Text
            Else
                MsgBox(STRING_INVALID_COMMISION, MsgBoxStyle.Exclamation, "Warning")
                txtCommission.SelectionLength = Len(txtCommission.Text)
                txtCommission.Focus()
                Return
            End If
            oCommission.ShowContract = BulidContract(oCommission.MinContract, oCommission.MaxContract)

            ' If no row has been selected, objItem is Nothing. No row is then skipped in the
            ' check, and a check that passes fails at the row update with a reported error.
            If CheckContractEdit() Then

                objItem.SubItems(0).Text = oCommission.ShowContract
                objItem.SubItems(1).Text = oCommission.Commission
                ' Copying fields into the existing tier, instead of replacing the Tag, keeps the
                ' reference shared with _NewSetting.Setting.
                CType(objItem.Tag, clsCommission).MinContract = oCommission.MinContract
                CType(objItem.Tag, clsCommission).MaxContract = oCommission.MaxContract
                CType(objItem.Tag, clsCommission).Commission = oCommission.Commission
                CType(objItem.Tag, clsCommission).ShowContract = oCommission.ShowContract
                objItem.Tag = CType(objItem.Tag, clsCommission)

            Else
                MsgBox(STRING_INVALID_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                Return
            End If

            NumStart.Value = 1
            NumEnd.Value = 1
            txtCommission.Text = 450
            btnRemove.Enabled = False
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)

        Finally

            btnApply.Enabled = True
        End Try


    End Sub

    ''' <summary>
    ''' Does the same coverage fill, checks, sort, save and event as OK, but the form stays open and
    ''' the cash balance only needs to be numeric.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Try

            Dim ListContract As New List(Of Integer)
            Dim MaxContract As Integer
            For i As Integer = 0 To _NewSetting.Setting.Count - 1
                If _NewSetting.Setting(i).MaxContract = MAX_CONTRACT_LIMIT Then
                    For iMin As Integer = _NewSetting.Setting(i).MinContract To MAX_CONTRACT_LIMIT
                        ListContract.Add(iMin)
                    Next
                Else
                    For iMin As Integer = _NewSetting.Setting(i).MinContract To _NewSetting.Setting(i).MaxContract
                        If iMin <= MAX_CONTRACT_LIMIT Then
                            ListContract.Add(iMin)
                        End If
                    Next
                End If
            Next
            MaxContract = 0

            If ListContract.Count <> MAX_CONTRACT_LIMIT Then
                For i As Integer = _NewSetting.Setting.Count - 1 To 0 Step -1
                    If _NewSetting.Setting(i).MaxContract > MaxContract Then
                        MaxContract = _NewSetting.Setting(i).MaxContract
                    End If
                Next
                If MaxContract = MAX_CONTRACT_LIMIT Then
                    MsgBox(STRING_INVALID_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                    Return
                Else
                    oCommission = New clsCommission
                    oCommission.MinContract = MaxContract + 1
                    oCommission.MaxContract = MAX_CONTRACT_LIMIT
                    oCommission.Commission = txtCommission.Text
                    oCommission.ShowContract = BulidContract(oCommission.MinContract, oCommission.MaxContract)
                    _NewSetting.Setting.Add(oCommission)
                    Dim ListContract2 As New List(Of Integer)
                    For i As Integer = 0 To _NewSetting.Setting.Count - 1
                        If _NewSetting.Setting(i).MaxContract = MAX_CONTRACT_LIMIT Then
                            For iMin As Integer = _NewSetting.Setting(i).MinContract To MAX_CONTRACT_LIMIT
                                ListContract2.Add(iMin)
                            Next
                        Else

                            For iMin As Integer = _NewSetting.Setting(i).MinContract To _NewSetting.Setting(i).MaxContract
                                If iMin <= MAX_CONTRACT_LIMIT Then
                                    ListContract2.Add(iMin)
                                End If
                            Next
                        End If
                    Next
                    If ListContract2.Count <> MAX_CONTRACT_LIMIT Then
                        _NewSetting.Setting.Remove(_NewSetting.Setting(_NewSetting.Setting.Count - 1))
                        MsgBox(STRING_INVALID_CONTRACT, MsgBoxStyle.Exclamation, "Warning")
                        Return
                    End If
                End If
            End If
            If IsNumeric(txtIM.Text) Then
                _InitialValue = txtIM.Text
            Else
                MsgBox(STRING_INVALID_INITIAL_MARGIN, MsgBoxStyle.Exclamation, "Warning")
                Return

            End If
            If IsNumeric(txtMM.Text) Then
                _MarginValue = txtMM.Text
            Else
                MsgBox(STRING_INVALID_MAINTENANCE_MARGIN, MsgBoxStyle.Exclamation, "Warning")
                Return
            End If
            If IsNumeric(txtCashBalance.Text) Then
                _CashBalance = txtCashBalance.Text
            Else
                MsgBox(STRING_INVALID_CASH_BALANCE, MsgBoxStyle.Exclamation, "Warning")
                Return
            End If
            If IsNumeric(txtVat.Text) Then
                _Vat = txtVat.Text
            Else
                MsgBox(STRING_INVALID_VAT, MsgBoxStyle.Exclamation, "Warning")
                Return

            End If

            _NewSetting.Setting.Sort(AddressOf SortMinListView)
            RefreshNewSetting()
            FlagCancel = True
            _NewSetting.Filename = frmMainAppRef.strConfigPath + "\ClassTFEXSetting.xml"
            _NewSetting.Save()
            RaiseEvent SentCommission(_NewSetting, _InitialValue, _MarginValue, _CashBalance, _Vat)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        Finally
            ' Finally also undoes the enabling caused by RefreshNewSetting rewriting the value
            ' boxes, and it runs after an early Return too.
            btnApply.Enabled = False
        End Try
    End Sub
#End Region

#Region "Number, Textbox Event"

#Region "Enable Ok, Button"
    ''' <summary>
    ''' This handler, NumEnd_KeyDown and the TextChanged handlers below mark unsaved changes by
    ''' enabling buttons, but only once frmSetting_Load has finished.
    ''' </summary>
    Private Sub NumStart_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumStart.KeyDown
        Try

            If FlagLoadSetting Then
                btnAdd.Enabled = True
                btnApply.Enabled = True
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Editing the end count re-enables Add and Apply, just as editing the start count does.
    ''' </summary>
    Private Sub NumEnd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumEnd.KeyDown
        Try
            If FlagLoadSetting Then
                btnAdd.Enabled = True
                btnApply.Enabled = True
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Commission edits enable Add as well, since a new tier reads its commission from this box.
    ''' </summary>
    Private Sub txtCommission_TextChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCommission.TextChanged
        Try
            If FlagLoadSetting Then
                btnAdd.Enabled = True
                btnApply.Enabled = True
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' The four value boxes enable only Apply. Their text is read by OK and Apply, not by Add.
    ''' </summary>
    Private Sub txtIM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIM.TextChanged
        Try
            If FlagLoadSetting Then
                btnApply.Enabled = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    Private Sub txtMM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMM.TextChanged
        Try
            If FlagLoadSetting Then
                btnApply.Enabled = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' This also fires when OK puts the last accepted cash balance back after a range failure,
    ''' which enables Apply.
    ''' </summary>
    Private Sub txtCashBalance_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCashBalance.TextChanged
        Try
            If FlagLoadSetting Then
                btnApply.Enabled = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' VAT changes only enable Apply. The box is checked for a numeric value when OK or Apply runs.
    ''' </summary>
    Private Sub txtVat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVat.TextChanged
        Try
            If FlagLoadSetting Then
                btnApply.Enabled = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub
#End Region

#End Region
End Class
