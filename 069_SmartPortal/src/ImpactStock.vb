' Hosts a wcImpactStock grid inside a host module and splits its symbols into pages, with one
' ToolStripStock button for each entry in Controller.Pages. NewControl creates the grid and wires
' it to MainConfig settings. When a Controller is attached and Authorize is true, LoadTemplate
' restores or creates the pages and builds the buttons through CreatePageButton. Click,
' double-click, Add, Remove and Clear then keep the buttons, the grid's pages and Controller's
' current-page parameter in step through the shared curPageName and curPageIndex. A button whose
' Tag is 1 marks a page whose symbol list has already been loaded into the grid. Grid events are
' relayed to the base module or to mdiPortal.
Imports TorneRel.Windows.Forms.ImpactStock
Partial Public Class ImpactStock
    Inherits frmMainModule

#Region "Declarations"

    ''' <summary>
    ''' Name of the selected page, equal to its ToolStripButton's Name (for example "1"). It is
    ''' saved through Controller's TEXT_CURRENT_PAGE parameter so the selection can be restored.
    ''' </summary>
    Private curPageName As String
    ''' <summary>
    ''' Zero-based position of curPageName in Controller.Pages, found with
    ''' GetIndexOFPageCollectionByName. ClickButton treats -1 as a name that was not found.
    ''' </summary>
    Private curPageIndex As Integer
    ''' <summary>
    ''' Single in-place rename box. While it is shown, its Tag holds the hidden page button being
    ''' renamed, and it sits in ToolStripStock at that button's position until TxtKeyDown removes
    ''' it.
    ''' </summary>
    Private TextBoxName As New ToolStripTextBox
    ''' <summary>
    ''' ClearButton_Click goes on only while this is False.
    ''' </summary>
    Private doTextBox As Boolean

    ''' <summary>
    ''' These limits are overwritten from resources in LoadTemplate. AddButton_Click compares MaxP
    ''' with an Integer count, so each value must be text that converts to a number.
    ''' </summary>
    Dim DefaultP As String = "1"
    Dim DefaultR As String = "1"
    Dim MinP As String = "1"
    Dim MaxP As String = "1"
    Dim MinR As String = "1"
    Dim MaxR As String = "1"
#End Region

#Region "Component TorneRel.Windows.Forms.ImpactStock Object"

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses in the wcImpactStock1 region attach as soon as
    ''' NewControl assigns the instance.
    ''' </summary>
    Friend WithEvents wcImpactStock1 As wcImpactStock

#End Region

