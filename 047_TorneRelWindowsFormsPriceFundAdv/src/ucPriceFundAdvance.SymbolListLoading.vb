' Loads a semicolon-separated symbol list into the active page of the fund price grid and resizes
' the page's symbol slots to match. Recognized fund symbols are shown at once, then a JSON request
' is posted to a web service and the grid is filled when the asynchronous reply arrives.
' LoadSymbolList and GetLoadSymbolList start the request. The load_ws2 handler parses a JSON reply
' and the load_ws handler parses a delimited-text reply; both push each value through
' SetValueToList, then clear the busy state and queue ReCheckDictColumnGetWS in a Finally. bGetWs
' stays False while a request is pending and is set back to True by a completion handler or on
' failure. List position i always maps to 1-based row i + 1.
Imports System.Reflection
Imports System.Windows.Forms
Imports Newtonsoft.Json.JsonConvert
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.StockGridView
Imports System.ComponentModel

Partial Public Class ucPriceFundAdvance
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Makes the page at pIndex active. With bClear the grid is emptied, rebuilt for that page and
    ''' repainted; without it only the active-page pointer changes. An out-of-range index raises
    ''' inside the Try and is reported through DetectErrorMsg, so the previous page stays active.
    ''' </summary>
    Public Sub SetNewPageIndex(ByVal pIndex As Integer, ByVal bClear As Boolean)
        Try
            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
            If bClear Then
                If oGridList.Rows > 0 Then
                    oGridList.RemoveAllItem()
                End If

                ' Rows are rebuilt only after the clear, so the grid reflects the page that was
                ' just made active.
                DrawRow()

                PictureBox1.Refresh()
            End If

        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Calls VisibleComboBox before dropping the page at removePIndex. An invalid index is reported
    ''' through DetectErrorMsg instead of propagating to the caller.
    ''' </summary>
    Public Sub RemovePage(ByVal removePIndex As Integer)
        Try
            VisibleComboBox()
            oPages.ListOfSymbols.RemoveAt(removePIndex)
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub EditRowForSector()
        Try
            ' Exits early when there is no active page or no columns yet, because there is nothing
            ' to draw rows against.
            If oPages.ActivePage Is Nothing OrElse oGridList.Columns.Count = 0 Then Exit Sub

            If oGridList.Rows > 0 Then
                oGridList.RemoveAllItem()
            End If

            DrawRow()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Makes the page's slot count equal the number of split entries, then resets the slots whose
    ''' grid row already shows text. A trailing separator counts as an entry: "A;B;" splits into
    ''' three items, so three slots are kept.
    ''' </summary>
    Private Sub EditNewList(ByVal strSymbolList As String, ByVal IdxPageSector As Integer)
        Dim arrSymbol As String() = {}
        Dim nItemSplit As Integer = 0
        Dim nItem As Integer = 0
        Dim strTemp As String
        Dim iRow As Integer
        Try
            arrSymbol = strSymbolList.Split(";")
            nItemSplit = arrSymbol.Length
            oPages.ActivePage = oPages.ListOfSymbols(IdxPageSector)
            ' Growth case. With 3 entries and 1 existing slot, nItem = 2 and slots keyed 2 and 3
            ' are appended.
            If nItemSplit > oPages.ActivePage.Symbols.Count Then
                nItem = nItemSplit - oPages.ActivePage.Symbols.Count
                Dim vSymbol As clsSymbol
                For iRow = 1 To nItem
                    vSymbol = New clsSymbol()
                    ' Row is computed from the current Count before Add, so the new keys continue
                    ' the existing 1-based numbering.
                    vSymbol.Row = oPages.ActivePage.Symbols.Count + 1
                    oPages.ActivePage.Symbols.Add(vSymbol.Row, vSymbol)
                Next
            ElseIf nItemSplit < oPages.ActivePage.Symbols.Count Then
                VisibleComboBox()
                RemoveList(nItemSplit)
                EditRowForSector()
                If bLoaded Then
                    PictureBox1.Refresh()
                End If
            End If
            ' For each position, a symbol already shown in column 1 of row i + 1 is dropped from
            ' KeySymbol and its slot is replaced by a fresh clsSymbol that keeps the same row
            ' number. The incoming symbol's DictColumnGetWS entry is removed so
            ' ReCheckDictColumnGetWS can register its columns again.
            For i As Integer = 0 To UBound(arrSymbol)
                strTemp = oGridList.TextMatrix(i + 1, 1)
                If strTemp <> "" Then
                    oPages.ActivePage.KeySymbol.Remove(strTemp)
                    oPages.ActivePage.Symbols.Item(i + 1) = New clsSymbol()
                    oPages.ActivePage.Symbols.Item(i + 1).Row = i + 1
                End If
                If arrSymbol(i) <> "" Then oPages.ActivePage.DictColumnGetWS.Remove(arrSymbol(i))
                ' Stops once the last grid row has been handled, so TextMatrix is never read past
                ' oGridList.Rows.
                If i + 1 = oGridList.Rows Then
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a symbol to its slot and grid cell only when arrIsFundSymbols contains it; other
    ''' positions are left as they were. For "X;;Y" with only Y known, row 3 shows Y and rows 1 and
    ''' 2 are untouched.
    ''' </summary>
    Private Sub PrompShowSymbol(ByVal strSymbolList As String)
        Dim arrSymbol() As String = Nothing
        Try
            arrSymbol = strSymbolList.Split(";")
            For i As Integer = 0 To UBound(arrSymbol)
                If arrSymbol(i) <> "" Then
                    If arrIsFundSymbols.Contains(arrSymbol(i)) Then
                        oPages.ActivePage.FindIndexOf(i + 1).Symbol = arrSymbol(i)
                        oGridList.TextMatrix(i + 1, 1) = arrSymbol(i)
                        oGridList.ForeColorMatrix(i + 1, 1) = m_NoChgColor
                    End If
                End If
            Next
            If bLoaded Then PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the list for the page at nPageIndex without resizing its slots, because EditNewList
    ''' and EditRowForSector are not called here. Sorting is cleared unconditionally, and the
    ''' request is sent even when the list is empty. The body is JSON with Param set to the symbol
    ''' part and the column part joined by "|", and userID set to KeyAuth.
    ''' </summary>
    Private Sub GetLoadSymbolList(ByVal strSymbolList As String)

        Dim sStr As String
        Try
            bGetWs = False
            oGridList.SetDefaultScrollBar()
            oGridList.UnSorted()
            VisibleComboBox()
            RaiseEvent StartGetWs("", "FUND")
            oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)

            'Show SymbolList
            PrompShowSymbol(strSymbolList)
            ' KeySymbol is filled before the request so that symbol-to-row lookups exist even if
            ' the service call fails.
            PrepairWhenLoadWsFail(strSymbolList)
            load_ws2.ClearParameters()
            sStr = Newtonsoft.Json.JsonConvert.SerializeObject(New With {.Param = InitialSymbolList(strSymbolList) + "|" + InitialColumnLoad(), .userID = KeyAuth})
            load_ws2.SetRawBody(sStr, "application/json")
            load_ws2.GetDataValueAsync("", "/GetPriceFundAdvance", RestSharp.Method.Post)
            RaiseEvent EnableLoading()
        Catch ex As Exception
            ' Clears the pending flag on failure so the control is not left waiting for a reply
            ' that was never requested.
            bGetWs = True
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Maps each non-empty symbol to its 1-based row in KeySymbol, and the first occurrence of a
    ''' duplicate wins. For "A;B;A", A maps to 1 and B to 2. Input made only of separators and
    ''' spaces is skipped entirely.
    ''' </summary>
    Private Sub PrepairWhenLoadWsFail(ByVal strSymbol As String)
        Dim arrSymbol() As String = Nothing
        Try
            strSymbol = strSymbol.Trim()
            If strSymbol.Replace(";", "") <> "" Then
                arrSymbol = Split(strSymbol, ";", -1, CompareMethod.Text)
                For i As Integer = 0 To UBound(arrSymbol)
                    If arrSymbol(i) <> "" Then
                        If Not oPages.ActivePage.KeySymbol.ContainsKey(arrSymbol(i)) Then
                            oPages.ActivePage.KeySymbol.Add(arrSymbol(i), i + 1)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here. The page index is recorded, the request is marked pending, the slots are
    ''' resized, the rows are redrawn, the known symbols are shown and the keys are mapped, and only
    ''' then is the request built. The request is built only when the list holds text other than
    ''' separators: "; ;" becomes "" after Replace and Trim, so nothing is sent.
    ''' </summary>
    Public Sub LoadSymbolList(ByVal strSymbolList As String, ByVal pIndex As Integer)
        Dim bEnableLoading As Boolean = False
        Try
            Dim sStr As String
            Try
                RaiseEvent GetDateTimeServer()
                nPageIndex = pIndex
                bGetWs = False
                VisibleComboBox()
                oGridList.SetDefaultScrollBar()
                If Not (oGridList.CurrentColumnSort Is Nothing) Then

                    oGridList.UnSorted()
                End If
                EditNewList(strSymbolList, pIndex)
                EditRowForSector()
                PrompShowSymbol(strSymbolList)
                PrepairWhenLoadWsFail(strSymbolList)
                If strSymbolList.Replace(";", "").Trim() <> "" Then

                    RaiseEvent StartGetWs("", "FUND")

                    load_ws2.ClearParameters()
                    sStr = Newtonsoft.Json.JsonConvert.SerializeObject(New With {.Param = InitialSymbolList(strSymbolList.ToUpper()) + "|" + InitialColumnLoad(), .userID = KeyAuth})
                    ' The flag is set as soon as the body is built, so EnableLoading is still
                    ' raised in Finally if SetRawBody or the async call throws.
                    bEnableLoading = True
                    load_ws2.SetRawBody(sStr, "application/json")
                    load_ws2.GetDataValueAsync("", "/GetPriceFundAdvance", RestSharp.Method.Post)
                End If
            Catch ex As Exception
                bGetWs = True
                DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
            End Try
        Finally
            If bEnableLoading Then RaiseEvent EnableLoading()
            ' m_SymbolList records the requested list even when loading failed partway.
            m_SymbolList = strSymbolList
        End Try
        ' The repaint sits outside the Try and runs only after the Finally has finished.
        If bLoaded Then PictureBox1.Refresh()
    End Sub

    Private Sub load_ws2_GetDataValueAsyncCompleted(sender As Object, e As TorneRel.Libraries.WebServiceAPI.ApiCallEventArgs) Handles load_ws2.GetDataValueAsyncCompleted
        Dim sResult As String = ""
        Dim bStatus As Boolean = True
        Try
            RaiseEvent GetDateTimeServer()
            ' If reading e.Data throws, the exception message becomes the result and is then
            ' treated as error text.
            Try
                sResult = e.Data
            Catch exj As Exception
                sResult = exj.Message
            End Try
            ' Every cell's text is blanked before parsing, so rows the reply does not cover end up
            ' empty.
            For Each x As clsColumn In oGridList.Columns
                For Each y As clsItem In x.Items
                    y.Text = ""
                Next
            Next
            If sResult <> "" Then
                ' Status turns false when the reply contains "error" or "exception" in any case.
                ' Only "exception" stops parsing, so a reply that contains "error" is reported as
                ' failed but is still decompressed and parsed.
                If InStr(sResult.ToLower(), "error", CompareMethod.Text) > 0 OrElse InStr(sResult.ToLower(), "exception", CompareMethod.Text) > 0 Then
                    bStatus = False
                End If
            End If
            RaiseEvent SetLoadPageStatus(bStatus)
            If sResult <> "" AndAlso Not (sResult Is Nothing) AndAlso InStr(sResult.ToLower(), "exception", CompareMethod.Text) <= 0 Then
                ' decompress data
                sResult = UnCompressData(sResult, KeyAuth)
                Dim objResult As List(Of PriceFundAdvanceItem) = Nothing
                Try
                    ' A deserialization failure reports a false status and rethrows to the outer
                    ' Catch. The Finally still runs, but ReCheckDictColumnGetWS is skipped because
                    ' bStatus is false.
                    objResult = Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of PriceFundAdvanceItem))(sResult)
                Catch exx As Exception
                    Console.WriteLine(exx.Message)
                    bStatus = False
                    RaiseEvent SetLoadPageStatus(bStatus)
                    Throw
                End Try
                ' List element iRow belongs to row iRow + 1, and ActiveSymbol is set to that row's
                ' slot before its values are applied.
                For iRow As Integer = 0 To objResult.Count - 1
                    Dim pfa As PriceFundAdvanceItem = objResult(iRow)
                    oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(iRow + 1)
                    For Each k In pfa.Keys
                        If k <> "" Then
                            ' Each element is keyed by symbol, and each key maps field names to
                            ' RawFundData whose Value is handed to SetValueToList. An empty key
                            ' blanks that row's cells through the 0-based Items index iRow.
                            Dim dict As Dictionary(Of String, RawFundData) = pfa(k)
                            For Each l In dict.Keys
                                Dim freal As RawFundData = dict(l)
                                SetValueToList(l, freal.Value)
                            Next
                            oPages.ActiveSymbol.RefreshTextData(Me)
                        Else
                            For i As Integer = 0 To oGridList.Columns.Count - 1
                                oGridList.Columns(i).Items(iRow).Text = ""
                            Next
                        End If
                    Next
                Next
                ' Passes the number of returned elements so the page can balance its symbol slots
                ' against it.
                oPages.ActivePage.SetBalanceSymbol(objResult.Count, oPages.ActivePage)
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            ' Runs on every path: signals completion, updates the display, queues the column
            ' recheck only on success, turns loading off, marks the request finished and repaints.
            RaiseEvent LoadComplete("", "FUND")
            SetDisplayPOPC()
            If bStatus Then ReCheckDictColumnGetWS()
            RaiseEvent Disableloading()
            bGetWs = True
            RefreshPictureboxProcess()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the load_ws2 handler, but the reply is text. Rows are separated by "|", cells
    ''' by "#", and each cell is "key;value".
    ''' </summary>
    Private Sub load_ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As ReturnValueCompletedEventArgs) Handles load_ws.ReturnValueCompleted
        Dim sResult As String = ""
        Dim bStatus As Boolean = True
        Try
            RaiseEvent GetDateTimeServer()
            Try
                sResult = e.Result
            Catch exj As Exception
                sResult = exj.Message
            End Try
            For Each x As clsColumn In oGridList.Columns
                For Each y As clsItem In x.Items
                    y.Text = ""
                Next
            Next
            If sResult <> "" Then
                If InStr(sResult.ToLower(), "error", CompareMethod.Text) > 0 OrElse InStr(sResult.ToLower(), "exception", CompareMethod.Text) > 0 Then
                    bStatus = False
                End If
            End If
            RaiseEvent SetLoadPageStatus(bStatus)
            If sResult <> "" AndAlso Not (sResult Is Nothing) AndAlso InStr(sResult.ToLower(), "exception", CompareMethod.Text) <= 0 Then
                ' decompress data
                sResult = UnCompressData(sResult, KeyAuth)
                Dim sRows() As String = Nothing
                Dim sCols() As String = Nothing
                Dim sKeyValue() As String = Nothing
                sRows = sResult.Split("|")
                For iRow As Integer = 0 To UBound(sRows)
                    oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(iRow + 1)
                    If sRows(iRow) <> "" Then
                        sCols = sRows(iRow).Split("#")
                        For iCol As Integer = 0 To UBound(sCols)
                            If sCols(iCol) <> "" Then
                                ' The literal "[sharp;]" is restored to "#" after the split on
                                ' "#", so values can carry "#". It must be replaced before the
                                ' split on ";" because it contains ";" itself. For example,
                                ' "A;1#B;2|C;x[sharp;]y" gives row 1 A=1 and B=2, and row 2 C=x#y.
                                ' Each cell must contain ";"; otherwise reading sKeyValue(1)
                                ' throws and the remaining rows go to the outer Catch.
                                sKeyValue = sCols(iCol).Replace("[sharp;]", "#").Split(";")
                                If sKeyValue(0) <> "" Then
                                    SetValueToList(sKeyValue(0), sKeyValue(1))
                                End If
                            End If
                        Next
                        oPages.ActiveSymbol.RefreshTextData(Me)
                    Else
                        For i As Integer = 0 To oGridList.Columns.Count - 1
                            oGridList.Columns(i).Items(iRow).Text = ""
                        Next
                    End If
                Next
                ' sRows.Length counts empty segments too, so a trailing "|" adds one more row to
                ' the balance.
                oPages.ActivePage.SetBalanceSymbol(sRows.Length, oPages.ActivePage)
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            RaiseEvent LoadComplete("", "FUND")
            SetDisplayPOPC()
            If bStatus Then ReCheckDictColumnGetWS()
            RaiseEvent Disableloading()
            bGetWs = True
            RefreshPictureboxProcess()

        End Try
    End Sub

    ''' <summary>
    ''' Disposes the worker that ReCheckDictColumnGetWS created for this one run.
    ''' </summary>
    Private Sub bgReCheckDictColumn_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Try
            Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)
            worker.Dispose()
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' This starts on a BackgroundWorker thread and runs its body on the UI thread, which also
    ''' reloads and switches the pages whose dictionaries it reads and fills. A Nothing argument
    ''' refreshes every symbol on the page; otherwise only the given symbol is refreshed.
    ''' </summary>
    Private Sub bgReCheckDictColumn_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' Invoke runs the whole body synchronously on the UI thread while the worker thread
            ' waits for it. Exit Sub stops the worker-thread call from running the body a second
            ' time.
            If Me.InvokeRequired Then
                Me.Invoke(New DoWorkEventHandler(AddressOf bgReCheckDictColumn_DoWork), sender, e)
                Exit Sub
            End If

            Dim argSymbol As clsSymbol = CType(e.Argument, clsSymbol)
            If Not (oPages Is Nothing) AndAlso Not (oPages.ActivePage Is Nothing) Then


                Dim arrColumnList As String() = Nothing
                ' Falls back to ColumnListDefault when no column list is configured.
                If ColumnList <> "" Then
                    arrColumnList = Split(ColumnList, ";", -1, CompareMethod.Text)
                Else
                    arrColumnList = Split(ColumnListDefault, ";", -1, CompareMethod.Text)
                End If
                If Not (arrColumnList Is Nothing) Then
                    If argSymbol Is Nothing Then
                        ' First pass: every configured column, converted by GetValueEnum, is
                        ' registered for each non-empty symbol on the page.
                        For Each v As clsSymbol In oPages.ActivePage.Symbols.Values
                            If v.Symbol <> "" Then
                                For i As Integer = 0 To UBound(arrColumnList)
                                    oPages.ActivePage.SetDictColumnGetWs(GetValueEnum(arrColumnList(i)), v.Symbol)
                                Next
                            End If
                        Next
                        ' Finds the first non-empty symbol on the page, whose registered columns
                        ' act as the template for the rest.
                        Dim f As clsSymbol = Nothing, f3 As clsSymbol = Nothing
                        For Each v As clsSymbol In oPages.ActivePage.Symbols.Values
                            If v.Symbol <> "" Then
                                If f Is Nothing Then
                                    f = v
                                End If
                            End If
                            If Not (f Is Nothing) AndAlso Not (f3 Is Nothing) Then Exit For
                        Next
                        ' Used as a set, with each column name stored as both key and value, so
                        ' repeated names are added only once.
                        Dim dictColumnGetWS As New Dictionary(Of String, String)
                        If Not (f Is Nothing) Then
                            For Each k In oPages.ActivePage._DictColumnGetWS(f.Symbol)
                                If Not (dictColumnGetWS.ContainsKey(k)) Then
                                    dictColumnGetWS.Add(k, k)
                                End If
                            Next
                        End If
                        If Not (f3 Is Nothing) Then
                            For Each k In oPages.ActivePage._DictColumnGetWS(f3.Symbol)
                                If Not (dictColumnGetWS.ContainsKey(k)) Then
                                    dictColumnGetWS.Add(k, k)
                                End If
                            Next
                        End If
                        ' Applies the template columns to every non-empty symbol, so each symbol
                        ' receives SetDictColumnGetWs calls for the same column set.
                        If dictColumnGetWS.Count > 0 Then
                            For Each v As clsSymbol In oPages.ActivePage.Symbols.Values
                                If v.Symbol <> "" Then
                                    For Each j In dictColumnGetWS.Values
                                        oPages.ActivePage.SetDictColumnGetWs(j, v.Symbol)
                                    Next
                                End If
                            Next
                        End If

                    Else
                        ' Single-symbol case: the same steps run, but only argSymbol is updated.
                        ' For example, if the first page symbol holds P and Q, SetDictColumnGetWs
                        ' is called for both P and Q on argSymbol.
                        For i As Integer = 0 To UBound(arrColumnList)
                            If argSymbol.Symbol <> "" Then
                                oPages.ActivePage.SetDictColumnGetWs(GetValueEnum(arrColumnList(i)), argSymbol.Symbol)
                            End If
                        Next
                        Dim f As clsSymbol = Nothing, f3 As clsSymbol = Nothing
                        For Each v As clsSymbol In oPages.ActivePage.Symbols.Values
                            If v.Symbol <> "" Then
                                If f Is Nothing Then
                                    f = v
                                End If
                            End If
                            If Not (f Is Nothing) AndAlso Not (f3 Is Nothing) Then Exit For
                        Next
                        Dim dictColumnGetWS As New Dictionary(Of String, String)
                        If Not (f Is Nothing) Then
                            For Each k In oPages.ActivePage._DictColumnGetWS(f.Symbol)
                                If Not (dictColumnGetWS.ContainsKey(k)) Then
                                    dictColumnGetWS.Add(k, k)
                                End If
                            Next
                        End If
                        If Not (f3 Is Nothing) Then
                            For Each k In oPages.ActivePage._DictColumnGetWS(f3.Symbol)
                                If Not (dictColumnGetWS.ContainsKey(k)) Then
                                    dictColumnGetWS.Add(k, k)
                                End If
                            Next
                        End If
                        If dictColumnGetWS.Count > 0 Then
                            If argSymbol.Symbol <> "" Then
                                For Each j In dictColumnGetWS.Values
                                    oPages.ActivePage.SetDictColumnGetWs(j, argSymbol.Symbol)
                                Next
                            End If
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Creates a new BackgroundWorker on each call and wires it to the shared DoWork and completion
    ''' routines. oSymbol is passed as the argument, and Nothing means the whole page. The method
    ''' returns immediately, and the body later runs on the UI thread through Invoke.
    ''' </summary>
    Private Sub ReCheckDictColumnGetWS(Optional oSymbol As clsSymbol = Nothing)
        Try
            Dim worker As System.ComponentModel.BackgroundWorker = Nothing
            worker = New System.ComponentModel.BackgroundWorker()

            AddHandler worker.DoWork, AddressOf bgReCheckDictColumn_DoWork
            AddHandler worker.RunWorkerCompleted, AddressOf bgReCheckDictColumn_RunWorkerCompleted

            worker.RunWorkerAsync(oSymbol)
        Catch ex As Exception
            DetectErrorMsg(MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

End Class
