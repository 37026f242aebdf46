' Shows the help text stored under a keyword. The caller sets strKeyword before showing the form;
' Load displays the keyword and the text found for it in dictInformations. The close button is
' re-centred in the bottom panel on load and on every resize, and any failure is logged rather
' than raised.
Imports TorneRel.Windows.Forms.TotalScan.mdlFunctions

Public Class frmInformations

    Public strKeyword As String = ""

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmInformations_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strInformations As String = ""

        Try

            Me.lblKeyword.Text = Me.strKeyword

            ' If this lookup throws, the catch logs it and the text box stays empty.
            strInformations = dictInformations.Item(Me.strKeyword)

            Me.txtInformations.Text = strInformations

            '// Set position of cancel button
            Call SetCloseButtonPosition()

        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)

        End Try
    End Sub

    Private Sub SetCloseButtonPosition()
        Try
            ' Centres the button in the panel; e.g. panel width 300 and button width 75 give X =
            ' 150 - 37.5 = 112.5, which CInt rounds to even, giving 112.
            Me.btnClose.Location = New System.Drawing.Point(CInt(Me.pnlButtom.Width / 2 - Me.btnClose.Width / 2), CInt(Me.pnlButtom.Height / 2 - Me.btnClose.Height / 2))

        Catch ex As Exception
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)

        End Try
    End Sub

    Private Sub frmInformations_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        '// Set position of cancel button
        Call SetCloseButtonPosition()
    End Sub
End Class
