''' <summary>
''' The column dialog of the price boards (the form the controls name; written for 047 and 048 from
''' their callers; 047 links this file): available and shown columns, Add/Remove/Up/Down, OK, Cancel
''' and Use default (DialogResult.Retry); a profile name with Save and Remove keeps the current layout
''' and sort. The control reads the result through ClickOK / ClickCancel / ClickUseDefault. Each part
''' declares RefMain, its control; 048 adds the sort column and order (frmCustomizeColumn.SortColumn.vb).
''' </summary>
Partial Public Class frmCustomizeColumn
    Inherits Form

    Public Event AddProfileEvent(ByVal oProfile As clsProfile)
    Public Event RemoveProfileEvent(ByVal oProfile As clsProfile)
    ''' <summary>
    ''' SentTextOfListBox carries the available and shown column texts with bUseDefault False from
    ''' ClickOK, or Nothing for both lists with bUseDefault True from ClickUseDefault, so handlers
    ''' must test the flag before touching the lists.
    ''' </summary>
    Public Event SentTextOfListBox(ByVal ListAvailable As List(Of String), ByVal ListSelect As List(Of String), ByVal bUseDefault As Boolean)

    Public lBoxAvailable As New ListBox
    Public lBoxSelect As New ListBox
    Public listAvailable As New List(Of String)
    Public arrUseDefault As New List(Of String)
    ''' <summary>
    ''' ClickCancel rebuilds the lists from listAvailable and arrUseCurrent, and Add/Remove never
    ''' update them, so the caller has to fill both before showing the dialog.
    ''' </summary>
    Public arrUseCurrent As New List(Of String)
    Public bResizeForm As Boolean = False
    Public bActionLoadSymbolGroup As Boolean = False
    ''' <summary>
    ''' An empty value makes OnShown select "Unsorted" instead of looking up a column name.
    ''' </summary>
    Public CurrentSortColumn As String = ""
    Public txtProfile As New TextBox
    Public pnlFavoritesColumn As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 30}

    Public Sub New()
        Text = "Customize Column"
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(460, 400)
        Dim pnlBottom As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 62}
        Dim pnlMiddle As New FlowLayoutPanel With {.Dock = DockStyle.Left, .Width = 80, .FlowDirection = FlowDirection.TopDown}
        lBoxAvailable.Dock = DockStyle.Left
        lBoxAvailable.Width = 170
        lBoxSelect.Dock = DockStyle.Fill
        pnlMiddle.Controls.AddRange(New Control() {NewButton("Add >", AddressOf AddColumn), NewButton("< Remove", AddressOf RemoveColumn),
                                                   NewButton("Up", AddressOf MoveUp), NewButton("Down", AddressOf MoveDown)})
        txtProfile.Width = 150
        ' These buttons only set DialogResult, which closes the dialog when it is shown modally;
        ' no event is raised until the caller runs ClickOK, ClickCancel or ClickUseDefault.
        pnlBottom.Controls.AddRange(New Control() {NewButton("OK", Sub() DialogResult = DialogResult.OK), NewButton("Cancel", Sub() DialogResult = DialogResult.Cancel),
                                                   NewButton("Use default", Sub() DialogResult = DialogResult.Retry)})
        pnlFavoritesColumn.Controls.AddRange(New Control() {New Label With {.Text = "Profile", .AutoSize = True}, txtProfile,
                                                           NewButton("Save profile", AddressOf SaveProfile), NewButton("Remove profile", AddressOf RemoveProfile)})
        ' Docking is laid out from the last-added control back, so pnlFavoritesColumn ends up
        ' above the sort panel, and lBoxSelect, added first with Fill, takes the space left after
        ' the bottom, left and top panels.
        Controls.Add(lBoxSelect)
        Controls.Add(pnlMiddle)
        Controls.Add(lBoxAvailable)
        Controls.Add(pnlBottom)
        ' AddSortColumn is a partial method: where no other part implements it, the call does
        ' nothing and the form keeps its 460x400 size; in 048 it adds the sort panel and grows
        ' Height by 60.
        AddSortColumn()
        Controls.Add(pnlFavoritesColumn)
    End Sub

    Partial Private Sub AddSortColumn()
    End Sub

    Private Function NewButton(ByVal strText As String, ByVal oClick As Action) As Button
        Dim btn As New Button With {.Text = strText, .AutoSize = True}
        ' The lambda drops the sender and EventArgs that Click passes, since the Action takes
        ' none.
        AddHandler btn.Click, Sub() oClick()
        Return btn
    End Function

    Private Sub AddColumn()
        ' The selection is copied first because removing an item changes SelectedItems during the
        ' loop; moved items are appended to the end of the shown list.
        For Each oItem As Object In lBoxAvailable.SelectedItems.Cast(Of Object).ToList
            lBoxAvailable.Items.Remove(oItem)
            lBoxSelect.Items.Add(oItem)
        Next
    End Sub

    Private Sub RemoveColumn()
        For Each oItem As Object In lBoxSelect.SelectedItems.Cast(Of Object).ToList
            lBoxSelect.Items.Remove(oItem)
            lBoxAvailable.Items.Add(oItem)
        Next
    End Sub

    ''' <summary>
    ''' For example, with index 2 selected the item moves to index 1 and stays selected; index 0 or
    ''' no selection (-1) does nothing.
    ''' </summary>
    Private Sub MoveUp()
        Dim i As Integer = lBoxSelect.SelectedIndex
        If i <= 0 Then Return
        Dim oItem As Object = lBoxSelect.Items(i)
        lBoxSelect.Items.RemoveAt(i)
        lBoxSelect.Items.Insert(i - 1, oItem)
        lBoxSelect.SelectedIndex = i - 1
    End Sub

    Private Sub MoveDown()
        Dim i As Integer = lBoxSelect.SelectedIndex
        ' The last item, or no selection, returns without change.
        If i < 0 OrElse i >= lBoxSelect.Items.Count - 1 Then Return
        Dim oItem As Object = lBoxSelect.Items(i)
        lBoxSelect.Items.RemoveAt(i)
        lBoxSelect.Items.Insert(i + 1, oItem)
        lBoxSelect.SelectedIndex = i + 1
    End Sub

    ''' <summary>
    ''' Hands the shown columns, in their order, to the control.
    ''' </summary>
    Public Sub ClickOK()
        RaiseEvent SentTextOfListBox(lBoxAvailable.Items.Cast(Of Object).Select(Function(o) o.ToString).ToList,
                                     lBoxSelect.Items.Cast(Of Object).Select(Function(o) o.ToString).ToList, False)
    End Sub

    ''' <summary>
    ''' Puts the lists back as they were when the dialog opened.
    ''' </summary>
    Public Sub ClickCancel()
        ' Clearing first drops any Add, Remove or move done since the dialog opened.
        lBoxSelect.Items.Clear()
        lBoxSelect.Items.AddRange(arrUseCurrent.ToArray)
        lBoxAvailable.Items.Clear()
        lBoxAvailable.Items.AddRange(listAvailable.ToArray)
    End Sub

    Public Sub ClickUseDefault()
        RaiseEvent SentTextOfListBox(Nothing, Nothing, True)
    End Sub

    Private Sub SaveProfile()
        ' A blank name, or a form without RefMain, saves nothing and raises no event.
        If txtProfile.Text.Trim = "" OrElse RefMain Is Nothing Then Return
        ' The saved layout and sort come from the control, not from the lists in this dialog.
        Dim oProfile As New clsProfile With {.Name = txtProfile.Text.Trim, .SaveColumns = RefMain.SetSaveColumn(),
                                             .CurrentSortColumn = RefMain.CurrentSortColumn, .CurrentSortType = RefMain.CurrentSortType}
        dictProfiles(oProfile.Name) = oProfile
        RaiseEvent AddProfileEvent(oProfile)
    End Sub

    Private Sub RemoveProfile()
        Dim oProfile As clsProfile = Nothing
        ' An unknown name does nothing; otherwise the stored profile's own Name is removed and
        ' passed to the handlers.
        If dictProfiles.TryGetValue(txtProfile.Text.Trim, oProfile) Then
            dictProfiles.Remove(oProfile.Name)
            RaiseEvent RemoveProfileEvent(oProfile)
        End If
    End Sub
End Class
