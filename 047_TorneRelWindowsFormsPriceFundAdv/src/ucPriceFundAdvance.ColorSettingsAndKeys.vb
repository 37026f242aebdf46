' Holds part of the ucPriceFundAdvance user control: it creates pages of symbol rows, applies
' font, colour and border settings to the grid oGridList, and drives the ComboBox_Autocomplete
' editor that sits over column 1 of the grid. It also turns symbol lists and visible grid columns
' into quoted, comma-separated strings. The methods share oPages (the page list, ActivePage and
' ActiveSymbol), oGridList, the m_ setting fields and dictDisplayMP. Nearly every method catches
' its own exceptions and reports them through DetectErrorMsg with its type and method name.
#Region " Import Namespace " 'Region Import
Imports TorneRel.Libraries.StockGridView
#End Region

#Region " TorneRel "
Partial Public Class ucPriceFundAdvance
    Inherits UserControl

#Region "Controls"
#End Region

#Region "Public Declarations"

#End Region


#Region "Event ALert"
#End Region

#Region "Normal Function"

    ''' <summary>
    ''' Builds one new page of nRow empty symbols and appends it to oPages.ListOfSymbols, after
    ''' calling VisibleComboBox. For example, nRow = 3 adds keys 1, 2 and 3, each holding a
    ''' clsSymbol whose Row equals its key. An nRow of zero or less still appends a page, with no
    ''' symbols in it.
    ''' </summary>
    Public Sub AddPage(ByVal nRow As Integer)
        Try
            VisibleComboBox()
            Dim oListOfSymbols As New clsListOfSymbols
            Dim oSymbol As clsSymbol
            For i As Integer = 1 To nRow
                oSymbol = New clsSymbol
                oSymbol.Row = i
                ' The key and Row are the same number, so grid row numbers line up one to one with
                ' the page's keys.
                oListOfSymbols.Symbols.Add(i, oSymbol)
            Next
            oPages.ListOfSymbols.Add(oListOfSymbols)
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes only the symbols of the active page whose grid cell (Row, 1) is not empty; symbols
    ''' on every other page are left alone.
    ''' </summary>
    Private Sub SetDisplayVolume()

        Try
            For Each oListOfSymbols In oPages.ListOfSymbols
                For Each oSymbol As clsSymbol In oListOfSymbols.Symbols.Values
                    ' Pages are matched by their position in ListOfSymbols. If ActivePage is not
                    ' in the list, IndexOf gives -1 and no symbol is refreshed.
                    If oPages.ListOfSymbols.IndexOf(oPages.ActivePage) = oPages.ListOfSymbols.IndexOf(oListOfSymbols) _
                        AndAlso oGridList.TextMatrix(oSymbol.Row, 1) <> "" Then
                        oSymbol.RefreshTextData(Me)
                    End If
                Next
            Next
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            'If Display Vol change, We need to refresh PictureBox1 after change grid column
            If bLoaded Then
                ' This sits in Finally, so the picture box is redrawn even when a refresh above
                ' threw, but only once bLoaded is set.
                PictureBox1.Refresh()
            End If
        End Try


    End Sub

#Region "Property AutoComplete ComboBox_Autocomplete"

    ''' <summary>
    ''' Reads m_AutoComplete. True gives a drop-down editor with Suggest completion; False gives a
    ''' Simple-style box with completion turned off.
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
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
#End Region


#Region " Color Setting "

    Private Sub SetPrevColor()
        Try
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    Private Sub SetSellColor()
        Try

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
    Private Sub SetBuyColor()
        Try

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetPremiumColor()
        Try

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Copies the stored sort-header colour onto the grid's SortColor.
    ''' </summary>
    Private Sub SetSortHeaderBgColor()
        Try
            oGridList.SortColor = m_SortHeaderBgColor

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetAvgColor()
        Try

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    Private Sub SetPoColor()
        Try

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

#End Region

#Region "Property Font Name and Size"

    ''' <summary>
    ''' Applies the same font name and size to the editor and the grid, so text typed over a cell
    ''' matches the cell. A new Font object is created on every call.
    ''' </summary>
    Private Sub SetFont()
        Try
            ComboBox_Autocomplete.Font = New Font(m_FontName, m_FontSize)

            oGridList.FontName = m_FontName
            oGridList.FontSize = m_FontSize
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
#End Region

