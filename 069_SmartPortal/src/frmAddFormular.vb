''' <summary>
''' Add or edit one chart formula (frmChartFormular): its name (TextBox1) and expression
''' (TextBox2). OK closes with DialogResult.OK; a name or formula left empty is refused.
''' </summary>
Public Class frmAddFormular
    Inherits Form

    Public TextBox1 As New TextBox With {.Width = 260}
    Public TextBox2 As New TextBox With {.Width = 260}
    ''' <summary>The "NAME:FORMULA" entry being edited (doEdit True).</summary>
    Public KeyItem As String = ""
    Public doEdit As Boolean

    Public Sub New()
        Text = "Formula"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        Dim OK_Button As New Button With {.Text = "OK"}
        Dim Cancel_Button As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
        AddHandler OK_Button.Click, AddressOf OK_Button_Click
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .AutoSize = True}
        pnl.Controls.AddRange(New Control() {New Label With {.Text = "Name", .AutoSize = True}, TextBox1, New Label With {.Text = "Formula", .AutoSize = True}, TextBox2, OK_Button, Cancel_Button})
        Controls.Add(pnl)
        AcceptButton = OK_Button
        CancelButton = Cancel_Button
        ClientSize = New Size(280, 200)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs)
        If TextBox1.Text.Trim = "" OrElse TextBox2.Text.Trim = "" Then
            MsgBox("Enter the name and the formula.", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        DialogResult = DialogResult.OK
    End Sub
End Class
