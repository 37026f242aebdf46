' Hosts one wcScanTopFundamental scan control inside a module window and connects it to the
' window's ModuleController, colour settings, saved profile files and events. Assigning Controller
' runs LoadTemplate. LoadTemplate builds the condition list either from the saved Conditions
' parameter or from this feature's permission records, then loads the control. Saved profiles are
' XML files in the user template folder. On Shown, InitialProfileProcess reads each top-level file
' into the control's Criteria. The control's AddProfile and RemoveProfile events write or delete
' those files, and SelectProfileChange and ItemChange copy the current choice back into Controller
' parameters. Condition lists travel as text: records are separated by "|" and each record has 13
' ";"-separated fields, and the background workers only pass their work back to the UI thread
' through Invoke.
Imports TorneRel.Windows.Forms
Imports TorneRel.Windows.Forms.ScanTopFundamental
Imports TorneRel.Libraries.Serialization
Imports SmartPortal.My.Resources

''' <summary>
''' A frmMainModule window that owns one wcScanTopFundamental control. Nearly every member logs
''' through AddErrorToLog instead of throwing, so a failure in one step leaves the form open with
''' whatever state was reached before it.
''' </summary>
Public Class ScanTopFundamental
    Inherits frmMainModule
    ''' <summary>
    ''' Created lazily by SetShowCriteriaText or SetShowDescriptionText, whichever runs first, and
    ''' added to ListButtons only when it is created; later calls only rewrite its Text, so the
    ''' remark button is never added twice.
    ''' </summary>
    Dim ToolButton As ButtonItem = Nothing
    ''' <summary>
    ''' Holds the fields of one condition row as strings; apart from strTag, each field names one of
    ''' the 13 ";"-separated positions that GetParamProfile joins per record, although the
    ''' declaration order here is not the record order.
    ''' </summary>
    Public Structure structParamScanTop
        Dim strSeq As String
        Dim strOption As String
        Dim eComparision As String
        Dim strValue1 As String
        Dim strValue2 As String
        Dim eSortType As String
        Dim strTag As String
        Dim bDisplay As String
        Dim ePermission As String
        Dim eControlType As String
        Dim strConditionList As String
        Dim bSortable As String
        Dim strValueList As String
        Dim strDisplay As String
    End Structure

    ''' <summary>
    ''' Stays Nothing until NewControl builds it. UpdateColor, RefreshProperties, UpdateFlash and
    ''' the init routines test for Nothing, while DataInText, AddProfile and InitialAutoCustomSource
    ''' use it directly and rely on their catch blocks to log the resulting exception.
    ''' </summary>
    Friend WithEvents wcScanTopFundamental1 As TorneRel.Windows.Forms.ScanTopFundamental.wcScanTopFundamental = Nothing
    ''' <summary>
    ''' Profile name, without folder or ".xml", that LoadSaveProfileProcess applies; GetParamProfile
    ''' reads this field to build the file path, and LoadSaveProfileProcess resets it to "" in its
    ''' Finally, so each value is applied at most once.
    ''' </summary>
    Dim strSaveProfile As String
    ''' <summary>
    ''' Member names are compared through ToString with upper-cased permission parameter names in
    ''' InitialParameter and GetParamForOldTemplate, so each name must match the permission data
    ''' exactly; a renamed member makes that parameter fall into the condition-record path instead.
    ''' </summary>
    Public Enum ParameterString
        TEXT_DEFAULT_ROWS
        TEXT_DEFAULT_DIVIDEND
        TEXT_DEFAULT_PBV
        TEXT_DEFAULT_PE
        TEXT_DEFAULT_AVGVAL5
        TEXT_DEFAULT_PROFILE_NAME
    End Enum
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies every entry of the shared MainColor palette onto the control, then lets the base
    ''' class apply its own colours; while the control does not exist, Exit Sub also skips
    ''' MyBase.UpdateColor.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcScanTopFundamental1 Is Nothing Then Exit Sub
            With wcScanTopFundamental1
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .ValueColor = MainColor.Value
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .HeaderBgColor = MainColor.HeaderBg
                .SortHeaderBgColor = MainColor.SortHeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .FlashColor = MainColor.Flash
                .SubHeaderBgColor = MainColor.SubHeaderBg
            End With
            MyBase.UpdateColor()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The empty-symbol test comes first, so an empty Symbol short-circuits before the dictionary
    ''' lookup; messages of any other type, or for symbols not present in the control's dictSymbols,
    ''' are dropped here and never reach the base handler.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)

        Try
            'ถ้าเป็น  LE และ ต้อง Install
            If Symbol <> "" AndAlso MsgType = "LE" AndAlso wcScanTopFundamental1.dictSymbols.ContainsKey(Symbol) Then
                MyBase.DataInText(Text, MsgType, Symbol)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the autocomplete lists of both profile combo boxes from the XML files currently on
    ''' disk, not from the combo items, so a profile appears here only once its file exists; both
    ''' sources are cleared before refilling, so repeated calls leave no duplicates.
    ''' </summary>
    Private Sub InitialAutoCustomSource()
        Try
            Dim strProfileName As String = ""
            Dim arrProfie() As String = Nothing
            Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = Nothing
            ' GetFiles runs before the lists are cleared, so a missing template folder throws into
            ' the catch and leaves the current autocomplete entries untouched.
            files = My.Computer.FileSystem.GetFiles(MainConfig.LocalTemplateUserScanTopFundamentalPath, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
            wcScanTopFundamental1.ComboBoxProfile.AutoCompleteCustomSource.Clear()
            wcScanTopFundamental1.ComboboxDealProfile.AutoCompleteCustomSource.Clear()
            For Each sProfile As String In files
                ' Paths without a backslash are skipped; for "C:\Templates\Growth.xml" the last
                ' segment "Growth.xml" becomes "Growth". Replace is case-sensitive and removes
                ' every ".xml" in the name, so a file ending in ".XML" keeps that text.
                If InStr(sProfile, "\", CompareMethod.Binary) > 0 Then
                    arrProfie = sProfile.Split("\")
                    strProfileName = arrProfie(UBound(arrProfie)).Replace(".xml", "")
                    ' Names that are blank after trimming are skipped, and both lists receive the
                    ' trimmed name.
                    If strProfileName.Trim <> "" Then
                        wcScanTopFundamental1.ComboBoxProfile.AutoCompleteCustomSource.Add(strProfileName.Trim)
                        wcScanTopFundamental1.ComboboxDealProfile.AutoCompleteCustomSource.Add(strProfileName.Trim)
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread through InitialProfileBgWorker_DoWork and fills the control's Criteria
    ''' dictionary with one clsCriteria per saved profile file. It then asks the control to rebuild
    ''' its criteria from that dictionary. It does nothing unless the user is authorised and the
    ''' control exists.
    ''' </summary>
    Private Sub InitialProfileProcess()
        Try
            If Authorize AndAlso Not wcScanTopFundamental1 Is Nothing Then
                ' bLoaded stays False while the criteria are rebuilt. An unreadable template is
                ' skipped; any other error goes to the catch, which skips InitialCriteria.
                wcScanTopFundamental1.bLoaded = False
                Dim files As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = Nothing
                Dim arrProfie() As String = Nothing
                Dim strProfileName As String = ""
                Dim objMC As ModuleController = Nothing
                Dim objCri As clsCriteria = Nothing
                files = My.Computer.FileSystem.GetFiles(MainConfig.LocalTemplateUserScanTopFundamentalPath, FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                For Each sProfile As String In files
                    If InStr(sProfile, "\", CompareMethod.Binary) > 0 Then
                        arrProfie = sProfile.Split("\")
                        strProfileName = arrProfie(UBound(arrProfie)).Replace(".xml", "")
                        If strProfileName.Trim <> "" Then
                            objCri = New clsCriteria
                            objMC = New ModuleController
                            objMC = DirectCast(SerializeProvider.Load(sProfile, GetType(ModuleController)), ModuleController)
                            If objMC Is Nothing Then Continue For
                            objCri.CriteriaName = strProfileName
                            ' Each criteria takes four parameters of the file's saved
                            ' ModuleController: symbol type, sector, industry and condition list.
                            ' CInt throws for an empty or non-numeric stored symbol type, which is
                            ' one of the errors that reach the catch.
                            objCri.SymbolType = CInt(objMC.GetParameter(resModuleProperty.TEXT_SYMBOL_TYPE, Nothing))
                            objCri.Sector = objMC.GetParameter(resModuleProperty.TEXT_SECTOR_SYMBOL, Nothing)
                            objCri.Industry = objMC.GetParameter(resModuleProperty.TEXT_INDUSTRY_SYMBOL, Nothing)
                            objCri.Conditions = objMC.GetParameter(resModuleProperty.TEXT_CONDITION_LIST, Nothing)
                            ' A name already present in Criteria keeps its existing entry; the
                            ' file is still read, but its values are discarded.
                            If Not wcScanTopFundamental1.Criteria.ContainsKey(objCri.CriteriaName) Then
                                wcScanTopFundamental1.Criteria.Add(objCri.CriteriaName, objCri)
                            End If
                        End If
                    End If
                Next
                ' InitialCriteria and the reset of bLoaded to True run only after every file has
                ' been processed without an uncaught error.
                wcScanTopFundamental1.InitialCriteria()
                wcScanTopFundamental1.bLoaded = True
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Replaces, rather than appends to, the inherited ControlToolStrips and
    ''' ControlToolStripComboBoxs lists with one entry each: the control's top tool strip and its
    ''' profile combo box. NewControl calls it last because both entries are read from the control.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize = True Then
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(wcScanTopFundamental1.ToolStripTopMenu)

                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.Add(wcScanTopFundamental1.ComboBoxProfile)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the Controller's display settings onto the control. BgColor and GridColor are HTML
    ''' colour strings parsed by ColorTranslator.FromHtml, so "#FFFFFF" becomes white. An unparsable
    ''' string throws into the catch, and the font and link settings below are then not applied.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcScanTopFundamental1 Is Nothing Then
                Exit Sub
            End If
            UpdateDisplayVolume()
            UpdateFlash()
            wcScanTopFundamental1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcScanTopFundamental1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcScanTopFundamental1.FontSize = Controller.FontSize
            wcScanTopFundamental1.FontName = Controller.FontName


            ' The four link flags are copied into the form's own fields first, because both the
            ' menu loop below and the double-click handler read those fields rather than the
            ' Controller.
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4
            ' Menu items are recognised by their displayed text against the resource strings. Each
            ' of the four link items gets image 3 of ImageList1 when its link is on and no image
            ' otherwise; items whose text matches none of the four are left alone.
            For Each it As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case it.Text
                    Case resContextMenu.TEXT_MENU_LINK_1
                        If FormLink = True Then
                            it.Image = ImageList1.Images(3)
                        Else
                            it.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 = True Then
                            it.Image = ImageList1.Images(3)
                        Else
                            it.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 = True Then
                            it.Image = ImageList1.Images(3)
                        Else
                            it.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 = True Then
                            it.Image = ImageList1.Images(3)
                        Else
                            it.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub
    ''' <summary>
    ''' Overridden with an empty body, so the call from RefreshProperties has no effect for this
    ''' form.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()

    End Sub
    ''' <summary>
    ''' Converts the global MainGeneral.Flash option through ConvertFlagOption and hands the result
    ''' to the control; this is skipped while the control is Nothing.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If wcScanTopFundamental1 Is Nothing = False Then
            wcScanTopFundamental1.Flash = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub
    ''' <summary>
    ''' Empty override; the profile autocomplete lists are built by InitialAutoCustomSource.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()

    End Sub
    ''' <summary>
    ''' Loads the saved profile file named by strSaveProfile, installs its Pages and Parameters into
    ''' the current Controller, and turns the page-0 parallel lists into one condition text. The
    ''' Controller object itself is not reassigned, so its setter and LoadTemplate do not run here.
    ''' It returns "" when a step throws before any record is built.
    ''' </summary>
    Private Function GetParamProfile(ByVal strNameProfile As String) As String

        Dim strParam As String = ""
        Dim strSymbolType As String = ""
        Dim strSymbol_Industry As String = ""
        Dim strSymbol_Sector As String = ""

        Dim arrComparision() As String = Nothing
        Dim arrValue1() As String = Nothing
        Dim arrValue2() As String = Nothing
        Dim arrOption() As String = Nothing
        Dim arrSortType() As String = Nothing
        Dim arrSeq() As String = Nothing

        Dim strSortTypeList As String = ""
        Dim strSeqList As String = ""
        Dim strOptionList As String = ""
        Dim strComparisionList As String = ""
        Dim strValue1List As String = ""
        Dim strValue2List As String = ""
        Dim strTemplateName As String = ""

        Dim arrDisplayColumn() As String = Nothing
        Dim arrPermissionColumn() As String = Nothing
        Dim arrControlTypeColumn() As String = Nothing
        Dim arrSortableColumn() As String = Nothing
        Dim arrConditionColumn() As String = Nothing
        Dim arrValueColumn() As String = Nothing
        Dim arrStringDisplay() As String = Nothing

        Dim strDisplayColumn As String = ""
        Dim strControlType As String = ""
        Dim strPermissionColumn As String = ""
        Dim strSortableColumn As String = ""
        Dim strConditionColumn As String = ""
        Dim strValueColumn As String = ""
        Dim strStringDisplayColumn As String = ""

        Try
            Dim objMC As ModuleController = Nothing
            ' The path is the user template folder, a backslash, the profile name and ".xml"; if
            ' Load gives Nothing, reading objMC.Pages throws and the catch returns "".
            objMC = DirectCast(SerializeProvider.Load(MainConfig.LocalTemplateUserScanTopFundamentalPath & "\" & strSaveProfile & ".xml", GetType(ModuleController)), ModuleController)
            Controller.Pages = objMC.Pages
            Controller.Parameters = objMC.Parameters
            ' All lists come from the first page only. Each is a ";"-separated list in which
            ' position i across the lists describes condition row i; a controller with no pages
            ' throws here.
            strSeqList = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_SEQ_LISTS)
            strOptionList = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_OPTION_LISTS)
            strComparisionList = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_COMPARISION_LISTS)
            strValue1List = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_VALUE1_LISTS)
            strValue2List = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_VALUE2_LISTS)
            strSortTypeList = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_SORT_TYPE_LISTS)

            strSymbolType = Controller.GetParameter(resModuleProperty.TEXT_SYMBOL_TYPE, Nothing)
            strSymbol_Industry = Controller.GetParameter(resModuleProperty.TEXT_INDUSTRY_SYMBOL, Nothing)
            strSymbol_Sector = Controller.GetParameter(resModuleProperty.TEXT_SECTOR_SYMBOL, Nothing)
            strTemplateName = Controller.GetParameter(resModuleProperty.TEXT_TEMPLATE_NAME, Nothing)
            strDisplayColumn = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_DISPLAY_COLUMN_LISTS)
            strPermissionColumn = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_PERMISSION_COLUMN_LISTS)
            strControlType = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_CONTROL_TYPE_LISTS)
            strSortableColumn = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_SORTABLE_LISTS)
            strConditionColumn = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_CONDITION_LISTS)
            strValueColumn = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_VALUE_LISTS)
            strStringDisplayColumn = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_STRING_DISPLAY_LISTS)
            arrDisplayColumn = strDisplayColumn.Split(";")
            arrPermissionColumn = strPermissionColumn.Split(";")
            arrControlTypeColumn = strControlType.Split(";")
            arrSortableColumn = strSortableColumn.Split(";")
            arrConditionColumn = strConditionColumn.Split(";")
            arrValueColumn = strValueColumn.Split(";")
            arrStringDisplay = strStringDisplayColumn.Split(";")

            ' CInt throws on an empty or non-numeric symbol type, which skips everything below and
            ' returns "".
            wcScanTopFundamental1.SymbolType = CInt(strSymbolType)
            wcScanTopFundamental1.Industry = strSymbol_Industry
            wcScanTopFundamental1.Sector = strSymbol_Sector

            arrOption = Split(strOptionList, ";", -1, CompareMethod.Binary)
            arrComparision = Split(strComparisionList, ";", -1, CompareMethod.Binary)
            arrValue1 = Split(strValue1List, ";", -1, CompareMethod.Binary)
            arrValue2 = Split(strValue2List, ";", -1, CompareMethod.Binary)
            arrSortType = Split(strSortTypeList, ";", -1, CompareMethod.Binary)
            arrSeq = Split(strSeqList, ";", -1, CompareMethod.Binary)
            ' Fewer than 13 option entries sends the template down the six-list path: the six
            ' lists are joined with "|" and merged with the permission records by
            ' GetParamForOldTemplate. For example, 12 options give UBound 11, and an empty option
            ' list gives UBound 0; both take that path, while 13 or more take the loop below.
            If UBound(arrOption) < 12 Then
                strParam = GetParamForOldTemplate(strSeqList & "|" & strOptionList & "|" & strComparisionList & "|" & strValue1List & "|" & strValue2List & "|" & strSortTypeList)
            Else
                If UBound(arrOption) >= 12 Then
                    ' Each index yields one 13-field record taken from the same position in every
                    ' list, and each record keeps a trailing ";" before its "|", e.g.
                    ' "0;p/e;3;40.00;;1;Y;1;1;Y;;;* P/E;|". Any list shorter than the option list
                    ' throws IndexOutOfRange here, and strParam then holds only the records built
                    ' so far.
                    For i As Byte = 0 To UBound(arrOption)
                        strParam = strParam & arrSeq(i) & ";" & arrOption(i) & ";" & arrComparision(i) & ";" & arrValue1(i) & ";" & arrValue2(i) & ";" & arrSortType(i) & ";" & arrDisplayColumn(i) & ";" & arrPermissionColumn(i) & ";" & arrControlTypeColumn(i) & ";" & arrSortableColumn(i) & ";" & arrConditionColumn(i) & ";" & arrValueColumn(i) & ";" & arrStringDisplay(i) & ";|"
                    Next
                    ' Only the final "|" is removed, so records are separated by "|" but not
                    ' terminated by it.
                    If strParam <> "" Then strParam = strParam.Substring(0, strParam.Length - 1)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        Return strParam
    End Function

    ''' <summary>
    ''' Applies the profile named by strSaveProfile. The conditions go to the control, GetWebService
    ''' is called on it, and the name is stored as the template name. An empty name or an empty
    ''' parameter text changes nothing, and the Finally clears strSaveProfile whether or not loading
    ''' worked.
    ''' </summary>
    Private Sub LoadSaveProfileProcess()
        Dim strParamProfile As String = ""
        Try
            If strSaveProfile <> "" Then
                strParamProfile = GetParamProfile(strSaveProfile)
                If strParamProfile <> "" Then
                    wcScanTopFundamental1.InitialConditions(strParamProfile)
                    wcScanTopFundamental1.GetWebService()
                    Controller.SetParameter(resModuleProperty.TEXT_TEMPLATE_NAME, strSaveProfile)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            strSaveProfile = ""
        End Try
    End Sub

    ''' <summary>
    ''' Builds the control and copies several settings onto it: the global support flags, the
    ''' display names, the user key and the web service connection settings (proxy, timeout, SOAP
    ''' version, keep-alive, HTTP version, URL). It then adds the control to the form, docked to
    ''' fill and sharing the form's context menu, and points RefControl at the same instance.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcScanTopFundamental1 = New TorneRel.Windows.Forms.ScanTopFundamental.wcScanTopFundamental
                .wcScanTopFundamental1.Name = "wcScanTopFundamental1"
                .wcScanTopFundamental1.IsSupportSETTHSIChangeName = bIsSupportSETTHSIChangeName
                .wcScanTopFundamental1.IsSupportSET50FF = bIsSupportSET50FF
                .wcScanTopFundamental1.IsSupportSET100FF = bIsSupportSET100FF
                .wcScanTopFundamental1.SETTHSIUseName = strSETTHSIUseName
                .wcScanTopFundamental1.SET50FFUseName = strSET50FFUseName
                .wcScanTopFundamental1.SET100FFUseName = strSET100FFUseName
                .wcScanTopFundamental1.IsSupportDRGroup = True
                .wcScanTopFundamental1.KeyAuth = MainConfig.UserID
                .wcScanTopFundamental1.SetIProxy = MainConfig.Myproxy
                .wcScanTopFundamental1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcScanTopFundamental1.SetMySoapVersion = MainConfig.SoapVersion
                .wcScanTopFundamental1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcScanTopFundamental1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcScanTopFundamental1.Url = MainConfig.WebService
                .wcScanTopFundamental1.ContextMenuStrip = ContextMenuStrip1
                .wcScanTopFundamental1.Dock = DockStyle.Fill
                .AddControl(.wcScanTopFundamental1)
                RefControl = .wcScanTopFundamental1
                MyBase.AddContextMenu()
                .AllowDrop = False
            End With
            ' Runs after the With block because it reads the tool strip and combo box from the
            ' newly created control.
            AddSetColorControls()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the controller out of this form's XML serialization. Assigning a controller
    ''' runs LoadTemplate immediately with its parameters when the user is authorised, so the
    ''' controller must be fully populated before assignment. Changing its Pages or Parameters
    ''' afterwards does not reload anything.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize Then LoadTemplate()
        End Set
    End Property

#Region "Initial Profile "
    ''' <summary>
    ''' Delegates used with Me.Invoke so the profile routines run on the thread that owns the form
    ''' and its control.
    ''' </summary>
    Public Delegate Sub InitialProfileHandler()
    Public Delegate Sub LoadSaveProfileHandler()
    ''' <summary>
    ''' Completion handlers only dispose the worker that raised the event; each worker is created
    ''' for a single run.
    ''' </summary>
    Private Sub LoadSaveProfileBgWorker_Complate(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Invoke blocks this worker thread until LoadSaveProfileProcess has finished on the UI thread,
    ''' so the loading itself still occupies the UI thread; the worker only makes the call
    ''' asynchronous for the code that started it.
    ''' </summary>
    Private Sub LoadSaveProfileBgWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New LoadSaveProfileHandler(AddressOf LoadSaveProfileProcess))
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub InitialProfileBgWorker_Complate(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Same pattern: InitialProfileProcess runs on the UI thread while this worker waits for it.
    ''' </summary>
    Private Sub InitialProfileBgWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New InitialProfileHandler(AddressOf InitialProfileProcess))
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Adds the name to both combo boxes only when ComboBoxProfile lacks it. The check looks at
    ''' that box alone, so the two lists are expected to hold the same names; autocomplete is then
    ''' rebuilt from the files on disk.
    ''' </summary>
    Public Sub AddProfile(ByVal strAddProfile As String)
        Try
            If Not wcScanTopFundamental1.ComboBoxProfile.Items.Contains(strAddProfile) Then
                wcScanTopFundamental1.ComboboxDealProfile.Items.Add(strAddProfile)
                wcScanTopFundamental1.ComboBoxProfile.Items.Add(strAddProfile)
                InitialAutoCustomSource()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Removes the name from both boxes when ComboBoxProfile holds it, then rebuilds autocomplete
    ''' from disk, so a name whose file still exists keeps its autocomplete entry.
    ''' </summary>
    Public Sub RemoveProfile(ByVal strRemoveProfile As String)
        Try
            If wcScanTopFundamental1.ComboBoxProfile.Items.Contains(strRemoveProfile) Then
                wcScanTopFundamental1.ComboboxDealProfile.Items.Remove(strRemoveProfile)
                wcScanTopFundamental1.ComboBoxProfile.Items.Remove(strRemoveProfile)
                InitialAutoCustomSource()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Creates a fresh BackgroundWorker on every call. Both handlers are attached before
    ''' RunWorkerAsync, and the completion handler disposes the worker.
    ''' </summary>
    Public Sub InitialProfile()
        Try
            Dim bgWorkerInitialProfile As New System.ComponentModel.BackgroundWorker
            AddHandler bgWorkerInitialProfile.DoWork, AddressOf InitialProfileBgWorker_DoWork
            AddHandler bgWorkerInitialProfile.RunWorkerCompleted, AddressOf InitialProfileBgWorker_Complate
            bgWorkerInitialProfile.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Converts a six-list template ("seq|options|comparisons|value1s|value2s|sorttypes", each
    ''' ";"-separated) into the 13-field record format. It starts from this feature's permission
    ''' records and overwrites the records of four specific options with the template's comparison,
    ''' values and sort type. Every other option keeps its permission record unchanged. If nothing
    ''' is produced, or an exception empties the result, the Finally returns the built-in default
    ''' list.
    ''' </summary>
    Private Function GetParamForOldTemplate(ByVal strOldTemplate As String) As String

        Dim strParam As String = ""
        Dim strTemplateParam As String = ""
        Dim strSeq() As String = Nothing
        Dim strOption() As String = Nothing
        Dim strComparision() As String = Nothing
        Dim strValue1() As String = Nothing
        Dim strValue2() As String = Nothing
        Dim strSortType() As String = Nothing
        Dim strAllParam() As String = Nothing

        ' dictOldTemplateAdditionalinfo maps a fixed lower-case key to fields 6 to 12 of its
        ' permission record. dictParam maps each option name (field 1) to a two-item list: the
        ' record's seq (field 0) and the full record text.
        Dim dictOldTemplateAdditionalinfo As New Dictionary(Of String, String)
        Dim dictParam As New Dictionary(Of String, List(Of String))

        Try
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                Dim clsP As clsPermission = Nothing
                clsP = dictPermission.Item(Controller.FeatureTypeId)
                If clsP Is Nothing = False Then
                    Dim j As Byte = 0
                    Dim strSeqOpj As String = ""
                    Dim arrDetail() As String = Nothing
                    Dim strParams As String = ""
                    Dim lstValue As List(Of String) = Nothing
                    ' Each parameter value is decoded and split on ";". Records with 13 or more
                    ' fields supply fields 6 to 12 joined with ";" as the trailing part, and
                    ' shorter ones supply "". Dictionary.Add throws on a repeated key, so two
                    ' parameters naming the same option end in the catch and the default list.
                    For Each p As clsParameters In clsP.ParamList
                        strParams = ""
                        lstValue = New List(Of String)

                        If Not p Is Nothing AndAlso p.Name <> "" Then
                            strSeqOpj = Decode(p.Value)
                            arrDetail = Split(strSeqOpj, ";", -1, CompareMethod.Binary)
                            If UBound(arrDetail) >= 12 Then
                                strParams = arrDetail(6) & ";" & arrDetail(7) & ";" & arrDetail(8) & ";" & arrDetail(9) & ";" & arrDetail(10) & ";" & arrDetail(11) & ";" & arrDetail(12)
                            End If

                            ' Only the four listed parameter names feed
                            ' dictOldTemplateAdditionalinfo, each under a fixed lower-case key
                            ' rather than its parameter name.
                            Select Case p.Name.ToUpper
                                Case ParameterString.TEXT_DEFAULT_AVGVAL5.ToString
                                    dictOldTemplateAdditionalinfo.Add("avgval5", strParams)
                                Case ParameterString.TEXT_DEFAULT_DIVIDEND.ToString
                                    dictOldTemplateAdditionalinfo.Add("%dividend", strParams)
                                Case ParameterString.TEXT_DEFAULT_PBV.ToString
                                    dictOldTemplateAdditionalinfo.Add("p/bv", strParams)
                                Case ParameterString.TEXT_DEFAULT_PE.ToString
                                    dictOldTemplateAdditionalinfo.Add("p/e", strParams)
                            End Select
                            ' The rows and profile-name parameters carry settings rather than
                            ' condition records, so they are kept out of dictParam; every other
                            ' named parameter becomes a condition record.
                            If p.Name.ToUpper <> ParameterString.TEXT_DEFAULT_ROWS.ToString AndAlso p.Name.ToUpper <> ParameterString.TEXT_DEFAULT_PROFILE_NAME.ToString Then
                                lstValue.Add(arrDetail(0))
                                lstValue.Add(strSeqOpj)
                                dictParam.Add(arrDetail(1), lstValue)
                            End If
                        End If
                    Next
                End If
                If strOldTemplate <> "" Then
                    Dim strPrefix As String = ""
                    Dim strPrefix1 As String = ""
                    ' The template must split into at least six "|" parts or the indexing throws.
                    ' The loop runs over the option list and reads the same index in the other
                    ' five lists.
                    strAllParam = strOldTemplate.Split("|")
                    strSeq = strAllParam(0).Split(";")
                    strOption = strAllParam(1).Split(";")
                    strComparision = strAllParam(2).Split(";")
                    strValue1 = strAllParam(3).Split(";")
                    strValue2 = strAllParam(4).Split(";")
                    strSortType = strAllParam(5).Split(";")

                    For i As Integer = 0 To UBound(strOption)
                        ' strPrefix1 becomes fields 2 to 5 of the rebuilt record. Three of the
                        ' four options are matched with a "* " prefix, so "* P/E" lowers to "*
                        ' p/e" and selects key "p/e", while "avgval5" matches bare. Example:
                        ' permission seq 0, template values 3, 40.00, "" and 1, and trailing part
                        ' "Y;1;1;Y;;;* P/E" give "0;p/e;3;40.00;;1;Y;1;1;Y;;;* P/E".
                        strPrefix1 = strComparision(i) & ";" & strValue1(i) & ";" & strValue2(i) & ";" & strSortType(i)
                        If strOption(i).ToLower = "avgval5" Then
                            ' A record is rewritten only when the permission data supplied both a
                            ' trailing part and a dictParam entry under the same key; otherwise
                            ' the template's values for that option are ignored.
                            If dictOldTemplateAdditionalinfo.ContainsKey("avgval5") AndAlso dictParam.ContainsKey("avgval5") Then

                                strPrefix = dictParam("avgval5")(0) & ";" & "avgval5;" & strPrefix1 & ";" & dictOldTemplateAdditionalinfo.Item("avgval5")
                                strTemplateParam = strPrefix
                                dictParam("avgval5")(1) = strTemplateParam
                            End If
                        ElseIf strOption(i).ToLower = "* dividend" Then
                            If dictOldTemplateAdditionalinfo.ContainsKey("%dividend") AndAlso dictParam.ContainsKey("%dividend") Then

                                strPrefix = dictParam("%dividend")(0) & ";" & "%dividend;" & strPrefix1 & ";" & dictOldTemplateAdditionalinfo.Item("%dividend")
                                strTemplateParam = strPrefix
                                dictParam("%dividend")(1) = strTemplateParam
                            End If
                        ElseIf strOption(i).ToLower = "* p/bv" Then
                            If dictOldTemplateAdditionalinfo.ContainsKey("p/bv") AndAlso dictParam.ContainsKey("p/bv") Then

                                strPrefix = dictParam("p/bv")(0) & ";" & "p/bv;" & strPrefix1 & ";" & dictOldTemplateAdditionalinfo.Item("p/bv")
                                strTemplateParam = strPrefix
                                dictParam("p/bv")(1) = strTemplateParam
                            End If
                        ElseIf strOption(i).ToLower = "* p/e" Then
                            If dictOldTemplateAdditionalinfo.ContainsKey("p/e") AndAlso dictParam.ContainsKey("p/e") Then

                                strPrefix = dictParam("p/e")(0) & ";" & "p/e;" & strPrefix1 & ";" & dictOldTemplateAdditionalinfo.Item("p/e")
                                strTemplateParam = strPrefix
                                dictParam("p/e")(1) = strTemplateParam
                            End If
                        End If
                    Next

                End If

                ' Records are joined in dictParam's enumeration order, not sorted by seq, and the
                ' joined text goes through Decode once more before it is returned.
                For Each k As String In dictParam.Keys
                    strParam = strParam & "" & dictParam(k)(1) & "|"
                Next

                If strParam <> "" Then
                    strParam = strParam.Substring(0, strParam.Length - 1)
                    strParam = Decode(strParam)
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            If strParam = "" Then
                ' The built-in default holds 17 records, seq 0 to 16, in the 13-field layout
                ' without a trailing ";". It is used when there is no permission entry for
                ' Controller.FeatureTypeId, when the permission list yields no records, or when an
                ' exception occurs before strParam is filled.
                strParam = "0;p/e;3;40.00;;1;Y;1;1;Y;;;* P/E|1;p/bv;3;4.00;;1;Y;1;1;Y;;;* P/BV|2;%dividend;4;1.00;;0;Y;1;1;Y;;;* %Dividend|3;dividendcoverage;4;1.10;;0;Y;1;1;Y;;;Dividend Coverage|4;roe;4;14.00;;0;Y;1;1;Y;;;ROE|5;roa;0;;;0;Y;1;1;Y;;;ROA|6;%netprofitmargin;0;;;0;Y;1;1;Y;;;%Net Profit Margin|7;d/e;3;4.00;;1;Y;1;1;Y;;;D/E|8;marketcap;0;;;0;Y;1;1;Y;;;Market Cap.(Mil)|9;avgval5;0;;;1;Y;1;1;Y;;;AvgVal5(M฿)|10;roelast4q;0;;;1;Y;1;1;Y;;;ROE Last 4 Q|11;roalast4q;0;;;1;Y;1;1;Y;;;ROA Last 4 Q|12;netprofitgrowthyoy;1;2;;2;N;1;3;N;None,=;1,2,3;Net Profit Growth %YoY|13;netprofitgrowthqoq;0;1;;2;N;1;3;N;None,=;1,2,3;Net Profit Growth %QoQ|14;revenuegrowthyoy;1;2;;2;N;1;3;N;None,=;1,2,3;Revenue Growth %YoY|15;netprofitgrowthqoqy;0;1;;2;N;1;3;N;None,=;1,2,3;Net Profit Growth %QoQY|16;nvdraccumulatedod;0;1;;2;N;1;3;N;None,=;1,2,3,4;NVDR Accumulate %DoD"
            End If

        End Try

        Return strParam
    End Function

    ''' <summary>
    ''' Rewrites strCondition in place to follow the permission records in sortlistParam, in
    ''' ascending seq order. Where the condition text has a record for the same option (field 1),
    ''' that record's fields 1 to 4 are kept, while seq and fields 5 to 12 come from permission.
    ''' Permission records with no match are copied as they are, and condition records whose option
    ''' is absent from sortlistParam are dropped. sortlistParam must already be filled by
    ''' InitialParameter.
    ''' </summary>
    Private Sub GetParamForInsertCondition(ByRef strCondition As String)
        Try
            Dim dictParam As New Dictionary(Of String, List(Of String))
            Dim strRec() As String = Nothing
            Dim strParam() As String = Nothing
            Dim lstValue As List(Of String) = Nothing
            Dim strTotalParam As String = ""

            If strCondition <> "" Then
                strRec = strCondition.Split("|")
                For i As Integer = 0 To UBound(strRec)
                    strParam = strRec(i).Split(";")
                    lstValue = New List(Of String)
                    For k As Integer = 0 To UBound(strParam)
                        lstValue.Add(strParam(k))
                    Next
                    ' Only the first record for each option is kept; later records with the same
                    ' option are ignored.
                    If Not dictParam.ContainsKey(strParam(1)) Then
                        dictParam.Add(strParam(1), lstValue)
                    End If
                Next


                strRec = Nothing
                strParam = Nothing

                ' Example: condition "3;roe;4;14.00;;0;Y;1;1;Y;;;ROE" and permission entry
                ' "4;roe;0;;;0;Y;1;1;Y;;;ROE" give "4;roe;4;14.00;;0;Y;1;1;Y;;;ROE". A condition
                ' record with fewer than 13 fields throws on these index writes, and because
                ' strCondition is assigned only at the end, it then stays as it was.
                For Each j As Integer In sortlistParam.Keys
                    strRec = sortlistParam(j).Split(";")
                    If dictParam.ContainsKey(strRec(1)) Then
                        lstValue = dictParam(strRec(1))
                        lstValue(0) = strRec(0)
                        lstValue(5) = strRec(5)
                        lstValue(6) = strRec(6)
                        lstValue(7) = strRec(7)
                        lstValue(8) = strRec(8)
                        lstValue(9) = strRec(9)
                        lstValue(10) = strRec(10)
                        lstValue(11) = strRec(11)
                        lstValue(12) = strRec(12)
                        strTotalParam = strTotalParam & String.Join(";", lstValue.ToArray) & "|"
                    Else
                        strTotalParam = strTotalParam & String.Join(";", strRec) & "|"
                    End If
                Next
                ' An empty sortlistParam leaves strTotalParam empty, and strCondition is left
                ' untouched.
                If strTotalParam <> "" Then
                    strCondition = strTotalParam.Substring(0, strTotalParam.Length - 1)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Applies the Controller's parameters to the control and loads it. It always refreshes the
    ''' industry and sector lists and computes the permission default conditions first.
    ''' InitialParameter also sets Rows and DefaultProfileName on the control as it runs. A
    ''' non-empty Rows parameter marks a saved layout whose own settings then override those
    ''' defaults; otherwise the defaults are used and an optional InitialValue picks the symbol set.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Dim strRows As String = ""
        Dim strSymbolType As String = ""
        Dim strTypeSymbol As String = ""
        Dim strSymbol_Sector As String = ""
        Dim strConditions As String = ""
        Dim strTemplateName As String = ""
        Dim strParam As String = ""
        Dim strSeqList As String = ""
        Dim strOptionList As String = ""
        Dim strComparisionList As String = ""
        Dim strValue1List As String = ""
        Dim strValue2List As String = ""
        Dim strSortTypeList As String = ""
        Try
            strRows = Controller.GetParameter(resModuleProperty.TEXT_ROWS, Nothing)
            strSymbolType = Controller.GetParameter(resModuleProperty.TEXT_SYMBOL_TYPE, Nothing)
            strTypeSymbol = Controller.GetParameter(resModuleProperty.TEXT_INDUSTRY_SYMBOL, Nothing)
            strSymbol_Sector = Controller.GetParameter(resModuleProperty.TEXT_SECTOR_SYMBOL, Nothing)
            strTemplateName = Controller.GetParameter(resModuleProperty.TEXT_TEMPLATE_NAME, Nothing)
            strConditions = Controller.GetParameter(resModuleProperty.TEXT_CONDITION_LIST, Nothing)
            InitialIndustry()
            InitialSectors()
            strParam = InitialParameter()
            CheckReplaceSymbol(strTypeSymbol)
            CheckReplaceSymbol(strSymbol_Sector)
            ' Rows is assigned after InitialParameter has run, so a saved row count replaces the
            ' permission default. CInt throws on a non-numeric Rows or an empty symbol type, which
            ' skips LoadControl entirely.
            If strRows <> "" Then
                wcScanTopFundamental1.SaveCriteria = strTemplateName
                wcScanTopFundamental1.Rows = CInt(strRows)
                wcScanTopFundamental1.SymbolType = CInt(strSymbolType)
                wcScanTopFundamental1.Industry = strTypeSymbol
                wcScanTopFundamental1.Sector = strSymbol_Sector
                If Controller.Parameters.Count = 5 AndAlso Controller.Pages.Count > 0 Then
                    strSeqList = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_SEQ_LISTS)
                    strOptionList = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_OPTION_LISTS)
                    strComparisionList = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_COMPARISION_LISTS)
                    strValue1List = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_VALUE1_LISTS)
                    strValue2List = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_VALUE2_LISTS)
                    strSortTypeList = Controller.Pages(0).GetParamList(resModuleProperty.TEXT_SORT_TYPE_LISTS)
                End If
                ' With no saved condition list, InitialConditions is not called on this branch;
                ' the defaults reach the control only through SetCriteriaDefault below.
                If strConditions <> "" Then
                    wcScanTopFundamental1.InitialConditions(strConditions)
                End If
            Else
                ' A new module starts from the permission or built-in conditions. Every occurrence
                ' of SupportSymbolPrefixSector is stripped from the initial value before
                ' SpecialInitialValue matches it, and an empty result skips that step.
                wcScanTopFundamental1.InitialConditions(strParam)
                Dim strInitialValue As String = Replace(Controller.InitialValue, SupportSymbolPrefixSector, "", 1, -1, CompareMethod.Binary)
                If strInitialValue <> "" Then
                    CheckReplaceSymbol(strInitialValue)
                    SpecialInitialValue(strInitialValue)
                End If
            End If
            ' These run on both branches; the IPO dictionary and the default criteria are set
            ' before LoadControl, which is called last.
            wcScanTopFundamental1.dictIPO = dictIPO
            wcScanTopFundamental1.SetCriteriaDefault(strParam)
            wcScanTopFundamental1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally

        End Try
    End Sub

