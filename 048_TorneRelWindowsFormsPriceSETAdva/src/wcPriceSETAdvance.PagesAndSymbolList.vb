' Keeps the per-page symbol lists of the price grid control. It turns settings strings into the
' POPC and ATO/ATC lookup dictionaries, builds and switches pages of clsSymbol rows, and loads a
' symbol list into the active page. oPages holds the page list, the active page and the active
' symbol, and these methods read and replace those shared values, so the active page must be set
' before row-level work runs. Loading a list resizes the page, clears old keys, redraws rows,
' writes symbol names into column 1 and pre-registers keys before sending an asynchronous request.
' Each method catches its own errors and reports them through SendErrorMsg instead of throwing.
Imports System.Drawing
Imports System.Timers
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter
Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Builds the symbol-to-market lookup from entries split by "|", each shaped
    ''' "sym1,sym2;market". For example, "PTT,SCB;SET|ABC;mai" gives PTT→SET, SCB→SET and ABC→MAI.
    ''' The first market seen for a symbol wins. An entry with no ";" throws on index 1, and the
    ''' error is reported, so entries after it are not loaded.
    ''' </summary>
    Public Sub InitialWordingPOPC(ByVal strRet As String)
        Dim strVal() As String
        Dim strValTemp() As String
        Dim strMarketName As String
        Dim strSymbol As String
        Dim i As Integer, j As Integer
        Try
            ' The dictionary is emptied before the input is checked, so an empty input leaves no
            ' POPC mapping at all.
            dictDisplayPOPC.Clear()
            If strRet = "" Then Exit Sub
            strVal = Split(strRet, "|")
            For i = 0 To UBound(strVal)
                If strVal(i).Trim = "" Then Continue For
                strValTemp = Split(strVal(i), ";")
                strMarketName = strValTemp(1).Trim.ToUpper
                strValTemp = Split(strValTemp(0), ",")
                For j = 0 To UBound(strValTemp)
                    If strValTemp(j).Trim = "" Then Continue For
                    strSymbol = strValTemp(j).Trim.ToUpper
                    If dictDisplayPOPC.ContainsKey(strSymbol) = False Then
                        dictDisplayPOPC.Add(strSymbol, strMarketName)
                    End If
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialWordingPOPC ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the ATO/ATC display table from "|" entries shaped "status;wording;bgflag;clearflag".
    ''' For example, "ATO;PRE-OPEN;1;0" gives DisplayBgColor=True and ClearPOPC=False. Each flag
    ''' counts only when its field exists and equals "1". A repeated status keeps its first entry.
    ''' An entry with fewer than two fields throws, and the error is reported.
    ''' </summary>
    Public Sub InitialDisplayATOATC(ByVal strRet As String)
        Dim strVal() As String
        Dim strValTemp() As String
        Dim ClsTI As clsTimeItem
        Try
            dictDisplayATOATC.Clear()
            If strRet = "" Then Exit Sub
            strVal = Split(strRet, "|")
            For i As Integer = 0 To strVal.Length - 1
                If strVal(i).Trim = "" Then Continue For
                strValTemp = Split(strVal(i), ";")
                ClsTI = New clsTimeItem()
                ClsTI.MarketStatus = strValTemp(0).Trim.ToUpper
                ClsTI.Wording = strValTemp(1).Trim.ToUpper
                ClsTI.ClearPOPC = False

                If strValTemp.Length >= 4 AndAlso strValTemp(3) <> "" _
                AndAlso strValTemp(3).Trim.ToUpper = "1" Then
                    ClsTI.ClearPOPC = True
                End If
                ClsTI.DisplayBgColor = False
                If strValTemp.Length >= 3 AndAlso strValTemp(2) <> "" _
                AndAlso strValTemp(2).Trim.ToUpper = "1" Then
                    ClsTI.DisplayBgColor = True
                End If
                If dictDisplayATOATC.ContainsKey(ClsTI.MarketStatus) = False Then
                    dictDisplayATOATC.Add(ClsTI.MarketStatus, ClsTI)
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialDisplayATOATC ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the autocomplete box, lets ClearList reset the rows from RowDefault, then rebuilds the
    ''' grid rows and repaints. The order matters: rows are redrawn only after the list has changed.
    ''' </summary>
    Public Sub ClearListOfSymbol(ByVal RowDefault As Integer)
        Try
            VisibleComboBox()
            ClearList(RowDefault)
            EditRowForSector()
            PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearListOfSymbol ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Empties one grid row and detaches its symbol from the active page's symbol, secnum and
    ''' column-request lookups. It then puts a fresh clsSymbol at the same row, so the page keeps a
    ''' full set of row keys.
    ''' </summary>
    Public Sub ClearGridList(ByVal Row As Integer)
        Try
            If oPages.ActivePage Is Nothing OrElse oPages.ActiveSymbol Is Nothing OrElse oPages.ActiveSymbol.Symbol Is Nothing Then Exit Sub
            ' Grid columns are 1-based here, so every cell from 1 to Cols is blanked.
            For i As Integer = 1 To oGridList.Cols
                RefreshTextMatrix(Row, i, "")
            Next
            oPages.ActivePage.KeySymbol.Remove(oPages.ActiveSymbol.Symbol)
            oPages.ActivePage.KeySecnum.Remove(oPages.ActiveSymbol.Secnum)
            If oPages.ActiveSymbol.Symbol <> "" Then
                If oPages.ActivePage._DictColumnGetWS.ContainsKey(oPages.ActiveSymbol.Symbol) = True Then
                    oPages.ActivePage._DictColumnGetWS.Remove(oPages.ActiveSymbol.Symbol)
                End If
            End If
            ' The new object becomes both the active symbol and the page's entry for Row. Later
            ' edits through either reference reach the same row.
            oPages.ActiveSymbol = New clsSymbol
            oPages.ActiveSymbol.Row = Row
            oPages.ActivePage.Symbols(Row) = oPages.ActiveSymbol

            ' Background colour is reset only for columns 32 and 86. Other cells keep whatever
            ' background they had.
            RefreshBgColor(Row, 32, BgColor)
            RefreshBgColor(Row, 86, BgColor)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearGridList ", ex.Message)
        Finally
            ' Finally also runs after the early Exit Sub, so ItemChange fires even when nothing
            ' was cleared, as long as an active symbol exists. The row is passed zero-based.
            If oPages.ActiveSymbol IsNot Nothing Then RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 1)
        End Try
    End Sub
    ''' <summary>
    ''' Switches to another page and redraws it. It either repaints the symbols from the data they
    ''' already hold or, when ChkValueGetWs reports true for any visible column, rebuilds the list
    ''' from m_SymbolList and fetches it again through the web service.
    ''' </summary>
    Public Sub SetPageIndex(ByVal Page As Integer)
        Dim strColumn As String = ""
        Dim bCheckValue As Boolean = False
        Dim i As Integer
        m_AppServerLoadingValue = 0

        RaiseEvent GetDateTimeServer()
        Try
            VisibleComboBox()
            oPages.ActivePage = oPages.ListOfSymbols(Page)
            EditRowForSector()
            ' The column check runs only when the page has registered symbols. An empty page
            ' always takes the repaint path below.
            If oPages.ActivePage.KeySymbol.Count > 0 Then
                'Check false value
                For Each column As clsColumn In oGridList.Columns
                    strColumn = GetValueEnum(column.Name)
                    If column.Visible = True Then
                        If ChkValueGetWs(strColumn) = True Then
                            bCheckValue = True
                        End If
                    End If
                Next
            End If
            If bCheckValue = False Then 'Refresh all value
                ' ActiveSymbol is moved to each symbol in turn before RefreshTextData. After the
                ' loop it points at the last symbol enumerated, not at the row the user had
                ' selected.
                For Each s As clsSymbol In oPages.ActivePage.Symbols.Values()
                    ' Only rows that already show text in column 1 are blanked first. Empty rows
                    ' are left alone.
                    If oGridList.TextMatrix(s.Row, 1) <> "" Then
                        For i = 0 To oGridList.Columns.Count - 1
                            RefreshTextMatrix(s.Row, i + 1, "")
                        Next
                    End If
                    oPages.ActiveSymbol = s
                    If s.Symbol <> "" Then
                        s.RefreshTextData(Me)
                    End If
                Next
            Else
                InitialNewSymbolList()
                PrompShowSymbol(m_SymbolList)
                GetOptimizeWebService(m_SymbolList)
            End If
            ' POPC wording, volume styling and ranking order are applied after the cells are
            ' filled, so they work on the new page's values.
            SetDisplayPOPC()
            SetPOPOVolumeBgStyle(Nothing)
            If ControlType = enumControlType.SmartRanking Then SortCurrentColumn()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetPageIndex ", ex.Message)
        Finally
            ' Repainting waits for bLoaded, so calls made during start-up change data without
            ' drawing.
            If bLoaded = True Then PictureBox1.Refresh()
        End Try
    End Sub
    ''' <summary>
    ''' Only changes the active page. It does not redraw the grid or refresh data; an index out of
    ''' range is caught and reported.
    ''' </summary>
    Public Sub ChangePageIndex(ByVal Page As Integer)
        Try
            VisibleComboBox()
            oPages.ActivePage = oPages.ListOfSymbols(Page)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ChangePageIndex ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Has no As clause, so the column's Visible flag comes back as an Object.
    ''' </summary>
    Private Function ChkColumnVisible(ByVal Name As String)
        Return oGridList.GetColumnByName(Name).Visible
    End Function


    'Create a number of set from Symbology
    Public Sub InnitialPages(ByVal Page As Integer, ByVal Row As Integer)
        Try
            oPages.ListOfSymbols.Clear()
            Dim intPage As Integer = 0
            Dim intRow As Integer = 0
            For intPage = 1 To Page
                Dim sc As New clsListOfSymbols
                For intRow = 1 To Row
                    Dim s As New clsSymbol
                    s.Row = intRow
                    sc.Symbols.Add(intRow, s)
                Next
                oPages.ListOfSymbols.Add(sc)
            Next
            oPages.ActivePage = oPages.ListOfSymbols(0)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InnitialPages ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one page of Row empty symbols to the end of the list without clearing the others or
    ''' changing the active page.
    ''' </summary>
    Public Sub InnitialPagesSector(ByVal Row As Integer)
        Try

            Dim sc As New clsListOfSymbols
            For intRow As Integer = 1 To Row
                Dim s As New clsSymbol
                s.Row = intRow
                sc.Symbols.Add(intRow, s)
            Next
            oPages.ListOfSymbols.Add(sc)

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InnitialPages ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the page list, but oPages.ActivePage still points at its old page until another page
    ''' is selected.
    ''' </summary>
    Public Sub ClearoPagesList()
        Try
            oPages.ListOfSymbols.Clear()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearoPagesList ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same switch as ChangePageIndex, but the autocomplete box stays as it is.
    ''' </summary>
    Public Sub SetActivePage(ByVal curIdxPage As Integer)
        Try
            oPages.ActivePage = oPages.ListOfSymbols(curIdxPage)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetActivePage ", ex.Message)
        End Try
    End Sub

    Private Sub VisibleComboBox()
        Try
            If ComboBox_Autocomplete IsNot Nothing Then
                If ComboBox_Autocomplete.Visible = True Then
                    ComboBox_Autocomplete.Visible = False
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub VisibleComboBox ", ex.Message)
        End Try
    End Sub
    Private Sub ShowComboBoxAutoComplete()
        Try

            If ComboBox_Autocomplete IsNot Nothing Then
                If ComboBox_Autocomplete.Visible = False Then
                    ComboBox_Autocomplete.Visible = True
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ShowComboBox ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Acts on a symbol dropped onto a row, and only while bGetWs is set. The drop target becomes
    ''' the active symbol. A symbol not found by CheckInAutoComplete goes to CheckStepAgian. A known
    ''' symbol that CheckSymbolInPrice does not find is fetched with GetWebService.
    ''' </summary>
    Private Sub GetWsFromDragSymbol(ByVal Row As Integer)
        Try
            If bGetWs Then
                If Row > 0 AndAlso strDragSymbol <> "" Then
                    oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(Row)
                    oPages.ActiveSymbol.Row = Row
                End If
                ' Row 0 is not a grid row, so the drop is discarded without any lookup.
                If Row = 0 Then
                    strDragSymbol = ""
                    Exit Sub
                End If

                If strDragSymbol = "" Then
                ElseIf CheckInAutoComplete(strDragSymbol) = False Then
                    CheckStepAgian()
                ElseIf CheckSymbolInPrice(strDragSymbol) = False Then
                    GetWebService(strDragSymbol)
                End If
            End If
            ' The pending drag symbol is cleared after each call that does not throw, including
            ' when bGetWs is off, so a stale drop is not replayed.
            strDragSymbol = ""
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetWsFromDragSymbol ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Selects a page by index. When bClear is set, it also empties the grid and draws fresh rows,
    ''' but it does not refill cell data.
    ''' </summary>
    Public Sub SetNewPageIndex(ByVal pIndex As Integer, ByVal bClear As Boolean)
        Try

            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
            If bClear = True Then
                If oGridList.Rows > 0 Then oGridList.RemoveAllItem()
                DrawRow()
                RefreshPictureboxProcess()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetNewPageIndex ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the page at the index. ActivePage is not updated here, and the indexes of later
    ''' pages shift down by one.
    ''' </summary>
    Public Sub RemovePage(ByVal removePIndex As Integer)
        Try

            VisibleComboBox()
            oPages.ListOfSymbols.RemoveAt(removePIndex)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("RemovePage ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid rows for the active page. It skips the work when there is no page or no
    ''' columns are defined, because DrawRow needs both.
    ''' </summary>
    Private Sub EditRowForSector()
        Try
            If oPages.ActivePage Is Nothing OrElse oGridList.Columns.Count = 0 Then Exit Sub
            If oGridList.Rows > 0 Then oGridList.RemoveAllItem()
            DrawRow()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub CreateTableForSector ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sizes the page to the number of ";" parts and clears every symbol it held in those rows.
    ''' Empty parts still count, so "PTT;SCB;" gives three rows.
    ''' </summary>
    Private Sub EditNewList(ByVal strSymbolList As String, ByVal IdxPageSector As Integer)
        Dim peData As Integer = 0
        Dim strSymbol As String
        Dim strSymbols() As String = strSymbolList.Split(";")
        Try
            peData = strSymbols.Length
            oPages.ActivePage = oPages.ListOfSymbols(IdxPageSector)
            ' The VB For bound is evaluated once. A page of 2 rows with 5 parts gets exactly 3 new
            ' rows, keyed 3, 4 and 5, because Count+1 is read after each Add.
            If peData > oPages.ActivePage.Symbols.Count Then
                For i As Integer = 1 To peData - oPages.ActivePage.Symbols.Count
                    Dim s As New clsSymbol
                    s.Row = oPages.ActivePage.Symbols.Count + 1
                    oPages.ActivePage.Symbols.Add(s.Row, s)
                Next
            ElseIf peData < oPages.ActivePage.Symbols.Count Then
                VisibleComboBox()
                RemoveList(peData)
                EditRowForSector()
                If bLoaded = True Then PictureBox1.Refresh()
            End If
            ' Each row is cleared by the symbol the page itself holds there (the grid may still
            ' show another page), and the loop stops at the last grid row.
            For j As Integer = 0 To UBound(strSymbols)
                strSymbol = oPages.ActivePage.Symbols(j + 1).Symbol
                If strSymbol <> "" Then
                    oPages.ActivePage.KeySymbol.Remove(strSymbol)
                    oPages.ActivePage.KeySecnum.Remove(oPages.ActivePage.Symbols(j + 1).Secnum)
                    oPages.ActivePage.Symbols(j + 1) = New clsSymbol
                    oPages.ActivePage.Symbols(j + 1).Row = j + 1
                    oPages.ActivePage.DictColumnGetWS.Remove(strSymbol)
                End If
                If j + 1 = oGridList.Rows Then Exit For
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub EditNewList ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes each permitted symbol into the row matching its position in the list. Empty parts
    ''' still use a row, so "PTT;;SCB" fills rows 1 and 3. A symbol passes if it is a SET symbol and
    ''' SET permission is granted, or a TFEX symbol and TFEX permission is granted; VB's And binds
    ''' tighter than OrElse. Rows that fail the check keep their previous contents.
    ''' </summary>
    Private Sub PrompShowSymbol(ByVal strSymbolList As String)
        Dim strListSymbol As String()
        Try
            strListSymbol = strSymbolList.Split(";")
            'Grid Price
            For i As Integer = 0 To UBound(strListSymbol)
                If strListSymbol(i) <> "" Then
                    If mdlFunctions.arrIsSETSymbols.Contains(strListSymbol(i)) And IsPermissionSET = True OrElse mdlFunctions.arrIsTFEXSymbols.Contains(strListSymbol(i)) And IsPermissionTFEX = True Then
                        oPages.ActivePage.FindIndexOf(i + 1).Symbol = strListSymbol(i)
                        oGridList.TextMatrix(i + 1, 1) = strListSymbol(i)
                        oGridList.ForeColorMatrix(i + 1, 1) = m_NoChgColor
                    End If
                End If
            Next
            If bLoaded = True Then PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PrompShowSymbol ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the list for page nPageIndex. It shows the symbol names and registers their keys
    ''' first, then requests values with the "#092_C" call. The request is "symbols|columns|True",
    ''' encoded with KeyAuth. bGetWs is set to false so that dropped symbols are not fetched on
    ''' their own during the load.
    ''' </summary>
    Private Sub GetLoadSymbolList(ByVal strSymbolList As String)
        Dim strInput As String = ""
        Try
            bGetWs = False

            oGridList.SetDefaultScrollBar()
            oGridList.UnSorted()

            VisibleComboBox()
            RaiseEvent StartGetWs("", "SET")
            oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
            PrompShowSymbol(strSymbolList)
            PrepairWhenLoadWsFail(strSymbolList)
            If ControlType = enumControlType.SmartRanking Then SortCurrentColumn()
            strInput = InitialSymbolList(strSymbolList) + "|" + InitialColumnLoad() + "|" + CStr(True)
            strInput = mdlFunctions.EncodeBlockSpecialChar(strInput, KeyAuth)
            load_ws.ReturnValueAsync(m_KeyAuth, "#092_C", strInput)
            ' EnableLoading is raised only when everything above succeeded, unlike LoadSymbolList,
            ' which raises it in Finally.
            RaiseEvent EnableLoading()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetLoadSymbolList ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Registers each symbol in KeySymbol with its 1-based position before any reply arrives.
    ''' Spaces are removed first, so "PTT; SCB" gives PTT→1 and SCB→2. Positions match the rows used
    ''' by PrompShowSymbol, including symbols it skipped for permission.
    ''' </summary>
    Private Sub PrepairWhenLoadWsFail(ByVal strSymbol As String)
        Dim arrSymbol() As String = Nothing
        Try

            strSymbol = strSymbol.Replace(" ", "").Trim
            ' A list made only of separators registers nothing.
            If strSymbol.Replace(";", "") = "" Then Exit Sub
            arrSymbol = Split(strSymbol, ";", -1, CompareMethod.Text)
            For i As Integer = 0 To UBound(arrSymbol)
                If arrSymbol(i) = "" Then Continue For
                ' A symbol listed twice keeps its first position.
                If oPages.ActivePage.KeySymbol.ContainsKey(arrSymbol(i)) = True Then Continue For
                oPages.ActivePage.KeySymbol.Add(arrSymbol(i), i + 1)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub PrepairWhenLoadWsFail ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Loads a new list into page pIndex in a fixed order. EditNewList resizes the page and clears
    ''' old keys, then the rows are redrawn and names written. Next come POPC and volume styles, key
    ''' pre-registration, and the ranking sort. Last, the asynchronous request is sent.
    ''' </summary>
    Public Sub LoadSymbolList(ByVal strSymbolList As String, ByVal pIndex As Integer)
        Dim strInput As String = ""
        Try

            RaiseEvent GetDateTimeServer()
            nPageIndex = pIndex
            bGetWs = False
            VisibleComboBox()

            oGridList.SetDefaultScrollBar()

            ' Sorting is undone first so that rows written by position are not reordered under the
            ' list.
            If oGridList.CurrentColumnSort IsNot Nothing Then oGridList.UnSorted()

            EditNewList(strSymbolList, pIndex)
            EditRowForSector()

            PrompShowSymbol(strSymbolList)
            SetDisplayPOPC()
            SetPOPOVolumeBgStyle(Nothing)
            PrepairWhenLoadWsFail(strSymbolList)
            If ControlType = enumControlType.SmartRanking Then SortCurrentColumn()
            RaiseEvent StartGetWs("", "SET")
            strInput = InitialSymbolList(strSymbolList) + "|" + InitialColumnLoad() + "|" + CStr(True)
            strInput = mdlFunctions.EncodeBlockSpecialChar(strInput, KeyAuth)
            load_ws.ReturnValueAsync(m_KeyAuth, "#092_C", strInput)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadSymbolList ", ex.Message)
        Finally
            RaiseEvent EnableLoading()
            ' m_SymbolList is stored even when loading fails. SetPageIndex later refetches from
            ' it.
            m_SymbolList = strSymbolList
        End Try
        ' This repaint sits outside the Try and waits for bLoaded, so it runs after the Finally
        ' steps.
        If bLoaded = True Then PictureBox1.Refresh()
    End Sub

End Class
