' Builds and maintains the cell layout of the control's two grids: the eight-column main grid
' drawn on PictureBox1 and the two-column open-price grid drawn on pbOpenPriceDialog. DrawTable
' creates the rows and fixed headers once; Set3BBOFormat then writes the sub-header labels and
' colours that differ between the BBOSet and BBOTfex types, and ClearData blanks only the value
' cells so those labels survive. DeleteData resets the symbol and chains ClearData, Set3BBOFormat
' and the Enter placeholder. GetWebService raises StartGetWs and starts one asynchronous request
' for m_SymbolList each time FlagGetWs is set. The Refresh methods write a cell only when its
' value changes and then start Timer1, and the colour helpers compare prices or volumes after
' rounding them to display precision.
Imports TorneRel.Libraries.EncryptCharacter
Imports Newtonsoft.Json
Imports System.Drawing.Drawing2D
Imports System.Math
Imports TorneRel.Windows.Forms.ThreeBestBidOffer.mdlFunction
Imports TorneRel.Libraries.StockGridView.StockGridList

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Creates the columns, rows, merges and fixed header texts of both grids; it must run before
    ''' Set3BBOFormat, ClearData or any Refresh method, since those index cells up to row 12 that
    ''' exist only after the AddItem calls here. Any exception is reported through SendErrorMsg and
    ''' not rethrown, so a failure leaves a partly built grid.
    ''' </summary>
    Private Sub DrawTable()
        Try

            Dim i As Byte

            For i = 1 To 8
                ' dblColWidth is used as a percentage of the picture box width, for example 12.5
                ' with a 400-pixel PictureBox1 gives Round(50.0) = 50 pixels per column; the same
                ' width is passed to InitialEditColumn so display and edit widths agree.
                oGridList.AddColumn("Col " & i, Round(dblColWidth * PictureBox1.Width / 100))
                oGridList.InitialEditColumn("Col " & i, Round(dblColWidth * PictureBox1.Width / 100), -1)
            Next i

            oGridList.PictureBox = PictureBox1
            oGridList.ColumnHeaderVisible = True

            oGridList.CanSwapColumn = False
            oGridList.CanResizeColumn = False
            oGridList.CanSortByColumn = False

            oGridList.ColumnBorder3D = Border3DStyle.Adjust
            oGridList.CanSelectionRow = False
            oGridList.AutoScrollBar = True

            ' Both grids get the same StepFirstRow and StepFirstCol values, and the row-1 header
            ' logic below is written against that shared layout.
            oGridList.StepFirstRow = 2
            oGridList.StepFirstCol = 1


            For i = 1 To 2
                oGridListOpenPrice.AddColumn("Col " & i, Round(dblColWidth * PictureBox1.Width / 100))
                oGridListOpenPrice.InitialEditColumn("Col " & i, Round(dblColWidth * PictureBox1.Width / 100), -1)
            Next i

            oGridListOpenPrice.PictureBox = pbOpenPriceDialog
            oGridListOpenPrice.ColumnHeaderVisible = True

            oGridListOpenPrice.CanSwapColumn = False
            oGridListOpenPrice.CanResizeColumn = False
            oGridListOpenPrice.CanSortByColumn = False

            oGridListOpenPrice.ColumnBorder3D = Border3DStyle.Adjust
            oGridListOpenPrice.CanSelectionRow = False
            ' Unlike the main grid, the open-price grid turns AutoScrollBar off, as it holds just
            ' its header row plus one item row.
            oGridListOpenPrice.AutoScrollBar = False

            oGridListOpenPrice.StepFirstRow = 2
            oGridListOpenPrice.StepFirstCol = 1

            ' A single AddItem gives the open-price grid two rows in all: row 1 for the header and
            ' row 2 for the item, matching the two labels written next.
            For i = 1 To 1
                oGridListOpenPrice.AddItem("")
            Next i

            For i = 1 To 2
                If i = 1 Then
                    oGridListOpenPrice.TextMatrix(i, 1) = "Open1"
                ElseIf i = 2 Then
                    oGridListOpenPrice.TextMatrix(i, 1) = "Open2"
                End If
                oGridListOpenPrice.TextAlignMatrix(i, 1) = TextAlign.Center
                oGridListOpenPrice.ForeColorMatrix(i, 1) = m_FontHeaderColor
                oGridListOpenPrice.BackColorMatrix(i, 1) = m_SubHeaderBgColor
                oGridListOpenPrice.FontBoldMatrix(i, 1) = True

            Next i

            ' Row 2 is first styled like the header in the loop above, then its label colour and
            ' alignment are set again here so that only row 1 keeps the header look.
            oGridListOpenPrice.ForeColorMatrix(2, 1) = m_NoChgColor
            oGridListOpenPrice.TextAlignMatrix(2, 1) = TextAlign.Center

            ' Both value cells start at a two-decimal zero and are right-aligned so later prices
            ' written through RefreshTextMatrixOpenPrice line up.
            oGridListOpenPrice.TextMatrix(1, 2) = "0.00"
            oGridListOpenPrice.TextMatrix(2, 2) = "0.00"

            oGridListOpenPrice.TextAlignMatrix(1, 2) = TextAlign.Right
            oGridListOpenPrice.TextAlignMatrix(2, 2) = TextAlign.Right

            ' Row 1 is the column header, so these nine items become rows 2 to 10. Merge and
            ' custom-draw flags are set only once their rows exist. The best bid and offer
            ' volumes (2,5) and (2,8) are drawn by the grid as the other levels' volumes (the
            ' CustomDraw handler draws the %BidOffVol bar alone).
            For i = 1 To 9
                oGridList.AddItem("")
                If i = 2 Then
                ElseIf i = 3 Then
                ElseIf i = 4 Then
                ElseIf i = 5 Then
                    ' The cell at row 5, column 3 spans two columns and two rows, so it covers
                    ' rows 5 to 6 and columns 3 to 4.
                    oGridList.MergeColumnMatrix(5, 3) = 2
                    oGridList.MergeRowMatrix(5, 3) = 2
                    oGridList.CustomDrawMatrix(5, 3) = True
                End If
            Next i

            ' Only the first pass does any work: it copies arrColTName(1) to arrColTName(8) into
            ' header row 1, so that array must hold at least nine entries with index 0 unused.
            For i = 1 To 10
                If i = 1 Then
                    For j As Byte = 1 To 8
                        oGridList.TextMatrix(i, j) = arrColTName(j)
                        oGridList.TextAlignMatrix(i, j) = TextAlign.Center
                        oGridList.ForeColorMatrix(i, j) = m_FontHeaderColor
                        oGridList.BackColorMatrix(i, j) = m_HeaderBgColor
                        oGridList.FontBoldMatrix(i, j) = True
                    Next j
                End If

            Next i

            oGridList.ForeColorMatrix(2, 1) = m_NoChgColor
            oGridList.TextAlignMatrix(2, 1) = TextAlign.Center
            oGridList.TextAlignMatrix(5, 1) = TextAlign.Center
            oGridList.TextAlignMatrix(5, 2) = TextAlign.Center

            ' Cell (2,1) shows the current symbol, or the Enter placeholder when none is set;
            ' DeleteData writes the same placeholder back.
            If m_SymbolList <> "" Then
                oGridList.TextMatrix(2, 1) = m_SymbolList
            Else
                oGridList.TextMatrix(2, 1) = "Enter"
            End If

            ' Rows 11 and 12 hold the label and value pairs below the quote area; the column
            ' merges of 3, 3 and 2 split the eight columns into groups 1 to 3, 4 to 6 and 7 to 8.
            oGridList.AddItem("")
            oGridList.AddItem("")

            oGridList.MergeColumnMatrix(11, 1) = 3
            oGridList.MergeColumnMatrix(12, 1) = 3
            oGridList.TextAlignMatrix(11, 1) = TextAlign.Center
            oGridList.TextAlignMatrix(12, 1) = TextAlign.Left
            oGridList.TextMatrix(11, 1) = "Underlying"
            oGridList.FontBoldMatrix(11, 1) = True

            oGridList.MergeColumnMatrix(11, 4) = 3
            oGridList.MergeColumnMatrix(12, 4) = 3
            oGridList.TextAlignMatrix(11, 4) = TextAlign.Center
            oGridList.TextAlignMatrix(12, 4) = TextAlign.Left
            oGridList.TextMatrix(11, 4) = "Exchange"
            oGridList.FontBoldMatrix(11, 4) = True

            oGridList.MergeColumnMatrix(11, 7) = 2
            oGridList.MergeColumnMatrix(12, 7) = 2
            oGridList.TextAlignMatrix(11, 7) = TextAlign.Center
            oGridList.TextAlignMatrix(12, 7) = TextAlign.Left
            oGridList.TextMatrix(11, 7) = "Conversion Ratio"
            oGridList.FontBoldMatrix(11, 7) = True

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawTable ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Blanks only the value cells so the labels from Set3BBOFormat stay: rows 2, 4, 6, 8 and 10
    ''' are cleared across all eight columns, rows 3 and 5 only in columns 5 to 8 because columns 1
    ''' to 4 of those rows carry labels, and rows 7 and 9 are left untouched. Dropping o3BBO here
    ''' means later calls such as SetDisplayVolume skip o3BBO.RefreshTextMatrix until a new quote
    ''' object is assigned.
    ''' </summary>
    Private Sub ClearData()
        Try
            o3BBO = Nothing

            For i As Byte = 1 To 10

                Select Case i

                    Case 3, 5
                        For j As Byte = 5 To 8
                            oGridList.TextMatrix(i, j) = ""
                        Next j

                    Case 2, 4, 6, 8, 10
                        For j As Byte = 1 To 8
                            oGridList.TextMatrix(i, j) = ""
                        Next j

                End Select

            Next i


            ' The underline on the row-12 value cell is removed together with its text.
            oGridList.TextUnderlineMatrix(12, 1) = False
            oGridList.TextMatrix(12, 1) = ""
            oGridList.TextMatrix(12, 4) = ""
            oGridList.TextMatrix(12, 7) = ""

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearData ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The four Refresh methods on the main grid share one pattern: compare the stored cell value
    ''' with the new one, and only on a difference store it and start Timer1. Equal values leave the
    ''' grid and the timer untouched, so repeated identical quotes cause no extra work.
    ''' </summary>
    Public Sub RefreshTextUnderlineMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal UnderLine As Boolean)
        Dim bIsNewValue As Boolean

        If oGridList.TextUnderlineMatrix(Row, Col) <> UnderLine Then
            bIsNewValue = True
        Else
            bIsNewValue = False
        End If

        If bIsNewValue Then
            oGridList.TextUnderlineMatrix(Row, Col) = UnderLine
            Timer1.Start()
        End If

    End Sub

    Public Sub RefreshBgColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As Color)
        Dim bIsNewValue As Boolean

        If oGridList.BackColorMatrix(Row, Col) <> Color Then
            bIsNewValue = True
        Else
            bIsNewValue = False
        End If

        If bIsNewValue Then
            oGridList.BackColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub

    Public Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As Color)
        Dim bIsNewValue As Boolean

        If oGridList.ForeColorMatrix(Row, Col) <> Color Then
            bIsNewValue = True
        Else
            bIsNewValue = False
        End If

        If bIsNewValue Then
            oGridList.ForeColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Same change check as RefreshFontColor but for the open-price grid; it starts the same
    ''' Timer1.
    ''' </summary>
    Public Sub RefreshFontColorOpenPrice(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As Color)
        Dim bIsNewValue As Boolean

        If oGridListOpenPrice.ForeColorMatrix(Row, Col) <> Color Then
            bIsNewValue = True
        Else
            bIsNewValue = False
        End If

        If bIsNewValue Then
            oGridListOpenPrice.ForeColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Runs its body only while FlagGetWs is True, and the Finally block clears the flag even after
    ''' an exception or the Exit Sub, so each raised flag leads to at most one request. The BBOSet
    ''' and BBOTfex types each pass their own market code to StartGetWs and their own request code
    ''' to ReturnValueAsync; any other type raises nothing and sends no request.
    ''' </summary>
    Private Sub GetWebService()
        Try

            If FlagGetWs Then
                If m_BidOfferType = enumBidOfferType.BBOSet Then
                    RaiseEvent StartGetWs(m_SymbolList, "SET")
                ElseIf m_BidOfferType = enumBidOfferType.BBOTfex Then
                    RaiseEvent StartGetWs(m_SymbolList, "TFEX")
                End If
                ToolTip1.SetToolTip(PictureBox1, "")
                ToolTip1.Active = False

                ' Cells (4,3) and (10,8) are reset to the normal background and redrawn at once
                ' through gDC instead of waiting for Timer1; only the second branch calls GetDC
                ' first to get a fresh Graphics for PictureBox1.
                If oGridList.BackColorMatrix(4, 3) <> m_BgColor Then
                    PictureBox1.Cursor = Cursors.Default
                    oGridList.BackColorMatrix(4, 3) = m_BgColor
                    oGridList.DrawCell(4, 3, gDC)
                End If

                If oGridList.BackColorMatrix(10, 8) <> m_BgColor Then
                    GetDC()
                    oGridList.BackColorMatrix(10, 8) = m_BgColor
                    oGridList.DrawCell(10, 8, gDC)
                End If
                VisibleComboBox()
                ' Goes through RefreshFontColor and RefreshTextMatrix, so the symbol cell is
                ' rewritten and Timer1 started only when its colour or text actually changed.
                RefreshFontColor(2, 1, m_NoChgColor)
                RefreshTextMatrix(2, 1, m_SymbolList)



                Select Case m_BidOfferType

                    Case enumBidOfferType.BBOSet
                        ws.ReturnValueAsync(m_KeyAuth, "005", m_SymbolList)
                    Case enumBidOfferType.BBOTfex
                        ws.ReturnValueAsync(m_KeyAuth, "037", m_SymbolList)
                    Case Else

                End Select

            End If


            Exit Sub

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWebService ", ex.Message)
        Finally
            FlagGetWs = False
        End Try
    End Sub

    ''' <summary>
    ''' Change-checked text write for the main grid; for example writing the same price twice
    ''' updates the cell and starts Timer1 only the first time.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal value As String)
        Dim bIsNewValue As Boolean

        If oGridList.TextMatrix(Row, Col) <> value Then
            bIsNewValue = True
        Else
            bIsNewValue = False
        End If

        If bIsNewValue Then
            oGridList.TextMatrix(Row, Col) = value
            Timer1.Start()
        End If
    End Sub

    Public Sub RefreshTextMatrixOpenPrice(ByVal Row As Byte, ByVal Col As Byte, ByVal value As String)
        Dim bIsNewValue As Boolean

        If oGridListOpenPrice.TextMatrix(Row, Col) <> value Then
            bIsNewValue = True
        Else
            bIsNewValue = False
        End If

        If bIsNewValue Then
            oGridListOpenPrice.TextMatrix(Row, Col) = value
            Timer1.Start()
        End If
    End Sub


    ''' <summary>
    ''' Resets the control to its empty state in a fixed order: notify listeners with empty
    ''' arguments, clear the identifiers and the symbol, clear the quote object's symbol before
    ''' ClearData drops the reference, rebuild the labels, and then put back the Enter placeholder
    ''' before repainting.
    ''' </summary>
    Private Sub DeleteData()
        Try
            If m_BidOfferType = enumBidOfferType.BBOSet Then
                RaiseEvent StartGetWs("", "")
            ElseIf m_BidOfferType = enumBidOfferType.BBOTfex Then
                RaiseEvent StartGetWs("", "")
            End If

            ' DisplayUnderLyingID is first emptied and then ends with the fixed default string,
            ' which Set3BBOFormat writes into cell (5,1) when the type is BBOTfex.
            DisplayUnderLyingID = ""
            InstrumentTypeId = ""
            UnderlyingId = ""
            DisplayUnderLyingID = "SET50"

            m_SymbolList = ""

            RaiseEvent GetDateTimeServer()

            If Not (o3BBO Is Nothing) Then
                o3BBO.Symbol = ""
            End If


            ClearData()
            Set3BBOFormat()

            oGridList.ForeColorMatrix(2, 1) = m_NoChgColor
            ' Written directly instead of through RefreshTextMatrix because PictureBox1.Refresh
            ' follows at once and repaints the whole grid.
            oGridList.TextMatrix(2, 1) = "Enter"

            PictureBox1.Refresh()

            ' ItemChange is raised with the now empty m_SymbolList, so listeners see the symbol
            ' cleared.
            RaiseEvent ItemChange(m_SymbolList, m_BidOfferType)

            If m_BidOfferType = enumBidOfferType.BBOSet Then
                RaiseEvent LoadComplete("", "")
            ElseIf m_BidOfferType = enumBidOfferType.BBOTfex Then
                RaiseEvent LoadComplete("", "")
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DeleteData ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only the BBOSet type recolours and asks the current quote object to rewrite its cells into
    ''' this control; BBOTfex just updates the combo box visibility.
    ''' </summary>
    Private Sub SetDisplayVolume()
        VisibleComboBox()
        If m_BidOfferType = enumBidOfferType.BBOSet Then
            SetFontColor()
            If Not o3BBO Is Nothing Then
                o3BBO.RefreshTextMatrix(Me)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes every sub-header label and colour for the current m_BidOfferType. Rows 3, 7 and 9 and
    ''' row 5 columns 1 to 2 are label rows whose values go in the row below, and row 11 labels the
    ''' row-12 values. It is called again by DeleteData, so it must only style cells and never
    ''' assume data is present.
    ''' </summary>
    Private Sub Set3BBOFormat()
        Try

            RaiseEvent GetDateTimeServer() '  แต่ละระบบคำนวณเวลา

            Dim i As Byte

            oGridList.TextMatrix(3, 1) = "Avg"
            oGridList.ForeColorMatrix(3, 1) = GetCheckColorComplete(0)

            For i = 1 To 8
                oGridList.BackColorMatrix(7, i) = m_SubHeaderBgColor
                oGridList.FontBoldMatrix(7, i) = True
                oGridList.TextAlignMatrix(7, i) = TextAlign.Center
            Next i

            For i = 3 To 4
                oGridList.ForeColorMatrix(7, i) = m_BuyColor
            Next i

            For i = 5 To 6
                oGridList.ForeColorMatrix(7, i) = m_SellColor
            Next i

            ' Column 8 of row 7 is labelled as accumulated value in thousands, with the currency
            ' sign built from its character code.
            oGridList.TextMatrix(7, 8) = "AccVal(K" & ChrW(3647) & ")"
            oGridList.ForeColorMatrix(7, 8) = m_ValueColor

            For i = 1 To 8
                oGridList.BackColorMatrix(9, i) = m_SubHeaderBgColor
                oGridList.FontBoldMatrix(9, i) = True
                oGridList.TextAlignMatrix(9, i) = TextAlign.Center
            Next i

            oGridList.TextMatrix(9, 1) = "Time"
            oGridList.ForeColorMatrix(9, 1) = m_DateTimeColor

            oGridList.TextMatrix(9, 2) = "Ceiling"
            oGridList.ForeColorMatrix(9, 2) = m_CeilingColor

            oGridList.TextMatrix(9, 3) = "Floor"
            oGridList.ForeColorMatrix(9, 3) = m_FloorColor

            oGridList.ForeColorMatrix(9, 4) = m_PrevColor

            oGridList.TextMatrix(9, 5) = "Open"
            oGridList.TextMatrix(9, 6) = "High"
            oGridList.TextMatrix(9, 7) = "Low"

            For i = 5 To 7
                oGridList.ForeColorMatrix(9, i) = m_NoChgColor
            Next i


            ' For BBOSet the Select below rewrites cell (7,7) as AccVol, so this choice stands
            ' only for the BBOTfex type unless the style calls at the end of this method change
            ' it.
            If bDisplayPOVol AndAlso ePOVolAccVolStyle = enumPOVolAccVol.POVol Then
                oGridList.TextMatrix(7, 7) = "POVol"
            Else
                oGridList.TextMatrix(7, 7) = "AccVol"
            End If

            oGridList.ForeColorMatrix(7, 7) = m_VolumeColor
            ' The open-price grid is hidden whenever the layout is rebuilt.
            pbOpenPriceDialog.Visible = False

            oGridList.BackColorMatrix(11, 1) = m_SubHeaderBgColor
            oGridList.ForeColorMatrix(11, 1) = m_FontHeaderColor

            oGridList.BackColorMatrix(11, 4) = m_SubHeaderBgColor
            oGridList.ForeColorMatrix(11, 4) = m_FontHeaderColor

            oGridList.BackColorMatrix(11, 7) = m_SubHeaderBgColor
            oGridList.ForeColorMatrix(11, 7) = m_FontHeaderColor


            ' The row-12 values are emptied here as well as in ClearData, so a type switch never
            ' shows the previous symbol's values under the new labels.
            oGridList.TextMatrix(12, 1) = ""
            oGridList.TextMatrix(12, 4) = ""
            oGridList.TextMatrix(12, 7) = ""

            Select Case m_BidOfferType

                Case enumBidOfferType.BBOSet
                    oGridList.TextUnderlineMatrix(9, 5) = True
                    oGridList.TextMatrix(1, 7) = "Off"
                    oGridList.TextMatrix(1, 8) = "OffVol"

                    For i = 1 To 4
                        oGridList.BackColorMatrix(3, i) = m_SubHeaderBgColor
                        oGridList.FontBoldMatrix(3, i) = True
                        oGridList.TextAlignMatrix(3, i) = TextAlign.Center
                    Next i

                    oGridList.TextMatrix(3, 3) = "Flag"
                    oGridList.ForeColorMatrix(3, 3) = m_NormalColor
                    oGridList.ForeColorMatrix(4, 3) = m_NormalColor

                    ' ETF symbols found in dictETFFunds get an INAV label and value colour in
                    ' column 2; all other symbols get the premium label, whose value colour is set
                    ' later by SetPremiumColor.
                    If SymbolList <> "" AndAlso dictETFFunds.ContainsKey(SymbolList) Then
                        oGridList.TextMatrix(3, 2) = "INAV"
                        oGridList.ForeColorMatrix(3, 2) = m_ValueColor
                        oGridList.ForeColorMatrix(4, 2) = m_ValueColor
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

                    oGridList.TextMatrix(7, 7) = "AccVol"
                    oGridList.TextMatrix(7, 1) = "ATO/C Vol"
                    oGridList.TextMatrix(7, 2) = "%ATO/C Vol"

                    For i = 1 To 2
                        oGridList.ForeColorMatrix(7, i) = m_VolumeColor
                    Next

                    oGridList.TextMatrix(7, 3) = "BuyVol"
                    oGridList.TextMatrix(7, 4) = "%BuyVol"
                    oGridList.TextMatrix(7, 5) = "SellVol"
                    oGridList.TextMatrix(7, 6) = "%SellVol"


                    oGridList.TextMatrix(9, 4) = "Prev"

                    oGridList.TextMatrix(9, 8) = "BigLot"
                    oGridList.ForeColorMatrix(9, 8) = m_VolumeColor

                ' The BBOTfex type reuses the same cells with futures labels, and unlike BBOSet
                ' shows the underlying identifier and its change in row 5 using the main header
                ' background.
                Case enumBidOfferType.BBOTfex

                    oGridList.TextUnderlineMatrix(9, 5) = False

                    oGridList.TextMatrix(1, 7) = "Ask"
                    oGridList.TextMatrix(1, 8) = "AskVol"

                    For i = 1 To 4
                        oGridList.BackColorMatrix(3, i) = m_SubHeaderBgColor
                        oGridList.FontBoldMatrix(3, i) = True
                        oGridList.TextAlignMatrix(3, i) = TextAlign.Center
                    Next i

                    oGridList.TextMatrix(3, 2) = "OpenInt"
                    oGridList.ForeColorMatrix(3, 2) = m_VolumeColor

                    oGridList.TextMatrix(3, 3) = "PriorSettle"
                    oGridList.ForeColorMatrix(3, 3) = m_PrevColor


                    oGridList.TextMatrix(3, 4) = "Settle"
                    oGridList.ForeColorMatrix(3, 4) = m_NoChgColor

                    oGridList.FontBoldMatrix(5, 1) = True
                    oGridList.FontBoldMatrix(5, 2) = True
                    oGridList.ForeColorMatrix(5, 1) = m_FontHeaderColor
                    oGridList.ForeColorMatrix(5, 2) = m_FontHeaderColor
                    oGridList.BackColorMatrix(5, 1) = m_HeaderBgColor
                    oGridList.BackColorMatrix(5, 2) = m_HeaderBgColor
                    oGridList.TextMatrix(5, 1) = DisplayUnderLyingID
                    oGridList.TextMatrix(5, 2) = "%Chg"

                    oGridList.TextMatrix(7, 1) = "PO"
                    oGridList.ForeColorMatrix(7, 1) = m_PoColor
                    oGridList.TextMatrix(7, 2) = "Deals"
                    oGridList.ForeColorMatrix(7, 2) = m_VolumeColor
                    oGridList.TextMatrix(7, 3) = "BuyVol"
                    oGridList.TextMatrix(7, 4) = "%BuyVol"
                    oGridList.TextMatrix(7, 5) = "SellVol"
                    oGridList.TextMatrix(7, 6) = "%SellVol"

                    oGridList.TextMatrix(9, 4) = "PriorClose"
                    oGridList.TextMatrix(9, 8) = "Block Trade"

                    oGridList.ForeColorMatrix(9, 8) = VolumeColor

            End Select

            ' The style helpers run last so they can override the labels and colours set above.
            CheckDisplayRowUnderlyingExchange()

            SetPoBgStyle()
            SetPOVolAccVolStyle()
            SetPOVolAccVolBgStyle()
            SetPremiumOrderBookStateStyle()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Set3BBOFormat ", ex.Message)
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
    ''' Picks the bid/offer type from which symbol list contains m_SymbolList, checking
    ''' SymbolListSet first. Nothing changes when SymbolListSet is Nothing, when the symbol is empty
    ''' or when it is in neither list; BBOTfex also sets the Premium state before the type, then
    ''' asks for the underlying and updates its display identifier.
    ''' </summary>
    Private Sub SetBidOfferType()
        If Not (SymbolListSet Is Nothing) Then
            If Not (m_SymbolList = "") AndAlso SymbolListSet.Contains(m_SymbolList) Then
                BidOfferType = enumBidOfferType.BBOSet
                RaiseEvent GetParameter(m_SymbolList)
            ElseIf Not (m_SymbolList = "") AndAlso SymbolListTfex.Contains(m_SymbolList) Then
                oPremiumOrderBookState = enumPremiumOrderBookState.Premium
                BidOfferType = enumBidOfferType.BBOTfex
                RaiseEvent GetParameter(m_SymbolList)
                RaiseEvent GetUnderLying(m_SymbolList)
                SetDisplayUnderlyingId()
            End If
        End If
    End Sub

    ''' <summary>
    ''' gDC is shared by the direct DrawCell calls; the old Graphics is disposed before a new one is
    ''' taken from PictureBox1's current handle, so repeated calls do not leak device contexts.
    ''' </summary>
    Public Sub GetDC()
        If gDC IsNot Nothing Then
            gDC.Dispose()
        End If
        gDC = Graphics.FromHwnd(PictureBox1.Handle)
    End Sub

    ''' <summary>
    ''' Returns the up, down or no-change colour after rounding both values to the decimals used for
    ''' the last price: a last price of 1.2345 splits into a fraction of four digits, more than
    ''' three, so four decimals are used, otherwise two. If o3BBO is Nothing, arrTemp stays Nothing
    ''' and reading its Length throws, which the Catch turns into the two-decimal format.
    ''' </summary>
    Public Function GetCompareColor(CompareValue As String, InputValue As String) As Color
        Dim sFormat As String = ""
        Try
            If sFormat = "" Then
                Dim arrTemp() As String = Nothing
                If Not (o3BBO Is Nothing) Then
                    arrTemp = o3BBO.Last.Split("."c)
                End If
                If arrTemp.Length > 1 AndAlso arrTemp(1).Length > 3 Then
                    sFormat = "#,##0.0000"
                Else
                    sFormat = "#,##0.00"
                End If
            End If
        Catch ex As Exception
            sFormat = "#,##0.00"
        End Try

        ' Rounding first means tiny differences count as no change: with two decimals, 10.001 and
        ' 10.004 both become 10.00 and give m_NoChgColor.
        CompareValue = Format(CDbl(ChkVal(CompareValue)), sFormat)
        InputValue = Format(CDbl(ChkVal(InputValue)), sFormat)

        If CDbl(InputValue) > CDbl(CompareValue) Then
            Return m_UpColor
        ElseIf (CDbl(InputValue) < CDbl(CompareValue)) Then
            Return m_DownColor
        Else
            Return m_NoChgColor
        End If
    End Function

    ''' <summary>
    ''' Volumes are rounded to whole units before comparing, so 100.4 against 100.2 gives 100
    ''' against 100 and returns m_NoChgColor.
    ''' </summary>
    Public Function GetCompareBidOffVolColor(CompareValue As String, InputValue As String) As Color
        CompareValue = Format(CDbl(ChkVal(CompareValue)), "#,##0")
        InputValue = Format(CDbl(ChkVal(InputValue)), "#,##0")

        If CDbl(InputValue) > CDbl(CompareValue) Then
            Return m_BidOffVolUpColor
        ElseIf (CDbl(InputValue) < CDbl(CompareValue)) Then
            Return m_BidOffVolDownColor
        Else
            Return m_NoChgColor
        End If
    End Function

    ''' <summary>
    ''' Applies the premium colour to cells (3,2) and (4,2) only for the BBOSet type, for symbols
    ''' that are empty or not ETFs, and only in the Premium state; it goes through RefreshFontColor,
    ''' so Timer1 starts only on a real colour change.
    ''' </summary>
    Private Sub SetPremiumColor()
        VisibleComboBox()
        If m_BidOfferType = enumBidOfferType.BBOSet Then
            If SymbolList = "" OrElse Not dictETFFunds.ContainsKey(SymbolList) Then
                If PremiumOrderBookState = enumPremiumOrderBookState.Premium Then
                    RefreshFontColor(3, 2, m_PremiumColor)
                    RefreshFontColor(4, 2, m_PremiumColor)
                End If
            End If
        End If
    End Sub

End Class
