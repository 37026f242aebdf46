' Defines the enums and event signatures for the wcThreeBBO user control, plus its grid, symbol
' combo box, timer and web-service handlers. oGridList hover handling works in pairs and is gated
' by ToolTip1.Active. MouseOver highlights a hotspot cell with m_BgLinkColor and sets a tooltip;
' MouseLeave puts back m_BgColor or SubHeaderColor; both redraw the cell through gDC after GetDC.
' The combo box handlers upper-case the typed or picked symbol, hide the box, check it with
' CheckInAutoComplete and assign SymbolList, using bIsKeyDown and bIsMouseWheel to suppress a
' duplicate or wheel-driven commit. The wsDesc completion fills dictClassId and dictMarketId and
' sets FlagGetWs, which several tooltip branches require.
Imports System.Text
Imports System.Threading
Imports System.Drawing.Text
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.StockGridView
Imports System.Timers

Public Enum TradeType
    BID = 0
    OFF = 1
End Enum
''' <summary>
''' Selects the market layout. BBOSet enables the SET-only cells (Big Lot, %BidOffVol, POVol toggle,
''' order book state, open price), while BBOTfex uses Block Trade and %BidAskVol.
''' </summary>
Public Enum enumBidOfferType
    BBOSet = 0
    BBOTfex = 1
    ' Other names used by 069 BidOfferSET.vb, BidOfferTFEX.vb
    [SET] = BBOSet
    [TFEX] = BBOTfex
End Enum
''' <summary>
''' Chooses which figure the toggle cell at row 7, column 7 shows; tmClearPoBgColor forces POVol
''' while IsDisplayPoTime is true and AccVol otherwise.
''' </summary>
Public Enum enumPOVolAccVol
    AccVol = 0
    POVol = 1
End Enum
''' <summary>
''' Chooses what the swap cell at row 3, column 2 shows; the tooltip offers the opposite view, with
''' INAV instead of %Premium for symbols found in dictETFFunds.
''' </summary>
Public Enum enumPremiumOrderBookState
    Premium = 0
    OrderBookState = 1
End Enum
Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

#Region "Variables"

#End Region

#Region "Event"
    ''' <summary>
    ''' The public delegates are the signatures of events this control raises; the private ones take
    ''' no parameters.
    ''' </summary>
    Public Delegate Sub ActivatedEventHandler()

    Public Delegate Sub DragEventHandler(ByVal Symbol As String, ByVal Color As Color)

    Public Delegate Sub GetDateTimeServerEventHandler()

    ''' <summary>
    ''' wsDesc_ReturnValueCompleted raises this with an empty symbol and "TFEX" once descriptions
    ''' have loaded.
    ''' </summary>
    Public Delegate Sub LoadCompleteEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)

    ''' <summary>
    ''' The mouse handlers raise this with a label such as "Sub oGridList_MouseOver " and the
    ''' exception message.
    ''' </summary>
    Public Delegate Sub SendErrorMsgEventHandler(ByVal SubName As String, ByVal ErrorMsg As String)

    Public Delegate Sub OpenWithEventHandler(ByVal Symbol As String)

    ''' <summary>
    ''' MouseOver passes the cell text only when it is non-empty and not numeric, otherwise an empty
    ''' string.
    ''' </summary>
    Public Delegate Sub MouseOverColumnEventHandler(ByVal strColumn As String)

    ''' <summary>
    ''' MouseLeave always raises this with False.
    ''' </summary>
    Public Delegate Sub MouseLeaveColumnEventHandler(ByVal bTooltimActive As Boolean)

    Private Delegate Sub ClearDRxSessionStatHandler()
    Public Delegate Sub ClickOpenLinkUrlEventHandler(ByVal strUrl As Object)
    Public Delegate Sub DoubleClickColumnEventHandler(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Flag As String, ByVal CommID As String)
    Public Delegate Sub GetParameterEventHandler(ByVal Symbol As String)
    Public Delegate Sub GetUnderLyingEventHandler(ByVal Symbol As String)
    Private Delegate Sub HideOpenPriceDialogHandler()
    Public Delegate Sub ItemChangeEventHandler(ByVal Symbol As String, ByVal BidOfferType As enumBidOfferType)
    Public Delegate Sub OpenBidOffPVolEventHandler(ByVal Symbol As String)
    Public Delegate Sub OrderBookStateChangedEventHandler(ByVal strCode As String)
    Public Delegate Sub SendBidOffEventHandler(ByVal Symbol As String, ByVal Value As String, ByVal Type As String)
    Private Delegate Sub SetPremiumOrderBookStateStyleHandler()
    Public Delegate Sub StartGetWsEventHandler(ByVal Symbol As String, ByVal TypeSymbol As String)
    Private Delegate Sub StartTimeInituiialOpenPriceHandler()
    Public Delegate Sub TextFormChangeEventHandler(ByVal symbol As String, ByVal TypeSymbol As String, ByVal Status As String)
    Public Delegate Sub UpdateMarketStatusSETEventHandler(ByVal dictTempMarketStatus As Dictionary(Of String, String), ByVal dictTempFlag As Dictionary(Of String, String))
#End Region

#Region "Properties"

#End Region
    ''' <summary>
    ''' Returns True only when the trimmed flag (Nothing counts as empty) is non-empty and contains
    ''' no "IPO" in any case; for example " XD " gives True, while "ipo" and "" give False.
    ''' Exceptions are logged and yield False. The result decides whether the flag cell at row 4,
    ''' column 3 acts as a hotspot.
    ''' </summary>
    Private Function CheckCursorFlag(ByVal strFlag As String) As Boolean
        Dim strArr() As String = Nothing
        Try
            If strFlag Is Nothing Then
                strFlag = ""
            End If

            strFlag = strFlag.Trim()
            If strFlag <> "" Then
                ' InStr returns a 1-based position, or 0 when "IPO" is absent, so <= 0 means no
                ' match.
                If InStr(strFlag.ToUpper, "IPO", CompareMethod.Text) <= 0 Then
                    Return True
                End If

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Owner-draws only cell (3,2) as a bid/offer volume bar: a centred header, then bid % on the
    ''' left and offer % on the right on the second line, then the bar beneath. PBidVol and POffVol
    ''' default to 50/50 when o3BBO is Nothing.
    ''' </summary>
    Private Sub oGridList_CustomDraw(ByVal Row As Integer, ByVal Col As Integer, ByVal Rect As Rectangle, ByRef G As Graphics) Handles oGridList.CustomDraw
        Dim UpVol As Double
        Dim fft As Font = Nothing
        Dim POVol As Double
        Dim sSize As SizeF
        Dim strVol As String
        Dim POText As String
        Dim strHead As String

        Dim y As Integer
        Dim initH As Integer
        Dim yRect As Integer
        Try
            If Row = 3 AndAlso Col = 2 Then
                UpVol = 50
                POVol = 50

                If Not o3BBO Is Nothing Then
                    UpVol = o3BBO.PBidVol
                    POVol = o3BBO.POffVol

                End If
                If BidOfferType = enumBidOfferType.BBOSet Then
                    strHead = "%BidOffVol"
                Else
                    strHead = "%BidAskVol"
                End If

                ' The font is replaced by a smaller one partway through; the Finally block
                ' disposes whichever font is current, including when drawing throws.
                fft = New Font(FontName, FontSize)
                sSize = G.MeasureString(strHead, fft)
                G.DrawString(strHead, fft, brFontHeadColor, CSng(Rect.Left + Rect.Width / 2 - sSize.Width / 2), CSng(Rect.Top + 1)) ' draw header

                ' initH sits one font line below the top plus 3, and the bar one more line plus 1
                ' below that; with a font height of 15, initH is Top+18 and y is Top+34.
                initH = Rect.Top + fft.Height + 3
                y = initH + fft.Height + 1 '  Draw Background 

                ' Division gives a Double that is rounded into the Integer, so a 50-pixel cell
                ' gives a 17-pixel bar (16.67 rounded).
                yRect = Rect.Height / 3
                ' The full width is painted in the down colour first and the bid share overlays it
                ' from the left; for a width of 120 and PBidVol 33.33, the up part is 39.996,
                ' rounded to 40 pixels, and the rest shows the offer share.
                G.FillRectangle(brDownColor, New Rectangle(Rect.X, y, Rect.Width, yRect))  ' draw Color Down
                G.FillRectangle(brUpColor, New Rectangle(Rect.X, y, UpVol * Rect.Width / 100, yRect)) ' draw Color Up
                strVol = Format(UpVol, "#,##0.00") & "%"

                fft.Dispose()
                fft = New Font(FontName, FontSize - 2)
                POText = Format(POVol, "#,##0.00") & "%"
                sSize = G.MeasureString(POText, fft)
                ' Subtracting the measured width right-aligns the offer percentage against the
                ' cell's right edge.
                G.DrawString(POText, fft, brFontHeadColor, Rect.Left + Rect.Width - sSize.Width, CSng(initH))

                G.DrawString(strVol, fft, brFontHeadColor, CSng(Rect.Left + 2), CSng(initH))

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            If Not fft Is Nothing Then fft.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Resets the hand cursor over the price block (rows 2–6, columns 5–8) when a symbol is loaded.
    ''' It then, only while the tooltip is active, restores the background of whichever hotspot the
    ''' pointer left and clears the tooltip.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        Dim flagDrawBg As Boolean
        Dim bgColor As Color
        Try
            RaiseEvent MouseLeaveColumn(False)
            If Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" Then
                Select Case Row
                    Case 2, 3, 4, 5, 6
                        Select Case Col
                            Case 5, 6, 7, 8
                                PictureBox1.Cursor = Cursors.Default
                        End Select
                End Select
            End If


            ' Highlights are restored only when tooltips are active, which MouseOver always
            ' leaves set after it runs.
            If ToolTip1.Active Then
                ' Most hotspots return to m_BgColor; the POVol toggle, order book state and open
                ' price cells return to SubHeaderColor instead.
                bgColor = m_BgColor
                If Not o3BBO Is Nothing AndAlso Row = 4 AndAlso Col = 3 AndAlso m_SymbolList <> "" AndAlso o3BBO.Flag <> "" AndAlso CheckCursorFlag(o3BBO.Flag) Then
                    flagDrawBg = True
                ElseIf Not o3BBO Is Nothing AndAlso Row = 10 AndAlso Col = 8 AndAlso m_SymbolList <> "" Then ' big lot 
                    If (BidOfferType = enumBidOfferType.BBOSet AndAlso o3BBO.BigLot > 0) OrElse
                        (BidOfferType = enumBidOfferType.BBOTfex AndAlso o3BBO.BlockTrade > 0) Then
                        Row = 10
                        Col = 8
                        flagDrawBg = True
                    End If

                ElseIf Row = 2 AndAlso Col = 2 AndAlso Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" Then
                    PictureBox1.Cursor = Cursors.Default
                ElseIf Row = 2 AndAlso Col = 3 AndAlso Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" Then
                    PictureBox1.Cursor = Cursors.Default
                ElseIf bDisplayPOVol AndAlso Col = 7 AndAlso Row = 7 Then
                    PictureBox1.Cursor = Cursors.Default
                    flagDrawBg = True
                    bgColor = SubHeaderColor
                ElseIf bSupportOrderBookState AndAlso Me.BidOfferType = enumBidOfferType.BBOSet AndAlso Row = 3 AndAlso Col = 2 Then
                    PictureBox1.Cursor = Cursors.Default
                    flagDrawBg = True
                    bgColor = SubHeaderColor
                ElseIf BidOfferType = enumBidOfferType.BBOSet AndAlso Row = 9 AndAlso Col = 5 Then
                    flagDrawBg = True
                    PictureBox1.Cursor = Cursors.Default
                    bgColor = SubHeaderColor

                    ' MouseOver on this cell stops the same timer and shows pbOpenPriceDialog, so
                    ' leaving and re-entering works against one shared timer.
                    tmHideOpenPriceDialog.Start()

                ElseIf Row = 12 AndAlso Col = 1 Then

                    ' The URL cell is flagged only so the tooltip gets cleared; the guard below
                    ' keeps its colour unchanged.
                    flagDrawBg = True


                End If
                If flagDrawBg = True Then
                    ' DrawCell paints with gDC, so GetDC is called before any redraw.
                    GetDC()

                    ToolTip1.Active = False

                    ToolTip1.SetToolTip(PictureBox1, "")
                    PictureBox1.Cursor = Cursors.Default
                    ' Because the test uses AndAlso, any cell in row 12 or in column 1 skips
                    ' recolouring, not only (12,1); MouseOver uses the same test.
                    If Row <> 12 AndAlso Col <> 1 Then
                        oGridList.BackColorMatrix(Row, Col) = bgColor
                        oGridList.DrawCell(Row, Col, gDC)
                    End If

                End If

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseLeave ", ex.Message)
        Finally
            ' Deactivating the tooltip on every exit lets the next MouseOver pass its early-exit
            ' check.
            ToolTip1.Active = False
        End Try
    End Sub
    ''' <summary>
    ''' Reports the hovered text, sets the cursor for the price block, then finds the hotspot under
    ''' the pointer, highlights it with m_BgLinkColor and sets its tooltip.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Dim strToolTip As String
        Dim flagToolTip As Boolean
        Dim oST As StringBuilder

        Try
            If oGridList.TextMatrix(Row, Col) <> "" AndAlso Not IsNumeric(oGridList.TextMatrix(Row, Col)) Then
                RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
            Else
                RaiseEvent MouseOverColumn("")
            End If

            If Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" Then

                Select Case Row
                    Case 2, 3, 4, 5, 6
                        Select Case Col
                            Case 5, 6, 7, 8
                                PictureBox1.Cursor = Cursors.Hand
                        End Select
                End Select
            Else
                Select Case Row
                    Case 2, 3, 4, 5, 6
                        Select Case Col
                            Case 5, 6, 7, 8
                                PictureBox1.Cursor = Cursors.Default
                        End Select
                End Select
            End If

            ' The Finally block sets Active to True after every run, even this early exit. Further
            ' moves within a cell therefore return here until MouseLeave resets it; row 12 is
            ' exempt.
            If ToolTip1.Active AndAlso Row <> 12 Then Exit Sub
            strToolTip = ""

            ' The flag hotspot is SET only and needs the web-service data loaded (FlagGetWs). It
            ' uses InitialFlagDesc text once dictFlagDesc has entries, and a generic prompt before
            ' that.
            If FlagGetWs AndAlso Not o3BBO Is Nothing AndAlso m_BidOfferType = enumBidOfferType.BBOSet AndAlso Row = 4 AndAlso Col = 3 AndAlso m_SymbolList <> "" AndAlso o3BBO.Flag <> "" AndAlso CheckCursorFlag(o3BBO.Flag) Then
                flagToolTip = True
                If dictFlagDesc Is Nothing OrElse dictFlagDesc.Count <= 0 Then
                    strToolTip = "Show detial..."
                Else
                    strToolTip = InitialFlagDesc(o3BBO.Flag)
                End If


            ElseIf FlagGetWs AndAlso Not o3BBO Is Nothing AndAlso Row = 10 AndAlso Col = 8 AndAlso m_SymbolList <> "" Then
                If (BidOfferType = enumBidOfferType.BBOSet AndAlso o3BBO.BigLot > 0) OrElse
                    (BidOfferType = enumBidOfferType.BBOTfex AndAlso o3BBO.BlockTrade > 0) Then
                    flagToolTip = True
                    If BidOfferType = enumBidOfferType.BBOSet Then
                        strToolTip = "Double Click to view Big Lot with BigLot Summary..."
                    Else
                        strToolTip = "Double Click to view Block Trade with Block Trade Summary..."
                    End If

                End If

            ElseIf bDisplayPOVol AndAlso Row = 7 AndAlso Col = 7 AndAlso Me.BidOfferType = enumBidOfferType.BBOSet Then

                ' The tooltip names the view the toggle would switch to, not the current one.
                If ePOVolAccVolStyle = enumPOVolAccVol.AccVol Then
                    strToolTip = "Click Swap To View POVol."
                Else
                    strToolTip = "Click Swap To View AccVol"
                End If
                flagToolTip = True
            ElseIf bSupportOrderBookState AndAlso FlagGetWs AndAlso Me.BidOfferType = enumBidOfferType.BBOSet AndAlso Row = 3 AndAlso Col = 2 Then

                If bDisplayOrderBookState Then
                    ' An empty symbol, or one missing from dictETFFunds, swaps with %Premium; an
                    ' ETF symbol swaps with INAV.
                    If m_SymbolList = "" OrElse Not dictETFFunds.ContainsKey(m_SymbolList) Then

                        If oPremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                            strToolTip = "Click Swap To View Status."
                        Else
                            strToolTip = "Click Swap To View %Premium."
                        End If

                        flagToolTip = True

                    ElseIf dictETFFunds.ContainsKey(m_SymbolList) Then
                        If oPremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                            strToolTip = "Click Swap To View Status."
                        Else
                            strToolTip = "Click Swap To View INAV."
                        End If

                        flagToolTip = True
                    End If
                End If


            ElseIf Me.BidOfferType = enumBidOfferType.BBOSet AndAlso Row = 9 AndAlso Col = 5 AndAlso Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" Then
                oST = New StringBuilder
                ' The tooltip joins cells (1,1) and (2,1) of oGridListOpenPrice with ", ".
                oST.Append(oGridListOpenPrice.TextMatrix(1, 1).Trim).Append(", ").Append(oGridListOpenPrice.TextMatrix(2, 1).Trim)

                strToolTip = "For View " & oST.ToString.Trim
                flagToolTip = True
                tmHideOpenPriceDialog.Stop()
                pbOpenPriceDialog.Visible = True
            ElseIf Row = 12 AndAlso Col = 1 AndAlso Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso oGridList.TextMatrix(12, 1).Trim.ToUpper <> "N/A" AndAlso o3BBO.UrlOfSecurity <> "" Then
                flagToolTip = True
                strToolTip = ""


            End If


            ' These cells get the hand cursor whenever a symbol is loaded, whether or not a
            ' tooltip was chosen above.
            If Row = 2 AndAlso Col = 2 AndAlso Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            ElseIf Row = 2 AndAlso Col = 3 AndAlso Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" Then
                PictureBox1.Cursor = Cursors.Hand
            ElseIf Me.BidOfferType = enumBidOfferType.BBOSet AndAlso Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" AndAlso Row = 9 AndAlso Col = 5 Then
                PictureBox1.Cursor = Cursors.Hand

            End If
            If flagToolTip Then
                GetDC()
                ' The text is shown only when m_ToolTip is on, yet the highlight and hand cursor
                ' are applied either way.
                If m_ToolTip Then
                    ToolTip1.SetToolTip(PictureBox1, strToolTip)
                    ToolTip1.Active = True
                End If
                PictureBox1.Cursor = Cursors.Hand
                If Row <> 12 AndAlso Col <> 1 Then
                    oGridList.BackColorMatrix(Row, Col) = m_BgLinkColor
                    oGridList.DrawCell(Row, Col, gDC)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver ", ex.Message)
        Finally
            ' Active is set to True even when m_ToolTip is off, which both triggers the early exit
            ' above and lets MouseLeave run its restore branch.
            ToolTip1.Active = True
        End Try
    End Sub
    Private Sub ComboBox_AutoComplete_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.DropDown
        ' Opening the list clears the wheel flag, so a value picked from the open list is
        ' committed by SelectedValueChanged.
        bIsMouseWheel = False
    End Sub
    ''' <summary>
    ''' Enter is committed here only when m_AutoComplete is on; KeyPress handles it when off, so
    ''' only one path runs. An empty box calls DeleteData; an unknown symbol clears the box and
    ''' refocuses it.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox_AutoComplete.KeyDown
        Dim symbol As String
        If Not ComboBox_AutoComplete.Visible Then Exit Sub

        ' bIsKeyDown is set by SelectedValueChanged, so an Enter arriving right after a list
        ' selection does not commit the same symbol twice.
        If e.KeyCode = Keys.Enter AndAlso m_AutoComplete AndAlso Not bIsKeyDown Then
            bIsKeyDown = False
            symbol = ComboBox_AutoComplete.Text.ToUpper
            VisibleComboBox()

            If symbol = "" Then
                DeleteData()
            Else
                If Not CheckInAutoComplete(symbol) Then
                    ComboBox_AutoComplete.Text = ""
                    ComboBox_AutoComplete.Focus()
                    Exit Sub

                Else
                    ' The symbol is assigned through the SymbolList property rather than the
                    ' m_SymbolList field.
                    SymbolList = symbol

                End If
            End If

        End If
        bIsKeyDown = False
    End Sub
    Private Sub ComboBox_AutoComplete_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboBox_AutoComplete.KeyPress
        Dim symbol As String
        If Not ComboBox_AutoComplete.Visible Then Exit Sub
        ' KeyChar 13 is Enter; this path runs only when m_AutoComplete is off.
        If Asc(e.KeyChar) = 13 AndAlso Not m_AutoComplete Then


            bIsKeyDown = False
            symbol = ComboBox_AutoComplete.Text.ToUpper
            VisibleComboBox()
            If symbol = "" Then

                DeleteData()
            Else
                If Not CheckInAutoComplete(symbol) Then
                    ComboBox_AutoComplete.Text = ""
                    ComboBox_AutoComplete.Focus()
                    Exit Sub
                Else
                    SymbolList = symbol

                End If
            End If
        End If
        bIsKeyDown = False
    End Sub
    ''' <summary>
    ''' A wheel turn over the closed box marks the change as wheel-driven so SelectedValueChanged
    ''' ignores it; over an open list the change is allowed.
    ''' </summary>
    Private Sub ComboBox_AutoComplete_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ComboBox_AutoComplete.MouseWheel
        If ComboBox_AutoComplete.DroppedDown AndAlso ComboBox_AutoComplete.Visible Then
            bIsMouseWheel = False
        Else
            bIsMouseWheel = True
        End If
    End Sub
    Private Sub ComboBox_AutoComplete_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.SelectedValueChanged
        Dim Symbol As String
        If Not ComboBox_AutoComplete.Visible Then Exit Sub
        ' A commit happens only when the text differs from grid cell (2,1), auto-complete is on
        ' and the change did not come from the wheel.
        If oGridList.TextMatrix(2, 1) <> ComboBox_AutoComplete.Text AndAlso m_AutoComplete AndAlso Not bIsMouseWheel AndAlso ComboBox_AutoComplete.Visible Then

            ' Marks the selection so the KeyDown for the same Enter skips a second commit.
            bIsKeyDown = True
            Symbol = ComboBox_AutoComplete.Text.ToUpper
            VisibleComboBox()
            If Not CheckInAutoComplete(Symbol) Then
                ComboBox_AutoComplete.Text = ""

            Else
                SymbolList = Symbol

            End If
        End If
        ' The box is hidden through VisibleComboBox on every path, including when nothing was
        ' committed.
        VisibleComboBox()
    End Sub
    Private Sub ComboBox_AutoComplete_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox_AutoComplete.VisibleChanged
        If Not ComboBox_AutoComplete.Visible Then
            ' Enabled follows Visible, so the hidden box cannot take focus or key input.
            ComboBox_AutoComplete.Enabled = False

        ElseIf ComboBox_AutoComplete.Visible Then
            ComboBox_AutoComplete.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Raises Activated, raises OpenWith only when a symbol is set, then calls OnEsc.
    ''' </summary>
    Private Sub PictureBox2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        RaiseEvent Activated()
        If m_SymbolList <> "" Then
            RaiseEvent OpenWith(m_SymbolList)
        End If

        OnEsc()
    End Sub
    ''' <summary>
    ''' Forwards the wheel to both grids, then reruns InitialOpenPriceDialog after they have
    ''' scrolled.
    ''' </summary>
    Private Sub wcThreeBBO_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        oGridList.OnMouseWheel(sender, e)
        oGridListOpenPrice.OnMouseWheel(sender, e)
        InitialOpenPriceDialog()

    End Sub
    ''' <summary>
    ''' Asks the host for server time, then acts only when IsDisplayPoTime differs from the stored
    ''' bDisplayPoTime. It switches to POVol inside that period and AccVol outside it, reapplies the
    ''' PO styles, repaints, stores the new state and stops itself, so later ticks need the timer
    ''' restarted.
    ''' </summary>
    Private Sub tmClearPoBgColor_Tick(sender As Object, e As EventArgs) Handles tmClearPoBgColor.Tick
        Dim sTemp As Boolean
        Dim flg As Boolean
        Dim i As Integer
        Dim e2 As Exception
        Dim e3 As Exception
        Try
            RaiseEvent GetDateTimeServer()
            sTemp = IsDisplayPoTime()
            If sTemp <> bDisplayPoTime Then
                If sTemp Then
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
                Try
                    ' The repaint is tried until it succeeds or four attempts have failed (i
                    ' reaches 4), and exceptions are swallowed so the state update still happens.
                    Do While (Not flg)

                        i = i + 1
                        Try
                            PictureBox1.Refresh()
                            flg = True
                        Catch e2
                        Finally
                            If i > 3 AndAlso Not flg Then
                                flg = True
                            End If
                        End Try

                    Loop
                Catch e3
                End Try

                ' State is stored only after restyling; if an earlier step throws, bDisplayPoTime
                ' keeps its old value and the Catch stops the timer.
                bDisplayPoTime = sTemp
                tmClearPoBgColor.Enabled = False
                tmClearPoBgColor.Stop()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
            If Not tmClearPoBgColor Is Nothing Then tmClearPoBgColor.Stop()
        End Try
    End Sub
    ''' <summary>
    ''' Repaints both picture boxes once and then stops.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            PictureBox1.Refresh()
            pbOpenPriceDialog.Refresh()
            Timer1.Stop()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Flashes grid cell (2,5) through FlashActive.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)
        oGridList.FlashActive(2, 5)
    End Sub
    ''' <summary>
    ''' Parses the description list: records are split on "|" and fields on ";". "C;A1;x" adds A1→x
    ''' to dictClassId and "M;B2;y" adds B2→y to dictMarketId. The first value for a key wins, and
    ''' records with any other tag are ignored.
    ''' </summary>
    Private Sub wsDesc_ReturnValueCompleted(ByVal sender As System.Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsDesc.ReturnValueCompleted
        Dim strListClass As String = ""

        Dim strArrData As String() = Nothing

        Dim strArrTemp As String() = Nothing

        Dim i As Integer


        Try
            ' Reading e.Result inside its own Try turns a failed call into an empty list instead
            ' of aborting.
            Try
                strListClass = e.Result
            Catch ex As Exception
                strListClass = ""
            End Try
            ' Any reply containing ERROR or EXCEPTION, in any case, is treated as empty.
            If InStr(strListClass.ToUpper, "ERROR", CompareMethod.Text) > 0 OrElse InStr(strListClass.ToUpper, "EXCEPTION", CompareMethod.Text) > 0 Then
                strListClass = ""

            End If
            If dictClassId Is Nothing Then
                dictClassId = New Dictionary(Of String, String)

            End If
            ' Both dictionaries are cleared before parsing, so no entries from an earlier reply
            ' survive.
            dictClassId.Clear()

            If dictMarketId Is Nothing Then
                dictMarketId = New Dictionary(Of String, String)

            End If
            dictMarketId.Clear()
            If strListClass <> "" Then
                strArrData = Split(strListClass, "|")

                For i = 0 To UBound(strArrData)
                    strArrTemp = Nothing

                    strArrTemp = Split(strArrData(i).Trim, ";")

                    If Not strArrTemp Is Nothing Then
                        ' A C or M record with fewer than three fields throws, which ends parsing
                        ' at the outer Catch; entries added so far remain.
                        If strArrTemp(0).Trim = "C" Then
                            If Not dictClassId.ContainsKey(strArrTemp(1).Trim) Then
                                dictClassId.Add(strArrTemp(1).Trim, strArrTemp(2).Trim)

                            End If

                        ElseIf strArrTemp(0).Trim = "M" Then
                            If Not dictMarketId.ContainsKey(strArrTemp(1).Trim) Then
                                dictMarketId.Add(strArrTemp(1).Trim, strArrTemp(2).Trim)

                            End If
                        End If
                    End If

                Next

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            ' Runs whatever the outcome: raises LoadComplete, sets FlagGetWs (enabling the flag
            ' and big-lot tooltips) and fetches data for a symbol already chosen before the list
            ' arrived.
            RaiseEvent LoadComplete("", "TFEX")
            FlagGetWs = True
            If SymbolList <> "" Then
                GetWebService()
            End If

        End Try
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs)
        ' Pushes a fixed SS message through DataIn.
        Me.DataIn("SS,1699;0;0;0;;N; ; ; ; ;2.76;0.01;W;1.04;0.00;S;;;;100;100;;")
    End Sub

    Private Sub Button1_Click_2(sender As Object, e As EventArgs)
        ' Pushes a 3I message through DataIn with the current time formatted as HH:mm:ss.
        DataIn("3I,TXM;P2;" & Now.ToString("HH:mm:ss") & ";M")

    End Sub


    Private Sub btnSSNew_Click_3(sender As Object, e As EventArgs) Handles btnSSNew.Click
        ' btnSSNew and btnOldSS push two fixed SS messages through DataIn that differ in their
        ' later fields.
        DataIn("SS,1114;8;6;0;;N;;;C;;92;50;CS;0;0;S;XD;;;100;S;Y;F;E")
    End Sub

    Private Sub btnOldSS_Click(sender As Object, e As EventArgs) Handles btnOldSS.Click
        DataIn("SS,1114;8;6;0;;N;;;C;;52;28;CS;0;0;S;;;;100;S;Y;;")
    End Sub

    Private Sub oGridListOpenPrice_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridListOpenPrice.MouseLeave
        Try

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
End Class
