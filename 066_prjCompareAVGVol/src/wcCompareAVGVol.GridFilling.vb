' Fills the wcCompareAVGVol comparison grids from oListOfSymbol. The display is either one
' vertical grid or two horizontal grids, where list indexes 0 to 14 go on the left grid and index
' 15 onward on the right grid. AddDatatoGrid writes colors, underline flags and text straight into
' the grid matrices. RefreshDataToGrid walks every grid row, sends each cell through
' RefreshFontColor and RefreshTextMatrix, and blanks rows that have no list entry. Both share one
' column layout (1 rank, 2 Symbol, 3 AvgVol5, 4 TradeVol, 5 PCMPR, 6 Last, 7 Chg or PChg, 8
' AccVol), clear FlagAddData on entry, set it again only after a full pass, and hand any exception
' to DetectErrorMsg.
Imports clsGridList.clsGridList
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class wcCompareAVGVol
    Inherits System.Windows.Forms.UserControl

#Region "Global Variable"

#End Region

#Region "AddDataLastPrice"
    ''' <summary>
    ''' Writes each symbol in oListOfSymbol into the layout chosen by m_CompareAvgType, starting at
    ''' grid row 2 in every grid. It skips a row whose list entry is Nothing or whose Symbol is
    ''' empty and does not clear it. Blanking rows without a symbol happens only in
    ''' RefreshDataToGrid.
    ''' </summary>
    Private Sub AddDatatoGrid()
        ' a is the grid row being written, and i picks the horizontal pass: 0 for the left grid, 1
        ' for the right grid.
        Dim a, i As Byte
        Dim iChgColor, iPChgColor As Color
        Dim iColumColor As Color
        Dim oSymbol As clsSymbol
        Dim iRow As Byte
        Dim iCol As Byte
        Try
            ' Cleared first, so FlagAddData reads False for the whole fill. Only the last line of
            ' the Try sets it back to True, so an early return on an empty list or a caught
            ' exception leaves it False.
            FlagAddData = False
            ' With no symbols, nothing is written and every grid keeps its current contents.
            If oListOfSymbol.Symbols.Count <= 0 Then Return
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    ' The vertical layout puts list index iRow on grid row iRow + 2. Index 0 lands
                    ' on row 2 with rank "1.", and index 9 lands on row 11 with rank "10.".
                    For iRow = 0 To oListOfSymbol.Symbols.Count - 1
                        a = iRow + 2
                        oSymbol = oListOfSymbol.Symbols(iRow)
                        If Not oSymbol Is Nothing Then
                            If oSymbol.Symbol <> "" Then
                                ' Columns 1, 2 and 6 share the color from GetColorLastSymbol. The
                                ' Chg and PChg colors are both computed here, so column 7 can take
                                ' whichever one the current style displays.
                                iColumColor = GetColorLastSymbol(oSymbol)
                                iChgColor = GetCompareColor(0, oSymbol.Chg)
                                iPChgColor = GetCompareColor(0, oSymbol.PChg)
                                With oGridVertical
                                    .ForeColorMatrix(a, 1) = iColumColor
                                    .ForeColorMatrix(a, 2) = iColumColor
                                    .ForeColorMatrix(a, 3) = m_AvgColor
                                    .ForeColorMatrix(a, 4) = m_VolumeColor
                                    .ForeColorMatrix(a, 5) = m_ValueColor
                                    .ForeColorMatrix(a, 6) = iColumColor
                                    ' Column 7's color follows ChgPChgVerticalStyle. Chg style
                                    ' uses the Chg color and any other style uses the PChg color,
                                    ' which matches the value written into column 7 further down.
                                    If ChgPChgVerticalStyle = enumChgPChgStyle.Chg Then
                                        .ForeColorMatrix(a, 7) = iChgColor
                                    Else
                                        .ForeColorMatrix(a, 7) = iPChgColor
                                    End If
                                    .ForeColorMatrix(a, 8) = m_VolumeColor

                                    ' The rank label is a - 1, which equals list index + 1, so
                                    ' numbering starts at "1." on row 2.
                                    .TextMatrix(a, 1) = CStr((a - 1)) & "."
                                    .TextMatrix(a, 2) = oSymbol.Symbol
                                    ' PCMPR is shown with two decimals and digit grouping. Under a
                                    ' culture that uses comma grouping and a dot decimal, 1234.5
                                    ' becomes "1,234.50".
                                    .TextMatrix(a, 5) = oSymbol.PCMPR.ToString("#,##0.00")
                                    .TextMatrix(a, 6) = oSymbol.Last

                                    ' When IPO and Prev are both zero, column 7 shows "N/A" in
                                    ' either style instead of the Chg or PChg value.
                                    If oSymbol.IPO = 0 AndAlso oSymbol.Prev = 0 Then
                                        If ChgPChgVerticalStyle = enumChgPChgStyle.Chg Then
                                            .TextMatrix(a, 7) = "N/A"
                                        Else
                                            .TextMatrix(a, 7) = "N/A"
                                        End If
                                    Else
                                        If ChgPChgVerticalStyle = enumChgPChgStyle.Chg Then
                                            .TextMatrix(a, 7) = oSymbol.Chg
                                        Else
                                            .TextMatrix(a, 7) = oSymbol.PChg
                                        End If
                                    End If
                                    ' Column 6 is always underlined, and column 7 is underlined
                                    ' only in Chg style. Switching styles therefore has to rewrite
                                    ' this flag as well as the text and color.
                                    .TextUnderlineMatrix(a, 6) = True
                                    If ChgPChgVerticalStyle = enumChgPChgStyle.Chg Then
                                        .TextUnderlineMatrix(a, 7) = True
                                    Else
                                        .TextUnderlineMatrix(a, 7) = False
                                    End If

                                    ' When m_DisplayVolume is False, the three volume columns are
                                    ' multiplied by BoardLot and formatted as grouped whole
                                    ' numbers: AvgVol5 12.5 with BoardLot 100 gives "1,250". When
                                    ' it is True, the raw values are shown instead: AvgVol5 keeps
                                    ' two decimals ("12.50"), and TradeVol and AccVol go through
                                    ' CStr without grouping.
                                    If Me.m_DisplayVolume = False Then
                                        .TextMatrix(a, 3) = Format(oSymbol.AvgVol5 * oSymbol.BoardLot, "#,##0")
                                        .TextMatrix(a, 4) = Format(oSymbol.TradeVol * oSymbol.BoardLot, "#,##0")
                                        .TextMatrix(a, 8) = Format(oSymbol.AccVol * oSymbol.BoardLot, "#,##0")
                                    Else
                                        .TextMatrix(a, 3) = Format(oSymbol.AvgVol5, "#,##0.00")
                                        .TextMatrix(a, 4) = CStr(oSymbol.TradeVol)
                                        .TextMatrix(a, 8) = CStr(oSymbol.AccVol)
                                    End If
                                End With
                            End If
                        End If
                    Next
                ' The horizontal layout makes two passes over i. Pass 0 fills oGridHorizonLeft and
                ' pass 1 fills oGridHorizonRight, each starting again at row 2.
                Case enumCompareAvgType.Horizontal
                    For i = 0 To 1
                        If CInt(i) = 0 Then
                            With oGridHorizonLeft
                                a = 2
                                ' The left grid takes list indexes 0 to 14, up to 15 rows starting
                                ' at row 2. When the list is shorter, oSymbol is Nothing and the
                                ' row is skipped but still counted.
                                For iCol = 0 To 14
                                    ' The bounds check turns a list index past the end into
                                    ' Nothing instead of reading beyond the list, so a list of 4
                                    ' fills rows 2 to 5 and skips the other 11.
                                    If oListOfSymbol.Symbols.Count > iCol Then
                                        oSymbol = oListOfSymbol.Symbols(iCol)
                                    Else
                                        oSymbol = Nothing
                                    End If
                                    If Not oSymbol Is Nothing Then
                                        If oSymbol.Symbol <> "" Then
                                            ' Colors, underline flags and text follow the same
                                            ' rules as the vertical rows, but column 7 is governed
                                            ' by ChgPChgHorizontalLeftStyle instead of the
                                            ' vertical style.
                                            iColumColor = GetColorLastSymbol(oSymbol)
                                            iChgColor = GetCompareColor(0, oSymbol.Chg)
                                            iPChgColor = GetCompareColor(0, oSymbol.PChg)
                                            .ForeColorMatrix(a, 1) = iColumColor
                                            .ForeColorMatrix(a, 2) = iColumColor
                                            .ForeColorMatrix(a, 3) = m_AvgColor
                                            .ForeColorMatrix(a, 4) = m_VolumeColor
                                            .ForeColorMatrix(a, 5) = m_ValueColor
                                            .ForeColorMatrix(a, 6) = iColumColor
                                            If ChgPChgHorizontalLeftStyle = enumChgPChgStyle.Chg Then
                                                .ForeColorMatrix(a, 7) = iChgColor
                                            Else
                                                .ForeColorMatrix(a, 7) = iPChgColor
                                            End If
                                            .ForeColorMatrix(a, 8) = m_VolumeColor

                                            ' Because a starts at 2 and rises together with iCol,
                                            ' a - 1 equals iCol + 1, so the left grid is numbered
                                            ' "1." to "15.".
                                            .TextMatrix(a, 1) = CStr((a - 1)) & "."
                                            .TextMatrix(a, 2) = oSymbol.Symbol
                                            .TextMatrix(a, 5) = oSymbol.PCMPR.ToString("#,##0.00")
                                            .TextMatrix(a, 6) = oSymbol.Last
                                            ' The "N/A" rule is the same as in the vertical
                                            ' layout: both Prev and IPO must be zero.
                                            If oSymbol.Prev = 0 AndAlso oSymbol.IPO = 0 Then
                                                If ChgPChgHorizontalLeftStyle = enumChgPChgStyle.Chg Then
                                                    .TextMatrix(a, 7) = "N/A"
                                                Else
                                                    .TextMatrix(a, 7) = "N/A"
                                                End If
                                            Else
                                                If ChgPChgHorizontalLeftStyle = enumChgPChgStyle.Chg Then
                                                    .TextMatrix(a, 7) = oSymbol.Chg
                                                Else
                                                    .TextMatrix(a, 7) = oSymbol.PChg
                                                End If
                                            End If
                                            .TextUnderlineMatrix(a, 6) = True
                                            If ChgPChgHorizontalLeftStyle = enumChgPChgStyle.Chg Then
                                                .TextUnderlineMatrix(a, 7) = True
                                            Else
                                                .TextUnderlineMatrix(a, 7) = False
                                            End If
                                            ' Volume formatting matches the vertical layout, so
                                            ' the same symbol reads identically in either layout.
                                            If Me.m_DisplayVolume = False Then
                                                .TextMatrix(a, 3) = Format(oSymbol.AvgVol5 * oSymbol.BoardLot, "#,##0")
                                                .TextMatrix(a, 4) = Format(oSymbol.TradeVol * oSymbol.BoardLot, "#,##0")
                                                .TextMatrix(a, 8) = Format(oSymbol.AccVol * oSymbol.BoardLot, "#,##0")
                                            Else
                                                .TextMatrix(a, 3) = Format(oSymbol.AvgVol5, "#,##0.00")
                                                .TextMatrix(a, 4) = CStr(oSymbol.TradeVol)
                                                .TextMatrix(a, 8) = CStr(oSymbol.AccVol)
                                            End If
                                        End If
                                    End If
                                    ' a advances for every iCol, including skipped entries, which
                                    ' keeps list index k fixed on row k + 2 of the left grid.
                                    a = a + 1
                                Next
                            End With
                        Else
                            With oGridHorizonRight
                                ' The right grid also starts at row 2, so its first row holds list
                                ' index 15.
                                a = 2
                                ' The right grid is written only when the list reaches index 15.
                                ' With exactly 15 symbols the range 15 To 14 is empty and nothing
                                ' is written here.
                                If oListOfSymbol.Symbols.Count >= 15 Then
                                    ' Index 15 goes to row 2, index 16 to row 3, and so on. With
                                    ' 20 symbols, indexes 15 to 19 fill rows 2 to 6, so the last
                                    ' row written is Count - 13.
                                    For iCol = 15 To oListOfSymbol.Symbols.Count - 1
                                        If oListOfSymbol.Symbols.Count > iCol Then
                                            oSymbol = oListOfSymbol.Symbols(iCol)
                                        Else
                                            oSymbol = Nothing
                                        End If
                                        ' A Nothing or empty-Symbol entry is skipped without
                                        ' clearing its row, but a still advances, so later entries
                                        ' keep their positions.
                                        If Not oSymbol Is Nothing Then
                                            If oSymbol.Symbol <> "" Then
                                                iColumColor = GetColorLastSymbol(oSymbol)
                                                iChgColor = GetCompareColor(0, oSymbol.Chg)
                                                iPChgColor = GetCompareColor(0, oSymbol.PChg)
                                                .ForeColorMatrix(a, 1) = iColumColor
                                                .ForeColorMatrix(a, 2) = iColumColor
                                                .ForeColorMatrix(a, 3) = m_AvgColor
                                                .ForeColorMatrix(a, 4) = m_VolumeColor
                                                .ForeColorMatrix(a, 5) = m_ValueColor
                                                .ForeColorMatrix(a, 6) = iColumColor
                                                ' Column 7's color and underline on this grid follow
                                                ' ChgPChgHorizontalRightStyle, independent of the
                                                ' left grid's style setting.
                                                If ChgPChgHorizontalRightStyle = enumChgPChgStyle.Chg Then
                                                    .ForeColorMatrix(a, 7) = iChgColor
                                                Else
                                                    .ForeColorMatrix(a, 7) = iPChgColor
                                                End If
                                                .ForeColorMatrix(a, 8) = m_VolumeColor

                                                ' The rank comes from iCol rather than a, so the
                                                ' right grid continues the left grid's numbering:
                                                ' index 15 on row 2 shows "16.".
                                                .TextMatrix(a, 1) = CStr((iCol + 1)) & "."
                                                .TextMatrix(a, 2) = oSymbol.Symbol
                                                .TextMatrix(a, 5) = oSymbol.PCMPR.ToString("#,##0.00")
                                                .TextMatrix(a, 6) = oSymbol.Last
                                                ' Same "N/A" rule and volume formatting as the other
                                                ' two grids.
                                                If oSymbol.IPO = 0 AndAlso oSymbol.Prev = 0 Then
                                                    If ChgPChgHorizontalRightStyle = enumChgPChgStyle.Chg Then
                                                        .TextMatrix(a, 7) = "N/A"
                                                    Else
                                                        .TextMatrix(a, 7) = "N/A"
                                                    End If
                                                Else
                                                    If ChgPChgHorizontalRightStyle = enumChgPChgStyle.Chg Then
                                                        .TextMatrix(a, 7) = oSymbol.Chg
                                                    Else
                                                        .TextMatrix(a, 7) = oSymbol.PChg
                                                    End If
                                                End If
                                                .TextUnderlineMatrix(a, 6) = True
                                                If ChgPChgHorizontalRightStyle = enumChgPChgStyle.Chg Then
                                                    .TextUnderlineMatrix(a, 7) = True
                                                Else
                                                    .TextUnderlineMatrix(a, 7) = False
                                                End If
                                                If Me.m_DisplayVolume = False Then
                                                    .TextMatrix(a, 3) = Format(oSymbol.AvgVol5 * oSymbol.BoardLot, "#,##0")
                                                    .TextMatrix(a, 4) = Format(oSymbol.TradeVol * oSymbol.BoardLot, "#,##0")
                                                    .TextMatrix(a, 8) = Format(oSymbol.AccVol * oSymbol.BoardLot, "#,##0")
                                                Else
                                                    .TextMatrix(a, 3) = Format(oSymbol.AvgVol5, "#,##0.00")
                                                    .TextMatrix(a, 4) = CStr(oSymbol.TradeVol)
                                                    .TextMatrix(a, 8) = CStr(oSymbol.AccVol)
                                                End If
                                            End If
                                        End If
                                        ' Row advance for the right grid, kept in step with iCol
                                        ' so index k always lands on row k - 13.
                                        a = a + 1
                                    Next
                                End If
                            End With
                        End If
                    Next i
            End Select
            ' Reached only when the list was not empty and no exception was raised during the
            ' pass.
            FlagAddData = True
        Catch ex As Exception
            ' The failing method is identified to DetectErrorMsg by its declaring type and
            ' signature from reflection. Cells written before the exception stay as they are.
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
#End Region

