''' <summary>
''' Shows a web page in an embedded browser and keeps a list of text lines, each stamped with the
''' server time, newest at the top. Closing by the user only hides the form, so the list survives
''' for later display. SetTextToListBox can be called from any thread, and errors are logged rather
''' than rethrown.
''' </summary>
Public Class frmSmartRTD

    Public Delegate Sub SetTextToListBoxCallBack(ByVal strText As String)

    Private Sub frmSmartRTD_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only user closes are cancelled, so application exit or shutdown still closes the form.
        If e.CloseReason = CloseReason.UserClosing Then
            Me.Visible = False
            e.Cancel = True
        End If
    End Sub

    Private Sub frmSmartRTD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            WebBrowser1.Navigate(ConvertUrlToHttps(MainConfig.MainWeb & "/SmartPortal/SmartRTD/SmartRTD.asp"))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Sub SetTextToListBox(ByVal strText As String)
        Try
            ' Calls from other threads are re-run on the UI thread through the delegate.
            If Me.InvokeRequired Then
                Dim d As New SetTextToListBoxCallBack(AddressOf SetTextToListBox)
                Me.Invoke(d, New Object() {strText})
            Else

                ' The list tops out at 51 lines: at 51, the oldest (last) line is dropped before
                ' the new one is inserted.
                If ListBoxRTD.Items.Count > 50 Then
                    ListBoxRTD.Items.RemoveAt(ListBoxRTD.Items.Count - 1)
                End If

                ListBoxRTD.Items.Insert(0, MainConfig.DateTimeServer & " - " & strText)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
