' Hosts a TFEX option quote board control inside a portal module window and connects it to the
' application's global configuration, colour palette, permissions and linked windows. NewControl
' builds and configures the control. Setting Controller while Authorize is true then runs
' LoadTemplate, which resolves per-module colour parameters and the starting series before calling
' LoadControl. RefreshProperties and UpdateColor push either the Controller's stored strings or
' the global MainColor palette into the control. UpdateColor also writes the palette back to the
' Controller, so a later refresh reads the same values. The event handlers forward the control's
' clicks, drags, errors and load notices to the portal, the main application and other module
' windows.
Imports prjTFEXOptionQuote
Imports System.Xml.Serialization
Imports SmartPortal.My.Resources

Public Class OptionQuoteTFEX
    Inherits frmMainModule
    Private over As Object

    ''' <summary>
    ''' Asks GetMPTIME for the trading-hours string and passes its decoded form to the control only
    ''' when the result is non-empty, so an empty result leaves the control's own hours unchanged.
    ''' Exceptions are logged rather than rethrown, so NewControl carries on configuring the control
    ''' even if this step fails.
    ''' </summary>
    Private Sub SetGetTradingHours()
        Dim strTime As String = ""
        Dim strMPTime As String = ""
        Try
            strMPTime = GetMPTIME()
            If strMPTime <> "" Then
                wcTFEXOptionQuote1.SetTradingHours(Decode(strMPTime))
            End If
        Catch ex As Exception
            ' Every handler in this class logs in the same shape: declaring type, method
            ' signature, exception message, then the line number from GetErrorLineNumber, joined
            ' with commas and a colon.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Creates the quote control, copies the web-service connection settings from MainConfig onto
    ''' it, and attaches it to this module. All of this must happen before Controller is assigned,
    ''' because the Controller setter runs LoadTemplate, and LoadTemplate uses wcTFEXOptionQuote1.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcTFEXOptionQuote1 = New wcTFEXOptionQuote()
                .wcTFEXOptionQuote1.Name = "wcTFEXOptionQuote1"
                .wcTFEXOptionQuote1.KeyAuth = MainConfig.UserID
                .wcTFEXOptionQuote1.SetIProxy = MainConfig.Myproxy
                .wcTFEXOptionQuote1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcTFEXOptionQuote1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcTFEXOptionQuote1.SetMySoapVersion = MainConfig.SoapVersion
                .wcTFEXOptionQuote1.SetMyTimeOut = MainConfig.TimeoutWS
                ' Runs only after the control has been created, because SetGetTradingHours writes
                ' to wcTFEXOptionQuote1. Called any earlier, it would fail, the failure would only
                ' be logged, and no trading hours would be set.
                SetGetTradingHours()
                .wcTFEXOptionQuote1.URL = MainConfig.WebService
                ' Shares the autocomplete source that LoadTemplate later checks the requested
                ' series against, so typing suggestions and accepted series come from the same
                ' list.
                .wcTFEXOptionQuote1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceTFEXOptionQuote
                .wcTFEXOptionQuote1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
                .wcTFEXOptionQuote1.ContextMenuStrip = Me.ContextMenuStrip1
                .wcTFEXOptionQuote1.Dock = DockStyle.Fill
                'check is permission tfex can trade
                If dictPermission.ContainsKey(FeatureType.fenriVan) Then
                    ' Trading from the board is enabled only when the user holds the fenriVan
                    ' permission.
                    Me.wcTFEXOptionQuote1.TradingTfex = True
                Else
                    Me.wcTFEXOptionQuote1.TradingTfex = False
                End If
                ' The control is registered with the module and then becomes RefControl, after it
                ' is fully configured.
                .AddControl(.wcTFEXOptionQuote1)
                Me.RefControl = Me.wcTFEXOptionQuote1
                ' Fills ContextMenuStrip1, which the control already references from the
                ' assignment above. RefreshProperties later looks up the link items built here by
                ' their text.
                AddContextMenu()
                Me.wcTFEXOptionQuote1.TimeServer = MainConfig.DateTimeServer
                UseQueue(1, False)
                AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Puts the control's combo box into ControlComboBoxs only when Authorize is true. The list is
    ''' replaced rather than appended to, so repeated calls leave exactly one entry.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcTFEXOptionQuote1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the controller out of this module's XML serialization. The setter is the
    ''' point where the template is applied, so the order of assignment matters.
    ''' </summary>
    <XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            ' Assigning a controller while authorized loads the template immediately.
            ' wcTFEXOptionQuote1 must already exist, or LoadTemplate's first access throws and the
            ' error is only logged.
            If Authorize Then Call LoadTemplate()
        End Set
    End Property

    ''' <summary>
    ''' Whatever GetValuePermission returns for TEXT_DISPLAY_MP under the MP_TIME permission
    ''' replaces the initial literal. The decoded value reaches InitialDisplayMP only when that
    ''' result is non-empty.
    ''' </summary>
    Private Sub SetParameter()
        Dim strTEXT_DISPLAY_MP As String = "P1;MP;1|P2;MP;1|PN;MP;1|PT;MP;1"

        Try
            strTEXT_DISPLAY_MP = GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_MP")
            If strTEXT_DISPLAY_MP <> "" Then
                wcTFEXOptionQuote1.InitialDisplayMP(Decode(strTEXT_DISPLAY_MP))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Applies the saved template in a fixed order: the market-phase display settings, then colour
    ''' defaults, then the starting series, and LoadControl last, so the control loads with
    ''' everything already set.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            'set parameter MP_TIME
            SetParameter()

            ' Nothing is passed as the fallback for each parameter. The checks below treat a
            ' missing parameter the same as an empty one.
            Dim strDefaultValueParameter As String = Controller.GetParameter(resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            Dim strTEXT_NO_TRADE_COLOR As String = Controller.GetParameter(resModuleProperty.TEXT_NO_TRADE_COLOR, Nothing)
            Dim strTEXT_ATM_CELL_BG_COLOR As String = Controller.GetParameter(resModuleProperty.TEXT_ATM_CELL_BG_COLOR, Nothing)
            Dim strTEXT_ATM_LINE_BG_COLOR As String = Controller.GetParameter(resModuleProperty.TEXT_ATM_LINE_BG_COLOR, Nothing)
            Dim strTEXT_ITMB_BG_COLOR As String = Controller.GetParameter(resModuleProperty.TEXT_ITMB_BG_COLOR, Nothing)
            Dim strTEXT_OTMB_BG_COLOR As String = Controller.GetParameter(resModuleProperty.TEXT_OTMB_BG_COLOR, Nothing)
            Dim strTEXT_STRICK_PRICE_BG_COLOR As String = Controller.GetParameter(resModuleProperty.TEXT_STRICK_PRICE_BG_COLOR, Nothing)
            Dim strTEXT_STRICK_PRICE_FONT_COLOR As String = Controller.GetParameter(resModuleProperty.TEXT_STRICK_PRICE_FONT_COLOR, Nothing)

            ' If any one of the seven option colour parameters is empty, all seven are reset from
            ' the global palette and written back. For example, a template that saved a custom ATM
            ' cell colour but no no-trade colour reverts its ATM cell colour to
            ' MainColor.ATMCellColor too. When all seven are present, this method assigns none of
            ' them; RefreshProperties applies them.
            If strTEXT_NO_TRADE_COLOR = "" OrElse strTEXT_ATM_CELL_BG_COLOR = "" OrElse _
                strTEXT_ATM_LINE_BG_COLOR = "" OrElse strTEXT_ITMB_BG_COLOR = "" OrElse _
                strTEXT_OTMB_BG_COLOR = "" OrElse strTEXT_STRICK_PRICE_BG_COLOR = "" OrElse _
                strTEXT_STRICK_PRICE_FONT_COLOR = "" Then
                wcTFEXOptionQuote1.NoTradeColor = MainColor.NoTradesColor
                wcTFEXOptionQuote1.ATMCellColor = MainColor.ATMCellColor
                wcTFEXOptionQuote1.ATMLineColor = MainColor.ATMLineColor
                wcTFEXOptionQuote1.ITMBgColor = MainColor.ITMBColor
                wcTFEXOptionQuote1.OTMBgColor = MainColor.OTMBColor
                wcTFEXOptionQuote1.StrickPriceBgColor = MainColor.StrickPriceBackgroundColor
                wcTFEXOptionQuote1.StrickPriceFontColor = MainColor.StrickPriceFontColor
                ' Colours are stored as HTML colour strings through ColorTranslator.ToHtml, the
                ' same format RefreshProperties reads back with FromHtml.
                Controller.SetParameter(resModuleProperty.TEXT_NO_TRADE_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.NoTradesColor))
                Controller.SetParameter(resModuleProperty.TEXT_ATM_CELL_BG_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.ATMCellColor))
                Controller.SetParameter(resModuleProperty.TEXT_ATM_LINE_BG_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.ATMLineColor))
                Controller.SetParameter(resModuleProperty.TEXT_ITMB_BG_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.ITMBColor))
                Controller.SetParameter(resModuleProperty.TEXT_OTMB_BG_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.OTMBColor))
                Controller.SetParameter(resModuleProperty.TEXT_STRICK_PRICE_BG_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.StrickPriceBackgroundColor))
                Controller.SetParameter(resModuleProperty.TEXT_STRICK_PRICE_FONT_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.StrickPriceFontColor))
            End If

            ' InitialValue is a one-shot override of the saved symbol list. It is cleared after
            ' use, so the next LoadTemplate falls back to TEXT_SYMBOL_LIST.
            If Controller.InitialValue <> "" Then
                strDefaultValueParameter = Controller.InitialValue
                Controller.InitialValue = ""
            End If

            If strDefaultValueParameter <> "" Then
                ' A requested series is accepted only if it appears in the autocomplete source.
                ' Otherwise the first entry of arrListTfexOptionQuoteSymbol is used. If that list
                ' is empty, the Item(0) lookup throws, the error is logged, and LoadControl is not
                ' reached.
                If AutoCPCustomSourceTFEXOptionQuote.Contains(strDefaultValueParameter) Then
                    wcTFEXOptionQuote1.Series = strDefaultValueParameter
                Else
                    wcTFEXOptionQuote1.Series = arrListTfexOptionQuoteSymbol.Item(0)
                End If
            Else
                wcTFEXOptionQuote1.Series = arrListTfexOptionQuoteSymbol.Item(0)
            End If

            wcTFEXOptionQuote1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the combo box items from the shared symbol list on each call. Clearing first keeps
    ''' entries from piling up across repeated background passes.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        'refresh stock symbol realtime
        Try
            If Me.wcTFEXOptionQuote1 Is Nothing = False Then
                Me.wcTFEXOptionQuote1.ComboBox.Items.Clear()
                Me.wcTFEXOptionQuote1.ComboBox.Items.AddRange(arrListTfexOptionQuoteSymbol.ToArray)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    ''' <summary>
    ''' Copies the global flash setting, converted by ConvertFlagOption, onto the control. The call
    ''' does nothing until NewControl has created the control.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If Me.wcTFEXOptionQuote1 Is Nothing = False Then Me.wcTFEXOptionQuote1.Flash = ConvertFlagOption(MainGeneral.Flash)
    End Sub

    Public Overrides Sub UpdateAutoComplete()
        If Me.wcTFEXOptionQuote1 Is Nothing = False Then Me.wcTFEXOptionQuote1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
    End Sub

    ''' <summary>
    ''' Reapplies the fonts, base colours, the seven option colours and the link flags that are
    ''' stored on the Controller. The colour parameters are the HTML strings written by LoadTemplate
    ''' or UpdateColor.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If Me.wcTFEXOptionQuote1 Is Nothing = True Then
                Exit Sub
            End If

            Me.wcTFEXOptionQuote1.FlashColor = System.Drawing.ColorTranslator.FromHtml(Controller.FlashColor)
            Me.wcTFEXOptionQuote1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            Me.wcTFEXOptionQuote1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            ' CInt throws on a font size that is not numeric. The exception is caught at the end,
            ' so the option colours and link flags below are then not refreshed.
            Me.wcTFEXOptionQuote1.FontSize = CInt(Controller.FontSize)
            Me.wcTFEXOptionQuote1.FontName = Controller.FontName

            Me.wcTFEXOptionQuote1.NoTradeColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_NO_TRADE_COLOR, Nothing))
            Me.wcTFEXOptionQuote1.ATMCellColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_ATM_CELL_BG_COLOR, Nothing))
            Me.wcTFEXOptionQuote1.ATMLineColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_ATM_LINE_BG_COLOR, Nothing))
            Me.wcTFEXOptionQuote1.ITMBgColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_ITMB_BG_COLOR, Nothing))
            Me.wcTFEXOptionQuote1.OTMBgColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_OTMB_BG_COLOR, Nothing))
            Me.wcTFEXOptionQuote1.StrickPriceBgColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_STRICK_PRICE_BG_COLOR, Nothing))
            Me.wcTFEXOptionQuote1.StrickPriceFontColor = System.Drawing.ColorTranslator.FromHtml(Controller.GetParameter(resModuleProperty.TEXT_STRICK_PRICE_FONT_COLOR, Nothing))

            'update link module
            Me.FormLink = Controller.Link1
            Me.FormLink2 = Controller.Link2
            Me.FormLink3 = Controller.Link3
            Me.FormLink4 = Controller.Link4
            'end update link module
            For Each str1 As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case str1.Text
                    Case resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink = True Then
                            str1.Image = Me.ImageList1.Images.Item(3)
                        Else
                            str1.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 = True Then
                            str1.Image = Me.ImageList1.Images.Item(3)
                        Else
                            str1.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 = True Then
                            str1.Image = Me.ImageList1.Images.Item(3)
                        Else
                            str1.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 = True Then
                            str1.Image = Me.ImageList1.Images.Item(3)
                        Else
                            str1.Image = Nothing
                        End If
                End Select
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Pushes the whole global palette into the control. When a controller is attached, it also
    ''' saves the background, grid and seven option colours as HTML strings, so a later
    ''' RefreshProperties or LoadTemplate sees the same values.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            ' Exit Sub leaves the whole method, so the base UpdateColor below is skipped when the
            ' control does not exist. An exception inside the Try block is logged, and the base
            ' call still runs.
            If Me.wcTFEXOptionQuote1 Is Nothing = True Then
                Exit Sub
            End If

            With Me.wcTFEXOptionQuote1
                .FlashColor = MainColor.Flash
                .UpColor = MainColor.Up
                .NoChgColor = MainColor.NoChg
                .DownColor = MainColor.Down
                .VolumnColor = MainColor.Volume
                .GridColor = MainColor.Grid
                .HeaderBackColor = MainColor.HeaderBg
                .HeaderForeColor = MainColor.FontHeader
                .NoTradeColor = MainColor.NoTradesColor
                .ATMCellColor = MainColor.ATMCellColor
                .ATMLineColor = MainColor.ATMLineColor
                .ITMBgColor = MainColor.ITMBColor
                .OTMBgColor = MainColor.OTMBColor
                .StrickPriceBgColor = MainColor.StrickPriceBackgroundColor
                .StrickPriceFontColor = MainColor.StrickPriceFontColor
                .NorMalColor = MainColor.Normal
                .CeilingColor = MainColor.Ceiling
                .FloorColor = MainColor.Floor
                .BgToolStripColor = MainColor.BgColorToolStrip
                .FontToolStripColor = MainColor.FontColorToolStrip
            End With

            If Controller Is Nothing = False Then
                Controller.BgColor = System.Drawing.ColorTranslator.ToHtml(MainColor.Bg)
                Controller.GridColor = System.Drawing.ColorTranslator.ToHtml(MainColor.Grid)
                Controller.SetParameter(resModuleProperty.TEXT_NO_TRADE_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.NoTradesColor))
                Controller.SetParameter(resModuleProperty.TEXT_ATM_CELL_BG_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.ATMCellColor))
                Controller.SetParameter(resModuleProperty.TEXT_ATM_LINE_BG_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.ATMLineColor))
                Controller.SetParameter(resModuleProperty.TEXT_ITMB_BG_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.ITMBColor))
                Controller.SetParameter(resModuleProperty.TEXT_OTMB_BG_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.OTMBColor))
                Controller.SetParameter(resModuleProperty.TEXT_STRICK_PRICE_BG_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.StrickPriceBackgroundColor))
                Controller.SetParameter(resModuleProperty.TEXT_STRICK_PRICE_FONT_COLOR, System.Drawing.ColorTranslator.ToHtml(MainColor.StrickPriceFontColor))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' Answers the control's request for server time with MainConfig.DateTimeServer, but only while
    ''' Authorize is true.
    ''' </summary>
    Private Sub wcTFEXOptionQuote1_GetDateTimeServer() Handles wcTFEXOptionQuote1.GetDateTimeServer
        If Authorize Then Me.wcTFEXOptionQuote1.TimeServer = MainConfig.DateTimeServer
    End Sub

    ''' <summary>
    ''' Tooltip handling is delegated to mdiPortal. Leaving a column passes along whether a tooltip
    ''' was active.
    ''' </summary>
    Private Sub wcTFEXOptionQuote1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcTFEXOptionQuote1.MouseLeaveColumn
        Try
            If Me.wcTFEXOptionQuote1 Is Nothing = False Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Passes the control's PictureBox to mdiPortal as the surface for the column tooltip.
    ''' </summary>
    Private Sub wcTFEXOptionQuote1_MouseOverColumn(ByVal strColumn As String) Handles wcTFEXOptionQuote1.MouseOverColumn
        Try
            If Me.wcTFEXOptionQuote1 Is Nothing = False Then
                mdiPortal.MouseOverColumn(Me.wcTFEXOptionQuote1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Disables the Fundamental menu item before the base class handles the OpenWith request.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcTFEXOptionQuote1.OpenWith
        Me.FundamentalToolStripMenuItem.Enabled = False
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcTFEXOptionQuote1_Active() Handles wcTFEXOptionQuote1.Active
        MyBase.Active()
    End Sub

    ''' <summary>
    ''' Double-clicks are acted on only for a non-empty symbol. Columns 5 and 13 open a graph, and
    ''' columns 6 and 14 send the symbol to a linked module. Any other column is ignored.
    ''' </summary>
    Private Sub wcTFEXOptionQuote1_DoubleClickColumn(ByVal Symbol As String, ByVal row As Integer, ByVal col As Integer) Handles wcTFEXOptionQuote1.DoubleClickColumn
        If Symbol <> "" AndAlso (col = 5 OrElse col = 13) Then
            mdiPortal.OpenGraph(Symbol)
        ElseIf Symbol <> "" AndAlso (col = 6 OrElse col = 14) Then
            ' Picks the lowest-numbered active link. If links 2 and 3 are both on,
            ' LinkModuleNumber becomes 2. With no link on it becomes -1 and nothing is sent.
            If Me.FormLink = True Then
                LinkModuleNumber = 1
            ElseIf Me.FormLink2 = True Then
                LinkModuleNumber = 2
            ElseIf Me.FormLink3 = True Then
                LinkModuleNumber = 3
            ElseIf Me.FormLink4 = True Then
                LinkModuleNumber = 4
            Else
                LinkModuleNumber = -1
            End If

            If LinkModuleNumber <> -1 Then
                ' The payload is "TFEX;" followed by the trimmed symbol. If the worker is still
                ' busy, this click is dropped rather than queued.
                If mdiPortal.bgWorkerSendSymbolLink.IsBusy = False Then _
                mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync("TFEX;" & Symbol.Trim)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drag events go to the main application form together with the dragged symbol and colour.
    ''' </summary>
    Private Sub wcTFEXOptionQuote1_Drag(ByVal strSymbol As String, ByVal Color As System.Drawing.Color) Handles wcTFEXOptionQuote1.Drag
        frmMainAppRef.Drag(strSymbol, Color)
    End Sub

    Private Sub wcTFEXOptionQuote1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcTFEXOptionQuote1.LoadComplete
        ' Load-complete, error and start-of-web-service notices are handed unchanged to the
        ' base-class routines of the same name.
        Call LoadComplete(Symbol, TypeSymbol)
    End Sub

    Private Sub wcTFEXOptionQuote1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcTFEXOptionQuote1.SendErrorMsg
        Call SendErrorMsg(SubName, ErrorMsg)
    End Sub

    ''' <summary>
    ''' Appends the arrange, SendLink, link, clone, appearance and help items. Each call adds
    ''' another set, so it runs once, from NewControl. The link item texts must stay identical to
    ''' the ones RefreshProperties compares against.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        Try
            With Me.ContextMenuStrip1
                Me.RangeToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_MENU_BRING_TO_FRONT, Me.ImageList1.Images.Item(0), AddressOf ArrangeToolStriptMenuItem_Click)
                Me.RangeToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_MENU_SEND_TO_BACK, Me.ImageList1.Images.Item(1), AddressOf ArrangeToolStriptMenuItem_Click)

                ' The item is given the name "SendLink" as well as the text, so it can be found by
                ' name and not only by caption.
                .Items.Add("SendLink", Me.ImageList1.Images.Item(5)).Name = "SendLink"

                Me.LinkToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_MENU_LINK_1, Nothing, AddressOf LinkToolStripMenuItem_Click)
                Me.LinkToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_MENU_LINK_2, Nothing, AddressOf LinkToolStripMenuItem_Click)
                Me.LinkToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_MENU_LINK_3, Nothing, AddressOf LinkToolStripMenuItem_Click)
                Me.LinkToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_MENU_LINK_4, Nothing, AddressOf LinkToolStripMenuItem_Click)

                .Items.Add("-")
                .Items.Add(resContextMenu.TEXT_MENU_CLONE)

                Me.AppearanceToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_MENU_FONT, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_NOTRADE_FONT_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_STRICKPRICE_FONT_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_ATMCELL_BG_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_ATMLine_BG_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_ITMB_BG_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_STRICKPRICE_BG_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)
                Me.AppearanceToolStripMenuItem.DropDownItems.Add(resContextMenu.TEXT_MENU_GRID_COLOR, Nothing, AddressOf AppearanceToolStripMenuItem_Click)

                .Items.Add("-")
                .Items.Add(resContextMenu.TEXT_HELP, Me.ImageList1.Images.Item(4))
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub wcTFEXOptionQuote1_StartGetWS(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcTFEXOptionQuote1.StartGetWS
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    ''' <summary>
    ''' Opens or reuses a bid/offer volume window for the symbol. A symbol in dicSET with
    ''' BidOfferVolume permission uses that feature. Otherwise BidOfferVolumeTFEX permission selects
    ''' the TFEX variant. With neither permission, nothing happens.
    ''' </summary>
    Private Sub wcTFEXOptionQuote1_OpenBidOffPVol(ByVal Symbol As String) Handles wcTFEXOptionQuote1.OpenBidOffPVol
        Try
            If Symbol <> "" Then
                ' UniqID_BidVol on the parent template identifies a bid/offer window that can be
                ' reused. Empty means none is recorded, and a new window is created straight away.
                Dim strUniqID_BidVol As String = TemplateList.GetTemplateByName(Controller.ParentTemplate).UniqID_BidVol
                Dim strSymbol As String = Symbol

                If dicSET.ContainsKey(strSymbol) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then 'Check if Symbol is SET
                    If strUniqID_BidVol = "" Then
                        'tao form bid offer vol moi'
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                    Else
                        Try
                            ' Reuses the window whose FormID matches by setting its symbol and
                            ' activating it. If no window matches, or the cast fails and is
                            ' swallowed by the inner Try, control falls through to creating a new
                            ' window.
                            For Each c1 As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If c1.FormID = strUniqID_BidVol Then
                                    CType(c1.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType(c1.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                        'tao form bid offer vol moi'
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If
                ElseIf dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                    If strUniqID_BidVol = "" Then
                        'tao form bid offer vol moi'
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                    Else
                        Try
                            For Each c1 As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If c1.FormID = strUniqID_BidVol Then
                                    CType(c1.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType(c1.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                        'tao form bid offer vol moi'
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Forwards a bid or offer click, with its value and type, to mdiPortal.SetValueToKETrade. The
    ''' call is skipped when the symbol is empty.
    ''' </summary>
    Private Sub wcTFEXOptionQuote1_SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal Type As String) Handles wcTFEXOptionQuote1.SendBidOff
        Try
            If Symbol <> "" Then
                mdiPortal.SetValueToKETrade(Symbol, Value, Type)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
End Class
