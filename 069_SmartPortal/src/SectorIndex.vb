' Hosts a sector index grid inside a portal module: NewControl builds the grid, copies connection
' settings into it and registers it with the base module. Assigning Controller triggers
' LoadTemplate when authorized, so NewControl must run first, because every step of LoadTemplate
' dereferences the grid. LoadTemplate picks the row count and symbol list from saved pages, a
' built-in template, an initial value or a row dialog. It then saves the choice, feeds sector
' names and permission parameters to the grid, and loads it. Grid events are passed on to
' base-class methods, to the main portal form, or into the controller's page matrix so user edits
' persist.
Imports prjSectorIndex
Imports TorneRel.Libraries.Serialization
Public Class SectorIndex
    ''' <summary>
    ''' Created on the first completed load and reused afterwards, so the remark is added to
    ''' ListButtons only once and later loads just rewrite its text.
    ''' </summary>
    Private ToolButton As ButtonItem
    ''' <summary>
    ''' Member names are compared with upper-cased permission parameter names through ToString, so
    ''' any new member must be spelled in upper case to ever match.
    ''' </summary>
    Enum ParameterString
        TEXT_DISPLAY_VOLUME
    End Enum

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The grid is fully configured before AddControl, and AddSetColorControls runs last because it
    ''' reads the grid's ComboBox. Any exception is logged and swallowed, leaving the grid partly
    ''' configured.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            Me.InitializeComponent()
            With Me
                .wcSectorIndex1 = New prjSectorIndex.wcSectorIndex()
                .wcSectorIndex1.Name = "wcSectorIndex1"
                ' Identity, proxy, HTTP/SOAP, keep-alive, timeout and URL settings all come from
                ' MainConfig and are fixed at creation; a later change to MainConfig is not copied
                ' here.
                .wcSectorIndex1.KeyAuth = MainConfig.UserID
                .wcSectorIndex1.SetIProxy = MainConfig.Myproxy
                .wcSectorIndex1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcSectorIndex1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcSectorIndex1.SetMySoapVersion = MainConfig.SoapVersion

                .wcSectorIndex1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcSectorIndex1.Url = MainConfig.WebService
                .wcSectorIndex1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSector
                .wcSectorIndex1.ContextMenuStrip = Me.ContextMenuStrip1
                .AddControl(wcSectorIndex1)
                ' RefControl points the base module at the same grid instance that was just added.
                RefControl = .wcSectorIndex1
                .wcSectorIndex1.Dock = DockStyle.Fill
                MyBase.AddContextMenu()
                UseQueue(1, False)
                AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs after every LoadComplete so the remark reflects the grid's current MaxDate; an empty
    ''' MaxDate shows "[ - ]" instead. Nothing is shown when not authorized.
    ''' </summary>
    Private Sub SetShowDescriptionText()
        Try

            If Authorize Then
                If ToolButton Is Nothing Then
                    ToolButton = New ButtonItem()
                    With ToolButton
                        If wcSectorIndex1.MaxDate <> "" Then
                            .Text = "* Remark : End Of Day [ " & wcSectorIndex1.MaxDate & " ]"
                        Else
                            .Text = "* Remark : End Of Day [ - ]"
                        End If

                        .isCheckbox = True
                        .isTitleText = True
                        .BackColor = Nothing
                        .BorderColor = Nothing
                        .FontOfText = New Font("Arial", 8)
                        .ForeColor = MainColor.FontRemark

                    End With
                    Me.ListButtons.Add(ToolButton)
                Else
                    If wcSectorIndex1.MaxDate <> "" Then
                        ToolButton.Text = "* Remark : End Of Day [ " & wcSectorIndex1.MaxDate & " ]"
                    Else
                        ToolButton.Text = "* Remark : End Of Day [ - ]"
                    End If
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Replaces ControlComboBoxs with a new list holding only the grid's combo box; when not
    ''' authorized the existing list is left untouched.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                Me.ControlComboBoxs = New List(Of ComboBox)
                Me.ControlComboBoxs.Add(wcSectorIndex1.ComboBox)

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Items are cleared before the range is added, so repeated background refreshes replace the
    ''' symbol list rather than append duplicates.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcSectorIndex1 IsNot Nothing Then
                wcSectorIndex1.ComboBox.Items.Clear()
                wcSectorIndex1.ComboBox.Items.AddRange(arrSymbolListSector.ToArray)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Setting the controller is what loads the template, so the order of the two lines matters:
    ''' LoadTemplate reads MyBase.Controller and must see the new value.
    ''' </summary>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Colors are parsed from HTML color strings held by the controller. FontSize goes through
    ''' CInt, so a fractional size is rounded.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        If wcSectorIndex1 Is Nothing Then Exit Sub
        wcSectorIndex1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
        wcSectorIndex1.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
        wcSectorIndex1.FontSize = CInt(Controller.FontSize)
        wcSectorIndex1.FontName = Controller.FontName

        FormLink = Controller.Link1
        FormLink2 = Controller.Link2
        FormLink3 = Controller.Link3
        FormLink4 = Controller.Link4

        ' Menu items are matched by their visible text against the resource strings, so changing
        ' either text stops the match. Image 3 marks a link that is switched on.
        For Each item As ToolStripItem In Me.LinkToolStripMenuItem.DropDownItems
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

    End Sub
    ''' <summary>
    ''' Fills the grid's name-to-id map from dicSector as strings. Names already present are
    ''' skipped, so repeated loads never throw on a duplicate key and the first id seen for a name
    ''' is kept.
    ''' </summary>
    Private Sub InitialSectors()
        Try

            If dicSector IsNot Nothing AndAlso dicSector.Count > 0 Then
                For Each sect As clsSector In dicSector.Values
                    If Not wcSectorIndex1.dictSectors.ContainsKey(sect.Name) Then
                        wcSectorIndex1.dictSectors.Add(sect.Name, CStr(sect.Id))
                    End If
                Next
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only the permission entry for this module's FeatureTypeId is read. A missing entry leaves
    ''' DisplayVolume unchanged.
    ''' </summary>
    Private Sub InitialParameter()
        Try
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                Dim permiss As clsPermission = dictPermission(Controller.FeatureTypeId)

                If permiss IsNot Nothing Then
                    For Each param As clsParameters In permiss.ParamList
                        If param IsNot Nothing AndAlso param.Name <> "" Then
                            Select Case param.Name.ToUpper
                                Case ParameterString.TEXT_DISPLAY_VOLUME.ToString
                                    ' The comparison is exact and case-sensitive, so "y" or any
                                    ' other value turns volume display off.
                                    If param.Value = "Y" Then
                                        wcSectorIndex1.DisplayVolume = True
                                    Else
                                        wcSectorIndex1.DisplayVolume = False
                                    End If


                            End Select
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Exactly one of four branches sets the rows: saved pages, a built-in template, an initial
    ''' value, or a row dialog. The shared block at the end then runs unless the dialog was
    ''' cancelled.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try

            Dim DefaultRows = My.Resources.resStrRowsColumn.TEXT_SECTOR_INDEX_DEFAULT_ROW
            Dim MinRows = My.Resources.resStrRowsColumn.TEXT_SECTOR_INDEX_MIN_ROW
            Dim MaxRows As String
            ' For example, 30 symbols give MaxRows "30", used both as the dialog's upper limit and
            ' in its title; with no symbols the resource maximum is used.
            If arrSymbolListSector.Count <> 0 Then
                MaxRows = CStr(arrSymbolListSector.Count)
            Else
                MaxRows = My.Resources.resStrRowsColumn.TEXT_SECTOR_INDEX_MAX_ROW
            End If


            Dim Row As String = ""
            Dim Display As String
            Display = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SECTOR, Nothing)
            ' Row is the matrix count of the first saved page; empty or non-numeric values become
            ' "0", so a module with no saved pages falls through to the other branches.
            If Controller IsNot Nothing AndAlso Controller.Pages.Count >= 1 Then
                Row = CStr(Controller.Pages(0).Matrixs.Count)
            End If
            If Row = "" OrElse Not IsNumeric(Row) Then
                Row = "0"
            End If
            ' An unset sector parameter is treated as "False", meaning the custom symbol list
            ' rather than all sectors.
            If Display = "" Then
                Display = "False"
            End If
            If Row <> 0 Then
                wcSectorIndex1.SetRow = Row
                wcSectorIndex1.DisplayAllSectors = Display
                wcSectorIndex1.SymbolList(-1) = Controller.Pages(0).GetParamList(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
            ElseIf Strings.Mid(Controller.ParentTemplate, 1, 1) = "@" AndAlso Controller.Builtin Then

                wcSectorIndex1.SetRow = DefaultRows
                wcSectorIndex1.DisplayAllSectors = Display
                Controller.InitialPage(1, DefaultRows, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)

            ElseIf Controller.InitialValue <> "" Then
                ' The row count equals the number of ";"-separated entries: "A;B;C" gives 3 rows,
                ' and SaveInitial stores them in rows 0, 1 and 2 of page 0.
                Dim arrSymbol() As String = Controller.InitialValue.Split(";")
                Controller.InitialPage(1, arrSymbol.Length, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                wcSectorIndex1.SetRow = arrSymbol.Length
                wcSectorIndex1.SymbolList(-1) = Controller.InitialValue
                If Controller.InitialValue <> "" Then
                    wcSectorIndex1.DisplayAllSectors = Display
                    SaveInitial(Split(Controller.InitialValue, ";"))
                End If
            Else
                ' The dialog sets SetRows and _DialogCancelled. On cancel nothing is applied here,
                ' and the block below is also skipped, so the grid is never loaded.
                SetMatrixCollection(String.Format(My.Resources.resStrRowsColumn.TEXT_SECTOR_INDEX, MaxRows), "SectorIndex", DefaultRows, MinRows, MaxRows, 0, 0, 0, 0, 0, 0, True)
                If Not _DialogCancelled Then
                    wcSectorIndex1.SetRow = SetRows
                    wcSectorIndex1.SymbolList(-1) = Controller.InitialValue
                    Controller.InitialPage(1, SetRows, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST)
                    If Controller.InitialValue <> "" Then
                        ' Unlike the other branches, this forces all-sectors mode whenever an
                        ' initial value exists instead of using the saved Display setting.
                        wcSectorIndex1.DisplayAllSectors = True
                        SaveInitial(Split(Controller.InitialValue, ";"))
                    End If
                End If
            End If
            ' The display mode is saved back as a string so the first branch can restore it next
            ' time. Drag-and-drop is accepted only when the grid is not showing all sectors.
            If Not _DialogCancelled Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SECTOR, CStr(wcSectorIndex1.DisplayAllSectors))
                If wcSectorIndex1.DisplayAllSectors Then
                    Me.AllowDrop = False
                Else
                    Me.AllowDrop = True
                End If
                ' Sector names and permission parameters must be in place before LoadControl so
                ' the first load uses them.
                InitialSectors()
                InitialParameter()
                wcSectorIndex1.LoadControl()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Pushes the global autocomplete option into the grid; nothing happens before NewControl has
    ''' created it.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
        If wcSectorIndex1 IsNot Nothing Then
            wcSectorIndex1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    ''' <summary>
    ''' The grid's loading start and end events drive the base module's loading indicator.
    ''' </summary>
    Private Sub wcSectorIndex1_EnableLoading() Handles wcSectorIndex1.EnableLoading
        SetShowLoading()
    End Sub

    Private Sub wcSectorIndex1_Disableloading() Handles wcSectorIndex1.DisableLoading
        SetHideLoading()
    End Sub

    Public Overrides Sub UpdateFlash()
        If wcSectorIndex1 IsNot Nothing Then
            wcSectorIndex1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub
    ''' <summary>
    ''' Each entry is written to page 0 at the row matching its position in the array, in the same
    ''' row order the grid was given.
    ''' </summary>
    Private Sub SaveInitial(ByVal arrSector As String())
        Try
            For iNumItem As Byte = 0 To arrSector.Length - 1
                'Save intial to module controller
                Controller.SetPageMatrixParameter(0, iNumItem, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, arrSector(iNumItem))
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The grid's colors are refreshed from MainColor before the base update.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            ' Exit Sub inside Try leaves the whole method, so MyBase.UpdateColor is skipped while
            ' the grid does not exist. After a logged exception it still runs.
            If wcSectorIndex1 Is Nothing Then Exit Sub
            With wcSectorIndex1
                .UpColor = MainColor.Up
                .DownColor = MainColor.Down
                .NoChgColor = MainColor.NoChg
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .FlashColor = MainColor.Flash
                .ValueColor = MainColor.Value
                .SortHeaderColor = MainColor.SortHeaderBg
                .VolumeColor = MainColor.Volume
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    Private Sub wcSectorIndex1_Activated() Handles wcSectorIndex1.Activated

        MyBase.Active()
    End Sub
    ''' <summary>
    ''' The base LoadComplete runs first, then the remark is refreshed because MaxDate may have
    ''' changed with the new data.
    ''' </summary>
    Private Sub wcSectorIndex1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcSectorIndex1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
        Me.SetShowDescriptionText()
    End Sub
    Private Sub wcSectorIndex1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcSectorIndex1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    Private Sub wcSectorIndex1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcSectorIndex1.StartGetWS
        StartGetWs(Symbol, TypeSymbol)
    End Sub
    ''' <summary>
    ''' Persists an edited row so a later LoadTemplate restores it through the saved-pages branch;
    ''' Page is converted with CInt.
    ''' </summary>
    Private Sub wcSectorIndex1_ItemChange(ByVal Page As Single, ByVal Symbol As String, ByVal Row As Byte) Handles wcSectorIndex1.ItemChange
        Controller.SetPageMatrixParameter(CInt(Page), Row, My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
    End Sub
    ''' <summary>
    ''' Col arrives as a string and is compared numerically. Column 1 opens the price form named for
    ''' the sector, column 2 opens a graph, and column 3 sends the symbol to the first enabled link,
    ''' checked in order 1 to 4.
    ''' </summary>
    Private Sub wcSectorIndex1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As String, ByVal Col As String) Handles wcSectorIndex1.DoubleClickColumn
        If Symbol <> "" AndAlso Col = 1 Then
            My.Forms.mdiPortal.OpenPrice(m_SET.GetIndexIndustryFormNameOfSector(Symbol))
        ElseIf Symbol <> "" AndAlso Col = 2 Then
            My.Forms.mdiPortal.OpenGraph(Symbol)
        ElseIf Symbol <> "" AndAlso Col = 3 Then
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
            ' A send is dropped, not queued, if the shared background worker is still busy with an
            ' earlier one.
            If LinkModuleNumber <> -1 AndAlso Not My.Forms.mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                My.Forms.mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim)
            End If
        End If

    End Sub
    Private Sub wcSectorIndex1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcSectorIndex1.Drag
        mdlMain.frmMainAppRef.Drag(Symbol, Color)
    End Sub
    ''' <summary>
    ''' Two menu items are disabled before the base handler prepares the open-with menu for the
    ''' symbol.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcSectorIndex1.OpenWith
        FundamentalToolStripMenuItem.Enabled = False
        VolumeAnalysisToolStripMenuItem.Enabled = False
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    ''' <summary>
    ''' Both tooltip handlers return early when the grid does not exist; otherwise the portal form
    ''' places the column tooltip against the grid's PictureBox.
    ''' </summary>
    Private Sub wcSectorIndex1_MouseOverColumn(ByVal strColumn As String) Handles wcSectorIndex1.MouseOverColumn
        If wcSectorIndex1 Is Nothing Then Exit Sub
        My.Forms.mdiPortal.MouseOverColumn(wcSectorIndex1.PictureBox, strColumn)
    End Sub

    Private Sub wcSectorIndex1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcSectorIndex1.MouseLeaveColumn
        If wcSectorIndex1 Is Nothing Then Exit Sub
        My.Forms.mdiPortal.MouseLeaveColumn(bTooltimActive)
    End Sub
    ''' <summary>
    ''' doAction is set only once the form is shown, after any template load done earlier.
    ''' </summary>
    Private Sub SectorIndex_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If wcSectorIndex1 Is Nothing Then Exit Sub
        wcSectorIndex1.doAction = True
    End Sub
End Class
