' Lays out the columns of a price grid control, runs its column-customize dialog and repaints the
' best bid and offer cells. ShowCustomize turns the saved layout into a ';'-separated list of enum
' names in ColumnList, fills the dialog through SetfrmCustomize and shows it modally. The dialog
' replies through FrmCustomize_SentTextOfListBox, which rebuilds ColumnList and the columns, then
' re-requests data for the active page through InitialNewSymbolList and GetOptimizeWebService.
' LoadFavoritesColumn takes the same path from the SaveColumn string. bGetWs is shared state:
' GetOptimizeWebService clears it before sending a request, and ShowCustomize refuses to open the
' dialog while it is False.
Imports System.Text
Imports System.Drawing.Color
Imports TorneRel.Libraries.Warrant
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.Compression.Compressor
Imports TorneRel.Libraries.EncryptCharacterExtension.EncryptCharacter
Imports System.Web.Services

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl


#Region "Function"


    ''' <summary>
    ''' Updates SetMai Bid1 and Off1 on every page, but repaints grid cells only for the active
    ''' page, whose rows the grid shows. Column 19 holds the bid and column 25 the offer.
    ''' </summary>
    Private Sub SetDisplayATOATC()
        Try

            For Each objListSymbols As clsListOfSymbols In oPages.ListOfSymbols
                For Each sym As clsSymbol In objListSymbols.Symbols.Values
                    If sym.Symbol <> "" Then
                        If sym.SymbolType = enumSymbolType.SetMai Then
                            ' The text returned by CompareDisplayWording replaces the stored
                            ' price, so Bid1 and Off1 may stop being numeric. The underline steps
                            ' below guard against this with IsNumeric.
                            sym.Bid1 = CompareDisplayWording(ChkVal(sym.Bid1), sym.BidVol1, sym.SymbolType, sym.InstrumentClassId, sym.MarketCodeId)
                            sym.Off1 = CompareDisplayWording(ChkVal(sym.Off1), sym.OffVol1, sym.SymbolType, sym.InstrumentClassId, sym.MarketCodeId)
                        End If
                        ' Compares list positions so that grid writes happen only for symbols of
                        ' the active page.
                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(objListSymbols) Then
                            ' Rows whose column 1 is empty are skipped and keep their existing
                            ' formatting.
                            If oGridList.TextMatrix(sym.Row, 1) <> "" Then

                                'BID1
                                Dim dblPrev As Double = 0.0
                                ' The reference price is Prev for SetMai symbols, PriorSettle for
                                ' Tfex symbols, and 0 for any other type.
                                If sym.SymbolType = enumSymbolType.SetMai Then
                                    dblPrev = sym.Prev
                                ElseIf sym.SymbolType = enumSymbolType.Tfex Then
                                    dblPrev = sym.PriorSettle
                                End If
                                ' Colour priority: a zero bid, or a SetMai symbol with neither a
                                ' reference nor an IPO price, gives NoChgColor; then ceiling, then
                                ' floor, then a comparison with the reference, then with IPO.
                                ' Example: Bid1 "10.5", Ceiling 13, Floor 7, Prev 10 gives
                                ' GetCompareColor(10, "10.5").
                                If ChkVal(sym.Bid1) = 0 OrElse (ChkVal(dblPrev) = 0 AndAlso sym.IPO = 0 AndAlso sym.SymbolType = enumSymbolType.SetMai) Then
                                    oGridList.ForeColorMatrix(sym.Row, 19) = NoChgColor
                                ElseIf ChkVal(sym.Bid1) = ChkVal(sym.Ceiling) Then
                                    oGridList.ForeColorMatrix(sym.Row, 19) = CeilingColor
                                ElseIf ChkVal(sym.Bid1) = ChkVal(sym.Floor) Then
                                    oGridList.ForeColorMatrix(sym.Row, 19) = FloorColor
                                ElseIf ChkVal(dblPrev) <> 0 Then
                                    oGridList.ForeColorMatrix(sym.Row, 19) = GetCompareColor(dblPrev, sym.Bid1)
                                ElseIf sym.IPO <> 0 Then
                                    oGridList.ForeColorMatrix(sym.Row, 19) = GetCompareColor(sym.IPO, sym.Bid1)
                                Else
                                    oGridList.ForeColorMatrix(sym.Row, 19) = NoChgColor
                                End If

                                ' An empty bid shows as "N/A", while an empty offer further down
                                ' shows a blank cell.
                                If sym.Bid1 = "" Then
                                    oGridList.TextMatrix(sym.Row, 19) = "N/A"
                                Else
                                    oGridList.TextMatrix(sym.Row, 19) = sym.Bid1
                                End If

                                ' The cell is underlined only when the bid is a positive number
                                ' equal to column 3's value as Decimal, so "10.50" matches "10.5".
                                ' Without the IsNumeric guard, a text bid would fail the "> 0"
                                ' conversion. The outer handler would catch that and end the loop
                                ' for every remaining symbol.
                                If IsNumeric(sym.Bid1) Then
                                    If sym.Bid1 > 0 Then
                                        If (IsNumeric(oGridList.TextMatrix(sym.Row, 19)) AndAlso IsNumeric(oGridList.TextMatrix(sym.Row, 3)) AndAlso CDec(oGridList.TextMatrix(sym.Row, 3)) = CDec(oGridList.TextMatrix(sym.Row, 19))) Then
                                            oGridList.TextUnderlineMatrix(sym.Row, 19) = True
                                        Else
                                            oGridList.TextUnderlineMatrix(sym.Row, 19) = False
                                        End If
                                    Else
                                        oGridList.TextUnderlineMatrix(sym.Row, 19) = False
                                    End If
                                Else
                                    oGridList.TextUnderlineMatrix(sym.Row, 19) = False
                                End If

                                'OFF1

                                If ChkVal(sym.Off1) = 0 OrElse (ChkVal(dblPrev) = 0 AndAlso sym.IPO = 0 AndAlso sym.SymbolType = enumSymbolType.SetMai) Then
                                    ' This first branch covers a zero offer or an unpriced SetMai
                                    ' symbol. The remaining branches mirror the bid rules, with
                                    ' Off1 in place of Bid1 and column 25 as the target.
                                    oGridList.ForeColorMatrix(sym.Row, 25) = NoChgColor
                                ElseIf ChkVal(sym.Off1) = ChkVal(sym.Ceiling) Then
                                    oGridList.ForeColorMatrix(sym.Row, 25) = CeilingColor
                                ElseIf ChkVal(sym.Off1) = ChkVal(sym.Floor) Then
                                    oGridList.ForeColorMatrix(sym.Row, 25) = FloorColor
                                ElseIf ChkVal(dblPrev) <> 0 Then
                                    oGridList.ForeColorMatrix(sym.Row, 25) = GetCompareColor(dblPrev, sym.Off1)
                                ElseIf sym.IPO <> 0 Then
                                    oGridList.ForeColorMatrix(sym.Row, 25) = GetCompareColor(sym.IPO, sym.Off1)
                                Else
                                    oGridList.ForeColorMatrix(sym.Row, 25) = NoChgColor
                                End If

                                If sym.Off1 = String.Empty Then
                                    oGridList.TextMatrix(sym.Row, 25) = String.Empty
                                Else
                                    oGridList.TextMatrix(sym.Row, 25) = sym.Off1
                                End If

                                ' The offer underline follows the same test as the bid: numeric,
                                ' positive and equal to column 3's value.
                                If IsNumeric(sym.Off1) Then
                                    If sym.Off1 > 0 Then
                                        If (IsNumeric(oGridList.TextMatrix(sym.Row, 25)) AndAlso IsNumeric(oGridList.TextMatrix(sym.Row, 3)) AndAlso CDec(oGridList.TextMatrix(sym.Row, 3)) = CDec(oGridList.TextMatrix(sym.Row, 25))) Then
                                            oGridList.TextUnderlineMatrix(sym.Row, 25) = True
                                        Else
                                            oGridList.TextUnderlineMatrix(sym.Row, 25) = False
                                        End If
                                    Else
                                        oGridList.TextUnderlineMatrix(sym.Row, 25) = False
                                    End If
                                Else
                                    oGridList.TextUnderlineMatrix(sym.Row, 25) = False
                                End If

                            End If
                        End If
                    End If
                Next
            Next

        Catch ex As Exception
            ' Errors are reported through SendErrorMsg rather than rethrown, so one failing symbol
            ' leaves the remaining rows unpainted.
            RaiseEvent SendErrorMsg("Sub SetDisplayATOATC ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the PO and POVolume enum names to the keys "PO/C" and "PO/CVol" and returns any other
    ''' name unchanged. There is no As clause, so the result is typed Object.
    ''' </summary>
    Public Function ChkColPO_PC(ByVal strPO As String)
        Try
            If strPO = ParamPriceSETAdvance.PO.ToString() Then
                strPO = "PO/C"
            ElseIf strPO = ParamPriceSETAdvance.POVolume.ToString() Then
                strPO = "PO/CVol"
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function GetColNamePO_PC", ex.Message)
        End Try
        Return strPO
    End Function

    ''' <summary>
    ''' Fills the dialog from three sources. ColumnListDefault goes to arrUseDefault. ColumnList
    ''' goes to the selected list, the sort combo and arrUseCurrent. arrColNames goes to the
    ''' available list. Every entry is a display name from GetNameColumnByEnum.
    ''' </summary>
    Private Sub SetfrmCustomize()
        Try

            Dim arrColumnList() As String
            Dim arrColumnListDefault() As String
            Dim strName As String = ""
            Dim bVol As Boolean = False
            With FrmCustomize

                ' The same dialog instance is reused between openings, so the lists are cleared
                ' first to stop entries from piling up.
                .lBoxAvailable.Items.Clear()
                .lBoxSelect.Items.Clear()


                .cmbSortColumn.Items.Clear()
                ' "Unsorted" is always the first sort choice. SentTextOfListBox and
                ' LoadFavoritesColumn test this exact literal to clear sorting.
                .cmbSortColumn.Items.Add("Unsorted")

                .listAvailable.Clear()

                ' ColumnListDefault holds ';'-separated enum names, each run through ChkColPO_PC
                ' before it is converted to a display name.
                arrColumnListDefault = ColumnListDefault.Split(";")
                .arrUseDefault.Clear()
                For i As Integer = 0 To UBound(arrColumnListDefault)
                    bVol = False
                    strName = ChkColPO_PC(arrColumnListDefault(i))
                    If strName = "PO/CVol" Then
                        bVol = True
                    End If
                    If bVol Then
                        .arrUseDefault.Add(GetNameColumnByEnum(strName))
                    Else
                        .arrUseDefault.Add(GetNameColumnByEnum(strName))
                    End If
                Next

                .arrUseCurrent.Clear()
                arrColumnList = ColumnList.Split(";")
                For i As Integer = 0 To UBound(arrColumnList)
                    bVol = False
                    strName = ChkColPO_PC(arrColumnList(i))
                    If strName = "PO/CVol" Then
                        bVol = True
                    End If

                    ' Duplicates are checked by display name, but the blacklist is checked by key.
                    ' A name is added at most once, in ColumnList order.
                    If Not .lBoxSelect.Items.Contains(GetNameColumnByEnum(strName)) AndAlso Not listColumnBacklist.Contains(strName) Then
                        If bVol Then
                            .lBoxSelect.Items.Add(GetNameColumnByEnum(strName))
                            .cmbSortColumn.Items.Add(GetNameColumnByEnum(strName))
                            .arrUseCurrent.Add(GetNameColumnByEnum(strName))
                        Else
                            .lBoxSelect.Items.Add(GetNameColumnByEnum(strName))
                            .cmbSortColumn.Items.Add(GetNameColumnByEnum(strName))
                            .arrUseCurrent.Add(GetNameColumnByEnum(strName))
                        End If
                    End If
                Next

                For i As Integer = 0 To UBound(arrColNames)
                    bVol = False
                    strName = ChkColPO_PC(arrColNames(i))
                    If strName = "PO/CVol" Then
                        bVol = True
                    End If

                    ' When bSupportDisplay10BidOfferSET is False, only columns accepted by
                    ' CheckIsSupportDisplay10BidOfferSET are offered.
                    If bSupportDisplay10BidOfferSET OrElse FrmCustomize.CheckIsSupportDisplay10BidOfferSET(strName) Then
                        ' A column already in either list, or on the blacklist, is not added to
                        ' the available list.
                        If Not FrmCustomize.lBoxAvailable.Items.Contains(GetNameColumnByEnum(strName)) AndAlso Not FrmCustomize.lBoxSelect.Items.Contains(GetNameColumnByEnum(strName)) AndAlso Not listColumnBacklist.Contains(strName) Then
                            If bVol Then
                                FrmCustomize.lBoxAvailable.Items.Add(GetNameColumnByEnum(strName))
                                FrmCustomize.listAvailable.Add(GetNameColumnByEnum(strName))
                            Else
                                FrmCustomize.lBoxAvailable.Items.Add(GetNameColumnByEnum(strName))
                                FrmCustomize.listAvailable.Add(GetNameColumnByEnum(strName))
                            End If
                        End If
                    End If
                Next

                ' Only the available list is sorted. The selected list keeps ColumnList order,
                ' which is the grid's column order.
                .lBoxAvailable.Sorted = True


            End With
        Catch ex As Exception
            ' Errors are rethrown wrapped, so ShowCustomize's handler reports them and the dialog
            ' is not shown.
            Throw New Exception("Sub SetTextToListBox " & ex.Message)
        End Try
    End Sub

    Public Sub ShowCustomize()
        Dim sb As New StringBuilder()
        Dim arrColumnList() As String
        Dim strName As String = ""
        Try
            ' Returns at once while bGetWs is False; GetOptimizeWebService clears it while a data
            ' request is being set up.
            If Not bGetWs Then Exit Sub
            VisibleComboBox()

            ' Each '#'-separated entry of SetSaveColumn starts with a column name before its first
            ' ';'. strPOPC becomes "PO", and the four volume spellings become "PO/CVol". For
            ' example, "PC Volume;…" yields "PO/CVol" before it is converted to an enum name.
            arrColumnList = SetSaveColumn().Split("#")
            For i As Integer = 0 To UBound(arrColumnList)
                strName = arrColumnList(i).Split(";")(0)
                If strName = strPOPC Then
                    strName = "PO"
                End If
                If strName = "POVolume" OrElse strName = "PO Volume" OrElse strName = "PCVolume" OrElse strName = "PC Volume" Then
                    strName = "PO/CVol"
                End If
                sb.Append(GetNameEnumByColumn(strName))
                sb.Append(";")

            Next

            ' Drops the trailing ';'. Split always returns at least one element, so the builder is
            ' never empty here.
            sb.Remove(sb.Length - 1, 1)

            ColumnList = sb.ToString()

            ' ColumnList must be rebuilt before SetfrmCustomize runs, because it reads ColumnList
            ' to fill the selected list.
            SetfrmCustomize()

            SetDisplayPOPC()

            FrmCustomize.RefMain = Me
            FrmCustomize.CurrentSortColumn = CurrentSortColumn

            ' For InstantPageXML controls, the favourites and sort panels are hidden and the form
            ' is shrunk by two panel heights. bResizeForm keeps the reused form from shrinking
            ' again on later openings.
            If ControlType = enumControlType.InstantPageXML Then
                If Not FrmCustomize.bResizeForm Then
                    FrmCustomize.bResizeForm = True
                    FrmCustomize.pnlFavoritesColumn.Visible = False
                    FrmCustomize.pnlSortColumn.Visible = False
                    FrmCustomize.Height = FrmCustomize.Height - (FrmCustomize.pnlFavoritesColumn.Height * 2)
                End If

            End If

            ' ShowDialog blocks until the dialog closes. Its result is then mapped: OK to ClickOK,
            ' Cancel to ClickCancel, Retry to ClickUseDefault.
            FrmCustomize.ShowDialog()
            If FrmCustomize.DialogResult = DialogResult.OK Then
                FrmCustomize.ClickOK()
            ElseIf FrmCustomize.DialogResult = DialogResult.Cancel Then
                FrmCustomize.ClickCancel()
            ElseIf FrmCustomize.DialogResult = DialogResult.Retry Then
                FrmCustomize.ClickUseDefault()
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ShowCustomize ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the sort on both the grid and the control, reports Nothing through SaveSortColumn,
    ''' restores the grid's unsorted order and repaints.
    ''' </summary>
    Public Sub Unsorted()
        Try
            oGridList.CurrentColumnSort = Nothing
            CurrentSortColumn = Nothing
            RaiseEvent SaveSortColumn(Nothing, oGridList.TypeSorting)
            oGridList.UnSorted()
            PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub Unsorted ", ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Passes the dialog's profile events on to this control's listeners unchanged.
    ''' </summary>
    Private Sub FrmCustomize_AddProfile(ByVal oProfile As clsProfile) Handles FrmCustomize.AddProfileEvent
        RaiseEvent AddProfileEvent(oProfile)
    End Sub

    Private Sub FrmCustomize_RemoveProfile(ByVal oProfile As clsProfile) Handles FrmCustomize.RemoveProfileEvent
        RaiseEvent RemoveProfileEvent(oProfile)
    End Sub

    ''' <summary>
    ''' Does nothing until bLoaded is set. Otherwise it rebuilds ColumnList from SaveColumn,
    ''' rebuilds the columns, re-requests data and applies the given sort.
    ''' </summary>
    Public Sub LoadFavoritesColumn(ByVal strCurSortColumn As String, ByVal strSortType As String)
        Try
            If Not bLoaded Then Exit Sub

            Dim lstColumn As New List(Of String)

            ' Keeps the first ';' field of each '#' entry and converts it to an enum name. The
            ' names are joined with ';' into ColumnList.
            Dim ColumnListInText = Split(SaveColumn, "#", -1, CompareMethod.Text)
            Dim ArrColumnList() As String
            For i As Integer = 0 To UBound(ColumnListInText)
                ArrColumnList = Split(ColumnListInText(i), ";")
                lstColumn.Add(GetNameEnumByColumn(ArrColumnList(0)))
            Next

            ColumnList = String.Join(";", lstColumn.ToArray())
            InitEditColumnCustomize()

            Dim strCurrentSortColumn As String = strCurSortColumn
            Dim strSortTypeValue As String = strSortType
            ' The data request is skipped when every symbol on the page is empty, that is when
            ' m_SymbolList holds only ';' characters.
            InitialNewSymbolList()
            If Not m_SymbolList Is Nothing AndAlso m_SymbolList.Replace(";", "") <> "" Then
                GetOptimizeWebService(m_SymbolList)
            End If

            ' "Descending" is stored as "1" and "Ascending" as "0". Any other text is passed to
            ' CurrentSortType unchanged.
            If strCurrentSortColumn = "Unsorted" Then
                oGridList.CurrentColumnSort = Nothing
                CurrentSortColumn = Nothing
            Else
                CurrentSortColumn = strCurrentSortColumn
                If strSortTypeValue.Trim = "Descending" Then
                    strSortTypeValue = 1
                ElseIf strSortTypeValue.Trim = "Ascending" Then
                    strSortTypeValue = 0
                End If
                CurrentSortType = strSortTypeValue
            End If

            ' Only SmartRanking controls re-sort here; other types just keep the new sort column.
            If ControlType = enumControlType.SmartRanking Then
                SortCurrentColumn()
            End If

            RaiseEvent SaveSortColumn(CurrentSortColumn, oGridList.TypeSorting)

            PictureBox1.Refresh()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadFavoritesColumn ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the dialog's result. It either restores the default columns or converts the selected
    ''' display names back to enum names, then refreshes data and applies the chosen sort.
    ''' </summary>
    Private Sub FrmCustomize_SentTextOfListBox(ByVal ListAvailable As List(Of String), ByVal ListSelect As List(Of String), ByVal bUseDefault As Boolean) Handles FrmCustomize.SentTextOfListBox
        Try

            ' The call is ignored only when both lists are Nothing and the default was not
            ' requested.
            If ListAvailable Is Nothing AndAlso ListSelect Is Nothing AndAlso Not bUseDefault Then Exit Sub
            If bUseDefault Then
                ColumnList = ColumnListDefault
                InitEditColumnDefault()
            Else
                ' Converts each display name back to its enum name in place, so the list object
                ' passed in by the dialog is changed too.
                For i As Integer = 0 To UBound(ListSelect.ToArray())
                    ListSelect.Item(i) = GetNameEnumByColumn(ListSelect.Item(i))
                Next
                ColumnList = String.Join(";", ListSelect.ToArray())

                InitEditColumnCustomize()
            End If

            ' When the dialog loaded a symbol group, the host is asked for that group through
            ' GetSymbolListByGroup instead of re-requesting the active page.
            If Not FrmCustomize.bActionLoadSymbolGroup Then
                InitialNewSymbolList()
                If Not m_SymbolList Is Nothing AndAlso m_SymbolList.Replace(";", "") <> "" Then
                    GetOptimizeWebService(m_SymbolList)
                End If
            Else
                RaiseEvent GetSymbolListByGroup(FrmCustomize.cmbSymbolType.SelectedItem, FrmCustomize.strSymbolGroup)
            End If

            ' The sort choices are read from the dialog's combos after the data request has
            ' started.
            Dim strCurrentSortColumn As String = FrmCustomize.cmbSortColumn.SelectedItem
            Dim StrSortType As String = FrmCustomize.cmbOrderBy.SelectedItem

            If bLoaded Then
                If Not FrmCustomize Is Nothing Then
                    If strCurrentSortColumn = "Unsorted" Then
                        oGridList.CurrentColumnSort = Nothing
                        CurrentSortColumn = Nothing
                    Else
                        CurrentSortColumn = strCurrentSortColumn
                        If StrSortType.Trim = "Descending" Then
                            StrSortType = 1
                        ElseIf StrSortType.Trim = "Ascending" Then
                            StrSortType = 0
                        End If
                        CurrentSortType = StrSortType
                    End If
                    ' No re-sort happens after a symbol-group load; the sort column is still saved
                    ' through SaveSortColumn.
                    If Not FrmCustomize.bActionLoadSymbolGroup Then
                        If ControlType = enumControlType.SmartRanking Then
                            SortCurrentColumn()
                        End If
                    End If
                    RaiseEvent SaveSortColumn(CurrentSortColumn, oGridList.TypeSorting)
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub FrmCustomize_SentTextOfListBox ", ex.Message)
        Finally
            ' The picture box is repainted even when an error was reported.
            PictureBox.Refresh()
        End Try
    End Sub


    ''' <summary>
    ''' Joins every symbol of the active page with ';', empty placeholders included. For example,
    ''' rows "A", "" and "" give "A;;".
    ''' </summary>
    Private Sub InitialNewSymbolList()
        Try
            Dim SymbolList As New StringBuilder
            For Each objSymbol As clsSymbol In oPages.ActivePage.Symbols.Values()
                SymbolList.Append(objSymbol.Symbol)
                SymbolList.Append(";")
            Next
            SymbolList.Remove(SymbolList.Length - 1, 1)
            m_SymbolList = SymbolList.ToString
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialNewSymbolList ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears bGetWs, resets scrolling and sorting, then builds the column spec with
    ''' InitialColumnLoad. An empty spec sends no request and sets bGetWs back to True.
    ''' </summary>
    Private Sub GetOptimizeWebService(ByVal strSymbolList As String)
        Dim InputColumn As String = ""
        Dim strParameter As String = ""

        Try
            bGetWs = False
            oGridList.SetDefaultScrollBar()
            oGridList.UnSorted()
            VisibleComboBox()

            InputColumn = InitialColumnLoad()

            If InputColumn <> "" Then
                RaiseEvent StartGetWs("", "SET")
                If ControlType = enumControlType.SmartRanking Then
                    SortCurrentColumn()
                End If
                ' The parameter is "symbols|columns|True", encoded with the control's key before
                ' the asynchronous call. The grid is therefore not filled yet when this method
                ' returns.
                strParameter = EncodeBlockSpecialChar(InitialSymbolList(strSymbolList) & "|" & InputColumn & "|" & CStr(True), Me.KeyAuth)
                load_ws.ReturnValueAsync(m_KeyAuth, "#092_C", strParameter)
                RaiseEvent EnableLoading()
            Else
                bGetWs = True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub GetOptimizeWebService ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the active page to RowDefault blank symbols keyed 1 to RowDefault, each with its Row
    ''' set. No ItemChange events are raised.
    ''' </summary>
    Private Sub RemoveList(ByVal RowDefault As Integer)
        Try
            Dim objSymbol As clsSymbol = Nothing


            '''''''''''''''''' Clear ''''''''''''''''''''
            oPages.ActivePage.KeySymbol.Clear()
            oPages.ActivePage.KeySecnum.Clear()
            oPages.ActivePage.Symbols.Clear()
            oPages.ActivePage.dictUnderSymbol.Clear()
            For i As Integer = 1 To RowDefault
                objSymbol = New clsSymbol
                objSymbol.Row = i
                oPages.ActivePage.Symbols.Add(i, objSymbol)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub RemoveList ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' First removes the _DictColumnGetWS entries of symbols in rows 1 to RowDefault. This must
    ''' happen before Symbols is cleared, because their names are read from it.
    ''' </summary>
    Private Sub ClearList(ByVal RowDefault As Integer)
        Try
            Dim objSymbol As clsSymbol = Nothing
            Dim intRow As Integer = 0
            For intRow = 1 To RowDefault
                If oPages.ActivePage.Symbols.ContainsKey(intRow) Then
                    objSymbol = oPages.ActivePage.Symbols(intRow)
                    If objSymbol.Symbol <> "" AndAlso oPages.ActivePage._DictColumnGetWS.ContainsKey(objSymbol.Symbol) Then
                        oPages.ActivePage._DictColumnGetWS.Remove(objSymbol.Symbol)
                    End If
                End If
            Next

            oPages.ActivePage.KeySymbol.Clear()
            oPages.ActivePage.KeySecnum.Clear()
            oPages.ActivePage.Symbols.Clear()
            oPages.ActivePage.dictUnderSymbol.Clear()
            ' Rebuilds blank rows as RemoveList does. Each row also raises ItemChange with the
            ' page index, an empty symbol and the zero-based row; for example, row 1 reports 0.
            For intRow = 1 To RowDefault
                objSymbol = New clsSymbol
                objSymbol.Row = intRow
                oPages.ActivePage.Symbols.Add(intRow, objSymbol)
                RaiseEvent ItemChange(oPages.ListOfSymbols.IndexOf(oPages.ActivePage), "", intRow - 1)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearList ", ex.Message)
        End Try
    End Sub

#Region "Event"

#End Region

End Class
