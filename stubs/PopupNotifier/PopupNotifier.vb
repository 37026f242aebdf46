' Stand-in for PopupNotifier, a toast component (a custom fork of a notification window) that can't
' be had: the members the shell sets, shown as a small topmost form in the lower right corner of the
' screen. Popup(index) shows it (stacked by index) and it hides itself after Delay milliseconds;
' Busy is True while it shows. A click on the toast raises Click, a click on its "x" raises Close.
Public Class PopupNotifier
    Public Event Click(sender As Object)
    Public Event Close(sender As Object)

    Private ReadOnly m_Form As New Form
    Private WithEvents m_Timer As New Timer

    Public Property BorderColor As Color = Color.Gray
    Public Property HeaderColor As Color = Color.Black
    Public Property BodyColor As Color = Color.Black
    Public Property TitleColor As Color = Color.White
    Public Property ContentColor As Color = Color.White
    Public Property HilightColor As Color = Color.Blue
    Public Property NumberColor As Color = Color.DodgerBlue
    Public Property LinkHoverColor As Color = Color.Black
    Public Property ContentFont As Font = SystemFonts.DefaultFont
    Public Property TitleFont As Font = SystemFonts.DefaultFont
    Public Property HilightFont As Font = SystemFonts.DefaultFont
    Public Property NumberFont As Font = SystemFonts.DefaultFont
    Public Property HeaderHeight As Integer = 20
    Public Property Image As Image
    Public Property ImagePosition As Point
    Public Property ImageSize As Size
    Public Property ShowGrip As Boolean
    Public Property GradientPower As Integer
    Public Property TextPadding As Padding
    Public Property DisplayInTaskbar As Boolean
    Public Property Size As Size = New Size(300, 100)
    Public Property Delay As Integer = 5000
    Public Property HeaderText As String = ""
    Public Property TitleText As String = ""
    Public Property TitleNewsText As String = ""
    Public Property HiLightText As String = ""
    Public Property NumberText As String = ""
    Public Property BuySellText As String = ""
    Public Property ChgText As String = ""
    Public Property VolText As String = ""
    Public Property PopupNewsID As String = ""

    Public Sub New()
        m_Form.FormBorderStyle = FormBorderStyle.None
        m_Form.StartPosition = FormStartPosition.Manual
        m_Form.TopMost = True
        AddHandler m_Form.Paint, AddressOf PaintToast
        AddHandler m_Form.MouseClick, AddressOf ClickToast
    End Sub

    Public ReadOnly Property Busy As Boolean
        Get
            Return m_Form.Visible
        End Get
    End Property

    Private ReadOnly Property CloseBox As Rectangle
        Get
            Return New Rectangle(Size.Width - HeaderHeight, 0, HeaderHeight, HeaderHeight)
        End Get
    End Property

    ''' <summary>Shows the toast; index stacks it above the ones with a lower index.</summary>
    Public Sub Popup(index As Integer)
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        m_Form.ShowInTaskbar = DisplayInTaskbar
        m_Form.Size = Size
        m_Form.Location = New Point(area.Right - Size.Width - 8, area.Bottom - (Size.Height + 8) * (index + 1))
        m_Form.Show()
        m_Form.Invalidate()
        m_Timer.Interval = Delay
        m_Timer.Start()
    End Sub

    Public Sub Hide()
        m_Timer.Stop()
        m_Form.Hide()
    End Sub

    Private Sub m_Timer_Tick(sender As Object, e As EventArgs) Handles m_Timer.Tick
        Hide()
    End Sub

    Private Sub ClickToast(sender As Object, e As MouseEventArgs)
        If CloseBox.Contains(e.Location) Then RaiseEvent Close(Me) Else RaiseEvent Click(Me)
    End Sub

    Private Sub PaintToast(sender As Object, e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.Clear(BodyColor)
        Using header As New SolidBrush(HeaderColor), title As New SolidBrush(TitleColor), content As New SolidBrush(ContentColor),
              hilight As New SolidBrush(HilightColor), number As New SolidBrush(NumberColor), border As New Pen(BorderColor)
            g.FillRectangle(header, 0, 0, Size.Width, HeaderHeight)
            g.DrawString(HeaderText, ContentFont, title, TextPadding.Left, 2)
            g.DrawString("x", ContentFont, title, CloseBox.X + 5, 2)
            Dim left As Integer = TextPadding.Left
            If Image IsNot Nothing Then
                g.DrawImage(Image, New Rectangle(ImagePosition, ImageSize))
                left = ImagePosition.X + ImageSize.Width + TextPadding.Left
            End If
            Dim top As Integer = HeaderHeight + TextPadding.Top
            g.DrawString(HiLightText & " " & BuySellText, HilightFont, hilight, left, top)
            top += HilightFont.Height
            g.DrawString(NumberText & "  " & ChgText, NumberFont, number, left, top)
            top += NumberFont.Height
            g.DrawString(If(TitleNewsText <> "", TitleNewsText, TitleText) & If(VolText <> "", "  Vol " & VolText, ""), ContentFont, content, left, top)
            g.DrawRectangle(border, 0, 0, Size.Width - 1, Size.Height - 1)
        End Using
    End Sub
End Class
