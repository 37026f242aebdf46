' Hosts a wcBetaView control inside a portal module form: it passes the control its web-service
' settings from MainConfig, applies colors from MainColor and the Controller, and relays the
' control's events back to the form and the main window. NewControl builds and docks the control.
' BackGroundProcess fills its combo box with symbols, index names, sectors and industries, then
' gives it the industry and sector code-to-Id maps. LoadTemplate restores the symbol list, date
' range and graph flag, either from an encoded Controller.InitialValue or from saved Controller
' parameters, and then calls LoadControl. Setting Controller runs LoadTemplate only when Authorize
' is true, and LoadTemplate does nothing if the control has not been created yet.
Imports System.Windows.Forms
Partial Public Class BetaView
    Inherits frmMainModule
    ''' <summary>
    ''' Industry code to Id map, built from dicIndustry on the first SetIndustryAndSector call;
    ''' later calls reuse it even if dicIndustry has changed since.
    ''' </summary>
    Private dictIndustryBeta As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Sector code to Id map, built once from dicSector the same way as the industry map and reused
    ''' afterwards.
    ''' </summary>
    Private dictSectorBeta As Dictionary(Of String, Integer)
    ''' <summary>
    ''' Creates the control and hands it user ID, proxy, HTTP and SOAP versions, keep-alive, timeout
    ''' and URL from MainConfig, then docks it and registers it as RefControl before
    ''' MyBase.AddContextMenu is called. Any exception is logged with the method name and line
    ''' rather than rethrown.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcBetaView1 = New TorneRel.Windows.Forms.BetaView.wcBetaView
                .wcBetaView1.Name = "wcBetaView1"
                .wcBetaView1.KeyAuth = MainConfig.UserID
                .wcBetaView1.SetIProxy = MainConfig.Myproxy
                .wcBetaView1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcBetaView1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcBetaView1.SetMySoapVersion = MainConfig.SoapVersion
                .wcBetaView1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcBetaView1.URL = MainConfig.WebService
                UpdateAutoComplete()
                .wcBetaView1.ContextMenuStrip = Me.ContextMenuStrip1
                .wcBetaView1.Dock = DockStyle.Fill
                .AddControl(.wcBetaView1)
                Me.RefControl = .wcBetaView1
                MyBase.AddContextMenu()
                UseQueue(1, False)
                AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Filters incoming data before the base handler sees it. Message types that CheckMsg rejects
    ''' are dropped. When a symbol is given, it must equal wcBetaView1.SymbolList, so with
    ''' SymbolList "AAA" a message for "BBB" is ignored. An empty Symbol always passes through.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal [Text] As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If Not CheckMsg(MsgType) Then Exit Sub
            If Symbol <> "" Then
                If wcBetaView1.SymbolList <> Symbol Then Exit Sub
            End If
            MyBase.DataInText([Text], MsgType, Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Copies only the Id of each dicIndustry and dicSector entry into the cached maps, then
    ''' assigns the same map instances to the control on every call.
    ''' </summary>
    Private Sub SetIndustryAndSector()
        Try
            With Me
                If dictIndustryBeta Is Nothing Then
                    dictIndustryBeta = New Dictionary(Of String, Integer)
                    For Each IndustryCode As String In dicIndustry.Keys
                        dictIndustryBeta.Add(IndustryCode, dicIndustry(IndustryCode).Id)
                    Next
                End If
                .wcBetaView1.dictIndustry = dictIndustryBeta

                If dictSectorBeta Is Nothing Then
                    dictSectorBeta = New Dictionary(Of String, Integer)
                    For Each SectorCode As String In dicSector.Keys
                        dictSectorBeta.Add(SectorCode, dicSector(SectorCode).Id)
                    Next
                End If
                .wcBetaView1.dictSector = dictSectorBeta
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only when Authorize is true, the control's combo box is placed in a new ControlComboBoxs
    ''' list, replacing any earlier list.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                Me.ControlComboBoxs = New List(Of System.Windows.Forms.ComboBox)
                Me.ControlComboBoxs.Add(wcBetaView1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the combo box list in a fixed order: stock symbols, fixed index names, sectors,
    ''' then industries. Clearing it first keeps repeated calls from adding duplicates. It ends by
    ''' refreshing the industry and sector maps.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcBetaView1 Is Nothing Then Exit Sub
            With wcBetaView1
                .ComboBox.Items.Clear()
                ' Only the exact value "N" selects the full symbol list; any other value,
                ' including empty, uses the list without DW symbols.
                If MainGeneral.ExcludeDW = "N" Then
                    .ComboBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    .ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
                ' Autocomplete draws only on the stock-info source, so typing does not suggest the
                ' index, sector or industry entries added below.
                wcBetaView1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceStockInfo
                .ComboBox.Items.Add("SET")
                .ComboBox.Items.Add("MAI")
                .ComboBox.Items.Add("SET50")
                .ComboBox.Items.Add("SET100")
                .ComboBox.Items.Add("sSET")
                ' SETWB is listed only when supportSETWB is set; the other index names are always
                ' added.
                If supportSETWB = True Then
                    .ComboBox.Items.Add("SETWB")
                End If
                .ComboBox.Items.Add("SETCLMV")
                .ComboBox.Items.Add("SETHD")
                .ComboBox.Items.Add("SETTHSI")
                .ComboBox.Items.AddRange(arrSymbolListSector.ToArray)
                .ComboBox.Items.AddRange(arrSymbolListIndustry.ToArray)
            End With
            SetIndustryAndSector()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' XmlIgnore keeps Controller out of the form's XML serialization. The setter assigns the base
    ''' value first, so LoadTemplate already reads the new Controller. When Authorize is false,
    ''' UnderConstruction is left as it was.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
                Controller.UnderConstruction = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Converts the Controller's HTML color strings with ColorTranslator.FromHtml, so "#FFFFFF"
    ''' becomes white. A string it cannot parse throws, and the exception is logged with every later
    ''' setting in this method skipped. The link flags then decide which link menu items show image
    ''' 3.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcBetaView1 Is Nothing Then Exit Sub
            wcBetaView1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcBetaView1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcBetaView1.FontSize = CType(Controller.FontSize, Integer)
            wcBetaView1.FontName = Controller.FontName

            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' Menu items are matched by their displayed text against resource strings, so an item
            ' whose text differs from the resource keeps its old image.
            For Each ob As System.Windows.Forms.ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case ob.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then ob.Image = ImageList1.Images.Item(3) Else ob.Image = Nothing
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then ob.Image = ImageList1.Images.Item(3) Else ob.Image = Nothing
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then ob.Image = ImageList1.Images.Item(3) Else ob.Image = Nothing
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then ob.Image = ImageList1.Images.Item(3) Else ob.Image = Nothing
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub LoadTemplate()
        Try
            If wcBetaView1 Is Nothing Then Exit Sub
            ' The default start is six months before the server date, formatted yyyy-MM-dd; for
            ' example, a server date in August gives a start in February.
            wcBetaView1.DefaultStartDate = DateAdd(DateInterval.Month, -6, CType(MainConfig.DateTimeServer, Date)).ToString("yyyy-MM-dd")
            If Controller.InitialValue <> "" Then
                ' InitialValue holds ';'-separated fields: 0 is the encoded symbol list, 1 the
                ' start date, 2 the end date, and an optional 3 the graph flag. With fewer than
                ' three fields, the index access throws, the exception is logged, and LoadControl
                ' is skipped.
                Dim arr() As String = Controller.InitialValue.Split(";"c)
                wcBetaView1.StartDate = arr(1)
                wcBetaView1.EndDate = arr(2)
                wcBetaView1.OpenFromGrahp = False
                ' The flag becomes true only when a fourth field exists and converts to True. Text
                ' that CBool cannot convert throws and skips LoadControl.
                If arr.Length >= 4 AndAlso UBound(arr) >= 3 AndAlso arr(3) <> "" AndAlso CBool(arr(3)) Then wcBetaView1.OpenFromGrahp = True
                Dim even As String = arr(0)
                ' The symbol field is decoded once for CheckReplaceSymbol and again for
                ' SymbolList, so SymbolList gets a fresh decode that does not depend on what
                ' CheckReplaceSymbol does with its copy.
                Dim oneEven As String = CStr(oEncryptDecrypt.Decode(even))
                CheckReplaceSymbol(oneEven)
                even = CStr(oEncryptDecrypt.Decode(even))
                wcBetaView1.SymbolList = even
            Else
                Dim SymbolList As String = ""
                Dim StartDate As String = ""
                Dim EndDate As String = ""
                Dim OpenFromGrahp As String = ""
                SymbolList = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
                StartDate = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_START_DATE, Nothing)
                EndDate = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_END_DATE, Nothing)
                OpenFromGrahp = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_OPEN_FROM_GRAHP, Nothing)
                ' The saved symbol list goes through CheckReplaceSymbol before it is assigned
                ' below.
                CheckReplaceSymbol(SymbolList)

                ' Saved values are applied only when both dates are present. Otherwise the symbol
                ' parameter is reset to empty and the control's current dates and flag are written
                ' back as the new saved values.
                If StartDate <> "" AndAlso EndDate <> "" Then
                    wcBetaView1.StartDate = StartDate
                    wcBetaView1.EndDate = EndDate
                    wcBetaView1.SymbolList = SymbolList
                    If OpenFromGrahp <> "" AndAlso CBool(OpenFromGrahp) Then
                        wcBetaView1.OpenFromGrahp = True
                    Else
                        wcBetaView1.OpenFromGrahp = False
                    End If
                Else
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, "")
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_START_DATE, wcBetaView1.StartDate)
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_END_DATE, wcBetaView1.EndDate)
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_OPEN_FROM_GRAHP, CStr(wcBetaView1.OpenFromGrahp))
                End If
            End If
            ' LoadControl runs on both paths. InitialValue is cleared afterwards, so later calls
            ' read the saved parameters instead of the encoded string.
            wcBetaView1.LoadControl()
            Controller.InitialValue = ""
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' MyBase.UpdateColor sits outside the Try, so the base colors are still applied if one of the
    ''' control's color assignments throws.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcBetaView1 Is Nothing Then Exit Sub
            With wcBetaView1
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .ValueColor = MainColor.Value
                .SubHeaderBgColor = MainColor.SubHeaderBg
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .TitleBgColor = MainColor.TitleBg
                .HighlightColor = MainColor.HighLight
                .BgComboBoxColor = MainColor.BgColorComboBox
                .FontComboBoxColor = MainColor.FontColorComboBox
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub


    ''' <summary>
    ''' The handlers below forward the control's events to this form, the main application form or
    ''' mdiPortal without changing their arguments.
    ''' </summary>
    Private Sub wcBetaView1_Active() Handles wcBetaView1.Active
        MyBase.Active()
    End Sub
    Private Sub wcBetaView1_DisableLoading() Handles wcBetaView1.DisableLoading
        If wcBetaView1 Is Nothing Then Exit Sub
        Me.SetHideLoading()
    End Sub
    Private Sub wcBetaView1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcBetaView1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub
    Private Sub wcBetaView1_EnableLoading() Handles wcBetaView1.EnableLoading
        If wcBetaView1 Is Nothing Then Exit Sub
        Me.SetShowLoading()
    End Sub
    ''' <summary>
    ''' Each item change is saved as a Controller parameter keyed by Name, which is where
    ''' LoadTemplate's parameter path reads it back.
    ''' </summary>
    Private Sub wcBetaView1_ItemChanged(ByVal Name As String, ByVal Symbol As String) Handles wcBetaView1.ItemChanged
        Controller.SetParameter(Name, Symbol)
    End Sub
    Private Sub wcBetaView1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBetaView1.LoadComplete
        Me.LoadComplete(Symbol, TypeSymbol)
    End Sub
    Private Sub wcBetaView1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcBetaView1.MouseLeaveColumn
        If wcBetaView1 Is Nothing Then Exit Sub
        My.Forms.mdiPortal.MouseLeaveColumn(bTooltimActive)
    End Sub
    Private Sub wcBetaView1_MouseOverColumn(ByVal strColumn As String) Handles wcBetaView1.MouseOverColumn
        If wcBetaView1 Is Nothing Then Exit Sub
        My.Forms.mdiPortal.MouseOverColumn(wcBetaView1.PictureBox, strColumn)
    End Sub
    ''' <summary>
    ''' Overrides the base method and also handles the control's OpenWith event, so picking a symbol
    ''' goes through the base logic.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcBetaView1.OpenWith
        If wcBetaView1 Is Nothing Then Exit Sub
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcBetaView1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcBetaView1.SendErrorMsg
        Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub
    Private Sub wcBetaView1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBetaView1.StartGetWs
        Me.StartGetWs(Symbol, TypeSymbol)
    End Sub
    ''' <summary>
    ''' The control's toolbar is made visible only once the form has been shown.
    ''' </summary>
    Private Sub BetaView_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        wcBetaView1.PanelToolbar.Visible = True
    End Sub
End Class
