' Builds the stock grid's editable column set for this price control and decides which grid
' columns are shown. Three routes exist: a default build from the semicolon-separated ColumnList
' with measured widths, a customise build that keeps the current width of visible columns, and a
' template build from the favourites string SaveColumn that also rewrites ColumnList. Each route
' first refills ListShowColumn with normalised column keys and then calls SetVisibleColumn.
' SetVisibleColumn normalises every grid column name the same way and shows only the columns whose
' key is in that list, so the list must be filled before it runs.
Imports System.Text

Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter

Partial Public Class wcPriceSETAdvance
    Inherits System.Windows.Forms.UserControl

    'PO/ PC


#Region " Event "

#End Region

#Region " Edit Stock "

    ''' <summary>
    ''' Rebuilds the edit columns from ColumnList using measured text widths, then applies
    ''' visibility and the PO/PC display; ListShowColumn and the grid's column-name list are emptied
    ''' first so entries from an earlier build cannot remain.
    ''' </summary>
    Private Sub InitEditColumnDefault()
        Dim dblWidth As Double = 0
        Dim arrColumn As String()
        Dim strColumn As String = ""
        Dim bNotGetName As Boolean = False
        Dim strSave As String = ""
        Try

            '------------------------------------
            'Order of column: PO, PC, Off Vol, Offer
            'Selected column,Visible column can change position => Default ColumnList => use default ColumnList
            'If user use template => Can change column Visible , can't change position by drag => use ColumnList of template
            '-----------------------------------

            ListShowColumn.Clear()

            arrColumn = ColumnList.Split(";")

            oGridList.ListColumnName.Clear()

            For iLoop As Integer = 0 To arrColumn.Length - 1
                Try
                    bNotGetName = False
                    strSave = ""

                    strColumn = arrColumn(iLoop)
                    strSave = strColumn

                    ' PO and PC share one slot: with strPOPC set to "PC", an entry "PC" takes its
                    ' grid name from header cell (0, 32) and is stored under the PO enum's name,
                    ' so either label maps to the same visibility key.
                    If strColumn = "PO" OrElse strColumn = strPOPC Then
                        If strPOPC IsNot Nothing Then
                            strColumn = oGridList.TextMatrix(0, 32)
                            strSave = ParamPriceSETAdvance.PO.ToString
                        End If
                    End If

                    ' Each of the four volume spellings collapses to header cell (0, 86) and the
                    ' POVolume key; the flag keeps that key as stored instead of passing it
                    ' through GetNameColumnByEnum.
                    If strColumn = "POVolume" OrElse strColumn = "PCVolume" OrElse strColumn = "PO Volume" OrElse strColumn = "PC Volume" Then
                        bNotGetName = True
                        strColumn = oGridList.TextMatrix(0, 86)
                        strSave = ParamPriceSETAdvance.POVolume.ToString
                    End If
                    dblWidth = GetWidthColumnByString(GetNameColumnByEnum(strColumn))
                    ' The minimum width is looked up by list position, not by column: if the text
                    ' measures 40 and arrMinWidthColumn(iLoop) is 55, the column gets 55.
                    If dblWidth < arrMinWidthColumn(iLoop) Then dblWidth = arrMinWidthColumn(iLoop)

                    oGridList.InitialEditColumn(GetNameColumnByEnum(strColumn), dblWidth, StockGridList.TypeColumnSort.None)
                    If bNotGetName = True Then
                        ListShowColumn.Add(strSave)
                    Else
                        ' The offer and offer-volume keys stay in their short form because
                        ' SetVisibleColumn rewrites the grid's "Off/Ask" names to that same form;
                        ' every other key is stored as its grid column name.
                        Select Case strSave
                            Case "Off1", "Off2", "Off3", "OffVol1", "OffVol2", "OffVol3", "Off4", "Off5", "Off6", "Off7", "Off8", "Off9", "Off10", _
                                "OffVol4", "OffVol5", "OffVol6", "OffVol7", "OffVol8", "OffVol9", "OffVol10"
                                ListShowColumn.Add(strSave)
                            Case Else
                                ListShowColumn.Add(GetNameColumnByEnum(strSave))
                        End Select
                    End If

                Catch ex As Exception
                    ' Each entry has its own handler, so a failing entry is reported and skipped
                    ' while the rest of the list is still built.
                    RaiseEvent SendErrorMsg("Sub InitEditColumnDefault and " & arrColumn(iLoop) & "", ex.Message)
                End Try

            Next
            SetVisibleColumn()

            SetDisplayPOPC()

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitEditColumnDefault ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same key mapping as the default build, but only for columns the grid already has: a visible
    ''' column keeps its current width, and a hidden one gets a freshly measured width.
    ''' </summary>
    Private Sub InitEditColumnCustomize()
        Dim oColumn As clsColumn = Nothing
        Dim dblWidth As Double = 0
        Dim arrColumn As String()
        Dim strColumn As String = ""
        Dim bNotGetName As Boolean = False
        Dim strSave As String = ""
        Try
            '------------------------------------
            'Order of column: PO, PC, Off Vol, Offer
            'Selected column,Visible column can change position => Default ColumnList => use default ColumnList
            'If user use template => Can change column Visible , can't change position by drag => use ColumnList of template
            '-----------------------------------

            ListShowColumn.Clear()
            arrColumn = ColumnList.Split(";")
            oGridList.ListColumnName.Clear()

            For iLoop As Integer = 0 To arrColumn.Length - 1
                Try
                    bNotGetName = False
                    strSave = ""

                    strColumn = arrColumn(iLoop)
                    strSave = strColumn

                    If strColumn = "PO" OrElse strColumn = strPOPC Then
                        If strPOPC IsNot Nothing Then
                            strColumn = oGridList.TextMatrix(0, 32)
                            strSave = ParamPriceSETAdvance.PO.ToString
                        End If
                    End If

                    If strColumn = "POVolume" OrElse strColumn = "PCVolume" OrElse strColumn = "PO Volume" OrElse strColumn = "PC Volume" Then
                        bNotGetName = True
                        strColumn = oGridList.TextMatrix(0, 86)
                        strSave = ParamPriceSETAdvance.POVolume.ToString
                    End If
                    oColumn = oGridList.GetColumnByName(GetNameColumnByEnum(strColumn))

                    ' A ColumnList entry with no matching grid column is skipped entirely and
                    ' never reaches ListShowColumn, so it stays hidden.
                    If Not oColumn Is Nothing Then
                        If Not oColumn.Visible Then
                            dblWidth = GetWidthColumnByString(GetNameColumnByEnum(strColumn))
                        Else
                            dblWidth = oColumn.Width
                        End If

                        oGridList.InitialEditColumn(GetNameColumnByEnum(strColumn), dblWidth, StockGridList.TypeColumnSort.None)
                        If bNotGetName = True Then
                            ListShowColumn.Add(strSave)
                        Else
                            Select Case strSave
                                Case "Off1", "Off2", "Off3", "OffVol1", "OffVol2", "OffVol3", "Off4", "Off5", "Off6", "Off7", "Off8", "Off9", "Off10", _
                                    "OffVol4", "OffVol5", "OffVol6", "OffVol7", "OffVol8", "OffVol9", "OffVol10"
                                    ListShowColumn.Add(strSave)
                                Case Else
                                    ListShowColumn.Add(GetNameColumnByEnum(strSave))
                            End Select
                        End If
                    End If
                Catch ex As Exception
                    RaiseEvent SendErrorMsg("Sub InitEditColumnCustomize " & arrColumn(iLoop) & " ", ex.Message)
                End Try
            Next
            SetVisibleColumn()

            SetDisplayPOPC()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitEditColumnCustomize ", ex.Message)
        Finally
            ' Repaints only after the control has finished loading, and does so even when the
            ' build raised an error.
            If bLoaded Then PictureBox1.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Builds the columns from SaveColumn, whose entries are separated by "#" and hold
    ''' "name;width". It then rewrites ColumnList as the matching enum names, so later default or
    ''' customise builds follow the template's order.
    ''' </summary>
    Private Sub InitEditColumnTemplate()
        Dim sb As New StringBuilder

        Try
            ListShowColumn.Clear()
            Dim SaveColumns() As String
            SaveColumns = SaveColumn.Split("#")
            Dim SaveColumnsAdditional() As String
            For i As Integer = 0 To UBound(SaveColumns)

                SaveColumnsAdditional = SaveColumns(i).Split(";")
                ' The volume column's grid name comes from the current PO/PC mode, with "PO" used
                ' when strPOPC is empty: in PC mode "PO Volume;80" creates "PCVol" 80 wide.
                If SaveColumnsAdditional(0) = "PO Volume" Then
                    Dim columnNameVolume As String = strPOPC
                    If columnNameVolume = "" Then
                        columnNameVolume = "PO"
                    End If
                    ' The width is passed as the saved text and converted implicitly, so a
                    ' non-numeric width raises and ends the whole template build.
                    oGridList.InitialEditColumn(columnNameVolume & "Vol", SaveColumnsAdditional(1), StockGridList.TypeColumnSort.None)
                    ListShowColumn.Add(ParamPriceSETAdvance.POVolume.ToString)
                    sb.Append(ParamPriceSETAdvance.POVolume.ToString)
                    sb.Append(";")
                Else
                    oGridList.InitialEditColumn(GetNameColumnByEnum(SaveColumnsAdditional(0)), SaveColumnsAdditional(1), StockGridList.TypeColumnSort.None)
                    ' For example, "A;60#PO Volume;80" yields ColumnList =
                    ' GetNameEnumByColumn("A") & ";POVolume".
                    sb.Append(GetNameEnumByColumn(SaveColumnsAdditional(0)))
                    sb.Append(";")
                    ListShowColumn.Add(SaveColumnsAdditional(0))
                End If

            Next
            ' Drops the trailing separator appended after the last entry.
            sb.Remove(sb.Length - 1, 1)
            ColumnList = sb.ToString()

            ' Unlike the other two builds, this one does not call SetDisplayPOPC.
            SetVisibleColumn()


        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitEditColumnTemplate ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Walks every grid column, maps its name to the key form used in ListShowColumn, restores the
    ''' active sort column, and sets visibility and, when a favourite is active, width.
    ''' </summary>
    Private Sub SetVisibleColumn()
        Dim strNameColumn As String = ""
        Try
            For Each oColumn As clsColumn In oGridList.Columns
                strNameColumn = oColumn.Name
                ' The PO/PC check uses the untrimmed name, while the Select below compares the
                ' trimmed one.
                If strNameColumn = "PO" OrElse strNameColumn = "PC" Then
                    strNameColumn = ParamPriceSETAdvance.PO.ToString()
                End If

                ' Grid names such as "Off/Ask3" and "Off/AskVol3" become "Off3" and "OffVol3", and
                ' "POVol" or "PCVol" become the POVolume key, matching what the Init methods
                ' stored.
                Select Case strNameColumn.Trim
                    Case "Off/Ask1"
                        strNameColumn = "Off1"
                    Case "Off/Ask2"
                        strNameColumn = "Off2"
                    Case "Off/Ask3"
                        strNameColumn = "Off3"
                    Case "Off/Ask4"
                        strNameColumn = "Off4"
                    Case "Off/Ask5"
                        strNameColumn = "Off5"
                    Case "Off/Ask6"
                        strNameColumn = "Off6"
                    Case "Off/Ask7"
                        strNameColumn = "Off7"
                    Case "Off/Ask8"
                        strNameColumn = "Off8"
                    Case "Off/Ask9"
                        strNameColumn = "Off9"
                    Case "Off/Ask10"
                        strNameColumn = "Off10"

                    Case "Off/AskVol1"
                        strNameColumn = "OffVol1"
                    Case "Off/AskVol2"
                        strNameColumn = "OffVol2"
                    Case "Off/AskVol3"
                        strNameColumn = "OffVol3"
                    Case "Off/AskVol4"
                        strNameColumn = "OffVol4"
                    Case "Off/AskVol5"
                        strNameColumn = "OffVol5"
                    Case "Off/AskVol6"
                        strNameColumn = "OffVol6"
                    Case "Off/AskVol7"
                        strNameColumn = "OffVol7"
                    Case "Off/AskVol8"
                        strNameColumn = "OffVol8"
                    Case "Off/AskVol9"
                        strNameColumn = "OffVol9"
                    Case "Off/AskVol10"
                        strNameColumn = "OffVol10"
                    Case "POVol", "PCVol"
                        strNameColumn = ParamPriceSETAdvance.POVolume.ToString
                End Select
                oColumn.DrawPolygon = False

                ' The sort column is matched case-insensitively against the normalised name, so a
                ' sort on "PC" resolves through the shared PO key.
                If Not CurrentSortColumn = "" Then
                    If CurrentSortColumn.ToUpper = strNameColumn.ToUpper Then
                        oGridList.TypeSorting = Me.CurrentSortType
                        oGridList.CurrentColumnSort = oColumn
                    End If
                End If

                ' A grid column whose key is absent from ListShowColumn is hidden, so an empty
                ' list hides every column.
                If ListShowColumn.Contains(strNameColumn) Then

                    oColumn.Visible = True

                    ' An empty SaveColumn means no favourite is active, so the widths set by the
                    ' Init methods stay. Otherwise the favourite's widths apply.
                    If SaveColumn <> "" Then
                        oColumn.Width = GetFavoritesColumnWidth(oColumn.Name)
                    End If

                Else
                    oColumn.Visible = False
                End If
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetVisibleColumn ", ex.Message)
        End Try
    End Sub


#End Region

End Class
