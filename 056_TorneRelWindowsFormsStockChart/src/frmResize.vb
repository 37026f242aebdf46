''' <summary>
''' Outlines itself in blue and, on a click or mouse release, clears the owning MasterForm's
''' userMoving flag; a mouse release also hides it. formResizing is true only between the form's
''' ResizeBegin and ResizeEnd events.
''' </summary>
Public Class frmResize

    Public formResizing As Boolean

    Public Event CancelMoving()

    ''' <summary>
    ''' Must be set before any click or mouse release, because both handlers read it without a
    ''' check.
    ''' </summary>
    Public currentOwner As MasterForm

    Private Sub frmResize_Click(sender As Object, e As EventArgs) Handles Me.Click
        currentOwner.userMoving = False
    End Sub

    Private Sub frmResize_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Me.Hide() ' cancel move
        currentOwner.userMoving = False
    End Sub

    Private Sub frmResize_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        'Declare a Rectangle and shapes.
        Dim re1 As New Rectangle(0, 0, Me.Width - 1, Me.Height - 1)

        'Paint shapes.
        e.Graphics.DrawRectangle(Pens.Blue, re1)
    End Sub

    Private Sub frmResize_ResizeBegin(sender As Object, e As EventArgs) Handles Me.ResizeBegin
        formResizing = True
    End Sub

    Private Sub frmResize_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        formResizing = False
    End Sub

End Class
