' Shows a trade log for one symbol in a user control: PictureBox1 paints the header grid and
' graph, PictureBox2 shows paged rows of the active symbol, and a combo box picks the symbol.
' LoadControl runs the one-time setup in a fixed order and then sets bLoaded, which the resize
' handlers check before acting. Entering or picking a symbol either assigns SymbolList or resets
' the control to the "ENTER" placeholder and raises ItemChanged, StartGetWs and LoadComplete with
' empty strings. The paging buttons move CurrentPage and ask the active symbol to redraw itself.
' Several handlers share the bKeyDown and bMouseWheel flags to tell keyboard, list and wheel
' changes apart.
Imports TorneRel.Libraries.StockGridView

Partial Public Class wcTradeLog
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Header grid painted in PictureBox1 just before oGridGraph; declared WithEvents so its events
    ''' can be handled in this class.
    ''' </summary>
    Public WithEvents oGridHead As clsGridList.clsGridList
    ''' <summary>
    ''' Row grid whose Rows count gates the mouse-down events below; the control's mouse wheel is
    ''' forwarded to it.
    ''' </summary>
    Public WithEvents oGridlist As StockGridList

    ''' <summary>
    ''' InitialTimer creates this timer and the two below once each, with a 150 ms interval, and
    ''' leaves them stopped.
    ''' </summary>
    Private WithEvents tmRefreshAll As System.Timers.Timer
    Private WithEvents tmRefresh01 As System.Timers.Timer
    Private WithEvents tmRefresh02 As System.Timers.Timer

    ''' <summary>
    ''' สำรอง ceilling floor prevclose bordprior ไว้ที่ตัวแปรของ symbol
    ''' </summary>
    Private Sub SetCeilingFloorPrevBordPrior(ByVal _Ceiling As String, ByVal _Floor As String, ByVal _Prev As String, ByVal _BordPrior As String)
        ' Ceiling, Floor and Prev are always taken from the first three arguments; the fourth
        ' argument means board lot for a SET log and previous close otherwise.
        Try
            With oListOfSymbol
                .ActiveSymbol.Ceiling = ChkVal(_Ceiling)
                .ActiveSymbol.Floor = ChkVal(_Floor)
                .ActiveSymbol.Prev = ChkVal(_Prev)

                If m_TradelogType = enumTradeLogType.TradeLogSET Then
                    ' The IPO price is looked up, keyed by m_SymbolList, only when the parsed
                    ' previous close is zero.
                    If .ActiveSymbol.Prev = 0 Then .ActiveSymbol.IPO = GetIPOPrice(m_SymbolList)
                    .ActiveSymbol.BoardLot = ChkVal(_BordPrior)
                Else
                    ' For a non-SET log this overwrites the Prev set from _Prev above, and the
                    ' board lot is fixed at 1.
                    .ActiveSymbol.Prev = ChkVal(_BordPrior)
                    .ActiveSymbol.BoardLot = 1
                End If

                ' Zero limits are replaced after the branch, so a zero ceiling becomes 99999 and a
                ' zero floor becomes 0.01, leaving the floor below the ceiling.
                If .ActiveSymbol.Ceiling = 0 Then .ActiveSymbol.Ceiling = 99999
                If .ActiveSymbol.Floor = 0 Then .ActiveSymbol.Floor = 0.01
            End With
        Catch ex As Exception
            ' Nothing is rethrown; the catch blocks here send the method signature plus the
            ' message and GetErrorLineNumber's result through SendErrorMsg.
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Builds two StockGridList objects held only in local variables: a four-column grid sized from
    ''' ColWidth_GridHead with three empty rows, and a two-column grid of half-width columns placed
    ''' one header row down.
    ''' </summary>
    Private Sub DrawTest()
        Dim SGrid As New StockGridList
        Dim SGrid02 As New StockGridList
        Dim str As String = ""
        Dim F As Double = 0
        Try
            With SGrid
                ' The Single loop counter takes the values 1 to 4, and each value selects the
                ' caption "1" to "4".
                For i As Single = 1 To 4
                    If i = 1 Then
                        str = "1"
                    ElseIf i = 2 Then
                        str = "2"
                    ElseIf i = 3 Then
                        str = "3"
                    ElseIf i = 4 Then
                        str = "4"
                    End If
                    ' ColWidth_GridHead holds widths as percentages of PictureBox1's width, e.g. F
                    ' = 25 on a 400 px box gives 100 px; InitialEditColumn gets the same width
                    ' rounded.
                    F = ColWidth_GridHead(i)
                    .AddColumn(str, _
                               F * PictureBox1.Width / 100, _
                               m_FontHeaderColor, _
                               m_HeaderBgColor, _
                               StockGridList.TextAlign.UserDefine)
                    .InitialEditColumn(str, _
                                       Math.Round(F * PictureBox1.Width / 100), _
                                       StockGridList.TypeColumnSort.none)
                    ' Sets bold on the cell at row 0, column i, with i counted from 1 as in the
                    ' loop.
                    .FontBoldMatrix(0, i) = True
                Next

                .PolygonColor = m_FontHeaderColor
                .ColumnBorder3D = Border3DStyle.Adjust
                .TopPos = 0
                .AutoScrollBar = True
                .ColumnHeaderVisible = True
                .CanSelectionRow = False
                .CanSwapColumn = False
                .CanSortByColumn = False
                .CanResizeColumn = False
                .ColumnBorderColor = m_GridColor
                .FontName = m_FontName
                .FontSize = m_FontSize

                ' Three empty rows are added to the first grid only; the second grid gets none.
                .AddItem("")
                .AddItem("")
                .AddItem("")
            End With
            '------------------------------------------------------------
            With SGrid02
                For i As Single = 1 To 2
                    If i = 1 Then
                        str = "G1"
                    ElseIf i = 2 Then
                        str = "G2"
                    End If
                    ' Each of the two columns takes 50 percent of PictureBox1's width, so together
                    ' they span the box.
                    .AddColumn(str, 50 * PictureBox1.Width / 100, _
                               m_FontHeaderColor, _
                               m_HeaderBgColor, _
                               StockGridList.TextAlign.UserDefine)
                    .InitialEditColumn(str, _
                                       Math.Round(50 * PictureBox1.Width / 100), _
                                       StockGridList.TypeColumnSort.none)
                    .FontBoldMatrix(0, i) = True
                Next

                .PolygonColor = m_FontHeaderColor
                .ColumnBorder3D = Border3DStyle.Adjust
                ' Offsetting TopPos by oGridHead.RowHeight puts this grid below one row of the
                ' header grid, so oGridHead must already exist here.
                .TopPos = oGridHead.RowHeight
                .AutoScrollBar = True
                .ColumnHeaderVisible = True
                .CanSelectionRow = False
                .CanSwapColumn = False
                .CanSortByColumn = False
                .CanResizeColumn = False
                .ColumnBorderColor = m_GridColor
                .FontName = m_FontName
                .FontSize = m_FontSize
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Safe to call repeatedly, since each timer is created only while its field is Nothing;
    ''' setting Enabled and then calling Stop leaves every new timer idle until something starts it.
    ''' </summary>
    Private Sub InitialTimer()
        Try
            If tmRefreshAll Is Nothing Then
                tmRefreshAll = New Timers.Timer
                tmRefreshAll.Interval = 150
                tmRefreshAll.Enabled = True
                tmRefreshAll.Stop()
            End If
            If tmRefresh01 Is Nothing Then
                tmRefresh01 = New Timers.Timer
                tmRefresh01.Interval = 150
                tmRefresh01.Enabled = True
                tmRefresh01.Stop()
            End If
            If tmRefresh02 Is Nothing Then
                tmRefresh02 = New Timers.Timer
                tmRefresh02.Interval = 150
                tmRefresh02.Enabled = True
                tmRefresh02.Stop()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Setup runs only while bLoaded is False: timers and DC first, then column text and minimum
    ''' widths, then the grids are drawn and positioned, and only after that are colors and fonts
    ''' applied to them.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                Call InitialTimer()
                Call GetDC()
                Call SetArrTextColumn()
                Call SetMinColumnWidth()
                Call DrawHead()
                Call DrawGraph()
                Call DrawGridData()
                Call SetPositionControl()

                Call SetEnabledButtonPage()
                Call SetStartTime()

                Call SetBgColor()
                Call SetHeaderBgColor()
                Call SetSubHeaderBgColor()
                Call SetGridColor()
                Call SetNormalColor()
                Call SetFontHeaderColor()
                Call SetFontName()
                Call SetFontSize()


                Call SetBgTextBoxColor()
                Call SetFontTextBoxColor()

                Call InitialAutoComplete()
                ' A symbol set before loading is put in the combo box, and the trade-log type is
                ' set before GetWebService is called.
                If m_SymbolList <> "" Then
                    ComboBox_AutoComplete.Text = m_SymbolList
                    ComboBox_AutoComplete.Focus()
                    SetTradeLogType()
                    Call GetWebService()
                End If
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Set in Finally, so a failed setup is still marked loaded: it is not retried, and the
            ' resize handlers start running.
            bLoaded = True
        End Try
    End Sub

