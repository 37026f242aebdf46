''' <summary>
''' Hosts a return-analysis control inside a portal module form and connects it to shared
''' application state. NewControl creates the control, copies connection settings, symbol lists and
''' feature flags from the main module into it, then docks it and attaches the context menu.
''' Assigning Controller triggers LoadTemplate, which either seeds defaults from the controller's
''' initial value or restores saved parameters, then starts the control's load. When the control
''' raises LoadComplete, its group, symbol, graph type, period, mode and dates are written back into
''' the controller, and LoadTemplate reads those same values on the next restore. Other control
''' events are forwarded to the base form for activation, error reporting, symbol linking and menu
''' enabling.
''' </summary>
Public Class ReturnAnalysis
    Inherits frmMainModule
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to it. It is Nothing until NewControl
    ''' runs, which is why the override methods check for Nothing before touching it.
    ''' </summary>
    Friend WithEvents wcReturnAnalysis1 As prjReturnAnalysis.wcReturnAnalysis
#Region "Add new control to mainform"
    Public Overrides Sub NewControl()
        With Me
            ' Each call creates a new control instance; every setting below is applied to that
            ' instance before it is added to the form.
            .wcReturnAnalysis1 = New prjReturnAnalysis.wcReturnAnalysis
            .wcReturnAnalysis1.Name = "wcReturnAnalysis1"
            ' The user ID and the web-service settings on the following lines are read from
            ' MainConfig once, at creation time.
            .wcReturnAnalysis1.KeyAuth = MainConfig.UserID
            .wcReturnAnalysis1.SetIProxy = mdlMain.MainConfig.Myproxy
            .wcReturnAnalysis1.SetMyHttpVersion = mdlMain.MainConfig.ProtocalVersion
            .wcReturnAnalysis1.SetMyKeepAlive = mdlMain.MainConfig.KeepAlive
            .wcReturnAnalysis1.SetMySoapVersion = mdlMain.MainConfig.SoapVersion
            .wcReturnAnalysis1.SetMyTimeOut = mdlMain.MainConfig.TimeoutWS
            .wcReturnAnalysis1.URL = mdlMain.MainConfig.WebService
            ' Building a new list means the "ALL SECTOR" insert below does not touch
            ' mdlMain.arrSymbolListSector. If that array is Nothing, AddRange throws, and
            ' NewControl has no handler of its own.
            Dim lstSector As New List(Of String)
            lstSector.AddRange(mdlMain.arrSymbolListSector)
            .wcReturnAnalysis1.SectorList = lstSector
            'แยก All Sector ออกมาเป็น combo ที่มีรายชื่อ Sector 
            If Not (wcReturnAnalysis1.SectorList.Contains("ALL SECTOR")) Then
                ' Index 0 puts the entry at the head of the list. The Contains test keeps it from
                ' appearing twice if the shared array already holds it.
                wcReturnAnalysis1.SectorList.Insert(0, "ALL SECTOR")
            End If
            .wcReturnAnalysis1.bIsBuddhist = mdlMain.booBudistDate
            .wcReturnAnalysis1.SymbolSETList = mdlMain.arrSymbolListSetOnly
            .wcReturnAnalysis1.SymbolSET50List = mdlMain.arrListSet50Symbol
            .wcReturnAnalysis1.SymbolSET100List = mdlMain.arrListSet100Symbol
            '==DR =Start ListOfSymbolDR 
            .wcReturnAnalysis1.SymbolMAIList = mdlMain.arrListMaiSymbol
            .wcReturnAnalysis1.SymbolWARRANTList = mdlMain.arrListWarrantSymbol
            .wcReturnAnalysis1.SymbolDRList = mdlMain.arrListOfSymbolDR
            .wcReturnAnalysis1.SymbolDRxList = mdlMain.arrListOfSymbolDRx
            .wcReturnAnalysis1.SymbolETFList = mdlMain.arrListOfSymbolETF
            .wcReturnAnalysis1.SymbolLI_ETFList = mdlMain.arrListOfSymbolLIETF
            ' Unlike the other support flags, this one is fixed to True rather than read from
            ' mdlMain.
            .wcReturnAnalysis1.IsSupportDRGroup = True
            '==DR =End ListOfSymbolDR
            '=== SET-WB Start
            .wcReturnAnalysis1.SupportSETWB = mdlMain.supportSETWB
            .wcReturnAnalysis1.SymbolsSETList = mdlMain.strListsSET
            .wcReturnAnalysis1.SymbolDWList = mdlMain.arrListCoverWarrantSymbol
            '=== SET-WB End
            .wcReturnAnalysis1.SymbolSETHDList = mdlMain.strListSETHD
            .wcReturnAnalysis1.SymbolSETCLMVList = mdlMain.strListSETCLMV
            .wcReturnAnalysis1.SymbolSETTHSIList = mdlMain.strListSETTHSI
            .wcReturnAnalysis1.SymbolSET50FFList = mdlMain.strListSET50FF
            .wcReturnAnalysis1.SymbolSET100FFList = mdlMain.strListSET100FF
            ' The support flags and display names below go together: the *UseName strings are also
            ' matched against the initial value in LoadTemplate.
            .wcReturnAnalysis1.IsSupportSETTHSIChangeName = mdlMain.bIsSupportSETTHSIChangeName
            .wcReturnAnalysis1.IsSupportSET50FF = mdlMain.bIsSupportSET50FF
            .wcReturnAnalysis1.IsSupportSET100FF = mdlMain.bIsSupportSET100FF
            .wcReturnAnalysis1.SETTHSIUseName = mdlMain.strSETTHSIUseName
            .wcReturnAnalysis1.SET50FFUseName = mdlMain.strSET50FFUseName
            .wcReturnAnalysis1.SET100FFUseName = mdlMain.strSET100FFUseName


            ' Safe to call here because the field was assigned above, so the Nothing guard in
            ' UpdateDisplayVolume passes and the current volume setting reaches the new control.
            UpdateDisplayVolume()
            .wcReturnAnalysis1.IndustryList = mdlMain.arrSymbolListIndustry
            .wcReturnAnalysis1.ContextMenuStrip = ContextMenuStrip1
            ' The context menu is attached before the control is added, and RefControl is set
            ' right after, so the base form has its reference before AddContextMenu runs.
            .AddControl(wcReturnAnalysis1)
            MyBase.RefControl = .wcReturnAnalysis1
            .wcReturnAnalysis1.Dock = System.Windows.Forms.DockStyle.Fill
            MyBase.AddContextMenu()
            'เพิ่มตรง หมายความว่าตอนที่load Control ขึ้นมา จะเรียกใช้ Properties นี้ให้เป็นสีสั่งปรับตามค่าที่ Set ไว้ได้เลย
            'ก่อนหน้านี้ เป็น code ที่ใส่ไว้ใน Backgroud worker  แล้ว เรียกใช้ property
            .AddSetColorControls()
        End With
    End Sub
#End Region
    ''' <summary>
    ''' Runs only when Authorize is True. It replaces ControlComboBoxs with a new one-item list
    ''' holding the control's combo box, so any list assigned earlier is discarded. Exceptions are
    ''' logged and not rethrown.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If (Authorize = True) Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcReturnAnalysis1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Load Control Last value or Initial value(Link)"
    ''' <summary>
    ''' Keeps the controller out of XML serialization of this module.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            ' Assigning a controller is what starts loading. LoadTemplate uses wcReturnAnalysis1,
            ' so NewControl must already have run. Otherwise the first use of the control throws
            ' inside LoadTemplate, and the exception is only logged.
            MyBase.Controller = value
            If Authorize = True Then
                LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Has two paths. With no saved group parameter, it seeds defaults from Controller.InitialValue
    ''' and adds fresh parameters. Otherwise it restores every value from the saved parameters. Both
    ''' paths end by copying the starting values into the Temp properties and loading the control.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            InitialSectors()
            ' In Visual Basic, comparing Nothing with "" gives True, so a missing parameter and an
            ' empty one both take this default path.
            If (Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP, Nothing) = "") Then
                If (Controller.InitialValue <> "") Then
                    ' Select Case True runs the first case whose condition is True. Sector keys
                    ' are therefore checked before industry keys, and only then are the fixed
                    ' index names tried.
                    Select Case True
                        Case dicSector.ContainsKey(Controller.InitialValue)
                            wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.Sector
                            wcReturnAnalysis1.Symbol = Controller.InitialValue
                        Case dicIndustry.ContainsKey(Controller.InitialValue)
                            wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.Industry
                            wcReturnAnalysis1.Symbol = Controller.InitialValue
                        Case Else
                            ' Only the fixed names are compared after ToUpper, so
                            ' strSETTHSIUseName, strSET50FFUseName and strSET100FFUseName match
                            ' only if they are upper-case themselves. Example: an initial value of
                            ' "set50" that is not a sector or industry key becomes the SET50
                            ' group, and Symbol is left unchanged. A value that matches nothing
                            ' leaves SymbolGroup as it was.
                            Select Case Controller.InitialValue.ToUpper
                                Case "SET"      'Sector
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SET
                                Case "SET50"    'Sector
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SET50
                                Case "SET100"
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SET100

                                Case "MAI"      'Sector
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.MAI

                                Case "SETHD"
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SETHD
                                Case "SET(NO DW)"
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SETNoDW
                                Case "DW"      'Sector
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.DW
                                Case "SSET"      'Sector
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SSET

                                Case "SETCLMV"      'Sector
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SETCLMV
                                Case "SETTHSI", strSETTHSIUseName
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SETTHSI
                                Case "SETWB"
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SETWB
                                Case "DR"      'Sector
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.DR
                                Case "DRX"      'Sector
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.DRX

                                Case "ETF"      'Sector
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.ETF
                                Case "L&I ETF"      'Sector
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.LI_ETF


                                Case strSET50FFUseName
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SET50FF
                                Case strSET100FFUseName
                                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SET100FF

                            End Select
                    End Select
                Else
                    ' With no initial value, the SET group is used.
                    wcReturnAnalysis1.SymbolGroup = prjReturnAnalysis.enumSymbolGroupType.SET
                End If
                ' The initial value is cleared so it is used only once. A later call that reaches
                ' this path again falls back to SET.
                Controller.InitialValue = ""
                ' Defaults for a new module are the Tickers graph, Period 2 and Realtime mode.
                wcReturnAnalysis1.GraphType = prjReturnAnalysis.enumGraphType.Tickers
                wcReturnAnalysis1.Period = 2
                wcReturnAnalysis1.Mode = prjReturnAnalysis.wcReturnAnalysis.enumMode.Realtime

                ' Enum values are stored as Integer with CInt so they can be assigned back to the
                ' enum properties in the restore path.
                Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP, CInt(wcReturnAnalysis1.SymbolGroup)))
                Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, wcReturnAnalysis1.Symbol))
                Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_GRAPHTYPE, CInt(wcReturnAnalysis1.GraphType)))
                Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_PERIOD, wcReturnAnalysis1.Period))
                Controller.Parameters.Add(Controller.ParameterBuilder(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, CInt(wcReturnAnalysis1.Mode)))
            Else
                With wcReturnAnalysis1
                    ' The saved values are converted to the property types implicitly. A value
                    ' that cannot be converted throws, the exception is logged, and the control is
                    ' then never loaded.
                    .SymbolGroup = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP, Nothing)
                    .Symbol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
                    CheckReplaceSymbol(.Symbol)
                    .GraphType = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_GRAPHTYPE, Nothing)
                    Dim Period As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, Nothing)
                    .Period = Period

                    ' When no mode was saved, it is derived from the period. Example: saved Period
                    ' "1" gives Realtime, and saved Period "3" gives Refresh.
                    If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, Nothing) = "" Then
                        If (.Period = 1) Then
                            .Mode = prjReturnAnalysis.wcReturnAnalysis.enumMode.Realtime
                        Else
                            .Mode = prjReturnAnalysis.wcReturnAnalysis.enumMode.Refresh
                        End If
                    Else
                        .Mode = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, Nothing)
                    End If

                    ' Dates are restored only on this path; the default path leaves them as the
                    ' control has them.
                    .StartDate = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_START_DATE, Nothing)
                    .EndDate = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_END_DATE, Nothing)

                End With
            End If
            ' Both paths meet here. The Temp copies hold the values the control starts with, taken
            ' just before the load call.
            wcReturnAnalysis1.SymbolGroupTemp = wcReturnAnalysis1.SymbolGroup
            wcReturnAnalysis1.SymbolTemp = wcReturnAnalysis1.Symbol
            wcReturnAnalysis1.PeriodTemp = wcReturnAnalysis1.Period
            ' The load completes through the LoadComplete event, whose handler saves the resulting
            ' state back into the controller.
            wcReturnAnalysis1.LoadControlReturnAnalysis()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Packs every sector as "Name;Id" pairs joined by "|" and hands the string to the control.
    ''' Example: sectors A with id 1 and B with id 2 build "A;1|B;2|", and the trailing "|" is then
    ''' removed to give "A;1|B;2". The pair order follows the enumeration order of dicSector.Values.
    ''' </summary>
    Private Sub InitialSectors()
        Dim strSector As String = ""
        Try
            If Authorize = True Then
                ' Without the control there is nothing to fill, so the method returns quietly.
                If wcReturnAnalysis1 Is Nothing Then Exit Sub

                If dicSector IsNot Nothing Then
                    Dim objSector As clsSector
                    For Each objSector In dicSector.Values

                        strSector &= objSector.Name & ";" & objSector.Id & "|"
                    Next
                End If

                ' An empty or missing dicSector leaves the string empty, so MainSectorList keeps
                ' whatever value it had before.
                If Not strSector = "" Then
                    ' Removes the single trailing "|" added by the last loop pass.
                    strSector = strSector.Substring(0, strSector.Length - 1)
                    wcReturnAnalysis1.MainSectorList = strSector
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Applies the controller's colors, font and link flags. Colors are stored as HTML color
    ''' strings and parsed with ColorTranslator.FromHtml. If a string fails to parse, the exception
    ''' skips the remaining font, link and menu updates and is only logged.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcReturnAnalysis1 Is Nothing Then Exit Sub
            With wcReturnAnalysis1
                .BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
                .GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
                .FontSize = Controller.FontSize
                .FontName = Controller.FontName
                MyBase.FormLink = Controller.Link1
                MyBase.FormLink2 = Controller.Link2
                MyBase.FormLink3 = Controller.Link3
                MyBase.FormLink4 = Controller.Link4
                ' Link menu items are matched by their displayed text against the resource
                ' strings. Each matched item shows image 3 when its link is on and no image when
                ' it is off. Items with any other text are left untouched.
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
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the shared color palette into the control. BgColor and GridColor are also set by
    ''' RefreshProperties from the controller, so whichever method runs last decides those two
    ''' colors.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            ' Exit Sub leaves the whole method, so MyBase.UpdateColor is skipped when the control
            ' does not exist yet. An exception inside the Try, by contrast, still reaches the base
            ' call below.
            If wcReturnAnalysis1 Is Nothing Then Exit Sub
            With wcReturnAnalysis1
                .UpColor = MainColor.Up
                .DownColor = MainColor.Down
                .VolumeColor = MainColor.Volume
                .ValueColor = mdlMain.MainColor.Value
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .NormalColor = MainColor.Normal
                .BgComboBoxColor = MainColor.BgColorComboBox
                .FontComboBoxColor = MainColor.FontColorComboBox
                .BgToolStripColor = mdlMain.MainColor.BgColorToolStrip
                .FontToolStripColor = mdlMain.MainColor.FontColorToolStrip
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        MyBase.UpdateColor()

    End Sub
