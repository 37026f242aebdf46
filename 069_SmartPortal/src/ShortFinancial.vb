' Hosts a prjShortFinancial.wcShortFinancial control inside the portal's module frame, sets it up
' from the shared MainConfig connection settings, and keeps its symbol list, year range and row
' list in step with the module's Controller parameters. NewControl builds and docks the control.
' Assigning Controller, when Authorize is true, runs LoadTemplate, which first applies permission
' parameters through SetParamPermission and then restores the saved symbol and years before
' calling LoadControl. Events raised by the control are forwarded to base-class or main-form
' handlers, and ItemChanged writes each new choice back into Controller so the next LoadTemplate
' restores it. Colors, fonts and link flags are pushed in separately by UpdateColor and
' RefreshProperties.
Imports System.Reflection

Public Class ShortFinancial
    Inherits frmMainModule

    ''' <summary>
    ''' Setting button filled in by DisplaySettingButton; kept as a field so a single instance is
    ''' added to ListButtons and wired to tsmenuShortFinTool_Click.
    ''' </summary>
    Private ToolButton As New ButtonItem

    ''' <summary>
    ''' Permission parameter names recognised by SetParamPermission; parameter names are upper-cased
    ''' before comparison with these member names, so the match ignores case.
    ''' </summary>
    Public Enum ParameterString
        DISPLAY_ADVANCE_MODE
        TEXT_DEFAULT_COLUMN
        TEXT_MAX_COLUMN
        TEXT_MAX_COLUMN_QUARTER
        DISPLAY_SPECIAL_DATA
        DISPLAY_TREND_GRAPH
        TEXT_MODE_SPECIAL_DATA
    End Enum

    ''' <summary>
    ''' Creates the control and copies connection settings from MainConfig before the control is
    ''' added to the form. Symbol lists and auto-complete are set before docking and AddControl, and
    ''' AddSetColorControls runs last because it reads the control's ComboBox.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcShortFinancial1 = New prjShortFinancial.wcShortFinancial()
                .wcShortFinancial1.Name = "wcShortFinancial"
                .wcShortFinancial1.KeyAuth = MainConfig.UserID
                .wcShortFinancial1.SetIProxy = MainConfig.Myproxy
                .wcShortFinancial1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcShortFinancial1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcShortFinancial1.SetMySoapVersion = MainConfig.SoapVersion
                .wcShortFinancial1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcShortFinancial1.URL = MainConfig.WebService
                .wcShortFinancial1.IsBuddhistDate = booBudistDate

                SetCheckAutoCompleteSymbolLists()
                UpdateAutoComplete()
                .wcShortFinancial1.ContextMenuStrip = ContextMenuStrip1
                .wcShortFinancial1.Dock = DockStyle.Fill

                .AddControl(.wcShortFinancial1)
                Me.RefControl = .wcShortFinancial1

                Call MyBase.AddContextMenu()

                Call AddSetColorControls()
            End With
        Catch ex As Exception
            ' A failure is logged with the declaring type, method signature, message and line
            ' number instead of being rethrown; the later members that check wcShortFinancial1 for
            ' Nothing cover the case where creation failed.
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetCheckAutoCompleteSymbolLists()
        Try
            ' Called at creation and again from BackGroundProcess after the ComboBox has been
            ' refilled.
            wcShortFinancial1.CheckAutoCompleteSymbolLists = arrSymbolListSet
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub AddSetColorControls()
        Try
            ' Only authorized modules register the control's ComboBox; the list is replaced rather
            ' than appended to, so any earlier entries are dropped.
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcShortFinancial1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Public Overrides Sub BackGroundProcess()
        Try
            If Not wcShortFinancial1 Is Nothing Then
                ' Cleared first so repeated background refreshes don't duplicate symbols.
                wcShortFinancial1.ComboBox.Items.Clear()
                ' ExcludeDW of "N" shows the full arrSymbolListSet; any other value, empty
                ' included, uses arrSymbolListSetMaiExcludeDW.
                If MainGeneral.ExcludeDW = "N" Then
                    wcShortFinancial1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray())
                Else
                    wcShortFinancial1.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray())
                End If
                wcShortFinancial1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
                ' The control's check list is set to the full arrSymbolListSet, even when the
                ' ComboBox was filled from the excluding list.
                Call SetCheckAutoCompleteSymbolLists()
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Not serialized to XML. The base stores the controller before LoadTemplate runs, because
    ''' LoadTemplate reads all of its parameters through Controller.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore>
    Public Overrides Property Controller As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(value As ModuleController)
            MyBase.Controller = value
            ' Only authorized modules load the template and clear UnderConstruction.
            If Authorize Then
                Call LoadTemplate()
                Controller.UnderConstruction = False
            End If

        End Set
    End Property

    ''' <summary>
    ''' Applies this feature's parameters from dictPermission to the control. When FeatureTypeID has
    ''' no entry, nothing is changed except the ModeSpecialData fallback below.
    ''' </summary>
    Private Sub SetParamPermission()
        Try
            If dictPermission.ContainsKey(FeatureTypeID) Then
                Dim clsParamTmp As clsParameters = Nothing

                For I As Integer = 0 To dictPermission(FeatureTypeID).ParamList.Count - 1
                    clsParamTmp = dictPermission(FeatureTypeID).ParamList(I)
                    Select Case clsParamTmp.Name.ToUpper
                        Case ParameterString.DISPLAY_ADVANCE_MODE.ToString.ToUpper
                            ' The value is converted to Double, so "0" and "0.0" give Basic, "1"
                            ' gives Advance and any other number, such as 2, gives None. A
                            ' non-numeric value throws, which ends the loop in the Catch and
                            ' leaves later parameters unapplied.
                            If CType(clsParamTmp.Value, Double) = 0 Then
                                wcShortFinancial1.DisplayAdvanceMode = prjShortFinancial.enumPermission.Basic
                            ElseIf CType(clsParamTmp.Value, Double) = 1 Then
                                wcShortFinancial1.DisplayAdvanceMode = prjShortFinancial.enumPermission.Advance
                            Else
                                wcShortFinancial1.DisplayAdvanceMode = prjShortFinancial.enumPermission.None
                            End If
                        Case ParameterString.TEXT_DEFAULT_COLUMN.ToString.ToUpper
                            If IsNumeric(clsParamTmp.Value) Then
                                ' Parsed through Double first so "5.0" is accepted; CInt rounds
                                ' half to even, so "4.5" becomes 4. Non-numeric values are
                                ' skipped.
                                wcShortFinancial1.DefaultColumn = CInt(CDbl(clsParamTmp.Value))
                            End If
                        Case ParameterString.TEXT_MAX_COLUMN_QUARTER.ToString.ToUpper
                            If IsNumeric(clsParamTmp.Value) Then
                                ' MaxColumn set here later decides the default FromYear in
                                ' LoadTemplate.
                                wcShortFinancial1.MaxColumn = CInt(CDbl(clsParamTmp.Value))
                            End If
                        Case ParameterString.DISPLAY_SPECIAL_DATA.ToString.ToUpper
                            ' Only "Y", in any case, turns the flag on; any other value leaves it
                            ' as it was rather than turning it off.
                            If clsParamTmp.Value.ToUpper = "Y" Then
                                wcShortFinancial1.SpecialData = True
                            End If
                        Case ParameterString.DISPLAY_TREND_GRAPH.ToString.ToUpper
                            If clsParamTmp.Value.ToUpper = "Y" Then
                                wcShortFinancial1.DisplayTrendGraph = True
                            End If
                        Case ParameterString.TEXT_MODE_SPECIAL_DATA.ToString.ToUpper
                            If IsNumeric(clsParamTmp.Value) Then
                                wcShortFinancial1.ModeSpecialData = clsParamTmp.Value
                            End If
                    End Select
                Next
            End If

            ' Zero here means no parameter set the mode, so it falls back to 1.
            If wcShortFinancial1.ModeSpecialData = 0 Then
                wcShortFinancial1.ModeSpecialData = 1
            End If

            ' Advance mode or special data marks the feature through UpdateSuperiorFeature; Basic
            ' or None without special data does not.
            If wcShortFinancial1.DisplayAdvanceMode = prjShortFinancial.enumPermission.Advance OrElse wcShortFinancial1.SpecialData Then
                UpdateSuperiorFeature(FeatureTypeID)
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Permissions are applied first because MaxColumn, which they may set, decides the default
    ''' year range below.
    ''' </summary>
    Public Overrides Sub LoadTemplate()

        Try

            Call SetParamPermission()

            Dim strHisSymbol As String
            Dim strHisFromYear As String
            Dim strHisToYear As String

            ' A saved symbol list takes priority; its years are read and repaired if they can't be
            ' assigned.
            If Not Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing) = "" Then
                wcShortFinancial1.SymbolList = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)

                Try
                    ' A missing or non-numeric saved year throws on assignment. The Catch derives
                    ' a default and stores it so the next load succeeds. With MaxColumn 5 the
                    ' range starts four years before the current year, covering five years
                    ' including it; with MaxColumn 0 or less it starts four years back.
                    wcShortFinancial1.FromYear = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FROM_YEAR, Nothing)
                Catch ex As Exception
                    If wcShortFinancial1.MaxColumn > 0 Then
                        wcShortFinancial1.FromYear = Now.Year - (wcShortFinancial1.MaxColumn - 1)
                    Else
                        wcShortFinancial1.FromYear = Now.Year - 4
                    End If
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FROM_YEAR, wcShortFinancial1.FromYear)
                End Try

                Try
                    wcShortFinancial1.ToYear = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TO_YEAR, Nothing)
                Catch ex As Exception
                    ' The default end year is one past the current year.
                    wcShortFinancial1.ToYear = Now.Year + 1
                    Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TO_YEAR, wcShortFinancial1.ToYear)
                End Try
            Else
                ' With no saved symbol list, Controller is seeded with the control's own current
                ' values.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, wcShortFinancial1.SymbolList)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FROM_YEAR, wcShortFinancial1.FromYear)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TO_YEAR, wcShortFinancial1.ToYear)
            End If

            strHisSymbol = ""
            strHisFromYear = ""
            strHisToYear = ""

            ' Read back after the branch above, so these hold either the saved values or the ones
            ' just written.
            strHisSymbol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            strHisFromYear = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_FROM_YEAR, Nothing)
            strHisToYear = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TO_YEAR, Nothing)

            If Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ROW_LIST, Nothing) <> "" Then
                wcShortFinancial1.ListRowDisplay = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_ROW_LIST, Nothing)
            End If

            ' Zero means neither the permissions nor the control supplied a value: DefaultColumn
            ' falls back to 3, and MaxColumn then falls back to DefaultColumn.
            If wcShortFinancial1.DefaultColumn = 0 Then
                wcShortFinancial1.DefaultColumn = 3
            End If

            If wcShortFinancial1.MaxColumn = 0 Then
                wcShortFinancial1.MaxColumn = wcShortFinancial1.DefaultColumn
            End If


            ' A saved symbol reapplies its stored years; CInt throws on a non-numeric year, which
            ' reaches the outer Catch and skips LoadControl.
            If strHisSymbol <> "" Then
                wcShortFinancial1.SymbolList = strHisSymbol
                wcShortFinancial1.FromYear = CInt(strHisFromYear)
                wcShortFinancial1.ToYear = CInt(strHisToYear)
            ElseIf Not Controller.InitialValue = "" Then
                wcShortFinancial1.SymbolList = Controller.InitialValue

                If wcShortFinancial1.MaxColumn > 0 Then
                    wcShortFinancial1.FromYear = Now.Year - (wcShortFinancial1.MaxColumn - 1)
                Else
                    wcShortFinancial1.FromYear = Now.Year - 4
                End If
                wcShortFinancial1.ToYear = Now.Year + 1
            End If

            ' Called last, once the symbol, years, rows and permission settings are all in place.
            wcShortFinancial1.LoadControl()

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub

    Public Overrides Sub UpdateFlash()

    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If Not wcShortFinancial1 Is Nothing Then
            ' Guarded for calls made when the control was never created.
            wcShortFinancial1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    Public Overrides Sub RefreshProperties()
        Try

            If wcShortFinancial1 Is Nothing Then Exit Sub
            ' Controller keeps colors as HTML strings; FromHtml turns, for example, "#000000" into
            ' black.
            wcShortFinancial1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcShortFinancial1.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            wcShortFinancial1.FontSize = Controller.FontSize
            wcShortFinancial1.FontName = Controller.FontName

            ' The link flags are cached in the base's FormLink fields. Each flag is shown by
            ' giving its menu item the image at index 3 of ImageList1, or no image when the flag
            ' is off.
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                ' Items are matched by their displayed resource text; items with any other text
                ' are left unchanged.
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
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the global MainColor palette onto the control. The base UpdateColor runs after the
    ''' Try, so it still runs when this part fails.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcShortFinancial1 Is Nothing Then Exit Sub
            With wcShortFinancial1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .NormalColor = MainColor.Normal
                .ValueColor = MainColor.Value
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SubHeaderBgColor = MainColor.SubHeaderBg
            End With
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub

    Public Overrides Sub UpdateController()
        Try
            ' Saves only the row list; the symbol and years are already stored as they change,
            ' through ItemChanged.
            Controller.SetParameter(My.Resources.resModuleProperty.TEXT_ROW_LIST, wcShortFinancial1.ListRowDisplay)
        Catch ex As Exception

        End Try
    End Sub

