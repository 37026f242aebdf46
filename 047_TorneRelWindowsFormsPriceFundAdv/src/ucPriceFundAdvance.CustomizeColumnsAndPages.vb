' Handles column customization and page and row bookkeeping for the price grid control.
' ShowCustomize turns the saved column layout into ColumnList, fills the customize dialog through
' SetfrmCustomize and shows it modally. The dialog reports back through SentTextOfListBox, which
' rebuilds ColumnList, reinitialises the columns, rebuilds m_SymbolList and calls
' GetOptimizeWebService to post one asynchronous request for the active page. Pages live in
' oPages.ListOfSymbols, each holding blank or filled symbols keyed by 1-based row, and ActivePage
' is chosen by zero-based index. The bGetWs flag is shared state: ShowCustomize and
' GetWsFromDragSymbol do nothing while a request has cleared it.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebServiceAPI
Imports Newtonsoft.Json
Partial Public Class ucPriceFundAdvance
    Inherits System.Windows.Forms.UserControl

#Region "Customize Column"

    ''' <summary>
    ''' Fills the dialog's three lists from column keys, turning each key into a display name with
    ''' GetNameColumnByEnum. arrUseDefault gets every entry of ColumnListDefault. lBoxSelect and
    ''' arrUseCurrent get the ColumnList entries in their saved order. lBoxAvailable gets the
    ''' remaining arrColNames entries. The Select loop runs before the Available loop, so a column
    ''' already selected never also shows up as available.
    ''' </summary>
    Private Sub SetfrmCustomize()
        Try
            'frmCustomize
            Dim str As String = ""
            Dim bPOPC As Boolean = False
            With FrmCustomize
                .lBoxAvailable.Items.Clear()
                .lBoxSelect.Items.Clear()
                .listAvailable.Clear()
                Dim ArrText As String() = ColumnListDefault.Split(";")
                .arrUseDefault.Clear()
                For i As Integer = 0 To ArrText.Length - 1
                    bPOPC = False
                    ' Each raw key goes through ChkColPO_PC before it is looked up, so the lists
                    ' and the blacklist check both use the returned key, not the raw text.
                    str = ChkColPO_PC(ArrText(i))
                    If str = "PO/CVol" Then
                        bPOPC = True
                    End If
                    If bPOPC Then
                        .arrUseDefault.Add(GetNameColumnByEnum(str))
                    Else
                        .arrUseDefault.Add(GetNameColumnByEnum(str))
                    End If
                Next
                .arrUseCurrent.Clear()
                ArrText = ColumnList.Split(";")
                For i As Integer = 0 To ArrText.Length - 1
                    bPOPC = False
                    str = ChkColPO_PC(ArrText(i))
                    If str = "PO/CVol" Then
                        bPOPC = True
                    End If
                    ' The Contains test on the display name drops repeats, so a ColumnList of
                    ' "A;B;A" lists A only once. Keys in listColumnBacklist are skipped, and they
                    ' are matched by key, not by display name.
                    If Not .lBoxSelect.Items.Contains(GetNameColumnByEnum(str)) And Not listColumnBacklist.Contains(str) Then
                        If bPOPC Then
                            .lBoxSelect.Items.Add(GetNameColumnByEnum(str))
                            .arrUseCurrent.Add(GetNameColumnByEnum(str))
                        Else
                            .lBoxSelect.Items.Add(GetNameColumnByEnum(str))
                            .arrUseCurrent.Add(GetNameColumnByEnum(str))
                        End If
                    End If
                Next
                For i As Integer = 0 To arrColNames.Length - 1
                    bPOPC = False
                    str = ChkColPO_PC(arrColNames(i))
                    If str = "PO/CVol" Then
                        bPOPC = True
                    End If
                    Dim temp As Object = FrmCustomize.lBoxAvailable.Items.Contains(GetNameColumnByEnum(str))
                    Dim temp2 As Object = FrmCustomize.lBoxSelect.Items.Contains(GetNameColumnByEnum(str))
                    Dim temp3 As Object = listColumnBacklist.Contains(str)
                    ' A column is added only if it is absent from both boxes and not blacklisted,
                    ' which keeps Available and Select disjoint.
                    If Not FrmCustomize.lBoxAvailable.Items.Contains(GetNameColumnByEnum(str)) And Not FrmCustomize.lBoxSelect.Items.Contains(GetNameColumnByEnum(str)) And Not listColumnBacklist.Contains(str) Then
                        If bPOPC Then
                            FrmCustomize.lBoxAvailable.Items.Add(GetNameColumnByEnum(str))
                            FrmCustomize.listAvailable.Add(GetNameColumnByEnum(str))
                        Else
                            FrmCustomize.lBoxAvailable.Items.Add(GetNameColumnByEnum(str))
                            FrmCustomize.listAvailable.Add(GetNameColumnByEnum(str))
                        End If
                    End If
                Next
                ' Only the Available box is sorted alphabetically. The Select box keeps ColumnList
                ' order because that order is the column order the user is editing.
                .lBoxAvailable.Sorted = True
            End With
        Catch ex As Exception
            ' Errors are reported with the declaring type and method signature joined by ", ", and
            ' the method then ends quietly without rethrowing.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns at once while bGetWs is False, so the dialog cannot open while a data request sent
    ''' by GetOptimizeWebService is outstanding.
    ''' </summary>
    Public Sub ShowCustomize()
        Try
            If bGetWs = False Then Return
            Dim sbColumnList As New Text.StringBuilder
            VisibleComboBox()
            ' SetSaveColumn holds "#"-separated records, each ";"-separated with the column name
            ' first. For example "X;…#Y;…" becomes the names X and Y, and each is converted to its
            ' enum key.
            Dim arrName As String() = SetSaveColumn.Split("#")
            Dim strName As String = ""
            For j As Integer = 0 To arrName.Length - 1
                Dim arrValue As String() = arrName(j).Split(";")
                strName = arrValue(0)
                ' A saved name equal to strPOPC is looked up as "PO", so both forms map to the
                ' same key.
                If strName = strPOPC Then
                    strName = "PO"
                End If
                sbColumnList.Append(GetNameEnumByColumn(strName))
                sbColumnList.Append(";")
            Next
            ' Drops the trailing ";". Split always returns at least one element, so at least one
            ' ";" has been appended and the builder is never empty here.
            sbColumnList.Remove(sbColumnList.Length - 1, 1)
            ColumnList = sbColumnList.ToString
            ' SetfrmCustomize reads ColumnList, so it has to run after ColumnList is rebuilt from
            ' the saved layout.
            SetfrmCustomize()
            SetDisplayPOPC()
            FrmCustomize.RefMain = Me
            FrmCustomize.CurrentSortColumn = CurrentSortColumn
            If Me.ControlType = enumControlType.PriceAdvance Then
                If FrmCustomize.bResizeForm = False Then
                    FrmCustomize.bResizeForm = True
                End If
            End If
            ' ShowDialog blocks until the dialog closes. The DialogResult then selects the action:
            ' OK runs ClickOK, Cancel runs ClickCancel and Retry runs ClickUseDefault. Any other
            ' result does nothing.
            FrmCustomize.ShowDialog()
            If FrmCustomize.DialogResult = DialogResult.OK Then
                FrmCustomize.ClickOK()
            ElseIf FrmCustomize.DialogResult = DialogResult.Cancel Then
                FrmCustomize.ClickCancel()
            ElseIf FrmCustomize.DialogResult = DialogResult.Retry Then
                FrmCustomize.ClickUseDefault()
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Clears the sort on both the grid and the control, tells the host through SaveSortColumn with
    ''' a Nothing column, asks the grid to go back to unsorted order and repaints.
    ''' </summary>
    Public Sub Unsorted()
        Try

            oGridList.CurrentColumnSort = Nothing
            Me.CurrentSortColumn = Nothing
            RaiseEvent SaveSortColumn(Nothing, oGridList.TypeSorting)
            oGridList.UnSorted()
            PictureBox1.Refresh()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Profile additions and removals from the dialog are passed on to the host unchanged.
    ''' </summary>
    Private Sub FrmCustomize_AddProfile(oProfile As clsProfile) Handles FrmCustomize.AddProfileEvent
        RaiseEvent AddProfileEvent(oProfile)
    End Sub

    Private Sub FrmCustomize_RemoveProfile(oProfile As clsProfile) Handles FrmCustomize.RemoveProfileEvent
        RaiseEvent RemoveProfileEvent(oProfile)
    End Sub
    ''' <summary>
    ''' Reapplies a saved layout and sort, and does nothing until bLoaded is set. SaveColumn uses
    ''' the same "#" and ";" record format as SetSaveColumn, and only the first field of each record
    ''' becomes a key in ColumnList.
    ''' </summary>
    Public Sub LoadFavoritesColumn(strCurSortColumn As String, strSortType As String)
        Try
            If bLoaded = False Then Return
            Dim lsSaveColumn As New List(Of String)
            Dim arrSaveColumn As String()
            Dim arrValueColumn As String()
            ' A limit of -1 means every "#" segment is returned, including empty ones.
            arrSaveColumn = Split(SaveColumn, "#", -1, CompareMethod.Text)
            For j As Integer = 0 To UBound(arrSaveColumn)
                arrValueColumn = Split(arrSaveColumn(j), ";")
                lsSaveColumn.Add(GetNameEnumByColumn(arrValueColumn(0)))
            Next

            ColumnList = String.Join(";", lsSaveColumn.ToArray())
            InitEditColumnCustomize()
            InitialNewSymbolList()
            ' A request is sent only when the list has more than separators. For example ";;"
            ' becomes "" and nothing is sent.
            If m_SymbolList IsNot Nothing AndAlso m_SymbolList.Replace(";", "") <> "" Then
                GetOptimizeWebService(m_SymbolList)
            End If
            Dim curSortColumn As String = strCurSortColumn
            Dim curSortType As String = strSortType
            If curSortColumn = "Unsorted" Then
                oGridList.CurrentColumnSort = Nothing
                Me.CurrentSortColumn = Nothing
            Else
                Me.CurrentSortColumn = curSortColumn
                ' Trim lets " Descending " match as well. Descending becomes 1 and Ascending
                ' becomes 0, and any other text is stored in CurrentSortType unchanged.
                If curSortType.Trim = "Descending" Then
                    curSortType = 1
                ElseIf curSortType.Trim = "Ascending" Then
                    curSortType = 0
                End If
                Me.CurrentSortType = curSortType
            End If
            ' Raised in both branches. The sort type reported comes from the grid's TypeSorting,
            ' not from curSortType.
            RaiseEvent SaveSortColumn(Me.CurrentSortColumn, oGridList.TypeSorting)
            PictureBox1.Refresh()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Receives the dialog's result. With bUseDefault set, ColumnList is restored from
    ''' ColumnListDefault. Otherwise each display name in ListSelect is converted back to its enum
    ''' key in place, which changes the list the dialog passed in, and the keys are joined with ";".
    ''' </summary>
    Private Sub FrmCustomize_SentTextOfListBox(ByVal ListAvailable As List(Of String), ByVal ListSelect As List(Of String), ByVal bUseDefault As Boolean) Handles FrmCustomize.SentTextOfListBox
        Try
            If ListAvailable Is Nothing AndAlso ListSelect Is Nothing AndAlso bUseDefault = False Then Return
            If bUseDefault Then
                ColumnList = ColumnListDefault
                InitEditColumnDefault()
            Else
                For i As Integer = 0 To ListSelect.ToArray.Length - 1

                    ListSelect.Item(i) = GetNameEnumByColumn(ListSelect.Item(i))
                Next
                ColumnList = String.Join(";", ListSelect.ToArray())
                InitEditColumnCustomize()
            End If


            ' When the dialog is loading a symbol group, the symbol list is not rebuilt and no
            ' request is sent from here.
            If FrmCustomize.bActionLoadSymbolGroup = False Then
                InitialNewSymbolList()
                If m_SymbolList IsNot Nothing AndAlso m_SymbolList.Replace(";", "") <> "" Then
                    GetOptimizeWebService(m_SymbolList)
                End If
            End If

            If bLoaded AndAlso FrmCustomize IsNot Nothing Then
                RaiseEvent SaveSortColumn(Me.CurrentSortColumn, oGridList.TypeSorting)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            ' The repaint sits in Finally, so it runs even when an error was reported above.
            Me.PictureBox.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Joins the Symbol of every entry on the active page with ";" in the order Values yields them,
    ''' blank rows included. For example rows "A", "", "B" give "A;;B". On a page with no entries
    ''' Remove(-1, 1) throws, the error is reported and m_SymbolList keeps its previous value.
    ''' </summary>
    Private Sub InitialNewSymbolList()
        Dim sb As New Text.StringBuilder
        Try
            For Each oSymbol As clsSymbol In oPages.ActivePage.Symbols.Values
                sb.Append(oSymbol.Symbol)
                sb.Append(";")
            Next
            sb.Remove(sb.Length - 1, 1)
            m_SymbolList = sb.ToString
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Resets the grid's scroll bar and sort and hides the combo box before asking
    ''' InitialColumnLoad for the column part of the request. An empty column part means nothing is
    ''' sent.
    ''' </summary>
    Private Sub GetOptimizeWebService(ByVal strSymbolList As String)
        Try
            Dim str As String = ""
            Dim Strbiz As String

            ' bGetWs stays False from here. It is set back to True here only when there is nothing
            ' to request or the request could not be sent.
            bGetWs = False
            oGridList.SetDefaultScrollBar()
            oGridList.UnSorted()
            VisibleComboBox()
            str = InitialColumnLoad()
            If str <> "" Then
                RaiseEvent StartGetWs("", "FUND")

                load_ws2.ClearParameters()
                ' The anonymous type serialises to JSON with the keys "Param" and "userID". Param
                ' is the result of InitialSymbolList on the upper-cased symbols, then "|", then
                ' the column string, for example "<symbols>|<columns>".
                Strbiz = JsonConvert.SerializeObject(New With {.Param = InitialSymbolList(strSymbolList.ToUpper) & "|" & str, .userID = Me.KeyAuth})
                load_ws2.SetRawBody(Strbiz, "application/json")
                ' The call is asynchronous and returns without waiting for the reply.
                ' EnableLoading is raised right after it.
                load_ws2.GetDataValueAsync("", "/GetPriceFundAdvance", RestSharp.Method.[POST])
                RaiseEvent EnableLoading()
            Else
                bGetWs = True
            End If
        Catch ex As Exception
            ' bGetWs is set back to True on failure, so a failed send does not leave ShowCustomize
            ' and drag lookups blocked.
            bGetWs = True
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Empties the active page's four lookups and refills Symbols with RowDefault blank symbols
    ''' keyed 1 to RowDefault. A RowDefault of 0 or less leaves the page empty. Unlike ClearList, it
    ''' leaves _DictColumnGetWS alone and raises no ItemChange.
    ''' </summary>
    Private Sub RemoveList(ByVal RowDefault As Integer)
        Dim oSymbol As clsSymbol = Nothing
        Try
            oPages.ActivePage.KeySymbol.Clear()
            oPages.ActivePage.KeySecnum.Clear()
            oPages.ActivePage.Symbols.Clear()
            oPages.ActivePage.dictUnderSymbol.Clear()
            For i As Integer = 1 To RowDefault
                oSymbol = New clsSymbol
                oSymbol.Row = i
                oPages.ActivePage.Symbols.Add(i, oSymbol)
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    Public Sub SendErrorMsgToMainApp(ByVal strMethodName As String, ByVal strErrorMsg As String)
        RaiseEvent SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    ''' <summary>
    ''' Rows 1 to RowDefault are scanned first to drop their symbols from _DictColumnGetWS. This has
    ''' to happen before Symbols.Clear, because the names are gone once the rows are replaced. Rows
    ''' above RowDefault are not scanned.
    ''' </summary>
    Private Sub ClearList(ByVal RowDefault As Integer)
        Dim oSymbol As clsSymbol = Nothing
        Dim j As Integer = 0
        Try
            For j = 1 To RowDefault
                If oPages.ActivePage.Symbols.ContainsKey(j) Then
                    oSymbol = oPages.ActivePage.Symbols.Item(j)
                    If oSymbol.Symbol <> "" AndAlso oPages.ActivePage._DictColumnGetWS.ContainsKey(oSymbol.Symbol) Then
                        oPages.ActivePage._DictColumnGetWS.Remove(oSymbol.Symbol)
                    End If
                End If
            Next
            oPages.ActivePage.KeySymbol.Clear()
            oPages.ActivePage.KeySecnum.Clear()
            oPages.ActivePage.Symbols.Clear()
            oPages.ActivePage.dictUnderSymbol.Clear()
            For i As Integer = 1 To RowDefault
                oSymbol = New clsSymbol
                oSymbol.Row = i
                oPages.ActivePage.Symbols.Add(i, oSymbol)
                ' Reports each new blank row with the page's index and a zero-based row, so key 1
                ' is reported as 0.
                RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), "", i - 1)
            Next
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' Hides the combo box, resets the rows, lets EditRowForSector adjust them and then repaints,
    ''' in that order.
    ''' </summary>
    Public Sub ClearListOfSymbol(ByVal RowDefault As Integer)
        Try
            VisibleComboBox()
            ClearList(RowDefault)
            EditRowForSector()
            PictureBox1.Refresh()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the active symbol with a blank one at Row and stores it in Symbols(Row). It then
    ''' removes the old name from KeySymbol and _DictColumnGetWS and blanks the row's cells. The old
    ''' name is captured before the replacement because the new symbol has no name.
    ''' </summary>
    Public Sub ClearGridList(ByVal Row As Integer)
        Try
            If oPages.ActivePage IsNot Nothing AndAlso oPages.ActiveSymbol IsNot Nothing AndAlso oPages.ActiveSymbol.Symbol IsNot Nothing Then
                Dim strSymbol As String = ""
                Dim j As Integer = 0
                strDragSymbol = ""
                strSymbol = oPages.ActiveSymbol.Symbol
                oPages.ActiveSymbol = New clsSymbol

                oPages.ActiveSymbol.Row = Row
                oPages.ActivePage.Symbols.Item(Row) = oPages.ActiveSymbol
                If strSymbol <> "" AndAlso oPages.ActivePage.KeySymbol.ContainsKey(strSymbol) Then
                    oPages.ActivePage.KeySymbol.Remove(strSymbol)
                End If
                ' Grid columns are addressed from 1 up to and including Cols.
                For j = 1 To oGridList.Cols
                    RefreshTextMatrix(Row, j, "")
                Next
                If strSymbol <> "" AndAlso oPages.ActivePage._DictColumnGetWS.ContainsKey(strSymbol) Then
                    oPages.ActivePage._DictColumnGetWS.Remove(strSymbol)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally
            ' This runs even when the guard fails, as long as a symbol is active. The reported row
            ' is zero-based.
            If oPages.ActiveSymbol IsNot Nothing Then
                RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), oPages.ActiveSymbol.Symbol, oPages.ActiveSymbol.Row - 1)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Raises GetDateTimeServer before anything that can fail, then makes page Page active. bGets
    ''' becomes True only when the page has keyed symbols and at least one visible column passes
    ''' ChkValueGetWs. Otherwise each row is wiped and redrawn locally from its symbol.
    ''' </summary>
    Public Sub SetPageIndex(ByVal Page As Integer)
        Dim bGets As Boolean = False
        Dim strColumn As String = ""
        bGets = False
        RaiseEvent GetDateTimeServer()
        Try
            VisibleComboBox()
            oPages.ActivePage = oPages.ListOfSymbols.Item(Page)
            EditRowForSector()
            If oPages.ActivePage.KeySymbol.Count > 0 Then
                For Each oColumn As clsColumn In oGridList.Columns
                    strColumn = GetValueEnum(oColumn.Name)
                    If oColumn.Visible AndAlso ChkValueGetWs(strColumn) Then
                        bGets = True
                    End If
                Next
            End If
            If bGets Then

            Else
                For Each oSymbol As clsSymbol In oPages.ActivePage.Symbols.Values
                    ' Column 1 serves as the occupancy test. When it is filled, cells 1 to
                    ' Columns.Count of that row are cleared.
                    If oGridList.TextMatrix(oSymbol.Row, 1) <> "" Then
                        For i As Integer = 0 To oGridList.Columns.Count - 1
                            oGridList.TextMatrix(oSymbol.Row, i + 1) = ""
                        Next
                    End If
                    ' ActiveSymbol is moved to each symbol in turn, so after the loop it is the
                    ' last one enumerated.
                    oPages.ActiveSymbol = oSymbol
                    If oSymbol.Symbol <> "" Then
                        oSymbol.RefreshTextData(Me)
                    End If
                Next
            End If
            ' This runs whatever bGets is. Unlike the other callers, it requests data without
            ' first checking that the symbol list holds more than separators.
            InitialNewSymbolList()
            PrompShowSymbol(m_SymbolList)
            GetOptimizeWebService(m_SymbolList)
            SetDisplayPOPC()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        Finally

            ' The repaint waits until the control has loaded.
            If bLoaded Then
                PictureBox1.Refresh()

            End If
        End Try

    End Sub

    ''' <summary>
    ''' Only hides the combo box and switches the active page, with no redraw or data request,
    ''' unlike SetPageIndex. An index out of range is reported, and ActivePage stays unchanged.
    ''' </summary>
    Public Sub ChangePageIndex(ByVal Page As Integer)
        Try
            VisibleComboBox()
            oPages.ActivePage = oPages.ListOfSymbols.Item(Page)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try

    End Sub

    ''' <summary>
    ''' There is no Try here, so any exception from looking up the column reaches the caller.
    ''' Visible is returned boxed as Object.
    ''' </summary>
    Private Function ChkColumnVisible(ByVal Name As String) As Object
        Return oGridList.GetColumnByName(Name).Visible
    End Function
    ''' <summary>
    ''' Discards all pages and builds Page new ones, each with Row blank symbols keyed from 1. For
    ''' example Page 2 and Row 3 give two pages with keys 1, 2 and 3. The first page becomes active,
    ''' and with Page 0 the Item(0) call fails and the error is reported.
    ''' </summary>
    Public Sub InnitialPages(ByVal Page As Integer, ByVal Row As Integer)
        Dim oListIndice As clsListOfSymbols = Nothing
        Dim oSymbol As clsSymbol = Nothing
        Try

            oPages.ListOfSymbols.Clear()
            For i As Integer = 1 To Page
                oListIndice = New clsListOfSymbols
                For j As Integer = 1 To Row
                    oSymbol = New clsSymbol
                    oSymbol.Row = j
                    oListIndice.Symbols.Add(j, oSymbol)
                Next
                oPages.ListOfSymbols.Add(oListIndice)
            Next
            oPages.ActivePage = oPages.ListOfSymbols.Item(0)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Appends one blank page without clearing the existing pages or changing ActivePage.
    ''' </summary>
    Public Sub InnitialPagesSector(ByVal Row As Integer)
        Dim oListIndice As clsListOfSymbols = Nothing
        Dim oSymbol As clsSymbol = Nothing
        Try
            oListIndice = New clsListOfSymbols
            For j As Integer = 1 To Row
                oSymbol = New clsSymbol
                oSymbol.Row = j
                oListIndice.Symbols.Add(j, oSymbol)
            Next
            oPages.ListOfSymbols.Add(oListIndice)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Removes every page. ActivePage is not touched here.
    ''' </summary>
    Public Sub ClearoPagesList()
        Try
            oPages.ListOfSymbols.Clear()

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Same page switch as ChangePageIndex, but the combo box is left as it is.
    ''' </summary>
    Public Sub SetActivePage(ByVal curIdxPage As Integer)
        Try
            oPages.ActivePage = oPages.ListOfSymbols.Item(curIdxPage)

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Hides the autocomplete combo box only when it exists and is visible, so repeated calls are
    ''' harmless.
    ''' </summary>
    Private Sub VisibleComboBox()
        Try
            If ComboBox_Autocomplete IsNot Nothing AndAlso ComboBox_Autocomplete.Visible = True Then
                ComboBox_Autocomplete.Visible = False

            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the combo box only when it exists and is hidden.
    ''' </summary>
    Private Sub ShowComboBoxAutoComplete()
        Try
            If ComboBox_Autocomplete IsNot Nothing AndAlso ComboBox_Autocomplete.Visible = False Then
                ComboBox_Autocomplete.Visible = True

            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only while bGetWs is True. For a positive Row with a dragged symbol, the symbol at that
    ''' row becomes active. A Row of 0 clears the drag and returns. A symbol not found by
    ''' CheckInAutoComplete goes to CheckStepAgian. One found there and already reported by
    ''' CheckSymbolInPrice needs nothing, and any other goes to GetWebService.
    ''' </summary>
    Private Sub GetWsFromDragSymbol(ByVal Row As Integer)
        Try
            If bGetWs Then
                If Row > 0 AndAlso strDragSymbol <> "" Then
                    oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(Row)
                    oPages.ActiveSymbol.Row = Row
                End If
                If Row = 0 Then
                    strDragSymbol = ""
                    Return
                End If
                If strDragSymbol <> "" Then
                    If Not CheckInAutoComplete(strDragSymbol) Then
                        CheckStepAgian()
                    Else
                        If CheckSymbolInPrice(strDragSymbol) Then
                        Else
                            GetWebService(strDragSymbol)
                        End If
                    End If
                End If
            End If
            ' Clears the dragged symbol on every exit that does not throw, whether or not a lookup
            ' ran.
            strDragSymbol = ""
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

#End Region

End Class