#Region "Control Methods"

    ''' <summary>
    ''' Only runs the base constructor; the grid is built later in NewControl.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Creates the designer components first, then the grid. The grid needs the toolstrips and
    ''' ContextMenuStrip1 to exist, which is why InitializeComponent comes first. Any failure is
    ''' only logged, so wcImpactStock1 may stay Nothing, which is why later overrides test it.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try

            InitializeComponent()

            With Me

                wcImpactStock1 = New wcImpactStock
                wcImpactStock1.Name = "wcImpactByStock1"
                ' The user ID becomes the grid's key, and the proxy, HTTP, SOAP, timeout and URL
                ' settings below configure its web-service calls.
                wcImpactStock1.KeyAuth = MainConfig.UserID
                wcImpactStock1.SetIProxy = MainConfig.Myproxy
                wcImpactStock1.SetMyHttpVersion = MainConfig.ProtocalVersion
                wcImpactStock1.SetMyKeepAlive = MainConfig.KeepAlive
                wcImpactStock1.SetMySoapVersion = MainConfig.SoapVersion
                wcImpactStock1.SetMyTimeOut = MainConfig.TimeoutWS
                wcImpactStock1.URL = MainConfig.WebService

                wcImpactStock1.ContextMenuStrip = ContextMenuStrip1

                ' Hands the base module's symbol list and symbol-to-number lookup to the grid.
                wcImpactStock1.oListOfSymbolDRx = arrListOfSymbolDRx
                wcImpactStock1.dictSymbolSecnum = dictSymbolSecnum

                .AddControl(wcImpactStock1)

                ' Starts the grid's rows one pixel below the page toolstrip, so the page buttons
                ' do not cover the first row.
                wcImpactStock1.oGridList.TopPos = ToolStripStock.Height + 1

                .RefControl = wcImpactStock1
                wcImpactStock1.Dock = DockStyle.Fill
                .AddContextMenu()
                .UseQueue(1, False)
                ' Must run after the grid exists because it reads wcImpactStock1.ComboBox; called
                ' earlier, that access would throw and only be logged.
                AddSetColorControls()
            End With


        Catch ex As Exception

            ' Each log entry has the form declaring type, method signature, message and the line
            ' reported by GetErrorLineNumber; the same pattern is used throughout.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Registers both toolstrips and the grid's symbol combo box with the base module's color
    ''' lists. Nothing is registered when Authorize is false.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(ToolStrip2)
                ControlToolStrips.Add(ToolStripStock)

                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(Me.wcImpactStock1.ComboBox)

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Kept out of XML serialization. Attaching a controller immediately runs LoadTemplate when
    ''' Authorize is true, so NewControl must already have created the grid, or LoadTemplate's calls
    ''' on it throw and are only logged.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            MyBase.Controller = value
            If Authorize Then LoadTemplate()
        End Set
    End Property

    ''' <summary>
    ''' Refills the symbol combo box from scratch; clearing first keeps repeated calls from adding
    ''' duplicates. ExcludeDW equal to "N" selects the full list; any other value selects the list
    ''' with DW excluded.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcImpactStock1 IsNot Nothing Then
                wcImpactStock1.ComboBox.Items.Clear()
                If MainGeneral.ExcludeDW = "N" Then
                    wcImpactStock1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    wcImpactStock1.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
                wcImpactStock1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Copies the global flash option onto the grid, doing nothing before the grid exists; the two
    ''' overrides below follow the same pattern.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If wcImpactStock1 IsNot Nothing Then
            wcImpactStock1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If wcImpactStock1 IsNot Nothing Then
            wcImpactStock1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    Public Overrides Sub UpdateDisplayVolume()
        If wcImpactStock1 IsNot Nothing Then
            wcImpactStock1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub

