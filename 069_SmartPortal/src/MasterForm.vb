''' <summary>
''' Gives a window its own title band, title buttons and resize grips. Paint draws the frame and
''' buttons, MouseDown picks a move or a resize, a timer polls the cursor while the left button
''' stays down, and MouseUp finishes the gesture or clicks a title button. A move only drags the
''' FormResize preview on each tick and moves the form to the preview's bounds on release, while a
''' resize writes the form's Bounds on every tick. The mouse handlers share userMoving,
''' userResizing, userResizeDirection and startPos, and do nothing until HandleCreated has set
''' doMousedown. When pnlRef is set, the form's Location is read as pnlRef client coordinates, so
''' screen positions are converted through that panel; Load lays out pnlClient and adds the close
''' button once.
''' </summary>
Public Class MasterForm
#Region "Declare"
    Protected DrawingItems As List(Of DrawingItem)
    ''' <summary>
    ''' Title buttons hit-tested by MouseDown, which leaves presses on them to MouseUp, and by
    ''' MouseUp, which clicks the first one under the cursor; the TitleHeight setter also refreshes
    ''' the font of every one-character button here.
    ''' </summary>
    Protected ListButtons As New List(Of ButtonItem)
    Public RectangleLimit As Rectangle
    ''' <summary>
    ''' Applied as Cursor.Clip by MouseMove only while non-empty; MouseUp sets both it and
    ''' Cursor.Clip back to Nothing unless the form is locked.
    ''' </summary>
    Private ClipRectangle As Rectangle
    ''' <summary>
    ''' False until HandleCreated; MouseDown, MouseMove, MouseUp and the double-click handler return
    ''' early while it is False, MouseUp only after clearing doShowContextMenu.
    ''' </summary>
    Private doMousedown As Boolean
    Public doButtonClose As Boolean
    ''' <summary>
    ''' Blocks moving, resizing and the double-click cancel, and makes MouseUp ignore the X button,
    ''' but MouseDown still activates a frmMainModule before checking it.
    ''' </summary>
    Public Locked As Boolean
    Public doMaximunSize As Boolean
    ''' <summary>
    ''' When True, a double-click cancels any move or resize in progress; the double-click handler
    ''' does nothing else.
    ''' </summary>
    Protected doMouseDoubleClick As Boolean
    ''' <summary>
    ''' Its size, read when the close button is built and when TitleHeight is set, sizes the title
    ''' button fonts.
    ''' </summary>
    Public titleFont As Font = New Font(objFontName, objFontSize, FontStyle.Bold)
    ''' <summary>
    ''' Thickness in pixels of the grip band along each edge: ContainResizePoint hit-tests with it
    ''' and ResizepnlClient insets pnlClient by it on the left, right and bottom.
    ''' </summary>
    Public GripSize As Integer

    ''' <summary>
    ''' Lower bounds tm_Tick clamps the resized width and height to; when a left or top edge reaches
    ''' the bound, the opposite edge is held in place.
    ''' </summary>
    Protected Friend minWidth As Single
    Protected Friend minHeight As Single

    Private _TitleHeight As Integer

    Private _FormColor As Color
    Private _FontColor As Color
    Private _BorderColor As Color

    ''' <summary>
    ''' Gates both ContainResizePoint and the resize branch of tm_Tick; when False, only moving by
    ''' the title band remains.
    ''' </summary>
    Protected Friend userResizable As Boolean
    Private userResizing As Boolean 'trong trạng thái resizing
    Private userResizeDirection As ResizeDirections 'Hướng Resize người dùng đang chọn
    Public userMoving As Boolean 'trong trạng thái Moving
    Private userMouseResizing As Boolean
    Private enabledCloseButton As Boolean
    Private currentMousePos As Point 'Vị trí chuột hiện tại
    Private startPos As Point 'Vị trí chuột ban đầu

    ''' <summary>
    ''' Lets the first tick of the form's life hide FormResize once.
    ''' </summary>
    Private frmInitialized As Boolean

    ''' <summary>
    ''' Size and location a resize tick computes for the form; lastPoint also holds the preview's
    ''' position during a move.
    ''' </summary>
    Public lastSize As Size
    Private lastPoint As Point 'vị trí cuối form
    Protected Friend startLeft, startTop As Single

    Private rectTitle As Rectangle
    Protected WithEvents pnlClient As System.Windows.Forms.Panel
    ''' <summary>
    ''' When set, the form sits inside this panel and its Bounds are client coordinates of it;
    ''' tm_Tick and MouseUp convert between those and screen coordinates through it.
    ''' </summary>
    Protected Friend pnlRef As System.Windows.Forms.Panel
    ''' <summary>
    ''' Scratch rectangle for turning the cursor's screen point into pnlRef client coordinates; only
    ''' its X and Y are read back.
    ''' </summary>
    Private PointMouseRect As Rectangle
    ''' <summary>
    ''' Polls the cursor during a drag; a move tick sets it to 1 ms, and MouseUp and the
    ''' double-click cancel put it back to 150 ms.
    ''' </summary>
    Private WithEvents tm As Timer
    ''' <summary>
    ''' Keeps the Load work from running a second time if Load is raised again.
    ''' </summary>
    Private bLoad As Boolean

    Friend CloseButton As ButtonItem

    Protected Event ClearSymbolOpenWith()
    Protected doShowContextMenu As Boolean
    Protected CanMouseDown As Boolean
    Private SizeButon As Integer

    ''' <summary>
    ''' Grip under the cursor, numbered clockwise from the top-left corner; None means the point is
    ''' inside the frame.
    ''' </summary>
    Private Enum ResizeDirections
        None = 0
        LeftTop = 1
        Top = 2
        RightTop = 3
        Right = 4
        RightBottom = 5
        Bottom = 6
        LeftBottom = 7
        Left = 8
    End Enum

