' Handles the user's actions on the trade log control: jumping to a page, resetting and applying
' the start and end time filter, reporting mouse activity to the host, and repainting two picture
' boxes later from timers. Page and time input flow into CurrentPage, m_StartTime and m_EndTime,
' then into oListOfSymbol.ActiveSymbol, whose AddDataToTemp and ShowData rebuild what is shown.
' The time handlers always report the resulting pair outward through SendStartEndTime, and each
' Catch block reports failures through SendErrorMsg. Each timer handler stops its own timer, then
' runs the repaint on the UI thread through Invoke when it is called from another thread.
Imports clsGridList

Imports System.Threading
Imports System.Web.Services.Protocols

Partial Public Class wcTradeLog
    Inherits System.Windows.Forms.UserControl

#Region "Class Variable"
#End Region
#Region "Controls"
#End Region
#Region "Eventhandler Delegate"
    ''' <summary>
    ''' Signature of the error event that each Catch block in this file raises, with the current
    ''' method's signature text and the exception message joined to the result of
    ''' GetErrorLineNumber.
    ''' </summary>
    Public Delegate Sub SendErrorMsgEventHandler(ByVal SubName As String, ByVal ErrorMsg As String)
    ''' <summary>
    ''' Signature of the event raised with no arguments when the user presses the mouse on the date
    ''' pickers, the page panel, the Done button or the control itself.
    ''' </summary>
    Public Delegate Sub ActiveEventHandler()
    ''' <summary>
    ''' Signature of the hover event, which carries the text of the grid cell under the mouse.
    ''' </summary>
    Public Delegate Sub MouseOverColumnEventHandler(ByVal strColumn As String)
    ''' <summary>
    ''' Signature of the leave event; both grids raise it with False.
    ''' </summary>
    Public Delegate Sub MouseLeaveColumnEventHandler(ByVal bTooltimActive As Boolean)
    ''' <summary>
    ''' Signature of the event that hands the host the current m_StartTime and m_EndTime pair after
    ''' any time change, reset or apply.
    ''' </summary>
    Public Delegate Sub SendStartEndTimeEventHandler(ByVal strStartTime As String, ByVal strEndTime As String)
#End Region
#Region "txtSearchPage TextBox Event"
    ''' <summary>
    ''' กด Enter เพื่อไปยังเพจที่ระบุ
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtSearchPage_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSearchPage.KeyDown
        Dim PageNo As Integer
        Dim blnValidate As Boolean
        Try
            ' Only Enter does anything here; btnSearch_Click builds an Enter key event and calls
            ' this handler so both paths share the same checks.
            If e.KeyCode = Keys.Enter Then
                With oListOfSymbol
                    'Validate Page == Integer
                    If IsNumeric(txtSearchPage.Text) AndAlso InStr(txtSearchPage.Text, ".") < 1 Then
                        ' Whole-number branch: the text is numeric and has no ".", for example
                        ' "3". The string is converted implicitly when it is assigned to the
                        ' Integer.
                        PageNo = 0
                        PageNo = txtSearchPage.Text
                        ' When no symbol is active, a whole-number entry is ignored and no message
                        ' is shown.
                        If .ActiveSymbol IsNot Nothing Then
                            ' Valid pages run from 1 to DicPage.Count. With 5 pages, "6" and "0"
                            ' both fail and show the not-exist message.
                            If txtSearchPage.Text <= .ActiveSymbol.DicPage.Count AndAlso txtSearchPage.Text > 0 Then
                                Me.CurrentPage = PageNo
                                ' CurrentPage is set first, then the temporary page data is
                                ' rebuilt and drawn.
                                .ActiveSymbol.AddDataToTemp()
                                .ActiveSymbol.ShowData()
                            Else
                                ' Exit Sub stops here after the warning, and focus goes back to
                                ' the box so the user can type again.
                                MsgBox("Page number '" & CDbl(txtSearchPage.Text) & "' dose not exist. Please fill page number again.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning")
                                txtSearchPage.Focus()
                                Exit Sub
                            End If
                        End If
                        'Validate Page != Integer
                    Else
                        ' Decimal branch: accepts only numbers whose fraction is zero. For "3."
                        ' the fraction is "" and becomes 0, so it is valid. "3.00" gives "00",
                        ' which equals 0, so it is valid. "3.5" gives "5", which stays invalid.
                        blnValidate = False
                        If IsNumeric(txtSearchPage.Text) Then
                            ' The text is numeric and reached this branch because it contains ".",
                            ' so Split always yields an element at index 1.
                            Dim strDouble As String = Split(txtSearchPage.Text, ".")(1)
                            If strDouble = "" Then strDouble = 0
                            If IsNumeric(strDouble) AndAlso strDouble = 0 Then
                                blnValidate = True
                                ' Uses the same 1 to DicPage.Count bounds check as the
                                ' whole-number branch. CInt("3.0") gives page 3.
                                If txtSearchPage.Text <= .ActiveSymbol.DicPage.Count AndAlso txtSearchPage.Text > 0 Then
                                    Me.CurrentPage = CInt(txtSearchPage.Text)
                                    .ActiveSymbol.AddDataToTemp()
                                    .ActiveSymbol.ShowData()
                                Else
                                    ' The warning shows only the whole part before the dot, so
                                    ' "9.0" is reported as page 9.
                                    MsgBox("Page number '" & CDbl(Split(txtSearchPage.Text, ".")(0)) & "' dose not exist. Please fill page number again.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning")
                                    txtSearchPage.Focus()
                                End If
                            End If
                        End If
                        ' blnValidate stays False for text that is not numeric and for a non-zero
                        ' fraction. A whole-number decimal that is out of range has already set it
                        ' True, so the user sees one warning, not two.
                        If blnValidate = False Then
                            MsgBox("Page number is not valid (Integer only). Please fill page number again.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "Warning")
                            txtSearchPage.Focus()
                        End If
                    End If
                End With
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
#Region "Start Time, End Time Event"
    ''' <summary>
    ''' กดคืนค่าของ start time
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnResetTimeStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetTimeStart.Click
        Try
            ' SET uses the DRx start time only when the current SymbolList is in
            ' arrListOfSymbolDRx. An empty SymbolList, or one not in that list, gets the normal
            ' SET start. Any other log type gets the TFEX start.
            If Me.TradeLogType = enumTradeLogType.TradeLogSET Then
                If SymbolList = "" OrElse arrListOfSymbolDRx.Contains(SymbolList) = False Then
                    ' Setting the picker text may fire dtpStart_ValueChanged, which after loading
                    ' reformats m_StartTime. The next line then sets the field to the constant.
                    dtpStart.Text = START_TIME_SET
                    m_StartTime = START_TIME_SET
                Else
                    dtpStart.Text = START_TIME_SET_DRX
                    m_StartTime = START_TIME_SET_DRX
                End If
            Else
                dtpStart.Text = START_TIME_TFEX
                m_StartTime = START_TIME_TFEX
            End If


        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Runs in Finally, so the host gets the pair even when the reset threw.
            RaiseEvent SendStartEndTime(m_StartTime, m_EndTime)
        End Try
    End Sub
    ''' <summary>
    ''' กดคืนค่าของ end time
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnResetTimeEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnResetTimeEnd.Click
        Try
            ' Same choice as the start reset: the DRx end time only for a listed DRx symbol,
            ' otherwise the SET or TFEX end time.
            If Me.TradeLogType = enumTradeLogType.TradeLogSET Then
                If SymbolList = "" OrElse arrListOfSymbolDRx.Contains(SymbolList) = False Then
                    dtpEnd.Text = END_TIME_SET
                    m_EndTime = END_TIME_SET
                Else
                    dtpEnd.Text = END_TIME_SET_DRX
                    m_EndTime = END_TIME_SET_DRX
                End If
            Else
                dtpEnd.Text = END_TIME_TFEX
                m_EndTime = END_TIME_TFEX
            End If


        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Runs in Finally, so the host always gets the pair after an end reset.
            RaiseEvent SendStartEndTime(m_StartTime, m_EndTime)
        End Try
    End Sub
    ''' <summary>
    ''' กดปุ่ม OK เมื่อ user เปลี่ยน start time หรือ end time
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        Try
            With oListOfSymbol
                If .ActiveSymbol IsNot Nothing Then

                    ' When .CheckChgTime is True, the picker times are applied to the active
                    ' symbol. Otherwise the pickers go back to the symbol's stored times.
                    If .CheckChgTime Then
                        ' Rebuilds only when DiffDateTime reports a non-zero difference for either
                        ' bound. When both times are unchanged, the data and the current page are
                        ' left as they are.
                        If DiffDateTime(.ActiveSymbol.StartDate, m_StartTime, TradeLogType) <> 0 OrElse DiffDateTime(.ActiveSymbol.EndDate, m_EndTime, TradeLogType) <> 0 Then
                            ' The symbol stores both bounds as HH:mm:ss text taken from the
                            ' pickers.
                            .ActiveSymbol.StartDate = Format(CDate(dtpStart.Text), "HH:mm:ss")
                            .ActiveSymbol.EndDate = Format(CDate(dtpEnd.Text), "HH:mm:ss")

                            ' Goes back to page 1 before rebuilding, so the newly filtered data is
                            ' shown from its first page.
                            Me.CurrentPage = 1
                            .ActiveSymbol.AddDataToTemp()

                            .ActiveSymbol.ShowData()

                            ' The totals are redrawn and PictureBox1 is repainted at once, not
                            ' through its timer.
                            .ActiveSymbol.ShowTotalValue(Nothing)
                            PictureBox1.Refresh()
                        End If
                    Else

                        ' Undoes whatever the user picked, so the pickers show the symbol's stored
                        ' range again.
                        dtpStart.Text = .ActiveSymbol.StartDate
                        dtpEnd.Text = .ActiveSymbol.EndDate
                    End If
                    ' Both branches end with the fields matching the symbol's stored times, so the
                    ' pair reported in Finally is the one in effect.
                    m_StartTime = .ActiveSymbol.StartDate
                    m_EndTime = .ActiveSymbol.EndDate
                End If
            End With

        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            RaiseEvent SendStartEndTime(m_StartTime, m_EndTime)
        End Try

    End Sub
    ''' <summary>
    ''' กดปุ่มเลขเพจ แสดงเพจเฉพาะเลขที่ start time เปลี่ยน end time เปลี่ยน
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Try
            ' The button's sender is passed on, but the KeyDown logic ignores it and uses only the
            ' Enter key code.
            txtSearchPage_KeyDown(sender, New KeyEventArgs(Keys.Enter))
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
#Region "Mouse Down, Click Event ส่ง Source Active ภายใน"
    ''' <summary>
    ''' เมื่อ user เลือกของวันที่เริ่มต้น
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dtpStart_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dtpStart.MouseDown
        ' Focuses the picker before reporting activation, so keyboard input goes to it.
        dtpStart.Focus()
        RaiseEvent Active()
    End Sub
    ''' <summary>
    ''' เมื่อ value ของของวันที่เริ่มต้น เปลี่ยน
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dtpStart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpStart.ValueChanged
        ' bLoaded keeps value changes made while the control is loading from overwriting
        ' m_StartTime or raising events.
        If bLoaded Then
            ' The picker text is normalised to HH:mm:ss, the same format btnDone_Click stores on
            ' the symbol.
            m_StartTime = Format(CDate(dtpStart.Text), "HH:mm:ss")
            RaiseEvent SendStartEndTime(m_StartTime, m_EndTime)
        End If
    End Sub
    ''' <summary>
    ''' เมื่อ user select ของวันที่สิ้นสุด
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dtpEnd_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dtpEnd.MouseDown
        dtpEnd.Focus()
        RaiseEvent Active()
    End Sub
    ''' <summary>
    ''' เมื่อ value ของวันที่สิ้นสุดเปลี่ยน
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dtpEnd_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpEnd.ValueChanged
        If bLoaded Then
            ' Same as the start picker: after loading, the end time is stored as HH:mm:ss and the
            ' pair is reported.
            m_EndTime = Format(CDate(dtpEnd.Text), "HH:mm:ss")
            RaiseEvent SendStartEndTime(m_StartTime, m_EndTime)
        End If
    End Sub
    ''' <summary>
    ''' button test
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDataIn.Click
        ' Sends one fixed sample record through DataIn with the current time of day written into
        ' it.
        Me.DataIn("LE,PTT;100;10000;110;99;10;" & Now.ToString("HH:mm:ss") & ";50000;101;90;1;2.5;10;1;0.99;99;99;999;S;500;1000")
    End Sub
    ''' <summary>
    ''' Event เมื่อมีการ click ตัวอักษร ส่ง source activer 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Has no Handles clause, so it runs only when something else wires it up or calls it.
        Me.DataIn("LE,CIG-W1;100;10000;110;99;10;" & Now.ToString("HH:mm:ss") & ";50000;101;90;1;2.5;10;1;0.99;99;99;999;S;500;1000")
    End Sub
    ''' <summary>
    ''' Event เมื่อมีการ click ใน pnlpage ส่ง source active
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pnlPage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlPage.MouseDown
        ' Clicking the page panel counts as activating the control.
        RaiseEvent Active()
    End Sub
    ''' <summary>
    ''' Event เมื่อมีการ click ใน btnDone ส่ง source active
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnDone_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDone.MouseDown
        ' Reports activation on mouse down, which comes before the button's Click runs
        ' btnDone_Click.
        RaiseEvent Active()
    End Sub
    ''' <summary>
    ''' Event เมื่อมีการ click ใน Me ส่ง source active
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub wcTradeLog_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Presses on the control's own surface also report activation.
        RaiseEvent Active()
    End Sub
#End Region
#Region "MouseLeave, MouseOver main grid"
    ''' <summary>
    ''' เมื่อ mouse Leave grid controller
    ''' </summary>
    ''' <param name="Row"></param>
    ''' <param name="Col"></param>
    ''' <remarks></remarks>
    Private Sub oGridlist_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridlist.MouseLeave
        ' Leaving the main grid always sends False.
        RaiseEvent MouseLeaveColumn(False)
    End Sub
    ''' <summary>
    ''' เมื่อ mouse Over grid controller
    ''' </summary>
    ''' <param name="Row"></param>
    ''' <param name="Col"></param>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <remarks></remarks>
    Private Sub oGridlist_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridlist.MouseOver

        ' Reports only cell text that is neither empty nor numeric, so names and labels raise the
        ' event and plain numbers such as prices do not.
        If oGridlist.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridlist.TextMatrix(Row, Col)) Then
            RaiseEvent MouseOverColumn(oGridlist.TextMatrix(Row, Col))
        End If

    End Sub

    Private Sub oGridHead_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridHead.MouseLeave
        ' Leaving the header grid also sends False.
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub oGridHead_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridHead.MouseOver
        ' Uses the same filter as the main grid: only non-empty, non-numeric header text is
        ' reported.
        If oGridHead.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridHead.TextMatrix(Row, Col)) Then
            RaiseEvent MouseOverColumn(oGridHead.TextMatrix(Row, Col))
        End If
    End Sub
