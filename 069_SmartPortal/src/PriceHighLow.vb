' Hosts a price high/low grid inside a portal module window and keeps the grid's paged symbol
' lists in step with the module controller's saved template. NewControl builds and configures the
' grid from global settings. LoadTemplate runs when Controller is assigned and Authorize is true;
' it restores or creates the pages and adds one toolbar button per page. The page buttons, the
' rename box and the add, remove and clear buttons all share curPageName and curPageIndex, which
' must keep pointing at the same controller page, and each change is written back through
' Controller.SetParameter or UpdateTemplate. Grid events are passed on to the base module and the
' main window for graphs, symbol links, drag and errors.
Imports nsoftware.IPWorksSSL
Imports TorneRel.Libraries.Serialization
Imports System.Xml.Serialization
Imports prjPriceHL.wcPriceHL

Partial Public Class PriceHighLow
    Inherits frmMainModule

    ''' <summary>
    ''' Name of the selected page, as used both for controller page names and for page button Name;
    ''' it starts empty, so the first LoadTemplate reads it from the stored current-page parameter.
    ''' </summary>
    Private curPageName As String = ""
    ''' <summary>
    ''' Zero-based index into Controller.Pages for curPageName; ClickButton compares against it so
    ''' that clicking the page already shown reloads nothing.
    ''' </summary>
    Private curPageIndex As Integer = 0
    ''' <summary>
    ''' One rename box shared by all pages; DoubleClickButton inserts it into the toolbar in place
    ''' of the current page button and keeps that button in its Tag, and TxtKeyDown commits the name
    ''' and removes the box.
    ''' </summary>
    Private TextBoxName As New ToolStripTextBox
    ''' <summary>
    ''' Read only by ClearButton_Click, which offers to clear the page only while this is False.
    ''' </summary>
    Private doTextBox As Boolean = False
    ''' <summary>
    ''' Default and min/max page and row counts are kept as strings; these are fallbacks until
    ''' LoadTemplate reloads them from resources, and each use converts them with CInt.
    ''' </summary>
    Private DefaultP As String = "3"
    Private DefaultR As String = "1"
    Private MinP As String = "1"
    Private MaxP As String = "1"
    Private MinR As String = "1"
    Private MaxR As String = "1"

    ''' <summary>
    ''' Creates the grid and passes it the connection settings, the index renaming options and the
    ''' shared symbol tables, then registers it as the module's control and builds the context menu,
    ''' queue and toolbar lists. Any exception is logged, not rethrown.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            InitializeComponent()
            With Me
                .wcPriceHL1 = New prjPriceHL.wcPriceHL
                .wcPriceHL1.Name = "wcPriceHL1"
                .wcPriceHL1.KeyAuth = MainConfig.UserID
                .wcPriceHL1.SetIProxy = MainConfig.Myproxy
                .wcPriceHL1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcPriceHL1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcPriceHL1.SetMySoapVersion = MainConfig.SoapVersion
                .wcPriceHL1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcPriceHL1.Url = MainConfig.WebService
                .wcPriceHL1.bIsSupportSETTHSIChangeName = bIsSupportSETTHSIChangeName
                .wcPriceHL1.bIsSupportSET50FF = bIsSupportSET50FF
                .wcPriceHL1.bIsSupportSET100FF = bIsSupportSET100FF
                .wcPriceHL1.strSETTHSIUseName = strSETTHSIUseName
                .wcPriceHL1.strSET50FFUseName = strSET50FFUseName
                .wcPriceHL1.strSET100FFUseName = strSET100FFUseName
                .wcPriceHL1.oListOfSymbolDRx = arrListOfSymbolDRx
                .wcPriceHL1.dictSymbolSecnum = dictSymbolSecnum
                .wcPriceHL1.ContextMenuStrip = ContextMenuStrip1
                .AddControl(.wcPriceHL1)
                ' RefControl lets the base module reach the grid.
                RefControl = .wcPriceHL1
                .wcPriceHL1.Dock = Windows.Forms.DockStyle.Fill
                ' Offsets the grid list so it starts just below the page toolbar, e.g. a 25-pixel
                ' toolbar gives TopPos 26.
                .wcPriceHL1.oGridList.TopPos = ToolStripPriceHL.Height + 1
                MyBase.AddContextMenu()
                UseQueue(1, False)
                ' Must follow the grid's creation because AddToolStrip reads wcPriceHL1.ComBoBox.
                AddToolStrip()
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Hands the two toolbars and the grid's combo box to the base module's lists, but only when
    ''' the user is authorized; otherwise the lists are left as they were.
    ''' </summary>
    Private Sub AddToolStrip()
        Try
            If Authorize = True Then
                ControlToolStrips = New List(Of System.Windows.Forms.ToolStrip)
                ControlToolStrips.Add(Me.ToolStrip2)
                ControlToolStrips.Add(Me.ToolStripPriceHL)

                ControlComboBoxs = New List(Of System.Windows.Forms.ComboBox)
                ControlComboBoxs.Add(Me.wcPriceHL1.ComBoBox)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Filters incoming data before the base module handles it. A message that fails CheckMsg is
    ''' dropped. A message with a symbol is passed on only if some page of the grid holds that
    ''' symbol, and a message with an empty symbol passes straight through.
    ''' </summary>
    Public Overrides Sub DataInText(Text As String, MsgType As String, Symbol As String)
        Try
            Try
                If CheckMsg(MsgType) = False Then
                    Exit Sub
                End If

                If Symbol <> "" Then
                    For Page As Integer = 0 To wcPriceHL1.oPages.ListOfSymbols.Count - 1
                        If wcPriceHL1.oPages.ListOfSymbols(Page).dictSymbols.ContainsKey(Symbol) Then
                            ' Exit Try jumps to the base call, so for example "ABC" found on page
                            ' 2 is forwarded, while a symbol found on no page reaches Exit Sub
                            ' below.
                            Exit Try
                        End If
                    Next
                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            ' Reached when the symbol is empty, when it was found on a page, or when the lookup
            ' threw, because the empty inner Catch swallows the error.
            MyBase.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the combo box items from scratch on every run. Stock symbols come first: the full
    ''' list when ExcludeDW is "N", otherwise the list without DW. Foreign symbols follow, then
    ''' index names. Index names come from strListMarket_Symbol when it has entries; otherwise a
    ''' fixed list is used with the configured SETTHSI and FF names.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcPriceHL1 Is Nothing Then
                Exit Sub
            End If
            wcPriceHL1.ComBoBox.Items.Clear()
            If MainGeneral.ExcludeDW = "N" Then
                wcPriceHL1.ComBoBox.Items.AddRange(arrSymbolListSet.ToArray)
            Else
                wcPriceHL1.ComBoBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
            End If
            ' The autocomplete source is a separate shared list and does not follow Items.
            wcPriceHL1.ComBoBox.AutoCompleteCustomSource = AutoCPCustomSourcePriceHL
            wcPriceHL1.ComBoBox.Items.AddRange(arrSymbolListForeign.ToArray)
            If strListMarket_Symbol.Count > 0 Then
                For Each Mk In strListMarket_Symbol
                    wcPriceHL1.ComBoBox.Items.Add(Mk)
                Next
            Else
                wcPriceHL1.ComBoBox.Items.Add("SET")
                wcPriceHL1.ComBoBox.Items.Add("MAI")
                wcPriceHL1.ComBoBox.Items.Add("SET50")
                wcPriceHL1.ComBoBox.Items.Add("SET100")
                wcPriceHL1.ComBoBox.Items.Add("SSET")
                wcPriceHL1.ComBoBox.Items.Add("SETWB")
                wcPriceHL1.ComBoBox.Items.Add("SETCLMV")
                wcPriceHL1.ComBoBox.Items.Add("SETHD")
                ' When renaming is supported, the configured name takes the place of SETTHSI,
                ' matching the rewrite LoadTemplate applies to stored symbol lists.
                If bIsSupportSETTHSIChangeName = False Then
                    wcPriceHL1.ComBoBox.Items.Add("SETTHSI")
                Else
                    wcPriceHL1.ComBoBox.Items.Add(strSETTHSIUseName)
                End If
                If bIsSupportSET50FF = True Then
                    wcPriceHL1.ComBoBox.Items.Add(strSET50FFUseName)
                End If
                If bIsSupportSET100FF = True Then
                    wcPriceHL1.ComBoBox.Items.Add(strSET100FFUseName)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' XmlIgnore keeps the controller out of XML serialization of this module.
    ''' </summary>
    <XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            MyBase.Controller = value
            ' Assigning a controller is what loads the template, and only for authorized users.
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Follows one of two paths. If the controller already has pages, it restores the current page
    ''' and its symbol list. If it has none, a built-in template whose ParentTemplate starts with
    ''' "@" gets the default page and row counts without asking; any other template asks through
    ''' SetMatrixCollection. After a cancelled dialog no page buttons are made and LoadControl is
    ''' not called.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            DefaultP = My.Resources.resStrRowsColumn.TEXT_PRICE_HIGHLOW_DEFAULT_PAGE
            DefaultR = My.Resources.resStrRowsColumn.TEXT_PRICE_HIGHLOW_DEFAULT_ROW
            MinP = My.Resources.resStrRowsColumn.TEXT_PRICE_HIGHLOW_MIN_PAGE
            MaxP = My.Resources.resStrRowsColumn.TEXT_PRICE_HIGHLOW_MAX_PAGE
            MinR = My.Resources.resStrRowsColumn.TEXT_PRICE_HIGHLOW_MIN_ROW
            MaxR = My.Resources.resStrRowsColumn.TEXT_PRICE_HIGHLOW_MAX_ROW

            If Controller.Pages.Count <> 0 Then
                curPageName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, Nothing)
                ' An empty or "0" page name is treated as the first page "1" and stored back, so
                ' later lookups by name succeed.
                If curPageName = "" OrElse curPageName = "0" Then
                    curPageName = "1"
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                End If
                curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
                ' Passes the page count and the matrix count of the current page, e.g. 3 pages
                ' whose current page has 20 matrixes gives (3, 20).
                wcPriceHL1.InnitialPages(Controller.Pages.Count, Controller.Pages(curPageIndex).Matrixs.Count)
                Dim sSymbolList As String = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                wcPriceHL1.nPageIndex = curPageIndex
                ' A list made only of separators, such as ";;;", counts as empty and leaves
                ' SymbolList unassigned.
                If Not sSymbolList.Replace(";", "") = "" Then
                    ' InStr here ignores case but String.Replace matches exact case, so only the
                    ' uppercase form is rewritten to the configured name.
                    If bIsSupportSETTHSIChangeName AndAlso InStr(sSymbolList, "SETTHSI", CompareMethod.Text) > 0 Then
                        sSymbolList = sSymbolList.Replace("SETTHSI", strSETTHSIUseName)
                    End If
                    wcPriceHL1.SymbolList = sSymbolList
                End If
            Else
                If Mid(Controller.ParentTemplate, 1, 1) = "@" AndAlso Controller.Builtin = True Then
                    Controller.InitialPage(CInt(DefaultP), CInt(DefaultR), My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                    wcPriceHL1.InnitialPages(CInt(DefaultP), CInt(DefaultR))
                Else
                    ' Row and page limits are passed as converted resource strings; SetPages and
                    ' SetRows are read after this call only when _DialogCancelled is False.
                    SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_PRICE_HIGHLOW, "PriceHighLow", CInt(DefaultR), CInt(MinR), CInt(MaxR), 0, 0, 0, CInt(DefaultP), CInt(MinP), CInt(MaxP))
                    If Not _DialogCancelled Then
                        Controller.InitialPage(SetPages, SetRows, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                        wcPriceHL1.InnitialPages(SetPages, SetRows)
                    End If
                End If
                ' A newly built template always starts on page "1" at index 0, and that is stored
                ' as the current page.
                curPageName = "1"
                curPageIndex = "0"
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, "1")
            End If
            If Not _DialogCancelled Then
                If Controller.Pages.Count > 0 Then
                    ' Buttons are numbered from 1; CreatePageButton maps number i to Pages(i - 1).
                    For i As Integer = 1 To Controller.Pages.Count
                        CreatePageButton(i)
                    Next
                End If
                ' The IPO dictionary is handed over before LoadControl so it is in place when the
                ' grid loads.
                wcPriceHL1.dictIPO = dictIPO
                wcPriceHL1.LoadControl()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Commits the rename box on Enter. The Tag holds the hidden page button. Empty text falls back
    ''' to the page's existing TextName, so a page never gets a blank name. The button is shown and
    ''' checked again, the name is saved into the controller page, the box is removed, the template
    ''' is saved and that page becomes current. Other handlers call this with a made-up Enter key to
    ''' commit a pending rename first. Exceptions are silently ignored.
    ''' </summary>
    Private Sub TxtKeyDown(sender As Object, e As KeyEventArgs)
        Try
            If e.KeyCode = Keys.Enter Then
                TextBoxName.Tag.Visible = True
                If TextBoxName.Text = "" Then TextBoxName.Text = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName

                TextBoxName.Tag.Text = TextBoxName.Text

                TextBoxName.Tag.Checked = True
                Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName = TextBoxName.Text
                curPageName = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).Name
                TextBoxName.Text = ""
                RemoveRenameBox(ToolStripPriceHL, TextBoxName)
                UpdateTemplate()
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Starts renaming the current page, but only while FlagGetWs is True. It hides the button
    ''' named curPageName and inserts the rename box at that button's index, which puts the box just
    ''' before the hidden button, then focuses it.
    ''' </summary>
    Private Sub DoubleClickButton(sender As Object, e As System.EventArgs)
        Try
            If wcPriceHL1.FlagGetWs = False Then Exit Sub
            For Each objselect As ToolStripItem In ToolStripPriceHL.Items
                If objselect.Name = curPageName Then
                    TextBoxName.Tag = ToolStripPriceHL.Items.Item(ToolStripPriceHL.Items.IndexOf(objselect))
                    TextBoxName.Text = ToolStripPriceHL.Items.Item(ToolStripPriceHL.Items.IndexOf(objselect)).Text
                    ToolStripPriceHL.Items.Item(ToolStripPriceHL.Items.IndexOf(objselect)).Visible = False
                    ToolStripPriceHL.Items.Insert(ToolStripPriceHL.Items.IndexOf(objselect), TextBoxName)
                    TextBoxName.Focus()
                    Exit For
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Switches pages. While FlagGetWs is False the switch is refused. Otherwise any pending rename
    ''' is committed, only the clicked button is checked, and the page is stored as current. A
    ''' page's first visit, when its Tag is Nothing, loads its stored symbol list into a cleared
    ''' grid. Later visits only call SetPageIndex. For example, the first click on page "2" loads
    ''' its list, and later clicks call SetPageIndex(1).
    ''' </summary>
    Private Sub ClickButton(sender As Object, e As System.EventArgs)
        Try
            Dim btnitem As ToolStripButton = sender
            If wcPriceHL1.FlagGetWs = False Then
                If Not btnitem.Name = curPageName Then
                    ' CheckOnClick has already flipped the button's check state, so this restores
                    ' it: only the current page stays checked.
                    btnitem.Checked = False
                Else
                    btnitem.Checked = True
                End If
                TextBoxName.Focus()
                Exit Sub
            End If
            For Each objselect As ToolStripItem In ToolStripPriceHL.Items
                If objselect.GetType Is GetType(ToolStripButton) Then
                    ' A hidden page button means the rename box is open in its place, so the
                    ' rename is committed before switching.
                    If objselect.Visible = False Then
                        TxtKeyDown(Me, New System.Windows.Forms.KeyEventArgs(Keys.Enter))
                        CType(objselect, Global.System.Windows.Forms.ToolStripButton).Checked = False
                        Exit For
                    End If
                End If
            Next
            curPageName = btnitem.Name
            For Each objselect As ToolStripItem In ToolStripPriceHL.Items
                If objselect.GetType Is GetType(ToolStripButton) Then
                    If objselect.Name = curPageName Then
                        CType(objselect, Global.System.Windows.Forms.ToolStripButton).Checked = True
                    Else
                        CType(objselect, Global.System.Windows.Forms.ToolStripButton).Checked = False
                    End If
                End If
            Next
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)

            ' Clicking the page already shown stops here without touching the grid.
            If curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName) Then
                Exit Sub
            End If
            curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
            If curPageIndex = -1 Then
                Exit Sub
            End If
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            ' The Tag marks pages already loaded into the grid; a first visit whose stored list is
            ' empty still falls through to SetPageIndex.
            If btnitem.Tag = Nothing Then
                btnitem.Tag = 1
                Dim sSymbolList As String = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                If Not sSymbolList.Replace(";", "") = "" Then
                    wcPriceHL1.ClearAllGridList()
                    wcPriceHL1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                    Exit Sub
                End If
            End If
            wcPriceHL1.SetPageIndex(curPageIndex)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds a button for 1-based page IndexPage, always followed by its own separator;
    ''' RemoveButton_Click and AddButton_Click rely on this button-then-separator pairing. A number
    ''' past the page count is clamped, so Count + 1 maps to the last page. A page without a
    ''' TextName shows its Name, and that Name is also stored as its TextName.
    ''' </summary>
    Private Sub CreatePageButton(ByVal IndexPage As Integer)
        Dim PageButton As New ToolStripButton
        Dim PageSeparate As New ToolStripSeparator
        Try
            PageButton.DisplayStyle = ToolStripItemDisplayStyle.Text
            If IndexPage > Controller.Pages.Count Then IndexPage = Controller.Pages.Count
            PageButton.Name = Controller.Pages(IndexPage - 1).Name
            PageButton.Size = New Size(34, 22)
            PageButton.ToolTipText = "Double click for rename page"
            PageButton.CheckOnClick = True
            If Controller.Pages(IndexPage - 1).TextName = "" Then
                PageButton.Text = PageButton.Name
                Controller.Pages(IndexPage - 1).TextName = PageButton.Name
            Else
                PageButton.Text = Controller.Pages(IndexPage - 1).TextName
            End If

            ' Converts the 0-based lookup to a 1-based number, e.g. curPageName "2" at index 1
            ' checks button 2.
            If IndexPage = Controller.GetIndexOFPageCollectionByName(curPageName) + 1 Then
                PageButton.Checked = True
                ' Tag 1 makes the current page count as already loaded, so ClickButton does not
                ' reload it.
                PageButton.Tag = 1
                curPageName = PageButton.Name
                TextBoxName.Name = "txtName"
                TextBoxName.Size = New Size(40, 20)
                ' Removing the handler before adding it keeps exactly one KeyDown handler when
                ' this runs for several pages.
                RemoveHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
                AddHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
            End If

            PageButton.DoubleClickEnabled = True
            PageButton.Enabled = True

            AddHandler PageButton.DoubleClick, AddressOf DoubleClickButton
            AddHandler PageButton.Click, AddressOf ClickButton

            ToolStripPriceHL.Items.Add(PageButton)
            ToolStripPriceHL.Items.Add(PageSeparate)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    Public Overrides Sub UpdateFlash()
        If wcPriceHL1 IsNot Nothing Then
            ' Converts the global flash option into the grid's setting.
            wcPriceHL1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If wcPriceHL1 IsNot Nothing Then
            ' Converts the global autocomplete option into the grid's setting.
            wcPriceHL1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    ''' <summary>
    ''' Copies the controller's display settings and link flags to the grid and the form. Each
    ''' enabled link gets image 3 in the link menu, and each disabled link has its image cleared.
    ''' Menu items are matched by their Text against the resource strings, so an item with other
    ''' text is left alone.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcPriceHL1 Is Nothing Then Exit Sub
            UpdateDisplayVolume()
            UpdateFlash()
            wcPriceHL1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcPriceHL1.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            wcPriceHL1.FontSize = Controller.FontSize
            wcPriceHL1.FontName = Controller.FontName
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            For Each items As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case items.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink = True Then
                            items.Image = ImageList1.Images(3)
                        Else
                            items.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 = True Then
                            items.Image = ImageList1.Images(3)
                        Else
                            items.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 = True Then
                            items.Image = ImageList1.Images(3)
                        Else
                            items.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 = True Then
                            items.Image = ImageList1.Images(3)
                        Else
                            items.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the global palette to the grid. The base UpdateColor sits outside the Try, so it runs
    ''' even if copying failed.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcPriceHL1 Is Nothing Then Exit Sub
            With wcPriceHL1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .DateTimeColor = MainColor.DateTime
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .PrevColor = MainColor.Prev
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .FlashColor = MainColor.Flash
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    Private Sub wcPriceHL1_Activated() Handles wcPriceHL1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Column 6 opens a graph for the symbol, and column 7 sends the symbol to a linked module. The
    ''' first enabled link, checked in order 1 to 4, sets LinkModuleNumber. The message is "SET;"
    ''' plus the trimmed symbol, e.g. " PTT " becomes "SET;PTT". While the worker is busy, the click
    ''' is dropped.
    ''' </summary>
    Private Sub wcPriceHL1_DoubleClickColumn(Symbol As String, Row As Byte, Col As Byte) Handles wcPriceHL1.DoubleClickColumn
        Try
            If Symbol <> "" AndAlso Col = 6 Then
                mdiPortal.OpenGraph(Symbol)
            ElseIf Symbol <> "" AndAlso Col = 7 Then
                If FormLink = True Then
                    LinkModuleNumber = 1
                ElseIf FormLink2 = True Then
                    LinkModuleNumber = 2
                ElseIf FormLink3 = True Then
                    LinkModuleNumber = 3
                ElseIf FormLink4 = True Then
                    LinkModuleNumber = 4
                Else
                    LinkModuleNumber = -1
                End If
                ' When no link is enabled, LinkModuleNumber is -1 and nothing is sent.
                If LinkModuleNumber <> -1 Then
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & Symbol.Trim)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Enables the Volume Analysis and Fundamental menu items only for symbols found in dicSET.
    ''' </summary>
    Private Sub DisableToolStripOpenWithMenu(Symbol As String)
        Try
            If Not dicSET.ContainsKey(Symbol) Then
                VolumeAnalysisToolStripMenuItem.Enabled = False
                FundamentalToolStripMenuItem.Enabled = False
            Else
                If dicSET.ContainsKey(Symbol) Then
                    VolumeAnalysisToolStripMenuItem.Enabled = True
                    FundamentalToolStripMenuItem.Enabled = True
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub SetValue_OpenWith(Symbol As String) Handles wcPriceHL1.OpenWith
        ' The menu state is set before the base handles the open-with request.
        DisableToolStripOpenWithMenu(Symbol)
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcPriceHL1_Drag(Symbol As String, Color As System.Drawing.Color) Handles wcPriceHL1.Drag
        ' Passes the grid's drag on to the main application form.
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcPriceHL1_ItemChange(Page As Single, Symbol As String, Row As Byte) Handles wcPriceHL1.ItemChange
        ' Saves a grid row's new symbol into the matching page and row of the controller's symbol
        ' list parameter.
        Controller.SetPageMatrixParameter(Page, Row, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
    End Sub

    Private Sub wcPriceHL1_LoadComplete(Symbol As String, TypeSymbol As String) Handles wcPriceHL1.LoadComplete
        ' Symbols in dicSET are reported as type "SET" whatever type the grid passed.
        If dicSET.ContainsKey(Symbol) Then
            TypeSymbol = "SET"
        End If
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcPriceHL1_SendErrorMsg(SubName As String, ErrorMsg As String) Handles wcPriceHL1.SendErrorMsg
        ' Forwards grid errors to the module's error reporting.
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Errors from either call are silently ignored.
    ''' </summary>
    Private Sub wcPriceHL1_StartGetWs(Symbol As String, TypeSymbol As String) Handles wcPriceHL1.StartGetWs
        Try
            StartGetWs(Symbol, TypeSymbol)
            mdiPortal.SetLinkIR(Symbol)
        Catch ex As Exception

        End Try

    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

