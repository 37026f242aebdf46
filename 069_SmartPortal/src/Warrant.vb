' Hosts a multi-page warrant grid (wcWarrant) inside the portal's module frame and keeps its pages
' in step with the module's Controller template. NewControl builds and configures the grid, and
' assigning Controller runs LoadTemplate. LoadTemplate restores saved pages, builds one page from
' an "open with" value, or creates new pages, then adds one toolbar button per page. The click,
' double-click, add, remove and clear handlers share curPageName, curPageIndex and the single
' rename text box. They read the grid's FlagGetWs to decide whether page operations may run.
Imports prjWarrantMultiPage
Partial Public Class Warrant
    Inherits frmMainModule
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses near the end of the class can route the grid's
    ''' events (activation, drag, item edits, load progress, errors) to the portal.
    ''' </summary>
    Friend WithEvents wcWarrant1 As wcWarrant
    ''' <summary>
    ''' Zero-based position of the displayed page in Controller.Pages, paired with curPageName.
    ''' ClickButton compares the two to skip reloading when the same page is clicked again.
    ''' </summary>
    Private curPageIndex As Integer
    Private curPageName As String
    ''' <summary>
    ''' One text box reused for every page rename. DoubleClickButton puts the button being renamed
    ''' in its Tag, and TxtKeyDown reads that Tag back through late binding.
    ''' </summary>
    Private TextBoxName As New ToolStripTextBox
    Private doStartPage As Boolean
    ''' <summary>
    ''' Page and column limits kept as strings. LoadTemplate overwrites them from resources, and
    ''' MaxP caps the page count when the add button is clicked.
    ''' </summary>
    Private DefaultP As String = "1"
    Private MinP As String = "1"
    Private MaxP As String = "1"
    Private DefaultC As String = "1"
    Private MinC As String = "1"
    Private MaxC As String = "1"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Builds the grid and copies connection and display settings from MainConfig. It then
    ''' registers the grid as this module's control and reference control before adding the context
    ''' menu, queue and toolbars. wcWarrant1 must exist before Controller is assigned, because the
    ''' Controller setter calls LoadTemplate, which uses the grid.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            InitializeComponent()
            With Me
                .wcWarrant1 = New wcWarrant
                .wcWarrant1.Name = "wcWarrant1"
                .wcWarrant1.Keyauth = MainConfig.UserID
                .wcWarrant1.SetIProxy = MainConfig.Myproxy
                .wcWarrant1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcWarrant1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcWarrant1.SetMySoapVersion = MainConfig.SoapVersion
                .wcWarrant1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcWarrant1.URL = MainConfig.WebService
                .wcWarrant1.ContextMenuStrip = Me.ContextMenuStrip1
                ' Starts the grid list just below Panel1 so the page toolbar area is not covered.
                .wcWarrant1.gridlist.TopPos = Me.Panel1.Height + 1
                .wcWarrant1.DateNow = MainConfig.DateTimeServer
                .wcWarrant1.booBudistDate = booBudistDate
                .wcWarrant1.Combobox.AutoCompleteCustomSource = AutoCPCustomSourceWarrant
                ' AddControl and RefControl hand the grid to the base class, which the base
                ' class's shared behaviour then works through.
                .AddControl(Me.wcWarrant1)
                Me.RefControl = Me.wcWarrant1
                .wcWarrant1.Dock = DockStyle.Fill
                .wcWarrant1.CurrentDate = MainConfig.DateTimeServer
            End With
            ' The base context menu is added after the grid's ContextMenuStrip was set above.
            MyBase.AddContextMenu()
            UseQueue(1, False)
            AddToolStrip()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
           System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Registers the page toolbar, the option toolbar and the grid's symbol combo box with the base
    ''' class, but only when Authorize is true. Otherwise the base lists are left as they were.
    ''' </summary>
    Private Sub AddToolStrip()
        Try
            If Authorize Then
                MyBase.ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(Me.ToolStripWarrant)
                ControlToolStrips.Add(Me.ToolStripOption)


                MyBase.ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcWarrant1.Combobox)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                 System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Refills the grid's symbol combo box from arrListWarrantSymbol, clearing it first so repeated
    ''' calls do not add duplicates. It also refreshes the grid's date from the server time.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try

            If Not (Me.wcWarrant1 Is Nothing) Then
                Me.wcWarrant1.Combobox.Items.Clear()
                Me.wcWarrant1.Combobox.Items.AddRange(arrListWarrantSymbol.ToArray)
                Me.wcWarrant1.CurrentDate = MainConfig.DateTimeServer
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
           System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Filters incoming text before passing it to the base handler. "LE" messages pass only for a
    ''' non-blank symbol the grid lists, and "IS" messages always pass. Any other message returns
    ''' without reaching the base.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            ' The empty branch is deliberate: a matching "LE" message falls through to the
            ' RECV_TEXT label just like an "IS" message.
            If Symbol <> "" AndAlso MsgType = "LE" AndAlso wcWarrant1.ListOfSymbols.Contains(Symbol) Then
            ElseIf MsgType = "IS" Then
                GoTo RECV_TEXT
            Else
                Exit Sub
            End If


