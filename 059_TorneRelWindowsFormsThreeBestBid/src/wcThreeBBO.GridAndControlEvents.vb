' Displays one symbol's quote in a custom-drawn grid and handles the grid's hover, the symbol
' combo box and the timers. SetDisplayPOPC picks the PO label cells from o3BBO, CurMarketStatus
' and the lookup dictionaries, and the timer tick calls it again when the PO time window changes.
' MouseOver highlights link cells and turns ToolTip1 on, and MouseLeave uses that active tooltip
' as its signal to restore the cell colours. The combo box handlers share bIsKeyDown and
' bIsMouseWheel, so a new symbol is applied once, by either Enter or a list selection. The web
' service reply fills dictClassId and dictMarketId, sets FlagGetWs and then loads the current
' symbol.
Imports Newtonsoft.Json
Imports System.Text
Imports TorneRel.Libraries.WebService
Imports TorneRel.Windows.Forms.ThreeBestBidOffer10.wsRef
Imports TorneRel.Libraries.StockGridView

Partial Public Class wcThreeBBO
    Inherits UserControl

    ''' <summary>
    ''' Writes the PO label into cell (3,4) and the volume header into cell (11,3) for SET, or into
    ''' cell (7,1) for TFEX. The label comes from dictDisplayPOPC, and "PO" is kept whenever no
    ''' lookup key matches. For example, if the order book state code maps to "PC" and the style is
    ''' POVol, (3,4) shows "PC" and (11,3) shows "PCVol".
    ''' </summary>
    Private Sub SetDisplayPOPC()

        ' We change the POPC label if orderbook state is not empty.
        Dim strPOPC As String = ""
        Try

            If BidOfferType = enumBidOfferType.BBOSet Then
                strPOPC = "PO"
                If bSupportOrderBookState = True Then
                    ' When no quote with a symbol is loaded, the label falls back to the
                    ' market-wide status.
                    If o3BBO Is Nothing OrElse o3BBO.Symbol = "" Then GoTo SET_POPC_LABEL
                Else
                    ' Without order book state support, the label always comes from
                    ' CurMarketStatus and never from the quote.
                    GoTo SET_POPC_LABEL
                End If
                ' A state code that is blank or missing from dictDisplayPOPC goes to the Else
                ' branch, which writes the default "PO".
                If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" AndAlso o3BBO.OrderBookStateCode <> "" AndAlso dictDisplayPOPC.ContainsKey(o3BBO.OrderBookStateCode) Then
                    strPOPC = dictDisplayPOPC(o3BBO.OrderBookStateCode)
                    RefreshTextMatrix(3, 4, strPOPC)
                    ' In POVol style the volume header joins the label with "Vol"; in any other
                    ' style it reads "AccVol".
                    If ePOVolAccVolStyle = enumPOVolAccVol.POVol Then
                        RefreshTextMatrix(11, 3, strPOPC & "Vol")
                    Else
                        RefreshTextMatrix(11, 3, "AccVol")
                    End If
                Else
                    RefreshTextMatrix(3, 4, strPOPC)
                    If ePOVolAccVolStyle = enumPOVolAccVol.AccVol Then
                        RefreshTextMatrix(11, 3, "AccVol")
                    Else
                        RefreshTextMatrix(11, 3, strPOPC & "Vol")
                    End If
                End If
                ' Leaves here so that a label taken from the quote is not overwritten by the
                ' market status fallback below.
                Exit Sub

