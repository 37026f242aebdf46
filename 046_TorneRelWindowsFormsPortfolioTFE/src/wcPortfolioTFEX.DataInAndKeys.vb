' Handles live price messages, keyboard navigation of the symbol editor, grid resets, one-time
' setup and mouse clicks for the portfolio control. DataIn parses a message through oMsg, matches
' its symbol against the mains of every page in oPages, updates their prices and cell colours,
' then recalculates the portfolio once and starts a flash timer for the rows that changed on the
' active page. OnSpaceBar, OnEsc and CheckStepAgian share rrow_ and oPages.ActivePage.ActiveMain
' to move the inline symbol combo up and down the main grid, where grid row r holds main index r -
' 2. LoadControl draws the grids once, guarded by Loaded and FlagPainGrid, and sets m_Row, which
' the navigation and reset code use as the main row count. ClearAllGridList blanks the active
' page's three grids, zeroes its totals and rewrites the header and totals rows.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports System
Imports TorneRel.Libraries.Serialization
Imports System.Timers
Imports System.Threading

Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

#Region "Constructor"

#End Region

#Region "Methods"

    ' Description Load control

    Private Sub wcPortfolioTFEX_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ' Description OnClick Event

    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnSetting.MouseClick, TextBox_CashBalance.MouseClick, tabPortfolio.MouseClick, tabMain.MouseClick, tabOffSet.MouseClick, tabAvgCost.MouseClick, PictureBox3.MouseClick, PictureBox1.MouseClick, PictureBox2.MouseClick, PictureBox4.MouseClick, Panel2.MouseClick, Panel3.MouseClick, Panel1.MouseClick, Panel4.MouseClick
        ' A click on any of the listed controls raises Active for the host, but clicks are ignored
        ' while the setting form is shown.
        If ofrmSetting.Visible = True Then Exit Sub
        RaiseEvent Active()
    End Sub

    ' Description OnMouseDown Event
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Try
            Dim row1, col1 As Integer
            ' If Setting Form visible then exit sub
            If ofrmSetting.Visible = True Then Exit Sub
            'Default OnMouse Event
            ComboBox_AutoComplete.Visible = False
            ' The inline editors are hidden first so none is left over a cell the click has moved
            ' away from; TextBox_CashBalance is not hidden here, since the branch below may show
            ' it.
            ComboBox_LS.Visible = False
            dtpMain.Visible = False
            TextBox_Price.Visible = False
            TextBox_Contract.Visible = False
            'Check Grid Hide
            If oGridHead.OnMouseDown(e.X, e.Y) = True Then
                ' The selected cell is read only when oGridHead reports that the press landed on
                ' it and FlagGetWs is set; the same flag gates the editing paths in this file.
                If FlagGetWs = True Then
                    col1 = 0
                    row1 = 0
                    col1 = CLng(oGridHead.ColSel)
                    row1 = CLng(oGridHead.RowSel)
                    '******************** Open Menu ****************
                    If oGridHead IsNot Nothing Then
                        ' OpenWith is raised with an empty symbol for any hit on the head grid,
                        ' not only on the cash balance cell.
                        RaiseEvent OpenWith("")
                    End If
                    ' Row 2, column 1 of the head grid is the cell where ClearAllGridList writes
                    ' the cash balance, so only that cell opens the cash balance editor.
                    If row1 = 2 AndAlso col1 = 1 Then
                        GetDC()
                        ShowTextBox_CashBalance(row1)
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are passed to DetectErrorMsg with "DeclaringType, method signature" as the
            ' location; every method here follows the same pattern.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Because the guards below sit inside the Try, the Finally block still runs on these early
    ''' exits. When pages exist it clears the column 6 backgrounds and resets both update flags.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Try
            If (text = "") = True Then Exit Sub
            If oPages Is Nothing = True Then Exit Sub
            If (oPages.ListOfPages.Count = 0) = True Then Exit Sub
            GetDC()
            Dim strPreviousPrice As String = ""
            Dim strCurrentPrice As String
            Dim arr1 As New ArrayList
            Dim arr2 As New ArrayList
            Dim oPages1 As New clsPages
            ' oMsg keeps the parsed message. Only the types "3S", "3N" and "3X" go on; any other
            ' type leaves through the Finally block.
            oMsg.DataInMsg(text)
            If (oMsg.MsgType = "3S" OrElse oMsg.MsgType = "3N" OrElse oMsg.MsgType = "3X") = False Then
                Exit Sub
            End If
            ' Each message type stores the symbol at its own field position, so it is read through
            ' that type's TFEX_* enum. strCurrentPrice holds that symbol.
            If oMsg.MsgType = "3N" Then
                strCurrentPrice = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.Symbol)
            ElseIf oMsg.MsgType = "3X" Then
                strCurrentPrice = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3X.Symbol)
            Else
                strCurrentPrice = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.Symbol)
            End If
            ' Every page is scanned, not only the active one, so mains on pages in the background
            ' also receive new prices.
            If (oPages Is Nothing = False And oPages.ListOfPages.Count = 0 = False) AndAlso FlagGetWs = True Then
                For Each oPage As clsPages In oPages.ListOfPages
                    For Each oMain1 As clsMain In oPage.ListOfMains.Mains
                        If (oMain1.Symbol = "") = False Then
                            ' Both sides are trimmed before comparing. A symbol that appears in
                            ' several mains or pages updates each of them.
                            If Trim(oMain1.Symbol) = Trim(strCurrentPrice) Then
                                If oMsg.MsgType = "3S" Then
                                    ' bUpdateDataIn records that at least one row matched, so the
                                    ' portfolio is recalculated once after the loop rather than
                                    ' once per row.
                                    bUpdateDataIn = True
                                    ' The old Last is kept to detect a real price change. Last and
                                    ' Chg are reformatted with the row's own format string; with
                                    ' "0.00", a field of "850.1" becomes "850.10".
                                    strPreviousPrice = oMain1.Last
                                    oMain1.Last = (CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.Last))).ToString(oMain1.FormatStringLast)
                                    oMain1.Chg = (CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3S.Chg))).ToString(oMain1.FormatStringLast)
                                    ' For "3S", Ceiling and Floor are taken by position from the
                                    ' last two fields rather than through the enum, and they are
                                    ' stored without formatting.
                                    oMain1.Ceiling = oMsg.GetValue(oMsg.GetFieldCount - 2)
                                    oMain1.Floor = oMsg.GetValue(oMsg.GetFieldCount - 1)

                                    ' Colours and grid text change only when the price actually
                                    ' moved. A repeat of the same Last leaves the row untouched.
                                    If ((CDbl(strPreviousPrice) = CDbl(oMain1.Last)) = False) Then
                                        ' GetCompareColor gets the change with 0 as the reference,
                                        ' and the result colours the symbol column 1 and the last
                                        ' price column 6 alike.
                                        oGridMain.ForeColorMatrix(oMain1.Row, 1) = GetCompareColor(0, CDbl(oMain1.Chg))
                                        oGridMain.ForeColorMatrix(oMain1.Row, 6) = GetCompareColor(0, CDbl(oMain1.Chg))
                                        If Not oGridMain.TextMatrix(oMain1.Row, 1) = "" Then ' ****** ADD for check Symbol == "" ? not assing color
                                            ' Update Last price on sub page
                                            oGridMain.TextMatrix(oMain1.Row, 6) = (CDbl(oMain1.Last)).ToString(oMain1.FormatStringLast)
                                            ' Only rows of the active page go into the flash
                                            ' lists. For a match on another page, the oGridMain
                                            ' cell at that row index only has its column 6
                                            ' background reset.
                                            If oPages.ListOfPages.IndexOf(oPages.ActivePage) = oPages.ListOfPages.IndexOf(oPage) Then
                                                oPages1.ListOfMains.Mains.Add(oMain1)
                                                FlagDataIn = True
                                                ' Rows that are not offset go to arr1 and offset
                                                ' rows go to arr2. clsFlashActive receives the two
                                                ' lists separately.
                                                If oMain1.StatusOffSet = False Then
                                                    arr1.Add((oMain1.Row))
                                                Else
                                                    arr2.Add((oMain1.Row))
                                                End If
                                            Else
                                                oGridMain.BackColorMatrix(oMain1.Row, 6) = m_BgColor
                                            End If
                                        End If
                                    End If
                                ElseIf oMsg.MsgType = "3N" Then
                                    ' A "3N" message updates Ceiling and Floor only when it has
                                    ' more than 15 fields. Colours are redrawn from the Chg
                                    ' already stored, because this type does not change Last or
                                    ' Chg.
                                    If oMsg.GetFieldCount() > 15 Then
                                        bUpdateDataIn = True
                                        oMain1.Ceiling = (CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.Ceiling))).ToString(oMain1.FormatStringLast)
                                        oMain1.Floor = (CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3N.Floor))).ToString(oMain1.FormatStringLast)
                                        oGridMain.ForeColorMatrix(oMain1.Row, 1) = GetCompareColor(0, CDbl(oMain1.Chg))
                                        oGridMain.ForeColorMatrix(oMain1.Row, 6) = GetCompareColor(0, CDbl(oMain1.Chg))
                                    End If
                                ElseIf oMsg.MsgType = "3X" Then
                                    ' A "3X" message updates Ceiling and Floor with no field-count
                                    ' check.
                                    bUpdateDataIn = True
                                    oMain1.Ceiling = (CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3X.Ceiling))).ToString(oMain1.FormatStringLast)
                                    oMain1.Floor = (CDbl(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.TFEX_3X.Floor))).ToString(oMain1.FormatStringLast)
                                    oGridMain.ForeColorMatrix(oMain1.Row, 1) = GetCompareColor(0, CDbl(oMain1.Chg))
                                    oGridMain.ForeColorMatrix(oMain1.Row, 6) = GetCompareColor(0, CDbl(oMain1.Chg))
                                End If
                            End If
                        End If
                    Next
                Next
                ' The portfolio is recalculated and the text refreshed once, after all pages have
                ' been scanned.
                If bUpdateDataIn = True Then
                    ' Calculate Portfolio Value
                    CalCulatePortTFEX()
                    RefreshText()
                    ' A flash starts only if an active-page row changed and the active page is of
                    ' type Main. No SynchronizingObject is set, so Elapsed fires every 1000 ms on
                    ' a thread-pool thread and calls FlashBgActive with this control, column 6,
                    ' the grid and both row lists.
                    If FlagDataIn = True AndAlso oPages.ActivePage.TypePages = clsPages.TypePage.Main Then
                        Dim timer1 As New System.Timers.Timer
                        Dim FlashActive As New clsFlashActive(Me, 6, oGridMain, arr1, arr2)
                        timer1.Enabled = True
                        timer1.Interval = 1000
                        AddHandler timer1.Elapsed, AddressOf FlashActive.FlashBgActive
                    End If
                    ' All four picture boxes are repainted so the new text and colours show.
                    PictureBox1.Refresh()
                    PictureBox2.Refresh()
                    PictureBox3.Refresh()
                    PictureBox4.Refresh()
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            ' This runs after success, early exit or error. If no active-page row was queued to
            ' flash, the column 6 backgrounds are restored. Both flags are then cleared so the
            ' next message starts fresh.
            If (oPages Is Nothing = False AndAlso (oPages.ListOfPages.Count = 0) = False) Then
                If FlagDataIn = False Then
                    ClearBgDataIn()
                End If
            End If
            FlagDataIn = False
            bUpdateDataIn = False
        End Try
    End Sub
    ''' <summary>
    ''' Restores column 6 backgrounds on the active page: offset rows with a symbol get
    ''' m_HighLightColor, and all other rows get m_BgColor. If oPages or its ActivePage is missing,
    ''' the exception is caught and logged.
    ''' </summary>
    Public Sub ClearBgDataIn()
        Try
            For Each oMain As clsMain In oPages.ActivePage.ListOfMains.Mains
                If oMain.Symbol = "" = False Then
                    If oMain.StatusOffSet = False Then
                        oGridMain.BackColorMatrix(oMain.Row, 6) = m_BgColor
                    Else
                        oGridMain.BackColorMatrix(oMain.Row, 6) = m_HighLightColor
                    End If
                Else
                    oGridMain.BackColorMatrix(oMain.Row, 6) = m_BgColor
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Esc does nothing while the setting form is open. If the current edit row has no symbol,
    ''' CheckStepAgian first steps the active main back one row, and then every inline editor,
    ''' including the offset editors, is hidden.
    ''' </summary>
    Public Sub OnEsc()
        Try
            If ofrmSetting.Visible = True Then Exit Sub

            If rrow_ <> 0 Then
                If oGridMain.TextMatrix(rrow_, 1) = "" Then
                    CheckStepAgian()
                End If
            End If
            TextBox_CashBalance.Visible = False
            ComboBox_AutoComplete.Visible = False
            ComboBox_LS.Visible = False
            dtpMain.Visible = False
            TextBox_Price.Visible = False
            TextBox_Contract.Visible = False
            TextBox_OffSetPrice.Visible = False
            dtpOffSet.Visible = False
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Space moves the edit row down by one and opens the symbol combo over column 1 of that row.
    ''' Nothing happens until FlagGetWs is set.
    ''' </summary>
    Public Sub OnSpaceBar()
        If ofrmSetting.Visible = True Then Exit Sub
        Try
            SetVisible()
            If FlagGetWs = True Then
                If oPages.ActivePage.ListOfMains Is Nothing = True Then
                    Exit Sub
                End If
                If oPages.ActivePage.ActiveMain Is Nothing = False Then
                    ' With an active main, the next main is chosen by list index, wrapping to
                    ' Mains(0) when its Row is past the main count or is 1 or less. With 10 mains
                    ' at rows 2 to 11, Row 10 (index 8) moves to Mains(9), while Row 11 wraps to
                    ' Mains(0).
                    If oPages.ActivePage.ActiveMain.Row > oPages.ActivePage.ListOfMains.Mains.Count Or oPages.ActivePage.ActiveMain.Row <= 1 Then
                        oPages.ActivePage.ActiveMain = oPages.ActivePage.ListOfMains.Mains(0)
                    Else
                        Dim i As Integer
                        i = oPages.ActivePage.ListOfMains.Mains.IndexOf(oPages.ActivePage.ActiveMain)
                        oPages.ActivePage.ActiveMain = oPages.ActivePage.ListOfMains.Mains(i + 1)
                    End If
                    rrow_ = oPages.ActivePage.ActiveMain.Row
                Else
                    ' Without an active main, rrow_ wraps against m_Row instead. With m_Row = 10,
                    ' rrow_ 10 becomes 11 and selects Mains(9), while rrow_ 11 resets to 2 and
                    ' selects Mains(0).
                    If rrow_ > m_Row Or rrow_ <= 1 Then
                        rrow_ = 2
                    Else
                        rrow_ += 1
                    End If
                    oPages.ActivePage.ActiveMain = oPages.ActivePage.ListOfMains.Mains(rrow_ - 2)
                End If

                ' A new Font is built from the current settings. It is disposed when the combo
                ' already has an equal font; otherwise the combo keeps it.
                Dim fFont As Font = New Font(m_FontName, m_FontSize)

                If ComboBox_AutoComplete.Font.Equals(fFont) Then
                    fFont.Dispose()
                Else
                    ComboBox_AutoComplete.Font = fFont
                End If
                ' The combo shows the row's current symbol and sits exactly over cell (rrow_, 1),
                ' with the width of column 1. It then takes focus.
                ComboBox_AutoComplete.Text = (oGridMain.TextMatrix(rrow_, 1))
                ComboBox_AutoComplete.Left = oGridMain.GetCellLeft(rrow_, 1)
                ComboBox_AutoComplete.Top = oGridMain.GetCellTop(rrow_, 1)
                ComboBox_AutoComplete.Width = oGridMain.ColumnWidth(1)
                ComboBox_AutoComplete.Visible = True
                ComboBox_AutoComplete.Focus()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Moves the active main back one place. The index comes from ActiveMain when set, otherwise
    ''' from rrow_ - 2. Index 4 selects Mains(3), and rrow_ follows its Row. Index 0 jumps to
    ''' Mains(oGridMain.Rows - 3), and in that branch rrow_ keeps its value.
    ''' </summary>
    Private Sub CheckStepAgian()
        Dim indexOf As Integer = 0
        Try
            If oPages.ActivePage.ActiveMain Is Nothing = False Then
                indexOf = oPages.ActivePage.ListOfMains.Mains.IndexOf(oPages.ActivePage.ActiveMain)
            Else
                indexOf = rrow_ - 2
            End If
            If indexOf = 0 Then
                oPages.ActivePage.ActiveMain = oPages.ActivePage.ListOfMains.Mains(oGridMain.Rows - 3)

            Else
                oPages.ActivePage.ActiveMain = oPages.ActivePage.ListOfMains.Mains(indexOf - 1)
                rrow_ = oPages.ActivePage.ActiveMain.Row
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Resets the active page's portfolio view: blanks the main, offset and average cost grids,
    ''' zeroes the page totals, recomputes the margin and cash figures, and writes them to the
    ''' header and totals rows.
    ''' </summary>
    Public Sub ClearAllGridList()
        Try
            Dim r, c As Single
            Dim strText As String
            ' ***** Add 25 Auge 2010
            If (oPages Is Nothing = False And (oPages.ListOfPages.Count = 0) = False) Then
                ClearBgDataIn()
            End If
            'clear grid support symbol main
            '************
            For r = 2 To oPages.ActivePage.ListOfMains.Mains.Count + 1
                If (oGridMain.TextMatrix(r, 1) = "") = False Then
                    For c = 1 To 8
                        oGridMain.TextMatrix(r, c) = ""
                        If oGridMain.BackColorMatrix(r, c) = m_HighLightColor Then
                            oGridMain.BackColorMatrix(r, c) = m_BgColor
                        End If
                    Next
                    bIsMouseWheel = False
                Else
                    For c = 1 To 8
                        oGridMain.TextMatrix(r, c) = ""
                        strText = oGridMain.TextMatrix(r, c)
                        If strText = "" OrElse oGridMain.BackColorMatrix(r, c) = m_HighLightColor OrElse oGridMain.BackColorMatrix(r, c) = m_FlashColor Then
                            oGridMain.BackColorMatrix(r, c) = m_BgColor
                        End If
                    Next
                End If
            Next
            '************
            'clear grid offset symbol
            For r = 2 To oPages.ActivePage.ListOfOffSets.OffSet.Count + 1
                If (oGridOffSet.TextMatrix(r, 1) = "") = False Then
                    For c = 1 To 8
                        oGridOffSet.TextMatrix(r, c) = ""
                    Next
                    bIsMouseWheel = False
                End If
            Next
            'clear avg
            '************
            For r = 3 To oGridAvgCost.Rows - 1
                If (oGridAvgCost.TextMatrix(r, 1) = "") = False Then
                    For c = 1 To 8
                        oGridAvgCost.TextMatrix(r, c) = ""
                    Next
                    bIsMouseWheel = False
                End If
            Next
            oGridAvgCost.TextMatrix(oGridAvgCost.Rows, 6) = ""
            oGridAvgCost.TextMatrix(oGridAvgCost.Rows, 7) = ""
            '****************
            ' Add new version 3 (12 apr 2011 )
            oPages.ActivePage.CashBalance = m_CashBalance
            '****************
            ' Add new version 3 (13 apr 2011 )
            oPages.ActivePage.NETCost = 0
            oPages.ActivePage.NETPL = 0
            oPages.ActivePage.NETCash = 0
            ' The margin values sync in one direction only. A zero control value takes the page's
            ' value, and a nonzero one overwrites the page. With m_NETIM = 0 and a page NETIM of
            ' 5000, m_NETIM becomes 5000.
            If m_NETIM = 0 Then
                m_NETIM = oPages.ActivePage.NETIM
            Else
                oPages.ActivePage.NETIM = m_NETIM
            End If

            If m_NETMM = 0 Then
                m_NETMM = oPages.ActivePage.NETMM
            Else
                oPages.ActivePage.NETMM = m_NETMM
            End If
            ' Contract, net and P/L sums are zeroed for both the main and the offset lists.
            oPages.ActivePage.SumContractMain = 0
            oPages.ActivePage.SumNetMain = 0
            oPages.ActivePage.SumPLMain = 0
            oPages.ActivePage.SumContractMain = 0
            oPages.ActivePage.SumContractOffSet = 0
            oPages.ActivePage.SumNetOffSet = 0
            oPages.ActivePage.SumPLOffSet = 0
            oPages.ActivePage.SumContractOffSet = 0

            ' The control's cost, P/L and cash fields mirror the page values just zeroed.
            m_NETCost = oPages.ActivePage.NETCost
            m_NETPL = oPages.ActivePage.NETPL
            m_NETCash = oPages.ActivePage.NETCash
            '**************
            If m_CashBalance <> 0 Then
                ' The cash balance is written and announced only when it is nonzero, formatted
                ' like 1234567.5 to "1,234,567.50".
                oGridHead.TextMatrix(2, 1) = oPages.ActivePage.CashBalance.ToString("#,##0.00")
                RaiseEvent UpdateCashBalance(oPages.ActivePage.CashBalance.ToString("#,##0.00"))
            End If
            ' The page recalculates its IM/MM sums, NETCash and NetCM before any of them is
            ' written out.
            oPages.ActivePage.CalSumNETIM_NETMM(m_NETIM, m_NETMM)
            oPages.ActivePage.CalNETCash()
            oPages.ActivePage.CalSumNetCM()
            'reset grid contract main
            If oPages.ActivePage.SumContractMain = 0 = True Then
                ' The totals row of the main grid is m_Row + 2. A zero total shows as blank, and
                ' the contract count has no decimals.
                oGridMain.TextMatrix(m_Row + 2, 5) = ""
            Else
                oGridMain.TextMatrix(m_Row + 2, 5) = CDbl(oPages.ActivePage.SumContractMain).ToString("#,##0")
            End If
            'reset grid Net Main
            If oPages.ActivePage.SumNetMain = 0 Then
                oGridMain.TextMatrix(m_Row + 2, 7) = ""
            Else
                oGridMain.TextMatrix(m_Row + 2, 7) = oPages.ActivePage.SumNetMain.ToString("#,##0.00")
            End If
            ''reset grid PL main
            If oPages.ActivePage.SumPLMain = 0 Then
                oGridMain.TextMatrix(m_Row + 2, 8) = ""
            Else
                oGridMain.TextMatrix(m_Row + 2, 8) = oPages.ActivePage.SumPLMain.ToString("#,##0.00")
            End If
            ''reset NETCost
            If oPages.ActivePage.NETCost = 0 Then
                ' In header row 2, a zero cost, P/L, cash, IM, MM or CM shows as "-" instead of
                ' 0.00.
                oGridHead.TextMatrix(2, 2) = "-"

            Else
                oGridHead.TextMatrix(2, 2) = oPages.ActivePage.NETCost.ToString("#,##0.00")
            End If
            If oPages.ActivePage.NETPL = 0 Then
                oGridHead.TextMatrix(2, 3) = "-"
            Else
                oGridHead.TextMatrix(2, 3) = oPages.ActivePage.NETPL.ToString("#,##0.00")
            End If
            If oPages.ActivePage.NETCash = 0 Then
                oGridHead.TextMatrix(2, 4) = "-"
            Else
                oGridHead.TextMatrix(2, 4) = oPages.ActivePage.NETCash.ToString("#,##0.00")
            End If
            If oPages.ActivePage.NETIM = 0 Then
                oGridHead.TextMatrix(2, 6) = "-"
            Else
                oGridHead.TextMatrix(2, 6) = oPages.ActivePage.NETIM.ToString("#,##0.00")
            End If

            If oPages.ActivePage.NETMM = 0 Then
                oGridHead.TextMatrix(2, 7) = "-"
            Else
                oGridHead.TextMatrix(2, 7) = oPages.ActivePage.NETMM.ToString("#,##0.00")
            End If

            If oPages.ActivePage.NETCM = 0 Then
                oGridHead.TextMatrix(2, 8) = "-"
            Else
                oGridHead.TextMatrix(2, 8) = oPages.ActivePage.NETCM.ToString("#,##0.00")
            End If
            'reset grid Net offset
            If oPages.ActivePage.SumNetOffSet = 0 Then
                ' The offset totals row also uses m_Row + 2, which is taken from the main list's
                ' count.
                oGridOffSet.TextMatrix(m_Row + 2, 7) = ""
            Else
                oGridOffSet.TextMatrix(m_Row + 2, 7) = oPages.ActivePage.SumNetOffSet.ToString("#,##0.00")
            End If
            ''reset grid PL offset
            If oPages.ActivePage.SumPLOffSet = 0 Then
                oGridOffSet.TextMatrix(m_Row + 2, 8) = ""
            Else
                oGridOffSet.TextMatrix(m_Row + 2, 8) = oPages.ActivePage.SumPLOffSet.ToString("#,##0.00")
            End If
            ' After the format strings are applied the grids are repainted. The Finally block
            ' repaints PictureBox1 once more when loaded, even after an error.
            SetFormatString()
            PictureBox1.Refresh()
            PictureBox2.Refresh()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        Finally
            If Loaded = True Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Runs once: a later call does nothing after Loaded is set. Because Loaded is set last, an
    ''' exception earlier in the method leaves it False, so the next call starts again. The active
    ''' page is forced to Main type, and m_Row is taken from its main count before the four grids
    ''' are drawn.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Loaded = False Then
                'For Release version 3 (02 Dec 2009)
                'Assign Max contract
                m_MaxContract = CInt(MAX_CONTRACT_LIMIT)
                '** clear dc **
                GetDC()
                SetArrTextColumnGrid()
                If FlagPainGrid = False Then
                    oPages.ActivePage.TypePages = clsPages.TypePage.Main
                    m_Row = oPages.ActivePage.ListOfMains.Mains.Count
                    DrawGridHead()
                    DrawGridMain()
                    DrawGridOffSet()
                    DrawGridAvgCost()
                    FlagPainGrid = True
                End If
                ' *** Add autocomplete panel (28 Dec 2009)
                initialAutoComplete()
                ' *** Edit by Setting (25 Oct 2010)
                SetGridColor()
                SetBgColor()
                SetBgTextBoxColor()
                SetFontTextBoxColor()
                SetMinColumnWidth()
                SetFontName()
                SetFontSize()
                ' Default values are fetched only when neither margin value has been set.
                If m_NETIM = 0 AndAlso m_NETMM = 0 Then
                    GetWebServicesDefault()
                End If
                Loaded = True

            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Forwards an error to the host application through the SendErrorMsg event.
    ''' </summary>
    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub
    ''' <summary>
    ''' A double-click on the main grid raises OpenWith with the row's column 1 text unless it is
    ''' "Enter", even when that text is empty. Then, for a data row with a symbol, once FlagGetWs is
    ''' set, it raises DoubleClickColumn with the row and column passed as strings.
    ''' </summary>
    Private Sub PictureBox2_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDoubleClick
        Try
            Dim symbol1 As String
            'First check Grid Main is visible

            If oGridMain.OnMouseDown(e.X, e.Y) = True Then
                symbol1 = ""
                Dim rrow1 As Integer
                Dim ccol1 As Integer

                ccol1 = CLng(oGridMain.ColSel)
                rrow1 = CLng(oGridMain.RowSel)

                '**************** Show Buy Sell Order Form ****************
                If oGridMain IsNot Nothing AndAlso oGridMain.TextMatrix(rrow1, 1) = "Enter" = False Then
                    RaiseEvent OpenWith(oGridMain.TextMatrix(rrow1, 1))
                End If

                '******************** Add Symbol to Sub Page when Double Click **************
                If rrow1 > 1 AndAlso rrow1 < oGridMain.Rows AndAlso FlagGetWs = True Then
                    symbol1 = oGridMain.TextMatrix(rrow1, 1)
                    If symbol1 <> "" Then
                        RaiseEvent DoubleClickColumn(symbol1, CStr(rrow1), CStr(ccol1))
                    End If
                End If

            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
    End Sub

End Class