#Region "Property Background Color"

    ''' <summary>
    ''' Sets the background colour of the grid, the control and PictureBox1. It then also sets
    ''' column 47 of each grid row from 1 to oGridList.Rows; with zero rows that loop is skipped.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            oGridList.BackColor = m_BgColor
            Me.BackColor = m_BgColor
            PictureBox1.BackColor = m_BgColor

            For i As Integer = 1 To oGridList.Rows
                oGridList.BackColorMatrix(i, 47) = m_BgColor
            Next

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub
#End Region

#Region "Property Grid Color"
    ''' <summary>
    ''' The border is always switched on before its colour is set, so calling this also makes a
    ''' hidden border visible.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridList.Border = True
            oGridList.BorderColor = m_GridColor
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        Finally
            'If Border change, We need to refresh PictureBox1 after change grid.
            If bLoaded Then
                PictureBox1.Refresh()
            End If
        End Try
    End Sub
#End Region

#Region " Property Value Color "
#End Region

    Public Sub OnEsc()
        VisibleComboBox()
    End Sub

    ''' <summary>
    ''' The grid may not exist yet, so Nothing is checked before UnSorted is called.
    ''' </summary>
    Public Sub UnSortHeadGrid()
        Try
            If oGridList IsNot Nothing Then
                oGridList.UnSorted()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the last character of the whole string is a space: "ABC " gives True,
    ''' and "ABC", "" or Nothing give False. It looks at the end of the text, not at the character
    ''' before the caret.
    ''' </summary>
    Private Function DetectPrevTextIsBlank(ByVal strRet As String) As Boolean
        Dim bRet As Boolean = False
        Dim strChar As String = ""
        Try

            If strRet Is Nothing Then strRet = ""
            If strRet <> "" Then
                strChar = strRet.Substring(strRet.Length - 1, 1)
                If strChar = " " Then
                    bRet = True
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

        Return bRet
    End Function


