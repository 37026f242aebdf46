' Builds a fund price window's pages and its two fund-picker combo boxes, and turns a chosen
' broker, category or tax-allowance entry into a list of fund symbols. LoadTemplate picks one of
' three sources for the page layout: pages already stored in the Controller, a copied-link string
' in Controller.InitialValue, or the default or dialog sizes. It then creates the page buttons and
' fills the pickers through LoadListOfFundSymbol, which reselects the entry named in each combo's
' Tag. OpenSetSymbol writes the link string that LoadTemplate reads, as
' "SECTOR;name;rows#sym;sym;...". Each symbol in that string is encoded and has "#" replaced by
' "[sharp;]", so "#" only ever separates the header from the symbols.
Imports TorneRel.Windows.Forms.PriceFundMultiPage.ucPriceFundMultiPage

Partial Public Class wcFundPriceNormal
    Inherits SmartPortal.frmMainModule



    ''' <summary>
    ''' Registers the window's tool strips and combo boxes in the shared control lists. Each list is
    ''' created anew, so calling this again replaces the entries rather than adding duplicates.
    ''' Nothing is registered when Authorize is False.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize = False Then
                Exit Sub
            End If

            ControlToolStrips = New List(Of System.Windows.Forms.ToolStrip)
            ControlToolStrips.Add(ToolStrip2)

            ControlToolStrips.Add(ToolStripPrice)

            ControlComboBoxs = New List(Of System.Windows.Forms.ComboBox)
            ControlComboBoxs.Add(wcPriceFund1.ComboBox)

            ControlToolStripComboBoxs = New List(Of System.Windows.Forms.ToolStripComboBox)
            ControlToolStripComboBoxs.Add(ToolStripComboBox)
            ControlToolStripComboBoxs.Add(ToolStripComboBox6)

        Catch ex As Exception
            ' Errors are logged as declaring type, method signature, message and line number, and
            ' are not rethrown. The same pattern is used in each method here.
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetNameSector(ByVal str As String)
        Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets up pages and symbols when the window loads. The row and page limits are read from
    ''' resources first, because every branch below sizes pages from them. If the setup dialog is
    ''' cancelled, no buttons or lists are built.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim strSector As String = ""
            Dim strCategoryName As String = ""
            Dim nRowsColumn As Integer = 0

            DefaultP = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_DEFAULT_PAGE
            DefaultR = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_DEFAULT_ROW
            MinP = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MIN_PAGE
            MaxP = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MAX_PAGE
            MinR = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MIN_ROW
            MaxR = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MAX_ROW


            InitialDisplayPOVolume()


            ' Saved workspace: pages already exist, so only the current page and its symbol list
            ' are restored.
            If Controller.Pages.Count <> 0 Then 'load workspaces
                curPageName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, Nothing)
                ' A missing or "0" current page falls back to page "1", and that value is written
                ' back so later reads agree.
                If curPageName = "" OrElse curPageName = "0" Then
                    curPageName = "1"
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                End If

                curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)

                wcPriceFund1.InnitialPages(Controller.Pages.Count, Controller.Pages.Item(curPageIndex).Matrixs.Count)
                Dim strValue As String = Controller.Pages.Item(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                wcPriceFund1.nPageIndex = curPageIndex

                ' The list is applied only if it holds something besides ";" separators. For
                ' example, ";;;" is skipped.
                If strValue.Replace(";", "") <> "" Then
                    wcPriceFund1.SymbolList = strValue
                End If
            Else 'load menu setting
                ' Link path: InitialValue carries either "SECTOR;name;rows#symbols" or a bare
                ' ";"-separated symbol list. For a bare list, the default row and page counts stay
                ' in effect.
                If Controller.InitialValue <> "" Then 'copy link 
                    Dim arrValue() As String = Nothing
                    Dim str As String = ""
                    Dim arrSymbol() As String = Nothing
                    Dim arrPSNSymbol() As String = Nothing
                    Dim i As Integer = 0
                    Dim nRows As Integer = CInt(DefaultR)
                    Dim nPage As Integer = CInt(DefaultP)

                    If InStr(Controller.InitialValue, "#") > 0 Then
                        arrValue = Split(Controller.InitialValue, "#")
                        ' "[sharp;]" is turned back into "#" only after the split on "#". This
                        ' keeps "#" characters inside symbols from being read as the header
                        ' separator.
                        arrPSNSymbol = Split(arrValue(1).Replace("[sharp;]", "#"), ";")

                        ' The header must have at least three ";" parts, with a numeric third
                        ' part. Otherwise the outer Catch ends the whole load.
                        strSector = Split(arrValue(0), ";")(0)
                        strCategoryName = Split(arrValue(0), ";")(1)
                        nRowsColumn = CInt(Split(arrValue(0), ";")(2))

                        ' The category name is stored in the Tag of the combo that matches the
                        ' sector. LoadListOfFundSymbol later uses that Tag to reselect the entry.
                        If strSector = "BROKER" Then
                            Me.ToolStripComboBox6.Tag = strCategoryName
                        Else
                            Me.ToolStripComboBox.Tag = strCategoryName
                        End If


                        SetNameSector(Split(arrValue(0), ";")(0))
                        Try
                            ' Pages are the symbol count divided by rows, rounded up. With 45
                            ' symbols and 20 rows, that is 3 pages. If nRowsColumn is 0, the
                            ' division gives Infinity and the conversion throws. The inner Catch
                            ' then keeps the default-row result and the default rows.
                            nPage = Math.Ceiling(arrPSNSymbol.Length / nRows)
                            nPage = Math.Ceiling(arrPSNSymbol.Length / nRowsColumn)
                            nRows = nRowsColumn
                        Catch ex As Exception
                        End Try

                    Else
                        arrPSNSymbol = Split(Controller.InitialValue, ";")
                    End If


                    ' The page count is capped at MaxP, so symbols beyond MaxP × nRows get no
                    ' slot.
                    If nPage > CDbl(MaxP) Then nPage = CInt(MaxP)
                    Controller.InitialPage(nPage, nRows, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)

                    ' Names each page from the sector Tag plus a 1-based number.
                    For item As Integer = 0 To Controller.Pages.Count - 1
                        If strSector = "BROKER" Then
                            Dim str1 As String = Me.ToolStripComboBox6.Tag.ToString.ToUpper()
                            Dim arrID As Object
                            ' A broker name longer than three characters is cut to four. For
                            ' example, "ABCDEF" gives "ABCD(1)", "ABCD(2)" and so on.
                            If str1.Length > 3 Then
                                arrID = Trim(str1.Substring(0, 4))
                            Else
                                arrID = str1
                            End If
                            Controller.Pages.Item(item).TextName = arrID & "(" & item + 1 & ")"
                        Else
                            Dim str1 As String = Me.ToolStripComboBox.Tag.ToString.ToUpper()
                            Dim arrID As Object
                            ' A dashed asset header loses all its dashes and is cut to four
                            ' characters. For example, "-------- EQUITY --------" becomes "EQUI".
                            ' Any other name is cut at its first ":".
                            If InStr(str1, "----", vbTextCompare) > 0 Then
                                str1 = Trim(Replace(str1, "-", ""))
                                If str1.Length > 3 Then
                                    str1 = Trim(str1.Substring(0, 4))
                                End If
                            End If
                            arrID = str1.Split(":")
                            Controller.Pages.Item(item).TextName = arrID(0).ToString.Trim & "(" & item + 1 & ")"
                        End If

                    Next

                    Dim k As Integer = 0

                    ' Fills pages row by row, using one symbol index i across all pages. With 45
                    ' symbols and 20 rows, page 0 gets symbols 0–19, page 1 gets 20–39, and page 2
                    ' gets 40–44 in rows 0–4. Exit For leaves only the row loop, so the remaining
                    ' pages stay empty.
                    For item As Integer = 0 To Controller.Pages.Count - 1
                        For row As Integer = 0 To nRows - 1
                            If arrPSNSymbol.Length <= i Then
                                Exit For
                            Else
                                Controller.SetPageMatrixParameter(item, row, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, oEncryptDecrypt.Decode(arrPSNSymbol(i)))
                                i += 1
                            End If
                        Next
                    Next
                    wcPriceFund1.InnitialPages(nPage, nRows)
                    ' Only the first page's symbols are loaded into the control, because the link
                    ' path always starts on page 0.
                    wcPriceFund1.LoadSymbolList(Controller.Pages.Item(0).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), 0)

                    If strSector = "BROKER" Then
                        curPageName = Me.ToolStripComboBox6.Tag.ToString.ToUpper() & "(1)"
                    Else
                        ' The current page name is built from the Tag, with dashes stripped for
                        ' asset headers. It is not cut to four characters like the page TextName
                        ' above.
                        If InStr(Me.ToolStripComboBox.Tag.ToString.Trim(), "----", vbTextCompare) > 0 Then
                            curPageName = Trim(Me.ToolStripComboBox.Tag.ToString.ToUpper().Replace("-", "")) & "(1)"
                        Else
                            curPageName = Me.ToolStripComboBox.Tag.ToString.ToUpper() & "(1)"
                        End If
                    End If

                    curPageIndex = "0"
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                Else
                    ' A builtin template whose parent starts with "@" takes the default size
                    ' without the setup call. Every other template goes through
                    ' SetMatrixCollection.
                    If Mid(Controller.ParentTemplate, 1, 1) = "@" AndAlso Controller.Builtin Then
                        Controller.InitialPage(DefaultP, DefaultR, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                        wcPriceFund1.InnitialPages(DefaultP, DefaultR)
                    Else
                        SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_PRICE_SET, "PriceNormal", CInt(DefaultR), _
                                            CInt(MinR), CInt(MaxR), 0, 0, 0, CInt(DefaultP), CInt(MinP), CInt(MaxP))
                        ' SetPages and SetRows are used only when _DialogCancelled is still False
                        ' after the call.
                        If Me._DialogCancelled = False Then
                            Controller.InitialPage(SetPages, SetRows, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                            wcPriceFund1.InnitialPages(SetPages, SetRows)
                        End If
                    End If
                End If
                ' Whichever menu path ran above, the stored current page ends as "1" at index "0".
                curPageName = "1"
                curPageIndex = "0"
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, "1")
            End If

            If Me._DialogCancelled = False Then

                If Controller.Pages.Count > 0 Then
                    ' Page buttons are numbered from 1 to match the page names.
                    For item As Integer = 1 To Controller.Pages.Count
                        CreatePageButton(item)
                    Next
                End If

                Me.LoadListOfFundSymbol()

                wcPriceFund1.LoadControl()
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Refills both pickers. Item 0 of each is a placeholder text. ToolStripComboBox then lists
    ''' asset headers with their categories, followed by a tax-allowance header with its items.
    ''' ToolStripComboBox6 lists brokers. Matches against each combo's Tag are upper-cased and
    ''' trimmed.
    ''' </summary>
    Private Sub LoadListOfFundSymbol()

        Dim objSelect As Object = Nothing

        Try
            Dim nIndex As Integer = 0

            ToolStripComboBox.Items.Clear()
            ToolStripComboBox6.Items.Clear()

            ToolStripComboBox.Items.Add(SetComboboxText)
            ToolStripComboBox6.Items.Add(SetComboboxText6)

            If dictFundBroker IsNot Nothing AndAlso dictFundBroker.Count > 0 Then

                For Each objBroker As clsFundBrokerItem In dictFundBroker.Values

                    ' Brokers without symbols are left out, so they can be neither shown nor
                    ' matched.
                    If objBroker.Symbols.Count > 0 Then
                        ToolStripComboBox6.Items.Add(objBroker)
                        If ToolStripComboBox6.Tag IsNot Nothing AndAlso objBroker.ToString.Trim.ToUpper() = ToolStripComboBox6.Tag.ToString.Trim.ToUpper Then
                            objSelect = objBroker
                        End If
                    End If
                Next
            End If


            Dim sCategory As String = ""

            If dictFundCategoryByAsset IsNot Nothing AndAlso dictFundCategoryByAsset.Count > 0 Then
                For Each objAsset As KeyValuePair(Of String, Dictionary(Of String, clsFundCategoryItem)) In dictFundCategoryByAsset
                    If objAsset.Value.Count > 0 Then
                        ' The header text format matters. OpenSetSymbol recognises headers by
                        ' "----" and strips the dashes to get the asset key back.
                        sCategory = "-------- " & objAsset.Key & " --------"
                        ToolStripComboBox.Items.Add(sCategory)


                        If ToolStripComboBox.Tag IsNot Nothing AndAlso sCategory.Trim.ToUpper() = ToolStripComboBox.Tag.ToString.Trim.ToUpper Then
                            ' When several entries match the Tag, the last one wins, because
                            ' nIndex is overwritten on each match.
                            nIndex = ToolStripComboBox.Items.Count - 1
                        End If

                        For Each objCategory As KeyValuePair(Of String, clsFundCategoryItem) In objAsset.Value
                            ToolStripComboBox.Items.Add(objCategory.Value)

                            If ToolStripComboBox.Tag IsNot Nothing AndAlso objCategory.Value.ToString.Trim.ToUpper() = ToolStripComboBox.Tag.ToString.Trim.ToUpper Then
                                nIndex = ToolStripComboBox.Items.Count - 1
                            End If
                        Next
                    End If
                Next
            End If

            If dictFundTaxAllowance IsNot Nothing AndAlso dictFundTaxAllowance.Count > 0 Then
                sCategory = "-------- " & strFixFundTaxAllowance & " --------"
                ToolStripComboBox.Items.Add(sCategory)
                If ToolStripComboBox.Tag IsNot Nothing AndAlso sCategory.Trim.ToUpper() = ToolStripComboBox.Tag.ToString.Trim.ToUpper Then
                    nIndex = ToolStripComboBox.Items.Count - 1
                End If

                For Each objTaxAllow As clsFundTaxAllowanceItem In dictFundTaxAllowance.Values
                    ' Tax-allowance items with an empty type are not listed.
                    If objTaxAllow.tax_allowance_type <> "" Then
                        ToolStripComboBox.Items.Add(objTaxAllow)


                        If ToolStripComboBox.Tag IsNot Nothing AndAlso objTaxAllow.ToString.Trim.ToUpper() = ToolStripComboBox.Tag.ToString.Trim.ToUpper Then
                            nIndex = ToolStripComboBox.Items.Count - 1
                        End If
                    End If
                Next
            End If

            ' An empty Tag selects the placeholder. Otherwise the matched index is used, which is
            ' still 0 if nothing matched.
            If ToolStripComboBox.Tag = "" Then
                ToolStripComboBox.SelectedIndex = 0
            Else
                ToolStripComboBox.SelectedIndex = nIndex
            End If

            If ToolStripComboBox6.Tag = "" Then
                ToolStripComboBox6.SelectedIndex = 0
            Else
                ' Brokers are selected by object. If no broker matched, objSelect is still Nothing
                ' when it is assigned here.
                ToolStripComboBox6.SelectedItem = objSelect
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Gathers the symbols behind the chosen picker entry. The user then either opens them in a new
    ''' window through a link string or reloads them into this one. Nothing happens until
    ''' wcPriceFund1 reports FlagGetWs as True.
    ''' </summary>
    Private Sub OpenSetSymbol(ByVal oitems As Object)
        Try
            If wcPriceFund1 Is Nothing OrElse wcPriceFund1.FlagGetWs = False Then
                Exit Sub
            End If

            Dim oMsg As MsgBoxResult = MsgBoxResult.Cancel
            Dim strValue As String = ""
            Dim strParVal As String = ""
            Dim arrValue() As String = Nothing
            Dim nRows As Integer = 0
            Dim sbSymbols As New System.Text.StringBuilder
            Dim strSymbols As String = ""
            Dim objToolStripComboBox As System.Windows.Forms.ToolStripComboBox = Nothing

            Dim switch As String = ""

            If (oitems IsNot Nothing) Then

                sbSymbols.Length = 0
                ' Plain strings containing "----" or "other" are whole-group entries: asset
                ' headers, the tax-allowance header, or the "other" entry. Typed items are handled
                ' in the Else branch below.
                If (TypeOf oitems Is String AndAlso oitems.ToString.Trim <> "" AndAlso InStr(oitems.ToString.Trim.ToLower(), "----", vbTextCompare) > 0) OrElse (TypeOf oitems Is String AndAlso oitems.ToString.Trim <> "" AndAlso InStr(oitems.ToString.Trim.ToLower(), "other", vbTextCompare) > 0) Then
                    objToolStripComboBox = ToolStripComboBox
                    switch = "CATEGORY"
                    ' strParVal keeps the full dashed text as the name. LoadTemplate strips the
                    ' dashes again when naming pages.
                    strParVal = switch & ";" & oitems.ToString.Trim()

                    ' Removing the dashes turns a header back into its key. For example, "--------
                    ' EQUITY --------" gives "EQUITY", which is then compared with "OTHER", the
                    ' tax-allowance name, or the asset keys.
                    Dim strCategory As String = Trim(Replace(oitems.ToString.Trim(), "-", ""))
                    ' The sorted dictionary drops duplicate symbols and orders them by key, even
                    ' when they come from several categories.
                    Dim dictSelectCategory As New SortedDictionary(Of String, String)

                    If strCategory.Trim.ToUpper() = "OTHER" Then
                        If dictFundSymbolOthers IsNot Nothing AndAlso dictFundSymbolOthers.Count > 0 Then
                            For Each strSymbol As String In dictFundSymbolOthers.Keys
                                If Not dictSelectCategory.ContainsKey(strSymbol) Then
                                    dictSelectCategory.Add(strSymbol, strSymbol)
                                End If
                            Next
                        End If

                    Else
                        ' The tax-allowance header gathers the union of symbols from all
                        ' tax-allowance items.
                        If strCategory.Trim.ToUpper() = strFixFundTaxAllowance.Trim.ToUpper Then
                            If dictFundTaxAllowance IsNot Nothing AndAlso dictFundTaxAllowance.Count > 0 Then
                                For Each objtaxallow As clsFundTaxAllowanceItem In dictFundTaxAllowance.Values
                                    If objtaxallow.symbols IsNot Nothing AndAlso objtaxallow.symbols.Count > 0 Then
                                        For Each strSymbol As String In objtaxallow.symbols.Keys
                                            If Not dictSelectCategory.ContainsKey(strSymbol) Then
                                                dictSelectCategory.Add(strSymbol, strSymbol)
                                            End If
                                        Next
                                    End If
                                Next
                            End If

                        Else
                            ' An asset header gathers the symbols of every category under that
                            ' asset. An unknown key leaves the list empty, and the method exits at
                            ' the empty check below.
                            If dictFundCategoryByAsset.ContainsKey(strCategory) Then
                                For Each objCategory As clsFundCategoryItem In dictFundCategoryByAsset(strCategory).Values
                                    For Each objSymbolFund As TorneRel.Windows.Forms.StockChart.SymbolFundItem In objCategory.Symbols.Values
                                        If Not dictSelectCategory.ContainsKey(objSymbolFund.Symbol) Then
                                            dictSelectCategory.Add(objSymbolFund.Symbol, objSymbolFund.Symbol)
                                        End If
                                    Next
                                Next
                            End If
                        End If

                    End If

                    If dictSelectCategory IsNot Nothing AndAlso dictSelectCategory.Count > 0 Then
                        For Each strSymbol As String In dictSelectCategory.Keys
                            ' Each symbol is encoded, and "#" is replaced so it cannot be confused
                            ' with the link separator. Each one is followed by ";", so a trailing
                            ' ";" remains to be removed.
                            sbSymbols.Append(oEncryptDecrypt.Encode(strSymbol).Replace("#", "[sharp;]"))
                            sbSymbols.Append(";")
                        Next
                    End If

                Else
                    If TypeOf oitems Is clsFundBrokerItem Then
                        objToolStripComboBox = ToolStripComboBox6
                        switch = "BROKER"
                        strParVal = switch & ";" & oitems.ToString
                        For Each objSymbol As TorneRel.Windows.Forms.StockChart.SymbolFundItem In CType(oitems, clsFundBrokerItem).Symbols.Values
                            sbSymbols.Append(oEncryptDecrypt.Encode(objSymbol.Symbol).Replace("#", "[sharp;]"))
                            sbSymbols.Append(";")
                        Next

                    ElseIf TypeOf oitems Is clsFundTaxAllowanceItem Then
                        objToolStripComboBox = ToolStripComboBox

                        switch = "CATEGORY"
                        strParVal = switch & ";" & oitems.ToString

                        ' The tax-allowance item is looked up in dictFundTaxAllowance by its
                        ' description, and its symbols are taken from the stored entry.
                        If dictFundTaxAllowance IsNot Nothing AndAlso dictFundTaxAllowance.ContainsKey(CType(oitems, clsFundTaxAllowanceItem).tax_allowance_desc) Then
                            If dictFundTaxAllowance.Item(CType(oitems, clsFundTaxAllowanceItem).tax_allowance_desc).symbols IsNot Nothing AndAlso dictFundTaxAllowance.Item(CType(oitems, clsFundTaxAllowanceItem).tax_allowance_desc).symbols.Count > 0 Then
                                For Each strSymbol As String In dictFundTaxAllowance.Item(CType(oitems, clsFundTaxAllowanceItem).tax_allowance_desc).symbols.Keys
                                    sbSymbols.Append(oEncryptDecrypt.Encode(strSymbol).Replace("#", "[sharp;]"))
                                    sbSymbols.Append(";")
                                Next
                            End If
                        End If

                    ElseIf TypeOf oitems Is clsFundCategoryItem Then
                        objToolStripComboBox = ToolStripComboBox

                        switch = "CATEGORY"
                        strParVal = switch & ";" & oitems.ToString

                        For Each objSymbol As TorneRel.Windows.Forms.StockChart.SymbolFundItem In CType(oitems, clsFundCategoryItem).Symbols.Values
                            sbSymbols.Append(oEncryptDecrypt.Encode(objSymbol.Symbol).Replace("#", "[sharp;]"))
                            sbSymbols.Append(";")
                        Next
                    End If
                End If

                ' The fund list's symbols are plain; they are gathered encoded, as ReloadSymbol and a new
                ' window's LoadTemplate decode them.
                strSymbols = sbSymbols.ToString.Trim
                If strSymbols = "" Then Exit Sub

                ' Drops the trailing ";". For example, "a;b;" becomes "a;b".
                strSymbols = strSymbols.Substring(0, strSymbols.Length - 1)

                oMsg = MsgBox("Do you want to open with new window?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, "Confirm")

                Select Case oMsg
                    Case MsgBoxResult.Yes
                        ' Yes opens a new window whose link header uses the current first page's
                        ' row count. For example, "CATEGORY;Equity;20#a;b" is parsed by that
                        ' window's LoadTemplate.
                        CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.BrokerByFund, 0, 0, 80, 50, False, _
                                        strParVal & ";" & Controller.Pages(0).Matrixs.Count & "#" & strSymbols, False)


                    Case MsgBoxResult.No
                        ' No reuses this window: the sector title is cleared and "#" is restored
                        ' before splitting on ";". The symbols are reloaded only after a second
                        ' confirmation. Cancel does nothing.
                        Controller.SetParameter("SectorTitleName", "")
                        If strSymbols <> "" Then
                            arrValue = Split(strSymbols.Replace("[sharp;]", "#"), ";")
                            If MsgBox("Do you want to clear window?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                                Me.ReloadSymbol(arrValue, objToolStripComboBox, switch, Nothing)
                            End If

                        End If
                End Select
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
