' Hosts a revenue-analysis control inside a portal module and keeps the module's saved parameters
' in step with it. NewControl builds the control, gives it connection settings from
' mdlMain.MainConfig and the shared symbol list, and docks it. Setting Controller while Authorize
' is true runs LoadTemplate, which either restores saved parameters onto the control or, when no
' symbol was saved, seeds the parameters from the control, then calls LoadControl. Events raised
' by the control go to base-class helpers or are written back through Controller.SetParameter, so
' the saved template follows the shown symbol, year range and display choices. BackGroundProcess,
' UpdateColor and RefreshProperties refresh combo box items, colors and link menu images from
' shared settings.
Option Strict Off
Option Explicit On
Imports TorneRel.Windows.Forms

Public Class RevenueAnalysis
#Region "Variable"
#End Region

    Public Overrides Sub NewControl()
        Try
            With Me
                ' A fresh control is built on each call; because the handlers below use Handles on
                ' this field, assigning it here is what attaches them to the new instance.
                .wcRevenueAnalysis1 = New TorneRel.Windows.Forms.RevenueAnalysis.wcRevenueAnalysis

                .wcRevenueAnalysis1.Name = "wcRevenueAnalysis1"
                .wcRevenueAnalysis1.KeyAuth = mdlMain.MainConfig.UserID
                .wcRevenueAnalysis1.SetIProxy = mdlMain.MainConfig.Myproxy
                .wcRevenueAnalysis1.SetMyHttpVersion = mdlMain.MainConfig.ProtocalVersion
                .wcRevenueAnalysis1.SetMyKeepAlive = mdlMain.MainConfig.KeepAlive
                .wcRevenueAnalysis1.SetMySoapVersion = mdlMain.MainConfig.SoapVersion
                .wcRevenueAnalysis1.SetMyTimeOut = mdlMain.MainConfig.TimeoutWS
                .wcRevenueAnalysis1.URL = mdlMain.MainConfig.WebService
                .wcRevenueAnalysis1.bIsBuddhistDate = mdlMain.booBudistDate
                ' AddRange appends the shared symbol set to whatever the new control's list
                ' already holds.
                wcRevenueAnalysis1.oListOfSymbolSetMai.AddRange(arrSymbolListSet.ToArray)

                .wcRevenueAnalysis1.ContextMenuStrip = ContextMenuStrip1
                .AddControl(.wcRevenueAnalysis1)
                ' RefControl gives the base class a reference to the same control that was just
                ' added.
                RefControl = .wcRevenueAnalysis1
                .wcRevenueAnalysis1.Dock = DockStyle.Fill
                MyBase.AddContextMenu()
                UseQueue(1, False)

                ' Runs last because it reads the control's ComboBox, which exists only after the
                ' assignment above.
                AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub AddSetColorControls()
        Try
            ' When not authorized, ControlComboBoxs is left untouched; when authorized it is
            ' replaced by a new list holding only this control's combo box.
            If Authorize = True Then
                ControlComboBoxs = New List(Of System.Windows.Forms.ComboBox)
                ControlComboBoxs.Add(Me.wcRevenueAnalysis1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            ' An empty symbol always reaches the base handler. A non-empty symbol passes only if
            ' it equals SymbolList exactly; for example, with SymbolList "ABC" a message for "XYZ"
            ' jumps to the label and is dropped.
            If Symbol <> "" Then

                If wcRevenueAnalysis1.SymbolList <> Symbol Then GoTo line
            End If
            MyBase.DataInText(Text, MsgType, Symbol)
' Exit point for filtered messages; nothing runs between it and the end of the method.
line:
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub BackGroundProcess()
        Try

            ' Items are cleared first, so repeated background passes rebuild the list instead of
            ' adding duplicates.
            If wcRevenueAnalysis1 IsNot Nothing Then
                wcRevenueAnalysis1.ComboBox.Items.Clear()
                ' Only the exact value "N" loads the full symbol set; any other value, empty
                ' included, loads the set that excludes DW symbols.
                If mdlMain.MainGeneral.ExcludeDW = "N" Then
                    wcRevenueAnalysis1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    wcRevenueAnalysis1.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
                wcRevenueAnalysis1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps Controller out of XML serialization of this class.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Set(ByVal Value As ModuleController)
            ' The base value is stored first because LoadTemplate reads and writes parameters
            ' through Controller.
            MyBase.Controller = Value
            If Authorize = True Then
                LoadTemplate()

                ' Set only after the template loads, and only for authorized users; otherwise
                ' UnderConstruction keeps its previous value.
                Controller.UnderConstruction = False
            End If
        End Set
        Get
            Return MyBase.Controller
        End Get
    End Property

    Private Function GetInitialParameter() As String
        Dim strParam As String = ""
        Try
            ' Default of 5 applies when no permission entry exists for the feature or it has no
            ' DISPLAY_YEAR_RECORD parameter.
            wcRevenueAnalysis1.MaxDataYear = 5
            ' Permissions are looked up by the controller's FeatureTypeId.
            If dictPermission.ContainsKey(Controller.FeatureTypeId) = True Then
                Dim p As clsPermission
                p = dictPermission.Item(Controller.FeatureTypeId)
                If p IsNot Nothing Then
                    For Each itm As clsParameters In p.ParamList
                        Select Case itm.Name
                            Case "DISPLAY_YEAR_RECORD"
                                ' If several DISPLAY_YEAR_RECORD entries exist, the last one wins.
                                ' A non-numeric value makes CInt throw, which is logged and leaves
                                ' MaxDataYear at its prior value.
                                wcRevenueAnalysis1.MaxDataYear = CInt(itm.Value)
                        End Select
                    Next
                End If

                If strParam <> "" Then
                    strParam = strParam.Substring(0, strParam.Length - 1)
                    strParam = strParam
                End If

            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strParam
    End Function

    Public Overrides Sub LoadTemplate()
        Try

            ' Called for its effect on MaxDataYear before LoadControl runs; the returned string is
            ' not used here.
            GetInitialParameter()
            ' An empty parameter means false. Text CBool cannot read throws into the Catch, which
            ' also skips LoadControl at the end.
            If Controller.GetParameter(resModuleProperty.TEXT_SHOW_FISCAL_YEAR_END) <> "" Then

                wcRevenueAnalysis1.ShowFiscalYearEnd = CBool(Controller.GetParameter(resModuleProperty.TEXT_SHOW_FISCAL_YEAR_END))
            Else
                wcRevenueAnalysis1.ShowFiscalYearEnd = False

            End If

            ' A non-empty saved symbol list marks a template saved before, so every stored setting
            ' is restored; otherwise the first-use branch runs.
            If Controller.GetParameter(resModuleProperty.TEXT_SYMBOL_LIST) <> "" Then
                wcRevenueAnalysis1.SymbolList = Controller.GetParameter(resModuleProperty.TEXT_SYMBOL_LIST)
                wcRevenueAnalysis1.FromYear = Controller.GetParameter(resModuleProperty.TEXT_FROM_YEAR)
                wcRevenueAnalysis1.ToYear = Controller.GetParameter(resModuleProperty.TEXT_TO_YEAR)
                ' IsNumeric guards each CInt, so a missing or non-numeric value falls back to Cons
                ' for the value type and Quarter for the comparison.
                If IsNumeric(Controller.GetParameter(resModuleProperty.TEXT_TYPE_VALUE)) Then
                    wcRevenueAnalysis1.TypeValue = CInt(Controller.GetParameter(resModuleProperty.TEXT_TYPE_VALUE))
                Else
                    wcRevenueAnalysis1.TypeValue = TorneRel.Windows.Forms.RevenueAnalysis.DisplayValue.Cons
                End If
                If IsNumeric(Controller.GetParameter(resModuleProperty.TEXT_TYPE_COMPARE)) Then
                    wcRevenueAnalysis1.TypeCompare = CInt(Controller.GetParameter(resModuleProperty.TEXT_TYPE_COMPARE))
                Else
                    wcRevenueAnalysis1.TypeCompare = TorneRel.Windows.Forms.RevenueAnalysis.CompareBy.Quarter
                End If
                ' Only the exact text "True", which Boolean.ToString writes when saving, turns on
                ' 3D mode.
                If Controller.GetParameter(resModuleProperty.TEXT_MODE_DISPLAY) = "True" Then
                    wcRevenueAnalysis1.DisplayMode3D = True
                Else
                    wcRevenueAnalysis1.DisplayMode3D = False
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_MODE_COLOR) <> "" Then
                    ' CByte throws for non-numeric text or values outside 0 to 255, and the Catch
                    ' then skips LoadControl.
                    wcRevenueAnalysis1.DisplayModeColor = CByte(Controller.GetParameter(resModuleProperty.TEXT_MODE_COLOR))
                End If

            Else
                ' InitialValue, when present, seeds both the active and temporary symbol lists.
                If Controller.InitialValue <> "" Then
                    wcRevenueAnalysis1.SymbolList = Controller.InitialValue
                    wcRevenueAnalysis1.TempSymbolList = Controller.InitialValue
                End If
                ' Parameters are saved from the control's current values before the resets below,
                ' so the stored template holds those values while the control itself is set to
                ' Cons, Quarter, 2D and color 0. Moving the resets above these calls would store
                ' the defaults instead.
                Controller.SetParameter(resModuleProperty.TEXT_SYMBOL_LIST, wcRevenueAnalysis1.SymbolList)
                Controller.SetParameter(resModuleProperty.TEXT_FROM_YEAR, wcRevenueAnalysis1.FromYear)
                Controller.SetParameter(resModuleProperty.TEXT_TO_YEAR, wcRevenueAnalysis1.ToYear)
                Controller.SetParameter(resModuleProperty.TEXT_TYPE_VALUE, CStr(wcRevenueAnalysis1.TypeValue))
                Controller.SetParameter(resModuleProperty.TEXT_TYPE_COMPARE, CStr(wcRevenueAnalysis1.TypeCompare))
                Controller.SetParameter(resModuleProperty.TEXT_MODE_DISPLAY, wcRevenueAnalysis1.DisplayMode3D.ToString())
                Controller.SetParameter(resModuleProperty.TEXT_MODE_COLOR, wcRevenueAnalysis1.DisplayModeColor.ToString())
                wcRevenueAnalysis1.TypeValue = TorneRel.Windows.Forms.RevenueAnalysis.DisplayValue.Cons
                wcRevenueAnalysis1.TypeCompare = TorneRel.Windows.Forms.RevenueAnalysis.CompareBy.Quarter
                wcRevenueAnalysis1.DisplayMode3D = False
                wcRevenueAnalysis1.DisplayModeColor = 0
            End If

            ' Reached on both branches, so the control loads only after all settings are applied.
            wcRevenueAnalysis1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Overridden with an empty body, so no base flash update runs for this module.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If wcRevenueAnalysis1 IsNot Nothing Then
            ' ConvertFlagOption turns the shared AutoComplete flag into the control's setting.
            wcRevenueAnalysis1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    Public Overrides Sub RefreshProperties()
        Try
            ' Guards calls that arrive before NewControl has created the control.
            If wcRevenueAnalysis1 Is Nothing Then Exit Sub
            ' FromHtml throws on text it cannot parse; the Catch then skips font and link updates
            ' too.
            wcRevenueAnalysis1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcRevenueAnalysis1.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            wcRevenueAnalysis1.FontSize = CInt(Controller.FontSize)
            wcRevenueAnalysis1.FontName = Controller.FontName
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            ' Link items are matched by menu text; each gets ImageList1.Images(3) when its link
            ' flag is on and no image when off, while other items are not touched.
            For Each itm As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case itm.Text
                    Case resContextMenu.TEXT_MENU_LINK_1
                        If FormLink = True Then
                            itm.Image = ImageList1.Images(3)
                        Else
                            itm.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 = True Then
                            itm.Image = ImageList1.Images(3)
                        Else
                            itm.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 = True Then
                            itm.Image = ImageList1.Images(3)
                        Else
                            itm.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 = True Then
                            itm.Image = ImageList1.Images(3)
                        Else
                            itm.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub UpdateColor()
        Try
            ' Guards calls that arrive before NewControl has created the control.
            If wcRevenueAnalysis1 Is Nothing Then Exit Sub
            With wcRevenueAnalysis1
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
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString() & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' Outside the Try, so the base color update runs even if an assignment above failed.
        MyBase.UpdateColor()
    End Sub
    Private Sub wcRevenueAnalysis1_Activated() Handles wcRevenueAnalysis1.Activated
        ' Activating the control marks this module active through the base class.
        MyBase.Active()
    End Sub

    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcRevenueAnalysis1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcRevenueAnalysis1_ItemChange(ByVal Symbol As String) Handles wcRevenueAnalysis1.ItemChange
        ' Only the symbol is saved here; the other settings are saved when loading completes.
        Controller.SetParameter(resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
    End Sub

    Private Sub wcRevenueAnalysis1_SendErrorMsg(SubName As String, ErrorMsg As String) Handles wcRevenueAnalysis1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcRevenueAnalysis1_StartGetWs(Symbol As String, TypeSymbol As String) Handles wcRevenueAnalysis1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    Private Sub wcRevenueAnalysis1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcRevenueAnalysis1.LoadComplete
        ' The base completion handler runs first, then every setting is persisted so the saved
        ' template matches what was just loaded.
        LoadComplete(Symbol, TypeSymbol)
        Controller.SetParameter(resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Controller.SetParameter(resModuleProperty.TEXT_FROM_YEAR, wcRevenueAnalysis1.FromYear)
        Controller.SetParameter(resModuleProperty.TEXT_TO_YEAR, wcRevenueAnalysis1.ToYear)
        Controller.SetParameter(resModuleProperty.TEXT_TYPE_VALUE, CStr(wcRevenueAnalysis1.TypeValue))
        Controller.SetParameter(resModuleProperty.TEXT_TYPE_COMPARE, CStr(wcRevenueAnalysis1.TypeCompare))
        Controller.SetParameter(resModuleProperty.TEXT_MODE_DISPLAY, wcRevenueAnalysis1.DisplayMode3D.ToString())
        Controller.SetParameter(resModuleProperty.TEXT_MODE_COLOR, wcRevenueAnalysis1.DisplayModeColor.ToString())
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    Private Sub wcRevenueAnalysis1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcRevenueAnalysis1.Drag
        ' Drag data is passed to the main application form with the symbol and its color.
        frmMainAppRef.Drag(Symbol, Color)
    End Sub


    Private Sub wcRevenueAnalysis1_EnableLoading() Handles wcRevenueAnalysis1.EnableLoading
        ' Shows the base loading indicator while the control fetches data, once the control
        ' exists.
        If wcRevenueAnalysis1 IsNot Nothing Then SetShowLoading()
    End Sub

    Private Sub wcRevenueAnalysis1_Disableloading() Handles wcRevenueAnalysis1.Disableloading
        ' Hides the base loading indicator when the control reports that loading has finished.
        If wcRevenueAnalysis1 IsNot Nothing Then SetHideLoading()
    End Sub

    Private Sub wcRevenueAnalysis1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcRevenueAnalysis1.MouseLeaveColumn
        If wcRevenueAnalysis1 Is Nothing Then Exit Sub
        ' Column tooltips are handled by the portal form rather than by this module.
        My.Forms.mdiPortal.MouseLeaveColumn(bTooltimActive)
    End Sub

    Private Sub wcRevenueAnalysis1_MouseOverColumn(ByVal strColumn As String) Handles wcRevenueAnalysis1.MouseOverColumn
        If wcRevenueAnalysis1 Is Nothing Then Exit Sub
        ' The control's PictureBox is passed along with the column name for the portal's tooltip.
        My.Forms.mdiPortal.MouseOverColumn(wcRevenueAnalysis1.PictureBox, strColumn)
    End Sub


    Private Sub wcRevenueAnalysis1_ShowFiscal(ByVal bShowFiscal As Boolean) Handles wcRevenueAnalysis1.ShowFiscal
        ' CStr of a Boolean gives "True" or "False", which CBool in LoadTemplate reads back.
        Controller.SetParameter(resModuleProperty.TEXT_SHOW_FISCAL_YEAR_END, CStr(bShowFiscal))
    End Sub

End Class
