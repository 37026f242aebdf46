' Draws a custom-framed form and lets the user move it, resize it from its edges and click title
' buttons held in ListButton. Mouse moves hit-test the 4-pixel border with ContainResizePoint,
' which fixes the resize direction and cursor. Once userMoving or userResizing is set and tm is
' running, each tick reads the screen cursor. A move only repositions the FormResize window, and
' MouseUp copies its bounds onto the form. A resize sets Me.Bounds live on every tick. When pnlRef
' is set, positions are converted between screen coordinates and that panel's client coordinates.
Imports System.Threading
Imports TorneRel.Libraries.TechnicalAnalysis.uUtility

''' <summary>
''' Master StockChart Form
''' </summary>
''' <remarks></remarks>
Public Class MasterForm
    ' Resizing directions
    Private Enum ResizeDirections
        ''' <summary>
        ''' None means the point lies in no grip band; the other eight name the edge or corner being
        ''' dragged.
        ''' </summary>
        None

        LeftTop
        Top
        RightTop
        Right
        RightBottom
        Bottom
        LeftBottom
        Left
    End Enum
    '''<summary>
    ''' DrawItem List
    ''' </summary>
    ''' <remarks></remarks>
    Protected DrawingItems As List(Of DrawingItem)

    '''<summary>
    ''' Button List
    ''' </summary>
    ''' <remarks></remarks>
    Protected ListButton As List(Of ButtonItem)

    Public RectangleLimit As Rectangle
    ''' <summary>
    ''' While this is non-empty, MouseMove confines the cursor to it; MouseUp empties it and
    ''' releases Cursor.Clip.
    ''' </summary>
    Private ClipRectangle As Rectangle

    ''' <summary>
    ''' Set True in HandleCreated; until then the mouse handlers below ignore input.
    ''' </summary>
    Private doMousedown As Boolean
    ' If Click Close
    '''<summary>
    ''' Gets or sets a boolean value indicating whether a user can Close form.
    '''</summary>
    Public doButtonClose As Boolean
    ''' <summary>
    ''' When True, double-click, mouse-move and the button/move/resize part of MouseUp do nothing.
    ''' </summary>
    Public Locked As Boolean
    ''' <summary>
    ''' Gets of sets a boolean to revert to the original size of the maximized window
    ''' </summary>
    ''' <remarks></remarks>
    Public doMaximunSize As Boolean
    ''' <summary>
    ''' Only when True does a double-click cancel a move or resize in progress.
    ''' </summary>
    Protected doMouseDoubleClick As Boolean

    ' Font for the title
    Private titleFont As Font

    ' Grip size in pixels
    Const gripSize As Integer = 4

    ' Default minimum widths
    Protected Friend minWidth As Single
    ''' <summary>
    ''' Lower bounds that tm_Tick clamps the new width and height to during a resize.
    ''' </summary>
    Protected Friend minHeight As Single
    ''' <summary>
    ''' Top offset of pnlClient; CreateButtonClose sets it to 30 in tablet mode.
    ''' </summary>
    Private TitleHeight As Single

    Private _FormColor As Drawing.Color
    Private _FontColor As Drawing.Color
    Private _BorderColor As Drawing.Color


    ''' <summary>
    ''' These colour properties only store the value; setting one does not repaint the form.
    ''' </summary>
    Property FormColor As Drawing.Color
        Get
            Return _FormColor
        End Get
        Set(value As Drawing.Color)
            _FormColor = value
        End Set
    End Property

    Property FontColor As Color
        Get
            Return _FontColor
        End Get
        Set(value As Color)
            _FontColor = value
        End Set
    End Property

    Property BorderColor As Color
        Get
            Return _BorderColor
        End Get
        Set(value As Color)
            _BorderColor = value
        End Set
    End Property


    ' Determines whether the form can be resized by the user
    Protected Friend userResizable As Boolean = False
    ''' <summary>
    ''' While True, MouseMove stops calling ContainResizePoint, so userResizeDirection stays fixed
    ''' for the whole drag.
    ''' </summary>
    Private userResizing As Boolean
    Private userResizeDirection As ResizeDirections

    ' Moving flag
    Public userMoving As Boolean

    Private currentMousePos As Point
    ''' <summary>
    ''' Its meaning depends on the mode: for a move it is the cursor at drag start, and for a resize
    ''' it is the fixed opposite edge, since width is taken as cursor minus startPos or startPos
    ''' minus cursor.
    ''' </summary>
    Private startPos As Point
    ''' <summary>
    ''' False until the first tick, which binds FormResize to this form and hides it.
    ''' </summary>
    Private frmInitialized As Boolean
    Private lastSize As Size
    ''' <summary>
    ''' Carried across ticks; during a move it holds the FormResize location in screen coordinates.
    ''' </summary>
    Private lastPoint As Point
    Protected Friend startLeft, startTop As Single

    Private rectTitle As Rectangle
    Protected Friend pnlClient As System.Windows.Forms.Panel
    ''' <summary>
    ''' When set, the form's Location is in this panel's client coordinates, so tm_Tick and MouseUp
    ''' convert to and from screen coordinates through it.
    ''' </summary>
    Protected Friend pnlRef As System.Windows.Forms.Panel
    ''' <summary>
    ''' Scratch rectangle used only to convert the screen cursor to pnlRef client coordinates; just
    ''' its X and Y are read back.
    ''' </summary>
    Private PointMouseRect As Rectangle

    ''' <summary>
    ''' Drives moving and resizing; its interval drops to 1 while moving and returns to 150 on
    ''' MouseUp or double-click.
    ''' </summary>
    Private WithEvents tm As System.Windows.Forms.Timer
    Private bLoad As Boolean
    Protected doShowContextMenu As Boolean
    ''' <summary>
    ''' Must be assigned before any mouse-up, double-click or tick, because those use it without a
    ''' Nothing check.
    ''' </summary>
    Public FormResize As frmResize
    ''' <summary>
    ''' Set to 28 only in tablet mode.
    ''' </summary>
    Dim SizeButon As Integer
    'checks if given point is near a resize corner.
    Private Function ContainResizePoint(ByVal x As Single, ByVal y As Single) As Boolean
        Dim retValue As Boolean = True

        'rest of border is "clicked" in paintmouse func
        If Not userResizable Then
            ' Returns without touching the direction or cursor when resizing is off.
            Return False
        End If
        ' Determine the type of area based on the current position
        If x < gripSize AndAlso y < gripSize Then
            userResizeDirection = ResizeDirections.LeftTop
            Me.Cursor = Cursors.SizeNWSE
        ElseIf x > gripSize AndAlso x < Me.Width - gripSize AndAlso y < gripSize Then
            userResizeDirection = ResizeDirections.Top
            Me.Cursor = Cursors.SizeNS
        ElseIf x > Me.Width - gripSize AndAlso y < gripSize Then
            userResizeDirection = ResizeDirections.RightTop
            Me.Cursor = Cursors.SizeNESW
        ElseIf x > Me.Width - gripSize AndAlso y > gripSize AndAlso y < Me.Height - gripSize Then
            userResizeDirection = ResizeDirections.Right
            Me.Cursor = Cursors.SizeWE
        ElseIf x > Me.Width - gripSize AndAlso y > Me.Height - gripSize Then
            userResizeDirection = ResizeDirections.RightBottom
            Me.Cursor = Cursors.SizeNWSE
        ElseIf x > gripSize AndAlso x < Me.Width - gripSize AndAlso y > Me.Height - gripSize Then
            userResizeDirection = ResizeDirections.Bottom
            Me.Cursor = Cursors.SizeNS
        ElseIf x < gripSize AndAlso y > Me.Height - gripSize Then
            userResizeDirection = ResizeDirections.LeftBottom
            Me.Cursor = Cursors.SizeNESW
        ElseIf x < gripSize AndAlso y > gripSize AndAlso y < Me.Height - gripSize Then
            userResizeDirection = ResizeDirections.Left
            Me.Cursor = Cursors.SizeWE
        Else
            userResizeDirection = ResizeDirections.None
            Me.Cursor = Cursors.Default
            retValue = False
        End If

        Return retValue
    End Function

    Private Sub MasterForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    End Sub

    Private Sub MasterForm_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
        doMousedown = True
    End Sub

    ''' <summary>
    ''' Adds the close button to ListButton only when doButtonClose is True. In tablet mode it also
    ''' enlarges the font and sets TitleHeight and SizeButon, so it must run before ResizepnlClient
    ''' lays out pnlClient.
    ''' </summary>
    Sub CreateButtonClose()
        If doButtonClose = False Then Exit Sub
        ' Add selecting buttons frmLine
        Dim Btn0 As New ButtonItem
        With Btn0
            .Text = "X"
            .BackColor = Color.Black
            .BorderColor = Color.DimGray
            If modeTablets = False Then
                .FontOfText = New Drawing.Font("Arial", 6)
            Else
                .FontOfText = New Drawing.Font("Arial", 15)
                TitleHeight = 30
                SizeButon = 28
            End If

            .ForeColor = Color.White
        End With
        ListButton.Add(Btn0)
        AddHandler Btn0.Click, AddressOf ClickClose
    End Sub
    Private Sub ClickClose(ByVal sender As Object, ByVal e As EventArgs)
        Me.Close()
        ' DialogResult is set to Cancel after Close has been called.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Cancels a move or resize: the flags are cleared, the timer is stopped and the FormResize
    ''' window is hidden, so the form keeps its last bounds.
    ''' </summary>
    Protected Overridable Sub MasterForm_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        If doMousedown = False Then Exit Sub
        If Locked Then Exit Sub
        ' May we double click for This   MasterForm
        If doMouseDoubleClick Then
            userMoving = False
            userResizing = False
            tm.Enabled = False
            tm.Interval = 150
            FormResize.Hide()
            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Stops a resize cursor from staying in place after the pointer leaves the form.
    ''' </summary>
    Private Sub MasterForm_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        If Me.Cursor <> Cursors.Default Then
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub MasterForm_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        If doMousedown = False Then Exit Sub
        If Locked Then Exit Sub
        ' 
        If userResizable AndAlso Not userResizing Then
            ' Only the side effects are used here: cursor shape and the direction a resize would
            ' take.
            ContainResizePoint(e.X, e.Y)
        End If

        ' Clip cursor if necessary
        If Not ClipRectangle.IsEmpty Then
            Cursor.Clip = ClipRectangle
        End If

    End Sub
    Private Sub MasterForm_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        ' These resets come before the doMousedown and Locked checks, so the cursor clip and the
        ' FormResize window are always released.
        doShowContextMenu = False
        FormResize.Hide()
        ClipRectangle = New Rectangle

        Cursor.Clip = New Rectangle


        tm.Interval = 150

        If doMousedown = False Then Exit Sub
        If Locked Then Exit Sub

        Dim i As Integer

        ' Every button is first redrawn in its raised style. The first button containing the point
        ' then gets the click, and the handler returns without running the move/resize completion
        ' below.
        For i = 0 To ListButton.Count - 1
            ListButton(i).Style3D = System.Windows.Forms.Border3DStyle.Bump
            Invalidate(ListButton(i).Rect)
        Next
        For i = 0 To ListButton.Count - 1
            If ListButton(i).Contains(e.X, e.Y) Then
                ListButton(i).doClick()
                Exit Sub
            End If
        Next


        ' Commits a move: the form takes the FormResize size and location, converted to pnlRef
        ' client coordinates when a panel is set.
        If Me.userMoving Then
            ' Moving
            Me.Cursor = Cursors.Default
            Me.Size = Me.FormResize.Size
            If pnlRef Is Nothing Then
                Me.Location = New Point(FormResize.Left, FormResize.Top)
            Else
                Me.Location = New Point(Me.pnlRef.RectangleToClient(FormResize.Bounds).Left, Me.pnlRef.RectangleToClient(FormResize.Bounds).Top)
            End If

            userResizing = False
            userMoving = False
            tm.Enabled = False
        ElseIf Me.userResizing Then
            ' Resizing
            Me.Cursor = Cursors.Default
            ' Resizing already applied Me.Bounds on each tick, so only the flags and timer need
            ' resetting.
            userResizing = False
            userMoving = False
            tm.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The frame is painted first so the buttons are drawn on top of it.
    ''' </summary>
    Private Sub MasterForm_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        DrawFormLayout(e.Graphics)
        DrawMasterButton(e.Graphics)
    End Sub

    ''' <summary>
    ''' Each tick either moves the FormResize window or resizes the form from the current screen
    ''' cursor.
    ''' </summary>
    Private Sub tm_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tm.Tick
        currentMousePos = Cursor.Position

        Dim lft, tp, mouseX, mouseY As Single
        If Not frmInitialized Then
            With Me.FormResize
                .currentOwner = Me
                .Hide()
            End With
            frmInitialized = True
        End If

        If userMoving Then

            If Me.pnlRef Is Nothing Then
                lft = Me.Left
                tp = Me.Top

            Else
                ' Converts the form's bounds to screen coordinates so that lastPoint matches the
                ' screen-based cursor and FormResize.
                lft = Me.pnlRef.RectangleToScreen(Me.Bounds).Left
                tp = Me.pnlRef.RectangleToScreen(Me.Bounds).Top

            End If


            ' Example: form left 100, startPos.X 500, cursor 520 gives lastPoint.X = 120; the form
            ' itself stays put until MouseUp.
            lastPoint.X = lft + currentMousePos.X - startPos.X
            lastPoint.Y = tp + currentMousePos.Y - startPos.Y

            ' Create current position and show the form
            Me.FormResize.Bounds = New Rectangle(lastPoint, Me.Size)
            Me.FormResize.currentOwner = Me
            Me.FormResize.Show()
            ' A 1 ms interval makes the FormResize window follow the cursor closely while moving.
            Me.tm.Interval = 1

        ElseIf Me.userResizing AndAlso userResizable Then


            ' mouseX and mouseY become the new left or top edge when that edge is dragged; with
            ' pnlRef they are in that panel's client coordinates.
            If Me.pnlRef Is Nothing Then
                lft = currentMousePos.X
                tp = currentMousePos.Y

                mouseX = currentMousePos.X
                mouseY = currentMousePos.Y

            Else
                Me.PointMouseRect.X = currentMousePos.X
                Me.PointMouseRect.Y = currentMousePos.Y
                Me.PointMouseRect.Width = Me.Width
                Me.PointMouseRect.Height = Me.Height

                mouseX = Me.pnlRef.RectangleToClient(PointMouseRect).X
                mouseY = Me.pnlRef.RectangleToClient(PointMouseRect).Y
            End If


            Select Case userResizeDirection
                Case ResizeDirections.LeftTop
                    lastSize.Width = startPos.X - currentMousePos.X
                    lastSize.Height = startPos.Y - currentMousePos.Y
                    ' Clamping keeps the right edge fixed. Example: Left 100, Width 300, minWidth
                    ' 200 gives lastPoint.X = 100 + 300 - 200 = 200.
                    If lastSize.Width < minWidth Then
                        lastPoint.X = CInt(Me.Left + Me.Width - minWidth)
                        lastSize.Width = minWidth
                    Else
                        lastPoint.X = mouseX
                    End If
                    If lastSize.Height < minHeight Then
                        lastPoint.Y = CInt(Me.Top + Me.Height - minHeight)
                        lastSize.Height = minHeight
                    Else
                        lastPoint.Y = mouseY

                    End If
                Case ResizeDirections.Top

                    lastSize.Width = Me.Width
                    lastSize.Height = startPos.Y - currentMousePos.Y
                    lastPoint.X = Me.Left
                    If lastSize.Height < minHeight Then
                        lastPoint.Y = CInt(Me.Top + Me.Height - minHeight)
                        lastSize.Height = minHeight
                    Else
                        lastPoint.Y = mouseY
                    End If
                Case ResizeDirections.RightTop

                    ' Dragging the right edge keeps Left fixed, so only the width is clamped; the
                    ' top edge follows the same clamp-or-cursor rule as LeftTop.
                    lastSize.Width = currentMousePos.X - startPos.X
                    lastSize.Height = startPos.Y - currentMousePos.Y
                    If lastSize.Width < minWidth Then
                        lastSize.Width = minWidth
                    End If
                    lastPoint.X = Me.Left
                    If lastSize.Height < minHeight Then
                        lastPoint.Y = CInt(Me.Top + Me.Height - minHeight)
                        lastSize.Height = minHeight
                    Else
                        lastPoint.Y = mouseY
                    End If
                Case ResizeDirections.Right
                    lastSize.Width = currentMousePos.X - startPos.X
                    lastSize.Height = Me.Height
                    If lastSize.Width < minWidth Then
                        lastSize.Width = minWidth
                    End If
                    lastPoint.X = Me.Left
                    lastPoint.Y = Me.Top
                Case ResizeDirections.RightBottom
                    ' Bottom-right resizing never moves the origin, so both sizes are just clamped
                    ' to their minimums.
                    lastSize.Width = currentMousePos.X - startPos.X
                    lastSize.Height = currentMousePos.Y - startPos.Y
                    If lastSize.Width < minWidth Then
                        lastSize.Width = minWidth
                    End If
                    If lastSize.Height < minHeight Then
                        lastSize.Height = minHeight
                    End If
                    lastPoint.X = Me.Left
                    lastPoint.Y = Me.Top
                Case ResizeDirections.Bottom
                    lastSize.Width = Me.Width
                    lastSize.Height = currentMousePos.Y - startPos.Y
                    lastPoint.X = Me.Left
                    If lastSize.Height < minHeight Then
                        lastSize.Height = minHeight
                    End If
                    lastPoint.Y = Me.Top
                Case ResizeDirections.LeftBottom
                    ' Same left-edge rule as LeftTop; the top stays fixed and only the height is
                    ' clamped.
                    lastSize.Width = startPos.X - currentMousePos.X
                    lastSize.Height = currentMousePos.Y - startPos.Y
                    If lastSize.Width < minWidth Then
                        lastSize.Width = minWidth
                        lastPoint.X = CInt(Me.Left + Me.Width - minWidth)
                    Else
                        lastPoint.X = mouseX
                    End If
                    If lastSize.Height < minHeight Then
                        lastSize.Height = minHeight
                    End If
                    lastPoint.Y = Me.Top
                Case ResizeDirections.Left
                    lastSize.Width = startPos.X - currentMousePos.X
                    lastSize.Height = Me.Height
                    If lastSize.Width < minWidth Then
                        lastSize.Width = minWidth
                        lastPoint.X = CInt(Me.Left + Me.Width - minWidth)
                    Else
                        lastPoint.X = mouseX
                    End If
                    lastPoint.Y = Me.Top
            End Select
            ' HERE RESIZEING
            If Not lastSize.IsEmpty Then
                Me.Bounds = New Rectangle(lastPoint, lastSize)
            End If
        End If

    End Sub
    Private Sub MasterForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ResizepnlClient()
    End Sub

    ''' <summary>
    ''' Insets the client panel 4 px on the left, right and bottom, starting below the title.
    ''' Example: 400×300 form with TitleHeight 30 gives location (4,30) and size 392×266.
    ''' </summary>
    Private Sub ResizepnlClient()
        If Me.pnlClient IsNot Nothing Then
            Me.pnlClient.Bounds = New System.Drawing.Rectangle(New Point(4, TitleHeight), New Size(Me.Width - 8, Me.Height - 4 - TitleHeight))
        End If
    End Sub

    ''' <summary>
    ''' Runs the setup once only, guarded by bLoad, even if Load fires again; the button is created
    ''' before layout so a tablet TitleHeight is used.
    ''' </summary>
    Protected Overridable Sub MasterForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not bLoad Then
            CreateButtonClose()
            ResizepnlClient()
            bLoad = True
        End If

    End Sub

End Class
