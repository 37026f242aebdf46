''' <summary>
''' Shows a keyword and the text stored under an id in dictInformations, or "n/a" when that id has
''' no entry. The caller must set strKeyword and strId before the form loads, because Load reads
''' them only once. The close button is re-centred on load and on every resize.
''' </summary>
Public Class frmInformations

    Public strKeyword As String = ""
    Public strId As String = ""
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        ' When the form is shown with ShowDialog, setting DialogResult closes it and makes
        ' ShowDialog return Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmInformations_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim strInformations As String = ""

        Try
            Me.lblKeyword.Text = Me.strKeyword

            If dictInformations.ContainsKey(Me.strId) Then
                strInformations = dictInformations(Me.strId)
            Else
                strInformations = "n/a"
            End If

            Me.txtInformations.Text = strInformations

            SetCloseButtonPosition()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub SetCloseButtonPosition()
        Try
            ' Width / 2 gives a Double that is converted to Integer with round-half-to-even: for a
            ' panel 300 wide and a button 75 wide, 150 - 37.5 = 112.5 becomes 112.
            Me.btnClose.Location = New Point(Me.pnlButtom.Width / 2 - Me.btnClose.Width / 2, Me.pnlButtom.Height / 2 - Me.btnClose.Height / 2)


        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub frmInformations_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Try
            SetCloseButtonPosition()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

End Class
