' Hosts a TFEX portfolio grid control (wcPortTFEX1) inside a portal module and keeps it in step
' with the module's Controller, which stores the pages, the per-page parameter lists and the
' values CashBalance, NETIM, NETMM and Vate. NewControl builds and configures the grid, and
' assigning Controller then runs LoadTemplate, which either restores saved pages into the grid or
' creates a new page set, and then adds one toolbar button per page. The page buttons, the shared
' rename text box and the fields curPageName and curPageIndex together track the selected page,
' and the click, add, remove and rename handlers keep all of them and the Controller's
' current-page parameter aligned. Events raised by the grid are passed on to the portal or written
' back into Controller parameters, where LoadTemplate reads them back later.
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Windows.Forms
Partial Class PortfolioTFEX

    ''' <summary>
    ''' Zero-based position of the selected page in Controller.Pages; it is set from curPageName
    ''' through GetIndexOFPageCollectionByName.
    ''' </summary>
    Dim curPageIndex As Integer
    ''' <summary>
    ''' Name (the lookup key, not the display TextName) of the selected page; it also matches the
    ''' Name of that page's toolbar button.
    ''' </summary>
    Dim curPageName As String

    ''' <summary>
    ''' One rename box shared by all page buttons; while a rename is in progress its Tag holds the
    ''' hidden button being renamed.
    ''' </summary>
    Dim TextBoxName As New ToolStripTextBox
    Dim doStartPage As Boolean
    Dim doTextBox As Boolean
    ''' <summary>
    ''' Page and row limits are kept as strings, overwritten from resources in LoadTemplate and
    ''' parsed with CInt or CDbl where they are used.
    ''' </summary>
    Dim DefaultPage As String = "1"
    Dim MinPage As String = "1"
    Dim MaxPage As String = "1"
    Dim DefaultRow As String = "1"
    Dim MinRow As String = "1"
    Dim MaxRow As String = "1"
    ''' <summary>
    ''' Must run before Controller is assigned, because the Controller setter calls LoadTemplate,
    ''' which works on wcPortTFEX1.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            Call Me.InitializeComponent()
            With Me
            Me.wcPortTFEX1 = New TorneRel.Windows.Forms.PortfolioTFEX.wcPortfolioTFEX
            Me.wcPortTFEX1.Name = "wcPortTFEX1"
                ' Connection settings for the grid's web-service calls all come from the global
                ' MainConfig.
                .wcPortTFEX1.KeyAuth = MainConfig.UserID
                .wcPortTFEX1.SetIProxy = MainConfig.Myproxy
                .wcPortTFEX1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcPortTFEX1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcPortTFEX1.SetMySoapVersion = MainConfig.SoapVersion
                .wcPortTFEX1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcPortTFEX1.URL = MainConfig.WebService
                ' The autocomplete list for symbol entry is the shared TFEX future list, the same
                ' one BackGroundProcess loads into the combo items.
                .wcPortTFEX1.ComboBox.AutoCompleteCustomSource = mdlMain.AutoCPCustomSourceTFEXFuture
                .wcPortTFEX1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
                .wcPortTFEX1.User = MainConfig.UserID
                .wcPortTFEX1.ContextMenuStrip = Me.ContextMenuStrip1
                Me.wcPortTFEX1.Top = Me.Panel1.Height + 1
                .AddControl(.wcPortTFEX1)
                Me.wcPortTFEX1.BringToFront()
                Me.RefControl = .wcPortTFEX1
                ' Dock Fill sizes the grid to the remaining client area, so the Top value set
                ' above does not decide its final position.
                Me.wcPortTFEX1.Dock = Windows.Forms.DockStyle.Fill
                AddContextMenu()
            UseQueue(1, False)
                ' The settings button and two other toolbar buttons are hidden;
                ' ToolStripSetting_Click still handles the settings button if it is shown again.
                Me.ToolStripSetting.Visible = False
                Me.ToolStripButton4.Visible = False
                Me.ToolStripButton6.Visible = False
                AddToolStrip()
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only authorized modules register their toolbars and combo boxes; each call replaces both
    ''' lists with new ones rather than appending to them.
    ''' </summary>
    Private Sub AddToolStrip()
        Try
            If Authorize Then
                Me.ControlToolStrips = New List(Of ToolStrip)
                Me.ControlToolStrips.Add(Me.ToolStripOption)
                Me.ControlToolStrips.Add(Me.ToolStripPortTFEX)
                Me.ControlComboBoxs = New List(Of ComboBox)
                ' The grid's ComboBox and ComboBoxLS are registered alongside the two toolbars.
                Me.ControlComboBoxs.Add(Me.wcPortTFEX1.ComboBox)
                Me.ControlComboBoxs.Add(Me.wcPortTFEX1.ComboBoxLS)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Refills the symbol combo from the global TFEX future symbol list; it does nothing until
    ''' NewControl has created the grid.
    ''' </summary>
    Overrides Sub BackGroundProcess()
        Try
            If wcPortTFEX1 Is Nothing Then
            Else
                With Me.wcPortTFEX1
                     ' Clearing first stops repeated calls from piling up duplicate entries.
                     .ComboBox.Items.Clear()
                    .ComboBox.Items.AddRange(mdlMain.arrListTfexFutureSymbol.ToArray)
                End With
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' XmlIgnore keeps the Controller out of XML serialization of this object.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            ' Setting the Controller is what triggers the template load, so pages only appear once
            ' a Controller is assigned to an authorized module.
            If Authorize Then LoadTemplate()
        End Set
        Get
            Return MyBase.Controller
        End Get
    End Property
    ''' <summary>
    ''' Blanks each ';'-separated symbol that is not in the global TFEX future list and rejoins the
    ''' rest, so the number of slots stays the same. For example, with AAA and CCC in the list,
    ''' "AAA;BBB;CCC" becomes "AAA;;CCC". Keeping the empty slot leaves each symbol at the same
    ''' position as its entry in the parallel LS, date, price and contract lists. If an exception
    ''' occurs, the input is returned unchanged.
    ''' </summary>
    Private Function CheckIsCurrentSymbol(ByVal Symbol As String) As String
        Dim sSymbolList() As String = Nothing
        Try
            sSymbolList = Symbol.Split(";"c)
            For I As Integer = 0 To UBound(sSymbolList, 1)
                If Not arrListTfexFutureSymbol.Contains(sSymbolList(I)) Then
                    sSymbolList(I) = ""
                End If
            Next
            ' Only this line writes Symbol, so a failure in the split or the loop leaves the input
            ' as it was.
            Symbol = String.Join(";", sSymbolList)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        Return Symbol
    End Function 'CheckIsCurrentSymbol
    ''' <summary>
    ''' Restores an existing page set or builds a new one, then adds one toolbar button per page and
    ''' loads the grid.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Dim curPage As String = ""
        Try
            ' Limits come from resources and replace the "1" defaults; they feed the CInt and CDbl
            ' conversions below and the MaxPage check in ToolStripAdd_Click.
            DefaultPage = My.Resources.resStrRowsColumn.TEXT_PORTFOLIO_TFEX_DEFAULT_PAGE
            MinPage = My.Resources.resStrRowsColumn.TEXT_PORTFOLIO_TFEX_MIN_PAGE
            MaxPage = My.Resources.resStrRowsColumn.TEXT_PORTFOLIO_TFEX_MAX_PAGE
            DefaultRow = My.Resources.resStrRowsColumn.TEXT_PORTFOLIO_TFEX_DEFAULT_ROW
            MinRow = My.Resources.resStrRowsColumn.TEXT_PORTFOLIO_TFEX_MIN_ROW
            MaxRow = My.Resources.resStrRowsColumn.TEXT_PORTFOLIO_TFEX_MAX_ROW
            wcPortTFEX1.strConfigPath = MainConfig.LocalConfigPath
            ' An integer used as a condition is True when it is nonzero, so this branch runs
            ' whenever the Controller already has saved pages.
            If Me.Controller.Pages.Count Then
                If Not Me.Controller.Commissions Is Nothing Then
                    Try
                        ' With more than one commission setting, the stored commission file and
                        ' the two per-user TFEX config XML files are deleted, and the saved cash
                        ' and margin values are not loaded.
                        If Me.Controller.Commissions.Setting.Count > 1 Then
                            Dim check As Boolean
                            Dim f1 As String
                            If Not Me.Controller.Commissions.Filename Is Nothing Then
                                f1 = Me.Controller.Commissions.Filename
                                check = My.Computer.FileSystem.FileExists(f1)
                                If check Then
                                    Call My.Computer.FileSystem.DeleteFile(f1)
                                End If
                            End If
                            check = False
                            Dim f2 As String = mdlMain.strAppDataLocalRootPath & "\User\" & MainConfig.UserID & "\Config\" & "ClassTFEX.xml"
                            check = My.Computer.FileSystem.FileExists(f2)
                            If check Then
                                Call My.Computer.FileSystem.DeleteFile(f2)
                            End If
                            check = False
                            Dim f3 As String = mdlMain.strAppDataLocalRootPath & "\User\" & MainConfig.UserID & "\Config\" & "ClassTFEXSetting.xml"
                            check = My.Computer.FileSystem.FileExists(f3)
                            If check Then
                                Call My.Computer.FileSystem.DeleteFile(f3)
                            End If
                        Else
                            ' With at most one setting, the saved values and commission settings
                            ' are passed to the grid. An empty or non-numeric parameter makes CDbl
                            ' throw, and the empty Catch below swallows it, so the assignments
                            ' after that point are skipped without logging.
                            Me.wcPortTFEX1.CashBalance = Me.Controller.GetParameter("CashBalance")
                            Me.wcPortTFEX1.NETMM = CDbl(Me.Controller.GetParameter("NETMM"))
                            Me.wcPortTFEX1.NETIM = CDbl(Me.Controller.GetParameter("NETIM"))
                            Me.wcPortTFEX1.Vate = CDbl(Me.Controller.GetParameter("Vate"))
                            Me.wcPortTFEX1.oSetting = Me.Controller.Commissions
                        End If
                    Catch ex As Exception

                    End Try
                End If
                ' An empty or "0" current-page parameter falls back to page "1", and that value is
                ' stored so that later reads agree.
                Me.curPageName = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE)
                If Me.curPageName = "" OrElse Me.curPageName = "0" Then
                    Me.curPageName = "1"
                    Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, Me.curPageName)
                End If
                Me.curPageIndex = Me.Controller.GetIndexOFPageCollectionByName(Me.curPageName)
                ' The symbol list of the selected page is filtered so that symbols no longer in
                ' the TFEX list load as empty rows.
                curPage = Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                curPage = CheckIsCurrentSymbol(curPage)
                ' The grid is sized to the total page count and to the row count of the selected
                ' page before that page's data is loaded.
                Me.wcPortTFEX1.InnitialPages(Me.Controller.Pages.Count, Me.Controller.Pages(Me.curPageIndex).Matrixs.Count)
                ' The filtered symbols and the page's other lists are passed to the grid as
                ' parallel ';'-separated strings, together with the zero-based page index.
                Me.wcPortTFEX1.LoadPortTFEX(curPage, Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_LS_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_DATE_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_PRICE_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_CONTRACT_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_PRICEOFFSET_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_DATEOFFSET_LIST), Me.curPageIndex)
                Me.wcPortTFEX1.SelectTabMain()
            Else
                ' This branch handles a module with no pages yet. A built-in template whose
                ' ParentTemplate starts with "@" gets the default page and row counts with no
                ' prompt; Mid returns "" for an empty ParentTemplate, so that case takes the Else
                ' branch.
                If (Mid(Me.Controller.ParentTemplate, 1, 1) = "@") AndAlso Me.Controller.Builtin Then
                    '// Khoi tao gia tri mac dinh sau khi tao 1 trang moi 
                    Me.wcPortTFEX1.InnitialPages(CInt(DefaultPage), CInt(DefaultRow))
                    Me.Controller.InitialPage(CInt(DefaultPage), CInt(DefaultRow), My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, My.Resources.resModuleProperty.TEXT_LS_LIST, My.Resources.resModuleProperty.TEXT_DATE_LIST, My.Resources.resModuleProperty.TEXT_PRICE_LIST, My.Resources.resModuleProperty.TEXT_CONTRACT_LIST, My.Resources.resModuleProperty.TEXT_PRICEOFFSET_LIST, My.Resources.resModuleProperty.TEXT_DATEOFFSET_LIST)
                Else '// Da co gia tri duoc khoi tao san sau khi tao template va tu set name 
                    ' The page and row counts chosen here are read back through SetPages and
                    ' SetRows; when _DialogCancelled is set, no pages are created.
                    Me.SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_PORTFOLIO_TFEX, "PortfolioTFEX", CInt(DefaultRow), CInt(MinRow), CInt(MaxRow), 0, 0, 0, CInt(DefaultPage), CInt(MinPage), CInt(MaxPage), False)
                    If Not Me._DialogCancelled Then
                        Me.wcPortTFEX1.InnitialPages(Me.SetPages, Me.SetRows)
                        Me.Controller.InitialPage(Me.SetPages, Me.SetRows, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, My.Resources.resModuleProperty.TEXT_LS_LIST, My.Resources.resModuleProperty.TEXT_DATE_LIST, My.Resources.resModuleProperty.TEXT_PRICE_LIST, My.Resources.resModuleProperty.TEXT_CONTRACT_LIST, My.Resources.resModuleProperty.TEXT_PRICEOFFSET_LIST, My.Resources.resModuleProperty.TEXT_DATEOFFSET_LIST)
                    End If
                End If
                ' The grid's current financial values are written into the Controller so the next
                ' LoadTemplate can read them back.
                Me.Controller.SetParameter("CashBalance", Me.wcPortTFEX1.CashBalance)
                Me.Controller.SetParameter("Vate", CStr(Me.wcPortTFEX1.Vate))
                Me.Controller.SetParameter("NETIM", CStr(Me.wcPortTFEX1.NETIM))
                Me.Controller.SetParameter("NETMM", CStr(Me.wcPortTFEX1.NETMM))
                ' NETCM is stored from the grid's NETIM value.
                Me.Controller.SetParameter("NETCM", CStr(Me.wcPortTFEX1.NETIM))
                ' A new page set always starts on page "1", at index 0.
                Me.curPageName = "1"
                Me.curPageIndex = CInt("0")
                Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, "1")
            End If
            If Me.Controller.Pages.Count > 0 Then
                ' Buttons are created with one-based indices, one per page, in Controller order.
                For I As Integer = 1 To Me.Controller.Pages.Count
                    Me.CreatePageButton(I)
                Next
            End If
            ' LoadControl is skipped when the setup above was cancelled.
            If Me._DialogCancelled = False Then
                Me.wcPortTFEX1.LoadControl()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Passes the grid's column tooltip events to the portal, which owns the tooltip.
    ''' </summary>
    Private Sub wcPortTFEX1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcPortTFEX1.MouseLeaveColumn
        Try
            If Not Me.wcPortTFEX1 Is Nothing Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPortTFEX1_MouseOverColumn(ByVal strColumn As String) Handles wcPortTFEX1.MouseOverColumn
        Try
            If Not Me.wcPortTFEX1 Is Nothing Then
                ' The grid's PictureBox is passed as the anchor for the column tooltip.
                mdiPortal.MouseOverColumn(Me.wcPortTFEX1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Disables three menu items before the shared open-with handling runs for TFEX symbols.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcPortTFEX1.OpenWith
        Me.NetProfitToolStripMenuItem.Enabled = False
        Me.DividendAnalysisToolStripMenuItem.Enabled = False
        Me.FundamentalToolStripMenuItem.Enabled = False
        MyBase.SetValue_OpenWith(Symbol)
    End Sub
    ''' <summary>
    ''' Adds a toggle button plus a trailing separator for the page at the one-based IndexPage.
    ''' Values above the page count are clamped, so with 3 pages a call with 4 builds the button for
    ''' page index 2; ToolStripAdd_Click relies on this. RemoveButton_Click relies on each button
    ''' being followed by its separator.
    ''' </summary>
    Private Sub CreatePageButton(ByVal IndexPage As Integer)
        Dim mButton As New ToolStripButton
        Dim sp As New ToolStripSeparator
        Try
            mButton.DisplayStyle = ToolStripItemDisplayStyle.Text
            If IndexPage > Me.Controller.Pages.Count Then
                IndexPage = Me.Controller.Pages.Count
            End If
            mButton.Name = Me.Controller.Pages.Item(IndexPage - 1).Name
            mButton.Size = New System.Drawing.Size(34, 22)
            mButton.ToolTipText = "Double click for rename page"
            mButton.CheckOnClick = True
            ' A page without a display name takes its Name as display text, and that name is also
            ' written back to the page.
            If Me.Controller.Pages.Item(IndexPage - 1).TextName = "" Then
                mButton.Text = mButton.Name
                Me.Controller.Pages.Item(IndexPage - 1).TextName = mButton.Name
            Else
                mButton.Text = Me.Controller.Pages.Item(IndexPage - 1).TextName
            End If

            ' GetIndexOFPageCollectionByName is zero-based and IndexPage is one-based, hence the
            ' +1 when matching the selected page.
            If IndexPage = (Me.Controller.GetIndexOFPageCollectionByName(Me.curPageName) + 1) Then
                mButton.Checked = True
                ' A Tag of 1 marks a page whose data is already in the grid; LoadTemplate has just
                ' loaded the selected page, so only its button starts marked.
                mButton.Tag = 1
                Me.curPageName = mButton.Name
                Me.TextBoxName.Name = "txtName"
                Me.TextBoxName.Size = New System.Drawing.Size(40, 20)
                ' Removing before adding keeps a single KeyDown subscription however often this
                ' runs.
                RemoveHandler Me.TextBoxName.KeyDown, AddressOf TxtKeyDown
                AddHandler Me.TextBoxName.KeyDown, AddressOf TxtKeyDown
            End If
            mButton.DoubleClickEnabled = True
            mButton.Enabled = True
            AddHandler mButton.DoubleClick, AddressOf DoubleClickButton
            AddHandler mButton.Click, AddressOf ClickButton
            Me.ToolStripPortTFEX.Items.Add(mButton)
            Me.ToolStripPortTFEX.Items.Add(sp)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Enter commits a rename. The button held in TextBoxName.Tag is shown again with the new text,
    ''' and the page's TextName and the current page are updated and saved. Other handlers call this
    ''' with a synthetic Enter to finish a pending rename before they change pages. Tag is accessed
    ''' late-bound, so a call without a rename in progress throws and the error is logged.
    ''' </summary>
    Private Sub TxtKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try
            If e.KeyCode = Keys.Enter Then
                TextBoxName.Tag.Visible = True
                ' Confirming an empty box keeps the page's existing display name.
                If Me.TextBoxName.Text = "" Then
                    Me.TextBoxName.Text = Me.Controller.Pages(Me.Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName
                End If
                TextBoxName.Tag.Text = TextBoxName.Text
                TextBoxName.Tag.Checked = True
                Me.Controller.Pages(Me.Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName = TextBoxName.Text
                Me.curPageName = Me.Controller.Pages(Me.Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).Name
                TextBoxName.Text = ""
                ' The box is taken off the toolbar only after its text has been copied to the
                ' button and the page.
                RemoveRenameBox(Me.ToolStripPortTFEX, TextBoxName)
                Me.UpdateTemplate()
                Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, Me.curPageName)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Starts renaming the current page's button: the button is hidden and the shared text box is
    ''' inserted at its position, holding the old text. Nothing happens while the grid's FlagGetWs
    ''' is False.
    ''' </summary>
    Private Sub DoubleClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not Me.wcPortTFEX1.FlagGetWs Then Exit Sub
            For Each item As ToolStripItem In Me.ToolStripPortTFEX.Items
                If item.Name = Me.curPageName Then
                    Me.TextBoxName.Tag = Me.ToolStripPortTFEX.Items(Me.ToolStripPortTFEX.Items.IndexOf(item))
                    Me.TextBoxName.Text = Me.ToolStripPortTFEX.Items(Me.ToolStripPortTFEX.Items.IndexOf(item)).Text
                    Me.ToolStripPortTFEX.Items.Item(Me.ToolStripPortTFEX.Items.IndexOf(item)).Visible = False
                    ' Inserting at the button's index places the box just before the hidden
                    ' button, so it appears in the same slot.
                    Me.ToolStripPortTFEX.Items.Insert(Me.ToolStripPortTFEX.Items.IndexOf(item), TextBoxName)
                    Me.TextBoxName.Focus()
                    Exit For
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Switches to the clicked page. Any pending rename is committed first, the check marks are set
    ''' so only the clicked button is checked, and the page is then either loaded into the grid
    ''' (first visit) or selected with SetPageIndex.
    ''' </summary>
    Private Sub ClickButton(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim mButton As ToolStripButton
            If sender.GetType Is GetType(ToolStripButton) Then
                mButton = CType(sender, ToolStripButton)
            Else
                Exit Sub
            End If
            ' While FlagGetWs is False, page changes are refused. CheckOnClick has already toggled
            ' the clicked button, so its checked state is put back to match whether it is the
            ' current page.
            If Not Me.wcPortTFEX1.FlagGetWs Then
                If Not mButton.Name = Me.curPageName Then
                    mButton.Checked = False
                Else
                    mButton.Checked = True
                End If
                TextBoxName.Focus()
                Exit Sub
            End If
            For Each item As ToolStripItem In Me.ToolStripPortTFEX.Items
                If item.GetType Is GetType(ToolStripButton) Then
                    ' A hidden button means a rename is in progress; it is committed through
                    ' TxtKeyDown before the page changes.
                    If Not item.Visible Then
                        TxtKeyDown(Me, New KeyEventArgs(Windows.Forms.Keys.Enter))
                        CType(item, ToolStripButton).Checked = False
                        Exit For
                    End If
                End If
            Next
            Me.curPageName = mButton.Name
            For Each item As ToolStripItem In Me.ToolStripPortTFEX.Items
                If item.GetType Is GetType(ToolStripButton) Then
                    If item.Name = Me.curPageName Then
                        CType(item, ToolStripButton).Checked = True
                    Else
                        CType(item, ToolStripButton).Checked = False
                    End If
                End If
            Next
            Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, Me.curPageName)
            ' Clicking the page that is already shown changes nothing beyond the check marks and
            ' the stored current page.
            If Me.curPageIndex = Me.Controller.GetIndexOFPageCollectionByName(Me.curPageName) Then Exit Sub
            Me.curPageIndex = Me.Controller.GetIndexOFPageCollectionByName(Me.curPageName)
            ' -1 means no page has that name, so nothing is loaded.
            If Me.curPageIndex = -1 Then Exit Sub
            Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, Me.curPageName)
            ' A button with no Tag has never been loaded into the grid. It is marked and loaded
            ' once, but only if its symbol list holds more than separators; for example ";;;"
            ' becomes "" after Replace and falls through to SetPageIndex.
            If mButton.Tag = Nothing Then
                mButton.Tag = 1
                Dim strSymbolList As String = Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                If Not strSymbolList.Replace(";", "") = "" Then
                    ' The grid lists are cleared before the new page's parallel lists are loaded.
                    Me.wcPortTFEX1.ClearAllGridList()
                    Me.wcPortTFEX1.LoadPortTFEX(Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_LS_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_DATE_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_PRICE_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_CONTRACT_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_PRICEOFFSET_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_DATEOFFSET_LIST), Me.curPageIndex)
                    Exit Sub
                End If
            End If
            Me.wcPortTFEX1.SetPageIndex(Me.curPageIndex)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Each of these global option refreshes does nothing until the grid exists.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If Not Me.wcPortTFEX1 Is Nothing Then
            Me.wcPortTFEX1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub
    Public Overrides Sub UpdateAutoComplete()
        If Not Me.wcPortTFEX1 Is Nothing Then
            Me.wcPortTFEX1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub
    Public Overrides Sub RefreshProperties()
        Try
            If wcPortTFEX1 Is Nothing Then Exit Sub
            With Me
                ' Controller colors are stored as HTML color strings and converted with
                ' ColorTranslator.FromHtml.
                .wcPortTFEX1.FlashColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.FlashColor)
                .wcPortTFEX1.BgColor = System.Drawing.ColorTranslator.FromHtml(.Controller.BgColor)
                .wcPortTFEX1.GridColor = System.Drawing.ColorTranslator.FromHtml(.Controller.GridColor)
                .wcPortTFEX1.FontSize = Me.Controller.FontSize
                .wcPortTFEX1.FontName = .Controller.FontName
                .FormLink = .Controller.Link1
                .FormLink2 = .Controller.Link2
                .FormLink3 = .Controller.Link3
                .FormLink4 = .Controller.Link4
                ' Link menu items are matched by their display text against the resource strings;
                ' an enabled link shows image 3 from ImageList1 and a disabled one shows no image.
                For Each _Linktool As ToolStripItem In Me.LinkToolStripMenuItem.DropDownItems
                    Select Case _Linktool.Text
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                            If .FormLink Then
                                _Linktool.Image = Me.ImageList1.Images(3)
                            Else
                                _Linktool.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                            If .FormLink2 Then
                                _Linktool.Image = Me.ImageList1.Images(3)
                            Else
                                _Linktool.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                            If .FormLink3 Then
                                _Linktool.Image = Me.ImageList1.Images(3)
                            Else
                                _Linktool.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                            If .FormLink4 Then
                                _Linktool.Image = Me.ImageList1.Images(3)
                            Else
                                _Linktool.Image = Nothing
                            End If
                    End Select
                Next
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the global color scheme into the grid and then applies the shared color update. Exit
    ''' Sub leaves the whole method, so MyBase.UpdateColor is skipped when the grid does not exist.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If Me.wcPortTFEX1 Is Nothing Then Exit Sub
            With wcPortTFEX1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .NormalColor = MainColor.Normal
                .DateTimeColor = MainColor.DateTime
                .VolumeColor = MainColor.Volume
                .ValueColor = MainColor.Value
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .FlashColor = MainColor.Flash
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .BgTextBoxColor = MainColor.BgColorTextBox
                .FontTextBoxColor = MainColor.FontColorTextBox
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    Private Sub wcPortTFEX1_Active() Handles wcPortTFEX1.Active
        Me.Active()
    End Sub

    ''' <summary>
    ''' Column arrives as a string and is parsed with CDbl; a double-click on column 6 with a
    ''' non-empty symbol opens a graph, and a non-numeric column throws and is logged.
    ''' </summary>
    Private Sub wcPortTFEX1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As String, ByVal Column As String) Handles wcPortTFEX1.DoubleClickColumn
        Try
            If CDbl(Column) = 6 AndAlso Symbol <> "" Then
                mdiPortal.OpenGraph(Symbol)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPortTFEX1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcPortTFEX1.Drag
        mdlMain.frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' Each cell edit in the grid is stored in the Controller's matrix for that page and row, which
    ''' LoadTemplate and the page-switch code read back.
    ''' </summary>
    Private Sub wcPortTFEX1_ItemChanged(ByVal Page As Integer, ByVal Row As Integer, ByVal Name As String, ByVal Value As String) Handles wcPortTFEX1.ItemChanged
        Try
            Me.Controller.SetPageMatrixParameter(Page, Row, Name, Value)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPortTFEX1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPortTFEX1.LoadComplete
        Try
            Me.LoadComplete(Symbol, TypeSymbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPortTFEX1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcPortTFEX1.SendErrorMsg
        Try
            Me.SendErrorMsg(SubName, ErrorMsg)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPortTFEX1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcPortTFEX1.StartGetWs
        Try
            Me.StartGetWs(Symbol, TypeSymbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The cash, NETIM, NETMM and Vate handlers keep the Controller parameters in step with the
    ''' grid, so a later LoadTemplate restores the latest values.
    ''' </summary>
    Private Sub wcPortTFEX1_UpdateCashBalance(ByVal valueCash As String) Handles wcPortTFEX1.UpdateCashBalance
        Try
            Me.Controller.SetParameter("CashBalance", valueCash)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The grid's edited commission settings replace the Controller's and are saved at once with
    ''' UpdateTemplate.
    ''' </summary>
    Private Sub wcPortTFEX1_UpdateCommissionCollection() Handles wcPortTFEX1.UpdateCommissionCollection
        Try
            Me.Controller.Commissions = Me.wcPortTFEX1.oSetting
            Me.UpdateTemplate()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ToolStripSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSetting.Click
        Try
            Me.wcPortTFEX1.ShowFormSetting()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPortTFEX1_UpdateNETIM(ByVal ValueNETIM As String) Handles wcPortTFEX1.UpdateNETIM
        Try
            Me.Controller.SetParameter("NETIM", ValueNETIM)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPortTFEX1_UpdateNETMM(ByVal ValueNETMM As String) Handles wcPortTFEX1.UpdateNETMM
        Try
            Me.Controller.SetParameter("NETMM", ValueNETMM)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPortTFEX1_UpdateVate(ByVal ValueVate As String) Handles wcPortTFEX1.UpdateVate
        Try
            Me.Controller.SetParameter("Vate", ValueVate)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds a "name,symbols|" entry for each page, with only "name,|" when the page's symbol list
    ''' holds nothing but separators; for example pages A with "X;Y" and B with ";;" give
    ''' "A,X;Y|B,|".
    ''' </summary>
    Private Sub SetAllSymbolForCheck()
        Try
            Dim curSymbol As String = ""
            For I As Byte = 0 To Me.Controller.Pages.Count - 1
                Dim mPage As PageViewCollection = Me.Controller.Pages(I)
                Dim pSymbol As String = mPage.GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                If Not pSymbol.Replace(";", "") = "" Then
                    curSymbol &= mPage.Name & "," & mPage.GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST) & "|"
                Else
                    curSymbol &= mPage.Name & "," & "|"
                End If
            Next 'I
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a BackgroundWorker thread, so it marshals ClearDataInPage to the form's thread with
    ''' Invoke before touching the grid.
    ''' </summary>
    Private Sub ClearBgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New ClearBgWorkerCallBack(AddressOf ClearDataInPage))
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Delegate Sub ClearBgWorkerCallBack()
    Private Sub ClearDataInPage()
        Try
            If Not Me.wcPortTFEX1 Is Nothing Then
                Me.wcPortTFEX1.ClearListOfSymbol()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Commits any pending rename, then asks for confirmation to clear the selected page. Because
    ''' of AndAlso, the question is only shown while FlagGetWs is True.
    ''' </summary>
    Private Sub ToolStripClear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripClear.Click
        Try
            If TextBoxName.Visible Then
                TxtKeyDown(Me, New KeyEventArgs(Windows.Forms.Keys.Enter))
            End If
            If Me.wcPortTFEX1.FlagGetWs AndAlso MsgBox("Do you want to clear data of page '" & Me.Controller.Pages(Me.curPageIndex).TextName & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                ' The worker is created for each clear and only runs DoWork, which calls back to
                ' the UI thread.
                Dim bgWorker As New System.ComponentModel.BackgroundWorker
                AddHandler bgWorker.DoWork, AddressOf ClearBgWorker_DoWork
                bgWorker.RunWorkerAsync()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' A click on either toolbar makes this module the active one.
    ''' </summary>
    Private Sub ToolStripPortTFEX_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripPortTFEX.Click, ToolStripOption.Click
        Me.Active()
    End Sub

    ''' <summary>
    ''' Removes the selected page after confirmation. At least two pages must exist and FlagGetWs
    ''' must be True. After removal, the button that moves into the removed slot becomes current.
    ''' </summary>
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripRemove.Click
        Try
            If Me.Controller.Pages.Count <= 1 Then Exit Sub
            If Not Me.wcPortTFEX1.FlagGetWs Then Exit Sub
            If TextBoxName.Visible Then
                TxtKeyDown(Me, New KeyEventArgs(Windows.Forms.Keys.Enter))
            End If
            If MsgBox("Do you want to remove page '" & Me.Controller.Pages(Me.Controller.GetIndexOFPageCollectionByName(Me.curPageName)).TextName & "'?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                ' The page is removed from the Controller by name and from the grid by its
                ' zero-based index, which must still be the removed page's index at this point.
                Me.Controller.RemovePageByName(Me.curPageName)
                Me.wcPortTFEX1.RemovePage(Me.curPageIndex)
                For Each item As ToolStripItem In Me.ToolStripPortTFEX.Items
                    If item.Name = Me.curPageName Then

                        Dim index As Integer = Me.ToolStripPortTFEX.Items.IndexOf(item)
                        ' The separator after the button is removed first so that the button's
                        ' index is still valid for the second RemoveAt.
                        Me.ToolStripPortTFEX.Items.RemoveAt(index + 1)
                        Me.ToolStripPortTFEX.Items.RemoveAt(index)
                        Try
                            If Me.ToolStripPortTFEX.Items.Count > 0 Then
                                ' After both removals the next page's button moves into the same
                                ' index. When the last page was removed, that index is past the
                                ' end or not a button, and the Catch below handles it.
                                CType(Me.ToolStripPortTFEX.Items(index), ToolStripButton).Checked = True
                                Me.curPageIndex = Me.Controller.GetIndexOFPageCollectionByName(CType(Me.ToolStripPortTFEX.Items(index), ToolStripButton).Name)
                                Me.curPageName = Me.ToolStripPortTFEX.Items(index).Name
                                Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, Me.curPageName)
                                ' Same first-visit rule as ClickButton: a button with no Tag is
                                ' marked and its page is loaded into the grid; an already loaded
                                ' page is only selected.
                                If Me.ToolStripPortTFEX.Items(index).Tag Is Nothing Then
                                    Me.ToolStripPortTFEX.Items(index).Tag = 1
                                    Me.wcPortTFEX1.ClearAllGridList()
                                    If Not Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST).Replace(";", "") = "" Then
                                        Me.wcPortTFEX1.LoadPortTFEX(Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_LS_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_DATE_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_PRICE_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_CONTRACT_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_PRICEOFFSET_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_DATEOFFSET_LIST), Me.curPageIndex)
                                    End If
                                Else
                                    Me.ToolStripPortTFEX.Items(index).Tag = 1
                                    Me.wcPortTFEX1.SetPageIndex(Me.curPageIndex)
                                End If
                            End If
                        Catch ex As Exception
                            ' The fallback selects the item at position 2 as page index 0 and
                            ' applies the same load-or-select rule to it.
                            If Me.ToolStripPortTFEX.Items.Count > 0 Then
                                CType(Me.ToolStripPortTFEX.Items(2), ToolStripButton).Checked = True
                                Me.curPageIndex = CInt("0")
                                Me.curPageName = Me.ToolStripPortTFEX.Items(2).Name
                                Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, Me.curPageName)
                                If CType(Me.ToolStripPortTFEX.Items(2), ToolStripButton).Tag Is Nothing Then
                                    Me.ToolStripPortTFEX.Items(2).Tag = 1
                                    Me.wcPortTFEX1.ClearAllGridList()
                                    If Not Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST).Replace(";", "") = "" Then
                                        Me.wcPortTFEX1.LoadPortTFEX(Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_LS_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_DATE_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_PRICE_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_CONTRACT_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_PRICEOFFSET_LIST), Me.Controller.Pages(Me.curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_DATEOFFSET_LIST), Me.curPageIndex)
                                    End If
                                Else
                                    Me.ToolStripPortTFEX.Items(2).Tag = 1
                                    Me.wcPortTFEX1.SetPageIndex(CInt("0"))
                                End If
                            End If
                        End Try
                        Exit For
                    End If
                Next
                ' The grid is told the final selected index before the reduced page set is saved.
                Me.wcPortTFEX1.SetNewPageIndex(Me.curPageIndex)
                Me.UpdateTemplate()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Adds one page after committing any pending rename, provided the page count is below MaxPage;
    ''' for example with MaxPage "5" and 5 pages nothing happens.
    ''' </summary>
    Private Sub ToolStripAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripAdd.Click
        Try
            If TextBoxName.Visible Then
                TxtKeyDown(Me, New KeyEventArgs(Windows.Forms.Keys.Enter))
            End If
            If Me.Controller.Pages.Count < CDbl(MaxPage) Then
                Me.Controller.AddPage(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, My.Resources.resModuleProperty.TEXT_LS_LIST, My.Resources.resModuleProperty.TEXT_DATE_LIST, My.Resources.resModuleProperty.TEXT_PRICE_LIST, My.Resources.resModuleProperty.TEXT_CONTRACT_LIST, My.Resources.resModuleProperty.TEXT_PRICEOFFSET_LIST, My.Resources.resModuleProperty.TEXT_DATEOFFSET_LIST)
                Me.wcPortTFEX1.AddPage()

                ' Count + 1 is clamped inside CreatePageButton to Count, so the button is built
                ' for the page just added.
                Me.CreatePageButton(Me.Controller.Pages.Count + 1)
                Me.UpdateTemplate()
                Me.Controller.Pages(Me.Controller.Pages.Count - 1).TextName = "New Page"
                ' Items.Count - 2 is the new page's button, because its separator is the last
                ' item.
                Me.ToolStripPortTFEX.Items(Me.ToolStripPortTFEX.Items.Count - 2).Text = "New Page"
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
