' Hosts a fund-ranking grid control inside a portal module form. It feeds the control reference
' data and saved settings, and keeps the module's settings object in step with what the user
' picks. Assigning Controller triggers LoadTemplate, which builds default columns from permission
' parameters, copies broker and fund-category data into the control, fills the fund-type combo and
' then loads the control. When the form is shown, profile files are read from the user's
' fund-ranking folder and a one-shot timer applies form settings. Events raised by the control are
' relayed to the portal, to the link worker or to disk as profile files.
Imports System.Xml.Serialization
Imports System.Text
Imports System.ComponentModel

Public Class frmFundRanking
    Inherits frmMainModule
#Region " Fields "
#Region " symbol text field "
    Private ToolButton As ButtonItem = Nothing
    ''' <summary>
    ''' First entry added to the fund-type combo, so it sits at index 0. It is selected when no
    ''' saved fund type is given or when nothing matches the saved value.
    ''' </summary>
    Private SetComboboxText As String = "Select Fund Type"
    ''' <summary>
    ''' Created in NewControl and Nothing until then, which is why several handlers and methods
    ''' below check it before use; the Handles clauses further down attach to its events.
    ''' </summary>
    Friend WithEvents wcFundRanking1 As TorneRel.Windows.Forms.FundRanking.ucFundRanking = Nothing
    ''' <summary>
    ''' Label placed between two runs of dashes to form the header row above the tax-allowance
    ''' entries in the fund-type combo.
    ''' </summary>
    Private strFixFundTaxAllowance As String = "Fund for tax allowance"
