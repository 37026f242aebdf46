' Builds and maintains the two owner-drawn grids of the quote control: oGridList on PictureBox1
' holds the main best bid/offer layout, and oGridListOpenPrice on pbOpenPriceDialog holds the two
' open-price rows. DrawTable creates the columns, rows and fixed header rows once. Set3BBOFormat
' then writes the labels and colours that differ between SET and TFEX, and ClearData and
' DeleteData empty the value cells and restore that layout when the symbol is removed.
' GetWebService, guarded by FlagGetWs, announces the current symbol and requests its data from ws
' asynchronously. The public Refresh methods change a cell only when the new value differs, and
' only then start Timer1.
Option Explicit On

Imports TorneRel.Libraries.EncryptCharacter
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Data.SqlClient
Imports TorneRel.Libraries.StockGridView
Imports Newtonsoft.Json

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Runs once to set up both grids. Column widths are dblColWidth percent of PictureBox1's
    ''' width, rounded; for example, 25 percent of 401 px gives 100.25, which rounds to 100 px. The
    ''' open-price grid uses the same width even though it draws on pbOpenPriceDialog.
    ''' </summary>
    Private Sub DrawTable()
        Try
            Dim i As Byte
            For i = 1 To 4
                ' AddColumn and InitialEditColumn receive the same name and width for each column,
                ' and sorting is switched off here and again by CanSortByColumn below.
                oGridList.AddColumn("Col " & i, Math.Round(dblColWidth * PictureBox1.Width / 100))
                oGridList.InitialEditColumn("Col " & i, Math.Round(dblColWidth * PictureBox1.Width / 100), StockGridList.TypeColumnSort.None)
            Next
            oGridList.PictureBox = PictureBox1
            oGridList.ColumnHeaderVisible = True
            oGridList.CanSwapColumn = False
            oGridList.CanResizeColumn = False
            oGridList.CanSortByColumn = False
            oGridList.ColumnBorder3D = Border3DStyle.Adjust
            oGridList.CanSelectionRow = False
            oGridList.AutoScrollBar = True
            oGridList.StepFirstRow = 2
            oGridList.StepFirstCol = 1

            ' The open-price grid has two columns: column 1 holds the Open1/Open2 labels and
            ' column 2 holds their prices.
            For i = 1 To 2
                oGridListOpenPrice.AddColumn("Col " & i, Math.Round(dblColWidth * PictureBox1.Width / 100))
                oGridListOpenPrice.InitialEditColumn("Col " & i, Math.Round(dblColWidth * PictureBox1.Width / 100), StockGridList.TypeColumnSort.None)
            Next
            oGridListOpenPrice.PictureBox = pbOpenPriceDialog
            oGridListOpenPrice.ColumnHeaderVisible = True
            oGridListOpenPrice.CanSwapColumn = False
            oGridListOpenPrice.CanResizeColumn = False
            oGridListOpenPrice.CanSortByColumn = False
            oGridListOpenPrice.ColumnBorder3D = Border3DStyle.Adjust
            oGridListOpenPrice.CanSelectionRow = False
            oGridListOpenPrice.AutoScrollBar = False
            oGridListOpenPrice.StepFirstRow = 2
            oGridListOpenPrice.StepFirstCol = 1

            For i = 1 To 1
                oGridListOpenPrice.AddItem("")
            Next
            ' Rows 1 and 2 of column 1 are styled as bold sub-header labels; row 2's fore colour
            ' is then replaced below.
            For i = 1 To 2
                If i = 1 Then
                    oGridListOpenPrice.TextMatrix(i, 1) = "Open1"
                ElseIf i = 2 Then
                    oGridListOpenPrice.TextMatrix(i, 1) = "Open2"
                End If
                oGridListOpenPrice.TextAlignMatrix(i, 1) = 1
                oGridListOpenPrice.ForeColorMatrix(i, 1) = m_FontHeaderColor
                oGridListOpenPrice.BackColorMatrix(i, 1) = m_SubHeaderBgColor
                oGridListOpenPrice.FontBoldMatrix(i, 1) = True
            Next
            ' Open2 starts in the no-change colour rather than the header colour;
            ' RefreshFontColorOpenPrice is the method that updates it afterwards.
            oGridListOpenPrice.ForeColorMatrix(2, 1) = m_NoChgColor
            oGridListOpenPrice.TextAlignMatrix(2, 1) = 1
            ' Both price cells start as "0.00" and are right-aligned (2), while the labels are
            ' left-aligned (1).
            oGridListOpenPrice.TextMatrix(1, 2) = "0.00"
            oGridListOpenPrice.TextMatrix(2, 2) = "0.00"
            oGridListOpenPrice.TextAlignMatrix(1, 2) = 2
            oGridListOpenPrice.TextAlignMatrix(2, 2) = 2


            ' Two blank items are added first, then 24 more inside the loop, so every row index
            ' that ClearData and Set3BBOFormat address exists before they run.
            oGridList.AddItem("")
            oGridList.AddItem("")
            For i = 1 To 24
                oGridList.AddItem("")

                ' Of all the passes, only i = 5 does anything beyond AddItem. It makes cell (5,3)
                ' span two columns and two rows and marks it for custom drawing.
                If i <> 16 Then
                    If i <> 3 AndAlso i <> 4 Then
                        If i = 5 Then
                            oGridList.MergeColumnMatrix(5, 3) = 2
                            oGridList.MergeRowMatrix(5, 3) = 2
                            oGridList.CustomDrawMatrix(5, 3) = True
                        End If
                    End If
                End If
            Next
            ' Only rows 1 and 17 are touched here. They become the two centred, bold header rows,
            ' filled from arrColTName and arrColTNameBid at indices 1 to 4.
            For i = 1 To 24
                Dim j As Byte

                If i = 1 Then
                    For j = 1 To 4
                        oGridList.TextMatrix(i, j) = arrColTName(j)
                        oGridList.TextAlignMatrix(i, j) = StockGridList.TextAlign.Center
                        oGridList.ForeColorMatrix(i, j) = m_FontHeaderColor
                        oGridList.BackColorMatrix(i, j) = m_HeaderBgColor
                        oGridList.FontBoldMatrix(i, j) = True
                    Next
                ElseIf i = 17 Then
                    For j = 1 To 4
                        oGridList.TextMatrix(i, j) = arrColTNameBid(j)
                        oGridList.TextAlignMatrix(i, j) = StockGridList.TextAlign.Center
                        oGridList.ForeColorMatrix(i, j) = m_FontHeaderColor
                        oGridList.BackColorMatrix(i, j) = m_HeaderBgColor
                        oGridList.FontBoldMatrix(i, j) = True
                    Next
                End If
            Next


            ' Cell (2,1) is the symbol cell; it shows the current symbol, or the "Enter" prompt
            ' when there is none.
            oGridList.ForeColorMatrix(2, 1) = m_NoChgColor
            oGridList.TextAlignMatrix(2, 1) = StockGridList.TextAlign.Center

            oGridList.TextAlignMatrix(5, 1) = StockGridList.TextAlign.Center
            oGridList.TextAlignMatrix(5, 2) = StockGridList.TextAlign.Center


            If m_SymbolList <> "" Then
                oGridList.TextMatrix(2, 1) = m_SymbolList
            Else
                oGridList.TextMatrix(2, 1) = "Enter"
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

#Region "Clear Data"
    ''' <summary>
    ''' Empties the value cells and keeps the label rows. o3BBO is released first, so later colour
    ''' helpers that test o3BBO for Nothing skip their quote-based steps. Rows 3 and 5 are kept
    ''' whole, while the even value rows 2 to 14 and rows 18 to 27 are cleared in all four columns.
    ''' Rows 1, 7, 9, 11, 13, 15 and 17 are never reached by the Select, so their headers survive.
    ''' Clearing row 2 also wipes the symbol cell, which DeleteData then rewrites.
    ''' </summary>
    Private Sub ClearData()
        Try
            o3BBO = Nothing
            Dim r, c As Byte
            For r = 1 To 27
                Select Case r
                    Case 3
                    Case 5
                    Case 2, 4, 6, 8, 10, 12, 14, 18 To 27
                        For c = 1 To 4
                            oGridList.TextMatrix(r, c) = ""
                        Next
                End Select
            Next
            ' Row 16 is outside the Select list, so its first three cells are cleared here and the
            ' underline on (16,1) is removed; (16,4) is left as it was.
            oGridList.TextMatrix(16, 1) = ""
            oGridList.TextMatrix(16, 2) = ""
            oGridList.TextMatrix(16, 3) = ""
            oGridList.TextUnderlineMatrix(16, 1) = False
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Writes the underline flag only when it changes, and only then starts Timer1; the other
    ''' Refresh methods follow the same rule for their property.
    ''' </summary>
    Public Sub RefreshTextUnderlineMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal UnderLine As Boolean)
        If oGridList.TextUnderlineMatrix(Row, Col) <> UnderLine Then
            oGridList.TextUnderlineMatrix(Row, Col) = UnderLine
            Timer1.Start()
        End If
    End Sub

    Public Sub RefreshBgColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color)
        If oGridList.BackColorMatrix(Row, Col) <> Color Then
            oGridList.BackColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub

    Public Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color)
        If oGridList.ForeColorMatrix(Row, Col) <> Color Then
            oGridList.ForeColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub

    Public Sub RefreshFontColorOpenPrice(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As System.Drawing.Color)
        If oGridListOpenPrice.ForeColorMatrix(Row, Col) <> Color Then
            oGridListOpenPrice.ForeColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Runs only while FlagGetWs is True. The Finally block resets the flag even when a step
    ''' throws, so each raising of the flag yields at most one request. The order matters: the
    ''' symbol is announced through StartGetWsChangeState, the highlight cells and symbol text are
    ''' reset, and only then is the asynchronous call to ws made. The request code passed to ws is
    ''' chosen by m_BidOfferType, and neither call is made for any other type.
    ''' </summary>
    Private Sub GetWebService()
        Try
            If FlagGetWs = True Then
                If m_BidOfferType = enumBidOfferType.BBOSet Then
                    RaiseEvent StartGetWsChangeState(m_SymbolList, "SET")
                ElseIf m_BidOfferType = enumBidOfferType.BBOTfex Then
                    RaiseEvent StartGetWsChangeState(m_SymbolList, "TFEX")
                End If

                ' The tooltip is cleared and deactivated, and cell (4,3) is returned to the plain
                ' background with a default cursor, before new data arrives.
                ToolTip1.SetToolTip(PictureBox1, "")
                ToolTip1.Active = False
                If oGridList.BackColorMatrix(4, 3) <> m_BgColor Then
                    PictureBox1.Cursor = Cursors.Default
                    oGridList.BackColorMatrix(4, 3) = m_BgColor
                    ' These two cells are painted straight away through gDC with DrawCell instead
                    ' of waiting for Timer1. GetDC is called before the second one to recreate
                    ' gDC.
                    oGridList.DrawCell(4, 3, gDC)
                End If

                If oGridList.BackColorMatrix(14, 4) <> m_BgColor Then
                    GetDC()
                    oGridList.BackColorMatrix(14, 4) = m_BgColor
                    oGridList.DrawCell(14, 4, gDC)
                End If

                Call VisibleComboBox()
                ' Going through the Refresh methods means Timer1 starts only if the symbol cell's
                ' colour or text actually changes.
                Call RefreshFontColor(2, 1, m_NoChgColor)
                Call RefreshTextMatrix(2, 1, m_SymbolList)

                If m_BidOfferType = enumBidOfferType.BBOSet Then
                    ws.ReturnValueAsync(m_KeyAuth, "005", m_SymbolList)
                ElseIf m_BidOfferType = enumBidOfferType.BBOTfex Then
                    ws.ReturnValueAsync(m_KeyAuth, "037", m_SymbolList)
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            FlagGetWs = False
        End Try
    End Sub

    Public Sub RefreshTextMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal value As String)
        If oGridList.TextMatrix(Row, Col) <> value Then
            oGridList.TextMatrix(Row, Col) = value
            Timer1.Start()
        End If
    End Sub

    Public Sub RefreshTextMatrixOpenPrice(ByVal Row As Byte, ByVal Col As Byte, ByVal value As String)
        If oGridListOpenPrice.TextMatrix(Row, Col) <> value Then
            oGridListOpenPrice.TextMatrix(Row, Col) = value
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Resets the control to its empty state. The steps run in a fixed order: StartGetWsChangeState
    ''' is raised with empty values and the underlying fields are reset, leaving DisplayUnderLyingID
    ''' as "SET50". The symbol is cleared on o3BBO before ClearData releases that object.
    ''' m_SymbolList is emptied before Set3BBOFormat runs, so cell (3,2) falls back to "%Premium".
    ''' Listeners then get ItemChange and LoadComplete with empty values.
    ''' </summary>
    Private Sub DeleteData()
        Try
            If m_BidOfferType = enumBidOfferType.BBOSet Then
                RaiseEvent StartGetWsChangeState("", "")
            ElseIf m_BidOfferType = enumBidOfferType.BBOTfex Then
                RaiseEvent StartGetWsChangeState("", "")
            End If
            DisplayUnderLyingID = ""
            InstrumentTypeId = ""
            UnderlyingId = ""
            DisplayUnderLyingID = "SET50"

            RaiseEvent GetDateTimeServer()

            If Not (o3BBO Is Nothing) Then
                o3BBO.Symbol = ""
            End If
            m_SymbolList = ""
            Call ClearData()
            Call Set3BBOFormat()
            oGridList.ForeColorMatrix(2, 1) = m_NoChgColor
            ' Restores the same "Enter" prompt that DrawTable shows when there is no symbol;
            ' PictureBox1.Refresh then repaints at once.
            oGridList.TextMatrix(2, 1) = "Enter"
            PictureBox1.Refresh()
            RaiseEvent ItemChange(m_SymbolList, m_BidOfferType)
            If m_BidOfferType = enumBidOfferType.BBOSet Then
                RaiseEvent LoadComplete("", "")
            ElseIf m_BidOfferType = enumBidOfferType.BBOTfex Then
                RaiseEvent LoadComplete("", "")
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    Private Sub SetDisplayVolume()
        Call VisibleComboBox()
        ' TFEX must not have volume
        If m_BidOfferType = enumBidOfferType.BBOSet Then
            Call SetFontColor()
            If Not (o3BBO Is Nothing) Then
                ' For SET, the fixed font colours are reapplied first, and then o3BBO writes its
                ' current values back into this control's grid.
                o3BBO.RefreshTextMatrix(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes every static label and colour of the main grid. Odd rows 7, 9, 11 and 13 are bold,
    ''' centred sub-header rows whose value cells sit in the row below. The labels for rows 3, 5 and
    ''' 7 and for BigLot are written only for SET. The style helpers at the end run after these
    ''' defaults, so any cell they set overrides what was written here.
    ''' </summary>
    Private Sub Set3BBOFormat()
        Try
            RaiseEvent GetDateTimeServer()
            oGridList.TextMatrix(3, 1) = "Avg"
            oGridList.ForeColorMatrix(3, 1) = GetCheckColorComplete(0)

            Dim i As Byte
            For i = 1 To 4
                oGridList.BackColorMatrix(7, i) = m_SubHeaderBgColor
                oGridList.FontBoldMatrix(7, i) = True
                oGridList.TextAlignMatrix(7, i) = StockGridList.TextAlign.Center
            Next
            oGridList.ForeColorMatrix(7, 3) = m_BuyColor
            oGridList.ForeColorMatrix(9, 3) = m_BuyColor
            oGridList.ForeColorMatrix(7, 4) = m_SellColor
            oGridList.ForeColorMatrix(9, 4) = m_SellColor

            ' The accumulated value label is in thousands of baht, as "K฿" states.
            oGridList.TextMatrix(11, 4) = "AccVal(K฿)"
            oGridList.ForeColorMatrix(11, 4) = m_ValueColor

            For i = 1 To 4
                oGridList.BackColorMatrix(9, i) = m_SubHeaderBgColor
                oGridList.FontBoldMatrix(9, i) = True
                oGridList.TextAlignMatrix(9, i) = StockGridList.TextAlign.Center

                oGridList.BackColorMatrix(11, i) = m_SubHeaderBgColor
                oGridList.FontBoldMatrix(11, i) = True
                oGridList.TextAlignMatrix(11, i) = StockGridList.TextAlign.Center

                oGridList.BackColorMatrix(13, i) = m_SubHeaderBgColor
                oGridList.FontBoldMatrix(13, i) = True
                oGridList.TextAlignMatrix(13, i) = StockGridList.TextAlign.Center
            Next
            oGridList.TextMatrix(9, 1) = "Time"
            oGridList.ForeColorMatrix(9, 1) = m_DateTimeColor
            oGridList.TextMatrix(9, 2) = "Ceiling"
            oGridList.ForeColorMatrix(9, 2) = m_CeilingColor

            oGridList.TextMatrix(11, 2) = "Floor"
            oGridList.ForeColorMatrix(11, 2) = m_FloorColor
            oGridList.ForeColorMatrix(11, 1) = m_PrevColor

            oGridList.TextMatrix(13, 1) = "Open"

            oGridList.TextMatrix(13, 2) = "High"

            oGridList.TextMatrix(13, 3) = "Low"

            oGridList.TextMatrix(15, 1) = "Underlying"
            oGridList.FontBoldMatrix(15, 1) = True
            oGridList.TextAlignMatrix(15, 1) = StockGridList.TextAlign.Center
            oGridList.BackColorMatrix(15, 1) = m_SubHeaderBgColor
            oGridList.ForeColorMatrix(15, 1) = m_FontHeaderColor

            ' The underlying, exchange and conversion-ratio values in row 16 are left-aligned. The
            ' exchange header and value each span two columns, starting at column 2.
            oGridList.TextAlignMatrix(16, 1) = StockGridList.TextAlign.Left

            oGridList.MergeColumnMatrix(15, 2) = 2
            oGridList.TextMatrix(15, 2) = "Exchange"
            oGridList.FontBoldMatrix(15, 2) = True
            oGridList.TextAlignMatrix(15, 2) = StockGridList.TextAlign.Center
            oGridList.BackColorMatrix(15, 2) = m_SubHeaderBgColor
            oGridList.ForeColorMatrix(15, 2) = m_FontHeaderColor

            oGridList.MergeColumnMatrix(16, 2) = 2
            oGridList.TextAlignMatrix(16, 2) = StockGridList.TextAlign.Left

            oGridList.TextMatrix(15, 4) = "Conversion Ratio"
            oGridList.FontBoldMatrix(15, 4) = True
            oGridList.TextAlignMatrix(15, 4) = StockGridList.TextAlign.Center
            oGridList.BackColorMatrix(15, 4) = m_SubHeaderBgColor
            oGridList.ForeColorMatrix(15, 4) = m_FontHeaderColor

            oGridList.TextAlignMatrix(16, 4) = StockGridList.TextAlign.Left

            ' "POVol" appears only when bDisplayPOVol is set and the style is POVol. The SET
            ' branch below writes "AccVol" back into (11,3), so the POVol label can remain only
            ' for TFEX.
            If bDisplayPOVol = True AndAlso ePOVolAccVolStyle = enumPOVolAccVol.POVol Then
                oGridList.TextMatrix(11, 3) = "POVol"
            Else
                oGridList.TextMatrix(11, 3) = "AccVol"
            End If
            oGridList.ForeColorMatrix(11, 3) = m_VolumeColor

            pbOpenPriceDialog.Visible = False

            If m_BidOfferType = enumBidOfferType.BBOSet Then
                oGridList.TextUnderlineMatrix(13, 1) = True

                For i = 1 To 4
                    oGridList.BackColorMatrix(3, i) = m_SubHeaderBgColor
                    oGridList.FontBoldMatrix(3, i) = True
                    oGridList.TextAlignMatrix(3, i) = StockGridList.TextAlign.Center
                Next
                oGridList.TextMatrix(3, 3) = "Flag"
                oGridList.ForeColorMatrix(3, 3) = m_NormalColor

                oGridList.ForeColorMatrix(4, 3) = m_NormalColor

                ' Symbols found in dictETFFunds show INAV in the value colour in cells (3,2) and
                ' (4,2). Every other symbol, and the empty symbol, shows %Premium instead,
                ' matching SetPremiumColor and SetValueColor.
                If SymbolList <> "" Then
                    If dictETFFunds.ContainsKey(SymbolList) Then
                        oGridList.TextMatrix(3, 2) = "INAV"
                        oGridList.ForeColorMatrix(3, 2) = m_ValueColor
                        oGridList.ForeColorMatrix(4, 2) = m_ValueColor
                    Else
                        oGridList.TextMatrix(3, 2) = "%Premium"
                        oGridList.ForeColorMatrix(3, 2) = m_PremiumColor
                    End If
                Else
                    oGridList.TextMatrix(3, 2) = "%Premium"
                    oGridList.ForeColorMatrix(3, 2) = m_PremiumColor
                End If

                oGridList.TextMatrix(3, 4) = "PO"
                oGridList.ForeColorMatrix(3, 4) = m_PoColor

                oGridList.ForeColorMatrix(5, 1) = m_FontHeaderColor
                oGridList.BackColorMatrix(5, 1) = m_SubHeaderBgColor
                oGridList.TextMatrix(5, 1) = "High 52 wk"
                oGridList.FontBoldMatrix(5, 1) = True
                oGridList.ForeColorMatrix(5, 2) = m_FontHeaderColor
                oGridList.BackColorMatrix(5, 2) = m_SubHeaderBgColor
                oGridList.TextMatrix(5, 2) = "Low 52 wk"
                oGridList.FontBoldMatrix(5, 2) = True

                oGridList.TextMatrix(11, 3) = "AccVol"

                oGridList.TextMatrix(7, 1) = "ATO/C Vol"
                oGridList.TextMatrix(7, 2) = "%ATO/C Vol"
                For i = 1 To 2
                    oGridList.ForeColorMatrix(7, i) = m_VolumeColor
                Next

                oGridList.TextMatrix(7, 3) = "BuyVol"
                oGridList.TextMatrix(9, 3) = "%BuyVol"
                oGridList.TextMatrix(7, 4) = "SellVol"
                oGridList.TextMatrix(9, 4) = "%SellVol"

                oGridList.TextMatrix(11, 1) = "Prev"

                oGridList.TextMatrix(13, 4) = "BigLot"
                oGridList.ForeColorMatrix(13, 4) = m_VolumeColor
            ElseIf m_BidOfferType = enumBidOfferType.BBOTfex Then

            End If

            Call CheckDisplayRowUnderlyingExchange()
            Call SetPoBgStyle()
            Call SetPOVolAccVolStyle()
            Call SetPOVolAccVolBgStyle()
            Call SetPremiumOrderBookStateStyle()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    Public Property SupportOrderBookState As Boolean
        Get
            Return bSupportOrderBookState
        End Get
        Set(ByVal value As Boolean)
            bSupportOrderBookState = value
        End Set
    End Property

    ''' <summary>
    ''' Decides the exchange from the symbol lists. SymbolListSet is checked first, so a symbol in
    ''' both lists is treated as SET. An empty symbol, or one found in neither list, leaves
    ''' BidOfferType unchanged. A TFEX symbol also forces the premium state, asks for its underlying
    ''' and refreshes the underlying display.
    ''' </summary>
    Private Sub SetBidOfferType()
        If Not (SymbolListSet Is Nothing) Then
            If m_SymbolList <> "" AndAlso SymbolListSet.Contains(m_SymbolList) Then
                BidOfferType = enumBidOfferType.BBOSet
                RaiseEvent GetParameter(m_SymbolList)
            ElseIf m_SymbolList <> "" AndAlso SymbolListTfex.Contains(m_SymbolList) Then
                oPremiumOrderBookState = enumPremiumOrderBookState.Premium
                BidOfferType = enumBidOfferType.BBOTfex
                RaiseEvent GetParameter(m_SymbolList)
                RaiseEvent GetUnderLying(m_SymbolList)
                SetDisplayUnderlyingId()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps a single Graphics for PictureBox1 in gDC by disposing the previous one before creating
    ''' a new one. PictureBox1's handle must exist when this is called.
    ''' </summary>
    Public Sub GetDC()
        If gDC IsNot Nothing Then gDC.Dispose()
        gDC = Graphics.FromHwnd(PictureBox1.Handle)
    End Sub

    ''' <summary>
    ''' Rounds both values to the precision of o3BBO.Last before comparing them, so differences too
    ''' small to display count as no change. For example, if Last is "12.34567" the fractional part
    ''' has 5 digits (more than 3), so four decimals are used, and 10.00001 against 10.00004 both
    ''' become 10.0000, giving m_NoChgColor. If reading Last fails for any reason, including o3BBO
    ''' being Nothing, the Catch uses two decimals.
    ''' </summary>
    Public Function GetCompareColor(ByVal CompareValue As String, ByVal InputValue As String) As System.Drawing.Color
        Dim strFormat As String = ""
        Try
            If strFormat = "" Then
                Dim arrNumberLast() As String = Nothing
                If Not (o3BBO Is Nothing) Then arrNumberLast = o3BBO.Last.Split(CChar("."))
                If arrNumberLast.Length > 1 AndAlso arrNumberLast(1).Length > 3 Then
                    strFormat = "#,##0.0000"
                Else
                    strFormat = "#,##0.00"
                End If
            End If
        Catch ex As Exception
            strFormat = "#,##0.00"
        End Try
        CompareValue = Format(CDbl(ChkVal(CompareValue)), strFormat)
        InputValue = Format(CDbl(ChkVal(InputValue)), strFormat)
        ' The input is compared against the reference: higher returns the up colour, lower the
        ' down colour, and equal the no-change colour.
        If CDbl(InputValue) > CDbl(CompareValue) Then
            Return m_UpColor
        ElseIf CDbl(InputValue) < CDbl(CompareValue) Then
            Return m_DownColor
        Else
            Return m_NoChgColor
        End If

    End Function
    ''' <summary>
    ''' Compares bid/offer volumes rounded to whole units. For example, 1000.4 and 1000.2 both
    ''' format as "1,000" and return m_NoChgColor, while 1001 against 1000 returns
    ''' m_BidOffVolUpColor.
    ''' </summary>
    Public Function GetCompareBidOffVolColor(ByVal CompareValue As String, ByVal InputValue As String) As System.Drawing.Color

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

#Region "Set Color "
    ''' <summary>
    ''' The premium colour is applied only for SET, and only when the symbol is empty or is not an
    ''' ETF and the state is Premium. ETF symbols use the value colour from SetValueColor in the
    ''' same cells.
    ''' </summary>
    Private Sub SetPremiumColor()
        Call VisibleComboBox()
        If m_BidOfferType = enumBidOfferType.BBOSet Then
            If SymbolList = "" OrElse Not dictETFFunds.ContainsKey(SymbolList) Then
                If PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                    Call RefreshFontColor(3, 2, m_PremiumColor)
                    Call RefreshFontColor(4, 2, m_PremiumColor)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rows 7 to 10 of column 4 hold the sell volume labels and values, and all four are reset to
    ''' the sell colour; SetBuyColor does the same for column 3.
    ''' </summary>
    Private Sub SetSellColor()
        Call VisibleComboBox()
        Call RefreshFontColor(7, 4, m_SellColor)
        Call RefreshFontColor(8, 4, m_SellColor)
        Call RefreshFontColor(9, 4, m_SellColor)
        Call RefreshFontColor(10, 4, m_SellColor)
    End Sub

    Private Sub SetBuyColor()
        Call VisibleComboBox()
        Call RefreshFontColor(7, 3, m_BuyColor)
        Call RefreshFontColor(8, 3, m_BuyColor)
        Call RefreshFontColor(9, 3, m_BuyColor)
        Call RefreshFontColor(10, 3, m_BuyColor)
    End Sub

    Private Sub SetValueColor()
        Call VisibleComboBox()
        Call RefreshFontColor(11, 4, m_ValueColor)
        Call RefreshFontColor(12, 4, m_ValueColor)
        ' Cells (3,2) and (4,2) show INAV for ETF symbols, so they take the value colour here.
        If SymbolList <> "" AndAlso dictETFFunds.ContainsKey(SymbolList) Then
            Call RefreshFontColor(3, 2, m_ValueColor)
            Call RefreshFontColor(4, 2, m_ValueColor)
        End If
    End Sub

    Private Sub SetDateTimeColor()
        Call VisibleComboBox()
        RefreshFontColor(9, 1, m_DateTimeColor)
        RefreshFontColor(10, 1, m_DateTimeColor)
    End Sub

    ''' <summary>
    ''' Reapplies the neutral colour to the SET-only flag cells and the row 16 values. Cell (16,1)
    ''' is recoloured only when it reads "N/A", ignoring case and spaces. For both exchanges, the
    ''' change and percent-change cells in row 2 become neutral whenever o3BBO holds a non-numeric
    ''' value for them.
    ''' </summary>
    Private Sub SetNormalColor()
        Call VisibleComboBox()
        If m_BidOfferType = enumBidOfferType.BBOSet Then
            Call RefreshFontColor(3, 3, m_NormalColor)
            Call RefreshFontColor(3, 3, m_NormalColor)
            Call RefreshFontColor(4, 3, m_NormalColor)
            If oGridList.TextMatrix(16, 1).Trim.ToUpper <> "" AndAlso oGridList.TextMatrix(16, 1).Trim.ToUpper = "N/A" Then
                Call RefreshFontColor(16, 1, m_NormalColor)
            End If

            Call RefreshFontColor(16, 2, m_NormalColor)
            Call RefreshFontColor(16, 4, m_NormalColor)
        End If
        If Not (o3BBO Is Nothing) Then
            With o3BBO
                If Not IsNumeric(.Chg) Then Call RefreshFontColor(2, 3, m_NormalColor)
                If Not IsNumeric(.PChg) Then Call RefreshFontColor(2, 4, m_NormalColor)
            End With
        End If
    End Sub

#End Region

End Class
