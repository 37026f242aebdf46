' Lays out and colors the rows of a stock price grid (oGridList) and supplies the per-cell
' comparison logic that decides its text and colors. DrawRow adds one grid row for each symbol on
' the active page of oPages and fixes the text alignment of every known column in that row.
' SetFontHeaderColor and SetHeaderBgColor paint header row 0 from the m_ color fields. The three
' Refresh methods write one cell only when its value actually changes and then start Timer1. The
' compare functions turn pairs of numeric strings into up, down or no-change colors, or swap a
' zero price for a display wording looked up in the dictionaries.
Imports TorneRel.Libraries.WebService

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl

#Region "Colors"
#End Region

    ''' <summary>
    ''' Builds the data rows for the active page. Nothing is added when no page is active, so
    ''' callers may invoke it before any page exists.
    ''' </summary>
    Private Sub DrawRow()
        ' Any exception is reported through SendErrorMsg and not rethrown. Rows already added
        ' before the failure stay in the grid.
        Try
            If oPages.ActivePage Is Nothing Then
                Exit Sub
            End If

            ' One pass per symbol, counting from 1. The counter is used as the row index in every
            ' TextAlignMatrix call below, so symbol n's alignments land on row n, and header row 0
            ' is left to the header methods. With 3 symbols the grid gains three rows and rows 1
            ' to 3 are formatted.
            For intCol As Integer = 1 To oPages.ActivePage.Symbols.Count
                With oGridList
                    ' The row is added empty. Cell text is filled in later through TextMatrix, for
                    ' example by RefreshTextMatrix.
                    .AddItem("")
                    ' Alignments are set column by column on the row just added. Numeric-looking
                    ' columns are mostly right-aligned and text columns left-aligned. Column order
                    ' here does not matter, because each call only sets one cell's alignment.
                    .TextAlignMatrix(intCol, 1) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 2) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 3) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 4) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 5) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 6) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 7) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 8) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 9) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 10) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 11) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 12) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 13) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 14) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 15) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 16) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 17) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 18) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' Column 19 is the only centered cell in the first block of 21 columns.
                    ' Columns 1 and 7 to 21, apart from this one, are right-aligned, and 2 to 6
                    ' are left-aligned.
                    .TextAlignMatrix(intCol, 19) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Center
                    .TextAlignMatrix(intCol, 20) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 21) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' CBBO
                    .TextAlignMatrix(intCol, 107) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' Columns 107 to 134 are interleaved with the low-numbered ones under short
                    ' group labels. A maintainer adding a column in one of these groups must add
                    ' its alignment here, or that cell is left with whatever alignment the grid
                    ' already had.
                    .TextAlignMatrix(intCol, 108) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 109) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' SET BBO
                    .TextAlignMatrix(intCol, 110) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 111) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 112) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' WVBO
                    .TextAlignMatrix(intCol, 113) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' MO
                    .TextAlignMatrix(intCol, 22) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' Columns 22 and 23 sit under the MO label, and 24 under LO. The CMO, CLO and
                    ' MP/MWT/ATO/ATC groups that follow use the 121 to 127 range instead.
                    .TextAlignMatrix(intCol, 23) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' LO
                    .TextAlignMatrix(intCol, 24) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' CMO
                    .TextAlignMatrix(intCol, 121) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 122) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' CLO
                    .TextAlignMatrix(intCol, 123) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' MP, MWT, ATO, ATC
                    .TextAlignMatrix(intCol, 124) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 125) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 126) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 127) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right

                    .TextAlignMatrix(intCol, 25) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 26) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 27) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' ACO
                    .TextAlignMatrix(intCol, 114) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 115) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 116) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 117) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 118) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 119) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 120) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right

                    .TextAlignMatrix(intCol, 28) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 29) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 30) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' ACO Bid,Offer,Ask
                    .TextAlignMatrix(intCol, 128) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 129) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    '  Advance , Decline 
                    .TextAlignMatrix(intCol, 130) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' Unchanged
                    .TextAlignMatrix(intCol, 131) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' Index Changed
                    .TextAlignMatrix(intCol, 132) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 133) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    ' Unchanged Index
                    .TextAlignMatrix(intCol, 134) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right

                    ' From column 31 the alignment alternates at first: 31 and 33 are
                    ' left-aligned, while 32 and 34 are right-aligned. Columns 35 to 57 are then
                    ' all left-aligned.
                    .TextAlignMatrix(intCol, 31) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 32) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 33) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 34) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 35) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 36) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 37) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 38) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 39) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 40) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 41) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 42) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 43) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 44) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 45) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 46) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 47) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 48) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 49) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left

                    .TextAlignMatrix(intCol, 50) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 51) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 52) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 53) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 54) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 55) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 56) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 57) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    ' Columns 58, 59 and 61 are right-aligned, 60 is left-aligned and 62 is
                    ' centered. Columns 58 and 59 are assigned Right again just below, which
                    ' leaves them unchanged.
                    .TextAlignMatrix(intCol, 58) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 59) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 60) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Left
                    .TextAlignMatrix(intCol, 61) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 62) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Center

                    ' The rest of the method right-aligns scattered columns between 58 and 105.
                    ' Because each assignment touches only its own cell, the out-of-order indices
                    ' (91 before 90, 95 before 94) have the same effect as sorted ones.
                    .TextAlignMatrix(intCol, 58) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 59) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 64) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 65) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right

                    .TextAlignMatrix(intCol, 69) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 70) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 71) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 72) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 73) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 74) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 75) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 76) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 77) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right

                    .TextAlignMatrix(intCol, 86) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 87) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 88) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 91) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 90) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 92) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 93) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right

                    .TextAlignMatrix(intCol, 95) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 94) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 96) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right

                    .TextAlignMatrix(intCol, 99) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 100) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 101) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 102) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 103) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 104) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right
                    .TextAlignMatrix(intCol, 105) = TorneRel.Libraries.StockGridView.StockGridList.TextAlign.Right

                End With

            Next
        Catch ex As Exception
            ' The method name is passed as the first argument so the receiver can tell which
            ' routine failed.
            RaiseEvent SendErrorMsg("Sub DrawRow ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Paints the header text color on row 0, columns 1 to arrColNames.Length, and also uses it as
    ''' the grid's PolygonColor. With five column names, cells (0,1) to (0,5) are colored and column
    ''' 0 is not touched.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Try
            ' Iterating by arrColNames.Length ties the header width to the column-name array. If
            ' the grid has fewer columns than names, the index error is caught and reported below.
            For intCol As Integer = 1 To arrColNames.Length
                With oGridList
                    .ForeColorMatrix(0, intCol) = m_FontHeaderColor
                End With
            Next
            oGridList.PolygonColor = m_FontHeaderColor
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the background of header cells (0,1) to (0,arrColNames.Length) to m_HeaderBgColor. Like
    ''' the font routine, it skips column 0 and reports failures through SendErrorMsg.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Try
            For intCol As Integer = 1 To arrColNames.Length
                oGridList.BackColorMatrix(0, intCol) = m_HeaderBgColor
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the text to show for a price cell. When the price checks as zero and volume is
    ''' positive, a wording from a lookup dictionary replaces the number. Otherwise strValue is
    ''' returned unchanged. Because And is used, not AndAlso, ChkVal runs even when the volume is
    ''' zero.
    ''' </summary>
    Public Function CompareDisplayWording(ByVal strValue As String, ByVal dblVol As Double, ByVal eSymbolType As enumSymbolType, ByVal strInstrumentClassId As String, ByVal strMarketCodeId As String) As String
        Dim strValue_ As String = ""
        Try
            ' For SetMai symbols the wording depends only on the current market status. For
            ' example, a price of "0" with volume 1500 while CurMarketStatus is a key of
            ' dictDisplayATOATC returns that entry's Wording.
            If eSymbolType = enumSymbolType.SetMai Then

                If ChkVal(strValue) = 0 And dblVol > 0 Then
                    If Not CurMarketStatus = "" Then
                        If dictDisplayATOATC.ContainsKey(CurMarketStatus) Then
                            strValue_ = dictDisplayATOATC(CurMarketStatus).Wording
                        End If
                    End If
                End If

            Else
                ' Other symbol types use a two-step criteria lookup: first by instrument class,
                ' then by market code. The result is a key into dictDisplayMP.
                If ChkVal(strValue) = 0 And dblVol > 0 Then
                    Dim strCriteria As String = ""
                    If Not strInstrumentClassId = "" Then
                        If dictClassId.ContainsKey(strInstrumentClassId) Then
                            strCriteria = dictClassId(strInstrumentClassId)
                        End If
                    End If

                    ' Falls back to the market code only when the class id gave no criteria. This
                    ' happens when the class id is empty or is not a key of dictClassId, so a
                    ' class match always wins over a market match.
                    If strCriteria = "" Then
                        If Not strMarketCodeId = "" Then
                            If dictMarketId.ContainsKey(strMarketCodeId) Then
                                strCriteria = dictMarketId(strMarketCodeId)
                            End If
                        End If
                    End If


                    ' If neither lookup produced criteria, or the criteria has no dictDisplayMP
                    ' entry, strValue_ stays empty and the fallback below applies.
                    If Not strCriteria = "" Then
                        If dictDisplayMP.ContainsKey(strCriteria) Then
                            strValue_ = dictDisplayMP(strCriteria).Wording
                        End If
                    End If
                End If
            End If

            ' An empty result, including an empty Wording found in a dictionary, means the
            ' original value is shown.
            If strValue_ = "" Then
                strValue_ = strValue
            End If
        Catch ex As Exception
            ' Unlike the drawing routines, this function throws instead of raising SendErrorMsg.
            ' Callers receive a new Exception whose message is prefixed with the method name, so
            ' they must handle it themselves.
            Throw New Exception("Sub CompareDisplayWording " & ex.Message)
        End Try
        Return strValue_
    End Function

    ''' <summary>
    ''' Sets a cell's font color only when it differs from the current one. Timer1 is started only
    ''' on a real change, so repeated updates with the same color do nothing.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As System.Drawing.Color)
        If oGridList.ForeColorMatrix(Row, Col) <> Color Then
            oGridList.ForeColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the cell background: compare first, then assign and start Timer1 only when
    ''' the color differs.
    ''' </summary>
    Public Sub RefreshBgColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As System.Drawing.Color)
        If oGridList.BackColorMatrix(Row, Col) <> Color Then
            oGridList.BackColorMatrix(Row, Col) = Color
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Writes cell text only when it differs from what the grid already holds, then starts Timer1.
    ''' Callers can send the same value on every update without setting the grid or the timer each
    ''' time.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal value As String)
        If Not oGridList.TextMatrix(Row, Col) = value Then
            oGridList.TextMatrix(Row, Col) = value
            Timer1.Start()
        End If
    End Sub

    ''' <summary>
    ''' Compares two volume strings after rounding each to a whole number through the "#,##0"
    ''' format. Fractions that round to the same integer therefore count as equal: 100.4 against
    ''' 100.2 both become "100".
    ''' </summary>
    Public Function GetCompareBidOffVolColor(ByVal CompareValue As String, ByVal InputValue As String) As System.Drawing.Color
        ' The formatted strings are converted back with CDbl in the comparisons below. For
        ' example, compare "1200" against input "1500.6" gives 1,200 and 1,501, so the up color is
        ' chosen.
        CompareValue = Format(CDbl(ChkVal(CompareValue)), "#,##0")
        InputValue = Format(CDbl(ChkVal(InputValue)), "#,##0")
        ' valueColor is never assigned when the two rounded values are equal, so the function then
        ' returns the default Color structure, Color.Empty.
        Dim valueColor As Color
        If CDbl(InputValue) > CDbl(CompareValue) Then
            valueColor = m_BidOffVolUpColor
        ElseIf CDbl(InputValue) < CDbl(CompareValue) Then
            valueColor = m_BidOffVolDownColor
        End If

        Return valueColor
    End Function

    ''' <summary>
    ''' Picks the up, down or no-change color by comparing the input against the reference value.
    ''' Null, blank or non-numeric strings both count as 0.
    ''' </summary>
    Public Function GetCompareColor(ByVal strCompareValue As String, ByVal strInputValue As String) As System.Drawing.Color
        Dim dblCompareValue As Double = 0
        Dim dblInputValue As Double = 0

        ' Nothing is turned into an empty string first so that the Trim calls below cannot fail on
        ' a null reference.
        If strCompareValue Is Nothing Then strCompareValue = ""
        If strInputValue Is Nothing Then strInputValue = ""

        strCompareValue = strCompareValue.Trim
        strInputValue = strInputValue.Trim

        If Not strCompareValue = "" Then
            ' Only numeric text is converted. Anything else leaves the value at 0, so compare
            ' "abc" with input "-0.5" yields 0 against -0.5 and returns m_DownColor.
            If IsNumeric(strCompareValue) Then
                dblCompareValue = strCompareValue
            End If
        End If

        If Not strInputValue = "" Then
            If IsNumeric(strInputValue) Then
                dblInputValue = strInputValue
            End If
        End If

        ' A strictly greater input gives m_UpColor and a strictly smaller one gives m_DownColor.
        ' Exact equality, including two unparsable strings that both become 0, gives m_NoChgColor.
        If dblInputValue > dblCompareValue Then
            Return m_UpColor
        ElseIf dblInputValue < dblCompareValue Then
            Return m_DownColor
        Else
            Return m_NoChgColor
        End If

    End Function

End Class