#End Region

#Region "Properties"

    Public Property TitleHeight() As Integer
        Get
            Return _TitleHeight
        End Get
        Set(ByVal value As Integer)
            ' Rebuilds the font of each one-character button, such as the X close button, in Arial
            ' at titleFont's size while keeping its style; value itself does not size the font.
            ' Any exception is swallowed and Finally still stores the new height, which MouseDown
            ' uses as the title band's bottom and ResizepnlClient uses as pnlClient's top on the
            ' next layout.
            Try
                For Each btn As ButtonItem In ListButtons
                    If (btn.Text.Length = 1) Then
                        btn.FontOfText = New Font("Arial", titleFont.Size, btn.FontOfText.Style)
                    End If
                Next
            Catch ex As Exception
            Finally
                _TitleHeight = value
            End Try
        End Set
    End Property

    Public Property FormColor() As Color
        Get
            Return _FormColor
        End Get
        Set(ByVal value As Color)
            _FormColor = value
        End Set
    End Property

    Public Property FontColor() As Color
        Get
            Return _FontColor
        End Get
        Set(ByVal value As Color)
            _FontColor = value
        End Set
    End Property

    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal value As Color)
            _BorderColor = value
        End Set
    End Property

#End Region

#Region "Function"

    ''' <summary>
    ''' Maps a point in form client coordinates to a grip, sets userResizeDirection and the matching
    ''' sizing cursor, and returns whether the point is on a grip. With GripSize 5 on a 200x100
    ''' form, (2,2) is LeftTop, (100,2) is Top, (198,50) is Right, and (100,50) is None with the
    ''' default cursor restored.
    ''' </summary>
    Private Function ContainResizePoint(ByVal x As Single, ByVal y As Single) As Boolean
        ' Assumed True; only the interior branch and a non-resizable form return False.
        ContainResizePoint = True
        If (userResizable) Then
            userMouseResizing = True
            If (x < GripSize) AndAlso (y < GripSize) Then 'LeftTop
                userResizeDirection = ResizeDirections.LeftTop
                Cursor = Cursors.SizeNWSE
            ElseIf (x > GripSize) AndAlso (x < Width - GripSize) AndAlso (y < GripSize) Then 'Top
                userResizeDirection = ResizeDirections.Top
                Cursor = Cursors.SizeNS
            ElseIf (x > Width - GripSize) AndAlso (y < GripSize) Then 'RightTop
                userResizeDirection = ResizeDirections.RightTop
                Cursor = Cursors.SizeNESW
            ElseIf (x > Width - GripSize) AndAlso (y > GripSize) AndAlso (y < Height - GripSize) Then 'Right
                userResizeDirection = ResizeDirections.Right
                Cursor = Cursors.SizeWE
            ElseIf (x > Width - GripSize) AndAlso (y > Height - GripSize) Then 'RightBottom
                userResizeDirection = ResizeDirections.RightBottom
                Cursor = Cursors.SizeNWSE
            ElseIf (x > GripSize) AndAlso (x < Width - GripSize) AndAlso (y > Height - GripSize) Then 'Bottom
                userResizeDirection = ResizeDirections.Bottom
                Cursor = Cursors.SizeNS
            ElseIf (x < GripSize) AndAlso (y > Height - GripSize) Then 'LeftBottom
                userResizeDirection = ResizeDirections.LeftBottom
                Cursor = Cursors.SizeNESW
            ElseIf (x < GripSize) AndAlso (y > GripSize) AndAlso (y < Height - GripSize) Then 'Left
                userResizeDirection = ResizeDirections.Left
                Cursor = Cursors.SizeWE
            Else
                userResizeDirection = ResizeDirections.None
                Cursor = Cursors.Default
                ContainResizePoint = False
                userMouseResizing = False
            End If
        Else
            ' A non-resizable form leaves cursor and direction untouched, so MouseDown falls
            ' through to the title-band test.
            ContainResizePoint = False
        End If
    End Function

    Private Sub MasterForm_HandleCreated(sender As Object, e As EventArgs) Handles Me.HandleCreated
        ' Mouse handling starts once the window handle exists.
        doMousedown = True
    End Sub
