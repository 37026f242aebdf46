' Fills two toolbar drop-downs with the symbol groups the user may open, and turns a chosen group
' name into a semicolon-separated symbol list for the price grid. LoadListOfSETSymbol builds both
' lists from the permissions in mdlMain.dictPermission and restores the previous choice from each
' combo's Tag. OpenSetSymbol reads the chosen entry, which is trimmed of the five-space indent
' used for entries, and resolves it through GetSymbolInGroup. GetSymbolInGroup relies on
' InitialDerivativeWarrant for call and put warrants. GetButtonIndexByPageIndex maps a page number
' to a toolbar button for whichever control type is active.
Imports nsoftware.IPWorksSSL
Imports System.Text

Partial Public Class PriceSETAdvance
    Inherits frmMainModule

    ''' <summary>
    ''' Rebuilds the "Price" and "Smart Ranking" group lists side by side so both offer the same
    ''' groups. Dashed lines act as headers and five-space-indented lines are selectable groups.
    ''' OpenSetSymbol trims that indent, so each entry's text minus the spaces must be a name that
    ''' GetSymbolInGroup recognises.
    ''' </summary>
    Private Sub LoadListOfSETSymbol()
        Try
            ' The hidden, sorted combo is used only to sort sector names alphabetically before
            ' they are copied into the visible lists.
            cmbVisibled.Visible = False
            cmbVisibled.Items.Clear()
            cmbVisibled.Sorted = True
            Me.ToolStripComboBox.Items.Clear()
            ' "Select Group" always lands at index 0, which the selection-restore code below falls
            ' back to.
            Me.ToolStripComboBox.Items.Add("Select Group")
            Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Clear()
            Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("Select Group")

            ' All SET groups, including sectors, warrants, DR and ETF, depend on this permission.
            ' Without it, only the TFEX block further down can add entries.
            If mdlMain.dictPermission.ContainsKey(FeatureType.PriceSETAdvance) Then

                ' The top separator is added only if at least one of the index groups listed below
                ' will actually appear.
                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceSET50) OrElse
               mdlMain.dictPermission.ContainsKey(FeatureType.PriceSET100) OrElse
               mdlMain.dictPermission.ContainsKey(FeatureType.PriceMAI) OrElse
               mdlMain.dictPermission.ContainsKey(FeatureType.PriceSETHD) OrElse
               mdlMain.dictPermission.ContainsKey(FeatureType.PricesSET) OrElse
               mdlMain.dictPermission.ContainsKey(FeatureType.PriceSETCLMV) OrElse
               mdlMain.dictPermission.ContainsKey(FeatureType.PriceSETWB) OrElse
               mdlMain.dictPermission.ContainsKey(FeatureType.PriceSET50FF) OrElse
               mdlMain.dictPermission.ContainsKey(FeatureType.PriceSET100FF) OrElse
               mdlMain.dictPermission.ContainsKey(FeatureType.PriceSETTHSI) Then

                    Me.ToolStripComboBox.Items.Add("---------------------------------")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("---------------------------------")
                End If

                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceMAI) Then
                    Me.ToolStripComboBox.Items.Add("     MAI")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     MAI")
                End If

                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceSET50) Then
                    Me.ToolStripComboBox.Items.Add("     SET50")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     SET50")
                End If

                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceSET50FF) Then
                    ' These groups use names configured in mdlMain rather than fixed text.
                    ' GetSymbolInGroup compares against the same fields, so the two must stay in
                    ' step.
                    Me.ToolStripComboBox.Items.Add("     " & mdlMain.strSET50FFUseName)
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     " & mdlMain.strSET50FFUseName)
                End If

                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceSET100) Then
                    Me.ToolStripComboBox.Items.Add("     SET100")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     SET100")
                End If

                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceSET100FF) Then
                    Me.ToolStripComboBox.Items.Add("     " & mdlMain.strSET100FFUseName)
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     " & mdlMain.strSET100FFUseName)
                End If

                If mdlMain.dictPermission.ContainsKey(FeatureType.PricesSET) Then
                    Me.ToolStripComboBox.Items.Add("     sSET")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     sSET")
                End If

                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceSETCLMV) Then
                    Me.ToolStripComboBox.Items.Add("     SETCLMV")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     SETCLMV")
                End If

                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceSETHD) Then
                    Me.ToolStripComboBox.Items.Add("     SETHD")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     SETHD")
                End If

                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceSETTHSI) Then
                    ' When renaming is supported, the configured name is shown instead of
                    ' "SETTHSI". GetSymbolInGroup accepts either form.
                    If Not mdlMain.bIsSupportSETTHSIChangeName Then
                        Me.ToolStripComboBox.Items.Add("     SETTHSI")
                        Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     SETTHSI")
                    Else
                        Me.ToolStripComboBox.Items.Add("     " & mdlMain.strSETTHSIUseName)
                        Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     " & mdlMain.strSETTHSIUseName)
                    End If
                End If

                ' SETWB needs both the global support flag and the user permission.
                If mdlMain.supportSETWB Then
                    If mdlMain.dictPermission.ContainsKey(FeatureType.PriceSETWB) Then
                        Me.ToolStripComboBox.Items.Add("     SETWB")
                        Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     SETWB")
                    End If
                End If

                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceSector) Then
                    Me.ToolStripComboBox.Items.Add("------------ Industry ------------")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("------------ Industry ------------")

                    ' Industry names are added in the order stored in arrSymbolListIndustry,
                    ' unsorted.
                    For Each item As String In mdlMain.arrSymbolListIndustry
                        Me.ToolStripComboBox.Items.Add("     " & item)
                        Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     " & item)
                    Next

                    Me.ToolStripComboBox.Items.Add("------------- Sector -------------")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("-------------- Sector --------------")


                    ' The sector list goes through the sorted hidden combo, so sectors appear
                    ' alphabetically, unlike industries.
                    cmbVisibled.Items.AddRange(mdlMain.arrSymbolListSector.ToArray)

                    For Each chItem As String In cmbVisibled.Items
                        ' Empty sector names are skipped so no blank selectable rows appear.
                        If chItem <> "" Then
                            Me.ToolStripComboBox.Items.Add("     " & chItem)
                            Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     " & chItem)
                        End If
                    Next
                End If

                If mdlMain.dictPermission.ContainsKey(FeatureType.Warrant) Then
                    Me.ToolStripComboBox.Items.Add("------------ Warrant ------------")
                    Me.ToolStripComboBox.Items.Add("     Warrant")
                    Me.ToolStripComboBox.Items.Add("     Derivative Warrant Call")
                    Me.ToolStripComboBox.Items.Add("     Derivative Warrant Put")

                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("------------ Warrant ------------")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     Warrant")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     Derivative Warrant Call")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     Derivative Warrant Put")
                End If


                ' The DR header is built only under the PriceNormal permission. An empty str means
                ' neither the header nor the DR entry is added.
                Dim str As String = ""
                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                    str = "--------------- " & mdlMain.strDRGroupName & " ---------------"
                End If
                If str <> "" Then
                    Me.ToolStripComboBox.Items.Add(str)
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add(str)

                    Me.ToolStripComboBox.Items.Add("     DR")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     DR")
                End If

                ' ETF and the three leveraged or inverse ETF groups share the PriceNormal
                ' permission with DR. Their display names come from mdlMain and must match what
                ' GetSymbolInGroup compares against.
                If mdlMain.dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                    str = "--------------- ETF ---------------"
                    Me.ToolStripComboBox.Items.Add(str)
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add(str)

                    Me.ToolStripComboBox.Items.Add("     ETF")
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     ETF")

                    str = "------------- L&I ETF -------------"
                    Me.ToolStripComboBox.Items.Add(str)
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add(str)

                    Me.ToolStripComboBox.Items.Add("     " & mdlMain.str2L_ETFName)
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     " & mdlMain.str2L_ETFName)

                    Me.ToolStripComboBox.Items.Add("     " & mdlMain.str1R_ETFName)
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     " & mdlMain.str1R_ETFName)

                    Me.ToolStripComboBox.Items.Add("     " & mdlMain.str2R_ETFName)
                    Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     " & mdlMain.str2R_ETFName)
                End If
            End If

            ' The TFEX groups are not taken from a list. They copy the structure of the TFEX index
            ' menu on the main portal form, which must therefore be built before this runs.
            If mdlMain.dictPermission.ContainsKey(FeatureType.PriceTFEXAdvance) Then
                Me.ToolStripComboBox.Items.Add("-------------- TFEX ----------------")
                Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("------------ TFEX --------------")

                For Each indexmenu As ToolStripMenuItem In mdiPortal.CMIndexBoardMainTFEX.Items
                    ' The "All" menu item and items not shown in a drop-down are skipped. Each
                    ' remaining item's children become headers, and the grandchildren become
                    ' selectable groups.
                    If indexmenu.Text = "All" Then
                        Continue For
                    End If
                    If indexmenu.IsOnDropDown = False Then
                        Continue For
                    End If
                    For Each subindexmenu As ToolStripMenuItem In indexmenu.DropDownItems()
                        Me.ToolStripComboBox.Items.Add("------ " & subindexmenu.Text & " ------")
                        Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("------ " & subindexmenu.Text & " ------")

                        If indexmenu.IsOnDropDown Then
                            For Each sector As ToolStripMenuItem In subindexmenu.DropDownItems
                                ' Grandchild text is later looked up as a key in
                                ' mdlMain.dicGroupTFEX by GetSymbolInGroup, so menu text and
                                ' dictionary keys must match.
                                Me.ToolStripComboBox.Items.Add("     " & sector.Text)
                                Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Add("     " & sector.Text)
                            Next
                        End If
                    Next
                Next
            End If
            ' Only the combo for the active control type gets its selection restored. Tag holds
            ' the last opened group name without the indent.
            If Me.wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.PriceSmartRanking Then
                ' An empty Tag means nothing was opened yet, so the list shows "Select Group".
                If Me.ToolStripComboBoxSelectGroupSmartRanking.Tag = "" Then
                    Me.ToolStripComboBoxSelectGroupSmartRanking.SelectedIndex = 0
                ElseIf Me.ToolStripComboBoxSelectGroupSmartRanking.Tag.ToString().Trim().ToUpper() = "Warrant" Then
                    Me.ToolStripComboBoxSelectGroupSmartRanking.SelectedItem = "     Warrant"
                ElseIf Me.ToolStripComboBoxSelectGroupSmartRanking.Tag.ToString().Trim().ToUpper() = "Derivative Warrant Call" Then
                    Me.ToolStripComboBoxSelectGroupSmartRanking.SelectedItem = "     Derivative Warrant Call"
                ElseIf Me.ToolStripComboBoxSelectGroupSmartRanking.Tag.ToString().Trim().ToUpper() = "Derivative Warrant Put" Then
                    Me.ToolStripComboBoxSelectGroupSmartRanking.SelectedItem = "     Derivative Warrant Put"
                Else
                    ' The five-space indent is added back so the stored name matches the list
                    ' entry. For example, Tag "SET50" becomes "     SET50". If that group is no
                    ' longer listed (for example, the permission was removed), index 0 is selected
                    ' instead.
                    Dim strTemp As String = "     " & Me.ToolStripComboBoxSelectGroupSmartRanking.Tag.ToString().Trim()

                    If Me.ToolStripComboBoxSelectGroupSmartRanking.Items.Contains(strTemp) Then
                        Me.ToolStripComboBoxSelectGroupSmartRanking.SelectedItem = strTemp
                    Else
                        Me.ToolStripComboBoxSelectGroupSmartRanking.SelectedIndex = 0
                    End If
                End If
            End If

            If Me.wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.Price Then
                If Me.ToolStripComboBox.Tag = "" Then
                    Me.ToolStripComboBox.SelectedIndex = 0
                ElseIf Me.ToolStripComboBox.Tag.ToString().Trim().ToUpper() = "Warrant" Then
                    Me.ToolStripComboBox.SelectedItem = "     Warrant"
                ElseIf Me.ToolStripComboBox.Tag.ToString().Trim().ToUpper() = "Derivative Warrant Call" Then
                    Me.ToolStripComboBox.SelectedItem = "     Derivative Warrant Call"
                ElseIf Me.ToolStripComboBox.Tag.ToString().Trim().ToUpper() = "Derivative Warrant Put" Then
                    Me.ToolStripComboBox.SelectedItem = "     Derivative Warrant Put"
                Else
                    Dim strTemp As String = "     " & Me.ToolStripComboBox.Tag.ToString().Trim()

                    If Me.ToolStripComboBox.Items.Contains(strTemp) Then
                        Me.ToolStripComboBox.SelectedItem = strTemp
                    Else
                        Me.ToolStripComboBox.SelectedIndex = 0
                    End If
                End If
            End If

        Catch ex As Exception
            ' Errors are logged with the declaring type, method and line number rather than shown
            ' to the user, so a failure leaves the lists partly filled.
            mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Opens a symbol group in the price control. With no argument, the group comes from the active
    ''' combo and the user is asked to confirm clearing the window. With an argument, as when
    ''' reopening a known group, the group is loaded without asking.
    ''' </summary>
    Private Sub OpenSetSymbol(Optional ByVal strSymbolType As String = "")
        Try
            ' Nothing happens until the control exists and its bGetWs flag is set.
            If Me.wcPriceSETAdvance1 Is Nothing Then Exit Sub
            If Not Me.wcPriceSETAdvance1.bGetWs Then Exit Sub

            Dim msgResult As MsgBoxResult
            Dim strSymbolOpen As String = ""
            Dim strSymbol As String = ""
            Dim strGroup() As String = Nothing

            If strSymbolType = "" Then
                If Me.wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.Price Then
                    ' Trimming removes the five-space indent, so "     SET50" becomes "SET50",
                    ' which GetSymbolInGroup expects.
                    strSymbolOpen = Me.ToolStripComboBox.SelectedItem.ToString.Trim
                Else
                    strSymbolOpen = Me.ToolStripComboBoxSelectGroupSmartRanking.SelectedItem.ToString.Trim
                End If

                ' The chosen name is recorded on the control before the group is resolved, even if
                ' the user later declines the reload.
                Me.wcPriceSETAdvance1.CurrentSelected = strSymbolOpen
            Else
                strSymbolOpen = strSymbolType
            End If

            If strSymbolOpen <> "" Then
                ' The sector title is cleared first. GetSymbolInGroup sets it again through
                ' SetNameSector only when the name is a sector.
                Controller.SetParameter("SectorTitleName", "")
                strSymbol = ""
                strSymbol = GetSymbolInGroup(strSymbolOpen)
                ' Header rows and unknown names resolve to an empty string, so choosing a dashed
                ' header does nothing and shows no prompt.
                If strSymbol <> "" Then
                    strGroup = Split(strSymbol, ";")
                    ' Short-circuiting means the prompt appears only for combo-driven opens.
                    ' Answering No leaves the window as it is.
                    If (strSymbolType <> "") OrElse (strSymbolType = "" AndAlso MsgBox("Do you want to clear window ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes) Then
                        ReloadSymbol(strGroup, strSymbolType)
                    End If
                End If
            End If

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the cover-warrant symbols whose type letter equals strWarrantType ("C" or "P"),
    ''' joined with semicolons, or "" when none match.
    ''' </summary>
    Private Function InitialDerivativeWarrant(ByVal strWarrantType As String) As String
        Dim dvResult As String = ""
        Dim strType As String = ""
        Dim sbDvWarrant As New StringBuilder()
        Try
            strWarrantType = strWarrantType.Trim.ToUpper
            For Each str As String In mdlMain.arrListCoverWarrantSymbol
                strType = ""
                ' The type letter is read from the second-to-last character first.
                strType = str.Substring(str.Length - 2, 1)
                Try
                    ' If that character is a digit or not C/P, the sixth-from-last character is
                    ' used instead. For example, in a 10-character symbol, index 8 is tried first
                    ' and index 4 second. A symbol shorter than 6 characters throws here, and the
                    ' first letter is kept.
                    If IsNumeric(strType) OrElse (strType <> "C" AndAlso strType <> "P") Then
                        strType = str.Substring(str.Length - 6, 1)
                    End If
                Catch ex As Exception
                End Try

                ' The input is upper-cased but the symbol's letter is not, so only upper-case C or
                ' P in a symbol can match.
                If strWarrantType = strType Then
                    sbDvWarrant.Append(str).Append(";")
                End If
            Next

            dvResult = sbDvWarrant.ToString
            If dvResult <> "" Then
                ' The trailing separator is removed. For example, "A;B;" becomes "A;B". A symbol
                ' shorter than 2 characters throws outside the inner Try, and the whole function
                ' then returns "".
                dvResult = dvResult.Substring(0, dvResult.Length - 1)
            End If
        Catch ex As Exception
        End Try

        Return dvResult
    End Function

    ''' <summary>
    ''' Maps a group name to its semicolon-separated symbols. The first matching branch wins and any
    ''' exception yields "", which callers treat as "nothing to open".
    ''' </summary>
    Private Function GetSymbolInGroup(ByVal strType As String) As String
        Dim strSymbol As String = ""

        Try
            ' Sector names are tested first, then industry names, so a name in both dictionaries
            ' resolves as a sector. Only the sector branch updates the sector title.
            If mdlMain.dicSector.ContainsKey(strType) Then
                SetNameSector(strType)
                strSymbol = mdlMain.m_SET.GetIndexIndustryFormNameOfSector(strType).GetAllSymbol()
            ElseIf mdlMain.dicIndustry.ContainsKey(strType) Then
                strSymbol = mdlMain.m_SET.GetIndustrySymbolByIndustryName(strType)
            ElseIf strType = "SET50" Then
                strSymbol = mdlMain.m_SET.SET50.GetAllSymbol()
            ElseIf strType = "SET100" Then
                strSymbol = mdlMain.m_SET.SET100.GetAllSymbol()
            ElseIf strType = "MAI" OrElse strType = "mai" Then
                strSymbol = mdlMain.m_MAI.GetAllSymbol()
            ElseIf strType = "SETHD" Then
                strSymbol = EncodeSymbols(mdlMain.strListSETHD)
            ElseIf strType.Trim.ToUpper = "DR" Then
                strSymbol = EncodeSymbols(mdlMain.arrListOfSymbolDR)
            ElseIf strType.Trim.ToUpper = "ETF" Then
                strSymbol = EncodeSymbols(mdlMain.arrListOfSymbolETF)
            ElseIf strType.Trim.ToUpper = mdlMain.str2L_ETFName.Trim.ToUpper Then
                strSymbol = EncodeSymbols(mdlMain.arrListOfSymbol2L_LeveragedETFs)
            ElseIf strType.Trim.ToUpper = mdlMain.str2R_ETFName.Trim.ToUpper Then
                strSymbol = EncodeSymbols(mdlMain.arrListOfSymbol2R_LeveragedInverseETFs)
            ElseIf strType.Trim.ToUpper = mdlMain.str1R_ETFName.Trim.ToUpper Then
                strSymbol = EncodeSymbols(mdlMain.arrListOfSymbol1R_InverseETFs)

            ElseIf strType.ToUpper = "SSET" Then
                strSymbol = EncodeSymbols(mdlMain.strListsSET)
            ElseIf strType.ToUpper = "SETCLMV" Then
                strSymbol = EncodeSymbols(mdlMain.strListSETCLMV)
            ElseIf strType.ToUpper = "SETTHSI" OrElse strType.ToUpper = mdlMain.strSETTHSIUseName Then
                strSymbol = EncodeSymbols(mdlMain.strListSETTHSI)
            ElseIf strType.ToUpper = mdlMain.strSET50FFUseName Then
                strSymbol = EncodeSymbols(mdlMain.strListSET50FF)

            ElseIf strType.ToUpper = mdlMain.strSET100FFUseName Then
                strSymbol = EncodeSymbols(mdlMain.strListSET100FF)
            ElseIf strType.ToUpper = "SETWB" Then
                strSymbol = EncodeSymbols(mdlMain.strListSETWB)
            ElseIf strType = "Warrant" Then
                strSymbol = mdlMain.m_SET.Warrant.GetAllSymbol()

            ElseIf strType = "Derivative Warrant Call" OrElse strType = "DW Call" Then
                strSymbol = EncodeSymbols(InitialDerivativeWarrant("C").Split(";"c))


            ElseIf strType = "Derivative Warrant Put" OrElse strType = "DW Put" Then
                strSymbol = EncodeSymbols(InitialDerivativeWarrant("P").Split(";"c))

            ElseIf strType = "" Then
                If Me.wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.Price Then
                    If Me.ToolStripComboBox.SelectedItem.ToString.Substring(0, 2) <> "--" Then
                        Dim str As String = ""
                        Dim Symbols() As String
                        str = Me.ToolStripComboBox.Text.ToUpper.Trim
                        ' Item throws when the text is not a TFEX key. The outer Catch turns that
                        ' into an empty result.
                        Symbols = mdlMain.dicGroupTFEX.Item(str).ToArray
                        strSymbol = EncodeSymbols(Symbols)
                    End If
                ElseIf Me.ToolStripComboBoxSelectGroupSmartRanking.SelectedItem.ToString.Substring(0, 2) <> "--" Then
                    Dim str As String = ""
                    Dim Symbols() As String
                    str = Me.ToolStripComboBoxSelectGroupSmartRanking.Text.ToUpper.Trim
                    Symbols = mdlMain.dicGroupTFEX.Item(str).ToArray
                    strSymbol = EncodeSymbols(Symbols)
                End If
            Else
                ' Any other name is tried as a TFEX group key, case-sensitively. Unknown names
                ' leave the result empty.
                Dim str As String = ""
                Dim Symbols() As String
                str = strType
                If mdlMain.dicGroupTFEX.ContainsKey(str) Then
                    Symbols = mdlMain.dicGroupTFEX.Item(str).ToArray
                    strSymbol = EncodeSymbols(Symbols)
                End If
            End If
        Catch ex As Exception

        End Try

        Return strSymbol

    End Function

    ''' <summary>
    ''' Returns the toolbar button for a page number, or Nothing if none is found or the number is
    ''' not numeric.
    ''' </summary>
    Private Function GetButtonIndexByPageIndex(ByVal strPageIndex As String) As ToolStripButton
        Dim tsButton As ToolStripButton = Nothing
        Dim dbIndex As Double = 0

        Try
            Dim globalToolStrip As ToolStrip
            If Me.wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.Price Then
                globalToolStrip = Me.ToolStripPrice
            Else
                ' Smart Ranking pages are shifted by one. For example, page "0" selects the second
                ' button on that toolbar, while on the Price toolbar page "0" selects the first.
                strPageIndex = CStr(CDbl(strPageIndex) + 1)
                globalToolStrip = Me.ToolStripSmartRanking
            End If

            ' Only ToolStripButton items are counted. Separators and other item types do not
            ' advance the index.
            For Each tsbb As Object In globalToolStrip.Items
                If TypeOf tsbb Is ToolStripButton Then
                    ' A button tagged 99999 still takes up an index but is never returned. With
                    ' buttons A, B (tagged 99999) and C, page "1" finds B at index 1, skips it,
                    ' and the result is Nothing.
                    If CType(tsbb, ToolStripButton).Tag <> 99999 AndAlso CDbl(strPageIndex) = dbIndex Then
                        tsButton = CType(tsbb, ToolStripButton)
                        ' Exit Try leaves the loop at the first match and goes straight to the
                        ' Return.
                        Exit Try
                    End If
                    dbIndex = dbIndex + 1
                End If
            Next
        Catch ex As Exception
        End Try

        Return tsButton
    End Function
End Class