#Region "Popup Menu"

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    ''' <summary>
    ''' The base shows and hides the loading indicator in answer to the control's EnableLoading and
    ''' Disableloading events.
    ''' </summary>
    Private Sub wcShortFinancial1_Disableloading() Handles wcShortFinancial1.Disableloading
        If Not wcShortFinancial1 Is Nothing Then
            SetHideLoading()
        End If
    End Sub

    Protected Overloads Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcShortFinancial1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcShortFinancial1_Active() Handles wcShortFinancial1.Active
        MyBase.Active()
    End Sub

    Private Sub wcShortFinancial1_Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color) Handles wcShortFinancial1.Drag
        frmMainAppRef.Drag(strSymbol, Color)
    End Sub

    ''' <summary>
    ''' Each change of symbol or years is stored at once, and LoadTemplate reads these values back
    ''' on the next load.
    ''' </summary>
    Private Sub wcShortFinancial1_ItemChanged(ByVal Symbol As String, ByVal strFromYear As String, ByVal strToYear As String) Handles wcShortFinancial1.ItemChanged
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_FROM_YEAR, strFromYear)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TO_YEAR, strToYear)
    End Sub

    Private Sub wcShortFinancial1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcShortFinancial1.LoadComplete
        Call LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcShortFinancial1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcShortFinancial1.SendErrorMsg
        Call SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcShortFinancial1_StartGetWS(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcShortFinancial1.StartGetWS
        Call StartGetWs(Symbol, TypeSymbol)
    End Sub

    Private Sub wcShortFinancial1_EnableLoading() Handles wcShortFinancial1.EnableLoading
        If Not wcShortFinancial1 Is Nothing Then
            SetShowLoading()
        End If
    End Sub

    Private Sub wcShortFinancial1_MouseLeaveColumn(bTooltimActive As Boolean) Handles wcShortFinancial1.MouseLeaveColumn
        If Not wcShortFinancial1 Is Nothing Then
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    ''' <summary>
    ''' Column tooltips are handed to mdiPortal, together with the control's PictureBox and the
    ''' column name.
    ''' </summary>
    Private Sub wcShortFinancial1_MouseOverColumn(strColumn As String) Handles wcShortFinancial1.MouseOverColumn
        If Not wcShortFinancial1 Is Nothing Then
            mdiPortal.MouseOverColumn(wcShortFinancial1.PictureBox, strColumn)
        End If
    End Sub

#End Region
    ''' <summary>
    ''' The Setting button is added when the form is first shown, and the form is redrawn
    ''' afterwards.
    ''' </summary>
    Private Sub ShortFinancial_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call DisplaySettingButton()
            Me.Refresh()

        Catch ex As Exception

        End Try
    End Sub
#Region "Properties"
    ''' <summary>
    ''' Expected to run once per form: a second call would add ToolButton again and attach a second
    ''' Click handler.
    ''' </summary>
    Private Sub DisplaySettingButton()
        Try
            If Authorize Then
                With ToolButton
                    .myIconImage = My.Resources.Design
                    .Text = "Setting"
                    .IsDisplayIcon = True
                    .BackColor = Color.Black
                    .BorderColor = Color.DimGray
                    .FontOfText = New Font("arial", 8.0)
                    .ForeColor = Color.White
                End With

                AddHandler ToolButton.Click, AddressOf tsmenuShortFinTool_Click
                ListButtons.Add(ToolButton)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the control's settings form for authorized users only. The button itself is also added
    ''' only when authorized, so this check covers any other caller.
    ''' </summary>
    Public Sub tsmenuShortFinTool_Click(sender As Object, e As EventArgs)
        Try
            If Authorize Then
                wcShortFinancial1.ShowFormSetting()
            End If


        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region
End Class