#Region "Event change page PriceFund"
    ''' <summary>
    ''' Spacebar handler with two paths. If the editor is visible and holds text that does not
    ''' already end in a space, a space is typed into the text. Otherwise the editor moves down to
    ''' the next row of the active page and opens over that row's first cell.
    ''' </summary>
    Public Sub OnSpacebar()
        Try

            If ComboBox_Autocomplete.Visible = True AndAlso _
                ComboBox_Autocomplete.Text.Trim <> "" AndAlso DetectPrevTextIsBlank(ComboBox_Autocomplete.Text) = False Then

                Dim strText As String = ComboBox_Autocomplete.Text
                Dim strSearchDisplay As String
                Dim nStartPoint As Integer = ComboBox_Autocomplete.SelectionStart
                Dim nLengthText As Integer = ComboBox_Autocomplete.SelectionLength
                ' Replaces the current selection with one space and puts the caret just after it.
                ' For example, "ABC" with SelectionStart 1 and SelectionLength 1 becomes "A C",
                ' with the caret at 2.
                strSearchDisplay = strText.Substring(0, nStartPoint) & " " & strText.Substring(nStartPoint + nLengthText)
                ComboBox_Autocomplete.Text = strSearchDisplay
                ComboBox_Autocomplete.SelectionStart = nStartPoint + 1

            Else
                VisibleComboBox()

                ' Leaves after VisibleComboBox has run and before the active row changes.
                If bGetWs = 0 Then Exit Sub


                ' Wraps to row 1 when there is no active symbol or it is on the last row or past
                ' it. With 20 symbols, row 20 goes to row 1 and row 5 goes to row 6.
                If oPages.ActiveSymbol Is Nothing OrElse oPages.ActiveSymbol.Row >= oPages.ActivePage.Symbols.Count Then
                    oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(1)
                Else
                    oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(oPages.ActiveSymbol.Row + 1)
                End If
                ' Font.Equals compares name, size and style. An equal new font is disposed at once
                ' so the editor keeps its current one; otherwise the new font replaces it.
                Dim oFont As New Font(m_FontName, m_FontSize)
                If ComboBox_Autocomplete.Font.Equals(oFont) Then
                    oFont.Dispose()
                Else
                    ComboBox_Autocomplete.Font = oFont
                End If
                ComboBox_Autocomplete.SelectedText = ""
                ' Loads the new row's column-1 text into the editor, after clearing any selected
                ' text.
                ComboBox_Autocomplete.Text = oGridList.TextMatrix(oPages.ActiveSymbol.Row, 1)

                ' Places and sizes the editor exactly over cell (ActiveSymbol.Row, 1) before it is
                ' shown and focused.
                ComboBox_Autocomplete.Left = oGridList.GetCellLeft(oPages.ActiveSymbol.Row, 1)
                ComboBox_Autocomplete.Top = oGridList.GetCellTop(oPages.ActiveSymbol.Row, 1)
                ComboBox_Autocomplete.Height = oGridList.RowHeight
                ComboBox_Autocomplete.Width = oGridList.ColumnWidth(1)

                ShowComboBoxAutoComplete()
                ComboBox_Autocomplete.Focus()
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Returns False for empty text. Otherwise it returns whether the text is an entry of the
    ''' editor's AutoCompleteCustomSource.
    ''' </summary>
    Private Function CheckInAutoComplete(ByVal text As String) As Boolean
        If text <> "" Then
            If ComboBox_Autocomplete.AutoCompleteCustomSource.Contains(text) = True Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rebuilds dictDisplayMP from entries of the form "status;wording[;flag]" separated by "|".
    ''' Status and wording are trimmed and upper-cased, and a third part of "1" sets ResetPO. For
    ''' example, "open;Pre-Open;1|close;closed" gives OPEN mapped to PRE-OPEN with ResetPO True, and
    ''' CLOSE mapped to CLOSED with ResetPO False.
    ''' </summary>
    Public Sub InitialDisplayMP(ByVal strRet As String)
        Try

            ' Clearing first means an empty strRet leaves the dictionary empty rather than keeping
            ' old entries.
            dictDisplayMP.Clear()

            If strRet <> "" Then
                Dim arrType() As String
                Dim index As Byte
                Dim strType() As String
                Dim oItem As clsTimeItem

                arrType = Split(strRet, "|")
                ' index is a Byte, so the last index must fit in 0 to 255. More than 256 segments
                ' raise an overflow, which is caught, and nothing is parsed.
                For index = 0 To arrType.Length - 1
                    If arrType(index).Trim <> "" Then
                        ' An entry with no ";" throws when strType(1) is read. The catch then ends
                        ' parsing, and entries added before it are kept.
                        strType = Split(arrType(index), ";")
                        oItem = New clsTimeItem()
                        oItem.MarketStatus = strType(0).Trim.ToUpper()
                        oItem.Wording = strType(1).Trim.ToUpper()
                        oItem.ResetPO = False
                        If strType.Length >= 3 AndAlso strType(2) <> "" AndAlso strType(2).ToUpper().Trim() = "1" Then
                            oItem.ResetPO = True
                        End If
                        ' When the same status appears twice, the first entry is kept and the
                        ' later ones are ignored.
                        If Not dictDisplayMP.ContainsKey(oItem.MarketStatus) Then
                            dictDisplayMP.Add(oItem.MarketStatus, oItem)
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the active page already holds nSymbol. In that case it raises SendAlertMsg
    ''' and moves ActiveSymbol back one row, from row 1 to the grid's last row. Stepping back one
    ''' row means a later step forward of one row, as OnSpacebar does, lands on the same row again.
    ''' </summary>
    Private Function CheckSymbolInPrice(ByVal nSymbol As String) As Boolean
        Dim bRet As Boolean = False
        Try
            If oPages.ActivePage IsNot Nothing AndAlso oPages.ActivePage.KeySymbol.ContainsKey(nSymbol) = True Then
                RaiseEvent SendAlertMsg("This symbol already exist in this page!")
                Dim nRow As Integer = oPages.ActiveSymbol.Row

                If nRow = 1 Then
                    oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(oGridList.Rows)
                Else
                    oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(nRow - 1)
                End If
                bRet = True
            End If
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return bRet
    End Function


    ''' <summary>
    ''' SetDatetimeColor
    ''' </summary>
    Private Sub SetDateTimeColor()

        ' Recolours the font of column 17 in each grid row from 1 to oGridList.Rows.
        For i As Integer = 1 To oGridList.Rows
            RefreshFontColor(i, 17, m_DateTimeColor)
        Next

    End Sub

    Private Sub SetVolumeColor()
        'No detail
    End Sub

    Private Sub SetValueColor()
        ' Recolours columns 26 to 30 and 32 to 43 of each row; column 31 is not touched. Columns
        ' 36 to 43 take the ValueColor property rather than the m_ValueColor field.
        For i As Integer = 1 To oGridList.Rows
            ' The Try is inside the loop, so a failure on one row is reported and the remaining
            ' rows are still recoloured.
            Try
                RefreshFontColor(i, 26, m_ValueColor)
                RefreshFontColor(i, 27, m_ValueColor)
                RefreshFontColor(i, 28, m_ValueColor)
                RefreshFontColor(i, 29, m_ValueColor)
                RefreshFontColor(i, 30, m_ValueColor)

                RefreshFontColor(i, 32, m_ValueColor)
                RefreshFontColor(i, 33, m_ValueColor)
                RefreshFontColor(i, 34, m_ValueColor)
                RefreshFontColor(i, 35, m_ValueColor)

                RefreshFontColor(i, 36, ValueColor)
                RefreshFontColor(i, 37, ValueColor)
                RefreshFontColor(i, 38, ValueColor)
                RefreshFontColor(i, 39, ValueColor)

                RefreshFontColor(i, 40, ValueColor)
                RefreshFontColor(i, 41, ValueColor)
                RefreshFontColor(i, 42, ValueColor)
                RefreshFontColor(i, 43, ValueColor)

            Catch ex As Exception
                DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Initial Symbol List From string input "A;B;C", keeping only fund symbols
    ''' </summary>
    ''' <param name="strListSymbol">symbols separated by ';'</param>
    ''' <returns>"'A','B','C'"</returns>
    Public Function InitialSymbolList(ByVal strListSymbol As String) As String
        ' Each symbol that is not in arrIsFundSymbols still takes up a slot, as an empty quoted
        ' item. For example, "A;B" with only A a fund symbol gives "'A',''". The item count always
        ' equals the input count.
        Dim sBuilder As New Text.StringBuilder
        Dim strRet As String = ""
        Dim astrSymbol() As String = Nothing
        Dim strSymbol As String = ""
        Dim strPost As String = ""
        Try
            ' A Nothing input throws here, and the catch makes the function return "".
            astrSymbol = strListSymbol.Split(";")
            For nCount As Integer = 0 To UBound(astrSymbol)

                strPost = ""
                If arrIsFundSymbols.Contains(astrSymbol(nCount)) = True Then
                    strPost = astrSymbol(nCount)
                End If
                strSymbol = strPost

                sBuilder.Append(InitialString(strSymbol))
                sBuilder.Append(",")
            Next
            ' Removes the comma added after the last item.
            sBuilder.Remove(sBuilder.ToString.Length - 1, 1)
            strRet = sBuilder.ToString
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return strRet
    End Function


    ''' <summary>
    ''' Initial all string then add Character'string' for sort
    ''' </summary>
    ''' <param name="strInit"> input string </param>
    ''' <returns>character 'string' </returns>
    Public Function InitialString(ByVal strInit As String) As String
        ' Wraps the value in single quotes without escaping quotes inside it. Numeric arguments
        ' such as 44 and 46 are turned into text first, so 44 gives "'44'".
        Dim sBuilder As New Text.StringBuilder
        Dim strRet As String = ""
        Try
            '''''''''''''''''''''''''''''''''''''''''
            'sBuilder = add string String for Sort'
            '''''''''''''''''''''''''''''''''''''''''
            sBuilder.Append("'")
            sBuilder.Append(strInit)
            sBuilder.Append("'")

            strRet = sBuilder.ToString
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return sBuilder.ToString
    End Function

    ''' <summary>
    ''' GetValueEnum
    ''' </summary>
    ''' <returns> value enum </returns>
    Private Function GetValueEnum(ByVal strNameColumn As String)
        ' Maps a grid column name through GetNameEnumByColumn to a member of
        ' ParamPriceFundAdvance. If the name does not parse, the error is reported and "" is
        ' returned instead of an enum value.
        Try
            Return [Enum].Parse(GetType(ParamPriceFundAdvance), GetNameEnumByColumn(strNameColumn))
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Chk value that are getting ws
    ''' </summary>
    ''' <returns>True: Yes, False: No</returns>
    Private Function ChkValueGetWs(ByVal strNameCol As String) As Boolean
        ' Returns True when the active page has no keyed symbols. It also returns True when any
        ' symbol with a non-empty Symbol has no DictColumnGetWS entry, or has an entry that lacks
        ' strNameCol. The loop keeps going after a match, which does not change the result.
        Dim bRet As Boolean = False
        Dim bGetWs As Boolean = True

        Dim oSymbol As clsSymbol = Nothing
        Try
            If oPages.ActivePage.KeySymbol.Count > 0 Then

                For Each strSymbol As String In oPages.ActivePage.KeySymbol.Keys
                    oSymbol = oPages.ActivePage.Symbols(oPages.ActivePage.KeySymbol(strSymbol))
                    If oSymbol.Symbol <> "" Then
                        If oPages.ActivePage.DictColumnGetWS.ContainsKey(strSymbol) = False Then
                            bRet = True
                        ElseIf oPages.ActivePage.DictColumnGetWS(strSymbol).Contains(strNameCol) = False Then
                            bRet = True
                        End If
                    End If
                Next
            Else
                Return True
            End If

        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Chk value that are getting ws when page has symbol
    ''' </summary>
    ''' <returns>True: Yes, False: No</returns>
    Private Function ChkValueGetWsBySymbol(ByVal strNameCol As String, ByVal strSymbol As String) As Boolean
        ' The same test as ChkValueGetWs, for one symbol only. An empty page gives True, and an
        ' exception gives False.
        Dim bRet As Boolean = False
        Dim bGetWs As Boolean = True
        Try

            If oPages.ActivePage.KeySymbol.Count > 0 Then
                If bGetWs AndAlso Not oPages.ActivePage.DictColumnGetWS.ContainsKey(strSymbol) Then
                    bRet = True
                ElseIf bGetWs AndAlso Not oPages.ActivePage.DictColumnGetWS(strSymbol).Contains(strNameCol) Then
                    bRet = True
                End If
                bGetWs = True
                Return bRet
            Else
                Return True
            End If


        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' InitialColumnGetWs when add new symbol
    ''' </summary>
    ''' <returns>value for ws</returns>
    Private Function InitialColumnGetWs(ByVal strSymbol As String) As String
        ' Builds the quoted list of column values to request for strSymbol. A visible column is
        ' included when the symbol is not yet on the page, or when that column has not been
        ' fetched for it. Value 1 brings 44 with it, and 46 is always added last. For a new symbol
        ' whose visible columns map to 1 and 5, the result is "'1','44','5','46'".
        Dim sBuilder As New Text.StringBuilder
        Dim strRet As String = ""
        Dim strPost As String = ""
        Try
            For Each oColumn As clsColumn In oGridList.Columns

                strPost = GetValueEnum(oColumn.Name)
                ' The search includes the quotes, so "'5'" does not match inside "'15'". Each
                ' value therefore appears once even when several columns map to it.
                If oColumn.Visible = True AndAlso sBuilder.ToString.IndexOf("'" & strPost & "'") = -1 Then
                    If oPages.ActivePage.KeySymbol.ContainsKey(strSymbol) = False OrElse ChkValueGetWsBySymbol(strPost, strSymbol) = True Then
                        sBuilder.Append(InitialString(strPost))
                        sBuilder.Append(",")
                        If strPost = 1 Then
                            sBuilder.Append(InitialString(44))
                            sBuilder.Append(",")

                        End If
                    End If
                End If
            Next

            sBuilder.Append(InitialString(46))
            sBuilder.Append(",")

            ' This always holds, since 46 and a comma were just appended; the trailing comma is
            ' removed.
            If sBuilder.ToString <> "" Then
                sBuilder.Remove(sBuilder.ToString.Length - 1, 1)
            End If

            strRet = sBuilder.ToString
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return strRet

    End Function
    ''' <summary>
    ''' InitialColumnLoad when load page
    ''' </summary>
    ''' <returns>value for load page</returns>
    Private Function InitialColumnLoad() As String
        ' Works like InitialColumnGetWs, but for the whole page. A column is included when
        ' ChkValueGetWs finds any symbol on the active page still missing it. The same rules
        ' apply: 1 brings 44, and 46 closes the list.
        Dim sBuilder As New Text.StringBuilder
        Dim strRet As String = ""
        Dim strPost As String = ""
        Try
            For Each oColumn As clsColumn In oGridList.Columns

                strPost = GetValueEnum(oColumn.Name)
                If oColumn.Visible = True AndAlso sBuilder.ToString.IndexOf("'" & strPost & "'") = -1 AndAlso ChkValueGetWs(strPost) = True Then
                    sBuilder.Append(InitialString(strPost))
                    sBuilder.Append(",")
                    If strPost = 1 Then
                        sBuilder.Append(InitialString(44))
                        sBuilder.Append(",")
                    End If
                End If
            Next

            sBuilder.Append(InitialString(46))
            sBuilder.Append(",")

            If sBuilder.ToString <> "" Then
                sBuilder.Remove(sBuilder.ToString.Length - 1, 1)
            End If

            strRet = sBuilder.ToString
        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return strRet

    End Function
    ''' <summary>
    ''' Hàm kiểm tra dữ liệu string trả về là số hay chữ, rồi định lại giá trị cần thiết cho người sử dụng
    ''' </summary>
    ''' <returns>String</returns>
    Public Function ChkVal(ByVal InputVal As String) As String
        ' Returns "0" for empty or non-numeric input and returns the input unchanged otherwise.
        ' "abc" gives "0", and "12.5" stays "12.5".
        If InputVal = "" OrElse IsNumeric(InputVal) = False Then
            InputVal = 0
        Else
            InputVal = InputVal
        End If
        Return InputVal
    End Function

    ''' <summary>
    ''' Reverses the three "/" parts of the text before the first space and joins them with "-". The
    ''' middle and first parts are padded to two digits, and any text after that space is kept. For
    ''' example, "11/2/33 X" gives "33-02-11 X". Fewer than three parts, or a non-numeric part that
    ''' gets compared with 10, throws; the catch then returns "".
    ''' </summary>
    Private Function CheckDateTimeFormat(ByVal strTime As String) As String
        Dim strRet As String = ""
        Dim strYear, strMonth, strDay As String
        Dim strArrSplit As String() = Nothing
        Dim strArrSplitDay As String()
        Dim strHour As String
        Try
            If InStr(strTime, " ", vbTextCompare) > 0 Then
                strArrSplit = strTime.Split(" ")
                strArrSplitDay = strArrSplit(0).Split("/")
            Else
                strArrSplitDay = strTime.Split("/")
            End If

            ' The third part is used exactly as given; only the other two parts get a leading
            ' zero.
            strHour = strArrSplitDay(2)

            strMonth = strArrSplitDay(1)
            strYear = strArrSplitDay(0)

            If strMonth < 10 AndAlso strMonth.Length < 2 Then
                strMonth = "0" & strMonth
            End If

            If strYear < 10 AndAlso strYear.Length < 2 Then
                strYear = "0" & strYear
            End If

            ' Only the text between the first and second spaces is re-attached; anything after a
            ' second space is dropped.
            If InStr(strTime, " ", vbTextCompare) > 0 AndAlso Not strArrSplit Is Nothing Then
                strRet = strHour & "-" & strMonth & "-" & strYear & " " & strArrSplit(1)
            Else
                strRet = strHour & "-" & strMonth & "-" & strYear
            End If


        Catch ex As Exception
            DetectErrorMsg(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + Reflection.MethodBase.GetCurrentMethod.ToString, ex, "")
        End Try
        Return strRet
    End Function
#End Region
End Class
#End Region