#Region "UpdateDisplayVolume"
    Public Overrides Sub UpdateDisplayVolume()
        Try
            If wcReturnAnalysis1 Is Nothing Then Exit Sub
            ' The general display-volume option is converted by ConvertFlagOption before it is
            ' assigned to the control.
            wcReturnAnalysis1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Forwards menu clicks to the base handler unchanged.
    ''' </summary>
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    ''' <summary>
    ''' Chooses the remark label. It shows Refresh when Mode is Fixed, or when the graph is Tickers
    ''' or NVDR and Period is not 1, and Realtime in every other case. Example: Tickers with Period
    ''' 2 shows Refresh, while any other graph type with Period 2 outside Fixed mode shows Realtime.
    ''' </summary>
    Private Sub SetShowDescriptionText()
        Try
            Dim strDescription As String = ""
            If (wcReturnAnalysis1.Mode = prjReturnAnalysis.wcReturnAnalysis.enumMode.Fixed) OrElse ((wcReturnAnalysis1.GraphType = prjReturnAnalysis.enumGraphType.Tickers OrElse wcReturnAnalysis1.GraphType = prjReturnAnalysis.enumGraphType.NVDR) AndAlso wcReturnAnalysis1.Period <> 1) Then
                strDescription = "* Remark : Refresh Mode"
            Else
                strDescription = "* Remark : Realtime Mode"
            End If

            ' The button is created and added to ListButtons only once. Later calls just update
            ' its text, so repeated loads do not add duplicate buttons.
            If ToolButton Is Nothing Then
                ToolButton = New ButtonItem
                With ToolButton
                    .Text = strDescription
                    .isCheckbox = True
                    .isTitleText = True
                    .BackColor = Nothing
                    .BorderColor = Nothing
                    .FontOfText = New Font("Arial", 8)
                    .ForeColor = mdlMain.MainColor.FontRemark
                End With
                ListButtons.Add(ToolButton)
            Else
                ToolButton.Text = strDescription
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Stays Nothing until the first LoadComplete calls SetShowDescriptionText.
    ''' </summary>
    Private ToolButton As ButtonItem
    Private Sub wcReturnAnalysis1_Activated() Handles wcReturnAnalysis1.Activated
        ' Lets the base form mark this module as the active one.
        MyBase.Active()
    End Sub

    Private Sub wcReturnAnalysis1_DoubleClickGraph(ByVal Symbol As String) Handles wcReturnAnalysis1.DoubleClickGraph
        ' Only one link number is sent, and the lowest enabled link wins. If no link is on,
        ' LinkModuleNumber is -1 and nothing is sent.
        Try
            If FormLink = True Then
                mdlMain.LinkModuleNumber = 1
            ElseIf FormLink2 = True Then
                mdlMain.LinkModuleNumber = 2
            ElseIf FormLink3 = True Then
                mdlMain.LinkModuleNumber = 3
            ElseIf FormLink4 = True Then
                mdlMain.LinkModuleNumber = 4
            Else
                mdlMain.LinkModuleNumber = -1
            End If
            ' LinkModuleNumber is written to shared module state on every double-click, including
            ' the -1 case where nothing is sent.
            If (Not (mdlMain.LinkModuleNumber = -1)) Then
                ' If the worker is still busy with an earlier send, this double-click is dropped,
                ' not queued.
                If My.Forms.mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then
                    ' The worker receives "SET;" followed by the trimmed symbol.
                    My.Forms.mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET" & ";" & Symbol.Trim)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' The base handler runs first, then the remark label is updated. After that, all seven values
    ''' that LoadTemplate restores are saved under the same parameter keys, with enums stored as
    ''' Integer.
    ''' </summary>
    Private Sub wcReturnAnalysis1_LoadComplete(ByVal Symbol As String, TypeSymbol As String) Handles wcReturnAnalysis1.LoadComplete
        MyBase.LoadComplete(Symbol, TypeSymbol)
        SetShowDescriptionText()
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LISTGROUP, CInt(wcReturnAnalysis1.SymbolGroup))
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, wcReturnAnalysis1.Symbol)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_GRAPHTYPE, CInt(wcReturnAnalysis1.GraphType))
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_PERIOD, wcReturnAnalysis1.Period)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, CInt(wcReturnAnalysis1.Mode))
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_START_DATE, wcReturnAnalysis1.StartDate)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_END_DATE, wcReturnAnalysis1.EndDate)
    End Sub
    ''' <summary>
    ''' Enables the "open with" menu items according to where the symbol is found. Lookups use the
    ''' trimmed, upper-cased symbol. Not in dicSET or dicTFEXALL: all four items are disabled. Only
    ''' in dicTFEXALL: only Volume Analysis is enabled. In dicSET: all four are enabled.
    ''' </summary>
    Private Sub wcReturnAnalysis1_OpenWith(ByVal Symbol As String) Handles wcReturnAnalysis1.OpenWith
        If (Not mdlMain.dicSET.ContainsKey(Symbol.Trim.ToUpper) AndAlso Not mdlMain.dicTFEXALL.ContainsKey(Symbol.Trim.ToUpper)) Then
            MyBase.NetProfitToolStripMenuItem.Enabled = False
            MyBase.DividendAnalysisToolStripMenuItem.Enabled = False
            MyBase.FundamentalToolStripMenuItem.Enabled = False
            MyBase.VolumeAnalysisToolStripMenuItem.Enabled = False
        ElseIf Not mdlMain.dicSET.ContainsKey(Symbol.Trim.ToUpper) Then
            MyBase.NetProfitToolStripMenuItem.Enabled = False
            MyBase.DividendAnalysisToolStripMenuItem.Enabled = False
            MyBase.FundamentalToolStripMenuItem.Enabled = False
            MyBase.VolumeAnalysisToolStripMenuItem.Enabled = True
        Else
            MyBase.NetProfitToolStripMenuItem.Enabled = True
            MyBase.DividendAnalysisToolStripMenuItem.Enabled = True
            MyBase.FundamentalToolStripMenuItem.Enabled = True
            MyBase.VolumeAnalysisToolStripMenuItem.Enabled = True
        End If
        ' The base method receives the symbol as it was passed in, not the trimmed, upper-cased
        ' form used for the lookups.
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcReturnAnalysis1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcReturnAnalysis1.SendErrorMsg
        ' Hands the control's error reports to the base form's SendErrorMsg.
        MyBase.SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcReturnAnalysis1_StartGetWs(ByVal Symbol As String, TypeSymbol As String) Handles wcReturnAnalysis1.StartGetWs
        ' Forwards the symbol and its type unchanged to StartGetWs when the control starts a
        ' web-service request.
        StartGetWs(Symbol, TypeSymbol)
    End Sub

End Class
