' Shows a bid/offer volume ladder and the bid-versus-offer volume split for a symbol list. The
' constructor builds the grid objects and the flashing cells for rows 7 to 16. GetWebService then
' clears the grid, sets the market's header text and starts an asynchronous request on ws.
' CheckAtoAtcAgian reworks the best bid and offer through CompareATOATC_MP once the ATOATC and MP
' flags are set. CalculatePBidOffVol turns the per-level volumes into percentages and column
' widths for the second grid. Every grid cell write goes through RefreshTextMatrix, which skips a
' repaint when the formatted value has not changed.
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.BroadcastMsg
Partial Public Class wcBidOfferVol
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Each array has four entries, indices 0 to 3.
    ''' </summary>
    Private arrTextCol(3) As String
    Private arrMinWidthCol(3) As Long

    Dim m_ColWidth As Double = 25
    Dim m_Percent As Double = 100

    ''' <summary>
    ''' FlagGetWS starts True, so the first GetWebService call sends a request. GetWebService clears
    ''' it in its Finally block, so later calls send nothing until it is set again. CheckAtoAtcAgian
    ''' only runs while this flag is True.
    ''' </summary>
    Private FlagKeyDown As Boolean = False
    Private FlagMouseWheel As Boolean = False
    Private FlagGetWS As Boolean = True
    ''' <summary>
    ''' CalculatePBidOffVol repaints PictureBox2 only once this is True.
    ''' </summary>
    Private bLoaded As Boolean = False

    ''' <summary>
    ''' Both this flag and bGetMP must be True before CheckAtoAtcAgian does any work.
    ''' </summary>
    Private bGetTimeATOATC As Boolean = False
    Private bGetMP As Boolean = False
    Private oListATOATC As New clsATOATC
    Private oListMP As New clsMP
    Public dictIPO As New Dictionary(Of String, Single)
    Private dictDisplayATOATC As New Dictionary(Of String, clsItemATOATCMP)
    Private dictDisplayMP As New Dictionary(Of String, clsItemATOATCMP)
    ''' <summary>
    ''' Flash interval handed to every clsFlashActive built in the constructor.
    ''' </summary>
    Private timeFlashActice As Integer = 500

    ''' <summary>
    ''' Declared WithEvents so that this class can handle the service's completion events;
    ''' GetWebService starts its requests on ws.
    ''' </summary>
    Private WithEvents ws As New TorneRel.Libraries.WebService.wsRef.Service
    Private WithEvents wsDesc As New TorneRel.Libraries.WebService.wsRef.Service

    Private m_URL As String = ""
    Private m_SymbolList As String = ""
    Private m_AutoComplete As Boolean = True
    Private m_FontName As String = "Arial"
    Private m_Flash As Boolean = True
    Private m_FontHeaderColor As Color = Color.White
    Dim strFullName As String = ""

    Private _dictSymbolSecnum As New Dictionary(Of String, String)

    Public oListOfSymbolDRx As New List(Of String)
    Private strDecimal As String = "#,##0.00"

    Dim oEncryptDecrypt As New EncryptCharacter
    Dim oMsg As New TorneRel.Libraries.BroadcastMsg.Message

    ''' <summary>
    ''' Passes the best bid (Bid1) and best offer (Off1) through CompareATOATC_MP, using their
    ''' volumes, instrument class, market code and order book state. It stores the results back on
    ''' oBidOfferVol, then colours and writes them to the labels and to grid row 7, columns 2 and 3.
    ''' </summary>
    Private Sub CheckAtoAtcAgian()
        Dim crColor As New Color
        Dim strOrderBookState As String

        Try
            ' Leaves without changes unless oBidOfferVol exists, both the MP and ATOATC flags are
            ' set, and FlagGetWS is still True.
            If Not oBidOfferVol Is Nothing Then
                If bGetMP = False Then Exit Sub
                If bGetTimeATOATC = False Then Exit Sub
                If FlagGetWS = True Then
                    'Do Nothing
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If

            crColor = Nothing

            With oBidOfferVol
                ' Works only while the bid label shows a number; if the label holds text, neither
                ' side is changed.
                If IsNumeric(lblBid1.Text) Then

                    strOrderBookState = ""
                    ' The instrument's own OrderBookStateCode is used only when order book state
                    ' is supported and the code is non-empty; otherwise the global CurMarketStatus
                    ' is used.
                    If bSupportOrderBookState = True Then
                        If .OrderBookStateCode <> "" Then
                            strOrderBookState = .OrderBookStateCode
                        Else
                            strOrderBookState = CurMarketStatus
                        End If
                    Else
                        strOrderBookState = CurMarketStatus
                    End If

                    .Bid1 = CompareATOATC_MP(ChkVal(.Bid1), .BidVol1, .InstrumentClassId, .MarketCodeId, strOrderBookState)
                    ' Colour precedence: a non-numeric or zero price gets the no-change colour,
                    ' then ceiling, then floor, and otherwise a comparison with Prev. For example,
                    ' with Prev 10 and Bid1 10.5 (not at either limit), the colour comes from
                    ' GetCompareColor(10, 10.5).
                    If IsNumeric(.Bid1) = False OrElse ChkVal(.Bid1) = 0 Then
                        crColor = m_NoChgColor
                    ElseIf .Bid1 = .Ceiling Then
                        crColor = m_CeilingColor
                    ElseIf .Bid1 = .Floor Then
                        crColor = m_FloorColor
                    Else
                        crColor = GetCompareColor(.Prev, .Bid1)
                    End If
                    lblBid1.ForeColor = crColor
                    RefreshFontColor(7, 2, crColor)

                    ' A numeric result is formatted with the instrument's own Decimal pattern; a
                    ' non-numeric result is shown as it is.
                    If IsNumeric(.Bid1) Then
                        lblBid1.Text = Format(CDbl(.Bid1), .Decimal)
                        RefreshTextMatrix(7, 2, Format(CDbl(.Bid1), .Decimal))
                    Else
                        lblBid1.Text = .Bid1
                        RefreshTextMatrix(7, 2, .Bid1)
                    End If

                    ' Same steps for the offer side, written to grid column 3.
                    .Off1 = CompareATOATC_MP(ChkVal(.Off1), .OffVol1, .InstrumentClassId, .MarketCodeId, strOrderBookState)
                    If IsNumeric(.Off1) = False OrElse ChkVal(.Off1) = 0 Then
                        crColor = m_NoChgColor
                    ElseIf .Off1 = .Ceiling Then
                        crColor = m_CeilingColor
                    ElseIf .Off1 = .Floor Then
                        crColor = m_FloorColor
                    Else
                        crColor = GetCompareColor(.Prev, .Off1)
                    End If

                    lblOff1.ForeColor = crColor
                    RefreshFontColor(7, 3, crColor)

                    If IsNumeric(.Off1) Then
                        lblOff1.Text = Format(CDbl(.Off1), .Decimal)
                        RefreshTextMatrix(7, 3, Format(CDbl(.Off1), .Decimal))
                    Else
                        lblOff1.Text = .Off1
                        RefreshTextMatrix(7, 3, .Off1)
                    End If

                End If
            End With
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' The grid objects must exist before the flash cells are built, because each clsFlashActive
    ''' receives oGridList.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Registers this control as the module's main application reference.
        mdlFunction.frmMainAppRef = Me
        oGridList = New clsGridList.clsGridList
        gGridlist = New clsGridList.clsGridList

        CurMarketStatus = ""
        ' Flash cells for levels 1 to 5 sit on rows 7 to 11: column 1 for bid volume and column 4
        ' for offer volume. The SET and TFEX sets cover the same cells.
        oFlashBidVolSET1 = New clsFlashActive(7, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolSET2 = New clsFlashActive(8, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolSET3 = New clsFlashActive(9, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolSET4 = New clsFlashActive(10, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolSET5 = New clsFlashActive(11, 1, gDC, oGridList, timeFlashActice, Me)

        oFlashOffVolSET1 = New clsFlashActive(7, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolSET2 = New clsFlashActive(8, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolSET3 = New clsFlashActive(9, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolSET4 = New clsFlashActive(10, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolSET5 = New clsFlashActive(11, 4, gDC, oGridList, timeFlashActice, Me)

        oFlashBidVolTFEX1 = New clsFlashActive(7, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolTFEX2 = New clsFlashActive(8, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolTFEX3 = New clsFlashActive(9, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolTFEX4 = New clsFlashActive(10, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolTFEX5 = New clsFlashActive(11, 1, gDC, oGridList, timeFlashActice, Me)

        oFlashOffVolTFEX1 = New clsFlashActive(7, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolTFEX2 = New clsFlashActive(8, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolTFEX3 = New clsFlashActive(9, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolTFEX4 = New clsFlashActive(10, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolTFEX5 = New clsFlashActive(11, 4, gDC, oGridList, timeFlashActice, Me)

        ' Only SET gets levels 6 to 10, on rows 12 to 16.
        oFlashBidVolSET6 = New clsFlashActive(12, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolSET7 = New clsFlashActive(13, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolSET8 = New clsFlashActive(14, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolSET9 = New clsFlashActive(15, 1, gDC, oGridList, timeFlashActice, Me)
        oFlashBidVolSET10 = New clsFlashActive(16, 1, gDC, oGridList, timeFlashActice, Me)

        oFlashOffVolSET6 = New clsFlashActive(12, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolSET7 = New clsFlashActive(13, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolSET8 = New clsFlashActive(14, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolSET9 = New clsFlashActive(15, 4, gDC, oGridList, timeFlashActice, Me)
        oFlashOffVolSET10 = New clsFlashActive(16, 4, gDC, oGridList, timeFlashActice, Me)

    End Sub

    ''' <summary>
    ''' Row and Col are Byte, so they must be between 0 and 255.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal Value As String)
        Dim strDisplay As String = ""
        Dim sText As String = ""

        Try
            ' Both the current cell text and the new value are put into "#,##0.00" form when
            ' numeric. So "1000" and "1,000.00" count as equal, and no repaint happens.
            sText = oGridList.TextMatrix(Row, Col)
            If IsNumeric(sText) Then
                sText = CDbl(sText).ToString("#,##0.00")
            End If

            strDisplay = Value
            If IsNumeric(strDisplay) Then
                strDisplay = CDbl(strDisplay).ToString("#,##0.00")
            End If

            If strDisplay = sText Then
                Exit Sub
            Else
                GetDC()
                ' The raw Value is stored, not the normalised text used for the comparison.
                oGridList.TextMatrix(Row, Col) = Value
                RefreshPictureBox()
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' SET shows OFFER/Off/OffVol. Every other type, TFEX included, shows ASK/Ask/AskVol in header
    ''' row 6, columns 3 and 4.
    ''' </summary>
    Private Sub SetPBidOffVolFormat()
        Try
            If BidOfferVolType = enumBidOfferVolType.BOVolSET Then
                lblOffer.Text = "OFFER"

                RefreshTextMatrix(6, 3, "Off")
                RefreshTextMatrix(6, 4, "OffVol")
            Else
                lblOffer.Text = "ASK"

                RefreshTextMatrix(6, 3, "Ask")
                RefreshTextMatrix(6, 4, "AskVol")
            End If

            ' Centres the label in pnlOff. For example, a panel 100 wide and a label 40 wide give
            ' Left = 30.
            lblOffer.Left = pnlOff.Width / 2 - lblOffer.Width / 2
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Requests data with code "030" for SET and "070" for TFEX, passing the key and the symbol
    ''' list; any other type sends no request.
    ''' </summary>
    Private Sub GetWebService()
        Try
            If FlagGetWS = False Then
            Else
                ClearGridList()
                SetPBidOffVolFormat()
                If m_BidOfferVolType = enumBidOfferVolType.BOVolSET Then
                    ws.ReturnValueAsync(m_KeyAuth, "030", m_SymbolList)
                ElseIf m_BidOfferVolType = enumBidOfferVolType.BOVolTFEX Then
                    ws.ReturnValueAsync(m_KeyAuth, "070", m_SymbolList)
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        Finally
            ' Runs even after an exception or when the flag was already False. So StartGetWs is
            ' raised, with the symbol list and market name, even when no request was sent.
            FlagGetWS = False

            If m_BidOfferVolType = enumBidOfferVolType.BOVolSET Then
                RaiseEvent StartGetWs(m_SymbolList, "SET")
            ElseIf m_BidOfferVolType = enumBidOfferVolType.BOVolTFEX Then
                RaiseEvent StartGetWs(m_SymbolList, "TFEX")
            End If
        End Try
    End Sub

    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    ''' <summary>
    ''' When called off the UI thread, the call is sent back to the UI thread through Invoke.
    ''' </summary>
    Private Sub ClearDRxSessionStat()
        Try
            If Me.InvokeRequired Then
                Dim d As New ClearDRxSessionStatHandler(AddressOf ClearDRxSessionStat)
                Me.Invoke(d, New Object() {})
            Else
                If SymbolList = "" Then Exit Sub

                ' Applies only to symbols listed in oListOfSymbolDRx that have a loaded, non-empty
                ' oBidOfferVol.
                If oListOfSymbolDRx.Contains(SymbolList) = False Then Exit Sub
                If oBidOfferVol Is Nothing Then Exit Sub
                If oBidOfferVol.Symbol = "" Then
                    Exit Sub
                End If

                With oBidOfferVol
                    ' Makes Last the new baseline, so later GetCompareColor checks compare against
                    ' it.
                    .Prev = .Last
                End With
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Sums the bid and offer volumes over the first Parameter levels, capped at 10. A Parameter
    ''' below 1 sums nothing and leaves the split at 50/50.
    ''' </summary>
    Private Sub CalculatePBidOffVol()
        Dim nSumBid As Double
        Dim nSumOff As Double

        Try
            If Not oBidOfferVol Is Nothing Then
                nSumBid = 0
                nSumOff = 0

                With oBidOfferVol
                    .TotalVol = 0
                    ' The 50/50 default also covers the zero-total case and prevents division by
                    ' zero.
                    .PBidVol = 50
                    .POffVol = 50

                    If Parameter >= 1 Then .TotalVol += .BidVol1 + .OffVol1 : nSumBid += .BidVol1 : nSumOff += .OffVol1
                    If Parameter >= 2 Then .TotalVol += .BidVol2 + .OffVol2 : nSumBid += .BidVol2 : nSumOff += .OffVol2
                    If Parameter >= 3 Then .TotalVol += .BidVol3 + .OffVol3 : nSumBid += .BidVol3 : nSumOff += .OffVol3
                    If Parameter >= 4 Then .TotalVol += .BidVol4 + .OffVol4 : nSumBid += .BidVol4 : nSumOff += .OffVol4
                    If Parameter >= 5 Then .TotalVol += .BidVol5 + .OffVol5 : nSumBid += .BidVol5 : nSumOff += .OffVol5
                    If Parameter >= 6 Then .TotalVol += .BidVol6 + .OffVol6 : nSumBid += .BidVol6 : nSumOff += .OffVol6
                    If Parameter >= 7 Then .TotalVol += .BidVol7 + .OffVol7 : nSumBid += .BidVol7 : nSumOff += .OffVol7
                    If Parameter >= 8 Then .TotalVol += .BidVol8 + .OffVol8 : nSumBid += .BidVol8 : nSumOff += .OffVol8
                    If Parameter >= 9 Then .TotalVol += .BidVol9 + .OffVol9 : nSumBid += .BidVol9 : nSumOff += .OffVol9
                    If Parameter >= 10 Then .TotalVol += .BidVol10 + .OffVol10 : nSumBid += .BidVol10 : nSumOff += .OffVol10

                    If .TotalVol <> 0 Then
                        ' Example: with Parameter 2, BidVol1 300, BidVol2 100, OffVol1 200 and
                        ' OffVol2 400, the total is 1000, so PBidVol is 40 and POffVol is 60.
                        .PBidVol = nSumBid * 100 / .TotalVol
                        .POffVol = nSumOff * 100 / .TotalVol
                    Else
                        .PBidVol = 50
                        .POffVol = 50
                    End If

                    GetDC()
                    ' Percent labels go in row 1, columns 1 and 2 of the second grid.
                    gGridlist.TextMatrix(1, 1) = Format(.PBidVol, "#,##0.00") & "%"
                    gGridlist.TextMatrix(1, 2) = Format(.POffVol, "#,##0.00") & "%"

                    ' The columns split the PictureBox2 width in proportion; a width of 250 at
                    ' 40/60 gives 100 and 150.
                    gGridlist.ColumnWidth(1) = Math.Round(PictureBox2.Width * .PBidVol / 100)
                    gGridlist.ColumnWidth(2) = Math.Round(PictureBox2.Width * .POffVol / 100)

                    If bLoaded Then PictureBox2.Refresh()
                End With
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

End Class
