' Hosts a stock-information display control inside a portal module window and keeps it in step
' with the application's shared configuration, symbol lists, colours and permissions. NewControl
' creates, configures and docks the control and registers it with the base module. Assigning an
' authorized Controller triggers LoadTemplate, which fills the control's industry and sector
' lookups, picks the symbol to show and tells the control to load. BackGroundProcess refills the
' symbol combo box from shared lists. Events raised by the control are passed on to the base
' module, the main portal window or the Controller, and the chosen symbol is saved through
' Controller parameters and the window title. LoadTemplate and InitialFilter use wcStockInfo1
' without a Nothing check, so NewControl must run first; otherwise the exception is only logged.
Imports nsoftware.IPWorksSSL
Imports TorneRel.Windows.Forms.StockChart
Imports TorneRel.Libraries.Serialization
Imports System.Xml.Serialization
Imports STOCKCHARTXLib
Imports TorneRel.Libraries.WebService.Socket
Imports System.Collections.Generic
Imports prjStockInfo

Public Class StockInfo
  Inherits frmMainModule

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach to whatever instance is assigned
    ''' here; it stays Nothing until NewControl runs, which is why most members check it first.
    ''' </summary>
    Friend WithEvents wcStockInfo1 As prjStockInfo.wcStockInfo = Nothing
    ''' <summary>
    ''' Builds the hosted control, copies the current global settings into it and registers it with
    ''' the base module before any template is loaded.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try

            With Me
                'wcStockInfo1
                .wcStockInfo1 = New prjStockInfo.wcStockInfo
                .wcStockInfo1.Name = "wcStockInfo1"
                ' The connection settings are copied from MainConfig once, at creation; nothing in
                ' this class assigns them again, so later MainConfig changes reach only a newly
                ' created control.
                .wcStockInfo1.KeyAuth = MainConfig.UserID
                .wcStockInfo1.SetIProxy = MainConfig.Myproxy
                .wcStockInfo1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcStockInfo1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcStockInfo1.SetMySoapVersion = MainConfig.SoapVersion
                .wcStockInfo1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcStockInfo1.Url = MainConfig.WebService
                ' The alternate index names and their flags are passed on so the control uses the
                ' same display names that BackGroundProcess and SetTextTitle use here.
                .wcStockInfo1.bIsSupportSETTHSIChangeName = bIsSupportSETTHSIChangeName
                .wcStockInfo1.bIsSupportSET50FF = bIsSupportSET50FF
                .wcStockInfo1.bIsSupportSET100FF = bIsSupportSET100FF
                .wcStockInfo1.strSETTHSIUseName = strSETTHSIUseName
                .wcStockInfo1.strSET50FFUseName = strSET50FFUseName
                .wcStockInfo1.strSET100FFUseName = strSET100FFUseName
                .wcStockInfo1.oListOfSymbolDRx = arrListOfSymbolDRx
                .wcStockInfo1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
                .wcStockInfo1.ContextMenuStrip = ContextMenuStrip1
                .wcStockInfo1.Dock = System.Windows.Forms.DockStyle.Fill
                Me.AddControl(.wcStockInfo1)

                ' RefControl is set after AddControl, so it points at the instance that is already
                ' docked and configured.
                RefControl = .wcStockInfo1

                MyBase.AddContextMenu()

                'Register Queue
                Call UseQueue(1, False)

                'AddColor Control
                Call AddSetColorControls()
            End With
        Catch ex As Exception
            ' Every handler in this class logs the same way: declaring type, method signature,
            ' message and line number. The exception is not rethrown, so a failure part-way leaves
            ' the control only partly configured.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs only for an authorized module. It replaces ControlComboBoxs with a new list holding
    ''' just this control's combo box; when not authorized, the existing list is left untouched.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Me.Authorize Then
                ControlComboBoxs = New List(Of System.Windows.Forms.ComboBox)
                ControlComboBoxs.Add(wcStockInfo1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the combo box list from scratch. Clearing first stops repeated calls from adding
    ''' duplicates. Items go in this order: stock symbols, sectors, industries, MAI industries, then
    ''' market or index names.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If Not Me.wcStockInfo1 Is Nothing Then
                wcStockInfo1.ComboBox.Items.Clear()
                ' Only the exact value "N" keeps the full symbol list; any other value, including
                ' "n" or an empty string, uses the list without DW symbols.
                If MainGeneral.ExcludeDW = "N" Then
                    wcStockInfo1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray())
                Else
                    wcStockInfo1.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray())
                End If
                ' The autocomplete source is assigned separately from Items, so typed suggestions
                ' come from AutoCPCustomSourceStockInfo rather than from the list rebuilt here.
                wcStockInfo1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceStockInfo
                wcStockInfo1.ComboBox.Items.AddRange(arrSymbolListSector.ToArray())
                wcStockInfo1.ComboBox.Items.AddRange(arrSymbolListIndustry.ToArray())
                wcStockInfo1.ComboBox.Items.AddRange(arrSymbolListIndustryMAI.ToArray())
                ' When the market list is not empty it replaces the fixed list below entirely; the
                ' fixed names are used only when it is empty.
                If strListMarket_Symbol.Count > 0 Then
                    For Each market As String In strListMarket_Symbol
                        wcStockInfo1.ComboBox.Items.Add(market)
                    Next
                Else
                    wcStockInfo1.ComboBox.Items.Add("SET")
                    wcStockInfo1.ComboBox.Items.Add("MAI")
                    wcStockInfo1.ComboBox.Items.Add("SET50")
                    wcStockInfo1.ComboBox.Items.Add("SET100")
                    wcStockInfo1.ComboBox.Items.Add("SSET")
                    wcStockInfo1.ComboBox.Items.Add("SETWB")
                    wcStockInfo1.ComboBox.Items.Add("SETCLMV")
                    wcStockInfo1.ComboBox.Items.Add("SETHD")

                    ' Exactly one of the two THSI names is offered, matching the substitution
                    ' LoadTemplate makes for a saved "SETTHSI".
                    If bIsSupportSETTHSIChangeName = False Then
                        wcStockInfo1.ComboBox.Items.Add("SETTHSI")
                    Else
                        wcStockInfo1.ComboBox.Items.Add(strSETTHSIUseName)
                    End If

                    ' The free-float index entries appear only when their support flags are set,
                    ' using whatever names were configured.
                    If bIsSupportSET50FF Then
                        wcStockInfo1.ComboBox.Items.Add(strSET50FFUseName)
                    End If
                    If bIsSupportSET100FF Then
                        wcStockInfo1.ComboBox.Items.Add(strSET100FFUseName)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Returns whether PE/PBV should be calculated in real time. The default is True, and it stays
    ''' True when the permission entry or its parameter list is missing or empty. Only the first
    ''' parameter named SUPPORT_CALCULATE_PE_PBV_REALTIME, compared trimmed and case-insensitively,
    ''' decides. For example, " y " gives True, while "N" or "" gives False.
    ''' </summary>
    Private Function GetFlagDisplayCalculatePE_PBV_Realtime() As Boolean
        Dim bFlag As Boolean = True
        Try
            If dictPermission.ContainsKey(FeatureType.PriceANDFundamental) AndAlso dictPermission(FeatureType.PriceANDFundamental) IsNot Nothing AndAlso dictPermission(FeatureType.PriceANDFundamental).ParamList IsNot Nothing AndAlso dictPermission(FeatureType.PriceANDFundamental).ParamList.Count > 0 Then
                For Each oParam As clsParameters In dictPermission(FeatureType.PriceANDFundamental).ParamList
                    If oParam.Name.Trim.ToUpper = "SUPPORT_CALCULATE_PE_PBV_REALTIME" Then
                        If oParam.Value.Trim.ToUpper = "Y" Then
                            bFlag = True
                        Else
                            bFlag = False
                        End If
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return bFlag
    End Function

    ''' <summary>
    ''' Setting the Controller is what loads content: an authorized module calls LoadTemplate
    ''' straight away, so the Controller must be assigned after NewControl has created the control.
    ''' </summary>
    <XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)
            MyBase.Controller = Value
            If Me.Authorize Then
                Me.LoadTemplate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copies the shared industry and sector tables into the control as name-to-Id-string maps.
    ''' Names already present are skipped, so running LoadTemplate again does not throw on duplicate
    ''' keys, and the first Id seen for a name is kept. For example, Name "AGRI" with Id 12 is
    ''' stored as "AGRI" → "12".
    ''' </summary>
    Private Sub InitialFilter()
        Try
            If dicIndustry IsNot Nothing Then
                For Each oIndus As clsIndustry In dicIndustry.Values
                    If Not wcStockInfo1.dictIndustry.ContainsKey(oIndus.Name) Then
                        wcStockInfo1.dictIndustry.Add(oIndus.Name, CStr(oIndus.Id))
                    End If
                Next
            End If
            If dicIndustryMAI IsNot Nothing Then
                For Each oIndus As clsIndustry In dicIndustryMAI.Values
                    If Not wcStockInfo1.dictIndustryMAI.ContainsKey(oIndus.Name) Then
                        wcStockInfo1.dictIndustryMAI.Add(oIndus.Name, CStr(oIndus.Id))
                    End If
                Next
            End If
            If dicSector IsNot Nothing Then
                For Each oSector As clsSector In dicSector.Values
                    If Not wcStockInfo1.dictSector.ContainsKey(oSector.Name) Then
                        wcStockInfo1.dictSector.Add(oSector.Name, CStr(oSector.Id))
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs InitialFilter outside this Try, so the lookups are filled even if the rest fails.
    ''' InitialFilter logs its own errors.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        InitialFilter()
        Try
            Dim strSymbols As String = ""
            ' The saved symbol parameter wins. Controller.InitialValue is used only when nothing
            ' was saved. For example, saved "" with initial "PTT" loads "PTT", while saved "SET50"
            ' ignores the initial value.
            strSymbols = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            If strSymbols = "" AndAlso Not Controller.InitialValue = "" Then
                strSymbols = Controller.InitialValue
            End If

            ' Only an exact, case-sensitive "SETTHSI" is swapped for the renamed index.
            If bIsSupportSETTHSIChangeName AndAlso strSymbols = "SETTHSI" Then
                strSymbols = strSETTHSIUseName
            End If
            'Check is use real time PE PBV or StaticPE PBV
            wcStockInfo1.bDisplayCalculatePE_PBV_Realtime = GetFlagDisplayCalculatePE_PBV_Realtime()

            ' An empty result leaves the control's current SymbolList as it is rather than
            ' clearing it.
            If Not strSymbols = "" Then
                wcStockInfo1.SymbolList = strSymbols
            End If
            wcStockInfo1.dictIPO = dictIPO
            wcStockInfo1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only forwards to the base handler, keeping the base menu behaviour for this module.
    ''' </summary>
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub
    ''' <summary>
    ''' UpdateDisplayVolume, UpdateFlash and UpdateAutoComplete apply the global option flags
    ''' through ConvertFlagOption and do nothing when called before NewControl.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If Not Me.wcStockInfo1 Is Nothing Then
            wcStockInfo1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub
    Public Overrides Sub UpdateFlash()
        If Not Me.wcStockInfo1 Is Nothing Then
            wcStockInfo1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If

    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If Not Me.wcStockInfo1 Is Nothing Then
            wcStockInfo1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub
    ''' <summary>
    ''' Applies per-window settings held by the Controller. The colours are parsed from HTML colour
    ''' strings. BgColor, GridColor and FlashColor are also set by UpdateColor from MainColor, so
    ''' whichever of the two runs last decides those colours.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcStockInfo1 Is Nothing Then Exit Sub

            UpdateDisplayVolume()

            wcStockInfo1.FlashColor = System.Drawing.ColorTranslator.FromHtml(Controller.FlashColor)
            wcStockInfo1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcStockInfo1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            ' CInt throws on a non-numeric FontSize. The exception is caught below, so the link
            ' flags and menu images that follow are then not updated.
            wcStockInfo1.FontSize = CInt(Controller.FontSize)
            wcStockInfo1.FontName = Controller.FontName
            Me.FormLink = Controller.Link1
            Me.FormLink2 = Controller.Link2
            Me.FormLink3 = Controller.Link3
            Me.FormLink4 = Controller.Link4

            ' Menu items are matched by their display text against the resource strings. The image
            ' at index 3 marks each link that is switched on and is removed from the ones that are
            ' off.
            For Each Item As System.Windows.Forms.ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case Item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink Then
                            Item.Image = ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 Then
                            Item.Image = ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 Then
                            Item.Image = ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 Then
                            Item.Image = ImageList1.Images(3)
                        Else
                            Item.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the global colour scheme onto the control. MyBase.UpdateColor is called outside the
    ''' Try, so the base colours are still applied even if an assignment above fails.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcStockInfo1 Is Nothing Then Exit Sub
            With wcStockInfo1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .NormalColor = MainColor.Normal
                .DownColor = MainColor.Down
                .AvgColor = MainColor.Avg
                .VolumeColor = MainColor.Volume
                .ValueColor = MainColor.Value
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .PrevColor = MainColor.Prev
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .FlashColor = MainColor.Flash
                .FontHeaderColor = MainColor.FontHeader
                .HeaderBgColor = MainColor.HeaderBg
                .SubHeaderBgColor = MainColor.SubHeaderBg
                .RemarkColor = MainColor.FontRemark
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' Makes this window the active module in the base class when the control reports activation.
    ''' </summary>
    Private Sub wcStockInfo1_Activated() Handles wcStockInfo1.Activated
        MyBase.Active()
    End Sub

    Private Sub wcStockInfo1_Disableloading() Handles wcStockInfo1.Disableloading
        If Not wcStockInfo1 Is Nothing Then
            SetHideLoading()
        End If
    End Sub

    ''' <summary>
    ''' Only the cell at Row 2, Col 2 and the cell at Row 3, Col 2 react. The first opens a graph
    ''' for the symbol. The second sends the symbol to the first link switched on, checked in order
    ''' 1 to 4; for example, with links 2 and 3 both on, LinkModuleNumber becomes 2.
    ''' </summary>
    Private Sub wcStockInfo1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Byte, ByVal Col As Byte) Handles wcStockInfo1.DoubleClickColumn
        If Symbol <> "" Then

            If Col = 2 AndAlso Row = 2 Then
                mdiPortal.OpenGraph(Symbol)
            ElseIf Col = 2 AndAlso Row = 3 Then
                If Me.FormLink Then
                    LinkModuleNumber = 1
                ElseIf Me.FormLink2 Then
                    LinkModuleNumber = 2
                ElseIf Me.FormLink3 Then
                    LinkModuleNumber = 3
                ElseIf Me.FormLink4 Then
                    LinkModuleNumber = 4
                Else
                    LinkModuleNumber = -1
                End If
                ' If no link is active, LinkModuleNumber is -1 and nothing is sent.
                If LinkModuleNumber <> -1 Then
                    ' When the shared worker is still busy, the click is dropped rather than
                    ' queued. The message is "SET;" followed by the trimmed symbol.
                    If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passes drag start, with the symbol and its colour, to the main form, which handles dropping
    ''' it onto other windows.
    ''' </summary>
    Private Sub wcStockInfo1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcStockInfo1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' EnableLoading and Disableloading show and hide the base loading indicator, and only while
    ''' the control exists.
    ''' </summary>
    Private Sub wcStockInfo1_EnableLoading() Handles wcStockInfo1.EnableLoading
        If Not wcStockInfo1 Is Nothing Then
            SetShowLoading()
        End If
    End Sub

    ''' <summary>
    ''' The symbol is saved as a parameter before the Try, so it is kept even if updating the title
    ''' fails. An empty symbol also clears FullName. Any exception in the title update is ignored
    ''' without logging.
    ''' </summary>
    Private Sub wcStockInfo1_ItemChange(ByVal Symbol As String) Handles wcStockInfo1.ItemChange
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Try

            If Symbol = "" Then
                Controller.FullName = ""
            End If
            SetTextTitle(Symbol)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Base LoadComplete runs first, then the title is refreshed for the loaded symbol.
    ''' </summary>
    Private Sub wcStockInfo1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcStockInfo1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
        Try
            SetTextTitle(Symbol)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))

        End Try
    End Sub
    ''' <summary>
    ''' Sets the window title only for market and index names, sectors and industries. An ordinary
    ''' stock symbol leaves FullName and Caption unchanged, yet Controller.Save still runs.
    ''' Exceptions are ignored without logging.
    ''' </summary>
    Private Sub SetTextTitle(ByVal Symbol As String)
        Try
            If Not Symbol = "" Then
                ' Only "SSET" is compared case-insensitively. Every other name must match exactly,
                ' so "set50" is not treated as an index here.
                If Symbol.ToUpper = "SSET" OrElse Symbol = "SETHD" OrElse Symbol = "SET" OrElse Symbol = "SET50" OrElse Symbol = "SET100" OrElse Symbol = "SETCLMV" OrElse Symbol = "SETTHSI" OrElse Symbol = "SETWB" OrElse Symbol = "MAI" OrElse Symbol = strSETTHSIUseName OrElse Symbol = strSET50FFUseName OrElse Symbol = strSET100FFUseName OrElse dicIndustry.ContainsKey(Symbol) OrElse (dicIndustryMAI IsNot Nothing AndAlso dicIndustryMAI.ContainsKey(Symbol)) OrElse dicSector.ContainsKey(Symbol) Then
                    ' Sector is checked before industry. Sectors use Title while both industry
                    ' tables use TitleEng. An index name such as "SET50" becomes its own FullName.
                    If dicSector.ContainsKey(Symbol) Then
                        Controller.FullName = dicSector(Symbol).Title
                    ElseIf dicIndustry.ContainsKey(Symbol) Then
                        Controller.FullName = dicIndustry(Symbol).TitleEng
                    ElseIf dicIndustryMAI IsNot Nothing AndAlso dicIndustryMAI.ContainsKey(Symbol) Then
                        Controller.FullName = dicIndustryMAI(Symbol).TitleEng
                    Else
                        Controller.FullName = Symbol
                    End If
                    Controller.Caption = My.Resources.resWindow.TEXT_WND_STOCKINFO
                    ' The caption and FullName are joined with no separator, after a single
                    ' leading space.
                    SetTextForm(" " & Controller.Caption & Controller.FullName)
                End If
            Else
                Controller.FullName = ""
                Controller.Caption = My.Resources.resWindow.TEXT_WND_STOCKINFO
                SetTextForm(" " & Controller.Caption)
            End If
            Controller.Save()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' MouseLeaveColumn and MouseOverColumn hand tooltip handling to the main portal window, which
    ''' gets the control's PictureBox so it can place the tooltip.
    ''' </summary>
    Private Sub wcStockInfo1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcStockInfo1.MouseLeaveColumn
        Try
            If Not Me.wcStockInfo1 Is Nothing Then

                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub wcStockInfo1_MouseOverColumn(ByVal strColumn As String) Handles wcStockInfo1.MouseOverColumn
        Try
            If Not Me.wcStockInfo1 Is Nothing Then
                mdiPortal.MouseOverColumn(wcStockInfo1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' OpenWith, SendErrorMsg and StartGetWs only pass their arguments on to the matching base
    ''' module members.
    ''' </summary>
    Private Sub wcStockInfo1_OpenWith(ByVal Symbol As String) Handles wcStockInfo1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub
    Private Sub wcStockInfo1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcStockInfo1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    Private Sub wcStockInfo1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcStockInfo1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub
    ''' <summary>
    ''' Only delegates to the base menu setup. NewControl calls MyBase.AddContextMenu directly.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub
End Class