#End Region

#Region "Button Close"
    ''' <summary>
    ''' Adds the X button to ListButtons when doButtonClose is set; Load calls it once. A title font
    ''' of 2 points or less makes the Font constructor throw, and the error goes to the log with no
    ''' button added.
    ''' </summary>
    Public Sub CreateButtonClose()
        Try
            If (doButtonClose) Then
                CloseButton = New ButtonItem
                With CloseButton
                    ' MouseUp recognises the close button by this text so it can refuse it on a
                    ' locked form.
                    .Text = "X"
                    .BackColor = Color.Black
                    .BorderColor = Color.DimGray
                    .FontOfText = New Font("Arial", titleFont.Size - 2)
                    .ForeColor = Color.White
                End With
                ListButtons.Add(CloseButton)
                AddHandler CloseButton.Click, AddressOf ClickClose
            End If
        Catch ex As Exception
            ' Each handler logs the declaring type, method signature, message and
            ' GetErrorLineNumber's result, and the exception goes no further.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form, reports Cancel as its DialogResult and re-registers hot keys against the
    ''' main application window's handle.
    ''' </summary>
    Private Sub ClickClose(ByVal sender As Object, ByVal e As EventArgs)
        Close()
        Me.DialogResult = DialogResult.Cancel
        RegisterHotKey(frmMainAppRef.Handle)
    End Sub
#End Region

#Region "Improve MasterForm"
    ''' <summary>
    ''' Acts only on a form hosted as a child (not TopLevel), unlocked and with its handle created.
    ''' With doMouseDoubleClick set, it cancels a move or resize: flags cleared, timer stopped and
    ''' reset to 150 ms, preview hidden, cursor restored; bounds already written by resize ticks
    ''' stay as they are.
    ''' </summary>
    Protected Overridable Sub MasterForm_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDoubleClick
        Try
            If (doMousedown) Then
                If (Locked) Then Exit Sub
                If (TopLevel) Then Exit Sub
            Else
                Exit Sub
            End If
            If (doMouseDoubleClick) Then
                userMoving = False
                userResizing = False  'Cancel Resize
                tm.Enabled = False
                tm.Interval = 150
                FormResize.Hide()     'Hide form FormResize
                Cursor = Cursors.Default
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "MouseEvent Handle"

    Private Sub MasterForm_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        ' Puts back the arrow that ContainResizePoint may have swapped for a sizing cursor.
        If Cursor <> Cursors.Default Then
            Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' A left press on a grip starts a resize, one on the title band a move; tm_Tick then follows
    ''' the cursor and MouseUp ends it. For a move startPos is the cursor; for a resize it is the
    ''' screen position of the edges opposite the grip, from which tm_Tick takes the new size.
    ''' </summary>
    Private Sub MasterForm_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        Try
            If (Not doMousedown) OrElse (e.Button <> MouseButtons.Left) Then Exit Sub
            For Each btn As ButtonItem In ListButtons
                ' A press on a title button starts no drag; MouseUp handles the click.
                If CBool(btn.Contains(e.X, e.Y)) Then Exit Sub
            Next
            ' A press on the title band or frame activates the module window as a click on its
            ' hosted control does (the control's Activated event calls Active), also when locked.
            If TypeOf Me Is frmMainModule Then CType(Me, frmMainModule).Active()
            If (Locked) Then Exit Sub
            ' Grips are tested before the title band, so where a grip overlaps the title band the
            ' press resizes.
            If ContainResizePoint(e.X, e.Y) Then
                Dim ptForm As Point = PointToScreen(Point.Empty)
                ' startPos holds the screen edge that stays fixed: with the form at screen X 300
                ' and width 200, a left-grip press gives 500 and tm_Tick takes the width as 500
                ' minus cursor X, while a right-grip press gives 300 and the width as cursor X
                ' minus 300.
                startPos.X = If(e.X < GripSize, ptForm.X + Width, ptForm.X)
                startPos.Y = If(e.Y < GripSize, ptForm.Y + Height, ptForm.Y)
                userResizing = True
            ElseIf (e.Y < TitleHeight) Then
                ' A move keeps the press point in screen coordinates; tm_Tick adds the cursor's
                ' travel from here to the form's origin.
                startPos = Cursor.Position
                ' The preview starts on the form, so a release before the first tick leaves it there.
                FormResize.Bounds = RectangleToScreen(New Rectangle(Point.Empty, Size))
                userMoving = True
            Else
                Exit Sub
            End If
            ' Polling starts only when a grip or the title band was hit.
            tm.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub MasterForm_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseMove
        Try
            If (Not doMousedown) OrElse (Locked) Then Exit Sub
            ' Sizing cursors follow the pointer only while hovering; during a drag the chosen
            ' direction and cursor stay fixed.
            If (userResizable) AndAlso (Not userResizing) AndAlso (Not userMoving) Then
                ContainResizePoint(e.X, e.Y)
            End If
            If (Not ClipRectangle.IsEmpty) Then Cursor.Clip = ClipRectangle
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub MasterForm_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseUp
        Try
            ' Cleared on every release, before any other check.
            doShowContextMenu = False
            If Not doMousedown Then Exit Sub
            If Not userMoving Then
                ' Every button pops back to Bump and its rectangle is repainted before the click
                ' test.
                For i As Integer = 0 To ListButtons.Count - 1
                    ListButtons(i).Style3D = Border3DStyle.Bump
                    Me.Invalidate(ListButtons(i).Rect)
                Next
                ' Only the first button under the pointer is clicked and the handler returns
                ' there, so a button click skips the move and resize finish below.
                For i As Integer = 0 To ListButtons.Count - 1
                    Dim btn As ButtonItem = ListButtons(i)
                    If CBool(btn.Contains(e.X, e.Y)) Then
                        If btn.Text = "X" AndAlso Locked Then  'Cancel close form when click locked form
                            Exit Sub
                        End If
                        If btn.isCheckbox Then  '' added if
                            ' Toggled before doClick so the click sees the new checked state.
                            btn.doChecked = Not btn.doChecked
                        End If
                        btn.doClick()
                        Exit Sub
                    End If
                Next
            End If

            ' A locked form also keeps its clip rectangle and preview state.
            If (Locked) Then Exit Sub
            If userMoving Then
                Cursor = Cursors.Default
                ' The preview carries the form's own size, so only its position changes. With
                ' pnlRef, the preview's screen rectangle is turned into panel client coordinates:
                ' a panel client origin at screen (100,50) and a preview at (400,300) give
                ' Location (300,250).
                Me.Size = FormResize.Size
                If pnlRef Is Nothing Then
                    Me.Location = New Point(FormResize.Left, FormResize.Top)
                Else
                    Me.Location = New Point(pnlRef.RectangleToClient(FormResize.Bounds).Left, pnlRef.RectangleToClient(FormResize.Bounds).Top) 'Chỉnh ngược lại.
                End If
                userResizing = False
                userMoving = False
                tm.Enabled = False
            ElseIf (userResizing) Then
                Cursor = Cursors.Default
                userResizing = False
                userMoving = False
                tm.Enabled = False
            End If
            ClipRectangle = Nothing
            Cursor.Clip = Nothing
            ' Undoes the 1 ms polling a move switched to.
            tm.Interval = 150
            Cursor = Cursors.Default
            If (FormResize.Visible) Then    'Auto Hide (bug)
                FormResize.Width -= 5       'Minus MinWidth
                FormResize.Height -= 5      'minus MinHeight

                FormResize.Hide()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub MasterForm_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' The frame is drawn first so the title buttons paint over it.
        DrawFormLayout(e.Graphics)
        DrawMasterButton(e.Graphics)
    End Sub