#Region "RefreshData"
    ''' <summary>
    ''' Rewrites every data row of the grid chosen by m_CompareAvgType from oListOfSymbol. It
    ''' iterates over grid rows rather than list entries, so rows beyond the list are blanked
    ''' instead of left over. Cell color and text go through RefreshFontColor and RefreshTextMatrix
    ''' with the tag used for that grid ("V" vertical, "L" left, "R" right). Underline flags are set
    ''' directly on the grid object.
    ''' </summary>
    Private Sub RefreshDataToGrid()
        Dim p As Byte
        Dim iRow As Byte
        Dim iChgColor, iPChgColor, iColor As Color
        Dim oSymbol As clsSymbol
        Dim j As Byte
        Try
            ' Same flag handling as AddDatatoGrid: False during the pass and True only when the
            ' whole pass completes without an exception.
            FlagAddData = False
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    ' p runs from row 2 up to oGridVertical.Rows inclusive, and row p shows list
                    ' index p - 2.
                    For p = 2 To oGridVertical.Rows
                        ' Reset on every row so a symbol from the previous row is never reused
                        ' when p - 2 is past the end of the list.
                        oSymbol = Nothing
                        iRow = p - 2
                        ' With an empty list, Count - 1 is -1, so no row gets a symbol and every
                        ' row takes the blanking branch below.
                        If iRow <= oListOfSymbol.Symbols.Count - 1 Then
                            oSymbol = oListOfSymbol.Symbols.Item(iRow)
                        End If
                        If Not oSymbol Is Nothing Then
                            ' An entry whose Symbol is empty matches neither this branch nor the
                            ' blanking branch, so its row keeps whatever it showed before.
                            If oSymbol.Symbol <> "" Then
                                iColor = GetColorLastSymbol(oSymbol)
                                iChgColor = GetCompareColor(0, oSymbol.Chg)
                                iPChgColor = GetCompareColor(0, oSymbol.PChg)

                                ' Column colors mirror AddDatatoGrid: the last-symbol color on
                                ' columns 1, 2 and 6, the fixed colors on 3, 4, 5 and 8, and the
                                ' Chg or PChg color on 7.
                                RefreshFontColor(p, 1, iColor, "V")
                                RefreshFontColor(p, 2, iColor, "V")
                                RefreshFontColor(p, 3, m_AvgColor, "V")
                                RefreshFontColor(p, 4, m_VolumeColor, "V")
                                RefreshFontColor(p, 5, m_ValueColor, "V")
                                RefreshFontColor(p, 6, iColor, "V")

                                If ChgPChgVerticalStyle = enumChgPChgStyle.Chg Then
                                    RefreshFontColor(p, 7, iChgColor, "V")
                                Else
                                    RefreshFontColor(p, 7, iPChgColor, "V")
                                End If
                                RefreshFontColor(p, 8, m_VolumeColor, "V")
                                ' Same underline rule as AddDatatoGrid: column 6 always, column 7
                                ' only in Chg style.
                                oGridVertical.TextUnderlineMatrix(p, 6) = True
                                If ChgPChgVerticalStyle = enumChgPChgStyle.Chg Then
                                    oGridVertical.TextUnderlineMatrix(p, 7) = True
                                Else
                                    oGridVertical.TextUnderlineMatrix(p, 7) = False
                                End If

                                ' The rank label is p - 1, so row 2 reads "1." in line with
                                ' AddDatatoGrid.
                                RefreshTextMatrix(p, 1, CStr((p - 1)) & ".", "V")
                                RefreshTextMatrix(p, 2, oSymbol.Symbol, "V")
                                RefreshTextMatrix(p, 5, oSymbol.PCMPR.ToString("#,##0.00"), "V")
                                RefreshTextMatrix(p, 6, oSymbol.Last, "V")

                                ' When Prev and IPO are both zero, column 7 shows "N/A" in either
                                ' style.
                                If oSymbol.Prev = 0 AndAlso oSymbol.IPO = 0 Then
                                    If ChgPChgVerticalStyle = enumChgPChgStyle.Chg Then
                                        RefreshTextMatrix(p, 7, "N/A", "V")
                                    Else
                                        RefreshTextMatrix(p, 7, "N/A", "V")
                                    End If
                                Else
                                    If ChgPChgVerticalStyle = enumChgPChgStyle.Chg Then
                                        RefreshTextMatrix(p, 7, CStr(oSymbol.Chg), "V")
                                    Else
                                        RefreshTextMatrix(p, 7, oSymbol.PChg, "V")
                                    End If
                                End If

                                ' The volume products are passed through CDbl before Format,
                                ' giving the same text as AddDatatoGrid. TradeVol 35 with BoardLot
                                ' 100 shows "3,500", or "35" when m_DisplayVolume is True.
                                If Me.m_DisplayVolume = False Then
                                    RefreshTextMatrix(p, 3, Format(CDbl(oSymbol.AvgVol5 * oSymbol.BoardLot), "#,##0"), "V")
                                    RefreshTextMatrix(p, 4, Format(CDbl(oSymbol.TradeVol * oSymbol.BoardLot), "#,##0"), "V")
                                    RefreshTextMatrix(p, 8, Format(CDbl(oSymbol.AccVol * oSymbol.BoardLot), "#,##0"), "V")
                                Else
                                    RefreshTextMatrix(p, 3, Format(CDbl(oSymbol.AvgVol5), "#,##0.00"), "V")
                                    RefreshTextMatrix(p, 4, oSymbol.TradeVol, "V")
                                    RefreshTextMatrix(p, 8, CStr(oSymbol.AccVol), "V")
                                End If
                            End If
                        Else
                            ' No list entry for this row: column 1 is recolored with m_NoChgColor
                            ' and keeps its rank label, and columns 2 to 8 are emptied. Underline
                            ' flags and the colors of columns 2 to 8 are left as they were.
                            RefreshFontColor(p, 1, m_NoChgColor, "V")
                            RefreshTextMatrix(p, 1, CStr(p - 1) & ".", "V")
                            RefreshTextMatrix(p, 2, "", "V")
                            RefreshTextMatrix(p, 3, "", "V")
                            RefreshTextMatrix(p, 4, "", "V")
                            RefreshTextMatrix(p, 5, "", "V")
                            RefreshTextMatrix(p, 6, "", "V")
                            If ChgPChgVerticalStyle = enumChgPChgStyle.Chg Then
                                RefreshTextMatrix(p, 7, "", "V")
                            Else
                                RefreshTextMatrix(p, 7, "", "V")
                            End If
                            RefreshTextMatrix(p, 8, "", "V")
                        End If
                    Next p
                ' The horizontal layout refreshes the left grid on pass j = 0 and the right grid
                ' on pass j = 1.
                Case enumCompareAvgType.Horizontal
                    For j = 0 To 1
                        If CInt(j) = 0 Then
                            ' Left grid row p shows list index p - 2, as in the vertical grid.
                            ' Rows past the end of the list are blanked rather than skipped.
                            For p = 2 To oGridHorizonLeft.Rows
                                iRow = p - 2
                                If iRow <= oListOfSymbol.Symbols.Count - 1 Then
                                    ' The Else below assigns Nothing explicitly, so a row past the
                                    ' list never reuses the previous row's symbol.
                                    oSymbol = oListOfSymbol.Symbols.Item(iRow)
                                Else
                                    oSymbol = Nothing
                                End If
                                If Not oSymbol Is Nothing Then
                                    If oSymbol.Symbol <> "" Then
                                        iColor = GetColorLastSymbol(oSymbol)
                                        iChgColor = GetCompareColor(0, oSymbol.Chg)
                                        iPChgColor = GetCompareColor(0, oSymbol.PChg)

                                        ' Same color, underline and text rules as the vertical
                                        ' refresh, except that column 7 is governed by
                                        ' ChgPChgHorizontalLeftStyle.
                                        RefreshFontColor(p, 1, iColor, "L")
                                        RefreshFontColor(p, 2, iColor, "L")
                                        RefreshFontColor(p, 3, m_AvgColor, "L")
                                        RefreshFontColor(p, 4, m_VolumeColor, "L")
                                        RefreshFontColor(p, 5, m_ValueColor, "L")
                                        RefreshFontColor(p, 6, iColor, "L")
                                        If ChgPChgHorizontalLeftStyle = enumChgPChgStyle.Chg Then
                                            RefreshFontColor(p, 7, iChgColor, "L")
                                        Else
                                            RefreshFontColor(p, 7, iPChgColor, "L")
                                        End If
                                        RefreshFontColor(p, 8, m_VolumeColor, "L")
                                        oGridHorizonLeft.TextUnderlineMatrix(p, 6) = True
                                        If ChgPChgHorizontalLeftStyle = enumChgPChgStyle.Chg Then
                                            oGridHorizonLeft.TextUnderlineMatrix(p, 7) = True
                                        Else
                                            oGridHorizonLeft.TextUnderlineMatrix(p, 7) = False
                                        End If

                                        ' Row 2 reads "1.", matching the numbering AddDatatoGrid
                                        ' gives the left grid.
                                        RefreshTextMatrix(p, 1, CStr((p - 1)) & ".", "L")
                                        RefreshTextMatrix(p, 2, oSymbol.Symbol, "L")
                                        RefreshTextMatrix(p, 5, oSymbol.PCMPR.ToString("#,##0.00"), "L")
                                        RefreshTextMatrix(p, 6, oSymbol.Last, "L")
                                        If oSymbol.Prev = 0 AndAlso oSymbol.IPO = 0 Then
                                            If ChgPChgHorizontalLeftStyle = enumChgPChgStyle.Chg Then
                                                RefreshTextMatrix(p, 7, "N/A", "L")
                                            Else
                                                RefreshTextMatrix(p, 7, "N/A", "L")
                                            End If
                                        Else
                                            If ChgPChgHorizontalLeftStyle = enumChgPChgStyle.Chg Then
                                                RefreshTextMatrix(p, 7, CStr(oSymbol.Chg), "L")
                                            Else
                                                RefreshTextMatrix(p, 7, oSymbol.PChg, "L")
                                            End If
                                        End If


                                        If Me.m_DisplayVolume = False Then
                                            RefreshTextMatrix(p, 3, Format(CDbl(oSymbol.AvgVol5 * oSymbol.BoardLot), "#,##0"), "L")
                                            RefreshTextMatrix(p, 4, Format(CDbl(oSymbol.TradeVol * oSymbol.BoardLot), "#,##0"), "L")
                                            RefreshTextMatrix(p, 8, Format(CDbl(oSymbol.AccVol * oSymbol.BoardLot), "#,##0"), "L")
                                        Else
                                            RefreshTextMatrix(p, 3, Format(CDbl(oSymbol.AvgVol5), "#,##0.00"), "L")
                                            RefreshTextMatrix(p, 4, oSymbol.TradeVol, "L")
                                            RefreshTextMatrix(p, 8, CStr(oSymbol.AccVol), "L")
                                        End If
                                    End If
                                Else
                                    ' A left-grid row with no list entry keeps its rank and gets
                                    ' m_NoChgColor on column 1, and its other columns are emptied.
                                    RefreshFontColor(p, 1, m_NoChgColor, "L")
                                    RefreshTextMatrix(p, 1, CStr(p - 1) & ".", "L")
                                    RefreshTextMatrix(p, 2, "", "L")
                                    RefreshTextMatrix(p, 3, "", "L")
                                    RefreshTextMatrix(p, 4, "", "L")
                                    RefreshTextMatrix(p, 5, "", "L")
                                    RefreshTextMatrix(p, 6, "", "L")
                                    If ChgPChgHorizontalLeftStyle = enumChgPChgStyle.Chg Then
                                        RefreshTextMatrix(p, 7, "", "L")
                                    Else
                                        RefreshTextMatrix(p, 7, "", "L")
                                    End If
                                    RefreshTextMatrix(p, 8, "", "L")
                                End If
                            Next p
                        Else
                            ' Right grid row p shows list index p + 13, so row 2 shows index 15.
                            ' This continues where the left grid's indexes 0 to 14 end, and
                            ' matches the rows AddDatatoGrid uses.
                            For p = 2 To oGridHorizonRight.Rows
                                ' With 17 symbols, rows 2 and 3 show indexes 15 and 16, and every
                                ' later row is blanked.
                                iRow = p + 13
                                If iRow <= oListOfSymbol.Symbols.Count - 1 Then
                                    oSymbol = oListOfSymbol.Symbols.Item(iRow)
                                Else
                                    oSymbol = Nothing
                                End If
                                If Not oSymbol Is Nothing Then
                                    If oSymbol.Symbol <> "" Then
                                        iColor = GetColorLastSymbol(oSymbol)
                                        iChgColor = GetCompareColor(0, oSymbol.Chg)
                                        iPChgColor = GetCompareColor(0, oSymbol.PChg)

                                        RefreshFontColor(p, 1, iColor, "R")
                                        RefreshFontColor(p, 2, iColor, "R")
                                        RefreshFontColor(p, 3, m_AvgColor, "R")
                                        RefreshFontColor(p, 4, m_VolumeColor, "R")
                                        RefreshFontColor(p, 5, m_ValueColor, "R")
                                        RefreshFontColor(p, 6, iColor, "R")
                                        If ChgPChgHorizontalRightStyle = enumChgPChgStyle.Chg Then
                                            RefreshFontColor(p, 7, iChgColor, "R")
                                        Else
                                            RefreshFontColor(p, 7, iPChgColor, "R")
                                        End If
                                        RefreshFontColor(p, 8, m_VolumeColor, "R")
                                        oGridHorizonRight.TextUnderlineMatrix(p, 6) = True
                                        If ChgPChgHorizontalRightStyle = enumChgPChgStyle.Chg Then
                                            oGridHorizonRight.TextUnderlineMatrix(p, 7) = True
                                        Else
                                            oGridHorizonRight.TextUnderlineMatrix(p, 7) = False
                                        End If

                                        ' The label is iRow + 1, so row 2 reads "16." and row 5
                                        ' reads "19.", continuing the left grid's numbering.
                                        RefreshTextMatrix(p, 1, CStr((iRow + 1)) & ".", "R")
                                        RefreshTextMatrix(p, 2, oSymbol.Symbol, "R")
                                        RefreshTextMatrix(p, 5, oSymbol.PCMPR.ToString("#,##0.00"), "R")
                                        RefreshTextMatrix(p, 6, oSymbol.Last, "R")
                                        If oSymbol.IPO = 0 AndAlso oSymbol.Prev = 0 Then
                                            If ChgPChgHorizontalRightStyle = enumChgPChgStyle.Chg Then
                                                RefreshTextMatrix(p, 7, "N/A", "R")
                                            Else
                                                RefreshTextMatrix(p, 7, "N/A", "R")
                                            End If
                                        Else
                                            If ChgPChgHorizontalRightStyle = enumChgPChgStyle.Chg Then
                                                RefreshTextMatrix(p, 7, CStr(oSymbol.Chg), "R")
                                            Else
                                                RefreshTextMatrix(p, 7, oSymbol.PChg, "R")
                                            End If
                                        End If

                                        ' Volume formatting matches the other grids and
                                        ' AddDatatoGrid, depending only on m_DisplayVolume.
                                        If Me.m_DisplayVolume = False Then
                                            RefreshTextMatrix(p, 3, Format(CDbl(oSymbol.AvgVol5 * oSymbol.BoardLot), "#,##0"), "R")
                                            RefreshTextMatrix(p, 4, Format(CDbl(oSymbol.TradeVol * oSymbol.BoardLot), "#,##0"), "R")
                                            RefreshTextMatrix(p, 8, Format(CDbl(oSymbol.AccVol * oSymbol.BoardLot), "#,##0"), "R")
                                        Else
                                            RefreshTextMatrix(p, 3, Format(CDbl(oSymbol.AvgVol5), "#,##0.00"), "R")
                                            RefreshTextMatrix(p, 4, CStr(oSymbol.TradeVol), "R")
                                            RefreshTextMatrix(p, 8, CStr(oSymbol.AccVol), "R")
                                        End If
                                    End If
                                Else
                                    ' Blank right-grid rows still get the continued rank from iRow
                                    ' + 1, so an empty row 3 reads "17.".
                                    RefreshFontColor(p, 1, m_NoChgColor, "R")
                                    RefreshTextMatrix(p, 1, CStr(iRow + 1) & ".", "R")
                                    RefreshTextMatrix(p, 2, "", "R")
                                    RefreshTextMatrix(p, 3, "", "R")
                                    RefreshTextMatrix(p, 4, "", "R")
                                    RefreshTextMatrix(p, 5, "", "R")
                                    RefreshTextMatrix(p, 6, "", "R")
                                    If ChgPChgHorizontalRightStyle = enumChgPChgStyle.Chg Then
                                        RefreshTextMatrix(p, 7, "", "R")
                                    Else
                                        RefreshTextMatrix(p, 7, "", "R")
                                    End If
                                    RefreshTextMatrix(p, 8, "", "R")
                                End If
                            Next
                        End If
                    Next
            End Select
            ' Reached only after both horizontal passes, or the vertical pass, have finished
            ' without an exception.
            FlagAddData = True
        Catch ex As Exception
            ' Reports the failure with this method's declaring type and signature. FlagAddData
            ' stays False, and rows refreshed before the exception keep their new values.
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
#End Region

End Class