#End Region
#Region "Refresh PictureBox"
    ''' <summary>
    ''' Delegate used to marshal the repaint of both picture boxes onto the UI thread.
    ''' </summary>
    Delegate Sub RefreshPictureBoxAllHandler()
    ''' <summary>
    ''' refresh picturebox แบบ 2 วินาที เมื่อ ที่หน้าเดียวกัน ไม่ใช่ตอน load data แรก
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshPictureBoxAllProcess()
        Try
            ' Repaints both boxes in order. An exception in the first skips the second.
            PictureBox1.Refresh()
            PictureBox2.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' ที่หน้าเดียวกัน ไม่ใช่ตอน load data แรก
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshPictureBoxAll()
        Try
            ' Only starts the timer; the repaint happens later, in tmRefreshAll_Elapsed.
            tmRefreshAll.Start()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Elapsed on a System.Timers.Timer may run on a thread-pool thread, so the InvokeRequired
    ''' check picks between marshalling and calling directly.
    ''' </summary>
    Private Sub tmRefreshAll_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmRefreshAll.Elapsed
        Try
            ' Stopping first makes each Start give a single repaint, not a repeating one.
            tmRefreshAll.Stop()
            If Me.InvokeRequired Then
                ' Invoke blocks this timer thread until the UI thread has finished the repaint.
                Me.Invoke(New RefreshPictureBoxAllHandler(AddressOf RefreshPictureBoxAllProcess))
            Else
                RefreshPictureBoxAllProcess()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Delegate used to marshal PictureBox1's repaint onto the UI thread.
    ''' </summary>
    Delegate Sub RefreshPictureBox01Handler()
    ''' <summary>
    ''' refresh ภาพ picturebox 1 หลัง 2 วินาที ที่หน้าเดียวกัน ไม่ใช่ตอนจะ load ขึ้นตารางใหม่ เช็ค refresh ของ user
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshPictureBox01Process()
        Try
            PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Delegate used to marshal PictureBox2's repaint onto the UI thread.
    ''' </summary>
    Delegate Sub RefreshPictureBox02Handler()
    ''' <summary>
    ''' refresh ภาพ picturebox 2 หลัง 2 วินาที ที่หน้าเดียวกัน ไม่ใช่ตอนจะ load ขึ้นตารางใหม่ เช็ค refresh ของ user
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshPictureBox02Process()
        Try
            PictureBox2.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' refresh ภาพ picturebox 1 หลัง 2 วินาที ที่หน้าเดียวกัน ไม่ใช่ตอนจะ load ขึ้นตารางใหม่ เช็ค refresh ของ user
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshPictureBox01()
        Try

            ' Defers PictureBox1's repaint to tmRefresh01_Elapsed.
            tmRefresh01.Start()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' refresh ภาพ picturebox 2 หลัง 2 วินาที ที่หน้าเดียวกัน ไม่ใช่ตอนจะ load ขึ้นตารางใหม่ เช็ค refresh ของ user
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RefreshPictureBox02()
        Try
            ' Defers PictureBox2's repaint to tmRefresh02_Elapsed.
            tmRefresh02.Start()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' refresh ภาพ picturebox 1 หลัง 2 วินาที ที่หน้าเดียวกัน ไม่ใช่ตอนจะ load ขึ้นตารางใหม่ เช็ค refresh ของ user
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tmRefresh01_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmRefresh01.Elapsed
        Try
            ' Uses the same one-shot pattern as tmRefreshAll_Elapsed: stop, then repaint on the UI
            ' thread.
            tmRefresh01.Stop()
            If Me.InvokeRequired Then
                Me.Invoke(New RefreshPictureBox01Handler(AddressOf RefreshPictureBox01Process))
            Else
                RefreshPictureBox01Process()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' refresh ภาพ picturebox 2 หลัง 2 วินาที ที่หน้าเดียวกัน ไม่ใช่ตอนจะ load ขึ้นตารางใหม่ เช็ค refresh ของ user
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tmRefresh02_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmRefresh02.Elapsed
        Try
            ' Uses the same one-shot pattern for PictureBox2.
            tmRefresh02.Stop()
            If Me.InvokeRequired Then
                Me.Invoke(New RefreshPictureBox02Handler(AddressOf RefreshPictureBox02Process))
            Else
                RefreshPictureBox02Process()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
#Region "Button Event, Keyboard validate Event"
    ''' <summary>
    ''' Only Number, Backspace, Enter
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtSearchPage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSearchPage.KeyPress

        ' Twelve allowed characters: the digits 0 to 9, backspace (character 8) and Enter
        ' (Keys.Enter, 13).
        Dim ValidChars() As Char = New Char(11) {"0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c, Convert.ToChar(8), Convert.ToChar(Keys.Enter)}
        Try
            ' Any other key is marked Handled, so "." and letters cannot be typed. Text pasted
            ' into the box skips this check, which is why KeyDown still validates decimals and
            ' non-numeric text.
            If Array.IndexOf(ValidChars, e.KeyChar) <> -1 Then
                ' Enter gets no extra work here; page navigation on Enter happens in
                ' txtSearchPage_KeyDown.
                If e.KeyChar = Convert.ToChar(Keys.Enter) Then

                End If
            Else
                e.Handled = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' refresh webservice set
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Try
            ' Reloads the data by calling GetWebService again.
            GetWebService()
        Catch ex As Exception
            RaiseEvent SendErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub



#End Region

#Region " DataIn routine "
    ''' <summary>
    ''' Delegate whose single string argument matches how DataIn is called above.
    ''' </summary>
    Public Delegate Sub DataInHandler(ByVal TextDataIn As String)
    ''' <summary>
    ''' Signature for an event carrying a symbol and its type text.
    ''' </summary>
    Public Delegate Sub LoadCompleteEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Delegate Sub GetParameterEventHandler(ByVal Symbol As String)
    Public Delegate Sub OpenWithEventHandler(ByVal Symbol As String)
    Public Delegate Sub DragEventHandler(ByVal strSymbol As String, ByVal Color As System.Drawing.Color)
    Public Delegate Sub ItemChangedEventHandler(ByVal Symbol As String)
    ''' <summary>
    ''' Signature for an event carrying a symbol and its type text, like the load-complete event.
    ''' </summary>
    Public Delegate Sub StartGetWsEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
#End Region
End Class
