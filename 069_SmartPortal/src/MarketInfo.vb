''' <summary>
''' Hosts a market-information grid inside a portal module window and links it to shared
''' configuration and to the module's controller. NewControl builds the grid and copies connection
''' and index-naming settings into it. Assigning Controller loads the saved tab through LoadTemplate
''' when Authorize is true. RefreshProperties, UpdateColor and UpdateFlash then push controller,
''' colour and flash settings onto the grid, and each returns early if it was never created.
''' Double-clicks on certain grid rows open index price windows or a graph.
''' </summary>
Public Class MarketInfo
    Inherits SmartPortal.frmMainModule
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on the Activated and DoubleClickColumn handlers
    ''' attach to whatever instance this field holds.
    ''' </summary>
    Friend WithEvents wcMarketInfo1 As prjMarketInfo.wcMarketInfo

    Public Overrides Sub NewControl()
        Try
            With Me
                ' Every setting is assigned before AddControl and RefControl, so the grid is fully
                ' configured before the base form takes it.
                .wcMarketInfo1 = New prjMarketInfo.wcMarketInfo
                .wcMarketInfo1.Name = "wcMarketInfo1"
                .wcMarketInfo1.KeyAuth = MainConfig.UserID
                .wcMarketInfo1.SetIProxy = MainConfig.Myproxy
                .wcMarketInfo1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcMarketInfo1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcMarketInfo1.SetMySoapVersion = MainConfig.SoapVersion
                .wcMarketInfo1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcMarketInfo1.Url = MainConfig.WebService
                ' The context menu is attached before MyBase.AddContextMenu runs.
                .wcMarketInfo1.ContextMenuStrip = ContextMenuStrip1
                ' The index-naming flags and names copied here are the same mdlMain values the
                ' double-click handler uses to build window parameters.
                Me.wcMarketInfo1.IsSupportSETTHSIChangeName = mdlMain.bIsSupportSETTHSIChangeName
                Me.wcMarketInfo1.IsSupportSET50FF = mdlMain.bIsSupportSET50FF
                Me.wcMarketInfo1.IsSupportSET100FF = mdlMain.bIsSupportSET100FF
                Me.wcMarketInfo1.SETTHSIUseName = mdlMain.strSETTHSIUseName
                Me.wcMarketInfo1.SET50FFUseName = mdlMain.strSET50FFUseName
                Me.wcMarketInfo1.SET100FFUseName = mdlMain.strSET100FFUseName
                Me.wcMarketInfo1.supportSetWB = supportSETWB
                .AddControl(.wcMarketInfo1)
                .RefControl = .wcMarketInfo1

                .wcMarketInfo1.Dock = DockStyle.Fill
                MyBase.AddContextMenu()

                .UseQueue(1, False)

                .AllowDrop = False
            End With
        Catch ex As Exception
            ' The exception is swallowed after logging as "type, method : message, line". If
            ' construction failed, wcMarketInfo1 may be Nothing, which the later methods test for.
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the controller out of XML serialization. The setter reloads the template
    ''' only when Authorize is true.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)
            MyBase.Controller = Value
            If Authorize Then LoadTemplate()
        End Set
    End Property

    Public Overrides Sub LoadTemplate()
        Try
            ' A missing parameter (Nothing), an empty one or a non-numeric one falls back to tab
            ' 0. For example "2" selects tab 2 and "abc" selects 0.
            Dim strIndex As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CATEGORY, Nothing)
            If strIndex = "" OrElse Not IsNumeric(strIndex) Then strIndex = 0
            wcMarketInfo1.CurTabIndex = strIndex
            ' The tab index is set before LoadControl, so loading starts on the chosen tab.
            wcMarketInfo1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub RefreshProperties()
        Try
            ' Returns without error when NewControl never created the grid.
            If wcMarketInfo1 Is Nothing Then Exit Sub

            With wcMarketInfo1
                ' FromHtml accepts HTML colour strings. A value it cannot parse throws, and the
                ' catch then skips the font and link updates below.
                .BgColor = ColorTranslator.FromHtml(Controller.BgColor)
                .GridColor = ColorTranslator.FromHtml(Controller.GridColor)
                .FontSize = Controller.FontSize
                .FontName = Controller.FontName
            End With

            Me.FormLink = Controller.Link1
            Me.FormLink2 = Controller.Link2
            Me.FormLink3 = Controller.Link3
            Me.FormLink4 = Controller.Link4


            Dim resMenuItem As ToolStripItem
            ' Menu items are matched by their visible text against the resource strings. Each of
            ' the four link items shows image 3 when its FormLink flag is set and no image
            ' otherwise, and items with any other text are left unchanged.
            For Each resMenuItem In Me.LinkToolStripMenuItem.DropDownItems
                Select Case resMenuItem.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink Then
                            resMenuItem.Image = Me.ImageList1.Images(3)
                        Else
                            resMenuItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 Then
                            resMenuItem.Image = Me.ImageList1.Images(3)
                        Else
                            resMenuItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 Then
                            resMenuItem.Image = Me.ImageList1.Images(3)
                        Else
                            resMenuItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 Then
                            resMenuItem.Image = Me.ImageList1.Images(3)
                        Else
                            resMenuItem.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub UpdateColor()
        Try
            If wcMarketInfo1 Is Nothing Then Exit Sub

            ' BgColor and GridColor are also set from the controller in RefreshProperties, so
            ' whichever of the two methods runs last decides the grid's background and grid
            ' colour.
            With wcMarketInfo1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .VolumeColor = MainColor.Volume
                .ValueColor = MainColor.Value
                .PrevColor = MainColor.Prev
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .FlashColor = MainColor.Flash
                .SubHeaderBgColor = MainColor.SubHeaderBg
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()

    End Sub

    ''' <summary>
    ''' Intentionally empty; this module does nothing on autocomplete updates.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()

    End Sub

    Public Overrides Sub UpdateFlash()
        ' Skips the update when the grid was never created.
        If Not wcMarketInfo1 Is Nothing Then
            wcMarketInfo1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub

    Private Sub wcMarketInfo1_Activated() Handles wcMarketInfo1.Activated
        ' Forwards the grid's activation to the base form so the hosting module becomes active.
        MyBase.Active()
    End Sub

    Private Sub wcMarketInfo1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcMarketInfo1.DoubleClickColumn
        ' The symbol is trimmed first, and a blank symbol is ignored.
        Symbol = Symbol.Trim
        If Symbol <> "" Then

            Select Case Row
                ' These rows start at 1 and step by 13, so for example row 27 (1 + 2×13) is an
                ' index row. Rows starting at 3 with the same step open a graph, and every other
                ' row does nothing.
                Case 1, 14, 27, 40, 53, 66, 79, 92, 105, 118, 131
                    Select Case Symbol.ToUpper
                        Case "SET"
                            ' SET opens the industry index window. Each other index opens a price
                            ' window whose parameter is "NAME#" followed by its member symbols,
                            ' such as "SET50#" plus the SET50 symbol list.
                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.IndustryIndex, 0, 0, 30, 80, False, "", False)
                        Case "SET50"
                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSET50, 0, 0, 80, 50, False, "SET50#" & m_SET.SET50.GetAllSymbol, False)
                        Case "SET100"
                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSET100, 0, 0, 80, 50, False, "SET100#" & m_SET.SET100.GetAllSymbol, False)
                        Case "MAI"
                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceMAI, 0, 0, 80, 50, False, "MAI#" & m_MAI.GetAllSymbol, False)
                        Case "SETHD"
                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETHD, 0, 0, 80, 50, False, "SETHD#" & String.Join(";", strListSETHD.ToArray), False)
                        Case "SSET"
                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PricesSET, 0, 0, 80, 50, False, "SSET#" & String.Join(";", strListsSET.ToArray), False)
                        Case "SETCLMV"
                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETCLMV, 0, 0, 80, 50, False, "SETCLMV#" & String.Join(";", strListSETCLMV.ToArray), False)
                        ' Either the literal name or the configured display name matches here. The
                        ' parameter prefix is the configured name only when the change-name
                        ' support flag is set. Because Select Case takes the first match, a
                        ' configured name equal to an earlier literal goes to that earlier case.
                        Case "SETTHSI", strSETTHSIUseName
                            If Not bIsSupportSETTHSIChangeName Then
                                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETTHSI, 0, 0, 80, 50, False, "SETTHSI#" & String.Join(";", strListSETTHSI.ToArray), False)
                            Else
                                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETTHSI, 0, 0, 80, 50, False, strSETTHSIUseName & "#" & String.Join(";", strListSETTHSI.ToArray), False)
                            End If
                        Case "SETWB"
                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETWB, 0, 0, 80, 50, False, "SETWB#" & String.Join(";", strListSETWB.ToArray), False)
                        Case strSET50FFUseName
                            ' When SET50FF support is off, the handler exits without opening a
                            ' window, and SET100FF below works the same way.
                            If Not bIsSupportSET50FF Then Exit Sub
                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSET50FF, 0, 0, 80, 50, False, strSET50FFUseName & "#" & String.Join(";", strListSET50FF.ToArray), False)
                        Case strSET100FFUseName
                            If Not bIsSupportSET100FF Then Exit Sub
                            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSET100FF, 0, 0, 80, 50, False, strSET100FFUseName & "#" & String.Join(";", strListSET100FF.ToArray), False)
                    End Select
                Case 3, 16, 29, 42, 55, 68, 81, 94, 107, 120, 133
                    ' Row 3 and every 13th row after it open a graph for the trimmed symbol.
                    mdiPortal.OpenGraph(Symbol)
            End Select
        End If
    End Sub
End Class
