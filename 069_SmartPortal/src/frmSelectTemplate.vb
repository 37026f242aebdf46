''' <summary>
''' Lists the templates that an upload would overwrite on the server (frmDialogTemplate): the
''' caption names the action, e.g. "Select template to overwrite".
''' </summary>
Public Class frmSelectTemplate
    Inherits Form

    Private lstTemplate As New ListView With {.Dock = DockStyle.Fill, .View = View.List}

    Public Sub New(ByVal strAction As String)
        Text = "Select template to" & strAction
        StartPosition = FormStartPosition.CenterParent
        Size = New Size(320, 280)
        Dim btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        Controls.Add(lstTemplate)
        Controls.Add(btnOK)
        AcceptButton = btnOK
    End Sub

    Public Sub SetValueIntoListview(ByVal strTemplateName As String)
        lstTemplate.Items.Add(strTemplateName)
    End Sub
End Class