RECV_TEXT:
            MyBase.DataInText(Text, MsgType, Symbol)


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Kept out of XML serialization. Setting it stores the controller in the base and, when
    ''' authorized, builds the pages through LoadTemplate.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller() = value
            If Authorize Then LoadTemplate()
        End Set
    End Property
    ''' <summary>
    ''' ConvertFlagOption turns the general setting into the grid's property value. UpdateFlash and
    ''' UpdateAutoComplete below follow the same pattern.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If Not (Me.wcWarrant1 Is Nothing) Then
            Me.wcWarrant1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub
    Public Overrides Sub UpdateFlash()
        If Not (Me.wcWarrant1 Is Nothing) Then
            Me.wcWarrant1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub
    Public Overrides Sub UpdateAutoComplete()
        If Not (Me.wcWarrant1 Is Nothing) Then
            Me.wcWarrant1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub
    ''' <summary>
    ''' Copies every colour from MainColor onto the grid, then lets the base update its own colours.
    ''' The base call sits outside the Try, so it still runs if a grid colour assignment throws.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If Me.wcWarrant1 Is Nothing Then Exit Sub
            With Me.wcWarrant1
                .DateTimeColor = MainColor.DateTime
                .VolumeColor = MainColor.Volume
                .PrevColor = MainColor.Prev
                .NormalColor = MainColor.Normal
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor

                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid

                .FontHeaderColor = MainColor.FontHeader

                .HeaderBgColor = MainColor.HeaderBg
                .SubHeaderBgColor = MainColor.SubHeaderBg
                .FlashColor = MainColor.Flash

                .TextBoxBgColor = MainColor.BgColorTextBox
                .TextBoxForeColor = MainColor.FontColorTextBox

                .ComboBoxBgColor = MainColor.BgColorComboBox
                .ComboBoxForeColor = MainColor.FontColorComboBox
            End With
        Catch ex As Exception
            AddErrorToLog("Sub UpdateColor wcWarrant1" & ex.Message)
        End Try
        MyBase.UpdateColor()
    End Sub
    ''' <summary>
    ''' Applies the controller's per-module colours, font and link flags to the form and the grid.
    ''' It then marks each link menu entry with image 3 when that link is on and clears the image
    ''' when it is off.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try

            If Not (Me.wcWarrant1 Is Nothing) Then
                UpdateDisplayVolume()
                ' Controller colours are stored as HTML colour strings, so
                ' ColorTranslator.FromHtml parses them before they are applied.
                Me.BackColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
                Me.wcWarrant1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
                Me.wcWarrant1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
                Me.wcWarrant1.FontSize = Controller.FontSize
                Me.wcWarrant1.FontName = Controller.FontName
                Me.FormLink = Me.Controller.Link1
                Me.FormLink2 = Me.Controller.Link2
                Me.FormLink3 = Me.Controller.Link3

                Me.FormLink4 = Me.Controller.Link4
                ' Menu items are matched by their displayed resource text, so entries whose text
                ' is none of the four link captions are left untouched.
                Dim tsi As ToolStripItem
                For Each tsi In Me.LinkToolStripMenuItem.DropDownItems
                    Select Case tsi.Text
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                            If Me.FormLink Then
                                tsi.Image = Me.ImageList1.Images(3)
                            Else
                                tsi.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                            If Me.FormLink2 Then
                                tsi.Image = Me.ImageList1.Images(3)
                            Else
                                tsi.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                            If Me.FormLink3 Then
                                tsi.Image = Me.ImageList1.Images(3)
                            Else
                                tsi.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                            If Me.FormLink4 Then
                                tsi.Image = Me.ImageList1.Images(3)
                            Else
                                tsi.Image = Nothing
                            End If
                    End Select
                Next
            End If
        Catch ex As Exception
            AddErrorToLog("Sub RefreshProperties wcWarrant1" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Picks one of three start-up paths. If saved pages exist, they are restored at the stored
    ''' current page. With no pages but an InitialValue, one page is built from it. Otherwise new
    ''' pages are created from built-in defaults or the size dialog. Afterwards a button is created
    ''' for every page, and the grid loads unless the dialog was cancelled.
    ''' </summary>
    Public Overrides Sub LoadTemplate()

        Try
            ' Limits are read from resources on every load, replacing the "1" defaults set at
            ' construction.
            DefaultP = My.Resources.resStrRowsColumn.TEXT_WARRANT_DEFAULT_PAGE
            MinP = My.Resources.resStrRowsColumn.TEXT_WARRANT_MIN_PAGE
            MaxP = My.Resources.resStrRowsColumn.TEXT_WARRANT_MAX_PAGE
            DefaultC = My.Resources.resStrRowsColumn.TEXT_WARRANT_DEFAULT_COL
            MinC = My.Resources.resStrRowsColumn.TEXT_WARRANT_MIN_COL
            MaxC = My.Resources.resStrRowsColumn.TEXT_WARRANT_MAX_COL

            ' Saved template path. A blank or "0" current-page parameter is repaired to "1" and
            ' written back, so later lookups by name always have a value.
            If Controller.Pages.Count <> 0 Then
                curPageName = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, Nothing)
                If curPageName = "" OrElse curPageName = "0" Then
                    curPageName = "1"
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                End If

                ' The page name is turned into a collection index; the grid is sized from the page
                ' count and this page's matrix count, and then gets the page's four parameter
                ' lists.
                curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)

                wcWarrant1.InnitialPages(Controller.Pages.Count, Controller.Pages(curPageIndex).Matrixs.Count)
                wcWarrant1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), _
                                       Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_TRADING_DAY), _
                                       Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_DIVIDEND), _
                                       Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_RISK_FREE_RATE), curPageIndex)
            ElseIf Controller.Pages.Count = 0 AndAlso Controller.InitialValue <> "" Then 'Open With
                ' Open-with path. InitialValue is expected as "name&166;symbols". The text before
                ' the separator becomes the page caption, and the text after it holds the symbols.
                Dim Matrixs As MatrixViewCollection
                Dim Page As PageViewCollection
                Page = New PageViewCollection
                Page.Name = 1

                Dim item As Parameter
                Dim strValueSymbol() As String
                Dim strOne() As String
                ' A comma anywhere in InitialValue selects the multi-matrix layout. For
                ' "Set&166;X,Y" the page gets caption "Set" and two matrices whose symbol lists
                ' are "X" and "Y".
                If InStr(Controller.InitialValue, ",", CompareMethod.Text) > 0 Then
                    ' If the separator is missing, strOne(1) is out of range and the Catch at the
                    ' end of the method logs the exception.
                    strOne = Split(Controller.InitialValue, "&166;", -1, CompareMethod.Text)
                    strValueSymbol = strOne(1).Split(CChar(","))
                    Page.TextName = strOne(0)
                    '1 page multi-matrixs
                    For i As Integer = 0 To strValueSymbol.Length - 1
                        Matrixs = New MatrixViewCollection
                        item = New Parameter
                        item.Name = My.Resources.resModuleProperty.TEXT_SYMBOL_LIST
                        item.Value = strValueSymbol(i)
                        Matrixs.Parameters.Add(item)
                        item = New Parameter
                        item.Name = My.Resources.resModuleProperty.TEXT_DIVIDEND
                        ' Each pass overwrites item.Value, so after the loop and the Substring
                        ' that drops the trailing ";" the risk-free-rate entry below ends as "2.5"
                        ' and the trading-day entry as "253".
                        For j As Integer = 0 To strValueSymbol.Length - 1
                            item.Value = ";"
                        Next
                        item.Value = item.Value.Substring(0, item.Value.Length - 1)
                        Matrixs.Parameters.Add(item)
                        item = New Parameter
                        item.Name = My.Resources.resModuleProperty.TEXT_RISK_FREE_RATE
                        For j As Integer = 0 To strValueSymbol.Length - 1
                            item.Value = 2.5 & ";"
                        Next
                        item.Value = item.Value.Substring(0, item.Value.Length - 1)
                        Matrixs.Parameters.Add(item)
                        item = New Parameter
                        item.Name = My.Resources.resModuleProperty.TEXT_TRADING_DAY
                        For j As Integer = 0 To strValueSymbol.Length - 1
                            item.Value = 253 & ";"
                        Next
                        item.Value = item.Value.Substring(0, item.Value.Length - 1)
                        Matrixs.Parameters.Add(item)
                        Page.Matrixs.Add(Matrixs)
                        ' The controller width is set to 60 for the multi-matrix layout and to 40
                        ' for the single-matrix layout below.
                        Controller.Width = 60
                    Next
                Else
                    Matrixs = New MatrixViewCollection
                    Dim MatrixStr As String()

                    ' Single-symbol layout: one matrix whose symbol-list value is the whole text
                    ' after the separator.
                    MatrixStr = Split(Controller.InitialValue, "&166;", -1, CompareMethod.Text)
                    strValueSymbol = MatrixStr(1).Split(CChar(","))
                    Page.TextName = MatrixStr(0)
                    item = New Parameter
                    item.Name = My.Resources.resModuleProperty.TEXT_SYMBOL_LIST
                    item.Value = MatrixStr(1)
                    Matrixs.Parameters.Add(item)

                    item = New Parameter
                    item.Name = My.Resources.resModuleProperty.TEXT_DIVIDEND
                    For j As Integer = 0 To strValueSymbol.Length - 1
                        item.Value = ";"
                    Next
                    item.Value = item.Value.Substring(0, item.Value.Length - 1)
                    Matrixs.Parameters.Add(item)
                    item = New Parameter
                    item.Name = My.Resources.resModuleProperty.TEXT_RISK_FREE_RATE
                    For j As Integer = 0 To strValueSymbol.Length - 1
                        item.Value = 2.5 & ";"
                    Next
                    item.Value = item.Value.Substring(0, item.Value.Length - 1)
                    Matrixs.Parameters.Add(item)
                    item = New Parameter
                    item.Name = My.Resources.resModuleProperty.TEXT_TRADING_DAY
                    For j As Integer = 0 To strValueSymbol.Length - 1
                        item.Value = 253 & ";"
                    Next
                    item.Value = item.Value.Substring(0, item.Value.Length - 1)
                    Matrixs.Parameters.Add(item)
                    Controller.Width = 40
                    Page.Matrixs.Add(Matrixs)
                End If

                ' The new page is added to the controller first, so the name lookup below can find
                ' it and the current-page parameter points at it.
                Controller.Pages.Add(Page)

                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, "1")
                curPageIndex = Controller.GetIndexOFPageCollectionByName(Page.Name)
                curPageName = "1"

                ' The grid is sized by the symbol count, matching the number of matrices built in
                ' the multi-symbol branch.
                wcWarrant1.InnitialPages(Controller.Pages.Count, strValueSymbol.Length)
                wcWarrant1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), _
                                       Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_TRADING_DAY), _
                                       Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_DIVIDEND), _
                                       Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_RISK_FREE_RATE), curPageIndex)

            Else
                ' A built-in template whose parent name starts with "@" uses the resource defaults
                ' directly. Any other template asks for the size through SetMatrixCollection,
                ' which sets SetPages, SetColumns and _DialogCancelled.
                If Mid(Controller.ParentTemplate, 1, 1) = "@" And Controller.Builtin = True Then
                    wcWarrant1.InnitialPages(DefaultP, DefaultC)
                    Controller.InitialPage(DefaultP, DefaultC, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, My.Resources.resModuleProperty.TEXT_DIVIDEND, My.Resources.resModuleProperty.TEXT_RISK_FREE_RATE, My.Resources.resModuleProperty.TEXT_TRADING_DAY)
                Else
                    SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_WARRANT, "Warrant", 0, 0, 0, DefaultC, MinC, MaxC, DefaultP, MinP, MaxP, False)
                    ' On cancel, neither the grid nor the controller gets pages; the grid load at
                    ' the end is skipped as well.
                    If _DialogCancelled = False Then
                        wcWarrant1.InnitialPages(SetPages, SetColumns)
                        Controller.InitialPage(SetPages, SetColumns, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, My.Resources.resModuleProperty.TEXT_DIVIDEND, My.Resources.resModuleProperty.TEXT_RISK_FREE_RATE, My.Resources.resModuleProperty.TEXT_TRADING_DAY)
                    End If
                End If
                ' A new template always starts on the first page. The name "1" and the index 0 are
                ' set together so the button and the grid agree.
                curPageName = "1"
                curPageIndex = "0"
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, "1")
            End If


            ' CreatePageButton takes one-based positions, so the loop runs from 1 to the page
            ' count.
            If Controller.Pages.Count > 0 Then

                For i As Integer = 1 To Controller.Pages.Count
                    CreatePageButton(i) 'Create tab sheet for each page

                Next
            End If

            If _DialogCancelled = False Then
                wcWarrant1.LoadControl()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Builds one matrix for the single symbol Name with the same four parameters as LoadTemplate
    ''' and appends it to Page. The Matrix and item arguments are replaced, so the caller's values
    ''' for them are ignored.
    ''' </summary>
    Private Sub OpenWithAddPage(ByVal Page As PageViewCollection, ByVal Matrix As MatrixViewCollection, ByVal item As Parameter, ByVal Name As String, ByVal strValueSymbol As String())
        Try


            Matrix = New MatrixViewCollection
            item = New Parameter
            item.Name = My.Resources.resModuleProperty.TEXT_SYMBOL_LIST
            item.Value = Name
            Matrix.Parameters.Add(item)
            item = New Parameter
            item.Name = My.Resources.resModuleProperty.TEXT_DIVIDEND
            For j As Integer = 0 To strValueSymbol.Length - 1
                item.Value = ";"
            Next
            item.Value = item.Value.Substring(0, item.Value.Length - 1)
            Matrix.Parameters.Add(item)
            item = New Parameter
            item.Name = My.Resources.resModuleProperty.TEXT_RISK_FREE_RATE
            For j As Integer = 0 To strValueSymbol.Length - 1
                item.Value = 2.5 & ";"
            Next
            item.Value = item.Value.Substring(0, item.Value.Length - 1)
            Matrix.Parameters.Add(item)
            item = New Parameter
            item.Name = My.Resources.resModuleProperty.TEXT_TRADING_DAY
            For j As Integer = 0 To strValueSymbol.Length - 1
                item.Value = 253 & ";"
            Next
            item.Value = item.Value.Substring(0, item.Value.Length - 1)
            Matrix.Parameters.Add(item)
            Page.Matrixs.Add(Matrix)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
                 System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Adds a button for the page at the one-based IndexPage, followed by a separator. Each button
    ''' is therefore followed by its separator, and the add and remove handlers depend on that
    ''' layout.
    ''' </summary>
    Private Sub CreatePageButton(ByVal IndexPage As Integer)
        Dim Button As New ToolStripButton
        Dim separator As New ToolStripSeparator
        Button.DisplayStyle = ToolStripItemDisplayStyle.Text

        ' Positions past the end are clamped to the last page, so a value larger than the page
        ' count still makes a button for an existing page.
        If IndexPage > Controller.Pages.Count Then IndexPage = Controller.Pages.Count
        Button.Name = Controller.Pages(IndexPage - 1).Name
        Button.Size = New System.Drawing.Size(34, 22)
        ' A page with no caption uses its name, and the caption is written back so later renames
        ' start from that text.
        If Controller.Pages(IndexPage - 1).TextName = "" Then
            Button.Text = Button.Name
            Controller.Pages(IndexPage - 1).TextName = Button.Name
        Else
            Button.Text = Controller.Pages(IndexPage - 1).TextName
        End If
        Button.ToolTipText = "Double click for rename page"
        Button.CheckOnClick = True
        ' The button for the current page starts checked, and Tag=1 marks that page's data as
        ' already loaded. That stops ClickButton from loading it a second time.
        If IndexPage = Controller.GetIndexOFPageCollectionByName(curPageName) + 1 Then
            Button.Checked = True
            Button.Tag = 1
            curPageName = Button.Name
            TextBoxName.Name = "txtName"
            TextBoxName.Size = New System.Drawing.Size(40, 20)
            ' Removing before adding keeps exactly one KeyDown handler on the shared text box,
            ' however many times a current-page button is created.
            RemoveHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
            AddHandler TextBoxName.KeyDown, AddressOf TxtKeyDown
        End If
        Button.DoubleClickEnabled = True
        Button.Enabled = True

        AddHandler Button.DoubleClick, AddressOf DoubleClickButton
        AddHandler Button.Click, AddressOf ClickButton
        ToolStripWarrant.Items.Add(Button)
        ToolStripWarrant.Items.Add(separator)
    End Sub
    ''' <summary>
    ''' Switches the displayed page. While the grid's FlagGetWs is False the click is undone,
    ''' restoring the check state from curPageName. Otherwise it commits any pending rename, checks
    ''' only the clicked button and stores the new page. It then either loads the page's symbols on
    ''' first visit or just moves the grid to the page.
    ''' </summary>
    Private Sub ClickButton(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim btnClicked As ToolStripButton = CType(sender, ToolStripButton)


            If wcWarrant1.FlagGetWs = False Then
                If btnClicked.Name <> curPageName Then
                    btnClicked.Checked = False
                Else
                    btnClicked.Checked = True
                End If
                TextBoxName.Focus()
                Exit Sub
            End If

            'Check Txt require rename
            For Each itemM As ToolStripItem In Me.ToolStripWarrant.Items
                If itemM.GetType Is GetType(ToolStripButton) Then


                    ' A hidden button means the rename box stands in its place, so the rename is
                    ' committed with a simulated Enter before switching.
                    If itemM.Visible = False Then
                        TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
                        CType(itemM, ToolStripButton).Checked = False 'Hidden textbox
                        Exit For
                    End If
                End If
            Next

            ' curPageName changes here, but curPageIndex still holds the old page so the
            ' comparison below can detect a real change.
            curPageName = CType(sender, ToolStripButton).Name

            For Each item As ToolStripItem In Me.ToolStripWarrant.Items
                If item.GetType Is GetType(ToolStripButton) Then
                    If item.Name = curPageName Then
                        CType(item, ToolStripButton).Checked = True
                    Else
                        CType(item, ToolStripButton).Checked = False
                    End If
                End If
            Next
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            ' Clicking the page already shown stops after updating the check marks.
            If curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName) Then
                Exit Sub
            End If
            curPageIndex = Controller.GetIndexOFPageCollectionByName(curPageName)
            If curPageIndex = -1 Then Exit Sub
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            ' An unset Tag marks a page not yet visited. Its symbols are loaded once, and only if
            ' any characters remain after removing the ";" separators; later visits only switch
            ' the page index.
            If btnClicked.Tag = Nothing Then
                btnClicked.Tag = 1
                Dim stringtemp As String = Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)


                If stringtemp.Replace(";", "") <> "" Then
                    wcWarrant1.ClearAllGridList()
                    wcWarrant1.LoadSymbolList(Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST), _
                                              Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_TRADING_DAY), _
                                              Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_DIVIDEND), _
                                              Controller.Pages(curPageIndex).GetParamList(My.Resources.resModuleProperty.TEXT_RISK_FREE_RATE), curPageIndex)
                    Exit Sub
                End If

            End If
            ' Reached for pages already loaded or pages with no symbols; the grid shows the page
            ' by its index.
            wcWarrant1.SetPageIndex(curPageIndex)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
           System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Enter commits the rename. The button held in TextBoxName.Tag is shown again with the new
    ''' caption, and the caption is stored in the controller page. Then the text box is removed and
    ''' the template is saved. A blank entry keeps the page's existing caption.
    ''' </summary>
    Private Sub TxtKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Try
            If e.KeyCode = Keys.Enter Then

                TextBoxName.Tag.Visible = True
                If TextBoxName.Text = "" Then TextBoxName.Text = Controller.Pages(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName
                TextBoxName.Tag.Text = TextBoxName.Text
                TextBoxName.Tag.Checked = True
                Controller.Pages.Item(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).TextName = TextBoxName.Text
                curPageName = Controller.Pages.Item(Controller.GetIndexOFPageCollectionByName(TextBoxName.Tag.Name)).Name
                TextBoxName.Text = ""
                ' The box is cleared before it is removed, so the next rename starts from the text
                ' DoubleClickButton copies in.
                RemoveRenameBox(ToolStripWarrant, TextBoxName)

                ' The template is saved before the current-page parameter is written again from
                ' the renamed page's name.
                MyBase.UpdateTemplate()
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Starts a rename of the current page's button. The button is stored in the text box's Tag and
    ''' hidden, and the text box is inserted at its position with the button's caption and focus.
    ''' Nothing happens while FlagGetWs is False.
    ''' </summary>
    Private Sub DoubleClickButton(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If wcWarrant1.FlagGetWs = False Then Exit Sub
            For Each item As ToolStripItem In Me.ToolStripWarrant.Items
                If item.Name = curPageName Then
                    TextBoxName.Tag = ToolStripWarrant.Items(ToolStripWarrant.Items.IndexOf(item))
                    TextBoxName.Text = ToolStripWarrant.Items(ToolStripWarrant.Items.IndexOf(item)).Text
                    ToolStripWarrant.Items(ToolStripWarrant.Items.IndexOf(item)).Visible = False
                    ' IndexOf is evaluated after the button is hidden but before the insert, so
                    ' the text box takes the button's position.
                    ToolStripWarrant.Items.Insert(ToolStripWarrant.Items.IndexOf(item), TextBoxName)
                    TextBoxName.Focus()
                    Exit For
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
         System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcWarrant1_Activated() Handles wcWarrant1.Activated
        Active()
    End Sub

    Private Sub wcWarrant1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcWarrant1.DoubleClickColumn
        ' A graph opens only for a non-blank symbol, on row 4 and in a column past 1.
        If Symbol <> "" AndAlso Row = 4 AndAlso Col > 1 Then
            mdiPortal.OpenGraph(Symbol)
        End If
    End Sub
    Private Sub wcWarrant1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcWarrant1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub
    Private Sub wcWarrant1_ItemChanged(ByVal Page As Integer, ByVal Col As Single, ByVal Name As String, ByVal Value As String) Handles wcWarrant1.ItemChanged

        ' Writes each cell edit back into the controller's matrix parameters, so the change is
        ' stored in the template.
        Controller.SetPageMatrixParameter(Page, Col, Name, Value)
    End Sub
    Private Sub wcWarrant1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcWarrant1.LoadComplete

        LoadComplete(Symbol, TypeSymbol)
    End Sub
    Private Sub wcWarrant1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcWarrant1.MouseLeaveColumn
        Try

            If Not (Me.wcWarrant1 Is Nothing) Then

                mdiPortal.MouseLeaveColumn(bTooltimActive)

            End If
        Catch ex As Exception
            AddErrorToLog("Sub wcWarrant1_MouseLeaveColumn " & ex.Message)
        End Try
    End Sub
    Private Sub wcWarrant1_MouseOverColumn(ByVal strColumn As String) Handles wcWarrant1.MouseOverColumn
        Try

            If Not (Me.wcWarrant1 Is Nothing) Then

                mdiPortal.MouseOverColumn(Me.wcWarrant1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog("Sub wcWarrant1_MouseOverColumn " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The grid's OpenWith event is routed to the base implementation through this override.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcWarrant1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub
    Private Sub wcWarrant1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcWarrant1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)

    End Sub
    Private Sub wcWarrant1_StartGetWS(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcWarrant1.StartGetWS
        StartGetWs(Symbol, TypeSymbol)

    End Sub
    ''' <summary>
    ''' Adds a page when the count is below MaxP. It commits any open rename first, then adds the
    ''' page to the controller and the grid and creates its button. The template is saved, and after
    ''' that the new page's caption is set to "New Page".
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        Try
            If Me.TextBoxName.Visible = True Then TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
            If Controller.Pages.Count < MaxP Then
            Else
                Exit Sub
            End If
            ' The controller gets the page first, so CreatePageButton can read the new page's name
            ' from the last entry.
            Controller.AddPage(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, My.Resources.resModuleProperty.TEXT_DIVIDEND, My.Resources.resModuleProperty.TEXT_RISK_FREE_RATE, My.Resources.resModuleProperty.TEXT_TRADING_DAY)
            wcWarrant1.AddPage()
            ' The new page's name is passed as the position. CreatePageButton clamps it to the
            ' page count.
            CreatePageButton(Controller.Pages(Controller.Pages.Count - 1).Name)
            UpdateTemplate()


            ' Count - 2 is the new button, because CreatePageButton appended the button and then
            ' its separator.
            Controller.Pages(Controller.Pages.Count - 1).TextName = "New Page"
            ToolStripWarrant.Items(ToolStripWarrant.Items.Count - 2).Text = "New Page"

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
               System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Removes the current page after a Yes/No confirmation. The toolbar needs more than one page
    ''' and FlagGetWs must be True. The button and its separator are removed, and the next button
    ''' becomes current. The grid and the current-page parameter are then updated, and the template
    ''' is saved.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        Try
            If Controller.Pages.Count <= 1 OrElse wcWarrant1.FlagGetWs = False Then Exit Sub
            If Me.TextBoxName.Visible = True Then TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
            If MsgBox("Do you want to remove page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "'?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Confirm") = MsgBoxResult.Yes Then

                ' Both removals happen before the toolbar is searched. curPageIndex still points
                ' at the removed page when it is passed to the grid.
                Controller.RemovePageByName(curPageName)
                wcWarrant1.RemovePage(curPageIndex)
                For Each item As ToolStripItem In ToolStripWarrant.Items    'Remove Button

                    If item.Name = curPageName Then
                        Dim index As Integer = ToolStripWarrant.Items.IndexOf(item)
                        ' The separator at index + 1 goes first, so index still points at the
                        ' button when it is removed next.
                        ToolStripWarrant.Items.RemoveAt(index + 1)
                        ToolStripWarrant.Items.RemoveAt(index)
                        Try
                            If ToolStripWarrant.Items.Count > 0 Then
                                ' The item that slid into the removed position becomes current. If
                                ' it is missing or not a ToolStripButton, the cast throws and the
                                ' handler falls back to item 2 with page index 0.
                                CType(ToolStripWarrant.Items.Item(index), ToolStripButton).Checked = True
                                Dim PageIndex As Integer = Controller.GetIndexOFPageCollectionByName(CType(ToolStripWarrant.Items.Item(index), ToolStripButton).Name)
                                wcWarrant1.SetPageIndex(PageIndex)
                                curPageIndex = PageIndex
                                CType(ToolStripWarrant.Items.Item(index), ToolStripButton).Tag = 1
                                curPageName = ToolStripWarrant.Items.Item(index).Name
                            End If
                        Catch ex As Exception
                            If ToolStripWarrant.Items.Count > 0 Then
                                CType(ToolStripWarrant.Items.Item(2), ToolStripButton).Checked = True
                                ToolStripWarrant.Items.Item(2).Tag = 1
                                wcWarrant1.SetPageIndex(0)
                                curPageIndex = 0
                                curPageName = ToolStripWarrant.Items.Item(2).Name
                            End If
                        End Try

                        Exit For
                    End If

                Next
                ' The grid is told the final page index, whichever branch chose it.
                wcWarrant1.SetNewPageIndex(curPageIndex)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CURRENT_PAGE, curPageName)
                UpdateTemplate()
            End If


        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
               System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Clears the current page's symbols after a confirmation. It commits any open rename first and
    ''' does nothing while FlagGetWs is False.
    ''' </summary>
    Private Sub tsbClear_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbClear.Click
        Try
            If Me.TextBoxName.Visible = True Then TxtKeyDown(Me, New KeyEventArgs(Keys.Enter))
            If wcWarrant1.FlagGetWs = False Then Exit Sub
            If MsgBox("Do you want to clear data of page '" & Controller.Pages(Controller.GetIndexOFPageCollectionByName(curPageName)).TextName & "'?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Confirm") = MsgBoxResult.Yes Then
                ' The worker's DoWork hands the clearing back to the UI thread through Invoke, and
                ' the completion handler disposes the worker.
                Dim bgWorker As New System.ComponentModel.BackgroundWorker()
                AddHandler bgWorker.DoWork, AddressOf ClearBgWorker_DoWork
                AddHandler bgWorker.RunWorkerCompleted, AddressOf ClearBgWorker_Complate
                bgWorker.RunWorkerAsync()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
          System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub ClearBgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' Invoke runs ClearDataInPage on the form's thread and blocks this worker thread until
            ' it returns.
            Me.Invoke(New ClearBgWorkerCallBack(AddressOf ClearDataInPage))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
         System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub ClearBgWorker_Complate(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try

            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & _
             System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread through ClearBgWorkerCallBack and clears only when the grid exists.
    ''' </summary>
    Private Sub ClearDataInPage()
        If Not wcWarrant1 Is Nothing Then wcWarrant1.ClearListOfSymbol()
    End Sub
    ''' <summary>
    ''' Matches ClearDataInPage's signature, so it can be passed to Me.Invoke.
    ''' </summary>
    Delegate Sub ClearBgWorkerCallBack()
    ''' <summary>
    ''' A click on either toolbar activates this module, the same as activating the grid.
    ''' </summary>
    Private Sub ToolStripWarrant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripOption.Click, ToolStripWarrant.Click
        Active()
    End Sub

End Class
