' Runs the compare-average-volume user control: LoadControl creates the grid objects for the
' chosen layout, applies styling, fills the filter text boxes and then calls GetWebService. The
' layout is either one vertical grid or a left and right pair of horizontal grids, and the grid
' methods switch on m_CompareAvgType so that only that layout's grids are touched. All grids are
' painted onto PictureBox1, so methods that change grid state end with PictureBox1.Refresh. Mouse
' events on the picture box are hit-tested against the grids and raise OpenWith, Drag,
' DoubleClickColumn and Activated, but only while the class-level FlagGetWs is True. The
' advance-mode permission decides whether the filter toolbar is shown or enabled, and whether its
' values are reset.
Option Explicit On
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Web.Services.Protocols
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.EncryptCharacter
Partial Public Class wcCompareAVGVol
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Blanks every data cell from row 2 and column 2 onward, resets column 1's fore colour to
    ''' m_NoChgColor, and puts the header cell (1, 7) back to "%Chg". The bLoaded guard matters
    ''' because the grid objects are only created inside LoadControl; before that they are Nothing.
    ''' </summary>
    Private Sub ClearGrid()
        Dim i As Byte
        Dim j As Byte
        Dim k As Byte
        Dim l As Byte
        Try
            If bLoaded Then
                Select Case m_CompareAvgType
                    Case enumCompareAvgType.Vertical
                        oGridVertical.TextMatrix(1, 7) = "%Chg"
                        ' Byte counters cap the loops at 255 rows and columns, and the column
                        ' bound comes from ColWidth, so both horizontal grids are cleared across
                        ' the same column range.
                        For i = 2 To oGridVertical.Rows
                            For j = 2 To ColWidth.Length - 1
                                oGridVertical.ForeColorMatrix(i, 1) = m_NoChgColor
                                oGridVertical.TextMatrix(i, j) = ""
                            Next
                        Next
                    Case enumCompareAvgType.Horizontal
                        oGridHorizonLeft.TextMatrix(1, 7) = "%Chg"
                        oGridHorizonRight.TextMatrix(1, 7) = "%Chg"
                        For k = 2 To oGridHorizonLeft.Rows
                            For l = 2 To ColWidth.Length - 1
                                oGridHorizonLeft.ForeColorMatrix(k, 1) = m_NoChgColor
                                oGridHorizonLeft.TextMatrix(k, l) = ""
                                oGridHorizonRight.ForeColorMatrix(k, 1) = m_NoChgColor
                                oGridHorizonRight.TextMatrix(k, l) = ""
                            Next
                        Next
                End Select
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            ' Each method here reports failures through DetectErrorMsg, tagged with its declaring
            ' type and signature, and then returns, so an exception stops the method midway
            ' without reaching the caller.
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Only page 0 can show the top-menu panel, in one of three states: Disable shows it greyed
    ''' out, Useable shows it enabled, and any other permission hides it. Every other page hides and
    ''' disables the panel whatever the permission is.
    ''' </summary>
    Private Sub DisableAdvanceMode()
        Try
            If bytPage = 0 Then
                If Permission.DisplayAdvanceMode = enumPermission.Disable Then
                    pnltsTopMenu.Visible = True
                    pnltsTopMenu.Enabled = False
                ElseIf Permission.DisplayAdvanceMode = enumPermission.Useable Then
                    pnltsTopMenu.Visible = True
                    pnltsTopMenu.Enabled = True
                Else
                    pnltsTopMenu.Visible = False
                    pnltsTopMenu.Enabled = False
                End If
            Else
                pnltsTopMenu.Enabled = False
                pnltsTopMenu.Visible = False
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Sets each column to a percentage of the picture box width, with a per-column minimum from
    ''' arrMinWidthCol. Index 0 is skipped because both loops start at 1. Example for the vertical
    ''' grid: ColWidth(i) = 10 and Width = 800 give 80; with a minimum of 60 the column stays at 80.
    ''' </summary>
    Private Sub ResizePictureBox()
        Dim lngTempColWidth As Double
        Dim i As Byte
        Dim j As Byte
        Dim k As Byte = 0

        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    For i = 1 To ColWidth.Length - 1
                        lngTempColWidth = ColWidth(i) * PictureBox1.Width / 100
                        lngTempColWidth = Math.Round(lngTempColWidth)
                        If (Math.Round(lngTempColWidth)) < CDbl(arrMinWidthCol(i)) Then
                            lngTempColWidth = arrMinWidthCol(i)
                        End If
                        oGridVertical.ColumnWidth(i) = lngTempColWidth
                    Next
                    oGridVertical.TopPos = 1
                Case enumCompareAvgType.Horizontal
                    ' The horizontal pass runs twice (k = 0 and 1), repositioning both grids and
                    ' resetting every column width on each pass.
                    For k = 0 To 1
                        oGridHorizonLeft.TopPos = 1
                        oGridHorizonRight.TopPos = 1
                        oGridHorizonRight.LeftPos = oGridHorizonLeft.Width
                        oGridHorizonLeft.LeftPos = 0

                        For j = 1 To ColWidth.Length - 1
                            lngTempColWidth = ColWidth(j) * PictureBox1.Width / 100
                            ' The two horizontal grids share the width, so each column gets half
                            ' of the rounded share. For example, 10% of 800 gives 80, halved to
                            ' 40; if arrMinWidthCol(j) is 50, the column becomes 50 in both grids.
                            lngTempColWidth = Math.Round(lngTempColWidth) / 2
                            If lngTempColWidth < CDbl(arrMinWidthCol(j)) Then
                                lngTempColWidth = CDbl(arrMinWidthCol(j))

                            End If
                            oGridHorizonLeft.ColumnWidth(j) = Math.Round(lngTempColWidth)
                            oGridHorizonRight.ColumnWidth(j) = Math.Round(lngTempColWidth)
                            GetDC()
                        Next
                        GetDC()
                    Next
            End Select
            ' Positions are applied again after the widths change, because the right grid's
            ' LeftPos is taken from the left grid's Width.
            SetGridPosition()
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Sets the Next and Prev buttons from bytPage's place in arrCompareAvgDay. Page 0 disables
    ''' Next, the last index disables Prev, and any page in between enables both. With a single
    ''' entry, page 0 matches the first branch. When the array is Nothing or empty, the buttons are
    ''' left as they are.
    ''' </summary>
    Private Sub CheckButton()
        Try
            If Not arrCompareAvgDay Is Nothing Then
                If arrCompareAvgDay.Length >= 1 Then
                    If bytPage = 0 Then
                        tsbtnNext.Enabled = False
                        tsbtnPrev.Enabled = True

                    ElseIf bytPage = arrCompareAvgDay.Length - 1 Then
                        tsbtnNext.Enabled = True
                        tsbtnPrev.Enabled = False
                    Else
                        tsbtnNext.Enabled = True
                        tsbtnPrev.Enabled = True
                    End If
                End If
            End If

        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Sends the asynchronous ReturnValueAsync request only while FlagGetDay is True, then clears
    ''' the flag. Later calls do nothing until something sets FlagGetDay back to True.
    ''' </summary>
    Private Sub Get5Day()
        If FlagGetDay = True Then
            wsDay.ReturnValueAsync(m_KeyAuth, "028", "")
            FlagGetDay = False
        End If
    End Sub

    ''' <summary>
    ''' Both horizontal grids sit at top 1, with the right grid starting where the left one ends. If
    ''' the left grid's Width is 400, the right grid's LeftPos becomes 400, and the mouse handlers
    ''' use that boundary to decide which grid was hit.
    ''' </summary>
    Private Sub SetGridPosition()
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    oGridVertical.TopPos = 1
                Case enumCompareAvgType.Horizontal
                    oGridHorizonLeft.TopPos = 1
                    oGridHorizonRight.TopPos = 1
                    oGridHorizonRight.LeftPos = oGridHorizonLeft.Width
                    oGridHorizonLeft.LeftPos = 0
            End Select
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole setup only while bLoaded is False. The grid objects must exist before
    ''' DrawGrid and the colour, font and position setters touch them, so they are created first,
    ''' and only for the current layout.
    ''' </summary>
    Public Sub LoadControl()
        Try
            ' If any step throws, the Catch exits before bLoaded is set, so the next call repeats
            ' the full setup from the beginning, including creating new grid objects.
            If bLoaded = False Then
                tsTopMenu.Visible = False
                pnlTopMenu.Enabled = False
                If m_CompareAvgType = enumCompareAvgType.Horizontal Then
                    oGridHorizonLeft = New clsGridList.clsGridList()
                    oGridHorizonRight = New clsGridList.clsGridList()
                Else
                    oGridVertical = New clsGridList.clsGridList()
                End If


                ' The stored Exclude flags are copied into the checkboxes before the grid and
                ' style setup runs.
                chkExcludeDW.Checked = ExcludeDW
                chkExcludeDR.Checked = ExcludeDR
                chkExcludeW.Checked = ExcludeW
                chkExcludeETF.Checked = ExcludeETF
                Call GetDC()
                Call SetarrTextCol()
                Call SetMinColumnWidth()
                Call DrawGrid()
                Call SetFormatString()

                Call SetFontSize()
                Call SetFontName()
                Call SetGridColor()
                Call SetBgColor()
                Call SetGridPosition()
                Call SetTextBoxColor()
                Call SetToolStripColor()
                Call SetToolStripRenderMode()
                Call SetToolStripComboBox()
                Call SetChgPChgStyleToDefault()

                ' EnableLoading is raised before the filter parameters are filled and before
                ' GetWebService is called.
                RaiseEvent EnableLoading()
                Call InitialParameter()

                ' Without Useable advance mode, the filter fields and their text boxes are reset
                ' here, after InitialParameter has filled them.
                Call RestorePermission()
                Call SetPermission()
                Call DisableAdvanceMode()
                If DisplayAdvanceMode = enumPermission.Useable Then
                ElseIf DisplayAdvanceMode = enumPermission.Disable Then
                Else
                End If
                Call SetAllCheckBoxStyle()
                ' The data request comes last, after the filter values and permissions have been
                ' settled, so it sees the final text box and field values.
                Call GetWebService()
                Call SetToolTipText()
            End If
            ' Runs on every call, including calls made after loading, so each call still repaints
            ' the picture box.
            bLoaded = True
            PictureBox1.Refresh()
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' On the first load, each filter field takes its permission default. On later loads, numeric
    ''' values are only capped from above: PChg and AvgVal5 at their permission maxima, and PBuyVol
    ''' and PSellVol at "100" (for example, "150" becomes "100"). Blank or non-numeric values are
    ''' kept as they are, and PCMPR is not capped. Each field is then copied into its text box.
    ''' </summary>
    Private Sub InitialParameter()
        Try
            If bFirstLoad = True Then
                PChg = Permission.DefaultPChg
                AvgVal5 = Permission.DefaultAvgVal5
                PBuyVol = Permission.DefaultPBuyVol
                PSellVol = Permission.DefaultPSellVol
                PChg = Permission.DefaultPChg
            Else
                If IsNumeric(PChg) = True Then
                    If CDbl(PChg) > Permission.MaxPChg Then
                        PChg = Permission.MaxPChg
                    End If
                End If


                If IsNumeric(PBuyVol) = True Then
                    If CDbl(PBuyVol) > 100 Then
                        PBuyVol = "100"
                    End If
                End If

                If IsNumeric(AvgVal5) = True Then
                    If CDbl(AvgVal5) > Permission.MaxAvgVal5 Then
                        AvgVal5 = Permission.MaxAvgVal5
                    End If
                End If


                If IsNumeric(PSellVol) = True Then
                    If CDbl(PSellVol) > 100 Then
                        PSellVol = "100"
                    End If
                End If

            End If
            tstxtPChg.Text = PChg
            tstxtAvgVal5.Text = AvgVal5
            tstxtPCMPR.Text = PCMPR
            tstxtPBuyVol.Text = PBuyVol
            tstxtPSellVol.Text = PSellVol
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' When advance mode is anything other than Useable, AvgVal5 goes back to its permission
    ''' default and the other four filter fields become blank. The text boxes are rewritten so that
    ''' they match the fields.
    ''' </summary>
    Private Sub RestorePermission()
        Try
            If DisplayAdvanceMode <> enumPermission.Useable Then
                AvgVal5 = Permission.DefaultAvgVal5
                PCMPR = ""
                PBuyVol = ""
                PSellVol = ""
                PChg = ""
                tstxtPChg.Text = PChg
                tstxtAvgVal5.Text = AvgVal5
                tstxtPCMPR.Text = PCMPR
                tstxtPBuyVol.Text = PBuyVol
                tstxtPSellVol.Text = PSellVol
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Reloads only when the filter text differs from the stored values. When
    ''' CheckIsValidInputParam rejects the input, nothing changes at all.
    ''' </summary>
    Private Sub CheckIsValueChange()
        ' This local FlagGetWs hides the class-level one, so the flag that gates the mouse
        ' handlers is not changed here.
        Dim FlagGetWs As Boolean
        Dim AvgVal5Temp As String
        Dim PCMPRTemp As String
        Dim PBuyVolTemp As String
        Dim PSellVolTemp As String
        Dim PChgTemp As String
        Try
            AvgVal5Temp = tstxtAvgVal5.Text
            PCMPRTemp = tstxtPCMPR.Text
            PBuyVolTemp = tstxtPBuyVol.Text
            PSellVolTemp = tstxtPSellVol.Text
            PChgTemp = tstxtPChg.Text

            If CheckIsValidInputParam() = True Then

                ' Numeric entries are normalised to "#,##0.00" before comparing, so "1500" becomes
                ' "1,500.00". The comparison is a plain string comparison, so a stored value held
                ' in another format counts as a change.
                If IsNumeric(AvgVal5Temp) = True Then
                    AvgVal5Temp = Format(CDbl(AvgVal5Temp), "#,##0.00")
                End If
                If IsNumeric(PCMPRTemp) = True Then
                    PCMPRTemp = Format(CDbl(PCMPRTemp), "#,##0.00")
                End If
                If IsNumeric(PBuyVolTemp) = True Then
                    PBuyVolTemp = Format(CDbl(PBuyVolTemp), "#,##0.00")
                End If
                If IsNumeric(PSellVolTemp) = True Then
                    PSellVolTemp = Format(CDbl(PSellVolTemp), "#,##0.00")
                End If
                If IsNumeric(PChgTemp) = True Then
                    PChgTemp = Format(CDbl(PChgTemp), "#,##0.00")
                End If

                If AvgVal5Temp = AvgVal5 Then
                    If PCMPRTemp = PCMPR Then
                        If PBuyVolTemp = PBuyVol Then
                            If PSellVol = PSellVolTemp Then
                                If PChg = PChgTemp Then
                                    ' When all five values match, the jump skips setting the flag,
                                    ' so the else branch runs and writes the stored values back
                                    ' into the text boxes. This undoes any formatting-only edits.
                                    GoTo Setvalue
                                End If
                            End If
                        End If
                    End If
                End If

                FlagGetWs = True
