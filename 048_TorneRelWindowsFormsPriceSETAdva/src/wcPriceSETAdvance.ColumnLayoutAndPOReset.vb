' Sizes, builds and saves the columns of a price grid, and clears PO values when the market status
' or a time window calls for it. A column's width starts as its measured header text plus padding.
' A saved layout in SaveColumn overrides it when that layout holds a positive width for the
' column. The layout is a set of "name;width" entries joined by "#", the same format SetSaveColumn
' writes back. LoadControl runs the one-time setup in a fixed order: it builds the column-name
' lists from enum names, then draws the header, rows and styling, and finally labels the PO
' headers from the current market status. The clearing routines write strMsgNA into the symbols of
' every page, but copy it into grid cells only for the active page.
Imports TorneRel.Libraries.Warrant
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.WebService
Imports System.Text

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns the measured width unless SaveColumn holds a match. The name is first mapped through
    ''' GetNameEnumByColumn, and PO/PC and volume aliases are folded onto the names SetSaveColumn
    ''' writes, so a layout saved under a "PC" header still matches. Each entry is compared trimmed
    ''' and case-insensitively, first against the mapped name and then against the original name.
    ''' For example, entry "PO Volume;70" gives 70, while "PO;0" is skipped because the width must
    ''' be above zero.
    ''' </summary>
    Private Function GetFavoritesColumnWidth(ByVal strColName As String) As Double
        Dim strColNameSource As String = strColName
        Dim dblColWidth As Double = GetWidthColumnByString(strColName)
        Try
            If SaveColumn <> "" Then
                Dim arrColInfo As String() = Split(SaveColumn, "#")
                strColName = GetNameEnumByColumn(strColName)
                If strColName = "PO" OrElse strColName = "PC" Then
                    ' An enum member's ToString gives its name, so both PO and PC collapse to
                    ' "PO", the key SetSaveColumn stores.
                    strColName = ParamPriceSETAdvance.PO.ToString
                ElseIf strColName = "POVol" OrElse strColName = "PCVol" _
                    OrElse strColName = "PO Vol" OrElse strColName = "PC Vol" _
                    OrElse strColName = "POVolume" OrElse strColName = "PCVolume" _
                    OrElse strColName = "PO Volume" OrElse strColName = "PC Volume" Then
                    strColName = "PO Volume"
                ElseIf strColName.ToLower = "atocvol" Then
                    strColName = "ATO/CVol"
                End If

                Dim arrTemp As String()
                Dim strColNameSearch As String = strColName.Trim().ToLower()
                Dim strColNameSourceSearch As String = strColNameSource.Trim().ToLower()
                Dim strColNameCheck As String
                For I As Integer = 0 To UBound(arrColInfo)
                    arrTemp = Split(arrColInfo(I), ";")
                    strColNameCheck = arrTemp(0).Trim().ToLower()
                    ' IsNumeric is checked before the numeric comparison, and AndAlso stops there,
                    ' so a non-numeric width never reaches the implicit conversion. An entry with
                    ' no ";" throws on arrTemp(1) instead, which ends the whole search and leaves
                    ' the measured width.
                    If strColNameCheck = strColNameSearch AndAlso IsNumeric(arrTemp(1)) AndAlso arrTemp(1) > 0 Then
                        dblColWidth = arrTemp(1)
                        Exit For
                    ElseIf strColNameCheck = strColNameSourceSearch AndAlso IsNumeric(arrTemp(1)) AndAlso arrTemp(1) > 0 Then
                        dblColWidth = arrTemp(1)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
        Return dblColWidth
    End Function
    ''' <summary>
    ''' Measures the text in the control's font with TextRenderer and adds padding: 23 for PO, PC,
    ''' Chg and %Chg, 60 for Time, 40 for Symbol, and 25 otherwise. For example, "Symbol" measured
    ''' at 30 px gives 70. On error it raises SendErrorMsg and returns 0.
    ''' </summary>
    Public Function GetWidthColumnByString(ByVal InputWidth As String) As Double
        Dim dblWidthResult As Double = 0
        Try
            Dim textSize As New SizeF()
            ' A new Font is built on every call, and Using disposes it once the text is measured.
            Using fontText As New Font(FontName, FontSize)
                textSize = CType(TextRenderer.MeasureText(InputWidth, fontText), SizeF)
            End Using
            If InputWidth = "PO" OrElse InputWidth = "PC" OrElse InputWidth = "Chg" OrElse InputWidth = "%Chg" Then
                dblWidthResult = textSize.Width + 23
            ElseIf InputWidth = ParamPriceSETAdvance.Time.ToString Then
                dblWidthResult = textSize.Width + 60
            ElseIf InputWidth = ParamPriceSETAdvance.Symbol.ToString Then
                dblWidthResult = textSize.Width + 40
            Else
                dblWidthResult = textSize.Width + 25
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function GetWidthColumnByString", ex.Message)
        End Try
        Return dblWidthResult
    End Function
    ''' <summary>
    ''' Adds one header column per entry of arrColNames with a placeholder width of 25. Bold is set
    ''' at column I + 1 because grid columns start at 1. The sort types are assigned after the loop
    ''' because GetColumnByName needs the columns to exist. If any lookup fails, the rest of the
    ''' setup below is skipped and only SendErrorMsg is raised.
    ''' </summary>
    Private Sub DrawHeadTable()
        Try
            For I As Single = 0 To arrColNames.Length - 1
                oGridList.AddColumn(GetNameColumnByEnum(arrColNames(I)), 25, m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.Center)
                oGridList.FontBoldMatrix(0, I + 1) = True
            Next
            oGridList.PolygonColor = m_FontHeaderColor
            oGridList.ColumnBorder3D = Border3DStyle.RaisedOuter
            oGridList.GetColumnByName(GetNameColumnByEnum(ParamPriceSETAdvance.Symbol.ToString())).TypeColumn = StockGridList.TypeColumnSort.String
            oGridList.GetColumnByName(GetNameColumnByEnum(ParamPriceSETAdvance.Flag.ToString())).TypeColumn = StockGridList.TypeColumnSort.String
            oGridList.GetColumnByName(GetNameColumnByEnum(ParamPriceSETAdvance.Time.ToString())).TypeColumn = StockGridList.TypeColumnSort.DateHHmmss
            oGridList.GetColumnByName(GetNameColumnByEnum(ParamPriceSETAdvance.Industry.ToString())).TypeColumn = StockGridList.TypeColumnSort.String
            oGridList.GetColumnByName(GetNameColumnByEnum(ParamPriceSETAdvance.Sector.ToString())).TypeColumn = StockGridList.TypeColumnSort.String
            oGridList.GetColumnByName(GetNameColumnByEnum(ParamPriceSETAdvance.ExpirDate_W.ToString())).TypeColumn = StockGridList.TypeColumnSort.DateddMMyyyy

            ' An empty SaveColumn means there is no stored layout, so ColumnList falls back to the
            ' default enum list and the default editor. Otherwise the editor is built from the
            ' saved template.
            If SaveColumn = "" Then
                ColumnList = ColumnListDefault
                InitEditColumnDefault()
            Else
                InitEditColumnTemplate()
            End If

            oGridList.PictureBox = PictureBox1
            oGridList.AutoScrollBar = True
            oGridList.ColumnHeaderVisible = True
            oGridList.CanSelectionRow = False
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub DrawHeadTable ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Splits the ";"-joined strings from SetColumnBegin into lists, so SetColumnBegin must run
    ''' first. The lists are appended to, never cleared, so a second call would duplicate entries;
    ''' LoadControl's bLoaded guard runs it once.
    ''' </summary>
    Private Sub ChgStringToList()
        Try
            Dim arrTemp As String() = ColumnListDefault.Split(";"c)
            For I As Integer = 0 To UBound(arrTemp)
                listColumnDefault.Add(arrTemp(I))
            Next
            Dim arrTemp23 As String() = ColumnBackList.Split(";"c)
            For I As Integer = 0 To UBound(arrTemp23)
                listColumnBacklist.Add(arrTemp23(I))
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ChgStringToList ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Read by SetColumnBegin to choose which default column enum to use. The setter stores the
    ''' value only and has no other effect.
    ''' </summary>
    Public Property OpenType As enumSymbolType
        Get
            Return oOpenType
        End Get
        Set(ByVal value As enumSymbolType)
            If oOpenType <> value Then
                oOpenType = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds ";"-joined lists from enum member names, so renaming or reordering those enums
    ''' changes the default columns and the names stored in layouts. SetMai uses
    ''' enumColDefaultDisplay and every other type uses the Tfex enum. The no-display list always
    ''' comes from enumColNoDisplay.
    ''' </summary>
    Private Sub SetColumnBegin()
        Try
            If OpenType = enumSymbolType.SetMai Then
                ColumnListDefault = (String.Join(";", [Enum].GetNames(GetType(enumColDefaultDisplay))))
            Else
                ColumnListDefault = (String.Join(";", [Enum].GetNames(GetType(enumColDefaultDisplayTfex))))
            End If

            ColumnBackList = (String.Join(";", [Enum].GetNames(GetType(enumColNoDisplay))))

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetColumnBegin ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Writes each grid column as "name;width" joined by "#", the format GetFavoritesColumnWidth
    ''' reads. The current PO header (strPOPC) is saved as "PO", its volume column as "PO Volume",
    ''' and Off/Ask labels as Off/OffVol names, so the saved string does not depend on the market
    ''' status. For example, Symbol at 70 and a "PC" header at 55 give "Symbol;70#PO;55". It returns
    ''' "" when the grid is Nothing, has no columns, or fails.
    ''' </summary>
    Public Function SetSaveColumn() As String
        Dim oSaveColumn As New StringBuilder
        Dim strResult As String = ""
        Dim strColName As String = ""
        Dim bHasCell As Boolean = False
        Try
            If Not oGridList Is Nothing AndAlso oGridList.Columns.Count > 0 Then
                For Each col In oGridList.ListColumnName
                    bHasCell = True
                    strColName = col.Name
                    If strColName = strPOPC Then
                        strColName = "PO"
                    End If


                    Select Case strColName
                        Case "Off/Ask1"
                            strColName = "Off1"
                        Case "Off/Ask2"
                            strColName = "Off2"
                        Case "Off/Ask3"
                            strColName = "Off3"
                        Case "Off/Ask4"
                            strColName = "Off4"
                        Case "Off/Ask5"
                            strColName = "Off5"
                        Case "Off/Ask6"
                            strColName = "Off6"
                        Case "Off/Ask7"
                            strColName = "Off7"
                        Case "Off/Ask8"
                            strColName = "Off8"
                        Case "Off/Ask9"
                            strColName = "Off9"
                        Case "Off/Ask10"
                            strColName = "Off10"


                        Case "Off/AskVol1"
                            strColName = "OffVol1"
                        Case "Off/AskVol2"
                            strColName = "OffVol2"
                        Case "Off/AskVol3"
                            strColName = "OffVol3"
                        Case "Off/AskVol4"
                            strColName = "OffVol4"
                        Case "Off/AskVol5"
                            strColName = "OffVol5"
                        Case "Off/AskVol6"
                            strColName = "OffVol6"
                        Case "Off/AskVol7"
                            strColName = "OffVol7"
                        Case "Off/AskVol8"
                            strColName = "OffVol8"
                        Case "Off/AskVol9"
                            strColName = "OffVol9"
                        Case "Off/AskVol10"
                            strColName = "OffVol10"
                        ' Matches the volume header label that SetDisplayPOPC writes, which is
                        ' strPOPC followed by "Vol".
                        Case strPOPC & "Vol"
                            strColName = "PO Volume"
                    End Select

                    oSaveColumn.Append(strColName)
                    oSaveColumn.Append(";")
                    oSaveColumn.Append(col.Width)
                    oSaveColumn.Append("#")
                Next
                ' Drops the trailing "#". The bHasCell guard keeps Remove from running on an empty
                ' builder, where a start index of -1 would throw.
                If bHasCell Then
                    oSaveColumn.Remove(oSaveColumn.Length - 1, 1)
                    strResult = oSaveColumn.ToString
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function SetSaveCoulumn ", ex.Message)
        End Try
        Return strResult
    End Function

    Public Sub SetMPTime(ByVal strRet As String)

    End Sub

    Public Sub SetAtoAtoTime(ByVal strRet As String)

    End Sub

    ''' <summary>
    ''' Sets PO to strMsgNA for every symbol on every page. Only the symbol data changes; no grid
    ''' cell is updated here.
    ''' </summary>
    Private Sub ClearAllPO()
        Try
            For Each Page As clsListOfSymbols In oPages.ListOfSymbols
                For Each sym As Integer In Page.Symbols.Keys
                    Page.Symbols.Item(sym).PO = strMsgNA
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ClearAllPO ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Moves the active symbol up one row. From row 1 it jumps to the entry that FindIndexOf
    ''' returns for oGridList.Rows. In SmartRanking mode the grid is then re-sorted. There is no Try
    ''' block, so errors propagate to the caller.
    ''' </summary>
    Private Sub CheckStepAgian()
        Dim row As Integer = oPages.ActiveSymbol.Row
        If row = 1 Then
            oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(oGridList.Rows)
        Else
            oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(row - 1)
        End If
        If ControlType = enumControlType.SmartRanking Then
            SortCurrentColumn()
        End If
    End Sub

    ''' <summary>
    ''' Treats "&lt;" and "&gt;" as separators. For example, "&lt;A&gt;&lt;B&gt;" becomes ";A;;B;"
    ''' and splits into "", "A", "", "B", "". Empty pieces are skipped. It returns True as soon as a
    ''' piece is found in arrSign or arrRightBenefit, and False otherwise or on error.
    ''' </summary>
    Private Function CheckCursorFlag(ByVal strFlag As String) As Boolean
        Dim arrcheck As String() = Nothing
        Try
            strFlag = Trim(strFlag.Replace("<", ";"))
            strFlag = Trim(strFlag.Replace(">", ";"))
            arrcheck = Split(strFlag, ";")

            For I As Integer = 0 To arrcheck.Length - 1
                If arrcheck(I) <> "" AndAlso arrSign.Contains(arrcheck(I)) Then
                    Return True
                End If
            Next

            For I As Integer = 0 To arrcheck.Length - 1
                If arrcheck(I) <> "" AndAlso arrRightBenefit.Contains(arrcheck(I)) Then
                    Return True
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function CheckCursorFlag ", ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Looks up the header label for CurMarketStatus in dictDisplayPOPC, and uses "PO" when the
    ''' status is empty or unknown. The label goes into row 0 of the PO column, and the label plus
    ''' "Vol" into the volume column. For example, a status mapped to "PC" gives the headers "PC"
    ''' and "PCVol".
    ''' </summary>
    Private Sub SetDisplayPOPC()
        Try
            Dim strPO As String = "PO"

            If CurMarketStatus <> "" AndAlso dictDisplayPOPC.ContainsKey(CurMarketStatus) Then
                strPO = dictDisplayPOPC(CurMarketStatus)
            End If
            ' Grid columns count from 1 (idx), one past the ParamPriceSETAdvance field number.
            oGridList.TextMatrix(0, idx.PO) = strPO
            oGridList.TextMatrix(0, idx.POVolume) = strPO & "Vol"
            ' SetSaveColumn reads strPOPC to map the current labels back to the stored names, so
            ' it must match the header just written.
            strPOPC = strPO
            ' During LoadControl's first call bLoaded is still False, so the repaint here is
            ' skipped and the Finally block there repaints instead.
            If bLoaded Then
                Try
                    PictureBox1.Refresh()
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetDisplayPOPC ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Clears PO and POVolume on Tfex symbols in every page. Grid cells are updated only when the
    ''' page is the active one, found by comparing list positions. Rows whose Symbol cell is empty
    ''' are left alone.
    ''' </summary>
    Private Sub ClearAllPoSymbolTFEX()
        Try
            For Each Page As clsListOfSymbols In oPages.ListOfSymbols
                For Each sym As clsSymbol In Page.Symbols.Values
                    If sym.Symbol <> "" AndAlso sym.SymbolType = enumSymbolType.Tfex Then
                        sym.PO = strMsgNA
                        sym.POVolume = strMsgNA
                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(Page) Then
                            If oGridList.TextMatrix(sym.Row, idx.Symbol) <> "" Then
                                oGridList.TextMatrix(sym.Row, idx.PO) = sym.PO
                                oGridList.TextMatrix(sym.Row, idx.POVolume) = sym.POVolume
                            End If
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg(" Sub ClearAllPoSymbolTFEX ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same as ClearAllPoSymbolTFEX, but it selects SetMai symbols instead.
    ''' </summary>
    Private Sub ClearAllPoSymbolSET()
        Try
            For Each Page As clsListOfSymbols In oPages.ListOfSymbols
                For Each sym As clsSymbol In Page.Symbols.Values
                    If sym.Symbol <> "" AndAlso sym.SymbolType = enumSymbolType.SetMai Then
                        sym.PO = strMsgNA
                        sym.POVolume = strMsgNA
                        If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(Page) Then
                            If oGridList.TextMatrix(sym.Row, idx.Symbol) <> "" Then
                                oGridList.TextMatrix(sym.Row, idx.PO) = sym.PO
                                oGridList.TextMatrix(sym.Row, idx.POVolume) = sym.POVolume
                            End If
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg(" Sub ClearAllPoSymbolSET ", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Clears PO and POVolume when POTime is not a date or its time of day falls outside oitem's
    ''' start–end window. When bRefresh is True, RefreshTextMatrix updates the grid; otherwise the
    ''' cells are written directly. Symbols with an empty name are ignored.
    ''' </summary>
    Private Sub ResetPO(ByRef Symbol As clsSymbol, ByVal oitem As clsTimeItem, ByVal bRefresh As Boolean)
        Try
            If Symbol.Symbol = "" Then

            Else
                ' Times are compared as "HH:mm:ss" text, which orders correctly because the hours
                ' are zero-padded and 24-hour. For example, POTime 09:55:10 against the window
                ' 09:30:00–09:55:00 is greater than "09:55:00", so it is cleared. When POTime is
                ' not a date, OrElse stops before oitem's times are parsed.
                If Not IsDate(Symbol.POTime) OrElse CDate(Symbol.POTime).ToString("HH:mm:ss") < CDate(oitem.StartTime).ToString("HH:mm:ss") OrElse CDate(Symbol.POTime).ToString("HH:mm:ss") > CDate(oitem.EndTime).ToString("HH:mm:ss") Then
                    Symbol.PO = strMsgNA
                    Symbol.POVolume = strMsgNA
                    If Symbol.Symbol <> "" Then
                        ' The row is only written when grid column 1 of that row has text.
                        If oGridList.TextMatrix(Symbol.Row, 1) <> "" Then
                            If bRefresh Then
                                RefreshTextMatrix(Symbol.Row, idx.PO, strMsgNA)
                                RefreshTextMatrix(Symbol.Row, idx.POVolume, strMsgNA)
                            Else
                                oGridList.TextMatrix(Symbol.Row, idx.PO) = strMsgNA
                                oGridList.TextMatrix(Symbol.Row, idx.POVolume) = strMsgNA
                            End If

                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(" Sub ResetPO ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on "SC" messages. It clears SetMai PO values when the dictDisplayATOATC entry for
    ''' the current status has ClearPOPC set; every other message type is ignored.
    ''' </summary>
    Private Sub SetActivePOTimeDataIn(ByVal strTypeMsg As String)
        Try
            If strTypeMsg = "SC" Then
                If CurMarketStatus <> "" AndAlso dictDisplayATOATC.ContainsKey(CurMarketStatus) AndAlso dictDisplayATOATC(CurMarketStatus).ClearPOPC Then
                    ClearAllPoSymbolSET()
                End If
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg(" Sub SetActivePOTimeDataIn ", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' One-time setup guarded by bLoaded. The flag is set in Finally, so a failure partway through
    ''' is never retried, and the grid is still repainted.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then

                btnOldSS.Visible = False
                btnSSNew.Visible = False

                If KeyAuth.Trim.ToLower = "98-usera".Trim.ToLower OrElse KeyAuth.Trim.ToLower = "98-userb".Trim.ToLower Then
                End If

                ' The order matters. Column strings must exist before ChgStringToList, the header
                ' before rows and styling, and the header row before SetDisplayPOPC writes its
                ' labels.
                SetColumnBegin()
                SetArrTextColumn()
                SetMinColumnWidth()
                VisibleComboBox()

                ChgStringToList()
                DrawHeadTable()
                DrawRow()
                SetBgColor()
                SetFont()
                SetGridColor()
                SetSortHeaderBgColor()
                initialAutoComplete()

                If ControlType = enumControlType.SmartRanking Then
                    SortCurrentColumn()
                End If

                RaiseEvent GetDateTimeServer()
                SetDisplayPOPC()

                ' After the grid is ready, it starts the TFEX data request, resets bGetWs, and
                ' sends an asynchronous request through wsDesc.
                RaiseEvent StartGetWs("", "TFEX")
                bGetWs = False
                wsDesc.ReturnValueAsync(KeyAuth, "0046", "")

                SetPOPOVolumeBgStyle(Nothing)

            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl ", ex.Message)
        Finally
            ' Runs even after an error, so the control paints whatever setup completed and bLoaded
            ' blocks any second attempt.
            PictureBox1.Refresh()
            bLoaded = True
        End Try
    End Sub

    Private Sub wcPriceSETAdvance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Passes the user control's wheel events to oGridList so the grid scrolls. Errors are reported
    ''' through SendErrorMsg.
    ''' </summary>
    Private Sub wcPriceSETAdvance_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            oGridList.OnMouseWheel(sender, e)
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub wcPriceSETAdvance_MouseWheel ", ex.Message)
        End Try
    End Sub

End Class
