' Hosts a trade-log grid control inside a portal module and feeds it shared settings, symbol lists
' and the user's permission entries. NewControl builds and configures the control, and assigning
' Controller then runs LoadTemplate. LoadTemplate picks the symbol, market type (SET or TFEX) and
' time window from saved parameters and permissions, then calls LoadControl. Events from the
' control flow back into the module: symbol and time changes are saved as controller parameters,
' GetParameter re-evaluates buy/sell visibility, and LoadComplete updates the feature type and
' caption. Most methods log exceptions with the method name and line instead of letting them
' propagate.
Imports System.Reflection
Imports TorneRel.Libraries.WebService
Imports nsoftware.IPWorksSSL
Public Class TradeLog
    ''' <summary>
    ''' Only the member names are used, compared in upper case against the Name of each permission
    ''' parameter, as in SetDefaultStartEndTime and AssignParameter.
    ''' </summary>
    Public Enum ParameterString
        DISPLAY_BUYSELL = 0

        DEFAULT_START_TIME = 1

        DEFAULT_END_TIME = 2

    End Enum
    ''' <summary>
    ''' Configures the control before AddControl, then loads default times and the interest-rate
    ''' list. The context menu, queue and colour combo setup come last, after RefControl points at
    ''' the new control.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .TradeLog1 = New TorneRel.Windows.Forms.TradeLog.wcTradeLog
                .TradeLog1.Name = "TorneRel.Windows.Forms.TradeLog"
                .TradeLog1.KeyAuth = MainConfig.UserID
                .TradeLog1.SetIProxy = MainConfig.Myproxy
                .TradeLog1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .TradeLog1.SetMyKeepAlive = MainConfig.KeepAlive
                .TradeLog1.SetMySoapVersion = MainConfig.SoapVersion
                .TradeLog1.SetMyTimeOut = MainConfig.TimeoutWS
                .TradeLog1.Url = MainConfig.WebService
                .TradeLog1.SymbolListSET = arrSymbolListSET
                .TradeLog1.SymbolListTFEX = arrSymbolListTFEX
                ' Clearing before AddRange makes the control's list a copy of the shared
                ' arrListOfSymbolDRx, so a repeated NewControl does not add duplicates.
                .TradeLog1.arrListOfSymbolDRx.Clear()
                .TradeLog1.arrListOfSymbolDRx.AddRange(arrListOfSymbolDRx)
                .TradeLog1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
                .TradeLog1.ContextMenuStrip = Me.ContextMenuStrip1
                .TradeLog1.Dock = DockStyle.Fill
                ' The control must be added before SetDefaultStartEndTime runs, because that
                ' method writes its time properties.
                .AddControl(.TradeLog1)
                ' The interest-rate lookup can fail without stopping the setup below. That failure
                ' is logged, and the currency list is then left unset.
                Try
                    SetDefaultStartEndTime()
                    GetTFEXInterestRateSymbol()
                    TradeLog1.ListOfInteratesRateCurrency = ListOfTFEXInterest
                Catch ex As Exception
                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                End Try


                ' RefControl is set only after the inner Try, so a failed interest-rate lookup
                ' still leaves the control registered.
                Me.RefControl = .TradeLog1
                MyBase.AddContextMenu()
                UseQueue(1, False)
                AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Passes data through only when it is untargeted (empty Symbol) or meant for the symbol the
    ''' control is showing, so updates for other symbols are dropped.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If Symbol = "" Then
                MyBase.DataInText(Text, MsgType, Symbol)
            Else
                If TradeLog1.SymbolList = Symbol Then
                    MyBase.DataInText(Text, MsgType, Symbol)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' The combo box is registered for colour handling only for authorised users. Otherwise
    ''' ControlComboBoxs keeps whatever value it had before.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(TradeLog1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the symbol drop-down from scratch on each call. Returns at once if NewControl has
    ''' not created the control yet.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        If TradeLog1 Is Nothing Then Exit Sub
        Try
            TradeLog1.ComboBox.Items.Clear()
            ' Both permissions select the combined autocomplete source, and one permission selects
            ' its own source. With neither, the existing source is left as it was and no items are
            ' added below.
            If dictPermission.ContainsKey(FeatureType.TradeLog) AndAlso dictPermission.ContainsKey(FeatureType.TradLogTFEX) Then
                TradeLog1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSetAndTFEX
            ElseIf dictPermission.ContainsKey(FeatureType.TradeLog) Then
                TradeLog1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
            ElseIf dictPermission.ContainsKey(FeatureType.TradLogTFEX) Then
                TradeLog1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceTFEX
            End If
            If dictPermission.ContainsKey(FeatureType.TradeLog) Then
                ' Only the value "N" adds the full SET list. Any other value, including empty,
                ' uses the list without DW entries.
                If MainGeneral.ExcludeDW = "N" Then
                    TradeLog1.ComboBox.Items.AddRange(arrSymbolListSET.ToArray())
                Else
                    TradeLog1.ComboBox.Items.AddRange(arrSymbolListSETMaiExcludeDW.ToArray())
                End If
            End If
            ' TFEX futures are added before options, so options follow futures in the drop-down.
            If dictPermission.ContainsKey(FeatureType.TradLogTFEX) Then
                TradeLog1.ComboBox.Items.AddRange(arrListTFEXFutureSymbol.ToArray())
                TradeLog1.ComboBox.Items.AddRange(arrListTFEXOptionSymbol.ToArray())
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Kept out of XML serialization so saving the module layout does not write the controller
    ''' object.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal Value As ModuleController)
            MyBase.Controller = Value
            ' LoadTemplate reads and writes TradeLog1, so NewControl must have run before the
            ' controller is assigned. Otherwise LoadTemplate's null access is caught and logged,
            ' and nothing is loaded.
            If Authorize Then
                Me.Controller.UnderConstruction = False
                LoadTemplate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the symbol unchanged only if its market list is known and the matching
    ''' volume-analysis permission is present. Otherwise it returns "", which sends LoadTemplate to
    ''' its fallbacks.
    ''' </summary>
    Private Function CheckIsCurrentSymbol(ByVal Symbol As String) As String
        ' For example, a symbol in arrSymbolListSET with no VolumeAnalysis key returns "", even
        ' when TradeLog permission exists.
        If arrSymbolListSET.Contains(Symbol) Then
            If Not dictPermission.ContainsKey(FeatureType.VolumeAnalysis) Then
                Symbol = ""
            End If
        ElseIf arrListTFEXFutureSymbol.Contains(Symbol) OrElse arrListTFEXOptionSymbol.Contains(Symbol) Then
            If Not dictPermission.ContainsKey(FeatureType.VolumeAnalysisTFEX) Then
                Symbol = ""
            End If
        Else
            Symbol = ""
        End If
        Return Symbol
    End Function

    ''' <summary>
    ''' Runs two passes, first over the TradeLog permission's parameters, then over TradLogTFEX's,
    ''' and copies decoded time values onto the control.
    ''' </summary>
    Private Sub SetDefaultStartEndTime()
        Try
            Dim OBJPermission As clsPermission = Nothing
            '----Default Start End Time-----
            If dictPermission.ContainsKey(FeatureType.TradeLog) Then
                OBJPermission = dictPermission.Item(FeatureType.TradeLog)
                If OBJPermission IsNot Nothing Then
                    If OBJPermission.ParamList IsNot Nothing AndAlso OBJPermission.ParamList.Count > 0 Then
                        For Each obj As clsParameters In OBJPermission.ParamList
                            ' Names are matched in upper case, so "default_start_time" and
                            ' "DEFAULT_START_TIME" both select the first case. Unknown names are
                            ' ignored.
                            Select Case obj.Name.ToUpper()
                                Case ParameterString.DEFAULT_START_TIME.ToString.ToUpper
                                    ' A value that decodes to blank or whitespace is skipped, so
                                    ' the control keeps the time it already had.
                                    If Decode(obj.Value).Trim() <> "" Then
                                        TradeLog1.START_TIME_SET = Decode(obj.Value)
                                    End If
                                Case ParameterString.DEFAULT_END_TIME.ToString.ToUpper
                                    If Decode(obj.Value).Trim() <> "" Then
                                        TradeLog1.END_TIME_SET = Decode(obj.Value)
                                    End If
                                ' The DRX keys are also read in the TFEX pass below. Because that
                                ' pass runs second, its DRX values overwrite these when both
                                ' permissions supply them.
                                Case "DEFAULT_START_TIME_DRX"
                                    If Decode(obj.Value).Trim() <> "" Then
                                        TradeLog1.START_TIME_SET_DRX = Decode(obj.Value)
                                    End If
                                Case "DEFAULT_END_TIME_DRX"
                                    If Decode(obj.Value).Trim() <> "" Then
                                        TradeLog1.END_TIME_SET_DRX = Decode(obj.Value)
                                    End If
                            End Select
                        Next
                    End If
                End If
            End If
            ' Reset so the TFEX pass never reuses the TradeLog permission object when TradLogTFEX
            ' is absent.
            OBJPermission = Nothing
            If dictPermission.ContainsKey(FeatureType.TradLogTFEX) Then
                OBJPermission = dictPermission.Item(FeatureType.TradLogTFEX)
                If OBJPermission IsNot Nothing Then
                    If OBJPermission.ParamList IsNot Nothing AndAlso OBJPermission.ParamList.Count > 0 Then
                        For Each obj As clsParameters In OBJPermission.ParamList
                            Select Case obj.Name.ToUpper()
                                Case ParameterString.DEFAULT_START_TIME.ToString.ToUpper
                                    If Decode(obj.Value).Trim() <> "" Then
                                        TradeLog1.START_TIME_TFEX = Decode(obj.Value)
                                    End If
                                Case ParameterString.DEFAULT_END_TIME.ToString.ToUpper
                                    If Decode(obj.Value).Trim() <> "" Then
                                        TradeLog1.END_TIME_TFEX = Decode(obj.Value)
                                    End If
                                ' The TFEX pass writes the same *_SET_DRX properties as the first
                                ' pass, not separate TFEX ones.
                                Case "DEFAULT_START_TIME_DRX"
                                    If Decode(obj.Value).Trim() <> "" Then
                                        TradeLog1.START_TIME_SET_DRX = Decode(obj.Value)
                                    End If
                                Case "DEFAULT_END_TIME_DRX"
                                    If Decode(obj.Value).Trim() <> "" Then
                                        TradeLog1.END_TIME_SET_DRX = Decode(obj.Value)
                                    End If
                            End Select
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Picks the permission set from the symbol's market list, or from the current TradeLogType
    ''' when no symbol is given. A market whose permission the user lacks gets none, so buy/sell is
    ''' hidden.
    ''' </summary>
    Private Sub AssignParameter(Optional ByVal Symbol As String = "")
        Try
            Dim OBJPermission As clsPermission = Nothing

            ' With a symbol, its market list decides which permission applies. A symbol found in
            ' neither list, or whose market permission is missing, leaves OBJPermission as
            ' Nothing.
            If Symbol <> "" Then
                If arrSymbolListSET.Contains(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.TradeLog) Then
                    OBJPermission = dictPermission.Item(FeatureType.TradeLog)
                ElseIf arrSymbolListTFEX.Contains(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.TradLogTFEX) Then
                    OBJPermission = dictPermission.Item(FeatureType.TradLogTFEX)
                End If
            Else
                'ถ้าชื่อหุ้นยังว่าง
                If TradeLog1.TradeLogType = TorneRel.Windows.Forms.TradeLog.enumTradeLogType.SET AndAlso dictPermission.ContainsKey(FeatureType.TradeLog) Then
                    OBJPermission = dictPermission.Item(FeatureType.TradeLog)
                ElseIf TradeLog1.TradeLogType = TorneRel.Windows.Forms.TradeLog.enumTradeLogType.TFEX AndAlso dictPermission.ContainsKey(FeatureType.TradLogTFEX) Then
                    OBJPermission = dictPermission.Item(FeatureType.TradLogTFEX)
                End If
            End If

            ' Reset first so any path that finds no permission, or no DISPLAY_BUYSELL entry, ends
            ' with buy/sell hidden.
            TradeLog1.DisplayBuySell = False
            If OBJPermission IsNot Nothing Then
                ' If several DISPLAY_BUYSELL entries exist, the last "Y" or "N" wins. Any other
                ' value leaves the current state untouched.
                For i As Integer = 0 To OBJPermission.ParamList.Count - 1
                    Select Case OBJPermission.ParamList(i).Name.ToUpper()
                        Case ParameterString.DISPLAY_BUYSELL.ToString.ToUpper
                            If OBJPermission.ParamList(i).Value = "Y" Then
                                TradeLog1.DisplayBuySell = True
                            ElseIf OBJPermission.ParamList(i).Value = "N" Then
                                TradeLog1.DisplayBuySell = False
                            End If
                    End Select
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Restores state in order: times first, then symbol and type, then IPO data, and LoadControl
    ''' last so the control loads with every setting in place.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            ' A clone restores the saved start and end times (written by
            ' TradeLog1_SendStartEndTime) and takes its market type from the module's
            ' FeatureTypeID. A new module starts with empty times.
            If Me.Controller.bIsClone Then
                TradeLog1.StartTime = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_START_TIME, Nothing)
                TradeLog1.EndTime = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_END_TIME, Nothing)

                If Me.FeatureTypeID = FeatureType.TradeLog Then
                    TradeLog1.TradeLogType = TorneRel.Windows.Forms.TradeLog.enumTradeLogType.SET
                Else
                    TradeLog1.TradeLogType = TorneRel.Windows.Forms.TradeLog.enumTradeLogType.TFEX
                End If
            Else
                TradeLog1.StartTime = ""
                TradeLog1.EndTime = ""
            End If

            ' Symbol precedence: a saved symbol that passes CheckIsCurrentSymbol, then the
            ' controller's InitialValue, then no symbol at all.
            Dim Symbol As String = ""
            Symbol = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            Symbol = CheckIsCurrentSymbol(Symbol)
            ' A saved symbol keeps the current TradeLogType. AssignParameter then runs later, when
            ' the control raises GetParameter with that symbol.
            If Symbol <> "" Then
                TradeLog1.SymbolList = Symbol
            Else
                ' InitialValue is used as given, without the permission filter, and the market
                ' type follows FeatureTypeID.
                If Me.Controller.InitialValue <> "" Then
                    TradeLog1.SymbolList = Me.Controller.InitialValue

                    If Me.FeatureTypeID = FeatureType.TradeLog Then
                        TradeLog1.TradeLogType = TorneRel.Windows.Forms.TradeLog.enumTradeLogType.SET
                    Else
                        TradeLog1.TradeLogType = TorneRel.Windows.Forms.TradeLog.enumTradeLogType.TFEX
                    End If
                Else
                    ' With no symbol, a saved type wins over FeatureTypeID. CInt throws on a
                    ' non-numeric saved value, and the outer Catch then logs it and skips
                    ' LoadControl.
                    Dim strTradeLogType As String = Me.Controller.GetParameter(My.Resources.resModuleProperty.TEXT_TRADELOG_TYPE, Nothing)
                    If strTradeLogType <> "" Then
                        TradeLog1.TradeLogType = CInt(strTradeLogType)
                    Else
                        If Me.FeatureTypeID = FeatureType.TradeLog Then
                            TradeLog1.TradeLogType = TorneRel.Windows.Forms.TradeLog.enumTradeLogType.SET
                        Else
                            TradeLog1.TradeLogType = TorneRel.Windows.Forms.TradeLog.enumTradeLogType.TFEX
                        End If
                    End If
                    ' Saves the chosen type and clears the saved symbol, so the next load also
                    ' starts from the empty-symbol path.
                    Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_TRADELOG_TYPE, TradeLog1.TradeLogType)
                    Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, "")
                    ' Without a symbol, AssignParameter chooses the permission from TradeLogType
                    ' just set above.
                    AssignParameter()
                    ' Called with empty strings so the module completes its load even though no
                    ' symbol will arrive from the control.
                    LoadComplete("", "")
                End If
            End If
            TradeLog1.dictIPO = dictIPO
            TradeLog1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Intentionally has no body in this module.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If Not TradeLog1 Is Nothing Then Me.TradeLog1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
    End Sub
    Public Overrides Sub UpdateDisplayVolume()
        If Not TradeLog1 Is Nothing Then Me.TradeLog1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
    End Sub

    ''' <summary>
    ''' Applies controller settings to the control. The colour strings are HTML colour notation
    ''' parsed by ColorTranslator.FromHtml, which throws on bad text; that is caught and logged, and
    ''' the remaining properties are skipped.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If TradeLog1 Is Nothing Then Exit Sub
            Me.UpdateDisplayVolume()
            Me.TradeLog1.BgColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.BgColor)
            Me.TradeLog1.GridColor = System.Drawing.ColorTranslator.FromHtml(Me.Controller.GridColor)
            Me.TradeLog1.FontSize = Me.Controller.FontSize
            Me.TradeLog1.FontName = Me.Controller.FontName
            Me.FormLink = Me.Controller.Link1
            Me.FormLink2 = Me.Controller.Link2
            Me.FormLink3 = Me.Controller.Link3
            Me.FormLink4 = Me.Controller.Link4
            ' Menu items are matched by their displayed text against the link resource strings. An
            ' enabled link gets the image, a disabled one has it cleared, and items matching no
            ' link text are left alone.
            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case item.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink Then
                            item.Image = ImageList1.Images.Item(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 Then
                            item.Image = ImageList1.Images.Item(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 Then
                            item.Image = ImageList1.Images.Item(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 Then
                            item.Image = ImageList1.Images.Item(3)
                        Else
                            item.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' MyBase.UpdateColor is outside the Try, so base colours are still applied even if a control
    ''' assignment fails.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If TradeLog1 Is Nothing Then Exit Sub
            With Me.TradeLog1
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .DateTimeColor = MainColor.DateTime
                .VolumeColor = MainColor.Volume
                .Normalcolor = MainColor.Normal
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .BgColor = MainColor.Bg
                .GridColor = MainColor.Grid
                .BuyColor = MainColor.Buy
                .SellColor = MainColor.Sell
                .HeaderBgColor = MainColor.HeaderBg
                .SubHeaderBgColor = MainColor.SubHeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .BgTextBoxColor = MainColor.BgColorTextBox
                .FontTextBoxColor = MainColor.FontColorTextBox
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub



    ''' <summary>
    ''' The control asks for parameters when its symbol is set, so buy/sell visibility is
    ''' recalculated for each new symbol.
    ''' </summary>
    Private Sub TradeLog1_GetParameter(ByVal Symbol As String) Handles TradeLog1.GetParameter
        AssignParameter(Symbol)
    End Sub

    ''' <summary>
    ''' Both mouse events only forward to mdiPortal. The TradeLog1 check avoids a call after the
    ''' control has been released.
    ''' </summary>
    Private Sub TradeLog1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles TradeLog1.MouseLeaveColumn
        Try
            If TradeLog1 IsNot Nothing Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub TradeLog1_MouseOverColumn(ByVal strColumn As String) Handles TradeLog1.MouseOverColumn
        Try
            If TradeLog1 IsNot Nothing Then
                mdiPortal.MouseOverColumn(TradeLog1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The symbol is trimmed and upper-cased before lookup, so " abc" and "ABC" give the same
    ''' result. The three menu items are enabled only for symbols present in dicSET.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles TradeLog1.OpenWith
        If Not dicSET.ContainsKey(Symbol.Trim.ToUpper) Then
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
    Private Sub TradeLog1_Active() Handles TradeLog1.Active
        MyBase.Active()
    End Sub

    Private Sub TradeLog1_Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color) Handles TradeLog1.Drag
        frmMainAppRef.Drag(strSymbol, Color)
    End Sub

    ''' <summary>
    ''' Saving the symbol here is what LoadTemplate reads back as TEXT_SYMBOL_LIST on the next load.
    ''' </summary>
    Private Sub TradeLog1_ItemChanged(ByVal Symbol As String) Handles TradeLog1.ItemChanged
        Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
    End Sub

    Private Sub TradeLog1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles TradeLog1.LoadComplete
        ' The unmodified Symbol is passed here, and the trimmed, upper-cased form is passed to the
        ' base method below.
        TradeLog1.SetFullName(LoadComplete(Symbol, TypeSymbol))
        Symbol = Symbol.Trim().ToUpper()
        ' For a non-empty symbol, a TypeSymbol of exactly "SET" after trimming selects TradeLog,
        ' and any other value selects TradLogTFEX. An empty symbol keeps the current feature type.
        If Symbol <> "" Then
            If TypeSymbol.Trim() = "SET" Then
                Me.Controller.FeatureTypeId = FeatureType.TradeLog
            Else
                Me.Controller.FeatureTypeId = FeatureType.TradLogTFEX
            End If
        End If
        ' The caption is recomputed even when the feature type did not change, such as after
        ' LoadTemplate's LoadComplete("", "").
        Me.Controller.Caption = GetWindowCaption(Me.Controller.FeatureTypeId)
        MyBase.LoadComplete(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' Forwards the control's error, with the name it reports, to the module's own SendErrorMsg.
    ''' </summary>
    Private Sub TradeLog1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles TradeLog1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Forwards the control's web-service start notice, with symbol and type, to the module's
    ''' StartGetWs.
    ''' </summary>
    Private Sub TradeLog1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles TradeLog1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub
    ''' <summary>
    ''' Only calls the base method. NewControl calls MyBase.AddContextMenu directly.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    ''' <summary>
    ''' Saving both times lets a cloned module restore them in LoadTemplate.
    ''' </summary>
    Private Sub TradeLog1_SendStartEndTime(ByVal strStartTime As String, ByVal strEndTime As String) Handles TradeLog1.SendStartEndTime
        Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_START_TIME, strStartTime)
        Me.Controller.SetParameter(My.Resources.resModuleProperty.TEXT_END_TIME, strEndTime)
    End Sub

End Class
