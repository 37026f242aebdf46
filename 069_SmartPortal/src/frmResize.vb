''' <summary>
''' Draws a blue outline around its own bounds, hides itself on a click or mouse release, and keeps
''' a public flag that is true only between the start and end of a user resize.
''' </summary>
Public Class frmResize
    Inherits Form
    ''' <summary>
    ''' Set by ResizeBegin and cleared by ResizeEnd, so other code can read it to tell whether a
    ''' resize is under way.
    ''' </summary>
    Public formResizing As Boolean


    Private Sub frmResize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click
        Try
            Me.Visible = False
            ' An empty rectangle frees the cursor from any area it was confined to.
            Cursor.Clip = New Rectangle()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmResize_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        Me.Hide()
    End Sub

    Private Sub frmResize_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        ' Subtracting one keeps the right and bottom edges on the form, so a 200x100 form draws
        ' its frame out to x=199 and y=99.
        Dim rectDblClick As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)
        Dim g As Graphics
        g = e.Graphics
        g.DrawRectangle(Pens.Blue, rectDblClick)
    End Sub

    Private Sub frmResize_ResizeBegin(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeBegin
        formResizing = True
    End Sub

    Private Sub frmResize_ResizeEnd(ByVal sender As Object, ByVal e As EventArgs) Handles Me.ResizeEnd
        formResizing = False
    End Sub

End Class
