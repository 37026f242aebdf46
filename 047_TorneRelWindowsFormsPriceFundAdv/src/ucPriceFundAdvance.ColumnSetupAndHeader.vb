' Builds and maintains the column layout of the grid oGridList, which is drawn into PictureBox1.
' DrawHeadTable adds one header column per arrColNames code, then either lays out the default
' column list or replays a saved template. Column lists are ';'-separated codes (ColumnList,
' ColumnListDefault, ColumnBackList), and a saved layout in SaveColumn is "name;width" pairs
' joined by '#', the form SetSaveColumn writes and InitEditColumnTemplate and
' GetFavoritesColumnWidth read. Each layout path fills ListShowColumn, which SetVisibleColumn then
' uses to show or hide every grid column and size it from measured text plus per-column padding.
' The shared strPOPC, chosen from the market status by SetDisplayPOPC, decides which column
' SetSaveColumn stores as "PO".
Imports TorneRel.Libraries.StockGridView

Partial Public Class ucPriceFundAdvance
    Inherits System.Windows.Forms.UserControl

    'Indicators Var

    'ByMe

#Region " Events and Declarations "

#End Region

#Region " Initial "

#Region " Col Width "

    ''' <summary>
    ''' Lays out the columns in ColumnList. Each ';'-separated code is mapped to its column name and
    ''' given a measured width no smaller than the arrMinWidthColumn entry at the same position. The
    ''' column is then registered through InitialEditColumn and its name added to ListShowColumn.
    ''' Visibility and the PO/PC label are applied only after the loop, because SetVisibleColumn
    ''' reads the whole of ListShowColumn.
    ''' </summary>
    Private Sub InitEditColumnDefault()
        Dim iCol As Single, sName As String, ColumnDefaultArray() As String = Nothing, UseColumnWidth As Double = 0
        Dim sTmp As String, sCellValue As String = ""
        Dim IsPoPc As Boolean = False
        Dim sPOPC As String = ""

        Try

            ' ListShowColumn and ListColumnName are both rebuilt from scratch, so no column from
            ' an earlier layout is carried over.
            ListShowColumn.Clear()

            ColumnDefaultArray = ColumnList.Split(";"c)

            oGridList.ListColumnName.Clear()

            For iCol = 0 To ColumnDefaultArray.Length - 1
                ' Each entry has its own try, so a bad entry (for instance one past the end of
                ' arrMinWidthColumn) is logged and skipped while the rest are still laid out.
                Try
                    IsPoPc = False
                    sPOPC = ""

                    sCellValue = ColumnDefaultArray(iCol)
                    sPOPC = sCellValue

                    UseColumnWidth = GetWidthColumnByString(GetNameColumnByEnum(sCellValue))
                    ' Example: a code measuring 70 with a minimum of 90 at its position gets 90,
                    ' while one measuring 120 keeps 120.
                    If UseColumnWidth < arrMinWidthColumn(iCol) Then
                        UseColumnWidth = arrMinWidthColumn(iCol)
                    End If

                    Call oGridList.InitialEditColumn(GetNameColumnByEnum(sCellValue), UseColumnWidth, StockGridList.TypeColumnSort.None)

                    If IsPoPc Then
                        ListShowColumn.Add(sPOPC)
                    Else
                        ListShowColumn.Add(GetNameColumnByEnum(sPOPC))
                    End If
                Catch ex As Exception
                    Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
                    sTmp = ""
                End Try
            Next iCol

            Call SetVisibleColumn()

            Call SetDisplayPOPC() '2023-03-01 For Warrant

        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Re-lays out ColumnList against columns that already exist in the grid, and skips codes with
    ''' no matching column. A column that is currently hidden gets its measured default width, while
    ''' a visible one keeps its present width. Ends by redrawing PictureBox1 once the control is
    ''' loaded.
    ''' </summary>
    Private Sub InitEditColumnCustomize()
        Dim bChkSave As Boolean = True
        Dim col As clsColumn = Nothing

        Dim UseColumnWidth As Double = 0
        Dim sName As String, sCellValue As String = ""
        Dim ColumnCustomizeArr() As String = Nothing

        Dim iCol As Single

        Dim IsPoPc As Boolean = False
        Dim sPOPC As String = ""

        Try
            ListShowColumn.Clear()

            ColumnCustomizeArr = ColumnList.Split(";"c)

            oGridList.ListColumnName.Clear()

            For iCol = 0 To ColumnCustomizeArr.Length - 1
                Try
                    IsPoPc = False
                    sPOPC = ""

                    sCellValue = ColumnCustomizeArr(iCol)
                    sPOPC = sCellValue
                    col = oGridList.GetColumnByName(GetNameColumnByEnum(sCellValue))

                    If col IsNot Nothing Then
                        If col.Visible = False Then
                            UseColumnWidth = GetWidthColumnByString(GetNameColumnByEnum(sCellValue))

                        ElseIf col.Visible = True Then
                            UseColumnWidth = col.Width

                        End If

                        Call oGridList.InitialEditColumn(GetNameColumnByEnum(sCellValue), UseColumnWidth, StockGridList.TypeColumnSort.None)

                        If IsPoPc Then
                            ListShowColumn.Add(sPOPC)
                        Else
                            ' The six offer codes go into ListShowColumn as raw codes rather than
                            ' mapped names. These are the same short codes that SetSaveColumn
                            ' writes for the Off/Ask columns.
                            Select Case sPOPC
                                Case "Off1", "Off2", "Off3", "OffVol1", "OffVol2", "OffVol3"
                                    ListShowColumn.Add(sPOPC)
                                Case Else
                                    ListShowColumn.Add(GetNameColumnByEnum(sPOPC))
                            End Select
                        End If
                    End If

                Catch ex As Exception
                    Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
                End Try
            Next iCol

            Call SetVisibleColumn()

            Call SetDisplayPOPC() '2023-03-01 For Warrant

        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        Finally
            ' The redraw is skipped until bLoaded is set.
            If bLoaded Then
                Me.PictureBox1.Refresh()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Replays SaveColumn, whose entries are "code;width" joined by '#'. Each entry becomes an edit
    ''' column at its stored width, and ColumnList is rebuilt from the entries' enum names in saved
    ''' order. Example: "A;80#B;120" gives two columns with widths 80 and 120 and puts "A" and "B"
    ''' in ListShowColumn. An entry without ';' throws on ary(1); the single outer catch logs it, so
    ''' the replay ends there and ColumnList is left unchanged.
    ''' </summary>
    Private Sub InitEditColumnTemplate()
        Dim ary() As String

        Dim sb As New Text.StringBuilder

        Dim aryColInTemplate() As String
        Dim iCol As Integer

        Try
            ListShowColumn.Clear()

            aryColInTemplate = SaveColumn.Split("#"c)

            For iCol = 0 To UBound(aryColInTemplate)
                ary = aryColInTemplate(iCol).Split(";"c)
                Call oGridList.InitialEditColumn(GetNameColumnByEnum(ary(0)), ary(1), StockGridList.TypeColumnSort.None)

                sb.Append(GetNameEnumByColumn(ary(0)))
                sb.Append(";")

                ListShowColumn.Add(ary(0))
            Next

            ' Drops the trailing ';' left by the loop.
            sb.Remove(sb.Length - 1, 1)
            ColumnList = sb.ToString()

            Call SetVisibleColumn()

        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Walks every grid column and clears DrawPolygon. The column named by CurrentSortColumn,
    ''' compared without regard to case, becomes the grid's sort column with CurrentSortType. A
    ''' column is shown only if its name is in ListShowColumn; a shown column's width is recomputed
    ''' from measured text when there is no saved layout, otherwise from GetFavoritesColumnWidth.
    ''' Hidden columns keep their width.
    ''' </summary>
    Private Sub SetVisibleColumn()
        Dim colName As String = ""
        Try
            For Each col As clsColumn In oGridList.Columns
                colName = col.Name
                col.DrawPolygon = False

                If CurrentSortColumn <> "" Then
                    If CurrentSortColumn.ToUpper = colName.ToUpper Then
                        oGridList.TypeSorting = CurrentSortType
                        oGridList.CurrentColumnSort = col
                    End If
                End If

                ' The lookup uses the name as stored, so a ListShowColumn entry must equal the
                ' grid column's name for that column to be shown.
                If ListShowColumn.Contains(colName) Then
                    col.Visible = True

                    If SaveColumn = "" Then
                        col.Width = GetWidthColumnByString(col.Name)
                    Else
                        col.Width = GetFavoritesColumnWidth(col.Name)
                    End If
                Else
                    col.Visible = False
                End If
            Next
        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Returns the saved width for a column, falling back to its measured width. Each SaveColumn
    ''' entry is matched, ignoring case and surrounding spaces, against both the column's enum name
    ''' and its display name, and the first match whose width is numeric and above zero wins.
    ''' Example: with "X;0#X;95" the first entry is passed over and 95 is returned.
    ''' </summary>
    Private Function GetFavoritesColumnWidth(strColName As String) As Double
        Dim strtemp As String = strColName

        ' The fallback is assigned first, so a caught error (such as an entry without ';') still
        ' returns the measured width.
        GetFavoritesColumnWidth = GetWidthColumnByString(strColName)

        Dim arr() As String
        Dim aryColInTemplate() As String
        Dim iCol As Integer

        Dim sCol As String
        Dim s1 As String
        Dim s2 As String
        Try
            If Me.SaveColumn <> "" Then
                aryColInTemplate = Split(Me.SaveColumn, "#")
                strColName = GetNameEnumByColumn(strColName)
                s1 = strColName.Trim.ToLower
                s2 = strtemp.Trim.ToLower
                For iCol = 0 To UBound(aryColInTemplate)
                    arr = Split(aryColInTemplate(iCol), ";")
                    sCol = arr(0).Trim.ToLower
                    If sCol = s1 AndAlso IsNumeric(arr(1)) AndAlso CDec(arr(1)) > 0 Then
                        GetFavoritesColumnWidth = CDbl(arr(1))
                        Exit For
                    ElseIf sCol = s2 AndAlso IsNumeric(arr(1)) AndAlso CDec(arr(1)) > 0 Then
                        GetFavoritesColumnWidth = CDbl(arr(1))
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Function

    ''' <summary>
    ''' Measures the text in FontName at FontSize and adds padding by column. The padding is 23 for
    ''' PO and PC, 80 for the Date name, 100 for the Symbol name, 60 for Fund Type, NAV, %Chg and
    ''' Chg, and 30 for anything else. All comparisons ignore case and surrounding spaces. Example:
    ''' "NAV" measuring 28 pixels gives 88. Returns 0 if measuring fails.
    ''' </summary>
    Public Function GetWidthColumnByString(ByVal InputWidth As String) As Double
        GetWidthColumnByString = 0
        Try
            Dim sizeMax As New SizeF()
            ' The font is disposed as soon as the text has been measured.
            Using fntOfPage As New Font(FontName, FontSize)
                sizeMax = TextRenderer.MeasureText(InputWidth, fntOfPage)
            End Using

            If (InputWidth).Trim.ToUpper = ("PO").Trim.ToUpper OrElse (InputWidth).Trim.ToUpper = ("PC").Trim.ToUpper Then
                GetWidthColumnByString = sizeMax.Width + 23
            ElseIf InputWidth.Trim.ToUpper = ParamPriceFundAdvance.Date.ToString.Trim.ToUpper Then
                GetWidthColumnByString = sizeMax.Width + 80
            ElseIf InputWidth.Trim.ToUpper = ParamPriceFundAdvance.Symbol.ToString.Trim.ToUpper Then
                GetWidthColumnByString = sizeMax.Width + 100
            ElseIf (InputWidth).Trim.ToUpper = ("Fund Type").Trim.ToUpper Then
                GetWidthColumnByString = sizeMax.Width + 60
            ElseIf (InputWidth).Trim.ToUpper = ("NAV").Trim.ToUpper Then
                GetWidthColumnByString = sizeMax.Width + 60
            ElseIf (InputWidth).Trim.ToUpper = ("%Chg").Trim.ToUpper Then
                GetWidthColumnByString = sizeMax.Width + 60
            ElseIf (InputWidth).Trim.ToUpper = ("Chg").Trim.ToUpper Then
                GetWidthColumnByString = sizeMax.Width + 60
            Else
                GetWidthColumnByString = sizeMax.Width + 30
            End If
        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Function

#End Region

#Region " Draw Grid "

    ''' <summary>
    ''' Creates one header column per arrColNames code, then applies the layout: with no saved
    ''' layout ColumnList is reset to the default list, otherwise the SaveColumn template is
    ''' replayed. The columns must be added first, because the layout steps look up and show or hide
    ''' the grid's existing columns. Finally binds the grid to PictureBox1 with auto scroll bars, a
    ''' visible header and row selection turned off.
    ''' </summary>
    Private Sub DrawHeadTable()
        Dim Col As Single

        Try
            For Col = 0 To arrColNames.Length - 1
                ' 25 is only the starting width; the layout step that follows resizes the columns
                ' it shows.
                Call oGridList.AddColumn(GetNameColumnByEnum(arrColNames(Col)), 25, m_FontHeaderColor, m_HeaderBgColor, StockGridList.TextAlign.Center)
                ' Header cells are row 0 of the bold matrix, and the column index there is one
                ' more than Col.
                oGridList.FontBoldMatrix(0, (Col + 1)) = True
            Next Col

            oGridList.PolygonColor = m_FontHeaderColor
            oGridList.ColumnBorder3D = Border3DStyle.RaisedOuter

            If SaveColumn = "" Then
                ColumnList = ColumnListDefault
                Call InitEditColumnDefault()
            Else
                Call InitEditColumnTemplate()
            End If

            oGridList.PictureBox = Me.PictureBox1
            oGridList.AutoScrollBar = True
            oGridList.ColumnHeaderVisible = True
            oGridList.CanSelectionRow = False

        Catch ex As Exception
            mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Appends the codes in ColumnListDefault and ColumnBackList to listColumnDefault and
    ''' listColumnBacklist, adding to whatever the lists already hold. It then appends to
    ''' listColumnBacklist every enumColDefaultFund indicator that DisplayIndicators does not
    ''' request. As a result, only requested indicators stay out of the back list.
    ''' </summary>
    Private Sub ChgStringToList()
        Dim arrColumn As String()
        Dim arrBackColumn As String()

        Dim iCol As Integer

        Dim strDisplayIndicators As String = ""
        Dim arrDisplayIndicators As String()
        Dim dictColIndicatorsDefault As Dictionary(Of String, String)
        Dim strColName As String = ""
        Dim iIndex As Integer
        Try

            arrColumn = ColumnListDefault.Split(";"c)
            For iCol = 0 To UBound(arrColumn)
                listColumnDefault.Add(arrColumn(iCol))
            Next

            arrBackColumn = ColumnBackList.Split(";"c)
            For iCol = 0 To UBound(arrBackColumn)
                listColumnBacklist.Add(arrBackColumn(iCol))
            Next

            'Edited 2015-08-27 ---
            strDisplayIndicators = ""
            arrDisplayIndicators = Nothing
            dictColIndicatorsDefault = New Dictionary(Of String, String)
            strColName = ""
            If DisplayIndicators <> "" Then
                ' '|', ',' and ':' are all treated as ';', so "A|B,C:D" yields the four codes A,
                ' B, C and D.
                strDisplayIndicators = Trim(DisplayIndicators.Replace("|", ";").Replace(",", ";").Replace(":", ";")) 'Edited 2015-12-15
                arrDisplayIndicators = Split(strDisplayIndicators, ";", , CompareMethod.Text)
                If arrDisplayIndicators IsNot Nothing AndAlso arrDisplayIndicators.Length > 0 Then
                    For iIndex = 0 To UBound(arrDisplayIndicators)
                        If arrDisplayIndicators(iIndex).Trim <> "" Then
                            strColName = GetNameColumnByEnum(arrDisplayIndicators(iIndex).Trim)
                            ' Codes that map to no column, or to a column that is not an
                            ' indicator, are ignored.
                            If strColName <> "" AndAlso mdlFunctions.IsIndicator(strColName) Then
                                ' Keys are the trimmed codes as written. The dictionary compares
                                ' keys with case, so a code must match the enum name's case to
                                ' keep its indicator out of the back list.
                                If Not dictColIndicatorsDefault.ContainsKey(arrDisplayIndicators(iIndex).Trim) Then
                                    dictColIndicatorsDefault.Add(arrDisplayIndicators(iIndex).Trim, strColName)
                                End If
                            End If
                        End If
                    Next iIndex
                End If
            End If

            ' Every enumColDefaultFund name is checked, and any indicator not collected above is
            ' appended to the back list.
            strDisplayIndicators = String.Join(";", [Enum].GetNames(GetType(enumColDefaultFund)))
            If strDisplayIndicators IsNot Nothing AndAlso strDisplayIndicators.Trim <> "" Then
                arrDisplayIndicators = Split(strDisplayIndicators, ";", , CompareMethod.Text)
                If arrDisplayIndicators IsNot Nothing AndAlso arrDisplayIndicators.Length > 0 Then
                    For iIndex = 0 To UBound(arrDisplayIndicators)
                        If arrDisplayIndicators(iIndex).Trim <> "" Then
                            strColName = GetNameColumnByEnum(arrDisplayIndicators(iIndex).Trim)
                            If strColName <> "" AndAlso mdlFunctions.IsIndicator(strColName) Then
                                If Not dictColIndicatorsDefault.ContainsKey(arrDisplayIndicators(iIndex).Trim) Then
                                    Me.listColumnBacklist.Add(arrDisplayIndicators(iIndex).Trim)
                                End If
                            End If
                        End If
                    Next iIndex
                End If
            End If
            '-- End Edited 2015-08-27 ---

        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Symbol type the control was opened for. Setting it only stores the value, and only when the
    ''' value differs.
    ''' </summary>
    Public Property OpenType() As enumSymbolType
        Get
            Return oOpenType
        End Get
        Set(value As enumSymbolType)
            If oOpenType <> value Then
                oOpenType = value
            End If
        End Set
    End Property

