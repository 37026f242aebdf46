' Fills a stock price grid from a compressed web-service reply and applies the grid's colours,
' fonts and autocomplete style. When the reply arrives, every cell is cleared, the text is checked
' for error wording, then decompressed and split into one segment per row; oPages.ActiveSymbol is
' moved to each row before its values are set, calculated and redrawn. A Finally block then always
' raises the completion events, restyles the PO/PC cells, starts a background worker that rebuilds
' the per-symbol column dictionary when the reply passed, sorts for SmartRanking, and sets bGetWs,
' which OnSpacebar needs before it will move the edit box. The colour setters walk grid rows 1 to
' Rows, because row 0 holds the header text that SortCurrentColumn reads.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.Compression
Imports TorneRel.Libraries.Warrant

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl

#Region "Private Event Handler"
    'get ws
    Private Sub load_ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles load_ws.ReturnValueCompleted
        ' strRet ends up holding either the reply text or the message of the exception thrown
        ' while reading it, and isPass stays True unless that text contains "error" or
        ' "exception".
        Dim strRet As String = ""
        Dim isPass As Boolean = True
        Try

            ' Raised before the reply is touched, so listeners hear it on every completion, failed
            ' ones included.
            RaiseEvent GetDateTimeServer()

            Try
                ' Reading Result on async completion arguments throws when the call failed or was
                ' cancelled, so the exception message becomes the text and the error check below
                ' then sees it.
                strRet = e.Result
            Catch ex As Exception
                strRet = ex.Message
            End Try

            'ล้างค่าเก่า
            For Each col As clsColumn In oGridList.Columns
                ' Every cell of every column is blanked first, so rows that get no data in this
                ' reply do not keep values from the previous load.
                For Each itemText As clsItem In col.Items
                    itemText.Text = ""
                Next
            Next

            bCheckIsSelectOpenSymbol = False
            If strRet <> "" Then
                ' The comparison ignores case, so a reply such as "Server Error" sets isPass to
                ' False.
                If (InStr(strRet.ToLower, "error", CompareMethod.Text) > 0) OrElse (InStr(strRet.ToLower, "exception", CompareMethod.Text) > 0) Then
                    isPass = False
                End If
            End If

            ' Listeners get the pass or fail outcome before any parsing starts.
            RaiseEvent SetLoadPageStatus(isPass)

            If strRet <> "" Then
                If strRet IsNot Nothing Then
                    ' Only the word "exception" stops parsing here, so a reply that contains
                    ' "error" but not "exception" is still decompressed and parsed even though
                    ' isPass is False.
                    If InStr(strRet.ToLower, "exception", CompareMethod.Text) <= 0 Then
                        ' The reply is decompressed with KeyAuth, and only the result of that is
                        ' split below.
                        strRet = mdlFunctions.UnCompressData(strRet, KeyAuth)

                        Dim retList() As String = Nothing
                        Dim retDetail() As String = Nothing
                        Dim retData() As String = Nothing

                        ' Rows are separated by "|", fields within a row by "#", and each field is
                        ' "name;value". For example "A;1#B;2||C;3" gives row 0 with two fields, an
                        ' empty row 1, and row 2 with one field.
                        retList = strRet.Split("|"c)
                        Dim i As Integer
                        ' Segment index 0 belongs to grid row 1, because FindIndexOf is given
                        ' index + 1.
                        For index As Integer = 0 To UBound(retList)

                            'set active row
                            oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(index + 1)

                            If retList(index) <> "" Then
                                'จัดการกับหุ้นข้างใน
                                retDetail = retList(index).Split("#"c)
                                For i = 0 To UBound(retDetail)
                                    If retDetail(i) <> "" Then
                                        ' The value is read from retData(1) without a length
                                        ' check, so a field without ";" throws, the outer Catch
                                        ' reports it, and the remaining rows are not parsed.
                                        retData = retDetail(i).Split(";"c)
                                        If retData(0) <> "" Then
                                            'set value
                                            SetValueToList(retData(0), retData(1))
                                        End If
                                    End If
                                Next

                                'Calculate value
                                oPages.ActiveSymbol.CalPriceAdvance(Me)

                                're-assign value
                                oPages.ActiveSymbol.RefreshTextData(Me)

                                ' The balance column is set only after the values have been
                                ' calculated and redrawn for this symbol.
                                oPages.ActivePage.SetBalanceColumn(oPages.ActiveSymbol)
                            Else
                                ' An empty segment blanks that row's cells in every column,
                                ' addressing Items by the zero-based segment index.
                                For index_retData2 As Integer = 0 To oGridList.Columns.Count - 1
                                    oGridList.Columns(index_retData2).Items(index).Text = ""
                                Next
                            End If


                        Next
                        ' The segment count is passed on, counting empty segments: "a|b|" gives 3.
                        oPages.ActivePage.SetBalanceSymbol(retList.Length, oPages.ActivePage)
                    End If

                End If

            End If

        Catch ex As Exception
            ' The error is reported and the steps in Finally still run.
            RaiseEvent SendErrorMsg("Sub load_ws_ReturnValueCompleted ", ex.Message)
        Finally
            ' These steps run whether the reply passed, failed or threw. The column re-check runs
            ' only when isPass is True, and sorting runs only for SmartRanking.
            RaiseEvent LoadComplete("", "SET")

            SetDisplayPOPC()
            SetPOPOVolumeBgStyle(Nothing)
            If isPass Then ReCheckDictColumnGetWS()
            RaiseEvent Disableloading()

            If ControlType = enumControlType.SmartRanking Then
                SortCurrentColumn()
            End If

            ' Setting bGetWs last means OnSpacebar stays inert until the first reply has been
            ' fully handled.
            bGetWs = True
            RefreshPictureboxProcess()
        End Try
    End Sub

    ''' <summary>
    ''' Re-applies the saved sort. CurrentSortType 1 means ascending and any other value means
    ''' descending. All PO/PC name variants are mapped to the header text in row 0 of column 32, and
    ''' all volume variants to column 86, so GetColumnByName finds the column whatever its header
    ''' currently reads. If no column matches, the grid is unsorted instead.
    ''' </summary>
    Private Sub SortCurrentColumn()
        If CurrentSortColumn <> "" Then
            If CurrentSortType = 1 Then
                oGridList.TypeSorting = StockGridList.TypeSort.ASC
            Else
                oGridList.TypeSorting = StockGridList.TypeSort.DSC
            End If

            Dim sSortColumnName As String = ""
            sSortColumnName = GetNameColumnByEnum(CurrentSortColumn)
            If sSortColumnName = "PO" OrElse sSortColumnName = "PC" OrElse sSortColumnName = strPO_PC Then
                sSortColumnName = oGridList.TextMatrix(0, 32) '"PO"
            End If
            If sSortColumnName = "POVol" OrElse sSortColumnName = "PCVol" OrElse sSortColumnName = strPO_PC_Volume OrElse sSortColumnName = "POVolume" OrElse sSortColumnName = "PCVolume" Then
                sSortColumnName = oGridList.TextMatrix(0, 86) ' strPO_PC_Volume 
            End If

            oGridList.CurrentColumnSort = oGridList.GetColumnByName(sSortColumnName)
            If oGridList.CurrentColumnSort IsNot Nothing Then
                oGridList.SortProcess(oGridList.CurrentColumnSort)
            Else
                oGridList.UnSorted()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each worker is created per call, so it is disposed here once it finishes.
    ''' </summary>
    Private Sub bgReCheckDictColumn_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Try
            Dim bWorker As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
            bWorker.Dispose()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub bgReCheckDictColumn_RunWorkerCompleted ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. With no symbol argument it registers the columns for every
    ''' non-empty symbol on the active page, otherwise only for the given symbol. After that it
    ''' takes the first SetMai symbol and the first Tfex symbol, merges the columns registered for
    ''' both, and registers that union too. Errors are reported rather than thrown back to the
    ''' worker.
    ''' </summary>
    Private Sub bgReCheckDictColumn_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim oSymbol As clsSymbol = CType(e.Argument, clsSymbol)
            If oPages IsNot Nothing Then
                If oPages.ActivePage IsNot Nothing Then
                    'เอาเฉพาะค่าใน columnlist , sorting อยู่ใน columnlist
                    Dim strColList() As String = Nothing
                    If ColumnList <> "" Then
                        ' A limit of -1 keeps every part, including empty ones: "A;B;" yields
                        ' three entries, the last one "".
                        strColList = Split(ColumnList, ";", -1, CompareMethod.Text)
                    Else
                        strColList = Split(ColumnListDefault, ";", -1, CompareMethod.Text)
                    End If

                    If strColList IsNot Nothing Then
                        If oSymbol Is Nothing Then
                            ' Each listed column is registered for each symbol that has a name,
                            ' and empty rows are skipped.
                            For Each oSymbIndex As clsSymbol In oPages.ActivePage.Symbols.Values
                                If oSymbIndex.Symbol <> "" Then
                                    For Icol = 0 To UBound(strColList)
                                        oPages.ActivePage.SetDictColumnGetWs(GetValueEnum(strColList(Icol)), oSymbIndex.Symbol)
                                    Next
                                End If
                            Next

                            Dim oSetSymbol As clsSymbol = Nothing
                            Dim oTfexSymbol As clsSymbol = Nothing
                            ' The loop stops as soon as one symbol of each type has been found, so
                            ' only the first of each type is used.
                            For Each oSymbIndex As clsSymbol In oPages.ActivePage.Symbols.Values
                                If oSymbIndex.Symbol <> "" AndAlso oSymbIndex.SymbolType = enumSymbolType.SetMai AndAlso oSetSymbol Is Nothing Then
                                    oSetSymbol = oSymbIndex
                                ElseIf oSymbIndex.Symbol <> "" AndAlso oSymbIndex.SymbolType = enumSymbolType.Tfex AndAlso oTfexSymbol Is Nothing Then
                                    oTfexSymbol = oSymbIndex
                                End If
                                If oSetSymbol IsNot Nothing AndAlso oTfexSymbol IsNot Nothing Then
                                    Exit For
                                End If
                            Next
                            ' Used as a set, with key and value equal, so a column held by both
                            ' symbols is added once.
                            Dim dictColumnGetWs As New Dictionary(Of String, String)

                            If oSetSymbol IsNot Nothing Then
                                For Each strCol As String In oPages.ActivePage._DictColumnGetWS(oSetSymbol.Symbol)
                                    If Not dictColumnGetWs.ContainsKey(strCol) Then dictColumnGetWs.Add(strCol, strCol)
                                Next
                            End If

                            If oTfexSymbol IsNot Nothing Then
                                For Each strCol As String In oPages.ActivePage._DictColumnGetWS(oTfexSymbol.Symbol)
                                    If Not dictColumnGetWs.ContainsKey(strCol) Then dictColumnGetWs.Add(strCol, strCol)
                                Next
                            End If

                            ' Every named symbol also gets the union of columns from the SetMai
                            ' and Tfex samples, so both kinds of symbol share one column set.
                            If dictColumnGetWs.Count > 0 Then
                                For Each oSymbIndex As clsSymbol In oPages.ActivePage.Symbols.Values
                                    If oSymbIndex.Symbol <> "" Then
                                        For Each strCol As String In dictColumnGetWs.Values
                                            oPages.ActivePage.SetDictColumnGetWs(strCol, oSymbIndex.Symbol)
                                        Next
                                    End If
                                Next
                            End If

                        Else
                            ' Only the passed symbol is registered, and only when it has a name.
                            For Icol = 0 To UBound(strColList)
                                If oSymbol.Symbol <> "" Then
                                    oPages.ActivePage.SetDictColumnGetWs(GetValueEnum(strColList(Icol)), oSymbol.Symbol)
                                End If
                            Next


                            Dim oSetSymbol As clsSymbol = Nothing
                            Dim oTfexSymbol As clsSymbol = Nothing
                            For Each oSymbIndex As clsSymbol In oPages.ActivePage.Symbols.Values
                                If oSymbIndex.Symbol <> "" AndAlso oSymbIndex.SymbolType = enumSymbolType.SetMai AndAlso oSetSymbol Is Nothing Then
                                    oSetSymbol = oSymbIndex
                                ElseIf oSymbIndex.Symbol <> "" AndAlso oSymbIndex.SymbolType = enumSymbolType.Tfex AndAlso oTfexSymbol Is Nothing Then
                                    oTfexSymbol = oSymbIndex
                                End If
                                If oSetSymbol IsNot Nothing AndAlso oTfexSymbol IsNot Nothing Then
                                    Exit For
                                End If
                            Next
                            Dim dictColumnGetWs As New Dictionary(Of String, String)

                            If oSetSymbol IsNot Nothing Then
                                For Each strCol As String In oPages.ActivePage._DictColumnGetWS(oSetSymbol.Symbol)
                                    If Not dictColumnGetWs.ContainsKey(strCol) Then dictColumnGetWs.Add(strCol, strCol)
                                Next
                            End If

                            If oTfexSymbol IsNot Nothing Then
                                For Each strCol As String In oPages.ActivePage._DictColumnGetWS(oTfexSymbol.Symbol)
                                    If Not dictColumnGetWs.ContainsKey(strCol) Then dictColumnGetWs.Add(strCol, strCol)
                                Next
                            End If

                            ' The merged columns are added only to the passed symbol, not to the
                            ' rest of the page.
                            If dictColumnGetWs.Count > 0 AndAlso oSymbol.Symbol <> "" Then
                                For Each strCol As String In dictColumnGetWs.Values
                                    oPages.ActivePage.SetDictColumnGetWs(strCol, oSymbol.Symbol)
                                Next
                            End If
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub bgReCheckDictColumn_DoWork ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each call builds a new BackgroundWorker and wires both handlers to it, so the re-check runs
    ''' without blocking the UI thread. Passing Nothing re-checks the whole active page.
    ''' </summary>
    Private Sub ReCheckDictColumnGetWS(Optional oSymbol As clsSymbol = Nothing)
        Try
            Dim bgReCheck As New System.ComponentModel.BackgroundWorker()
            AddHandler bgReCheck.DoWork, AddressOf bgReCheckDictColumn_DoWork
            AddHandler bgReCheck.RunWorkerCompleted, AddressOf bgReCheckDictColumn_RunWorkerCompleted
            bgReCheck.RunWorkerAsync(oSymbol)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ReCheckDictColumnGetWS ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a page of nRow empty symbols keyed 1 to nRow, with Row equal to the key so that
    ''' FindIndexOf(n) maps to grid row n, and appends it to oPages. An nRow of 0 adds an empty
    ''' page.
    ''' </summary>
    Public Sub AddPage(ByVal nRow As Int32)
        Dim oListOfSymbol As clsListOfSymbols
        Try
            VisibleComboBox()
            oListOfSymbol = New clsListOfSymbols()

            For i As Integer = 1 To nRow
                Dim s As New clsSymbol
                s.Row = i
                oListOfSymbol.Symbols.Add(i, s)
            Next
            oPages.ListOfSymbols.Add(oListOfSymbol)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub AddPage ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only symbols on the active page are redrawn, found by comparing list positions, and only
    ''' those whose symbol cell in column 1 has text.
    ''' </summary>
    Private Sub SetDisplayVolume()
        Try
            For Each ol As clsListOfSymbols In oPages.ListOfSymbols
                For Each o As clsSymbol In ol.Symbols.Values
                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(ol) Then
                        If oGridList.TextMatrix(o.Row, 1) <> "" Then
                            o.RefreshTextData(Me)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayVolume ", ex.Message)
        Finally
            ' The picture box is repainted only after loading has finished.
            If bLoaded Then PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Autocomplete on gives an editable drop-down with suggestions. Off gives a plain text box
    ''' with no suggestions.
    ''' </summary>
    Private Sub initialAutoComplete()
        Try
            If m_AutoComplete Then
                ComboBox_Autocomplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_Autocomplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                ComboBox_Autocomplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_Autocomplete.AutoCompleteMode = AutoCompleteMode.None
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub initialAutoComplete ", ex.Message)
        End Try
    End Sub

    Private Sub SetPrevColor()
        Try
            ' Column 6 takes the backing field m_PrevColor, while columns 90 and 91 take the
            ' PrevColor property.
            For index As Integer = 1 To oGridList.Rows
                RefreshFontColor(index, 6, m_PrevColor)
                RefreshFontColor(index, 90, PrevColor)
                RefreshFontColor(index, 91, PrevColor)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPrevColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetSellColor()
        Try
            For index As Integer = 1 To oGridList.Rows
                ' Columns 16 and 18 share the sell colour, as columns 15 and 17 share the buy
                ' colour below.
                RefreshFontColor(index, 16, m_SellColor)
                RefreshFontColor(index, 18, m_SellColor)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSellColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetBuyColor()
        Try
            For index As Integer = 1 To oGridList.Rows
                RefreshFontColor(index, 15, m_BuyColor)
                RefreshFontColor(index, 17, m_BuyColor)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBuyColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetPremiumColor()
        Try
            For index As Integer = 1 To oGridList.Rows
                RefreshFontColor(index, 33, m_PremiumColor)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPremiumColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetSortHeaderBgColor()
        Try
            ' Only the colour used for the sorted header is set here; no sort is triggered.
            oGridList.SortColor = m_SortHeaderBgColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetSortHeaderBgColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetAvgColor()
        Try
            For index As Integer = 1 To oGridList.Rows
                RefreshFontColor(index, 54, m_AvgColor)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetAvgColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetPoColor()
        Try

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPoColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetFont()
        Try
            ' The edit box font is kept in step with the grid font so it matches the cell it
            ' covers.
            ComboBox_Autocomplete.Font = New Font(m_FontName, m_FontSize)

            oGridList.FontName = m_FontName
            oGridList.FontSize = m_FontSize
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFont ", ex.Message)
        End Try
    End Sub

    Private Sub SetBgColor()
        Try
            oGridList.BackColor = m_BgColor
            Me.BackColor = m_BgColor
            PictureBox1.BackColor = m_BgColor

            For index As Integer = 1 To oGridList.Rows
                ' Column 3 cells get an explicit back colour per row, so they are reset here, and
                ' then the PO/PC volume cells are restyled over the new background.
                oGridList.BackColorMatrix(index, 3) = m_BgColor
            Next
            SetPOPOVolumeBgStyle(Nothing)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetBgColor ", ex.Message)
        End Try
    End Sub

    Private Sub SetGridColor()
        Try
            oGridList.Border = True
            ' Turning on the border is required for the border colour to have any visible effect.
            oGridList.BorderColor = m_GridColor

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetGridColor ", ex.Message)
        Finally
            If bLoaded Then PictureBox1.Refresh()
        End Try
    End Sub

    Public Sub OnEsc()
        VisibleComboBox()
    End Sub

    Public Sub UnSortHeadGrid()
        Try
            If oGridList IsNot Nothing Then
                oGridList.UnSorted()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub UnSortHeadGrid ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the edit box, then, once a reply has loaded, moves the active symbol to the next row
    ''' and places the autocomplete box over that row's symbol cell. The move wraps: with 20 rows,
    ''' row 20 or no active symbol goes back to row 1.
    ''' </summary>
    Public Sub OnSpacebar()
        Try
            VisibleComboBox()
            If bGetWs = False Then Exit Sub

            If oPages.ActiveSymbol Is Nothing OrElse oPages.ActiveSymbol.Row >= oPages.ActivePage.Symbols.Count Then
                oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(1)
            Else
                Dim nRow As Integer = oPages.ActiveSymbol.Row
                oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(nRow + 1)
            End If

            ' A new Font is created only when the name or size differs, so repeated key presses do
            ' not keep replacing it.
            If ComboBox_Autocomplete.Font.OriginalFontName <> m_FontName OrElse ComboBox_Autocomplete.Font.Size <> m_FontSize Then
                Dim oFont As New Font(m_FontName, m_FontSize)

                ComboBox_Autocomplete.Font = oFont
            End If
            ComboBox_Autocomplete.SelectedText = ""

            ' The box takes the text, position and size of column 1 of the active row, so it looks
            ' like an in-place editor for that cell.
            ComboBox_Autocomplete.Text = oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1)
            ComboBox_Autocomplete.Left = oGridList.GetCellLeft(oPages.ActiveSymbol.Row, 1)
            ComboBox_Autocomplete.Top = oGridList.GetCellTop(oPages.ActiveSymbol.Row, 1)
            ComboBox_Autocomplete.Height = oGridList.RowHeight
            ComboBox_Autocomplete.Width = oGridList.ColumnWidth(1)

            ShowComboBoxAutoComplete()
            ComboBox_Autocomplete.Focus()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub OnSpacebar", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Exact match against the custom autocomplete list. Empty text always returns False.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean


        If text <> "" Then
            If ComboBox_Autocomplete.AutoCompleteCustomSource.Contains(text) Then
                Return True
            Else
                Return False
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Rebuilds dictDisplayMP from text shaped like "STATUS;WORDING;resetPO;clearDeals|...". For
    ''' example "O;Open;1;0" stores key "O" with wording "OPEN", ResetPO True and ClearDeals False.
    ''' The first entry for a status wins. The flags are True only when they equal "1". An entry
    ''' without ";" throws on val(1), and the rest are skipped.
    ''' </summary>
    Public Sub InitialDisplayMP(ByVal strRet As String)
        Try
            dictDisplayMP.Clear()
            If strRet <> "" Then
                Dim txt As String() = Split(strRet, "|")
                ' The loop counter is a Byte, so a reply with more than 256 entries overflows, the
                ' Catch reports it, and the dictionary keeps only what was added before that.
                For index As Byte = 0 To txt.Length - 1
                    If txt(index).Trim <> "" Then
                        Dim val As String()
                        val = Split(txt(index), ";")

                        Dim itemT As New clsTimeItem()
                        itemT.MarketStatus = val(0).Trim.ToUpper
                        itemT.Wording = val(1).Trim.ToUpper
                        itemT.ResetPO = False
                        If val.Length >= 3 AndAlso val(2) <> "" AndAlso val(2).ToUpper.Trim = "1" Then itemT.ResetPO = True

                        itemT.ClearDeals = False
                        If val.Length >= 4 AndAlso val(3).Trim <> "" AndAlso val(3).Trim = "1" Then itemT.ClearDeals = True

                        If Not dictDisplayMP.ContainsKey(itemT.MarketStatus) Then
                            dictDisplayMP.Add(itemT.MarketStatus, itemT)
                        End If

                    End If
                Next

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialDisplayMP ", ex.Message)
        End Try
    End Sub

#End Region

End Class
