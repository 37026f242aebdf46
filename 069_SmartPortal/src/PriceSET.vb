' A price-board window built on frmMainModule that hosts the multipage price grid wcPriceSET1 and
' keeps its pages in step with the pages stored in Controller. NewControl creates and configures
' the grid. Assigning Controller runs LoadTemplate when authorised. LoadTemplate rebuilds the
' pages from saved template pages, from an InitialValue string of the form
' "name;rows#sym;sym;...", or from a rows/pages dialog, then adds one toolbar button per page and
' fills the group combo. Page buttons, the shared rename box and the add, remove and clear buttons
' all update curPageName and curPageIndex together with Controller and the grid. A group picked in
' the combo either opens a new window through that same InitialValue format or is spread over this
' window's pages by ReloadSymbol.
Imports System.ComponentModel
Imports PopupNotifier
Imports SmartPortal.My.Resources

Public Class PriceSET
    Inherits SmartPortal.frmMainModule
    ''' <summary>
    ''' Name of the selected page in Controller.Pages; page buttons carry the same Name, so the
    ''' button clicked, the rename target and the stored TEXT_CURRENT_PAGE parameter are all found
    ''' by this string.
    ''' </summary>
    Private curPageName As String = ""
    ''' <summary>
    ''' Zero-based position of the selected page in Controller.Pages and in the grid's pages.
    ''' ClickButton compares it with a fresh name lookup so that a click on the current page does
    ''' not reload it.
    ''' </summary>
    Private curPageIndex As Integer = 0
    ''' <summary>
    ''' One rename box shared by all page buttons. DoubleClickButton puts it in the place of the
    ''' hidden current button and keeps that button in its Tag. TxtKeyDown commits the rename on
    ''' Enter, and CreatePageButton attaches that KeyDown handler by hand.
    ''' </summary>
    Private WithEvents TextBoxName As New ToolStripTextBox
    ''' <summary>
    ''' Page and row limits are held as text. LoadTemplate overwrites all six from resStrRowsColumn
    ''' resources, and each use converts them with CInt or CDbl, so the resource values must be
    ''' numeric; "1" applies only before LoadTemplate runs.
    ''' </summary>
    Private DefaultP As String = "1"
    Private MinP As String = "1"
    Private MaxP As String = "1"
    Private DefaultR As String = "1"
    Private MinR As String = "1"
    Private MaxR As String = "1"

    ''' <summary>
    ''' Returns at once when NewControl has not yet created the grid. Otherwise it pushes the
    ''' display flags and the Controller's colour, font and link settings into the grid and this
    ''' form. Colours are stored as HTML colour strings and converted with ColorTranslator.FromHtml.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcPriceSET1 Is Nothing Then Exit Sub
            UpdateDisplayVolume()
            UpdateFlash()
            wcPriceSET1.FlashColor = System.Drawing.ColorTranslator.FromHtml(Controller.FlashColor)
            wcPriceSET1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcPriceSET1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcPriceSET1.FontSize = Controller.FontSize
            wcPriceSET1.FontName = Controller.FontName
            wcPriceSET1.BidOffVolUpColor = BidOffVolUpColor
            wcPriceSET1.BidOffVolDownColor = BidOffVolDownColor
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            ' Link menu items are found by their displayed text against the resContextMenu
            ' strings, so a text that matches none of the four cases is left untouched. An enabled
            ' link gets image 3 of ImageList1 as its mark and a disabled one has its image
            ' removed.
            For Each m As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case m.Text
                    Case resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            m.Image = ImageList1.Images(3)
                        Else
                            m.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            m.Image = ImageList1.Images(3)
                        Else
                            m.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            m.Image = ImageList1.Images(3)
                        Else
                            m.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            m.Image = ImageList1.Images(3)
                        Else
                            m.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            ' Every logged error in this class uses this format: declaring type, method signature,
            ' exception message and the line from GetErrorLineNumber, joined into one string.
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The flag is reset to False before the permission check, so a reload without SupportPOVolume
    ''' hides the PO volume display again. LoadTemplate calls this before any pages are built.
    ''' </summary>
    Private Sub InitialDisplayPOVolume()
        Try
            wcPriceSET1.DisplayPOVol = False
            If dictPermission.ContainsKey(FeatureType.SupportPOVolume) Then
                wcPriceSET1.DisplayPOVol = True
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Filters pushed messages before the base class handles them. CheckMsg must accept the type. A
    ''' message that carries a symbol goes on only when some page of the grid lists that symbol. A
    ''' message with an empty symbol always goes on.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal strSymbol As String)
        Try
            Try
                ' If anything in this inner block throws, the empty Catch lets execution fall
                ' through to the base call, so the message is passed on rather than dropped.
                If CheckMsg(MsgType) = False Then Exit Sub

                If strSymbol <> "" Then
                    Dim i As Integer
                    For i = 0 To wcPriceSET1.oPages.ListOfSymbols.Count - 1
                        If wcPriceSET1.oPages.ListOfSymbols(i).ListOfSymbol.ContainsKey(strSymbol) Then
                            ' Exit Try leaves only the inner Try, so a matching page lets the
                            ' message continue to MyBase.DataInText below.
                            Exit Try
                        End If
                    Next
                    ' The symbol is not on any page of this window, so the message is ignored.
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            MyBase.DataInText(Text, MsgType, strSymbol)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' An empty configuration value leaves the grid's PO background timing as it is. A non-empty
    ''' value is passed through mdlFunctions.Decode before the grid receives it. LoadTemplate calls
    ''' this once pages exist and before LoadControl.
    ''' </summary>
    Private Sub SetTimeHilightPoBg()
        Try
            If wcPriceSET1 Is Nothing Then Exit Sub
            Dim strValue As String = ""
            strValue = mdlFunctions.GetTimeHilightPOBg
            If strValue <> "" Then
                Me.wcPriceSET1.SetTimeDisplayPOBg(mdlFunctions.Decode(strValue))
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The ATO/ATC time setting is applied only when it is configured. The current market status is
    ''' copied to the grid on every call, whatever the permissions.
    ''' </summary>
    Private Sub SetGetAtoAtcTime()
        Try
            If wcPriceSET1 Is Nothing Then Exit Sub
            Dim strValue As String = ""
            strValue = mdlFunctions.GetATOATCTIME
            If strValue <> "" Then
                Me.wcPriceSET1.SetAtoAtoTime(mdlFunctions.Decode(strValue))
            End If
            Me.wcPriceSET1.CurMarketStatus = mdlMain.m_SET.CurMarketStatus
            ' The two wording texts come from values held under the ATO_ATC_TIME permission. Each
            ' one is decoded and applied only when its lookup returns a non-empty string, so one
            ' can be set without the other.
            If mdlMain.dictPermission.ContainsKey(FeatureType.ATO_ATC_TIME) Then

                strValue = mdlFunctions.GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_ATO_ATC")
                If strValue <> "" Then
                    strValue = mdlFunctions.Decode(strValue)
                    Me.wcPriceSET1.InitialDisplayATOATC(strValue)
                End If

                strValue = ""
                strValue = mdlFunctions.GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_PO_PC")
                If strValue <> "" Then
                    strValue = mdlFunctions.Decode(strValue)
                    Me.wcPriceSET1.InitialWordingPOPC(strValue)
                End If

            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Builds the grid and gives it the connection settings from MainConfig: user key, proxy, HTTP
    ''' version, keep-alive, SOAP version, timeout and service URL. InitializeComponent must run
    ''' first, because ContextMenuStrip1 and ToolStripPrice are used below. Exceptions are logged
    ''' and leave the form without a configured grid.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            InitializeComponent()

            With Me
                .wcPriceSET1 = New TorneRel.Windows.Forms.PriceSetMultiPage.wcPriceMultiPage
                .wcPriceSET1.Name = "wcPriceSET1"
                .wcPriceSET1.KeyAuth = mdlMain.MainConfig.UserID
                .wcPriceSET1.SetIProxy = mdlMain.MainConfig.Myproxy
                .wcPriceSET1.SetMyHttpVersion = mdlMain.MainConfig.ProtocalVersion
                .wcPriceSET1.SetMyKeepAlive = mdlMain.MainConfig.KeepAlive
                .wcPriceSET1.SetMySoapVersion = mdlMain.MainConfig.SoapVersion
                .wcPriceSET1.SetMyTimeOut = mdlMain.MainConfig.TimeoutWS
                .wcPriceSET1.URL = mdlMain.MainConfig.WebService
                .wcPriceSET1.ContextMenuStrip = ContextMenuStrip1
                .AddControl(Me.wcPriceSET1)
                ' Both Top and the grid list's TopPos are placed one pixel below the page toolbar,
                ' so the first row is drawn beneath the page buttons rather than behind them.
                Me.wcPriceSET1.Top = Me.ToolStripPrice.Height + 1
                Me.wcPriceSET1.Dock = DockStyle.Fill
                .wcPriceSET1.TimeServer = mdlMain.MainConfig.DateTimeServer
                ' The grid gets references to the shared symbol tables from mdlMain, so later
                ' changes to those collections are seen by the grid without another call.
                .wcPriceSET1.dictSymbolSecnum = mdlMain.dictSymbolSecnum
                .wcPriceSET1.ListOfDRxSymbols = mdlMain.arrListOfSymbolDRx
                .wcPriceSET1.SupportOrderBookState = mdlFunctions.GetFlagSupportOrderBookState()
                .wcPriceSET1.oGridList.TopPos = Me.ToolStripPrice.Height + 1


                ' RefControl is pointed at the new grid before MyBase.AddContextMenu runs, so the
                ' base class works on the grid that now exists.
                RefControl = .wcPriceSET1
                MyBase.AddContextMenu()
                UseQueue(1, False)

                AddSetColorControls()
            End With
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only for an authorised form, the base class's control lists are replaced, not appended to,
    ''' with this window's two tool strips, the grid's combo and the group combo. A second call
    ''' therefore leaves exactly these controls registered.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(Me.ToolStrip2)
                ControlToolStrips.Add(Me.ToolStripPrice)

                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcPriceSET1.ComboBox)

                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.Add(Me.ToolStripComboBox)
            End If           
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only keys found in mdlMain.dicSector have an effect. The sector's Title is saved as the
    ''' "SectorTitleName" parameter and the caption is reset to the plain window caption.
    ''' wcPriceSET1_LoadComplete later appends that saved title once the load finishes. Errors are
    ''' dropped without logging.
    ''' </summary>
    Private Sub SetNameSector(ByVal str As String)
        Try
            If mdlMain.dicSector.ContainsKey(str) Then
                Controller.SetParameter("SectorTitleName", mdlMain.dicSector(str).Title)

                Controller.Caption = GetWindowCaption(FeatureTypeID)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the page structure, then loads the grid. When Controller already has pages, the saved
    ''' pages are reused. Otherwise pages are created from InitialValue, from the defaults for a
    ''' built-in "@" template, or from the rows/pages dialog. The common tail adds buttons and loads
    ''' the grid unless that dialog was cancelled.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            DefaultP = resStrRowsColumn.TEXT_PRICE_SET_DEFAULT_PAGE
            DefaultR = resStrRowsColumn.TEXT_PRICE_SET_DEFAULT_ROW
            MinP = resStrRowsColumn.TEXT_PRICE_SET_MIN_PAGE
            MaxP = resStrRowsColumn.TEXT_PRICE_SET_MAX_PAGE
            MinR = resStrRowsColumn.TEXT_PRICE_SET_MIN_ROW
            MaxR = resStrRowsColumn.TEXT_PRICE_SET_MAX_ROW
            InitialDisplayPOVolume()
            ' Saved template: the current page is read back by name, and the grid is sized from
            ' the page count and from the row count of that page.
            If Controller.Pages.Count <> 0 Then
                curPageName = Controller.GetParameter(resModuleProperty.TEXT_CURRENT_PAGE, Nothing)
                ' A missing or "0" current page is treated as page "1" and written back, so later
                ' lookups by name find a page.
                If curPageName = "" OrElse curPageName = "0" Then
                    curPageName = "1"
                    Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                End If
                curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
                wcPriceSET1.InnitialPages(Controller.Pages.Count, Controller.Pages(curPageIndex).Matrixs.Count)
                Dim Symbols As String = Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST)
                wcPriceSET1.nPageIndex = curPageIndex

                ' The stored symbol list is ";"-joined, one entry per row. A list made only of
                ' separators means an empty page, and loading it into the grid is skipped.
                If Symbols.Replace(";", "") <> "" Then
                    wcPriceSET1.SymbolList = Symbols
                End If
            Else
                ' InitialValue is either "name;rows#sym1;sym2;..." as built by OpenSetSymbol, or a
                ' plain "sym1;sym2;..." list. Example: "SET50;20#" followed by 50 symbols gives
                ' Tag "SET50", rs = 20 and pg = Ceiling(50 / 20) = 3 pages.
                If Controller.InitialValue <> "" Then
                    Dim splt() As String = Nothing
                    Dim strInitial As String = ""
                    Dim arrSymbol() As String = Nothing
                    Dim RowSymbol() As String = Nothing
                    Dim index As Integer = 0
                    Dim rs As Integer = CInt(DefaultR)
                    Dim pg As Integer = CInt(DefaultP)

                    If InStr(Controller.InitialValue, "#") > 0 Then
                        splt = Split(Controller.InitialValue, "#")
                        RowSymbol = Split(splt(1), ";")

                        ' The group name before ";" is kept in the combo's Tag. Page names below
                        ' and the preselected combo item in LoadListOfSETSymbol are both derived
                        ' from it.
                        ToolStripComboBox.Tag = Split(splt(0), ";")(0)

                        SetNameSector(Split(splt(0), ";")(0))
                        Try
                            ' pg is first computed with the default row count. If the header has
                            ' no rows part, for example "SET50#A;B", Split(...)(1) throws. The
                            ' Catch then keeps that first pg and resets rs to DefaultR, so the
                            ' pages still match the row count used.
                            pg = Math.Ceiling(RowSymbol.Length / rs)
                            rs = CInt(Split(splt(0), ";")(1))
                            pg = Math.Ceiling(RowSymbol.Length / rs)
                        Catch ex As Exception
                            rs = CInt(DefaultR)
                        End Try
                    Else
                        ' A plain list keeps the default page and row counts, so at most DefaultP
                        ' × DefaultR symbols are placed; the fill loop below stops placing symbols
                        ' once those rows are used.
                        RowSymbol = Split(Controller.InitialValue, ";")
                    End If
                    ' Pages are capped at MaxP. Symbols beyond MaxP × rs are not placed on any
                    ' page.
                    If pg > CDbl(MaxP) Then pg = CInt(MaxP)
                    Controller.InitialPage(pg, rs, resModuleProperty.TEXT_SYMBOL_LIST)
                    For i As Integer = 0 To Controller.Pages.Count - 1
                        ' Pages are named from the upper-cased group name and a 1-based number,
                        ' for example "SET50(1)", "SET50(2)", "SET50(3)".
                        Controller.Pages.Item(i).TextName = ToolStripComboBox.Tag.ToString.ToUpper & "(" & i + 1 & ")"
                    Next
                    ' Symbols are placed page by page and row by row, so page k row m receives
                    ' symbol k × rs + m. Each is passed through oEncryptDecrypt.Decode before
                    ' storage. When the symbols run out, the inner Exit For leaves the remaining
                    ' rows unset.
                    For k As Integer = 0 To Controller.Pages.Count - 1
                        For m As Integer = 0 To rs - 1
                            If RowSymbol.Length <= index Then Exit For
                            Controller.SetPageMatrixParameter(k, m, resModuleProperty.TEXT_SYMBOL_LIST, oEncryptDecrypt.Decode(RowSymbol(index)))

                            index += 1
                        Next
                    Next
                    wcPriceSET1.InnitialPages(pg, rs)

                    ' Only page 0 is pushed into the grid now. Other pages are loaded when their
                    ' button is first clicked, because their buttons have no Tag.
                    wcPriceSET1.LoadSymbolList(Controller.Pages(0).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST), 0)
                    curPageName = ToolStripComboBox.Tag.ToString.ToUpper & "(1)"
                    curPageIndex = "0"
                    Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                Else
                    ' A built-in template whose parent name starts with "@" gets the default page
                    ' and row counts without a prompt. Otherwise the SetMatrixCollection dialog
                    ' asks for rows and pages within the min/max limits and returns them in
                    ' SetRows and SetPages.
                    If Mid(Controller.ParentTemplate, 1, 1) = "@" AndAlso Controller.Builtin Then
                        Controller.InitialPage(CInt(DefaultP), CInt(DefaultR), resModuleProperty.TEXT_SYMBOL_LIST)
                        wcPriceSET1.InnitialPages(CInt(DefaultP), CInt(DefaultR))
                    Else
                        SetMatrixCollection(resStrRowsColumn.TEXT_PRICE_SET, "PriceNormal", CInt(DefaultR), CInt(MinR), CInt(MaxR), 0, 0, 0, CInt(DefaultP), CInt(MinP), CInt(MaxP), False)
                        If Not _DialogCancelled Then
                            Controller.InitialPage(SetPages, SetRows, resModuleProperty.TEXT_SYMBOL_LIST)
                            wcPriceSET1.InnitialPages(SetPages, SetRows)
                        End If
                    End If
                End If
                ' Every path that creates new pages starts on page "1", at index 0.
                curPageName = "1"
                curPageIndex = "0"
                Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, "1")
            End If

            ' If the dialog was cancelled, none of the steps below run: no page buttons, no group
            ' combo and no LoadControl.
            If Not _DialogCancelled Then

                If Controller.Pages.Count > 0 Then
                    ' CreatePageButton takes a 1-based page number, hence 1 To Count.
                    For i As Integer = 1 To Controller.Pages.Count
                        CreatePageButton(i)
                    Next
                End If
                ' The group combo is filled after the page buttons exist. Choosing an item from it
                ' can reload pages through OpenSetSymbol.
                LoadListOfSETSymbol()
                SetGetAtoAtcTime()
                SetTimeHilightPoBg()
                ' The timing settings, wording and IPO table are handed to the grid before
                ' LoadControl, so they are in place when it starts loading.
                wcPriceSET1.dictIPO = mdlMain.dictIPO
                wcPriceSET1.LoadControl()
            End If

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the group combo from the permissions. Group items are indented with five spaces,
    ''' and header lines contain "--"; the SelectedIndexChanged handler ignores headers and "Select
    ''' Group". OpenSetSymbol matches the trimmed, upper-cased item text, so item texts here and the
    ''' names there must agree.
    ''' </summary>
    Private Sub LoadListOfSETSymbol()
        Try
            ToolStripComboBox.Items.Clear()

            ToolStripComboBox.Items.Add("Select Group")
            ' The Then branch is empty: the separator line is added only when at least one of
            ' these ten index permissions is present.
            If Not dictPermission.ContainsKey(FeatureType.PriceSET50) _
             AndAlso Not dictPermission.ContainsKey(FeatureType.PriceSET100) _
             AndAlso Not dictPermission.ContainsKey(FeatureType.PriceSETHD) _
             AndAlso Not dictPermission.ContainsKey(FeatureType.PriceMAI) _
             AndAlso Not dictPermission.ContainsKey(FeatureType.PricesSET) _
             AndAlso Not dictPermission.ContainsKey(FeatureType.PriceSETCLMV) _
             AndAlso Not dictPermission.ContainsKey(FeatureType.PriceSETWB) _
             AndAlso Not dictPermission.ContainsKey(FeatureType.PriceSET50FF) _
             AndAlso Not dictPermission.ContainsKey(FeatureType.PriceSET100FF) _
             AndAlso Not dictPermission.ContainsKey(FeatureType.PriceSETTHSI) Then
            Else
                ToolStripComboBox.Items.Add("------------------------------")
            End If
            If dictPermission.ContainsKey(FeatureType.PriceMAI) Then
                ToolStripComboBox.Items.Add("     MAI")
            End If

            If dictPermission.ContainsKey(FeatureType.PriceSET50) Then
                ToolStripComboBox.Items.Add("     SET50")
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSET50FF) Then
                ToolStripComboBox.Items.Add("     " & mdlMain.strSET50FFUseName)

            End If


            If dictPermission.ContainsKey(FeatureType.PriceSET100) Then
                ToolStripComboBox.Items.Add("     SET100")
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSET100FF) Then
                ToolStripComboBox.Items.Add("     " & mdlMain.strSET100FFUseName)
            End If
            If dictPermission.ContainsKey(FeatureType.PricesSET) Then
                ToolStripComboBox.Items.Add("     sSET")
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSETCLMV) Then
                ToolStripComboBox.Items.Add("     SETCLMV")
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSETHD) Then
                ToolStripComboBox.Items.Add("     SETHD")
            End If
            
            ' When bIsSupportSETTHSIChangeName is set, the THSI group is listed under its
            ' configured name. OpenSetSymbol accepts both spellings.
            If dictPermission.ContainsKey(FeatureType.PriceSETTHSI) Then
                If Not bIsSupportSETTHSIChangeName Then
                    ToolStripComboBox.Items.Add("     SETTHSI")
                Else
                    ToolStripComboBox.Items.Add("     " & mdlMain.strSETTHSIUseName)
                End If
            End If
            ' SETWB needs both the global supportSETWB switch and its permission.
            If mdlMain.supportSETWB Then
                If dictPermission.ContainsKey(FeatureType.PriceSETWB) Then
                    ToolStripComboBox.Items.Add("     SETWB")
                End If
            End If
            If dictPermission.ContainsKey(FeatureType.PriceSector) Then
                ToolStripComboBox.Items.Add("----------- Sector -----------")
                ' Sort works on the shared mdlMain list in place, so every other reader of
                ' arrSymbolListSector also sees it sorted.
                mdlMain.arrSymbolListSector.Sort()
                For i As Integer = 0 To mdlMain.arrSymbolListSector.Count - 1
                    ToolStripComboBox.Items.Add("     " & Trim(mdlMain.arrSymbolListSector(i)))
                Next
            End If
            If dictPermission.ContainsKey(FeatureType.PriceWarrant) Then
                ToolStripComboBox.Items.Add("------------ Warrant ------------")
            End If
            If dictPermission.ContainsKey(FeatureType.PriceWarrant) Then

                ToolStripComboBox.Items.Add("     Warrant")
                ToolStripComboBox.Items.Add("     Derivative Warrant")
            End If
            ' One PriceNormal permission unlocks the DR, ETF and the three L&I ETF groups. The ETF
            ' item texts come from mdlMain names, which OpenSetSymbol compares after trimming and
            ' upper-casing.
            If dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                Dim tmp As String = ""
                tmp = "------------- " & mdlMain.strDRGroupName & " ---------------"
                If tmp <> "" Then
                    ToolStripComboBox.Items.Add(tmp)
                    ToolStripComboBox.Items.Add("     DR")
                End If
                tmp = "------------ ETF --------------"
                ToolStripComboBox.Items.Add(tmp)
                ToolStripComboBox.Items.Add("     ETF")
                tmp = "---------- L&I ETF ------------"
                ToolStripComboBox.Items.Add(tmp)
                ToolStripComboBox.Items.Add("     " & mdlMain.str2L_ETFName)
                ToolStripComboBox.Items.Add("     " & mdlMain.str1R_ETFName)
                ToolStripComboBox.Items.Add("     " & mdlMain.str2R_ETFName)
            End If

            ' With no Tag, the late-bound comparison treats Nothing as equal to "", so "Select
            ' Group" is selected. Any SelectedItem or SelectedIndex assignment here raises
            ' SelectedIndexChanged, which passes real group items on to OpenSetSymbol.
            If ToolStripComboBox.Tag = "" Then
                ToolStripComboBox.SelectedIndex = 0
            Else
                ' Tags arrive upper-cased from a group header, but the warrant and sSET items are mixed
                ' case, so they are mapped back to their item text. Other tags must match an item
                ' as given.
                If ToolStripComboBox.Tag.ToString.Trim.ToUpper = "WARRANT" Then
                    ToolStripComboBox.SelectedItem = "     Warrant"
                ElseIf ToolStripComboBox.Tag.ToString.Trim.ToUpper = "DERIVATIVE WARRANT" Then
                    ToolStripComboBox.SelectedItem = "     Derivative Warrant"
                ElseIf ToolStripComboBox.Tag.ToString.Trim.ToUpper = "SSET" Then
                    ToolStripComboBox.SelectedItem = "     sSET"
                Else
                    ToolStripComboBox.SelectedItem = "     " & ToolStripComboBox.Tag.ToString.Trim
                End If
            End If

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the grid exists and its FlagGetWs is True, the same guard the page buttons
    ''' use. The chosen item is trimmed and upper-cased, so "     SET50" becomes "SET50". Yes opens
    ''' a new window, No reloads this window, and Cancel does nothing.
    ''' </summary>
    Private Sub OpenSetSymbol()
        Try
            If wcPriceSET1 Is Nothing Then Exit Sub
            If wcPriceSET1.FlagGetWs = False Then Exit Sub
            Dim Result As MsgBoxResult = MsgBoxResult.Cancel
            Dim str As String = ""
            Dim Symbol As String = ""
            Dim lstsymbol() As String = Nothing
            Dim index As Integer = 0
            str = ToolStripComboBox.SelectedItem.ToString.ToUpper.Trim
            If str <> "" Then
                ' On Yes, a new client form receives InitialValue "NAME;rows#symbols", where rows
                ' is this window's first-page row count. LoadTemplate in the new window parses
                ' exactly this format.
                Result = MsgBox("Do you want to open with new window?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, "Confirm")
                Select Case Result
                    Case MsgBoxResult.Yes
                        If mdlMain.dicSector.ContainsKey(str) _
                            AndAlso dictPermission.ContainsKey(FeatureType.PriceSector) Then
                            ' Example: choosing SET50 in a window with 20 rows per page opens a
                            ' window with "SET50;20#" followed by the SET50 symbols. That window
                            ' then builds Ceiling(n / 20) pages named SET50(1), SET50(2) and so
                            ' on, up to MaxP.
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceSector, 0, 0, 80, 50, False, str & ";" & Controller.Pages(0).Matrixs.Count & "#" & mdlMain.m_SET.GetIndexIndustryFormNameOfSector(str).GetAllSymbol, False)
                        ElseIf str = "SET50" AndAlso dictPermission.ContainsKey(FeatureType.PriceSET50) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceSET50, 0, 0, 80, 50, False, "SET50;" & Controller.Pages(0).Matrixs.Count & "#" & mdlMain.m_SET.SET50.GetAllSymbol, False)
                        ElseIf str = "SET100" AndAlso dictPermission.ContainsKey(FeatureType.PriceSET100) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceSET100, 0, 0, 80, 50, False, "SET100;" & Controller.Pages(0).Matrixs.Count & "#" & mdlMain.m_SET.SET100.GetAllSymbol, False)
                        ElseIf str = "MAI" AndAlso dictPermission.ContainsKey(FeatureType.PriceMAI) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceMAI, 0, 0, 80, 50, False, "MAI;" & Controller.Pages(0).Matrixs.Count & "#" & mdlMain.m_MAI.GetAllSymbol, False)
                        ElseIf str = "SETHD" AndAlso dictPermission.ContainsKey(FeatureType.PriceSETHD) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceSETHD, 0, 0, 80, 50, False, "SETHD;" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", strListSETHD.ToArray), False)
                        ElseIf str.ToUpper = "SSET" AndAlso dictPermission.ContainsKey(FeatureType.PricesSET) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PricesSET, 0, 0, 80, 50, False, "sSET;" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", strListsSET.ToArray), False)
                        ElseIf str.ToUpper = "SETCLMV" AndAlso dictPermission.ContainsKey(FeatureType.PriceSETCLMV) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceSETCLMV, 0, 0, 80, 50, False, "SETCLMV;" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", strListSETCLMV.ToArray), False)
                        ElseIf (str.ToUpper = "SETTHSI" OrElse str.ToUpper = mdlMain.strSETTHSIUseName) AndAlso dictPermission.ContainsKey(FeatureType.PriceSETTHSI) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceSETTHSI, 0, 0, 80, 50, False, mdlMain.strSETTHSIUseName & ";" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", strListSETTHSI.ToArray), False)
                        ElseIf (str.ToUpper = mdlMain.strSET50FFUseName) AndAlso dictPermission.ContainsKey(FeatureType.PriceSET50FF) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceSET50FF, 0, 0, 80, 50, False, mdlMain.strSET50FFUseName & ";" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", strListSET50FF.ToArray), False)

                        ElseIf (str.ToUpper = mdlMain.strSET100FFUseName) AndAlso dictPermission.ContainsKey(FeatureType.PriceSET100FF) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceSET100FF, 0, 0, 80, 50, False, mdlMain.strSET100FFUseName & ";" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", strListSET100FF.ToArray), False)

                        ElseIf str.ToUpper = "SETWB" AndAlso dictPermission.ContainsKey(FeatureType.PriceSETWB) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceSETWB, 0, 0, 80, 50, False, "SETWB;" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", strListSETWB.ToArray), False)
                        ElseIf str = "WARRANT" AndAlso dictPermission.ContainsKey(FeatureType.PriceWarrant) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceWarrant, 0, 0, 80, 50, False, "WARRANT;" & Controller.Pages(0).Matrixs.Count & "#" & mdlMain.m_SET.Warrant.GetAllSymbol, False)
                        ElseIf str = "DERIVATIVE WARRANT" AndAlso dictPermission.ContainsKey(FeatureType.PriceWarrant) Then
                            ' Both warrant items open a PriceWarrant window, and the group name in
                            ' InitialValue tells the new window which symbol set it holds.
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceWarrant, 0, 0, 80, 50, False, "DERIVATIVE WARRANT" & ";" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", mdlMain.arrListCoverWarrantSymbol.ToArray), False)
                        ElseIf str.Trim.ToUpper = "DR" AndAlso dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceNormal, 0, 0, 80, 50, False, "DR" & ";" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", mdlMain.arrListOfSymbolDR.ToArray), False)
                        ElseIf str.Trim.ToUpper = "ETF" AndAlso dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceNormal, 0, 0, 80, 50, False, "ETF" & ";" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", mdlMain.arrListOfSymbolETF.ToArray), False)
                        ElseIf str.Trim.ToUpper = mdlMain.str1R_ETFName.Trim.ToUpper AndAlso dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceNormal, 0, 0, 80, 50, False, mdlMain.str1R_ETFName & ";" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", mdlMain.arrListOfSymbol1R_InverseETFs.ToArray), False)

                        ElseIf str.Trim.ToUpper = mdlMain.str2R_ETFName.Trim.ToUpper AndAlso dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceNormal, 0, 0, 80, 50, False, mdlMain.str2R_ETFName & ";" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", mdlMain.arrListOfSymbol2R_LeveragedInverseETFs.ToArray), False)

                        ElseIf str.Trim.ToUpper = mdlMain.str2L_ETFName.Trim.ToUpper AndAlso dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                            CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PriceNormal, 0, 0, 80, 50, False, mdlMain.str2L_ETFName & ";" & Controller.Pages(0).Matrixs.Count & "#" & String.Join(";", mdlMain.arrListOfSymbol2L_LeveragedETFs.ToArray), False)

                        End If
                    Case MsgBoxResult.No
                        ' The sector title is cleared first, so only a sector choice, through
                        ' SetNameSector, leaves a title that LoadComplete appends to the caption.
                        Controller.SetParameter("SectorTitleName", "")
                        If mdlMain.dicSector.ContainsKey(str) _
                            AndAlso dictPermission.ContainsKey(FeatureType.PriceSector) Then
                            SetNameSector(str)
                            Symbol = mdlMain.m_SET.GetIndexIndustryFormNameOfSector(str).GetAllSymbol
                        ElseIf str = "SET50" AndAlso dictPermission.ContainsKey(FeatureType.PriceSET50) Then
                            Symbol = mdlMain.m_SET.SET50.GetAllSymbol
                        ElseIf str = "SET100" AndAlso dictPermission.ContainsKey(FeatureType.PriceSET100) Then
                            Symbol = mdlMain.m_SET.SET100.GetAllSymbol
                        ElseIf str = "MAI" AndAlso dictPermission.ContainsKey(FeatureType.PriceMAI) Then
                            Symbol = mdlMain.m_MAI.GetAllSymbol
                        ElseIf str = "SETHD" AndAlso dictPermission.ContainsKey(FeatureType.PriceSETHD) Then
                            Symbol = String.Join(";", strListSETHD.ToArray)
                        ElseIf str.Trim.ToUpper = "SSET" Then
                            Symbol = String.Join(";", strListsSET.ToArray)
                        ElseIf str.ToUpper = "SETCLMV" Then
                            Symbol = String.Join(";", strListSETCLMV.ToArray)
                        ElseIf str.ToUpper = "SETTHSI" OrElse str.ToUpper = mdlMain.strSETTHSIUseName.ToUpper Then
                            Symbol = String.Join(";", strListSETTHSI.ToArray)
                        ElseIf (str.ToUpper = mdlMain.strSET50FFUseName.ToUpper) Then
                            Symbol = String.Join(";", strListSET50FF.ToArray)
                        ElseIf (str.ToUpper = mdlMain.strSET100FFUseName.ToUpper) Then
                            Symbol = String.Join(";", strListSET100FF.ToArray)
                        ElseIf str.ToUpper = "SETWB" Then
                            Symbol = String.Join(";", strListSETWB.ToArray)
                        ElseIf str = "WARRANT" AndAlso dictPermission.ContainsKey(FeatureType.PriceWarrant) Then
                            Symbol = mdlMain.m_SET.Warrant.GetAllSymbol
                        ElseIf str = "DERIVATIVE WARRANT" AndAlso dictPermission.ContainsKey(FeatureType.PriceWarrant) Then
                            Symbol = String.Join(";", mdlMain.arrListCoverWarrantSymbol.ToArray)
                        ElseIf str.Trim.ToUpper = "DR" AndAlso dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                            Symbol = String.Join(";", mdlMain.arrListOfSymbolDR.ToArray)
                        ElseIf str.Trim.ToUpper = "ETF" AndAlso dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                            Symbol = String.Join(";", mdlMain.arrListOfSymbolETF.ToArray)
                        ElseIf str.Trim.ToUpper = mdlMain.str1R_ETFName.Trim.ToUpper AndAlso dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                            Symbol = String.Join(";", mdlMain.arrListOfSymbol1R_InverseETFs.ToArray)
                        ElseIf str.Trim.ToUpper = mdlMain.str2R_ETFName.Trim.ToUpper AndAlso dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                            Symbol = String.Join(";", mdlMain.arrListOfSymbol2R_LeveragedInverseETFs.ToArray)
                        ElseIf str.Trim.ToUpper = mdlMain.str2L_ETFName.Trim.ToUpper AndAlso dictPermission.ContainsKey(FeatureType.PriceNormal) Then
                            Symbol = String.Join(";", mdlMain.arrListOfSymbol2L_LeveragedETFs.ToArray)
                        End If
                        ' An unmatched item leaves Symbol empty and nothing happens. Answering No
                        ' to the clear prompt also leaves the window unchanged; only Yes replaces
                        ' the pages.
                        If Symbol <> "" Then
                            lstsymbol = Split(Symbol, ";")
                            Dim ret As MsgBoxResult = MsgBox("Do you want to clear window?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm")
                            If ret = MsgBoxResult.Yes Then
                                ReloadSymbol(lstsymbol)
                            End If
                        End If
                End Select
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns the n-th ToolStripButton on ToolStripPrice, counting from zero and skipping
    ''' separators and other item types. With items [btn, sep, btn, sep, btn] and "2", it returns
    ''' the third button. Returns Nothing when there are fewer buttons or when the text is not
    ''' numeric.
    ''' </summary>
    Private Function GetButtonIndexByPageIndex(ByVal strPageIndex As String) As ToolStripButton
        Try
            Dim j As Double
            For Each item As Object In ToolStripPrice.Items
                If TypeOf (item) Is ToolStripButton Then
                    If CDbl(strPageIndex) = j Then
                        Return CType(item, ToolStripButton)
                    Else
                        j = j + 1
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Spreads a new symbol set over the pages from curPageIndex onward, adding pages up to MaxP
    ''' when needed. Example: MaxP 10, three pages, current index 1, 20 rows and 75 symbols give
    ''' cntNewPage 4, reNewPage 2 and reAddPage 2, so two pages are added.
    ''' </summary>
    Private Sub ReloadSymbol(ByVal arrSymbol() As String)
        Try
            Dim cntPage As Integer = Controller.Pages.Count
            ' The row count of page 0 is used for every page, so pages are assumed to share one
            ' row count.
            Dim cntNewPage As Integer = Math.Ceiling(arrSymbol.Length / Controller.Pages(0).Matrixs.Count)
            Dim cntMaxPage As Integer = CDbl(MaxP) - Controller.Pages.Count
            Dim reNewPage As Integer = Controller.Pages.Count - curPageIndex
            Dim reAddPage As Integer = cntNewPage - reNewPage
            Dim pageAdd As Integer = 0
            ' When more pages are needed than there is room for, only the remaining room up to
            ' MaxP is added. The symbols that still do not fit are dropped.
            If reAddPage > 0 AndAlso reAddPage >= cntMaxPage Then
                pageAdd = cntMaxPage
            ElseIf reAddPage > 0 AndAlso reAddPage < cntMaxPage Then
                pageAdd = reAddPage
            End If

            ' New pages go through AddButton_Click, so the Controller page, the grid page and the
            ' toolbar button are created together. Each starts as "New Page" and is renamed by the
            ' loop below.
            For i As Integer = 1 To pageAdd
                AddButton_Click(Me, New System.EventArgs)
            Next

            Dim lastIndex As Integer = 0
            Dim tmp As Integer = 1
            Dim symbolIndex As Integer = 0
            If pageAdd > 0 Then
                ' Continuing the example: lastIndex = 1 + 2 - 1 + 2 = 4. Without added pages it is
                ' curPageIndex - 1 + cntNewPage; for example, index 0 with 30 symbols on 20 rows
                ' gives 1.
                lastIndex = curPageIndex + reNewPage - 1 + pageAdd
            Else
                lastIndex = curPageIndex - 1 + cntNewPage
            End If

            If lastIndex > CDbl(MaxP) - 1 Then
                lastIndex = CDbl(MaxP) - 1
            End If

            For k As Integer = curPageIndex To lastIndex

                ' Relies on button n on the toolbar being page n in Controller.Pages.
                Dim btnTag As ToolStripButton = GetButtonIndexByPageIndex(k)
                btnTag.Text = ToolStripComboBox.SelectedItem.ToString.ToUpper.Trim & "(" & tmp & ")"
                ' Clearing Tag marks the other pages as not yet loaded into the grid, so
                ' ClickButton reloads them from Controller on their first click. The current page
                ' is pushed into the grid at the end of this method.
                If k <> curPageIndex Then
                    btnTag.Tag = Nothing
                End If

                Controller.Pages.Item(k).TextName = ToolStripComboBox.SelectedItem.ToString.ToUpper.Trim & "(" & tmp & ")"
                For m As Integer = 0 To Controller.Pages(0).Matrixs.Count - 1
                    ' Rows beyond the last symbol are set to "", so symbols from the previous
                    ' group do not stay on the final page. In the example, rows 15–19 of page 4
                    ' are cleared.
                    If symbolIndex >= arrSymbol.Length Then
                        Controller.SetPageMatrixParameter(k, m, resModuleProperty.TEXT_SYMBOL_LIST, "")
                        If m = Controller.Pages(0).Matrixs.Count - 1 Then
                            Exit For
                        Else
                            Continue For
                        End If

                    End If
                    Controller.SetPageMatrixParameter(k, m, resModuleProperty.TEXT_SYMBOL_LIST, mdlMain.oEncryptDecrypt.Decode(arrSymbol(symbolIndex)))
                    symbolIndex += 1
                Next
                tmp = tmp + 1
                ' Stops after lastIndex - curPageIndex + 1 pages or at the last existing page. In
                ' the example, tmp becomes 5 after k = 4, which exceeds 4, and the loop ends.
                If tmp > lastIndex - curPageIndex + 1 OrElse k + 1 > Controller.Pages.Count - 1 Then
                    Exit For

                End If
            Next
            wcPriceSET1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
            Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            UpdateController()
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Takes a 1-based page number and clamps it to the page count. AddButton_Click passes Count +
    ''' 1, which therefore maps to the newly added last page. The button's Name is the page Name, so
    ''' buttons and pages can be matched by name.
    ''' </summary>
    Private Sub CreatePageButton(ByVal IndexPage As Integer)
        Dim Button As New ToolStripButton
        Dim Splitter As New ToolStripSeparator
        Try
            Button.DisplayStyle = ToolStripItemDisplayStyle.Text
            If IndexPage > Controller.Pages.Count Then
                IndexPage = Controller.Pages.Count
            End If
            Button.Name = Controller.Pages(IndexPage - 1).Name
            Button.Size = New System.Drawing.Size(34, 22)
            Button.ToolTipText = "Double click for rename page"
            Button.CheckOnClick = True
            ' A page without a display name shows its Name, and that Name is stored back as
            ' TextName, so later renames and group names always start from a value.
            If Controller.Pages(IndexPage - 1).TextName = "" Then
                Button.Text = Button.Name
                Controller.Pages(IndexPage - 1).TextName = Button.Name
            Else
                Button.Text = Controller.Pages(IndexPage - 1).TextName
            End If
            ' The current page's button starts checked, and its Tag of 1 marks it as already
            ' loaded into the grid. The KeyDown handler is removed before it is added, so repeated
            ' calls leave one handler.
            If IndexPage = Controller.GetIndexOFPageCollectionByName(curPageName) + 1 Then
                Button.Checked = True
                Button.Tag = 1
                curPageName = Button.Name
                TextBoxName.Name = "txtName"
                TextBoxName.Size = New System.Drawing.Size(40, 20)
                RemoveHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
                AddHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
            End If
            Button.DoubleClickEnabled = True
            Button.Enabled = True
            AddHandler Button.DoubleClick, AddressOf DoubleClickButton
            AddHandler Button.Click, AddressOf ClickButton
            ' Each button is followed by its own separator. RemoveButton_Click removes the pair by
            ' position, and AddButton_Click finds the new button at Count - 2.
            ToolStripPrice.Items.Add(Button)
            ToolStripPrice.Items.Add(Splitter)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' While FlagGetWs is False, the click is undone: only the current page's button stays checked,
    ''' and focus goes to the rename box. Otherwise any open rename is committed, the clicked page
    ''' becomes current, and the grid either loads its symbols or switches to it.
    ''' </summary>
    Private Sub ClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If wcPriceSET1.FlagGetWs = False Then
                If CType(sender, ToolStripButton).Name <> curPageName Then
                    CType(sender, ToolStripButton).Checked = False
                Else
                    CType(sender, ToolStripButton).Checked = True
                End If
                TextBoxName.Focus()
                Exit Sub
            End If
            For Each menuitm As ToolStripItem In ToolStripPrice.Items
                If menuitm.GetType Is GetType(ToolStripButton) Then
                    ' A hidden button means the rename box stands in its place, so a synthetic
                    ' Enter commits that rename before the page changes.
                    If menuitm.Visible = False Then
                        TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
                        CType(menuitm, ToolStripButton).Checked = False
                        Exit For
                    End If
                End If
            Next

            curPageName = CType(sender, ToolStripButton).Name
            For Each menuitm As ToolStripItem In ToolStripPrice.Items
                If menuitm.GetType Is GetType(ToolStripButton) Then
                    If menuitm.Name = curPageName Then
                        CType(menuitm, ToolStripButton).Checked = True
                    Else
                        CType(menuitm, ToolStripButton).Checked = False
                    End If
                End If
            Next
            Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            ' TEXT_CURRENT_PAGE is written before this check, but clicking the page that is
            ' already current stops here without touching the grid.
            If curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName) Then Exit Sub
            curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
            If curPageIndex = -1 Then Exit Sub
            Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)

            ' A button without a Tag has never been loaded. It is marked loaded, the grid is
            ' cleared and that page's symbols are loaded. An empty page falls through to
            ' SetPageIndex instead.
            If CType(sender, ToolStripButton).Tag = Nothing Then
                CType(sender, ToolStripButton).Tag = 1
                Dim Symbols As String = Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST)
                If Symbols.Replace(";", "") <> "" Then
                    wcPriceSET1.ClearAllGridList()
                    wcPriceSET1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                    Exit Sub
                End If
            End If
            wcPriceSET1.SetPageIndex(curPageIndex)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Acts on curPageName rather than on sender. The matching button is hidden, the rename box is
    ''' inserted at that button's index, so the box sits just before it, and the box's Tag keeps the
    ''' button for TxtKeyDown.
    ''' </summary>
    Private Sub DoubleClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If wcPriceSET1.FlagGetWs = False Then Exit Sub
            For Each menuitm As ToolStripItem In ToolStripPrice.Items
                If menuitm.Name = curPageName Then
                    TextBoxName.Tag = ToolStripPrice.Items.Item(ToolStripPrice.Items.IndexOf(menuitm))
                    TextBoxName.Text = ToolStripPrice.Items(ToolStripPrice.Items.IndexOf(menuitm)).Text
                    ToolStripPrice.Items.Item(ToolStripPrice.Items.IndexOf(menuitm)).Visible = False
                    ToolStripPrice.Items.Insert(ToolStripPrice.Items.IndexOf(menuitm), TextBoxName)
                    TextBoxName.Focus()
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only Enter commits. The hidden button is shown again, and an empty text falls back to the
    ''' page's previous TextName. The name is copied to both the button and the Controller page, the
    ''' box is removed and the template is saved. Other handlers send a synthetic Enter to close a
    ''' pending rename.
    ''' </summary>
    Private Sub TxtKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try
            If e.KeyCode = Keys.Enter Then
                TextBoxName.Tag.Visible = True
                If TextBoxName.Text = "" Then
                    TextBoxName.Text = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName
                End If
                TextBoxName.Tag.Text = TextBoxName.Text
                TextBoxName.Tag.Checked = True
                Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName = TextBoxName.Text
                curPageName = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).Name
                TextBoxName.Text = ""
                RemoveRenameBox(ToolStripPrice, TextBoxName)
                MyBase.UpdateTemplate()
                Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Refills the grid's symbol combo from the shared lists: the full SET list when ExcludeDW is
    ''' "N", otherwise the list without DW symbols. Autocomplete uses the shared custom source.
    ''' Errors are dropped without logging.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcPriceSET1 Is Nothing Then Exit Sub
            Me.wcPriceSET1.ComboBox.Items.Clear()
            If mdlMain.MainGeneral.ExcludeDW = "N" Then
                Me.wcPriceSET1.ComboBox.Items.AddRange(mdlMain.arrSymbolListSet.ToArray)
            Else
                Me.wcPriceSET1.ComboBox.Items.AddRange(mdlMain.arrSymbolListSetMaiExcludeDW.ToArray)
            End If

            Me.wcPriceSET1.ComboBox.AutoCompleteCustomSource = mdlMain.AutoCPCustomSourceSet
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ConvertFlagOption turns the general setting into the value the grid property expects. These
    ''' update methods skip quietly until the grid exists.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If Me.wcPriceSET1 Is Nothing Then Exit Sub
        Me.wcPriceSET1.DisplayVolume = mdlFunctions.ConvertFlagOption(mdlMain.MainGeneral.DisplayVolume)
    End Sub

    Public Overrides Sub UpdateFlash()
        If Me.wcPriceSET1 Is Nothing Then Exit Sub
        ' The single Flash setting drives both price flashing and bid/offer volume flashing.
        Me.wcPriceSET1.Flash = mdlFunctions.ConvertFlagOption(mdlMain.MainGeneral.Flash)
        Me.wcPriceSET1.FlashBidOffVol = mdlFunctions.ConvertFlagOption(mdlMain.MainGeneral.Flash)
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If Me.wcPriceSET1 Is Nothing Then Exit Sub
        Me.wcPriceSET1.AutoComplete = mdlFunctions.ConvertFlagOption(mdlMain.MainGeneral.AutoComplete)
    End Sub

    ''' <summary>
    ''' Copies every MainColor entry into the grid. MyBase.UpdateColor is outside the Try, so the
    ''' base class colours are still applied if a grid assignment throws.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If Me.wcPriceSET1 Is Nothing Then Exit Sub
            With Me.wcPriceSET1
                .UpColor = mdlMain.MainColor.Up
                .DownColor = mdlMain.MainColor.Down
                .NoChgColor = mdlMain.MainColor.NoChg
                .NormalColor = mdlMain.MainColor.Normal
                .DateTimeColor = mdlMain.MainColor.DateTime
                .PoColor = mdlMain.MainColor.POpen
                .VolumeColor = mdlMain.MainColor.Volume
                .ValueColor = mdlMain.MainColor.Value
                .CeilingColor = mdlMain.MainColor.Ceiling
                .FloorColor = mdlMain.MainColor.Floor
                .BgColor = mdlMain.MainColor.Bg
                .GridColor = mdlMain.MainColor.Grid
                .FlashColor = mdlMain.MainColor.Flash
                .HeaderBgColor = mdlMain.MainColor.HeaderBg
                .FontHeaderColor = mdlMain.MainColor.FontHeader
                .POBgColor = mdlMain.MainColor.HilightPO
                .BidOffVolUpColor = BidOffVolUpColor
                .BidOffVolDownColor = BidOffVolDownColor
            End With
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and does no work there. Invoke moves ClearDataInPage back to the
    ''' UI thread, which owns the grid control.
    ''' </summary>
    Private Sub ClearBgWorker_DoWork(ByVal sender As System.Object, ByVal e As DoWorkEventArgs)
        Try
            Me.Invoke(New ClearBgWorkerCallBack(AddressOf ClearDataInPage))
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Each clear uses its own BackgroundWorker, so the completed worker is disposed here.
    ''' </summary>
    Private Sub ClearBgWorker_Complate(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Try
            CType(sender, BackgroundWorker).Dispose()
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The delegate's signature matches ClearDataInPage so Invoke can call it.
    ''' </summary>
    Public Delegate Sub ClearBgWorkerCallBack()
    ''' <summary>
    ''' Clears the grid's symbol list. The Controller page parameters are not changed by this
    ''' method.
    ''' </summary>
    Private Sub ClearDataInPage()
        If wcPriceSET1 Is Nothing Then Exit Sub
        wcPriceSET1.ClearListOfSymbol()
    End Sub

    ''' <summary>
    ''' Assigning a Controller to an authorised form runs LoadTemplate at once. LoadTemplate uses
    ''' wcPriceSET1 without a Nothing check, so the grid must already exist from NewControl.
    ''' </summary>
    Public Overrides Property Controller() As SmartPortal.ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As SmartPortal.ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property

    Private Sub wcPriceSET1_Activated() Handles wcPriceSET1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' A double click on column 2 opens a graph of the symbol. One on column 3 sends "SET;symbol"
    ''' to the first enabled link, checked in order from 1 to 4. If the portal's link worker is
    ''' busy, the symbol is not sent.
    ''' </summary>
    Private Sub wcPriceSET1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcPriceSET1.DoubleClickColumn
        Try
            If Col = 2 AndAlso Symbol <> "" Then
                mdiPortal.OpenGraph(Symbol)
            ElseIf Col = 3 AndAlso Symbol <> "" Then
                If FormLink Then
                    LinkModuleNumber = 1
                ElseIf FormLink2 Then
                    LinkModuleNumber = 2
                ElseIf FormLink3 Then
                    LinkModuleNumber = 3
                ElseIf FormLink4 Then
                    LinkModuleNumber = 4
                Else
                    LinkModuleNumber = -1
                End If
                If LinkModuleNumber <> -1 Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & Symbol.Trim)
                    End If
                End If

            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPriceSET1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcPriceSET1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' When the grid asks, it receives the configured server time and the current market status,
    ''' but only on an authorised form.
    ''' </summary>
    Private Sub wcPriceSET1_GetDateTimeServer() Handles wcPriceSET1.GetDateTimeServer
        If Authorize Then
            wcPriceSET1.TimeServer = mdlMain.MainConfig.DateTimeServer
            wcPriceSET1.CurMarketStatus = mdlMain.m_SET.CurMarketStatus
        End If
    End Sub

    ''' <summary>
    ''' A symbol edited in the grid is stored in the matching Controller page row, so the template
    ''' keeps it. Page and Row arrive as Single and Byte and are widened for the call.
    ''' </summary>
    Private Sub wcPriceSET1_ItemChange(ByVal Page As Single, ByVal Symbol As String, ByVal Row As Byte) Handles wcPriceSET1.ItemChange
        Try
            Controller.SetPageMatrixParameter(Page, Row, resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' After a group load, which has an empty Symbol and a saved sector title, the title is
    ''' appended once: InStr stops a repeat. Any other load resets the caption. The group combo,
    ''' disabled in StartGetWs, is enabled again. Finally runs base LoadComplete and refocuses the
    ''' toolbar even after an error.
    ''' </summary>
    Private Sub wcPriceSET1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPriceSET1.LoadComplete
        Try
            Dim tmp As String = Controller.GetParameter("SectorTitleName", Nothing)
            If Symbol = "" AndAlso tmp <> "" Then
                If InStr(Controller.Caption, tmp) = 0 Then
                    Controller.Caption = GetWindowCaption(FeatureTypeID) & " : " & tmp
                End If
                SetTextForm(Controller.Caption)
            Else
                Controller.Caption = GetWindowCaption(FeatureTypeID)
            End If
            ToolStripComboBox.Enabled = True
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            LoadComplete("", TypeSymbol)
            ToolStripPrice.Focus()
        End Try
    End Sub

    Private Sub wcPriceSET1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcPriceSET1.MouseLeaveColumn
        Try
            If Not (wcPriceSET1 Is Nothing) Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPriceSET1_MouseOverColumn(ByVal strColumn As String) Handles wcPriceSET1.MouseOverColumn
        Try
            If Not (wcPriceSET1 Is Nothing) Then
                mdiPortal.MouseOverColumn(wcPriceSET1.PictureBox, strColumn)

            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' When the template's UniqID_BidVol names an existing BidOfferVol window, that window receives
    ''' the symbol and is activated. Otherwise a new one is created with InitialValue "symbol:". SET
    ''' symbols need BidOfferVolume permission; any other symbol uses the TFEX variant when that
    ''' permission exists.
    ''' </summary>
    Private Sub wcPriceSET1_OpenBidOffPVol(ByVal Symbol As String) Handles wcPriceSET1.OpenBidOffPVol
        Try
            If Symbol <> "" Then
                Dim ID As String = TemplateList.GetTemplateByName(Controller.ParentTemplate).UniqID_BidVol
                If dicSET.ContainsKey(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then
                    If ID = "" Then
                        CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                    Else
                        ' Errors in this lookup are dropped, so a failed search still goes on to
                        ' create a new window.
                        Try
                            For Each mdlController As ModuleController In mdlMain.TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If mdlController.FormID = ID Then
                                    CType(mdlController.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType(mdlController.Form, BidOfferVol).Active()
                                    Exit Sub

                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If
                ElseIf dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                    If ID = "" Then
                        CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                    Else
                        Try
                            For Each mdlController As ModuleController In mdlMain.TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If mdlController.FormID = ID Then
                                    CType(mdlController.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType(mdlController.Form, BidOfferVol).Active()
                                    Exit Sub

                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If
                End If
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcPriceSET1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    ''' <summary>
    ''' Bid/offer values clicked in the grid are forwarded to mdiPortal along with the symbol and
    ''' type; an empty symbol is ignored.
    ''' </summary>
    Private Sub wcPriceSET1_SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal Type As String) Handles wcPriceSET1.SendBidOff
        Try
            If Symbol <> "" Then
                mdiPortal.SetValueToKETrade(Symbol, Value, Type)
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPriceSET1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcPriceSET1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' A single-symbol load clears the sector title, so LoadComplete will not append it. The group
    ''' combo stays disabled until the grid raises LoadComplete. Errors are dropped without logging.
    ''' </summary>
    Private Sub wcPriceSET1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPriceSET1.StartGetWs
        Try
            If Symbol <> "" Then
                Controller.SetParameter("SectorTitleName", "")
            End If
            StartGetWs(Symbol, TypeSymbol)
            ToolStripComboBox.Enabled = False
            mdiPortal.SetLinkIR(Symbol)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A pending rename is committed first, and a page is added only while the count is below MaxP.
    ''' The Controller page, grid page and button are created in that order. The name "New Page" is
    ''' then set on the page and on its button; Count - 2 skips the trailing separator.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Try
            If TextBoxName.Visible Then
                TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
            End If
            If Controller.Pages.Count < CDbl(MaxP) Then
                Controller.AddPage(resModuleProperty.TEXT_SYMBOL_LIST)
                wcPriceSET1.AddPage()
                CreatePageButton(Controller.Pages.Count + 1)
                UpdateTemplate()
                Controller.Pages.Item(Controller.Pages.Count - 1).TextName = "New Page"
                ToolStripPrice.Items.Item(ToolStripPrice.Items.Count - 2).Text = "New Page"
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' At least one page is kept, and removal is allowed only while FlagGetWs is True. The
    ''' separator at ii + 1 is removed before the button at ii, so ii stays valid. The item that
    ''' slides into ii, normally the next page's button, becomes current; for example, removing B
    ''' from A, B, C selects C.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Try
            If Controller.Pages.Count <= 1 OrElse wcPriceSET1.FlagGetWs = False Then Exit Sub
            If TextBoxName.Visible Then
                TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
            End If
            Dim Result As MsgBoxResult = MsgBox("Do you want to remove page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm")
            If Result = MsgBoxResult.Yes Then
                Controller.RemovePageByName(curPageName)
                wcPriceSET1.RemovePage(curPageIndex)
                For Each menuitm As ToolStripItem In ToolStripPrice.Items
                    If menuitm.Name = curPageName Then
                        Dim ii As Integer = ToolStripPrice.Items.IndexOf(menuitm)
                        ToolStripPrice.Items.RemoveAt(ii + 1)
                        ToolStripPrice.Items.RemoveAt(ii)
                        Try
                            If ToolStripPrice.Items.Count > 0 Then
                                CType(ToolStripPrice.Items(ii), ToolStripButton).Checked = True
                                curPageIndex = Controller.GetIndexOFPageCollectionByName(CType(ToolStripPrice.Items(ii), ToolStripButton).Name)
                                curPageName = ToolStripPrice.Items(ii).Name
                                Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                                ' The newly selected page gets loaded into the grid if its button
                                ' has no Tag yet. Otherwise the grid only switches its page index.
                                If ToolStripPrice.Items(ii).Tag Is Nothing Then
                                    ToolStripPrice.Items(ii).Tag = 1
                                    wcPriceSET1.ClearAllGridList()
                                    If Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST).Replace(";", "") <> "" Then
                                        wcPriceSET1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                    End If
                                Else
                                    ToolStripPrice.Items(ii).Tag = 1
                                    wcPriceSET1.SetPageIndex(curPageIndex)
                                End If
                            End If
                            Exit For
                        Catch ex As Exception
                            ' If the item at ii cannot be used as a button, for example after
                            ' removing the last page, item 2 is selected instead and the current
                            ' index is set to 0.
                            If ToolStripPrice.Items.Count > 0 Then
                                CType(ToolStripPrice.Items(2), ToolStripButton).Checked = True
                                curPageIndex = 0
                                curPageName = ToolStripPrice.Items(2).Name
                                Controller.SetParameter(resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                                If ToolStripPrice.Items(2).Tag Is Nothing Then
                                    ToolStripPrice.Items(2).Tag = 1
                                    wcPriceSET1.ClearAllGridList()
                                    If Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST).Replace(";", "") <> "" Then
                                        wcPriceSET1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                    End If
                                Else
                                    ToolStripPrice.Items(2).Tag = 1
                                    wcPriceSET1.SetPageIndex(0)
                                End If
                            End If
                            Exit For

                        End Try
                    End If
                Next
                wcPriceSET1.SetNewPageIndex(curPageIndex)
                UpdateTemplate()
            End If

        Catch ex As Exception
            mdlFunctions.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A pending rename is committed first. Clearing is allowed only while FlagGetWs is True and
    ''' after confirmation, and it runs through a short-lived BackgroundWorker that passes the work
    ''' back to the UI thread.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If TextBoxName.Visible Then
            TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
        End If
        If wcPriceSET1.FlagGetWs Then
            Dim Result As MsgBoxResult = MsgBox("Do you want to clear data of page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm")
            If Result = MsgBoxResult.Yes Then
                Dim ClearBgWorker As BackgroundWorker = New BackgroundWorker()
                AddHandler ClearBgWorker.DoWork, AddressOf ClearBgWorker_DoWork
                AddHandler ClearBgWorker.RunWorkerCompleted, AddressOf ClearBgWorker_Complate
                ClearBgWorker.RunWorkerAsync()
            End If
        End If

    End Sub

    ''' <summary>
    ''' A click on either tool strip activates this window.
    ''' </summary>
    Private Sub ToolStrip2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripPrice.Click, ToolStrip2.Click
        Active()
    End Sub

    Private Sub ToolStripComboBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox.Click

    End Sub

    ''' <summary>
    ''' Enter runs OpenSetSymbol directly, without the header and "Select Group" filter applied by
    ''' SelectedIndexChanged.
    ''' </summary>
    Private Sub ToolStripComboBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            OpenSetSymbol()
        End If
    End Sub

    Private Sub ToolStripComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox.SelectedIndexChanged
        ' Nothing, "Select Group" and header lines are skipped. InStr returns 0 when "--" is
        ' absent, so only real group items reach OpenSetSymbol.
        If ToolStripComboBox.SelectedItem IsNot Nothing AndAlso ToolStripComboBox.SelectedItem <> "Select Group" AndAlso InStr(ToolStripComboBox.SelectedItem.ToString, "--", CompareMethod.Text) <= 0 Then
            OpenSetSymbol()
        End If

    End Sub
End Class
