' Paints one rectangular cell onto a supplied Graphics in one of three looks picked by its flags:
' a title cell, a checkbox or icon cell, or a plain button cell. The owner sets the public fields
' and then calls Draw, which only reads them, except that it clears doChecked whenever CanChecked
' is False. Title and checkbox text take their colours from MainColor, not ForeColor. Any
' exception while painting is written to the error log and not rethrown.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D

Imports Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing.Imaging

Public Class DrawingItem
    Public Rect As Rectangle
    Public Text As String
    Public ForeColor As Color
    Public BackColor As Color
    Public BorderColor As Color
    Public FontOfText As Font
    ''' <summary>
    ''' Outer 3D border of a plain cell, and the bottom edge drawn under a ticked checkbox.
    ''' </summary>
    Public Style3D As Border3DStyle
    Public isCheckbox As Boolean
    ''' <summary>
    ''' When True the checkbox square is never sized, so an enabled checkbox cell shows no green or
    ''' pink box.
    ''' </summary>
    Public NotDrawCheckbox As Boolean = False

    Public isTitleText As Boolean
    Public doChecked As Boolean
    ' A cell is enabled and visible until its window says otherwise (Enable, Visible): a click
    ' reaches only such a one (ButtonItem.Contains, doClick).
    Private m_Enable As Boolean = True

    Public CanChecked As Boolean

    ''' <summary>
    ''' Pixels subtracted from the centred text x in title, checkbox and icon cells; plain cells
    ''' ignore it.
    ''' </summary>
    Public SpaceRight As Integer
    Public IsDisplayIcon As Boolean
    Public myIconImage As Image

    Public Property Enable() As Boolean
        Get
            Return (m_Enable)
        End Get
        Set(ByVal Value As Boolean)
            m_Enable = Value
        End Set
    End Property

    Private m_Visible As Boolean = True

    Public Property Visible() As Boolean
        Get
            Return (m_Visible)
        End Get
        Set(ByVal Value As Boolean)
            m_Visible = Value
        End Set
    End Property

    Public Sub Draw(ByVal gDC As Graphics)
        Try
            Dim CheckBoxRECT As Rectangle

            ' An empty Rect paints nothing, so a cell with no layout yet is skipped silently.
            If Rect.IsEmpty = False Then
                'Draw caption
                Using borderColorPen As Pen = New Pen(Me.BorderColor)
                    Using stringFormat = New StringFormat()
                        '[ Draw isCheckbox
                        If isCheckbox = True OrElse IsDisplayIcon = True Then
                            ' Done before the branches below, so a cell that cannot be ticked
                            ' always paints as unticked and keeps doChecked False afterwards.
                            If CanChecked = False Then
                                doChecked = CanChecked
                            End If

                            If isTitleText = True Then

                                ' Exiting here still disposes the pen and StringFormat through
                                ' their Using blocks. Visible is tested only in the title,
                                ' checkbox and icon looks; a plain cell paints regardless.
                                If Visible = False Then Exit Sub

                                Using backBrush As New SolidBrush(BackColor)
                                    gDC.FillRectangle(backBrush, Rect)
                                End Using
                                gDC.DrawRectangle(borderColorPen, Rect)
                                'Display Text (Title)
                                Dim textSize As SizeF
                                textSize = gDC.MeasureString(Me.Text, Me.FontOfText)
                                Using textBrush As New SolidBrush(MainColor.FontRemark)
                                    ' Centres the text, nudged 2 pixels right and SpaceRight left:
                                    ' Left 10, Width 100, SpaceRight 0 and text 40 wide give x = 2
                                    ' + 10 + 50 - 20 = 42.
                                    gDC.DrawString(Me.Text, Me.FontOfText, textBrush, 2 + Me.Rect.Left - Me.SpaceRight + Me.Rect.Width / 2 - textSize.Width / 2, Me.Rect.Top + Me.Rect.Height / 2 - textSize.Height / 2, stringFormat)
                                End Using
                            Else
                                'Draw isCheckbox
                                If Visible = False Then Exit Sub

                                If NotDrawCheckbox = False Then
                                    ' The square is sized from the font by measuring "XI" and
                                    ' trimming 4 pixels each way, inset 3 from the top-left; a 20
                                    ' by 16 measure gives a 16 by 12 box at (Left+3, Top+3).
                                    Dim a As SizeF = gDC.MeasureString("XI", Me.FontOfText)
                                    CheckBoxRECT = New Rectangle(Me.Rect.Left + 3, Me.Rect.Top + 3, CInt(a.Width - 4), CInt(a.Height - 4))

                                End If


                                ' The icon look is tested before Enable, so an icon cell paints
                                ' the same whether enabled or not.
                                If IsDisplayIcon = True Then 'is Symbol
                                    Using backBrush As New SolidBrush(BackColor)
                                        gDC.FillRectangle(backBrush, Rect)
                                    End Using
                                    ControlPaint.DrawBorder3D(gDC, Rect, Border3DStyle.RaisedInner)
                                    'add icon
                                    If myIconImage IsNot Nothing Then
                                        ' Draws the image at its own size from the square's corner
                                        ' moved 1 pixel left and 2 up.
                                        gDC.DrawImage(myIconImage, New Point(CheckBoxRECT.X - 1, CheckBoxRECT.Y - 2))
                                    End If


                                ElseIf Enable Then 'is a Checkbox


                                    gDC.FillRectangle(Brushes.MidnightBlue, Rect)

                                    If Not isTitleText Then
                                        If doChecked Then
                                            ' A ticked box is lime green with only a Style3D
                                            ' bottom edge; an unticked one is pink with a raised
                                            ' inner border.
                                            If (CheckBoxRECT.IsEmpty = False) Then gDC.FillRectangle(Brushes.LimeGreen, CheckBoxRECT)
                                            ControlPaint.DrawBorder3D(gDC, Rect, Style3D, Border3DSide.Bottom)
                                        Else
                                            If (CheckBoxRECT.IsEmpty = False) Then gDC.FillRectangle(Brushes.Pink, CheckBoxRECT)
                                            ControlPaint.DrawBorder3D(gDC, Rect, Border3DStyle.RaisedInner)
                                        End If
                                    End If
                                Else
                                    ' A disabled checkbox is gray with a pink square whatever
                                    ' doChecked holds.
                                    gDC.FillRectangle(Brushes.Gray, Rect)
                                    gDC.FillRectangle(Brushes.Pink, CheckBoxRECT)

                                    ControlPaint.DrawBorder3D(gDC, Rect, Border3DStyle.RaisedInner)
                                End If



                                'Display Text (Symbol)
                                Dim textSize As SizeF
                                textSize = gDC.MeasureString(Me.Text, Me.FontOfText)

                                Using textBrush As New SolidBrush(MainColor.FontHeader)
                                    ' Same centring as the title, but 8 pixels right so the text
                                    ' clears the checkbox square.
                                    gDC.DrawString(Me.Text, Me.FontOfText, textBrush, 8 + Me.Rect.Left - Me.SpaceRight + Me.Rect.Width / 2 - textSize.Width / 2, Me.Rect.Top + Me.Rect.Height / 2 - textSize.Height / 2, stringFormat)
                                End Using
                            End If
                        Else
                            Using backBrush As New SolidBrush(BackColor)
                                gDC.FillRectangle(backBrush, Rect)
                            End Using
                            gDC.DrawRectangle(borderColorPen, Rect)


                            'Draw 3DStyle

                            ControlPaint.DrawBorder3D(gDC, Rect, Style3D)

                            ' This fill covers the whole Rect, so the final look is dark blue when
                            ' enabled or gray when not, each with a raised inner border.
                            If Enable Then
                                gDC.FillRectangle(Brushes.DarkBlue, Rect)
                                ControlPaint.DrawBorder3D(gDC, Rect, Border3DStyle.RaisedInner)

                            Else
                                gDC.FillRectangle(Brushes.Gray, Rect)
                                ControlPaint.DrawBorder3D(gDC, Rect, Border3DStyle.RaisedInner)

                            End If

                            'Display Text
                            Dim textSize As SizeF
                            ' Measured with Rect.Width as the wrap limit, so long text is centred
                            ' by its wrapped size; only this look uses ForeColor.
                            textSize = gDC.MeasureString(Me.Text, Me.FontOfText, Me.Rect.Width)

                            Using textBrush As New SolidBrush(Me.ForeColor)
                                gDC.DrawString(Me.Text, Me.FontOfText, textBrush, Me.Rect.Left + Me.Rect.Width / 2 - textSize.Width / 2, Me.Rect.Top + Me.Rect.Height / 2 - textSize.Height / 2, stringFormat)
                            End Using
                        End If

                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Logs declaring type, method signature, message and the line from GetErrorLineNumber;
            ' the exception goes no further, so the caller's painting continues.
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
