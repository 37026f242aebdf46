' Turns pipe- and semicolon-delimited setting strings into time windows, status-to-wording maps
' and display flags, and uses them to label the projected-open (PO) header columns 4 and 9 of the
' price grid and to reset stale PO values. The web service reply handler splits a
' semicolon-separated quote record into the active symbol. It recomputes change against an IPO
' price when there is no previous close, refreshes the row and registers the symbol on the active
' page. Its Finally block raises ItemChange and LoadComplete and calls SetDisplayPOPC.
' SetDisplayPOPC reads dictDisplayATOATC, dictDisplayPOPC and oListsATOATC, so the Initial/Set
' parsers must run first. ClearAllPoSymbol and ResetPO set PO to "N/A" and POVol to 0.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Threading
Imports clsGridList.clsGridList
Imports System.Data.OleDb
Imports System.Net.Sockets
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebService.wsRef

Partial Public Class wcPriceMultiPage
    Inherits UserControl

    ''' <summary>
    ''' Rebuilds oTimesDisplayPOBg from "start;end|start;end", for example "09:00;09:15|14:30;14:45"
    ''' gives two items; an empty string leaves the list empty, and an entry without ';' fails on
    ''' tmpArr(1) inside the inner Try and is skipped while the other entries are still kept.
    ''' </summary>
    Public Sub SetTimeDisplayPOBg(strRet As String)
        Try
            oTimesDisplayPOBg = Nothing
            oTimesDisplayPOBg = New List(Of clsTimeItem)
            oTimesDisplayPOBg.Clear()
            If strRet <> "" Then
                Dim ArrTimes As String() = Split(strRet, "|")
                For i As Integer = 0 To ArrTimes.Length - 1
                    If ArrTimes(i) <> "" Then
                        Try
                            Dim tmpArr As String() = Split(ArrTimes(i), ";")
                            Dim oItemTimeDisplayPOBg As New clsTimeItem

                            oItemTimeDisplayPOBg.StartTime = tmpArr(0)
                            oItemTimeDisplayPOBg.EndTime = tmpArr(1)

                            oTimesDisplayPOBg.Add(oItemTimeDisplayPOBg)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parses "KEY1,KEY2;WORDING|..." so each comma-separated status key maps to the upper-cased
    ''' wording; for example "pre, open;po|close;pc" gives PRE and OPEN to PO and CLOSE to PC. When
    ''' a key repeats, the first wording stays, and an entry without ';' fails on arrSplit(1),
    ''' ending the parse with the earlier keys kept.
    ''' </summary>
    Public Sub InitialWordingPOPC(strRet As String)
        Try
            dictDisplayPOPC.Clear()
            If strRet <> "" Then
                Dim arrMarketStatus As String() = Split(strRet, "|")
                For i = 0 To UBound(arrMarketStatus)
                    If arrMarketStatus(i).Trim <> "" Then
                        Dim arrSplit As String() = Split(arrMarketStatus(i), ";")
                        Dim strWording As String = arrSplit(1).Trim.ToUpper
                        arrSplit = Split(arrSplit(0), ",")
                        For j = 0 To UBound(arrSplit)
                            If arrSplit(j).Trim <> "" Then
                                Dim strKey As String = arrSplit(j).Trim.ToUpper
                                If Not dictDisplayPOPC.ContainsKey(strKey) Then
                                    dictDisplayPOPC.Add(strKey, strWording)
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parses "STATUS;WORDING[;BG[;CLEAR]]" entries into clsTimeItem keyed by upper-cased status.
    ''' The loop counter is a Byte, so more than 256 entries overflow and the outer Catch ends the
    ''' parse.
    ''' </summary>
    Public Sub InitialDisplayATOATC(strRet As String)
        Try
            dictDisplayATOATC.Clear()
            If strRet <> "" Then
                Dim arr As String() = Split(strRet, "|")
                For i As Byte = 0 To arr.Length - 1
                    If arr(i).Trim <> "" Then
                        Dim arrTmp As String() = Split(arr(i), ";")

                        Dim sitem As New clsTimeItem
                        sitem.MarketStatus = arrTmp(0).Trim.ToUpper
                        sitem.Wording = arrTmp(1).Trim.ToUpper

                        sitem.ClearPOPC = False
                        ' The fourth field sets ClearPOPC only when it is exactly "1" after
                        ' trimming; a missing field or any other value leaves it False.
                        If arrTmp.Length >= 4 Then
                            If arrTmp(3) <> "" Then
                                If arrTmp(3).Trim.ToUpper = "1" Then
                                    sitem.ClearPOPC = True
                                End If
                            End If
                        End If

                        sitem.DisplayBgColor = False
                        ' The third field drives DisplayBgColor the same way, so "ATO;po;1" yields
                        ' DisplayBgColor True, ClearPOPC False and wording "PO".
                        If arrTmp.Length >= 3 Then
                            If arrTmp(2) <> "" Then
                                If arrTmp(2).Trim.ToUpper = "1" Then
                                    sitem.DisplayBgColor = True
                                End If
                            End If
                        End If

                        ' A repeated status keeps its first definition.
                        If Not dictDisplayATOATC.ContainsKey(sitem.MarketStatus) Then
                            dictDisplayATOATC.Add(sitem.MarketStatus, sitem)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends "start;end;wording[;reset[;popc]]" entries to oListsATOATC.ListTimeItem without
    ''' clearing it, so a second call duplicates items. Any non-empty fourth field sets ResetPO, so
    ''' "09:00;09:15;ATO;1;PO" gives ResetPO True and POPC "PO". An entry with fewer than three
    ''' fields raises and stops the remaining entries.
    ''' </summary>
    Public Sub SetAtoAtoTime(strRet As String)
        Try
            If strRet <> "" Then
                Dim ArrTimes As String() = Split(strRet, "|")
                For i As Byte = 0 To ArrTimes.Length - 1
                    If ArrTimes(i) <> "" Then
                        Dim TimeItem As New clsTimeItem

                        TimeItem.StartTime = Split(ArrTimes(i), ";")(0)
                        TimeItem.EndTime = Split(ArrTimes(i), ";")(1)
                        TimeItem.Wording = Split(ArrTimes(i), ";")(2)
                        If UBound(ArrTimes(i).Split(";"c)) > 2 Then If ArrTimes(i).Split(";"c)(3) <> "" Then TimeItem.ResetPO = True
                        If UBound(ArrTimes(i).Split(";"c)) > 3 Then If ArrTimes(i).Split(";"c)(4) <> "" Then TimeItem.POPC = ArrTimes(i).Split(";"c)(4)
                        oListsATOATC.ListTimeItem.Add(TimeItem)
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod.ToString(), ex)
        End Try
    End Sub


    ''' <summary>
    ''' Returns the Function's default 0 when dictIPO is Nothing, lacks the symbol or the lookup
    ''' fails; the reply handler treats 0 as having no IPO price.
    ''' </summary>
    Private Function GetIPOPrice(strSymbol As String) As Double
        Try
            If Not dictIPO Is Nothing Then
                If dictIPO.ContainsKey(strSymbol) Then
                    Return dictIPO(strSymbol)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod.ToString(), ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes the row-1 header labels of the PO column (4) and the PO volume column (9). It works
    ''' from the ListTimeItem windows when no market-status display entries are loaded, and from the
    ''' current market status otherwise.
    ''' </summary>
    Private Sub SetDisplayPOPC()
        Dim strRet As String = ""
        Try
            ' Time-based mode: used only when InitialDisplayATOATC produced no entries.
            If dictDisplayATOATC.Count = 0 Then

                If Not oListsATOATC Is Nothing Then
                    If oListsATOATC.ListTimeItem.Count > 0 Then
                        If ePoAvgStyle = enumPoAvg.PO Then
                            ' Picks the first item in list order that has a POPC and whose
                            ' StartTime the server time has reached; the zero-padded 24-hour
                            ' "HH:mm:ss" strings sort like times. When none qualifies, the reset
                            ' below leaves "PO". Example: server 09:05:00 and an item starting
                            ' 09:00:00 with POPC "ATO" give headers "ATO" and "ATOVol".
                            For Each item In oListsATOATC.ListTimeItem
                                If item.POPC <> "" Then
                                    '' Trong thoi gian ap dung
                                    If CDate(strTimeOfServer).ToString("HH:mm:ss") >= CDate(item.StartTime).ToString("HH:mm:ss") Then
                                        strRet = item.POPC
                                        Exit For
                                    End If
                                End If

                                strRet = enumPoAvg.PO.ToString
                            Next

                            If strRet <> "" Then
                                RefreshTextMatrix(1, 4, strRet)
                            End If
                        Else
                            RefreshTextMatrix(1, 4, enumPoAvg.AVG.ToString)
                        End If

                        ' strRet stays empty in AVG mode, so column 9 then gets no PO volume label
                        ' even when POVol style is chosen.
                        If ePoVolAccVolStyle = enumAccVolPoVol.POVol Then
                            If strRet <> "" Then
                                RefreshTextMatrix(1, 9, strRet & "Vol")
                            End If
                        Else
                            RefreshTextMatrix(1, 9, "AccVol")
                        End If
                    End If
                End If
            Else
                '' Co khai bao tren market_status
                strRet = enumPoAvg.PO.ToString
                ' Uses the wording mapped to the current status by InitialWordingPOPC, falling
                ' back to "PO" when the status is empty or unmapped.
                If CurMarketStatus <> "" Then
                    If dictDisplayPOPC.ContainsKey(CurMarketStatus) Then strRet = dictDisplayPOPC(CurMarketStatus)
                End If

                If ePoAvgStyle = enumPoAvg.PO Then
                    RefreshTextMatrix(1, 4, strRet)
                Else
                    RefreshTextMatrix(1, 4, enumPoAvg.AVG.ToString)
                End If

                If ePoVolAccVolStyle = enumAccVolPoVol.POVol Then
                    RefreshTextMatrix(1, 9, strRet & "Vol")
                Else
                    RefreshTextMatrix(1, 9, "AccVol")
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod.ToString(), ex)
            ' In time-based mode an error also stops tmClearPoBgColor.
            If dictDisplayATOATC.Count = 0 Then
                If Not tmClearPoBgColor Is Nothing Then
                    tmClearPoBgColor.Stop()
                End If
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Handles the asynchronous quote reply for the active symbol and writes each field into
    ''' oPages.ActiveSymbol.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Try
            Dim strRet As String = ""
            Dim arrPri As String()
            ' Reading e.Result raises when the call failed; the message then becomes the reply and
            ' is rejected below only if it contains "exception".
            Try
                strRet = e.Result
            Catch ex As Exception
                strRet = ex.Message
            End Try
            ' Field order: 0 encoded symbol, 1 prev, 2 last, 3 chg, 4 pchg, 5 PO, 6 avg, 7 bid
            ' vol, 8 bid, 9 offer, 10 offer vol, 11 acc vol, 12 acc val, 13 time, 14 ceiling, 15
            ' floor, 16 secnum, 17 board lot, 18 max PO time, 19 PO time, 20 PO vol, 21 base
            ' price, 22 order book state, 23 received-from-SC flag.
            If strRet <> "" AndAlso InStr(strRet.ToLower, "exception", CompareMethod.Text) <= 0 Then
                arrPri = Split(strRet, ";")
                With oPages.ActiveSymbol
                    RaiseEvent GetDateTimeServer()
                    .Symbol = oEncodeDecode.Decode(arrPri(0))
                    .Last = ChkVal(arrPri(2))
                    .Chg = arrPri(3)
                    .PChg = arrPri(4)
                    ' PO is kept only when it is numeric and above 0, so "0", "" or text all
                    ' become "N/A".
                    If IsNumeric(arrPri(5)) AndAlso CDbl(arrPri(5)) > 0 Then
                        .PO = arrPri(5)
                    Else
                        .PO = "N/A"
                    End If
                    ' Avg differs: non-numeric text such as "" is kept as it is, and only numeric
                    ' values of 0 or less become "N/A".
                    If Not IsNumeric(arrPri(6)) OrElse CDbl(arrPri(6)) > 0 Then
                        .Avg = arrPri(6)
                    Else
                        .Avg = "N/A"
                    End If
                    ' Fields 7 to 17 share one Try, so a bad value, for example an unparsable time
                    ' in field 13, stops the later assignments here and leaves ceiling, floor and
                    ' the rest holding earlier values.
                    Try
                        .BidVol = ChkVal(arrPri(7))
                        .OffVol = ChkVal(arrPri(10))
                        .Bid = ChkVal(arrPri(8))
                        .Off = ChkVal(arrPri(9))
                        .AccVol = ChkVal(arrPri(11))
                        .AccVal = ChkVal(arrPri(12))
                        .Time = Format(CDate(arrPri(13)), "HH:mm:ss")
                        .Ceiling = ChkVal(arrPri(14))
                        .Floor = ChkVal(arrPri(15))
                        '-- add more --
                        .Secnum = ChkVal(arrPri(16))
                        .BoardLot = CInt(arrPri(17))
                        .Row = .Row
                        .Prev = arrPri(1)
                        '-- End: add more

                        '============start: set orderbookstate and ReceivedOrderBookStateFromSC
                        If arrPri.Length >= 23 Then .OrderBookStateCode = arrPri(22)
                    Catch ex As Exception
                    End Try

                    ' Fields 22 and 23 are optional, so shorter replies leave both properties
                    ' unchanged.
                    If arrPri.Length >= 24 Then
                        If Not arrPri(23) = "" Then .ReceivedOrderBookStateFromSC = CBool(arrPri(23))
                    End If


                    ' With no previous close, change is measured against the IPO price: Last 12
                    ' and IPO 10 give Chg 2 and PChg 20. With Prev 0 and no IPO price, or Last 0,
                    ' both become 0; otherwise the server's Chg and PChg stay.
                    Try
                        If .Prev = 0 Then
                            .IPO = GetIPOPrice(.Symbol)
                        End If
                        If (.Prev = 0 AndAlso .IPO = 0) OrElse .Last = 0 Then
                            .Chg = 0
                            .PChg = 0
                        ElseIf .Prev = 0 AndAlso Not .IPO = 0 Then
                            .Chg = .Last - .IPO
                            .PChg = CDbl(.Chg) * 100 / .IPO
                        End If
                    Catch ex As Exception
                    End Try

                    ' A missing or bad field stops this block at that point; MaxPOTime changes
                    ' only for a non-empty field 18, and POTime changes only when field 19 parses
                    ' as a date.
                    Try
                        If Not arrPri(18) = "" Then MaxPOTime = arrPri(18)
                        If IsDate(arrPri(19)) Then .POTime = Format(CDate(arrPri(19)), "yyyy-MM-dd HH:mm:ss")
                        .POVol = CLng(arrPri(20))
                    Catch ex As Exception
                    End Try

                    Try
                        .BasePrice = CDbl(arrPri(21))
                    Catch ex As Exception
                    End Try
                    ' These steps run only after every field is assigned, and FlagBoardlot is
                    ' cleared before SetVolume is called.
                    FlagBoardlot = False
                    .SetVolume(Me)
                    SetActivePOTimeWs(oPages.ActiveSymbol)
                    .RefreshTextData(Me)
                End With
                ' The symbol is added to the active page once, keyed by its decoded name.
                If Not oPages.ActivePage.ListOfSymbol.ContainsKey(oPages.ActiveSymbol.Symbol) Then
                    oPages.ActivePage.ListOfSymbol.Add(oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol)
                End If
            Else
                oPages.ActiveSymbol.Symbol = oPages.ActiveSymbol.Symbol
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod.ToString(), ex)
        Finally
            ' Runs on success and failure alike. It resets the key and web-service flags, reports
            ' the page index, symbol and Row minus 2, then signals LoadComplete with an empty
            ' symbol when no active symbol exists.
            bIsKeyDown = False
            FlagGetWs = True
            RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, CByte(oPages.ActiveSymbol.Row - 2))
            If Not oPages Is Nothing Then
                If Not oPages.ActiveSymbol Is Nothing Then
                    RaiseEvent LoadComplete(oPages.ActiveSymbol.Symbol, "SET")
                Else
                    RaiseEvent LoadComplete("", "SET")
                End If
            Else
                RaiseEvent LoadComplete("", "SET")
            End If
            ' The header labels are recomputed after every reply, because the market status or
            ' server time may have moved.
            SetDisplayPOPC()
            PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Walks every symbol of every page. Symbols with an empty Bid get PO and PO volume cells
    ''' blanked. Symbols with a Bid and ReceivedOrderBookStateFromSC get PO "N/A" and POVol 0. The
    ''' model changes on all pages, but grid cells are written only for the active page, and only
    ''' when bRefreshText is False.
    ''' </summary>
    Private Sub ClearAllPoSymbol(Optional bRefreshText As Boolean = False)
        Try
            For Each oListSymbol In oPages.ListOfSymbols
                For Each item In oListSymbol.Symbols
                    If Not item.Symbol = "" Then
                        If item.Bid = "" Then
                            ' The grid shows only the active page, so rows of other pages are not
                            ' written.
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oListSymbol) AndAlso ePoAvgStyle = enumPoAvg.PO Then
                                If Not bRefreshText Then
                                    oGridList.TextMatrix(item.Row, 4) = ""
                                End If
                            End If
                            If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oListSymbol) AndAlso ePoVolAccVolStyle = enumAccVolPoVol.POVol Then
                                If Not bRefreshText Then
                                    oGridList.TextMatrix(item.Row, 9) = ""
                                End If
                            End If
                        Else
                            If item.ReceivedOrderBookStateFromSC Then
                                item.PO = "N/A"
                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oListSymbol) AndAlso ePoAvgStyle = enumPoAvg.PO Then
                                    If Not bRefreshText Then
                                        oGridList.TextMatrix(item.Row, 4) = item.PO
                                    End If
                                End If
                                item.POVol = 0
                                If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oListSymbol) AndAlso ePoVolAccVolStyle = enumAccVolPoVol.POVol Then
                                    If Not bRefreshText Then
                                        oGridList.TextMatrix(item.Row, 9) = item.POVol
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks a symbol's PO as "N/A" and POVol as 0 when it has a Bid and its POTime is empty or
    ''' falls outside the item's StartTime to EndTime. For a 09:00:00 to 09:15:00 window, a POTime
    ''' at 09:20:00 is reset and one at 09:10:00 is kept. A non-empty POTime that is not a date
    ''' changes nothing. bRefresh chooses RefreshTextMatrix over writing oGridList directly.
    ''' </summary>
    Private Sub ResetPO(ByRef oSymbol As clsSymbol, oitem As clsTimeItem, bRefresh As Boolean)
        Try
            If Not oSymbol.Symbol = "" Then
                If Not oSymbol.Bid = "" Then
                    If Not oSymbol.POTime = "" Then
                        If IsDate(oSymbol.POTime) Then
                            If CDate(oSymbol.POTime).ToString("HH:mm:ss") >= CDate(oitem.StartTime).ToString("HH:mm:ss") Then
                                ' Inside the window the values stay, so only a later POTime
                                ' reaches the Else branch.
                                If CDate(oSymbol.POTime).ToString("HH:mm:ss") <= CDate(oitem.EndTime).ToString("HH:mm:ss") Then
                                Else
                                    oSymbol.PO = "N/A"
                                    If ePoAvgStyle = enumPoAvg.PO Then
                                        If bRefresh = False Then
                                            oGridList.TextMatrix(oSymbol.Row, 4) = oSymbol.PO
                                        Else
                                            RefreshTextMatrix(oSymbol.Row, 4, oSymbol.PO)
                                        End If
                                    End If
                                    oSymbol.POVol = 0
                                    If ePoVolAccVolStyle = enumAccVolPoVol.POVol Then
                                        If bRefresh = False Then
                                            oGridList.TextMatrix(oSymbol.Row, 9) = oSymbol.POVol
                                        Else
                                            RefreshTextMatrix(oSymbol.Row, 9, oSymbol.POVol)
                                        End If
                                    End If
                                End If
                            Else
                                ' A POTime earlier than StartTime is reset the same way.
                                oSymbol.PO = "N/A"
                                If ePoAvgStyle = enumPoAvg.PO Then
                                    If bRefresh = False Then
                                        oGridList.TextMatrix(oSymbol.Row, 4) = oSymbol.PO
                                    Else
                                        RefreshTextMatrix(oSymbol.Row, 4, oSymbol.PO)
                                    End If
                                End If
                                oSymbol.POVol = 0
                                If ePoVolAccVolStyle = enumAccVolPoVol.POVol Then
                                    If bRefresh = False Then
                                        oGridList.TextMatrix(oSymbol.Row, 9) = oSymbol.POVol
                                    Else
                                        RefreshTextMatrix(oSymbol.Row, 9, oSymbol.POVol)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' An empty POTime counts as having no projected open and is reset as well.
                        If ePoAvgStyle = enumPoAvg.PO Then
                            If bRefresh = False Then
                                oGridList.TextMatrix(oSymbol.Row, 4) = "N/A"
                            Else
                                RefreshTextMatrix(oSymbol.Row, 4, "N/A")
                            End If
                        End If
                        oSymbol.PO = "N/A"
                        oSymbol.POVol = 0
                        If ePoVolAccVolStyle = enumAccVolPoVol.POVol Then
                            If bRefresh = False Then
                                oGridList.TextMatrix(oSymbol.Row, 9) = oSymbol.POVol
                            Else
                                RefreshTextMatrix(oSymbol.Row, 9, oSymbol.POVol)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & MethodBase.GetCurrentMethod.ToString(), ex)
        End Try
    End Sub

End Class
