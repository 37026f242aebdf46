' Filters market symbols against the scan window's settings and paints the matching list into its
' grid. ChkCondition decides, for one clsSymbol, whether it belongs to the selected symbol group,
' clears the optional volume, value and five-day-average thresholds, and leans the right way for
' the chosen sort. ListSymbols fixes the order in which symbols are drawn. AddDataGrid writes the
' grid matrices directly, while RefreshDataToGrid sends the same cells through the window's
' refresh methods; both put the first symbol on grid row 2. GetSymbolIndex and GetRowSymbol turn a
' symbol back into its list position or grid row, so they rely on ListSymbols keeping the order
' used when painting.
Imports clsGridList
Imports System.Drawing
Public Class clsListSymbols

    ''' <summary>
    ''' Set by GetSymbolIndex. It is emptied on every call and then filled with the matched symbol's
    ''' Last passed through ChkVal, so after a miss it stays empty.
    ''' </summary>
    Public OldLast As String = ""
    ''' <summary>
    ''' Suffixes that mark a foreign symbol for CheckIsSymbolForeign. A code qualifies only if it
    ''' ends with one of them.
    ''' </summary>
    Private strForeign() As String = New String() {"-F"}

    ''' <summary>
    ''' Group lists for the index and product filters. ChkCondition checks a symbol through
    ''' ChkSymbolInArrList against the one list that matches wcScan.SymbolType.
    ''' </summary>
    Public arrListSet50Symbol As New List(Of String)
    Public arrListSet100Symbol As New List(Of String)
    Public arrListWarrantSymbol As New List(Of String)
    Public arrListSETHDSymbol As New List(Of String)
    Public arrListsSETSymbol As New List(Of String)
    ''' <summary>
    ''' Keyed by symbol code and read here only by SymbolContain. It is a separate collection from
    ''' ListSymbols, and nothing in this class keeps the two in step.
    ''' </summary>
    Public dictListSymbols As New Dictionary(Of String, clsSymbol)

    ''' <summary>
    ''' Used only by the TypeSETCLMV and TypeSETTHSI cases of ChkCondition.
    ''' </summary>
    Public arrListSETCLMVSyymbol As New List(Of String)
    Public arrListSETTHSISymbol As New List(Of String)

    ''' <summary>
    ''' Used by the free-float, SETWB, DR, DRx, ETF and leveraged/inverse ETF cases of ChkCondition,
    ''' each together with market "A".
    ''' </summary>
    Public arrListSET50FFSymbol As New List(Of String)
    Public arrListSET100FFSymbol As New List(Of String)
    Public arrListSETWBSymbol As New List(Of String)
    Public arrListDRSymbol As New List(Of String)
    Public arrListDRxSymbol As New List(Of String)
    Public arrListETFSymbol As New List(Of String)
    Public arrListLAndIETFSymbol As New List(Of String)

    ''' <summary>
    ''' The order of this list is the grid's row order: item k is drawn on grid row k + 2, and
    ''' GetRowSymbol depends on that. The setter replaces the list reference itself.
    ''' </summary>
    Private _ListSymbols As New List(Of clsSymbol)

    Public Property ListSymbols() As List(Of clsSymbol)
        Get
            Return _ListSymbols
        End Get
        Set(ByVal Value As List(Of clsSymbol))
            _ListSymbols = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes up to DefaultRow symbols of ListSymbols into oGridList, one per row starting at row
    ''' 2, setting both text and fore colour for columns 1 to 8. The columns are symbol, Last, Chg,
    ''' PerChg, PerBuy, PerSell, volume and AccVal, and RefreshDataToGrid must keep the same layout.
    ''' </summary>
    Public Sub AddDataGrid(ByVal wcScan As wcScanBuySellTrend)
        Dim Row As Integer = 0
        ' Rows 0 and 1 are left alone; data starts at row 2, the same offset GetRowSymbol adds.
        Dim oRow As Integer = 2

        Try
            If ListSymbols.Count > 0 Then
                For Each oSymbol As clsSymbol In ListSymbols
                    With wcScan
                        ' A symbol with an empty code leaves its grid row unwritten but still
                        ' advances both counters below, so later symbols keep their row positions.
                        If oSymbol.Symbol <> "" Then

                            Dim _color As Color = New Color

                            ' Price colour order: a zero last or previous price wins over the
                            ' limit checks, then ceiling, then floor, and only after that is Last
                            ' compared with Prev. Example: Prev 10, Last 12, Ceiling 13 reaches
                            ' GetCompareColor(10, 12), while Last 13 gets CeilingColor.
                            If oSymbol.Last = 0 Or oSymbol.Prev = 0 Then
                                _color = .NoChgColor

                            ElseIf oSymbol.Last = oSymbol.Ceiling Then
                                _color = .CeilingColor

                            ElseIf oSymbol.Last = oSymbol.Floor Then
                                _color = .FloorColor
                            Else
                                _color = .GetCompareColor(oSymbol.Prev, oSymbol.Last)
                            End If

                            .oGridList.ForeColorMatrix(oRow, 1) = _color
                            .oGridList.ForeColorMatrix(oRow, 2) = _color

                            ' Change and percent change are coloured by their sign against zero,
                            ' apart from the price colour, even when their text below becomes N/A.
                            _color = .GetCompareColor(0, oSymbol.Chg)
                            .oGridList.ForeColorMatrix(oRow, 3) = _color
                            _color = .GetCompareColor(0, oSymbol.PerChg)
                            .oGridList.ForeColorMatrix(oRow, 4) = _color

                            .oGridList.ForeColorMatrix(oRow, 5) = .BuyColor
                            .oGridList.ForeColorMatrix(oRow, 6) = .SellColor
                            .oGridList.ForeColorMatrix(oRow, 7) = .VolumeColor
                            .oGridList.ForeColorMatrix(oRow, 8) = .ValueColor

                            .oGridList.TextMatrix(oRow, 1) = oSymbol.Symbol
                            .oGridList.TextMatrix(oRow, 2) = Format(oSymbol.Last, "#,##0.00")
                            ' With no previous close, both change columns show N/A instead of
                            ' formatted numbers.
                            If oSymbol.Prev <> 0 Then
                                .oGridList.TextMatrix(oRow, 3) = Format(oSymbol.Chg, "#,##0.00")
                                .oGridList.TextMatrix(oRow, 4) = Format(oSymbol.PerChg, "#,##0.00")
                            Else
                                .oGridList.TextMatrix(oRow, 3) = "N/A"
                                .oGridList.TextMatrix(oRow, 4) = "N/A"
                            End If

                            .oGridList.TextMatrix(oRow, 5) = Format(oSymbol.PerBuy, "#,##0.00")
                            .oGridList.TextMatrix(oRow, 6) = Format(oSymbol.PerSell, "#,##0.00")
                            ' With DisplayVolume on, column 7 shows AccVol as stored; otherwise it
                            ' shows AccVol times BoardLot, so AccVol 1,500 with BoardLot 100 shows
                            ' 150,000.
                            If .DisplayVolume = True Then
                                .oGridList.TextMatrix(oRow, 7) = Format(oSymbol.AccVol, "#,##0")
                            Else
                                .oGridList.TextMatrix(oRow, 7) = Format(oSymbol.AccVol * oSymbol.BoardLot, "#,##0")
                            End If

                            .oGridList.TextMatrix(oRow, 8) = Format(oSymbol.AccVal, "#,##0")

                        End If

                        oRow += 1
                        Row += 1

                        ' Row counts symbols processed, blank ones included, so the loop stops
                        ' after DefaultRow of them. With DefaultRow 20, the last grid row written
                        ' is 21.
                        If Row > .DefaultRow - 1 OrElse Row > ListSymbols.Count Then
                            Exit Sub
                        End If

                    End With
                Next

            End If
        Catch ex As Exception
            ' Any failure is rethrown as a new Exception whose message is the routine name prefix
            ' plus the original message.
            Throw New Exception("clsListSymbols Sub AddDataToGrid " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same cell layout, colour rules and DefaultRow limit as AddDataGrid, but every cell
    ''' goes through wcScan.RefreshFontColor and wcScan.RefreshTextMatrix instead of oGridList
    ''' directly. A column change in one routine has to be mirrored in the other.
    ''' </summary>
    Public Sub RefreshDataToGrid(ByVal wcScan As wcScanBuySellTrend)

        Dim Row As Integer = 0
        Dim oRow As Integer = 2
        Try
            If ListSymbols.Count > 0 Then
                For Each oSymbol As clsSymbol In ListSymbols
                    With wcScan
                        If oSymbol.Symbol <> "" Then

                            Dim _color As Color = New Color

                            If oSymbol.Last = 0 Or oSymbol.Prev = 0 Then
                                _color = .NoChgColor

                            ElseIf oSymbol.Last = oSymbol.Ceiling Then
                                _color = .CeilingColor

                            ElseIf oSymbol.Last = oSymbol.Floor Then
                                _color = .FloorColor
                            Else
                                _color = .GetCompareColor(oSymbol.Prev, oSymbol.Last)
                            End If

                            .RefreshFontColor(oRow, 1, _color)
                            .RefreshFontColor(oRow, 2, _color)

                            _color = .GetCompareColor(0, oSymbol.Chg)
                            .RefreshFontColor(oRow, 3, _color)
                            _color = .GetCompareColor(0, oSymbol.PerChg)
                            .RefreshFontColor(oRow, 4, _color)

                            .RefreshFontColor(oRow, 5, .BuyColor)
                            .RefreshFontColor(oRow, 6, .SellColor)
                            .RefreshFontColor(oRow, 7, .VolumeColor)
                            .RefreshFontColor(oRow, 8, .ValueColor)

                            .RefreshTextMatrix(oRow, 1, oSymbol.Symbol)
                            .RefreshTextMatrix(oRow, 2, Format(oSymbol.Last, "#,##0.00"))
                            If oSymbol.Prev <> 0 Then
                                .RefreshTextMatrix(oRow, 3, Format(oSymbol.Chg, "#,##0.00"))
                                .RefreshTextMatrix(oRow, 4, Format(oSymbol.PerChg, "#,##0.00"))
                            Else
                                .RefreshTextMatrix(oRow, 3, "N/A")
                                .RefreshTextMatrix(oRow, 4, "N/A")
                            End If

                            .RefreshTextMatrix(oRow, 5, Format(oSymbol.PerBuy, "#,##0.00"))
                            .RefreshTextMatrix(oRow, 6, Format(oSymbol.PerSell, "#,##0.00"))
                            If .DisplayVolume = True Then
                                .RefreshTextMatrix(oRow, 7, Format(oSymbol.AccVol, "#,##0"))
                            Else
                                .RefreshTextMatrix(oRow, 7, Format(oSymbol.AccVol * oSymbol.BoardLot, "#,##0"))
                            End If

                            .RefreshTextMatrix(oRow, 8, Format(oSymbol.AccVal, "#,##0"))

                        End If

                        oRow += 1
                        Row += 1

                        ' Same stop rule as AddDataGrid, so for the same list both routines touch
                        ' the same rows.
                        If Row > .DefaultRow - 1 OrElse Row > ListSymbols.Count Then
                            Exit Sub
                        End If

                    End With
                Next

            End If
        Catch ex As Exception
            Throw New Exception("clsListSymbols Sub AddDataToGrid " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the code ends with any suffix in strForeign, so "ABC-F" passes and "AB-FX"
    ''' does not. Empty input and any exception give False.
    ''' </summary>
    Private Function CheckIsSymbolForeign(ByVal strSymbol As String) As Boolean
        Try
            If strSymbol <> "" Then
                Try
                    If strForeign IsNot Nothing Then
                        Dim i As Integer = 0
                        For i = 0 To strForeign.Length - 1
                            If (InStr(strSymbol, strForeign(i)) > 0) AndAlso strSymbol.EndsWith(strForeign(i)) = True Then
                                Return True
                            End If
                        Next
                    End If
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Decides whether a symbol goes into the scan result, in two stages. First, wcScan.SymbolType
    ''' picks a group test. Second, the thresholds and the direction set by wcScan.SortType are
    ''' applied. A symbol that fails either stage, or whose SymbolType has no case here, returns
    ''' False.
    ''' </summary>
    Public Function ChkCondition(ByVal oSymbol As clsSymbol, ByVal wcScan As wcScanBuySellTrend) As Boolean
        Dim ChkFound As Boolean = False
        Try
            Select Case wcScan.SymbolType
                Case enumSymbolType.TypeAll
                    ChkFound = True
                Case enumSymbolType.TypeSet
                    ' Market "A" alone qualifies here. Each list-based group below needs market
                    ' "A" as well as membership in its list.
                    If oSymbol.MarketID = "A" Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeSet50
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListSet50Symbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeSet100
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListSet100Symbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeDR
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListDRSymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeDRx
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListDRxSymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeETF
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListETFSymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.Type_L_I_ETF
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListLAndIETFSymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeSetHD
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListSETHDSymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypesSET
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListsSETSymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeSETCLMV
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListSETCLMVSyymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeSETTHSI
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListSETTHSISymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeSET50FF
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListSET50FFSymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeSET100FF
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListSET100FFSymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeSETWB
                    If oSymbol.MarketID = "A" AndAlso ChkSymbolInArrList(oSymbol.Symbol, arrListSETWBSymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeMai
                    ' This group is chosen by market "S" only, with no list check.
                    If oSymbol.MarketID = "S" Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeWarrant
                    ' Warrants match by list alone, whatever the market.
                    If ChkSymbolInArrList(oSymbol.Symbol, arrListWarrantSymbol) Then
                        ChkFound = True
                    End If

                Case enumSymbolType.TypeForeign
                    ' The substring check is followed by the stricter suffix test, so "-F" must
                    ' end the code.
                    If InStr(oSymbol.Symbol, "-F") > 0 Then
                        If CheckIsSymbolForeign(oSymbol.Symbol) = True Then
                            ChkFound = True
                        End If

                    End If

                Case enumSymbolType.TypeIndustry
                    ' An empty industry filter matches nothing. Otherwise both names are trimmed
                    ' and upper-cased, so " Banking " equals "BANKING".
                    If wcScan.Industry.Trim <> "" Then
                        If wcScan.Industry.ToUpper.Trim = oSymbol.IndustryName.ToUpper.Trim Then
                            ChkFound = True
                        End If
                    End If

                Case enumSymbolType.TypeSector
                    ' Same empty-filter rule and trimmed, upper-cased comparison as the industry
                    ' case, applied to sector names.
                    If wcScan.Sector.Trim <> "" Then
                        If wcScan.Sector.ToUpper.Trim = oSymbol.SectorName.ToUpper.Trim Then
                            ChkFound = True
                        End If
                    End If

            End Select

            If ChkFound = True Then
                ' When all three threshold fields are empty, the thresholds are skipped. If any
                ' one is filled, the ElseIf converts all three through ChkVal and CDbl, and the
                ' symbol must strictly exceed each of them.
                If wcScan.AccVol = "" AndAlso wcScan.AccVal = "" AndAlso wcScan.AvgVal5 = "" Then
                    ' Direction test: PercentBuy needs strictly more bought than sold volume, and
                    ' PercentSell the reverse. Equal volumes, or any other SortType, fall through
                    ' to False.
                    If wcScan.SortType = enumSortType.PercentBuy Then
                        If oSymbol.AccBuyVol > oSymbol.AccSellVol Then
                            Return True
                        End If

                    ElseIf wcScan.SortType = enumSortType.PercentSell Then
                        If oSymbol.AccSellVol > oSymbol.AccBuyVol Then
                            Return True
                        End If
                    End If

                ElseIf oSymbol.AccVol > CDbl(ChkVal(wcScan.ConvertToVolume(wcScan.AccVol))) AndAlso oSymbol.AccVal > CDbl(ChkVal(wcScan.AccVal)) AndAlso oSymbol.AvgVal5 > CDbl(ChkVal(ConvertToMillion(wcScan.AvgVal5))) Then
                    ' Same direction test, reached only after all three thresholds were exceeded.
                    ' The AccVol limit first goes through wcScan.ConvertToVolume and the AvgVal5
                    ' limit through ConvertToMillion.
                    If wcScan.SortType = enumSortType.PercentBuy Then
                        If oSymbol.AccBuyVol > oSymbol.AccSellVol Then
                            Return True
                        End If

                    ElseIf wcScan.SortType = enumSortType.PercentSell Then
                        If oSymbol.AccSellVol > oSymbol.AccBuyVol Then
                            Return True
                        End If
                    End If

                End If

            End If

        Catch ex As Exception
            Throw New Exception("Function ChkCondition " & ex.Message)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Looks up the key in dictListSymbols, not ListSymbols. The default string comparer makes the
    ''' match exact and case-sensitive, and a Nothing key makes the dictionary throw, which is
    ''' rethrown with a prefix.
    ''' </summary>
    Public Function SymbolContain(ByVal _strSymbol As String) As Boolean
        Try
            Return dictListSymbols.ContainsKey(_strSymbol)
        Catch ex As Exception
            Throw New Exception("clsListSymbols Function ChkSymbolContain " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns, as a string, the zero-based position of the first symbol whose trimmed code equals
    ''' the trimmed argument, and stores its Last in OldLast. For list A, B, C, "B " gives "1". A
    ''' miss returns the list count, here "3", and leaves OldLast empty.
    ''' </summary>
    Public Function GetSymbolIndex(ByVal strSymbol As String) As String
        Dim _Index As Integer = 0
        Try
            OldLast = ""

            For Each oSymbol As clsSymbol In ListSymbols
                If oSymbol.Symbol.Trim = strSymbol.Trim Then
                    OldLast = ChkVal(CStr(oSymbol.Last))
                    Exit For
                Else
                    _Index += 1
                End If
            Next

        Catch ex As Exception
            Throw New Exception("clsListSymbols Function ChkSymbolContain " & ex.Message)
        End Try
        Return CStr(_Index)

    End Function

    ''' <summary>
    ''' Gives a symbol's grid row: its list position plus the two rows that precede the data. For
    ''' list A, B, C, "B" gives "3". A miss gives Count + 2, which is one row past the last painted
    ''' symbol when the whole list fits within DefaultRow.
    ''' </summary>
    Public Function GetRowSymbol(ByVal strSymbol As String) As String

        Dim _Index As Integer = 0
        Try
            For Each oSymbol As clsSymbol In ListSymbols

                If oSymbol.Symbol.Trim = strSymbol.Trim Then
                    Exit For
                Else
                    _Index += 1
                End If

            Next

        Catch ex As Exception
            Throw New Exception("clsListSymbols Function ChkSymbolContain " & ex.Message)
        End Try
        Return CStr(_Index + 2)
    End Function

End Class