#Region "Pages Methods"

    ''' <summary>
    ''' Commits a pending rename when Enter is pressed. Other handlers also call it with a made-up
    ''' Enter key event to close an open rename box. Tag is typed Object, so Visible, Text, Checked
    ''' and Name are resolved at run time on the page button stored by DoubleClickButton. Any
    ''' exception, including one raised when no rename is pending and Tag is Nothing, is silently
    ''' ignored.
    ''' </summary>
    Private Sub TxtKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            If e.KeyCode = Keys.Enter Then
                TextBoxName.Tag.Visible = True
                ' An emptied box keeps the page's current caption rather than giving it a blank
                ' name.
                If TextBoxName.Text = "" Then
                    TextBoxName.Text = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName
                End If
                TextBoxName.Tag.Text = TextBoxName.Text
                TextBoxName.Tag.Checked = True
                ' The caption is stored on the page itself, so it is saved with the template and
                ' reused by CreatePageButton.
                Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName = TextBoxName.Text
                curPageName = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).Name
                TextBoxName.Text = ""
                RemoveRenameBox(Me.ToolStripStock, TextBoxName)
                UpdateTemplate()
                ' Saves the renamed page as the current page.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the button and trailing separator for the one-based page number IndexPage. Add,
    ''' Remove and the caption lookup rely on every page button being followed by exactly one
    ''' separator.
    ''' </summary>
    Private Sub CreatePageButton(ByVal IndexPage As Integer)
        Dim newButton As ToolStripButton
        Dim newSeparator As ToolStripSeparator
        Try

            newButton = New ToolStripButton
            newSeparator = New ToolStripSeparator
            newButton.DisplayStyle = ToolStripItemDisplayStyle.Text
            ' Clamps an out-of-range number to the last page. For example, with 3 pages
            ' AddButton_Click passes 4, which becomes 3, so the button is built for Pages(2).
            If IndexPage > Controller.Pages.Count Then
                IndexPage = Controller.Pages.Count
            End If
            newButton.Name = Controller.Pages(IndexPage - 1).Name
            newButton.Size = New System.Drawing.Size(34, 22)
            newButton.ToolTipText = "Double click for rename page"
            newButton.CheckOnClick = True

            ' A page with no caption takes its Name as caption, and that caption is written back
            ' to the page.
            If Controller.Pages(IndexPage - 1).TextName = "" Then
                newButton.Text = newButton.Name
                Controller.Pages(IndexPage - 1).TextName = newButton.Name
            Else
                newButton.Text = Controller.Pages(IndexPage - 1).TextName
            End If

            ' The lookup is zero-based and IndexPage is one-based, hence the +1. Only the current
            ' page's button starts checked and tagged as loaded, since LoadTemplate already gave
            ' the grid that page's symbols.
            If IndexPage = Controller.GetIndexOFPageCollectionByName(curPageName) + 1 Then
                newButton.Checked = True
                newButton.Tag = 1
                curPageName = newButton.Name
                TextBoxName.Name = "txtName"
                TextBoxName.Size = New System.Drawing.Size(40, 20)
                ' Removing before adding keeps TxtKeyDown attached only once, however many times
                ' the current page's button is rebuilt.
                RemoveHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
                AddHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
            End If

            newButton.DoubleClickEnabled = True
            newButton.Enabled = True

            AddHandler newButton.DoubleClick, AddressOf Me.DoubleClickButton
            AddHandler newButton.Click, AddressOf Me.ClickButton

            ToolStripStock.Items.Add(newButton)
            ToolStripStock.Items.Add(newSeparator)

        Catch ex As Exception

            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Switches pages. While FlagGetWs is False the click is undone: CheckOnClick has already
    ''' toggled the button, so its checked state is reset from curPageName, and focus goes back to
    ''' the rename box.
    ''' </summary>
    Private Sub ClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim objB As ToolStripButton = DirectCast(sender, ToolStripButton)

            If Not wcImpactStock1.FlagGetWs Then
                If objB.Name <> curPageName Then
                    objB.Checked = False
                Else
                    objB.Checked = True
                End If
                TextBoxName.Focus()
                Exit Sub
            End If

            ' A hidden page button means a rename box is open. The rename is committed first, and
            ' the button it re-checked is unchecked again; the loop below sets the final checks.
            For Each objX As ToolStripItem In ToolStripStock.Items
                If objX.GetType Is GetType(ToolStripButton) Then
                    If objX.Visible = False Then
                        TxtKeyDown(Me, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Enter))
                        DirectCast(objX, ToolStripButton).Checked = False
                        Exit For
                    End If
                End If
            Next

            ' Makes the page selection exclusive by checking only the button whose Name matches.
            curPageName = objB.Name
            For Each objX As ToolStripItem In ToolStripStock.Items
                If objX.GetType Is GetType(ToolStripButton) Then
                    If objX.Name = curPageName Then
                        DirectCast(objX, ToolStripButton).Checked = True
                    Else
                        DirectCast(objX, ToolStripButton).Checked = False
                    End If
                End If
            Next
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            ' Clicking the page already shown does nothing more. An unknown name (-1) also stops
            ' here, before the grid is touched.
            If curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName) Then Exit Sub
            curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
            If curPageIndex = -1 Then Exit Sub
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)

            ' On the first visit to a page, its saved symbol list is loaded into a cleared grid. A
            ' list of only separators, such as ";;;", counts as empty and falls through to
            ' SetPageIndex, as do pages already loaded.
            If objB.Tag = Nothing Then
                objB.Tag = 1
                Dim text As String = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                If text.Replace(";", "") <> "" Then
                    wcImpactStock1.ClearAllGridList()
                    wcImpactStock1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                    Exit Sub
                End If
            End If
            wcImpactStock1.SetPageIndex(curPageIndex)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Opens the rename box over the current page's button. It acts on the item named curPageName,
    ''' not on sender, and does nothing while FlagGetWs is False.
    ''' </summary>
    Private Sub DoubleClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not wcImpactStock1.FlagGetWs Then Exit Sub

            For Each o As ToolStripItem In ToolStripStock.Items
                If o.Name = curPageName Then
                    ' The button is kept in the box's Tag so TxtKeyDown can restore, recaption and
                    ' re-check it.
                    TextBoxName.Tag = ToolStripStock.Items.Item(ToolStripStock.Items.IndexOf(o))
                    TextBoxName.Text = ToolStripStock.Items.Item(ToolStripStock.Items.IndexOf(o)).Text
                    ' A hidden item keeps its place in Items, so the box is inserted exactly where
                    ' the button was.
                    ToolStripStock.Items.Item(ToolStripStock.Items.IndexOf(o)).Visible = False
                    ToolStripStock.Items.Insert(ToolStripStock.Items.IndexOf(o), TextBoxName)
                    TextBoxName.Focus()
                    ' Leaves the loop right after the insert, so enumeration does not go on over
                    ' the changed collection.
                    Exit For
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Applies the global MainColor scheme to the grid. When the grid is Nothing, Exit Sub also
    ''' skips MyBase.UpdateColor; after a logged exception the base update still runs.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If Me.wcImpactStock1 Is Nothing Then Exit Sub
            With wcImpactStock1
                .UpColor = MainColor.Up
                .DownColor = MainColor.Down
                .NoChgColor = MainColor.NoChg
                .NormalColor = MainColor.Normal
                .VolumeColor = MainColor.Volume
                .ValueColor = MainColor.Value
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .PrevColor = MainColor.Prev
                .FlashColor = MainColor.Flash
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
            End With

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' Applies this module's own settings on top of the global ones. The flash, background and grid
    ''' colors come from Controller as HTML color text and replace the MainColor values set by
    ''' UpdateColor.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Dim linkItem As ToolStripItem
        Try
            If Me.wcImpactStock1 Is Nothing Then Exit Sub

            UpdateDisplayVolume()
            UpdateFlash()

            wcImpactStock1.FlashColor = System.Drawing.ColorTranslator.FromHtml(Controller.FlashColor)
            wcImpactStock1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcImpactStock1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcImpactStock1.FontSize = Controller.FontSize
            wcImpactStock1.FontName = Controller.FontName

            ' Copies the four link flags; wcImpactStock1_DoubleClickColumn reads them to choose a
            ' link target.
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' Menu items are matched by caption. A linked entry shows ImageList1.Images(3), an
            ' unlinked one shows no image, and items with any other caption are left alone.
            For Each linkItem In LinkToolStripMenuItem.DropDownItems
                Select Case linkItem.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            linkItem.Image = ImageList1.Images(3)
                        Else
                            linkItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            linkItem.Image = ImageList1.Images(3)
                        Else
                            linkItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            linkItem.Image = ImageList1.Images(3)
                        Else
                            linkItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            linkItem.Image = ImageList1.Images(3)
                        Else
                            linkItem.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    '''     For load tempalte form modules to page value
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        ' Restores saved pages or creates new ones, sizes the grid's pages to match, then builds
        ' one button for each page and loads the grid.
        Try
            Dim symbollist As String = ""

            DefaultP = My.Resources.resStrRowsColumn.TEXT_IMPACT_STOCK_DEFAULT_PAGE
            DefaultR = My.Resources.resStrRowsColumn.TEXT_IMPACT_STOCK_DEFAULT_ROW
            MinP = My.Resources.resStrRowsColumn.TEXT_IMPACT_STOCK_MIN_PAGE
            MaxP = My.Resources.resStrRowsColumn.TEXT_IMPACT_STOCK_MAX_PAGE
            MinR = My.Resources.resStrRowsColumn.TEXT_IMPACT_STOCK_MIN_ROW
            MaxR = My.Resources.resStrRowsColumn.TEXT_IMPACT_STOCK_MAX_ROW
            ' Nothing converts to 0 for an Integer, so this tests whether any pages exist.
            If Controller.Pages.Count <> Nothing Then

                '' Load page first ''''''''''''''''''
                curPageName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, Nothing)
                ' A missing or "0" current page is treated as page "1" and saved back.
                If (curPageName = "") OrElse (curPageName = "0") Then
                    curPageName = "1"
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                End If

                curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)

                symbollist = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                ' The grid gets the page count and the current page's matrix count as its row
                ' count.
                wcImpactStock1.InnitialPages(Controller.Pages.Count, Controller.Pages(curPageIndex).Matrixs.Count)
                wcImpactStock1.intPageIndex = curPageIndex
                If symbollist.Replace(";", "") <> "" Then wcImpactStock1.SymbolList = symbollist

            Else
                ' A built-in template whose ParentTemplate starts with "@" uses the resource
                ' defaults without asking. Any other template opens the rows/pages dialog, limited
                ' to the Min/Max values read above.
                If (Mid(Controller.ParentTemplate, 1, 1) = "@") AndAlso Controller.Builtin Then
                    Controller.InitialPage(DefaultP, DefaultR, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                    wcImpactStock1.InnitialPages(DefaultP, DefaultR)
                Else
                    SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_IMPACT_STOCK, _
                               "ImpactStock", _
                               DefaultR, MinR, MaxR, _
                               0, 0, 0, _
                               DefaultP, MinP, MaxP)

                    ' If the dialog is cancelled, no pages are created, and the check further down
                    ' also skips button creation and LoadControl.
                    If Not _DialogCancelled Then
                        Controller.InitialPage(SetPages, SetRows, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                        wcImpactStock1.InnitialPages(SetPages, SetRows)
                    End If

                End If

                curPageName = "1"
                ' The string "0" converts to index 0, the first page, which matches curPageName
                ' "1".
                curPageIndex = "0"
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, "1")

            End If
            If (Not _DialogCancelled) Then
                If Controller.Pages.Count > 0 Then
                    ' Page numbers run from 1 because CreatePageButton expects one-based numbers.
                    For i As Integer = 1 To Controller.Pages.Count
                        CreatePageButton(i)
                    Next
                End If

                ' The IPO dictionary is assigned before LoadControl, so it is already in place
                ' when the grid loads.
                wcImpactStock1.dictIPO = dictIPO
                wcImpactStock1.LoadControl()
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "wcImpactStock1"
    Private Sub wcImpactStock1_Activated() Handles wcImpactStock1.Activated
        Active()
    End Sub
    ''' <summary>
    ''' Column 3 opens a graph for the symbol. Column 4 sends the symbol to the first enabled link
    ''' in order 1 to 4; for example, with Link2 and Link4 on, module 2 is chosen. The message is
    ''' "SET;" plus the trimmed symbol, and it is dropped if the worker is still busy.
    ''' </summary>
    Private Sub wcImpactStock1_DoubleClickColumn(Symbol As String, Row As Integer, Col As Integer) Handles wcImpactStock1.DoubleClickColumn
        If Symbol <> "" AndAlso Col = 3 Then
            mdiPortal.OpenGraph(Symbol)
        ElseIf Symbol <> "" AndAlso Col = 4 Then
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

            If LinkModuleNumber <> -1 Then If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim)


        End If
    End Sub
    Private Sub wcImpactStock1_Drag(Symbol As String, Color As System.Drawing.Color) Handles wcImpactStock1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub
    ''' <summary>
    ''' Stores the symbol at its page and position in the controller's symbol-list parameters, so it
    ''' is kept with the template.
    ''' </summary>
    Private Sub wcImpactStock1_ItemChange(PageIndex As Single, Symbol As String, Index As Integer) Handles wcImpactStock1.ItemChange
        Controller.SetPageMatrixParameter(PageIndex, Index, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
    End Sub
    Private Sub wcImpactStock1_LoadComplete(Symbol As String, TypeSymbol As String) Handles wcImpactStock1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub
    Private Sub wcImpactStock1_MouseLeaveColumn(bTooltimActive As Boolean) Handles wcImpactStock1.MouseLeaveColumn
        Try
            If Me.wcImpactStock1 Is Nothing Then Exit Sub
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcImpactStock1_MouseOverColumn(strColumn As String) Handles wcImpactStock1.MouseOverColumn
        Try
            If Me.wcImpactStock1 Is Nothing Then Exit Sub
            mdiPortal.MouseOverColumn(wcImpactStock1.PictureBox, strColumn)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcImpactStock1_OpenWith(Symbol As String) Handles wcImpactStock1.OpenWith
        SetValue_OpenWith(Symbol)
    End Sub
    Private Sub wcImpactStock1_SendErrorMsg(SubName As String, ErrorMsg As String) Handles wcImpactStock1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    ''' <summary>
    ''' Runs the base start handling and then passes the symbol to mdiPortal's IR link. Any error
    ''' from either call is ignored.
    ''' </summary>
    Private Sub wcImpactStock1_StartGetWs(Symbol As String, TypeSymbol As String) Handles wcImpactStock1.StartGetWs
        Try
            StartGetWs(Symbol, TypeSymbol)
            mdiPortal.SetLinkIR(Symbol)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "Toolstrip Events"

    ''' <summary>
    ''' Adds a page while the count is below MaxP, after closing any open rename. The new button is
    ''' the second-to-last item, just before its own separator, which is why Count - 2 gives its
    ''' caption "New Page".
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Try
            If TextBoxName.Visible Then TxtKeyDown(Me, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Enter))
            If Controller.Pages.Count < MaxP Then
                Controller.AddPage(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                wcImpactStock1.AddPage()
                ' Count + 1 is clamped by CreatePageButton to the page just added.
                CreatePageButton(Controller.Pages.Count + 1)
                UpdateTemplate()
                Controller.Pages(Controller.Pages.Count - 1).TextName = "New Page"
                Me.ToolStripStock.Items(Me.ToolStripStock.Items.Count - 2).Text = "New Page"
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Drops messages rejected by CheckMsg. A message that names a symbol reaches the base class
    ''' only if some page of the grid holds that symbol; Exit Try jumps to the base call. Messages
    ''' with no symbol always pass. If the scan itself throws, the message is still passed on.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            Try
                If CheckMsg(MsgType) = False Then Exit Sub

                If Symbol <> "" Then
                    For Each o As clsListOfSymbols In wcImpactStock1.oPages.ListOfSymbols
                        If o.dictSymbols.ContainsKey(Symbol) Then
                            Exit Try
                        End If
                    Next
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            MyBase.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Removes the current page after confirmation, but never the last remaining page, and not
    ''' while FlagGetWs is False.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Try

            If (Controller.Pages.Count <= 1) Then Exit Sub

            If Not wcImpactStock1.FlagGetWs Then Exit Sub
            If TextBoxName.Visible Then TxtKeyDown(Me, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Enter))
            If MsgBox("Do you want to remove page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then

                ' The controller page is removed by name and the grid page by the index held
                ' before removal.
                Controller.RemovePageByName(curPageName)
                wcImpactStock1.RemovePage(curPageIndex)

                For Each objB As ToolStripItem In ToolStripStock.Items
                    If objB.Name = curPageName Then


                        Dim indexOfDeletionPage As Integer = ToolStripStock.Items.IndexOf(objB)
                        ' The separator is removed before its button, so indexOfDeletionPage still
                        ' points at the button. Afterwards that position holds the next page's
                        ' button, which becomes current.
                        ToolStripStock.Items.RemoveAt(indexOfDeletionPage + 1)
                        ToolStripStock.Items.RemoveAt(indexOfDeletionPage)
                        Try
                            If ToolStripStock.Items.Count > 0 Then
                                DirectCast(ToolStripStock.Items.Item(indexOfDeletionPage), ToolStripButton).Checked = True
                                curPageIndex = Controller.GetIndexOFPageCollectionByName(DirectCast(ToolStripStock.Items.Item(indexOfDeletionPage), ToolStripButton).Name)
                                curPageName = ToolStripStock.Items.Item(indexOfDeletionPage).Name

                                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)

                                ' A page never shown before gets its saved symbols loaded into a
                                ' cleared grid; otherwise the grid just switches to it.
                                If ToolStripStock.Items.Item(indexOfDeletionPage).Tag Is Nothing Then
                                    ToolStripStock.Items.Item(indexOfDeletionPage).Tag = 1
                                    wcImpactStock1.ClearAllGridList()
                                    If Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST).Replace(";", "") <> "" Then
                                        wcImpactStock1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                    End If
                                Else
                                    ToolStripStock.Items.Item(indexOfDeletionPage).Tag = 1
                                    wcImpactStock1.SetPageIndex(curPageIndex)
                                End If
                            End If
                            ' Leaves the loop at once because Items was changed during
                            ' enumeration.
                            Exit For

                        Catch ex As Exception
                            ' Reached when no button follows the deleted one, for example after
                            ' removing the last page, or when that item is not a button. Selection
                            ' then falls back to the item at position 2 with page index 0.
                            If ToolStripStock.Items.Count > 0 Then
                                DirectCast(ToolStripStock.Items.Item(2), ToolStripButton).Checked = True
                                curPageIndex = 0
                                curPageName = ToolStripStock.Items.Item(2).Name

                                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)

                                If DirectCast(ToolStripStock.Items.Item(2), ToolStripButton).Tag Is Nothing Then
                                    ToolStripStock.Items.Item(2).Tag = 1
                                    wcImpactStock1.ClearAllGridList()
                                    If Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST).Replace(";", "") <> "" Then
                                        wcImpactStock1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), curPageIndex)
                                    End If
                                Else
                                    ToolStripStock.Items.Item(2).Tag = 1
                                    wcImpactStock1.SetPageIndex(0)
                                End If
                            End If
                            Exit For

                        End Try
                    End If
                Next

                ' Tells the grid which page is now current, then saves the new page layout.
                wcImpactStock1.SetNewPageIndex(curPageIndex)
                UpdateTemplate()

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Invoke hands ClearDataInPage to the UI thread and waits for it,
    ''' because it touches the grid control.
    ''' </summary>
    Private Sub ClearBgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Invoke(New ClearBgWorkerCallBack(AddressOf ClearDataInPage), New Object() {})
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Each worker is used once, so it is disposed when it finishes.
    ''' </summary>
    Private Sub ClearBgWorker_Complate(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            DirectCast(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ClearDataInPage()
        If wcImpactStock1 Is Nothing Then Exit Sub
        wcImpactStock1.ClearListOfData()
    End Sub

    ''' <summary>
    ''' Clears the current page's data after confirmation. AndAlso makes sure the dialog appears
    ''' only when doTextBox is False and FlagGetWs is True. A new worker is created for each clear.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If TextBoxName.Visible Then TxtKeyDown(Me, New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Enter))
        If (doTextBox = False) AndAlso wcImpactStock1.FlagGetWs AndAlso _
            MsgBox("Do you want to clear data of page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
            Dim ClearBgWorker As New System.ComponentModel.BackgroundWorker
            AddHandler ClearBgWorker.DoWork, AddressOf Me.ClearBgWorker_DoWork
            AddHandler ClearBgWorker.RunWorkerCompleted, AddressOf Me.ClearBgWorker_Complate
            ClearBgWorker.RunWorkerAsync()
        End If

    End Sub
    ''' <summary>
    ''' Matches ClearDataInPage so it can be passed to Invoke.
    ''' </summary>
    Public Delegate Sub ClearBgWorkerCallBack()
    ''' <summary>
    ''' A click on either toolstrip makes this module the active one.
    ''' </summary>
    Private Sub ToolStripStock_Click(sender As Object, e As System.EventArgs) Handles ToolStrip2.Click, ToolStripStock.Click
        Active()
    End Sub

#End Region


End Class
