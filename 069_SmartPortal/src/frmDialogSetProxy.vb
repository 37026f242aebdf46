''' <summary>
''' The proxy dialog shown when the web service cannot be reached (mdiPortal.CheckProxyAuthen):
''' the saved proxy profiles (ComboBox1) and the fields of a new one. Save raises
''' SaveProfileProxy with the profile name, Remove raises RemoveProfileProxy with the selected
''' profile; OK uses the selected profile.
''' </summary>
Public Class frmDialogSetProxy
    Inherits Form

    ''' <summary>
    ''' Builds the proxy dialog entirely in code and passes profile actions to its owner through two
    ''' events. The constructor creates the buttons, wires Save and Remove to the events, and lays
    ''' out every field in a two-column table. OK and Cancel only set DialogResult, and no handler
    ''' here reads the fields. Remove casts the selection, so ComboBox1 items must be
    ''' clsConnectionSetting objects.
    ''' </summary>
    Public Event SaveProfileProxy(ByVal NameProfile As String)
    Public Event RemoveProfileProxy(ByVal NameProfile As clsConnectionSetting)

    Public ComboBox1 As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
    Public ComboBox_ProxyType As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
    Public tbName As New TextBox With {.Width = 200}
    Public tbIP As New TextBox With {.Width = 200}
    Public tbPort As New TextBox With {.Width = 200}
    Public tbUsername As New TextBox With {.Width = 200}
    Public tbDomain As New TextBox With {.Width = 200}
    Public tbPassword As New TextBox With {.Width = 200, .UseSystemPasswordChar = True}
    Public rb_ws_1 As New RadioButton With {.Text = "Web service: user name", .Checked = True, .AutoSize = True}
    Public rb_ws_2 As New RadioButton With {.Text = "Web service: domain\user name", .AutoSize = True}
    Public rb_bc_1 As New RadioButton With {.Text = "Real-time: user name", .Checked = True, .AutoSize = True}
    Public rb_bc_2 As New RadioButton With {.Text = "Real-time: domain\user name", .AutoSize = True}

    Public Sub New()
        Text = "Proxy Setting"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(460, 360)
        ComboBox_ProxyType.Items.AddRange(New Object() {"HTTP", "HTTPS", "SOCKS4", "SOCKS5"})
        ComboBox_ProxyType.SelectedIndex = 0
        Dim btnSave As New Button With {.Text = "Save profile"}
        Dim btnRemove As New Button With {.Text = "Remove profile"}
        Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        ' The name is trimmed first, so a blank or all-space name raises no event.
        AddHandler btnSave.Click, Sub() If tbName.Text.Trim <> "" Then RaiseEvent SaveProfileProxy(tbName.Text.Trim)
        ' With nothing selected no event is raised. An item of another type makes CType throw.
        AddHandler btnRemove.Click, Sub() If ComboBox1.SelectedItem IsNot Nothing Then RaiseEvent RemoveProfileProxy(CType(ComboBox1.SelectedItem, clsConnectionSetting))
        ' Each radio pair sits in its own panel so the two groups are exclusive separately. In one
        ' container, checking a real-time option would uncheck the web-service choice.
        Dim pnlWs As New FlowLayoutPanel With {.AutoSize = True}
        pnlWs.Controls.AddRange(New Control() {rb_ws_1, rb_ws_2})
        Dim pnlBc As New FlowLayoutPanel With {.AutoSize = True}
        pnlBc.Controls.AddRange(New Control() {rb_bc_1, rb_bc_2})
        ' With two columns the table fills left to right, two controls per row, so the array order
        ' fixes the rows.
        Dim tbl As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
        For Each oRow As Object() In New Object()() {
                New Object() {"Profile", ComboBox1}, New Object() {"Profile name", tbName}, New Object() {"Type", ComboBox_ProxyType},
                New Object() {"Address", tbIP}, New Object() {"Port", tbPort}, New Object() {"User name", tbUsername},
                New Object() {"Domain", tbDomain}, New Object() {"Password", tbPassword}, New Object() {"", pnlWs}, New Object() {"", pnlBc},
                New Object() {btnSave, btnRemove}, New Object() {btnOK, btnCancel}}
            ' Button rows add their first control as is. Any other value becomes a label, and
            ' empty text leaves a blank cell beside the radio panels.
            tbl.Controls.Add(If(TypeOf oRow(0) Is Control, CType(oRow(0), Control), New Label With {.Text = CStr(oRow(0)), .AutoSize = True}))
            tbl.Controls.Add(CType(oRow(1), Control))
        Next
        Controls.Add(tbl)
        ' Enter triggers OK and Escape triggers Cancel.
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub
End Class
