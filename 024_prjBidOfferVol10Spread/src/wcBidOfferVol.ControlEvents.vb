' Turns mouse and keyboard input on the control into events for the host, using the price grid
' painted in PictureBox1 (oGridList) and the split grid painted in PictureBox2 (gGridlist). A hit
' on a grid cell gives a row and column, which map to events such as OpenBidOffPVol, SendBidOff,
' Drag, OpenWith and DoubleClickColumn. Clicking cell (1,1) places ComboBox_AutoComplete over that
' cell to take a new symbol. Enter or a list pick checks the symbol with CheckInAutoComplete
' before assigning SymbolList, and an empty entry runs ClearData. FlagKeyDown and FlagMouseWheel
' are shared by the combo handlers so that a list pick, Enter and wheel scrolling don't commit a
' symbol twice or by accident. The public Initial/Set methods parse "|"-separated records of
' ";"-separated fields into dictDisplayATOATC, dictDisplayMP and oListATOATC.
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class wcBidOfferVol
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Double-click works only on a grid hit. With a symbol loaded and the left button, a cell in
    ''' rows 7 to 16, columns 1 to 4, raises OpenBidOffPVol. Rows 1 and 2 then return, and every
    ''' other row raises DoubleClickColumn. So a double-click on row 8, column 3 raises
    ''' OpenBidOffPVol and then DoubleClickColumn(SymbolList, 8, 3).
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim oRow As Byte
        Dim oCol As Byte
        Try
            ' RowSel and ColSel are read only after the hit test returns True, so a click outside
            ' any cell does nothing.
            If oGridList.OnMouseDown(e.X, e.Y) Then
                oRow = oGridList.RowSel
                oCol = oGridList.ColSel
                If SymbolList <> "" AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                    Select Case oRow
                        Case 7 To 16
                            Select Case oCol
                                Case 1, 4
                                    RaiseEvent OpenBidOffPVol(m_SymbolList)
                                Case 2
                                    RaiseEvent OpenBidOffPVol(m_SymbolList)
                                Case 3
                                    RaiseEvent OpenBidOffPVol(m_SymbolList)
                            End Select
                    End Select
                End If

                Select Case oRow
                    Case 2, 1
                        Exit Sub
                End Select
                If SymbolList <> "" AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                    RaiseEvent DoubleClickColumn(SymbolList, oRow, oCol)
                End If


            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub


    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim oRow As Byte
        Dim oCol As Byte
        Try

            ' Activated is raised first on every press, even when the grid is missing or FlagGetWS
            ' is False.
            RaiseEvent Activated()

            If Not oGridList Is Nothing Then

                ' While FlagGetWS is False, presses on the grid raise nothing beyond Activated.
                If FlagGetWS = False Then Exit Sub


                If oGridList.OnMouseDown(e.X, e.Y) Then

                    oRow = oGridList.RowSel
                    oCol = oGridList.ColSel

                    ' A right click on any cell raises OpenWith, even when no symbol is loaded.
                    If e.Button = Windows.Forms.MouseButtons.Right Then
                        RaiseEvent OpenWith(m_SymbolList)
                    End If

                    If SymbolList <> "" AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                        Select Case oRow
                            Case 7 To 16

                                ' Only columns 2 and 3 go on to the send step. The empty cases
                                ' fall through, and any other column leaves the method.
                                Select Case oCol
                                    Case 2
                                    Case 3
                                    Case Else
                                        Exit Sub
                                End Select

                                '-----041211 : Add Send Bid Off-----'

                                If SymbolList <> "" AndAlso e.Clicks = 1 Then
                                    ' Only a single click sends. Column 2 sends the cell text as
                                    ' "BID" and column 3 as "OFF", both upper-cased from the
                                    ' TradeType names. A double click still gets a first press
                                    ' with Clicks = 1 here before the double-click handler runs.
                                    If oCol = 2 Then
                                        RaiseEvent SendBidOff(m_SymbolList, oGridList.TextMatrix(oRow, oCol), TradeType.BID.ToString.ToUpper)
                                    Else
                                        RaiseEvent SendBidOff(m_SymbolList, oGridList.TextMatrix(oRow, oCol), TradeType.OFF.ToString.ToUpper)
                                    End If

                                End If
                        End Select

                    End If


                    ' Cell (1,1) holds the symbol. A left press starts Drag with the symbol and
                    ' its colour, unless it is empty or the "Enter" placeholder that ClearData
                    ' writes, checked case-insensitively.
                    If oRow = 1 AndAlso oCol = 1 Then
                        'call the drag & drop event
                        If m_SymbolList = "" Then Exit Sub
                        If m_SymbolList.ToLower = "enter" Then Exit Sub
                        If e.Button = Windows.Forms.MouseButtons.Left Then
                            RaiseEvent Drag(m_SymbolList, oGridList.ForeColorMatrix(oRow, oCol))
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If Not oGridList Is Nothing Then
            ' Passes each move to the grid for hover tracking; the grid's MouseOver and MouseLeave
            ' events are handled further down.
            oGridList.OnMouseOver(e.X, e.Y)
        End If
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim oRow As Byte
        Dim oCol As Byte
        Dim oLeft As Double
        Dim oTop As Double
        Try

            If oGridList.OnMouseDown(e.X, e.Y) Then

                ' FlagGetWS gates the symbol editor just as it gates the press actions.
                If FlagGetWS = False Then Exit Sub

                If e.Button = Windows.Forms.MouseButtons.Left Then

                    ' A left release on cell (1,1) opens the symbol editor, and a left release on
                    ' any other cell hides it.
                    ComboBox_AutoComplete.BringToFront()
                    oRow = oGridList.RowSel
                    oCol = oGridList.ColSel
                    If oRow = 1 AndAlso oCol = 1 Then

                        Dim oSymbol As String = ""
                        ' Prefills the current symbol, or empty when oBidOfferVol is Nothing, as
                        ' it is after ClearData.
                        If Not (oBidOfferVol Is Nothing) Then oSymbol = oBidOfferVol.Symbol
                        ComboBox_AutoComplete.Text = oSymbol.ToUpper

                        oLeft = oGridList.GetCellLeft(oRow, oCol)
                        oTop = oGridList.GetCellTop(oRow, oCol)

                        ' The editor takes the cell's left and top and the column's width, so it
                        ' covers the symbol cell exactly. The Double values are converted to the
                        ' Integer properties by implicit rounding.
                        ComboBox_AutoComplete.Left = oLeft
                        ComboBox_AutoComplete.Top = oTop
                        ComboBox_AutoComplete.Width = oGridList.ColumnWidth(oCol)
                        ' Cleared so that the next Enter in KeyDown is not taken for a pick that
                        ' was already committed.
                        FlagKeyDown = False
                        ComboBox_AutoComplete.Visible = True
                        ComboBox_AutoComplete.BringToFront()
                        ComboBox_AutoComplete.Focus()

                    Else
                        ComboBox_AutoComplete.Visible = False
                    End If
                End If

            End If


        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' Columns are drawn before rows on every repaint.
        oGridList.DrawColumns(e.Graphics)
        oGridList.DrawRows(e.Graphics)
    End Sub

    Private Sub ComboBox_AutoComplete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.Click
        RaiseEvent Activated()
    End Sub

    Private Sub ComboBox_AutoComplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.DropDown
        ' Opening the list clears the wheel flag, so a pick made from it can commit in
        ' SelectedValueChanged.
        FlagMouseWheel = False
    End Sub

    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        Try
            ' In autocomplete mode Enter is handled here; with autocomplete off, KeyPress handles
            ' it, so only one path acts per mode. FlagKeyDown True means SelectedValueChanged has
            ' just committed, and this Enter is skipped.
            If ((e.KeyCode = Keys.Enter) AndAlso (m_AutoComplete = True) AndAlso (FlagKeyDown = False)) Then
                FlagKeyDown = False
                Dim tmpSymbol As String = ""
                tmpSymbol = Me.ComboBox_AutoComplete.Text.ToUpper()
                ComboBox_AutoComplete.Visible = False
                ' Submitting an empty box resets the whole control rather than keeping the old
                ' symbol.
                If tmpSymbol = "" Then
                    ClearData()
                    Exit Sub
                End If
                ' A symbol that fails CheckInAutoComplete is dropped silently: the editor is
                ' already hidden and SymbolList keeps its old value.
                If CheckInAutoComplete(tmpSymbol) = True Then
                    SymbolList = tmpSymbol
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            ' Reset in Finally so that a blocked or failed Enter never blocks the next one.
            FlagKeyDown = False
        End Try
    End Sub

    ''' <summary>
    ''' Puts the control back in its no-symbol state and shows "Enter" in the symbol cell. Its
    ''' Finally block always runs: it drops oBidOfferVol, repaints both grids, raises ItemChange
    ''' with an empty symbol and repositions the labels, even if an earlier step threw.
    ''' </summary>
    Private Sub ClearData()
        Dim oFont As Font
        Dim i As Integer
        Dim oRow As Byte
        Dim oCol As Byte
        Try
            SymbolList = ""
            m_SymbolList = ""
            RefreshFontColor(1, 1, m_NoChgColor)
            RefreshTextMatrix(1, 1, "Enter")
            lblFullName.Text = ""
            lblBid1.ForeColor = m_NoChgColor
            lblOff1.ForeColor = m_NoChgColor
            lblBid1.Text = Format(0, strDecimal)
            lblOff1.Text = Format(0, strDecimal)
            ' The Font(name, size) constructor gives a regular style, so any bold or other style
            ' on the two labels is removed.
            oFont = New Font(lblBid1.Font.Name, lblBid1.Font.Size)
            lblBid1.Font = oFont
            lblOff1.Font = oFont
            ' Clears the underline on the price cells (columns 2 and 3) of rows 7 to 16.
            For i = 7 To 16
                oGridList.TextUnderlineMatrix(i, 2) = False
                oGridList.TextUnderlineMatrix(i, 3) = False
            Next
            For oRow = 7 To oGridList.Rows
                For oCol = 1 To 4
                    ' Row oRow holds level oRow - 6, and only levels up to Parameter get values.
                    ' With Parameter = 5, rows 7 to 11 get zeros and row 12 onward goes blank.
                    ' Columns 2 and 3 get zero in strDecimal format and m_NoChgColor; columns 1
                    ' and 4 get "0" in m_VolumeColor.
                    If Parameter >= oRow - 6 Then
                        oGridList.TextAlignMatrix(oRow, oCol) = clsGridList.TextAlign.Right
                        If oCol = 2 OrElse oCol = 3 Then
                            RefreshFontColor(oRow, oCol, m_NoChgColor)
                            RefreshTextMatrix(oRow, oCol, Format(0, strDecimal))
                        Else
                            RefreshFontColor(oRow, oCol, m_VolumeColor)
                            RefreshTextMatrix(oRow, oCol, "0")
                        End If
                    Else
                        RefreshTextMatrix(oRow, oCol, "")
                    End If
                Next
            Next
            ' Resets the split grid to two equal halves. For a width of 201, 50 * 201 / 100 =
            ' 100.5, which Math.Round rounds to the even 100, and each side shows "50.00%".
            gGridlist.ColumnWidth(1) = Math.Round(50 * PictureBox2.Width / 100)
            gGridlist.ColumnWidth(2) = Math.Round(50 * PictureBox2.Width / 100)
            gGridlist.TextMatrix(1, 1) = CDbl(50).ToString("##0.00") & "%"
            gGridlist.TextMatrix(1, 2) = CDbl(50).ToString("##0.00") & "%"
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            oBidOfferVol = Nothing
            FlagMouseWheel = False
            PictureBox1.Refresh()
            PictureBox2.Refresh()
            RaiseEvent ItemChange("", m_BidOfferVolType)
            SetBid1Off1Position()
        End Try
    End Sub

    ''' <summary>
    ''' Same reset as ClearData, but the symbol stays: cell (1,1) shows m_SymbolList and
    ''' oBidOfferVol is kept. It raises no ItemChange, leaves the underlines as they are and
    ''' repaints only PictureBox2.
    ''' </summary>
    Private Sub ClearGridList()
        Dim oRow As Byte
        Dim oCol As Byte
        Try
            RefreshFontColor(1, 1, m_NoChgColor)
            RefreshTextMatrix(1, 1, m_SymbolList)
            lblFullName.ForeColor = m_NoChgColor
            lblFullName.Text = ""
            lblBid1.ForeColor = m_NoChgColor
            lblOff1.ForeColor = m_NoChgColor
            lblBid1.Text = Format(0, strDecimal)
            lblOff1.Text = Format(0, strDecimal)
            For oRow = 7 To oGridList.Rows
                For oCol = 1 To 4
                    If Parameter >= oRow - 6 Then
                        oGridList.TextAlignMatrix(oRow, oCol) = clsGridList.TextAlign.Right
                        If oCol = 2 OrElse oCol = 3 Then
                            RefreshFontColor(oRow, oCol, m_NoChgColor)
                            RefreshTextMatrix(oRow, oCol, Format(0, strDecimal))
                        Else
                            RefreshFontColor(oRow, oCol, m_VolumeColor)
                            RefreshTextMatrix(oRow, oCol, "0")
                        End If
                    Else
                        RefreshTextMatrix(oRow, oCol, "")
                    End If
                Next
            Next
            gGridlist.ColumnWidth(1) = Math.Round(50 * PictureBox2.Width / 100)
            gGridlist.ColumnWidth(2) = Math.Round(50 * PictureBox2.Width / 100)
            gGridlist.TextMatrix(1, 1) = CDbl(50).ToString("##0.00") & "%"
            gGridlist.TextMatrix(1, 2) = CDbl(50).ToString("##0.00") & "%"
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            PictureBox2.Refresh()
            SetBid1Off1Position()
        End Try
    End Sub

    ''' <summary>
    ''' m_AutoComplete switches the editor between a drop-down with suggestions and a plain box.
    ''' That choice also decides whether KeyDown or KeyPress handles Enter.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete Then
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                ComboBox_AutoComplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_AutoComplete.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        Try
            ' Character 13 is the carriage return produced by Enter. This path runs only when
            ' autocomplete is off.
            If Asc(e.KeyChar) = 13 AndAlso m_AutoComplete = False Then
                FlagKeyDown = False
                Dim tmpSymbol As String = ""
                tmpSymbol = Me.ComboBox_AutoComplete.Text.ToUpper()
                ComboBox_AutoComplete.Visible = False
                If tmpSymbol = "" Then
                    ClearData()
                    Exit Sub
                End If
                If CheckInAutoComplete(tmpSymbol) = True Then
                    SymbolList = tmpSymbol
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            FlagKeyDown = False
        End Try
    End Sub

    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel

        ' When the list is closed, the wheel changes the selected item directly. Setting the flag
        ' then stops SelectedValueChanged from committing a symbol the user only scrolled to.
        If ComboBox_AutoComplete.DroppedDown = True AndAlso ComboBox_AutoComplete.Visible = True Then
            FlagMouseWheel = False
        Else
            FlagMouseWheel = True
        End If

    End Sub

    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        Try
            ' Commits a list pick only in autocomplete mode, when the change is not from the wheel
            ' and the editor is showing. Hiding the editor before assigning makes later value
            ' changes fail the Visible test. FlagKeyDown = True makes the Enter KeyDown that may
            ' follow skip its own commit.
            If m_AutoComplete AndAlso FlagMouseWheel = False AndAlso ComboBox_AutoComplete.Visible = True Then
                FlagKeyDown = True
                Dim tmpSymbol As String = ""
                tmpSymbol = Me.ComboBox_AutoComplete.Text.ToUpper()
                ComboBox_AutoComplete.Visible = False
                If CheckInAutoComplete(tmpSymbol) = True Then
                    SymbolList = tmpSymbol
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        Try
            ' bLoaded stops layout work on resizes that come before the control is loaded. The
            ' editor is hidden because the cell positions move.
            If bLoaded = True Then

                ComboBox_AutoComplete.Visible = False
                ReSizePictureBox()
                PictureBox1.Refresh()
                PictureBox2.Refresh()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    Private Sub PictureBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox2.Paint
        gGridlist.DrawColumns(e.Graphics)
        gGridlist.DrawRows(e.Graphics)
    End Sub

    ''' <summary>
    ''' A press with any button on the labels, panels or split grid activates the control, raises
    ''' OpenWith and calls OnEsc.
    ''' </summary>
    Private Sub OnControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBid.MouseDown, lblOffer.MouseDown, pnlBid.MouseDown, pnlOff.MouseDown, lblBid1.MouseDown, lblOff1.MouseDown, pnlBid1.MouseDown, pnlOff1.MouseDown, lblFullName.MouseDown, pnlFullname.MouseDown, PictureBox2.MouseDown
        RaiseEvent Activated()
        RaiseEvent OpenWith(m_SymbolList)
        OnEsc()
    End Sub

    Private Sub pnlFullname_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblFullName.MouseHover, pnlFullname.MouseHover, PictureBox2.MouseHover, lblBid1.MouseHover, lblOff1.MouseHover, pnlBid1.MouseHover, pnlOff1.MouseHover
        RaiseEvent MouseLeaveColumn(False)
        ' Matched by control Name strings, so renaming one of these four controls stops it getting
        ' the hand cursor. The hand is shown only while a symbol is loaded.
        If (TypeOf sender Is Label AndAlso (CType(sender, Label).Name = "lblBid1" OrElse CType(sender, Label).Name = "lblOff1")) _
            OrElse (TypeOf sender Is Panel AndAlso (CType(sender, Panel).Name = "pnlBid1" OrElse CType(sender, Panel).Name = "pnlOff1")) Then

            If SymbolList <> "" Then
                If TypeOf sender Is Label Then
                    CType(sender, Label).Cursor = Cursors.Hand
                ElseIf TypeOf sender Is Panel Then
                    CType(sender, Panel).Cursor = Cursors.Hand
                End If
            Else
                If TypeOf sender Is Label Then
                    CType(sender, Label).Cursor = Cursors.Default
                ElseIf TypeOf sender Is Panel Then
                    CType(sender, Panel).Cursor = Cursors.Default
                End If
            End If
        Else
            If TypeOf sender Is Label Then
                CType(sender, Label).Cursor = Cursors.Default
            ElseIf TypeOf sender Is Panel Then
                CType(sender, Panel).Cursor = Cursors.Default
            End If
        End If
    End Sub

    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
        If oGridList Is Nothing Then Exit Sub
        ' With a symbol loaded, leaving a cell in rows 7 to 16, columns 1 to 4, restores the
        ' default cursor on PictureBox1.
        If SymbolList <> "" Then
            Select Case Row
                Case 7 To 16
                    Select Case Col
                        Case 1 To 4
                            PictureBox1.Cursor = Cursors.Default
                    End Select
            End Select
        End If
    End Sub

    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        If oGridList Is Nothing Then Exit Sub

        ' Raised for every hovered cell with its text and Nothing as the control, before the
        ' symbol check.
        RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col), Nothing)

        If SymbolList <> "" Then

            Select Case Row
                Case 7 To 16
                    Select Case Col
                        Case 1 To 4
                            PictureBox1.Cursor = Cursors.Hand

                    End Select
            End Select
        Else

            ' With no symbol, hovering a level cell clears its underline and redraws just that
            ' cell on gDC, without a full repaint.
            Select Case Row
                Case 7 To 16
                    Select Case Col
                        Case 1 To 4
                            oGridList.TextUnderlineMatrix(Row, Col) = False
                            PictureBox1.Cursor = Cursors.Default
                            Call oGridList.DrawCell(Row, Col, gDC)


                    End Select
            End Select

        End If

    End Sub

    Private Sub lblBid_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblBid.MouseLeave, pnlBid.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub lblOffer_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblOffer.MouseLeave, pnlOff.MouseLeave
        RaiseEvent MouseLeaveColumn(False)
    End Sub

    Private Sub lblBid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblBid.MouseMove
        RaiseEvent MouseOverColumn(lblBid.Text, lblBid)
    End Sub

    Private Sub lblOffer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblOffer.MouseMove
        RaiseEvent MouseOverColumn(lblOffer.Text, lblOffer)
    End Sub

    Private Sub pnlBid_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlBid.MouseMove
        ' The panel handlers pass the matching label's text but the panel itself as the control.
        RaiseEvent MouseOverColumn(lblBid.Text, pnlBid)
    End Sub

    Private Sub pnlOff_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pnlOff.MouseMove
        RaiseEvent MouseOverColumn(lblOffer.Text, pnlOff)
    End Sub

    ''' <summary>
    ''' Each call rebuilds dictDisplayATOATC from "status;name|status;name". Keys are trimmed and
    ''' upper-cased, and the first entry wins, so "a;x|A;y" stores only "A" with NameTime "X". A
    ''' non-blank entry without ";" throws, leaving the entries read before it.
    ''' </summary>
    Public Sub InitialDisplayATOATC(ByVal strRet As String)
        Dim arrItem() As String
        Dim arrData() As String
        Dim i As Byte
        Dim oItem As clsItemATOATCMP
        Try
            dictDisplayATOATC.Clear()
            If strRet <> "" Then
                arrData = Split(strRet, "|")
                For i = 0 To arrData.Length - 1
                    If arrData(i).Trim <> "" Then
                        arrItem = Split(arrData(i), ";")
                        oItem = New clsItemATOATCMP
                        oItem.MarketStatus = arrItem(0).Trim.ToUpper
                        oItem.NameTime = arrItem(1).Trim.ToUpper
                        If Not dictDisplayATOATC.ContainsKey(oItem.MarketStatus) Then
                            dictDisplayATOATC.Add(oItem.MarketStatus, oItem)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Same parsing and rules as InitialDisplayATOATC, into dictDisplayMP.
    ''' </summary>
    Public Sub InitialDisplayMP(ByVal strRet As String)
        Dim arrItem() As String
        Dim arrData() As String
        Dim i As Byte
        Dim oItem As clsItemATOATCMP
        Try
            dictDisplayMP.Clear()
            If strRet <> "" Then
                arrData = Split(strRet, "|")
                For i = 0 To arrData.Length - 1
                    If arrData(i).Trim <> "" Then
                        arrItem = Split(arrData(i), ";")
                        oItem = New clsItemATOATCMP
                        oItem.MarketStatus = arrItem(0).Trim.ToUpper
                        oItem.NameTime = arrItem(1).Trim.ToUpper
                        If Not dictDisplayMP.ContainsKey(oItem.MarketStatus) Then
                            dictDisplayMP.Add(oItem.MarketStatus, oItem)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Appends "start;end;name" records to oListATOATC.ListATOATC without clearing it, so repeated
    ''' calls add to the list, and the fields are stored untrimmed.
    ''' </summary>
    Public Sub SetAtoAtcTime(ByVal strRet As String)
        Dim arrData() As String = Nothing
        Dim oItem As clsItemATOATCMP = Nothing
        Dim i As Integer
        Try
            arrData = Split(strRet, "|")
            For i = 0 To UBound(arrData)
                If arrData(i).Trim = "" Then Continue For
                oItem = New clsItemATOATCMP
                ' Blank entries are skipped. A non-blank entry with fewer than three parts throws.
                ' Earlier items stay added, and the flag and the check below are skipped.
                oItem.StartTime = arrData(i).Split(";"c)(0)
                oItem.EndTime = arrData(i).Split(";"c)(1)
                oItem.NameTime = arrData(i).Split(";"c)(2)
                oListATOATC.ListATOATC.Add(oItem)
            Next
            ' Reached only after every record is added; it marks the times as received and runs
            ' CheckAtoAtcAgian with the new list.
            bGetTimeATOATC = True
            CheckAtoAtcAgian()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
End Class
