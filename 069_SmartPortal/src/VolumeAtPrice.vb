' Hosts a volume-at-price control inside a portal module window and keeps its state in step with
' the module's Controller parameters. NewControl builds the control from global config and symbol
' lists, and must run first, since every other member reads wcVolumeAtPrice1. Assigning Controller
' while authorized runs LoadTemplate. LoadTemplate resolves symbol, interval, type and dates from
' an encoded InitialValue or from saved parameters, drops symbols the user has no permission for,
' applies permission parameters, then loads the control. Events from the control flow back the
' other way: ItemChange writes the live selection into Controller parameters, and LoadComplete
' sets the feature type and caption.
Imports TelsaNo = prjVolumeAtPrice
Imports SmartPortal.My.Resources
Public Class VolumeAtPrice
    Inherits frmMainModule
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The numeric values are not read anywhere here. AssignParameter matches permission parameter
    ''' names against each member's name through ToString, so renaming a member changes which
    ''' parameter it picks up.
    ''' </summary>
    Public Enum ParameterString As Integer
        DISPLAY_BUYSELL = 0
        DISPLAY_MODE_BETWEEN = 1
        HISTORICAL_DAY = 2
        WORDING_TYPE = 3
        GROUP_PRICE = 4
    End Enum

    ''' <summary>
    ''' Creates the hosted control and copies in the web-service connection settings, symbol lists
    ''' and lookup tables held in mdlMain and MainConfig, before the control is added to the form.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcVolumeAtPrice1 = New TelsaNo.wcVolumeAtPrice
                .wcVolumeAtPrice1.Name = "wcVolumeAtPrice1"

                .wcVolumeAtPrice1.KeyAuth = mdlMain.MainConfig.UserID
                .wcVolumeAtPrice1.SetIProxy = MainConfig.Myproxy
                .wcVolumeAtPrice1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcVolumeAtPrice1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcVolumeAtPrice1.SetMySoapVersion = MainConfig.SoapVersion
                .wcVolumeAtPrice1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcVolumeAtPrice1.URL = MainConfig.WebService

                .wcVolumeAtPrice1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
                .wcVolumeAtPrice1.SymbolListSet = arrSymbolListSet
                .wcVolumeAtPrice1.SymbolListTfex = arrSymbolListTfex
                .wcVolumeAtPrice1.ContextMenuStrip = Me.ContextMenuStrip1
                .wcVolumeAtPrice1.Dock = DockStyle.Fill
                ' CurDate is a formatted string taken from the server date, not the local clock,
                ' so the control works from the same day the server reports.
                .wcVolumeAtPrice1.CurDate = FormatDateForDateTimeServer(MainConfig.DateTimeServer, "yyyy/MM/dd")
                .wcVolumeAtPrice1.dictSymbolSecnum = dictSymbolSecnum
                .wcVolumeAtPrice1.arrListOfSymbolDRx = mdlMain.arrListOfSymbolDRx
                ' AddControl places the control in the window. RefControl then points the base
                ' form at the same instance for its shared handling.
                .AddControl(.wcVolumeAtPrice1)
                Me.RefControl = Me.wcVolumeAtPrice1
            End With
            ' The context menu is attached only after the control exists, because it was assigned
            ' ContextMenuStrip1 above.
            MyBase.AddContextMenu()

            MyBase.UseQueue(1, False)
            ' Runs last because it reads wcVolumeAtPrice1.ComboBox, which exists only after the
            ' control is created.
            AddSetToolStripColor()
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Filters pushed data by symbol before the base class handles it. Data passes when Symbol is
    ''' empty or equals the control's current SymbolList, and anything else is dropped. Example:
    ''' while the control shows "ABC", a message for "XYZ" returns early, but a message with no
    ''' symbol still goes through.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If Symbol = "" Then
            ElseIf wcVolumeAtPrice1.SymbolList = Symbol Then
            Else
                Exit Sub
            End If
            MyBase.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Only when the module is authorized, ControlComboBoxs is replaced with a new list holding
    ''' just the control's symbol combo box, which drops any earlier entries.
    ''' </summary>
    Private Sub AddSetToolStripColor()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcVolumeAtPrice1.ComboBox)
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the symbol combo box from the user's permissions. Items are cleared first, so
    ''' repeated calls do not pile up duplicates.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcVolumeAtPrice1 Is Nothing Then Exit Sub
            wcVolumeAtPrice1.ComboBox.Items.Clear()

            ' Picks the autocomplete source for the permission combination held. If the user holds
            ' neither permission, the existing AutoCompleteCustomSource is left unchanged while
            ' the item list stays empty.
            If (dictPermission.ContainsKey(FeatureType.VolumeAnalysis) AndAlso dictPermission.ContainsKey(FeatureType.VolumeAnalysisTFEX)) Then
                wcVolumeAtPrice1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSetAndTFEX
            ElseIf dictPermission.ContainsKey(FeatureType.VolumeAnalysis) Then
                wcVolumeAtPrice1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
            ElseIf dictPermission.ContainsKey(FeatureType.VolumeAnalysisTFEX) Then
                wcVolumeAtPrice1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceTFEX
            End If

            If dictPermission.ContainsKey(FeatureType.VolumeAnalysis) Then
                ' Only the exact value "N" loads the full SET list. Any other value, including an
                ' empty one, loads the list that excludes DW symbols.
                If MainGeneral.ExcludeDW = "N" Then
                    wcVolumeAtPrice1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    wcVolumeAtPrice1.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
            End If

            If dictPermission.ContainsKey(FeatureType.VolumeAnalysisTFEX) Then
                ' Futures are added before options, so they appear first in the drop-down.
                wcVolumeAtPrice1.ComboBox.Items.AddRange(arrListTfexFutureSymbol.ToArray)
                wcVolumeAtPrice1.ComboBox.Items.AddRange(arrListTfexOptionSymbol.ToArray)
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Keeps the controller out of XML serialization of this module.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            ' The base value is stored before LoadTemplate runs, because LoadTemplate reads
            ' Controller throughout. Assigning a controller therefore reloads the whole view when
            ' authorized.
            MyBase.Controller = value
            If Me.Authorize = True Then
                Call LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the symbol unchanged when it belongs to a known list and the user holds the matching
    ''' permission. Otherwise it returns "". A symbol found in arrSymbolListSet is judged only by
    ''' the SET permission, even if a TFEX list also holds it. Example: a SET symbol with no
    ''' VolumeAnalysis permission gives "". An unknown symbol always gives "".
    ''' </summary>
    Private Function CheckIsCurrentSymbol(ByVal Symbol As String) As String

        If arrSymbolListSet.Contains(Symbol) Then
            If Not mdlMain.dictPermission.ContainsKey(FeatureType.VolumeAnalysis) Then
                Symbol = ""
            End If

        ElseIf arrListTfexFutureSymbol.Contains(Symbol) OrElse arrListTfexOptionSymbol.Contains(Symbol) Then
            If Not mdlMain.dictPermission.ContainsKey(FeatureType.VolumeAnalysisTFEX) Then
                Symbol = ""
            End If
        Else
            Symbol = ""
        End If
        Return Symbol
    End Function

    ''' <summary>
    ''' Decides what the control should show, writes those choices back into the controller, applies
    ''' permission settings, then calls LoadControl. All locals start as "" so later blank checks
    ''' can tell when a value was never found.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim strSymbol, strInterval, sType, sStartDate, sEndDate As String
            strSymbol = ""
            strInterval = ""
            sType = ""
            sStartDate = ""
            sEndDate = ""
            'Change Date Format
            sStartDate = mdlFunctions.FormatDateForDateTimeServer(MainConfig.DateTimeServer, "yyyy/MM/dd")
            sEndDate = mdlFunctions.FormatDateForDateTimeServer(MainConfig.DateTimeServer, "yyyy/MM/dd")

            wcVolumeAtPrice1.DateTimeServer = mdlMain.MainConfig.DateTimeServer
            wcVolumeAtPrice1.bIsBuddhistDate = mdlMain.booBudistDate
            wcVolumeAtPrice1.UserId = mdlMain.MainConfig.UserID
            ' A non-empty InitialValue means the window was opened with a passed-in symbol, which
            ' takes priority over saved parameters. Its form is either an encoded symbol, or an
            ' encoded symbol followed by "#" and an interval.
            If Controller.InitialValue <> "" Then
                If InStr(Controller.InitialValue, "#", CompareMethod.Text) > 0 Then
                    Dim strSplit() As String
                    ' Split on a string known to hold "#" gives at least two elements, so
                    ' strSplit(1) exists. Example: "<encoded>#5" gives a decoded and checked
                    ' symbol with interval "5", while "<encoded>#x" leaves the interval "", which
                    ' is defaulted to 0 further down.
                    strSplit = Split(Controller.InitialValue, "#")
                    If strSplit(0) IsNot Nothing Then strSymbol = CheckIsCurrentSymbol(oEncryptDecrypt.Decode(strSplit(0)))
                    If strSplit(1) IsNot Nothing Then
                        If IsNumeric(strSplit(1)) Then
                            strInterval = strSplit(1)
                        End If

                    End If

                    ' The Integer 0 is stored into a String variable, so sType becomes "0".
                    sType = 0

                Else
                    ' Without "#", the whole value is the encoded symbol and the interval is fixed
                    ' at "0".
                    strSymbol = CheckIsCurrentSymbol(oEncryptDecrypt.Decode(Controller.InitialValue))
                    strInterval = 0

                    sType = 0
                End If
                ' The passed-in values are persisted so later reloads restore them. Group price
                ' settings are reset to period "1" and selection index "0".
                Controller.SetParameter(resModuleProperty.TEXT_SYMBOL_LIST, strSymbol)
                Controller.SetParameter(resModuleProperty.TEXT_INTERVAL, strInterval)
                Controller.SetParameter(resModuleProperty.TEXT_VOL_TYPE_MODE, sType)
                Controller.SetParameter(resModuleProperty.TEXT_START_DATE, sStartDate)
                Controller.SetParameter(resModuleProperty.TEXT_END_DATE, sEndDate)

                Controller.SetParameter(resModuleProperty.TEXT_GROUPPRICE_PERIOD, "1")
                Controller.SetParameter(resModuleProperty.TEXT_GROUPPRICE_SELECT, "0")
            Else
                ' Restore path: the saved symbol is run through CheckIsCurrentSymbol again,
                ' because permissions may have changed since it was stored.
                strSymbol = CheckIsCurrentSymbol(Controller.GetParameter(resModuleProperty.TEXT_SYMBOL_LIST, Nothing))
                strInterval = Controller.GetParameter(resModuleProperty.TEXT_INTERVAL, Nothing)
                sType = Controller.GetParameter(resModuleProperty.TEXT_VOL_TYPE_MODE, Nothing)
                ' Saved dates replace the server-date defaults only when they are non-blank.
                If Controller.GetParameter(resModuleProperty.TEXT_START_DATE, Nothing) <> "" Then
                    sStartDate = Controller.GetParameter(resModuleProperty.TEXT_START_DATE, Nothing)
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_END_DATE, Nothing) <> "" Then
                    sEndDate = Controller.GetParameter(resModuleProperty.TEXT_END_DATE, Nothing)
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_GROUPPRICE_PERIOD, Nothing) <> "" Then
                    wcVolumeAtPrice1.tsTextBoxPeriod.Text = Controller.GetParameter(resModuleProperty.TEXT_GROUPPRICE_PERIOD, Nothing)
                End If
                If Controller.GetParameter(resModuleProperty.TEXT_GROUPPRICE_SELECT, Nothing) <> "" Then
                    ' CInt throws on a saved value that is not a whole number. The catch below
                    ' then logs it, and the remaining steps, including LoadControl, are skipped.
                    wcVolumeAtPrice1.tsComboxGroupPrice.SelectedIndex = CInt(Controller.GetParameter(resModuleProperty.TEXT_GROUPPRICE_SELECT, Nothing))
                End If

            End If

            ' In VB, a Nothing string compares equal to "", so this also covers a parameter that
            ' was never saved. The default 0 is written back so the controller holds a value.
            If strInterval = "" Then
                strInterval = 0
                Controller.SetParameter(resModuleProperty.TEXT_INTERVAL, strInterval)
            End If
            If sType = "" Then
                sType = 0
                Controller.SetParameter(resModuleProperty.TEXT_VOL_TYPE_MODE, sType)
            End If
            ' A symbol is applied only if arrSymbolListSet or arrSymbolListTfex contains it. This
            ' is a different TFEX list from the futures and options lists checked in
            ' CheckIsCurrentSymbol.
            If strSymbol <> "" Then

                If arrSymbolListSet.Contains(strSymbol) OrElse arrSymbolListTfex.Contains(strSymbol) Then
                    wcVolumeAtPrice1.SymbolList = strSymbol
                End If
            Else
                ' With no usable symbol, the control is given the market type from the
                ' controller's feature type. A feature type matching neither leaves the control
                ' untouched.
                If Controller.FeatureTypeId = FeatureType.VolumeAnalysis Then
                    wcVolumeAtPrice1.SetSymbolTypeSpecial(TelsaNo.enumType.eSET)
                ElseIf Controller.FeatureTypeId = FeatureType.VolumeAnalysisTFEX Then
                    wcVolumeAtPrice1.SetSymbolTypeSpecial(TelsaNo.enumType.eTFEX)
                End If
            End If
            If strInterval <> "" Then
                ' Interval is assigned from a numeric string, relying on implicit conversion.
                If IsNumeric(strInterval) Then wcVolumeAtPrice1.Interval = strInterval
            End If

            If sType <> "" Then wcVolumeAtPrice1.TypeMode = sType

            If sStartDate <> "" Then
                wcVolumeAtPrice1.StartDate = sStartDate
            End If

            If sEndDate <> "" Then
                wcVolumeAtPrice1.EndDate = sEndDate
            End If

            ' Only the first link flag that is set gets the icon, checked in order 1 to 4. Unlike
            ' RefreshProperties, this does not clear icons on the other link items.
            If Me.FormLink Then
                Me.ContextMenuStrip1.Items(resContextMenu.TEXT_MENU_LINK_1).Image = Me.ImageList1.Images(3)
            ElseIf Me.FormLink2 Then
                Me.ContextMenuStrip1.Items(resContextMenu.TEXT_MENU_LINK_2).Image = Me.ImageList1.Images(3)
            ElseIf Me.FormLink3 Then
                Me.ContextMenuStrip1.Items(resContextMenu.TEXT_MENU_LINK_3).Image = Me.ImageList1.Images(3)
            ElseIf Me.FormLink4 Then
                Me.ContextMenuStrip1.Items(resContextMenu.TEXT_MENU_LINK_4).Image = Me.ImageList1.Images(3)
            End If

            ' Permission-driven display settings must be applied before LoadControl so the first
            ' load already respects them.
            AssignParameter()

            wcVolumeAtPrice1.dictIPO = dictIPO
            wcVolumeAtPrice1.LoadControl()
            ' InitialValue is cleared so the next LoadTemplate, such as one triggered by
            ' reassigning the controller, takes the saved-parameter path.
            Controller.InitialValue = ""
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Saves the group price selection, and the period only when it is numeric. Any exception is
    ''' discarded without being logged.
    ''' </summary>
    Public Overrides Sub UpdateController()
        Try
            Controller.SetParameter(resModuleProperty.TEXT_GROUPPRICE_SELECT, wcVolumeAtPrice1.tsComboxGroupPrice.SelectedIndex)
            If IsNumeric(wcVolumeAtPrice1.tsTextBoxPeriod.Text) Then Controller.SetParameter(resModuleProperty.TEXT_GROUPPRICE_PERIOD, wcVolumeAtPrice1.tsTextBoxPeriod.Text)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reads the parameter lists of the SET and TFEX permissions and turns each value into display
    ''' settings on ActiveSET and ActiveTFEX. Parameters with empty values are skipped, so those
    ''' settings keep whatever the control already had.
    ''' </summary>
    Private Sub AssignParameter()
        Try
            If wcVolumeAtPrice1 Is Nothing Then Exit Sub
            Dim permissionSet As clsPermission = Nothing
            Dim permissionTfex As clsPermission = Nothing
            If mdlMain.dictPermission.ContainsKey(FeatureType.VolumeAnalysis) Then permissionSet = mdlMain.dictPermission.Item(FeatureType.VolumeAnalysis)
            If mdlMain.dictPermission.ContainsKey(FeatureType.VolumeAnalysisTFEX) Then permissionTfex = mdlMain.dictPermission.Item(FeatureType.VolumeAnalysisTFEX)

            If permissionSet IsNot Nothing Then
                For Each param As clsParameters In permissionSet.ParamList
                    If param IsNot Nothing Then
                        If param.Value <> "" Then
                            ' The parameter name is upper-cased. The enum names are already upper
                            ' case, so matching ignores the parameter's case.
                            Select Case param.Name.ToUpper

                                Case VolumeAtPrice.ParameterString.GROUP_PRICE.ToString.ToUpper
                                    If IsNumeric(param.Value) Then
                                        ' A numeric string compared with a number is converted
                                        ' first, so "0.0" also counts as 0. Values 0 and 1 map to
                                        ' show and hide. Any other number, such as 2 or 7, maps to
                                        ' limit, and so does a non-numeric value.
                                        If param.Value = 0 Then
                                            wcVolumeAtPrice1.ActiveSET.GroupPricePermission = TelsaNo.enumPermission.eShow
                                        ElseIf param.Value = 1 Then
                                            wcVolumeAtPrice1.ActiveSET.GroupPricePermission = TelsaNo.enumPermission.eHide
                                        Else
                                            wcVolumeAtPrice1.ActiveSET.GroupPricePermission = TelsaNo.enumPermission.eLimit
                                        End If
                                    Else
                                        wcVolumeAtPrice1.ActiveSET.GroupPricePermission = TelsaNo.enumPermission.eLimit
                                    End If

                                Case VolumeAtPrice.ParameterString.DISPLAY_BUYSELL.ToString
                                    ' Only an exact "Y" turns buy/sell display on. "N" and
                                    ' anything else turn it off.
                                    If param.Value = "Y" Then
                                        wcVolumeAtPrice1.ActiveSET.DisplayBuySell = TelsaNo.enumDisplayBuySell.eTrue
                                    ElseIf param.Value = "N" Then
                                        wcVolumeAtPrice1.ActiveSET.DisplayBuySell = TelsaNo.enumDisplayBuySell.eFalse
                                    Else
                                        wcVolumeAtPrice1.ActiveSET.DisplayBuySell = TelsaNo.enumDisplayBuySell.eFalse
                                    End If

                                Case VolumeAtPrice.ParameterString.DISPLAY_MODE_BETWEEN.ToString
                                    If IsNumeric(param.Value) Then
                                        ' 0 gives show, 1 gives hide, and every other number gives
                                        ' limit. A non-numeric value gives hide for SET, whereas
                                        ' the TFEX branch below gives limit for the same input.
                                        If param.Value = 0 Then
                                            wcVolumeAtPrice1.ActiveSET.Permission = TelsaNo.enumPermission.eShow
                                        ElseIf param.Value = 1 Then
                                            wcVolumeAtPrice1.ActiveSET.Permission = TelsaNo.enumPermission.eHide
                                        ElseIf param.Value = 2 Then
                                            wcVolumeAtPrice1.ActiveSET.Permission = TelsaNo.enumPermission.eLimit
                                        Else
                                            wcVolumeAtPrice1.ActiveSET.Permission = TelsaNo.enumPermission.eLimit
                                        End If
                                    Else
                                        wcVolumeAtPrice1.ActiveSET.Permission = TelsaNo.enumPermission.eHide
                                    End If

                                Case VolumeAtPrice.ParameterString.HISTORICAL_DAY.ToString
                                    If IsNumeric(param.Value) Then
                                        ' Non-numeric values fall back to 30 days.
                                        wcVolumeAtPrice1.ActiveSET.HistoricalDay = param.Value
                                    Else
                                        wcVolumeAtPrice1.ActiveSET.HistoricalDay = 30
                                    End If

                                Case VolumeAtPrice.ParameterString.WORDING_TYPE.ToString
                                    If param.Value <> "" Then
                                        wcVolumeAtPrice1.ActiveSET.WordingType = param.Value
                                    End If

                            End Select
                        End If
                    End If
                Next
            End If

            If permissionTfex IsNot Nothing Then
                ' Same mapping as the SET loop, applied to ActiveTFEX, with a non-numeric
                ' DISPLAY_MODE_BETWEEN as the only difference.
                For Each param As clsParameters In permissionTfex.ParamList
                    If param IsNot Nothing Then
                        If param.Value <> "" Then
                            Select Case param.Name.ToUpper

                                Case VolumeAtPrice.ParameterString.GROUP_PRICE.ToString.ToUpper
                                    If IsNumeric(param.Value) Then
                                        If param.Value = 0 Then
                                            wcVolumeAtPrice1.ActiveTFEX.GroupPricePermission = TelsaNo.enumPermission.eShow
                                        ElseIf param.Value = 1 Then
                                            wcVolumeAtPrice1.ActiveTFEX.GroupPricePermission = TelsaNo.enumPermission.eHide
                                        Else
                                            wcVolumeAtPrice1.ActiveTFEX.GroupPricePermission = TelsaNo.enumPermission.eLimit
                                        End If
                                    Else
                                        wcVolumeAtPrice1.ActiveTFEX.GroupPricePermission = TelsaNo.enumPermission.eLimit
                                    End If

                                Case VolumeAtPrice.ParameterString.DISPLAY_BUYSELL.ToString
                                    If param.Value = "Y" Then
                                        wcVolumeAtPrice1.ActiveTFEX.DisplayBuySell = TelsaNo.enumDisplayBuySell.eTrue
                                    ElseIf param.Value = "N" Then
                                        wcVolumeAtPrice1.ActiveTFEX.DisplayBuySell = TelsaNo.enumDisplayBuySell.eFalse
                                    Else
                                        wcVolumeAtPrice1.ActiveTFEX.DisplayBuySell = TelsaNo.enumDisplayBuySell.eFalse
                                    End If

                                Case VolumeAtPrice.ParameterString.DISPLAY_MODE_BETWEEN.ToString
                                    If IsNumeric(param.Value) Then
                                        If param.Value = 0 Then
                                            wcVolumeAtPrice1.ActiveTFEX.Permission = TelsaNo.enumPermission.eShow
                                        ElseIf param.Value = 1 Then
                                            wcVolumeAtPrice1.ActiveTFEX.Permission = TelsaNo.enumPermission.eHide
                                        ElseIf param.Value = 2 Then
                                            wcVolumeAtPrice1.ActiveTFEX.Permission = TelsaNo.enumPermission.eLimit
                                        Else
                                            wcVolumeAtPrice1.ActiveTFEX.Permission = TelsaNo.enumPermission.eLimit
                                        End If
                                    Else
                                        ' For TFEX, a non-numeric display mode becomes limit
                                        ' rather than hide.
                                        wcVolumeAtPrice1.ActiveTFEX.Permission = TelsaNo.enumPermission.eLimit
                                    End If

                                Case VolumeAtPrice.ParameterString.HISTORICAL_DAY.ToString
                                    If IsNumeric(param.Value) Then
                                        wcVolumeAtPrice1.ActiveTFEX.HistoricalDay = param.Value
                                    Else
                                        wcVolumeAtPrice1.ActiveTFEX.HistoricalDay = 30
                                    End If

                                Case VolumeAtPrice.ParameterString.WORDING_TYPE.ToString
                                    If param.Value <> "" Then
                                        wcVolumeAtPrice1.ActiveTFEX.WordingType = param.Value
                                    End If

                            End Select
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    ''' <summary>
    ''' Re-reads the global autocomplete flag, doing nothing if the control has not been created
    ''' yet.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
        If wcVolumeAtPrice1 Is Nothing Then Exit Sub
        wcVolumeAtPrice1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
    End Sub
    Public Overrides Sub UpdateFlash()
    End Sub
    ''' <summary>
    ''' Applies per-window settings from the controller. Colours are parsed from HTML colour strings
    ''' such as "#FFFFFF", so these values override the global BgColor and GridColor set by
    ''' UpdateColor if this runs afterwards.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        If wcVolumeAtPrice1 Is Nothing Then Exit Sub
        UpdateDisplayVolume()
        wcVolumeAtPrice1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
        wcVolumeAtPrice1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
        wcVolumeAtPrice1.FontSize = Controller.FontSize
        wcVolumeAtPrice1.FontName = Controller.FontName

        ' The link flags are copied before the menu loop, because the loop reads them.
        Me.FormLink = Controller.Link1
        Me.FormLink2 = Controller.Link2
        Me.FormLink3 = Controller.Link3
        Me.FormLink4 = Controller.Link4

        ' Each link submenu item is matched by its text. Linked items get image 3 and all other
        ' link items have their image cleared, so the icons always reflect the current flags.
        For Each objMenuSub As ToolStripItem In Me.LinkToolStripMenuItem.DropDownItems
            Select Case objMenuSub.Text
                Case resContextMenu.TEXT_MENU_LINK_1
                    If Me.FormLink Then
                        objMenuSub.Image = Me.ImageList1.Images(3)
                    Else
                        objMenuSub.Image = Nothing
                    End If
                Case resContextMenu.TEXT_MENU_LINK_2
                    If Me.FormLink2 Then
                        objMenuSub.Image = Me.ImageList1.Images(3)
                    Else
                        objMenuSub.Image = Nothing
                    End If
                Case resContextMenu.TEXT_MENU_LINK_3
                    If Me.FormLink3 Then
                        objMenuSub.Image = Me.ImageList1.Images(3)
                    Else
                        objMenuSub.Image = Nothing
                    End If
                Case resContextMenu.TEXT_MENU_LINK_4
                    If Me.FormLink4 Then
                        objMenuSub.Image = Me.ImageList1.Images(3)
                    Else
                        objMenuSub.Image = Nothing
                    End If
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Pushes the global display-volume option into the control.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If wcVolumeAtPrice1 Is Nothing Then Exit Sub
        wcVolumeAtPrice1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
    End Sub
    ''' <summary>
    ''' Copies the application-wide colour palette into the control. It exits silently if the
    ''' control has not been created.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcVolumeAtPrice1 Is Nothing Then Exit Sub
            With wcVolumeAtPrice1
                .UpColor = MainColor.Up
                .DownColor = MainColor.Down
                .NoChgColor = MainColor.NoChg
                .VolumeColor = MainColor.Volume
                .BuyColor = MainColor.Buy
                .SellColor = MainColor.Sell
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .ValueColor = MainColor.Value
                .ToolStripBgColor = MainColor.BgColorToolStrip
                .ToolStripForeColor = MainColor.FontColorToolStrip

                .TextBoxBgColor = MainColor.BgColorTextBox
                .TextBoxForeColor = MainColor.FontColorTextBox

                .ComboBoxBgColor = MainColor.BgColorComboBox
                .ComboBoxForeColor = MainColor.FontColorComboBox

                .ToolStripRenderMode = MainColor.RenderModeClient
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .HeaderColor = MainColor.HeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .SortColor = MainColor.SortHeaderBg

            End With
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "Control Event"
    ''' <summary>
    ''' Lets the base form react when the hosted control is activated.
    ''' </summary>
    Private Sub wcVolumeAtPrice1_Activated() Handles wcVolumeAtPrice1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' The control raises this event and the next to switch the window's loading indicator off and
    ''' on.
    ''' </summary>
    Private Sub wcVolumeAtPrice1_Disableloading() Handles wcVolumeAtPrice1.Disableloading
        If wcVolumeAtPrice1 Is Nothing Then
            Exit Sub
        End If
        SetHideLoading()
    End Sub

    ''' <summary>
    ''' Passes dragged symbols and their colour to the main application window.
    ''' </summary>
    Private Sub wcVolumeAtPrice1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcVolumeAtPrice1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcVolumeAtPrice1_EnableLoading() Handles wcVolumeAtPrice1.EnableLoading
        If wcVolumeAtPrice1 Is Nothing Then
            Exit Sub
        End If
        SetShowLoading()
    End Sub
    ''' <summary>
    ''' Sets the feature type on both the form and the controller from the symbol's market. Empty or
    ''' unknown symbols leave both unchanged. TFEX membership is tested against the futures and
    ''' options lists.
    ''' </summary>
    Private Sub SetFeatureIdBySymbol(ByVal strSymbol As String)
        Try
            If strSymbol <> "" Then
                If arrSymbolListSet.Contains(strSymbol) Then
                    FeatureTypeID = FeatureType.VolumeAnalysis
                    Controller.FeatureTypeId = FeatureType.VolumeAnalysis
                ElseIf arrListTfexFutureSymbol.Contains(strSymbol) OrElse arrListTfexOptionSymbol.Contains(strSymbol) Then
                    FeatureTypeID = FeatureType.VolumeAnalysisTFEX
                    Controller.FeatureTypeId = FeatureType.VolumeAnalysisTFEX
                End If
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Raised when the user changes the selection in the control. The new values are written to the
    ''' controller so LoadTemplate can restore them, and the feature type follows the symbol.
    ''' </summary>
    Private Sub wcVolumeAtPrice1_ItemChange(ByVal strSymbol As String, ByVal strTypeMode As String, ByVal strInterval As String, ByVal strStartDate As String, ByVal strEndDate As String) Handles wcVolumeAtPrice1.ItemChange
        Controller.SetParameter(resModuleProperty.TEXT_SYMBOL_LIST, strSymbol)
        Controller.SetParameter(resModuleProperty.TEXT_INTERVAL, strInterval)
        Controller.SetParameter(resModuleProperty.TEXT_VOL_TYPE_MODE, strTypeMode)
        Controller.SetParameter(resModuleProperty.TEXT_START_DATE, strStartDate)
        Controller.SetParameter(resModuleProperty.TEXT_END_DATE, strEndDate)

        SetFeatureIdBySymbol(strSymbol)

        ' The group price settings are saved in their own Try, so a failure here does not undo the
        ' parameters already stored above.
        Try
            Controller.SetParameter(resModuleProperty.TEXT_GROUPPRICE_SELECT, wcVolumeAtPrice1.tsComboxGroupPrice.SelectedIndex)
            If IsNumeric(wcVolumeAtPrice1.tsTextBoxPeriod.Text) Then Controller.SetParameter(resModuleProperty.TEXT_GROUPPRICE_PERIOD, wcVolumeAtPrice1.tsTextBoxPeriod.Text)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & mdlFunctions.GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' After a load, the feature type follows the reported market. Only a TypeSymbol of exactly
    ''' "SET" after trimming counts as SET, and any other value counts as TFEX. An empty symbol
    ''' keeps the current feature type, but the caption is always recomputed.
    ''' </summary>
    Private Sub wcVolumeAtPrice1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcVolumeAtPrice1.LoadComplete

        Symbol = Symbol.Trim.ToUpper
        If Symbol <> "" Then
            If TypeSymbol.Trim = "SET" Then
                Controller.FeatureTypeId = FeatureType.VolumeAnalysis
            Else
                Controller.FeatureTypeId = FeatureType.VolumeAnalysisTFEX
            End If
        End If

        Controller.Caption = GetWindowCaption(Controller.FeatureTypeId)
        MyBase.LoadComplete(Symbol, TypeSymbol)
    End Sub
    ''' <summary>
    ''' The net profit, dividend and fundamental menu items are enabled only for symbols whose
    ''' trimmed, upper-cased form is a key in dicSET.
    ''' </summary>
    Private Sub wcVolumeAtPrice1_OpenWith(ByVal Symbol As String) Handles wcVolumeAtPrice1.OpenWith
        If dicSET.ContainsKey(Symbol.Trim.ToUpper) = False Then
            Me.NetProfitToolStripMenuItem.Enabled = False
            Me.DividendAnalysisToolStripMenuItem.Enabled = False
            Me.FundamentalToolStripMenuItem.Enabled = False
        Else
            Me.NetProfitToolStripMenuItem.Enabled = True
            Me.DividendAnalysisToolStripMenuItem.Enabled = True
            Me.FundamentalToolStripMenuItem.Enabled = True
        End If

        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    ''' <summary>
    ''' Sends the control's error reports to the base form's handler.
    ''' </summary>
    Private Sub wcVolumeAtPrice1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcVolumeAtPrice1.SendErrorMsg
        MyBase.SendErrorMsg(SubName, ErrorMsg)
    End Sub
    Private Sub wcVolumeAtPrice1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcVolumeAtPrice1.StartGetWs
        MyBase.StartGetWs(Symbol, TypeSymbol)
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub
    ''' <summary>
    ''' The control's toolbar is made visible once the window has been shown.
    ''' </summary>
    Private Sub VolumeAtPrice_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If wcVolumeAtPrice1 IsNot Nothing Then
            wcVolumeAtPrice1.PanelToolbar.Visible = True
        End If
    End Sub
#End Region

End Class