Setvalue:
                If FlagGetWs = True Then
                    ' When a value changed, InitialCondition runs before GetWebService. The stored
                    ' fields themselves are not updated from the text boxes here.
                    Call InitialCondition()
                    Call GetWebService()
                Else
                    tstxtAvgVal5.Text = AvgVal5
                    tstxtPCMPR.Text = PCMPR
                    tstxtPBuyVol.Text = PBuyVol
                    tstxtPSellVol.Text = PSellVol
                    tstxtPChg.Text = PChg
                End If
            End If

        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The toolbar is visible for both Useable and Disable and hidden otherwise. Enabling the panel
    ''' is handled separately by DisableAdvanceMode.
    ''' </summary>
    Private Sub SetPermission()
        Try
            If Permission.DisplayAdvanceMode = enumPermission.Useable Then
                tsTopMenu.Visible = True
            ElseIf Permission.DisplayAdvanceMode = enumPermission.Disable Then
                tsTopMenu.Visible = True
            Else
                tsTopMenu.Visible = False
            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Tooltips show the allowed range for each filter, taken from the permission maxima, and are
    ''' set only when the toolbar can be shown (Useable or Disable). Any other mode leaves the
    ''' tooltips as they were.
    ''' </summary>
    Private Sub SetToolTipText()
        Try
            If Permission.DisplayAdvanceMode = enumPermission.Useable OrElse Permission.DisplayAdvanceMode = enumPermission.Disable Then
                tstxtAvgVal5.ToolTipText = "AvgVal5(M฿) (Only 0.00 - " & Format(CDbl(Permission.MaxAvgVal5), "#,##0.00") & " or Blank)"
                tstxtPCMPR.ToolTipText = "%CMPR (Only 0.00 - " & Format(CDbl(Permission.MaxPCMPR), "#,##0.00") & " or Blank)"
                tstxtPBuyVol.ToolTipText = "%BuyVol (Only 0.00 - 100.00" & " or Blank)"
                tstxtPSellVol.ToolTipText = "%SellVol (Only 0.00 - 100.00" & " or Blank)"
                tstxtPChg.ToolTipText = "%Chg (Limit " & Format(CDbl(Permission.MaxPChg), "#,##0.00") & " or Blank)"

            End If
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub
    Private Sub wcCompareAVGVol_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' The grids of the current layout are drawn on each paint, so the Refresh that follows each
    ''' change shows them.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        For Each oGrid As clsGridList.clsGridList In {oGridVertical, oGridHorizonLeft, oGridHorizonRight}
            ' Only the current layout's grids were created in LoadControl, so the grids of the
            ' other layout are Nothing and are skipped.
            If oGrid IsNot Nothing Then
                oGrid.DrawColumns(e.Graphics)
                oGrid.DrawRows(e.Graphics)
            End If
        Next
    End Sub

    ''' <summary>
    ''' A double-click raises DoubleClickColumn only for the Last or PChg column of a non-empty data
    ''' row, and only when bIsToDay is True. The PChg column is also ignored while its style is
    ''' enumChgPChgStyle.PChg.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        If FlagGetWs = False Then Exit Sub
        Dim ColSel As Byte
        Dim RowSel As Byte
        Dim strSymbol As String
        Dim PrevSymbol As clsSymbol
        Dim SortSymbol As clsSymbol
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    If oGridVertical.OnMouseDown(e.X, e.Y) = True Then
                        RowSel = oGridVertical.RowSel
                        ColSel = oGridVertical.ColSel
                        ' Rows 0 and 1 are headers, so grid row RowSel maps to symbol index RowSel
                        ' - 2; for example, row 2 is item 0.
                        If RowSel <= 1 OrElse RowSel > oGridVertical.Rows OrElse oGridVertical.TextMatrix(RowSel, 2) = "" Then Exit Sub
                        PrevSymbol = oListOfSymbol.Symbols.Item(RowSel - 2)
                        strSymbol = PrevSymbol.Symbol
                        If strSymbol <> "" Then
                            If ColSel = enumCompareAvgCol.Last OrElse ColSel = enumCompareAvgCol.PChg Then
                                If bIsToDay = True Then
                                    If ColSel = enumCompareAvgCol.PChg AndAlso ChgPChgVerticalStyle = enumChgPChgStyle.PChg Then Exit Sub
                                    RaiseEvent DoubleClickColumn(strSymbol, RowSel, ColSel)
                                End If
                            End If
                        End If
                    End If
                Case enumCompareAvgType.Horizontal
                    ' The left grid is tested first. If it accepts the point but the row is a
                    ' header or is empty, the Exit Sub returns before the right grid is tested.
                    If oGridHorizonLeft.OnMouseDown(e.X, e.Y) = True Then
                        RowSel = oGridHorizonLeft.RowSel
                        ColSel = oGridHorizonLeft.ColSel
                        If RowSel <= 1 OrElse RowSel > oGridHorizonLeft.Rows OrElse oGridHorizonLeft.TextMatrix(RowSel, 2) = "" Then Exit Sub
                        PrevSymbol = oListOfSymbol.Symbols.Item(RowSel - 2)
                        strSymbol = PrevSymbol.Symbol
                        If strSymbol <> "" Then
                            If ColSel = enumCompareAvgHorCol.Last OrElse ColSel = enumCompareAvgHorCol.PChg Then
                                If bIsToDay = True Then
                                    If ColSel = enumCompareAvgHorCol.PChg AndAlso ChgPChgHorizontalLeftStyle = enumChgPChgStyle.PChg Then Exit Sub
                                    RaiseEvent DoubleClickColumn(strSymbol, RowSel, ColSel)
                                End If
                            End If
                        End If
                    End If
                    If oGridHorizonRight.OnMouseDown(e.X, e.Y) = True Then
                        RowSel = oGridHorizonRight.RowSel
                        ColSel = oGridHorizonRight.ColSel
                        If RowSel <= 1 OrElse RowSel > oGridHorizonRight.Rows OrElse oGridHorizonRight.TextMatrix(RowSel, 2) = "" Then Exit Sub
                        ' Right-grid rows map to symbol index RowSel + 13, so row 2 of the right
                        ' grid reads item 15 of the same list.
                        SortSymbol = oListOfSymbol.Symbols.Item(RowSel + 13)
                        strSymbol = SortSymbol.Symbol
                        If strSymbol <> "" Then
                            If ColSel = enumCompareAvgHorCol.Last OrElse ColSel = enumCompareAvgHorCol.PChg Then
                                If bIsToDay = True Then
                                    If ColSel = enumCompareAvgHorCol.PChg AndAlso ChgPChgHorizontalRightStyle = enumChgPChgStyle.PChg Then Exit Sub
                                    RaiseEvent DoubleClickColumn(strSymbol, RowSel, ColSel)
                                End If
                            End If
                        End If
                    End If

            End Select
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Activated is raised on every press while FlagGetWs is True, before any hit test. A hit on a
    ''' data row raises OpenWith with that row's symbol, and a header row or an "Enter" row raises
    ''' OpenWith with an empty string. Pressing a non-empty symbol cell also raises Drag with the
    ''' symbol and its colour.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        Dim ColSel As Byte
        Dim RowSel As Byte
        If FlagGetWs = False Then Exit Sub
        RaiseEvent Activated()
        Try

            Select Case m_CompareAvgType
                Case enumCompareAvgType.Horizontal
                    If Not oGridHorizonLeft Is Nothing AndAlso FlagGetWs = True Then
                        ' A left-grid hit must also fall within the left grid's width. The Exit
                        ' Sub that follows means a point accepted by the left grid is never
                        ' offered to the right grid.
                        If oGridHorizonLeft.OnMouseDown(e.X, e.Y) = True AndAlso e.X <= oGridHorizonLeft.Width Then
                            RowSel = oGridHorizonLeft.RowSel
                            ColSel = oGridHorizonLeft.ColSel

                            If Not oGridHorizonLeft Is Nothing Then
                                If oGridHorizonLeft.TextMatrix(RowSel, enumCompareAvgHorCol.SerialNo) <> "Enter" AndAlso RowSel > 1 Then
                                    RaiseEvent OpenWith(oGridHorizonLeft.TextMatrix(RowSel, enumCompareAvgHorCol.StockSymbol))
                                Else
                                    RaiseEvent OpenWith("")
                                End If
                            End If
                            If RowSel <> 1 AndAlso ColSel = enumCompareAvgHorCol.StockSymbol Then
                                If Not oGridHorizonLeft Is Nothing Then
                                    If oGridHorizonLeft.TextMatrix(RowSel, ColSel) <> "" AndAlso oGridHorizonLeft.TextMatrix(RowSel, ColSel) <> "Enter" Then
                                        RaiseEvent Drag(oGridHorizonLeft.TextMatrix(RowSel, ColSel), oGridHorizonLeft.ForeColorMatrix(RowSel, ColSel))
                                    End If
                                End If
                            End If
                            Exit Sub
                        End If
                    End If
                    If Not oGridHorizonRight Is Nothing AndAlso FlagGetWs = True Then
                        ' The right grid accepts only points at or beyond its LeftPos, which
                        ' SetGridPosition sets to the left grid's width.
                        If oGridHorizonRight.OnMouseDown(e.X, e.Y) = True AndAlso e.X >= oGridHorizonRight.LeftPos Then
                            RowSel = oGridHorizonRight.RowSel
                            ColSel = oGridHorizonRight.ColSel

                            If Not oGridHorizonRight Is Nothing Then
                                If oGridHorizonRight.TextMatrix(RowSel, enumCompareAvgHorCol.SerialNo) <> "Enter" AndAlso RowSel > 1 Then
                                    RaiseEvent OpenWith(oGridHorizonRight.TextMatrix(RowSel, enumCompareAvgHorCol.StockSymbol))
                                Else
                                    RaiseEvent OpenWith("")
                                End If
                            End If

                            If RowSel <> 1 AndAlso ColSel = enumCompareAvgHorCol.StockSymbol Then
                                If Not oGridHorizonRight Is Nothing Then
                                    If oGridHorizonRight.TextMatrix(RowSel, ColSel) <> "" AndAlso oGridHorizonRight.TextMatrix(RowSel, ColSel) <> "Enter" Then
                                        RaiseEvent Drag(oGridHorizonRight.TextMatrix(RowSel, ColSel), oGridHorizonRight.ForeColorMatrix(RowSel, ColSel))
                                    End If
                                End If
                            End If
                        End If
                        ' Once both grid objects exist, this exit runs whether or not the right
                        ' grid was hit.
                        Exit Sub
                    End If
                Case enumCompareAvgType.Vertical
                    If Not oGridVertical Is Nothing AndAlso FlagGetWs = True Then
                        If oGridVertical.OnMouseDown(e.X, e.Y) = True Then
                            RowSel = oGridVertical.RowSel
                            ColSel = oGridVertical.ColSel
                            If Not oGridVertical Is Nothing Then
                                ' The vertical grid is read with the horizontal column indices,
                                ' SerialNo and StockSymbol, for its Enter check, symbol lookup and
                                ' drag test.
                                If oGridVertical.TextMatrix(RowSel, enumCompareAvgHorCol.SerialNo) <> "Enter" AndAlso RowSel > 1 Then
                                    RaiseEvent OpenWith(oGridVertical.TextMatrix(RowSel, enumCompareAvgHorCol.StockSymbol))
                                Else
                                    RaiseEvent OpenWith("")
                                End If
                            End If

                            If RowSel <> 1 AndAlso ColSel = enumCompareAvgHorCol.StockSymbol Then
                                If Not oGridVertical Is Nothing Then
                                    If oGridVertical.TextMatrix(RowSel, ColSel) <> "" AndAlso oGridVertical.TextMatrix(RowSel, ColSel) <> "Enter" Then
                                        RaiseEvent Drag(oGridVertical.TextMatrix(RowSel, ColSel), oGridVertical.ForeColorMatrix(RowSel, ColSel))
                                    End If
                                End If
                            End If
                        End If
                        Exit Sub
                    End If
            End Select
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Routes hover to whichever grid lies under the cursor. In horizontal mode, the left grid
    ''' takes x up to LeftPos + Width and the right grid takes x from its own LeftPos. With a left
    ''' width of 400, a point at x = 400 is passed to both grids.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        If FlagGetWs = False Then Exit Sub
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    If Not oGridVertical Is Nothing Then
                        oGridVertical.OnMouseOver(e.X, e.Y)
                    End If
                Case enumCompareAvgType.Horizontal
                    If Not oGridHorizonLeft Is Nothing Then
                        If e.X <= oGridHorizonLeft.LeftPos + oGridHorizonLeft.Width Then
                            oGridHorizonLeft.OnMouseOver(e.X, e.Y)
                        End If
                    End If
                    If Not oGridHorizonRight Is Nothing Then
                        If e.X >= oGridHorizonRight.LeftPos Then
                            oGridHorizonRight.OnMouseOver(e.X, e.Y)
                        End If
                    End If

            End Select
        Catch ex As Exception
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex) : Exit Sub
        End Try
    End Sub

End Class