' Reached only through GoTo, when there is no quote or no order book state support.
SET_POPC_LABEL:
                If CurMarketStatus <> "" AndAlso dictDisplayPOPC.ContainsKey(CurMarketStatus) Then
                    strPOPC = dictDisplayPOPC(CurMarketStatus)
                    RefreshTextMatrix(3, 4, strPOPC)
                    If ePOVolAccVolStyle = enumPOVolAccVol.POVol Then
                        RefreshTextMatrix(11, 3, strPOPC & "Vol")
                    Else
                        RefreshTextMatrix(11, 3, "AccVol")
                    End If
                Else
                    RefreshTextMatrix(3, 4, strPOPC)
                    If ePOVolAccVolStyle = enumPOVolAccVol.AccVol Then
                        RefreshTextMatrix(11, 3, "AccVol")
                    Else
                        RefreshTextMatrix(11, 3, strPOPC & "Vol")
                    End If
                End If

            ElseIf BidOfferType = enumBidOfferType.BBOTfex Then
                ' The TFEX lookup runs in two steps: first InstrumentClassId through dictClassId,
                ' or MarketCodeId through dictMarketId if that gives nothing, and then the result
                ' through dictDisplayPOPC. Both maps are filled by wsDesc_ReturnValueCompleted, so
                ' before that reply arrives the label stays "PO".
                strPOPC = "PO"
                Dim strTfexClassId As String = ""
                If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then

                    If o3BBO.InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(o3BBO.InstrumentClassId) Then
                        strTfexClassId = dictClassId(o3BBO.InstrumentClassId)
                    End If

                    If strTfexClassId = "" AndAlso o3BBO.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(o3BBO.MarketCodeId) Then
                        strTfexClassId = dictMarketId(o3BBO.MarketCodeId)
                    End If

                    ' A class or market key that is not in dictDisplayPOPC leaves the default "PO"
                    ' in place.
                    If strTfexClassId <> "" AndAlso dictDisplayPOPC.ContainsKey(strTfexClassId) Then
                        strPOPC = dictDisplayPOPC(strTfexClassId)
                    End If

                End If

                ' strPOPC starts as "PO", so it can only be blank here if dictDisplayPOPC maps a
                ' key to an empty value.
                If strPOPC <> "" Then
                    RefreshTextMatrix(7, 1, strPOPC)
                End If

                ' TFEX always ends up in AccVol style, whatever the PO timer chose earlier.
                POVolAccVolStyle = enumPOVolAccVol.AccVol
            End If


        Catch ex As Exception
            ' The error is not logged here. Stopping tmClearPoBgColor keeps its tick, which calls
            ' this method, from running again.
            If tmClearPoBgColor IsNot Nothing Then
                tmClearPoBgColor.Stop()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing until bLoaded is set. GetDC runs before the repaint, the same order the hover
    ''' handlers use before DrawCell reads gDC.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        If bLoaded Then
            VisibleComboBox()
            ResizePictureBox()
            GetDC()
            PictureBox1.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Returns True only for a flag that is non-blank after trimming and does not contain "IPO" in
    ''' any letter case. For example, "SP" gives True, " ipo " gives False, and Nothing gives False.
    ''' The hover handlers use it to decide whether the flag cell (4,3) acts as a link.
    ''' </summary>
    Private Function CheckCursorFlag(ByVal strFlag As String) As Boolean

        Try

            ' Turns a null flag into an empty string so that Trim cannot throw, which makes the
            ' result False.
            If strFlag Is Nothing Then
                strFlag = ""
            End If

            strFlag = strFlag.Trim()

            If strFlag <> "" Then
                '// Remove "IPO" for not display star (pctUpDown position) and cursor.
                If InStr(strFlag.ToUpper(), "IPO", vbTextCompare) <= 0 Then
                    Return True
                End If
            End If

        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Custom-draws only cell (3,2). It centres a label, prints the bid percentage on the left and
    ''' the offer percentage on the right, and draws a bar under them split between the two colours.
    ''' </summary>
    Private Sub oGridList_CustomDraw(ByVal Row As Integer, ByVal Col As Integer, ByVal Rect As System.Drawing.Rectangle, ByRef G As System.Drawing.Graphics) Handles oGridList.CustomDraw
        Try
            If Row = 3 AndAlso Col = 2 Then
                Const fmt1 As String = "#,##0.00"
                Dim PBidVol As Double = 50
                Dim POffVol As Double = 50
                ' Without a loaded quote, the cell shows an even 50/50 split.
                If o3BBO IsNot Nothing Then
                    PBidVol = o3BBO.PBidVol
                    POffVol = o3BBO.POffVol
                End If

                Dim strVolLabel As String

                If BidOfferType = enumBidOfferType.BBOSet Then
                    strVolLabel = "%BidOffVol"
                Else
                    strVolLabel = "%BidAskVol"
                End If

                Dim ft As Font = New Font(FontName, FontSize)
                Dim ftDimension As SizeF = G.MeasureString(strVolLabel, ft)
                ' The label is centred by subtracting half its measured width from the cell's
                ' horizontal midpoint, one pixel below the top edge.
                G.DrawString(strVolLabel, ft, brFontHeadColor, Rect.Left + Rect.Width / 2 - ftDimension.Width / 2, Rect.Top + 1)
                ' The percentage line sits one font height plus 3 pixels below the top, and the
                ' bar one more font height plus 1 below that. The bar takes a third of the cell
                ' height.
                Dim y1 As Integer = Rect.Top + ft.Height + 3
                Dim y2 As Integer = y1 + ft.Height + 1
                Dim h As Integer = Rect.Height / 3
                G.FillRectangle(brDownColor, New Rectangle(Rect.X, y2, Rect.Width, h))
                ' The up-colour overlay covers PBidVol percent of the width and the down colour
                ' stays visible for the rest. For example, PBidVol 30 in a 200-pixel cell gives a
                ' 60-pixel bid bar and 140 pixels of down colour.
                G.FillRectangle(brUpColor, New Rectangle(Rect.X, y2, PBidVol * Rect.Width / 100, h))

                Dim strPBidVol As String = Format(PBidVol, fmt1) & "%"
                Dim strPOffVol As String = Format(POffVol, fmt1) & "%"

                ft.Dispose()
                ' A font 2 points smaller is used for the percentages. The offer value is
                ' right-aligned by its measured width, and the bid value starts 2 pixels in from
                ' the left.
                ft = New Font(FontName, FontSize - 2)
                ftDimension = G.MeasureString(strPOffVol, ft)
                G.DrawString(strPOffVol, ft, brFontHeadColor, Rect.Left + Rect.Width - ftDimension.Width, y1)
                G.DrawString(strPBidVol, ft, brFontHeadColor, Rect.Left + 2, y1)
                ft.Dispose()

            End If
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reverses what MouseOver did: it clears the column hover, resets the hand cursor and, while
    ''' the tooltip is active, repaints the highlighted cell in its normal colour.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Dim bSetBgColor As Boolean
        Try

            RaiseEvent MouseLeaveColumn(False)

            '// Cursor Hand
            If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then

                ' Resets rows 16 to 27, one row wider than the range where MouseOver sets the hand
                ' cursor.
                Select Case Row
                    Case 16 To 27
                        Select Case Col
                            Case 1, 2, 3, 4
                                PictureBox1.Cursor = Cursors.Default
                        End Select
                End Select

            End If

            ' Highlights are undone only while a tooltip is active, which MouseOver always leaves
            ' set after it runs.
            If ToolTip1.Active Then
                ' Most cells go back to m_BgColor. The POVol/AccVol header, the order book cell
                ' and the open price cell go back to SubHeaderColor instead.
                Dim bgHighLightColor As Color = m_BgColor
                If o3BBO IsNot Nothing AndAlso Row = 4 AndAlso Col = 3 AndAlso m_SymbolList <> "" AndAlso o3BBO.Flag <> "" AndAlso CheckCursorFlag(o3BBO.Flag) Then
                    bSetBgColor = True

                ElseIf o3BBO IsNot Nothing AndAlso Row = 14 AndAlso Col = 4 AndAlso m_SymbolList <> "" AndAlso _
                       ((BidOfferType = enumBidOfferType.BBOSet AndAlso o3BBO.BigLot > 0) OrElse (BidOfferType = enumBidOfferType.BBOTfex AndAlso o3BBO.BlockTrade > 0)) Then

                    Row = 14 : Col = 4
                    bSetBgColor = True

                ElseIf Row = 2 AndAlso Col = 2 AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                    PictureBox1.Cursor = Cursors.Default

                ElseIf Row = 2 AndAlso Col = 3 AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                    PictureBox1.Cursor = Cursors.Default

                ElseIf bDisplayPOVol AndAlso Col = 3 AndAlso Row = 11 Then

                    PictureBox1.Cursor = Cursors.Default
                    bSetBgColor = True
                    bgHighLightColor = SubHeaderColor

                ElseIf bSupportOrderBookState AndAlso BidOfferType = enumBidOfferType.BBOSet AndAlso Row = 3 AndAlso Col = 2 Then

                    PictureBox1.Cursor = Cursors.Default
                    bSetBgColor = True
                    bgHighLightColor = SubHeaderColor

                ElseIf BidOfferType = enumBidOfferType.BBOSet AndAlso Row = 13 AndAlso Col = 1 AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then

                    bSetBgColor = True
                    PictureBox1.Cursor = Cursors.Default
                    bgHighLightColor = SubHeaderColor
                    ' Starts the timer that hides the open price dialog, which MouseOver showed
                    ' and whose hide timer it stopped for this cell.
                    tmHideOpenPriceDialog.Start()

                ElseIf Row = 16 AndAlso Col = 1 AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" AndAlso oGridList.TextMatrix(Row, Col) <> "" Then
                    bSetBgColor = True
                End If

                If bSetBgColor Then
                    GetDC()
                    ToolTip1.Active = False
                    ToolTip1.SetToolTip(PictureBox1, "")
                    PictureBox1.Cursor = Cursors.Default
                    ' Cell (16,1) is never given a new background here, which matches MouseOver,
                    ' so it is not repainted.
                    If Row <> 16 OrElse Col <> 1 Then
                        oGridList.BackColorMatrix(Row, Col) = bgHighLightColor
                        oGridList.DrawCell(Row, Col, gDC)
                    End If
                End If
            End If
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' Always turns the tooltip off, so the next MouseOver will build a new tooltip.
            ToolTip1.Active = False
        End Try
    End Sub

    ''' <summary>
    ''' Tells the host the text of a non-numeric hovered cell, sets the hand cursor on link cells
    ''' and, for cells that act as links, sets the tooltip text and the m_BgLinkColor highlight.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Dim bSetBgColor As Boolean
        Try

            ' Numeric cells raise an empty string, so only headers and labels are reported to the
            ' host.
            If oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("")
            End If

            '// Cursor Hand
            If o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then

                Select Case Row
                    Case 18 To 27
                        Select Case Col
                            Case 1, 2, 3, 4
                                PictureBox1.Cursor = Cursors.Hand
                        End Select
                End Select

            Else
                Select Case Row
                    Case 18 To 27
                        Select Case Col
                            Case 1, 2, 3, 4
                                PictureBox1.Cursor = Cursors.Default
                        End Select
                End Select
            End If

            ' The Finally below leaves ToolTip1 active, so repeated moves without a MouseLeave
            ' skip this block. Row 16 is the only row that is rebuilt every time.
            If Not ToolTip1.Active OrElse Row = 16 Then

                Dim ToolTipMsg As String = ""
                ' The flag, big lot and order book tooltips all need FlagGetWs, which is set only
                ' after the web service reply has been handled.
                If FlagGetWs AndAlso o3BBO IsNot Nothing AndAlso m_BidOfferType = enumBidOfferType.BBOSet AndAlso Row = 4 AndAlso Col = 3 AndAlso m_SymbolList <> "" AndAlso o3BBO.Flag <> "" AndAlso CheckCursorFlag(o3BBO.Flag) Then
                    bSetBgColor = True
                    ' Without flag descriptions loaded, a generic placeholder is shown instead of
                    ' InitialFlagDesc.
                    If dictFlagDesc Is Nothing OrElse dictFlagDesc.Count <= 0 Then
                        ToolTipMsg = "Show detial..."
                    Else
                        ToolTipMsg = InitialFlagDesc(o3BBO.Flag)
                    End If

                ElseIf FlagGetWs AndAlso o3BBO IsNot Nothing AndAlso Row = 14 AndAlso Col = 4 AndAlso m_SymbolList <> "" AndAlso _
                       ((BidOfferType = enumBidOfferType.BBOSet AndAlso o3BBO.BigLot > 0) OrElse (BidOfferType = enumBidOfferType.BBOTfex AndAlso o3BBO.BlockTrade > 0)) Then

                    bSetBgColor = True
                    If BidOfferType = enumBidOfferType.BBOSet Then
                        ToolTipMsg = "Double Click to view Big Lot with BigLot Summary..."
                    Else
                        ToolTipMsg = "Double Click to view Block Trade with Block Trade Summary..."
                    End If

                ElseIf bDisplayPOVol AndAlso Row = 11 AndAlso Col = 3 AndAlso BidOfferType = enumBidOfferType.BBOSet Then

                    If ePOVolAccVolStyle = enumPOVolAccVol.AccVol Then
                        ToolTipMsg = "Click Swap To View POVol."
                    Else
                        ToolTipMsg = "Click Swap To View AccVol"
                    End If
                    bSetBgColor = True

                ElseIf bSupportOrderBookState AndAlso FlagGetWs AndAlso BidOfferType = enumBidOfferType.BBOSet AndAlso Row = 3 AndAlso Col = 2 AndAlso bDisplayOrderBookState Then

                    ' The first branch covers symbols that are not ETF funds and the second covers
                    ' ETF funds, so the order book cell is always highlighted. Its tooltip offers
                    ' %Premium for ordinary symbols and INAV for ETFs when the Status view is not
                    ' showing.
                    If m_SymbolList = "" OrElse Not dictETFFunds.ContainsKey(m_SymbolList) Then
                        If oPremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                            ToolTipMsg = "Click Swap To View Status."
                        Else
                            ToolTipMsg = "Click Swap To View %Premium."
                        End If
                        bSetBgColor = True
                    ElseIf dictETFFunds.ContainsKey(m_SymbolList) Then
                        If oPremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                            ToolTipMsg = "Click Swap To View Status."
                        Else
                            ToolTipMsg = "Click Swap To View INAV."
                        End If
                        bSetBgColor = True
                    End If

                ElseIf BidOfferType = enumBidOfferType.BBOSet AndAlso Row = 13 AndAlso Col = 1 AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then

                    Dim strBuilder As New StringBuilder
                    ' The tooltip text joins the trimmed open price grid cells (1,1) and (2,1)
                    ' with a comma.
                    strBuilder.Append(oGridListOpenPrice.TextMatrix(1, 1).Trim()).Append(", ").Append(oGridListOpenPrice.TextMatrix(2, 1).Trim())

                    ToolTipMsg = "For View " & strBuilder.ToString().Trim()
                    bSetBgColor = True
                    ' Stops any pending hide from an earlier MouseLeave before showing the open
                    ' price dialog.
                    tmHideOpenPriceDialog.Stop()
                    pbOpenPriceDialog.Visible = True

                ElseIf Row = 16 AndAlso Col = 1 AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" AndAlso oGridList.TextMatrix(Row, Col).Trim() <> "N/A" AndAlso o3BBO.UrlOfSecurity <> "" AndAlso bDisplayRowUnderlyingExchange Then

                    bSetBgColor = True
                    ToolTipMsg = ""

                End If

                If Row = 2 AndAlso Col = 2 AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                    PictureBox1.Cursor = Cursors.Hand

                ElseIf Row = 2 AndAlso Col = 3 AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                    PictureBox1.Cursor = Cursors.Hand

                ElseIf BidOfferType = enumBidOfferType.BBOSet AndAlso Row = 13 AndAlso Col = 1 AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" Then
                    PictureBox1.Cursor = Cursors.Hand
                End If

                If bSetBgColor Then
                    GetDC()
                    ' The tooltip text is set only when m_ToolTip is on, but the Finally still
                    ' marks ToolTip1 active.
                    If m_ToolTip Then
                        ToolTip1.SetToolTip(PictureBox1, ToolTipMsg)
                        ToolTip1.Active = True
                    End If
                    PictureBox1.Cursor = Cursors.Hand
                    If Row <> 16 OrElse Col <> 1 Then
                        oGridList.BackColorMatrix(Row, Col) = m_BgLinkColor
                        oGridList.DrawCell(Row, Col, gDC)
                    End If
                End If
            End If
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' Leaves the tooltip active in every case; MouseLeave depends on this to undo
            ' highlights.
            ToolTip1.Active = True
        End Try
    End Sub

    ''' <summary>
    ''' Opening the list clears the wheel flag, so a choice made in the list is accepted by
    ''' SelectedValueChanged.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.DropDown
        bIsMouseWheel = False
    End Sub


    ''' <summary>
    ''' When auto-complete is on, handles Enter. bIsKeyDown is True only when SelectedValueChanged
    ''' has just applied the symbol, and then Enter is ignored so the symbol is not applied twice.
    ''' The flag is always cleared on the way out.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown

        If ComboBox_AutoComplete.Visible = False Then
            Exit Sub
        End If
        If e.KeyCode = Keys.Enter Then
            If m_AutoComplete AndAlso bIsKeyDown = False Then
                bIsKeyDown = False
                Dim strSymbolText As String = ComboBox_AutoComplete.Text.ToUpper
                VisibleComboBox()
                ' An empty entry clears the displayed data, an unknown symbol empties the box and
                ' keeps focus, and a valid symbol is applied through the SymbolList property in
                ' upper case.
                If strSymbolText = "" Then
                    DeleteData()
                Else
                    Dim bIsCheck As Boolean = CheckInAutoComplete(strSymbolText)
                    If bIsCheck = False Then
                        ComboBox_AutoComplete.Text = ""
                        ComboBox_AutoComplete.Focus()
                    Else
                        SymbolList = strSymbolText
                    End If
                End If
            End If
        End If
        bIsKeyDown = False
    End Sub

    ''' <summary>
    ''' Handles Enter (character 13) only when auto-complete is off, so each Enter press is handled
    ''' by just one of the two key handlers. The outcomes are the same as in KeyDown.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        If ComboBox_AutoComplete.Visible = False Then
            Exit Sub
        End If

        If Asc(e.KeyChar) = 13 Then
            If m_AutoComplete = False Then
                bIsKeyDown = False
                Dim strSymbolText As String = ComboBox_AutoComplete.Text.ToUpper
                VisibleComboBox()
                If strSymbolText = "" Then
                    DeleteData()
                Else
                    Dim bIsCheck As Boolean = CheckInAutoComplete(strSymbolText)
                    If bIsCheck = False Then
                        ComboBox_AutoComplete.Text = ""
                        ComboBox_AutoComplete.Focus()
                    Else
                        SymbolList = strSymbolText
                    End If
                End If
            End If
        End If
        bIsKeyDown = False
    End Sub

    ''' <summary>
    ''' Scrolling the wheel over a closed box sets bIsMouseWheel, so the value changes it causes are
    ''' ignored. Scrolling inside the open list leaves changes allowed.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel
        If ComboBox_AutoComplete.DroppedDown AndAlso ComboBox_AutoComplete.Visible Then
            bIsMouseWheel = False
        Else
            bIsMouseWheel = True
        End If
    End Sub

    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        If ComboBox_AutoComplete.Visible = False Then
            Exit Sub
        End If
        ' Applies a selection only if it differs from the symbol shown in grid cell (2,1),
        ' auto-complete is on and the change did not come from the wheel.
        If oGridList.TextMatrix(2, 1) <> ComboBox_AutoComplete.Text AndAlso m_AutoComplete = True AndAlso bIsMouseWheel = False AndAlso _
            ComboBox_AutoComplete.Visible Then
            ' Marks the selection as already applied, so the Enter KeyDown that may follow does
            ' nothing.
            bIsKeyDown = True
            Dim strSymbolText As String = ComboBox_AutoComplete.Text.ToUpper
            VisibleComboBox()
            Dim bIsCheck As Boolean = CheckInAutoComplete(strSymbolText)
            If bIsCheck = False Then
                ComboBox_AutoComplete.Text = ""
            Else
                ' Assigns SymbolList only when the symbol really changed, which avoids reloading
                ' the same symbol.
                If m_SymbolList <> strSymbolText Then
                    SymbolList = strSymbolText
                End If
            End If
        End If
        VisibleComboBox()
    End Sub

    ''' <summary>
    ''' Keeps Enabled the same as Visible, so a hidden combo box cannot take input.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.VisibleChanged
        If ComboBox_AutoComplete.Visible = False Then
            ComboBox_AutoComplete.Enabled = False
        Else
            If ComboBox_AutoComplete.Visible Then ComboBox_AutoComplete.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Although named after PictureBox2, this handles mouse-down on PictureBox1. It activates the
    ''' control, asks the host to open the current symbol if there is one, and then runs the Escape
    ''' handling.
    ''' </summary>
    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        RaiseEvent Activated()
        If m_SymbolList <> "" Then
            RaiseEvent OpenWith(m_SymbolList)
        End If
        OnEsc()
    End Sub

    ''' <summary>
    ''' Passes the wheel to both grids and then rebuilds the open price dialog from the scrolled
    ''' state.
    ''' </summary>
    Private Sub wcThreeBBO_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        oGridList.OnMouseWheel(sender, e)
        oGridListOpenPrice.OnMouseWheel(sender, e)
        InitialOpenPriceDialog()
    End Sub

    ''' <summary>
    ''' Does nothing until IsDisplayPoTime differs from the last recorded bDisplayPoTime. On a
    ''' change it moves to POVol style inside the PO window or AccVol style outside it, then
    ''' reapplies the background, volume and label styles in that order and repaints.
    ''' </summary>
    Private Sub tmClearPoBgColor_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmClearPoBgColor.Tick
        Try
            ' Raised first so that the host can respond before IsDisplayPoTime is checked.
            RaiseEvent GetDateTimeServer()
            Dim bIsDisplayPoTime As Boolean = IsDisplayPoTime()
            If bIsDisplayPoTime <> bDisplayPoTime Then

                If bIsDisplayPoTime Then
                    If ePOVolAccVolStyle <> enumPOVolAccVol.POVol Then
                        ePOVolAccVolStyle = enumPOVolAccVol.POVol
                    End If
                Else
                    If ePOVolAccVolStyle <> enumPOVolAccVol.AccVol Then
                        ePOVolAccVolStyle = enumPOVolAccVol.AccVol
                    End If
                End If

                SetPoBgStyle()
                SetPOVolAccVolStyle()
                SetPOVolAccVolBgStyle()
                SetDisplayPOPC()

                Dim bCount As Boolean = False
                Dim iLoop As Integer = 0
                Try
                    ' Tries the repaint up to four times. A failed Refresh is swallowed, and the
                    ' Finally ends the loop once iLoop passes 3 without a success.
                    Do Until bCount
                        iLoop = iLoop + 1
                        Try
                            PictureBox1.Refresh()
                            bCount = True
                        Catch ex As Exception
                        Finally
                            If iLoop > 3 AndAlso bCount = False Then
                                bCount = True
                            End If
                        End Try
                    Loop
                Catch ex As Exception
                End Try

                ' Records the new state and stops the timer, so one tick acts on only one
                ' transition. A tick with no change leaves the timer running.
                bDisplayPoTime = bIsDisplayPoTime
                tmClearPoBgColor.Enabled = False
                tmClearPoBgColor.Stop()
            End If
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
            If tmClearPoBgColor IsNot Nothing Then
                tmClearPoBgColor.Stop()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' A one-shot repaint of both picture boxes; the timer stops itself after the first tick.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            PictureBox1.Refresh()
            pbOpenPriceDialog.Refresh()
            Timer1.Stop()
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the SET order book state description in brackets; for example, a code that maps to
    ''' "Open" gives "[ Open ]". Every check must pass; otherwise, or on error, it returns an empty
    ''' string.
    ''' </summary>
    Public Function GetMarketSETStatusDesc() As String

        Dim strMarketSETStatusDesc As String = ""
        Try
            If bDisplayOrderBookState AndAlso bSupportOrderBookState AndAlso BidOfferType = enumBidOfferType.BBOSet AndAlso o3BBO IsNot Nothing AndAlso o3BBO.Symbol <> "" AndAlso o3BBO.OrderBookStateCode <> "" _
                AndAlso dictMarketStatusSET IsNot Nothing AndAlso dictMarketStatusSET.ContainsKey(o3BBO.OrderBookStateCode) Then

                strMarketSETStatusDesc = "[ " & dictMarketStatusSET(o3BBO.OrderBookStateCode) & " ]"

            End If
        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

        Return strMarketSETStatusDesc
    End Function
    ''' <summary>
    ''' Makes cell (16,1) flash through the grid's FlashActive.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oGridList.FlashActive(16, 1)

    End Sub

    ''' <summary>
    ''' Rebuilds dictClassId and dictMarketId from the reply. Rows are separated by "|" and fields
    ''' by ";". A row starting with "C" adds a class id entry and one starting with "M" adds a
    ''' market id entry, using field 1 as the key and field 2 as the value. For example,
    ''' "C;A;B|M;X;Y" gives dictClassId("A") = "B" and dictMarketId("X") = "Y".
    ''' </summary>
    Private Sub wsDesc_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsDesc.ReturnValueCompleted
        Dim strProductList As String = ""

        Try

            Dim arrCommand() As String = Nothing
            Dim arrRows() As String = Nothing

            Try
                ' Reading Result throws if the asynchronous call failed or was cancelled, so such
                ' a reply is treated as empty.
                strProductList = e.Result
            Catch ex As Exception
                strProductList = ""
            End Try

            ' Any reply that contains "ERROR" or "EXCEPTION" anywhere, in any letter case, is
            ' treated as empty.
            If InStr(strProductList.ToUpper(), "ERROR", vbTextCompare) > 0 OrElse InStr(strProductList.ToUpper(), "EXCEPTION", vbTextCompare) > 0 Then strProductList = ""

            If dictClassId Is Nothing Then dictClassId = New Dictionary(Of String, String)
            ' Both maps are cleared before parsing, so an empty or failed reply leaves them empty
            ' rather than holding old entries.
            dictClassId.Clear()
            If dictMarketId Is Nothing Then dictMarketId = New Dictionary(Of String, String)
            dictMarketId.Clear()

            If strProductList <> "" Then

                arrRows = Split(strProductList, "|")
                For i As Integer = 0 To UBound(arrRows)
                    arrCommand = Nothing
                    ' A blank row splits into one empty field that matches neither "C" nor "M", so
                    ' it is skipped. A "C" or "M" row with fewer than three fields throws, which
                    ' stops parsing there and keeps the entries added before it.
                    arrCommand = Split(arrRows(i).Trim(), ";")
                    If arrCommand IsNot Nothing Then
                        '// Classify ClassId
                        If arrCommand(0).Trim() = "C" Then

                            ' For a duplicate key, the first occurrence is kept and later ones are
                            ' ignored.
                            If dictClassId.ContainsKey(arrCommand(1).Trim()) = False Then
                                dictClassId.Add(arrCommand(1).Trim(), arrCommand(2).Trim())
                            End If

                        ElseIf arrCommand(0).Trim() = "M" Then

                            '// Classify MarketId
                            If dictMarketId.ContainsKey(arrCommand(1).Trim()) = False Then
                                dictMarketId.Add(arrCommand(1).Trim(), arrCommand(2).Trim())
                            End If

                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            mdlFunction.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally

            ' Runs on success and on failure: it signals completion, sets FlagGetWs so the hover
            ' tooltips that need it are turned on, and loads the current symbol if one is set.
            RaiseEvent LoadComplete("", "TFEX")
            FlagGetWs = True
            If SymbolList <> "" Then
                GetWebService()
            End If
        End Try
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Sends a fixed record straight to DataIn instead of live data.
        DataIn("SS,1699;0;0;0;;N; ; ; ; ;2.76;0.01;W;1.04;0.00;S;;;;100;100;;")
    End Sub
End Class
