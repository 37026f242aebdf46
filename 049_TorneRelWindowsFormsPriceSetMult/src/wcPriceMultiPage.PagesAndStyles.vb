' Keeps the pages of symbol slots behind a multi-page price grid and applies that grid's colours,
' fonts and column modes. Each page holds slots bound to grid rows from 2 upward, with row 1 as
' the header row. Column 2 is the symbol column, column 3 switches between Chg and %Chg, column 4
' between AVG and PO, and column 9 between AccVol and POVol. Loading a symbol list makes a page
' active, clears FlagGetWs, fills the slots and lookup dictionary, then starts an asynchronous
' request; the AVG/PO and volume routines skip cell rewrites while FlagGetWs is False. Every
' method except SetGridColor and OnEsc reports exceptions through DetectErrorMsg, passing its type
' and method name.
Partial Public Class wcPriceMultiPage
    Inherits System.Windows.Forms.UserControl

    Private WithEvents tmClearPoBgColor As Timer

    ''' <summary>
    ''' Rebuilds every page from scratch, with Page pages of Row slots each and slot rows numbered 2
    ''' to Row+1 under the header row. For example, Page=2 and Row=3 gives two pages whose slots sit
    ''' on rows 2, 3 and 4. The first page becomes active. Page=0 makes the ListOfSymbols(0) lookup
    ''' fail, and that failure goes to the Catch.
    ''' </summary>
    Public Sub InnitialPages(ByVal Page As Integer, ByVal Row As Integer)
        Try
            Dim oPage As clsListOfSymbols
            Dim oSymbol As clsSymbol
            oPages.ListOfSymbols.Clear()
            ' The Byte counters overflow for counts above 255, and that overflow is reported by
            ' the Catch.
            For h As Byte = 1 To Page
                oPage = New clsListOfSymbols
                For l As Byte = 2 To Row + 1
                    oSymbol = New clsSymbol
                    oSymbol.Row = l
                    oPage.Symbols.Add(oSymbol)
                Next
                oPages.ListOfSymbols.Add(oPage)
            Next
            ' Whatever page was active before is dropped here along with the old list.
            oPages.ActivePage = oPages.ListOfSymbols(0)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    Private Sub VisibleComboBox()
        Try
            ' The combo box may not exist yet, so its visibility is only touched when it is
            ' present.
            If Not ComboBox_Autocomplete Is Nothing Then
                If ComboBox_Autocomplete.Visible = True Then ComboBox_Autocomplete.Visible = False
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    Private Sub ShowComboBox()
        Try
            If Not ComboBox_Autocomplete Is Nothing Then
                If ComboBox_Autocomplete.Visible = False Then ComboBox_Autocomplete.Visible = True
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' An index outside the list raises inside the Try, so the previously active page stays active.
    ''' </summary>
    Public Sub SetNewPageIndex(ByVal pIndex As Integer)
        Try
            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    Public Sub RemovePage(ByVal removePIndex As Integer)
        Try
            ' Hides the editing combo box before the page list shrinks.
            VisibleComboBox()
            ' Later pages shift down one index, so callers holding page indexes must adjust them.
            oPages.ListOfSymbols.RemoveAt(removePIndex) 'Remove page
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Assigns the semicolon-separated symbols in strSymbolList to the slots of page pIndex in
    ''' order, then asks the web service for their data.
    ''' </summary>
    Public Sub LoadSymbolList(ByVal strSymbolList As String, ByVal pIndex As Integer)
        Try
            VisibleComboBox()
            oPages.ActivePage = oPages.ListOfSymbols(pIndex)
            ' StartGetWs is raised and FlagGetWs is cleared before the slots change, so the style
            ' routines gated on FlagGetWs leave the grid alone during the load.
            RaiseEvent StartGetWs("", "SET")
            Me.FlagGetWs = False
            ' For example, "PTT;;AOT;PTT" fills slots 0 to 3 with "PTT", "", "AOT" and "PTT".
            ' Slots past the last entry keep their previous Symbol.
            Dim arrSymbolList() As String = strSymbolList.Split(";")
            ' The dictionary is rebuilt from scratch on every load.
            oPages.ActivePage.ListOfSymbol.Clear()
            For h As Byte = 0 To arrSymbolList.Length - 1
                oPages.ActivePage.Symbols(h).Symbol = arrSymbolList(h)
                If oPages.ActivePage.Symbols(h).Symbol <> "" Then
                    ' Empty entries are not added, and a repeated symbol keeps its first slot, so
                    ' the example maps PTT to slot 0 and AOT to slot 2.
                    If Not oPages.ActivePage.ListOfSymbol.ContainsKey(oPages.ActivePage.Symbols(h).Symbol) Then oPages.ActivePage.ListOfSymbol.Add(arrSymbolList(h), oPages.ActivePage.Symbols(h))
                End If
            Next
            ' The request is asynchronous, so the loop only prepares the slots and the data
            ' arrives later.
            load_ws.ReturnValueAsync(strKeyAuth, "004", strSymbolList)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
            ' If the load fails before the request is sent, LoadComplete is raised and FlagGetWs
            ' is restored here, so listeners and the display gates are not left waiting.
            RaiseEvent LoadComplete("", "SET")
            Me.FlagGetWs = True
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same steps as LoadSymbolList, but the target page comes from the nPageIndex field.
    ''' The start event fires before the page is switched here.
    ''' </summary>
    Private Sub GetLoadSymbolList(ByVal strSymbolList As String)
        Try
            VisibleComboBox()
            RaiseEvent StartGetWs("", "SET")
            Me.FlagGetWs = False
            ' An nPageIndex outside the list fails at this point, after StartGetWs was already
            ' raised; the Catch then raises LoadComplete to balance it.
            oPages.ActivePage = oPages.ListOfSymbols(nPageIndex)
            Dim arrSymbolList() As String = strSymbolList.Split(";")
            oPages.ActivePage.ListOfSymbol.Clear()
            For h As Byte = 0 To arrSymbolList.Length - 1
                oPages.ActivePage.Symbols(h).Symbol = arrSymbolList(h)
                ' This tests the raw split entry, where LoadSymbolList tests the slot's Symbol
                ' after assignment.
                If arrSymbolList(h) <> "" Then
                    If Not oPages.ActivePage.ListOfSymbol.ContainsKey(arrSymbolList(h)) Then oPages.ActivePage.ListOfSymbol.Add(arrSymbolList(h), oPages.ActivePage.Symbols(h))
                End If
            Next
            load_ws.ReturnValueAsync(strKeyAuth, "004", strSymbolList)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
            RaiseEvent LoadComplete("", "SET")
            Me.FlagGetWs = True
        End Try
    End Sub
    ''' <summary>
    ''' Appends one empty page at the end of the list and leaves the active page unchanged.
    ''' </summary>
    Public Sub AddPage()
        Try
            VisibleComboBox()
            Dim oPage As clsListOfSymbols
            Dim oSymbol As clsSymbol
            oPage = New clsListOfSymbols
            ' The slot rows run from 2 to oGridList.Rows, so the new page matches the grid's
            ' current height. This agrees with InnitialPages only when the grid has Row+1 rows.
            For i As Byte = 2 To oGridList.Rows
                oSymbol = New clsSymbol
                oSymbol.Row = i
                oPage.Symbols.Add(oSymbol)
            Next
            oPages.ListOfSymbols.Add(oPage)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Recomputes volume for every slot that has both a symbol and a bid, on all pages. It redraws
    ''' only slots on the active page whose row has text in grid column 1.
    ''' </summary>
    Private Sub SetDisplayVolume()
        Dim bSet As Boolean
        Try
            For Each oListOfSymbols As clsListOfSymbols In oPages.ListOfSymbols
                For Each oSymbol As clsSymbol In oListOfSymbols.Symbols
                    If oSymbol.Symbol <> "" AndAlso oSymbol.Bid <> "" Then
                        ' Both sides are list positions, so a slot belongs to the active page only
                        ' when its page sits at the same index as ActivePage.
                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oListOfSymbols) AndAlso oGridList.TextMatrix(oSymbol.Row, 1) <> "" Then
                            ' bSet records that at least one grid cell changed, so the picture box
                            ' is refreshed once at the end and not once for each slot.
                            bSet = True
                            oSymbol.SetVolume(Me)
                            oSymbol.AddDataToGrid(Me)
                        Else
                            ' Slots on hidden pages, and active slots whose column 1 is empty,
                            ' still get their volume updated, so the data is current when the page
                            ' is shown.
                            oSymbol.SetVolume(Me)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            ' The refresh is in Finally, so cells redrawn before an exception are still shown.
            If bSet Then PictureBox1.Refresh()
        End Try
    End Sub
    Private Sub initialAutoComplete()
        Try
            ' When bAutoComplete is on, the combo box is an editable drop-down with suggestions;
            ' otherwise it is a plain list-style box with autocomplete switched off.
            If bAutoComplete Then
                ComboBox_Autocomplete.DropDownStyle = ComboBoxStyle.DropDown
                ComboBox_Autocomplete.AutoCompleteMode = AutoCompleteMode.Suggest
            Else
                ComboBox_Autocomplete.DropDownStyle = ComboBoxStyle.Simple
                ComboBox_Autocomplete.AutoCompleteMode = AutoCompleteMode.None
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Colours only the column 4 text on the active page, and only in PO mode. The colour checks
    ''' run in order: no-change, then ceiling, then floor, then a comparison against Last.
    ''' </summary>
    Private Sub SetPoColor()
        Try
            If ePoAvgStyle = enumPoAvg.PO Then
                For Each oSymbol In oPages.ActivePage.Symbols 'For active page
                    ' OrElse stops at the first true test, so CDbl is reached only when PO is
                    ' numeric. Slots with no Last price or a zero PO get the no-change colour.
                    If oSymbol.Last = 0 OrElse IsNumeric(oSymbol.PO) = False OrElse CDbl(oSymbol.PO) = 0 Then
                        RefreshFontColor(oSymbol.Row, 4, NoChgColor)
                    Else
                        'Set normal color
                        If CDbl(oSymbol.PO) = oSymbol.Ceiling Then
                            RefreshFontColor(oSymbol.Row, 4, CeilingColor)
                        ElseIf CDbl(oSymbol.PO) = oSymbol.Floor Then
                            RefreshFontColor(oSymbol.Row, 4, FloorColor)
                        Else
                            ' Unlike SetPoAvgStyle, this branch compares PO with Last and not with
                            ' BasePrice, and it does not skip empty slots.
                            RefreshFontColor(oSymbol.Row, 4, GetCompareColor(oSymbol.Last, oSymbol.PO))
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Paints the background of column 4 from row 2 downward. In PO mode the PO background colour
    ''' is used while IsDisplayPoTime() is true.
    ''' </summary>
    Private Sub SetPoAvgBgStyle()
        Try
            Select Case ePoAvgStyle
                Case enumPoAvg.AVG
                    For i As Integer = 2 To oGridList.Rows
                        ' The loop stops at the first row that already has the target colour and
                        ' treats the rest of the column as done. Any later row with a different
                        ' colour keeps it.
                        If oGridList.BackColorMatrix(i, 4) = oBgColor Then Exit Sub
                        oGridList.BackColorMatrix(i, 4) = oBgColor
                    Next
                Case enumPoAvg.PO
                    Dim tmp As Color
                    If IsDisplayPoTime() Then 'In case of ST time set color
                        tmp = oPOBgColor
                    Else
                        tmp = oBgColor
                    End If
                    For i As Integer = 2 To oGridList.Rows
                        If oGridList.BackColorMatrix(i, 4) = tmp Then Exit For
                        oGridList.BackColorMatrix(i, 4) = tmp
                    Next
            End Select
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
            ' After a failure, tmClearPoBgColor is stopped so it raises no further ticks.
            If tmClearPoBgColor IsNot Nothing Then tmClearPoBgColor.Stop()
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same painting pattern as SetPoAvgBgStyle, but for column 9. In POVol mode it paints
    ''' only when DisplayPOVol is set.
    ''' </summary>
    Private Sub SetPOVolAccVolBgStyle()
        Try
            Select Case ePoVolAccVolStyle
                Case enumAccVolPoVol.AccVol
                    For i As Integer = 2 To oGridList.Rows
                        If oGridList.BackColorMatrix(i, 9) = oBgColor Then Exit Sub
                        oGridList.BackColorMatrix(i, 9) = oBgColor
                    Next
                Case enumAccVolPoVol.POVol
                    If DisplayPOVol Then
                        Dim tmp As Color
                        If IsDisplayPoTime() Then 'In case of ST time set color
                            tmp = oPOBgColor
                        Else
                            tmp = oBgColor
                        End If
                        For i As Integer = 2 To oGridList.Rows
                            If oGridList.BackColorMatrix(i, 9) = tmp Then Exit For
                            oGridList.BackColorMatrix(i, 9) = tmp
                        Next
                    End If
            End Select
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
            If tmClearPoBgColor IsNot Nothing Then tmClearPoBgColor.Stop()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the column 4 header, and while the grid is loaded and not waiting on the web service,
    ''' fills each active row that has a symbol and bid with its AVG or PO value and colour.
    ''' </summary>
    Private Sub SetPoAvgStyle()
        Try
            Select Case ePoAvgStyle
                Case enumPoAvg.AVG
                    oGridList.TextMatrix(1, 4) = enumPoAvg.AVG.ToString
                    oGridList.TextUnderlineMatrix(1, 4) = True
                    ' This is And and not AndAlso, so both flags are read. Rows change only when
                    ' bLoaded is true and no load is running.
                    If bLoaded And FlagGetWs Then
                        For Each oSymbol In oPages.ActivePage.Symbols
                            If oSymbol.Symbol <> "" AndAlso oSymbol.Bid <> "" Then
                                ' A zero average, or a symbol with neither Prev nor IPO, gets the
                                ' no-change colour, because there is no reference price to compare
                                ' with.
                                If CDbl(ChkVal(oSymbol.Avg)) = 0 OrElse (oSymbol.Prev = 0 AndAlso oSymbol.IPO = 0) Then
                                    oGridList.ForeColorMatrix(oSymbol.Row, 4) = oNoChgColor
                                ElseIf CDbl(ChkVal(oSymbol.Avg)) = oSymbol.Ceiling Then
                                    oGridList.ForeColorMatrix(oSymbol.Row, 4) = oCeilingColor
                                ElseIf CDbl(ChkVal(oSymbol.Avg)) = oSymbol.Floor Then
                                    oGridList.ForeColorMatrix(oSymbol.Row, 4) = oFloorColor
                                Else
                                    ' A non-zero IPO takes priority over Prev as the reference
                                    ' price for the comparison colour.
                                    If oSymbol.IPO <> 0 Then 'Compare price with IPO
                                        oGridList.ForeColorMatrix(oSymbol.Row, 4) = GetCompareColor(oSymbol.IPO, CDbl(ChkVal(oSymbol.Avg)))
                                    Else
                                        oGridList.ForeColorMatrix(oSymbol.Row, 4) = GetCompareColor(oSymbol.Prev, CDbl(ChkVal(oSymbol.Avg)))
                                    End If
                                End If
                                ' For example, an Avg of 1234.5 is shown as "1,234.50". Zero,
                                ' negative or non-numeric values are shown as "N/A".
                                If IsNumeric(oSymbol.Avg) AndAlso oSymbol.Avg > 0 Then
                                    oGridList.TextMatrix(oSymbol.Row, 4) = Format(CDbl(oSymbol.Avg), "#,##0.00")
                                Else
                                    oGridList.TextMatrix(oSymbol.Row, 4) = "N/A"
                                End If
                            End If
                        Next
                    End If
                Case enumPoAvg.PO
                    ' The header changes to PO only when it currently reads AVG, so any other
                    ' header text is left in place.
                    If oGridList.TextMatrix(1, 4) = enumPoAvg.AVG.ToString Then oGridList.TextMatrix(1, 4) = enumPoAvg.PO.ToString
                    oGridList.TextUnderlineMatrix(1, 4) = True
                    If bLoaded And FlagGetWs Then
                        For Each oSymbol In oPages.ActivePage.Symbols
                            If oSymbol.Symbol <> "" AndAlso oSymbol.Bid <> "" Then
                                ' BasePrice is the reference here. When it is zero, or when PO is
                                ' missing or zero, the no-change colour is used. OrElse keeps CDbl
                                ' away from a non-numeric PO.
                                If oSymbol.BasePrice = 0 OrElse IsNumeric(oSymbol.PO) = False OrElse CDbl(oSymbol.PO) = 0 Then
                                    RefreshFontColor(oSymbol.Row, 4, NoChgColor)
                                Else
                                    'Set normal color
                                    If CDbl(oSymbol.PO) = oSymbol.Ceiling Then
                                        RefreshFontColor(oSymbol.Row, 4, CeilingColor)
                                    ElseIf CDbl(oSymbol.PO) = oSymbol.Floor Then
                                        RefreshFontColor(oSymbol.Row, 4, FloorColor)
                                    Else
                                        RefreshFontColor(oSymbol.Row, 4, GetCompareColor(oSymbol.BasePrice, oSymbol.PO))
                                    End If
                                End If
                                If IsNumeric(oSymbol.PO) AndAlso oSymbol.PO > 0 Then
                                    oGridList.TextMatrix(oSymbol.Row, 4) = Format(CDbl(oSymbol.PO), "#,##0.00")
                                Else
                                    oGridList.TextMatrix(oSymbol.Row, 4) = "N/A"
                                End If
                            End If
                        Next
                    End If
            End Select
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
            If tmClearPoBgColor IsNot Nothing Then tmClearPoBgColor.Stop()
        End Try
    End Sub
    ''' <summary>
    ''' The column 9 header is underlined only while DisplayPOVol is on. The header text is not
    ''' changed here.
    ''' </summary>
    Private Sub SetPOVolAccVolStyle()
        Try
            If DisplayPOVol Then
                oGridList.TextUnderlineMatrix(1, 9) = True
            Else
                oGridList.TextUnderlineMatrix(1, 9) = False
            End If
            Select Case ePoVolAccVolStyle
                Case enumAccVolPoVol.AccVol
                    If bLoaded And FlagGetWs Then
                        For Each oSymbol In oPages.ActivePage.Symbols
                            If oSymbol.Symbol <> "" AndAlso oSymbol.Bid <> "" Then
                                ' Volumes use a whole-number format, so 1234567 is shown as
                                ' "1,234,567".
                                oGridList.TextMatrix(oSymbol.Row, 9) = Format(oSymbol.AccVol, "#,##0")
                            End If
                        Next
                    End If
                ' This branch fills POVol text even when DisplayPOVol is off; only the background
                ' step checks that flag.
                Case enumAccVolPoVol.POVol
                    If bLoaded And FlagGetWs Then
                        For Each oSymbol In oPages.ActivePage.Symbols
                            If oSymbol.Symbol <> "" AndAlso oSymbol.Bid <> "" Then
                                oGridList.TextMatrix(oSymbol.Row, 9) = Format(oSymbol.POVol, "#,##0")
                            End If
                        Next
                    End If
            End Select
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
            If tmClearPoBgColor IsNot Nothing Then tmClearPoBgColor.Stop()
        End Try
    End Sub
    ''' <summary>
    ''' Switches column 3 between absolute and percentage change. Unlike the AVG/PO and volume
    ''' routines, it checks only bLoaded and not FlagGetWs.
    ''' </summary>
    Private Sub SetChgPChgStyle()
        Try
            Select Case eChgPChgStyle
                Case enumChgPChg.Chg
                    oGridList.TextMatrix(1, 3) = enumChgPChg.Chg.ToString
                    oGridList.TextUnderlineMatrix(1, 3) = True
                    If bLoaded Then
                        For Each oSymbol In oPages.ActivePage.Symbols
                            If oSymbol.Symbol <> "" AndAlso oSymbol.Bid <> "" Then
                                Dim foreColor As Color
                                If oSymbol.Prev = 0 AndAlso oSymbol.IPO = 0 Then
                                    foreColor = NoChgColor
                                Else
                                    ' The colour compares the change with zero, so its sign
                                    ' decides the colour. Symbols with neither Prev nor IPO get
                                    ' the no-change colour and show "N/A".
                                    foreColor = GetCompareColor(0, oSymbol.Chg)
                                End If
                                ' Each Chg cell is underlined and each %Chg cell is not, so the
                                ' cell style shows which mode is active.
                                oGridList.TextUnderlineMatrix(oSymbol.Row, 3) = True
                                If oSymbol.Prev = 0 AndAlso oSymbol.IPO = 0 Then
                                    oGridList.TextMatrix(oSymbol.Row, 3) = "N/A"
                                Else
                                    oGridList.TextMatrix(oSymbol.Row, 3) = Format(CDbl(oSymbol.Chg), "#,##0.00")
                                End If
                                RefreshFontColor(oSymbol.Row, 3, foreColor)
                                foreColor = Nothing
                            End If
                        Next
                    End If
                Case enumChgPChg.PChg
                    ' The header text is written as "%Chg" directly instead of coming from the
                    ' enum name.
                    oGridList.TextMatrix(1, 3) = "%Chg"
                    oGridList.TextUnderlineMatrix(1, 3) = True
                    If bLoaded Then
                        For Each oSymbol In oPages.ActivePage.Symbols
                            If oSymbol.Symbol <> "" AndAlso oSymbol.Bid <> "" Then
                                Dim foreColor As Color
                                If oSymbol.Prev = 0 AndAlso oSymbol.IPO = 0 Then
                                    foreColor = NoChgColor
                                Else
                                    foreColor = GetCompareColor(0, oSymbol.PChg)
                                End If
                                oGridList.TextUnderlineMatrix(oSymbol.Row, 3) = False
                                If oSymbol.Prev = 0 AndAlso oSymbol.IPO = 0 Then
                                    oGridList.TextMatrix(oSymbol.Row, 3) = "N/A"
                                Else
                                    oGridList.TextMatrix(oSymbol.Row, 3) = Format(CDbl(oSymbol.PChg), "#,##0.00")
                                End If
                                RefreshFontColor(oSymbol.Row, 3, foreColor)
                                foreColor = Nothing
                            End If
                        Next
                    End If
            End Select
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    Private Sub SetFont()
        Try
            ' A new Font object is created on every call. The grid gets the same name and size
            ' through its own properties.
            ComboBox_Autocomplete.Font = New Font(strFontName, intFontSize)
            oGridList.FontName = strFontName
            oGridList.FontSize = intFontSize
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Applies the background colour to the grid, the control, the picture box and the symbol
    ''' column.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            oGridList.BackColor = oBgColor
            Me.BackColor = oBgColor
            PictureBox1.BackColor = oBgColor
            'Set backcolor for symbol cell
            For l As Byte = 2 To oGridList.Rows
                oGridList.BackColorMatrix(l, 2) = oBgColor
            Next
            ' Columns 4 and 9 are repainted through their own routines because, in PO and POVol
            ' modes, they may need the PO background colour and not the plain one.
            SetPoAvgBgStyle()
            SetPOVolAccVolBgStyle()
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Turns the grid border on and colours it oGridColor. Unlike the other methods here, it has no
    ''' error handler.
    ''' </summary>
    Private Sub SetGridColor()
        oGridList.Border = True
        oGridList.BorderColor = oGridColor
    End Sub
    ''' <summary>
    ''' Pressing Escape only hides the editing combo box. Slot contents are left as they are.
    ''' </summary>
    Public Sub OnEsc()
        VisibleComboBox()
    End Sub
End Class
