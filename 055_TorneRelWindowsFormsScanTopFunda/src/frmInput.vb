' Collects one criteria name in a modal dialog. Each time the dialog is shown it clears Input and
' the textbox, and typing any character on the tooltip's list is blocked. Enter or OK checks the
' trimmed text with IsValidCriteriaName, stores it in Input and closes with DialogResult.OK.
' Cancel leaves Input empty. Exceptions in the handlers go to DetectErrorMsg with the type and
' method name.
Imports TorneRel.Libraries.WebService

Public Class frmInput

    ''' <summary>
    ''' Stays "" until OK succeeds, because the Shown handler resets it on every display.
    ''' </summary>
    Private strInput As String = ""

#Region "Property"
    Public Property Input() As String
        Get
            Return strInput
        End Get
        Set(ByVal value As String)
            strInput = value
        End Set
    End Property
#End Region

#Region "Main Form's Control"

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Try

            ' Whitespace-only text counts as empty, and the box is cleared so the stray spaces
            ' don't remain.
            If txtInput.Text.Trim() = "" Then

                MessageBox.Show("Enter your criteria name", "Alert Warning", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation, System.Windows.Forms.MessageBoxDefaultButton.Button1)
                txtInput.Clear()
                txtInput.Focus()

            Else

                ' On False the dialog stays open with focus in the box. Only True stores the
                ' trimmed text and sets DialogResult, which closes the modal form.
                If IsValidCriteriaName(txtInput.Text.Trim()) = False Then
                    txtInput.Focus()
                Else
                    Input = txtInput.Text.Trim()
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                End If

            End If

        Catch ex As System.Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    Private Sub txtInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown

        Try

            If e.KeyCode = Keys.Enter Then
                ' Enter goes through the same validation as OK; the handler never reads its event
                ' args, so passing Nothing is enough.
                btnOK_Click(btnOK, Nothing)
            End If

        Catch ex As System.Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    Private Sub frmInput_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Try

            Input = ""
            ToolTipHelp.SetToolTip(pbHelpOnline, "A criteria name can't contain any of the following characters: @ \ / : * ? "" < > |")
            txtInput.Clear()
            txtInput.Focus()

        Catch ex As System.Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex)
        End Try

    End Sub

    Private Sub txtInput_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtInput.KeyPress
        ' Chr(34) is the double quote from the tooltip's list.
        Dim arrChar() As Char = {"@"c, "\"c, "/"c, ":"c, "*"c, "?"c, Chr(34), "<"c, ">"c, "|"c}
        Dim ind As Integer = Array.IndexOf(arrChar, e.KeyChar)
        ' Setting Handled keeps the keystroke from reaching the textbox.
        If ind <> -1 Then
            ' Filter out bad symbol
            e.Handled = True
        End If
    End Sub

#End Region

End Class