#Region "Initial Form Setting"
    ''' <summary>
    ''' Delegate used to run InitialFormSetingProcess on the UI thread through Invoke.
    ''' </summary>
    Public Delegate Sub InitialFormSetingHandler()
    ''' <summary>
    ''' Same worker pattern as InitialProfile: the worker only invokes InitialFormSetingProcess on
    ''' the UI thread and is disposed when it finishes.
    ''' </summary>
    Public Sub InitialFormSeting()
        Try
            Dim bgWorkerInitialForm As New System.ComponentModel.BackgroundWorker
            AddHandler bgWorkerInitialForm.DoWork, AddressOf InitialFormSetingBgWorker_DoWork
            AddHandler bgWorkerInitialForm.RunWorkerCompleted, AddressOf InitialFormSetingBgWorker_Complate
            bgWorkerInitialForm.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Disposes the finished worker; each worker serves one run.
    ''' </summary>
    Private Sub InitialFormSetingBgWorker_Complate(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Try
            CType(sender, System.ComponentModel.BackgroundWorker).Dispose()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub InitialFormSetingBgWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New InitialFormSetingHandler(AddressOf InitialFormSetingProcess))
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Defers SetFormSetting through a Windows Forms timer instead of calling it directly, so it
    ''' runs from a later Tick message on the UI thread, after the current handler such as Shown has
    ''' returned. Each call creates a new timer, so repeated calls each schedule their own run.
    ''' </summary>
    Public Sub InitialFormSetingProcess()
        Try
            Dim timer_Condition As New Windows.Forms.Timer()
            AddHandler timer_Condition.Tick, AddressOf timer_condition_Tick
            ' Setting Enabled to True already starts the timer; Tick is still raised only when the
            ' message loop is free to process it.
            timer_Condition.Enabled = True
            timer_Condition.Interval = 1
            timer_Condition.Start()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keeps ticking until the control exists, then applies SetFormSetting once and stops and
    ''' disposes the timer. sender is typed Object, so Stop and Dispose are late-bound calls.
    ''' </summary>
    Private Sub timer_condition_Tick(sender As System.Object, e As System.EventArgs)
        Try
            If wcScanTopFundamental1 IsNot Nothing Then
                wcScanTopFundamental1.SetFormSetting()
                'ตั้งค่า MainSet ตรงนี้ได้เลย เพราะค่าต่างๆ ได้ AddCondition มาเรียบร้อยแล้ว
                sender.stop()
                sender.dispose()
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Chooses the symbol set from a free-text initial value. A sector key is tried before an
    ''' industry key, and each sets its own SymbolType together with Sector or Industry. Failing
    ''' both, the lower-cased value is compared with enum member names and with the configured
    ''' SETTHSI, SET50FF and SET100FF display names.
    ''' </summary>
    Private Sub SpecialInitialValue(ByVal strInitialValue As String)
        Try
            If dicSector.ContainsKey(strInitialValue) Then
                wcScanTopFundamental1.SymbolType = enumSymbolType.MainSetIndustry
                wcScanTopFundamental1.Sector = strInitialValue
            ElseIf dicIndustry.ContainsKey(strInitialValue) Then
                wcScanTopFundamental1.SymbolType = enumSymbolType.MainSetCompanies
                wcScanTopFundamental1.Industry = strInitialValue
            Else
                ' Select Case takes the first matching Case, so a configured display name equal to
                ' an earlier member name selects the earlier member. A value matching nothing
                ' leaves SymbolType unchanged; ToString and NameOf both give the member name, so
                ' both styles compare the same text.
                Select Case strInitialValue.ToLower
                    Case enumSymbolType.User.ToString.ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.User
                    Case NameOf(enumSymbolType.AllSymbols).ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.AllSymbols
                    Case NameOf(enumSymbolType.SET).ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.SET
                    Case NameOf(enumSymbolType.MAI).ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.MAI
                    Case enumSymbolType.BACKUP_USER.ToString.ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.BACKUP_USER
                    Case enumSymbolType.MAI_USER.ToString.ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.MAI_USER
                    Case enumSymbolType.NVDR.ToString.ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.NVDR
                    Case enumSymbolType.SDR.ToString.ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.SDR
                    Case NameOf(enumSymbolType.DR).ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.DR
                    Case enumSymbolType.IPO.ToString.ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.IPO
                    Case enumSymbolType.IPO_User.ToString.ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.IPO_User
                    Case NameOf(enumSymbolType.SETTHSI).ToLower, strSETTHSIUseName.Trim.ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.SETTHSI
                    Case strSET50FFUseName.Trim.ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.SET50FF
                    Case strSET100FFUseName.Trim.ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.SET100FF
                    Case enumSymbolType.BIG_LOT.ToString.ToLower
                        wcScanTopFundamental1.SymbolType = enumSymbolType.BIG_LOT
                End Select
            End If
            ' Cleared whatever the match result, including no match, so an initial value is
            ' applied at most once; an exception earlier in the method skips this reset.
            Controller.InitialValue = ""
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Keyed by the integer seq in field 0, so records come out in numeric order: seq 10, 2 and 0
    ''' iterate as 0, 2, 10, not in text order. InitialParameter fills it and
    ''' GetParamForInsertCondition reads it, and neither method clears it.
    ''' </summary>
    Dim sortlistParam As New SortedList(Of Integer, String)
    ''' <summary>
    ''' Reads this feature's permission parameters. The rows and default profile name settings go
    ''' straight to the control, and every other parameter is decoded into a condition record and
    ''' collected in sortlistParam. It returns those records joined with "|" and decoded once more,
    ''' or the built-in default list when nothing was collected.
    ''' </summary>
    Private Function InitialParameter() As String

        Dim strLastList As String = ""
        Dim sbTotalParam As New System.Text.StringBuilder
        Try
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then

                strLastList = ""

                Dim clsP As clsPermission = Nothing
                clsP = dictPermission.Item(Controller.FeatureTypeId)
                If clsP Is Nothing = False Then
                    Dim strSeqOpj As String = ""
                    Dim arrDetail() As String = Nothing
                    For Each p As clsParameters In clsP.ParamList
                        If Not p Is Nothing AndAlso p.Name <> "" Then
                            Select Case p.Name.ToUpper
                                Case ParameterString.TEXT_DEFAULT_ROWS.ToString
                                    ' A non-numeric rows value falls back to 15; a value such as
                                    ' "20" reaches the control as 20 through implicit conversion.
                                    If IsNumeric(p.Value) Then
                                        wcScanTopFundamental1.Rows = p.Value
                                    Else
                                        wcScanTopFundamental1.Rows = 15
                                    End If
                                Case ParameterString.TEXT_DEFAULT_PROFILE_NAME.ToString
                                    ' An empty profile name becomes "DEFAULT"; the Finally below
                                    ' supplies "Default" only when the control's name is still
                                    ' empty, for example when this parameter never appeared.
                                    If p.Value <> "" Then
                                        wcScanTopFundamental1.DefaultProfileName = p.Value
                                    Else
                                        wcScanTopFundamental1.DefaultProfileName = "DEFAULT"
                                    End If
                                Case Else
                                    strSeqOpj = Decode(p.Value)
                                    arrDetail = Split(strSeqOpj, ";", -1, CompareMethod.Binary)
                                    ' Records whose first field is not numeric are skipped.
                                    ' SortedList.Add throws on a seq already present, including
                                    ' one left from an earlier call; the catch then runs with
                                    ' strLastList still "", and the Finally returns the default
                                    ' list.
                                    If IsNumeric(arrDetail(0)) Then
                                        sortlistParam.Add(CInt(arrDetail(0)), strSeqOpj)
                                    End If
                            End Select

                        End If
                    Next
                End If
                ' Records are joined in ascending seq order, and only the final "|" is removed.
                For Each sParam As String In sortlistParam.Values
                    sbTotalParam.Append(sParam).Append("|")
                Next
                strLastList = sbTotalParam.ToString
                If strLastList <> "" Then
                    strLastList = strLastList.Substring(0, strLastList.Length - 1)
                    strLastList = Decode(strLastList)
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Falls back to the same 17-record default used by GetParamForOldTemplate when the
            ' feature has no permission entry, no record had a numeric seq, or the loop threw.
            If strLastList = "" Then
                strLastList = "0;p/e;3;40.00;;1;Y;1;1;Y;;;* P/E|1;p/bv;3;4.00;;1;Y;1;1;Y;;;* P/BV|2;%dividend;4;1.00;;0;Y;1;1;Y;;;* %Dividend|3;dividendcoverage;4;1.10;;0;Y;1;1;Y;;;Dividend Coverage|4;roe;4;14.00;;0;Y;1;1;Y;;;ROE|5;roa;0;;;0;Y;1;1;Y;;;ROA|6;%netprofitmargin;0;;;0;Y;1;1;Y;;;%Net Profit Margin|7;d/e;3;4.00;;1;Y;1;1;Y;;;D/E|8;marketcap;0;;;0;Y;1;1;Y;;;Market Cap.(Mil)|9;avgval5;0;;;1;Y;1;1;Y;;;AvgVal5(M฿)|10;roelast4q;0;;;1;Y;1;1;Y;;;ROE Last 4 Q|11;roalast4q;0;;;1;Y;1;1;Y;;;ROA Last 4 Q|12;netprofitgrowthyoy;1;2;;2;N;1;3;N;None,=;1,2,3;Net Profit Growth %YoY|13;netprofitgrowthqoq;0;1;;2;N;1;3;N;None,=;1,2,3;Net Profit Growth %QoQ|14;revenuegrowthyoy;1;2;;2;N;1;3;N;None,=;1,2,3;Revenue Growth %YoY|15;netprofitgrowthqoqy;0;1;;2;N;1;3;N;None,=;1,2,3;Net Profit Growth %QoQY|16;nvdraccumulatedod;0;1;;2;N;1;3;N;None,=;1,2,3,4;NVDR Accumulate %DoD"
            End If
            If wcScanTopFundamental1.DefaultProfileName = "" Then
                wcScanTopFundamental1.DefaultProfileName = "Default"
            End If
        End Try
        Return strLastList
    End Function

    ''' <summary>
    ''' Serialises every sector as "Name;Id" joined by "|", so sectors A (id 1) and B (id 2) give
    ''' "A;1|B;2". The control's list is replaced only when at least one sector exists, so an empty
    ''' or missing dicSector leaves the previous list in place.
    ''' </summary>
    Private Sub InitialSectors()
        Dim strConditionSignal As String = ""
        Try
            If Authorize AndAlso Not wcScanTopFundamental1 Is Nothing Then
                If Not dicSector Is Nothing Then
                    For Each objSector As clsSector In dicSector.Values
                        strConditionSignal = strConditionSignal & objSector.Name & ";" & objSector.Id & "|"
                    Next
                End If
                If strConditionSignal <> "" Then
                    strConditionSignal = strConditionSignal.Substring(0, strConditionSignal.Length - 1)
                    wcScanTopFundamental1.ListOfSector = strConditionSignal
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Same format and same empty-list rule as InitialSectors, built from dicIndustry into
    ''' ListOfIndustry.
    ''' </summary>
    Private Sub InitialIndustry()
        Dim strConditionSignal As String = ""
        Try
            If Authorize AndAlso Not wcScanTopFundamental1 Is Nothing Then
                If Not dicIndustry Is Nothing Then
                    For Each objIndustry As clsIndustry In dicIndustry.Values

                        strConditionSignal = strConditionSignal & objIndustry.Name & ";" & objIndustry.Id & "|"

                    Next
                End If
                If strConditionSignal <> "" Then
                    strConditionSignal = strConditionSignal.Substring(0, strConditionSignal.Length - 1)
                    wcScanTopFundamental1.ListOfIndustry = strConditionSignal
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Saves a new profile as "&lt;template folder&gt;\&lt;CriteriaName&gt;.xml". The file takes
    ''' the current Controller's Pages and Parameters, then the criteria's name, symbol type,
    ''' sector, industry and conditions, plus the control's row count.
    ''' TemplateList.AddProfileToOthersScanTopFundamental is called only after Save succeeds; a save
    ''' failure skips it.
    ''' </summary>
    Private Sub wcScanTopFundamental1_AddProfile(oCriteria As clsCriteria) Handles wcScanTopFundamental1.AddProfile
        Try
            Dim objModuleC As ModuleController = New ModuleController
            ' The page-0 lists saved here are what GetParamProfile later reads back, and the
            ' parameters set below are what InitialProfileProcess reads when it rebuilds Criteria.
            objModuleC.Pages = Controller.Pages
            objModuleC.Parameters = Controller.Parameters
            With oCriteria
                objModuleC.Filename = MainConfig.LocalTemplateUserScanTopFundamentalPath & "\" & oCriteria.CriteriaName & ".xml"
                objModuleC.SetParameter(resModuleProperty.TEXT_TEMPLATE_NAME, .CriteriaName)
                objModuleC.SetParameter(resModuleProperty.TEXT_SYMBOL_TYPE, CInt(.SymbolType))
                objModuleC.SetParameter(resModuleProperty.TEXT_SECTOR_SYMBOL, .Sector)
                objModuleC.SetParameter(resModuleProperty.TEXT_INDUSTRY_SYMBOL, .Industry)
                objModuleC.SetParameter(resModuleProperty.TEXT_CONDITION_LIST, .Conditions)
                objModuleC.SetParameter(resModuleProperty.TEXT_ROWS, CStr(wcScanTopFundamental1.Rows))
                objModuleC.Save()
                TemplateList.AddProfileToOthersScanTopFundamental(.CriteriaName)
            End With
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the profile's XML file and clears the stored template name if it referred to the
    ''' removed profile. It then informs TemplateList and, when the KeepTemplateServer permission is
    ''' present, asks the server to delete its copy. Nothing happens for a Nothing criteria, an
    ''' empty name, or a file that Dir cannot find.
    ''' </summary>
    Private Sub wcScanTopFundamental1_RemoveProfile(oCriteria As clsCriteria) Handles wcScanTopFundamental1.RemoveProfile
        Try
            If Not oCriteria Is Nothing AndAlso oCriteria.CriteriaName <> "" Then
                If Dir(MainConfig.LocalTemplateUserScanTopFundamentalPath & "\" & oCriteria.CriteriaName & ".xml") <> "" Then
                    Dim strTemp As String = ""
                    strTemp = MainConfig.LocalTemplateUserScanTopFundamentalPath & "\" & oCriteria.CriteriaName & ".xml"
                    If Dir(strTemp) <> "" Then
                        My.Computer.FileSystem.DeleteFile(strTemp)
                    End If
                    ' SaveCriteria holds the template name that LoadTemplate applied, so removing
                    ' any other profile leaves the stored template name alone.
                    If wcScanTopFundamental1.SaveCriteria = oCriteria.CriteriaName Then
                        Controller.SetParameter(resModuleProperty.TEXT_TEMPLATE_NAME, "")
                    End If

                    TemplateList.RemoveProfileToOthersScanTopFundamental(oCriteria.CriteriaName)
                    ' Errors from the server delete are swallowed without logging, so the local
                    ' removal and the TemplateList notice stand even when the server call fails;
                    ' the server path is relative, "ScanTopFundamental\<name>.xml".
                    Try
                        If dictPermission.ContainsKey(FeatureType.KeepTemplateServer) = True Then
                            DeleteTemplateFormServer("ScanTopFundamental\" & oCriteria.CriteriaName & ".xml")
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcScanTopFundamental1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcScanTopFundamental1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcScanTopFundamental1_EnableLoading() Handles wcScanTopFundamental1.EnableLoading
        SetShowLoading()
    End Sub

    Private Sub wcScanTopFundamental1_Activated() Handles wcScanTopFundamental1.Activated
        MyBase.Active()
    End Sub

    Private Sub wcScanTopFundamental1_Disableloading() Handles wcScanTopFundamental1.Disableloading
        SetHideLoading()
    End Sub

    ''' <summary>
    ''' Column index 2 opens a graph for the symbol, and any other column sends the symbol to a
    ''' linked window; an empty symbol does nothing.
    ''' </summary>
    Private Sub wcScanTopFundamental1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcScanTopFundamental1.DoubleClickColumn
        If Symbol <> "" Then
            If Col = 2 Then
                mdiPortal.OpenGraph(Symbol)
            Else
                ' The first enabled link in the order 1 to 4 wins, so with links 2 and 3 both on,
                ' LinkModuleNumber becomes 2; with none on it is -1 and nothing is sent.
                If FormLink = True Then
                    LinkModuleNumber = 1
                ElseIf FormLink2 = True Then
                    LinkModuleNumber = 2
                ElseIf FormLink3 = True Then
                    LinkModuleNumber = 3
                ElseIf FormLink4 = True Then
                    LinkModuleNumber = 4
                Else
                    LinkModuleNumber = -1
                End If
                If LinkModuleNumber <> -1 Then
                    ' A send already in progress makes this click do nothing rather than queue it;
                    ' the worker argument is "SET;" plus the trimmed symbol, so " ABC " is sent as
                    ' "SET;ABC".
                    If mdiPortal.bgWorkerSendSymbolLink.IsBusy <> True Then
                        mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("SET;" & Symbol.Trim())
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub wcScanTopFundamental1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcScanTopFundamental1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcScanTopFundamental1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcScanTopFundamental1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    Private Sub wcScanTopFundamental1_MouseOverColumn(ByVal strColumn As String) Handles wcScanTopFundamental1.MouseOverColumn
        ' Forwards the control's PictureBox and the column name to mdiPortal, only while the
        ' control exists.
        If wcScanTopFundamental1 Is Nothing = False Then mdiPortal.MouseOverColumn(wcScanTopFundamental1.PictureBox, strColumn)
    End Sub

    Private Sub wcScanTopFundamental1_OpenWith(ByVal Symbol As String) Handles wcScanTopFundamental1.OpenWith
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcScanTopFundamental1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcScanTopFundamental1.MouseLeaveColumn
        If wcScanTopFundamental1 Is Nothing = False Then mdiPortal.MouseLeaveColumn(bTooltimActive)
    End Sub

    Private Sub wcScanTopFundamental1_SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String) Handles wcScanTopFundamental1.SendErrorMsg
        SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    ''' <summary>
    ''' Starts the profile loading on a worker and schedules the form setting through the timer;
    ''' InitialFormSetingProcess is called directly here because Shown already runs on the UI
    ''' thread.
    ''' </summary>
    Private Sub ScanTopFundamental_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        InitialProfile()
        InitialFormSetingProcess()
    End Sub

    ''' <summary>
    ''' Records the selected profile in the Controller's parameters, the same six that LoadTemplate
    ''' reads, so a later load from this controller restores the choice. SetParameter does not go
    ''' through the Controller setter, so LoadTemplate does not run now; a Nothing criteria throws
    ''' into the catch and nothing is recorded.
    ''' </summary>
    Private Sub wcScanTopFundamental1_SelectProfileChange(oCriteria As clsCriteria) Handles wcScanTopFundamental1.SelectProfileChange
        Try
            Controller.SetParameter(resModuleProperty.TEXT_TEMPLATE_NAME, oCriteria.CriteriaName)
            Controller.SetParameter(resModuleProperty.TEXT_SYMBOL_TYPE, CInt(oCriteria.SymbolType))
            Controller.SetParameter(resModuleProperty.TEXT_SECTOR_SYMBOL, oCriteria.Sector)
            Controller.SetParameter(resModuleProperty.TEXT_INDUSTRY_SYMBOL, oCriteria.Industry)
            Controller.SetParameter(resModuleProperty.TEXT_CONDITION_LIST, oCriteria.Conditions)
            Controller.SetParameter(resModuleProperty.TEXT_ROWS, CStr(wcScanTopFundamental1.Rows))
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Writes the same six parameters as SelectProfileChange, but from the control's current state
    ''' (SaveCriteria, SymbolType, Sector, Industry, Condition, Rows). Because Rows is always
    ''' written as a number, a later LoadTemplate takes the saved-layout branch and restores these
    ''' values.
    ''' </summary>
    Private Sub wcScanTopFundamental1_ItemChange() Handles wcScanTopFundamental1.ItemChange
        Try
            If wcScanTopFundamental1 Is Nothing = False Then
                With wcScanTopFundamental1
                    Controller.SetParameter(resModuleProperty.TEXT_TEMPLATE_NAME, wcScanTopFundamental1.SaveCriteria)
                    Controller.SetParameter(resModuleProperty.TEXT_SYMBOL_TYPE, CInt(.SymbolType))
                    Controller.SetParameter(resModuleProperty.TEXT_SECTOR_SYMBOL, .Sector)
                    Controller.SetParameter(resModuleProperty.TEXT_INDUSTRY_SYMBOL, .Industry)
                    Controller.SetParameter(resModuleProperty.TEXT_CONDITION_LIST, .Condition)
                    Controller.SetParameter(resModuleProperty.TEXT_ROWS, CStr(wcScanTopFundamental1.Rows))
                End With
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Empty criteria text is ignored, so the remark button is created or updated only when the
    ''' control reports criteria.
    ''' </summary>
    Private Sub wcScanTopFundamental1_SetDisplayCriteria(ByVal strRet As String) Handles wcScanTopFundamental1.SetDisplayCriteria
        If strRet <> "" Then
            SetShowCriteriaText(strRet)
        End If
    End Sub

    ''' <summary>
    ''' Shows the criteria text followed by the end-of-day remark, and only for an authorised user.
    ''' For example, strRet "P/E &lt; 40" with DateResult "D" gives "P/E &lt; 40, * Remark : End Of
    ''' Day [ D ]", and the brackets hold "-" when DateResult is empty. Only the creating call trims
    ''' the text; later updates set it untrimmed and call Refresh to repaint.
    ''' </summary>
    Private Sub SetShowCriteriaText(Optional ByVal strRet As String = "")
        Try
            If Authorize Then
                If ToolButton Is Nothing Then
                    ToolButton = New ButtonItem
                    With ToolButton
                        If wcScanTopFundamental1.DateResult <> "" Then
                            .Text = strRet & ", * Remark : End Of Day [ " & wcScanTopFundamental1.DateResult & " ]"
                        Else
                            .Text = strRet & ", * Remark : End Of Day [ - ]"
                        End If
                        .Text = .Text.Trim()
                        .isCheckbox = True
                        .isTitleText = True
                        .BackColor = Nothing
                        .BorderColor = Nothing
                        .FontOfText = New System.Drawing.Font("Arial", 8)
                        .ForeColor = MainColor.FontRemark
                    End With
                    ListButtons.Add(ToolButton)
                Else
                    If wcScanTopFundamental1.DateResult <> "" Then
                        ToolButton.Text = strRet & ", * Remark : End Of Day [ " & wcScanTopFundamental1.DateResult & " ]"
                    Else
                        ToolButton.Text = strRet & ", * Remark : End Of Day [ - ]"
                    End If

                    Me.Refresh()

                End If

            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same button and remark as SetShowCriteriaText but without the criteria prefix;
    ''' because both share ToolButton, whichever runs last decides the text. Unlike the criteria
    ''' version, the update branch does not call Refresh.
    ''' </summary>
    Private Sub SetShowDescriptionText()
        Try
            If Authorize Then
                If ToolButton Is Nothing Then
                    ToolButton = New ButtonItem
                    With ToolButton
                        If wcScanTopFundamental1.DateResult <> "" Then
                            .Text = "* Remark : End Of Day [ " & wcScanTopFundamental1.DateResult & " ]"
                        Else
                            .Text = "* Remark : End Of Day [ - ]"
                        End If
                        .isCheckbox = True
                        .isTitleText = True
                        .BackColor = Nothing
                        .BorderColor = Nothing
                        .FontOfText = New System.Drawing.Font("Arial", 8)
                        .ForeColor = MainColor.FontRemark
                    End With
                    ListButtons.Add(ToolButton)
                Else
                    If wcScanTopFundamental1.DateResult <> "" Then
                        ToolButton.Text = "* Remark : End Of Day [ " & wcScanTopFundamental1.DateResult & " ]"
                    Else
                        ToolButton.Text = "* Remark : End Of Day [ - ]"
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
End Class
