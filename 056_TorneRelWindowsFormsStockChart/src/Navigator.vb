' Draws a horizontal navigator strip for a stock chart on a PictureBox and turns mouse input on it
' into changes of the chart's visible record range. OnPaint lays out two square arrow buttons at
' the ends and a thumb between them whose position and width follow FirstVisibleRecord and
' LastVisibleRecord against RecordCount. It also stores every hit rectangle and the
' pixels-per-record scale, which the mouse handlers then read. OnMouseDown picks a drag or button
' state from those rectangles, OnMouseMove converts pixel movement into record steps written to
' AxStockChart, and OnMouseUp or leaving the box returns to idle. Range changes are announced
' through events such as Refresh rather than redrawn here.
Option Explicit On
Imports System.Drawing
Imports System.Linq

Public Class Navigator

#Region "Define On Navigator"
    ''' <summary>
    ''' States of the press in progress. ScrollRight belongs to the left arrow button and ScrollLeft
    ''' to the right one; ScrollMove is a drag of the whole thumb, and ScrollMoveLeft and
    ''' ScrollMoveRight are drags of the thumb's left or right grip. OnPaint reads ScrollRight and
    ''' ScrollLeft to draw the matching button pushed, so the pairing must stay consistent.
    ''' </summary>
    Public Enum ScrollStates
        Idle
        ScrollRight ' Right Scroll ? on <|> (Left)
        ScrollLeft 'Left Scroll ? on   (Right) <|> 
        ScrollMove
        ScrollMoveLeft
        ScrollMoveRight
    End Enum
    ''' <summary>
    ''' OnMouseMove treats a drag as active only while the state is MouseDown.
    ''' </summary>
    Public Enum MouseStates
        Idle
        MouseDown
        MouseMove
    End Enum
    ''' <summary>
    ''' Hit rectangles of the two arrow buttons, rebuilt on each OnPaint. OnMouseDown tests against
    ''' whatever the last paint stored.
    ''' </summary>
    Private _RectButtonLeft As Rectangle = New Rectangle()
    Private _RectButtonRight As Rectangle = New Rectangle()
    ''' <summary>
    ''' Declared WithEvents, so assigning PictureBoxRef attaches the double-click and mouse-leave
    ''' handlers below to the new box and detaches them from the old one.
    ''' </summary>
    Private WithEvents _PictureBoxRef As PictureBox = Nothing
    ''' <summary>
    ''' Used for setting the cursor and for reading record dates in OnPaint.
    ''' </summary>
    Private MainChart As StockChart = Nothing
    Private RectMenu As New System.Collections.Generic.List(Of Rectangle)
    Private fontDefault As Font = New Font("Arial", 10, FontStyle.Regular)
    Private currentMenuIndex As Byte = 0
    Private Menu() As String = {"X-Scale"}
    ''' <summary>
    ''' Chart whose visible record range this navigator reads and writes. It must be assigned before
    ''' OnPaint or any mouse handler runs, since they dereference it without a check.
    ''' </summary>
    Public AxStockChart As AxSTOCKCHARTXLib.AxStockChartX
    Private fontString As Font = New Font("Arial", 10, FontStyle.Bold)
    Public ImageListIcon As ImageList = Nothing
    Private _BgColor As Color
    Private brushDefault As SolidBrush = New SolidBrush(Color.Gray)
    Public XScalePosition As Integer = 0
    ''' <summary>
    ''' Set by OnMouseDown and cleared by OnMouseUp and mouse leave. It drives DoScroll, the drag
    ''' logic in OnMouseMove, and the pushed and colour states in OnPaint.
    ''' </summary>
    Private ScrollState As ScrollStates = ScrollStates.Idle
    Private MouseState As MouseStates = MouseStates.Idle


    ''' <summary>
    ''' Fill colour for the whole strip, painted first in OnPaint.
    ''' </summary>
    Property BgColor As Color
        Get
            Return _BgColor
        End Get
        Set(value As Color)
            _BgColor = value
        End Set
    End Property

    Property PictureBoxRef As PictureBox
        Get
            Return _PictureBoxRef
        End Get
        Set(ByVal value As PictureBox)
            _PictureBoxRef = value
        End Set
    End Property
    ''' <summary>
    ''' Thumb rectangle and its two grip rectangles, set by OnPaint. The grips lie inside the
    ''' thumb's bounds, which is why OnMouseDown and the hover code test them before the thumb.
    ''' </summary>
    Property RectButtonScroll As Rectangle
    Property RectButtonMoveLeft As Rectangle
    Property RectButtonMoveRight As Rectangle

    Property RectButtonLeft As Rectangle
        Get
            Return _RectButtonLeft
        End Get
        Set(ByVal value As Rectangle)
            _RectButtonLeft = value
        End Set
    End Property

    Property RectButtonRight As Rectangle
        Get
            Return _RectButtonRight
        End Get
        Set(ByVal value As Rectangle)
            _RectButtonRight = value
        End Set
    End Property


#End Region

    ''' <summary>
    ''' OnScrollLeft and OnScrollRight come from the right and left arrow buttons, and the three
    ''' OnScrollMoving events from starting a thumb or grip drag. OnScrollStopMoving comes from
    ''' mouse up or leave, and Refresh is raised after the visible range was written.
    ''' </summary>
    Public Event OnScrollLeft()
    Public Event OnScrollRight()
    Public Event OnScrollMoving()
    Public Event OnScrollMovingRight()
    Public Event OnScrollMovingLeft()
    Public Event OnScrollStopMoving()
    Public Event Refresh()

    ''' <summary>
    ''' Record span, LastVisibleRecord minus FirstVisibleRecord, captured at each drag start.
    ''' Whole-thumb moves to the right rebuild FirstVisibleRecord from it, so the span stays as wide
    ''' as when the drag began.
    ''' </summary>
    Private fixBugDiff As Integer = 0

    ''' <summary>
    ''' Only stores the chart; AxStockChart and PictureBoxRef are assigned separately.
    ''' </summary>
    Sub New(_MainChart As StockChart)
        Try
            MainChart = _MainChart
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Blocks a nested OnMouseMove while one is still applying a step. The Finally in OnMouseMove
    ''' clears it on every exit, so it never stays set between calls.
    ''' </summary>
    Dim doCal As Boolean = False
    ''' <summary>
    ''' Raises the arrow-button event again for the button still held, so repeated calls keep
    ''' scrolling. Idle and drag states raise nothing, and each call raises at most one event.
    ''' </summary>
    Sub DoScroll()
        Try
            Select Case ScrollState
                Case ScrollStates.Idle
                    Return
                Case ScrollStates.ScrollLeft

                    RaiseEvent OnScrollLeft()
                    Return

                Case ScrollStates.ScrollRight


                    RaiseEvent OnScrollRight()

            End Select
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The tests run grips first, then the thumb, then the arrow buttons, because the grips sit
    ''' inside the thumb rectangle. A press outside all of them only sets MouseDown and leaves
    ''' ScrollState as it was. Drags store the press X in LockX as the anchor for OnMouseMove.
    ''' </summary>
    Public Sub OnMouseDown(e As MouseEventArgs)
        Try

            MouseState = MouseStates.MouseDown

            If RectButtonMoveLeft.Contains(e.X, e.Y) Then
                ScrollState = ScrollStates.ScrollMoveLeft
                LockX = e.X
                fixBugDiff = 0
                fixBugDiff = AxStockChart.LastVisibleRecord - AxStockChart.FirstVisibleRecord
                RaiseEvent OnScrollMovingLeft()
            ElseIf RectButtonMoveRight.Contains(e.X, e.Y) Then
                ScrollState = ScrollStates.ScrollMoveRight
                LockX = e.X
                fixBugDiff = 0
                fixBugDiff = AxStockChart.LastVisibleRecord - AxStockChart.FirstVisibleRecord
                RaiseEvent OnScrollMovingRight()
            ElseIf RectButtonScroll.Contains(e.X, e.Y) Then
                ScrollState = ScrollStates.ScrollMove
                LockX = e.X
                fixBugDiff = 0
                fixBugDiff = AxStockChart.LastVisibleRecord - AxStockChart.FirstVisibleRecord
                RaiseEvent OnScrollMoving()
            ElseIf RectButtonLeft.Contains(e.X, e.Y) Then
                ' The left arrow maps to ScrollRight and raises OnScrollRight at once; DoScroll
                ' repeats the same event while the state lasts.
                ScrollState = ScrollStates.ScrollRight
                RaiseEvent OnScrollRight()
            ElseIf RectButtonRight.Contains(e.X, e.Y) Then
                ScrollState = ScrollStates.ScrollLeft
                RaiseEvent OnScrollLeft()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' These flags make each edge clamp run at most once. The left clamp runs only while doShiftLeft
    ''' is False, which only the initial state or an ordinary leftward step leaves it; the right
    ''' clamp mirrors this. Further moves into the same edge do nothing. Mouse down does not reset
    ''' them, so they carry over between drags.
    ''' </summary>
    Dim doShiftLeft As Boolean = False
    Dim doShiftRight As Boolean = False
    ''' <summary>
    ''' Pixel X at which the last applied step ended; each move measures its distance from here.
    ''' Paths that return early leave it unchanged, so the distance keeps growing until a step is
    ''' applied.
    ''' </summary>
    Dim LockX As Double = 0
    ''' <summary>
    ''' While a thumb or grip drag is active, turns the horizontal distance from LockX into a whole
    ''' number of records and moves one or both ends of the visible range by that many. Otherwise it
    ''' only sets the cursor for what is under the pointer. The pixels-per-record scale comes from
    ''' the last OnPaint, so steps follow the thumb as last drawn.
    ''' </summary>
    Public Sub OnMouseMove(e As MouseEventArgs)
        Try


            ' Only a press that started on the thumb or a grip drags; arrow-button presses fall
            ' through to the cursor update.
            If MouseState = MouseStates.MouseDown Then
                If ScrollState = ScrollStates.ScrollMove OrElse ScrollState = ScrollStates.ScrollMoveLeft OrElse ScrollState = ScrollStates.ScrollMoveRight Then
                    ' A nested call returns at once while doCal is set.
                    If doCal = False Then
                        doCal = True

                        Dim mouseX As Integer
                        Dim Diff As Double = 0
                        Dim isInc As Boolean = False

                        mouseX = e.X
                        ' Equal positions count as a leftward move of zero pixels.
                        If LockX >= mouseX Then
                            isInc = False
                            Diff = LockX - mouseX
                        ElseIf LockX < mouseX Then
                            isInc = True
                            Diff = mouseX - LockX
                        Else
                            doCal = False
                            Return
                        End If

                        Dim recDiff As Integer = 0
                        ' Assigning the Double to an Integer rounds to the nearest whole record,
                        ' ties to even. At 2.5 pixels per record a 7-pixel move gives 2.8, so 3
                        ' records, and a 1-pixel move gives 0.4, so 0 records. Because LockX then
                        ' moves to the pointer, a move shorter than half a record is dropped
                        ' rather than carried forward.
                        recDiff = Diff / sizeScopePerOne

                        If Not isInc Then
                            ' Left edge: the step would take FirstVisibleRecord to zero or below.
                            ' A right-grip drag is excluded here and shrinks through the ordinary
                            ' path instead.
                            If AxStockChart.FirstVisibleRecord - recDiff <= 0 AndAlso Not ScrollState = ScrollStates.ScrollMoveRight Then
                                doCal = False
                                doShiftRight = True
                                Dim RecSpan As Integer = AxStockChart.LastVisibleRecord - AxStockChart.FirstVisibleRecord
                                If doShiftLeft = False Then
                                    If ScrollState = ScrollStates.ScrollMoveRight Then
                                        If AxStockChart.LastVisibleRecord - RecSpan - 1 <= AxStockChart.FirstVisibleRecord Then
                                            Return
                                        Else
                                            AxStockChart.LastVisibleRecord = AxStockChart.LastVisibleRecord - RecSpan
                                        End If
                                    Else
                                        ' Pins the range start to record 1. For a whole-thumb drag
                                        ' LastVisibleRecord follows so the span is kept: First 3
                                        ' and Last 42 (span 39) become 1 to 40. A left-grip drag
                                        ' keeps LastVisibleRecord and so widens the range.
                                        AxStockChart.FirstVisibleRecord = 1
                                        If ScrollState = ScrollStates.ScrollMove Then
                                            AxStockChart.LastVisibleRecord = RecSpan + 1
                                        End If
                                    End If

                                    RaiseEvent Refresh()
                                    doShiftLeft = True
                                End If
                                Return
                            Else
                                doShiftRight = True
                                doShiftLeft = False
                                ' Works out to recDiff.
                                Dim NewBLock As Integer = AxStockChart.FirstVisibleRecord - (AxStockChart.FirstVisibleRecord - recDiff)

                                If ScrollState = ScrollStates.ScrollMoveRight Then
                                    ' Dragging the right grip left shrinks the range from the end,
                                    ' but refuses any step that would leave LastVisibleRecord no
                                    ' more than one above FirstVisibleRecord. With First 10 and
                                    ' Last 14, a 3-record step gives 14 - 3 - 1 = 10, which is not
                                    ' above 10, so nothing changes.
                                    If AxStockChart.LastVisibleRecord - NewBLock - 1 <= AxStockChart.FirstVisibleRecord Then
                                        Return
                                    Else
                                        AxStockChart.LastVisibleRecord = AxStockChart.LastVisibleRecord - NewBLock
                                    End If
                                Else
                                    ' The left grip widens the range by moving only its start; a
                                    ' whole-thumb drag shifts both ends by the same amount.
                                    AxStockChart.FirstVisibleRecord = AxStockChart.FirstVisibleRecord - NewBLock
                                    If ScrollState = ScrollStates.ScrollMove Then
                                        AxStockChart.LastVisibleRecord = AxStockChart.LastVisibleRecord - NewBLock
                                    End If
                                End If

                                RaiseEvent Refresh()
                            End If
                        ElseIf isInc Then

                            ' Right edge: the step would move LastVisibleRecord past RecordCount.
                            ' With RecordCount 200, Last 198 and a 3-record step, 198 - 1 + 3 =
                            ' 200 trips it. Left-grip drags are excluded and go through the
                            ' ordinary path.
                            If AxStockChart.LastVisibleRecord - 1 + recDiff >= AxStockChart.RecordCount AndAlso Not ScrollState = ScrollStates.ScrollMoveLeft Then

                                doShiftLeft = True
                                Dim RecSpan As Integer = AxStockChart.LastVisibleRecord - AxStockChart.FirstVisibleRecord
                                If doShiftRight = False Then
                                    If ScrollState = ScrollStates.ScrollMoveLeft Then
                                        AxStockChart.FirstVisibleRecord = AxStockChart.FirstVisibleRecord + fixBugDiff
                                    Else
                                        ' Pins the end to RecordCount. A whole-thumb drag rebuilds
                                        ' the start from the span captured at mouse down, so with
                                        ' RecordCount 200 and span 40 the range becomes 160 to
                                        ' 200.
                                        AxStockChart.LastVisibleRecord = AxStockChart.RecordCount
                                        If ScrollState = ScrollStates.ScrollMove Then
                                            AxStockChart.FirstVisibleRecord = AxStockChart.RecordCount - fixBugDiff
                                        End If
                                    End If

                                    RaiseEvent Refresh()
                                    doShiftRight = True
                                End If
                                doCal = False
                                Return
                            Else
                                doShiftRight = False
                                doShiftLeft = True
                                Dim NewBLock As Integer = 0

                                ' Works out to recDiff.
                                NewBLock = AxStockChart.LastVisibleRecord + recDiff - AxStockChart.LastVisibleRecord

                                If ScrollState = ScrollStates.ScrollMoveLeft Then
                                    ' Dragging the left grip right shrinks from the start,
                                    ' refusing a step that would leave FirstVisibleRecord within
                                    ' one of LastVisibleRecord, mirroring the right-grip check.
                                    If AxStockChart.FirstVisibleRecord + NewBLock + 1 >= AxStockChart.LastVisibleRecord Then
                                        Return
                                    End If
                                    AxStockChart.FirstVisibleRecord = AxStockChart.FirstVisibleRecord + NewBLock
                                Else
                                    ' A whole-thumb drag rebuilds FirstVisibleRecord as the new
                                    ' end minus the span captured at mouse down, rather than
                                    ' adding the step to it, so the width cannot drift. If the
                                    ' start is already negative it is set to 1 instead.
                                    AxStockChart.LastVisibleRecord = AxStockChart.LastVisibleRecord + NewBLock
                                    If ScrollState = ScrollStates.ScrollMove Then
                                        If AxStockChart.FirstVisibleRecord < 0 Then
                                            AxStockChart.FirstVisibleRecord = 1
                                        Else
                                            AxStockChart.FirstVisibleRecord = AxStockChart.LastVisibleRecord - fixBugDiff
                                        End If
                                    End If

                                End If

                                RaiseEvent Refresh()


                            End If
                        End If

                        ' Only ordinary steps reach this point, including zero-record ones, so the
                        ' next move is measured from here.
                        LockX = mouseX

                        Return
                    Else
                        Return
                    End If
                End If
            End If


            ' Hover feedback when no drag is under way: a split cursor over either grip, a hand
            ' over the rest of the thumb.
            If RectButtonMoveLeft.Contains(e.X, e.Y) Then
                MainChart.Cursor = Cursors.VSplit
            ElseIf RectButtonMoveRight.Contains(e.X, e.Y) Then
                MainChart.Cursor = Cursors.VSplit
            ElseIf RectButtonScroll.Contains(e.X, e.Y) Then
                MainChart.Cursor = Cursors.Hand
            Else
                MainChart.Cursor = Cursors.Default
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        Finally
            doCal = False
        End Try
    End Sub
    ''' <summary>
    ''' Range saved by the last double-click that expanded to the full range. Zero in both means
    ''' nothing has been saved yet.
    ''' </summary>
    Dim LastDoubleClick As Integer = 0
    Dim FirstDoubleClick As Integer = 0
    ''' <summary>
    ''' Double-clicking the thumb toggles between the full range and the range it replaced. Any
    ''' partial view is saved and widened to records 1 to RecordCount, and a full view goes back to
    ''' the saved range if one exists. Refresh is raised in both cases, even when nothing changed.
    ''' </summary>
    Private Sub _PictureBoxRef_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles _PictureBoxRef.MouseDoubleClick
        Try
            If RectButtonScroll.Contains(e.X, e.Y) Then
                If AxStockChart.FirstVisibleRecord <> 1 OrElse AxStockChart.LastVisibleRecord <> AxStockChart.RecordCount Then
                    FirstDoubleClick = AxStockChart.FirstVisibleRecord
                    LastDoubleClick = AxStockChart.LastVisibleRecord
                    AxStockChart.FirstVisibleRecord = 1
                    AxStockChart.LastVisibleRecord = AxStockChart.RecordCount
                Else
                    If FirstDoubleClick <> 0 AndAlso LastDoubleClick <> 0 Then
                        AxStockChart.FirstVisibleRecord = FirstDoubleClick
                        AxStockChart.LastVisibleRecord = LastDoubleClick
                    End If
                End If
                RaiseEvent Refresh()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Leaving the box ends any press the same way OnMouseUp does, so a drag or arrow press does
    ''' not resume when the pointer returns.
    ''' </summary>
    Private Sub _PictureBoxRef_MouseLeave(sender As Object, e As EventArgs) Handles _PictureBoxRef.MouseLeave
        Try
            MouseState = MouseStates.Idle
            ScrollState = ScrollStates.Idle
            RaiseEvent OnScrollStopMoving()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub
    Private Sub _PictureBoxRef_MouseMove(sender As Object, e As MouseEventArgs) Handles _PictureBoxRef.MouseMove
        Try
            If MouseState = MouseStates.MouseDown Then
                If ScrollState = ScrollStates.ScrollMove Then

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Ends any press; the edge-clamp flags and LockX are left as they are.
    ''' </summary>
    Public Sub OnMouseUp(e As MouseEventArgs)
        Try
            MouseState = MouseStates.Idle
            ScrollState = ScrollStates.Idle
            RaiseEvent OnScrollStopMoving()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Thumb start and end offsets in pixels within the track, from the last OnPaint.
    ''' </summary>
    Dim xPoint As Double = 0
    Dim yPoint As Double = 0
    ''' <summary>
    ''' Pixels per record, computed in OnPaint and divided into drag distances by OnMouseMove. It
    ''' starts at zero and keeps its previous value while RecordCount is zero.
    ''' </summary>
    Dim sizeScopePerOne As Double = 0
    ''' <summary>
    ''' Width in pixels of each grip at the ends of the thumb.
    ''' </summary>
    Public sizeClip As Integer = 5

    ''' <summary>
    ''' Paints the strip and, as a side effect, recomputes every hit rectangle and the scale used by
    ''' the mouse handlers, so input between paints is judged against the last layout. While the
    ''' chart has no records, only the background and arrow buttons are drawn.
    ''' </summary>
    Public Sub OnPaint(ByVal gDC As Graphics)
        Dim fontDate As Font
        Try


            If PictureBoxRef Is Nothing Then
                Return
            End If

            ' Arrow buttons are square, as wide as the strip is high.
            Dim ScrollButtonWidth As Integer = PictureBoxRef.Height
            Dim ScrollButtonHeight As Integer = PictureBoxRef.Height

            Using bgBrush As SolidBrush = New SolidBrush(BgColor)
                gDC.FillRectangle(bgBrush, New Rectangle(0, 0, PictureBoxRef.Width, PictureBoxRef.Height))
            End Using

            RectButtonLeft = New Rectangle(0, 0, ScrollButtonWidth, ScrollButtonHeight)
            RectButtonRight = New Rectangle(PictureBoxRef.Width - ScrollButtonWidth, 0, ScrollButtonWidth, ScrollButtonHeight)

            If ScrollState = ScrollStates.ScrollRight Then
                ControlPaint.DrawScrollButton(gDC, RectButtonLeft, ScrollButton.Left, ButtonState.Pushed)
            Else
                ControlPaint.DrawScrollButton(gDC, RectButtonLeft, ScrollButton.Left, ButtonState.Flat)
            End If

            If ScrollState = ScrollStates.ScrollLeft Then
                ControlPaint.DrawScrollButton(gDC, RectButtonRight, ScrollButton.Right, ButtonState.Pushed)
            Else
                ControlPaint.DrawScrollButton(gDC, RectButtonRight, ScrollButton.Right, ButtonState.Flat)
            End If

            ' Draw Scroll Box
            Dim scopeOfScroll As Double = PictureBoxRef.Width - (PictureBoxRef.Height * 3)
            ' The track is the strip width minus three heights: two for the arrow buttons and one
            ' that the thumb width adds as a minimum. A 400 by 20 strip gives 340 pixels.
            Dim RecordCount As Double
            If AxStockChart.RecordCount = 0 Then
            Else
                ' When the view runs past the data the scale uses LastVisibleRecord as the total,
                ' and a negative FirstVisibleRecord reduces the total by that amount.
                If AxStockChart.LastVisibleRecord > AxStockChart.RecordCount Then
                    RecordCount = AxStockChart.RecordCount + (AxStockChart.LastVisibleRecord - AxStockChart.RecordCount)
                ElseIf AxStockChart.FirstVisibleRecord < 0 Then
                    RecordCount = AxStockChart.RecordCount + AxStockChart.FirstVisibleRecord
                Else
                    RecordCount = AxStockChart.RecordCount
                End If

                ' With the 340-pixel track and 170 records this is 2 pixels per record. Records 51
                ' to 100 then give xPoint 101 and yPoint 199, so the thumb starts at x 120 and is
                ' 118 pixels wide.
                sizeScopePerOne = scopeOfScroll / RecordCount
                xPoint = (sizeScopePerOne * AxStockChart.FirstVisibleRecord) - 1
                yPoint = (sizeScopePerOne * AxStockChart.LastVisibleRecord) - 1

                ' A range starting at record 1 is pinned to offset 0, flush against the left
                ' button.
                If xPoint < 1 OrElse AxStockChart.FirstVisibleRecord = 1 Then
                    xPoint = 0
                End If

                If yPoint >= scopeOfScroll Then
                    yPoint = yPoint - 1
                End If

                ' X starts one height in, after the left button. With the 400 by 20 strip, records
                ' 1 to 170 give x 19 and width 359, ending at 378, just before the right button at
                ' 380.
                RectButtonScroll = New Rectangle(CType(PictureBoxRef.Height + xPoint - 1, Integer), 0, CType(yPoint - xPoint + PictureBoxRef.Height, Integer), PictureBoxRef.Height - 1)
                ' Dark gray at rest, light green while any press or drag is active.
                If ScrollState = ScrollStates.Idle Then
                    Using bgSubBox As New SolidBrush(Color.DarkGray)
                        gDC.FillRectangle(bgSubBox, RectButtonScroll)
                    End Using
                Else
                    Using bgSubBox As New SolidBrush(Color.LightGreen)
                        gDC.FillRectangle(bgSubBox, RectButtonScroll)
                    End Using
                End If

                gDC.DrawRectangle(Pens.AliceBlue, RectButtonScroll)

                Using bgMoveBox As New SolidBrush(Color.DimGray)
                    gDC.FillRectangle(bgMoveBox, New Rectangle(RectButtonScroll.Left, 0, sizeClip, PictureBoxRef.Height))
                    gDC.FillRectangle(bgMoveBox, New Rectangle(RectButtonScroll.Right - sizeClip, 0, sizeClip, PictureBoxRef.Height))
                End Using

                ' Grip hit rectangles match the painted grips but are one pixel shorter, and both
                ' lie inside the thumb rectangle.
                RectButtonMoveLeft = New Rectangle(RectButtonScroll.Left, 0, sizeClip, PictureBoxRef.Height - 1)
                RectButtonMoveRight = New Rectangle(RectButtonScroll.Right - sizeClip, 0, sizeClip, PictureBoxRef.Height - 1)

                gDC.DrawRectangle(Pens.LightGray, RectButtonMoveLeft)
                gDC.DrawRectangle(Pens.LightGray, RectButtonMoveRight)

                ' Print Date Depend Pos
                If ScrollState <> ScrollStates.Idle Then
                    ' Records are 1-based while the first field's items are 0-based, hence the
                    ' minus one. The labels show only during a press or drag.
                    Dim StartPosAxis As String = MainChart.ActiveChart.Data(0).GetRecordSet.Fields(0).Items(AxStockChart.FirstVisibleRecord - 1)
                    Dim EndPosAxis As String = MainChart.ActiveChart.Data(0).GetRecordSet.Fields(0).Items(AxStockChart.LastVisibleRecord - 1)


                    ' Intraday and minute periods include the time of day; other periods show the
                    ' date only. When frmMainApp.booBudistDate is set, formatting goes through
                    ' frmMainApp.FormatDateForDateTimeServer instead of CDate.
                    If MainChart.ActiveChart.PeriodType = Chart.Period.Intraday OrElse MainChart.ActiveChart.PeriodType = Chart.Period.Minute Then
                        If frmMainApp.booBudistDate = False Then
                            StartPosAxis = CDate(StartPosAxis).ToString("dd/MM/yy HH:mm:ss")
                            EndPosAxis = CDate(EndPosAxis).ToString("dd/MM/yy HH:mm:ss")
                        Else

                            StartPosAxis = frmMainApp.FormatDateForDateTimeServer(StartPosAxis, "dd/MM/yy HH:mm:ss")
                            EndPosAxis = frmMainApp.FormatDateForDateTimeServer(EndPosAxis, "dd/MM/yy HH:mm:ss")
                        End If
                    Else
                        If frmMainApp.booBudistDate = False Then
                            StartPosAxis = CDate(StartPosAxis).ToString("dd/MM/yy")
                            EndPosAxis = CDate(EndPosAxis).ToString("dd/MM/yy")
                        Else
                            StartPosAxis = frmMainApp.FormatDateForDateTimeServer(StartPosAxis, "dd/MM/yy")
                            EndPosAxis = frmMainApp.FormatDateForDateTimeServer(EndPosAxis, "dd/MM/yy")
                        End If

                    End If
                    fontDate = New Font("TAHOMA", 8, FontStyle.Bold)
                    ' Both labels fit when twice the end label's width plus 10 is narrower than
                    ' the thumb; they are then drawn at 8 point on one row near the top.
                    ' Otherwise, if one label plus 5 fits, a 6 point font puts the start label at
                    ' the top and the end label at the bottom. If neither fits, no label is drawn.
                    Dim strWidth As Single = gDC.MeasureString(EndPosAxis, fontDate).Width * 2 + 10
                    If strWidth < RectButtonScroll.Width Then
                        gDC.DrawString(StartPosAxis, fontDate, Brushes.OrangeRed, RectButtonMoveLeft.Left + 10, 4)
                        gDC.DrawString(EndPosAxis, fontDate, Brushes.OrangeRed, RectButtonMoveRight.Left - gDC.MeasureString(EndPosAxis, fontDate).Width - 5, 4)
                    ElseIf gDC.MeasureString(EndPosAxis, fontDate).Width + 5 < RectButtonScroll.Width Then
                        fontDate.Dispose()
                        fontDate = New Font("TAHOMA", 6, FontStyle.Bold)
                        gDC.DrawString(StartPosAxis, fontDate, Brushes.OrangeRed, RectButtonMoveLeft.Left + 10, 2)
                        gDC.DrawString(EndPosAxis, fontDate, Brushes.OrangeRed, RectButtonMoveRight.Left - gDC.MeasureString(EndPosAxis, fontDate).Width - 5, PictureBoxRef.Height - 10)
                    End If

                    ' Releases whichever of the two fonts is current.
                    fontDate.Dispose()
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex), Nothing)
        End Try

    End Sub


End Class
