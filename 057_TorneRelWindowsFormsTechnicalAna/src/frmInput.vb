''' <summary>
''' Dialog that asks for a new criteria name and hands it back through Input with DialogResult OK.
''' Each time the dialog is shown it clears the earlier value. KeyPress drops the forbidden
''' characters as they are typed. The OK handler checks them again, together with an empty name and
''' a name already in dictFileCriteriaXML. Pressing Enter in the text box runs the same OK checks.
''' </summary>
Public Class frmInput
    Dim strInput As String
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If txtInput.Text = "" Then
            MessageBox.Show("Enter your criteria name", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            txtInput.Focus()
        ElseIf txtInput.Text.IndexOfAny(New Char() {"@"c, "\"c, "/"c, ":"c, "*"c, "?"c, Chr(34), "<"c, ">"c, "|"c}) >= 0 Then
            MessageBox.Show("Not allow to use any of @ \ / : * ? "" < > | in criteria name.", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            txtInput.Focus()
        ElseIf dictFileCriteriaXML.ContainsKey(txtInput.Text) = True Then
            MessageBox.Show("Criteria name '" & txtInput.Text & "' was already exist!", "Confirm", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        Else
            Me.Input = txtInput.Text
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Sub txtInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Passing Nothing for the event arguments works because btnOK_Click never reads them.
            btnOK_Click(btnOK, Nothing)
        End If
    End Sub
    Private Sub frmInput_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Resetting here means a reused dialog that is then cancelled leaves Input empty instead
        ' of keeping the last accepted name.
        Me.Input = ""
        ToolTipHelp.SetToolTip(Me.pbHelpOnline, "A criteria name can't contain any of the following characters: @ \ / : * ? "" < > |")
        txtInput.Clear()
        txtInput.Focus()
    End Sub
    Public Property Input() As String
        Get
            Return strInput
        End Get
        Set(ByVal value As String)
            strInput = value
        End Set
    End Property

    Private Sub txtInput_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInput.KeyPress
        Dim invalidChars() As Char = {"@"c, "\"c, "/"c, ":"c, "*"c, "?"c, Chr(34), "<"c, ">"c, "|"c}
        If Array.IndexOf(invalidChars, e.KeyChar) <> -1 Then
            ' Marking the key as handled drops the character before it reaches the text box.
            e.Handled = True
        End If
    End Sub
End Class
