' The dialog frmConditionSetting opens to name a new criteria (its callers read Input after OK).
Public Class frmInput
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtInput As New TextBox
    ''' <summary>
    ''' OK's DialogResult is None, so pressing it, or Enter through AcceptButton, does not close the
    ''' form by itself. Only btnOK_Click closes the dialog, by setting DialogResult after the name
    ''' passes both checks.
    ''' </summary>
    Friend WithEvents btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.None}
    Friend WithEvents btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
    Public Property Input As String = ""

    Public Sub New()
        Text = "Criteria name"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(260, 70)
        txtInput.SetBounds(10, 10, 240, 20)
        btnOK.SetBounds(90, 40, 75, 23)
        btnCancel.SetBounds(175, 40, 75, 23)
        Controls.AddRange({txtInput, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    ''' <summary>An empty name or one already saved is refused; the dialog stays open.</summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Both checks use the trimmed text, so a name of only spaces counts as empty.
        ' dictCriterias uses the default case-sensitive key comparison, so "Growth" is refused
        ' when "Growth" is saved but "growth" is accepted.
        If txtInput.Text.Trim = "" Then
            MessageBox.Show("Enter your criteria name", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf dictCriterias.ContainsKey(txtInput.Text.Trim) Then
            MessageBox.Show("Criteria name '" & txtInput.Text & "' was already exist!", "Confirm", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            Input = txtInput.Text.Trim
            DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Shown resets Input and the text box each time the form is displayed, so an instance that is
    ''' shown again does not start with the previous name.
    ''' </summary>
    Private Sub frmInput_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Input = ""
        txtInput.Clear()
        txtInput.Focus()
    End Sub
End Class