#End Region
#Region " background worker "
    ''' <summary>
    ''' Holds decoded extra permission parameters, keyed by the integer before their first
    ''' semicolon, so its Values come out in ascending key order. It is a field and InitialParameter
    ''' never clears it, so entries persist between calls.
    ''' </summary>
    Private sortlistParam As New SortedList(Of Integer, String)
    ''' <summary>
    ''' Member names are compared, through ToString, with the upper-cased parameter names in
    ''' InitialParameter. A parameter gets special handling only when its name equals one of these
    ''' members, ignoring case.
    ''' </summary>
    Enum ParameterString
        TEXT_DEFAULT_ROWS
        TEXT_DEFAULT_PROFILE_NAME
        TEXT_DEFAULT_PERIODS
    End Enum

    Delegate Sub InitialFundTypeHandler()
    Delegate Sub InitialPeriodHandler()
    ''' <summary>
    ''' Wraps InitialProfileProcess so the background worker can pass it to Control.Invoke.
    ''' </summary>
    Delegate Sub InitialProfileHandler()

#End Region
#End Region
    ''' <summary>
    ''' Runs on a thread-pool thread, but Me.Invoke marshals InitialProfileProcess back to the
    ''' form's UI thread and blocks until it finishes. All file reading and control updates
    ''' therefore happen on the UI thread; the worker only defers when they start.
    ''' </summary>
    Private Sub InitialProfileBgWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)
        Try
            Me.Invoke(New InitialProfileHandler(AddressOf InitialProfileProcess))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Called from the Shown handler. A new worker is created on each call and no completion
    ''' handler is attached, so errors surface only through the logging in the DoWork handler and in
    ''' InitialProfileProcess.
    ''' </summary>
    Public Sub InitialProfile()
        Try
            Dim bgWorker As New System.ComponentModel.BackgroundWorker
            AddHandler bgWorker.DoWork, AddressOf InitialProfileBgWorker_DoWork
            bgWorker.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Builds one criteria entry per XML file in the user's fund-ranking template folder and
    ''' registers it in the control. bLoaded is false while the dictionary is filled and returns to
    ''' true only after InitialCriteria runs. If an exception escapes, the Catch logs it and bLoaded
    ''' stays false.
    ''' </summary>
    Private Sub InitialProfileProcess()
        Try
            If Authorize Then
                If Not wcFundRanking1 Is Nothing Then
                    wcFundRanking1.bLoaded = False
                    Dim lst As ObjectModel.ReadOnlyCollection(Of String) = Nothing
                    Dim Filename() As String = Nothing
                    Dim strProfileName As String = ""
                    Dim FileController As ModuleController = Nothing
                    Dim M As TorneRel.Windows.Forms.FundRanking.clsCriteria = Nothing
                    ' Only the top level of the folder is searched, and only *.xml files. The
                    ' profile name is the last path part with ".xml" removed: "C:\T\Growth.xml"
                    ' splits on backslashes into {"C:", "T", "Growth.xml"}, and the last element
                    ' gives "Growth".
                    lst = My.Computer.FileSystem.GetFiles(MainConfig.LocalTemplateUserFundRankingPath, FileIO.SearchOption.SearchTopLevelOnly, New String() {"*.xml"})
                    For Each FullFilename As String In lst
                        If InStr(FullFilename, "\") > 0 Then
                            Filename = FullFilename.Split(CType("\", Char))
                            strProfileName = Filename(UBound(Filename)).Replace(".xml", "")
                            If strProfileName.Trim <> "" Then
                                M = New TorneRel.Windows.Forms.FundRanking.clsCriteria
                                FileController = New ModuleController
                                FileController = TorneRel.Libraries.Serialization.SerializeProvider.Load(FullFilename, GetType(ModuleController))
                                ' A file that does not load as a ModuleController is skipped, and
                                ' the loop moves on to the next file.
                                If FileController Is Nothing Then Continue For
                                M.CriteriaName = strProfileName
                                ' Conditions are read from the TEXT_CONDITION_LIST parameter, the
                                ' same key that wcFundRanking1_AddProfile writes when it saves a
                                ' profile file.
                                M.Conditions = FileController.GetParameter(resModuleProperty.TEXT_CONDITION_LIST)
                                M.FundTypeId = FileController.GetParameter(resModuleProperty.TEXT_INDICATOR_ID)
                                ' A name already present in Criteria keeps its existing entry.
                                ' This also makes repeated runs harmless for names that were
                                ' loaded before.
                                If Not wcFundRanking1.Criteria.ContainsKey(M.CriteriaName) Then
                                    wcFundRanking1.Criteria.Add(M.CriteriaName, M)
                                End If
                            End If
                        End If
                    Next
                    wcFundRanking1.InitialCriteria()
                    wcFundRanking1.bLoaded = True
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
        End Try
    End Sub
    ''' <summary>
    ''' Fills the fund-type combo and selects the entry matching the saved TEXT_FUNDTYPE_ID. The
    ''' control's FundCategoryByAsset and FundTaxAllowance are filled from the global dictionaries
    ''' only when empty, so later calls reuse them. Combo order is: the placeholder, then for each
    ''' asset with categories a header followed by its categories, then the tax-allowance header
    ''' followed by its items.
    ''' </summary>
    Private Sub InitialFundType()
        Try
            Dim strFundIdOpen As String = ""
            strFundIdOpen = Controller.GetParameter(resModuleProperty.TEXT_FUNDTYPE_ID)
            If Authorize Then
                If Not wcFundRanking1 Is Nothing Then
                    Dim iIdx As Integer = 0
                    ' Converts each global category item, including its symbols, into the
                    ' control's own clsFundCategoryItem type, keyed first by asset and then by
                    ' category id. A category id repeated within one asset makes Dictionary.Add
                    ' throw, and the Catch at the end abandons the rest of the method.
                    If wcFundRanking1.FundCategoryByAsset Is Nothing OrElse wcFundRanking1.FundCategoryByAsset.Count <= 0 Then
                        If wcFundRanking1.FundCategoryByAsset Is Nothing Then wcFundRanking1.FundCategoryByAsset = New Dictionary(Of String, Dictionary(Of String, TorneRel.Windows.Forms.FundRanking.clsFundCategoryItem))
                        For Each sAssetSymbol As String In dictFundCategoryByAsset.Keys
                            If Not wcFundRanking1.FundCategoryByAsset.ContainsKey(sAssetSymbol) Then wcFundRanking1.FundCategoryByAsset.Add(sAssetSymbol, New Dictionary(Of String, TorneRel.Windows.Forms.FundRanking.clsFundCategoryItem))
                            Dim dictTemp As Dictionary(Of String, clsFundCategoryItem) = dictFundCategoryByAsset(sAssetSymbol)
                            For Each M As clsFundCategoryItem In dictTemp.Values
                                Dim objFundCategoryItem As New TorneRel.Windows.Forms.FundRanking.clsFundCategoryItem
                                With objFundCategoryItem
                                    .Asset = M.sAIMCBoard
                                    .CatId = M.sAIMCID
                                    .DescEn = M.sAIMC
                                    For Each objItem As TorneRel.Windows.Forms.StockChart.SymbolFundItem In M.Symbols.Values
                                        .Symbols.Add(objItem.Symbol, objItem)
                                    Next
                                End With
                                wcFundRanking1.FundCategoryByAsset(sAssetSymbol).Add(objFundCategoryItem.CatId, objFundCategoryItem)
                            Next
                        Next
                    End If
                    ' Added before any header or item so the placeholder is always index 0, the
                    ' fallback selection.
                    wcFundRanking1.ComboBoxFundType.Items.Add(SetComboboxText)
                    Dim strDesc As String = ""
                    If Not wcFundRanking1.FundCategoryByAsset Is Nothing AndAlso wcFundRanking1.FundCategoryByAsset.Count > 0 Then
                        For Each fund As KeyValuePair(Of String, Dictionary(Of String, TorneRel.Windows.Forms.FundRanking.clsFundCategoryItem)) In wcFundRanking1.FundCategoryByAsset
                            With fund
                                If .Value.Count > 0 Then
                                    ' Header text is the asset key placed between two runs of
                                    ' eight dashes, each separated from the key by a space.
                                    strDesc = "-------- " & fund.Key & " --------"
                                    Dim Header As New TorneRel.Windows.Forms.FundRanking.clsFundHeaderCategoryItem
                                    Header.text_display = strDesc
                                    Dim symbol As Dictionary(Of String, TorneRel.Windows.Forms.FundRanking.clsFundCategoryItem) = .Value
                                    Header.cate_symbol = symbol
                                    wcFundRanking1.ComboBoxFundType.Items.Add(Header)
                                    ' The header match ignores dashes, case and outer spaces.
                                    ' "-------- ABC --------" becomes "abc" once dashes are
                                    ' removed and the text is trimmed, so a saved value of "ABC"
                                    ' selects this header row. Count - 1 is the index of the item
                                    ' just added.
                                    If Trim(strDesc.Trim.ToLower.Replace("-", "")) = Trim(strFundIdOpen.Trim.ToLower.Replace("-", "")) Then
                                        iIdx = wcFundRanking1.ComboBoxFundType.Items.Count - 1
                                    End If
                                    For Each item As KeyValuePair(Of String, TorneRel.Windows.Forms.FundRanking.clsFundCategoryItem) In .Value
                                        wcFundRanking1.ComboBoxFundType.Items.Add(item.Value)
                                        ' Category rows match on their dictionary key, trimmed and
                                        ' upper-cased. Matching continues through every row, so
                                        ' the last match wins.
                                        If Not strFundIdOpen Is Nothing AndAlso item.Key.ToString.Trim.ToUpper = strFundIdOpen.Trim.ToUpper Then
                                            iIdx = wcFundRanking1.ComboBoxFundType.Items.Count - 1
                                        End If
                                    Next
                                End If
                            End With

                        Next
                    End If

                    ' Tax-allowance items are copied only once. Blank type keys and types already
                    ' present are skipped, and each item is keyed by its type.
                    If wcFundRanking1.FundTaxAllowance Is Nothing OrElse wcFundRanking1.FundTaxAllowance.Count <= 0 Then
                        If wcFundRanking1.FundTaxAllowance Is Nothing Then wcFundRanking1.FundTaxAllowance = New Dictionary(Of String, TorneRel.Windows.Forms.FundRanking.clsFundTaxAllowanceItem)
                        For Each sTaxAllowanceType As String In dictFundTaxAllowance.Keys
                            If sTaxAllowanceType.Trim <> "" Then
                                Dim objFundTaxAllowanceItem As New TorneRel.Windows.Forms.FundRanking.clsFundTaxAllowanceItem
                                With objFundTaxAllowanceItem
                                    .tax_allowance_type = sTaxAllowanceType
                                    .tax_allowance_desc = dictFundTaxAllowance(sTaxAllowanceType).tax_allowance_desc
                                End With
                                If Not wcFundRanking1.FundTaxAllowance.ContainsKey(objFundTaxAllowanceItem.tax_allowance_type) Then wcFundRanking1.FundTaxAllowance.Add(objFundTaxAllowanceItem.tax_allowance_type, objFundTaxAllowanceItem)
                            End If
                        Next
                    End If
                    If Not wcFundRanking1.FundTaxAllowance Is Nothing AndAlso wcFundRanking1.FundTaxAllowance.Count > 0 Then
                        strDesc = "-------- " & strFixFundTaxAllowance & " --------"
                        Dim Header As New TorneRel.Windows.Forms.FundRanking.clsFundHeaderTaxItem
                        Header.text_display = strDesc
                        Dim taxAllowance As Dictionary(Of String, TorneRel.Windows.Forms.FundRanking.clsFundTaxAllowanceItem) = wcFundRanking1.FundTaxAllowance
                        Header.tax_symbol = taxAllowance
                        wcFundRanking1.ComboBoxFundType.Items.Add(Header)
                        ' Uses the same dash-stripping comparison as the asset headers, so a saved
                        ' value equal to the tax header label selects the header row.
                        If Trim(strDesc.Trim.ToLower.Replace("-", "")) = Trim(strFundIdOpen.Trim.ToLower.Replace("-", "")) Then
                            iIdx = wcFundRanking1.ComboBoxFundType.Items.Count - 1
                        End If
                        For Each item As TorneRel.Windows.Forms.FundRanking.clsFundTaxAllowanceItem In wcFundRanking1.FundTaxAllowance.Values
                            wcFundRanking1.ComboBoxFundType.Items.Add(item)
                            If Not strFundIdOpen Is Nothing AndAlso item.tax_allowance_type.ToString.Trim.ToUpper = strFundIdOpen.Trim.ToUpper Then
                                iIdx = wcFundRanking1.ComboBoxFundType.Items.Count - 1
                            End If
                        Next

                    End If
                    Dim Symbols As Dictionary(Of String, Dictionary(Of String, TorneRel.Windows.Forms.FundRanking.clsFundCategoryItem)) = wcFundRanking1.FundCategoryByAsset
                    ' With no saved value the placeholder is shown. Otherwise iIdx is used, and it
                    ' stays 0, which is also the placeholder, when nothing matched.
                    If strFundIdOpen Is Nothing Then
                        wcFundRanking1.ComboBoxFundType.SelectedIndex = 0
                    Else
                        wcFundRanking1.ComboBoxFundType.SelectedIndex = iIdx

                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Passes live data to the base class only for a non-empty symbol with message type "LE" that
    ''' the control lists in dictSymbols. Every other message is dropped here.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If Symbol <> "" Then
                If MsgType = "LE" Then
                    If wcFundRanking1.dictSymbols.ContainsKey(Symbol) Then
                        MyBase.DataInText(Text, MsgType, Symbol)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Re-applies appearance and link settings from Controller. BgColor and GridColor are HTML
    ''' colour strings parsed by ColorTranslator.FromHtml, and FontSize must convert with CInt. A
    ''' failure in either goes to the Catch and skips the link menu update.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcFundRanking1 IsNot Nothing Then
                UpdateDisplayVolume()
                UpdateFlash()

                wcFundRanking1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
                wcFundRanking1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
                wcFundRanking1.FontSize = CInt(Controller.FontSize)
                wcFundRanking1.FontName = Controller.FontName

                'Link
                Me.FormLink = Controller.Link1
                Me.FormLink2 = Controller.Link2
                Me.FormLink3 = Controller.Link3
                Me.FormLink4 = Controller.Link4

                ' Link menu items are matched by their text against the resource strings. Each
                ' shows image 3 of ImageList1 when its matching FormLink flag is on, and no image
                ' otherwise.
                For Each M As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                    Select Case M.Text
                        Case resContextMenu.TEXT_MENU_LINK_1
                            If Me.FormLink Then
                                M.Image = ImageList1.Images.Item(3)
                            Else
                                M.Image = Nothing
                            End If
                        Case resContextMenu.TEXT_MENU_LINK_2
                            If Me.FormLink2 Then
                                M.Image = ImageList1.Images.Item(3)
                            Else
                                M.Image = Nothing
                            End If
                        Case resContextMenu.TEXT_MENU_LINK_3
                            If Me.FormLink3 Then
                                M.Image = ImageList1.Images.Item(3)
                            Else
                                M.Image = Nothing
                            End If
                        Case resContextMenu.TEXT_MENU_LINK_4
                            If Me.FormLink4 Then
                                M.Image = ImageList1.Images.Item(3)
                            Else
                                M.Image = Nothing
                            End If
                    End Select
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    ''' <summary>
    ''' Left empty, so the call from RefreshProperties has no effect for this form.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()

    End Sub

    Public Overrides Sub UpdateFlash()

    End Sub

    ''' <summary>
    ''' Creates the ranking control, passes it the user id and the web-service connection settings,
    ''' docks it to fill the form and registers it as RefControl. AddSetColorControls runs last
    ''' because it reads the control's toolbar and combos, which exist only after the control is
    ''' created.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcFundRanking1 = New TorneRel.Windows.Forms.FundRanking.ucFundRanking
                .wcFundRanking1.Name = "wcFundRanking1"

                .wcFundRanking1.KeyAuth = MainConfig.UserID
                .wcFundRanking1.SetIProxy = MainConfig.Myproxy
                .wcFundRanking1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcFundRanking1.SetMySoapVersion = MainConfig.SoapVersion
                .wcFundRanking1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcFundRanking1.SetMyHttpVersion = MainConfig.ProtocalVersion

                .wcFundRanking1.Url = MainConfig.WebServiceFundUrl
                .wcFundRanking1.ContextMenuStrip = Me.ContextMenuStrip1
                .wcFundRanking1.Dock = System.Windows.Forms.DockStyle.Fill
                .AddControl(.wcFundRanking1)

                RefControl = .wcFundRanking1

                MyBase.AddContextMenu()

                .AllowDrop = False
            End With
            AddSetColorControls()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Excluded from XML serialization. The setter stores the value in the base class first because
    ''' LoadTemplate reads Controller, and loading happens only when Authorize is true.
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
    ''' Reads this feature's permission parameters to set the control's default rows, profile name
    ''' and periods. It returns the column list used by InitialConditions and SetCriteriaDefault.
    ''' The Finally block resets strRes and rebuilds it from DefaultPeriod, so the returned value is
    ''' always the period-based list, and the joined sortlistParam text only sets strRes in between.
    ''' </summary>
    Private Function InitialParameter() As String
        Dim strRes As String = ""
        Try
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                strRes = ""
                Dim M As clsPermission = Nothing
                M = dictPermission(Controller.FeatureTypeId)
                If Not M Is Nothing Then
                    Dim strParam As String = ""
                    Dim splitomg As String() = Nothing
                    For Each item As clsParameters In M.ParamList
                        If Not item Is Nothing Then
                            If item.Name <> "" Then
                                Select Case item.Name.ToUpper
                                    ' A non-numeric row value falls back to 15 rows, and a blank
                                    ' profile name becomes "DEFAULT". A blank period value leaves
                                    ' DefaultPeriod untouched, so the built-in list in Finally can
                                    ' apply.
                                    Case ParameterString.TEXT_DEFAULT_ROWS.ToString
                                        If IsNumeric(item.Value) Then
                                            wcFundRanking1.Rows = CInt(item.Value)
                                        Else
                                            wcFundRanking1.Rows = 15
                                        End If
                                    Case ParameterString.TEXT_DEFAULT_PROFILE_NAME.ToString
                                        If item.Value <> "" Then
                                            wcFundRanking1.DefaultProfileName = item.Value
                                        Else
                                            wcFundRanking1.DefaultProfileName = "DEFAULT"
                                        End If
                                    Case ParameterString.TEXT_DEFAULT_PERIODS.ToString
                                        If item.Value <> "" Then
                                            wcFundRanking1.DefaultPeriod = Decode(item.Value)
                                        End If
                                    ' Any other parameter is decoded and split on semicolons. Only
                                    ' values whose first field is numeric are kept, keyed by that
                                    ' number. A repeated number makes SortedList.Add throw, which
                                    ' ends the loop through the Catch.
                                    Case Else
                                        strParam = Decode(item.Value)
                                        splitomg = Split(strParam, ";")
                                        If IsNumeric(splitomg(0)) Then
                                            sortlistParam.Add(CInt(splitomg(0)), strParam)
                                        End If
                                End Select
                            End If
                        End If
                    Next
                End If

                ' Joins the kept values with "|" and removes the trailing separator before
                ' decoding.
                Dim sb As New StringBuilder()
                For Each paraValue As String In sortlistParam.Values
                    sb.Append(paraValue).Append("|")
                Next
                strRes = sb.ToString

                If strRes <> "" Then
                    strRes = strRes.Substring(0, strRes.Length - 1)
                    strRes = Decode(strRes)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Runs even after an exception, so the control always leaves with a profile name and a
            ' period list; a name that is still blank becomes "Default".
            If wcFundRanking1.DefaultProfileName = "" Then
                wcFundRanking1.DefaultProfileName = "Default"
            End If
            If wcFundRanking1.DefaultPeriod = "" Then
                ' Built-in period list: entries are separated by ";" and the fields of each entry
                ' by ",", with the period code as the first field.
                wcFundRanking1.DefaultPeriod = "1D,1 Day,Return (%) 1D;1W,1 Week,Return (%) 1W;1M,1 Month,Return (%) 1M;3M,3 Month,Return (%) 3M;6M,6 Month,Return (%) 6M;YTD,Year To Date,Return (%) YTD;1Y,1 Year,Return (%) 1Y;3Y,3 Year,Return (%) 3Y;5Y,5 Year,Return (%) 5Y;10Y,10 Year,Return (%) 10Y;MAXY,Max Year,Return (%) MAX"
            End If
            ' Each period becomes one column definition, numbered from 0. For "1D,1 Day,Return (%)
            ' 1D" the first field is "1D", which gives "0;Return (%) 1D;0;;;0;Y;1;1;Y;;;Return (%)
            ' 1D|". The "|" after the last entry is kept.
            Dim aPeriods() As String = wcFundRanking1.DefaultPeriod.Split(";"c)
            Dim iCounter As Integer = 0
            Dim aSub() As String = Nothing
            strRes = ""
            For Each sub_item As String In aPeriods
                aSub = sub_item.Split(","c)
                strRes &= iCounter & ";" & "Return (%) " & aSub(0) & ";0;;;0;Y;1;1;Y;;;Return (%) " & aSub(0) & "|"
                iCounter += 1
            Next
        End Try
        Return strRes
    End Function
    ''' <summary>
    ''' Copies the global broker list into the control's FundAssetManagement, keyed by sPCID, and
    ''' only when the control's dictionary is empty. Brokers whose id is already present are
    ''' skipped, as are symbols already added to a broker.
    ''' </summary>
    Private Sub InitialAssetManagement()
        Try
            If wcFundRanking1.FundAssetManagement Is Nothing OrElse wcFundRanking1.FundAssetManagement.Count <= 0 Then
                If wcFundRanking1.FundAssetManagement Is Nothing Then wcFundRanking1.FundAssetManagement = New Dictionary(Of String, TorneRel.Windows.Forms.FundRanking.FundBrokerItem)
                Dim objBroker As TorneRel.Windows.Forms.FundRanking.FundBrokerItem = Nothing
                For Each item As clsFundBrokerItem In dictFundBroker.Values
                    If Not wcFundRanking1.FundAssetManagement.ContainsKey(item.sPCID) Then
                        objBroker = New TorneRel.Windows.Forms.FundRanking.FundBrokerItem
                        With objBroker
                            .NameEn = item.sPCNameEn
                            .UniqueId = item.sPCID
                            For Each symbols As TorneRel.Windows.Forms.StockChart.SymbolFundItem In item.Symbols.Values
                                If Not .Symbols.ContainsKey(symbols.Symbol) Then
                                    .Symbols.Add(symbols.Symbol, symbols)
                                End If
                            Next
                            wcFundRanking1.FundAssetManagement.Add(objBroker.UniqueId, objBroker)
                        End With
                    End If
                Next
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Restores saved module state into the control. Saved parameters are read first, then
    ''' InitialParameter builds the default columns. Broker and fund-type data must be in place
    ''' before conditions are applied and LoadControl runs. A non-empty TEXT_ROWS marks a previously
    ''' saved module; otherwise the default columns are used and the initial symbol from Controller
    ''' is applied.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Dim strRowsString As String = ""
        Dim strTemplateIdString As String = ""
        Dim strConditionString As String = ""
        Dim strParameterFormat As String = ""
        Dim strFundTypeIdString As String = ""
        Dim strIndicatorString As String = ""
        Dim strAssetManagement As String = ""

        Try
            strRowsString = Controller.GetParameter(resModuleProperty.TEXT_ROWS)
            strTemplateIdString = Controller.GetParameter(resModuleProperty.TEXT_TEMPLATE_NAME)
            strConditionString = Controller.GetParameter(resModuleProperty.TEXT_CONDITION_LIST)
            strFundTypeIdString = Controller.GetParameter(resModuleProperty.TEXT_FUNDTYPE_ID)
            strIndicatorString = Controller.GetParameter(resModuleProperty.TEXT_INDICATOR_ID)
            strAssetManagement = Controller.GetParameter("AssetManagement")
            strParameterFormat = InitialParameter()
            ' When the saved conditions equal this text exactly, they are replaced by the list
            ' returned from InitialParameter.
            Dim strDefaultAsset As String = "0;up_capture;0;;;0;Y;1;1;Y;;;Up Capture|1;excess_return;0;;;0;Y;1;1;Y;;;Excess Return|2;skewness;0;;;0;Y;1;1;Y;;;Skewness|3;standard_deviation;0;;;0;Y;1;1;Y;;;Standard Deviation(%)|4;downside_deviation;0;;;0;Y;1;1;Y;;;Downside Deviation(%)|5;r_square;0;;;0;Y;1;1;Y;;;R Square|6;beta;0;;;0;Y;1;1;Y;;;Beta|7;down_capture;0;;;0;Y;1;1;Y;;;Down Capture|8;pain_ratio;0;;;0;Y;1;1;Y;;;Pain Ratio|9;maximum_drawdown;0;;;0;Y;1;1;Y;;;Maximum Drawdown|10;kurtosis;0;;;0;Y;1;1;Y;;;Kurtosis|11;value_at_risk;0;;;0;Y;1;1;Y;;;Value at Risk|12;sharp_ratio;0;;;0;Y;1;1;Y;;;Sharp Ratio|13;sortino_ratio;0;;;0;Y;1;1;Y;;;Sortino Ratio|14;alpha;0;;;0;Y;1;1;Y;;;Alpha|15;information_ratio;0;;;0;Y;1;1;Y;;;Information Ratio|16;pain_index;0;;;0;Y;1;1;Y;;;Pain Index|17;omega;0;;;0;Y;1;1;Y;;;Omega"
            If strConditionString = strDefaultAsset Then strConditionString = strParameterFormat
            InitialAssetManagement()
            InitialFundType()

            If strRowsString <> "" Then
                wcFundRanking1.SaveCriteria = strTemplateIdString
                ' CInt throws for non-numeric row text. Control then goes to the Catch, and
                ' SetCriteriaDefault and LoadControl are skipped.
                wcFundRanking1.Rows = CInt(strRowsString)
                wcFundRanking1.FundTypeId = strFundTypeIdString
                wcFundRanking1.IndicatorId = strIndicatorString
                wcFundRanking1.AssetManagement = strAssetManagement

                If strConditionString <> "" Then
                    wcFundRanking1.InitialConditions(strConditionString, False)
                End If

            Else

                wcFundRanking1.InitialConditions(strParameterFormat, False)

                ' Removes the SupportSymbolPrefixSector text from the initial value and passes any
                ' remaining symbol to CheckReplaceSymbol.
                Dim strSymbolInitial As String = Replace(Controller.InitialValue, SupportSymbolPrefixSector, "")
                If strSymbolInitial <> "" Then
                    CheckReplaceSymbol(strSymbolInitial)
                End If

            End If
            ' Runs on both paths, so the control always has the default column list before
            ' LoadControl.
            wcFundRanking1.SetCriteriaDefault(strParameterFormat)
            wcFundRanking1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the ControlToolStrips and ControlToolStripComboBoxs lists with the control's top
    ''' toolbar and its four combo boxes. When Authorize is false nothing is assigned, and the lists
    ''' keep their previous contents.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlToolStrips = New List(Of ToolStrip)
                ControlToolStrips.Add(wcFundRanking1.ToolStripTopMenu)

                ControlToolStripComboBoxs = New List(Of ToolStripComboBox)
                ControlToolStripComboBoxs.Add(wcFundRanking1.ComboBoxFundType)
                ControlToolStripComboBoxs.Add(wcFundRanking1.ComboBoxPeriod)
                ControlToolStripComboBoxs.Add(wcFundRanking1.ComboBoxProfile)
                ControlToolStripComboBoxs.Add(wcFundRanking1.ComboBoxAssetManagement)

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Defers SetFormSetting through a Windows Forms timer with a 1 ms interval. The tick runs on
    ''' the UI thread once the message loop processes it, after the Shown handler has returned.
    ''' </summary>
    Public Sub InitialFormSetingProcess()
        Try
            Dim timer As New System.Windows.Forms.Timer
            AddHandler timer.Tick, AddressOf timer_condition_Tick
            timer.Enabled = True
            timer.Interval = 1
            timer.Start()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The timer is stopped and disposed only after SetFormSetting has been called. While
    ''' wcFundRanking1 is Nothing it keeps ticking and tries again.
    ''' </summary>
    Private Sub timer_condition_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If Not wcFundRanking1 Is Nothing Then
                wcFundRanking1.SetFormSetting()
                sender.stop()
                sender.dispose()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Both calls only schedule work and return at once: profiles load through a worker marshalled
    ''' back to the UI thread, and form settings load through the timer.
    ''' </summary>
    Private Sub frmFundRanking_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        InitialProfile()
        InitialFormSetingProcess()
    End Sub

    Private Sub wcFundRanking1_Activated() Handles wcFundRanking1.Activated
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Rebuilds the auto-complete lists of both profile combos from the XML file names on disk. The
    ''' lists therefore follow files saved or deleted, not the combo items.
    ''' </summary>
    Private Sub InitialAutoCustomSource()
        Try
            Dim aFiles() As String
            Dim strProfileName As String = ""
            Dim lst As ObjectModel.ReadOnlyCollection(Of String) = Nothing
            lst = My.Computer.FileSystem.GetFiles(MainConfig.LocalTemplateUserFundRankingPath, FileIO.SearchOption.SearchTopLevelOnly, New String() {"*.xml"})

            wcFundRanking1.ComboBoxProfile.AutoCompleteCustomSource.Clear()
            wcFundRanking1.ComboboxDealProfile.AutoCompleteCustomSource.Clear()

            For Each FullFilename As String In lst
                If InStr(FullFilename, "\") > 0 Then
                    aFiles = FullFilename.Split(CType("\", Char))
                    strProfileName = aFiles(UBound(aFiles)).Replace(".xml", "")
                    If strProfileName.Trim <> "" Then
                        wcFundRanking1.ComboBoxProfile.AutoCompleteCustomSource.Add(strProfileName.Trim())
                        wcFundRanking1.ComboboxDealProfile.AutoCompleteCustomSource.Add(strProfileName.Trim())
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Adds the name to both profile combos only when ComboBoxProfile lacks it. ComboboxDealProfile
    ''' is not checked separately; the two stay in step because they are always changed together.
    ''' </summary>
    Public Sub AddProfile(ByVal strAddProfile As String)
        Try
            If Not wcFundRanking1.ComboBoxProfile.Items.Contains(strAddProfile) Then
                wcFundRanking1.ComboboxDealProfile.Items.Add(strAddProfile)
                wcFundRanking1.ComboBoxProfile.Items.Add(strAddProfile)
                InitialAutoCustomSource()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors AddProfile: when ComboBoxProfile contains the name, it is removed from both combos
    ''' and auto-complete is rebuilt.
    ''' </summary>
    Public Sub RemoveProfile(ByVal strRemoveProfile As String)
        Try
            If wcFundRanking1.ComboBoxProfile.Items.Contains(strRemoveProfile) Then
                wcFundRanking1.ComboboxDealProfile.Items.Remove(strRemoveProfile)
                wcFundRanking1.ComboBoxProfile.Items.Remove(strRemoveProfile)
                InitialAutoCustomSource()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Saves a new profile as "&lt;name&gt;.xml" in the user's fund-ranking folder. It uses a fresh
    ''' ModuleController that takes this module's Pages and Parameters, then overwrites template,
    ''' conditions, rows, fund type, indicator and AssetManagement with the control's current state.
    ''' Other fund-ranking forms are then told the new name through TemplateList.
    ''' </summary>
    Private Sub wcFundRanking1_AddProfile(ByVal oCriteria As TorneRel.Windows.Forms.FundRanking.clsCriteria) Handles wcFundRanking1.AddProfile
        Try
            Dim M As ModuleController
            M = New ModuleController
            M.Pages = Controller.Pages
            M.Parameters = Controller.Parameters
            With oCriteria
                M.Filename = MainConfig.LocalTemplateUserFundRankingPath & "\" & oCriteria.CriteriaName & ".xml"
                M.SetParameter(resModuleProperty.TEXT_TEMPLATE_NAME, .CriteriaName)
                M.SetParameter(resModuleProperty.TEXT_CONDITION_LIST, .Conditions)
                M.SetParameter(resModuleProperty.TEXT_ROWS, CStr(wcFundRanking1.Rows))
                M.SetParameter(resModuleProperty.TEXT_FUNDTYPE_ID, wcFundRanking1.FundTypeId)
                M.SetParameter(resModuleProperty.TEXT_INDICATOR_ID, wcFundRanking1.IndicatorId)
                M.SetParameter("AssetManagement", wcFundRanking1.AssetManagement)
                M.Save()

                TemplateList.AddProfileToOthersFundRanking(.CriteriaName)
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFundRanking1_Disableloading() Handles wcFundRanking1.Disableloading
        SetHideLoading()
    End Sub

    ''' <summary>
    ''' Column 2 opens a graph for the symbol in the portal. Other columns send "FUND;" plus the
    ''' trimmed symbol through the portal's link worker, using the first active link in the order 1
    ''' to 4.
    ''' </summary>
    Private Sub wcFundRanking1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer) Handles wcFundRanking1.DoubleClickColumn
        If Symbol <> "" Then
            If Col = 2 Then
                My.Forms.mdiPortal.OpenGraph(Symbol)
            Else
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
                ' With no link on, LinkModuleNumber is -1, which stops the send.
                If LinkModuleNumber <> -1 Then
                    ' If the worker is still busy with an earlier send, this click is dropped
                    ' rather than queued.
                    If Not My.Forms.mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                        My.Forms.mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("FUND;" & Symbol.Trim())
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub wcFundRanking1_Drag(ByVal strSymbol As String, ByVal oColor As System.Drawing.Color) Handles wcFundRanking1.Drag
        frmMainAppRef.Drag(strSymbol, oColor)
    End Sub

    Private Sub wcFundRanking1_EnableLoading() Handles wcFundRanking1.EnableLoading
        SetShowLoading()
    End Sub

    ''' <summary>
    ''' Writes the control's current selections back to Controller so the module's saved parameters
    ''' follow each change. The keys are the same ones LoadTemplate reads.
    ''' </summary>
    Private Sub wcFundRanking1_ItemChange() Handles wcFundRanking1.ItemChange
        Try
            If Not wcFundRanking1 Is Nothing Then
                Controller.SetParameter(resModuleProperty.TEXT_TEMPLATE_NAME, wcFundRanking1.SaveCriteria)
                Controller.SetParameter(resModuleProperty.TEXT_FUNDTYPE_ID, wcFundRanking1.FundTypeId)
                Controller.SetParameter(resModuleProperty.TEXT_INDICATOR_ID, wcFundRanking1.IndicatorId)
                Controller.SetParameter(resModuleProperty.TEXT_CONDITION_LIST, wcFundRanking1.Condition)
                Controller.SetParameter(resModuleProperty.TEXT_ROWS, CStr(wcFundRanking1.Rows))
                Controller.SetParameter("AssetManagement", wcFundRanking1.AssetManagement)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFundRanking1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcFundRanking1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcFundRanking1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcFundRanking1.MouseLeaveColumn
        If Not wcFundRanking1 Is Nothing Then
            My.Forms.mdiPortal.MouseLeaveColumn(bTooltimActive)
        End If
    End Sub

    Private Sub wcFundRanking1_MouseOverColumn(ByVal strColumn As String) Handles wcFundRanking1.MouseOverColumn
        If Not wcFundRanking1 Is Nothing Then
            My.Forms.mdiPortal.MouseOverColumn(wcFundRanking1.PictureBox, strColumn)
        End If
    End Sub

    Private Sub wcFundRanking1_OpenWith(ByVal strSymbol As String) Handles wcFundRanking1.OpenWith
        MyBase.SetValue_OpenWith(strSymbol)
    End Sub

    ''' <summary>
    ''' Deletes the profile's XML file, clears the module's saved template name when it was the
    ''' active one, and tells other fund-ranking forms. It also asks the server to delete its copy
    ''' when the KeepTemplateServer permission is present. Nothing happens for a missing criteria
    ''' object, a blank name or a file that Dir does not find.
    ''' </summary>
    Private Sub wcFundRanking1_RemoveProfile(ByVal oCriteria As TorneRel.Windows.Forms.FundRanking.clsCriteria) Handles wcFundRanking1.RemoveProfile
        Try
            If Not oCriteria Is Nothing Then
                If oCriteria.CriteriaName <> "" Then
                    If Dir(MainConfig.LocalTemplateUserFundRankingPath & "\" & oCriteria.CriteriaName & ".xml") <> "" Then
                        Dim FileName As String = ""
                        FileName = MainConfig.LocalTemplateUserFundRankingPath & "\" & oCriteria.CriteriaName & ".xml"
                        If Dir(FileName) <> "" Then
                            My.Computer.FileSystem.DeleteFile(FileName)
                        End If

                        If wcFundRanking1.SaveCriteria = oCriteria.CriteriaName Then
                            Controller.SetParameter(resModuleProperty.TEXT_TEMPLATE_NAME, "")
                        End If
                        TemplateList.RemoveProfileToOthersFundRanking(oCriteria.CriteriaName)

                        ' Server deletion failures are swallowed here, so they neither reach the
                        ' outer log nor undo the local deletion already done.
                        Try
                            If dictPermission.ContainsKey(FeatureType.KeepTemplateServer) Then
                                DeleteTemplateFormServer("FundRanking\" & oCriteria.CriteriaName & ".xml")
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Records the chosen profile in Controller. A missing indicator is saved as "0", and a missing
    ''' fund type or criteria as an empty string. Conditions and AssetManagement always come from
    ''' the control itself.
    ''' </summary>
    Private Sub wcFundRanking1_SelectProfileChange(ByVal oCriteria As TorneRel.Windows.Forms.FundRanking.clsCriteria, ByVal oFundTypeId As String, ByVal oIndicatorId As TorneRel.Windows.Forms.FundRanking.clsIndicator) Handles wcFundRanking1.SelectProfileChange
        Try
            Dim strFundType As String = ""
            Dim strIndicator As String = "0"
            Dim strTemplateIdString As String = ""
            Dim strConditionString As String = ""
            Dim strAssetManagement As String = ""

            If Not oFundTypeId Is Nothing Then
                strFundType = oFundTypeId
            End If
            If Not oIndicatorId Is Nothing Then
                strIndicator = oIndicatorId.KeyId.ToString
            End If
            If Not oCriteria Is Nothing Then
                strTemplateIdString = oCriteria.CriteriaName.ToString
            End If
            If strConditionString.Trim = "" Then strConditionString = wcFundRanking1.Condition
            strAssetManagement = wcFundRanking1.AssetManagement

            Controller.SetParameter(resModuleProperty.TEXT_TEMPLATE_NAME, strTemplateIdString)
            Controller.SetParameter(resModuleProperty.TEXT_CONDITION_LIST, strConditionString)
            Controller.SetParameter(resModuleProperty.TEXT_ROWS, CStr(wcFundRanking1.Rows))
            Controller.SetParameter(resModuleProperty.TEXT_FUNDTYPE_ID, strFundType)
            Controller.SetParameter(resModuleProperty.TEXT_INDICATOR_ID, strIndicator)
            Controller.SetParameter("AssetManagement", strAssetManagement)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcFundRanking1_SendErrorMsg(ByVal strMethodName As String, ByVal strErrorMsg As String) Handles wcFundRanking1.SendErrorMsg
        Me.SendErrorMsg(strMethodName, strErrorMsg)
    End Sub

    Private Sub wcFundRanking1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcFundRanking1.StartGetWs
        Me.StartGetWs(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' The global auto-complete option is converted with ConvertFlagOption before it is handed to
    ''' the control, and only when the control exists.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
        If Not wcFundRanking1 Is Nothing Then
            wcFundRanking1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    ''' <summary>
    ''' Pushes the global palette to the control, then calls the base UpdateColor. The base call
    ''' runs even when the control is missing or a setting failed, because it sits outside the Try.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcFundRanking1 IsNot Nothing Then
                With wcFundRanking1
                    .UpColor = MainColor.Up
                    .DownColor = MainColor.Down
                    .NoChgColor = MainColor.NoChg
                    .NormalColor = MainColor.Normal
                    .ValueColor = MainColor.Value
                    .CeilingColor = MainColor.Ceiling
                    .FloorColor = MainColor.Floor

                    .BgColor = MainColor.Bg
                    .GridColor = MainColor.Grid
                    .FlashColor = MainColor.Flash
                    .HeaderBgColor = MainColor.HeaderBg
                    .FontHeaderColor = MainColor.FontHeader
                    .SubHeaderBgColor = MainColor.SubHeaderBg
                    .SortHeaderBgColor = MainColor.SortHeaderBg

                End With
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub
End Class
