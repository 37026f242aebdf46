''' <summary>
''' Prompts for a new criteria name and hands it back through Input with DialogResult set to OK.
''' Shown clears Input and the text box each time, KeyPress blocks the reserved characters as they
''' are typed, and OK or Enter trims the text and defers to mdlFunctions.IsValidCriteriaName before
''' accepting it. A rejected name leaves DialogResult unset.
''' </summary>
Public Class frmInput

#Region "Property(ies)"

    Private strInput As String = ""
    Public Property Input() As String
        Get
            Return strInput
        End Get
        Set(ByVal value As String)
            strInput = value
        End Set
    End Property

#End Region

#Region "Event(s)"

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If txtInput.Text.Trim = "" Then
            MessageBox.Show("Enter your criteria name", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            txtInput.Clear()
            txtInput.Focus()
        Else

            ' Pasted text never passes through KeyPress, so the character check runs again here
            ' along with the duplicate-name check. The validator shows its own warning, so this
            ' branch only refocuses the box.
            Dim bolValid = mdlFunctions.IsValidCriteriaName(txtInput.Text.Trim)
            If Not bolValid Then
                txtInput.Focus()
            Else
                Input = txtInput.Text.Trim
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If

        End If
    End Sub

    Private Sub txtInput_KeyDown(sender As Object, e As KeyEventArgs) Handles txtInput.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Passing Nothing for e is harmless because btnOK_Click never reads it.
            btnOK_Click(btnOK, Nothing)
        End If
    End Sub

    Private Sub frmInput_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Input = ""
        ToolTipHelp.SetToolTip(pbHelpOnline, "A criteria name can't contain any of the following characters: @ \ / : * ? "" < > |")
        txtInput.Clear()
        txtInput.Focus()
    End Sub

    Private Sub txtInput_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtInput.KeyPress
        Dim arrInvalidCharacter = {"@"c, "\"c, "/"c, ":"c, "*"c, "?"c, """"c, "<"c, ">"c, "|"c}
        If Array.IndexOf(arrInvalidCharacter, e.KeyChar) <> -1 Then
            e.Handled = True
        End If
    End Sub

#End Region

End Class
