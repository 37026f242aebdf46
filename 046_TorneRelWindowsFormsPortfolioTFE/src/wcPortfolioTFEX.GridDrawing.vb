' Builds and recolours the four owner-drawn grids of this portfolio control: a three-row summary
' head, a main positions grid, an offset grid and an average-cost grid. Each Draw routine adds
' eight columns whose widths are percentages of a picture box width. It hides the built-in column
' captions and writes its own header text into the first row or rows of the cell matrices, then
' appends m_Row data rows plus a trailing Total row. The header-colour routines repaint the same
' header cells the Draw routines styled, so they depend on the grids being drawn first and must
' change with any layout change. The ceiling and floor routines walk the active page's Mains and
' tint the symbol and last-price cells of any row whose last price equals its limit.
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System
Imports System.Windows.Forms
Imports clsGridList
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService.clsCPICS

Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

#Region "Declared Variables"

#End Region

#Region "Referenced Form"
#End Region

#Region "Private sub-routine for Draw Grid Head"
    ''' <summary>
    ''' Lays out the summary head grid in three rows: row 1 holds the labels, and rows 2 and 3 carry
    ''' the Futures and Options captions in column 5. Cell indexes are 1-based, row first.
    ''' </summary>
    Private Sub DrawGridHead()
        Try

            GetDC()

            With oGridHead

                ' Each width is SizeCol percent of PictureBox2's width, rounded to a whole number;
                ' for example SizeCol 12.5 on an 800-pixel box gives 100. Math.Round rounds halves
                ' to even, so 100.5 becomes 100, not 101.
                .AddColumn("Cash Balance", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("NET Cost", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Date", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Price", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Contract", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Last", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Net", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("P/L", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                ' The captions passed to AddColumn are not shown; the visible labels come from
                ' TextMatrix row 1 below, so the two lists can differ, as they do here from column
                ' 3 on.
                .ColumnHeaderVisible = False
                .Border = True

                ' Three empty rows must exist before any matrix cell in rows 1 to 3 is written.
                .AddItem("")
                .AddItem("")
                .AddItem("")

                ' Row 2 is marked for row merging in columns 1 to 4 and 8; columns 5 to 7 are left
                ' unmerged, so column 5 can show separate Futures and Options captions in rows 2
                ' and 3.
                .MergeRowMatrix(2, 1) = 1
                .MergeRowMatrix(2, 2) = 1
                .MergeRowMatrix(2, 3) = 1
                .MergeRowMatrix(2, 4) = 1
                .MergeRowMatrix(2, 8) = 1

                .TextMatrix(1, 1) = "Cash Balance"
                .TextMatrix(1, 2) = "NET Cost"
                .TextMatrix(1, 3) = "NET P/L"
                .TextMatrix(1, 4) = "NET Cash"
                ' Column 5 of row 1 is left blank because its captions sit in the two rows below.
                .TextMatrix(1, 5) = ""
                .TextMatrix(1, 6) = "NET IM"
                .TextMatrix(1, 7) = "NET MM"
                .TextMatrix(1, 8) = "NET CM"
                .TextMatrix(2, 5) = "Futures"
                .TextMatrix(3, 5) = "Options"

                ' Header styling covers all of row 1 but only column 5 of rows 2 and 3;
                ' SetHeaderBgColor and SetFontHeaderColor repeat exactly this pattern.
                For i As Integer = 1 To 3

                    If (i = 1) Then
                        For j As Integer = 1 To 8
                            .FontBoldMatrix(i, j) = True
                            .BackColorMatrix(i, j) = m_HeaderBgColor
                            .ForeColorMatrix(i, j) = m_FontHeaderColor
                        Next
                    ElseIf (i = 2) Then
                        .FontBoldMatrix(i, 5) = True
                        .BackColorMatrix(i, 5) = m_HeaderBgColor
                        .ForeColorMatrix(i, 5) = m_FontHeaderColor
                    ElseIf (i = 3) Then
                        .FontBoldMatrix(i, 5) = True
                        .BackColorMatrix(i, 5) = m_HeaderBgColor
                        .ForeColorMatrix(i, 5) = m_FontHeaderColor
                    End If

                Next

            End With

        Catch Exp As Exception
            ' The error is reported with the declaring type and method signature and then
            ' swallowed, so a failure partway through leaves the grid partly built and no
            ' exception reaches the caller.
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, Exp)
        End Try
    End Sub
#End Region

#Region "Private sub-routine for Draw Grid Main"
    ''' <summary>
    ''' Lays out the main positions grid: one header row, m_Row data rows and a Total row, placed
    ''' directly beneath the panel that holds the head grid.
    ''' </summary>
    Private Sub DrawGridMain()
        Try
            ' The panel is sized to three head rows, matching the three rows DrawGridHead adds;
            ' with a RowHeight of 20 it becomes 60 high, and the main grid's TopPos is set to that
            ' height so it starts just below.
            Me.Panel1.Height = Me.oGridHead.RowHeight * 3

            Me.oGridMain.TopPos = Me.Panel1.Height

            GetDC()

            With oGridMain

                ' Widths use the same SizeCol and PictureBox2 as the head grid, so both grids get
                ' identical column widths.
                .AddColumn("Symbol", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("L/S", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Date", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Price", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Contract", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Last", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Net", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("P/L", CSng(Math.Round(SizeCol * PictureBox2.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .ColumnHeaderVisible = False
                .Border = True

                .AddItem("")

                .TextMatrix(1, 1) = "Symbol"
                .TextMatrix(1, 2) = "L/S"
                .TextMatrix(1, 3) = "Date"
                .TextMatrix(1, 4) = "Price"
                .TextMatrix(1, 5) = "Contract"
                .TextMatrix(1, 6) = "Last"
                .TextMatrix(1, 7) = "NET"
                .TextMatrix(1, 8) = "P/L"

                For icol As Integer = 1 To 8
                    .FontBoldMatrix(1, icol) = True
                    .BackColorMatrix(1, icol) = m_HeaderBgColor
                    .ForeColorMatrix(1, icol) = m_FontHeaderColor
                Next

                ' Each pass adds one row before formatting row i, because after the header there
                ' are i-1 rows and AddItem makes row i exist. The loop runs m_Row+1 times: with
                ' m_Row 10 it creates rows 2 to 12, rows 2 to 11 for data and row 12 for the
                ' total. With m_Row 0 only the Total row is added.
                For i As Integer = 2 To m_Row + 2
                    .AddItem("")
                    .TextAlignMatrix(i, 1) = TextAlign.Left
                    .TextAlignMatrix(i, 2) = TextAlign.Center
                    .TextAlignMatrix(i, 3) = TextAlign.Right
                    .TextAlignMatrix(i, 4) = TextAlign.Right
                    .TextAlignMatrix(i, 5) = TextAlign.Right
                    .TextAlignMatrix(i, 6) = TextAlign.Right
                    .TextAlignMatrix(i, 7) = TextAlign.Right
                    .TextAlignMatrix(i, 8) = TextAlign.Right

                    .FormatStringMatrix(i, 1) = ""
                    .FormatStringMatrix(i, 2) = ""
                    .FormatStringMatrix(i, 3) = ""
                    .FormatStringMatrix(i, 4) = ""
                    ' Read as .NET custom numeric formats, Contract shows as a whole number with
                    ' thousand separators, and Net and P/L show with two decimals, so 1234.5
                    ' appears as 1,234.50.
                    .FormatStringMatrix(i, 5) = "#,##0"
                    .FormatStringMatrix(i, 6) = ""
                    .FormatStringMatrix(i, 7) = "#,##0.00"
                    .FormatStringMatrix(i, 8) = "#,##0.00"

                    ' Only columns 2 to 5 get a fixed foreground here; columns 1 and 6 are
                    ' recoloured per row by SetCeilingColor and SetFloorColor.
                    .ForeColorMatrix(i, 2) = m_NormalColor
                    .ForeColorMatrix(i, 3) = m_DateTimeColor
                    .ForeColorMatrix(i, 4) = m_NormalColor
                    .ForeColorMatrix(i, 5) = m_VolumeColor
                Next

                ' The last row added, index m_Row+2, is the Total row; the merge value on its
                ' first cell differs per grid: 3 here, 5 in the offset grid and 4 in the
                ' average-cost grid.
                .MergeColumnMatrix(m_Row + 2, 1) = 3

                For iCol2 As Integer = 1 To 8
                    ' Columns 1 to 4 and 6 of the Total row are painted grey; columns 5, 7 and 8
                    ' keep their background.
                    If iCol2 = 1 Or iCol2 = 2 Or iCol2 = 3 Or iCol2 = 4 Or iCol2 = 6 Then
                        .BackColorMatrix(m_Row + 2, iCol2) = System.Drawing.ColorTranslator.FromHtml("#999999")
                    End If
                Next

                .FontBoldMatrix(m_Row + 2, 1) = True
                .ForeColorMatrix(m_Row + 2, 1) = Color.Blue
                .TextAlignMatrix(m_Row + 2, 1) = TextAlign.Center

                .TextMatrix(m_Row + 2, 1) = "Total"

            End With
        Catch Exp As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, Exp)
        End Try
    End Sub
#End Region

#Region "Private sub-routine for Draw Grid OffSet"
    ''' <summary>
    ''' Lays out the offset grid with the same header, data and Total row pattern as the main grid,
    ''' but sized from PictureBox3 and with an OffSet Price column. It does not set a panel height
    ''' or TopPos, and it sets no format strings.
    ''' </summary>
    Private Sub DrawGridOffSet()
        Try
            GetDC()

            With oGridOffSet

                ' Widths come from PictureBox3, so they follow that box rather than the head
                ' grid's PictureBox2.
                .AddColumn("Symbol", CSng(Math.Round(SizeCol * PictureBox3.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("L/S", CSng(Math.Round(SizeCol * PictureBox3.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Price", CSng(Math.Round(SizeCol * PictureBox3.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Contract", CSng(Math.Round(SizeCol * PictureBox3.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("OffSet Price", CSng(Math.Round(SizeCol * PictureBox3.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Date", CSng(Math.Round(SizeCol * PictureBox3.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("NET", CSng(Math.Round(SizeCol * PictureBox3.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("P/L", CSng(Math.Round(SizeCol * PictureBox3.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .ColumnHeaderVisible = False
                .Border = True

                .AddItem("")

                .TextMatrix(1, 1) = "Symbol"
                .TextMatrix(1, 2) = "L/S"
                .TextMatrix(1, 3) = "Price"
                .TextMatrix(1, 4) = "Contract"
                .TextMatrix(1, 5) = "OffSet Price"
                .TextMatrix(1, 6) = "Date"
                .TextMatrix(1, 7) = "NET"
                .TextMatrix(1, 8) = "P/L"

                For iCol As Integer = 1 To 8
                    .FontBoldMatrix(1, iCol) = True
                    .ForeColorMatrix(1, iCol) = m_FontHeaderColor
                    .BackColorMatrix(1, iCol) = m_HeaderBgColor
                Next

                ' As in DrawGridMain, rows 2 to m_Row+1 hold data and row m_Row+2 is the Total
                ' row, each created just before it is formatted.
                For i As Integer = 2 To m_Row + 2
                    .AddItem("")
                    .TextAlignMatrix(i, 1) = TextAlign.Left
                    .TextAlignMatrix(i, 2) = TextAlign.Center
                    .TextAlignMatrix(i, 3) = TextAlign.Right
                    .TextAlignMatrix(i, 4) = TextAlign.Right
                    .TextAlignMatrix(i, 5) = TextAlign.Right
                    .TextAlignMatrix(i, 6) = TextAlign.Right
                    .TextAlignMatrix(i, 7) = TextAlign.Right
                    .TextAlignMatrix(i, 8) = TextAlign.Right

                    ' Here contract sits in column 4 and date in column 6, so the colour
                    ' assignments are shifted against the main grid; columns 1, 5, 7 and 8 get no
                    ' fixed foreground.
                    .ForeColorMatrix(i, 2) = m_NormalColor
                    .ForeColorMatrix(i, 3) = m_NormalColor
                    .ForeColorMatrix(i, 4) = m_VolumeColor
                    .ForeColorMatrix(i, 6) = m_DateTimeColor
                Next

                .MergeColumnMatrix(m_Row + 2, 1) = 5

                ' Grey goes to columns 1 to 4 and 6 of the Total row, the same set as in the main
                ' grid.
                For iCol2 As Integer = 1 To 8
                    If iCol2 = 1 Or iCol2 = 2 Or iCol2 = 3 Or iCol2 = 4 Or iCol2 = 6 Then
                        .BackColorMatrix(m_Row + 2, iCol2) = System.Drawing.ColorTranslator.FromHtml("#999999")
                    End If
                Next


                .FontBoldMatrix(m_Row + 2, 1) = True
                .ForeColorMatrix(m_Row + 2, 1) = Color.Blue
                .TextAlignMatrix(m_Row + 2, 1) = TextAlign.Center

                .TextMatrix(m_Row + 2, 1) = "Total"

            End With
        Catch Exp As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, Exp)
        End Try
    End Sub
#End Region

#Region "Private sub-routine for Draw Grid Average Cost"
    ''' <summary>
    ''' Lays out the average-cost grid with two header rows: row 1 groups Long, Short and Unrealize
    ''' over pairs of columns, and row 2 names each column. Data rows run from 3 to m_Row+2, and the
    ''' Total row is m_Row+3.
    ''' </summary>
    Private Sub DrawGridAvgCost()
        Try

            GetDC()

            With oGridAvgCost

                ' Symbol and the last three columns use SizeCol, both Contract columns use
                ' SizeCol1 and both average-cost columns use SizeCol2, all as percentages of
                ' PictureBox4's width.
                .AddColumn("Symbol", CSng(Math.Round(SizeCol * PictureBox4.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Contract", CSng(Math.Round(SizeCol1 * PictureBox4.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Avg. Cost ", CSng(Math.Round(SizeCol2 * PictureBox4.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Contract", CSng(Math.Round(SizeCol1 * PictureBox4.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Avg. Cost", CSng(Math.Round(SizeCol2 * PictureBox4.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("Cost", CSng(Math.Round(SizeCol * PictureBox4.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("P/L", CSng(Math.Round(SizeCol * PictureBox4.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .AddColumn("%P/L", CSng(Math.Round(SizeCol * PictureBox4.Width / 100)), Color.White, Color.Blue, TextAlign.Center)
                .ColumnHeaderVisible = False
                .Border = True

                ' Both header rows are added before any of their cells are written.
                .AddItem("")
                .AddItem("")

                ' Columns 2, 4 and 6 of row 1 get a merge value of 1, and their right-hand
                ' neighbours 3, 5 and 7 receive no text, so each group label stands alone over its
                ' pair.
                .MergeColumnMatrix(1, 2) = 1
                .MergeColumnMatrix(1, 4) = 1
                .MergeColumnMatrix(1, 6) = 1

                ' Only this header cell has its alignment set explicitly; the other header cells
                ' keep the alignment given to AddColumn.
                .TextAlignMatrix(1, 1) = TextAlign.Center
                .TextMatrix(1, 1) = "Status"
                .TextMatrix(1, 2) = "Long"
                .TextMatrix(1, 4) = "Short"
                .TextMatrix(1, 6) = "Unrealize"
                .TextMatrix(1, 8) = "%"

                .TextMatrix(2, 1) = "Symbol"
                .TextMatrix(2, 2) = "Contract"
                .TextMatrix(2, 3) = "Avg. Cost Price"
                .TextMatrix(2, 4) = "Contract"
                .TextMatrix(2, 5) = "Avg. Cost Price"
                .TextMatrix(2, 6) = "Cost"
                .TextMatrix(2, 7) = "P/L"
                .TextMatrix(2, 8) = "P/L"

                ' Both header rows are fully styled, matching the 2-by-8 block that
                ' SetHeaderBgColor and SetFontHeaderColor repaint.
                For irow As Integer = 1 To 2
                    For icol As Integer = 1 To 8
                        .FontBoldMatrix(irow, icol) = True
                        .ForeColorMatrix(irow, icol) = m_FontHeaderColor
                        .BackColorMatrix(irow, icol) = m_HeaderBgColor
                    Next
                Next

                ' The loop starts at 3 because two header rows precede the data; with m_Row 10 it
                ' adds rows 3 to 13, the last being the Total row.
                For i As Integer = 3 To m_Row + 3
                    .AddItem("")
                    .TextAlignMatrix(i, 1) = TextAlign.Left
                    .TextAlignMatrix(i, 2) = TextAlign.Center
                    .TextAlignMatrix(i, 3) = TextAlign.Right
                    .TextAlignMatrix(i, 4) = TextAlign.Right
                    .TextAlignMatrix(i, 5) = TextAlign.Right
                    .TextAlignMatrix(i, 6) = TextAlign.Right
                    .TextAlignMatrix(i, 7) = TextAlign.Right
                    .TextAlignMatrix(i, 8) = TextAlign.Right

                    ' The long and short pairs share colours: contract counts in m_VolumeColor and
                    ' average costs in m_ValueColor.
                    .ForeColorMatrix(i, 2) = m_VolumeColor
                    .ForeColorMatrix(i, 3) = m_ValueColor

                    .ForeColorMatrix(i, 4) = m_VolumeColor
                    .ForeColorMatrix(i, 5) = m_ValueColor
                Next

                ' The Total row gets a merge value of 4, and grey is applied to columns 1 to 5 and
                ' 8, leaving Cost and P/L in columns 6 and 7 on their own background.
                .MergeColumnMatrix(m_Row + 3, 1) = 4

                For iCol4 As Integer = 1 To 8
                    If iCol4 = 1 Or iCol4 = 2 Or iCol4 = 3 Or iCol4 = 4 Or iCol4 = 5 Or iCol4 = 8 Then
                        .BackColorMatrix(m_Row + 3, iCol4) = System.Drawing.ColorTranslator.FromHtml("#999999")
                    End If
                Next

                .FontBoldMatrix(m_Row + 3, 1) = True
                .ForeColorMatrix(m_Row + 3, 1) = Color.Blue
                .TextAlignMatrix(m_Row + 3, 1) = TextAlign.Center

                .TextMatrix(m_Row + 3, 1) = "Total"

            End With
        Catch Exp As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, Exp)
        End Try
    End Sub
#End Region

#Region "Private sub-routine for Set Color for Grid Head"
    ''' <summary>
    ''' Reapplies m_HeaderBgColor to every header cell the four Draw routines styled, so it relies
    ''' on those grids already being drawn. One Try covers all four grids, so if any access throws,
    ''' the remaining grids are not repainted in that call.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Try
            ' This is the same pattern as DrawGridHead: all of row 1, then only column 5 of rows 2
            ' and 3.
            For i As Integer = 1 To 3

                If (i = 1) Then
                    For j As Integer = 1 To 8
                        oGridHead.BackColorMatrix(i, j) = m_HeaderBgColor
                    Next
                ElseIf (i = 2) Then
                    oGridHead.BackColorMatrix(i, 5) = m_HeaderBgColor
                ElseIf (i = 3) Then
                    oGridHead.BackColorMatrix(i, 5) = m_HeaderBgColor
                End If

            Next

            For iCol As Integer = 1 To 8
                oGridMain.BackColorMatrix(1, iCol) = m_HeaderBgColor
            Next

            For iCol4 As Integer = 1 To 8
                oGridOffSet.BackColorMatrix(1, iCol4) = m_HeaderBgColor
            Next

            ' The average-cost grid has two header rows, so both are repainted.
            For irow As Integer = 1 To 2
                For icol As Integer = 1 To 8
                    oGridAvgCost.BackColorMatrix(irow, icol) = m_HeaderBgColor
                Next
            Next

        Catch Exp As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, Exp)
        End Try
    End Sub
#End Region

#Region "Private sub-routine for Set Color for Font in Grid Head"
    ''' <summary>
    ''' Does the same job as SetHeaderBgColor for the foreground, repainting the same cells with
    ''' m_FontHeaderColor; the same drawing order and single-Try behaviour apply.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Try
            For i As Integer = 1 To 3

                If (i = 1) Then
                    For j As Integer = 1 To 8
                        oGridHead.ForeColorMatrix(i, j) = m_FontHeaderColor
                    Next
                ElseIf (i = 2) Then
                    oGridHead.ForeColorMatrix(i, 5) = m_FontHeaderColor
                ElseIf (i = 3) Then
                    oGridHead.ForeColorMatrix(i, 5) = m_FontHeaderColor
                End If

            Next

            For iCol As Integer = 1 To 8
                oGridMain.ForeColorMatrix(1, iCol) = m_FontHeaderColor
            Next

            For iCol4 As Integer = 1 To 8
                oGridOffSet.ForeColorMatrix(1, iCol4) = m_FontHeaderColor
            Next

            For irow As Integer = 1 To 2
                For icol As Integer = 1 To 8
                    oGridAvgCost.ForeColorMatrix(irow, icol) = m_FontHeaderColor
                Next
            Next
        Catch Exp As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, Exp)
        End Try
    End Sub
#End Region

#Region "Private sub-routine for Set Ceiling Color"
    ''' <summary>
    ''' Tints the symbol and last-price cells of each main-grid row whose last price equals its
    ''' ceiling, using each item's own Row as the grid row index.
    ''' </summary>
    Private Sub SetCeilingColor()
        Try
            For Each oMain As clsMain In oPages.ActivePage.ListOfMains.Mains
                ' Items with an empty symbol are skipped and left unnormalised.
                If (oMain.Symbol <> "") Then

                    ' A blank Last, and a Ceiling that is blank or just "$", are replaced by 0 on
                    ' the item itself, so the CDbl calls below get numeric text and the item keeps
                    ' the change after this method returns.
                    If (oMain.Last = "") Then
                        oMain.Last = 0
                    End If

                    If (oMain.Ceiling = "" OrElse oMain.Ceiling = "$") Then
                        oMain.Ceiling = 0
                    End If

                    ' A zero last price is excluded, so unpriced rows, whose Ceiling may also be
                    ' 0, are not tinted. For example, Last 25.50 with Ceiling 25.50 tints columns
                    ' 1 and 6, while Last 25.25 leaves them as they were. Any other non-numeric
                    ' text makes CDbl throw, which ends the loop for the remaining items.
                    If (CDbl(oMain.Last) <> 0 AndAlso CDbl(oMain.Last) = CDbl(oMain.Ceiling)) Then
                        oGridMain.ForeColorMatrix(oMain.Row, 1) = m_CeilingColor
                        oGridMain.ForeColorMatrix(oMain.Row, 6) = m_CeilingColor
                    End If
                End If
            Next

        Catch Exp As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, Exp)
        End Try
    End Sub
#End Region

#Region "Private sub-routine for Set Floor Color"
    ''' <summary>
    ''' Applies SetCeilingColor's logic to Floor and m_FloorColor and writes the same two cells, so
    ''' when a row matches both limits, the colour from whichever routine runs last remains.
    ''' </summary>
    Private Sub SetFloorColor()
        Try
            For Each oMain As clsMain In oPages.ActivePage.ListOfMains.Mains
                If (oMain.Symbol <> "") Then
                    If (oMain.Last = "") Then
                        oMain.Last = 0
                    End If

                    ' Floor gets the same blank and "$" normalisation as Ceiling, written back to
                    ' the item.
                    If (oMain.Floor = "" OrElse oMain.Floor = "$") Then
                        oMain.Floor = 0
                    End If

                    ' As with the ceiling check, a zero last price never matches, and a CDbl
                    ' failure stops the walk for the remaining items.
                    If (CDbl(oMain.Last) <> 0 AndAlso CDbl(oMain.Last) = CDbl(oMain.Floor)) Then
                        oGridMain.ForeColorMatrix(oMain.Row, 1) = m_FloorColor
                        oGridMain.ForeColorMatrix(oMain.Row, 6) = m_FloorColor
                    End If
                End If
            Next

        Catch Exp As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, Exp)
        End Try
    End Sub
#End Region

End Class
