' Applies the control's display settings (colours, font name and size, background, highlight) to
' the four grid objects (oGridHead, oGridMain, oGridOffSet, oGridAvgCost) and the picture boxes,
' and creates those grids in the constructor. The colouring methods read the active page of oPages
' and the grids' own cell text, so the constructor must have built oPages and the grids before any
' Set method runs. SetFontColor also writes 0 into blank price, change and P/L fields of the
' page's main and offset items before comparing them. Several Set methods colour the same cells,
' so the order they are called in decides the final colour. Every method here catches any
' exception and passes it to DetectErrorMsg with the declaring type and method signature.
Imports System.Globalization
Imports System.Threading
Imports System.Reflection
Imports clsGridList.clsGridList
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebService.wsRef
Imports System.Math
Imports System.Drawing
Imports System.Drawing.Color
Imports System.ComponentModel

Partial Public Class wcPortfolioTFEX
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Plain field, unlike WebServices and LoadWebService below, so no Handles clause can attach to
    ''' this instance's events.
    ''' </summary>
    Private WebServicesDefault As New Service
    Public FlagGetWs As Boolean = True
    ''' <summary>
    ''' VB array bounds are inclusive, so each of these arrays has 8 slots, indexes 0 to 7.
    ''' </summary>
    Private arrTextColumnGrid(7) As String
    Private arrTextColumnAvg(7) As String

    Private arrMinWidthColumnGrid(7) As Long
    Private arrMinWidthColumnAvg(7) As Long

    Public oSetting As New clsCommissionCollection
    Dim FlagLoadDefault As Boolean = True
    ReadOnly oMsg As New TorneRel.Libraries.BroadcastMsg.Message
    Public strConfigPath As String = ""

    Private m_URL As String = ""
    Private m_KeyAuth As String = "YOUR_KEY_AUTH"
    ''' <summary>
    ''' ColorTranslator.FromHtml parses the HTML hex form; SetNormalColor uses this colour for fixed
    ''' value columns.
    ''' </summary>
    Private m_NormalColor As Color = ColorTranslator.FromHtml("#FFFF00")
    Private m_UpColor As Color = Color.GreenYellow
    Private m_DownColor As Color = Color.Red
    Private m_NoChgColor As Color = Color.Yellow
    Private m_AutoComplete As Boolean = True
    ''' <summary>
    ''' Used by SetHighLightColor for offset rows, and checked in SetBgColor so that a highlighted
    ''' cell keeps its background.
    ''' </summary>
    Private m_HighLightColor As Color = Color.Gray
    ''' <summary>
    ''' Both font defaults are pushed to all four grids by SetFontName and SetFontSize, and also
    ''' build the cash-balance text box font.
    ''' </summary>
    Private m_FontName As String = "Arial"
    Private m_FontSize As Integer = 10
    Private m_Flash As Boolean = True
    ''' <summary>
    ''' Holds the font last given to TextBox_CashBalance so that it can be disposed when a new one
    ''' replaces it.
    ''' </summary>
    Private m_CashBalanceFont As Font

    ''' <summary>
    ''' Sets foreground colours that depend on values, mostly through GetCompareColor with a
    ''' baseline of 0 or a reference price as the first argument.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            ' Maps a contract symbol to the Last of its first non-offset main row, for the
            ' average-cost price comparisons further down.
            Dim dicLast As New Dictionary(Of String, Double)

            ' Head cell (2, 2) always takes the down colour, whatever its value.
            oGridHead.ForeColorMatrix(2, 2) = m_DownColor
            oGridHead.ForeColorMatrix(2, 3) = GetCompareColor(0, oPages.ActivePage.NETPL)
            ' The cash cell compares CashBalance with NETCash only when its text is numeric;
            ' otherwise both arguments are 0.
            If IsNumeric(oGridHead.TextMatrix(2, 4)) Then
                oGridHead.ForeColorMatrix(2, 4) = GetCompareColor(oPages.ActivePage.CashBalance, oPages.ActivePage.NETCash)
            Else
                oGridHead.ForeColorMatrix(2, 4) = GetCompareColor(0, 0)
            End If

            oGridHead.ForeColorMatrix(2, 8) = m_DownColor

            For Each oMain As clsMain In oPages.ActivePage.ListOfMains.Mains
                If oMain.Symbol <> "" Then
                    ' Blank strings become 0 so the CDbl calls below cannot throw on "", which
                    ' would jump to the Catch and skip all later colouring; the 0 is written back
                    ' into the item itself.
                    If oMain.Last = "" Then
                        oMain.Last = 0
                    End If
                    If oMain.Chg = "" Then
                        oMain.Chg = 0
                    End If
                    If oMain.PL = "" Then
                        oMain.PL = 0
                    End If
                    ' A bare "$" is treated the same as a blank ceiling or floor.
                    If oMain.Ceiling = "" OrElse oMain.Ceiling = "$" Then
                        oMain.Ceiling = 0
                    End If
                    If oMain.Floor = "" OrElse oMain.Floor = "$" Then
                        oMain.Floor = 0
                    End If

                    ' Ceiling is tested before floor, so when both are the same the ceiling colour
                    ' wins. A Last of 0 (no trade yet) never takes the ceiling or floor colour.
                    If CDbl(oMain.Last) <> 0 AndAlso CDbl(oMain.Last) = CDbl(oMain.Ceiling) Then
                        oGridMain.ForeColorMatrix(oMain.Row, 1) = m_CeilingColor
                        oGridMain.ForeColorMatrix(oMain.Row, 6) = m_CeilingColor
                    ElseIf CDbl(oMain.Last) <> 0 AndAlso CDbl(oMain.Last) = CDbl(oMain.Floor) Then
                        oGridMain.ForeColorMatrix(oMain.Row, 1) = m_FloorColor
                        oGridMain.ForeColorMatrix(oMain.Row, 6) = m_FloorColor
                    Else
                        ' For example, a Chg of -0.5 colours columns 1 and 6 by GetCompareColor(0,
                        ' -0.5).
                        oGridMain.ForeColorMatrix(oMain.Row, 1) = GetCompareColor(0, oMain.Chg)
                        oGridMain.ForeColorMatrix(oMain.Row, 6) = GetCompareColor(0, oMain.Chg)
                    End If
                    ' Both P/L columns 7 and 8 take the colour from comparing PL with 0.
                    oGridMain.ForeColorMatrix(oMain.Row, 7) = GetCompareColor(0, oMain.PL)
                    oGridMain.ForeColorMatrix(oMain.Row, 8) = GetCompareColor(0, oMain.PL)
                End If
            Next
            ' The row at m_Row + 2 is coloured from the page's SumPLMain instead of from a single
            ' item.
            oGridMain.ForeColorMatrix(m_Row + 2, 7) = GetCompareColor(0, oPages.ActivePage.SumPLMain)
            oGridMain.ForeColorMatrix(m_Row + 2, 8) = GetCompareColor(0, oPages.ActivePage.SumPLMain)


            ' Offset rows get the same blank-to-0 handling; Price is defaulted even though none of
            ' the comparisons here use it.
            For Each oOffSet As clsOffSet In oPages.ActivePage.ListOfOffSets.OffSet
                If oOffSet.Symbol <> "" Then
                    If oOffSet.Chg = "" Then
                        oOffSet.Chg = 0
                    End If
                    If oOffSet.PL = "" Then
                        oOffSet.PL = 0
                    End If
                    If oOffSet.Price = "" Then
                        oOffSet.Price = 0
                    End If
                    If oOffSet.OffSetPrice = "" Then
                        oOffSet.OffSetPrice = 0
                    End If


                    oGridOffSet.ForeColorMatrix(oOffSet.Row, 1) = GetCompareColor(0, oOffSet.Chg)
                    ' Column 5 compares the offset price with the main leg's LastMain, not with 0.
                    oGridOffSet.ForeColorMatrix(oOffSet.Row, 5) = GetCompareColor(oOffSet.LastMain, oOffSet.OffSetPrice)
                    oGridOffSet.ForeColorMatrix(oOffSet.Row, 7) = GetCompareColor(0, oOffSet.PL)
                    oGridOffSet.ForeColorMatrix(oOffSet.Row, 8) = GetCompareColor(0, oOffSet.PL)

                End If
            Next
            ' Uses the same m_Row + 2 row index as the main grid's total row.
            oGridOffSet.ForeColorMatrix(m_Row + 2, 7) = GetCompareColor(0, oPages.ActivePage.SumPLOffSet)
            oGridOffSet.ForeColorMatrix(m_Row + 2, 8) = GetCompareColor(0, oPages.ActivePage.SumPLOffSet)

            Dim C As Integer
            Dim StrContract As String = ""
            Dim DataChg As Double = 0

            ' Contract C is coloured in average-cost row C + 3, so C = 0 lands on row 3, the first
            ' row the next loop scans.
            For C = 0 To oPages.ActivePage.InitGroup.Count - 1
                StrContract = CStr(oPages.ActivePage.InitGroup.Item(C))
                DataChg = 0
                For Each oMain As clsMain In oPages.ActivePage.ListOfMains.Mains
                    If oMain.Symbol <> "" Then
                        If oMain.Symbol = StrContract Then
                            ' Only rows with StatusOffSet False count. If several rows match,
                            ' DataChg ends with the last one's Chg, while dicLast keeps the first
                            ' one's Last.
                            If oMain.StatusOffSet = False Then
                                If oMain.Chg = "" Then
                                    oMain.Chg = 0
                                End If
                                ' DataChg is reset for each contract. If no main row matches
                                ' this contract, it stays 0.
                                DataChg = oMain.Chg
                                If oMain.Last = "" Then
                                    oMain.Last = 0
                                End If
                                If dicLast.ContainsKey(StrContract) = False Then
                                    dicLast.Add(StrContract, oMain.Last)
                                End If
                            End If
                        End If
                    End If
                Next
                oGridAvgCost.ForeColorMatrix(C + 3, 1) = GetCompareColor(0, DataChg)

            Next
            Dim j As Integer

            ' Rows from 3 to Rows - 1 are scanned; a row with a blank symbol in column 1 is
            ' skipped entirely.
            For j = 3 To oGridAvgCost.Rows - 1
                If oGridAvgCost.TextMatrix(j, 1) <> "" Then
                    ' Columns 3 and 5 compare the contract's Last from dicLast against the cell's
                    ' own text.
                    If oGridAvgCost.TextMatrix(j, 3) <> "" AndAlso dicLast.ContainsKey(oGridAvgCost.TextMatrix(j, 1)) Then
                        ' A symbol in average-cost column 1 that is not a key in dicLast has its
                        ' price cells left uncoloured, and later rows are still processed.
                        oGridAvgCost.ForeColorMatrix(j, 3) = GetCompareColor(dicLast(oGridAvgCost.TextMatrix(j, 1)), oGridAvgCost.TextMatrix(j, 3))
                    End If

                    If oGridAvgCost.TextMatrix(j, 5) <> "" AndAlso dicLast.ContainsKey(oGridAvgCost.TextMatrix(j, 1)) Then
                        oGridAvgCost.ForeColorMatrix(j, 5) = GetCompareColor(dicLast(oGridAvgCost.TextMatrix(j, 1)), oGridAvgCost.TextMatrix(j, 5))
                    End If

                    ' Column 6 always takes the down colour; columns 7 and 8 are compared with 0
                    ' only when they are not blank.
                    oGridAvgCost.ForeColorMatrix(j, 6) = m_DownColor
                    If oGridAvgCost.TextMatrix(j, 7) <> "" Then
                        oGridAvgCost.ForeColorMatrix(j, 7) = GetCompareColor(0, oGridAvgCost.TextMatrix(j, 7))
                    End If
                    If oGridAvgCost.TextMatrix(j, 8) <> "" Then
                        oGridAvgCost.ForeColorMatrix(j, 8) = GetCompareColor(0, oGridAvgCost.TextMatrix(j, 8))
                    End If
                End If
            Next
            'CB
            oGridAvgCost.ForeColorMatrix(oGridAvgCost.Rows, 6) = m_DownColor

            ' The row at index Rows, outside the loop above, is coloured separately in columns 6
            ' and 7.
            If oGridAvgCost.TextMatrix(oGridAvgCost.Rows, 7) <> "" Then
                oGridAvgCost.ForeColorMatrix(oGridAvgCost.Rows, 7) = GetCompareColor(0, oGridAvgCost.TextMatrix(oGridAvgCost.Rows, 7))
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Highlights every main row whose StatusOffSet is True; these are the same rows that
    ''' SetFontColor leaves out of dicLast.
    ''' </summary>
    Private Sub SetHighLightColor()
        Try
            For Each oMain As clsMain In oPages.ActivePage.ListOfMains.Mains
                If oMain.StatusOffSet Then
                    HighlightRowOffSet(oMain.Row, m_HighLightColor)
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    Private Sub SetValueColor()
        Try

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Main rows 2 to m_Row + 2 include the total row. Offset rows start at 2 and average-cost rows
    ''' at 3, matching the ranges in SetFontColor.
    ''' </summary>
    Private Sub SetNormalColor()
        Try
            oGridHead.ForeColorMatrix(2, 1) = m_NormalColor
            oGridHead.ForeColorMatrix(2, 6) = m_NormalColor
            oGridHead.ForeColorMatrix(2, 7) = m_NormalColor
            oGridHead.ForeColorMatrix(3, 6) = m_NormalColor
            oGridHead.ForeColorMatrix(3, 7) = m_NormalColor

            Dim j As Integer
            For j = 2 To m_Row + 2
                oGridMain.ForeColorMatrix(j, 2) = m_NormalColor
                oGridMain.ForeColorMatrix(j, 4) = m_NormalColor
                ' SetVolumeColor also colours main column 5 and offset column 4, so whichever of
                ' the two methods runs later decides those cells.
                oGridMain.ForeColorMatrix(j, 5) = m_NormalColor
            Next

            For j = 2 To oGridOffSet.Rows - 1
                oGridOffSet.ForeColorMatrix(j, 2) = m_NormalColor
                oGridOffSet.ForeColorMatrix(j, 3) = m_NormalColor
                oGridOffSet.ForeColorMatrix(j, 4) = m_NormalColor
            Next

            For j = 3 To oGridAvgCost.Rows - 1
                oGridAvgCost.ForeColorMatrix(j, 2) = m_NormalColor
                oGridAvgCost.ForeColorMatrix(j, 4) = m_NormalColor
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Date/time sits in main column 3 and offset column 6; main rows run through the m_Row + 2
    ''' total row.
    ''' </summary>
    Private Sub SetDateTimeColor()
        Try
            Dim j As Integer
            For j = 2 To m_Row + 2
                oGridMain.ForeColorMatrix(j, 3) = m_DateTimeColor
            Next

            For j = 2 To oGridOffSet.Rows - 1
                oGridOffSet.ForeColorMatrix(j, 6) = m_DateTimeColor
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    Private Sub SetVolumeColor()
        Try
            Dim j As Integer
            ' With the extra assignment below, this covers rows 2 to m_Row + 2, the same range as
            ' SetNormalColor.
            For j = 2 To m_Row + 1
                oGridMain.ForeColorMatrix(j, 5) = m_VolumeColor
            Next
            oGridMain.ForeColorMatrix(m_Row + 2, 5) = m_VolumeColor
            For j = 2 To oGridOffSet.Rows - 1
                oGridOffSet.ForeColorMatrix(j, 4) = m_VolumeColor
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    Private Sub SetFontSize()
        Try
            oGridHead.FontSize = m_FontSize
            oGridMain.FontSize = m_FontSize
            oGridOffSet.FontSize = m_FontSize
            oGridAvgCost.FontSize = m_FontSize
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    Private Sub SetFontName()
        Try
            oGridHead.FontName = m_FontName
            oGridMain.FontName = m_FontName
            oGridOffSet.FontName = m_FontName
            oGridAvgCost.FontName = m_FontName
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Besides the control and grid backgrounds, only column 6 of main rows that have both a symbol
    ''' and column-6 text gets a cell background.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            Me.BackColor = m_BgColor
            oGridHead.BackColor = m_BgColor
            PictureBox1.BackColor = m_BgColor
            oGridMain.BackColor = m_BgColor
            Dim j As Integer
            For j = 2 To oGridMain.Rows - 1
                If oGridMain.TextMatrix(j, 1) <> "" Then
                    If oGridMain.TextMatrix(j, 6) <> "" Then
                        ' Cells already set to the highlight colour keep it, so running this after
                        ' SetHighLightColor does not erase the offset highlight.
                        If oGridMain.BackColorMatrix(j, 6) <> m_HighLightColor Then
                            oGridMain.BackColorMatrix(j, 6) = m_BgColor
                        End If
                    End If
                End If
            Next

            PictureBox2.BackColor = m_BgColor
            oGridOffSet.BackColor = m_BgColor
            PictureBox3.BackColor = m_BgColor
            oGridAvgCost.BackColor = m_BgColor
            PictureBox4.BackColor = m_BgColor
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub


    ''' <summary>
    ''' InitializeComponent runs first so the designer controls exist; the grids and page list are
    ''' created before anything can use them.
    ''' </summary>
    Public Sub New()
        Try

            Me.InitializeComponent()
            oPages = New ListOfPage
            oGridHead = New clsGridList.clsGridList
            oGridMain = New clsGridList.clsGridList
            oGridOffSet = New clsGridList.clsGridList
            oGridAvgCost = New clsGridList.clsGridList

            ' Stores this instance in a module-level reference so code outside the control can
            ' reach it.
            mdlFunction.frmMainAppRef = Me
            ' Only the constructing thread is set to en-GB, which fixes how CDbl and IsNumeric in
            ' this class parse numbers on that thread.
            Thread.CurrentThread.CurrentCulture = New CultureInfo("en-GB")
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub
    ''' <summary>
    ''' Places TextBox_CashBalance over head cell (_row, 1), two grid rows tall and one column wide,
    ''' only when that cell has text.
    ''' </summary>
    Private Sub ShowTextBox_CashBalance(ByVal _row As Integer)
        Try
            If oGridHead.TextMatrix(_row, 1) <> "" Then
                Dim nLeft As Long = 0
                Dim nTop As Long = 0
                nLeft = oGridHead.GetCellLeft(_row, 1)
                nTop = oGridHead.GetCellTop(_row, 1)
                ' A new Font is built on each call; the old one is disposed only after the text
                ' box holds the new one, so the box never refers to a disposed font.
                Dim oFont As New Font(m_FontName, m_FontSize)
                TextBox_CashBalance.Left = nLeft
                TextBox_CashBalance.Top = nTop
                TextBox_CashBalance.Visible = True
                TextBox_CashBalance.Focus()
                TextBox_CashBalance.Width = oGridHead.ColumnWidth(1)
                TextBox_CashBalance.Height = oGridHead.RowHeight * 2
                TextBox_CashBalance.Font = oFont
                If m_CashBalanceFont IsNot Nothing Then m_CashBalanceFont.Dispose()
                m_CashBalanceFont = oFont

                Dim First As String = ""
                First = oGridHead.TextMatrix(_row, 1)
                If First = "" Then
                    TextBox_CashBalance.Text = ""
                Else
                    TextBox_CashBalance.Text = First
                    TextBox_CashBalance.SelectionLength = Len(TextBox_CashBalance.Text)
                End If

            End If


        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " & MethodBase.GetCurrentMethod().ToString(), ex)
        End Try
    End Sub
#Region "Grid"
#End Region

#Region "WebService"
    ''' <summary>
    ''' WithEvents lets handlers attach with Handles; separate instances keep the events of the two
    ''' kinds of call apart.
    ''' </summary>
    Private WithEvents WebServices As New Service
    Private WithEvents LoadWebService As New Service
#End Region
#Region "Controls"
    ''' <summary>
    ''' The settings form is created together with the control, and WithEvents lets handlers attach
    ''' to its events.
    ''' </summary>
    Public WithEvents ofrmSetting As New frmSetting
#End Region


#Region "Manual"
    Private FlagLS As Boolean = True

#End Region
End Class
