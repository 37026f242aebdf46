' Draws a vertical strip of clickable buttons with optional icons and captions rotated to read
' upward, with hover highlighting and vertical scrolling. QuickBar owns the shared button list and
' copies its colours into each new button. It routes mouse events: movement sets each button's
' hover flag through HitTest and repaints, and a press raises Hit with the button's description or
' caption. Each Button lays itself out once, on its first paint, sizing its height from its
' measured caption and stacking below the previous button in the list, so buttons must be painted
' in list order. TopPos is the scroll offset taken from the scroll bar; it is added when drawing
' and subtracted when hit-testing.
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>
''' One entry of the bar; its geometry is in content coordinates, with Y measured from the top of
''' the whole list rather than the visible area.
''' </summary>
Public Class Button
    ''' <summary>
    ''' Owning bar, read for its width, font and TopPos scroll offset on every paint and hit-test.
    ''' </summary>
    Public RefWC As QuickBar
    Private _Caption As String
    Private _Rect As Rectangle
    Private _BgColor As Color
    Private _ForeColor As Color
    Private _BorderColor As Color
    Private _HoverColor As Color
    Private _Img As Image
    Private _CaptionDesc As String = ""
    ''' <summary>
    ''' Hover flag set by HitTest and cleared by ResetHit; OnPaint uses it to overlay HoverColor.
    ''' </summary>
    Private HitTestSuccess As Boolean
    ''' <summary>
    ''' Same list instance the owning bar holds, so a button can find the one before it during
    ''' layout.
    ''' </summary>
    Public _Buttons As List(Of Button) = New List(Of Button)
    ''' <summary>
    ''' True until the first paint, which replaces the placeholder rectangle from GetNewRectangle
    ''' with the measured one.
    ''' </summary>
    Private doImage As Boolean = True

    Public Property Img() As Image
        Get
            Return _Img
        End Get
        Set(value As Image)
            _Img = value
        End Set
    End Property

    Public Property CaptionDesc() As String
        Get
            Return _CaptionDesc
        End Get
        Set(value As String)
            _CaptionDesc = value
        End Set
    End Property

    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(value As Color)
            _BorderColor = value
        End Set
    End Property

    Public Property FontColor() As Color
        Get
            Return _ForeColor
        End Get
        Set(value As Color)
            _ForeColor = value
        End Set
    End Property
    Public Property BgColor() As Color
        Get
            Return _BgColor
        End Get
        Set(value As Color)
            _BgColor = value
        End Set
    End Property
    Public Property Rect() As Rectangle
        Get
            Return _Rect
        End Get
        Set(value As Rectangle)
            _Rect = value
        End Set
    End Property
    Public Property Caption() As String
        Get
            Return _Caption
        End Get
        Set(value As String)
            _Caption = value
        End Set
    End Property


    Public Property HoverColor() As Color
        Get
            Return _HoverColor
        End Get
        Set(value As Color)
            _HoverColor = value
        End Set
    End Property
    ''' <summary>
    ''' Paints the button at its scrolled position: background polygon, hover overlay, border, icon,
    ''' then the caption rotated a quarter turn.
    ''' </summary>
    Public Sub OnPaint(g As Graphics)
        Dim tamTexto As SizeF
        Dim Points As PointF()

        If doImage Then
            Dim r As Rectangle = New Rectangle()
            Dim tmpImgWid As Integer = 0
            If Not Img Is Nothing Then tmpImgWid = 22

            r.Width = RefWC.Width
            ' Height fits the caption laid sideways plus padding, e.g. a caption 60 wide with an
            ' image gives 60 + 18 + 22 + 15 = 115, and 93 without one.
            r.Height = CInt(g.MeasureString(Caption, RefWC.Font).Width + 18 + tmpImgWid + 15)
            r.X = 1
            ' For the first button IndexOf - 1 is -1, the list indexer throws, and the catch
            ' places it at Y 0; the others start where their predecessor, already laid out earlier
            ' in this same paint pass, ends.
            Try
                Dim lastBtn As Button = _Buttons(_Buttons.IndexOf(Me) - 1)
                r.Y = lastBtn.Rect.Y + lastBtn.Rect.Height
            Catch ex As Exception
                r.Y = 0
            End Try

            Rect = r
            doImage = False
        End If
        Points = GetPointPolygon()
        Using bg As SolidBrush = New SolidBrush(BgColor)
            g.FillPolygon(bg, Points)
        End Using
        If HitTestSuccess Then
            Using bg As SolidBrush = New SolidBrush(HoverColor)
                g.FillPolygon(bg, Points)
            End Using
        End If
        Using bd As Pen = New Pen(BorderColor)
            g.DrawPolygon(bd, Points)
        End Using
        tamTexto = g.MeasureString(Caption, RefWC.Font)
        ' Centres the text's height across the bar, since after rotation the height runs
        ' horizontally.
        Dim x As Single = (RefWC.Width - tamTexto.Height) / 2 + 1
        ' Centres the text's width within the button height, shifted by the scroll offset.
        Dim y As Single = RefWC.TopPos + Rect.Y + (Rect.Height - tamTexto.Width) / 2
        If Not Img Is Nothing Then
            ' Puts the 18 by 18 icon 5 pixels below the button top, with the rotated caption
            ' nudged 6 pixels by the -6 draw offset below.
            Dim xImg As Single = CSng(x + (RefWC.Width / 2) - 12)
            g.DrawImage(Img, xImg, CSng(RefWC.TopPos + Rect.Y + 5), 18, 18)
        End If


        ' Moving the origin to the bottom of the centred text span and rotating -90 degrees makes
        ' the string run upward from there; ResetTransform at the end keeps this from leaking into
        ' the next button.
        g.TranslateTransform(x, y + tamTexto.Width)
        g.RotateTransform(-90)
        Using brFont As SolidBrush = New SolidBrush(FontColor)
            If Not Img Is Nothing Then
                g.DrawString(Caption, RefWC.Font, brFont, -6, 0) 'ajuste visual
            Else
                g.DrawString(Caption, RefWC.Font, brFont, 0, 0)
            End If

        End Using
        g.ResetTransform()
    End Sub

    ''' <summary>
    ''' Six points trace the button rectangle with both left corners cut by 3 pixels, offset by
    ''' TopPos so the shape scrolls with the list.
    ''' </summary>
    Private Function GetPointPolygon() As System.Drawing.PointF()
        Dim puntos() As PointF = Nothing
        ReDim puntos(5)
        puntos(0).X = Rect.X
        puntos(0).Y = RefWC.TopPos + Rect.Y + 3
        puntos(1).X = Rect.X + 3
        puntos(1).Y = RefWC.TopPos + Rect.Y
        puntos(2).X = Rect.X + RefWC.Width
        puntos(2).Y = RefWC.TopPos + Rect.Y
        puntos(3).X = Rect.X + RefWC.Width
        puntos(3).Y = RefWC.TopPos + Rect.Y + Rect.Height
        puntos(4).X = Rect.X + 3
        puntos(4).Y = RefWC.TopPos + Rect.Y + Rect.Height
        puntos(5).X = Rect.X
        puntos(5).Y = RefWC.TopPos + Rect.Y + Rect.Height - 3
        Return puntos
    End Function

    ''' <summary>
    ''' Converts the mouse Y back into content coordinates by removing TopPos, then records the
    ''' result as the hover state as well as returning it.
    ''' </summary>
    Public Function HitTest(x As Single, y As Single)
        HitTestSuccess = Rect.Contains(CInt(x), CInt(y - RefWC.TopPos))
        Return HitTestSuccess
    End Function
    Public Sub ResetHit()
        HitTestSuccess = False
    End Sub

End Class
''' <summary>
''' Scrollable container that builds, colours, lays out and routes mouse input to its buttons.
''' </summary>
Public Class QuickBar
    Public Delegate Sub HitEventHandler(ByVal Caption As String)
    Public Event Hit As HitEventHandler

    Dim Buttons As List(Of Button) = New List(Of Button)
    Dim HitDowning As Boolean = False
    Dim HitMoving As Boolean = False
    Dim HitCaption As String = ""
    ''' <summary>
    ''' Scroll offset, the negated scroll bar value, shared with every button for drawing and
    ''' hit-testing.
    ''' </summary>
    Public TopPos As Integer = 0
    Dim BottomPos As Integer = 0


    Private _BgColor As Color = Color.LightGray
    Private _BorderColor As Color = Color.Gray
    Private _FontColor As Color = Color.Black
    Private _HoverColor As Color = Color.Orange

    ''' <summary>
    ''' Snapshots the bar's current colours into the new button; later colour changes reach it only
    ''' through RefreshColorQuickBar.
    ''' </summary>
    Public Sub AddNewButton(Caption As String, ima As Image, Optional CaptionDesc As String = "")
        Dim _NewButton As New Button
        With _NewButton
            .BgColor = bgColor
            .BorderColor = BorderColor
            .FontColor = FontColor
            .HoverColor = HoverColor
            .Caption = Caption
            .CaptionDesc = CaptionDesc

            .RefWC = Me
            ' Provisional 90-pixel slot below the existing buttons; the first paint recomputes the
            ' real height and Y.
            .Rect = GetNewRectangle()
            .Img = ima
            ._Buttons = Buttons
        End With
        Buttons.Add(_NewButton)
    End Sub

    ''' <summary>
    ''' Pushes the bar's current colours onto every existing button without repainting.
    ''' </summary>
    Public Sub RefreshColorQuickBar()
        Try
            For Each item As Button In Buttons
                With item
                    .BgColor = bgColor
                    .BorderColor = BorderColor
                    .FontColor = FontColor
                    .HoverColor = HoverColor
                End With
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Finds the bottom of the stacked buttons by walking them in order and keeping the end of any
    ''' button starting at or below the running bottom.
    ''' </summary>
    Public Function GetNewRectangle() As Rectangle
        Dim MyRect As New Rectangle
        Dim yMaxPos As Single = 0
        MyRect.Width = Me.Width - 1
        MyRect.Height = 90
        MyRect.X = 1

        If Buttons.Count > 0 Then
            For Each itm As Button In Buttons
                If itm.Rect.Y >= yMaxPos Then
                    yMaxPos = itm.Rect.Y + itm.Rect.Height
                End If
            Next

        End If
        MyRect.Y = CInt(yMaxPos)
        Return MyRect
    End Function
    ''' <summary>
    ''' Starts unscrolled so the first button sits at the top.
    ''' </summary>
    Private Sub QuickBar_Load(sender As Object, e As EventArgs) Handles Me.Load
        TopPos = 0
        BottomPos = Me.Height
        VScrollBar1.Value = TopPos
    End Sub

    Public Property bgColor() As Color
        Get
            Return _BgColor
        End Get
        Set(value As Color)
            _BgColor = value
        End Set
    End Property

    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(value As Color)
            _BorderColor = value
        End Set
    End Property

    Public Property FontColor() As Color
        Get
            Return _FontColor
        End Get
        Set(value As Color)
            _FontColor = value
        End Set
    End Property

    Public Property HoverColor() As Color
        Get
            Return _HoverColor
        End Get
        Set(value As Color)
            _HoverColor = value
        End Set
    End Property

    Private Sub QuickBar_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        MouseHit(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' On a press, the first button under the pointer raises Hit with its CaptionDesc, or with
    ''' Caption when CaptionDesc is empty, and becomes the current hover caption.
    ''' </summary>
    Private Sub MouseHit(x As Single, y As Single)
        Static HitEventCount As Integer
        If Buttons.Count > 0 Then
            For Each actual As Button In Buttons
                If actual.HitTest(x, y) Then
                    If actual.CaptionDesc <> "" Then
                        RaiseEvent Hit(actual.CaptionDesc)
                    Else
                        RaiseEvent Hit(actual.Caption)
                    End If
                    HitCaption = actual.Caption
                    Me.Cursor = Cursors.Hand
                    HitEventCount = (HitEventCount + 1)
                    Exit For

                End If
            Next
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Clears every hover flag, then hit-tests again so at most the button under the pointer keeps
    ''' its highlight.
    ''' </summary>
    Private Sub MouseOver(x As Single, y As Single)
        Static MOverEventCount As Integer
        If Buttons.Count > 0 Then
            For Each previo As Button In Buttons
                previo.ResetHit()
            Next
            For Each actual As Button In Buttons
                ' Keeps each hit rectangle as wide as the control after resizing.
                If actual.Rect.Width <> Me.Width Then
                    actual.Rect = New Rectangle(actual.Rect.X, actual.Rect.Y, Me.Width, actual.Rect.Height)
                End If
                If actual.HitTest(x, y) Then
                    ' The loop only stops early when the pointer enters a different button than
                    ' last time; staying on the same one keeps testing the rest.
                    If HitCaption <> actual.Caption Then
                        HitCaption = actual.Caption
                        Me.Cursor = Cursors.Hand
                        MOverEventCount = (MOverEventCount + 1)
                        Exit For
                    End If

                End If
            Next
            ' Refresh repaints at once so the highlight follows the pointer without waiting for
            ' queued paint messages.
            Me.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Leaving the control drops every highlight and restores the default cursor.
    ''' </summary>
    Private Sub QuickBar_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        For Each actual As Button In Buttons
            actual.ResetHit()
            HitCaption = ""
            Me.Cursor = Cursors.Default
            Me.Refresh()
        Next
    End Sub

    Private Sub QuickBar_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        MouseOver(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Decides scroll bar visibility from where the last button ends on screen, then lays out and
    ''' paints the buttons in list order.
    ''' </summary>
    Private Sub QuickBar_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint

        If Buttons.Count > 0 Then
            ' Visible bottom of the content: its last button's bottom in content coordinates plus
            ' the scroll offset.
            Dim BarBottom As Integer = TopPos + Buttons(Buttons.Count - 1).Rect.Top + Buttons(Buttons.Count - 1).Rect.Height
            If BarBottom > Me.Height OrElse TopPos < 0 Then
                ' Scrolled down while the end is already on screen; if the whole list fits the
                ' control, scrolling is undone and the bar hidden, otherwise it stays visible.
                If TopPos < 0 AndAlso BarBottom < Me.Height Then
                    If (BarBottom - TopPos) <= Me.Height Then
                        If BarBottom < Me.Height Then
                            VScrollBar1.Visible = False
                            TopPos = 0
                            VScrollBar1.Value = TopPos
                        End If


                    Else
                        VScrollBar1.Visible = True
                    End If
                Else
                    VScrollBar1.Visible = True
                End If

            Else
                VScrollBar1.Visible = False
            End If

            For Each actual As Button In Buttons
                actual.OnPaint(e.Graphics)
            Next
            UpdateScrollRange()
        End If
    End Sub

    ''' <summary>
    ''' Sizes the scroll range to the content, one page per control height.
    ''' </summary>
    Private Sub UpdateScrollRange()
        If Buttons.Count = 0 Then Return
        Dim last As Button = Buttons(Buttons.Count - 1)
        Dim content As Integer = last.Rect.Y + last.Rect.Height
        ' With Maximum at content - 1 and LargeChange at the height, the reachable value is
        ' content - height, e.g. 400 of content in a 300-high control scrolls from 0 to 100.
        VScrollBar1.Maximum = Math.Max(0, content - 1)
        VScrollBar1.LargeChange = Math.Max(1, Me.Height)
    End Sub

    Private Sub QuickBar_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The scroll range follows the total height of the buttons, one page at a time.
        UpdateScrollRange()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Negating the scroll value moves the buttons up as the thumb moves down; the invalidate
    ''' repaints them at the new offset.
    ''' </summary>
    Private Sub VScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles VScrollBar1.Scroll
        TopPos = -1 * e.NewValue
        Me.Invalidate()
    End Sub
End Class