#Region "Toolstrip Buttons"

    ''' <summary>
    ''' Commits any pending rename, then adds a page unless the count has reached MaxP. The
    ''' controller and the grid each get the page. CreatePageButton(Count + 1) is clamped to the new
    ''' last page. The template is saved, and the page is then named "New Page" in the controller
    ''' and on its button.
    ''' </summary>
    Private Sub AddButton_Click(sender As Object, e As System.EventArgs) Handles AddButton.Click
        Try
            If TextBoxName.Visible = True Then
                TxtKeyDown(Me, New System.Windows.Forms.KeyEventArgs(Keys.Enter))
            End If
            If Controller.Pages.Count >= MaxP Then Exit Sub
            Controller.AddPage(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
            wcPriceHL1.AddPage()
            CreatePageButton(Controller.Pages.Count + 1)
            UpdateTemplate()
            Controller.Pages(Controller.Pages.Count - 1).TextName = "New Page"
            ' Count - 2 skips the separator that was added just after the new button.
            ToolStripPriceHL.Items.Item(ToolStripPriceHL.Items.Count - 2).Text = "New Page"
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps at least one page and is refused while FlagGetWs is False. After confirmation it
    ''' removes the current page from the controller and the grid, then removes its button and the
    ''' separator that follows it. The item that slides into the button's place, which is the next
    ''' page's button, becomes current. It is loaded on its first visit or shown through
    ''' SetPageIndex.
    ''' </summary>
    Private Sub RemoveButton_Click(sender As Object, e As System.EventArgs) Handles RemoveButton.Click
        Try
            If Controller.Pages.Count <= 1 Then Exit Sub

            If wcPriceHL1.FlagGetWs = False Then
                Exit Sub
            End If

            If TextBoxName.Visible = True Then
                TxtKeyDown(Me, New System.Windows.Forms.KeyEventArgs(Keys.Enter))
            End If

            If MsgBox("Do you want to remove page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") <> MsgBoxResult.Yes Then Exit Sub
            Controller.RemovePageByName(curPageName)
            wcPriceHL1.RemovePage(curPageIndex)
            For Each objselect As ToolStripItem In ToolStripPriceHL.Items
                If objselect.Name = curPageName Then
                    Dim btnIndex As Integer = ToolStripPriceHL.Items.IndexOf(objselect)
                    ' The separator at btnIndex + 1 goes first, so btnIndex still points at the
                    ' button when it is removed.
                    ToolStripPriceHL.Items.RemoveAt(btnIndex + 1)
                    ToolStripPriceHL.Items.RemoveAt(btnIndex)
                    Try
                        If ToolStripPriceHL.Items.Count > 0 Then
                            ' btnIndex now holds the following button, e.g. removing page 2 of 3
                            ' selects the old page 3.
                            CType(ToolStripPriceHL.Items(btnIndex), System.Windows.Forms.ToolStripButton).Checked = True
                            curPageIndex = Controller.GetIndexOFPageCollectionByName(CType(ToolStripPriceHL.Items(btnIndex), System.Windows.Forms.ToolStripButton).Name)
                            curPageName = ToolStripPriceHL.Items(btnIndex).Name
                            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                            If ToolStripPriceHL.Items(btnIndex).Tag Is Nothing Then
                                ToolStripPriceHL.Items(btnIndex).Tag = 1
                                wcPriceHL1.ClearAllGridList()

                                Dim sSymbolList As String = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                                If Not sSymbolList.Replace(";", "") = "" Then
                                    wcPriceHL1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                End If
                            Else
                                ToolStripPriceHL.Items(btnIndex).Tag = 1
                                wcPriceHL1.SetPageIndex(curPageIndex)
                            End If
                        End If
                    Catch ex As Exception
                        ' Reached when the removed button was the last one, so btnIndex lands past
                        ' the end or on an item that is not a button. Item 2 is then treated as
                        ' the first page's button, and index 0 becomes current.
                        If ToolStripPriceHL.Items.Count > 0 Then
                            CType(ToolStripPriceHL.Items(2), System.Windows.Forms.ToolStripButton).Checked = True
                            curPageIndex = 0
                            curPageName = ToolStripPriceHL.Items(2).Name
                            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                            If CType(ToolStripPriceHL.Items(2), System.Windows.Forms.ToolStripButton).Tag Is Nothing Then
                                ToolStripPriceHL.Items(2).Tag = 1
                                wcPriceHL1.ClearAllGridList()

                                Dim sSymbolList As String = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                                If Not sSymbolList.Replace(";", "") = "" Then
                                    wcPriceHL1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                End If
                            Else
                                ToolStripPriceHL.Items(2).Tag = 1
                                wcPriceHL1.SetPageIndex(0)
                            End If
                        End If
                    End Try
                    Exit For
                End If
            Next

            ' Tells the grid the current index after removal, and the changed page set is then
            ' saved.
            wcPriceHL1.SetNewPageIndex(curPageIndex)
            UpdateTemplate()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Commits any pending rename and calls VisibleComboBox. When doTextBox is False and FlagGetWs
    ''' is True, it asks to clear the current page. The clearing runs through a BackgroundWorker
    ''' that marshals back to the UI thread.
    ''' </summary>
    Private Sub ClearButton_Click(sender As Object, e As System.EventArgs) Handles ClearButton.Click
        Try
            If TextBoxName.Visible = True Then
                TxtKeyDown(Me, New System.Windows.Forms.KeyEventArgs(Keys.Enter))
            End If
            wcPriceHL1.VisibleComboBox()
            If doTextBox = False Then
                If wcPriceHL1.FlagGetWs Then
                    If MsgBox("Do you want to clear data of page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                        Dim bgWorker As New System.ComponentModel.BackgroundWorker
                        AddHandler bgWorker.DoWork, AddressOf ClearBgWorker_DoWork
                        AddHandler bgWorker.RunWorkerCompleted, AddressOf ClearBgWorker_Complate
                        bgWorker.RunWorkerAsync()
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ClearBgWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' Invoke runs ClearDataInPage on the UI thread and blocks the worker until it
            ' finishes.
            Me.Invoke(New ClearBgWorkerCallBack(AddressOf ClearDataInPage))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ClearBgWorker_Complate(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            ' Each clear creates a new worker, so the worker is disposed here on completion.
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Delegate Sub ClearBgWorkerCallBack()
    ''' <summary>
    ''' Runs on the UI thread through Invoke.
    ''' </summary>
    Private Sub ClearDataInPage()
        If wcPriceHL1 IsNot Nothing Then
            wcPriceHL1.ClearListOfSymbol()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' A click on either toolbar activates this module.
    ''' </summary>
    Private Sub ToolStripPriceHL_Click(sender As Object, e As System.EventArgs) Handles ToolStripPriceHL.Click, ToolStrip2.Click
        MyBase.Active()
    End Sub

    Private Sub wcPriceHL1_MouseOverColumn(strColumn As String) Handles wcPriceHL1.MouseOverColumn
        If wcPriceHL1 IsNot Nothing Then
            ' Passes the grid's picture box so the main window can place the column tooltip.
            mdiPortal.MouseOverColumn(wcPriceHL1.PictureBox, strColumn)
        End If

    End Sub
    Private Sub wcPriceHL1_MouseLeaveColumn(bTooltimActive As Boolean) Handles wcPriceHL1.MouseLeaveColumn
        If wcPriceHL1 IsNot Nothing Then
            ' Forwards the grid's tooltip state when the mouse leaves a column.
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

End Class