#Region "Control_GridListHead"


    Private Sub wcTradeLog_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            ' The wheel over any part of the control scrolls the row grid.
            oGridlist.OnMouseWheel(sender, e)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcTradeLog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Active is always raised; OpenWith follows only when the grid has rows, bGetWs is set, and
    ''' the symbol is neither empty nor "Enter".
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown

        RaiseEvent Active()
        If oGridlist.Rows > 0 Then
            If bGetWs Then
                If m_SymbolList <> "" Then
                    If m_SymbolList <> "Enter" Then
                        RaiseEvent OpenWith(m_SymbolList)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Try
            ' Records by name which picture box the pointer was last over; PictureBox2's MouseMove
            ' sets the other value.
            ActivePicturebox = "PictureBox1"
            If Not oGridHead Is Nothing Then
                oGridHead.OnMouseOver(e.X, e.Y)
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Try
            ' Paint order is header grid then graph, each drawing columns before rows, so later
            ' drawing lies over earlier drawing.
            oGridHead.DrawColumns(e.Graphics)
            oGridHead.DrawRows(e.Graphics)

            oGridGraph.DrawColumns(e.Graphics)
            oGridGraph.DrawRows(e.Graphics)
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as PictureBox1's MouseDown: Active always, OpenWith only for a loaded,
    ''' non-placeholder symbol.
    ''' </summary>
    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        RaiseEvent Active()
        If oGridlist.Rows > 0 Then
            If bGetWs Then
                If m_SymbolList <> "" Then
                    If m_SymbolList <> "Enter" Then
                        RaiseEvent OpenWith(m_SymbolList)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub PictureBox2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseMove
        Try
            ActivePicturebox = "PictureBox2"
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub PictureBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox2.Paint
        Try
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so this file attaches it to no event.
    ''' </summary>
    Private Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs)
    End Sub

    ''' <summary>
    ''' CurrentPage counts from 1; going back from page 1 stays on page 1 and still redraws.
    ''' </summary>
    Private Sub btnPrevPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevPage.Click
        Try
            If oListOfSymbol.ActiveSymbol Is Nothing Then Exit Sub

            CurrentPage -= 1
            If CurrentPage < 1 Then CurrentPage = 1

            oListOfSymbol.ActiveSymbol.ShowData()
            PictureBox2.Refresh()

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub btnNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextPage.Click
        Try
            If oListOfSymbol.ActiveSymbol Is Nothing Then Exit Sub
            CurrentPage += 1
            ' Clamped to the number of pages, e.g. with 3 pages, 3 + 1 = 4 becomes 3; with no
            ' pages the result is 0.
            If CurrentPage > oListOfSymbol.ActiveSymbol.DicPage.Count Then CurrentPage = oListOfSymbol.ActiveSymbol.DicPage.Count
            oListOfSymbol.ActiveSymbol.ShowData()
            PictureBox2.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub btnFirstPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirstPage.Click
        Try
            If oListOfSymbol.ActiveSymbol Is Nothing Then Exit Sub
            CurrentPage = 1

            oListOfSymbol.ActiveSymbol.ShowData()
            PictureBox2.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other page buttons this one also returns when DicPage is Nothing or empty, so
    ''' CurrentPage never becomes 0 here.
    ''' </summary>
    Private Sub btnLastPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLastPage.Click
        Try
            With oListOfSymbol
                If .ActiveSymbol Is Nothing Then Exit Sub
                If .ActiveSymbol.DicPage Is Nothing Then Exit Sub
                If .ActiveSymbol.DicPage.Count = 0 Then Exit Sub
                CurrentPage = .ActiveSymbol.DicPage.Count
                .ActiveSymbol.ShowData()
                PictureBox2.Refresh()

            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Before LoadControl finishes the grids may not exist, so resizing is skipped until bLoaded is
    ''' set.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            If bLoaded Then
                ReSizePicturebox1()
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub PictureBox2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox2.Resize
        Try
            If bLoaded Then
                ResizePictureBox2()
                PictureBox2.Refresh()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "Control_AutoComplete"

    ''' <summary>
    ''' Handles Enter only with auto-complete on, the box visible, bGetWs set and bKeyDown clear;
    ''' SelectedValueChanged sets bKeyDown, so the Enter that follows a list selection is not
    ''' processed twice here.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        Dim str As String = ""
        Try

            If e.KeyCode = Keys.Enter And Not bKeyDown And m_AutoComplete And ComboBox_AutoComplete.Visible And bGetWs = True Then
                bMouseWheel = False
                str = ComboBox_AutoComplete.Text.ToUpper

                ' The check is case-insensitive only because the text is upper-cased first; a
                ' known symbol is passed to the SymbolList property.
                If CheckInAutoComplete(str) = True AndAlso str <> "" AndAlso str <> "ENTER" Then
                    SymbolList = str
                Else
                    ' Reset path: blank the symbol, show the "ENTER" placeholder, clear the grids
                    ' and start time, repaint both boxes, then tell listeners with empty strings.
                    SymbolList = ""
                    ComboBox_AutoComplete.Text = "ENTER"
                    ComboBox_AutoComplete.Focus()
                    ClearValueGrid()
                    SetStartTime()
                    m_SymbolList = ""
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                    RaiseEvent ItemChanged("")
                    RaiseEvent StartGetWs("", "")
                    RaiseEvent LoadComplete("", "")
                End If
            End If
            ' Cleared after every key, so the flag set by a list selection affects at most the
            ' next Enter.
            bKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the KeyDown logic for the character code 13, but without the bKeyDown and
    ''' m_AutoComplete conditions.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        Dim str As String = ""


        Try
            If Asc(e.KeyChar) = 13 And ComboBox_AutoComplete.Visible And bGetWs = True Then
                bMouseWheel = False
                str = ComboBox_AutoComplete.Text.ToUpper

                If CheckInAutoComplete(str) = True AndAlso str <> "" AndAlso str <> "ENTER" Then
                    SymbolList = str
                Else
                    SymbolList = ""
                    ComboBox_AutoComplete.Text = "ENTER"
                    ComboBox_AutoComplete.Focus()
                    ClearValueGrid()
                    SetStartTime()
                    m_SymbolList = ""
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                    RaiseEvent ItemChanged("")
                    RaiseEvent StartGetWs("", "")
                    RaiseEvent LoadComplete("", "")
                End If
            End If
            bKeyDown = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Starts a drag of the current symbol with m_NormalColor, under the same conditions as
    ''' OpenWith on the picture boxes.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseDown
        Try
            RaiseEvent Active()
            If oGridlist.Rows > 0 Then
                If bGetWs Then
                    If m_SymbolList <> "" Then
                        If m_SymbolList <> "Enter" Then
                            RaiseEvent Drag(m_SymbolList, m_NormalColor)
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A wheel turn on a closed list sets bMouseWheel, so the selection change it causes is
    ''' ignored; with the list open it is cleared and the change is accepted.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel
        Try
            If ComboBox_AutoComplete.DroppedDown = True And ComboBox_AutoComplete.Visible Then
                bMouseWheel = False
            Else
                bMouseWheel = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Opening the list clears the wheel flag, so a selection made from the dropped-down list is
    ''' processed.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.DropDown
        bMouseWheel = False
    End Sub

    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        Dim str As String
        Try
            If m_AutoComplete Then
                ' Changes caused by the wheel on a closed list are ignored. bMouseWheel is cleared
                ' again by Enter in KeyDown or KeyPress, or by opening the list.
                If Not bMouseWheel Then
                    ' Marks the change as coming from the list so KeyDown skips the next Enter.
                    bKeyDown = True
                    str = ""
                    str = ComboBox_AutoComplete.Text.ToUpper
                    ' The empty and "ENTER" tests come before CheckInAutoComplete, so the
                    ' placeholder always resets without a lookup.
                    If str = "" OrElse str = "ENTER" OrElse CheckInAutoComplete(str) = False Then
                        SymbolList = ""
                        ComboBox_AutoComplete.Text = "ENTER"
                        ComboBox_AutoComplete.Focus()
                        ClearValueGrid()
                        SetStartTime()
                        m_SymbolList = ""
                        PictureBox1.Refresh()
                        PictureBox2.Refresh()
                        RaiseEvent ItemChanged("")
                        RaiseEvent StartGetWs("", "")
                        RaiseEvent LoadComplete("", "")

                    Else
                        SymbolList = str
                    End If
                End If

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Class
