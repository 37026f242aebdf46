' The painting of MasterForm that its Paint handler calls (as 056's MasterForm draws it).

Partial Public Class MasterForm

    ''' <summary>The form's face: its colour, a border and the title band with the caption.</summary>
    Private Sub DrawFormLayout(ByVal g As Graphics)
        If titleFont Is Nothing Then titleFont = New Font("Tahoma", 8.25!, FontStyle.Bold)
        Dim intTitle As Integer = If(TitleHeight > 0, TitleHeight, 20)
        Using back As New SolidBrush(If(FormColor.IsEmpty, SystemColors.Control, FormColor)),
              border As New Pen(If(BorderColor.IsEmpty, Color.DimGray, BorderColor)),
              fore As New SolidBrush(If(FontColor.IsEmpty, Color.Black, FontColor))
            g.FillRectangle(back, ClientRectangle)
            g.DrawRectangle(border, 0, 0, Width - 1, Height - 1)
            rectTitle = New Rectangle(0, 0, Width, intTitle)
            g.DrawString(Text, titleFont, fore, 6, CSng((intTitle - titleFont.Height) / 2))
        End Using
    End Sub

    ''' <summary>
    ''' The title-bar buttons, right to left from the top right corner: a square each, or as wide as
    ''' its caption where that is longer than one character (the day, the filters, the remarks).
    ''' </summary>
    Private Sub DrawMasterButton(ByVal g As Graphics)
        If ListButtons Is Nothing Then Exit Sub
        Dim intTitle As Integer = If(TitleHeight > 0, TitleHeight, 20)
        Dim intSize As Integer = If(SizeButon > 0, SizeButon, 14)
        Dim x As Integer = Width - GripSize
        For Each oButton As ButtonItem In ListButtons
            Dim intWidth As Integer = intSize
            If oButton.Text IsNot Nothing AndAlso oButton.Text.Length > 1 AndAlso oButton.FontOfText IsNot Nothing Then
                intWidth = Math.Max(intSize, CInt(g.MeasureString(oButton.Text, oButton.FontOfText).Width) + 10)
            End If
            x -= intWidth
            oButton.Rect = New Rectangle(x, CInt((intTitle - intSize) / 2), intWidth, intSize)
            oButton.Draw(g)
            x -= 2
        Next
    End Sub
End Class
