' Keeps the control's ranked list of symbols current from incoming LE broadcast messages and
' colours the grid cells around it. DataIn parses each message into the shared oMsg and drops any
' message that is not LE. On a trading day it also drops excluded symbol types, and the rest go to
' UpDateSortData. That method rebuilds the symbol, decides whether it enters, stays in or leaves a
' list capped at 35 entries, and re-sorts the list with Sort. Other messages go to UpDateOldData,
' which only refreshes the price, change and volume cells of symbols already listed.
' oListOfSymbol.Symbols and oListOfSymbol.dictSymbols are shared state that both paths change
' together, and a symbol's grid row follows from its index in Symbols.
Imports TorneRel.Libraries
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Web.Services.Protocols
Imports System.Collections.Generic
Imports System.Object


Partial Public Class wcCompareAVGVol
    Inherits System.Windows.Forms.UserControl

    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    '------------------------------------------------------------------------------
    ''' <summary>
    ''' Applies one LE message to the ranked list. It builds a fresh clsSymbol, then keeps,
    ''' replaces, evicts or drops it depending on whether the symbol is listed and whether
    ''' CheckIsInCondition accepts it. The list and dictSymbols are changed together so they hold
    ''' the same symbols.
    ''' </summary>
    Private Sub UpDateSortData(ByVal Text As String, ByVal oMsg As TorneRel.Libraries.BroadcastMsg.Message)
        Try
            Dim bIsInCondition As Boolean, bIsAdd As Boolean
            ' A new clsSymbol is built for every message rather than editing the listed one, so
            ' when the symbol is kept it replaces the old object in both collections.
            Dim oSymbol As New clsSymbol
            Dim i As Byte
            '-----------------------------------------------------
            Dim sTemp1, sTemp2, sTemp3, strPBuyVol, strPSellVol As String
            ' Trade, sell and buy volume are read once as text so the buy and sell shares below
            ' can be derived from them before the symbol is built.
            sTemp1 = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.TRADEVOL)
            sTemp2 = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SELLVOL)
            sTemp3 = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.BUYVOL)
            Dim SymBol As String = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SYMBOL)
            Dim sAvgVal5 As String
            Dim sPCMPR As String
            Dim PChg As String
            sAvgVal5 = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.AVGVAL5)
            sPCMPR = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.PCMPR)
            PChg = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.PCHG)
            ' Buy and sell shares are percentages of trade volume, computed only when trade volume
            ' is a positive number, so there is no division by zero. For example, TRADEVOL 2000
            ' with SELLVOL 500 gives 25, and a missing or non-positive side gives 0.
            If IsNumeric(sTemp1) = True AndAlso CDbl(sTemp1) > 0 Then
                '-------------------------------------------------------------------
                If IsNumeric(sTemp2) AndAlso CDbl(sTemp2) > 0 Then
                    ' The Double quotient is held in a String variable here and passed through
                    ' ChkVal like every other field when it is assigned to the symbol.
                    strPSellVol = CDbl(sTemp2) / CDbl(sTemp1) * 100
                Else
                    strPSellVol = 0

                End If
                If IsNumeric(sTemp3) AndAlso CDbl(sTemp3) > 0 Then
                    strPBuyVol = CDbl(sTemp3) / CDbl(sTemp1) * 100
                Else
                    strPBuyVol = 0

                End If
                '-------------------------------------------------------------------
            Else
                strPBuyVol = 0
                strPSellVol = 0
            End If
            With oSymbol
                .Symbol = SymBol.Trim
                .Prev = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.PREV))
                .AvgVol5 = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.AVGVOL5))
                .AvgVal5 = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.AVGVAL5))
                .PCMPR = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.PCMPR))
                .PChg = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.PCHG))
                .SellVol = ChkVal(sTemp2)
                .BuyVol = ChkVal(sTemp3)
                .PSellVol = ChkVal(strPSellVol)
                .PBuyVol = ChkVal(strPBuyVol)
                .Last = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.LAST))
                .TradeVol = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.TRADEVOL))
                .Chg = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.CHG))
                ''===== thêm ceiling, floor

                .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3)) 'oCeiling
                ' Floor, board lot and IPO price are not read through named SET_LE fields but by
                ' position counted back from the end of the message (ceiling 3, floor 2, board lot
                ' 5, IPO 7), so any change in the trailing layout of LE messages shifts all four.
                .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2)) 'oFloor
                .BoardLot = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5))
                .IPO = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7))

                ' A symbol with an IPO price but no previous close has its change measured against
                ' the IPO price instead of the message values: IPO 10 with Last 12 gives Chg 2 and
                ' PChg 20.
                If .IPO <> 0 AndAlso .Prev = 0 Then
                    .Chg = .Last - .IPO
                    .PChg = .Chg * 100 / .IPO
                End If
            End With
            ' CheckIsInCondition is passed the fully built object, including the derived buy and
            ' sell percentages and any IPO-adjusted change.
            bIsInCondition = CheckIsInCondition(oSymbol)
            ' Membership is tested by the trimmed symbol, the same key used when entries are added
            ' to dictSymbols below.
            bIsAdd = oListOfSymbol.dictSymbols.ContainsKey(oSymbol.Symbol)
            'thêm đk là nếu mã đó trước đây chưa xuất hiện và hiện tại nó cũng không thỏa điều kiện ở đây thì thoát nó ra luôn ko đụng dữ liệu vào
            If bIsInCondition = False AndAlso bIsAdd = False Then
                oSymbol = Nothing
                Exit Sub
            End If
            ' Only reached when the symbol is already listed, qualifies now, or both.
            If oListOfSymbol IsNot Nothing Then
                'đã có mã trong dictSymbol
                If bIsAdd = True AndAlso bIsInCondition = True Then
                    'tìm vị trí vời IndexOf trong mảng lưu hiện tại
                    i = oListOfSymbol.Symbols.IndexOf(oListOfSymbol.dictSymbols(oSymbol.Symbol))
                    'thay thế ,update vị trí đúng
                    oListOfSymbol.Symbols(i) = oSymbol
                    'sắp lại trong mảng lưu sau khi được update
                    oListOfSymbol.Symbols.Sort(AddressOf Sort)
                    'gọi sub update lên grid đã sắp lại mảng oListOfSymbol.Symbols
                    RefreshDataToGrid()
                    'update dictSymbol
                    oListOfSymbol.dictSymbols(oSymbol.Symbol) = oSymbol

                    'đã có mã trong dictSymbol và mã này không còn thỏa điều kiện n
                ElseIf bIsAdd = True AndAlso bIsInCondition = False Then
                    'nếu mà nó không còn thỏa đk nữa thì tìm trong dictSymbol và xóa nó đi
                    oListOfSymbol.Remove(oSymbol)
                    'sắp lại trong mảng lưu sau khi được remove
                    oListOfSymbol.Symbols.Sort(AddressOf Sort)
                    'gọi sub update lên grid đã sắp lại mảng oListOfSymbol.Symbols
                    RefreshDataToGrid()

                ElseIf bIsAdd = False Then
                    If bIsInCondition Then
                        'chưa có mã trong dictSymbol
                        If oListOfSymbol.Symbols.Count >= 35 Then
                            ' The list is re-sorted after every change, so its last entry is the
                            ' lowest ranked. When 35 are already listed, that entry's key is
                            ' dropped and its slot is reused for the new symbol, which the
                            ' following sort moves into place. For example, with 35 listed, index
                            ' 34 is overwritten.
                            i = oListOfSymbol.Symbols.Count - 1
                            'có rồi, giờ xóa trong dictsymbol, sau đó add vào điều kiện
                            If oListOfSymbol.dictSymbols.ContainsKey(oListOfSymbol.Symbols(i).Symbol) Then
                                oListOfSymbol.dictSymbols.Remove(oListOfSymbol.Symbols(i).Symbol)
                            End If
                            'thay thế ,update vị trí đúng
                            oListOfSymbol.Symbols(i) = oSymbol
                            'sắp lại trong mảng lưu sau khi được update
                            oListOfSymbol.Symbols.Sort(AddressOf Sort)
                            ' The dictionary entry is added after the slot is filled, so
                            ' dictSymbols and Symbols end up holding the same symbols.
                            oListOfSymbol.dictSymbols.Add(oSymbol.Symbol, oSymbol)
                        Else
                            ' Below the cap the new symbol is appended and sorted into position.
                            oListOfSymbol.Symbols.Add(oSymbol)
                            oListOfSymbol.Symbols.Sort(AddressOf Sort)
                            oListOfSymbol.dictSymbols.Add(oSymbol.Symbol, oSymbol)
                        End If
                        RefreshDataToGrid()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are reported through DetectErrorMsg with the type and method name and are not
            ' rethrown, so DataIn carries on normally.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Comparison for List.Sort that ranks by PCMPR from highest to lowest, so positives come
    ''' first, then zeros, then negatives (150, 0, -20). Equal non-zero values are ordered by Symbol
    ''' ascending, but two zero values compare as equal, so their order is not fixed. If an
    ''' exception is caught, the function returns 0.
    ''' </summary>
    Private Function Sort(ByVal x As clsSymbol, ByVal y As clsSymbol) As Integer
        Try
            Dim xVal As Double = x.PCMPR
            Dim yVal As Double = y.PCMPR

            ' These zero cases place entries exactly as the descending comparison below would,
            ' except that equal zeros skip the symbol tiebreak.
            If yVal = 0 Then
                If xVal = 0 Then Return 0
                If xVal > 0 Then Return -1
                Return 1
            End If

            If xVal = 0 AndAlso yVal > 0 Then Return 1
            If xVal = 0 AndAlso yVal < 0 Then Return -1

            ' The arguments are swapped so that the larger PCMPR sorts first.
            Dim retval As Integer = yVal.CompareTo(xVal)
            If retval <> 0 Then Return retval

            Return x.Symbol.CompareTo(y.Symbol)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Function
    ''' <summary>
    ''' Refreshes a symbol that is already listed without re-ranking it. Only price, change,
    ''' accumulated volume, ceiling and floor come from the message, and only the colour of columns
    ''' 1 and 2 plus the volume text in column 8 are redrawn. Symbols missing from dictSymbols are
    ''' ignored, so this path never adds or removes entries.
    ''' </summary>
    Private Sub UpDateOldData(ByVal Text As String, ByVal oMsg As TorneRel.Libraries.BroadcastMsg.Message)
        Try
            Dim oSymbol As clsSymbol
            Dim i As Byte, RowIdex As Byte
            '-----------------------------------------------------
            Dim UpdateColorChg As System.Drawing.Color
            Dim Symbol As String = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SYMBOL).Trim
            If oListOfSymbol.dictSymbols.ContainsKey(Symbol) = False Then
                Exit Sub
            End If
            ' The list index found here also fixes the grid row used below; it matches the
            ' displayed row because Symbols is not re-sorted in this method.
            i = oListOfSymbol.Symbols.IndexOf(oListOfSymbol.dictSymbols(Symbol))
            oSymbol = oListOfSymbol.Symbols(i)
            With oSymbol
                .Symbol = Symbol
                .PChg = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.PCHG))
                .Last = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.LAST))
                .Chg = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.CHG))
                .AccVol = ChkVal(oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.TRADEVOL))
                .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3)) 'oCeiling
                .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2)) 'oFloor
                ' Prev and IPO are not read from this message, so the IPO adjustment uses the
                ' values the listed entry already holds.
                If .IPO <> 0 AndAlso .Prev = 0 Then
                    .Chg = .Last - .IPO
                    .PChg = .Chg * 100 / .IPO
                End If
            End With
            ' The entry is written back to both collections so the list slot and the dictionary
            ' entry stay the same.
            oListOfSymbol.Symbols(i) = oSymbol
            oListOfSymbol.dictSymbols(oSymbol.Symbol) = oSymbol
            '======================================================
            If oSymbol.Last = 0 Then
                UpdateColorChg = m_NoChgColor
            ElseIf oSymbol.Ceiling = oSymbol.Last Then
                UpdateColorChg = m_CeilingColor
            ElseIf oSymbol.Floor = oSymbol.Last Then
                UpdateColorChg = m_FloorColor
            Else
                UpdateColorChg = GetCompareColor(0, oSymbol.Chg)
            End If
            '======================================================
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Vertical
                    ' The vertical layout uses one grid whose data rows start at 2, so list index
                    ' 0 goes to row 2.
                    RowIdex = i + 2
                    RefreshFontColor(RowIdex, 1, UpdateColorChg, "V")
                    RefreshFontColor(RowIdex, 2, UpdateColorChg, "V")
                    RefreshFontColor(RowIdex, 8, m_VolumeColor, "V")
                    If Not m_DisplayVolume Then
                        ' When m_DisplayVolume is False the figure shown is AccVol times BoardLot;
                        ' for example, 1,200 with BoardLot 100 shows 120,000.
                        RefreshTextMatrix(RowIdex, 8, Format(CDbl(oSymbol.AccVol * oSymbol.BoardLot), "#,##0"), "V")
                    Else
                        RefreshTextMatrix(RowIdex, 8, Format(CDbl(oSymbol.AccVol), "#,##0"), "V")
                    End If
                Case enumCompareAvgType.Horizontal
                    ' The horizontal layout splits the list across two grids of 15 rows. Indices
                    ' 0-14 go to left-grid rows 2-16 and indices 15-29 go to right-grid rows 2-16
                    ' (index 15 becomes 15 - 13 = 2). Entries at index 30 or above get no cell
                    ' update in this layout.
                    If i >= 0 AndAlso i <= 14 Then
                        RowIdex = i + 2
                        RefreshFontColor(RowIdex, 1, UpdateColorChg, "L")
                        RefreshFontColor(RowIdex, 2, UpdateColorChg, "L")
                        RefreshFontColor(RowIdex, 8, m_VolumeColor, "L")
                        If Not m_DisplayVolume Then
                            RefreshTextMatrix(RowIdex, 8, Format(CDbl(oSymbol.AccVol * oSymbol.BoardLot), "#,##0"), "L")
                        Else
                            RefreshTextMatrix(RowIdex, 8, Format(CDbl(oSymbol.AccVol), "#,##0"), "L")
                        End If
                    End If
                    If i >= 15 AndAlso i <= 29 Then
                        RowIdex = i - 13
                        RefreshFontColor(RowIdex, 1, UpdateColorChg, "R")
                        RefreshFontColor(RowIdex, 2, UpdateColorChg, "R")
                        RefreshFontColor(RowIdex, 8, m_VolumeColor, "R")
                        If Not m_DisplayVolume Then
                            RefreshTextMatrix(RowIdex, 8, Format(CDbl(oSymbol.AccVol * oSymbol.BoardLot), "#,##0"), "R")
                        Else
                            RefreshTextMatrix(RowIdex, 8, Format(CDbl(oSymbol.AccVol), "#,##0"), "R")
                        End If
                    End If
            End Select
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Entry point for each raw broadcast line; it decides which update path the message takes.
    ''' </summary>
    Public Sub DataIn(ByVal Text As String)
        Dim FlagDataIn As Boolean
        FlagDataIn = True
        Dim SymBol As String = ""
        Try

            ' The message is parsed into the shared oMsg before any check. It is then ignored
            ' unless it is a non-empty LE message and both FlagGetWs and FlagAddData are set.
            oMsg.DataInMsg(Text)
            If Text = "" OrElse oMsg.MsgType <> "LE" OrElse Not FlagGetWs OrElse Not FlagAddData Then Exit Sub
            SymBol = oMsg.GetValue(TorneRel.Libraries.BroadcastMsg.Message.SET_LE.SYMBOL)
            ' Each enabled exclusion list that contains the symbol blocks the ranking path; the
            ' symbol is compared as read, without trimming.
            If ExcludeDW = True AndAlso SymbolDWList.Contains(SymBol) Then FlagDataIn = False
            If ExcludeW = True AndAlso SymbolWList.Contains(SymBol) Then FlagDataIn = False
            If ExcludeDR = True AndAlso SymbolDRList.Contains(SymBol) Then FlagDataIn = False
            If ExcludeETF = True AndAlso SymbolETFList.Contains(SymBol) Then FlagDataIn = False
            ' bDoDataIn works as a guard: it is cleared while UpDateSortData runs and set again
            ' afterwards. Messages that find it False on a trading day, and all messages when
            ' bIsToDay is False, go to UpDateOldData instead. Excluded symbols on a trading day
            ' are dropped, but the exclusion flags do not stop the UpDateOldData path.
            If bIsToDay AndAlso bDoDataIn Then
                If FlagDataIn = True Then
                    bDoDataIn = False
                    UpDateSortData(Text, oMsg)
                End If
            Else
                UpDateOldData(Text, oMsg)
            End If
            ' Reached after either path, including when UpDateSortData has caught its own error,
            ' so the guard is reopened for the next message.
            bDoDataIn = True
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    Private Sub PaintHeader(ByVal text As String)
        Try
            ' The header label shows the given text after NormalizeFormatDate.
            tslblDescription.Text = NormalizeFormatDate(text)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    Private Sub SendEventItemChange()
        Try
            ' ItemChange is raised only once bLoaded is set, and it carries the current values of
            ' the six properties.
            If bLoaded Then
                RaiseEvent ItemChange(AvgVal5, PCMPR, PBuyVol, PSellVol, PChg, PChgSymbol)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    Private Sub SetFontHeaderColor()
        Try


            Select Case m_CompareAvgType
                Case enumCompareAvgType.Horizontal
                    Dim i As Byte
                    ' Row 1 is the header. Columns run from 1 to the last ColWidth index, so
                    ' column 0 keeps its colour, and the horizontal layout paints the same header
                    ' cells in both the L and R grids.
                    For i = 1 To ColWidth.Length - 1
                        '-----------------------------------------
                        RefreshFontColor(1, i, m_FontHeaderColor, "L")
                        '-------------------------------
                        RefreshFontColor(1, i, m_FontHeaderColor, "R")
                        '-------------------------------
                    Next
                Case enumCompareAvgType.Vertical
                    Dim i As Byte
                    For i = 1 To ColWidth.Length - 1
                        '-----------------------------------------
                        RefreshFontColor(1, i, m_FontHeaderColor, "V")
                        '-------------------------------
                    Next
            End Select
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    Private Sub SetHeaderBgColor()
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Horizontal
                    Dim i As Byte
                    For i = 1 To ColWidth.Length - 1
                        '-----------------------------------------
                        If i <> 5 Then
                            RefreshBgColor(1, i, m_HeaderBgColor, "L")
                            '-------------------------------
                            RefreshBgColor(1, i, m_HeaderBgColor, "R")
                            '-------------------------------
                        Else
                            RefreshBgColor(1, i, m_SortHeaderBgColor, "L")

                            '-------------------------------
                            RefreshBgColor(1, i, m_SortHeaderBgColor, "R")
                            '-------------------------------
                        End If
                    Next
                Case enumCompareAvgType.Vertical
                    Dim i As Byte
                    For i = 1 To ColWidth.Length - 1
                        '-----------------------------------------
                        If i <> 5 Then
                            RefreshBgColor(1, i, m_HeaderBgColor, "V")
                        Else
                            RefreshBgColor(1, i, m_SortHeaderBgColor, "V")
                        End If
                    Next
            End Select
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    Private Sub SetSortHeaderBgColor()
        Try
            Select Case m_CompareAvgType
                Case enumCompareAvgType.Horizontal
                    Dim i As Byte
                    ' Only column 5 is repainted; if ColWidth has fewer than six entries the loop
                    ' never reaches it and nothing changes.
                    For i = 1 To ColWidth.Length - 1
                        '-----------------------------------------
                        If i = 5 Then
                            RefreshBgColor(1, i, m_SortHeaderBgColor, "L")
                            RefreshBgColor(1, i, m_SortHeaderBgColor, "R")
                        End If
                    Next
                Case enumCompareAvgType.Vertical
                    Dim i As Byte
                    For i = 1 To ColWidth.Length - 1
                        '-----------------------------------------
                        If i = 5 Then RefreshBgColor(1, i, m_SortHeaderBgColor, "V")
                    Next
            End Select
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Picks the colour for a symbol's last price. It returns the no-change colour when there is no
    ''' last price, or when there is neither a previous close nor an IPO price to compare against.
    ''' Otherwise the ceiling and floor colours take priority over the up/down colour from Chg. If
    ''' an exception is caught, the function returns the default Color.
    ''' </summary>
    Private Function GetColorLastSymbol(ByVal oSymbol As clsSymbol) As Color
        Try
            If oSymbol.Last = 0 OrElse (oSymbol.Prev = 0 AndAlso oSymbol.IPO = 0) Then
                Return m_NoChgColor
            End If
            If oSymbol.Ceiling = oSymbol.Last Then
                Return m_CeilingColor
            ElseIf oSymbol.Floor = oSymbol.Last Then
                Return m_FloorColor
            Else
                Return GetCompareColor(0, oSymbol.Chg)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex, "")
        End Try
    End Function
End Class
