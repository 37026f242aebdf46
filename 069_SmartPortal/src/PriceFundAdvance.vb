' Hosts the ucPriceFundAdvance grid in a template window and keeps it in step with the
' ModuleController that stores its pages, per-row symbols and settings. NewControl must create the
' grid before the Controller setter runs LoadTemplate, which restores or creates pages, adds one
' toolbar button per page and fills the fund-type and asset-management combo boxes. Choosing from
' those combo boxes gathers matching fund symbols, resizes the current page and writes one symbol
' per matrix row through ReloadSymbol, then hands the list to the grid. Page buttons switch,
' rename, add, remove and clear pages, while grid events feed back symbol edits, load status and
' requests to open other windows. curPageName and curPageIndex are read and written by many
' handlers and must name the same page.
Imports System.ComponentModel
Imports System.Reflection.MethodBase
Imports TorneRel.Windows.Forms.PriceFundAdvance
Imports TorneRel.Windows.Forms.StockChart
Imports System.Text

''' <summary>
''' Handlers wrapped in Try log exceptions through AddErrorToLog instead of rethrowing, so a failure
''' stops the method part-way and keeps whatever changes it had already made.
''' </summary>
Public Class PriceFundAdvance
    ''' <summary>
    ''' Name of the page whose button is checked. It is the page's Name, not its display TextName,
    ''' and it is saved as the current-page parameter so the same page is restored on the next load.
    ''' </summary>
    Dim curPageName As String = ""
    ''' <summary>
    ''' Zero-based index into Controller.Pages for curPageName; ReloadSymbol, EditPageMatrix and the
    ''' grid calls use it as the page to act on.
    ''' </summary>
    Dim curPageIndex As Integer = 0
    ''' <summary>
    ''' Single rename box reused for every page: DoubleClickButton inserts it in place of a hidden
    ''' page button and keeps that button in its Tag, and TxtKeyDown writes the new name back.
    ''' </summary>
    Private WithEvents TextBoxName As New ToolStripTextBox
    ''' <summary>
    ''' Page and row limits, reloaded from resources in LoadTemplate. They are kept as text and
    ''' converted with CInt or CDbl where used, so they must hold numeric text.
    ''' </summary>
    Dim DefaultP As String = "1"
    Dim MinP As String = "1"
    Dim MaxP As String = "1"
    Dim DefaultR As String = "1"
    Dim MinR As String = "1"
    Dim MaxR As String = "1"
    ''' <summary>
    ''' Row count that new, cleared and refilled pages start from; a refilled page never drops below
    ''' it (see EditPageMatrix). It is stored as text and saved as a controller parameter.
    ''' </summary>
    Dim DefaultRowTemplate As String = ""
    ''' <summary>
    ''' Scratch value used while LoadTemplate sizes each saved page.
    ''' </summary>
    Dim RowPPage As Integer = 0
    ''' <summary>
    ''' One-shot timer: created stopped in LoadTemplate, started when the form is shown, and
    ''' disposed on its first Elapsed.
    ''' </summary>
    Private WithEvents tmReInitialProfile As Timers.Timer = Nothing
    ''' <summary>
    ''' Placeholder texts placed first in the two combo boxes; ToolStripSearch_Click compares
    ''' selections against them to tell "nothing chosen" apart from a real choice.
    ''' </summary>
    Dim DefaultListOfSymbol_listfund As String = "Select Fund Type"
    Dim DefaultListOfSymbol_listasset As String = "Select Asset Management"
    ''' <summary>
    ''' Title of the tax-allowance header entry. OpenSetSymbol and ToolStripSearch_Click match the
    ''' dash-stripped header text against it to gather every tax-allowance fund.
    ''' </summary>
    Dim strFixFundTaxAllowance As String = "Fund for tax allowance"
    ''' <summary>
    ''' Created in NewControl; several handlers check it for Nothing because they can run before it
    ''' exists.
    ''' </summary>
    Friend WithEvents wcPriceFundAdvance As TorneRel.Windows.Forms.PriceFundAdvance.ucPriceFundAdvance = Nothing
    Dim cmbVisibled As New ComboBox
    ''' <summary>
    ''' Button of the current page. wcPriceFundAdvance_SetLoadPageStatus sets its Tag to 1 once the
    ''' page has loaded or failed five times in a row, which changes how ClickButton reopens that
    ''' page.
    ''' </summary>
    Dim btnCurPage As ToolStripButton = Nothing
    ''' <summary>
    ''' False while the grid reports loading (EnableLoading) and True again after Disableloading;
    ''' ExcelButton_Click refuses to export while it is False.
    ''' </summary>
    Dim bAction As Boolean = True
    ''' <summary>
    ''' Pushes the controller's display settings into the grid. It then refreshes the link menu so
    ''' the items of enabled link groups show an image and the others show none.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcPriceFundAdvance Is Nothing Then
                Exit Sub
            End If
            UpdateDisplayVolume()
            UpdateFlash()
            wcPriceFundAdvance.FlashColor = Drawing.ColorTranslator.FromHtml(Controller.FlashColor)
            wcPriceFundAdvance.BgColor = Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcPriceFundAdvance.GridColor = Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcPriceFundAdvance.FontSize = Controller.FontSize
            wcPriceFundAdvance.FontName = Controller.FontName
            wcPriceFundAdvance.BidOffVolUpColor = BidOffVolUpColor
            wcPriceFundAdvance.BidOffVolDownColor = BidOffVolDownColor
            ' The four link flags are copied from the controller before the menu loop, because
            ' both that loop and the column-6 double click read them.
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            ' Menu items are matched by their text against the four resource strings; an item
            ' whose text matches none of them is left untouched.
            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            item.Image = Me.ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing: this window takes no action on incoming text data.
    ''' </summary>
    Public Overrides Sub DataInText(Text As String, MsgType As String, Symbol As String)

    End Sub
    ''' <summary>
    ''' Creates and configures the grid, adds it to the window and sets it as RefControl. This has
    ''' to happen before the Controller setter calls LoadTemplate, which uses the grid from its
    ''' first step.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            InitializeComponent()
            With Me
                .wcPriceFundAdvance = New TorneRel.Windows.Forms.PriceFundAdvance.ucPriceFundAdvance()
                .wcPriceFundAdvance.Name = "wcPriceFundAdvance"

                .wcPriceFundAdvance.KeyAuth = MainConfig.UserID
                .wcPriceFundAdvance.SetIProxy = MainConfig.Myproxy
                .wcPriceFundAdvance.SetMyKeepAlive = MainConfig.KeepAlive
                .wcPriceFundAdvance.SetMyTimeOut = MainConfig.TimeoutWS
                .wcPriceFundAdvance.URL = MainConfig.WebServiceFundUrl
                .wcPriceFundAdvance.SymbolFund = arrSymbolListFund
                .wcPriceFundAdvance.ContextMenuStrip = ContextMenuStrip1
                ' Trading features in the grid are switched on only when the user holds the
                ' eFinTrade permission.
                If dictPermission.ContainsKey(FeatureType.eFinTrade) Then
                    wcPriceFundAdvance.TradingSet = True
                Else
                    wcPriceFundAdvance.TradingSet = False
                End If
                .wcPriceFundAdvance.listIsWarrant = dictShareTypeIsWarrant
                .wcPriceFundAdvance.dictShareTypeSymbol = dictShareTypeSymbol
                .AddControl(.wcPriceFundAdvance)
                .wcPriceFundAdvance.Top = ToolStripPrice.Height + 1
                .wcPriceFundAdvance.Dock = DockStyle.Fill
                .wcPriceFundAdvance.TimeServer = MainConfig.DateTimeServer
                .wcPriceFundAdvance.oGridList.TopPos = ToolStripPrice.Height
                .RefControl = .wcPriceFundAdvance
                MyBase.AddContextMenu()

                .UseQueue(1, False)
                ' Colour-theming lists are registered last, after the grid exists, because one of
                ' them is the grid's own ComboBox.
                AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Registers the toolbars and combo boxes whose colours are themed elsewhere. When Authorize is
    ''' False the whole step is skipped and the lists keep their previous contents.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(ToolStrip2)
                ControlToolStrips.Add(ToolStripPrice)

                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcPriceFundAdvance.ComboBox)

                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.Add(ToolStripComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Looks the sector up by key; an unknown key leaves the title parameter and the caption
    ''' unchanged. The stored SectorTitleName is later appended to the caption by the LoadComplete
    ''' handler.
    ''' </summary>
    Private Sub SetNameSector(str As String)
        Try
            If dicSector.ContainsKey(str) Then
                Controller.SetParameter("SectorTitleName", dicSector(str).Title)
                Controller.Caption = GetWindowCaption(FeatureTypeID)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Saves the grid's current column layout into the controller, so that LoadTemplate hands it
    ''' back through SaveColumn on the next load.
    ''' </summary>
    Public Overrides Sub UpdateController()
        Dim strList As String = ""
        Try
            strList = wcPriceFundAdvance.SetSaveColumn()
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_COLUMN_LIST, strList)

        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Switches the window into ranking mode for the two SmartRanking feature types: the page menu
    ''' panel is hidden and the grid's ControlType changes. That ControlType later stops
    ''' CreatePageButton from adding page buttons.
    ''' </summary>
    Private Sub InitialToolStripControls()
        Try
            If Controller.FeatureTypeId = FeatureType.SmartRankingSET OrElse Controller.FeatureTypeId = FeatureType.SmartRankingTFEX Then
                Me.pnlMenuPriceAdvance.Enabled = False
                Me.pnlMenuPriceAdvance.Visible = False
                wcPriceFundAdvance.ControlType = enumControlType.PriceFundAdvanceRanking
            Else
                Me.pnlMenuPriceAdvance.Enabled = True
                Me.pnlMenuPriceAdvance.Visible = True
            End If

        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Restores the window from the controller. Saved pages are rebuilt with their row counts and
    ''' current page. Without saved pages, pages are created from an initial symbol list, from
    ''' built-in defaults, or from the sizes chosen in SetMatrixCollection. Unless that choice was
    ''' cancelled, it then adds page buttons, restores the ranking sort settings, fills the combo
    ''' boxes and loads the grid.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim blnParameter As Boolean = False
            ' The limits are read from resource strings on every load and replace the field
            ' defaults.
            DefaultP = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_DEFAULT_PAGE
            DefaultR = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_DEFAULT_ROW
            MinP = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MIN_PAGE
            MaxP = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MAX_PAGE
            MinR = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MIN_ROW
            MaxR = My.Resources.resStrRowsColumn.TEXT_PRICE_SET_MAX_ROW
            ' The column layout saved by UpdateController is handed back to the grid here.
            wcPriceFundAdvance.SaveColumn = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_COLUMN_LIST)
            ''setdisplay indicatorby permission.
            SetDisplayIndicatorsPermission()
            wcPriceFundAdvance.OpenType = enumSymbolType.Matrix
            ' The interval is 850 ms. Setting Enabled and then calling Stop leaves the timer
            ' created but not running, so it only starts in the Shown handler. The Nothing check
            ' stops a second LoadTemplate from creating another timer.
            If tmReInitialProfile Is Nothing Then
                tmReInitialProfile = New System.Timers.Timer
                tmReInitialProfile.Interval = 850
                tmReInitialProfile.Enabled = True
                tmReInitialProfile.Stop()
            End If
            ' Must run before the ControlType test below, because this call is what switches the
            ' grid to ranking mode.
            InitialToolStripControls()
            ' Only the normal price board uses the saved row template; ranking mode uses the
            ' resource default row count.
            If (wcPriceFundAdvance.ControlType = enumControlType.PriceFundAdvance) Then
                DefaultRowTemplate = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_DEFAULT_ROW_TEMPLATE)
            Else
                DefaultRowTemplate = DefaultR
            End If
            ' Saved pages exist, so they are rebuilt rather than new ones created.
            If Controller.Pages.Count <> 0 Then
                curPageName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE)
                ' An empty page name or "0" means nothing usable was saved, so page "1" is chosen
                ' and written back.
                If curPageName = "" OrElse curPageName = "0" Then 'protect not save current page
                    curPageName = "1"
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                End If
                ' The index is looked up by name because pages are identified by Name, while
                ' buttons show TextName.
                curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
                ' The grid's page list is cleared before one sector per saved page is added, so
                ' repeated loads do not stack pages.
                wcPriceFundAdvance.ClearoPagesList()
                For i As Integer = 0 To Controller.Pages.Count - 1
                    RowPPage = Controller.Pages(i).RowPerPage
                    ' A RowPerPage of 0 means unset. Such a page takes the row count of its own
                    ' matrix.
                    If RowPPage = 0 Then
                        RowPPage = Controller.Pages(i).Matrixs.Count
                    End If
                    ' Each saved page becomes one grid sector of RowPPage rows, in controller
                    ' order, so grid and controller page indexes match.
                    wcPriceFundAdvance.InnitialPagesSector(RowPPage)
                Next
                ' Only the current page's symbols go to the grid now; other pages load when their
                ' button is clicked.
                wcPriceFundAdvance.SetActivePage(curPageIndex)
                Dim lst = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                wcPriceFundAdvance.nPageIndex = curPageIndex
                ' A list made only of separators, such as ";;;", counts as empty and is not sent,
                ' which leaves the grid page blank.
                If lst.Replace(";", "") <> "" Then wcPriceFundAdvance.SymbolList = lst
            Else
                ' An InitialValue, a ";"-separated list of encoded symbols, makes a single page
                ' with one matrix row per element. Example: three elements give InitialPage(1, 3),
                ' and rows 0 to 2 each receive the decoded element.
                If Controller.InitialValue <> "" Then
                    Dim FP, FS As Integer
                    Dim FF As String = "", TempArray() As String = Nothing
                    Dim IsEmpty As Boolean = False
                    FF = ""
                    FP = 0
                    FS = 0
                    If FF = "" Then
                        IsEmpty = True
                        FF = Controller.InitialValue
                    End If
                    ' Lists opened this way start sorted on PerChg with sort type "1".
                    ' blnParameter then stops the saved ranking sort further down from replacing
                    ' this sort.
                    wcPriceFundAdvance.CurrentSortColumn = "PerChg"
                    wcPriceFundAdvance.CurrentSortType = "1"
                    blnParameter = True
                    ' Split keeps empty parts: "A;B;" gives three elements, the last one empty, so
                    ' the page gets three rows.
                    TempArray = Split(FF, ";")
                    ' The combo's Tag holds the text to select; LoadListofFundSymbol later selects
                    ' the item whose text matches it.
                    ToolStripComboBox.Tag = Controller.InitialValue
                    SetNameSector(Controller.InitialValue)
                    FP = 1
                    FS = TempArray.Length
                    Controller.InitialPage(FP, FS, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                    If Not IsEmpty Then
                        Controller.Pages(0).TextName = Controller.InitialValue
                    End If
                    wcPriceFundAdvance.CurrentSelected = Controller.InitialValue
                    ' InitialValue is cleared once it has been used, so a later LoadTemplate on
                    ' the same controller takes another branch.
                    Controller.InitialValue = ""
                    For x As Integer = 0 To FS - 1
                        ' Each element is decoded before it is stored, so the matrix holds decoded
                        ' symbols.
                        Controller.SetPageMatrixParameter(0, x, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, mdlMain.oEncryptDecrypt.Decode(TempArray(x)))
                    Next
                    ' Pages are created on the controller first and then mirrored on the grid with
                    ' the same sizes; the grid's pages and the controller's pages must stay in
                    ' step.
                    wcPriceFundAdvance.InnitialPages(FP, FS)
                    FF = Controller.Pages(0).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                    If FF.Replace(";", "") <> "" Then wcPriceFundAdvance.SymbolList = FF

                    curPageName = ToolStripComboBox.Tag.ToString.ToUpper
                    curPageIndex = 0
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                ElseIf (Mid(Controller.ParentTemplate, 1, 1) = "@") AndAlso Controller.Builtin Then
                    ' Built-in templates whose parent name starts with "@" get the resource
                    ' default page and row counts without asking the user.
                    Controller.InitialPage(CInt(DefaultP), CInt(DefaultR), My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                    wcPriceFundAdvance.InnitialPages(CInt(DefaultP), CInt(DefaultR))
                Else
                    ' Otherwise the page and row sizes come from SetMatrixCollection, bounded by
                    ' the resource minimums and maximums. Pages are created only when
                    ' _DialogCancelled stays False, and SetPages and SetRows carry the chosen
                    ' sizes.
                    SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_PRICE_SET, "PriceFundAdvance", CInt(DefaultR), CInt(MinR), CInt(MaxR), 0, 0, 0, CInt(DefaultP), CInt(MinP), CInt(MaxP), False)
                    If _DialogCancelled = False Then
                        Controller.InitialPage(SetPages, SetRows, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                        wcPriceFundAdvance.InnitialPages(SetPages, SetRows)
                    End If
                End If
                ' All three creation paths end here on page "1" at index 0, replacing any
                ' current-page value set above.
                curPageName = "1"
                curPageIndex = "0"
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, "1")
            End If
            ' When page creation was cancelled, no buttons are made, the combo boxes stay unfilled
            ' and the grid is not loaded.
            If _DialogCancelled = False Then
                If Controller.Pages.Count > 0 Then
                    ' Buttons are numbered from 1; CreatePageButton maps number n to
                    ' Controller.Pages(n - 1).
                    For PageNum As Integer = 1 To Controller.Pages.Count
                        CreatePageButton(PageNum)
                    Next
                End If
                ' In ranking mode the saved sort column and sort type are restored, trimmed,
                ' unless an initial symbol list has already set its own sort.
                If ((wcPriceFundAdvance.ControlType = enumControlType.PriceFundAdvanceRanking) AndAlso (blnParameter = False)) Then
                    Dim strCurSortCol As String = ""
                    strCurSortCol = Controller.GetParameter("CurrentSortColumn")
                    If strCurSortCol <> "" Then
                        strCurSortCol = strCurSortCol.Trim
                    End If
                    wcPriceFundAdvance.CurrentSortColumn = strCurSortCol
                    Dim strCurSortType As String = ""
                    strCurSortType = Controller.GetParameter("CurrentSortType")
                    If strCurSortType <> "" Then
                        strCurSortType = strCurSortType.Trim
                    End If
                    wcPriceFundAdvance.CurrentSortType = strCurSortType
                End If
                LoadListofFundSymbol()
                wcPriceFundAdvance.dictIPO = mdlMain.dictIPO
                ' LoadControl runs only after the page layout, symbol list, sort settings and IPO
                ' data have been set on the grid.
                wcPriceFundAdvance.LoadControl()
                ' A saved row template that is empty or not numeric is replaced by the current
                ' page's row count. For example, a 20-row page stores "20", which AddButton_Click
                ' and ClearDataInPage then use.
                If Not IsNumeric(DefaultRowTemplate) Then
                    DefaultRowTemplate = Controller.Pages(curPageIndex).Matrixs.Count
                End If
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_DEFAULT_ROW_TEMPLATE, DefaultRowTemplate)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds both combo boxes from the fund dictionaries and reselects the entries named by each
    ''' combo's Tag. The fund-type list holds, in order, the placeholder, then for each asset group
    ''' a dashed header string followed by its category items, then a tax-allowance header and its
    ''' items.
    ''' </summary>
    Private Sub LoadListofFundSymbol()
        Dim objAsset As Object = Nothing
        Dim strNameTaxAllowance As String = ""
        Dim Pos As Integer = 0
        Try
            strNameTaxAllowance = ""
            Pos = 0
            objAsset = Nothing
            cmbVisibled.Visible = False
            cmbVisibled.Items.Clear()
            cmbVisibled.Sorted = True
            ToolStripComboBox.Items.Clear()
            ' Index 0 of each combo is its placeholder, which the reselection below falls back to.
            ToolStripComboBox.Items.Add(DefaultListOfSymbol_listfund) ' Select Fund Type"
            ToolStripComboBox1.Items.Clear()
            ToolStripComboBox1.Items.Add(DefaultListOfSymbol_listasset) 'Select Asset Management
            ' Only brokers with at least one symbol are listed. The broker whose text matches the
            ' asset combo's Tag, ignoring case and spaces at the ends, becomes the item to
            ' reselect.
            If dictFundBroker IsNot Nothing AndAlso dictFundBroker.Count > 0 Then
                For Each objFundBrokerItem As clsFundBrokerItem In dictFundBroker.Values
                    If objFundBrokerItem.Symbols.Count > 0 Then
                        ToolStripComboBox1.Items.Add(objFundBrokerItem)
                        If ToolStripComboBox1.Tag IsNot Nothing AndAlso objFundBrokerItem.ToString.Trim.ToUpper = ToolStripComboBox1.Tag.ToString.Trim.ToUpper Then
                            objAsset = objFundBrokerItem
                        End If
                    End If
                Next
            End If
            If dictFundCategoryByAsset IsNot Nothing AndAlso dictFundCategoryByAsset.Count > 0 Then
                For Each objByAsset As KeyValuePair(Of String, Dictionary(Of String, clsFundCategoryItem)) In dictFundCategoryByAsset
                    If objByAsset.Value.Count > 0 Then
                        ' Headers are plain strings wrapped in eight dashes on each side.
                        ' OpenSetSymbol and ToolStripSearch_Click recognise them by the dashes and
                        ' strip the dashes to find the group key.
                        ToolStripComboBox.Items.Add("-------- " & objByAsset.Key & " --------")
                        ' A header matches when the Tag, with every dash removed and trimmed,
                        ' equals the group key ignoring case. For example, a Tag of "-------- ABC
                        ' --------" becomes "abc".
                        If ToolStripComboBox.Tag IsNot Nothing AndAlso ToolStripComboBox.Tag.ToString.Trim <> "" AndAlso objByAsset.Key.Trim.ToLower = Trim(ToolStripComboBox.Tag.ToString.Trim.ToLower.Replace("-", "")) Then
                            Pos = ToolStripComboBox.Items.Count - 1
                        End If

                        ' When several entries match, Pos ends on the last one added, because each
                        ' match overwrites it.
                        For Each objAIMC As KeyValuePair(Of String, clsFundCategoryItem) In objByAsset.Value
                            ToolStripComboBox.Items.Add(objAIMC.Value)
                            If ToolStripComboBox.Tag IsNot Nothing AndAlso objAIMC.Value.ToString.Trim.ToUpper = ToolStripComboBox.Tag.ToString.Trim.ToUpper Then
                                Pos = ToolStripComboBox.Items.Count - 1
                            End If

                        Next
                    End If
                Next
            End If
            If dictFundTaxAllowance IsNot Nothing AndAlso dictFundTaxAllowance.Count > 0 Then
                ' Unlike the asset headers, this header is compared with the Tag only after
                ' trimming and upper-casing, without removing dashes.
                strNameTaxAllowance = "-------- " & strFixFundTaxAllowance & " --------"
                ToolStripComboBox.Items.Add(strNameTaxAllowance)
                If ToolStripComboBox.Tag IsNot Nothing AndAlso strNameTaxAllowance.Trim.ToUpper = ToolStripComboBox.Tag.ToString.Trim.ToUpper Then
                    Pos = ToolStripComboBox.Items.Count - 1
                End If
                ' Tax-allowance items with an empty tax_allowance_type are left out of the list.
                For Each objTaxAllowance As clsFundTaxAllowanceItem In dictFundTaxAllowance.Values
                    If objTaxAllowance.tax_allowance_type <> "" Then
                        ToolStripComboBox.Items.Add(objTaxAllowance)

                        If ToolStripComboBox.Tag IsNot Nothing AndAlso objTaxAllowance.ToString.Trim.ToUpper = ToolStripComboBox.Tag.ToString.Trim.ToUpper Then
                            Pos = ToolStripComboBox.Items.Count - 1
                        End If
                    End If
                Next
            End If

            ' A Tag of Nothing also compares equal to "" in Visual Basic, so an unset Tag selects
            ' the placeholder. Changing the selection here raises SelectedIndexChanged, which runs
            ' the search handler.
            If ToolStripComboBox.Tag = "" Then
                ToolStripComboBox.SelectedIndex = 0
            Else
                ToolStripComboBox.SelectedIndex = Pos
            End If

            If ToolStripComboBox1.Tag = "" Then
                ToolStripComboBox1.SelectedIndex = 0
            Else
                ' The asset combo is reselected by object, using the broker found in the loop
                ' above; if no broker matched, objAsset is Nothing.
                ToolStripComboBox1.SelectedItem = objAsset
            End If

        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#Region "Dynamic Sector Symbol Toolbar"
    ''' <summary>
    ''' Turns a chosen fund-type or broker entry into a list of encoded symbols and, after the user
    ''' confirms, loads them into the current page. Header strings collect every fund under the
    ''' group, deduplicated and sorted by a SortedDictionary. Broker, tax-allowance and category
    ''' items supply their own symbols in dictionary order.
    ''' </summary>
    Private Sub OpenSetSymbol(ByVal oitems As Object)
        Dim strSymbolList() As String
        Dim cmb As ToolStripComboBox = Nothing
        Dim strCate As String = ""
        Try
            ' Nothing happens unless the grid's bGetWs flag is True; the page-editing handlers use
            ' the same guard.
            If wcPriceFundAdvance Is Nothing OrElse wcPriceFundAdvance.bGetWs = False Then Exit Sub
            Dim strTemp As String = ""
            strSymbolList = Nothing
            Dim result As New StringBuilder
            Dim strSymbol As String = ""
            If oitems IsNot Nothing Then
                result.Length = 0
                ' A string counts as a group header when it contains "----" or the word "other" in
                ' any case. Any other string falls through every branch and produces no symbols.
                If (((TypeOf oitems Is String) AndAlso (oitems.ToString.Trim <> "") AndAlso (InStr(oitems.ToString, "----", CompareMethod.Text) > 0)) OrElse ((TypeOf oitems Is String) AndAlso (oitems.ToString.Trim <> "") AndAlso (InStr(oitems.ToString.Trim.ToLower, "other", CompareMethod.Text) > 0))) Then
                    Dim strCat As String = ""
                    ' Using the keys of a SortedDictionary gives an alphabetical list in which
                    ' each symbol appears once, even when it belongs to several categories of the
                    ' group.
                    Dim sortdict As New SortedDictionary(Of String, String)
                    cmb = Me.ToolStripComboBox
                    strCate = "CATEGORY"
                    strTemp = strCate & ";" & oitems.ToString
                    ' Removing all dashes and trimming turns "-------- ABC --------" into "ABC",
                    ' the key used for the lookups below.
                    strCat = Trim(oitems.ToString.Trim.Replace("-", ""))
                    If strCat.Trim.ToUpper = "OTHER" Then
                        If dictFundSymbolOthers IsNot Nothing AndAlso dictFundSymbolOthers.Count > 0 Then
                            For Each strkey As String In dictFundSymbolOthers.Keys
                                If sortdict.ContainsKey(strkey) = False Then
                                    sortdict.Add(strkey, strkey)
                                End If
                            Next
                        End If
                    ElseIf strCat.Trim.ToUpper = strFixFundTaxAllowance.Trim.ToUpper Then
                        If dictFundTaxAllowance IsNot Nothing AndAlso dictFundTaxAllowance.Count > 0 Then
                            For Each objTaxAllowance As clsFundTaxAllowanceItem In dictFundTaxAllowance.Values
                                If objTaxAllowance.symbols IsNot Nothing AndAlso objTaxAllowance.symbols.Count > 0 Then
                                    For Each strkey As String In objTaxAllowance.symbols.Keys
                                        If sortdict.ContainsKey(strkey) = False Then
                                            sortdict.Add(strkey, strkey)
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    ElseIf dictFundCategoryByAsset.ContainsKey(strCat) Then

                        For Each objCatItem As clsFundCategoryItem In dictFundCategoryByAsset(strCat).Values
                            For Each symbolItem As SymbolFundItem In objCatItem.Symbols.Values
                                If sortdict.ContainsKey(symbolItem.Symbol) = False Then
                                    sortdict.Add(symbolItem.Symbol, symbolItem.Symbol)
                                End If
                            Next
                        Next
                    End If

                    If sortdict IsNot Nothing AndAlso sortdict.Count > 0 Then
                        For Each key As String In sortdict.Keys
                            ' Each symbol is encoded, and any "#" in the result is swapped for
                            ' "[sharp;]". The marker is turned back into "#" before the split
                            ' below, so the list elements keep the encoded text.
                            result.Append(oEncryptDecrypt.Encode(key).Replace("#", "[sharp;]"))
                            result.Append(";")
                        Next
                    End If

                ElseIf TypeOf oitems Is clsFundBrokerItem Then
                    ' Broker entries target the asset combo, so ReloadSymbol names the page from
                    ' that combo's selection.
                    cmb = ToolStripComboBox1
                    strCate = "BROKER"
                    strTemp = strCate & ";" & oitems.ToString
                    For Each objSymbol As SymbolFundItem In DirectCast(oitems, clsFundBrokerItem).Symbols.Values
                        result.Append(oEncryptDecrypt.Encode(objSymbol.Symbol).Replace("#", "[sharp;]"))
                        result.Append(";")
                    Next
                ElseIf TypeOf oitems Is clsFundTaxAllowanceItem Then
                    cmb = ToolStripComboBox
                    strCate = "CATEGORY"
                    strTemp = strCate & ";" & oitems.ToString
                    ' The item is looked up again by its tax_allowance_desc, and the symbols come
                    ' from the dictionary's entry for that key.
                    If dictFundTaxAllowance IsNot Nothing AndAlso dictFundTaxAllowance.ContainsKey(DirectCast(oitems, clsFundTaxAllowanceItem).tax_allowance_desc) Then
                        If dictFundTaxAllowance(DirectCast(oitems, clsFundTaxAllowanceItem).tax_allowance_desc).symbols IsNot Nothing AndAlso dictFundTaxAllowance(DirectCast(oitems, clsFundTaxAllowanceItem).tax_allowance_desc).symbols.Count > 0 Then
                            For Each strkey As String In dictFundTaxAllowance(DirectCast(oitems, clsFundTaxAllowanceItem).tax_allowance_desc).symbols.Keys
                                result.Append(oEncryptDecrypt.Encode(strkey).Replace("#", "[sharp;]"))
                                result.Append(";")
                            Next
                        End If
                    End If
                ElseIf TypeOf oitems Is clsFundCategoryItem Then
                    cmb = ToolStripComboBox
                    strCate = "CATEGORY"
                    strTemp = strCate & ";" & oitems.ToString
                    For Each objSymbol As SymbolFundItem In DirectCast(oitems, clsFundCategoryItem).Symbols.Values
                        result.Append(oEncryptDecrypt.Encode(objSymbol.Symbol).Replace("#", "[sharp;]"))
                        result.Append(";")
                    Next
                End If
                strSymbol = result.ToString.Trim
                If strSymbol = "" Then
                    Exit Sub '--No symbol reload--
                Else
                    ' Every appended symbol is followed by ";", so dropping the last character
                    ' turns "X;Y;" into "X;Y", which splits into two elements.
                    strSymbol = strSymbol.Substring(0, strSymbol.Length - 1) 'remove last delimiter
                End If
                If strSymbol <> "" Then
                    strSymbolList = Split(strSymbol.Replace("[sharp;]", "#"), ";")
                    ' Answering No leaves the page and its symbols unchanged.
                    If MsgBox("Do you want to clear window?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                        ReloadSymbol(strSymbolList, cmb, strCate)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Finds the toolbar button for a zero-based page index by counting ToolStripButton items in
    ''' toolbar order, skipping other item kinds. A button whose Tag is 99999 is counted but never
    ''' returned. Nothing is returned when the index is past the last button, and also when an
    ''' exception occurs, because the exception is swallowed.
    ''' </summary>
    Private Function GetButtonIndexByPageIndex(ByVal strPageIndex As String) As ToolStripButton
        Dim sIndex As Double = 0 'index of page
        Dim objButton As ToolStripButton = Nothing
        Try
            For Each item As Object In ToolStripPrice.Items
                If TypeOf item Is ToolStripButton Then
                    If Not DirectCast(item, ToolStripButton).Tag = 99999 AndAlso CDbl(strPageIndex) = sIndex Then
                        objButton = item
                        Exit For
                    Else
                        sIndex += 1
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        Return objButton
    End Function
    ''' <summary>
    ''' Loads a gathered symbol list into the current page. It renames the page button and the page
    ''' from the combo selections, sizes the page's matrix, writes one decoded symbol per row and
    ''' blanks the remaining rows. It then reloads the grid and saves the column layout. Example: 3
    ''' symbols on a page resized to 20 rows fill rows 0 to 2 and clear rows 3 to 19.
    ''' </summary>
    Private Sub ReloadSymbol(ByVal arrSymbol() As String, ByVal cmb As ToolStripComboBox, ByVal strCate As String, Optional ByVal strSymbolType As String = "", Optional ByVal cmb_bro As ToolStripComboBox = Nothing)
        Dim objbtn As ToolStripButton = Nothing
        Try
            ' Relies on page buttons appearing on the toolbar in page order, which
            ' CreatePageButton keeps by appending each new button.
            objbtn = GetButtonIndexByPageIndex(curPageIndex)
            ' The display text comes from GetDisplayText. cmb_bro is Nothing unless a broker
            ' filter was applied, and the ?. operator then passes Nothing.
            Dim pagename As String = GetDisplayText(cmb.SelectedItem, strCate, cmb_bro?.SelectedItem)
            objbtn.Text = pagename
            Controller.Pages(curPageIndex).TextName = GetDisplayText(cmb.SelectedItem, strCate, cmb_bro?.SelectedItem)
            ' The matrix is resized before the loop so that it has at least as many rows as there
            ' are symbols.
            EditPageMatrix(arrSymbol.Length)
            Dim count As Integer = 0
            For i As Integer = 0 To Controller.Pages(curPageIndex).Matrixs.Count - 1
                ' Rows past the end of the symbol list are emptied, so symbols from the previous
                ' list do not remain.
                If count >= arrSymbol.Length Then
                    Controller.SetPageMatrixParameter(curPageIndex, i, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, "")
                    Continue For
                End If
                ' The symbols come encoded: the fund list's plain symbols are encoded as they are gathered.
                Controller.SetPageMatrixParameter(curPageIndex, i, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, mdlMain.oEncryptDecrypt.Decode(arrSymbol(count)))
                count += 1
            Next
            ' The grid reloads from the controller's joined parameter list, so it receives exactly
            ' what was just stored.
            wcPriceFundAdvance.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            ' UpdateController saves the grid's column layout after the reload.
            UpdateController()
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Resizes the current page's matrix to the requested row count, but never below
    ''' DefaultRowTemplate, then records the final size as RowPerPage. Examples with a default of
    ''' 20: 10 rows and a request of 3 adds 10 rows to reach 20; 40 rows and a request of 25 shrinks
    ''' the page to 25; 20 rows and a request of 20 changes nothing.
    ''' </summary>
    Private Sub EditPageMatrix(ByVal newRow As Integer)
        Dim rowx As Integer = 0
        Dim rowz As Integer = 0
        Dim rowy As Integer = 0
        Try
            rowx = Controller.Pages(curPageIndex).Matrixs.Count
            rowz = newRow
            ' DefaultRowTemplate must hold numeric text here; otherwise CDbl and CInt throw and
            ' the catch logs the error.
            If rowz < CDbl(DefaultRowTemplate) Then
                rowz = CInt(DefaultRowTemplate)
            End If
            If rowx <> rowz Then
                If rowz > rowx Then
                    rowy = rowz - rowx
                    ' The add call takes the number of rows to add, while RemoveRowsPageMatrixs
                    ' below is given the target row count rowz.
                    Controller.AddRowsPageMatrixs(curPageIndex, rowy, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                ElseIf rowx > rowz Then
                    Controller.RemoveRowsPageMatrixs(curPageIndex, rowz)
                End If
            End If
            ' RowPerPage is stored so that LoadTemplate rebuilds the page with this many rows.
            Controller.Pages(curPageIndex).RowPerPage = Controller.Pages(curPageIndex).Matrixs.Count
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Adds a toggle button and a separator for page number IndexPage, counted from 1. Numbers
    ''' above the page count are clamped to the last page, which AddButton_Click relies on when it
    ''' passes Count + 1. A page without a display name gets its Name as TextName. The current
    ''' page's button is checked and prepares the rename box, and buttons are added only in normal
    ''' price-board mode.
    ''' </summary>
    Private Sub CreatePageButton(ByVal IndexPage As Integer)
        Dim button As New ToolStripButton
        Dim btnSeparator As New ToolStripSeparator
        Try
            button.DisplayStyle = ToolStripItemDisplayStyle.Text
            If IndexPage > Controller.Pages.Count Then
                IndexPage = Controller.Pages.Count
            End If
            ' The button's Name is the page Name, which ClickButton, RemoveButton_Click and the
            ' rename code use to find the page again.
            button.Name = Controller.Pages(IndexPage - 1).Name
            button.Size = New System.Drawing.Size(34, 22)
            button.ToolTipText = "Double click for rename page"
            button.CheckOnClick = True
            If Controller.Pages(IndexPage - 1).TextName = "" Then
                button.Text = button.Name
                Controller.Pages(IndexPage - 1).TextName = button.Name
            Else
                button.Text = Controller.Pages(IndexPage - 1).TextName
            End If
            ' The current page is identified through curPageName. Its button is checked and, on
            ' the first such call only, stored in btnCurPage.
            If IndexPage = Controller.GetIndexOFPageCollectionByName(curPageName) + 1 Then
                button.Checked = True
                curPageName = button.Name
                TextBoxName.Name = "txtName"
                TextBoxName.Size = New System.Drawing.Size(120, 20)
                ' Removing the handler before adding it keeps exactly one KeyDown handler
                ' attached, even though this runs on every page load.
                RemoveHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
                AddHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
                If btnCurPage Is Nothing Then
                    btnCurPage = button
                End If
            End If
            button.DoubleClickEnabled = True
            button.Enabled = True
            AddHandler button.DoubleClick, AddressOf DoubleClickButton
            AddHandler button.Click, AddressOf ClickButton
            ' Each button is followed by its own separator. RemoveButton_Click removes the item
            ' after the button together with the button, so the pair must stay adjacent.
            If (wcPriceFundAdvance.ControlType = enumControlType.PriceFundAdvance) Then
                ToolStripPrice.Items.Add(button)
                ToolStripPrice.Items.Add(btnSeparator)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Switches to the clicked page. While the grid's bGetWs flag is False, it only restores the
    ''' checked state and keeps focus on the rename box. Otherwise it commits any open rename and
    ''' checks only the clicked button. For a button whose Tag is still Nothing, it either loads the
    ''' page's saved symbols or falls through to SetPageIndex.
    ''' </summary>
    Private Sub ClickButton(ByVal sender As Object, ByVal e As EventArgs)
        Dim toolstripItem As ToolStripItem
        Try
            If wcPriceFundAdvance Is Nothing AndAlso wcPriceFundAdvance.bGetWs = False Then Exit Sub
            If wcPriceFundAdvance.bGetWs = False Then
                If DirectCast(sender, ToolStripButton).Name <> curPageName Then
                    DirectCast(sender, ToolStripButton).Checked = False
                Else
                    DirectCast(sender, ToolStripButton).Checked = True
                End If
                TextBoxName.Focus()
                Exit Sub
            End If
            If wcPriceFundAdvance.ControlType = enumControlType.PriceFundAdvance Then
                For Each toolstripItem In ToolStripPrice.Items 'save the name of current page if the name has been changed.
                    If toolstripItem.GetType Is GetType(ToolStripButton) Then
                        ' A hidden page button means the rename box is standing in its place;
                        ' simulating Enter commits the new name before the switch.
                        If Not toolstripItem.Visible Then
                            TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
                            DirectCast(toolstripItem, ToolStripButton).Checked = False
                            Exit For
                        End If
                    End If
                Next
            End If
            curPageName = DirectCast(sender, ToolStripButton).Name
            If wcPriceFundAdvance.ControlType = enumControlType.PriceFundAdvance Then
                For Each toolstripItem In ToolStripPrice.Items
                    If toolstripItem.GetType Is GetType(ToolStripButton) Then
                        If toolstripItem.Name = curPageName Then
                            DirectCast(toolstripItem, ToolStripButton).Checked = True
                        Else
                            DirectCast(toolstripItem, ToolStripButton).Checked = False
                        End If
                    End If
                Next
            End If
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            ' Clicking the page that is already current stops here, after the current-page
            ' parameter has been saved.
            If curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName) Then
                Exit Sub
            End If
            curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
            ' An unknown page name gives index -1, and the switch stops.
            If curPageIndex = -1 Then Exit Sub
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            btnCurPage = sender
            ' Tag Nothing marks a page whose load has not yet succeeded or failed five times. If
            ' that page has saved symbols, they are sent with LoadSymbolList and the method
            ' returns. An empty page is marked with Tag 1 and falls through to SetPageIndex.
            If DirectCast(sender, ToolStripButton).Tag = Nothing Then
                Dim lst = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                If lst.Replace(";", "") <> "" Then
                    wcPriceFundAdvance.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                    Exit Sub
                Else
                    btnCurPage.Tag = 1
                End If
            End If
            ' For pages already marked, the grid's sort and scroll position are reset and the grid
            ' switches page with SetPageIndex.
            wcPriceFundAdvance.oGridList.UnSorted()
            wcPriceFundAdvance.oGridList.SetDefaultScrollBar()
            wcPriceFundAdvance.oGridList.CanSelectionRow = False
            wcPriceFundAdvance.SetPageIndex(curPageIndex)
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Starts renaming the current page. The rename box takes the button's text, the button is
    ''' hidden, and the box is inserted at the button's position. The button is kept in the box's
    ''' Tag for TxtKeyDown.
    ''' </summary>
    Private Sub DoubleClickButton(ByVal sender As Object, ByVal e As EventArgs)
        Dim ToolStripsItems As System.Windows.Forms.ToolStripItem
        Try
            If wcPriceFundAdvance.bGetWs = False Then Exit Sub
            Dim ts As ToolStrip = Nothing
            ts = Me.ToolStripPrice
            For Each ToolStripsItems In ts.Items
                If ToolStripsItems.Name = curPageName Then
                    TextBoxName.Tag = ts.Items(ts.Items.IndexOf(ToolStripsItems))
                    TextBoxName.Text = ts.Items(ts.Items.IndexOf(ToolStripsItems)).Text
                    ts.Items(ts.Items.IndexOf(ToolStripsItems)).Visible = False
                    ' Inserting at the button's index places the box just before the hidden
                    ' button.
                    ts.Items.Insert(ts.Items.IndexOf(ToolStripsItems), TextBoxName)
                    TextBoxName.Focus()
                    Exit For
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Commits a rename when Enter is pressed. The hidden button reappears with the new text; an
    ''' empty entry keeps the page's previous TextName. The page and the current-page parameter are
    ''' updated and the template is saved. Other keys do nothing, and any exception is dropped
    ''' without logging.
    ''' </summary>
    Private Sub TxtKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try
            If e.KeyCode = Keys.Enter Then
                ' Tag holds the ToolStripButton stored by DoubleClickButton; its members are
                ' reached through late binding.
                TextBoxName.Tag.Visible = True
                If TextBoxName.Text = "" Then
                    TextBoxName.Text = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName
                End If
                TextBoxName.Tag.Text = TextBoxName.Text
                TextBoxName.Tag.Checked = True
                Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName = TextBoxName.Text
                curPageName = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).Name
                TextBoxName.Text = ""
                ' The rename box is taken off the toolbar, so page-button positions match page
                ' indexes again.
                RemoveRenameBox(ToolStripPrice, TextBoxName)
                MyBase.UpdateTemplate()
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Refills the grid's symbol combo from arrSymbolListFund, with matching auto-complete, only
    ''' when the user holds the PriceFundAdvance permission; without that permission the combo is
    ''' left empty.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcPriceFundAdvance IsNot Nothing Then
                wcPriceFundAdvance.ComboBox.Items.Clear()
                If dictPermission.ContainsKey(FeatureType.PriceFundAdvance) Then
                    wcPriceFundAdvance.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceFund
                End If
                If dictPermission.ContainsKey(FeatureType.PriceFundAdvance) Then wcPriceFundAdvance.ComboBox.Items.AddRange(arrSymbolListFund.ToArray)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub UpdateDisplayVolume()
        If wcPriceFundAdvance IsNot Nothing Then
            wcPriceFundAdvance.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub
    ''' <summary>
    ''' Both price flashing and bid/offer-volume flashing follow the single global Flash option.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If wcPriceFundAdvance IsNot Nothing Then
            wcPriceFundAdvance.Flash = ConvertFlagOption(MainGeneral.Flash)
            wcPriceFundAdvance.FlashBidOffVol = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub
    Public Overrides Sub UpdateAutoComplete()
        If wcPriceFundAdvance IsNot Nothing Then
            wcPriceFundAdvance.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    ''' <summary>
    ''' Copies every colour from the global MainColor settings into the grid, then lets the base
    ''' class apply its own colours. The base call still runs when a copy throws, but not when the
    ''' grid is missing, because Exit Sub leaves before reaching it.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcPriceFundAdvance Is Nothing Then
                Exit Sub
            End If
            With wcPriceFundAdvance
                .AvgColor = MainColor.Avg
                .BgColor = MainColor.Bg
                .BuyColor = MainColor.Buy
                .CeilingColor = MainColor.Ceiling
                .DateTimeColor = MainColor.DateTime
                .DownColor = MainColor.Down
                .FlashColor = MainColor.Flash
                .FloorColor = MainColor.Floor
                .GridColor = MainColor.Grid
                .NoChgColor = MainColor.NoChg
                .NormalColor = MainColor.Normal
                .PoColor = MainColor.POpen
                .PremiumColor = MainColor.Premium
                .PrevColor = MainColor.Prev
                .SellColor = MainColor.Sell
                .UpColor = MainColor.Up
                .ValueColor = MainColor.Value
                .VolumeColor = MainColor.Volume
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SortHeaderBgColor = MainColor.SortHeaderBg
                .BidOffVolUpColor = BidOffVolUpColor
                .BidOffVolDownColor = BidOffVolDownColor
            End With
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub
    ''' <summary>
    ''' ClearButton_Click runs a BackgroundWorker whose DoWork uses this delegate with Invoke to run
    ''' ClearDataInPage on the UI thread, since that method changes controls. The completion handler
    ''' disposes the worker.
    ''' </summary>
    Public Delegate Sub ClearBgWorkerCallBack()
    Private Sub ClearBgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New ClearBgWorkerCallBack(AddressOf ClearDataInPage))
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub ClearBgWorker_Complate(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Empties the grid's rows and resets the current page's matrix to DefaultRowTemplate rows. The
    ''' request equals EditPageMatrix's floor, so the page ends with exactly that many rows.
    ''' </summary>
    Private Sub ClearDataInPage()
        If wcPriceFundAdvance IsNot Nothing Then
            wcPriceFundAdvance.ClearListOfSymbol(CInt(DefaultRowTemplate))
            EditPageMatrix(CInt(DefaultRowTemplate))
        End If
    End Sub
    ''' <summary>
    ''' Setting the controller also loads the template when Authorize is True, so the grid must
    ''' already exist from NewControl; otherwise LoadTemplate's first access to the grid throws and
    ''' is logged.
    ''' </summary>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then LoadTemplate()
        End Set
    End Property
    ''' <summary>
    ''' Activating the grid activates this window.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_Activated() Handles wcPriceFundAdvance.Activated
        MyBase.Active()
    End Sub
    ''' <summary>
    ''' Opens stock-focus pages for a flag string such as "&lt;A&gt;&lt;B&gt;", whose angle brackets
    ''' become ";", giving "A", "B" and empty parts. A part found in arrSign opens the history page,
    ''' and a part found in arrRightBenefit opens the right-benefit page; one flag can open both
    ''' pages.
    ''' </summary>
    Private Sub OpenStockFocus(ByVal Symbol As String, ByVal Flag As String, ByVal CommID As String)
        Dim strWeb As String = ""
        Dim arr As String() = Nothing
        Try
            Dim i As Integer
            Flag = Trim(Flag.Replace("<", ";"))
            Flag = Trim(Flag.Replace(">", ";"))
            arr = Split(Flag, ";", , CompareMethod.Text)
            For i = 0 To arr.Length - 1
                If arr(i) <> "" AndAlso arrSign.Contains(arr(i)) Then
                    ' The address is the main web root plus the user id and company id as query
                    ' values.
                    strWeb = MainConfig.MainWeb & "stockfocus/history.aspx?userid=" & MainConfig.UserID & "&com_id=" & CommID
                    DetectOpenLinkUrl(strWeb)
                    Exit For
                End If
            Next

            For i = 0 To arr.Length - 1
                If arr(i) <> "" AndAlso arrRightBenefit.Contains(arr(i)) Then
                    strWeb = MainConfig.MainWeb & "stockfocus/right_benefit.aspx?userid=" & MainConfig.UserID & "&com_id=" & CommID
                    DetectOpenLinkUrl(strWeb)
                    Exit Sub
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the file named by the worker's argument when that file exists.
    ''' </summary>
    Private Sub bgRemoveProfile_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim strPath As String = e.Argument
            If System.IO.File.Exists(strPath) = True Then
                My.Computer.FileSystem.DeleteFile(strPath)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs InitialProfileProcess on the UI thread. A BackgroundWorker's DoWork marshals the call
    ''' with Invoke, and the completion handler disposes the worker.
    ''' </summary>
    Public Sub InitialProfile()
        Try
            Dim bgWorker As New BackgroundWorker
            AddHandler bgWorker.DoWork, AddressOf bgInitialProfile_DoWork
            AddHandler bgWorker.RunWorkerCompleted, AddressOf bgWorker_RunCompleted
            bgWorker.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Delegate Sub InitialProfileHandler()
    Private Sub InitialProfileProcess()
        Try
            If Authorize AndAlso wcPriceFundAdvance IsNot Nothing Then
                If wcPriceFundAdvance.ControlType <> enumControlType.PriceFundAdvanceRanking Then
                    Exit Sub
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub bgInitialProfile_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New InitialProfileHandler(AddressOf InitialProfileProcess))
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub AddFavoritesColumnProcess(ByVal strName As String)
    End Sub
    ''' <summary>
    ''' AddFavoritesColumn and RemoveFavoritesColumn run their Process methods on the UI thread
    ''' through Invoke, which blocks the calling thread until they finish.
    ''' </summary>
    Public Delegate Sub AddFavoritesColumnHandler(ByVal strName As String)
    Public Delegate Sub RemoveFavoritesColumnHandler(ByVal strName As String)
    Public Sub RemoveFavoritesColumn(ByVal strName As String)
        Me.Invoke(New RemoveFavoritesColumnHandler(AddressOf RemoveFavoritesColumnProcess), strName)
    End Sub
    Public Sub AddFavoritesColumn(ByVal strName As String)
        Me.Invoke(New AddFavoritesColumnHandler(AddressOf AddFavoritesColumnProcess), strName)
    End Sub
    Private Sub RemoveFavoritesColumnProcess(ByVal strName As String)
    End Sub
    ''' <summary>
    ''' Runs on a worker thread with the clsProfile as its argument; the favourites-column call
    ''' inside is marshalled to the UI thread.
    ''' </summary>
    Private Sub bgAddProfile_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Dim objProfile As clsProfile = e.Argument
            Dim objController As New ModuleController
            AddFavoritesColumn(objProfile.Name)
            objController.Pages = Controller.Pages
            objController.Parameters = Controller.Parameters
            objController.SetParameter("FavoritesName", objProfile.Name)
            objController.SetParameter("CurrentSortColumn", objProfile.CurrentSortColumn)
            objController.SetParameter("CurrentSortType", objProfile.CurrentSortType)
            objController.SetParameter(My.Resources.resModuleProperty.TEXT_COLUMN_LIST, objProfile.SaveColumns)
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Shared completion handler that disposes each finished worker.
    ''' </summary>
    Private Sub bgWorker_RunCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        DirectCast(sender, BackgroundWorker).Dispose()
    End Sub
    ''' <summary>
    ''' A new profile from the grid is handled on a background worker, and the favourites column is
    ''' also added to the other SmartRanking windows through TemplateList.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_AddProfileEvent(oProfile As clsProfile) Handles wcPriceFundAdvance.AddProfileEvent
        Try
            Dim bgWorker As New BackgroundWorker
            AddHandler bgWorker.DoWork, AddressOf bgAddProfile_DoWork
            AddHandler bgWorker.RunWorkerCompleted, AddressOf bgWorker_RunCompleted
            bgWorker.RunWorkerAsync(oProfile)
            TemplateList.AddFavoritesColumnToOthersSmartRanking(oProfile.Name)
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The removed profile's favourites column is taken out of this window and out of the other
    ''' SmartRanking windows, and a file-removal worker is started with strPath as its argument.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_RemoveProfileEvent(oProfile As clsProfile) Handles wcPriceFundAdvance.RemoveProfileEvent
        Try
            Dim strPath As String = ""
            Dim bgWorker As BackgroundWorker
            RemoveFavoritesColumn(oProfile.Name)
            bgWorker = New BackgroundWorker
            AddHandler bgWorker.DoWork, AddressOf bgRemoveProfile_DoWork
            AddHandler bgWorker.RunWorkerCompleted, AddressOf bgWorker_RunCompleted
            bgWorker.RunWorkerAsync(strPath)
            TemplateList.RemoveFavoritesColumnToOthersSmartRanking(oProfile.Name)

            Try
                If dictPermission.ContainsKey(FeatureType.KeepTemplateServer) Then
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' EnableLoading and Disableloading show or hide the loading indicator and flip bAction, which
    ''' controls whether the Excel export is allowed.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_Disableloading() Handles wcPriceFundAdvance.Disableloading
        If wcPriceFundAdvance IsNot Nothing Then
            SetHideLoading()
            bAction = True
        End If
    End Sub
    ''' <summary>
    ''' Routes a grid double click by column number. Column 45 opens OpenSectorIndex with the
    ''' symbol's sectors from dicIndustry, 46 opens the price window for the symbol's industry
    ''' index, 4 opens a graph, 6 links the symbol, 37 opens stock-focus pages, and 42 opens a
    ''' put-through summary. Empty symbols and other columns are ignored.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_DoubleClickColumn1(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Flag As String, ByVal CommID As String) Handles wcPriceFundAdvance.DoubleClickColumn
        If Symbol <> "" AndAlso Col = 45 Then
            mdiPortal.OpenSectorIndex(dicIndustry(Symbol).GetAllSector)
        ElseIf Symbol <> "" AndAlso Col = 46 Then
            mdiPortal.OpenPrice(m_SET.GetIndexIndustryFormNameOfSector(Symbol))
        ElseIf Symbol <> "" AndAlso Col = 4 Then
            mdiPortal.OpenGraph(Symbol)
        ElseIf Symbol <> "" AndAlso Col = 6 Then
            ' Column 6 sends the symbol to the first enabled link group, tried in order 1 to 4.
            ' When none is enabled, LinkModuleNumber is -1 and nothing is sent.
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
                If mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then
                    ' The symbol is sent as "FUND;" plus the trimmed symbol, and only when the
                    ' shared link worker is idle; a click while the worker is busy is dropped.
                    mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("FUND" & ";" & Symbol.Trim)
                End If
            End If
        ElseIf Symbol <> "" AndAlso Col = 37 Then
            OpenStockFocus(Symbol, Flag, CommID)
        ElseIf Symbol <> "" AndAlso Col = 42 Then
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PutThroughSummary, 0, 0, 90, 90, False, "", False)
        End If
    End Sub
    Private Sub wcPriceSETAdvance1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcPriceFundAdvance.Drag

        frmMainAppRef.Drag(Symbol, Color)
    End Sub
    Private Sub wcPriceSETAdvance1_EnableLoading() Handles wcPriceFundAdvance.EnableLoading
        If wcPriceFundAdvance IsNot Nothing Then
            SetShowLoading()
            bAction = False
        End If
    End Sub
    ''' <summary>
    ''' Answers the grid's request for the server time and market status; an unauthorised window
    ''' sends nothing.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_GetDateTimeServer() Handles wcPriceFundAdvance.GetDateTimeServer
        If Authorize Then
            wcPriceFundAdvance.TimeServer = MainConfig.DateTimeServer
            wcPriceFundAdvance.CurMarketStatus = m_SET.CurMarketStatus
        End If
    End Sub
    ''' <summary>
    ''' Handles a grid request to show a symbol group. For SECTOR, INDUSTRY and TFEX the group name
    ''' replaces the type, and the resulting string goes to OpenSetSymbol, which acts only on
    ''' header-like strings. The fund-type combo is then pointed at the group text prefixed with
    ''' five spaces.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_GetSymbolListByGroup(ByVal strSymbolType As String, ByVal strSymbolGroup As String) Handles wcPriceFundAdvance.GetSymbolListByGroup
        If strSymbolType <> "" Then
            Dim objGroup As String = strSymbolType.Trim
            strSymbolType = strSymbolType.Trim()
            Select Case strSymbolType
                Case "SECTOR", "INDUSTRY", "TFEX"
                    strSymbolType = strSymbolGroup
                    objGroup = strSymbolGroup.Trim
            End Select
            OpenSetSymbol(strSymbolType)
            ToolStripComboBox.SelectedItem = "     " & objGroup
            wcPriceFundAdvance.CurrentSelected = objGroup
        End If
    End Sub
    ''' <summary>
    ''' Stores a symbol typed into the grid back into the controller's matrix. The page and row are
    ''' range-checked first, so edits outside the saved layout are not stored; for example, with 3
    ''' pages, a Page of 3 or higher is ignored.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_ItemChange1(ByVal Page As Single, ByVal Symbol As String, ByVal idxItem As Integer) Handles wcPriceFundAdvance.ItemChange
        Try
            If Page <= Controller.Pages.Count - 1 AndAlso idxItem <= (Controller.Pages(Page).Matrixs.Count - 1) Then
                Controller.SetPageMatrixParameter(Page, idxItem, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs when the grid finishes loading. With no symbol and a saved sector title, the title is
    ''' appended to the caption, and the InStr check stops it being appended twice; otherwise the
    ''' plain caption returns. Both combo boxes are re-enabled here after StartGetWs disabled them.
    ''' </summary>
    Private Sub wcPriceFundAdvance1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPriceFundAdvance.LoadComplete
        Try
            Dim NoMark As String = Controller.GetParameter("SectorTitleName")
            If Symbol = "" AndAlso NoMark <> "" Then
                If InStr(Controller.Caption, NoMark) = 0 Then Controller.Caption = GetWindowCaption(FeatureTypeID) & " : " & NoMark
                SetTextForm(Controller.Caption)
            Else
                Controller.Caption = GetWindowCaption(FeatureTypeID)
            End If
            ToolStripComboBox.Enabled = True
            ToolStripComboBox1.Enabled = True
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' The base LoadComplete always runs, even after an error, and is given an empty
            ' symbol.
            LoadComplete("", TypeSymbol)
            ToolStripPrice.Focus()
        End Try
    End Sub
    Private Sub wcPriceSETAdvance1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcPriceFundAdvance.MouseLeaveColumn
        Try
            If wcPriceFundAdvance IsNot Nothing Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcPriceSETAdvance1_MouseOverColumn(ByVal strColumn As String) Handles wcPriceFundAdvance.MouseOverColumn
        Try
            If wcPriceFundAdvance IsNot Nothing Then
                mdiPortal.MouseOverColumn(wcPriceFundAdvance.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Opens a bid/offer-volume window for the symbol. Symbols in dicSET use the SET feature when
    ''' it is permitted; otherwise the TFEX feature is used when that is permitted. If the parent
    ''' template records a bid-volume window id, that window is reused by setting its symbol and
    ''' activating it. When that window is missing or the lookup fails, a new window is created.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_OpenBidOffPVol(ByVal Symbol As String) Handles wcPriceFundAdvance.OpenBidOffPVol
        Dim bidvolumeID As String = ""
        Try
            If Symbol <> "" Then
                bidvolumeID = TemplateList.GetTemplateByName(Controller.ParentTemplate).UniqID_BidVol
                If dicSET.ContainsKey(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then
                    If bidvolumeID = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                    Else
                        Try
                            ' The window is found among the parent template's windows by FormID;
                            ' an exception during the search is ignored, and a new window is
                            ' created below.
                            For Each ctrl As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If ctrl.FormID = bidvolumeID Then
                                    DirectCast(ctrl.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    DirectCast(ctrl.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If
                ElseIf dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                    If bidvolumeID = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                    Else
                        Try
                            For Each ctrl As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If ctrl.FormID = bidvolumeID Then
                                    DirectCast(ctrl.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    DirectCast(ctrl.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcPriceFundAdvance.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub
    ''' <summary>
    ''' Forwards a bid/offer value to the trading window through mdiPortal; empty symbols are
    ''' ignored.
    ''' </summary>
    Private Sub wcPriceSETAdvance1_SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal Type As String) Handles wcPriceFundAdvance.SendBidOff
        Try
            If Symbol <> "" Then
                mdiPortal.SetValueToKETrade(Symbol, Value, Type)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcPriceSETAdvance1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcPriceFundAdvance.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    ''' <summary>
    ''' Tracks consecutive load failures on the grid's active page: each failure adds one to
    ''' FailNumber, and a success resets it to 0. The current button's Tag becomes 1 on a success or
    ''' on the fifth failure in a row. From then on, ClickButton reopens that page with SetPageIndex
    ''' instead of LoadSymbolList. The bAction parameter hides the field of the same name, and the
    ''' field is not changed here.
    ''' </summary>
    Private Sub wcPriceFundAdvance_SetLoadPageStatus(ByVal bAction As Boolean) Handles wcPriceFundAdvance.SetLoadPageStatus
        Try
            If bAction = False Then
                wcPriceFundAdvance.oPages.ActivePage.FailNumber += 1
            Else
                wcPriceFundAdvance.oPages.ActivePage.FailNumber = 0
            End If
            If btnCurPage IsNot Nothing Then
                If bAction OrElse wcPriceFundAdvance.oPages.ActivePage.FailNumber >= 5 Then
                    btnCurPage.Tag = 1
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Before a grid request starts, a non-empty symbol clears the saved sector title. Both combo
    ''' boxes are then disabled, so no new selection can be made until LoadComplete re-enables them.
    ''' </summary>
    Private Sub wcPriceFundAdvance_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPriceFundAdvance.StartGetWs
        Try
            If Symbol <> "" Then
                Controller.SetParameter("SectorTitleName", "")
            End If
            StartGetWs(Symbol, TypeSymbol)
            ToolStripComboBox.Enabled = False
            ToolStripComboBox1.Enabled = False
            mdiPortal.SetLinkIR(Symbol)
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Adds a page while the grid's bGetWs flag is True and the page count is below MaxP. Any open
    ''' rename is committed first, then the page is added to the controller and the grid with
    ''' DefaultRowTemplate rows and its button is created. CreatePageButton clamps the Count + 1 it
    ''' receives to the new last page.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Try
            If wcPriceFundAdvance.bGetWs = False Then Exit Sub
            If TextBoxName.Visible Then
                TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
            End If
            ' MaxP is the resource maximum page count; once that limit is reached, the click does
            ' nothing.
            If Controller.Pages.Count < CDbl(MaxP) Then
                Controller.AddPageAdvance(CInt(DefaultRowTemplate), My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                wcPriceFundAdvance.AddPage(CInt(DefaultRowTemplate))
                CreatePageButton(Controller.Pages.Count + 1)
                UpdateTemplate()
                Controller.Pages(Controller.Pages.Count - 1).TextName = "New Page"
                ToolStripPrice.Items(ToolStripPrice.Items.Count - 2).Text = "New Page"
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Removes the current page after confirmation, when more than one page exists and the grid's
    ''' bGetWs flag is True. The button and its following separator are removed, and the item that
    ''' then sits at the button's old position becomes the current page. If that step throws, for
    ''' example when the removed page was the last one, a fixed toolbar position is used instead and
    ''' the index falls back to 0.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Dim toolstripItem As ToolStripItem
        Try
            If Controller.Pages.Count > 1 AndAlso wcPriceFundAdvance.bGetWs Then
                If TextBoxName.Visible Then
                    TxtKeyDown(Me, New KeyEventArgs(Keys.Enter)) 'rename before remove
                End If
                If MsgBox("Do you want to remove page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "' ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                    ' The controller and the grid drop the same page; at this point curPageIndex
                    ' still refers to the removed page.
                    Controller.RemovePageByName(curPageName)
                    wcPriceFundAdvance.RemovePage(curPageIndex)
                    Dim blProcessGetWs As Boolean
                    Dim strList As String = ""
                    Dim ts As ToolStrip = Nothing
                    ts = Me.ToolStripPrice
                    For Each toolstripItem In ts.Items
                        If toolstripItem.Name = curPageName Then
                            Dim index As Integer = 0
                            index = ts.Items.IndexOf(toolstripItem)
                            ' The separator after the button is removed first, so index still
                            ' points at the button when the button is removed next. Afterwards,
                            ' index points at whatever followed the pair.
                            ts.Items.RemoveAt(index + 1)
                            ts.Items.RemoveAt(index)
                            Try
                                If ts.Items.Count > 0 Then
                                    DirectCast(ts.Items(index), ToolStripButton).Checked = True
                                    ' The new current page is looked up by the button's Name, not
                                    ' by its position.
                                    curPageIndex = Controller.GetIndexOFPageCollectionByName(CType(ts.Items(index), ToolStripButton).Name)
                                    curPageName = ts.Items(index).Name
                                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                                    If ts.Items(index).Tag Is Nothing Then
                                        btnCurPage = CType(ts.Items(index), ToolStripButton)
                                        strList = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                                        If strList.Replace(";", "") <> "" Then
                                            wcPriceFundAdvance.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                        End If
                                    Else
                                        btnCurPage = CType(ts.Items(index), ToolStripButton)
                                        strList = ""
                                        wcPriceFundAdvance.SetPageIndex(curPageIndex)
                                    End If
                                End If
                            Catch ex As Exception
                                If ts.Items.Count > 0 Then
                                    Dim btnc As ToolStripButton = Nothing
                                    If wcPriceFundAdvance.ControlType = enumControlType.PriceFundAdvance Then
                                        DirectCast(ts.Items(2), ToolStripButton).Checked = True
                                        curPageName = ts.Items(2).Name
                                        btnc = DirectCast(ts.Items(2), ToolStripButton)
                                    Else
                                        DirectCast(ts.Items(5), ToolStripButton).Checked = True
                                        curPageName = ts.Items(5).Name
                                        btnc = DirectCast(ts.Items(5), ToolStripButton)
                                    End If
                                    curPageIndex = 0
                                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                                    If btnc.Tag Is Nothing Then
                                        btnCurPage = btnc
                                        strList = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                                        If strList.Replace(";", "") <> "" Then
                                            wcPriceFundAdvance.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                        End If
                                    Else
                                        btnCurPage = btnc
                                        strList = ""
                                        wcPriceFundAdvance.SetPageIndex(0)
                                    End If
                                End If
                            End Try
                            Exit For
                        End If
                    Next
                    blProcessGetWs = False
                    ' blProcessGetWs is True only when the new page's list is non-empty but made
                    ' of separators only, for example ";;". The empty string set when the page's
                    ' Tag was already set gives False.
                    If strList <> "" AndAlso strList.Replace(";", "") = "" Then blProcessGetWs = True
                    ' SetNewPageIndex receives the page that is now current together with that
                    ' flag; UpdateTemplate then saves the change.
                    wcPriceFundAdvance.SetNewPageIndex(curPageIndex, blProcessGetWs)
                    UpdateTemplate()
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Clears the current page after confirmation. The work is done through a BackgroundWorker
    ''' whose DoWork invokes ClearDataInPage on the UI thread.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        Dim bgClear As BackgroundWorker
        ' Runs only while the grid's bGetWs flag is True. An open rename is committed first, so
        ' the confirmation shows the final page name.
        If wcPriceFundAdvance.bGetWs = False Then Exit Sub
        If TextBoxName.Visible Then
            TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
        End If
        If wcPriceFundAdvance.bGetWs Then
            If MsgBox("Do you want to clear data of page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "' ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                bgClear = New BackgroundWorker
                AddHandler bgClear.DoWork, AddressOf ClearBgWorker_DoWork
                AddHandler bgClear.RunWorkerCompleted, AddressOf ClearBgWorker_Complate
                bgClear.RunWorkerAsync()
            End If
        End If
    End Sub
    ''' <summary>
    ''' A click on either toolbar activates the window.
    ''' </summary>
    Private Sub ToolStrip2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStrip2.Click, ToolStripPrice.Click
        Active()
    End Sub
    ''' <summary>
    ''' Pressing Enter in the fund-type combo loads the selected entry through OpenSetSymbol, which
    ''' asks before replacing the page.
    ''' </summary>
    Private Sub ToolStripComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripComboBox.KeyDown
        If Not Authorize Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            OpenSetSymbol(DirectCast(sender, ToolStripComboBox).SelectedItem)
        End If
    End Sub
    Private Sub ToolStripComboBox_QueryAccessibilityHelp(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryAccessibilityHelpEventArgs) Handles ToolStripComboBox.QueryAccessibilityHelp

    End Sub
    ''' <summary>
    ''' Each selection change disables the combo, runs the same search as the Search button using
    ''' both combos' selections, and then enables the combo again.
    ''' </summary>
    Private Sub ToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox.SelectedIndexChanged
        SetControlEnabled(sender, False)
        ToolStripSearch_Click(ToolStripSearch, New EventArgs)
        SetControlEnabled(sender, True)
    End Sub
    ''' <summary>
    ''' The column customizer opens only for an authorised window while the grid's bGetWs flag is
    ''' True.
    ''' </summary>
    Private Sub tsbtnCustomizeColumn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripCustomize.Click
        If Not Authorize Then Exit Sub
        If wcPriceFundAdvance IsNot Nothing AndAlso wcPriceFundAdvance.bGetWs Then
            wcPriceFundAdvance.ShowCustomize()
        End If
    End Sub
    ''' <summary>
    ''' Export is refused while the window is unauthorised or while the grid reports loading.
    ''' </summary>
    Private Sub ExcelButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If Not Authorize Then Exit Sub
        If Not bAction Then Exit Sub
        wcPriceFundAdvance.oGridList.ExportExcelFile()
    End Sub
    ''' <summary>
    ''' Does nothing when no column is sorted.
    ''' </summary>
    Private Sub tsbUnsorted_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not Authorize Then Exit Sub
        If wcPriceFundAdvance.oGridList.CurrentColumnSort Is Nothing Then Exit Sub
        wcPriceFundAdvance.Unsorted()
    End Sub
    ''' <summary>
    ''' Showing the form runs InitialProfile at once and starts the one-shot timer, which runs it a
    ''' second time about 850 ms later.
    ''' </summary>
    Private Sub PriceSETAdvance_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If Not Authorize Then Exit Sub
        InitialProfile()
        If tmReInitialProfile IsNot Nothing Then
            tmReInitialProfile.Start()
        End If
    End Sub
    ''' <summary>
    ''' Sends the TEXT_DISPLAY_INDICATORS value of the PriceFundAdvance permission to the grid,
    ''' decoded when it is non-empty. Without that permission, the grid's setting is left as it is.
    ''' </summary>
    Private Sub SetDisplayIndicatorsPermission()
        Dim DisplayIndicators As String = ""
        Try
            If wcPriceFundAdvance Is Nothing Then Exit Sub
            If dictPermission.ContainsKey(FeatureType.PriceFundAdvance) Then
                DisplayIndicators = GetValuePermission(FeatureType.PriceFundAdvance, "TEXT_DISPLAY_INDICATORS")
                If Not DisplayIndicators = "" Then DisplayIndicators = Decode(DisplayIndicators)
                wcPriceFundAdvance.DisplayIndicators = DisplayIndicators
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread; InitialProfile marshals its own
    ''' work to the UI thread. The Finally block disposes the timer and clears the field, so it
    ''' fires only once.
    ''' </summary>
    Private Sub tmReInitialProfile_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmReInitialProfile.Elapsed
        Try

            If Authorize Then
                InitialProfile()
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            tmReInitialProfile.Dispose()
            tmReInitialProfile = Nothing
        End Try
    End Sub
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Downloads the fund's fact sheet only when the trimmed URL is neither empty nor "-"; a
    ''' Nothing URL is treated as empty.
    ''' </summary>
    Private Sub wcPriceFundAdvance_OpenFactSheetUrl(strSymbol As String, strUrl As String) Handles wcPriceFundAdvance.OpenFactSheetUrl
        Try
            If strUrl Is Nothing Then
                strUrl = ""
            End If
            strUrl = strUrl.Trim
            If strUrl <> "" AndAlso strUrl <> "-" Then
                frmMainAppRef.DownloadFundFactSheet(strSymbol, strUrl)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Sets Enabled on a ToolStripComboBox from any thread, re-invoking itself on the UI thread
    ''' when needed; objects of other types are ignored.
    ''' </summary>
    Private Delegate Sub SetControlEnabledHandler(ByVal oitem As Object, ByVal bRet As Boolean)
    Private Sub SetControlEnabled(ByVal oitem As Object, ByVal bRet As Boolean)
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New SetControlEnabledHandler(AddressOf SetControlEnabled), oitem, bRet)
            Else
                If TypeOf oitem Is ToolStripComboBox Then
                    DirectCast(oitem, ToolStripComboBox).Enabled = bRet
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds the symbol list from both combo boxes. A chosen broker plus a chosen fund type
    ''' filters that type's funds to the broker's sPCID. A broker with the fund-type placeholder
    ''' takes all of that broker's symbols, and a fund type alone takes all of its symbols.
    ''' ReloadSymbol then fills the page, using the category "CATEGORY,BROKER" when a broker filter
    ''' applied. With both placeholders selected, nothing is reloaded.
    ''' </summary>
    Private Sub ToolStripSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSearch.Click
        Dim strSymbolList() As String
        Dim cmb As ToolStripComboBox = Nothing
        Dim strCate As String = ""
        Try
            Dim result As New StringBuilder
            strSymbolList = Nothing
            Dim strTemp As String = ""
            Dim strSymbol As String = ""
            Dim oAsset As Object = ToolStripComboBox1.SelectedItem
            Dim strBroker As String = ""
            Dim oBroker As clsFundBrokerItem = Nothing
            Dim oCategory As Object = ToolStripComboBox.SelectedItem
            ' The broker filter applies only when both combos hold real choices. Otherwise
            ' strBroker stays empty and every filter test below passes.
            If oAsset IsNot Nothing AndAlso oAsset.ToString.Trim.ToUpper <> DefaultListOfSymbol_listasset.Trim.ToUpper AndAlso oCategory.ToString.Trim.ToUpper <> DefaultListOfSymbol_listfund.Trim.ToUpper Then
                oBroker = DirectCast(oAsset, clsFundBrokerItem)
                strBroker = oBroker.sPCID

            ElseIf oAsset IsNot Nothing AndAlso oAsset.ToString.Trim.ToUpper <> DefaultListOfSymbol_listasset.Trim.ToUpper AndAlso InStr(oAsset.ToString.Trim.ToUpper, "--", CompareMethod.Text) <= 0 AndAlso oCategory.ToString.Trim.ToUpper = DefaultListOfSymbol_listfund.Trim.ToUpper Then
                '-- all broker brokers combo box--
                result.Length = 0
                ' A broker with the fund-type placeholder takes all of that broker's symbols; this
                ' branch is skipped when the broker text contains "--".
                oBroker = DirectCast(oAsset, clsFundBrokerItem)
                cmb = ToolStripComboBox1
                strCate = "BROKER"
                strTemp = strCate & ";" & oAsset.ToString
                For Each objSymbol As SymbolFundItem In oBroker.Symbols.Values
                    result.Append(oEncryptDecrypt.Encode(objSymbol.Symbol).Replace("#", "[sharp;]"))
                    result.Append(";")
                Next
                strSymbol = result.ToString.Trim
            End If
            If oCategory IsNot Nothing AndAlso oCategory.ToString.Trim.ToUpper <> DefaultListOfSymbol_listfund.Trim.ToUpper Then
                result.Length = 0
                ' The header test runs on the item's text before any type check. Any entry whose
                ' text contains "----" or "other", in any case, takes this path and is matched by
                ' its dash-stripped text.
                If (InStr(oCategory.ToString.Trim.ToLower, "----", CompareMethod.Text) > 0) OrElse (InStr(oCategory.ToString.Trim.ToLower, "other", CompareMethod.Text) > 0) Then
                    cmb = Me.ToolStripComboBox
                    strCate = "CATEGORY"
                    strTemp = strCate & ";" & oCategory.ToString.Trim
                    ' Stripping the dashes and trimming turns a header into its group key, for
                    ' example "ABC".
                    Dim Des As String = Trim(Replace(oCategory.ToString.Trim, "-", ""))
                    ' Using SortedDictionary keys gives a sorted list with each symbol once, even
                    ' when a symbol appears in several categories of the group.
                    Dim sortdict As New SortedDictionary(Of String, String)

                    If Des.Trim.ToUpper = "OTHER" Then
                        If dictFundSymbolOthers IsNot Nothing AndAlso dictFundSymbolOthers.Count > 0 Then
                            For Each objSymbol As SymbolFundItem In dictFundSymbolOthers.Values
                                If sortdict.ContainsKey(objSymbol.Symbol) = False Then
                                    ' A symbol passes when no broker is chosen or when its sPCID
                                    ' equals the chosen broker's sPCID.
                                    If strBroker = "" OrElse objSymbol.sPCID = strBroker Then
                                        sortdict.Add(objSymbol.Symbol, objSymbol.Symbol)
                                    End If
                                End If
                            Next
                        End If
                    ElseIf Des.Trim.ToUpper = strFixFundTaxAllowance.Trim.ToUpper Then
                        If dictFundTaxAllowance IsNot Nothing AndAlso dictFundTaxAllowance.Count > 0 Then
                            For Each objTaxAllowanceItem As clsFundTaxAllowanceItem In dictFundTaxAllowance.Values
                                If objTaxAllowanceItem.symbols IsNot Nothing AndAlso objTaxAllowanceItem.symbols.Count > 0 Then
                                    For Each objSymbol As SymbolFundItem In objTaxAllowanceItem.symbols.Values
                                        If sortdict.ContainsKey(objSymbol.Symbol) = False Then
                                            If strBroker = "" OrElse objSymbol.sPCID = strBroker Then
                                                sortdict.Add(objSymbol.Symbol, objSymbol.Symbol)
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    ElseIf dictFundCategoryByAsset.ContainsKey(Des) Then
                        For Each objFundCategoryItem As clsFundCategoryItem In dictFundCategoryByAsset(Des).Values
                            For Each objSymbol As SymbolFundItem In objFundCategoryItem.Symbols.Values
                                If sortdict.ContainsKey(objSymbol.Symbol) = False Then
                                    If strBroker = "" OrElse objSymbol.sPCID = strBroker Then
                                        sortdict.Add(objSymbol.Symbol, objSymbol.Symbol)
                                    End If
                                End If
                            Next
                        Next
                    End If

                    If sortdict IsNot Nothing AndAlso sortdict.Count > 0 Then
                        For Each key As String In sortdict.Keys
                            result.Append(oEncryptDecrypt.Encode(key).Replace("#", "[sharp;]"))
                            result.Append(";")
                        Next
                    End If

                ElseIf TypeOf oCategory Is clsFundTaxAllowanceItem Then
                    cmb = ToolStripComboBox
                    strCate = "CATEGORY"
                    strTemp = strCate & ";" & oCategory.ToString
                    If dictFundTaxAllowance IsNot Nothing AndAlso dictFundTaxAllowance.ContainsKey(DirectCast(oCategory, clsFundTaxAllowanceItem).tax_allowance_desc) Then
                        If dictFundTaxAllowance(DirectCast(oCategory, clsFundTaxAllowanceItem).tax_allowance_desc).symbols IsNot Nothing AndAlso dictFundTaxAllowance(DirectCast(oCategory, clsFundTaxAllowanceItem).tax_allowance_desc).symbols.Count > 0 Then
                            For Each objSymbol As SymbolFundItem In dictFundTaxAllowance(DirectCast(oCategory, clsFundTaxAllowanceItem).tax_allowance_desc).symbols.Values
                                If strBroker = "" OrElse objSymbol.sPCID = strBroker Then
                                    result.Append(oEncryptDecrypt.Encode(objSymbol.Symbol).Replace("#", "[sharp;]"))
                                    result.Append(";")
                                End If
                            Next
                        End If
                    End If
                ElseIf TypeOf oCategory Is clsFundCategoryItem Then
                    cmb = ToolStripComboBox
                    strCate = "CATEGORY"
                    strTemp = strCate & ";" & oCategory.ToString
                    For Each objSymbol As SymbolFundItem In DirectCast(oCategory, clsFundCategoryItem).Symbols.Values
                        If strBroker = "" OrElse objSymbol.sPCID = strBroker Then
                            result.Append(oEncryptDecrypt.Encode(objSymbol.Symbol).Replace("#", "[sharp;]"))
                            result.Append(";")
                        End If
                    Next
                End If
                strSymbol = result.ToString.Trim
            End If
            ' When no symbols match, the page is still reloaded with one empty entry, which resets
            ' its rows and renames it. When no category was set at all, nothing happens.
            If strSymbol = "" Then
                If strBroker <> "" Then
                    ' The ",BROKER" suffix makes GetDisplayText build the page name from both
                    ' combos.
                    strCate &= ",BROKER"
                    ReloadSymbol({""}, cmb, strCate, "", ToolStripComboBox1)
                ElseIf strCate <> "" Then
                    ReloadSymbol({""}, cmb, strCate)
                End If
            Else
                strSymbol = strSymbol.Substring(0, strSymbol.Length - 1) 'remove last delimiter
                If strSymbol <> "" Then
                    strSymbolList = Split(strSymbol.Replace("[sharp;]", "#"), ";")
                    If strBroker <> "" Then
                        strCate &= ",BROKER"
                        ReloadSymbol(strSymbolList, cmb, strCate, "", ToolStripComboBox1)
                    Else
                        ReloadSymbol(strSymbolList, cmb, strCate)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Shortens a label to at most three characters: the text is upper-cased and trimmed, and every
    ''' dash and space is removed. Examples: "-------- abc def --------" gives "ABC", "x-y" gives
    ''' "XY", and a blank or Nothing input gives "".
    ''' </summary>
    Private Function GetShortName(ByVal input As String) As String
        If String.IsNullOrWhiteSpace(input) Then
            Return ""
        End If
        Dim cleanedText As String = input.ToUpper().Trim().Replace("-", "").Replace(" ", "").Trim
        If cleanedText.Length < 3 Then
            Return cleanedText.Trim
        Else
            Return cleanedText.Substring(0, 3).Trim
        End If
    End Function
    ''' <summary>
    ''' Gives a short page label for a fund-type selection. Dashed headers use their own text,
    ''' category items their sAIMC and tax-allowance items their tax_allowance_desc. Any other
    ''' value, or a failure, returns the whole text upper-cased and trimmed.
    ''' </summary>
    Private Function GetShortCategory(ByVal selectedItem As Object) As String
        Try
            If TypeOf selectedItem Is String Then
                Dim DES As String
                DES = selectedItem.ToString
                If InStr(DES, "----", CompareMethod.Text) > 0 Then
                    Return GetShortName(DES)
                End If
            ElseIf TypeOf selectedItem Is clsFundCategoryItem Then
                Return GetShortName(DirectCast(selectedItem, clsFundCategoryItem).sAIMC)
            ElseIf TypeOf selectedItem Is clsFundTaxAllowanceItem Then
                Return GetShortName(DirectCast(selectedItem, clsFundTaxAllowanceItem).tax_allowance_desc)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return selectedItem.ToString.ToUpper.Trim
    End Function
    ''' <summary>
    ''' Builds the page button text from the combo selections. "BROKER" shortens the broker text,
    ''' and "CATEGORY" shortens the fund-type selection. "CATEGORY,BROKER" joins the broker part,
    ''' "&amp;&amp;" and the category part, for example "XYZ&amp;&amp;ABC", which the toolbar shows
    ''' with a single ampersand. Nothing gives "", and an unknown category or a failure returns the
    ''' selection's full text upper-cased.
    ''' </summary>
    Private Function GetDisplayText(ByVal selectedItem As Object, ByVal strCate As String, ByVal selectedItem_bro As Object) As String
        If selectedItem Is Nothing Then
            Return String.Empty
        End If

        Try
            Select Case strCate
                Case "BROKER"
                    Dim DES = selectedItem.ToString
                    Return GetShortName(DES)
                Case "CATEGORY"
                    Return GetShortCategory(selectedItem)
                Case "CATEGORY,BROKER"
                    Dim DES = selectedItem.ToString
                    ' selectedItem_bro is expected here, and ToolStripSearch_Click passes the
                    ' asset combo whenever it adds ",BROKER". If it is Nothing, ToString throws
                    ' and the catch falls through to the full-text result.
                    Dim DES_BRO = selectedItem_bro.ToString
                    Return GetShortName(DES_BRO) & "&&" & GetShortCategory(selectedItem)
            End Select
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod().DeclaringType.ToString & ", " & GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        Return selectedItem.ToString.ToUpper.Trim

    End Function

End Class