#End Region

#Region "Timer Tick"
    Private Sub tm_Tick(sender As Object, e As EventArgs) Handles tm.Tick
        Try
            ' Any state other than the left button alone stops polling and frees the cursor clip;
            ' userMoving and userResizing stay set until MouseUp or a double-click clears them.
            If (Control.MouseButtons <> Windows.Forms.MouseButtons.Left) Then
                tm.Stop()
                Cursor.Clip = Nothing
                Exit Sub
            End If
            currentMousePos = Cursor.Position
            ' The first tick of the form's life hides any preview left showing.
            If Not frmInitialized Then
                With FormResize
                    .Hide()
                End With
                frmInitialized = True
            End If
            ' The form stays put during a move; the preview sits at the form's screen origin plus
            ' the cursor's travel since the press. A form at screen (300,200), a press at
            ' (350,210) and the cursor at (370,260) put the preview at (320,250).
            If userMoving Then
                If Me.Cursor IsNot Cursors.NoMove2D Then
                    Me.Cursor = Cursors.NoMove2D
                End If

                Dim dblLeft, dblTop As Single

                If pnlRef Is Nothing Then
                    dblLeft = Me.Left
                    dblTop = Me.Top
                Else
                    ' Form Bounds are pnlRef client coordinates, so they are turned into screen
                    ' ones to match the cursor.
                    dblLeft = pnlRef.RectangleToScreen(Me.Bounds).Left
                    dblTop = pnlRef.RectangleToScreen(Me.Bounds).Top
                End If

                lastPoint.X = CInt(dblLeft + currentMousePos.X - startPos.X)
                lastPoint.Y = CInt(dblTop + currentMousePos.Y - startPos.Y)
                With FormResize
                    .Bounds = New Rectangle(lastPoint, Me.Size)
                End With
                If Not FormResize.Visible Then
                    FormResize.Show()
                End If
                ' Fast polling keeps the preview with the pointer; MouseUp restores 150 ms.
                tm.Interval = 1
                Exit Sub
            ElseIf (userResizing) AndAlso (userResizable) Then
                Dim dblLeft, dblTop, dblLeftClient, dblTopClient As Single

                ' A top-level form takes the cursor's screen point as its new left or top edge; a
                ' hosted one converts it into pnlRef client coordinates first.
                If pnlRef Is Nothing Then
                    dblLeft = currentMousePos.X
                    dblTop = currentMousePos.Y
                    dblLeftClient = currentMousePos.X
                    dblTopClient = currentMousePos.Y
                Else
                    PointMouseRect.X = currentMousePos.X
                    PointMouseRect.Y = currentMousePos.Y
                    PointMouseRect.Width = Me.Width
                    PointMouseRect.Height = Me.Height
                    dblLeftClient = pnlRef.RectangleToClient(PointMouseRect).X
                    dblTopClient = pnlRef.RectangleToClient(PointMouseRect).Y
                End If

                ' Each direction changes only its own edges: the size is the distance from the
                ' fixed edge in startPos to the cursor, and a size under the minimum is clamped.
                ' For a left or top edge the location also follows the cursor, and when clamped it
                ' is set so the right or bottom edge stays: Left 100, width 200 and minWidth 80
                ' give X 220 and width 80.
                Select Case userResizeDirection
                    Case ResizeDirections.LeftTop
                        'Với góc trên-trái, hướng thay đổi là hướng trái, trên
                        lastSize.Width = startPos.X - currentMousePos.X
                        lastSize.Height = startPos.Y - currentMousePos.Y
                        If (lastSize.Width < minWidth) Then
                            lastPoint.X = CInt(Me.Left + Me.Width - minWidth)
                            lastSize.Width = CInt(minWidth)
                        Else
                            lastPoint.X = CInt(dblLeftClient)
                        End If
                        If (lastSize.Height < minHeight) Then
                            lastPoint.Y = CInt(Me.Top + Me.Height - minHeight)
                            lastSize.Height = CInt(minHeight)
                        Else
                            lastPoint.Y = CInt(dblTopClient)
                        End If
                    Case ResizeDirections.Top
                        'Với bên trên, hướng thay đổi là hướng trên
                        lastSize.Width = Me.Width
                        lastSize.Height = startPos.Y - currentMousePos.Y
                        ' Dragging the top edge keeps the width and the left edge unchanged.
                        lastPoint.X = Me.Left
                        If (lastSize.Height < minHeight) Then
                            lastPoint.Y = CInt(Me.Top + Me.Height - minHeight)
                            lastSize.Height = CInt(minHeight)
                        Else
                            lastPoint.Y = CInt(dblTopClient)
                        End If
                    Case ResizeDirections.RightTop
                        'Với góc trên-phải, hướng thay đổi là hướng đỉnh, hướng phải
                        lastSize.Width = currentMousePos.X - startPos.X
                        lastSize.Height = startPos.Y - currentMousePos.Y
                        'Kiểm tra bề rộng
                        If (lastSize.Width < minWidth) Then
                            lastSize.Width = CInt(minWidth)
                        End If
                        ' A right-side grip keeps the left edge where it is.
                        lastPoint.X = Me.Left

                        'Kiểm tra chiều cao
                        If (lastSize.Height < minHeight) Then
                            lastPoint.Y = CInt(Me.Top + Me.Height - minHeight)
                            lastSize.Height = CInt(minHeight)
                        Else
                            lastPoint.Y = CInt(dblTopClient)
                        End If
                    Case ResizeDirections.Right
                        'Với hướng phải, hướng thay đổi là hướng phải
                        lastSize.Width = currentMousePos.X - startPos.X
                        lastSize.Height = Me.Height
                        'Kiểm tra bề rộng
                        If (lastSize.Width < minWidth) Then
                            lastSize.Width = CInt(minWidth)
                        End If
                        lastPoint.X = Me.Left
                        lastPoint.Y = Me.Top
                    Case ResizeDirections.RightBottom
                        'Với góc dưới-phải, hướng thay đổi là hướng đỉnh, hướng phải
                        lastSize.Width = currentMousePos.X - startPos.X
                        lastSize.Height = currentMousePos.Y - startPos.Y
                        'Kiểm tra bề rộng
                        If (lastSize.Width < minWidth) Then
                            lastSize.Width = CInt(minWidth)
                        End If
                        'Kiểm tra chiều cao
                        If (lastSize.Height < minHeight) Then
                            lastSize.Height = CInt(minHeight)
                        End If
                        lastPoint.X = Me.Left
                        lastPoint.Y = Me.Top
                    Case ResizeDirections.Bottom
                        'Với hướng nằm dưới, hướng thay đổi chiều dài là hướng đáy
                        lastSize.Width = Me.Width
                        lastSize.Height = currentMousePos.Y - startPos.Y
                        lastPoint.X = Me.Left
                        'Kiểm tra chiều cao
                        If (lastSize.Height < minHeight) Then
                            lastSize.Height = CInt(minHeight)
                        End If
                        lastPoint.Y = Me.Top

                    Case ResizeDirections.LeftBottom
                        'Với hướng bên dưới-bên trái, hướng thay đổi là hướng đáy, hướng trái
                        lastSize.Width = startPos.X - currentMousePos.X
                        lastSize.Height = currentMousePos.Y - startPos.Y
                        'Kiểm tra bề rộng
                        If (lastSize.Width < minWidth) Then
                            lastSize.Width = CInt(minWidth)
                            lastPoint.X = CInt(Me.Left + Me.Width - minWidth)
                        Else
                            lastPoint.X = CInt(dblLeftClient)
                        End If
                        'Kiểm tra chiều cao
                        If (lastSize.Height < minHeight) Then
                            lastSize.Height = CInt(minHeight)
                        End If
                        lastPoint.Y = Me.Top

                    Case ResizeDirections.Left
                        'Với hướng bên trái, hướng thay đổi chiều rộng là hướng phải.
                        lastSize.Width = startPos.X - currentMousePos.X
                        lastSize.Height = Me.Height
                        'Kiểm tra bề rộng
                        If (lastSize.Width < minWidth) Then
                            lastSize.Width = CInt(minWidth)
                            lastPoint.X = CInt(Me.Left + Me.Width - minWidth)
                        Else
                            lastPoint.X = CInt(dblLeftClient)
                        End If
                        lastPoint.Y = Me.Top
                End Select
                ' Bounds change only for a non-zero size and a location with both X and Y above 0;
                ' otherwise the form keeps its last bounds for this tick.
                If Not lastSize.IsEmpty Then
                    If lastPoint.X > 0 AndAlso lastPoint.Y > 0 Then
                        Me.Bounds = New Rectangle(lastPoint, lastSize)  'Change size of Form
                    End If
                End If
                ' A cursor already back to Default, as MouseLeave leaves it, stops polling
                ' mid-resize.
                If Me.Cursor = Cursors.Default Then
                    tm.Stop()
                End If
                Exit Sub
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "Resize"
    Private Sub MasterForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Keeps pnlClient fitted each time the size changes, including on every resize tick.
        ResizepnlClient()
    End Sub

    Public Overridable Sub ResizepnlClient()
        Try
            If (Me.pnlClient IsNot Nothing) Then
                ' pnlClient fills the form inside the side and bottom grips and below the title
                ' band: a 300x200 form with GripSize 4 and TitleHeight 24 gives a panel at (4,24)
                ' of 292x172.
                Me.pnlClient.Bounds = New Rectangle(New Point(GripSize, TitleHeight), New Size(Me.Width - GripSize * 2, Me.Height - GripSize - TitleHeight))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' bLoad makes the layout and close-button creation happen once; pnlClient is laid out before
    ''' the button is added.
    ''' </summary>
    Protected Overridable Sub MasterForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            If Not bLoad Then
                ResizepnlClient()
                CreateButtonClose()
                bLoad = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
