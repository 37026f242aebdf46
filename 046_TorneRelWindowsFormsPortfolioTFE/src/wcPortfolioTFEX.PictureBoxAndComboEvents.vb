' Handles the mouse and paint events of four grids drawn onto picture boxes (oGridHead on
' PictureBox1, oGridMain on PictureBox2, oGridOffSet on PictureBox3, oGridAvgCost on PictureBox4),
' along with the in-place editors that float over the main grid. A click on a main or offset grid
' cell selects the matching entries in the active page's Mains and OffSets lists, where the list
' index is the grid row minus 2. It then shows the editor for the clicked column. Each editor
' writes its value back into the grid cell, the page model and the paired offset entry,
' recalculates when ChkValueCal allows it, and raises ItemChanged. The autocomplete combo commits
' its text through SetEventCombo, which either clears the main grid or passes the text to
' GetWebServices.
Imports clsGridList
Imports System.Xml.XPath
Imports System.Xml.Serialization
Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Reacts to a click on the main grid by reporting the clicked row through OpenWith and, when
    ''' FlagGetWs is True, making that row active and opening the editor that belongs to the clicked
    ''' column.
    ''' </summary>
    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDown
        Try
            ' Grid clicks are ignored while the settings form is open.
            If ofrmSetting.Visible = True Then Exit Sub
            ' All main-grid editors are hidden before ActiveMain moves to the new row, so their
            ' VisibleChanged handlers still write any pending value into the row being left.
            TextBox_CashBalance.Visible = False
            ComboBox_AutoComplete.Visible = False
            ComboBox_LS.Visible = False
            dtpMain.Visible = False
            TextBox_Price.Visible = False
            TextBox_Contract.Visible = False
            ' Nothing below runs unless the grid's own hit test returns True.
            If oGridMain.OnMouseDown(e.X, e.Y) Then
                If FlagGetWs = True Then
                    Dim Col As Integer = 0
                    Dim Row As Integer = 0
                    Col = oGridMain.ColSel
                    Row = oGridMain.RowSel
                    If Not IsDBNull(oGridMain) Then
                        ' Grid rows 0 and 1 sit above the data, so grid row 2 is list index 0; the
                        ' row equal to m_Row + 2 (list index m_Row) reports an empty string, just
                        ' like the rows above the data.
                        If Row > 1 AndAlso Row <> (m_Row + 2) Then
                            RaiseEvent OpenWith(oGridMain.TextMatrix(Row, 1))
                        Else
                            RaiseEvent OpenWith("")
                        End If
                    Else
                        RaiseEvent OpenWith("")
                    End If
                    ' Example: a click on grid row 4 selects Mains(2) and also stamps OffSet(2)
                    ' with row 4, so the main and offset entries at one index always share a grid
                    ' row.
                    If Row > 1 AndAlso Row < oGridMain.Rows Then
                        If FlagGetWs = True Then
                            GetDC()
                            oPages.ActivePage.ActiveMain = oPages.ActivePage.ListOfMains.Mains(Row - 2)
                            oPages.ActivePage.ActiveMain.Row = Row
                            ' The offset entry's Row is what the date handlers later use to
                            ' address oGridOffSet, so it must be set here as well.
                            oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).Row = Row
                            Select Case Col
                                Case 1
                                    ShowComboBox_AutoComplete(oPages.ActivePage.ActiveMain.Row)
                                    If Not IsDBNull(oGridMain) Then
                                        ' Drag is raised only for a filled cell; the literal
                                        ' "Enter" is also excluded.
                                        If oGridMain.TextMatrix(Row, Col) <> "" AndAlso oGridMain.TextMatrix(Row, Col) <> "Enter" Then
                                            RaiseEvent Drag(oGridMain.TextMatrix(Row, Col), CType(oGridMain.ForeColorMatrix(Row, Col), System.Drawing.Color))
                                        End If
                                    End If
                                Case 2
                                    ShowCombobox_LS(oPages.ActivePage.ActiveMain.Row)
                                Case 3
                                    ShowDateTimePicker(oPages.ActivePage.ActiveMain.Row)
                                Case 4
                                    ShowTextBox_Price(oPages.ActivePage.ActiveMain.Row)
                                Case 5
                                    ShowTextBox_Contract(oPages.ActivePage.ActiveMain.Row)
                                Case Else

                            End Select
                        End If
                        ' This early return skips the bIsKeyDown reset below whenever a data row
                        ' was clicked.
                        Exit Sub
                    End If
                End If
            End If

            ' Reached only when the click missed a cell, FlagGetWs was False or the row lay
            ' outside the data rows.
            bIsKeyDown = False
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same row handling as the main grid but with no FlagGetWs gate; it selects both the offset
    ''' entry and the main entry at Row - 2, so later LS and date edits act on the same index.
    ''' </summary>
    Private Sub PictureBox3_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseDown
        Try
            If ofrmSetting.Visible = True Then Exit Sub
            If oGridOffSet.OnMouseDown(e.X, e.Y) Then
                Dim Col As Integer = 0
                Dim Row As Integer = 0
                Col = oGridOffSet.ColSel
                Row = oGridOffSet.RowSel

                If Not IsDBNull(oGridOffSet) Then
                    If Row > 1 AndAlso Row <> (m_Row + 2) Then
                        RaiseEvent OpenWith(oGridOffSet.TextMatrix(Row, 1))
                    Else
                        RaiseEvent OpenWith("")
                    End If
                Else
                    RaiseEvent OpenWith("")
                End If

                If Row > 1 AndAlso Row < oGridOffSet.Rows Then
                    GetDC()
                    oPages.ActivePage.ActiveOffSet = oPages.ActivePage.ListOfOffSets.OffSet(Row - 2)
                    oPages.ActivePage.ActiveOffSet.Row = Row
                    oPages.ActivePage.ActiveMain = oPages.ActivePage.ListOfMains.Mains(Row - 2)
                    Select Case Col
                        Case 5
                            ShowTextBox_OffSetPrice(oPages.ActivePage.ActiveOffSet.Row)
                        Case 6
                            ShowDateTimePicker_OffSet(oPages.ActivePage.ActiveOffSet.Row)
                        ' A click on any other column, or outside the data rows below, hides both
                        ' offset editors.
                        Case Else
                            TextBox_OffSetPrice.Visible = False
                            dtpOffSet.Visible = False
                    End Select
                Else
                    TextBox_OffSetPrice.Visible = False
                    dtpOffSet.Visible = False
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' ActivePicturebox records by name which grid the pointer was last over.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Try
            ActivePicturebox = "PictureBox1"
            If oGridHead IsNot Nothing Then
                oGridHead.OnMouseOver(e.X, e.Y)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Columns are drawn before rows on every repaint; unlike the mouse-move handler, there is no
    ''' Nothing check, so any exception from drawing goes to DetectErrorMsg.
    ''' </summary>
    Private Sub PictureBox1_Paint1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Try
            oGridHead.DrawColumns(e.Graphics)
            oGridHead.DrawRows(e.Graphics)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Private Sub PictureBox2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseMove
        Try
            ActivePicturebox = "PictureBox2"
            If oGridMain IsNot Nothing Then
                oGridMain.OnMouseOver(e.X, e.Y)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub picturebox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox2.Paint
        Try
            oGridMain.DrawColumns(e.Graphics)
            oGridMain.DrawRows(e.Graphics)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Private Sub PictureBox3_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox3.MouseMove
        Try
            ActivePicturebox = "PictureBox3"
            If oGridOffSet IsNot Nothing Then
                oGridOffSet.OnMouseOver(e.X, e.Y)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Private Sub PictureBox3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox3.Paint
        Try
            oGridOffSet.DrawColumns(e.Graphics)
            oGridOffSet.DrawRows(e.Graphics)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ' Avg Cost
    Private Sub PictureBox4_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox4.MouseDown
        Try
            If ofrmSetting.Visible = True Then Exit Sub

            ' Read-only grid: a click only reports the row through OpenWith and opens no editor.
            If oGridAvgCost.OnMouseDown(e.X, e.Y) Then
                Dim Row As Integer = 0
                Row = oGridAvgCost.RowSel
                If Not IsDBNull(oGridAvgCost) Then
                    ' This grid has three rows above its data, so the offsets are 3 here instead
                    ' of the 2 used by the main and offset grids.
                    If Row > 2 AndAlso Row <> (m_Row + 3) Then
                        RaiseEvent OpenWith(oGridAvgCost.TextMatrix(Row, 1))
                    Else
                        RaiseEvent OpenWith("")
                    End If
                Else
                    RaiseEvent OpenWith("")
                End If

            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Private Sub PictureBox4_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox4.MouseMove
        Try
            ActivePicturebox = "PictureBox4"
            If oGridAvgCost IsNot Nothing Then
                oGridAvgCost.OnMouseOver(e.X, e.Y)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Private Sub PictureBox4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox4.Paint
        Try
            oGridAvgCost.DrawColumns(e.Graphics)
            oGridAvgCost.DrawRows(e.Graphics)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub


#Region " AutoComplete "

    ''' <summary>
    ''' Opening the list clears the wheel flag so that a pick from the open list is accepted by
    ''' SelectedValueChanged.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.DropDown
        Me.bIsMouseWheel = False
    End Sub
    ''' <summary>
    ''' KeyDown handles Enter only in auto-complete mode (m_AutoComplete True), while KeyPress
    ''' handles it only when m_AutoComplete is False, so each Enter commits through a single path.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        Try
            If Me.ComboBox_AutoComplete.Visible = False Then Exit Sub
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                ' bIsKeyDown is True when SelectedValueChanged has just committed the same text,
                ' which prevents a second commit for the Enter that follows.
                If Me.m_AutoComplete = True AndAlso Me.bIsKeyDown = False Then
                    Me.bIsKeyDown = False
                    SetEventCombo(ComboBox_AutoComplete.Text.ToUpper)
                End If
            End If
            Me.bIsKeyDown = False
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The combo is cleared and hidden first, so it is gone whichever branch runs below.
    ''' </summary>
    Public Sub SetEventCombo(ByVal strCombo As String)
        Try
            ComboBox_AutoComplete.Text = ""
            ComboBox_AutoComplete.Visible = False
            ' Empty input clears the main grid and repaints the head, main and offset boxes;
            ' PictureBox4 is not refreshed here.
            If strCombo = "" Then
                ClearGridMain()
                CheckStepAgian()
                PictureBox1.Refresh()   '   Head
                PictureBox2.Refresh()   '   Main
                PictureBox3.Refresh()   '   OffSet
            Else
                ' Text rejected by CheckInAutoComplete stops after CheckStepAgian, and no
                ' web-service call is made.
                If CheckInAutoComplete(strCombo) = False Then
                    CheckStepAgian()
                    Exit Sub
                End If
                GetWebServices(strCombo)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        Try
            If Me.ComboBox_AutoComplete.Visible = False Then Exit Sub
            ' Character 13 is the carriage return that the Enter key produces.
            If Asc(e.KeyChar) = 13 Then
                If Me.m_AutoComplete = False Then
                    Me.bIsKeyDown = False
                    Me.SetEventCombo(Me.ComboBox_AutoComplete.Text.ToUpper)
                End If
            End If
            Me.bIsKeyDown = False
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Private Sub ComboBox_AutoComplete_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseClick
        RaiseEvent Active()
    End Sub
    ''' <summary>
    ''' Wheel turns over a closed or hidden combo set bIsMouseWheel so that the selection changes
    ''' they cause are not committed; turns over an open, visible list are allowed.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel
        Try
            If Me.ComboBox_AutoComplete.DroppedDown = True And Me.ComboBox_AutoComplete.Visible = True Then
                Me.bIsMouseWheel = False
            Else
                Me.bIsMouseWheel = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        Try
            If Me.m_AutoComplete = True Then
                ' Commits only a selection made with the mouse or keyboard on a visible combo,
                ' never one caused by a stray wheel turn.
                If Me.bIsMouseWheel = True Then Exit Sub
                If ComboBox_AutoComplete.Visible = False Then Exit Sub

                ' Set before committing so that the KeyDown for any following Enter skips its own
                ' commit.
                Me.bIsKeyDown = True    ' call key down
                Me.SetEventCombo(Me.ComboBox_AutoComplete.Text.ToUpper)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

#End Region

#Region " Technical  "

    Private Sub ComboBox_LS_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_LS.KeyDown
        Try
            ' Every key clears FlagLS, and only Enter sets it again, so SelectionChangeCommitted
            ' replays Enter only after the last key pressed was Enter.
            FlagLS = False
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                FlagLS = True
                ComboBox_LS.Visible = False
                ' The LS value is stored only when the row already has text in column 1.
                If Not oGridMain.TextMatrix(oPages.ActivePage.ActiveMain.Row, 1) = "" Then
                    RefreshTextMatrix(oPages.ActivePage.ActiveMain.Row, 2, ComboBox_LS.Text.ToUpper)
                    oPages.ActivePage.ActiveMain.LS = ComboBox_LS.Text.ToUpper
                    If ChkValueCal() = True Then
                        CalCulatePortTFEX()
                        RefreshText()
                    End If
                    ' The offset entry and offset grid cell at the same index are kept equal to
                    ' the main LS value.
                    oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).LS = ComboBox_LS.Text.ToUpper
                    oGridOffSet.TextMatrix(oPages.ActivePage.ActiveMain.Row, 2) = ComboBox_LS.Text.ToUpper
                    ' Focus moves on to the date editor of the same row, the next column.
                    ShowDateTimePicker(oPages.ActivePage.ActiveMain.Row)
                    ' ItemChanged carries the page index, the list index (grid row minus 2), a
                    ' field key and the new value.
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "LSList", oPages.ActivePage.ActiveMain.LS)
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    Private Sub ComboBox_LS_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_LS.SelectionChangeCommitted
        Try
            ' A committed selection is handled exactly like pressing Enter.
            If FlagLS Then ComboBox_LS_KeyDown(sender, New KeyEventArgs(Keys.Enter))
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Covers the editor being hidden without Enter, for example by a click elsewhere: Tag holds
    ''' the row the combo was opened on.
    ''' </summary>
    Private Sub ComboBox_LS_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_LS.VisibleChanged
        Try
            If Loaded = False Then Exit Sub
            ' Only an LS cell that is still empty gets filled, using the combo's current text; a
            ' cell that was already set is left as it is.
            If ComboBox_LS.Visible = False And oGridMain.TextMatrix(ComboBox_LS.Tag, 2) = "" Then
                If Not ComboBox_LS.Tag = Nothing Then
                    If Not oGridMain.TextMatrix(oPages.ActivePage.ActiveMain.Row, 1) = "" Then
                        ' The grid receives the text as typed, while the page model and the offset
                        ' entry receive it upper-cased.
                        RefreshTextMatrix(oPages.ActivePage.ActiveMain.Row, 2, ComboBox_LS.Text)
                        oPages.ActivePage.ActiveMain.LS = ComboBox_LS.Text.ToUpper
                        oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).LS = ComboBox_LS.Text.ToUpper
                        oGridOffSet.TextMatrix(oPages.ActivePage.ActiveMain.Row, 2) = ComboBox_LS.Text.ToUpper
                        PictureBox3.Refresh()
                        RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "LSList", oPages.ActivePage.ActiveMain.LS)
                    End If
                End If
            ElseIf ComboBox_LS.Visible = True Then
                ' Remembers the row being edited each time the combo is shown.
                ComboBox_LS.Tag = oPages.ActivePage.ActiveMain.Row
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Private Sub dtpMain_CloseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpMain.CloseUp
        Try
            ' Closing the drop-down calendar commits the date, as if Enter had been pressed.
            dtpMain_KeyDown(sender, New KeyEventArgs(Keys.Enter))
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    Private Sub dtpMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dtpMain.KeyDown
        Try
            If e.KeyCode = System.Windows.Forms.Keys.Enter Then
                dtpMain.Visible = False
                ' The grid shows the date as dd/MM/yy, while the model stores it as yyyy-MM-dd.
                RefreshTextMatrix(oPages.ActivePage.ActiveMain.Row, 3, dtpMain.Value.ToString("dd/MM/yy"))
                oPages.ActivePage.ActiveMain.DateTime = dtpMain.Value.ToString("yyyy-MM-dd")
                If ChkValueCal() = True Then
                    CalCulatePortTFEX()
                    RefreshText()
                End If
                ' Focus moves on to the price editor of the same row.
                ShowTextBox_Price(oPages.ActivePage.ActiveMain.Row)
                Dim dateMain, dateOffSet As String
                If Not oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).DateTime = "" Then
                    dateMain = oPages.ActivePage.ActiveMain.DateTime
                    dateOffSet = oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).DateTime
                    ' DateDiff(main, offset) <= 0 means the offset date is on or before the main
                    ' date; if the offset falls two days earlier, the result is -2 and the offset
                    ' date is raised to the main date in both the model and offset grid column 6.
                    If DateDiff(DateInterval.Day, CDate(dateMain), CDate(dateOffSet)) <= 0 Then
                        oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).DateTime = CDate(dateMain).ToString("yyyy-MM-dd")
                        oGridOffSet.TextMatrix(oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).Row, 6) = CDate(dateMain).ToString("dd/MM/yy")
                    End If
                    ' Raised whenever the row has an offset date, carrying the offset date as its
                    ' value.
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "DateOffSetList", oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).DateTime)
                End If
                ' DateList is raised on every committed Enter, after any DateOffSetList change.
                RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "DateList", oPages.ActivePage.ActiveMain.DateTime)
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fills an empty date cell with the picker's current value when the editor is hidden without
    ''' Enter; unlike the Enter path, it does not recalculate, refresh or move to the next editor.
    ''' </summary>
    Private Sub dtpMain_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpMain.VisibleChanged
        Try
            If Loaded = False Then Exit Sub
            If dtpMain.Visible = False And oGridMain.TextMatrix(dtpMain.Tag, 3) = "" Then
                RefreshTextMatrix(dtpMain.Tag, 3, dtpMain.Value.ToString("dd/MM/yy"))
                oPages.ActivePage.ActiveMain.DateTime = dtpMain.Value.ToString("yyyy-MM-dd")
                Dim dateMain, dateOffSet As String
                If Not oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).DateTime = "" Then
                    ' Here dateOffSet holds the main date and dateMain holds the offset date, so
                    ' the test is the same as in dtpMain_KeyDown: the offset date is raised to the
                    ' main date when it is not later.
                    dateOffSet = oPages.ActivePage.ActiveMain.DateTime
                    dateMain = oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).DateTime
                    If DateDiff(DateInterval.Day, CDate(dateOffSet), CDate(dateMain)) <= 0 Then
                        oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).DateTime = CDate(dateOffSet).ToString("yyyy-MM-dd")
                        oGridOffSet.TextMatrix(oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).Row, 6) = CDate(dateOffSet).ToString("dd/MM/yy")
                    End If
                    RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "DateOffSetList", oPages.ActivePage.ListOfOffSets.OffSet(oPages.ActivePage.ActiveMain.Row - 2).DateTime)
                End If
                RaiseEvent ItemChanged(oPages.ListOfPages.IndexOf(oPages.ActivePage), oPages.ActivePage.ActiveMain.Row - 2, "DateList", oPages.ActivePage.ActiveMain.DateTime)
            ElseIf dtpMain.Visible = True Then
                ' Remembers the grid row the picker was opened on, which the hide branch uses as
                ' the cell to fill.
                dtpMain.Tag = oPages.ActivePage.ActiveMain.Row
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub


#End Region

End Class
