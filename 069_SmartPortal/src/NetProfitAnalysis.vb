' Hosts a net-profit analysis control inside a portal module, wiring it to shared configuration,
' symbol lists, colors and a ModuleController that stores its settings. NewControl builds and
' configures the control; assigning Controller then runs LoadTemplate, which either restores saved
' parameters into the control or seeds the controller from the control's current values, and
' finally calls LoadControl. Events raised by the control are forwarded to base-class handlers or
' written back to the controller, so the saved parameters follow what the user last loaded.
' NewControl has to run before Controller is assigned, because LoadTemplate uses
' wcNetProfitAnalysis1 without a null check and would only log the failure.
Imports System.Xml.Serialization
Imports prjNetProfitAnalysis
Public Class NetProfitAnalysis
    Inherits frmMainModule

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to it; it stays Nothing until
    ''' NewControl runs, which is why several overrides test for Nothing first.
    ''' </summary>
    Friend WithEvents wcNetProfitAnalysis1 As wcNetProfitAnalysis

    ''' <summary>
    ''' Copies the web-service connection settings from MainConfig into a new control, hands it the
    ''' shared autocomplete source, context menu and symbol list, then registers it with the base
    ''' class through AddControl and RefControl. An exception part way through is logged and leaves
    ''' the control partly configured.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcNetProfitAnalysis1 = New wcNetProfitAnalysis
                .wcNetProfitAnalysis1.Name = "wcNetProfitAnalysis1"
                .wcNetProfitAnalysis1.KeyAuth = MainConfig.UserID
                .wcNetProfitAnalysis1.SetIProxy = MainConfig.Myproxy
                .wcNetProfitAnalysis1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcNetProfitAnalysis1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcNetProfitAnalysis1.SetMySoapVersion = MainConfig.SoapVersion
                .wcNetProfitAnalysis1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcNetProfitAnalysis1.URL = MainConfig.WebService
                .wcNetProfitAnalysis1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
                .wcNetProfitAnalysis1.ContextMenuStrip = ContextMenuStrip1
                ' The symbol list is copied in once here; later changes to arrSymbolListSet reach
                ' only the combo box items, through BackGroundProcess.
                .wcNetProfitAnalysis1.oListOfSymbolSetMai.AddRange(arrSymbolListSet.ToArray)
                .AddControl(.wcNetProfitAnalysis1)
                RefControl = .wcNetProfitAnalysis1
                .wcNetProfitAnalysis1.Dock = DockStyle.Fill
                MyBase.AddContextMenu()
                UseQueue(1, False)
                AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' When authorized, replaces the base class's ControlComboBoxs with a new list holding only
    ''' this module's combo box; when not authorized the existing list is left untouched.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcNetProfitAnalysis1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Filters incoming text before the base class sees it: messages CheckMsg rejects are dropped,
    ''' and a message for a specific symbol is dropped unless it equals SymbolList. For example,
    ''' with SymbolList "ABC" a message for "XYZ" is ignored, while one with an empty symbol always
    ''' passes.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If CheckMsg(MsgType) = False Then Exit Sub
            If Symbol <> "" Then
                If wcNetProfitAnalysis1.SymbolList <> Symbol Then Exit Sub
            End If
            MyBase.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the combo box items from scratch; ExcludeDW equal to "N" gives the full symbol
    ''' list, and any other value gives the list with those entries excluded.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcNetProfitAnalysis1 IsNot Nothing Then
                wcNetProfitAnalysis1.ComboBox.Items.Clear()
                If MainGeneral.ExcludeDW = "N" Then
                    wcNetProfitAnalysis1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    wcNetProfitAnalysis1.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The setter stores the controller in the base class first because LoadTemplate reads its
    ''' parameters through the Controller getter; UnderConstruction is cleared only after an
    ''' authorized template load.
    ''' </summary>
    <XmlIgnore()> Public Overrides Property Controller() As ModuleController
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then
                LoadTemplate()
                Controller.UnderConstruction = False
            End If
        End Set
        Get
            Return MyBase.Controller
        End Get
    End Property

    Private Function GetInitialParameter() As String
        Dim InitialParam As String = ""
        Dim Perm As clsPermission
        Dim Param As clsParameters
        Try
            ' Five years is the fallback when there is no permission entry for this feature or it
            ' carries no DISPLAY_YEAR_RECORD parameter; a parameter value of "10" would give
            ' MaxDataYear 10, and if the name repeats the last one wins.
            wcNetProfitAnalysis1.MaxDataYear = 5
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                Perm = dictPermission(Controller.FeatureTypeId)
                If Perm IsNot Nothing Then
                    For Each Param In Perm.ParamList
                        Select Case Param.Name
                            Case "DISPLAY_YEAR_RECORD"
                                wcNetProfitAnalysis1.MaxDataYear = Param.Value
                        End Select
                    Next
                End If
                If InitialParam <> "" Then
                    InitialParam = InitialParam.Substring(0, InitialParam.Length - 1)
                    InitialParam = InitialParam
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return InitialParam
    End Function
    ''' <summary>
    ''' A saved symbol list decides the branch: with one, every saved setting is restored into the
    ''' control; without one, the controller is seeded from the control so later loads find values.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            GetInitialParameter()
            ' The saved string is converted implicitly to Boolean, so it must be a value such as
            ' "True" or "False"; an empty parameter means the fiscal year end is hidden.
            If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SHOW_FISCAL_YEAR_END, Nothing) <> "" Then
                wcNetProfitAnalysis1.ShowFiscalYearEnd = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SHOW_FISCAL_YEAR_END, Nothing)
            Else
                wcNetProfitAnalysis1.ShowFiscalYearEnd = False
            End If
            If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing) <> "" Then
                wcNetProfitAnalysis1.SymbolList = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
                wcNetProfitAnalysis1.FromYear = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FROM_YEAR, Nothing)
                wcNetProfitAnalysis1.ToYear = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TO_YEAR, Nothing)
                ' The saved display type is used only when numeric, otherwise NetProfit; the
                ' comparison type below follows the same rule with Growth as its fallback.
                If IsNumeric(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TYPE_VALUE, Nothing)) = True Then
                    wcNetProfitAnalysis1.TypeValue = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TYPE_VALUE, Nothing)
                Else
                    wcNetProfitAnalysis1.TypeValue = DisplayValue.NetProfit
                End If
                If IsNumeric(Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TYPE_COMPARE, Nothing)) = True Then
                    wcNetProfitAnalysis1.TypeCompare = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TYPE_COMPARE, Nothing)
                Else
                    wcNetProfitAnalysis1.TypeCompare = CInt(CompareBy.Growth)
                End If
                ' Only the exact string "True" turns on the 3D mode, matching the
                ' DisplayMode3D.ToString value written by LoadComplete.
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, Nothing) = "True" Then
                    wcNetProfitAnalysis1.DisplayMode3D = True
                Else
                    wcNetProfitAnalysis1.DisplayMode3D = False
                End If
                ' An empty saved color leaves the control's current DisplayModeColor in place.
                If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_COLOR, Nothing) <> "" Then
                    wcNetProfitAnalysis1.DisplayModeColor = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_MODE_COLOR, Nothing)
                End If
            Else
                ' The controller's initial value, when given, becomes both the active and the
                ' temporary symbol list before being saved.
                If Controller.InitialValue <> "" Then wcNetProfitAnalysis1.SymbolList = Controller.InitialValue : wcNetProfitAnalysis1.TempSymbolList = Controller.InitialValue
                ' These writes capture whatever the control holds at this moment, before the four
                ' display settings are reset to their defaults below, so the controller keeps the
                ' earlier values.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, wcNetProfitAnalysis1.SymbolList)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FROM_YEAR, wcNetProfitAnalysis1.FromYear)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TO_YEAR, wcNetProfitAnalysis1.ToYear)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TYPE_VALUE, wcNetProfitAnalysis1.TypeValue)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TYPE_COMPARE, wcNetProfitAnalysis1.TypeCompare)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, wcNetProfitAnalysis1.DisplayMode3D.ToString)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_COLOR, wcNetProfitAnalysis1.DisplayModeColor.ToString)
                wcNetProfitAnalysis1.TypeValue = DisplayValue.NetProfit
                wcNetProfitAnalysis1.TypeCompare = CompareBy.Growth
                wcNetProfitAnalysis1.DisplayMode3D = False
                wcNetProfitAnalysis1.DisplayModeColor = 0
            End If
            ' Runs after either branch so the control loads with its settings already in place.
            wcNetProfitAnalysis1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Public Overrides Sub UpdateFlash()

    End Sub
    ''' <summary>
    ''' Applies the general autocomplete flag through ConvertFlagOption; does nothing until
    ''' NewControl has created the control.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
        If wcNetProfitAnalysis1 IsNot Nothing Then
            wcNetProfitAnalysis1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    ''' <summary>
    ''' Applies the controller's HTML color strings and font to the control, copies the four link
    ''' flags into the base-class fields, and marks each matching link menu item with image 3 when
    ''' its link is on or clears the image when off. Items are matched by their text against the
    ''' resource strings, so other items are left alone. BgColor and GridColor are also set by
    ''' UpdateColor, so whichever runs last decides them.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Dim Toolstrip As ToolStripItem
        Try
            If wcNetProfitAnalysis1 IsNot Nothing Then
                wcNetProfitAnalysis1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
                wcNetProfitAnalysis1.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
                wcNetProfitAnalysis1.FontSize = Controller.FontSize
                wcNetProfitAnalysis1.FontName = Controller.FontName
                FormLink = Controller.Link1
                FormLink2 = Controller.Link2
                FormLink3 = Controller.Link3
                FormLink4 = Controller.Link4
                For Each Toolstrip In LinkToolStripMenuItem.DropDownItems
                    Select Case Toolstrip.Text
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                            If FormLink Then
                                Toolstrip.Image = ImageList1.Images(3)
                            Else
                                Toolstrip.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                            If FormLink2 Then
                                Toolstrip.Image = ImageList1.Images(3)
                            Else
                                Toolstrip.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                            If FormLink3 Then
                                Toolstrip.Image = ImageList1.Images(3)
                            Else
                                Toolstrip.Image = Nothing
                            End If
                        Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                            If FormLink4 Then
                                Toolstrip.Image = ImageList1.Images(3)
                            Else
                                Toolstrip.Image = Nothing
                            End If
                    End Select
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Pushes the shared MainColor palette onto the control. Exit Sub leaves the whole method, so
    ''' MyBase.UpdateColor is skipped when the control does not exist yet, while an exception in an
    ''' assignment is logged and the base update still runs.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcNetProfitAnalysis1 Is Nothing Then Exit Sub
            With wcNetProfitAnalysis1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .SubHeaderBgColor = MainColor.SubHeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .HighLightColor = MainColor.HighLight
                .NormalColor = MainColor.Normal
                .BgComboBoxColor = MainColor.BgColorComboBox
                .FontComboBoxColor = MainColor.FontColorComboBox
                .BgToolStripColor = MainColor.BgColorToolStrip
                .FontToolStripColor = MainColor.FontColorToolStrip
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub
    ''' <summary>
    ''' Activation inside the control marks this module as the active one in the base class.
    ''' </summary>
    Private Sub wcNetProfitAnalysis1_Activated() Handles wcNetProfitAnalysis1.Activated
        MyBase.Active()
    End Sub
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcNetProfitAnalysis1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    ''' <summary>
    ''' The symbol is saved as soon as the selection changes, before its data has finished loading.
    ''' </summary>
    Private Sub wcNetProfitAnalysis1_ItemChange(ByVal Symbol As String) Handles wcNetProfitAnalysis1.ItemChange
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
    End Sub

    Private Sub wcNetProfitAnalysis1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcNetProfitAnalysis1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcNetProfitAnalysis1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcNetProfitAnalysis1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub
    ''' <summary>
    ''' After the base class handles completion, every display setting is written back to the
    ''' controller, so the next LoadTemplate takes its restore branch with these values.
    ''' </summary>
    Private Sub wcNetProfitAnalysis1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcNetProfitAnalysis1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FROM_YEAR, wcNetProfitAnalysis1.FromYear)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TO_YEAR, wcNetProfitAnalysis1.ToYear)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TYPE_VALUE, wcNetProfitAnalysis1.TypeValue)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TYPE_COMPARE, wcNetProfitAnalysis1.TypeCompare)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_DISPLAY, wcNetProfitAnalysis1.DisplayMode3D.ToString)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_MODE_COLOR, wcNetProfitAnalysis1.DisplayModeColor.ToString)
    End Sub
    ''' <summary>
    ''' Delegates to the base implementation.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub
    ''' <summary>
    ''' Passes drag requests with their symbol and color on to the main application form.
    ''' </summary>
    Private Sub wcNetProfitAnalysis1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcNetProfitAnalysis1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' Shows the base class's loading indicator while the control fetches data.
    ''' </summary>
    Private Sub wcNetProfitAnalysis1_EnableLoading() Handles wcNetProfitAnalysis1.EnableLoading
        If wcNetProfitAnalysis1 IsNot Nothing Then SetShowLoading()
    End Sub

    ''' <summary>
    ''' Hides the loading indicator again once the control signals it is done.
    ''' </summary>
    Private Sub wcNetProfitAnalysis1_Disableloading() Handles wcNetProfitAnalysis1.Disableloading
        If wcNetProfitAnalysis1 IsNot Nothing Then SetHideLoading()
    End Sub

    ''' <summary>
    ''' Forwards the tooltip state to the portal when the pointer leaves a column.
    ''' </summary>
    Private Sub wcNetProfitAnalysis1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcNetProfitAnalysis1.MouseLeaveColumn
        If wcNetProfitAnalysis1 IsNot Nothing Then mdiPortal.MouseLeaveColumn(bTooltimActive)
    End Sub

    ''' <summary>
    ''' The control's PictureBox is passed so the portal can place the column tooltip over the
    ''' chart.
    ''' </summary>
    Private Sub wcNetProfitAnalysis1_MouseOverColumn(ByVal strColumn As String) Handles wcNetProfitAnalysis1.MouseOverColumn
        If wcNetProfitAnalysis1 IsNot Nothing Then mdiPortal.MouseOverColumn(wcNetProfitAnalysis1.PictureBox, strColumn)
    End Sub

    ''' <summary>
    ''' Saves the fiscal-year-end choice in the controller, where LoadTemplate reads it back.
    ''' </summary>
    Private Sub wcNetProfitAnalysis1_ShowFiscal(ByVal bShowFiscal As Boolean) Handles wcNetProfitAnalysis1.ShowFiscal
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SHOW_FISCAL_YEAR_END, bShowFiscal)
    End Sub

End Class
