' Hosts a prjSpreadPriceAnalysis.wcSpreadPriceAnalysis control inside a portal module and passes
' settings and events between it, the module's Controller and the main portal window. NewControl
' creates the control and gives it the shared connection settings. Assigning Controller runs
' LoadTemplate when Authorize is true; LoadTemplate reads the saved module parameters, writes
' defaults back for any that are empty, loads the symbol lists and filter flags, and finally calls
' LoadControl. The ItemChange handler writes the control's current settings back under the same
' keys, so the next LoadTemplate restores them. The remaining handlers pass clicks, drags, loading
' state and errors on to the portal or the base class.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Public Class SpreadPriceAnalysis
     Inherits frmMainModule
    ''' <summary>
    ''' Member names are compared through ToString with the Name of each permission parameter, so a
    ''' member must be spelled exactly like the parameter it matches.
    ''' </summary>
    Enum ParameterString
        CONTINUE_COUNT
    End Enum
    ''' <summary>
    ''' Builds the hosted control, docks it to fill the module and attaches the context menu; any
    ''' exception is logged with the type, method and line and is not rethrown.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try

            With Me
                .wcSpreadPriceAnalysis1 = New prjSpreadPriceAnalysis.wcSpreadPriceAnalysis
                .wcSpreadPriceAnalysis1.Name = "wcSpreadPriceAnalysis1"
                ' Copies the proxy, HTTP version, keep-alive, SOAP version, timeout, user ID and
                ' service URL from MainConfig onto the control.
                .wcSpreadPriceAnalysis1.SetIProxy = MainConfig.Myproxy
                .wcSpreadPriceAnalysis1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcSpreadPriceAnalysis1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcSpreadPriceAnalysis1.SetMySoapVersion = MainConfig.SoapVersion
                .wcSpreadPriceAnalysis1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcSpreadPriceAnalysis1.KeyAuth = MainConfig.UserID
                .wcSpreadPriceAnalysis1.URL = MainConfig.WebService
                ' This assignment has to come before AddContextMenu, which reaches the menu
                ' through the control's ContextMenuStrip; if no menu were assigned, that property
                ' would be Nothing and the Items lookup would fail.
                .wcSpreadPriceAnalysis1.ContextMenuStrip = ContextMenuStrip1

                'Add Control to Module
                .AddControl(.wcSpreadPriceAnalysis1)

                Me.RefControl = Me.wcSpreadPriceAnalysis1
                .wcSpreadPriceAnalysis1.Dock = DockStyle.Fill

                'Add Context Menu
                AddContextMenu()

                'Add Code For Queue Module
                UseQueue(1, False)

                'Code Drag for Model
                Me.AllowDrop = False
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the controller out of the module's XML serialization. Setting it calls
    ''' LoadTemplate only when Authorize is true, so an unauthorized module never configures the
    ''' control or calls LoadControl.
    ''' </summary>
    <XmlIgnore()> _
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
    ''' Applies the CONTINUE_COUNT permission parameter to the control: "Y" sets ContinueCount to
    ''' True, and any other value, including an empty one, sets it to False. If the feature has no
    ''' permission entry or no parameters, ContinueCount is left unchanged.
    ''' </summary>
    Private Sub InitialParameter()
        Try
            If dictPermission.ContainsKey(FeatureType.SpreadPriceAnalysis) Then
                Dim objPermission As clsPermission = dictPermission(FeatureType.SpreadPriceAnalysis)
                If Not objPermission Is Nothing AndAlso objPermission.ParamList.Count >= 1 Then
                    For Each ItemParam As clsParameters In objPermission.ParamList
                        Select Case ItemParam.Name
                            Case ParameterString.CONTINUE_COUNT.ToString
                                If ItemParam.Value = "Y" Then
                                    wcSpreadPriceAnalysis1.ContinueCount = True
                                Else
                                    wcSpreadPriceAnalysis1.ContinueCount = False
                                End If
                        End Select
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Each saved setting follows one pattern: if the parameter is empty, a default is stored in
    ''' the controller and applied to the control; otherwise the stored value is applied. An
    ''' exception anywhere is logged and skips the remaining steps, including LoadControl.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim _RowsDefault As String = My.Resources.resStrRowsColumn.TEXT_SPREADPRICE_DEFAULT_ROW
            Dim _RowsMin As String = My.Resources.resStrRowsColumn.TEXT_SPREADPRICE_MIN_ROW
            Dim _RowsMax As String = My.Resources.resStrRowsColumn.TEXT_SPREADPRICE_MAX_ROW
            ' The display mode is read here but applied only later, and only when it is numeric.
            Dim _DisPlayMode As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, Nothing)

            ' Runs before the saved parameters are read, so a saved TEXT_CONTINUE_COUNT overrides
            ' the permission value. When nothing is saved, the permission value is the one stored
            ' as the default.
            InitialParameter()
            ' Built-in modules take their row count from the saved parameter without asking the
            ' user. Other modules get it from SetMatrixCollection, which receives the resource
            ' default, minimum and maximum.
            If Controller.Builtin Then
                Dim strRows As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ROWS, Nothing)

                ' In VB string comparison Nothing equals "", so a parameter that was never set is
                ' also treated as empty here and in the checks below.
                If strRows = "" Then
                    Me.wcSpreadPriceAnalysis1.Row = _RowsDefault
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_ROWS, _RowsDefault)
                Else
                    Me.wcSpreadPriceAnalysis1.Row = strRows
                End If
            Else
                SetMatrixCollection(My.Resources.resStrRowsColumn.TEXT_SPREADPRICE, Controller.Caption, _RowsDefault, _RowsMin, _RowsMax, 0, 0, 0, 0, 0, 0, False)
                ' When _DialogCancelled is set, neither the control's Row nor the saved TEXT_ROWS
                ' is changed.
                If Not _DialogCancelled Then
                    Me.wcSpreadPriceAnalysis1.Row = SetRows
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_ROWS, SetRows)
                End If
            End If
            ' The three spread defaults are 1, 2 and 3. For example, with nothing saved, DiffLeft
            ' becomes 1 and TEXT_SPREAD_PRICE1 is stored as 1, and a later load takes the stored
            ' branch.
            If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE1, Nothing) = "" Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE1, 1)
                wcSpreadPriceAnalysis1.DiffLeft = 1
            Else
                wcSpreadPriceAnalysis1.DiffLeft = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE1, Nothing)
            End If
            If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE2, Nothing) = "" Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE2, 2)
                wcSpreadPriceAnalysis1.DiffCenter = 2
            Else
                wcSpreadPriceAnalysis1.DiffCenter = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE2, Nothing)
            End If
            If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE3, Nothing) = "" Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE3, 3)
                wcSpreadPriceAnalysis1.DiffRight = 3
            Else
                wcSpreadPriceAnalysis1.DiffRight = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE3, Nothing)
            End If
            ' With nothing saved, the current ContinueCount is stored as the default; it is the
            ' value InitialParameter set, or the control's own value if InitialParameter changed
            ' nothing.
            If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CONTINUE_COUNT, Nothing) = "" Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CONTINUE_COUNT, wcSpreadPriceAnalysis1.ContinueCount)
            Else
                wcSpreadPriceAnalysis1.ContinueCount = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_CONTINUE_COUNT, Nothing)
            End If
            ' The time setting defaults to 3 when no value has been saved.
            If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE_TIME, Nothing) = "" Then
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE_TIME, 3)
                wcSpreadPriceAnalysis1.Time = 3
            Else
                wcSpreadPriceAnalysis1.Time = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE_TIME, Nothing)
            End If
            'Check SmartConfig xml display default
            If _DisPlayMode <> "" AndAlso IsNumeric(_DisPlayMode) Then
                ' An empty or non-numeric mode leaves the control's display mode unchanged.
                wcSpreadPriceAnalysis1.DisplayMode = _DisPlayMode
            End If

            wcSpreadPriceAnalysis1.ExcludeDWMainApp = False
            ' ExcludeDWMainApp becomes True only when MainGeneral.ExcludeDW is exactly "Y".
            If MainGeneral.ExcludeDW = "Y" Then
                wcSpreadPriceAnalysis1.ExcludeDWMainApp = True
            End If

            ' Default filter flags: DR is excluded and DW, W and ETF are not. Any non-empty
            ' FILTER_EXCLUDE_* parameter replaces its default.
            Dim strExcludeDR As String = "True"
            Dim strExcludeDW As String = "False"
            Dim strExcludeW As String = "False"
            Dim strExcludeETF As String = "False"
            If Not Controller.GetParameter("FILTER_EXCLUDE_W", Nothing) = "" Then
                strExcludeW = Controller.GetParameter("FILTER_EXCLUDE_W", Nothing)
            End If
            If Not Controller.GetParameter("FILTER_EXCLUDE_ETF", Nothing) = "" Then
                strExcludeETF = Controller.GetParameter("FILTER_EXCLUDE_ETF", Nothing)
            End If
            If Not Controller.GetParameter("FILTER_EXCLUDE_DR", Nothing) = "" Then
                strExcludeDR = Controller.GetParameter("FILTER_EXCLUDE_DR", Nothing)
            End If
            ' A saved DW flag takes priority. Without one, DW is excluded unless
            ' MainGeneral.ExcludeDW is exactly "N". For example, an empty MainGeneral.ExcludeDW
            ' gives ExcludeDW True but ExcludeDWMainApp False.
            If Not Controller.GetParameter("FILTER_EXCLUDE_DW", Nothing) = "" Then
                strExcludeDW = Controller.GetParameter("FILTER_EXCLUDE_DW", Nothing)
            ElseIf Not MainGeneral.ExcludeDW = "N" Then
                strExcludeDW = "True"
            End If

            ' CType turns "True" or "False" into a Boolean. Other text throws, and the Catch logs
            ' it before LoadControl is reached.
            wcSpreadPriceAnalysis1.ExcludeDR = CType(strExcludeDR, Boolean)
            wcSpreadPriceAnalysis1.ExcludeDW = CType(strExcludeDW, Boolean)
            wcSpreadPriceAnalysis1.ExcludeW = CType(strExcludeW, Boolean)
            wcSpreadPriceAnalysis1.ExcludeETF = CType(strExcludeETF, Boolean)

            ' Each list is cleared before it is refilled, so repeated LoadTemplate calls (one per
            ' Controller assignment) do not add the same symbols again. The ETF list combines two
            ' source lists.
            wcSpreadPriceAnalysis1.oSymbolsDW.Clear()
            wcSpreadPriceAnalysis1.oSymbolsDW.AddRange(arrListCoverWarrantSymbol)
            wcSpreadPriceAnalysis1.oSymbolsW.Clear()
            wcSpreadPriceAnalysis1.oSymbolsW.AddRange(arrListWarrantSymbol)
            wcSpreadPriceAnalysis1.oSymbolsETF.Clear()
            wcSpreadPriceAnalysis1.oSymbolsETF.AddRange(arrListOfSymbolETF)
            wcSpreadPriceAnalysis1.oSymbolsETF.AddRange(arrListOfSymbolLIETF)
            wcSpreadPriceAnalysis1.oSymbolsDR.Clear()
            wcSpreadPriceAnalysis1.oSymbolsDR.AddRange(arrListOfSymbolDR)
            ' Comes last so that the control loads with every setting, filter and symbol list
            ' already in place.
            wcSpreadPriceAnalysis1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub BackGroundProcess()
        Try

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub
    ''' <summary>
    ''' Applies the controller's appearance and link settings. The colors are HTML color strings
    ''' converted with ColorTranslator.FromHtml, and the four link flags are copied into FormLink
    ''' through FormLink4.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            ' Returns without doing anything if NewControl has not created the control yet.
            If wcSpreadPriceAnalysis1 Is Nothing Then Exit Sub
            wcSpreadPriceAnalysis1.BgColor = Drawing.ColorTranslator.FromHtml(Me.Controller.BgColor)
            wcSpreadPriceAnalysis1.GridColor = Drawing.ColorTranslator.FromHtml(Me.Controller.GridColor)
            wcSpreadPriceAnalysis1.FontSize = Controller.FontSize
            wcSpreadPriceAnalysis1.FontName = Controller.FontName
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            ' Link menu items are matched by their resource text. An enabled link gets the image
            ' at index 3 of ImageList1, and a disabled one has its image removed.
            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub UpdateAutoComplete()

    End Sub
    Public Overrides Sub UpdateFlash()
    End Sub
    ''' <summary>
    ''' Applies the global MainColor palette. BgColor and GridColor are also set by
    ''' RefreshProperties from the controller, so whichever of the two runs last decides those
    ''' colors.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcSpreadPriceAnalysis1 Is Nothing Then Exit Sub
            With wcSpreadPriceAnalysis1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .SubHeaderBgColor = MainColor.SubHeaderBg
                .FontHeaderColor = MainColor.FontHeader
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The base class builds the menu first, then the clone item, looked up by its Name key, is
    ''' disabled for this module.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
        Me.wcSpreadPriceAnalysis1.ContextMenuStrip.Items(My.Resources.resContextMenu.TEXT_MENU_CLONE).Enabled = False
    End Sub
    Private Sub wcSpreadPriceAnalysis1_Activated() Handles wcSpreadPriceAnalysis1.Activated
        MyBase.Active()
    End Sub
    ''' <summary>
    ''' Double-clicks with an empty symbol are ignored. Column 3 opens a graph for the symbol, and
    ''' column 4 sends it to a linked module.
    ''' </summary>
    Private Sub wcSpreadPriceAnalysis1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcSpreadPriceAnalysis1.DoubleClickColumn
        If Not Symbol = "" Then
            If Col = 3 Then
                mdiPortal.OpenGraph(Symbol)
            ElseIf Col = 4 Then
                ' The first enabled link in the order 1 to 4 wins; for example, with only Link2
                ' and Link3 enabled, LinkModuleNumber becomes 2. When no link is enabled it is -1
                ' and nothing is sent.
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

                ' A BackgroundWorker that is still busy throws if RunWorkerAsync is called again,
                ' so a double-click made while a send is in progress is dropped. The message is
                ' "SET;" followed by the trimmed symbol.
                If LinkModuleNumber <> -1 AndAlso mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then
                    mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" + ";" + Symbol.Trim())
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' The symbol is trimmed before it is passed to the main window's drag handling, together with
    ''' the color the control reports.
    ''' </summary>
    Private Sub wcSpreadPriceAnalysis1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcSpreadPriceAnalysis1.Drag
        frmMainAppRef.Drag(Trim(Symbol), Color)
    End Sub
    Private Sub wcSpreadPriceAnalysis1_OpenWith(ByVal Symbol As String) Handles wcSpreadPriceAnalysis1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub
    ''' <summary>
    ''' Passes the control's load-complete notification to the base module's LoadComplete with the
    ''' same symbol and symbol type.
    ''' </summary>
    Private Sub wcSpreadPriceAnalysis1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcSpreadPriceAnalysis1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub
    Private Sub wcSpreadPriceAnalysis1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcSpreadPriceAnalysis1.MouseLeaveColumn
        ' The guard skips tooltip handling if the control reference has been cleared.
        If Not wcSpreadPriceAnalysis1 Is Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub
    Private Sub wcSpreadPriceAnalysis1_MouseOverColumn(ByVal strColumn As String) Handles wcSpreadPriceAnalysis1.MouseOverColumn
        If Not wcSpreadPriceAnalysis1 Is Nothing Then
            mdiPortal.MouseOverColumn(Me.wcSpreadPriceAnalysis1.PictureBox, strColumn)
        End If
    End Sub
    ''' <summary>
    ''' Builds the help page address from MainConfig.MainWeb, adding a separating slash only when
    ''' the base does not already end in "/" or "\". A TEXT_SPREAD_PRICE_URL permission parameter,
    ''' once decoded, replaces it.
    ''' </summary>
    Private Function GetSpreadUrl() As String
        Dim strUrl As String = ""
        Dim lastpos As String = MainConfig.MainWeb.Substring(MainConfig.MainWeb.Length - 1, 1)
        If lastpos = "\" OrElse lastpos = "/" Then
            strUrl = CheckMergeDomainBackslash(MainConfig.MainWeb & "SmartPortal/Spread.asp")
        Else
            strUrl = CheckMergeDomainBackslash(MainConfig.MainWeb & "/SmartPortal/Spread.asp")
        End If
        ' Errors while reading the permission are ignored, and the address built above is used
        ' instead.
        Try
            If dictPermission.ContainsKey(FeatureType.SpreadPriceAnalysis) Then
                Dim objPermission As clsPermission = dictPermission(FeatureType.SpreadPriceAnalysis)
                If Not objPermission Is Nothing Then
                    For Each ItemParam As clsParameters In objPermission.ParamList
                        If ItemParam.Name = "TEXT_SPREAD_PRICE_URL" Then
                            strUrl = Decode(ItemParam.Value)
                            Exit For
                        End If
                    Next
                End If
            End If
        Catch ex As Exception

        End Try

        ' Whichever address was chosen, it goes through ConvertUrlToHttps before it is returned.
        strUrl = ConvertUrlToHttps(strUrl)
        Return strUrl
    End Function
    ''' <summary>
    ''' Opens the help page in a SmartBrowser client form on the active template.
    ''' </summary>
    Private Sub wcSpreadPriceAnalysis1_OpenHelpManual() Handles wcSpreadPriceAnalysis1.OpenHelpManual
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartBrowser, 5, 5, 40, 40, False, GetSpreadUrl, False)
    End Sub
    Private Sub wcSpreadPriceAnalysis1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcSpreadPriceAnalysis1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    ''' <summary>
    ''' Passes the control's web-service start notification to the base module's StartGetWs with the
    ''' same symbol and type.
    ''' </summary>
    Private Sub wcSpreadPriceAnalysis1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcSpreadPriceAnalysis1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub
    Private Sub SpreadPriceAnalysis_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' The timer is restarted each time the module becomes visible; hiding the module does not
        ' stop it here.
        If Visible Then
            wcSpreadPriceAnalysis1.StartTimer()
        End If
    End Sub
    ''' <summary>
    ''' Set Value Time,Spread1,Spread2,Spread3
    ''' for Template
    ''' </summary>
    ''' <param name="Time"></param>
    ''' <param name="Spread1"></param>
    ''' <param name="Spread2"></param>
    ''' <param name="Spread3"></param>
    ''' <remarks></remarks>
    Private Sub wcSpreadPriceAnalysis1_ItemChange(ByVal Time As Single, ByVal Spread1 As Single, ByVal Spread2 As Single, ByVal Spread3 As Single, ByVal bContinueCount As Boolean, ByVal DisplayStyle As prjSpreadPriceAnalysis.enumDisplayMode) Handles wcSpreadPriceAnalysis1.ItemChange
        ' Stores the control's settings under the same keys that LoadTemplate reads, so they come
        ' back on the next load. The filter flags are written with ToString as "True" or "False",
        ' which the CType calls in LoadTemplate convert back.
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE_TIME, Time)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE1, Spread1)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE2, Spread2)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SPREAD_PRICE3, Spread3)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_CONTINUE_COUNT, bContinueCount)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, DisplayStyle)
        'SmartConfig
        Controller.SetParameter("FILTER_EXCLUDE_DR", wcSpreadPriceAnalysis1.ExcludeDR.ToString)
        Controller.SetParameter("FILTER_EXCLUDE_DW", wcSpreadPriceAnalysis1.ExcludeDW.ToString)
        Controller.SetParameter("FILTER_EXCLUDE_W", wcSpreadPriceAnalysis1.ExcludeW.ToString)
        Controller.SetParameter("FILTER_EXCLUDE_ETF", wcSpreadPriceAnalysis1.ExcludeETF.ToString)
    End Sub

    ''' <summary>
    ''' Shows the module's loading indicator when the control starts a load.
    ''' </summary>
    Private Sub wcSpreadPriceAnalysis1_EnableLoading() Handles wcSpreadPriceAnalysis1.EnableLoading
        SetShowLoading()
    End Sub

    ''' <summary>
    ''' Hides the loading indicator again when the control reports that loading has finished.
    ''' </summary>
    Private Sub wcSpreadPriceAnalysis1_Disableloading() Handles wcSpreadPriceAnalysis1.Disableloading
        SetHideLoading()
    End Sub
End Class
