' Turns incoming text messages into updates of a bid/offer depth display and lays out the pictures
' and panels that show it. DataIn lets oMsg parse each message and handles "SC" and "3I" types
' itself: it updates CurMarketStatus, the order book state and the dictClassId/dictMarketId
' lookups. It then passes every message on to DataInSet or DataInTFEX, depending on the mode.
' LoadControl builds the four-column grid on PictureBox1 and the two-cell percentage bar on
' PictureBox2 once, and then always resizes. ReSizePictureBox sets the column widths, and
' SetGraphWidthAndPosition lays panels over the grid rows. Repaints asked for through
' RefreshPictureBox wait on a 300 ms timer and then run on the UI thread.
Imports System.Drawing
Imports System.Threading
Imports clsGridList
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Timers

Partial Public Class wcBidOfferVol
    Inherits UserControl

#Region "Methods"
    ''' <summary>
    ''' Entry point for each raw message. The dictionaries are updated before the mode-specific
    ''' handler sees the same text, so the handler already finds current class and market mappings.
    ''' </summary>
    Public Sub DataIn(ByVal text As String)
        Try
            Dim strMsgtype As String
            Dim strTemp() As String
            Dim strTemp1() As String

            ' Nothing is processed, not even dictionary updates, while FlagGetWS is False or no
            ' oBidOfferVol exists. Messages that arrive then are lost rather than queued.
            If text = "" Then Exit Sub
            If FlagGetWS = False Then Exit Sub
            If oBidOfferVol Is Nothing Then Exit Sub

            oMsg.DataInMsg(text)
            strMsgtype = oMsg.MsgType

            Select Case strMsgtype
                Case "SC"
                    ' The previous status is kept so the grid is rebuilt only when the status
                    ' value actually changes, not on every repeated SC message.
                    Dim strTempCurMarketStatus As String = CurMarketStatus
                    CurMarketStatus = oMsg.GetValue(Message.SET_SC.SC)

                    'เปลี่ยน Mode SET ใน Grid เมื่อเปลี่ยน CurMarketStatus
                    If BidOfferVolType = enumBidOfferVolType.BOVolSET Then
                        ' The rebuild runs only with a symbol on screen. CalculatePBidOffVol
                        ' follows RefreshTextMatrix so the percentage bar is recomputed under the
                        ' new status too.
                        If strTempCurMarketStatus <> CurMarketStatus AndAlso oBidOfferVol IsNot Nothing AndAlso oBidOfferVol.Symbol <> "" Then
                            oBidOfferVol.RefreshTextMatrix(Me)

                            CalculatePBidOffVol()
                        End If
                    End If

                    ' refresh state 3I
                    If BidOfferVolType = enumBidOfferVolType.BOVolSET AndAlso oBidOfferVol IsNot Nothing AndAlso oBidOfferVol.Symbol <> "" AndAlso oBidOfferVol.ReceivedOrderBookStateFromSC Then
                        ' This second refresh runs even when the status is unchanged, but only for
                        ' an object whose order book state comes from SC. Its OrderBookStateCode
                        ' then tracks the SC value, which CompareATOATC_MP can use as a lookup
                        ' key.
                        oBidOfferVol.OrderBookStateCode = oMsg.GetValue(Message.SET_SC.SC)
                        oBidOfferVol.RefreshTextMatrix(Me)
                    End If
                Case "3I"
                    ' The second comma field is split on semicolons. A message with no comma makes
                    ' strTemp(1) throw, and the Catch below logs the error, so nothing further in
                    ' this call runs.
                    strTemp = Split(text, ",")
                    strTemp1 = Split(strTemp(1), ";")
                    Dim strClassId_old As String = ""
                    Dim strMarketId As String = ""

                    ' In TFEX mode, the mapped id for the displayed symbol is captured before the
                    ' dictionaries change. The class id lookup comes first and the market code
                    ' lookup is the fallback.
                    If BidOfferVolType = enumBidOfferVolType.BOVolTFEX Then
                        If oBidOfferVol IsNot Nothing AndAlso oBidOfferVol.Symbol <> "" Then
                            If oBidOfferVol.InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(oBidOfferVol.InstrumentClassId) Then
                                strClassId_old = dictClassId(oBidOfferVol.InstrumentClassId)
                            End If
                            If strClassId_old = "" AndAlso oBidOfferVol.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(oBidOfferVol.MarketCodeId) Then
                                strClassId_old = dictMarketId(oBidOfferVol.MarketCodeId)
                            End If
                        End If
                    End If

                    ' Field 3 picks the dictionary: "C" writes field 1 under key field 0 in
                    ' dictClassId, and "M" does the same in dictMarketId. An existing key is
                    ' overwritten and a new key is added. Other codes, or fewer than four fields,
                    ' leave both dictionaries alone.
                    If strTemp1.Length > 3 Then

                        Select Case strTemp1(3).Trim
                            Case "C"
                                If dictClassId.ContainsKey(strTemp1(0).Trim) Then
                                    dictClassId(strTemp1(0).Trim) = strTemp1(1).Trim
                                Else
                                    dictClassId.Add(strTemp1(0).Trim, strTemp1(1).Trim)
                                End If
                            Case "M"
                                If dictMarketId.ContainsKey(strTemp1(0).Trim) Then
                                    dictMarketId(strTemp1(0).Trim) = strTemp1(1).Trim
                                Else
                                    dictMarketId.Add(strTemp1(0).Trim, strTemp1(1).Trim)
                                End If
                        End Select

                    End If

                    ' The id is resolved again with the same precedence after the update. The grid
                    ' refreshes only if the result differs, for example when it was "" before and
                    ' the new "C" entry now supplies a value.
                    If BidOfferVolType = enumBidOfferVolType.BOVolTFEX Then
                        If oBidOfferVol IsNot Nothing AndAlso oBidOfferVol.Symbol <> "" Then
                            If oBidOfferVol.InstrumentClassId <> "" AndAlso dictClassId.ContainsKey(oBidOfferVol.InstrumentClassId) Then
                                strMarketId = dictClassId(oBidOfferVol.InstrumentClassId)
                            End If
                            If strMarketId = "" AndAlso oBidOfferVol.MarketCodeId <> "" AndAlso dictMarketId.ContainsKey(oBidOfferVol.MarketCodeId) Then
                                strMarketId = dictMarketId(oBidOfferVol.MarketCodeId)
                            End If
                        End If

                        If strClassId_old <> strMarketId AndAlso oBidOfferVol IsNot Nothing AndAlso oBidOfferVol.Symbol <> "" Then
                            oBidOfferVol.RefreshTextMatrix(Me)
                        End If

                    End If

            End Select

            ' Even SC and 3I messages reach the mode handler here, but only once a symbol list is
            ' set. This uses the m_BidOfferVolType field, while the code above reads the
            ' BidOfferVolType property.
            If SymbolList = "" Then Exit Sub
            Select Case m_BidOfferVolType
                Case enumBidOfferVolType.BOVolSET
                    DataInSet(text)
                Case enumBidOfferVolType.BOVolTFEX
                    DataInTFEX(text)
            End Select

        Catch ex As Exception
            ' Every failure in this method is logged with the declaring type and method signature
            ' and goes no further to the caller.
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text to show in a price cell. When the price is zero but volume exists, a label
    ''' from a lookup replaces the price; otherwise strValue comes back unchanged. For example,
    ''' strValue "0" with dblVol 500 gives a label if one is found, while "0" with dblVol 0 stays
    ''' "0".
    ''' </summary>
    Public Function CompareATOATC_MP(ByVal strValue As String, ByVal dblVol As Double, ByVal strInstrumentClassId As String, ByVal strMarketCodeId As String, ByVal strOrderBookState As String) As String
        Dim strReturn As String = ""
        Dim strMarketId As String = ""

        Try
            If BidOfferVolType = enumBidOfferVolType.BOVolSET Then
                If CDbl(ChkVal(strValue)) = 0 AndAlso dblVol > 0 Then
                    ' In SET mode with bSupportOrderBookState, the row's own order book state is
                    ' the key into dictDisplayATOATC. Otherwise the control-wide CurMarketStatus
                    ' is the key. A key that is missing yields no label.
                    If bSupportOrderBookState Then
                        If strOrderBookState <> "" AndAlso dictDisplayATOATC.ContainsKey(strOrderBookState) Then
                            strReturn = dictDisplayATOATC(strOrderBookState).NameTime
                        End If
                    ElseIf CurMarketStatus <> "" AndAlso dictDisplayATOATC.ContainsKey(CurMarketStatus) Then
                        strReturn = dictDisplayATOATC(CurMarketStatus).NameTime
                    End If
                End If
            Else
                If CDbl(ChkVal(strValue)) = 0 AndAlso dblVol > 0 Then
                    ' When dictDisplayMP is empty, strReturn is handed to oListMP.GetStringMP
                    ' together with strTimeOfServer. When it is not empty, the market id is
                    ' resolved class id first, then market code, and used as the dictDisplayMP
                    ' key.
                    If dictDisplayMP.Count <= 0 Then
                        oListMP.GetStringMP(strReturn, strTimeOfServer)
                    Else
                        If strInstrumentClassId <> "" AndAlso dictClassId.ContainsKey(strInstrumentClassId) Then
                            strMarketId = dictClassId(strInstrumentClassId)
                        End If
                        If strMarketId = "" AndAlso strMarketCodeId <> "" AndAlso dictMarketId.ContainsKey(strMarketCodeId) Then
                            strMarketId = dictMarketId(strMarketCodeId)
                        End If
                        If strMarketId <> "" AndAlso dictDisplayMP.ContainsKey(strMarketId) Then
                            strReturn = dictDisplayMP(strMarketId).NameTime
                        End If
                    End If
                End If
            End If

            ' With no label found, the raw value is shown. If an exception occurs before this
            ' line, the value returned is whatever strReturn held at that point, possibly "".
            If strReturn = "" Then
                strReturn = strValue
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Both values are rounded to whole numbers through the "#,##0" format before comparing.
    ''' Differences that vanish in rounding count as no change: 1000.4 against 1000 both become
    ''' "1,000" and give m_NoChgColor.
    ''' </summary>
    Public Function GetCompareBidOffVolColor(ByVal CompareValue As String, ByVal InputValue As String) As Color
        CompareValue = Format(CDbl(ChkVal(CompareValue)), "#,##0")
        InputValue = Format(CDbl(ChkVal(InputValue)), "#,##0")

        If CDbl(InputValue) > CDbl(CompareValue) Then
            Return m_BidOffVolUpColor
        ElseIf CDbl(InputValue) < CDbl(CompareValue) Then
            Return m_BidOffVolDownColor
        Else
            Return m_NoChgColor
        End If
    End Function

    ''' <summary>
    ''' A plain numeric comparison using the general up/down colours, unlike the volume-specific
    ''' colours above.
    ''' </summary>
    Public Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As Color
        If InputValue > CompareValue Then
            Return m_UpColor
        ElseIf InputValue < CompareValue Then
            Return m_DownColor
        Else
            Return m_NoChgColor
        End If
    End Function

    ''' <summary>
    ''' An empty string returns False without consulting the combo box's custom autocomplete source.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        If text <> "" AndAlso ComboBox_AutoComplete.AutoCompleteCustomSource.Contains(text) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The previous Graphics objects are disposed before new ones are created, so repeated calls
    ''' during resize and layout do not pile up undisposed handles. gDC and oGridList.gDC draw on
    ''' PictureBox1, and gGridlist.gDC draws on PictureBox2.
    ''' </summary>
    Private Sub GetDC()
        If gDC IsNot Nothing Then gDC.Dispose()
        If oGridList.gDC IsNot Nothing Then oGridList.gDC.Dispose()
        If gGridlist.gDC IsNot Nothing Then gGridlist.gDC.Dispose()
        gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
        oGridList.gDC = System.Drawing.Graphics.FromHwnd(PictureBox1.Handle)
        gGridlist.gDC = System.Drawing.Graphics.FromHwnd(PictureBox2.Handle)
    End Sub

    ''' <summary>
    ''' Overlay panels are placed from oGridList metrics. The full name covers the first row from
    ''' column 2 to column 4, pnlBid/pnlOff cover the second row, and pnlBid1/pnlOff1 cover the next
    ''' two rows at double height. With RowHeight 20: pnlBid top 21 height 19, pnlBid1 top 41 height
    ''' 39, PictureBox2 top 80.
    ''' </summary>
    Private Sub SetGraphWidthAndPosition()
        Try
            GetDC()
            pnlFullname.Left = oGridList.LeftPos + oGridList.ColumnWidth(1)
            pnlFullname.Top = oGridList.TopPos
            pnlFullname.Width = oGridList.ColumnWidth(2) + oGridList.ColumnWidth(3) + oGridList.ColumnWidth(4)
            pnlFullname.Height = oGridList.RowHeight
            lblFullName.Left = 0
            lblFullName.Top = 0
            lblFullName.TextAlign = ContentAlignment.MiddleLeft

            GetDC()
            pnlBid.Left = oGridList.LeftPos
            pnlBid.Top = oGridList.RowHeight + 1
            pnlBid.Width = oGridList.ColumnWidth(1) + oGridList.ColumnWidth(2)
            pnlBid.Height = oGridList.RowHeight - 1
            ' Labels are centred inside their panel. With a panel height of 19 and a label height
            ' of 13, this gives 9.5 - 6.5 = 3.
            lblBid.Top = (pnlBid.Height / 2) - (lblBid.Height / 2)
            lblBid.TextAlign = ContentAlignment.MiddleCenter
            lblBid.Left = (pnlBid.Width / 2) - (lblBid.Width / 2)

            GetDC()
            ' The offer panels start where the bid panels end, at the sum of the first two column
            ' widths. Their width is reduced by 1 pixel, and pnlOff1 is shifted 1 pixel further
            ' right.
            pnlOff.Left = oGridList.LeftPos + oGridList.ColumnWidth(1) + oGridList.ColumnWidth(2)
            pnlOff.Top = oGridList.RowHeight + 1
            pnlOff.Width = oGridList.ColumnWidth(3) + oGridList.ColumnWidth(4) - 1
            pnlOff.Height = oGridList.RowHeight - 1
            lblOffer.Top = (pnlOff.Height / 2) - (lblOffer.Height / 2)
            lblOffer.TextAlign = ContentAlignment.MiddleCenter
            lblOffer.Left = (pnlOff.Width / 2) - (lblOffer.Width / 2)

            GetDC()
            pnlBid1.Left = oGridList.LeftPos
            pnlBid1.Top = (oGridList.RowHeight * 2) + 1
            pnlBid1.Width = oGridList.ColumnWidth(1) + oGridList.ColumnWidth(2)
            pnlBid1.Height = (oGridList.RowHeight * 2) - 1
            lblBid1.Top = (pnlBid1.Height / 2) - (lblBid1.Height / 2)
            lblBid1.TextAlign = ContentAlignment.MiddleCenter
            lblBid1.Left = (pnlBid1.Width / 2) - (lblBid1.Width / 2)

            GetDC()
            pnlOff1.Left = oGridList.LeftPos + oGridList.ColumnWidth(1) + oGridList.ColumnWidth(2) + 1
            pnlOff1.Top = (oGridList.RowHeight * 2) + 1
            pnlOff1.Width = oGridList.ColumnWidth(3) + oGridList.ColumnWidth(4) - 1
            pnlOff1.Height = (oGridList.RowHeight * 2) - 1
            lblOff1.Top = (pnlOff1.Height / 2) - (lblOff1.Height / 2)
            lblOff1.TextAlign = ContentAlignment.MiddleCenter
            lblOff1.Left = (pnlOff1.Width / 2) - (lblOff1.Width / 2)

            ' The percentage bar is as wide as the grid picture and sits just below the four
            ' header rows.
            PictureBox2.Width = PictureBox1.Width
            PictureBox2.Left = PictureBox1.Left + 1
            PictureBox2.Top = oGridList.RowHeight * 4
            PictureBox2.Height = oGridList.RowHeight

            ' Brings the header labels forward so they stay above the other controls.
            lblBid.BringToFront()
            lblOffer.BringToFront()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes layout for the current PictureBox1 width and must run after any size change.
    ''' GetDC recreates the drawing surfaces before the panels are positioned.
    ''' </summary>
    Private Sub ReSizePictureBox()
        Dim dblColwidth As Double = 0
        Dim dblVolPBid As Double = 50
        Dim dblVolPOff As Double = 50
        Dim i As Byte

        Try


            ' After loading, a resize closes any open symbol entry box.
            If bLoaded = True Then
                ComboBox_AutoComplete.Visible = False
            End If
            ' Each of the four grid columns gets m_ColWidth percent of the width, with a floor per
            ' column. With m_ColWidth 25 and a width of 400, each column is 100, unless its
            ' arrMinWidthCol entry is larger, for example 120.
            For i = 1 To 4
                dblColwidth = m_ColWidth * PictureBox1.Width / 100
                If dblColwidth < arrMinWidthCol(i - 1) Then dblColwidth = arrMinWidthCol(i - 1)
                oGridList.ColumnWidth(i) = dblColwidth
            Next

            GetDC()

            If oBidOfferVol IsNot Nothing Then
                dblVolPBid = oBidOfferVol.PBidVol
                dblVolPOff = oBidOfferVol.POffVol
            End If

            ' The bar columns are proportional to the bid and offer volume percentages, with 50/50
            ' when no object exists. For example, 60 and 40 on a 300-pixel width give 180 and 120.
            gGridlist.ColumnWidth(1) = dblVolPBid * PictureBox1.Width / 100
            gGridlist.ColumnWidth(2) = dblVolPOff * PictureBox1.Width / 100

            SetGraphWidthAndPosition()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Public Sub OnEsc()
        ComboBox_AutoComplete.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the symbol entry combo over the first column, prefilled with the current symbol.
    ''' Ignored until FlagGetWS is True.
    ''' </summary>
    Public Sub OnSpacebar()
        If FlagGetWS = False Then Exit Sub

        Dim strSymbol As String = ""

        Try
            If oBidOfferVol IsNot Nothing Then
                strSymbol = oBidOfferVol.Symbol
            End If

            ComboBox_AutoComplete.Left = 0
            ComboBox_AutoComplete.Top = 0
            ComboBox_AutoComplete.Width = oGridList.ColumnWidth(1)

            ComboBox_AutoComplete.Text = strSymbol
            ComboBox_AutoComplete.SelectionLength = Len(strSymbol)
            ComboBox_AutoComplete.Visible = True
            ComboBox_AutoComplete.BringToFront()
            ComboBox_AutoComplete.Focus()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' A symbol found in SymbolListSet selects SET mode, even if it is also in SymbolListTfex. A
    ''' symbol in neither list leaves the mode unchanged and raises no events.
    ''' </summary>
    Private Sub SetBidOfferVolType()
        If m_SymbolList <> "" AndAlso SymbolListSet.Contains(m_SymbolList) Then
            BidOfferVolType = enumBidOfferVolType.BOVolSET
            RaiseEvent GetParameter(m_SymbolList)
            RaiseEvent GetFullName(m_SymbolList)
        ElseIf m_SymbolList <> "" AndAlso SymbolListTfex.Contains(m_SymbolList) Then
            BidOfferVolType = enumBidOfferVolType.BOVolTFEX
            RaiseEvent GetParameter(m_SymbolList)
            RaiseEvent GetFullName(m_SymbolList)
        End If
    End Sub

    ''' <summary>
    ''' Fixed sample strings, one per grid column. Errors here are reported through the SendErrorMsg
    ''' event rather than DetectErrorMsg.
    ''' </summary>
    Private Sub SetArrTextWidth()
        Try
            arrTextCol(0) = "00,000"
            arrTextCol(1) = "000.00"
            arrTextCol(2) = "000.00"
            arrTextCol(3) = "00,000"
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrTextWidth ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the grid rows in order. Row 1 holds the symbol or an "Enter" prompt. Rows 2 to 5 stay
    ''' blank because panels cover them, row 6 holds the column titles, and rows 7 to 16 are depth
    ''' levels.
    ''' </summary>
    Private Sub DrawTable()
        Dim i As Byte
        Dim j, rowspan As Byte

        Try
            oGridList.AddColumn("", m_ColWidth * PictureBox1.Width / 100, Color.White, Color.Black, TextAlign.Center)
            oGridList.AddColumn("", m_ColWidth * PictureBox1.Width / 100, Color.White, Color.Black, TextAlign.Center)
            oGridList.AddColumn("", m_ColWidth * PictureBox1.Width / 100, Color.White, Color.Black, TextAlign.Center)
            oGridList.AddColumn("", m_ColWidth * PictureBox1.Width / 100, Color.White, Color.Black, TextAlign.Center)
            oGridList.ColumnHeaderVisible = False

            'Row0
            oGridList.AddItem("")
            If m_SymbolList <> "" Then
                oGridList.TextMatrix(1, 1) = m_SymbolList
            Else
                oGridList.TextMatrix(1, 1) = "Enter"
                oGridList.ForeColorMatrix(1, 1) = m_NoChgColor
                lblFullName.ForeColor = m_NoChgColor
            End If

            oGridList.TextAlignMatrix(1, 1) = TextAlign.Left

            oGridList.FontBoldMatrix(1, 1) = True

            'Row1
            oGridList.AddItem("")
            lblBid.Text = "BID"
            lblOffer.Text = "OFFER"
            lblBid.ForeColor = m_FontHeaderColor
            pnlBid.BackColor = Color.ForestGreen
            lblOffer.ForeColor = m_FontHeaderColor
            pnlOff.BackColor = Color.Firebrick

            'Row2
            oGridList.AddItem("")
            oGridList.AddItem("")
            lblBid1.Text = "0.00"
            lblOff1.Text = "0.00"
            lblBid1.ForeColor = m_NoChgColor
            lblOff1.ForeColor = m_NoChgColor

            'Row4
            oGridList.AddItem("")
            oGridList.AddItem("")
            oGridList.TextMatrix(6, 1) = "BidVol"
            oGridList.TextMatrix(6, 2) = "Bid"
            oGridList.TextMatrix(6, 3) = "Off"
            oGridList.TextMatrix(6, 4) = "OffVol"
            For j = 1 To 4
                oGridList.ForeColorMatrix(6, j) = m_FontHeaderColor
                oGridList.FontBoldMatrix(6, j) = True
            Next
            oGridList.BackColorMatrix(6, 1) = Color.ForestGreen
            oGridList.BackColorMatrix(6, 2) = Color.ForestGreen
            oGridList.BackColorMatrix(6, 3) = Color.Firebrick
            oGridList.BackColorMatrix(6, 4) = Color.Firebrick

            'Row5
            For i = 7 To 16
                oGridList.AddItem("")
                ' Only the first Parameter depth rows get zero values, formats and colours. With
                ' Parameter 5, rows 7 to 11 are filled and rows 12 to 16 stay blank.
                If Parameter >= i - 6 Then
                    For j = 1 To 4
                        ' Columns 2 and 3 hold prices with two decimals. Columns 1 and 4 hold
                        ' volumes as whole numbers.
                        If j = 2 OrElse j = 3 Then
                            oGridList.TextMatrix(i, j) = 0.0.ToString("#,##0.00")
                            oGridList.FormatStringMatrix(i, j) = "#,##0.00"
                        Else
                            oGridList.TextMatrix(i, j) = 0.ToString("#,##0")
                            oGridList.FormatStringMatrix(i, j) = "#,##0"
                        End If
                        oGridList.TextAlignMatrix(i, j) = TextAlign.Right
                        oGridList.SetForeColorMatrix(i, j, m_NoChgColor)
                    Next
                End If
            Next

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' The bar starts as one row with two equal halves labelled "50.00%", before any volume has
    ''' been received.
    ''' </summary>
    Private Sub DrawStartGraph()
        Try
            GetDC()
            gGridlist.TopPos = 0
            gGridlist.LeftPos = 0
            gGridlist.AddColumn("Column1", 50 * PictureBox2.Width / 100I, Color.Black, Color.Lime, TextAlign.Center)
            gGridlist.AddColumn("Column2", 50 * PictureBox2.Width / 100I, Color.Black, Color.Red, TextAlign.Center)
            gGridlist.ColumnHeaderVisible = False
            gGridlist.AddItem("")

            gGridlist.TextMatrix(1, 1) = 50.ToString("##0.00") & "%"
            gGridlist.TextMatrix(1, 2) = 50.ToString("##0.00") & "%"
            gGridlist.BackColorMatrix(1, 1) = Color.Lime
            gGridlist.BackColorMatrix(1, 2) = Color.Red
            gGridlist.ForeColorMatrix(1, 1) = Color.Black
            gGridlist.ForeColorMatrix(1, 2) = Color.Black
            gGridlist.FontBoldMatrix(1, 1) = True
            gGridlist.FontBoldMatrix(1, 2) = True

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Initializes only while bLoaded is False, but the Finally block runs on every call. Repeated
    ''' calls therefore still resize and repaint, and a failure partway through still marks the
    ''' control as loaded, so the setup is not retried.
    ''' </summary>
    Public Sub LoadControl()
        Try

            If bLoaded = False Then

                InitialTimer()
                GetDC()
                SetGridColor()
                SetFontName()
                SetFontSize()
                SetBgColor()
                DrawTable()

                SetVolumeColor()
                SetArrTextWidth()
                SetMinColumnWidth()
                DrawStartGraph()
                initialAutoComplete()

                ' GetParameter is raised even for an empty SymbolList. The mode is chosen only
                ' when a symbol is present.
                RaiseEvent GetParameter(SymbolList)

                If SymbolList <> "" Then
                    SetBidOfferVolType()
                End If

                RaiseEvent StartGetWs("", "TFEX") 'เริ่มรับ StartGetWs

                ' FlagGetWS stays False after StartGetWs is raised, so DataIn and OnSpacebar
                ' ignore input until it becomes True.
                FlagGetWS = False 'กำหนดไว้ว่า ยังไม่เริ่มรับ StartGetWs

                ' An asynchronous request. This method does not wait for its result.
                wsDesc.ReturnValueAsync(KeyAuth, "0046", "") 'เริ่มรับ WebService

                SetPBidOffVolFormat() 'set format เช่น ทศนิยม ความกว้าง

            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        Finally
            bLoaded = True
            ReSizePictureBox()
            PictureBox1.Refresh()
            PictureBox2.Refresh()
            ComboBox_AutoComplete.BringToFront()
        End Try
    End Sub

    ''' <summary>
    ''' Elapsed fires on a worker thread. Stopping first gives one refresh per Start, and Invoke
    ''' moves the repaint to the UI thread. It is skipped when the control has no window handle yet.
    ''' </summary>
    Private Sub tmRefreshPictureBox_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmRefreshPictureBox.Elapsed
        Try
            tmRefreshPictureBox.Stop()
            If Me.IsHandleCreated Then
                Me.Invoke(New RefreshPictureBoxHandler(AddressOf RefreshPictureBoxProcess))
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Several requests arriving before the timer elapses lead to one repaint of PictureBox1 only.
    ''' </summary>
    Public Sub RefreshPictureBox()
        Try
            tmRefreshPictureBox.Start()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub RefreshPictureBoxProcess()
        Try
            PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Created only once, with a 300 ms interval, and left stopped until RefreshPictureBox starts
    ''' it.
    ''' </summary>
    Private Sub InitialTimer()
        If tmRefreshPictureBox Is Nothing Then
            tmRefreshPictureBox = New System.Timers.Timer
            tmRefreshPictureBox.Interval = 300

            tmRefreshPictureBox.Enabled = True
            tmRefreshPictureBox.Stop()
        End If
    End Sub

#End Region

#Region "Event"

    ''' <summary>
    ''' Empty, because all setup happens in LoadControl.
    ''' </summary>
    Private Sub wcBidOfferVol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

#End Region


End Class
