' Colours, aligns, sizes and loads the cells of a stock quote grid that shows last price, change,
' up to ten bid/offer levels, projected open and 52-week or settlement figures. SetFontColor picks
' each cell's text colour by comparing a price with the ceiling, floor and a reference price (Prev
' or IPO for SET quotes, PriorSettle otherwise) and ends by calling SetPoColor. InitialWordingPOPC
' and InitialDisplayATOATC turn pipe-delimited setting strings into lookup dictionaries keyed by
' upper-case codes. LoadControl runs the one-time setup in a fixed order: device context, table,
' alignment, colours, fonts, then column widths measured from sample text. ResizePictureBox later
' sizes the columns from those measured minimums.
Imports TorneRel.Libraries.StockGridView

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

#Region "สี"

    ''' <summary>
    ''' Colours the projected-open cells. TFEX uses the fixed PO colour on rows 7 and 8. SET paints
    ''' (3,4) with the PO colour, then overwrites rows 3 and 4 of column 4 with a colour based on
    ''' the price.
    ''' </summary>
    Private Sub SetPoColor()
        If (m_BidOfferType = enumBidOfferType.BBOTfex) Then
            RefreshFontColor(7, 1, m_PoColor)
            RefreshFontColor(8, 1, m_PoColor)
        ElseIf (m_BidOfferType = enumBidOfferType.BBOSet) Then
            Dim col As Color = NoChgColor
            RefreshFontColor(3, 4, m_PoColor)
            ' With no quote or an empty symbol, both PO cells fall back to the no-change colour.
            If Me.o3BBO IsNot Nothing AndAlso Me.o3BBO.Symbol <> "" Then
                With Me.o3BBO
                    ' A non-numeric or zero PO, or a zero base price, counts as no change. Ceiling
                    ' and floor matches are checked before the base-price comparison, so a PO of
                    ' exactly the ceiling always shows the ceiling colour.
                    If Not IsNumeric(.PO) OrElse .BasePrice = 0 OrElse CDbl(.PO) = 0 Then
                        col = NoChgColor
                    Else
                        If CDbl(.PO) = .Ceiling Then
                            col = CeilingColor
                        ElseIf CDbl(.PO) = .Floor Then
                            col = FloorColor
                        Else
                            col = GetCompareColor(.BasePrice, .PO)
                        End If
                    End If
                End With
                RefreshFontColor(3, 4, col)
                RefreshFontColor(4, 4, col)
            Else
                RefreshFontColor(3, 4, NoChgColor)
                RefreshFontColor(4, 4, NoChgColor)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Header background is row 1, columns 1 to 4. Only TFEX also shades row 5, columns 1 and 2.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        For i As Byte = 1 To 4
            oGridList.BackColorMatrix(1, i) = m_HeaderBgColor
        Next
        If (m_BidOfferType = enumBidOfferType.BBOTfex) Then
            oGridList.BackColorMatrix(5, 1) = m_HeaderBgColor
            oGridList.BackColorMatrix(5, 2) = m_HeaderBgColor
        End If
    End Sub

    ''' <summary>
    ''' Header text colour goes on rows 1, 5 and 15 for every quote type, even where
    ''' SetHeaderBgColor shades row 5 only for TFEX.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        For i As Byte = 1 To 4
            RefreshFontColor(1, i, m_FontHeaderColor)
        Next
        RefreshFontColor(5, 1, m_FontHeaderColor)
        RefreshFontColor(5, 2, m_FontHeaderColor)

        RefreshFontColor(15, 1, m_FontHeaderColor)
        RefreshFontColor(15, 2, m_FontHeaderColor)
        RefreshFontColor(15, 4, m_FontHeaderColor)
    End Sub

    ''' <summary>
    ''' Parses "CODE1,CODE2;Wording|CODE3;Wording" into dictDisplayPOPC, mapping each upper-cased
    ''' code to its upper-cased wording. For example, "a, b;x|c;y" gives A→X, B→X, C→Y. The
    ''' dictionary is cleared first, so an empty string leaves it empty.
    ''' </summary>
    Public Sub InitialWordingPOPC(ByVal strRet As String)
        Try
            Dim arr() As String, arr2() As String, str As String, strPOPC As String
            dictDisplayPOPC.Clear()
            If strRet <> "" Then
                arr = Split(strRet, "|")
                For i As Integer = 0 To UBound(arr)
                    If arr(i).Trim <> "" Then
                        arr2 = Split(arr(i), ";")
                        ' Only the first ";" field is taken as the wording. A segment with no ";"
                        ' raises an index error, which is logged, and the entries added so far are
                        ' kept.
                        strPOPC = arr2(1).Trim.ToUpper
                        arr2 = Split(arr2(0), ",")
                        For j As Integer = 0 To UBound(arr2)
                            If arr2(j).Trim <> "" Then
                                str = arr2(j).Trim.ToUpper
                                ' When a code appears twice, the first wording wins.
                                If Not dictDisplayPOPC.ContainsKey(str) Then
                                    dictDisplayPOPC.Add(str, strPOPC)
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds dictDisplayATOATC from "Status;Wording;BgFlag;ClearFlag" segments. Each flag is true
    ''' only when its field is "1", and a missing field counts as false. For example,
    ''' "OC;Openning;1;1" stores OC with wording OPENNING, DisplayBgColor True and ClearPOPC True.
    ''' </summary>
    Public Sub InitialDisplayATOATC(ByVal strRet As String)
        Try
            Dim arr() As String, arr2() As String, i As Byte = 0

            Dim o As clsItemATOATCMP
            dictDisplayATOATC.Clear()
            'MarketStatus/t/b;Wording/t/b;DisplayBgColor/t/b
            'OC;Openning;1;1|SB;Pre-open;1;1|BO;Pre-open;1;1|NC;Pre-close;1;1|CS;Pre-close;1;1|O;On session;0;0"
            If strRet <> "" Then
                arr = Split(strRet, "|")
                For i = 0 To arr.Length - 1
                    If arr(i).Trim <> "" Then
                        arr2 = Split(arr(i), ";")
                        o = New clsItemATOATCMP
                        o.MarketStatus = arr2(0).Trim.ToUpper
                        o.Wording = arr2(1).Trim.ToUpper
                        o.ClearPOPC = False
                        ' The fourth field drives ClearPOPC and the third drives DisplayBgColor.
                        ' This is the reverse of their order in the sample comment above.
                        If arr2.Length >= 4 AndAlso arr2(3) <> "" AndAlso arr2(3).Trim.ToUpper = "1" Then
                            o.ClearPOPC = True
                        End If
                        o.DisplayBgColor = False
                        If arr2.Length >= 3 AndAlso arr2(2) <> "" AndAlso arr2(2).Trim.ToUpper = "1" Then
                            o.DisplayBgColor = True
                        End If
                        ' Duplicate statuses keep the first entry.
                        If Not dictDisplayATOATC.ContainsKey(o.MarketStatus) Then
                            dictDisplayATOATC.Add(o.MarketStatus, o)
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sub-header shading covers rows 3, 7, 9, 11 and 13 across all four columns, plus row 5 in
    ''' columns 1 and 2 only. The row loop stops at 13.
    ''' </summary>
    Private Sub SetSubHeaderBgColor()
        For r As Byte = 2 To 13
            For c As Byte = 1 To 4
                Select Case r
                    Case 3, 7, 9, 11, 13, 15
                        If c <= 4 Then
                            oGridList.BackColorMatrix(r, c) = m_SubHeaderBgColor
                        End If
                    Case 5
                        If c = 1 OrElse c = 2 Then
                            oGridList.BackColorMatrix(r, c) = m_SubHeaderBgColor
                            oGridList.BackColorMatrix(r, c) = m_SubHeaderBgColor
                        End If
                End Select
            Next
        Next

    End Sub

    ''' <summary>
    ''' Sets the text colour of each value cell from the current quote. It does nothing when no
    ''' quote is loaded. It must run before SetPoColor, which it calls last so that the PO colours
    ''' win on the shared cells.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            If Me.o3BBO Is Nothing Then Exit Sub

            Dim col As Color
            With Me.o3BBO
                ''>>> fonts that always use NoChgColor,CeilingColor,FloorColor first
                If .Last = 0 OrElse (.Prev = 0 AndAlso .IPO = 0) Then
                    col = m_NoChgColor
                ElseIf .Last = .Ceiling Then
                    col = m_CeilingColor
                ElseIf .Last = .Floor Then
                    col = m_FloorColor
                Else
                    If (m_BidOfferType = enumBidOfferType.BBOSet) Then
                        If .Prev <> 0 Then     '>>> BidOfferSET use PREV for compare Last below
                            col = GetCompareColor(.Prev, CDbl(.Last))
                        ElseIf .IPO <> 0 Then  '>>> BidOfferSET use IPO  for compare Last below
                            col = GetCompareColor(.IPO, CDbl(.Last))
                        Else                    '>>> return NoChgColor
                            col = m_NoChgColor
                        End If
                    Else            '>>> TFEX, TBMA use PriorSettle for compare Last below
                        col = GetCompareColor(CDbl(.PriorSettle), CDbl(.Last))
                    End If
                End If

                ' Row 2, columns 1 and 2, show the last price in its colour.
                RefreshFontColor(2, 1, col)
                RefreshFontColor(2, 2, col)

                ''>>> fonts that use NoChgColor,ValueColor

                If IsNumeric(.Chg) AndAlso (.Prev = 0 AndAlso .IPO = 0) Then ' no change from last close in case of Prev and IPO = 0
                    RefreshFontColor(2, 3, m_NoChgColor)
                Else
                    RefreshFontColor(2, 3, GetCompareColor(0, .Chg))
                End If

                If IsNumeric(.PChg) AndAlso (.Prev = 0 AndAlso .IPO = 0) Then ' no change from last close in case of Prev and IPO = 0
                    RefreshFontColor(2, 4, m_NoChgColor)
                Else
                    RefreshFontColor(2, 4, GetCompareColor(0, .PChg))
                End If


                ' Parameter is the number of bid/offer depth levels shown. Level n sits on row
                ' 17+n, with bids in column 2 and offers in column 3, so Parameter 3 colours rows
                ' 18 to 20.
                If (Parameter >= 1) Then
                    RefreshFontColor(18, 2, GetCheckColorComplete(.Bid1))
                    RefreshFontColor(18, 3, GetCheckColorComplete(.Off1))
                End If

                If (Parameter >= 2) Then
                    RefreshFontColor(19, 3, GetCheckColorComplete(.Off2))
                    RefreshFontColor(19, 2, GetCheckColorComplete(.Bid2))
                End If

                If (Parameter >= 3) Then
                    RefreshFontColor(20, 3, GetCheckColorComplete(.Off3))
                    RefreshFontColor(20, 2, GetCheckColorComplete(.Bid3))
                End If

                If (Parameter >= 4) Then
                    RefreshFontColor(21, 2, GetCheckColorComplete(.Bid4))
                    RefreshFontColor(21, 3, GetCheckColorComplete(.Off4))
                End If

                If (Parameter >= 5) Then
                    RefreshFontColor(22, 3, GetCheckColorComplete(.Off5))
                    RefreshFontColor(22, 2, GetCheckColorComplete(.Bid5))
                End If

                If (Parameter >= 6) Then
                    RefreshFontColor(23, 2, GetCheckColorComplete(.Bid6))
                    RefreshFontColor(23, 3, GetCheckColorComplete(.Off6))
                End If

                If (Parameter >= 7) Then
                    RefreshFontColor(24, 3, GetCheckColorComplete(.Off7))
                    RefreshFontColor(24, 2, GetCheckColorComplete(.Bid7))
                End If

                If (Parameter >= 8) Then
                    RefreshFontColor(25, 3, GetCheckColorComplete(.Off8))
                    RefreshFontColor(25, 2, GetCheckColorComplete(.Bid8))
                End If

                If (Parameter >= 9) Then
                    RefreshFontColor(26, 2, GetCheckColorComplete(.Bid9))
                    RefreshFontColor(26, 3, GetCheckColorComplete(.Off9))
                End If

                If (Parameter >= 10) Then
                    RefreshFontColor(27, 3, GetCheckColorComplete(.Off10))
                    RefreshFontColor(27, 2, GetCheckColorComplete(.Bid10))
                End If

                ' The quote object updates the open-price display on this control before the
                ' high/low cells are coloured.
                .SetDisplayOpenPrice(Me)

                ' High uses column 2 and low uses column 3 on both rows 13 and 14.
                RefreshFontColor(13, 2, GetCheckColorComplete(.High))
                RefreshFontColor(14, 2, GetCheckColorComplete(.High))
                RefreshFontColor(13, 3, GetCheckColorComplete(.Low))
                RefreshFontColor(14, 3, GetCheckColorComplete(.Low))

                ' TFEX colours settlement on rows 3 and 4 of column 4 against PriorSettle, and the
                ' underlying's last price on (6,1) against its previous price.
                If (m_BidOfferType = enumBidOfferType.BBOTfex) Then
                    If (.Settle = 0) Then
                        col = m_NoChgColor
                    ElseIf CDbl(.Settle) = .Ceiling Then
                        col = m_CeilingColor
                    ElseIf CDbl(.Settle) = .Floor Then
                        col = m_FloorColor
                    Else
                        col = GetCompareColor(CDbl(ChkVal(.PriorSettle)), CDbl(.Settle))
                    End If
                    RefreshFontColor(3, 4, col)
                    RefreshFontColor(4, 4, col)

                    If (.UnderLyingLast = 0) Then
                        col = m_NoChgColor
                    ElseIf .UnderLyingLast = .UnderLyingCeiling Then
                        col = m_CeilingColor
                    ElseIf .UnderLyingLast = .UnderLyingFloor Then
                        col = m_FloorColor
                    Else
                        col = GetCompareColor(CDbl(ChkVal(CStr(.UnderLyingPrev))), .UnderLyingLast)
                    End If
                    RefreshFontColor(6, 1, col)

                    ' The underlying's percent change compares against zero and falls back to no
                    ' change when it is not numeric.
                    If IsNumeric(.UnderLyingPChg) Then
                        RefreshFontColor(6, 2, GetCompareColor(0, .UnderLyingPChg))
                    Else
                        RefreshFontColor(6, 2, m_NoChgColor)
                    End If

                    ' TFEX volume cells on row 8 always use the fixed volume colour.
                    RefreshFontColor(8, 1, m_VolumeColor)
                    RefreshFontColor(8, 2, m_VolumeColor)
                ElseIf (m_BidOfferType = enumBidOfferType.BBOSet) Then
#Region "52W"
                    ' SET 52-week high and low follow the same rules as the last price: zero or no
                    ' reference means no change, then ceiling, then floor, then comparison with
                    ' Prev, or with IPO when Prev is zero.
                    If .High52wk = 0 OrElse (.Prev = 0 AndAlso .IPO = 0) Then
                        col = m_NoChgColor
                    ElseIf .High52wk = .Ceiling Then
                        col = m_CeilingColor
                    ElseIf .High52wk = .Floor Then
                        col = m_FloorColor
                    Else
                        If .Prev <> 0 Then
                            col = GetCompareColor(.Prev, .High52wk)
                        ElseIf .IPO <> 0 Then
                            col = GetCompareColor(.IPO, .High52wk)
                        Else
                            col = GetCompareColor(.Prev, .High52wk)
                        End If
                    End If
                    RefreshFontColor(6, 1, col)

                    If .Low52wk = 0 OrElse (.Prev = 0 AndAlso .IPO = 0) Then
                        col = m_NoChgColor
                    ElseIf .Low52wk = .Ceiling Then
                        col = m_CeilingColor
                    ElseIf .Low52wk = .Floor Then
                        col = m_FloorColor
                    Else
                        If .Prev <> 0 Then
                            col = GetCompareColor(.Prev, .Low52wk)
                        ElseIf .IPO <> 0 Then
                            col = GetCompareColor(.IPO, .Low52wk)
                        Else
                            col = GetCompareColor(.Prev, .Low52wk)
                        End If
                    End If
                    RefreshFontColor(6, 2, col)
#End Region
                End If

                ' When the current symbol is listed in dictETFFunds, rows 3 and 4 of column 2
                ' switch to the plain value colour.
                If SymbolList <> "" Then
                    If dictETFFunds.ContainsKey(SymbolList) Then
                        RefreshFontColor(3, 2, m_ValueColor)
                        RefreshFontColor(4, 2, m_ValueColor)
                    End If
                End If

                ' Rows 9 to 12 of column 2 always use the ceiling colour on the upper pair and the
                ' floor colour on the lower pair, whatever the price.
                RefreshFontColor(9, 2, m_CeilingColor)
                RefreshFontColor(10, 2, m_CeilingColor)
                RefreshFontColor(11, 2, m_FloorColor)
                RefreshFontColor(12, 2, m_FloorColor)

                SetPoColor()
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns the colour for a price string, compared at the same decimal precision as the last
    ''' price. If the fractional part of Last has more than three digits, four decimals are used;
    ''' otherwise two are. For example, Last "12.3456" selects "#,##0.0000", and "12.50" or "12"
    ''' selects "#,##0.00".
    ''' </summary>
    Public Function GetCheckColorComplete(ByVal nValue As String) As Color
        Dim strMinPrice As String = ""
        Try
            If strMinPrice = "" Then
                Dim strArr() As String = Nothing
                If Me.o3BBO IsNot Nothing Then
                    ' With no quote, strArr stays Nothing and the Length check below throws. The
                    ' Catch then falls back to two decimals.
                    strArr = Me.o3BBO.Last.Split(".")
                End If
                If strArr.Length > 1 Then
                    If strArr(1).Length > 3 Then
                        strMinPrice = "#,##0.0000"
                    Else
                        strMinPrice = "#,##0.00"
                    End If
                Else
                    strMinPrice = "#,##0.00"
                End If
            End If
        Catch ex As Exception
            strMinPrice = "#,##0.00"
        End Try

        ' Rounding the value, ceiling and floor to the same format lets a price that differs only
        ' beyond the shown decimals still match the ceiling or floor. For example, 15.004 at two
        ' decimals formats to 15.00 and matches a ceiling of 15.
        nValue = Format(CDbl(ChkVal(nValue)), strMinPrice)

        ' Zero, or a SET quote with neither Prev nor IPO, gives no change. Formatted strings are
        ' compared with 0 through VB's numeric conversion.
        If nValue = 0 OrElse (m_BidOfferType = enumBidOfferType.BBOSet AndAlso Format(Me.o3BBO.Prev, strMinPrice) = 0 AndAlso Format(Me.o3BBO.IPO, strMinPrice) = 0) Then
            Return m_NoChgColor
        Else
            If CDbl(nValue) = CDbl(Format(Me.o3BBO.Ceiling, strMinPrice)) Then
                Return m_CeilingColor
            ElseIf CDbl(nValue) = CDbl(Format(Me.o3BBO.Floor, strMinPrice)) Then
                Return m_FloorColor
            Else
                If (m_BidOfferType = enumBidOfferType.BBOSet) Then
                    If Format(Me.o3BBO.Prev, strMinPrice) <> 0 Then
                        Return GetCompareColor(Me.o3BBO.Prev, CDbl(nValue))     '>>> BidOfferSET use PREV for compare Last below
                    ElseIf Format(Me.o3BBO.IPO, strMinPrice) <> 0 Then
                        Return GetCompareColor(Me.o3BBO.IPO, CDbl(nValue))  '>>> BidOfferSET use IPO  for compare Last below
                    Else
                        Return m_NoChgColor                   '>>> return NoChgColor
                    End If
                End If
                ' Non-SET quotes reach this line and compare against PriorSettle.
                Return GetCompareColor(Me.o3BBO.PriorSettle, nValue)
            End If
        End If
    End Function

    ''' <summary>
    ''' Right-aligns numeric cells: columns 2 to 4 of row 2, all columns of the even rows 4 to 14,
    ''' and the depth rows 18 to 27. Other rows keep the grid's default alignment.
    ''' </summary>
    Private Sub SetTextAlignMatrix()
        Try

            For r As Byte = 1 To 27
                Select Case r
                    Case 2
                        For c As Byte = 2 To 4
                            oGridList.TextAlignMatrix(r, c) = StockGridList.TextAlign.Right
                        Next
                    Case 4, 6, 8, 10, 12, 14, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27
                        For c As Byte = 1 To 4
                            oGridList.TextAlignMatrix(r, c) = StockGridList.TextAlign.Right
                        Next
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sample texts that set each column's minimum width. SetMinColumnWidth reads only entries 1 to
    ''' 4, so entry 0 is unused.
    ''' </summary>
    Private Sub SetArrTextColumn()
        Try
            arrTextColumn(0) = ""
            arrTextColumn(1) = "S50Z08"
            arrTextColumn(2) = "00,000"
            arrTextColumn(3) = "00,000"
            arrTextColumn(4) = "00,000"
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Measures each sample text plus "XX" of padding with the current font on gDC, and stores the
    ''' rounded width as that column's minimum. GetDC and SetArrTextColumn must run first. The font
    ''' is disposed in Finally even if measuring fails.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim font1 As New Drawing.Font(m_FontName, m_FontSize), arg As New System.Drawing.SizeF
        Try
            For col As Byte = 1 To 4
                arg = gDC.MeasureString(arrTextColumn(col) & "XX", font1)
                arrMinWidthColumn(col) = Math.Round(arg.Width)
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            font1.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Escape only hides the auto-complete box.
    ''' </summary>
    Public Sub OnEsc()
        VisibleComboBox()
    End Sub

    Private Sub VisibleComboBox()
        Try
            If Me.ComboBox_AutoComplete.Visible Then Me.ComboBox_AutoComplete.Visible = False
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the auto-complete box once, brings it above the grid and gives it focus. A box that is
    ''' already visible is left alone.
    ''' </summary>
    Private Sub ShowComboBox()
        Try
            If Not Me.ComboBox_AutoComplete.Visible Then
                Me.ComboBox_AutoComplete.Visible = True
                Me.ComboBox_AutoComplete.BringToFront()
                Me.ComboBox_AutoComplete.Focus()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Hides the auto-complete box and refreshes the device context before resizing, so widths are
    ''' worked out against the current surface.
    ''' </summary>
    Private Sub ResizePictureBox()
        Try
            Call VisibleComboBox()
            Call GetDC()
            Dim colWidth As Double
            For c As Byte = 1 To 4
                ' Columns take dblColWidth percent of the picture box width beside its vertical
                ' scroll bar, but never go below the measured minimum. For example, 25 percent of
                ' 300 is 75, and a minimum of 90 raises that to 90.
                colWidth = Math.Round(dblColWidth * (PictureBox1.Width - oGridList.VScorllBar.Width) / 100)
                If colWidth < arrMinWidthColumn(c) Then colWidth = arrMinWidthColumn(c)

                oGridList.ColumnWidth(c) = colWidth
                ' The open-price grid has only two sized columns, and it takes the main grid's
                ' first two widths so that the two grids line up.
                If (c <= 2) Then
                    oGridListOpenPrice.ColumnWidth(c) = colWidth
                End If
            Next
            ' Re-initialises the open-price dialog timer after the widths change.
            InitialTimerOpenPriceDialog()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs setup only while bLoaded is False. Table drawing comes before alignment, colours and
    ''' fonts, and the sample texts are set before the minimum widths are measured.
    ''' </summary>
    Public Sub LoadControl()
        Dim HasPODisplay As Boolean
        Try
            If Not bLoaded Then
                RaiseEvent GetDateTimeServer()

                btnOldSS.Visible = False
                btnSSNew.Visible = False
                ' Both branches for these specific KeyAuth values are empty, so every user follows
                ' the same path.
                If (KeyAuth.Trim.ToLower = "98-sampleuser1".Trim.ToLower) Then

                ElseIf (KeyAuth.Trim.ToLower = "98-sampleuser2".Trim.ToLower) Then

                End If

                Call GetDC()

                Call DrawTable()
                Call SetTextAlignMatrix()
                Call SetBgColor()
                Call SetGridColor()
                Call SetFont()

                Call SetArrTextColumn()
                Call SetMinColumnWidth()
                Call initialAutoComplete()
                ' When the PO time display is on and POVol is shown, the style is forced to POVol
                ' alone.
                HasPODisplay = IsDisplayPoTime()
                If (HasPODisplay <> bDisplayPoTime) Then
                    bDisplayPoTime = HasPODisplay
                End If

                If HasPODisplay AndAlso DisplayPOVol AndAlso ePOVolAccVolStyle <> enumPOVolAccVol.POVol Then ''Table of Display to, PO Table, Display POVol must not only POVol Selection.
                    ePOVolAccVolStyle = enumPOVolAccVol.POVol
                End If

                Call SetPoBgStyle()
                Call SetPOVolAccVolStyle()
                Call SetPOVolAccVolBgStyle()
                Call SetPremiumOrderBookStateStyle()

                ' The bid/offer type is set only when symbols are configured. Otherwise
                ' m_BidOfferType keeps its current value.
                If m_SymbolList <> "" Then Call SetBidOfferType()

                RaiseEvent StartGetWs("", "TFEX")
                ' FlagGetWs is cleared before the asynchronous web-service request is started.
                FlagGetWs = False
                wsDesc.ReturnValueAsync(KeyAuth, "0046", "")
                Call GetWebServiceMarketStatus()
                Set3BBOFormat()
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        Finally
            ' Finally sets bLoaded even when setup throws, so a failed load is not retried. The
            ' refresh, combo hiding, timer and PO/PC display steps run on every call.
            bLoaded = True
            Me.PictureBox1.Refresh()
            Call Me.VisibleComboBox()
            InitialTimerOpenPriceDialog()
            SetDisplayPOPC()
        End Try
    End Sub

End Class
