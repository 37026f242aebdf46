''' <summary>
''' Modal dialog that asks for a criteria name and returns it, trimmed, through Input together with
''' DialogResult.OK. Forbidden characters are dropped as they are typed, and OK rechecks the trimmed
''' text with IsValidCriteriaName, since text can arrive by routes other than key presses. Shown
''' resets Input and the box each time, so a cancelled dialog leaves Input empty.
''' </summary>
Public Class frmInput

    Private strInput As String

    Public Property Input() As String
        Get
            Return Me.strInput
        End Get
        Set(value As String)
            Me.strInput = value
        End Set
    End Property

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click

        ' Whitespace-only text counts as empty, and the box is cleared so the user starts over.
        If Me.txtInput.Text.Trim = "" Then
            MessageBox.Show("Enter your criteria name", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            Me.txtInput.Clear()
            Me.txtInput.Focus()
        ElseIf IsValidCriteriaName(Me.txtInput.Text.Trim) = False Then
            Me.txtInput.Focus()
        Else
            Me.Input = Me.txtInput.Text.Trim
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Sub txtInput_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter runs the same checks as clicking OK; passing Nothing for e is harmless because
            ' that handler never reads it.
            Call btnOK_Click(Me.btnOK, Nothing)
        End If
    End Sub

    Private Sub frmInput_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        Me.Input = ""

        Dim MText As String = "A criteria name can't contain any of the following characters: @ \ / : * ? "" < > |"

        Me.ToolTipHelp.SetToolTip(Me.pbHelpOnline, MText)

        Me.txtInput.Clear()
        Me.txtInput.Focus()

    End Sub

    Private Sub txtInput_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtInput.KeyPress

        ' Setting Handled suppresses the key, so none of these characters reach the box when
        ' typed.
        Dim arrExcluded() As Char = {"@"c, "\"c, "/"c, ":"c, "*"c, "?"c, ControlChars.Quote, "<"c, ">"c, "|"c}
        If Array.IndexOf(arrExcluded, e.KeyChar) <> -1 Then
            e.Handled = True
        End If

    End Sub
End Class
