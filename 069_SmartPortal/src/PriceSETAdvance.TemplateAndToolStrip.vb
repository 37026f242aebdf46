' Prepares the price-board window from its saved template and keeps the grid control's settings in
' step with the Controller parameters. LoadTemplate drives the setup: it reads limits and the
' saved column layout, sets the open type (TFEX or SET), and picks the menu panel through
' InitialToolStripControls. It then builds pages in one of three ways: from saved pages, from a
' group or symbol passed in InitialValue, or from defaults or a size dialog. It finishes by
' creating page buttons, restoring the ranking sort, filling the symbol-group lists through
' InitialSymbolGroup, and calling LoadControl on the grid. UpdateController writes the grid's
' column layout back under the same key that LoadTemplate reads. Most methods log failures through
' AddErrorToLog; SetNameSector and UpdateController ignore them silently.
Partial Public Class PriceSETAdvance
    Inherits frmMainModule

    ''' <summary>
    ''' Collects the tool strips and combo boxes that make up the window's colour controls, but only
    ''' when Authorize is set. The result depends on ControlType at the time of the call: unless
    ''' ControlType is already SmartRanking, the two ranking combo boxes are left out.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ' Each call builds new lists, so earlier contents are replaced rather than added
                ' to.
                ControlToolStrips = New List(Of System.Windows.Forms.ToolStrip)
                ControlToolStrips.Add(ToolStrip2)
                ControlToolStrips.Add(ToolStripPrice)
                ControlToolStrips.Add(ToolStripSmartRanking)
                ControlComboBoxs = New List(Of System.Windows.Forms.ComboBox)
                ControlComboBoxs.Add(wcPriceSETAdvance1.ComboBox)
                ControlToolStripComboBoxs = New List(Of System.Windows.Forms.ToolStripComboBox)
                ControlToolStripComboBoxs.Add(ToolStripComboBox)
                If wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.SmartRanking Then
                    ControlToolStripComboBoxs.Add(ToolStripComboBoxSelectGroupSmartRanking)
                    ControlToolStripComboBoxs.Add(ToolStripComboBoxFavoritesColumn)
                End If
            End If

        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the exception message
            ' and the line number from GetErrorLineNumber.
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when the key is not in dicSector. Any exception is swallowed without logging.
    ''' The sector title parameter is set first, and then the caption is rebuilt from FeatureTypeID.
    ''' </summary>
    Private Sub SetNameSector(ByVal str As String)
        Try
            If dicSector.ContainsKey(str) Then
                Controller.SetParameter("SectorTitleName", dicSector(str).Title)
                Controller.Caption = GetWindowCaption(FeatureTypeID)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Stores the grid's current column layout under TEXT_COLUMN_LIST, which LoadTemplate reads
    ''' back into SaveColumn. If SetSaveColumn throws, the stored parameter stays as it was.
    ''' </summary>
    Public Overrides Sub UpdateController()
        Dim SaveColumn As String = ""
        Try
            SaveColumn = wcPriceSETAdvance1.SetSaveColumn
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_COLUMN_LIST, SaveColumn)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds group names to the grid's symbol-type list, in a fixed order, for each permission key
    ''' present in dictPermission. Nothing here clears oSymbolTypes, oTfexs, oIndustrys or oSectors
    ''' first.
    ''' </summary>
    Private Sub InitialSymbolGroup()
        Try

            If dictPermission.ContainsKey(FeatureType.PriceMAI) Then
                wcPriceSETAdvance1.oSymbolTypes.Add("MAI")
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSET50) Then
                wcPriceSETAdvance1.oSymbolTypes.Add("SET50")
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSET100) Then
                wcPriceSETAdvance1.oSymbolTypes.Add("SET100")
            End If
            If dictPermission.ContainsKey(FeatureType.PricesSET) Then
                wcPriceSETAdvance1.oSymbolTypes.Add("sSET")
            End If
            ' SETWB needs both the supportSETWB flag and its permission.
            If supportSETWB AndAlso dictPermission.ContainsKey(FeatureType.PriceSETWB) Then
                wcPriceSETAdvance1.oSymbolTypes.Add("SETWB")
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSETCLMV) Then
                wcPriceSETAdvance1.oSymbolTypes.Add("SETCLMV")
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSETHD) Then
                wcPriceSETAdvance1.oSymbolTypes.Add("SETHD")
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSETTHSI) Then
                ' The same permission adds either the fixed name or the configured display name,
                ' depending on bIsSupportSETTHSIChangeName.
                If Not bIsSupportSETTHSIChangeName Then
                    wcPriceSETAdvance1.oSymbolTypes.Add("SETTHSI")
                Else
                    wcPriceSETAdvance1.oSymbolTypes.Add(strSETTHSIUseName)
                End If
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSET50FF) Then
                wcPriceSETAdvance1.oSymbolTypes.Add(strSET50FFUseName)
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSET100FF) Then
                wcPriceSETAdvance1.oSymbolTypes.Add(strSET100FFUseName)
            End If
            ' One PriceNormal permission adds five entries: DR, ETF and the three configured ETF
            ' names.
            If dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                wcPriceSETAdvance1.oSymbolTypes.Add("DR")
                wcPriceSETAdvance1.oSymbolTypes.Add("ETF")
                wcPriceSETAdvance1.oSymbolTypes.Add(str2L_ETFName)
                wcPriceSETAdvance1.oSymbolTypes.Add(str1R_ETFName)
                wcPriceSETAdvance1.oSymbolTypes.Add(str2R_ETFName)
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSector) Then
                wcPriceSETAdvance1.oSymbolTypes.Add("SECTOR")
                wcPriceSETAdvance1.oSymbolTypes.Add("INDUSTRY")
            End If
            If dictPermission.ContainsKey(FeatureType.Warrant) Then
                wcPriceSETAdvance1.oSymbolTypes.Add("Warrant")
                wcPriceSETAdvance1.oSymbolTypes.Add("Derivative Warrant Call")
                wcPriceSETAdvance1.oSymbolTypes.Add("Derivative Warrant Put")
            End If
            ' With TFEX permission, walks the main-window TFEX index menu. It skips any top-level
            ' entry whose trimmed text is "ALL" in any letter case. Only the texts of third-level
            ' items go into oTfexs; second-level item texts are not added.
            If dictPermission.ContainsKey(FeatureType.PriceTFEXAdvance) Then
                Dim menu As ToolStripMenuItem
                Dim item As ToolStripMenuItem
                Dim sub_item As ToolStripMenuItem
                wcPriceSETAdvance1.oSymbolTypes.Add("TFEX")
                For Each menu In mdiPortal.CMIndexBoardMainTFEX.Items
                    If menu.Text.Trim.ToUpper = "ALL" Then Continue For
                    If menu.IsOnDropDown Then
                        For Each item In menu.DropDownItems
                            If menu.IsOnDropDown Then
                                For Each sub_item In item.DropDownItems
                                    wcPriceSETAdvance1.oTfexs.Add(sub_item.Text)
                                Next
                            End If
                        Next
                    End If
                Next
            End If
            ' Industry and sector lists are added whatever the permissions.
            wcPriceSETAdvance1.oIndustrys.AddRange(arrSymbolListIndustry)
            wcPriceSETAdvance1.oSectors.AddRange(arrSymbolListSector)

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Both SmartRanking feature types show the ranking panel and switch the grid to SmartRanking.
    ''' Every other feature shows the price panel and leaves ControlType unchanged.
    ''' </summary>
    Private Sub InitialToolStripControls()
        Try
            If Controller.FeatureTypeId = FeatureType.SmartRankingSET OrElse Controller.FeatureTypeId = FeatureType.SmartRankingTFEX Then
                pnlMenuPriceAdvance.Enabled = False
                pnlMenuPriceAdvance.Visible = False
                pnlMenuSmartRanking.Enabled = True
                pnlMenuSmartRanking.Visible = True
                wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.SmartRanking
            Else
                pnlMenuPriceAdvance.Enabled = True
                pnlMenuPriceAdvance.Visible = True
                pnlMenuSmartRanking.Enabled = False
                pnlMenuSmartRanking.Visible = False
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds the window's pages and loads the grid. The branch depends on whether the Controller
    ''' already has saved pages, an InitialValue, or neither.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Dim EmptyTemplate As Boolean
        Dim SymbolList As String
        Dim i As Integer
        Dim b As Boolean
        Dim Symbol As String
        Dim SymbolText As String
        Dim SymbolS() As String
        Dim m, j As Integer
        Dim key As String
        Dim value As String
        Try
            EmptyTemplate = False
            ' These limits are resource strings, converted with CInt where they size pages.
            DefaultP = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_DEFAULT_PAGE
            DefaultR = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_DEFAULT_ROW
            MinP = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MIN_PAGE
            MaxP = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MAX_PAGE
            MinR = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MIN_ROW
            MaxR = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MAX_ROW
            ' Restores the column layout written by UpdateController.
            wcPriceSETAdvance1.SaveColumn = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_COLUMN_LIST)
            ' Feature types other than these four leave OpenType as it was.
            If Controller.FeatureTypeId = FeatureType.PriceTFEXAdvance OrElse Controller.FeatureTypeId = FeatureType.SmartRankingTFEX Then
                wcPriceSETAdvance1.OpenType = TorneRel.Windows.Forms.PriceSETAdvance.enumSymbolType.TFEX
            ElseIf Controller.FeatureTypeId = FeatureType.PriceSETAdvance OrElse Controller.FeatureTypeId = FeatureType.SmartRankingSET Then
                wcPriceSETAdvance1.OpenType = TorneRel.Windows.Forms.PriceSETAdvance.enumSymbolType.SET
            End If

            ' The timer is created only once. Stopping it right after enabling leaves it idle,
            ' with an 850 ms interval, until something starts it.
            If tmReInitialProfile Is Nothing Then
                tmReInitialProfile = New System.Timers.Timer()
                tmReInitialProfile.Interval = 850
                tmReInitialProfile.Enabled = True
                tmReInitialProfile.Stop()
            End If
            ' This call must come before the ControlType test below, because it is what sets
            ' SmartRanking.
            InitialToolStripControls()
            InitialDisplayPOVolume()
            GetSupportDisplay10BidOfferSET()
            ' Price mode uses the saved default-row parameter; ranking mode uses the resource
            ' default row count.
            If wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.PriceSETAdvance Then
                DefaultRowTemplate = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_DEFAULT_ROW_TEMPLATE)
            Else
                DefaultRowTemplate = DefaultR
            End If
            If Controller.Pages.Count <> 0 Then
                curPageName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE)
                ' An empty or "0" current page is normalised to "1" and written back.
                If curPageName = "" OrElse curPageName = "0" Then
                    curPageName = "1"
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                End If
                curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
                wcPriceSETAdvance1.ClearoPagesList()
                ' Each saved page is registered with the grid in order, so grid page i matches
                ' Controller page i.
                For i = 0 To Controller.Pages.Count - 1
                    RowPPage = Controller.Pages(i).RowPerPage
                    ' A page saved with RowPerPage 0 takes the row count of its own matrix.
                    If RowPPage = 0 Then
                        RowPPage = Controller.Pages(i).Matrixs.Count
                    End If
                    wcPriceSETAdvance1.InnitialPagesSector(RowPPage)
                Next
                wcPriceSETAdvance1.SetActivePage(curPageIndex)
                ' Only the current page's symbols are loaded. A list made only of separators, such
                ' as ";;;", leaves the grid's SymbolList untouched.
                SymbolList = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                wcPriceSETAdvance1.nPageIndex = curPageIndex
                If SymbolList.Replace(";", "") <> "" Then
                    wcPriceSETAdvance1.SymbolList = SymbolList
                End If
            Else
                ' Maps short aliases to the full group names used elsewhere, such as those in
                ' InitialSymbolGroup.
                If Controller.InitialValue.Trim = "mai" Then
                    Controller.InitialValue = "MAI"
                ElseIf Controller.InitialValue.Trim = "DW Call" Then
                    Controller.InitialValue = "Derivative Warrant Call"
                ElseIf Controller.InitialValue.Trim = "DW Put" Then
                    Controller.InitialValue = "Derivative Warrant Put"
                End If
                If Controller.InitialValue <> "" Then
                    SymbolText = ""
                    SymbolS = Nothing
                    m = 0
                    j = 0
                    ' An empty result means InitialValue is not a known group. The value is then
                    ' used as the symbol list itself, and b stops the page from being renamed
                    ' after it.
                    Symbol = GetSymbolInGroup(Controller.InitialValue)
                    b = False
                    If Symbol = "" Then
                        b = True
                        Symbol = Controller.InitialValue
                    End If
                    ' Opening from InitialValue forces a PerChg sort with type "1". EmptyTemplate
                    ' makes the later code skip the saved ranking sort.
                    wcPriceSETAdvance1.CurrentSortColumn = "PerChg"
                    wcPriceSETAdvance1.CurrentSortType = "1"
                    EmptyTemplate = True
                    ' Builds one page with one row per element. For "A;B;C", m is 3, so
                    ' InitialPage(1, 3) is called and rows 0 to 2 each get the decoded element. A
                    ' trailing ";" adds an extra empty row.
                    SymbolS = Split(Symbol, ";")
                    If wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.PriceSETAdvance Then
                        ' The Tag keeps the original value; it is read back, upper-cased, as
                        ' curPageName further down.
                        ToolStripComboBox.Tag = Controller.InitialValue
                    Else
                        ToolStripComboBoxSelectGroupSmartRanking.Tag = Controller.InitialValue
                    End If
                    SetNameSector(Controller.InitialValue)
                    j = 1
                    m = SymbolS.Length
                    Controller.InitialPage(j, m, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                    If b = False Then
                        Controller.Pages(0).TextName = Controller.InitialValue
                    End If
                    wcPriceSETAdvance1.CurrentSelected = Controller.InitialValue
                    ' Clearing InitialValue means a later load of this template will not apply the
                    ' group again.
                    Controller.InitialValue = ""
                    For i = 0 To m - 1
                        Controller.SetPageMatrixParameter(0, i, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, oEncryptDecrypt.Decode(SymbolS(i)))
                    Next
                    wcPriceSETAdvance1.InnitialPages(j, m)
                    Symbol = Controller.Pages(0).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                    If Symbol.Replace(";", "") <> "" Then
                        wcPriceSETAdvance1.SymbolList = Symbol
                    End If
                    If wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.PriceSETAdvance Then
                        curPageName = ToolStripComboBox.Tag.ToString.ToUpper
                    Else
                        curPageName = ToolStripComboBoxSelectGroupSmartRanking.Tag.ToString.ToUpper
                    End If
                    curPageIndex = 0
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                Else
                    ' A built-in template whose parent name starts with "@" gets the default page
                    ' and row counts without asking. Otherwise SetMatrixCollection runs, and the
                    ' code then reads _DialogCancelled, SetPages and SetRows from it.
                    If Mid(Controller.ParentTemplate, 1, 1) = "@" AndAlso Controller.Builtin Then
                        Controller.InitialPage(CInt(DefaultP), CInt(DefaultR), My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)

                        wcPriceSETAdvance1.InnitialPages(CInt(DefaultP), CInt(DefaultR))
                    Else
                        SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_PRICE_SET, "PriceAdvance", CInt(DefaultR), CInt(MinR), CInt(MaxR), 0, 0, 0, CInt(DefaultP), CInt(MinP), CInt(MaxP), False)

                        If Not _DialogCancelled Then
                            Controller.InitialPage(SetPages, SetRows, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                            wcPriceSETAdvance1.InnitialPages(SetPages, SetRows)
                        End If
                    End If
                End If
                ' This runs after every branch without saved pages, so those loads always end on
                ' page "1", at index 0.
                curPageName = "1"
                curPageIndex = "0"
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, "1")

            End If
            ' A cancelled dialog skips all the remaining setup, including page buttons and
            ' LoadControl.
            If Not _DialogCancelled Then
                If Controller.Pages.Count > 0 Then
                    ' Page buttons are numbered from 1, one per Controller page.
                    For i = 1 To Controller.Pages.Count
                        CreatePageButton(i)
                    Next
                End If
                If wcPriceSETAdvance1.ControlType = TorneRel.Windows.Forms.PriceSETAdvance.enumControlType.SmartRanking Then
                    ' The saved ranking sort is restored only when the pages did not come from
                    ' InitialValue. Both values are trimmed.
                    If EmptyTemplate = False Then
                        key = Controller.GetParameter("CurrentSortColumn")
                        If key <> "" Then
                            key = key.Trim
                        End If
                        wcPriceSETAdvance1.CurrentSortColumn = key
                        value = Controller.GetParameter("CurrentSortType")
                        If value <> "" Then
                            value = value.Trim
                        End If
                        wcPriceSETAdvance1.CurrentSortType = value
                    End If
                End If
                ' Symbol lists, times, groups and dictIPO are all given to the grid before
                ' LoadControl.
                LoadListOfSETSymbol()
                SetGetAtoAtcTime()
                SetTimeHilightPoBg()
                InitialSymbolGroup()
                wcPriceSETAdvance1.dictIPO = dictIPO
                wcPriceSETAdvance1.LoadControl()
                ' A non-numeric default row template, such as an empty saved value, falls back to
                ' the current page's row count. That value is then saved.
                If Not IsNumeric(DefaultRowTemplate) Then
                    DefaultRowTemplate = Controller.Pages(curPageIndex).Matrixs.Count
                End If
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DEFAULT_ROW_TEMPLATE, DefaultRowTemplate)
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region " << Time Hilight >>"
    ''' <summary>
    ''' Does nothing if the grid is missing or no highlight time is configured. Otherwise the
    ''' decoded value is passed to the grid.
    ''' </summary>
    Private Sub SetTimeHilightPoBg()
        Dim strHilight As String = ""
        Try
            If wcPriceSETAdvance1 Is Nothing Then Exit Sub
            strHilight = GetTimeHilightPOBg()
            If strHilight <> "" Then
                wcPriceSETAdvance1.SetTimeDisplayPOBg(Decode(strHilight))
            End If

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region
End Class
