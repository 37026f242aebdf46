''' <summary>
''' One bar of the revenue chart: a year's consolidated and company-only revenue, its fiscal year
''' end, and the place and colour that clsAxis gives it before drawing. Indexed by DisplayValue,
''' it returns the value of that kind.
''' </summary>
Public Class clsSeries
    Public Name As String = ""
    Public FiscalYearEnd As String = ""
    Public ValueCons As Single
    Public ValueComp As Single
    Public Top As Single
    Public Left As Single
    Public Width As Single
    Public Height As Single
    Public Color As Color

    Default Public ReadOnly Property Item(ByVal Type As DisplayValue) As Single
        Get
            If Type = DisplayValue.Comp Then Return ValueComp
            Return ValueCons
        End Get
    End Property

    ''' <summary>
    ''' Fills the bar; in 3D mode a lighter top face and a darker side face a quarter of the bar
    ''' width deep are added.
    ''' </summary>
    Public Sub DrawSeries(ByVal g As Graphics, ByVal bMode3D As Boolean)
        If Width <= 0 OrElse Height <= 0 Then Exit Sub
        Using br As New SolidBrush(Color)
            g.FillRectangle(br, Left, Top, Width, Height)
        End Using
        If bMode3D Then
            Dim sngDepth As Single = Width / 4
            Using brTop As New SolidBrush(ControlPaint.Light(Color)), brSide As New SolidBrush(ControlPaint.Dark(Color))
                g.FillPolygon(brTop, {New PointF(Left, Top), New PointF(Left + sngDepth, Top - sngDepth), New PointF(Left + Width + sngDepth, Top - sngDepth), New PointF(Left + Width, Top)})
                g.FillPolygon(brSide, {New PointF(Left + Width, Top), New PointF(Left + Width + sngDepth, Top - sngDepth), New PointF(Left + Width + sngDepth, Top + Height - sngDepth), New PointF(Left + Width, Top + Height)})
            End Using
        End If
    End Sub
End Class