#Region " Main "
    ''' <summary>
    ''' Builds the default and back column lists from the names of enumColDefaultDisplay and
    ''' enumColNoDisplay, joined by ';'. [Enum].GetNames orders names by underlying value, so that
    ''' order becomes the default column order read by ChgStringToList and DrawHeadTable.
    ''' </summary>
    Private Sub SetColumnBegin()
        Try
            Me.ColumnListDefault = String.Join(";", [Enum].GetNames(GetType(enumColDefaultDisplay)))
            Me.ColumnBackList = String.Join(";", [Enum].GetNames(GetType(enumColNoDisplay)))
        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Writes ListColumnName out in the "name;width#name;width" form that is read back from
    ''' SaveColumn. Each name is normalised through its enum name and back. The column matching
    ''' strPOPC is stored as "PO", its volume column as "PO Volume", and the Off/Ask columns as Off1
    ''' to Off3 and OffVol1 to OffVol3. Returns an empty string when there is no grid, no grid
    ''' column, or nothing in ListColumnName.
    ''' </summary>
    Public Function SetSaveColumn() As String
        Dim sbText As New Text.StringBuilder
        Dim sTmpText As String = ""
        Dim strCompare As String = ""
        Dim IsFound As Boolean = False
        Try
            If oGridList Is Nothing Then Return sTmpText

            If oGridList.Columns.Count = 0 Then Return sTmpText

            For Each Col As clsColumn In oGridList.ListColumnName
                IsFound = True

                strCompare = GetNameColumnByEnum(GetNameEnumByColumn(Col.Name))
                ' Whichever label strPOPC holds for the current market status, the column is saved
                ' as "PO`, so the saved name does not depend on the label in effect when saving.
                If strCompare = strPOPC Then strCompare = "PO"

                Select Case strCompare
                    Case "Off/Ask1"
                        strCompare = "Off1"
                    Case "Off/Ask2"
                        strCompare = "Off2"
                    Case "Off/Ask3"
                        strCompare = "Off3"
                    Case "Off/AskVol1"
                        strCompare = "OffVol1"
                    Case "Off/AskVol2"
                        strCompare = "OffVol2"
                    Case "Off/AskVol3"
                        strCompare = "OffVol3"
                    ' Example: with strPOPC set to "PC", a "PCVol" column is saved as "PO Volume".
                    Case strPOPC + "Vol"
                        strCompare = "PO Volume"
                End Select

                sbText.Append(strCompare)
                sbText.Append(";")
                sbText.Append(Col.Width)
                sbText.Append("#")
            Next Col

            If IsFound Then
                ' Removes the trailing '#'. For example, two columns might give "PO;45#Off1;60".
                sbText.Remove(sbText.Length - 1, 1)
                sTmpText = sbText.ToString
            End If

        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try

        Return sTmpText
    End Function

    ''' <summary>
    ''' Moves the active symbol one row up. From row 1 it wraps to oGridList.Rows, otherwise it
    ''' moves to the previous row; both targets are looked up through FindIndexOf on the active
    ''' page.
    ''' </summary>
    Private Sub CheckStepAgian()
        Dim iRowOld As Integer = oPages.ActiveSymbol.Row
        If iRowOld = 1 Then
            oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(oGridList.Rows)
        Else
            oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(iRowOld - 1)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when any token of strFlag is in arrSign, or else when any token is in
    ''' arrRightBenefit. '&lt;' and '&gt;' act as separators alongside ';', so "&lt;A&gt;;B" gives
    ''' the tokens A and B, and empty tokens are skipped. A Nothing flag throws in Replace, is
    ''' logged, and gives False.
    ''' </summary>
    Private Function CheckCursorFlag(strFlag As String) As Boolean
        Dim strStatus As String() = Nothing
        Dim i As Integer
        Dim j As Integer
        Try
            strFlag = Trim(strFlag.Replace("<", ";"))
            strFlag = Trim(strFlag.Replace(">", ";"))

            strStatus = Split(strFlag, ";")
            For i = 0 To strStatus.Length - 1
                If strStatus(i) <> "" Then
                    If arrSign.Contains(strStatus(i)) Then
                        Return True
                    End If
                End If
            Next i

            For j = 0 To strStatus.Length - 1
                If strStatus(j) <> "" Then
                    If arrRightBenefit.Contains(strStatus(j)) Then
                        Return True
                    End If
                End If
            Next j

        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Picks the PO/PC label for the current market status from dictDisplayPOPC, defaulting to "PO"
    ''' when the status is empty or has no entry. Stores the label in strPOPC for SetSaveColumn and
    ''' redraws PictureBox1 once loaded.
    ''' </summary>
    Private Sub SetDisplayPOPC()
        Try
            Dim strColName As String = ""
            Dim strDisplayPOPC As String = "PO"
            ' Both checks guard the lookup, since Item throws on a missing key.
            If CurMarketStatus <> "" AndAlso dictDisplayPOPC.ContainsKey(CurMarketStatus) Then
                strDisplayPOPC = dictDisplayPOPC.Item(CurMarketStatus)
            End If

            strPOPC = strDisplayPOPC

            If bLoaded Then
                Try
                    ' A failed redraw is ignored here so that strPOPC, already set, is not
                    ' reported as an error.
                    Me.PictureBox1.Refresh()
                Catch ex As Exception

                End Try
            End If

        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub ClearAllPoSymbolTFEX()
        Dim oListOfSymbol As clsListOfSymbols
        Dim oSymbol As clsSymbol
        Try
            For Each oListOfSymbol In oPages.ListOfSymbols
                For Each oSymbol In oListOfSymbol.Symbols.Values
                Next
            Next

        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub ClearAllPoSymbolSET()
        Dim oListOfSymbol As clsListOfSymbols
        Dim oSymbol As clsSymbol
        Try
            For Each oListOfSymbol In oPages.ListOfSymbols
                For Each oSymbol In oListOfSymbol.Symbols.Values
                Next
            Next

        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Acts only on "SC" messages. ClearAllPoSymbolSET runs only when the current market status has
    ''' an entry in dictDisplayATOATC whose ClearPOPC is set.
    ''' </summary>
    Private Sub SetActivePOTimeDataIn(strTypeMsg As String)
        Try
            If strTypeMsg = "SC" Then
                If CurMarketStatus <> "" AndAlso dictDisplayATOATC.ContainsKey(CurMarketStatus) AndAlso dictDisplayATOATC.Item(CurMarketStatus).ClearPOPC Then
                    Call ClearAllPoSymbolSET()
                End If
            End If

        Catch ex As Exception
            Call mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

#End Region

End Class
