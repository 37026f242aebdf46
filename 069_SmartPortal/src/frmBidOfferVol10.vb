' Hosts a bid/offer volume control inside a portal module window and connects it to the portal's
' shared configuration, symbol lists, permissions and market state. NewControl builds and
' configures the control. Assigning Controller then runs LoadTemplate when the user is authorized,
' and LoadTemplate picks the symbol or board type to show. Incoming market text passes through
' DataInText, which drops messages for other symbols. The control's events flow back out to open
' graphs, reuse or create sibling windows, fill trade entry, and save the symbol and type into the
' controller's parameters so the next LoadTemplate can restore them.
Imports TorneRel.Windows.Forms

Public Class frmBidOfferVol10
    Inherits frmMainModule

    ''' <summary>
    ''' Reads the session-time and display settings, decodes each one and pushes it into the
    ''' control. Each source is applied only when it returns a non-empty string, so a missing
    ''' permission leaves the control's own default. NewControl calls this right after the control
    ''' is constructed and before proxy, URL and symbol lists are assigned.
    ''' </summary>
    Private Sub SetToGetAtoAtcTime()
        Dim DisplayATOATC As String = ""
        Dim DisplayMp As String = ""
        Try
            ' Returns quietly when the control has not been created yet.
            If wcBidOfferVol10 Is Nothing Then Exit Sub
            Dim ATOATC_TIME As String = GetATOATCTIME()
            If ATOATC_TIME <> "" Then wcBidOfferVol10.SetAtoAtcTime(Decode(ATOATC_TIME))
            Dim MPTIME As String = GetMPTIME()
            If MPTIME <> "" Then wcBidOfferVol10.SetTradingHours(Decode(MPTIME))
            DisplayATOATC = ""
            ' The permission value is looked up by feature type and text key, and it reaches the
            ' control only after Decode.
            DisplayATOATC = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_ATO_ATC")
            If DisplayATOATC <> "" Then
                DisplayATOATC = Decode(DisplayATOATC)
                wcBidOfferVol10.InitialDisplayATOATC(DisplayATOATC)
            End If
            ' Starts the control with the market status held by the shared m_SET object;
            ' GetDateTimeServer refreshes it later and LoadComplete copies it back the other way.
            wcBidOfferVol10.CurMarketStatus = m_SET.CurMarketStatus
            DisplayMp = "P1;MP|P2;MP|PN;MP|PT;MP"
            DisplayMp = GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_MP")
            If DisplayMp <> "" Then
                wcBidOfferVol10.InitialDisplayMP(Decode(DisplayMp))
            End If
        Catch ex As Exception
            ' Each log entry holds the declaring type, the method signature, the message and the
            ' line from GetErrorLineNumber; every handler in this class uses the same format.
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Creates the control and wires it to the global configuration (user key, proxy, timeout, SOAP
    ''' and HTTP versions, keep-alive, service URL) and to the module's shared symbol collections.
    ''' The control is added to the form and stored in RefControl before AddContextMenu runs, and
    ''' AddSetColorControls runs last because it reads the control's combo box.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcBidOfferVol10 = New prjBidOfferVol10Spread.wcBidOfferVol
                .wcBidOfferVol10.Name = "wcBidOfferVol10"
                .wcBidOfferVol10.KeyAuth = MainConfig.UserID
                SetToGetAtoAtcTime()
                .wcBidOfferVol10.SetIProxy = MainConfig.Myproxy
                .wcBidOfferVol10.SetMyTimeOut = MainConfig.TimeoutWS
                .wcBidOfferVol10.SetMySoapVersion = MainConfig.SoapVersion
                .wcBidOfferVol10.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcBidOfferVol10.SetMyKeepAlive = MainConfig.KeepAlive
                .wcBidOfferVol10.URL = MainConfig.WebService
                ' Hands the control the module-level SET and TFEX symbol lists; the same lists
                ' feed the combo box in BackGroundProcess.
                .wcBidOfferVol10.SymbolListSet = arrSymbolListSet
                .wcBidOfferVol10.SymbolListTfex = arrSymbolListTfex
                .wcBidOfferVol10.ContextMenuStrip = Me.ContextMenuStrip1
                .wcBidOfferVol10.Dock = System.Windows.Forms.DockStyle.Fill
                Me.AddControl(.wcBidOfferVol10)
                RefControl = .wcBidOfferVol10
                AddContextMenu()
                .wcBidOfferVol10.TimeServer = MainConfig.DateTimeServer
                .wcBidOfferVol10.oListOfSymbolDRx = arrListOfSymbolDRx
                .wcBidOfferVol10.dictSymbolSecnum = dictSymbolSecnum

                .wcBidOfferVol10.SupportOrderBookState = GetFlagSupportOrderBookState()

                UseQueue(1, False)
                AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new list each call, so after it runs ControlComboBoxs holds only this control's
    ''' combo box. Unauthorized sessions leave ControlComboBoxs untouched.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcBidOfferVol10.ComBoBox)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Filters streamed market text before the base class handles it. Message types rejected by
    ''' CheckMsg are dropped. A message tagged with a symbol passes only when the tag equals the
    ''' control's SymbolList exactly, and untagged messages always pass. Example: with SymbolList
    ''' "ABC", a message for "XYZ" is discarded and one for "ABC" is forwarded.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If Not CheckMsg(MsgType) Then Exit Sub
            If Symbol <> "" Then
                If wcBidOfferVol10.SymbolList <> Symbol Then Exit Sub
            End If
            MyBase.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the combo box's dropdown. Items are cleared first so repeated calls do not stack
    ''' duplicates. Without the BidOfferVol10Spread permission, the dropdown stays empty and the
    ''' autocomplete source is not replaced.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcBidOfferVol10 Is Nothing Then Exit Sub
            wcBidOfferVol10.ComBoBox.Items.Clear()
            If dictPermission.ContainsKey(FeatureType.BidOfferVol10Spread) Then
                wcBidOfferVol10.ComBoBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
            End If
            If dictPermission.ContainsKey(FeatureType.BidOfferVol10Spread) Then
                ' Only the exact value "N" loads the full SET list; any other value, including an
                ' empty one, loads the list built to exclude DW symbols.
                If MainGeneral.ExcludeDW = "N" Then
                    wcBidOfferVol10.ComBoBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    wcBidOfferVol10.ComBoBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the controller out of XML serialization of the form.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)
            MyBase.Controller = Value
            ' An unauthorized window keeps its controller but never loads a template, so no symbol
            ' is ever set.
            If Authorize = False Then Exit Property
            LoadTemplate()
        End Set
    End Property
    ''' <summary>
    ''' Picks what the control shows, in this order. First the saved TEXT_SYMBOL_LIST parameter, if
    ''' it is in arrSymbolListSet and the permission exists. Otherwise the controller's
    ''' InitialValue. A value with a colon marks a window opened by OpenBidOffPVol: its FormID
    ''' becomes the active template's UniqID_BidVol, and the text before the colon is the symbol.
    ''' Example: InitialValue "ABC:" gives symbol "ABC" and registers this window, while "ABC" alone
    ''' sets only the symbol.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim Symbol As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            ' A saved symbol that is missing from arrSymbolListSet is discarded here, and so is
            ' any saved symbol when the permission is absent.
            If arrSymbolListSet.Contains(Symbol) Then
                If dictPermission.ContainsKey(FeatureType.BidOfferVol10Spread) = False Then
                    Symbol = ""
                End If
            Else
                Symbol = ""
            End If
            If Symbol = "" Then
                If Me.Controller.InitialValue <> "" Then
                    If InStr(Me.Controller.InitialValue, ":") > 0 Then
                        TemplateList.ActiveTemplate.UniqID_BidVol = Controller.FormID
                        Symbol = Me.Controller.InitialValue.Split(":")(0)
                    Else
                        Symbol = Me.Controller.InitialValue
                    End If
                End If
            End If
            ' With a symbol, only SymbolList is set; the saved board type is not read on this
            ' path.
            If Symbol <> "" Then
                wcBidOfferVol10.SymbolList = Symbol
            Else
                ' With no symbol, the board type comes from the saved parameter through CInt. A
                ' non-integer value throws into the Catch, which also skips LoadControl. With no
                ' saved type, only a controller of feature type BidOfferVol10Spread falls back to
                ' the SET type.
                Dim TypeBidOfferVol As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFERVOL_TYPE, Nothing)
                If TypeBidOfferVol <> "" Then
                    wcBidOfferVol10.BidOfferVolType = CInt(TypeBidOfferVol)
                ElseIf Controller.FeatureTypeId = FeatureType.BidOfferVol10Spread Then
                    wcBidOfferVol10.BidOfferVolType = prjBidOfferVol10Spread.enumBidOfferVolType.enumSET
                End If
                ' Writes the chosen type back and clears the saved symbol, so the stored
                ' parameters describe an empty window of that type.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFERVOL_TYPE, wcBidOfferVol10.BidOfferVolType)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, "")
                AssignParameter()
            End If
            ' dictIPO is assigned just before LoadControl, so it is in place when loading starts.
            wcBidOfferVol10.dictIPO = dictIPO
            wcBidOfferVol10.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub
    ''' <summary>
    ''' Maps the global display-volume flag through ConvertFlagOption; returns when the control does
    ''' not exist yet.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If wcBidOfferVol10 Is Nothing Then Exit Sub
        wcBidOfferVol10.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
    End Sub
    Public Overrides Sub UpdateFlash()
        If wcBidOfferVol10 Is Nothing Then Exit Sub
        ' The one global flash flag drives both the price flash and the bid/offer volume flash.
        wcBidOfferVol10.Flash = ConvertFlagOption(MainGeneral.Flash)
        wcBidOfferVol10.FlashBidOffVol = ConvertFlagOption(MainGeneral.Flash)
    End Sub
    Public Overrides Sub UpdateAutoComplete()
        If wcBidOfferVol10 Is Nothing Then Exit Sub
        wcBidOfferVol10.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
    End Sub
    ''' <summary>
    ''' Applies the controller's per-window appearance. Colors are stored as HTML color strings and
    ''' parsed with ColorTranslator.FromHtml, and a string it cannot parse throws into the Catch,
    ''' skipping the steps that follow.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcBidOfferVol10 Is Nothing Then Exit Sub
            UpdateDisplayVolume()
            wcBidOfferVol10.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcBidOfferVol10.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            wcBidOfferVol10.FontSize = Controller.FontSize
            wcBidOfferVol10.FontName = Controller.FontName
            wcBidOfferVol10.BidOffVolUpColor = BidOffVolUpColor
            wcBidOfferVol10.BidOffVolDownColor = BidOffVolDownColor
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            ' Menu items are matched by their display text. For each of the four link items, image
            ' index 3 marks the link as on, and the image is removed when it is off.
            For Each childmenu As ToolStripItem In Me.LinkToolStripMenuItem.DropDownItems
                Select Case childmenu.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            childmenu.Image = ImageList1.Images(3)
                        Else
                            childmenu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            childmenu.Image = ImageList1.Images(3)
                        Else
                            childmenu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            childmenu.Image = ImageList1.Images(3)
                        Else
                            childmenu.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            childmenu.Image = ImageList1.Images(3)
                        Else
                            childmenu.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Sets the control's Parameter to 10. LoadTemplate calls this on the no-symbol path, and the
    ''' control's GetParameter event calls it on request.
    ''' </summary>
    Private Sub AssignParameter(Optional ByVal Symbol As String = "")
        Try
            wcBidOfferVol10.Parameter = 10
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Copies the global MainColor palette and the bid/offer up/down colors into the control.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcBidOfferVol10 Is Nothing Then Exit Sub
            With wcBidOfferVol10
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .VolumeColor = MainColor.Volume
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .FontHeaderColor = MainColor.FontHeader
                .BidOffVolUpColor = BidOffVolUpColor
                .BidOffVolDownColor = BidOffVolDownColor
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' The base UpdateColor sits outside the Try, so it runs even when one of the assignments
        ' above fails.
        MyBase.UpdateColor()
    End Sub

    Private Sub wcBidOfferVol10_Activated() Handles wcBidOfferVol10.Activated
        Active()
    End Sub

    ''' <summary>
    ''' Only a double-click on row 2, column 2 with a non-empty symbol opens the graph; every other
    ''' cell is ignored.
    ''' </summary>
    Private Sub wcBidOfferVol10_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Byte, ByVal Col As Byte) Handles wcBidOfferVol10.DoubleClickColumn
        If Symbol = "" Then Exit Sub
        If Col = 2 AndAlso Row = 2 Then
            mdiPortal.OpenGraph(Symbol)
        End If
    End Sub

    Private Sub wcBidOfferVol10_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcBidOfferVol10.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' The control requests this to refresh its server time and market status; unauthorized
    ''' sessions are ignored.
    ''' </summary>
    Private Sub wcBidOfferVol10_GetDateTimeServer() Handles wcBidOfferVol10.GetDateTimeServer
        If Authorize = False Then Exit Sub
        wcBidOfferVol10.TimeServer = MainConfig.DateTimeServer
        wcBidOfferVol10.CurMarketStatus = m_SET.CurMarketStatus
    End Sub

    ''' <summary>
    ''' Resolves the display name. The SET dictionary is checked first (Title) and then the TFEX
    ''' dictionary (SerieName); an empty or unknown symbol gets an empty name.
    ''' </summary>
    Private Sub wcBidOfferVol10_GetFullName(ByVal Symbol As String) Handles wcBidOfferVol10.GetFullName
        Try
            If Symbol = "" Then
                wcBidOfferVol10.FullName = ""
                Exit Sub
            End If
            If dicSET.ContainsKey(Symbol) Then
                wcBidOfferVol10.FullName = dicSET.Item(Symbol).Title
            ElseIf dicTFEXALL.ContainsKey(Symbol) Then
                wcBidOfferVol10.FullName = dicTFEXALL.Item(Symbol).SerieName
            Else
                wcBidOfferVol10.FullName = ""
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcBidOfferVol10_GetParameter(ByVal Symbol As String) Handles wcBidOfferVol10.GetParameter
        AssignParameter(Symbol)
    End Sub

    ''' <summary>
    ''' Saves the symbol and board type into the controller so LoadTemplate can restore this window
    ''' later.
    ''' </summary>
    Private Sub wcBidOfferVol10_ItemChange(ByVal Symbol As String, ByVal BidOfferVolType As prjBidOfferVol10Spread.enumBidOfferVolType) Handles wcBidOfferVol10.ItemChange
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFERVOL_TYPE, wcBidOfferVol10.BidOfferVolType)
    End Sub
    ''' <summary>
    ''' The base LoadComplete receives the raw symbol. Afterwards the symbol is trimmed and
    ''' upper-cased, and a SET load sets the feature type and pushes the control's market status
    ''' into m_SET. Example: " abc " with "SET " gives "ABC", and the trimmed type matches.
    ''' </summary>
    Private Sub wcBidOfferVol10_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBidOfferVol10.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
        Symbol = Symbol.Trim.ToUpper
        If Symbol <> "" AndAlso TypeSymbol.Trim = "SET" Then
            Controller.FeatureTypeId = FeatureType.BidOfferVol10Spread
            m_SET.CurMarketStatus = wcBidOfferVol10.CurMarketStatus
        End If
    End Sub
    Private Sub wcBidOfferVol10_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcBidOfferVol10.MouseLeaveColumn
        Try
            If wcBidOfferVol10 Is Nothing Then Exit Sub
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Numeric column names produce no tooltip. When the control supplies no anchor object, its
    ''' PictureBox is used.
    ''' </summary>
    Private Sub wcBidOfferVol10_MouseOverColumn(ByVal strColumn As String, ByVal obj As Object) Handles wcBidOfferVol10.MouseOverColumn
        Try
            If wcBidOfferVol10 Is Nothing Then Exit Sub
            If IsNumeric(strColumn) Then Exit Sub

            If obj Is Nothing Then
                mdiPortal.MouseOverColumn(wcBidOfferVol10.PictureBox, strColumn)
            Else
                mdiPortal.MouseOverColumn(obj, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shows a SET symbol in a bid/offer window, but only when the user has the permission. If the
    ''' parent template has a registered UniqID_BidVol, its windows are searched for that FormID,
    ''' and the match is retargeted and activated. If no window matches, or the search throws, a new
    ''' window is created with InitialValue "symbol:", and LoadTemplate registers that window as the
    ''' next target.
    ''' </summary>
    Private Sub wcBidOfferVol10_OpenBidOffPVol(ByVal Symbol As String) Handles wcBidOfferVol10.OpenBidOffPVol
        Try
            If Symbol <> "" Then
                Dim UniqID As String = TemplateList.GetTemplateByName(Controller.ParentTemplate).UniqID_BidVol
                If dicSET.ContainsKey(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVol10Spread) Then
                    If UniqID = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVol10Spread, 5, 5, 50, 50, False, Symbol & ":", False)
                    Else
                        Try
                            For Each WindowController As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If WindowController.FormID = UniqID Then
                                    CType(WindowController.Form, frmBidOfferVol10).wcBidOfferVol10.SymbolList = Symbol
                                    CType(WindowController.Form, frmBidOfferVol10).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVol10Spread, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The three analysis menu items are enabled only for symbols in dicSET, after trimming and
    ''' upper-casing. SetValue_OpenWith still receives the untrimmed symbol.
    ''' </summary>
    Private Sub wcBidOfferVol10_OpenWith(ByVal Symbol As String) Handles wcBidOfferVol10.OpenWith
        If dicSET.ContainsKey(Symbol.Trim.ToUpper) = False Then
            Me.NetProfitToolStripMenuItem.Enabled = False
            Me.DividendAnalysisToolStripMenuItem.Enabled = False
            Me.FundamentalToolStripMenuItem.Enabled = False
        Else
            Me.NetProfitToolStripMenuItem.Enabled = True
            Me.DividendAnalysisToolStripMenuItem.Enabled = True
            Me.FundamentalToolStripMenuItem.Enabled = True
        End If
        SetValue_OpenWith(Symbol)
    End Sub

    ''' <summary>
    ''' Passes the clicked symbol, value and type to trade entry in the main portal; an empty symbol
    ''' is ignored.
    ''' </summary>
    Private Sub wcBidOfferVol10_SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal Type As String) Handles wcBidOfferVol10.SendBidOff
        Try
            If Symbol <> "" Then
                mdiPortal.SetValueToKETrade(Symbol, Value, Type)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Relays the control's error reports to the base class's SendErrorMsg.
    ''' </summary>
    Private Sub wcBidOfferVol10_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcBidOfferVol10.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Relays the control's request to start a web-service fetch to the base class's StartGetWs.
    ''' </summary>
    Private Sub wcBidOfferVol10_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBidOfferVol10.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub
    ''' <summary>
    ''' Once the form is shown, sets the window caption from the board type: enumSET gets the SET
    ''' caption and any other type gets the TFEX caption. It then calls LoadComplete with an empty
    ''' symbol. Nothing happens if the control was never created.
    ''' </summary>
    Private Sub BidOfferVol_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Dim TypeSymbol As String = ""
            If (Not wcBidOfferVol10 Is Nothing) AndAlso wcBidOfferVol10.SymbolList = "" Then
                If wcBidOfferVol10.BidOfferVolType = prjBidOfferVol10Spread.enumBidOfferVolType.enumSET Then
                    TypeSymbol = "SET"
                    Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL
                Else
                    TypeSymbol = "TFEX"
                    Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL_TFEX
                End If
                LoadComplete("", TypeSymbol)
                Exit Sub
            Else
                If (Not wcBidOfferVol10 Is Nothing) AndAlso wcBidOfferVol10.SymbolList <> "" Then
                    If wcBidOfferVol10.BidOfferVolType = prjBidOfferVol10Spread.enumBidOfferVolType.enumSET Then
                        TypeSymbol = "SET"
                        Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL
                    Else
                        TypeSymbol = "TFEX"
                        Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_PVOL_TFEX
                    End If
                    LoadComplete("", TypeSymbol)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
