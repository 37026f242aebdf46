' Turns each incoming broadcast line into changes to the ranking lists kept on oList, then
' rebuilds the grid from those lists. Each branch works in the same order. It splits the raw text
' to get a key and a ranking value, then loads the whole line into the shared parser oMsg with
' DataInMsg before reading any GetValue field. It then looks up the symbol's entry and creates it,
' takes over the tail of a full list, refreshes it or removes it, and finally re-sorts the list,
' because the next message's cap check reads the last element. FlagNewObj carries the "new object,
' add it once filled" decision across those steps, and the gLastValue family of strings gives each
' list its cut-off for a full list. UpdateGlobalValue, UpdateGrid and the colour setters run last,
' after the Select.
Imports clsGridList
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.EncryptCharacter
Partial Public Class wcRanking
    Inherits UserControl

    ''' <summary>
    ''' Entry point for one broadcast message. The part before the first comma is the message type,
    ''' and the rest is a payload separated by ';'. Depending on m_RankingType and RankingGroup, the
    ''' message updates one or more capped, sorted lists on oList, and the grid is then redrawn from
    ''' those lists.
    ''' </summary>
    Public Sub DataIn(ByVal data As String)
        ' Live messages are ignored while AllowGetHistorical is set and IndexListOfHistoricalDay
        ' is above 0. Nothing is redrawn and FlagSorting is left as it is.
        If Me.AllowGetHistorical AndAlso Me.IndexListOfHistoricalDay > 0 Then Exit Sub

        ' A False FlagSorting drops the message. This check comes before the Try, so leaving here
        ' does not pass through the Finally that sets FlagSorting back to True.
        If FlagSorting = False Then Exit Sub
        ' sym_code is declared outside the Select so that one value can pass from block to block.
        ' In the change ranking, the ETF, DR and derivative blocks test list membership with the
        ' field 0 value that the main board or foreign step left in it, without splitting the
        ' payload again. In the Value/Volume path, each block sets it afresh from its own split,
        ' so there it only carries the last block's key.
        Dim sym_code As String = ""
        ' CHG is filled only in the impact branch, from the parsed LE change. It is read only
        ' while the symbol is not yet in ListImpact; a listed symbol is judged by its field 16
        ' result and by the Chg re-check made after the fields are filled.
        Dim CHG As Double = 0
        ' The outer Catch at the end reports any exception that the inner handlers let through,
        ' for example a message with no payload after the comma, under the heading "Sub DataIn".
        ' In that case the redraw calls after the Select are skipped, because the exception jumps
        ' straight past them.
        Try
            ' ImpactGainer and ImpactLoser read LE messages into ListImpact, and ProjectOpenGainer
            ' and ProjectOpenLoser read PO messages into ListPO. Every other ranking type goes
            ' through RankingGroup below.
            Select Case m_RankingType
                ' Impact rankings keep at most 15 entries in oList.ListImpact and are ranked on
                ' field 16 of the raw payload. The numbers shown in the grid come from the LE
                ' fields that oMsg parses, so the value that decides the rank and the values
                ' displayed are read through two different paths.
                Case enumRankingType.ImpactGainer, enumRankingType.ImpactLoser
                    Dim arr() As String
                    ' Splitting on commas gives the message type in arr(0) and the semicolon
                    ' payload in arr(1). A line with no comma has no arr(1); for an LE line, the
                    ' split below throws and the outer Catch reports it.
                    arr = Split(data, ",")
                    ' Only LE messages feed the impact ranking, and only once oList exists and
                    ' bIsGetWsImpact is set. The type is checked before arr(1) is read, so other
                    ' message types never touch the payload.
                    If arr(0) = "LE" Then
                        ' A missing oList ends the whole call through Exit Sub, so the grid is not
                        ' redrawn for this message; the Finally still sets FlagSorting back to
                        ' True.
                        If oList Is Nothing Then Exit Sub
                        ' bIsGetWsImpact gates live updates of the impact list. While it is False,
                        ' every LE message leaves here with no list change and no redraw.
                        If oList.bIsGetWsImpact = False Then Exit Sub
                    Else
                        Exit Sub
                    End If
                    Dim arrfield() As String
                    ' Only the key and the ranking value are taken from this split; every field
                    ' stored in the entry is read from oMsg after DataInMsg has loaded the same
                    ' line.
                    arrfield = Split(arr(1), ";")
                    ' Field 0 is the symbol key and field 16 the ranking value. A payload with
                    ' fewer than 17 fields throws here, and the outer Catch reports it as a "Sub
                    ' DataIn" error.
                    If arrfield(0) = "" OrElse arrfield(16) = "" Then Exit Sub
                    ' Field 0 of the raw payload is the key passed to GetImpact. The exclusion
                    ' tests below instead use the SYMBOL field read from oMsg, so the two may
                    ' differ if the message carries different text in those places.
                    sym_code = arrfield(0)
                    ' A field 16 that is not a number makes CDbl throw here, before the inner Try
                    ' opens. The outer handler then reports it as a Sub DataIn error rather than
                    ' as a DataIn Impact error, and the redraw is skipped.
                    Dim result As Double = CDbl(arrfield(16))
                    ' oMsg must be loaded with this message before any of the GetValue calls
                    ' below.
                    oMsg.DataInMsg(data)

                    Try
                        ' cls_sym is the symbol as the parser reads it. The derivative-warrant and
                        ' DR symbol lists are matched against this value, not against the field 0
                        ' key used for lookups.
                        Dim cls_sym As String = oMsg.GetValue(Message.SET_LE.SYMBOL)
                        ' Exit Try leaves only this inner block. The message is dropped for the
                        ' list, but the grid is still redrawn after End Select. Derivative
                        ' warrants are dropped only when ExcludeDW is set; DR symbols always are.
                        If ExcludeDW AndAlso arrDerivativeWarrantSymbols.Contains(cls_sym) Then Exit Try
                        If arrListOfSymbolDR.Contains(cls_sym) Then Exit Try

                        ' A Nothing from GetImpact is treated as "not in ListImpact" and sends the
                        ' symbol down the create path. Any other result is the listed entry, which
                        ' is refreshed in place or removed below.
                        oImpact = oList.GetImpact(sym_code)

                        ' The parsed change is assigned straight to a Double. Text that cannot
                        ' convert throws into the Catch of this inner Try, which clears
                        ' FlagNewObj, reports the message, and lets the redraw after the Select
                        ' run.
                        CHG = oMsg.GetValue(Message.SET_LE.CHG)

                        ' A symbol that is not yet listed and moved the wrong way (negative CHG
                        ' for gainers, positive for losers) is dropped before any list work. A CHG
                        ' of 0 passes this check. Exit Sub here also skips the redraw.
                        If Me.m_RankingType = enumRankingType.ImpactGainer Then
                            ' Listed symbols skip this direction test. They are judged instead by
                            ' their field 16 result in the update branch and by the sign re-check
                            ' of Chg after the fields are filled. Example: an unlisted gainer with
                            ' CHG -0.4 leaves here, while a listed one with the same CHG reaches
                            ' the re-check.
                            If oImpact Is Nothing Then
                                If CHG < 0 Then
                                    Exit Sub
                                End If
                            End If

                        ElseIf Me.m_RankingType = enumRankingType.ImpactLoser Then
                            If oImpact Is Nothing Then
                                If CHG > 0 Then
                                    Exit Sub
                                End If
                            End If
                        End If

                        ' From here on, oImpact holds one of three objects: a brand-new clsImpact,
                        ' the current tail entry that is overwritten for a different symbol, or
                        ' this symbol's own listed entry. Only the first of these is added to the
                        ' list later.
                        If oImpact Is Nothing Then
                            ' For create object
                            If oList.ListImpact.Count >= 15 Then
                                ' With 15 or more entries the list is full, so a new symbol can
                                ' only replace the tail. Taking over the tail object, rather than
                                ' adding a new one, keeps the count at 15, because the reused
                                ' object is already in ListImpact and FlagNewObj is not set for
                                ' it.
                                If Me.m_RankingType = enumRankingType.ImpactGainer Then
                                    ' For gainers, only a result strictly above gLastValue
                                    ' displaces the tail, and a tie is dropped. Example with
                                    ' gLastValue "1.2": 1.5 takes over the last entry, while 1.2
                                    ' or 1.1 is ignored.
                                    If result <= CDbl(gLastValue) Then
                                        ' Not get item to list
                                        Exit Sub
                                    ElseIf result > CDbl(gLastValue) Then
                                        ' Get last item of list to update
                                        oImpact = oList.ListImpact.Item(oList.ListImpact.Count - 1)
                                    End If
                                ElseIf Me.m_RankingType = enumRankingType.ImpactLoser Then
                                    ' Losers mirror this: only a result strictly below gLastValue
                                    ' displaces the tail. Example with gLastValue "-0.8": -1.1
                                    ' takes over the last entry, while -0.8 or -0.5 is ignored.
                                    If result < CDbl(gLastValue) Then
                                        ' Get last item of list to update
                                        oImpact = oList.ListImpact.Item(oList.ListImpact.Count - 1)
                                    ElseIf result >= CDbl(gLastValue) Then
                                        ' Not get item to list
                                        Exit Sub
                                    End If
                                End If
                            Else

                                ' While there is room, a gainer needs a positive result and a
                                ' loser a negative one. A result of exactly 0 never enters either
                                ' list.
                                If Me.m_RankingType = enumRankingType.ImpactGainer Then
                                    ' Example: while fewer than 15 are listed, an unlisted gainer
                                    ' whose field 16 is 0.3 goes on to be created. One at -0.2 or
                                    ' at 0 ends the call, and Exit Sub also skips the redraw.
                                    If result <= 0 Then
                                        Exit Sub
                                    End If
                                ElseIf Me.m_RankingType = enumRankingType.ImpactLoser Then
                                    If result >= 0 Then
                                        Exit Sub
                                    End If
                                End If
                                ' FlagNewObj marks oImpact as a fresh object that still has to be
                                ' added to ListImpact once its fields are filled.
                                oImpact = New clsImpact
                                ' FlagNewObj is set only after every rejection test in this branch
                                ' has passed. Between here and the Add, the only ways out are the
                                ' sign re-check and the Catch, and both clear the flag before
                                ' leaving.
                                FlagNewObj = True
                            End If


                        Else
                            ' For update object from list
                            Dim idxSymbol As Integer = 0

                            ' An already listed symbol whose result has fallen to 0 or changed
                            ' sign leaves the list instead of being updated.
                            If Me.m_RankingType = enumRankingType.ImpactGainer Then

                                ' The removal test uses the field 16 result, not the parsed CHG. A
                                ' listed gainer can therefore leave the ranking when its ranking
                                ' value drops to 0, even if its price change is still positive.
                                If result <= 0 Then
                                    ' Remove takes out the exact object that GetImpact returned.
                                    ' The symbol drops off the ranking at once, instead of staying
                                    ' until a stronger symbol displaces it.
                                    oList.ListImpact.Remove(oImpact)
                                    ' Re-sorting after Remove keeps the last element the
                                    ' lowest-ranked one, which the cap check depends on.
                                    oList.ListImpact.Sort(AddressOf SortListImpact)
                                    ' After a removal the list is one shorter, and the grid row at
                                    ' Count + 2 is blanked across columns 1 to 11. With 4 entries
                                    ' left, row 6 is cleared. With more than 9 entries left, no
                                    ' row is cleared here.
                                    If oList.ListImpact.Count <= 9 Then
                                        ' Worked example: a removal that leaves 0 entries blanks
                                        ' row 0 + 2 = 2, and one that leaves 9 entries blanks row
                                        ' 11. Since Count is never negative, the smallest row this
                                        ' can give is 2.
                                        idxSymbol = oList.ListImpact.Count + 2
                                        If idxSymbol <= 1 Then idxSymbol = 2
                                        ' Columns 1 to 11 are the Symbol through Value columns of
                                        ' enumColumn, so the whole freed row is emptied. A Byte
                                        ' counter is wide enough for this range.
                                        For i As Byte = 1 To 11
                                            RefreshTextMatrix(idxSymbol, i, "")
                                        Next
                                    End If
                                    ' Exit Try skips filling and re-adding the removed object; the
                                    ' redraw after End Select still runs.
                                    Exit Try
                                End If

                            ElseIf Me.m_RankingType = enumRankingType.ImpactLoser Then

                                ' Exit
                                If result >= 0 Then
                                    oList.ListImpact.Remove(oImpact)
                                    oList.ListImpact.Sort(AddressOf SortListImpact)
                                    If oList.ListImpact.Count <= 9 Then
                                        idxSymbol = oList.ListImpact.Count + 2
                                        If idxSymbol <= 1 Then idxSymbol = 2
                                        For i As Byte = 1 To 11
                                            RefreshTextMatrix(idxSymbol, i, "")
                                        Next
                                    End If
                                    Exit Try
                                End If

                            End If

                        End If

                        ' Set object
                        With oImpact
                            ' The SYMBOL field is written on every path that gets here. This is
                            ' what turns a reused tail object into the new symbol's entry; its
                            ' previous symbol's values are overwritten field by field below.
                            .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                            ' Impact is read through the parser's IMPACT index, while admission,
                            ' replacement and removal were decided on field 16 of the raw split.
                            .Impact = ChkVal(oMsg.GetValue(Message.SET_LE.IMPACT))
                            .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                            .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                            .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                            .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                            .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                            .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                            .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                            .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                            .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))

                            ' BoardLot, Ceiling and Floor are read by position from the end of the
                            ' message (fifth, third and second from last). They therefore do not
                            ' depend on the Message.SET_LE field indexes.
                            .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                            .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                            .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                            ' When PREV arrives as 0, the value seven fields from the end is used
                            ' as the previous price and CHG is recomputed from it. Example: Last
                            ' 10.5 and a fallback of 10 give Chg 0.5. If the fallback is also 0,
                            ' Prev and Chg stay as received.
                            If CDbl(.Prev) = 0 Then
                                ' The fallback previous price is GetValue(GetFieldCount - 7),
                                ' which is GetValue(33) in a 40-field message. It replaces Prev
                                ' before Chg is rebuilt from Last.
                                .Prev = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7))
                                If CDbl(.Prev) > 0 Then
                                    .Chg = CStr(CDbl(.Last) - CDbl(.Prev))
                                End If
                            End If
                            ' PChg is set only when Prev and Chg are both non-zero, which avoids
                            ' dividing by zero. Otherwise it keeps whatever value the object
                            ' already held. Example: Chg 0.5 and Prev 10 give PChg 5.
                            If CDbl(.Prev) <> 0 AndAlso CDbl(.Chg) <> 0 Then
                                ' PChg is the change as a percentage of the previous price.
                                ' Example: Chg -0.3 on Prev 12 gives -2.5; a negative change gives
                                ' a negative percentage.
                                .PChg = (CDbl(.Chg) * 100) / CDbl(.Prev)
                            End If
                        End With
                        ' The sign is checked again on the filled object, because Chg may have
                        ' been recomputed from the fallback previous price. Exit Sub here skips
                        ' the add, the sort and the redraw; the Finally still runs.
                        If Me.m_RankingType = enumRankingType.ImpactGainer Then
                            ' Example: a gainer whose PREV arrived as 0, with Last 9.8 and a
                            ' fallback of 10, now has Chg -0.2. It is not added, and the list is
                            ' not re-sorted for this message.
                            If CDbl(oImpact.Chg) < 0 Then
                                Me.FlagNewObj = False
                                Exit Sub
                            End If
                        ElseIf Me.m_RankingType = enumRankingType.ImpactLoser Then
                            If CDbl(oImpact.Chg) > 0 Then
                                Me.FlagNewObj = False
                                Exit Sub
                            End If
                        End If
                        ' Only a freshly created object is added. A reused tail entry or an
                        ' existing entry is already in the list. FlagNewObj is a class member, so
                        ' clearing it keeps a later message from adding its object a second time.
                        If Me.FlagNewObj Then
                            ' Add puts the new object at the end of ListImpact. The Sort that
                            ' follows moves it into its ranked place before the next message's cap
                            ' check reads the last element.
                            oList.ListImpact.Add(oImpact)
                            Me.FlagNewObj = False
                        End If

                        ' Sorted after every change, so the last element is the one taken over
                        ' when the list is full on the next message.
                        oList.ListImpact.Sort(AddressOf SortListImpact)

                    Catch ex As Exception
                        ' Clearing FlagNewObj here matters because the flag is a class member. A
                        ' stale True would make the next message's path add its reused tail entry
                        ' or listed entry to the list a second time.
                        Me.FlagNewObj = False
                        ' The error text carries the raw message after " ## ". After this handler
                        ' the Select ends normally, so the redraw after End Select still runs for
                        ' the failed message.
                        RaiseEvent SendErrorMsg("DataIn Impact : ", ex.Message & " ## " & data)
                    End Try



                ' Projected-open rankings keep up to 25 entries in ListPO and are ranked on the
                ' parsed Density field. Admission, tail replacement and removal mirror the impact
                ' branch, with a reset of the list at the start of each ATO/ATC window added.
                Case enumRankingType.ProjectOpenGainer, enumRankingType.ProjectOpenLoser
                    Dim arr() As String
                    ' As in the impact branch, arr(0) is the message type and arr(1) the semicolon
                    ' payload. A PO line with no comma throws when arr(1) is read, and the outer
                    ' Catch reports it.
                    arr = Split(data, ",")
                    ' result, pTime and idxSymbol are declared outside the inner Try, so that the
                    ' window check, the cap checks and the removal step can all use them.
                    Dim result As Double
                    Dim pTime As String
                    Dim idxSymbol As Integer
                    ' Projected-open rankings use only PO messages, and only once oList exists and
                    ' bIsGetWsPo is set.
                    If arr(0) = "PO" Then
                        ' Without oList, or before bIsGetWsPo is set, a PO message ends the call
                        ' through Exit Sub, with no list change and no redraw.
                        If oList Is Nothing Then Exit Sub
                        If oList.bIsGetWsPo = False Then Exit Sub
                    Else
                        Exit Sub
                    End If
                    Dim arrfield() As String
                    ' Only fields 0 and 7 of this split are checked. Every value that is stored is
                    ' read from oMsg after DataInMsg has loaded the same line.
                    arrfield = Split(arr(1), ";")
                    ' Field 0 must be present and field 7 non-empty. A payload shorter than 8
                    ' fields throws, and the outer Catch reports it.
                    If arrfield(0) = "" OrElse arrfield(7) = "" Then Exit Sub
                    ' oMsg is loaded before the inner Try opens, so an exception from DataInMsg
                    ' here reaches the outer handler. Failures after this point are swallowed by
                    ' this branch's silent Catch.
                    oMsg.DataInMsg(data)

                    Try
                        ' In PO messages the symbol name is the last field, not a fixed index.
                        Dim cls_sym As String = oMsg.GetValue(oMsg.GetFieldCount - 1)
                        ' Unlike the impact branch, PO also drops warrants when ExcludeW is set.
                        ' All three exclusion tests use the last field of the message, not the
                        ' FIELD0 key used for lookups.
                        If ExcludeDW AndAlso arrDerivativeWarrantSymbols.Contains(cls_sym) Then Exit Try
                        If arrListOfSymbolDR.Contains(cls_sym) Then Exit Try
                        If ExcludeW AndAlso arrListOfSymbolW.Contains(cls_sym) Then Exit Try

                        ' Eight characters from index 11 of the Time field are taken as the
                        ' HH:mm:ss time of the message. A shorter string throws, and the Catch
                        ' below drops the message silently. The same time is published as
                        ' TimeServer.
                        pTime = oMsg.GetValue(Message.SET_PO.Time).Substring(11, 8)

                        ' TimeServer is updated as soon as the Time field yields a time, even if
                        ' the symbol is rejected further down. A message whose Time field is too
                        ' short throws before this line and leaves TimeServer unchanged.
                        Me.TimeServer = pTime

                        ' Each clsATOATC is a time window from StartTime to EndTime, both ends
                        ' included. The first message whose time falls inside a window that is not
                        ' yet Active clears the PO list and grid once and resets the display.
                        ' Active then stays True for the rest of the window and goes back to False
                        ' outside it, so the next entry into the window clears again. The end test
                        ' compares zero-padded HH:mm:ss strings, which sort in time order.
                        For Each oATOATC As clsATOATC In oListATOATC.ListATOATC
                            ' Example: for a window from 09:55:00 to 10:00:00, message times of
                            ' 09:57:30 and exactly 10:00:00 both match, while 10:00:01 falls
                            ' outside and sets Active to False.
                            If CDate(pTime) >= CType(oATOATC.StartTime, Date).ToString("HH:mm:ss") AndAlso CDate(pTime).ToString("HH:mm:ss") <= CType(oATOATC.EndTime, Date).ToString("HH:mm:ss") Then
                                If oATOATC.Active = False Then
                                    ' Because ListPO is cleared before the symbol is looked up,
                                    ' the message that opens a window is checked against an empty
                                    ' list. It therefore enters as a new object if its Density
                                    ' passes the sign test.
                                    oList.ListPO.Clear()
                                    Me.ClearGrid()
                                    Me.SetDisplayPOPC()
                                    ' ClearGrid, SetDisplayPOPC and Refresh run in that order, so
                                    ' the emptied layout is painted at once instead of waiting for
                                    ' the redraw at the end of DataIn.
                                    Me.PictureBox1.Refresh()
                                End If
                                oATOATC.Active = True
                            Else
                                oATOATC.Active = False
                            End If
                        Next

                        Dim po_sym_code As String = ""
                        ' FIELD0 is the lookup key for GetPO and is also written to Secnum below.
                        ' The displayed Symbol comes from the last field of the message instead.
                        po_sym_code = oMsg.GetValue(Message.SET_PO.FIELD0)
                        ' The ranking value for projected open is the Density field, which is also
                        ' stored as PercentChg below.
                        result = CDbl(oMsg.GetValue(Message.SET_PO.Density))

                        ' A Nothing from GetPO sends the symbol down the create path. Any other
                        ' result is its listed entry, which is refreshed or removed.
                        oPO = oList.GetPO(po_sym_code)

                        If oPO Is Nothing Then
                            ' For create object
                            If oList.ListPO.Count >= 25 Then
                                ' Example with 25 entries and gLastValue "1.5": a projected gainer
                                ' at 1.8 overwrites the tail entry, while one at 1.5 or 1.2 ends
                                ' the call through Exit Sub without a redraw.
                                If Me.m_RankingType = enumRankingType.ProjectOpenGainer Then
                                    If result <= CDbl(gLastValue) Then
                                        ' Not get item to list
                                        Exit Sub
                                    ElseIf result > CDbl(gLastValue) Then
                                        ' Get last item of list to update
                                        oPO = oList.ListPO.Item(oList.ListPO.Count - 1)
                                    End If
                                ElseIf Me.m_RankingType = enumRankingType.ProjectOpenLoser Then
                                    ' Losers mirror this. With gLastValue "-2", a value of -2.5
                                    ' takes over the tail entry, while -2 or -1 ends the call with
                                    ' no redraw.
                                    If result < CDbl(gLastValue) Then
                                        ' Get last item of list to update
                                        oPO = oList.ListPO.Item(oList.ListPO.Count - 1)
                                    ElseIf result >= CDbl(gLastValue) Then
                                        ' Not get item to list
                                        Exit Sub
                                    End If
                                End If
                            Else

                                ' While there is room, zero and wrong-sign values never enter.
                                If Me.m_RankingType = enumRankingType.ProjectOpenGainer Then
                                    ' Example: while fewer than 25 are listed, a projected gainer
                                    ' at 0.6 is created, while one at 0 or -0.6 ends the call with
                                    ' no redraw.
                                    If result <= 0 Then
                                        Exit Sub
                                    End If
                                ElseIf Me.m_RankingType = enumRankingType.ProjectOpenLoser Then
                                    If result >= 0 Then
                                        Exit Sub
                                    End If
                                End If
                                ' A new clsPO starts with empty strings for Symbol, Secnum, Chg,
                                ' PercentChg, Time and MaxTimePO. FlagNewObj then asks for it to
                                ' be added once its fields are filled.
                                oPO = New clsPO
                                FlagNewObj = True
                            End If
                        Else

                            ' For update object from list
                            idxSymbol = 0

                            If Me.m_RankingType = enumRankingType.ProjectOpenGainer Then

                                ' A listed symbol whose value reaches 0 or changes sign is
                                ' removed. The grid row just past the remaining entries is blanked
                                ' when 19 or fewer remain, and column 8 is cleared only when
                                ' DisplayPOVol is set.
                                If result <= 0 Then
                                    ' Removal uses the same Density value that ranks the list. A
                                    ' projected gainer whose Density reaches 0 therefore leaves
                                    ' the list at once and is not re-filled.
                                    oList.ListPO.Remove(oPO)
                                    oList.ListPO.Sort(AddressOf SortListPO)
                                    If oList.ListPO.Count <= 19 Then
                                        ' Example: 12 entries left blanks row 14. With 20 or more
                                        ' left, no row is blanked here and the grid is left to the
                                        ' redraw.
                                        idxSymbol = oList.ListPO.Count + 2
                                        If idxSymbol <= 1 Then idxSymbol = 2
                                        RefreshTextMatrix(idxSymbol, 1, "")
                                        RefreshTextMatrix(idxSymbol, 2, "")
                                        RefreshTextMatrix(idxSymbol, 3, "")
                                        RefreshTextMatrix(idxSymbol, 4, "")
                                        RefreshTextMatrix(idxSymbol, 5, "")
                                        RefreshTextMatrix(idxSymbol, 6, "")
                                        RefreshTextMatrix(idxSymbol, 7, "")
                                        If DisplayPOVol Then RefreshTextMatrix(idxSymbol, 8, "")
                                    End If
                                    Exit Try
                                End If

                            ElseIf Me.m_RankingType = enumRankingType.ProjectOpenLoser Then

                                ' Exit
                                If result >= 0 Then
                                    ' A projected loser leaves when its Density reaches 0 or turns
                                    ' positive. The same row blanking follows, including column 8
                                    ' only when DisplayPOVol is set.
                                    oList.ListPO.Remove(oPO)
                                    oList.ListPO.Sort(AddressOf SortListPO)
                                    If oList.ListPO.Count <= 19 Then
                                        idxSymbol = oList.ListPO.Count + 2
                                        If idxSymbol <= 1 Then idxSymbol = 2
                                        RefreshTextMatrix(idxSymbol, 1, "")
                                        RefreshTextMatrix(idxSymbol, 2, "")
                                        RefreshTextMatrix(idxSymbol, 3, "")
                                        RefreshTextMatrix(idxSymbol, 4, "")
                                        RefreshTextMatrix(idxSymbol, 5, "")
                                        RefreshTextMatrix(idxSymbol, 6, "")
                                        RefreshTextMatrix(idxSymbol, 7, "")
                                        If DisplayPOVol Then RefreshTextMatrix(idxSymbol, 8, "")
                                    End If
                                    Exit Try
                                End If


                            End If
                        End If

                        ' Set object
                        With oPO
                            .Secnum = oMsg.GetValue(Message.SET_PO.FIELD0)
                            .PoPrice = ChkVal(oMsg.GetValue(Message.SET_PO.PoPrice))
                            ' Chg is the projected price minus FIELD4, the value also stored as
                            ' Prev. Example: a PoPrice of 25.5 and a FIELD4 of 25 give Chg 0.5.
                            .Chg = CStr(ChkVal(oMsg.GetValue(Message.SET_PO.PoPrice)) - ChkVal(oMsg.GetValue(Message.SET_PO.FIELD4)))
                            ' PercentChg holds the Density value, the same number that ranked the
                            ' entry, stored as text in the String property.
                            .PercentChg = ChkVal(oMsg.GetValue(Message.SET_PO.Density))
                            .High = ChkVal(oMsg.GetValue(Message.SET_PO.HIGH))
                            .Low = ChkVal(oMsg.GetValue(Message.SET_PO.LOW))
                            ' Time is cut the same way as pTime above, so it holds the HH:mm:ss
                            ' part of this message's Time field.
                            .Time = oMsg.GetValue(Message.SET_PO.Time).Substring(11, 8)
                            ' Prev is the same FIELD4 value that Chg was computed against, so the
                            ' stored Chg equals PoPrice minus Prev.
                            .Prev = ChkVal(oMsg.GetValue(Message.SET_PO.FIELD4))
                            ' Symbol and BoardLot come from the last and second-to-last fields.
                            .Symbol = oMsg.GetValue(oMsg.GetFieldCount() - 1)
                            ' BoardLot takes the second-to-last field without ChkVal, so the text
                            ' is converted directly into the Integer property.
                            .BoardLot = oMsg.GetValue(oMsg.GetFieldCount - 2)
                            .POVol = ChkVal(oMsg.GetValue(Message.SET_PO.POVol))

                        End With

                        ' Only a new clsPO is appended. An object taken over from the tail is
                        ' already in ListPO, so a full list stays at 25 entries.
                        If Me.FlagNewObj Then
                            oList.ListPO.Add(oPO)
                            Me.FlagNewObj = False
                        End If

                        ' ListPO is re-sorted after every fill so that the next message's cap
                        ' check finds the right entry last. Any exception in this branch falls
                        ' into the empty Catch below: it raises no error event, and the redraw
                        ' after the Select still runs.
                        oList.ListPO.Sort(AddressOf SortListPO)


                    Catch ex As Exception
                    End Try


                ' Every other ranking type is routed by RankingGroup. MAIN_BOARD_TFEX handles LE
                ' messages for the stock boards, TFEX handles 3S, 3N and 3X, and MOST_SWING passes
                ' the message on to DataIn_MostSwing.
                Case Else

                    ' This Try covers the whole group dispatch. Exceptions that the inner handlers
                    ' do not catch are reported as a GroupMainboard and GroupTFEX error, after
                    ' which the redraw still runs.
                    Try
                        ' MAIN_BOARD_TFEX handles LE messages for the stock boards. One LE message
                        ' can update several lists in turn: main board, then foreign, ETF, DR,
                        ' derivative warrant and MAI. Each is gated by its FlagStart flag and its
                        ' own bIsGetWs flag on oList, and each has its own Try, so a failure in
                        ' one is reported and the next still runs.
                        If Me.RankingGroup = enumRankingGroup.MAIN_BOARD_TFEX Then ' MainBoard and TFEX

                            Dim arr() As String
                            ' This split is taken once for the group. The foreign block and the
                            ' Value/Volume blocks split arr(1) again themselves, while the ETF, DR
                            ' and derivative change blocks reuse the arrfield left by the main
                            ' board step.
                            arr = Split(data, ",")

                            ' Inside this Try, an Exit Try at this level ends all the remaining
                            ' board blocks for the message at once. An Exit Select anywhere inside
                            ' leaves the Select and goes straight to the redraw.
                            Try
                                If arr(0) = "LE" Then
                                    ' A missing oList skips every board block but still lets the
                                    ' redraw run. The impact and PO branches differ here: they
                                    ' leave with Exit Sub.
                                    If oList Is Nothing Then Exit Try
                                    ' With the standard template, main board updates wait until
                                    ' bIsGetWsMainboard is set. Messages other than LE fall
                                    ' through to the redraw without changing any list.
                                    If Me.bIsStanddardTemplate AndAlso oList.bIsGetWsMainboard = False Then Exit Try

                                    ' The ranking kind comes from the name of Me.Type, matched
                                    ' without regard to case. Names containing Gainer or Loser
                                    ' rank by change; names containing Volume or Value rank by
                                    ' field 7. Any other name ends the call without a redraw.
                                    If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 OrElse InStr(Me.Type.ToString, "Loser", CompareMethod.Text) > 0 Then

                                        Dim arrfield() As String
                                        arrfield = Split(arr(1), ";")
                                        ' For change rankings the value is field 11. Fewer than 12
                                        ' fields throws, and the enclosing Catch reports it. An
                                        ' empty field 0 or 11 leaves this whole section, so none
                                        ' of the board blocks below run without them.
                                        If arrfield(0) = "" OrElse arrfield(11) = "" Then Exit Try
                                        sym_code = arrfield(0)
                                        ' A field 11 that is not a number throws here. It is
                                        ' reported as a Gainer/Loser/Value/Volume error, and none
                                        ' of the board blocks run for the message.
                                        Dim result As Double = CDbl(arrfield(11))

                                        ' This inner Try confines the main board step. Any Exit
                                        ' Try or exception inside it still lets the foreign, ETF,
                                        ' DR, derivative and MAI blocks run for the same message.
                                        Try
                                            ' Foreign symbols are kept out of the main board list;
                                            ' the foreign block below takes them.
                                            If CheckSymbolForeign(sym_code) Then Exit Try

                                            ' oMsg is loaded only after the foreign test passes.
                                            ' Each later block loads it again itself before
                                            ' reading fields, so none of them depend on this call.
                                            oMsg.DataInMsg(data)
                                            Dim cls_sym As String = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                            If ExcludeDW AndAlso arrDerivativeWarrantSymbols.Contains(cls_sym) Then Exit Try
                                            If arrListOfSymbolDR.Contains(cls_sym) Then Exit Try
                                            ' All ETF categories are kept out of the main board
                                            ' list regardless of the Exclude flags, because the
                                            ' ETF block ranks them separately. DR symbols are
                                            ' always kept out, and warrants are kept out when
                                            ' ExcludeW is set.
                                            If arrListOfSymbolETF.Contains(cls_sym) OrElse _
                                               arrListOfSymbol1R_ETF.Contains(cls_sym) OrElse _
                                               arrListOfSymbol2L_ETF.Contains(cls_sym) OrElse _
                                               arrListOfSymbol2R_ETF.Contains(cls_sym) Then Exit Try
                                            If ExcludeW AndAlso arrListOfSymbolW.Contains(cls_sym) Then Exit Try
                                            ' The trading sign, fourth field from the end,
                                            ' separates the boards. The main board takes only "A"
                                            ' and the MAI block only "S", so no symbol is ranked
                                            ' on both.
                                            Dim trading_sign As String = oMsg.GetValue(oMsg.GetFieldCount - 4)
                                            ' Example: a symbol whose fourth field from the end is
                                            ' "S" goes no further in the main board step, but the
                                            ' MAI block below can still rank it.
                                            If Not trading_sign = "A" Then Exit Try
                                            Dim _LAST As Double = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                            Dim _CHG As Double = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                            ' Skipped when LAST equals CHG, which includes the
                                            ' case where both are 0.
                                            If _LAST = _CHG Then Exit Try

                                            Dim _PREV As Double = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                            ' PrvFromService is filled only when PREV is 0 and
                                            ' stays 0 otherwise. A symbol with neither a PREV nor
                                            ' a fallback has no base for a percentage and is
                                            ' skipped.
                                            Dim PrvFromService As Single
                                            ' Example: PREV 0 with a fallback of 8.5 keeps the
                                            ' symbol, and PrvFromService 8.5 is used when the
                                            ' fields are filled; a fallback of 0 drops it from the
                                            ' main board step.
                                            If _PREV = 0 Then
                                                PrvFromService = CSng(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7)))
                                                If PrvFromService = 0 Then Exit Try
                                            End If
                                            ' With FilterAvgValue5, symbols whose AvgValue5 is
                                            ' below 10000, in that field's units, are not ranked.
                                            If FilterAvgValue5 Then
                                                Dim AvgValue5 As Double
                                                AvgValue5 = ChkVal(oMsg.GetValue(Message.SET_LE.AvgValue5))
                                                ' Example: with FilterAvgValue5 set, an AvgValue5 of
                                                ' 9500 is dropped and one of exactly 10000 passes,
                                                ' since only values below 10000 are cut.
                                                If AvgValue5 < 10000 Then Exit Try
                                            End If

                                            ' A Nothing from GetMainboard routes the symbol to the
                                            ' create path. Otherwise its listed entry is refreshed
                                            ' in place or removed.
                                            oMainboard = oList.GetMainboard(sym_code)

                                            If oMainboard Is Nothing Then
                                                ' For create object
                                                If oList.ListMainboard.Count >= 15 Then
                                                    ' Gainer or loser is decided again from the Type
                                                    ' name. A name containing Gainer is treated as a
                                                    ' gainer here, and any other name that reached this
                                                    ' section, such as one containing Loser, is treated
                                                    ' as a loser.
                                                    If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                        ' Example with 15 entries and gLastValue "4.2": a
                                                        ' field 11 value of 5 overwrites the tail entry of
                                                        ' ListMainboard, while 4.2 or 3 is ignored by the
                                                        ' main board step only.
                                                        If result <= CDbl(gLastValue) Then
                                                            ' Not get item to list
                                                            Exit Try
                                                        ElseIf result > CDbl(gLastValue) Then
                                                            ' Get last item of list to update
                                                            oMainboard = oList.ListMainboard.Item(oList.ListMainboard.Count - 1)
                                                        End If
                                                    Else
                                                        ' Losers take over the tail only strictly below the
                                                        ' cut-off. With gLastValue "-4.2", a value of -5
                                                        ' takes it and -4.2 is ignored.
                                                        If result < CDbl(gLastValue) Then
                                                            ' Get last item of list to update
                                                            oMainboard = oList.ListMainboard.Item(oList.ListMainboard.Count - 1)
                                                        ElseIf result >= CDbl(gLastValue) Then
                                                            ' Not get item to list
                                                            Exit Try
                                                        End If
                                                    End If

                                                Else

                                                    ' A new symbol's direction is tested on PCHG from
                                                    ' the parsed message rather than on field 11, and
                                                    ' zero never enters. A non-numeric PCHG throws and
                                                    ' is reported.
                                                    Dim CHG_VALUE As Double = CType(oMsg.GetValue(Message.SET_LE.PCHG), Double)
                                                    ' Example: while the list has room, a PCHG of 1.8
                                                    ' admits a gainer and -0.5 admits a loser, but a
                                                    ' PCHG of 0 is turned away for both.
                                                    If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                        If CHG_VALUE <= 0 Then
                                                            Exit Try
                                                        End If
                                                    Else
                                                        If CHG_VALUE >= 0 Then
                                                            Exit Try
                                                        End If
                                                    End If

                                                    ' A new clsMainboard starts with empty Symbol, Chg
                                                    ' and PercentChg and zero numbers until the fields
                                                    ' below are filled.
                                                    oMainboard = New clsMainboard
                                                    FlagNewObj = True
                                                End If
                                            Else
                                                ' For update object from list
                                                Dim idxSymbol As Integer = 0

                                                ' A listed symbol whose field 11 value reaches 0 or
                                                ' changes sign is removed. The freed grid row is
                                                ' blanked when 9 or fewer entries remain.
                                                If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                    ' Example: a listed gainer whose field 11 falls to
                                                    ' -0.1 is removed; with 7 entries left, row 9 of the
                                                    ' grid is blanked across all eleven columns.
                                                    If result <= 0 Then
                                                        ' Remove works on the object that GetMainboard
                                                        ' returned, so the entry leaves the list before the
                                                        ' re-sort puts the survivors back in order.
                                                        oList.ListMainboard.Remove(oMainboard)
                                                        oList.ListMainboard.Sort(AddressOf SortListMainboard)
                                                        If oList.ListMainboard.Count <= 9 Then
                                                            idxSymbol = oList.ListMainboard.Count + 2
                                                            If idxSymbol <= 1 Then idxSymbol = 2
                                                            For i As Byte = 1 To 11
                                                                RefreshTextMatrix(idxSymbol, i, "")
                                                            Next
                                                        End If
                                                        ' Exit Select leaves the whole Select Case, not just
                                                        ' this Try. The foreign, ETF, DR, derivative and MAI
                                                        ' blocks are not run for this message, and the
                                                        ' redraw after End Select follows.
                                                        Exit Select
                                                    End If
                                                Else

                                                    ' Exit
                                                    If result >= 0 Then
                                                        ' Losers leave when field 11 reaches 0 or turns
                                                        ' positive, with the same row blanking and the same
                                                        ' Exit Select past the later board blocks.
                                                        oList.ListMainboard.Remove(oMainboard)
                                                        oList.ListMainboard.Sort(AddressOf SortListMainboard)
                                                        If oList.ListMainboard.Count <= 9 Then
                                                            idxSymbol = oList.ListMainboard.Count + 2
                                                            If idxSymbol <= 1 Then idxSymbol = 2
                                                            For i As Byte = 1 To 11
                                                                RefreshTextMatrix(idxSymbol, i, "")
                                                            Next
                                                        End If
                                                        Exit Select
                                                    End If
                                                End If


                                            End If

                                            ' Set object
                                            With oMainboard
                                                ' Every field is overwritten here, whether the
                                                ' object is new, a reused tail entry or this
                                                ' symbol's own entry. A reused tail therefore keeps
                                                ' nothing of the symbol it held before.
                                                .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                ' Chg and PercentChg are String properties, so the
                                                ' ChkVal results are stored as text. The fallback
                                                ' below converts Chg back with CDbl before dividing.
                                                .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                ' BoardLot, Ceiling and Floor are taken by position
                                                ' from the end of the message, the same way as in
                                                ' the impact branch.
                                                .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                ' PrvFromService is above 0 only when PREV was 0, so
                                                ' this branch rebuilds Prev, Chg and PercentChg from
                                                ' the fallback. Example: Last 12 and a fallback of
                                                ' 10 give Chg 2 and PercentChg 20.
                                                If .Prev = 0 AndAlso PrvFromService > 0 Then
                                                    .Prev = PrvFromService
                                                    .Chg = CStr(.Last - .Prev)
                                                    ' The percentage is taken against the fallback Prev.
                                                    ' Example: Last 9 and a Prev of 10 give Chg -1 and
                                                    ' PercentChg -10.
                                                    .PercentChg = CStr((CDbl(.Chg) * 100) / .Prev)
                                                End If

                                            End With

                                            ' Clearing the flag right after the Add keeps a later
                                            ' block's reused or listed object from being added as
                                            ' well.
                                            If FlagNewObj Then
                                                oList.ListMainboard.Add(oMainboard)
                                                FlagNewObj = False
                                            End If

                                            ' SortListMainboard orders this list, and below it
                                            ' also orders the foreign, ETF, DR, derivative and MAI
                                            ' lists, since they all hold clsMainboard entries.
                                            oList.ListMainboard.Sort(AddressOf SortListMainboard)

                                        Catch ex As Exception
                                            ' The raw message is appended to the error text so the
                                            ' failing input can be seen.
                                            RaiseEvent SendErrorMsg("DataIn Mainboard Gainer : ", ex.Message & " ## " & data)
                                        End Try

                                        ' The foreign list takes only symbols that
                                        ' CheckSymbolForeign accepts, ranked by field 11 against
                                        ' its own cut-off, gLastValue_Foreign. There is no
                                        ' trading-sign test and no fallback previous price here:
                                        ' PREV must be above 0.
                                        If FlagStartForeign = True Then
                                            ' The foreign block runs after the main board step
                                            ' whatever that step did, unless the step left through
                                            ' Exit Select after a removal.
                                            Try
                                                ' arrfield is split again from the same payload, so
                                                ' this block does not depend on how far the main
                                                ' board block got.
                                                arrfield = Split(arr(1), ";")

                                                If arrfield(0) = "" OrElse arrfield(11) = "" Then Exit Try

                                                If oList Is Nothing Then Exit Try
                                                ' bIsGetWsForeign gates this list separately from
                                                ' bIsGetWsMainboard, so the foreign ranking can
                                                ' start updating at a different time from the main
                                                ' board.
                                                If oList.bIsGetWsForeign = False Then Exit Try

                                                sym_code = arrfield(0)
                                                result = CDbl(arrfield(11))

                                                ' This is the reverse of the main board test: only
                                                ' symbols that CheckSymbolForeign accepts get past
                                                ' this point.
                                                If CheckSymbolForeign(sym_code) = False Then Exit Try
                                                oMsg.DataInMsg(data)
                                                Dim cls_sym As String = oMsg.GetValue(Message.SET_LE.SYMBOL)

                                                ' Unlike the main board step, this block does not
                                                ' test ExcludeW, the ETF lists or the trading sign.
                                                ' Only warrants under ExcludeDW and DR symbols are
                                                ' dropped.
                                                If ExcludeDW AndAlso arrDerivativeWarrantSymbols.Contains(cls_sym) Then Exit Try
                                                If arrListOfSymbolDR.Contains(cls_sym) Then Exit Try

                                                Dim _LAST As Double = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                Dim _CHG As Double = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                If _LAST = _CHG Then Exit Try
                                                Dim _PREV As Double = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                ' Example: a foreign symbol whose PREV is 0 is
                                                ' dropped here, even when a previous price is
                                                ' present seven fields from the end.
                                                If _PREV <= 0 Then Exit Try

                                                ' CHG_VALUE is read before the filter below so that
                                                ' the create path can test its sign. A PCHG that is
                                                ' not a number throws into this block's Catch and is
                                                ' reported.
                                                Dim CHG_VALUE As Double = CDbl(oMsg.GetValue(Message.SET_LE.PCHG))
                                                If FilterAvgValue5 Then
                                                    Dim AvgValue5 As Double
                                                    AvgValue5 = ChkVal(oMsg.GetValue(Message.SET_LE.AvgValue5))
                                                    If AvgValue5 < 10000 Then Exit Try
                                                End If
                                                oForeign = oList.GetForeign(sym_code)

                                                ' Cap, replacement and removal follow the main board
                                                ' rules, using ListForeign and gLastValue_Foreign.
                                                If oForeign Is Nothing Then
                                                    ' For create object
                                                    If oList.ListForeign.Count >= 15 Then
                                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                            ' Example with 15 entries and gLastValue_Foreign
                                                            ' "2.5": a field 11 value of 3 takes over the tail
                                                            ' of ListForeign, while 2.5 is ignored.
                                                            If result <= CDbl(gLastValue_Foreign) Then
                                                                ' Not get item to list
                                                                Exit Try
                                                            ElseIf result > CDbl(gLastValue_Foreign) Then
                                                                ' Get last item of list to update
                                                                oForeign = oList.ListForeign.Item(oList.ListForeign.Count - 1)
                                                            End If
                                                        Else
                                                            If result < CDbl(gLastValue_Foreign) Then
                                                                ' Get last item of list to update
                                                                oForeign = oList.ListForeign.Item(oList.ListForeign.Count - 1)
                                                            ElseIf result >= CDbl(gLastValue_Foreign) Then
                                                                ' Not get item to list
                                                                Exit Try
                                                            End If
                                                        End If

                                                    Else
                                                        ' While there is room, the sign test uses PCHG, as
                                                        ' on the main board; field 11 decides only the cap
                                                        ' and removal.
                                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                            If CHG_VALUE <= 0 Then
                                                                Exit Try
                                                            End If
                                                        Else
                                                            If CHG_VALUE >= 0 Then
                                                                Exit Try
                                                            End If
                                                        End If


                                                        ' Foreign, ETF, DR, derivative and MAI entries all
                                                        ' use clsMainboard and are sorted with
                                                        ' SortListMainboard.
                                                        oForeign = New clsMainboard
                                                        FlagNewObj = True
                                                    End If
                                                Else
                                                    ' For update object from list
                                                    Dim idxSymbol As Integer = 0

                                                    ' Removal again uses field 11. A foreign gainer at 0
                                                    ' or below leaves the list, and its freed row is
                                                    ' blanked when 9 or fewer remain.
                                                    If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                        If result <= 0 Then
                                                            oList.ListForeign.Remove(oForeign)
                                                            oList.ListForeign.Sort(AddressOf SortListMainboard)
                                                            If oList.ListForeign.Count <= 9 Then
                                                                idxSymbol = oList.ListForeign.Count + 2
                                                                If idxSymbol <= 1 Then idxSymbol = 2
                                                                For i As Byte = 1 To 11
                                                                    RefreshTextMatrix(idxSymbol, i, "")
                                                                Next
                                                            End If
                                                            ' As on the main board, Exit Select here also skips
                                                            ' the ETF, DR, derivative and MAI blocks for this
                                                            ' message.
                                                            Exit Select
                                                        End If
                                                    Else
                                                        ' Exit
                                                        If result >= 0 Then
                                                            oList.ListForeign.Remove(oForeign)
                                                            oList.ListForeign.Sort(AddressOf SortListMainboard)
                                                            If oList.ListForeign.Count <= 9 Then
                                                                idxSymbol = oList.ListForeign.Count + 2
                                                                If idxSymbol <= 1 Then idxSymbol = 2
                                                                For i As Byte = 1 To 11
                                                                    RefreshTextMatrix(idxSymbol, i, "")
                                                                Next
                                                            End If
                                                            Exit Select
                                                        End If
                                                    End If
                                                End If

                                                ' Set object
                                                With oForeign
                                                    ' The foreign entry has no fallback step, because
                                                    ' PREV was required to be above 0 before this point.
                                                    .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                    .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                    .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                    .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                    .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                    .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                    .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                    .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                    .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                End With


                                                If FlagNewObj Then
                                                    oList.ListForeign.Add(oForeign)
                                                    FlagNewObj = False
                                                End If

                                                oList.ListForeign.Sort(AddressOf SortListMainboard)

                                            Catch ex As Exception
                                                ' The error is reported with the raw message
                                                ' appended. The ETF, DR, derivative and MAI blocks
                                                ' still run, since each has its own Try.
                                                RaiseEvent SendErrorMsg("DataIn Foreignboard Gainer : ", ex.Message & " ## " & data)
                                            End Try
                                        End If

                                        ' sym_code and arrfield still hold field 0 and the split
                                        ' payload from the blocks above.
                                        If FlagStartETF = True Then
                                            ' The ETF block has its own Try, so an exception here
                                            ' still lets the DR, derivative and MAI blocks run for
                                            ' the same message.
                                            Try
                                                ' Entry into the ETF list needs the symbol on the
                                                ' ETF, 1R and 2L lists and not on the 2R list, plus
                                                ' bIsGetWsETF. The Exclude flags below can then drop
                                                ' single categories.
                                                If arrListOfSymbolETF.Contains(sym_code) Then
                                                    ' Example: a symbol on the ETF list that is missing
                                                    ' from the 1R list leaves here, and so does one that
                                                    ' also appears on the 2R list.
                                                    If arrListOfSymbol1R_ETF.Contains(sym_code) = False Then Exit Try
                                                    If arrListOfSymbol2L_ETF.Contains(sym_code) = False Then Exit Try
                                                    If arrListOfSymbol2R_ETF.Contains(sym_code) = True Then Exit Try

                                                    If oList Is Nothing Then Exit Try
                                                    If oList.bIsGetWsETF = False Then Exit Try
                                                Else
                                                    Exit Try
                                                End If

                                                If ExcludeETF AndAlso arrListOfSymbolETF.Contains(sym_code) Then Exit Try
                                                If Exclude1R_ETF AndAlso arrListOfSymbol1R_ETF.Contains(sym_code) Then Exit Try
                                                If Exclude2R_ETF AndAlso arrListOfSymbol2R_ETF.Contains(sym_code) Then Exit Try
                                                If Exclude2L_ETF AndAlso arrListOfSymbol2L_ETF.Contains(sym_code) Then Exit Try

                                                ' Each block after the main board re-reads field 11
                                                ' and reloads oMsg itself, so it works whether or
                                                ' not an earlier block returned early.
                                                result = CDbl(arrfield(11))
                                                oMsg.DataInMsg(data)

                                                Dim cls_sym As String = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                Dim _LAST As Double = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                Dim _CHG As Double = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                ' As on the main board, an equal Last and change,
                                                ' including 0 and 0, stops the ETF step before any
                                                ' list work.
                                                If _LAST = _CHG Then Exit Try
                                                Dim _PREV As Double = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                ' PCHG is read before the previous-price fallback,
                                                ' so a PCHG that is not a number is reported even
                                                ' for a symbol that the fallback would have dropped.
                                                Dim CHG_VALUE As Double = CDbl(oMsg.GetValue(Message.SET_LE.PCHG))
                                                Dim PrvFromService As Single
                                                ' The fallback mirrors the main board: a PREV of 0
                                                ' needs a positive value seven fields from the end,
                                                ' or the symbol is skipped for this list.
                                                If _PREV = 0 Then
                                                    PrvFromService = CSng(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7)))
                                                    If PrvFromService = 0 Then Exit Try
                                                End If
                                                If FilterAvgValue5 Then
                                                    Dim AvgValue5 As Double
                                                    AvgValue5 = ChkVal(oMsg.GetValue(Message.SET_LE.AvgValue5))
                                                    If AvgValue5 < 10000 Then Exit Try
                                                End If

                                                oETF = oList.GetETF(sym_code)

                                                If oETF Is Nothing Then
                                                    ' For create object
                                                    If oList.ListETF.Count >= 15 Then
                                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                            ' Example with 15 entries and gLastValue_ETF "1.1":
                                                            ' a field 11 value of 1.4 takes over the tail of
                                                            ' ListETF, while 1.1 is ignored.
                                                            If result <= CDbl(gLastValue_ETF) Then
                                                                ' Not get item to list
                                                                Exit Try
                                                            ElseIf result > CDbl(gLastValue_ETF) Then
                                                                ' Get last item of list to update
                                                                oETF = oList.ListETF.Item(oList.ListETF.Count - 1)
                                                            End If
                                                        Else
                                                            If result < CDbl(gLastValue_ETF) Then
                                                                ' Get last item of list to update
                                                                oETF = oList.ListETF.Item(oList.ListETF.Count - 1)
                                                            ElseIf result >= CDbl(gLastValue_ETF) Then
                                                                ' Not get item to list
                                                                Exit Try
                                                            End If
                                                        End If

                                                    Else

                                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                            If CHG_VALUE <= 0 Then
                                                                Exit Try
                                                            End If
                                                        Else
                                                            If CHG_VALUE >= 0 Then
                                                                Exit Try
                                                            End If
                                                        End If

                                                        oETF = New clsMainboard
                                                        FlagNewObj = True
                                                    End If
                                                Else
                                                    ' For update object from list
                                                    Dim idxSymbol As Integer = 0

                                                    If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                        ' A listed ETF gainer at 0 or below is removed and
                                                        ' its row is blanked when 9 or fewer remain. Exit
                                                        ' Select then skips the DR, derivative and MAI
                                                        ' blocks for this message.
                                                        If result <= 0 Then
                                                            oList.ListETF.Remove(oETF)
                                                            oList.ListETF.Sort(AddressOf SortListMainboard)
                                                            If oList.ListETF.Count <= 9 Then
                                                                idxSymbol = oList.ListETF.Count + 2
                                                                If idxSymbol <= 1 Then idxSymbol = 2
                                                                For i As Byte = 1 To 11
                                                                    RefreshTextMatrix(idxSymbol, i, "")
                                                                Next
                                                            End If
                                                            Exit Select
                                                        End If
                                                    Else

                                                        ' Exit
                                                        If result >= 0 Then
                                                            oList.ListETF.Remove(oETF)
                                                            oList.ListETF.Sort(AddressOf SortListMainboard)
                                                            If oList.ListETF.Count <= 9 Then
                                                                idxSymbol = oList.ListETF.Count + 2
                                                                If idxSymbol <= 1 Then idxSymbol = 2
                                                                For i As Byte = 1 To 11
                                                                    RefreshTextMatrix(idxSymbol, i, "")
                                                                Next
                                                            End If
                                                            Exit Select
                                                        End If
                                                    End If


                                                End If

                                                ' Set object
                                                With oETF
                                                    ' This is the same fill as on the main board,
                                                    ' including the rebuild of Prev, Chg and PercentChg
                                                    ' when PREV was 0.
                                                    .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                    .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                    .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                    .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                    .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                    .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                    .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                    .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                    .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                    ' PrvFromService is still 0 here unless PREV was 0,
                                                    ' so this rebuild happens only in that case.
                                                    If .Prev = 0 AndAlso PrvFromService > 0 Then
                                                        .Prev = PrvFromService
                                                        .Chg = CStr(.Last - .Prev)
                                                        .PercentChg = CStr((CDbl(.Chg) * 100) / .Prev)
                                                    End If
                                                End With

                                                If FlagNewObj Then
                                                    oList.ListETF.Add(oETF)
                                                    FlagNewObj = False
                                                End If

                                                oList.ListETF.Sort(AddressOf SortListMainboard)

                                            Catch ex As Exception
                                                RaiseEvent SendErrorMsg("DataIn ETF Gainer/Loser : ", ex.Message & " ## " & data)
                                            End Try
                                        End If

                                        ' Only symbols on the DR list go here, ranked against
                                        ' gLastValue_DR. DR symbols never reach the main board,
                                        ' foreign or MAI lists.
                                        If FlagStartDR = True Then
                                            ' The main board, foreign, derivative and MAI blocks
                                            ' all drop DR symbols, while this block takes only
                                            ' them. It ranks them against gLastValue_DR in ListDR.
                                            Try
                                                If arrListOfSymbolDR.Contains(sym_code) = False Then Exit Try

                                                If oList Is Nothing Then Exit Try
                                                If oList.bIsGetWsDR = False Then Exit Try

                                                ' Field 11 drives the DR cap and removal, while
                                                ' CHG_VALUE from PCHG decides admission while the
                                                ' list has room.
                                                result = CDbl(arrfield(11))
                                                oMsg.DataInMsg(data)

                                                Dim cls_sym As String = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                Dim _LAST As Double = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                Dim _CHG As Double = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                If _LAST = _CHG Then Exit Try
                                                Dim _PREV As Double = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                Dim CHG_VALUE As Double = CDbl(oMsg.GetValue(Message.SET_LE.PCHG))
                                                Dim PrvFromService As Single
                                                If _PREV = 0 Then
                                                    PrvFromService = CSng(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7)))
                                                    If PrvFromService = 0 Then Exit Try
                                                End If
                                                If FilterAvgValue5 Then
                                                    Dim AvgValue5 As Double
                                                    AvgValue5 = ChkVal(oMsg.GetValue(Message.SET_LE.AvgValue5))
                                                    If AvgValue5 < 10000 Then Exit Try
                                                End If

                                                oDR = oList.GetDR(sym_code)

                                                If oDR Is Nothing Then
                                                    ' For create object
                                                    If oList.ListDR.Count >= 15 Then
                                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                            ' Example with 15 entries and gLastValue_DR "0.8": a
                                                            ' DR at 1.2 takes over the tail of ListDR, while one
                                                            ' at 0.8 is ignored.
                                                            If result <= CDbl(gLastValue_DR) Then
                                                                ' Not get item to list
                                                                Exit Try
                                                            ElseIf result > CDbl(gLastValue_DR) Then
                                                                ' Get last item of list to update
                                                                oDR = oList.ListDR.Item(oList.ListDR.Count - 1)
                                                            End If
                                                        Else
                                                            If result < CDbl(gLastValue_DR) Then
                                                                ' Get last item of list to update
                                                                oDR = oList.ListDR.Item(oList.ListDR.Count - 1)
                                                            ElseIf result >= CDbl(gLastValue_DR) Then
                                                                ' Not get item to list
                                                                Exit Try
                                                            End If
                                                        End If

                                                    Else

                                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                            If CHG_VALUE <= 0 Then
                                                                Exit Try
                                                            End If
                                                        Else
                                                            If CHG_VALUE >= 0 Then
                                                                Exit Try
                                                            End If
                                                        End If

                                                        oDR = New clsMainboard
                                                        FlagNewObj = True
                                                    End If
                                                Else
                                                    ' For update object from list
                                                    Dim idxSymbol As Integer = 0

                                                    If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                        ' Removal ends with Exit Select, so a DR that leaves
                                                        ' the list also skips the derivative and MAI blocks
                                                        ' for this message.
                                                        If result <= 0 Then
                                                            oList.ListDR.Remove(oDR)
                                                            oList.ListDR.Sort(AddressOf SortListMainboard)
                                                            If oList.ListDR.Count <= 9 Then
                                                                idxSymbol = oList.ListDR.Count + 2
                                                                If idxSymbol <= 1 Then idxSymbol = 2
                                                                For i As Byte = 1 To 11
                                                                    RefreshTextMatrix(idxSymbol, i, "")
                                                                Next
                                                            End If
                                                            Exit Select
                                                        End If
                                                    Else

                                                        ' Exit
                                                        If result >= 0 Then
                                                            oList.ListDR.Remove(oDR)
                                                            oList.ListDR.Sort(AddressOf SortListMainboard)
                                                            If oList.ListDR.Count <= 9 Then
                                                                idxSymbol = oList.ListDR.Count + 2
                                                                If idxSymbol <= 1 Then idxSymbol = 2
                                                                For i As Byte = 1 To 11
                                                                    RefreshTextMatrix(idxSymbol, i, "")
                                                                Next
                                                            End If
                                                            Exit Select
                                                        End If
                                                    End If


                                                End If

                                                ' Set object
                                                With oDR
                                                    .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                    .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                    .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                    .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                    .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                    .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                    .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                    .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                    .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                    If .Prev = 0 AndAlso PrvFromService > 0 Then
                                                        .Prev = PrvFromService
                                                        .Chg = CStr(.Last - .Prev)
                                                        .PercentChg = CStr((CDbl(.Chg) * 100) / .Prev)
                                                    End If
                                                End With

                                                If FlagNewObj Then
                                                    oList.ListDR.Add(oDR)
                                                    FlagNewObj = False
                                                End If

                                                oList.ListDR.Sort(AddressOf SortListMainboard)

                                            Catch ex As Exception
                                                RaiseEvent SendErrorMsg("DataIn DR Gainer/Loser : ", ex.Message & " ## " & data)
                                            End Try
                                        End If

                                        ' Only derivative warrant symbols that are not also on the
                                        ' DR list go here, ranked against gLastValue_Derivative.
                                        If FlagStartDerivative = True Then
                                            ' The derivative block takes only warrant symbols,
                                            ' whatever ExcludeDW says; that flag only keeps
                                            ' warrants out of the main board, foreign and MAI
                                            ' lists.
                                            Try
                                                If arrDerivativeWarrantSymbols.Contains(sym_code) = False Then Exit Try

                                                If oList Is Nothing Then Exit Try
                                                If oList.bIsGetWsDerivative = False Then Exit Try

                                                ' A symbol that is on both the warrant list and the
                                                ' DR list is left to the DR block.
                                                If arrListOfSymbolDR.Contains(sym_code) Then Exit Try

                                                result = CDbl(arrfield(11))
                                                oMsg.DataInMsg(data)

                                                Dim cls_sym As String = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                Dim _LAST As Double = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                Dim _CHG As Double = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                If _LAST = _CHG Then Exit Try
                                                Dim _PREV As Double = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                Dim CHG_VALUE As Double = CDbl(oMsg.GetValue(Message.SET_LE.PCHG))
                                                Dim PrvFromService As Single
                                                If _PREV = 0 Then
                                                    PrvFromService = CSng(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7)))
                                                    If PrvFromService = 0 Then Exit Try
                                                End If
                                                If FilterAvgValue5 Then
                                                    Dim AvgValue5 As Double
                                                    AvgValue5 = ChkVal(oMsg.GetValue(Message.SET_LE.AvgValue5))
                                                    If AvgValue5 < 10000 Then Exit Try
                                                End If

                                                oDerivative = oList.GetDerivative(sym_code)

                                                If oDerivative Is Nothing Then
                                                    ' For create object
                                                    If oList.ListDerivative.Count >= 15 Then
                                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                            ' Example with 15 entries and gLastValue_Derivative
                                                            ' "6": a warrant at 7.5 takes over the tail of
                                                            ' ListDerivative, while one at 6 is ignored.
                                                            If result <= CDbl(gLastValue_Derivative) Then
                                                                ' Not get item to list
                                                                Exit Try
                                                            ElseIf result > CDbl(gLastValue_Derivative) Then
                                                                ' Get last item of list to update
                                                                oDerivative = oList.ListDerivative.Item(oList.ListDerivative.Count - 1)
                                                            End If
                                                        Else
                                                            If result < CDbl(gLastValue_Derivative) Then
                                                                ' Get last item of list to update
                                                                oDerivative = oList.ListDerivative.Item(oList.ListDerivative.Count - 1)
                                                            ElseIf result >= CDbl(gLastValue_Derivative) Then
                                                                ' Not get item to list
                                                                Exit Try
                                                            End If
                                                        End If

                                                    Else

                                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                            If CHG_VALUE <= 0 Then
                                                                Exit Try
                                                            End If
                                                        Else
                                                            If CHG_VALUE >= 0 Then
                                                                Exit Try
                                                            End If
                                                        End If


                                                        oDerivative = New clsMainboard
                                                        FlagNewObj = True
                                                    End If
                                                Else
                                                    ' For update object from list
                                                    Dim idxSymbol As Integer = 0

                                                    If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                        ' A listed warrant gainer at 0 or below leaves the
                                                        ' list, and Exit Select skips the MAI block for this
                                                        ' message.
                                                        If result <= 0 Then
                                                            oList.ListDerivative.Remove(oDerivative)
                                                            oList.ListDerivative.Sort(AddressOf SortListMainboard)
                                                            If oList.ListDerivative.Count <= 9 Then
                                                                idxSymbol = oList.ListDerivative.Count + 2
                                                                If idxSymbol <= 1 Then idxSymbol = 2
                                                                For i As Byte = 1 To 11
                                                                    RefreshTextMatrix(idxSymbol, i, "")
                                                                Next
                                                            End If
                                                            Exit Select
                                                        End If
                                                    Else
                                                        ' Exit
                                                        If result >= 0 Then
                                                            oList.ListDerivative.Remove(oDerivative)
                                                            oList.ListDerivative.Sort(AddressOf SortListMainboard)
                                                            If oList.ListDerivative.Count <= 9 Then
                                                                idxSymbol = oList.ListDerivative.Count + 2
                                                                If idxSymbol <= 1 Then idxSymbol = 2
                                                                For i As Byte = 1 To 11
                                                                    RefreshTextMatrix(idxSymbol, i, "")
                                                                Next
                                                            End If
                                                            Exit Select
                                                        End If
                                                    End If
                                                End If

                                                ' Set object
                                                With oDerivative
                                                    .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                    .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                    .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                    .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                    .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                    .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                    .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                    .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                    .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                    If .Prev = 0 AndAlso PrvFromService > 0 Then
                                                        .Prev = PrvFromService
                                                        .Chg = CStr(.Last - .Prev)
                                                        .PercentChg = CStr((CDbl(.Chg) * 100) / .Prev)
                                                    End If
                                                End With

                                                If FlagNewObj Then
                                                    oList.ListDerivative.Add(oDerivative)
                                                    FlagNewObj = False
                                                End If

                                                oList.ListDerivative.Sort(AddressOf SortListMainboard)

                                            Catch ex As Exception
                                                RaiseEvent SendErrorMsg("DataIn Derivative Warrant Gainer/Loser : ", ex.Message & " ## " & data)
                                            End Try
                                        End If

                                        ' MAI reuses the field 11 result parsed above and takes
                                        ' only trading sign "S".
                                        If FlagStartMAI = True Then
                                            Try
                                                ' The three gates are joined with OrElse, so the
                                                ' bIsGetWsMai test is not reached when oList is
                                                ' Nothing. Foreign symbols are left to the foreign
                                                ' block.
                                                If CheckSymbolForeign(sym_code) OrElse oList Is Nothing OrElse oList.bIsGetWsMai = False Then Exit Try

                                                oMsg.DataInMsg(data)
                                                Dim cls_sym As String = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                If ExcludeDW AndAlso arrDerivativeWarrantSymbols.Contains(cls_sym) Then Exit Try
                                                If arrListOfSymbolDR.Contains(cls_sym) Then Exit Try
                                                If ExcludeW AndAlso arrListOfSymbolW.Contains(cls_sym) Then Exit Try

                                                ' Only trading sign "S" passes, which is the reverse
                                                ' of the main board's "A" test, so one symbol cannot
                                                ' sit in both lists.
                                                Dim trading_sign As String = oMsg.GetValue(oMsg.GetFieldCount - 4) ' "S"
                                                If Not trading_sign = "S" Then Exit Try
                                                Dim _LAST As Double = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                Dim _CHG As Double = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                If _LAST = _CHG Then Exit Try
                                                Dim _PREV As Double = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                Dim CHG_VALUE As Double = CDbl(oMsg.GetValue(Message.SET_LE.PCHG))
                                                Dim PrvFromService As Single
                                                If _PREV = 0 Then
                                                    PrvFromService = CSng(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7)))
                                                    If PrvFromService = 0 Then Exit Try
                                                End If
                                                If FilterAvgValue5 Then
                                                    Dim AvgValue5 As Double
                                                    AvgValue5 = ChkVal(oMsg.GetValue(Message.SET_LE.AvgValue5))
                                                    If AvgValue5 < 10000 Then Exit Try
                                                End If

                                                oMAI = oList.GetMAI(sym_code)

                                                If oMAI Is Nothing Then
                                                    ' For create object
                                                    If oList.ListMAI.Count >= 15 Then
                                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                            ' Example with 15 entries and gLastValue_MAI "3": a
                                                            ' field 11 value of 3.6 takes over the tail of
                                                            ' ListMAI, while 3 is ignored.
                                                            If result <= CDbl(gLastValue_MAI) Then
                                                                ' Not get item to list
                                                                Exit Try
                                                            ElseIf result > CDbl(gLastValue_MAI) Then
                                                                ' Get last item of list to update
                                                                oMAI = oList.ListMAI.Item(oList.ListMAI.Count - 1)
                                                            End If
                                                        Else
                                                            If result < CDbl(gLastValue_MAI) Then
                                                                ' Get last item of list to update
                                                                oMAI = oList.ListMAI.Item(oList.ListMAI.Count - 1)
                                                            ElseIf result >= CDbl(gLastValue_MAI) Then
                                                                ' Not get item to list
                                                                Exit Try
                                                            End If
                                                        End If

                                                    Else

                                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                            If CHG_VALUE <= 0 Then
                                                                Exit Try
                                                            End If
                                                        Else
                                                            If CHG_VALUE >= 0 Then
                                                                Exit Try
                                                            End If
                                                        End If


                                                        oMAI = New clsMainboard
                                                        FlagNewObj = True
                                                    End If
                                                Else
                                                    ' For update object from list
                                                    Dim idxSymbol As Integer = 0

                                                    If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                        ' MAI is the last block, so leaving its removal with
                                                        ' Exit Try reaches the same redraw that Exit Select
                                                        ' would.
                                                        If result <= 0 Then
                                                            oList.ListMAI.Remove(oMAI)
                                                            oList.ListMAI.Sort(AddressOf SortListMainboard)
                                                            If oList.ListMAI.Count <= 9 Then
                                                                idxSymbol = oList.ListMAI.Count + 2
                                                                If idxSymbol <= 1 Then idxSymbol = 2
                                                                For i As Byte = 1 To 11
                                                                    RefreshTextMatrix(idxSymbol, i, "")
                                                                Next
                                                            End If
                                                            Exit Try
                                                        End If
                                                    Else
                                                        ' Exit
                                                        If result >= 0 Then
                                                            oList.ListMAI.Remove(oMAI)
                                                            oList.ListMAI.Sort(AddressOf SortListMainboard)
                                                            If oList.ListMAI.Count <= 9 Then
                                                                idxSymbol = oList.ListMAI.Count + 2
                                                                If idxSymbol <= 1 Then idxSymbol = 2
                                                                For i As Byte = 1 To 11
                                                                    RefreshTextMatrix(idxSymbol, i, "")
                                                                Next
                                                            End If
                                                            Exit Try
                                                        End If
                                                    End If


                                                End If

                                                ' Set object
                                                With oMAI
                                                    .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                    .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                    .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                    .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                    .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                    .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                    .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                    .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                    .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                    If .Prev = 0 AndAlso PrvFromService > 0 Then
                                                        .Prev = PrvFromService
                                                        .Chg = CStr(.Last - .Prev)
                                                        .PercentChg = CStr((CDbl(.Chg) * 100) / .Prev)
                                                    End If
                                                End With

                                                If FlagNewObj Then
                                                    oList.ListMAI.Add(oMAI)
                                                    FlagNewObj = False
                                                End If

                                                oList.ListMAI.Sort(AddressOf SortListMainboard)

                                            Catch ex As Exception
                                                RaiseEvent SendErrorMsg("DataIn MAI Gainer : ", ex.Message & " ## " & data)
                                            End Try
                                        End If

                                    ElseIf InStr(Me.Type.ToString, "Volume", CompareMethod.Text) > 0 OrElse _
                                        InStr(Me.Type.ToString, "Value", CompareMethod.Text) > 0 Then
                                        ' Volume and Value rankings use field 7, with no sign
                                        ' filter and no removal. Any symbol enters while a list
                                        ' has fewer than 15 entries. Once the list is full, only a
                                        ' value strictly above the cut-off takes over the tail. A
                                        ' listed symbol is only refreshed in place.
                                        Try
                                            ' Each Value/Volume block splits the payload again and
                                            ' reads field 7 as its ranking value, so no block
                                            ' depends on another's split.
                                            Dim arrField() As String = Split(arr(1), ";")

                                            ' Example: an LE payload whose field 7 is empty leaves
                                            ' this block. A payload shorter than eight fields
                                            ' throws and is reported as a Mainboard Value/Volume
                                            ' error.
                                            If arrField(0) = "" OrElse arrField(7) = "" Then Exit Try

                                            If oList Is Nothing Then Exit Try
                                            ' As in the change ranking, the standard template
                                            ' waits for bIsGetWsMainboard before the main board
                                            ' list takes Value/Volume updates.
                                            If Me.bIsStanddardTemplate AndAlso oList.bIsGetWsMainboard = False Then Exit Try

                                            sym_code = arrField(0)
                                            ' Field 7 ranks both the Volume and the Value types;
                                            ' the Type name only chose this path.
                                            Dim result As Double = CDbl(arrField(7))

                                            ' Foreign symbols leave the main board step here and
                                            ' are picked up by the foreign block below.
                                            If CheckSymbolForeign(sym_code) Then Exit Try
                                            oMsg.DataInMsg(data)
                                            Dim cls_sym As String = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                            If ExcludeDW AndAlso arrDerivativeWarrantSymbols.Contains(cls_sym) Then Exit Try
                                            If arrListOfSymbolDR.Contains(cls_sym) Then Exit Try
                                            If ExcludeW AndAlso arrListOfSymbolW.Contains(cls_sym) Then Exit Try
                                            ' Only trading sign "A" enters the main board list,
                                            ' the same test as in the change ranking.
                                            Dim trading_sign As String = oMsg.GetValue(oMsg.GetFieldCount - 4) '"A"
                                            If Not trading_sign = "A" Then Exit Try

                                            oMainboard = oList.GetMainboard(sym_code)

                                            If oMainboard Is Nothing Then
                                                ' For create object
                                                If oList.ListMainboard.Count >= 15 Then
                                                    ' Example with 15 entries and gLastValue "120000": a
                                                    ' field 7 of 150000 takes over the tail, while
                                                    ' 120000 is ignored. This path has no mirrored rule
                                                    ' for losers.
                                                    If result <= CDbl(gLastValue) Then
                                                        ' Not get item to list
                                                        Exit Try
                                                    ElseIf result > CDbl(gLastValue) Then
                                                        ' Get last item of list to update
                                                        oMainboard = oList.ListMainboard.Item(oList.ListMainboard.Count - 1)
                                                    End If

                                                Else
                                                    ' While there is room, any symbol that passed the
                                                    ' filters enters, including one whose field 7 is 0.
                                                    oMainboard = New clsMainboard
                                                    FlagNewObj = True
                                                End If
                                            End If

                                            ' Set object
                                            With oMainboard
                                                .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                ' This is the same fallback as in the change
                                                ' ranking. When PREV is 0 and the value seven fields
                                                ' from the end is positive, Prev, Chg and PercentChg
                                                ' are rebuilt from it; otherwise they stay as
                                                ' received.
                                                If .Prev = 0 Then
                                                    Dim PrvFromService As Single = CSng(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7)))
                                                    If PrvFromService > 0 Then
                                                        .Prev = PrvFromService
                                                        .Chg = CStr(.Last - .Prev)
                                                        .PercentChg = CStr((CDbl(.Chg) * 100) / .Prev)
                                                    End If
                                                End If
                                            End With

                                            ' New objects are appended. A tail object reused above
                                            ' is already in the list, so a full list stays at 15.
                                            If FlagNewObj Then
                                                oList.ListMainboard.Add(oMainboard)
                                                FlagNewObj = False
                                            End If

                                            oList.ListMainboard.Sort(AddressOf SortListMainboard)

                                        Catch ex As Exception
                                            ' The error is reported with the raw message. The
                                            ' foreign and later blocks still run, since each has
                                            ' its own Try.
                                            RaiseEvent SendErrorMsg("DataIn Mainboard Value/Volume : ", ex.Message & " ## " & data)
                                        End Try

                                        ' Foreign symbols are ranked by volume or value here, with
                                        ' no trading-sign test.
                                        If FlagStartForeign = True Then
                                            Try
                                                ' The payload is split again here, so this block
                                                ' reads field 7 itself.
                                                Dim arrField() As String = Split(arr(1), ";")

                                                If arrField(0) = "" OrElse arrField(7) = "" Then Exit Try

                                                If oList Is Nothing Then Exit Try
                                                If oList.bIsGetWsForeign = False Then Exit Try

                                                sym_code = arrField(0)
                                                Dim result As Double = CDbl(arrField(7))

                                                If CheckSymbolForeign(sym_code) = False Then Exit Try
                                                oMsg.DataInMsg(data)
                                                Dim cls_sym As String = oMsg.GetValue(Message.SET_LE.SYMBOL)

                                                ' Only warrants under ExcludeDW and DR symbols are
                                                ' dropped. There is no ExcludeW and no trading-sign
                                                ' test for the foreign list.
                                                If ExcludeDW AndAlso arrDerivativeWarrantSymbols.Contains(cls_sym) Then Exit Try
                                                If arrListOfSymbolDR.Contains(cls_sym) Then Exit Try

                                                oForeign = oList.GetForeign(sym_code)

                                                If oForeign Is Nothing Then
                                                    ' For create object
                                                    If oList.ListForeign.Count >= 15 Then
                                                        ' Example with 15 entries and gLastValue_Foreign
                                                        ' "50000": a field 7 of 60000 takes over the tail of
                                                        ' a full foreign list.
                                                        If result <= CDbl(gLastValue_Foreign) Then
                                                            ' Not get item to list
                                                            Exit Try
                                                        ElseIf result > CDbl(gLastValue_Foreign) Then
                                                            ' Get last item of list to update
                                                            oForeign = oList.ListForeign.Item(oList.ListForeign.Count - 1)
                                                        End If
                                                    Else
                                                        oForeign = New clsMainboard
                                                        FlagNewObj = True
                                                    End If
                                                End If

                                                ' Set object
                                                With oForeign
                                                    ' The foreign entry takes the parsed fields as
                                                    ' received, with no fallback previous price.
                                                    .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                    .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                    .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                    .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                    .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                    .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                    .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                    .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                    .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                End With

                                                If FlagNewObj Then
                                                    oList.ListForeign.Add(oForeign)
                                                    FlagNewObj = False
                                                End If

                                                oList.ListForeign.Sort(AddressOf SortListMainboard)

                                            Catch ex As Exception
                                                RaiseEvent SendErrorMsg("DataIn Foreign Value/Volume : ", ex.Message & " ## " & data)
                                            End Try
                                        End If

                                        ' The ETF block repeats the change ranking's gates on the
                                        ' ETF, 1R, 2L and 2R lists, then requires trading sign
                                        ' "A".
                                        If FlagStartETF = True Then
                                            Try
                                                Dim arrField() As String = Split(arr(1), ";")

                                                If arrField(0) = "" OrElse arrField(7) = "" Then Exit Try

                                                If oList Is Nothing Then Exit Try
                                                If oList.bIsGetWsETF = False Then Exit Try

                                                sym_code = arrField(0)
                                                Dim result As Double = CDbl(arrField(7))

                                                If arrListOfSymbolETF.Contains(sym_code) Then
                                                    If arrListOfSymbol1R_ETF.Contains(sym_code) = False Then Exit Try
                                                    If arrListOfSymbol2L_ETF.Contains(sym_code) = False Then Exit Try
                                                    If arrListOfSymbol2R_ETF.Contains(sym_code) = True Then Exit Try

                                                    If oList Is Nothing Then Exit Try

                                                    If oList.bIsGetWsETF = False Then Exit Try
                                                Else
                                                    Exit Try
                                                End If

                                                If ExcludeETF AndAlso arrListOfSymbolETF.Contains(sym_code) Then Exit Try
                                                If Exclude1R_ETF AndAlso arrListOfSymbol1R_ETF.Contains(sym_code) Then Exit Try
                                                If Exclude2R_ETF AndAlso arrListOfSymbol2R_ETF.Contains(sym_code) Then Exit Try
                                                If Exclude2L_ETF AndAlso arrListOfSymbol2L_ETF.Contains(sym_code) Then Exit Try

                                                oMsg.DataInMsg(data)

                                                ' Unlike the ETF block of the change ranking, this
                                                ' one tests the trading sign.
                                                Dim trading_sign As String = oMsg.GetValue(oMsg.GetFieldCount - 4) '"A"
                                                If Not trading_sign = "A" Then Exit Try

                                                ' This local oETF hides the class-level oETF for
                                                ' this block only, so the field used by the
                                                ' change-ranking path is left alone.
                                                Dim oETF As clsMainboard
                                                oETF = oList.GetETF(sym_code)

                                                If oETF Is Nothing Then
                                                    ' For create object
                                                    If oList.ListETF.Count >= 15 Then
                                                        ' Example with 15 entries and gLastValue_ETF "8000":
                                                        ' a field 7 of 9000 takes over the tail of a full
                                                        ' ETF list.
                                                        If result <= CDbl(gLastValue_ETF) Then
                                                            ' Not get item to list
                                                            Exit Try
                                                        ElseIf result > CDbl(gLastValue_ETF) Then
                                                            ' Get last item of list to update
                                                            oETF = oList.ListETF.Item(oList.ListETF.Count - 1)
                                                        End If
                                                    Else

                                                        oETF = New clsMainboard
                                                        FlagNewObj = True
                                                    End If
                                                End If

                                                ' Set object
                                                With oETF
                                                    .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                    .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                    .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                    .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                    .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                    .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                    .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                    .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                    .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                    ' A PREV of 0 with a positive fallback rebuilds
                                                    ' Prev, Chg and PercentChg; otherwise they stay as
                                                    ' received.
                                                    If .Prev = 0 Then
                                                        Dim PrvFromService As Single = CSng(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7)))
                                                        If PrvFromService > 0 Then
                                                            .Prev = PrvFromService
                                                            .Chg = CStr(.Last - .Prev)
                                                            .PercentChg = CStr((CDbl(.Chg) * 100) / .Prev)
                                                        End If
                                                    End If
                                                End With

                                                If FlagNewObj Then
                                                    oList.ListETF.Add(oETF)
                                                    FlagNewObj = False
                                                End If

                                                oList.ListETF.Sort(AddressOf SortListMainboard)

                                            Catch ex As Exception
                                                RaiseEvent SendErrorMsg("DataIn ETF Value/Volume : ", ex.Message & " ## " & data)
                                            End Try
                                        End If

                                        ' This block takes DR symbols only, and only with trading
                                        ' sign "A".
                                        If FlagStartDR = True Then
                                            Try
                                                Dim arrField() As String = Split(arr(1), ";")

                                                If arrField(0) = "" OrElse arrField(7) = "" Then Exit Try

                                                If oList Is Nothing Then Exit Try
                                                If oList.bIsGetWsDR = False Then Exit Try

                                                sym_code = arrField(0)
                                                Dim result As Double = CDbl(arrField(7))

                                                If arrListOfSymbolDR.Contains(sym_code) = False Then Exit Try
                                                oMsg.DataInMsg(data)
                                                Dim trading_sign As String = oMsg.GetValue(oMsg.GetFieldCount - 4) '"A"
                                                If Not trading_sign = "A" Then Exit Try

                                                ' This local oDR hides the class-level oDR for this
                                                ' block only.
                                                Dim oDR As clsMainboard
                                                oDR = oList.GetDR(sym_code)

                                                If oDR Is Nothing Then
                                                    ' For create object
                                                    If oList.ListDR.Count >= 15 Then
                                                        ' Example with 15 entries and gLastValue_DR "500": a
                                                        ' field 7 of 700 takes over the tail of a full DR
                                                        ' list.
                                                        If result <= CDbl(gLastValue_DR) Then
                                                            ' Not get item to list
                                                            Exit Try
                                                        ElseIf result > CDbl(gLastValue_DR) Then
                                                            ' Get last item of list to update
                                                            oDR = oList.ListDR.Item(oList.ListDR.Count - 1)
                                                        End If
                                                    Else
                                                        oDR = New clsMainboard
                                                        FlagNewObj = True
                                                    End If
                                                End If

                                                ' Set object
                                                With oDR
                                                    .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                    .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                    .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                    .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                    .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                    .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                    .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                    .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                    .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                    If .Prev = 0 Then
                                                        Dim PrvFromService As Single = CSng(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7)))
                                                        If PrvFromService > 0 Then
                                                            .Prev = PrvFromService
                                                            .Chg = CStr(.Last - .Prev)
                                                            .PercentChg = CStr((CDbl(.Chg) * 100) / .Prev)
                                                        End If
                                                    End If
                                                End With

                                                If FlagNewObj Then
                                                    oList.ListDR.Add(oDR)
                                                    FlagNewObj = False
                                                End If

                                                oList.ListDR.Sort(AddressOf SortListMainboard)

                                            Catch ex As Exception
                                                RaiseEvent SendErrorMsg("DataIn DR Value/Volume : ", ex.Message & " ## " & data)
                                            End Try
                                        End If

                                        ' This block takes warrants only, less any that are also
                                        ' on the DR list, and only with trading sign "A".
                                        If FlagStartDerivative = True Then
                                            Try
                                                Dim arrField() As String = Split(arr(1), ";")

                                                If arrField(0) = "" OrElse arrField(7) = "" Then Exit Try

                                                If oList Is Nothing Then Exit Try
                                                If oList.bIsGetWsDerivative = False Then Exit Try

                                                sym_code = arrField(0)
                                                Dim result As Double = CDbl(arrField(7))

                                                If arrDerivativeWarrantSymbols.Contains(sym_code) = False Then Exit Try

                                                If arrListOfSymbolDR.Contains(sym_code) Then Exit Try

                                                oMsg.DataInMsg(data)
                                                Dim trading_sign As String = oMsg.GetValue(oMsg.GetFieldCount - 4) ' "A"
                                                If Not trading_sign = "A" Then Exit Try

                                                ' This local oDerivative hides the class-level
                                                ' oDerivative for this block only.
                                                Dim oDerivative As clsMainboard
                                                oDerivative = oList.GetDerivative(sym_code)

                                                If oDerivative Is Nothing Then
                                                    ' For create object
                                                    If oList.ListDerivative.Count >= 15 Then
                                                        ' Example with 15 entries and gLastValue_Derivative
                                                        ' "900": a field 7 of 1000 takes over the tail of a
                                                        ' full derivative list.
                                                        If result <= CDbl(gLastValue_Derivative) Then
                                                            ' Not get item to list
                                                            Exit Try
                                                        ElseIf result > CDbl(gLastValue_Derivative) Then
                                                            ' Get last item of list to update
                                                            oDerivative = oList.ListDerivative.Item(oList.ListDerivative.Count - 1)
                                                        End If
                                                    Else
                                                        oDerivative = New clsMainboard
                                                        FlagNewObj = True
                                                    End If
                                                End If


                                                ' Set object
                                                With oDerivative
                                                    .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                    .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                    .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                    .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                    .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                    .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                    .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                    .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                    .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                    If .Prev = 0 Then
                                                        Dim PrvFromService As Single = CSng(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7)))
                                                        If PrvFromService > 0 Then
                                                            .Prev = PrvFromService
                                                            .Chg = CStr(.Last - .Prev)
                                                            .PercentChg = CStr((CDbl(.Chg) * 100) / .Prev)
                                                        End If
                                                    End If
                                                End With

                                                If FlagNewObj Then
                                                    oList.ListDerivative.Add(oDerivative)
                                                    FlagNewObj = False
                                                End If

                                                oList.ListDerivative.Sort(AddressOf SortListMainboard)

                                            Catch ex As Exception
                                                RaiseEvent SendErrorMsg("DataIn Derivative Warrant Value/Volume : ", ex.Message & " ## " & data)
                                            End Try
                                        End If

                                        ' Only trading sign "S" is taken, as in the change
                                        ' ranking.
                                        If FlagStartMAI = True Then
                                            ' MAI takes non-foreign symbols with trading sign "S",
                                            ' after the DW, DR and W exclusions.
                                            Try
                                                Dim arrField() As String = Split(arr(1), ";")

                                                If arrField(0) = "" OrElse arrField(7) = "" Then Exit Try

                                                If oList Is Nothing Then Exit Try
                                                If oList.bIsGetWsMai = False Then Exit Try

                                                sym_code = arrField(0)
                                                Dim result As Double = CDbl(arrField(7))

                                                If CheckSymbolForeign(sym_code) Then Exit Try
                                                oMsg.DataInMsg(data)
                                                Dim cls_sym As String = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                If ExcludeDW AndAlso arrDerivativeWarrantSymbols.Contains(cls_sym) Then Exit Try
                                                If arrListOfSymbolDR.Contains(cls_sym) Then Exit Try
                                                If ExcludeW AndAlso arrListOfSymbolW.Contains(cls_sym) Then Exit Try

                                                Dim trading_sign As String = oMsg.GetValue(oMsg.GetFieldCount - 4) ' "S"
                                                If Not trading_sign = "S" Then Exit Try

                                                oMAI = oList.GetMAI(sym_code)

                                                If oMAI Is Nothing Then
                                                    ' For create object
                                                    If oList.ListMAI.Count >= 15 Then
                                                        ' Example with 15 entries and gLastValue_MAI "2000":
                                                        ' a field 7 of 2500 takes over the tail of a full
                                                        ' MAI list.
                                                        If result <= CDbl(gLastValue_MAI) Then
                                                            ' Not get item to list
                                                            Exit Try
                                                        ElseIf result > CDbl(gLastValue_MAI) Then
                                                            ' Get last item of list to update
                                                            oMAI = oList.ListMAI.Item(oList.ListMAI.Count - 1)
                                                        End If
                                                    Else
                                                        oMAI = New clsMainboard
                                                        FlagNewObj = True
                                                    End If
                                                End If


                                                ' Set object
                                                With oMAI
                                                    .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                                                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                                                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.CHG))
                                                    .PercentChg = ChkVal(oMsg.GetValue(Message.SET_LE.PCHG))
                                                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.PREV))
                                                    .Open = ChkVal(oMsg.GetValue(Message.SET_LE.OPEN))
                                                    .High = ChkVal(oMsg.GetValue(Message.SET_LE.High))
                                                    .Low = ChkVal(oMsg.GetValue(Message.SET_LE.LOW))
                                                    .PercentMkt = ChkVal(oMsg.GetValue(Message.SET_LE.PERCENT_MKT))
                                                    .Volume = ChkVal(oMsg.GetValue(Message.SET_LE.VOL))
                                                    .Value = ChkVal(oMsg.GetValue(Message.SET_LE.VAL))
                                                    .BoardLot = CInt(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 5)))
                                                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                                    If .Prev = 0 Then
                                                        Dim PrvFromService As Single = CSng(ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 7)))
                                                        If PrvFromService > 0 Then
                                                            .Prev = PrvFromService
                                                            .Chg = CStr(.Last - .Prev)
                                                            .PercentChg = CStr((CDbl(.Chg) * 100) / .Prev)
                                                        End If
                                                    End If
                                                End With

                                                If FlagNewObj Then
                                                    oList.ListMAI.Add(oMAI)
                                                    FlagNewObj = False
                                                End If

                                                oList.ListMAI.Sort(AddressOf SortListMainboard)

                                            Catch ex As Exception
                                                RaiseEvent SendErrorMsg("DataIn MAI Value/Volume : ", ex.Message & " ## " & data)
                                            End Try
                                        End If

                                    Else
                                        ' Type names that contain none of Gainer, Loser, Volume or
                                        ' Value end here with no list change and no redraw. The
                                        ' Finally still resets FlagSorting.
                                        Exit Sub
                                    End If
                                End If

                            Catch ex As Exception
                                ' This handler catches what the inner block Trys do not, such as a
                                ' field 11 that is not a number or a missing payload. The redraw
                                ' follows.
                                RaiseEvent SendErrorMsg("DataIn Gainer/Loser/Value/Volume : ", ex.Message & " ## " & data)
                            End Try

                        ElseIf Me.RankingGroup = enumRankingGroup.TFEX Then

                            ' TFEX uses three message types. 3S carries the trade snapshot that
                            ' creates and updates entries. 3N updates the previous price, change
                            ' and open interest of entries already listed. The 3X step refreshes
                            ' the ceiling and floor of a listed entry.
                            Dim arrTfex() As String
                            ' preprice holds the previous price as text, read from the third field
                            ' from the end and converted with CDbl wherever it is used.
                            Dim preprice As String = ""
                            ' oTfex is reused by the futures, option and single stock blocks, each
                            ' of which sets it from its own list before using it.
                            Dim oTfex As clsTfex

                            arrTfex = Split(data, ",")
                            ' Example: a "3S,..." message goes through all three blocks below, and
                            ' each keeps only the symbols of its own table.
                            If arrTfex(0) = "3S" OrElse arrTfex(0) = "3N" OrElse arrTfex(0) = "3X" Then
                                Dim arrField() As String = Split(arrTfex(1), ";")
                                ' The key is field 0 of the payload; the option and single stock
                                ' tables are also checked with it.
                                sym_code = arrField(0)
                                If sym_code Is Nothing Then sym_code = ""
                                ' Symbols are upper-cased and trimmed before being looked up in
                                ' the TFEX symbol tables.
                                sym_code = sym_code.ToUpper.Trim

                                Try
                                    ' Fields 0, 5 and 10 must be present. A shorter payload throws
                                    ' and is reported as a TFEX future error.
                                    If arrField(0) = "" OrElse arrField(5) = "" OrElse arrField(10) = "" Then Exit Try
                                    If oList Is Nothing Then Exit Try
                                    ' bIsGetWsTfex gates only the futures list. The option and
                                    ' single stock blocks have their own flags.
                                    If oList.bIsGetWsTfex = False Then Exit Try

                                    ' The futures list takes every symbol in SymbolTfexFuture
                                    ' except single stock futures and options, which have their
                                    ' own lists below.
                                    If Not SymbolTfexFuture.ContainsKey(sym_code) Then Exit Try 'show all futures

                                    If Me.SymbolTfexSingleStk.ContainsKey(sym_code) OrElse Me.SymbolTfexOptionList.Contains(sym_code) Then
                                        ' exclude single stock futuers and all options
                                        Exit Try
                                    End If

                                    ' oMsg is loaded here for each accepted futures message, and
                                    ' again by the option and single stock blocks, so each block
                                    ' reads a fresh parse.
                                    oMsg.DataInMsg(data)

                                    Try
                                        ' The limits step runs for 3X messages but does not leave
                                        ' the block. Only the 3N branch ends with Exit Try, so 3S
                                        ' and 3X both go on to the ranking steps below.
                                        If arrTfex(0) = "3X" Then

                                            oTfex = oList.GetTfex(sym_code)

                                            ' Only a listed future is touched. A 3X for a symbol
                                            ' that is not listed changes nothing here.
                                            If Not oTfex Is Nothing Then
                                                ' These are the ceiling and floor kept when reading
                                                ' the limit fields throws.
                                                Dim _TopOrder As Double = 99999
                                                Dim _BottomOrder As Double = 0.01
                                                ' If a read throws, the defaults stay for that
                                                ' value. Example: a good ceiling read followed by a
                                                ' failing floor read leaves the good ceiling and a
                                                ' floor of 0.01.
                                                Try
                                                    _TopOrder = ChkVal(oMsg.GetValue(Message.TFEX_3X.CeilingPrice))
                                                    _BottomOrder = ChkVal(oMsg.GetValue(Message.TFEX_3X.FloorPrice))
                                                Catch ex As Exception
                                                End Try
                                                oTfex.Ceiling = _TopOrder
                                                oTfex.Floor = _BottomOrder
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try

                                    If arrTfex(0) = "3N" Then
                                        oTfex = oList.GetTfex(sym_code)
                                        ' A 3N message only touches an entry that is already
                                        ' listed with open interest above 0. It never creates one.
                                        If Not oTfex Is Nothing AndAlso oTfex.OpenInt > 0 Then

                                            Try
                                                ' The volumes are stored as Long, so ChkVal's result
                                                ' is converted on assignment.
                                                Dim _currentVol As Long = 0
                                                Dim _previousVol As Long = 0
                                                _currentVol = ChkVal(oMsg.GetValue(Message.TFEX_3N.DayVolume))
                                                _previousVol = ChkVal(oMsg.GetValue(Message.TFEX_3N.OpenInterestVol))

                                                ' Prev, Chg, PercentChg, OpenInt and the limits are
                                                ' replaced only when the day volume, the stored Prev
                                                ' and the open interest in the message are all above
                                                ' 0.
                                                If _currentVol > 0 AndAlso oTfex.Prev > 0 AndAlso _previousVol > 0 Then
                                                    ' The Prev > 0 test above was made on the stored
                                                    ' Prev, before PrevSellPrice replaces it here.
                                                    oTfex.Prev = ChkVal(oMsg.GetValue(Message.TFEX_3N.PrevSellPrice))

                                                    Try
                                                        ' Messages with more than 17 fields carry a
                                                        ' TradingSign. For "SM" and "FS" the PriceChg field
                                                        ' is used as the price; otherwise the stored Last is
                                                        ' used. Chg is that price minus the new Prev.
                                                        ' Example: Last 900 and Prev 880 give Chg 20 and
                                                        ' PercentChg about 2.27.
                                                        If oMsg.GetFieldCount > 17 Then
                                                            Dim TradingSign As String = oMsg.GetValue(Message.TFEX_3N.TradingSign)
                                                            Dim _CHG As Double = ChkVal(oMsg.GetValue(Message.TFEX_3N.PriceChg))
                                                            If TradingSign <> "SM" AndAlso TradingSign <> "FS" Then
                                                                _CHG = oTfex.Last
                                                            End If
                                                            oTfex.Chg = CStr(_CHG - oTfex.Prev)
                                                        Else
                                                            ' Example with 17 or fewer fields: a PriceChg of 905
                                                            ' and a new Prev of 880 give Chg 25.
                                                            oTfex.Chg = CStr(ChkVal(oMsg.GetValue(Message.TFEX_3N.PriceChg)) - oTfex.Prev)
                                                        End If
                                                    Catch ex As Exception
                                                    End Try

                                                    ' PercentChg uses the new Prev. If the Chg step
                                                    ' threw, the Chg stored before this message is used
                                                    ' instead.
                                                    oTfex.PercentChg = CStr((CDbl(oTfex.Chg) * 100) / oTfex.Prev)
                                                    ' OpenInt takes the OpenInterestVol value that was
                                                    ' already checked to be above 0.
                                                    oTfex.OpenInt = _previousVol

                                                    Try
                                                        ' The same defaults as in the 3X step apply when the
                                                        ' 3N limit fields cannot be read.
                                                        Dim _TopOrder As Double = 99999
                                                        Dim _BottomOrder As Double = 0.01
                                                        Try
                                                            _TopOrder = ChkVal(oMsg.GetValue(Message.TFEX_3N.CeilingPrice))
                                                            _BottomOrder = ChkVal(oMsg.GetValue(Message.TFEX_3N.FloorPrice))
                                                        Catch ex As Exception
                                                        End Try
                                                        oTfex.Ceiling = _TopOrder
                                                        oTfex.Floor = _BottomOrder

                                                    Catch ex As Exception
                                                    End Try
                                                    ' The futures list is re-sorted after a 3N update so
                                                    ' that its order reflects the new values.
                                                    oList.ListTfex.Sort(AddressOf SortListTfex)
                                                End If
                                            Catch ex As Exception
                                            End Try

                                        End If
                                        ' A 3N message ends here for the futures list; the option
                                        ' and single stock blocks still run.
                                        Exit Try
                                    End If

                                    Try
                                        If arrTfex(0) = "3S" Then
                                            ' sng is OpenIntVol converted to a Double. A value
                                            ' that cannot convert throws into the Catch below,
                                            ' which swallows it, and the steps after it still run.
                                            Dim sng As Double = oMsg.GetValue(Message.TFEX_3S.OpenIntVol)
                                            ' For 3S messages, rankings other than the three open
                                            ' interest types drop symbols whose OpenIntVol is 0 or
                                            ' less. Exit Sub ends the whole call, so the option
                                            ' and single stock blocks and the redraw are skipped
                                            ' too.
                                            If (Me.m_RankingType <> enumRankingType.TfexOpenInt) AndAlso (Me.m_RankingType <> enumRankingType.TfexOpenInt_Option) AndAlso (Me.m_RankingType <> enumRankingType.TfexOpenInt_SingleStk) AndAlso sng <= 0 Then
                                                Exit Sub
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try

                                    ' The previous price is the third field from the end. The
                                    ' percentage change is PriceChg × 100 / previous, or 0 when
                                    ' the previous price is 0. Example: a PriceChg of 12 on 960
                                    ' gives 1.25.
                                    preprice = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                    Dim percentPrice As Double

                                    ' Example: a previous price of 0 gives a percentage of 0. A
                                    ' Gainer or Loser type rejects such a symbol as new and
                                    ' removes it if it is listed, while other types keep it.
                                    If CDbl(preprice) = 0 Then
                                        percentPrice = 0
                                    Else
                                        ' PriceChg is multiplied as text; a value that cannot
                                        ' convert throws and is reported as a TFEX future error.
                                        percentPrice = (oMsg.GetValue(Message.TFEX_3S.PriceChg) * 100) / CDbl(preprice)
                                    End If

                                    Dim CHG_VALUE As Double = percentPrice
                                    oTfex = oList.GetTfex(sym_code)

                                    If oTfex Is Nothing Then
                                        ' For create object
                                        If oList.ListTfex.Count >= 15 Then

                                            ' This list is capped at 15. Loser types (futures,
                                            ' option and single stock) take over the tail only
                                            ' when strictly below gLastValue. Every other type
                                            ' does so only when strictly above.
                                            Select Case Me.m_RankingType
                                                ' Example with 15 entries and gLastValue "-1.5": a
                                                ' TfexLoser entry at -2 takes over the tail, while
                                                ' -1.5 is ignored.
                                                Case enumRankingType.TfexLoser, enumRankingType.TfexLoser_Option, enumRankingType.TfexLoser_SingleStk
                                                    If CHG_VALUE < CDbl(gLastValue) Then
                                                        ' Get last item of list to update
                                                        oTfex = oList.ListTfex.Item(oList.ListTfex.Count - 1)
                                                    ElseIf CHG_VALUE >= CDbl(gLastValue) Then
                                                        ' Not get item to list
                                                        Exit Try
                                                    End If
                                                ' Gainer, open interest and every other type that is
                                                ' not a loser come here, so a full list is entered
                                                ' only by a percentage strictly above gLastValue.
                                                Case Else
                                                    If CHG_VALUE <= CDbl(gLastValue) Then
                                                        ' Not get item to list
                                                        Exit Try
                                                    ElseIf CHG_VALUE > CDbl(gLastValue) Then
                                                        ' Get last item of list to update
                                                        oTfex = oList.ListTfex.Item(oList.ListTfex.Count - 1)
                                                    End If
                                            End Select

                                        Else

                                            ' The sign filter applies only to Gainer and Loser
                                            ' names. Other TFEX rankings accept a new symbol
                                            ' whatever its change, including 0.
                                            If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                If percentPrice <= 0 Then
                                                    Exit Try
                                                End If
                                            ElseIf InStr(Me.Type.ToString, "Loser", CompareMethod.Text) > 0 Then
                                                If percentPrice >= 0 Then
                                                    Exit Try
                                                End If
                                            End If

                                            ' Example: a type whose name has neither Gainer nor
                                            ' Loser, such as TfexOpenInt, adds a new future even
                                            ' with a percentage of 0.
                                            oTfex = New clsTfex
                                            FlagNewObj = True
                                        End If
                                    Else
                                        ' For update object from list
                                        Dim idxSymbol As Integer

                                        ' Removal applies only to Gainer and Loser names: a change
                                        ' of zero or of the wrong sign takes the entry out.
                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                            ' Example: a listed gainer future whose percentage
                                            ' falls to 0 is removed and, with 5 left, row 7 of the
                                            ' grid is blanked.
                                            If CHG_VALUE <= 0 Then
                                                oList.ListTfex.Remove(oTfex)
                                                oList.ListTfex.Sort(AddressOf SortListTfex)
                                                If oList.ListTfex.Count <= 9 Then
                                                    idxSymbol = oList.ListTfex.Count + 2
                                                    If idxSymbol <= 1 Then idxSymbol = 2
                                                    For i As Byte = 1 To 11
                                                        RefreshTextMatrix(idxSymbol, i, "")
                                                    Next
                                                End If
                                                Exit Try
                                            End If
                                        ElseIf InStr(Me.Type.ToString, "Loser", CompareMethod.Text) > 0 Then
                                            ' Exit
                                            If CHG_VALUE >= 0 Then
                                                oList.ListTfex.Remove(oTfex)
                                                oList.ListTfex.Sort(AddressOf SortListTfex)
                                                If oList.ListTfex.Count <= 9 Then
                                                    idxSymbol = oList.ListTfex.Count + 2
                                                    If idxSymbol <= 1 Then idxSymbol = 2
                                                    For i As Byte = 1 To 11
                                                        RefreshTextMatrix(idxSymbol, i, "")
                                                    Next
                                                End If
                                                Exit Try
                                            End If
                                        End If
                                    End If


                                    With oTfex
                                        ' Symbol comes from the parsed SYMBOL field, while the
                                        ' lookup key was field 0, upper-cased and trimmed.
                                        .Symbol = oMsg.GetValue(Message.TFEX_3S.SYMBOL)
                                        ' Symbols in ListOfTFEXInterest get strTFEXInterestFormat
                                        ' for display.
                                        If Me.ListOfTFEXInterest IsNot Nothing AndAlso Me.ListOfTFEXInterest.Contains(.Symbol) Then
                                            ' A symbol not on ListOfTFEXInterest keeps the
                                            ' StringFormat it already had, which for a new clsTfex
                                            ' is "#,##0.00".
                                            .StringFormat = Me.strTFEXInterestFormat
                                        End If
                                        .Last = ChkVal(oMsg.GetValue(Message.TFEX_3S.LastTradePrice))
                                        .Chg = ChkVal(oMsg.GetValue(Message.TFEX_3S.PriceChg))
                                        ' PercentChg keeps the percentage computed above, not a
                                        ' field taken from the message.
                                        .PercentChg = ChkVal(CStr(percentPrice))
                                        .Open = ChkVal(oMsg.GetValue(Message.TFEX_3S.OpenPrice))
                                        .High = ChkVal(oMsg.GetValue(Message.TFEX_3S.HighPrice))
                                        .Low = ChkVal(oMsg.GetValue(Message.TFEX_3S.LowPrice))
                                        .Prev = CDbl(preprice)
                                        ' Volume holds OpenIntVol from the 3S fields, the same
                                        ' value that was tested against 0 above.
                                        .Volume = ChkVal(oMsg.GetValue(Message.TFEX_3S.OpenIntVol))
                                        ' TradingValue is stored in thousands: 2,500,000 becomes
                                        ' 2500.
                                        .Value = ChkVal(oMsg.GetValue(Message.TFEX_3S.TradingValue)) / 1000
                                        ' Ceiling, floor and open interest come from the
                                        ' second-last, last and fourth-last fields.
                                        .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                        .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 1))
                                        ' OpenInt is the fourth field from the end. A later 3N
                                        ' update needs it above 0 before it touches this entry.
                                        .OpenInt = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 4))

                                    End With

                                    If Me.FlagNewObj Then
                                        oList.ListTfex.Add(oTfex)
                                        Me.FlagNewObj = False
                                    End If

                                    oList.ListTfex.Sort(AddressOf SortListTfex)

                                Catch ex As Exception
                                    ' Only the raw message is sent, without ex.Message; the option
                                    ' and single stock blocks still run.
                                    RaiseEvent SendErrorMsg("DataIn GroupTFEX Future: ", data)
                                End Try

                                ' Options are ranked in ListTfexOption against gLastValue_Option,
                                ' by the same rules as futures. This block runs only when
                                ' FlagStartTFEXOption is set and bIsGetWsTfexOption is on.
                                If FlagStartTFEXOption Then
                                    ' The option block repeats the futures steps, using
                                    ' ListTfexOption, GetTfexOption and gLastValue_Option.
                                    Try
                                        ' Only symbols in SymbolTfexOptionList get in, the same
                                        ' table the futures block uses to keep options out.
                                        If SymbolTfexOptionList.Contains(sym_code) Then
                                            If oList Is Nothing Then Exit Try
                                            If oList.bIsGetWsTfexOption = False Then Exit Try
                                        Else
                                            Exit Try
                                        End If

                                        oMsg.DataInMsg(data)

                                        Try
                                            If arrTfex(0) = "3X" Then

                                                oTfex = oList.GetTfexOption(sym_code)

                                                If Not oTfex Is Nothing Then
                                                    Dim _TopOrder As Double = 99999
                                                    Dim _BottomOrder As Double = 0.01
                                                    Try
                                                        _TopOrder = ChkVal(oMsg.GetValue(Message.TFEX_3X.CeilingPrice))
                                                        _BottomOrder = ChkVal(oMsg.GetValue(Message.TFEX_3X.FloorPrice))
                                                    Catch ex As Exception
                                                    End Try
                                                    oTfex.Ceiling = _TopOrder
                                                    oTfex.Floor = _BottomOrder
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try

                                        ' A 3N for an option that is not listed, or whose OpenInt
                                        ' is 0, changes nothing and ends the option block.
                                        If arrTfex(0) = "3N" Then
                                            oTfex = oList.GetTfexOption(sym_code)
                                            If Not oTfex Is Nothing AndAlso oTfex.OpenInt > 0 Then
                                                Try

                                                    Dim _currentVol As Long = 0
                                                    Dim _previousVol As Long = 0
                                                    _currentVol = ChkVal(oMsg.GetValue(Message.TFEX_3N.DayVolume))
                                                    _previousVol = ChkVal(oMsg.GetValue(Message.TFEX_3N.OpenInterestVol))

                                                    If _currentVol > 0 AndAlso oTfex.Prev > 0 AndAlso _previousVol > 0 Then
                                                        oTfex.Prev = ChkVal(oMsg.GetValue(Message.TFEX_3N.PrevSellPrice))

                                                        Try
                                                            If oMsg.GetFieldCount > 17 Then
                                                                Dim TradingSign As String = oMsg.GetValue(Message.TFEX_3N.TradingSign)
                                                                Dim _CHG As Double = ChkVal(oMsg.GetValue(Message.TFEX_3N.PriceChg))
                                                                If TradingSign <> "SM" AndAlso TradingSign <> "FS" Then
                                                                    _CHG = oTfex.Last
                                                                End If
                                                                oTfex.Chg = CStr(_CHG - oTfex.Prev)
                                                            Else
                                                                oTfex.Chg = CStr(ChkVal(oMsg.GetValue(Message.TFEX_3N.PriceChg)) - oTfex.Prev)
                                                            End If

                                                        Catch ex As Exception
                                                        End Try

                                                        oTfex.PercentChg = CStr((CDbl(oTfex.Chg) * 100) / oTfex.Prev)
                                                        oTfex.OpenInt = _previousVol

                                                        Try
                                                            Dim _TopOrder As Double = 99999
                                                            Dim _BottomOrder As Double = 0.01
                                                            Try
                                                                _TopOrder = ChkVal(oMsg.GetValue(Message.TFEX_3N.CeilingPrice))
                                                                _BottomOrder = ChkVal(oMsg.GetValue(Message.TFEX_3N.FloorPrice))
                                                            Catch ex As Exception
                                                            End Try
                                                            oTfex.Ceiling = _TopOrder
                                                            oTfex.Floor = _BottomOrder
                                                        Catch ex As Exception
                                                        End Try
                                                        oList.ListTfexOption.Sort(AddressOf SortListTfex)
                                                    End If
                                                Catch ex As Exception
                                                End Try
                                            End If
                                            Exit Try
                                        End If

                                        Try
                                            If arrTfex(0) = "3S" Then
                                                Dim sng As Double = oMsg.GetValue(Message.TFEX_3S.OpenIntVol)
                                                ' Exit Sub here also skips the single stock block
                                                ' and the redraw.
                                                If (Me.m_RankingType <> enumRankingType.TfexOpenInt) AndAlso (Me.m_RankingType <> enumRankingType.TfexOpenInt_Option) AndAlso (Me.m_RankingType <> enumRankingType.TfexOpenInt_SingleStk) AndAlso sng <= 0 Then
                                                    ' The open-interest test repeats the futures rule
                                                    ' for options.
                                                    Exit Sub
                                                End If
                                            End If
                                        Catch ex As Exception
                                        End Try

                                        preprice = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                        Dim percentPrice As Double

                                        If CDbl(preprice) = 0 Then
                                            percentPrice = 0
                                        Else
                                            percentPrice = (oMsg.GetValue(Message.TFEX_3S.PriceChg) * 100) / CDbl(preprice)
                                        End If

                                        Dim CHG_VALUE As Double = percentPrice
                                        oTfex = oList.GetTfexOption(sym_code)

                                        If oTfex Is Nothing Then
                                            ' For create object
                                            If oList.ListTfexOption.Count >= 15 Then
                                                Select Case Me.m_RankingType
                                                    Case enumRankingType.TfexLoser_Option, enumRankingType.TfexLoser, enumRankingType.TfexLoser_SingleStk
                                                        ' Example with 15 entries and gLastValue_Option
                                                        ' "-10": a loser option at -12 takes over the tail,
                                                        ' while one at -10 is ignored.
                                                        If CHG_VALUE < CDbl(gLastValue_Option) Then
                                                            ' Get last item of list to update
                                                            oTfex = oList.ListTfexOption.Item(oList.ListTfexOption.Count - 1)
                                                        ElseIf CHG_VALUE >= CDbl(gLastValue_Option) Then
                                                            ' Not get item to list
                                                            Exit Try
                                                        End If
                                                    Case Else
                                                        ' Example with 15 entries and gLastValue_Option
                                                        ' "15": a gainer option at 18 takes over the tail,
                                                        ' while one at 15 is ignored.
                                                        If CHG_VALUE <= CDbl(gLastValue_Option) Then
                                                            ' Not get item to list
                                                            Exit Try
                                                        ElseIf CHG_VALUE > CDbl(gLastValue_Option) Then
                                                            ' Get last item of list to update
                                                            oTfex = oList.ListTfexOption.Item(oList.ListTfexOption.Count - 1)
                                                        End If
                                                End Select

                                            Else

                                                If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                    If percentPrice <= 0 Then
                                                        Exit Try
                                                    End If
                                                ElseIf InStr(Me.Type.ToString, "Loser", CompareMethod.Text) > 0 Then
                                                    If percentPrice >= 0 Then
                                                        Exit Try
                                                    End If
                                                End If

                                                oTfex = New clsTfex
                                                FlagNewObj = True
                                            End If
                                        Else
                                            ' For update object from list
                                            Dim idxSymbol As Integer

                                            If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                If CHG_VALUE <= 0 Then
                                                    oList.ListTfexOption.Remove(oTfex)
                                                    oList.ListTfexOption.Sort(AddressOf SortListTfex)
                                                    If oList.ListTfexOption.Count <= 9 Then
                                                        idxSymbol = oList.ListTfexOption.Count + 2
                                                        If idxSymbol <= 1 Then idxSymbol = 2
                                                        For i As Byte = 1 To 11
                                                            RefreshTextMatrix(idxSymbol, i, "")
                                                        Next
                                                    End If
                                                    Exit Try
                                                End If
                                            ElseIf InStr(Me.Type.ToString, "Loser", CompareMethod.Text) > 0 Then
                                                ' Exit
                                                If CHG_VALUE >= 0 Then
                                                    oList.ListTfexOption.Remove(oTfex)
                                                    oList.ListTfexOption.Sort(AddressOf SortListTfex)
                                                    If oList.ListTfexOption.Count <= 9 Then
                                                        idxSymbol = oList.ListTfexOption.Count + 2
                                                        If idxSymbol <= 1 Then idxSymbol = 2
                                                        For i As Byte = 1 To 11
                                                            RefreshTextMatrix(idxSymbol, i, "")
                                                        Next
                                                    End If
                                                    Exit Try
                                                End If
                                            End If
                                        End If


                                        With oTfex
                                            ' Unlike futures, options get no strTFEXInterestFormat
                                            ' step, so a new entry keeps the default StringFormat.
                                            .Symbol = oMsg.GetValue(Message.TFEX_3S.SYMBOL)
                                            .Last = ChkVal(oMsg.GetValue(Message.TFEX_3S.LastTradePrice))
                                            .Chg = ChkVal(oMsg.GetValue(Message.TFEX_3S.PriceChg))
                                            .PercentChg = ChkVal(CStr(percentPrice))
                                            .Open = ChkVal(oMsg.GetValue(Message.TFEX_3S.OpenPrice))
                                            .High = ChkVal(oMsg.GetValue(Message.TFEX_3S.HighPrice))
                                            .Low = ChkVal(oMsg.GetValue(Message.TFEX_3S.LowPrice))
                                            .Prev = CDbl(preprice)
                                            .Volume = ChkVal(oMsg.GetValue(Message.TFEX_3S.OpenIntVol))
                                            .Value = ChkVal(oMsg.GetValue(Message.TFEX_3S.TradingValue)) / 1000
                                            .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                            .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 1))
                                            .OpenInt = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 4))
                                        End With

                                        If Me.FlagNewObj Then
                                            oList.ListTfexOption.Add(oTfex)
                                            Me.FlagNewObj = False
                                        End If

                                        oList.ListTfexOption.Sort(AddressOf SortListTfex)

                                    Catch ex As Exception
                                        ' Only the raw message is reported; the single stock block
                                        ' still runs.
                                        RaiseEvent SendErrorMsg("DataIn GroupTFEX Option: ", data)
                                    End Try

                                End If

                                ' Single stock futures go to ListTfexSingleStk, ranked against
                                ' gLastValue_SingleStk. No FlagStart flag gates this block; only
                                ' the symbol table and bIsGetWsSingleStk do.
                                Try
                                    If SymbolTfexSingleStk.ContainsKey(sym_code) = False Then Exit Try
                                    If oList Is Nothing Then Exit Try
                                    If oList.bIsGetWsSingleStk = False Then Exit Try
                                    ' The line is parsed again here before this block reads its
                                    ' fields.
                                    oMsg.DataInMsg(data)

                                    Try
                                        If arrTfex(0) = "3X" Then

                                            ' A 3X for a listed single stock future updates its
                                            ' limits, with the same defaults as for futures.
                                            oTfex = oList.GetTfexSingleStk(sym_code)

                                            If Not oTfex Is Nothing Then
                                                Dim _TopOrder As Double = 99999
                                                Dim _BottomOrder As Double = 0.01
                                                Try
                                                    _TopOrder = ChkVal(oMsg.GetValue(Message.TFEX_3X.CeilingPrice))
                                                    _BottomOrder = ChkVal(oMsg.GetValue(Message.TFEX_3X.FloorPrice))
                                                Catch ex As Exception
                                                End Try
                                                oTfex.Ceiling = _TopOrder
                                                oTfex.Floor = _BottomOrder
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try

                                    If arrTfex(0) = "3N" Then
                                        oTfex = oList.GetTfexSingleStk(sym_code)
                                        ' A 3N for a listed single stock future with OpenInt above
                                        ' 0 follows the futures steps, and this block ends with
                                        ' Exit Try either way.
                                        If Not oTfex Is Nothing AndAlso oTfex.OpenInt > 0 Then
                                            Try

                                                Dim _currentVol As Long = 0
                                                Dim _previousVol As Long = 0
                                                _currentVol = ChkVal(oMsg.GetValue(Message.TFEX_3N.DayVolume))
                                                _previousVol = ChkVal(oMsg.GetValue(Message.TFEX_3N.OpenInterestVol))

                                                If _currentVol > 0 AndAlso oTfex.Prev > 0 AndAlso _previousVol > 0 Then
                                                    oTfex.Prev = ChkVal(oMsg.GetValue(Message.TFEX_3N.PrevSellPrice))

                                                    Try
                                                        If oMsg.GetFieldCount > 17 Then
                                                            Dim TradingSign As String = oMsg.GetValue(Message.TFEX_3N.TradingSign)
                                                            Dim _CHG As Double = ChkVal(oMsg.GetValue(Message.TFEX_3N.PriceChg))
                                                            If TradingSign <> "SM" AndAlso TradingSign <> "FS" Then
                                                                _CHG = oTfex.Last
                                                            End If
                                                            oTfex.Chg = CStr(_CHG - oTfex.Prev)
                                                        Else
                                                            oTfex.Chg = CStr(ChkVal(oMsg.GetValue(Message.TFEX_3N.PriceChg)) - oTfex.Prev)
                                                        End If

                                                    Catch ex As Exception
                                                    End Try

                                                    oTfex.PercentChg = CStr((CDbl(oTfex.Chg) * 100) / oTfex.Prev)
                                                    oTfex.OpenInt = _previousVol

                                                    Try
                                                        Dim _TopOrder As Double = 99999
                                                        Dim _BottomOrder As Double = 0.01
                                                        Try
                                                            _TopOrder = ChkVal(oMsg.GetValue(Message.TFEX_3N.CeilingPrice))
                                                            _BottomOrder = ChkVal(oMsg.GetValue(Message.TFEX_3N.FloorPrice))
                                                        Catch ex As Exception
                                                        End Try
                                                        oTfex.Ceiling = _TopOrder
                                                        oTfex.Floor = _BottomOrder
                                                    Catch ex As Exception
                                                    End Try
                                                    oList.ListTfexSingleStk.Sort(AddressOf SortListTfex)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                        End If
                                        Exit Try
                                    End If

                                    Try
                                        If arrTfex(0) = "3S" Then
                                            Dim sng As Double = oMsg.GetValue(Message.TFEX_3S.OpenIntVol)
                                            ' Exit Sub here skips the redraw.
                                            If (Me.m_RankingType <> enumRankingType.TfexOpenInt) AndAlso (Me.m_RankingType <> enumRankingType.TfexOpenInt_Option) AndAlso (Me.m_RankingType <> enumRankingType.TfexOpenInt_SingleStk) AndAlso sng <= 0 Then
                                                Exit Sub
                                            End If
                                        End If
                                    Catch ex As Exception
                                    End Try

                                    preprice = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                                    Dim percentPrice As Double

                                    If CDbl(preprice) = 0 Then
                                        percentPrice = 0
                                    Else
                                        percentPrice = (oMsg.GetValue(Message.TFEX_3S.PriceChg) * 100) / CDbl(preprice)
                                    End If

                                    Dim CHG_VALUE As Double = percentPrice
                                    oTfex = oList.GetTfexSingleStk(sym_code)

                                    If oTfex Is Nothing Then
                                        ' For create object
                                        If oList.ListTfexSingleStk.Count >= 15 Then
                                            ' Example with 15 entries and gLastValue_SingleStk
                                            ' "4": a gainer at 5 takes over the tail, while one at
                                            ' 4 is ignored.
                                            Select Case Me.m_RankingType
                                                Case enumRankingType.TfexLoser_Option, enumRankingType.TfexLoser, enumRankingType.TfexLoser_SingleStk
                                                    If CHG_VALUE < CDbl(gLastValue_SingleStk) Then
                                                        ' Get last item of list to update
                                                        oTfex = oList.ListTfexSingleStk.Item(oList.ListTfexSingleStk.Count - 1)
                                                    ElseIf CHG_VALUE >= CDbl(gLastValue_SingleStk) Then
                                                        ' Not get item to list
                                                        Exit Try
                                                    End If
                                                Case Else
                                                    If CHG_VALUE <= CDbl(gLastValue_SingleStk) Then
                                                        ' Not get item to list
                                                        Exit Try
                                                    ElseIf CHG_VALUE > CDbl(gLastValue_SingleStk) Then
                                                        ' Get last item of list to update
                                                        oTfex = oList.ListTfexSingleStk.Item(oList.ListTfexSingleStk.Count - 1)
                                                    End If
                                            End Select

                                        Else

                                            If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                                If percentPrice <= 0 Then
                                                    Exit Try
                                                End If
                                            ElseIf InStr(Me.Type.ToString, "Loser", CompareMethod.Text) > 0 Then
                                                If percentPrice >= 0 Then
                                                    Exit Try
                                                End If
                                            End If

                                            oTfex = New clsTfex
                                            FlagNewObj = True
                                        End If
                                    Else
                                        ' For update object from list
                                        Dim idxSymbol As Integer

                                        ' Removal mirrors the futures list: row Count + 2 is
                                        ' blanked when 9 or fewer remain.
                                        If InStr(Me.Type.ToString, "Gainer", CompareMethod.Text) > 0 Then
                                            If CHG_VALUE <= 0 Then
                                                oList.ListTfexSingleStk.Remove(oTfex)
                                                oList.ListTfexSingleStk.Sort(AddressOf SortListTfex)
                                                If oList.ListTfexSingleStk.Count <= 9 Then
                                                    idxSymbol = oList.ListTfexSingleStk.Count + 2
                                                    If idxSymbol <= 1 Then idxSymbol = 2
                                                    For i As Byte = 1 To 11
                                                        RefreshTextMatrix(idxSymbol, i, "")
                                                    Next
                                                End If
                                                Exit Try
                                            End If
                                        ElseIf InStr(Me.Type.ToString, "Loser", CompareMethod.Text) > 0 Then
                                            ' Exit
                                            If CHG_VALUE >= 0 Then
                                                oList.ListTfexSingleStk.Remove(oTfex)
                                                oList.ListTfexSingleStk.Sort(AddressOf SortListTfex)
                                                If oList.ListTfexSingleStk.Count <= 9 Then
                                                    idxSymbol = oList.ListTfexSingleStk.Count + 2
                                                    If idxSymbol <= 1 Then idxSymbol = 2
                                                    For i As Byte = 1 To 11
                                                        RefreshTextMatrix(idxSymbol, i, "")
                                                    Next
                                                End If
                                                Exit Try
                                            End If
                                        End If
                                    End If


                                    With oTfex
                                        ' No interest-format step applies here either.
                                        .Symbol = oMsg.GetValue(Message.TFEX_3S.SYMBOL)
                                        .Last = ChkVal(oMsg.GetValue(Message.TFEX_3S.LastTradePrice))
                                        .Chg = ChkVal(oMsg.GetValue(Message.TFEX_3S.PriceChg))
                                        .PercentChg = ChkVal(CStr(percentPrice))
                                        .Open = ChkVal(oMsg.GetValue(Message.TFEX_3S.OpenPrice))
                                        .High = ChkVal(oMsg.GetValue(Message.TFEX_3S.HighPrice))
                                        .Low = ChkVal(oMsg.GetValue(Message.TFEX_3S.LowPrice))
                                        .Prev = CDbl(preprice)
                                        .Volume = ChkVal(oMsg.GetValue(Message.TFEX_3S.OpenIntVol))
                                        .Value = ChkVal(oMsg.GetValue(Message.TFEX_3S.TradingValue)) / 1000
                                        .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                                        .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 1))
                                        .OpenInt = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 4))


                                    End With

                                    If Me.FlagNewObj Then
                                        oList.ListTfexSingleStk.Add(oTfex)
                                        Me.FlagNewObj = False
                                    End If

                                    ' Any exception before this point is swallowed by the Catch
                                    ' below, with no error event raised.
                                    oList.ListTfexSingleStk.Sort(AddressOf SortListTfex)

                                Catch ex As Exception

                                End Try
                            Else
                                ' Message types other than 3S, 3N and 3X end the call without a
                                ' redraw.
                                Exit Sub
                            End If

                        ElseIf Me.RankingGroup = enumRankingGroup.MOST_SWING Then
                            ' MOST_SWING is handled entirely by DataIn_MostSwing once FlagGetWS is
                            ' set; the redraw below still runs afterwards.
                            If FlagGetWS = True AndAlso FlagSorting = True Then
                                ' DataIn_MostSwing receives the raw message. Until FlagGetWS is
                                ' set, the message is passed over and only the redraw runs.
                                Me.DataIn_MostSwing(data)
                            End If
                        Else
                            ' Other ranking groups end the call without a redraw.
                            Exit Sub
                        End If

                    Catch ex As Exception
                        ' Exceptions that escape the group branches land here with the raw message
                        ' appended, and the redraw below still runs.
                        RaiseEvent SendErrorMsg("DataIn GroupMainboard and GroupTFEX: ", ex.Message & " ## " & data)
                    End Try
            End Select

            ' Reached when the Select ends normally or through Exit Try or Exit Select. Messages
            ' filtered out by Exit Try still cause a full redraw, while every Exit Sub path skips
            ' all of these calls.
            UpdateGlobalValue()
            UpdateGrid()
            SetFontColor()
            SetPrevColor()
            SetValueColor()
            SetVolumeColor()

        Catch ex As Exception
            ' Anything not caught inside is reported here with the raw message, for example a
            ' payload with too few fields for the impact branch. The redraw is skipped when this
            ' handler runs.
            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message & " ## " & data)
        Finally
            ' Runs on every way out of the Try: a normal end, any Exit Sub inside it, and any
            ' exception. The two early exits at the top of the method sit outside the Try and
            ' never reach this line.
            FlagSorting = True
        End Try

    End Sub

End Class
