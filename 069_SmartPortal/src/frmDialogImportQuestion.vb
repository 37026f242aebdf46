Imports System.Windows.Forms

''' <summary>
''' Form which asks user if they want to replace a layout that already exists.
''' </summary>
Public Class frmDialogImportQuestion

    'Handlers to set button events
    Private Sub Yes_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
    Private Sub No_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' The designer gives this button DialogResult Cancel; setting No here keeps it distinct
        ' from btnCancel, which closes with Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub
    Private Sub YesToALl_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Yes to all returns OK rather than Yes, so callers can tell it apart from a single Yes.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Delegate Sub SetTextDisplayHandler(ByVal Type As String, ByVal Name As String)

    ''' <summary>
    ''' Displays the name of the layout in the question.
    ''' </summary>
    ''' <param name="Type">Type of template data (multi,table etc.)</param>
    ''' <param name="Name">name od Item</param>
    Public Sub SetTextDisplay(ByVal Type As String, ByVal Name As String)


        Try
            'กรณีที่นำเรียกจากต่าง thread 
            'จะนำ inve ก่อน
            If Me.InvokeRequired Then
                ' This re-enters the method on the UI thread. Invoke blocks until that call
                ' finishes, and the Return keeps the calling thread from touching the controls.
                Dim d As New SetTextDisplayHandler(AddressOf Me.SetTextDisplay)
                Me.Invoke(d, New Object() {Type, Name})
                Return
            End If

            Dim sb As New System.Text.StringBuilder
            sb.Append(Type & " '" & Name & "' นี้มีอยู่ในระบบแล้ว. คุณต้องการแทนที่ ใช่ หรือ ไม่?")
            sb.Append(Chr(13) & Chr(10))
            sb.Append(Type & " '" & Name & "' is already exists. Would you like to import and replace it?")
            lblInfonation.Text = sb.ToString.Trim
            Me.Text = "Confirm Import " & Type

        Catch ex As Exception
            ' Errors are only logged, so the dialog still shows with its previous text.
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try


    End Sub


End Class
