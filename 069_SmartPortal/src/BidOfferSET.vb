' Hosts one quote-grid control (wcBidOfferSET1) inside a portal window, configures it from the
' global config, the permission dictionary and the window's saved parameters, and relays its
' events to the rest of the portal. NewControl creates and configures the control, and most other
' members check it for Nothing and do nothing until it exists. When a controller is attached while
' Authorize is True, the Controller setter calls LoadTemplate, which restores a permitted saved
' symbol or falls back to a saved market type before calling LoadControl on the grid.
' BackGroundProcess refills the symbol combo box and, on first use, fills the two flag-code lists
' that OpenStockFocus matches against. DataInText drops streamed messages that do not belong to
' the loaded symbol before the base class sees them. Active and Deactive rebuild the title bar
' from the caption, the full name and the status text kept in strStatusTfex.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

''' <summary>
''' Window subclass of frmMainModule that overrides its lifecycle hooks (NewControl, LoadTemplate,
''' BackGroundProcess, DataInText, Active, Deactive) and handles the grid's events.
''' </summary>
Public Class BidOfferSET
    Inherits frmMainModule
    ''' <summary>
    ''' Flag codes that make OpenStockFocus open the history page. SignHistoryReturnComplete fills
    ''' it, and BackGroundProcess calls that fill only while the list is empty; otherwise it just
    ''' hands the same list to the grid again.
    ''' </summary>
    Private arrSign As New List(Of String)
    ''' <summary>
    ''' Flag codes that make OpenStockFocus open the right-benefit page. It is filled by
    ''' RightBenefitReturnComplete under the same empty-list rule BackGroundProcess applies to
    ''' arrSign.
    ''' </summary>
    Private arrRightBenefit As New List(Of String)
    ''' <summary>
    ''' Every handler below with a Handles wcBidOfferSET1 clause attaches to whatever instance is
    ''' assigned to this WithEvents field, so the handlers only fire once NewControl has assigned
    ''' the control.
    ''' </summary>
    Friend WithEvents wcBidOfferSET1 As TorneRel.Windows.Forms.ThreeBestBidOffer.wcThreeBBO
    ''' <summary>
    ''' Status text that TextFormChange returns when the grid raises TextFormChange. Title rebuilds
    ''' in OrderBookStateChanged, Active and Deactive append it after the SET status description.
    ''' </summary>
    Public strStatusTfex As String = ""
    ''' <summary>
    ''' Opens the URL the grid reports in a new SmartBrowser client form on the active template. The
    ''' position and size numbers are passed to CreateClientForm exactly as written.
    ''' </summary>
    Private Sub wcBidOfferSET1_ClickOpenLinkUrl(ByVal strUrl As Object) Handles wcBidOfferSET1.ClickOpenLinkUrl
        Try
            CreateClientForm(SmartPortal.mdlMain.TemplateList.ActiveTemplate, FeatureType.SmartBrowser, 5, 3, 85, 92, False, strUrl, False)
        Catch ex As Exception
            ' Logs the declaring type, the method signature, the message and the line from
            ' GetErrorLineNumber. Handlers in this class use the same pattern, so an exception is
            ' logged here instead of reaching the control that raised the event.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the title when the order-book state changes. The status part is trimmed and gets
    ''' one leading space only if it is not empty. For example, caption 'Bid', name 'X' and status
    ''' 'Open' give ' Bid X Open', and an empty status gives ' Bid X' with no trailing space.
    ''' </summary>
    Private Sub wcBidOfferSET1_OrderBookStateChanged(ByVal strCode As String) Handles wcBidOfferSET1.OrderBookStateChanged
        Try
            Dim strMsg As String = ""
            ' If this window's feature is not in dictPermission, only the caption is shown,
            ' without the name or status.
            If dictPermission.ContainsKey(FeatureTypeID) Then
                strMsg = Trim(wcBidOfferSET1.GetMarketSETStatusDesc & " " & strStatusTfex)
                If strMsg <> "" Then
                    strMsg = " " & strMsg
                End If
                ' The space-bar hint is kept only if the current title already contains it
                ' (case-insensitive match). This way the update does not add the hint to an
                ' inactive window, whose title Deactive builds without it.
                If InStr(Me.Text, "Press Space", CompareMethod.Text) > 0 Then
                    Me.SetTextForm(" " & Trim(Controller.Caption) & " " & Trim(Controller.FullName) & strMsg & " - (Press Space Bar For Enter Symbol)")
                Else
                    Me.SetTextForm(" " & Trim(Controller.Caption) & " " & Trim(Controller.FullName) & strMsg)
                End If
            Else
                Me.SetTextForm(" " & Trim(Controller.Caption))
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only stores the status text from the base TextFormChange. The title is not changed here; the
    ''' stored text appears the next time one of the title builders runs.
    ''' </summary>
    Private Sub wcBidOfferSET1_TextFormChange(Symbol As String, TypeSymbol As String, Status As String) Handles wcBidOfferSET1.TextFormChange
        strStatusTfex = Me.TextFormChange(Symbol, TypeSymbol, Status)
    End Sub

    ''' <summary>
    ''' Gathers every ETF symbol list (the SET and MAI ETF lists and the three mdlMain ETF arrays)
    ''' into the grid's dictETFFunds. Each symbol is used as both key and value.
    ''' </summary>
    Private Sub InitialETFFunds()
        Try
            Dim strsymbol As String = ""
            ' Joins the five sources with ';'. An empty source leaves an empty field, such as
            ' 'A;;B', and the loop skips that field.
            strsymbol = mdlMain.m_SET.ETF.GetAllSymbol & ";" & mdlMain.m_MAI.ETF.GetAllSymbol & ";" & String.Join(";", mdlMain.arrListOfSymbol1R_InverseETFs) & ";" & String.Join(";", mdlMain.arrListOfSymbol2L_LeveragedETFs) & ";" & String.Join(";", mdlMain.arrListOfSymbol2R_LeveragedInverseETFs)
            Dim arrETFList() As String
            Dim y As Integer
            If strsymbol <> "" Then
                arrETFList = Split(strsymbol, ";")
                For y = 0 To arrETFList.Length - 1
                    ' Empty fields and symbols already present are skipped. So a symbol listed in
                    ' two sources, or a second call from a later LoadTemplate, does not hit
                    ' Dictionary.Add's duplicate-key exception.
                    If arrETFList(y) <> "" AndAlso wcBidOfferSET1.dictETFFunds.ContainsKey(arrETFList(y)) = False Then
                        wcBidOfferSET1.dictETFFunds.Add(arrETFList(y), arrETFList(y))
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Pushes session display settings from the permission parameters into the grid. Each parameter
    ''' is fetched, passed through Decode only when non-empty, and given to the matching grid
    ''' initializer. An empty value leaves the grid as it was for that setting.
    ''' </summary>
    Private Sub SetGetTradingHours()
        Try
            Dim strValue As String = ""
            ' The ATO/ATC and PO/PC wording is read only when ATO_ATC_TIME is a key in
            ' dictPermission.
            If dictPermission.ContainsKey(FeatureType.ATO_ATC_TIME) Then
                '-- Get Parameter ATO ATC else DEFAULT
                strValue = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_ATO_ATC")
                If strValue <> "" Then
                    strValue = Decode(strValue)
                    wcBidOfferSET1.InitialDisplayATOATC(strValue)
                End If

                strValue = ""
                strValue = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_PO_PC")
                If strValue <> "" Then
                    strValue = Decode(strValue)
                    wcBidOfferSET1.InitialWordingPOPC(strValue)
                End If
            End If

            ' Copies the current SET market status into the grid. The GetDateTimeServer handler
            ' copies it again whenever the grid asks.
            wcBidOfferSET1.CurMarketStatus = m_SET.CurMarketStatus

            strValue = "P1;MP;1|P2;MP;1|PN;MP;1|PT;MP;1"

            ' The MP_TIME text is requested without first checking dictPermission for MP_TIME. An
            ' empty result skips InitialDisplayMP.
            strValue = GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_MP")

            If strValue <> "" Then
                wcBidOfferSET1.InitialDisplayMP(Decode(strValue))
            End If

            strValue = "TXIF:TXI:P1,O1,I,P2,O2,PT;PO|IN,PN,ON,K,Z;PC"

            ' A failure while reading or applying the TFEX PO/PC wording is swallowed by this
            ' inner Try, so the open-status setup after it still runs.
            Try
                strValue = GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_PO_PC")
                If strValue <> "" Then
                    wcBidOfferSET1.InitialWordingPOPCTfex(Decode(strValue))
                End If
            Catch ex As Exception

            End Try

            ' Starts with PNE and P2 as the open statuses. These two are replaced entirely when
            ' TEXT_CHECK_IS_OPEN_STATUS supplies a non-empty value.
            wcBidOfferSET1.dictCheckIsOpenStatus.Clear()
            wcBidOfferSET1.dictCheckIsOpenStatus.Add("PNE", "PNE")
            wcBidOfferSET1.dictCheckIsOpenStatus.Add("P2", "P2")

            If dictPermission.ContainsKey(FeatureType.ATO_ATC_TIME) Then
                strValue = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_CHECK_IS_OPEN_STATUS")
                If strValue <> "" Then
                    ' The dictionary is cleared only after a non-empty value has arrived, so a
                    ' missing parameter leaves the two defaults in place.
                    wcBidOfferSET1.dictCheckIsOpenStatus.Clear()
                    strValue = Decode(strValue)
                    Dim arr() As String = Nothing
                    ' Splits the decoded text on ';'. Each entry is trimmed, blanks are dropped
                    ' and repeats are added once. For example, ' P2;;P2 ;X' gives the keys P2 and
                    ' X.
                    arr = strValue.Split(";")
                    For i As Integer = 0 To UBound(arr)
                        If arr(i).Trim <> "" AndAlso wcBidOfferSET1.dictCheckIsOpenStatus.ContainsKey(arr(i).Trim) = False Then
                            wcBidOfferSET1.dictCheckIsOpenStatus.Add(arr(i).Trim, arr(i).Trim)
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Creates and configures the grid control. SetGetTradingHours runs right after the instance is
    ''' created because it writes into it. The control is then docked, added to the window and
    ''' stored in RefControl, which Active later uses to focus it. Errors at any step are logged,
    ''' and the remaining steps are skipped.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                .wcBidOfferSET1 = New TorneRel.Windows.Forms.ThreeBestBidOffer.wcThreeBBO
                .wcBidOfferSET1.Name = "wcBidOffer1"
                .wcBidOfferSET1.KeyAuth = MainConfig.UserID

                SetGetTradingHours()

                ' Copies the web-service connection settings (proxy, HTTP version, keep-alive,
                ' SOAP version, timeout, URL) from MainConfig onto the control.
                .wcBidOfferSET1.SetIProxy = MainConfig.Myproxy
                .wcBidOfferSET1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcBidOfferSET1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcBidOfferSET1.SetMySoapVersion = MainConfig.SoapVersion
                .wcBidOfferSET1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcBidOfferSET1.URL = MainConfig.WebService
                ' Hands the global DR, SET and TFEX symbol lists from mdlMain to the control.
                .wcBidOfferSET1.oListOfSymbolDR = mdlMain.arrListOfSymbolDR
                .wcBidOfferSET1.SymbolListSet = mdlMain.arrSymbolListSet
                .wcBidOfferSET1.SymbolListTfex = mdlMain.arrSymbolListTfex
                .wcBidOfferSET1.oListOfSymbolDRx = arrListOfSymbolDRx


                ' The window's context menu is attached to the control before the control is added
                ' and before the base AddContextMenu runs.
                .wcBidOfferSET1.ContextMenuStrip = ContextMenuStrip1
                .wcBidOfferSET1.Dock = DockStyle.Fill
                .AddControl(.wcBidOfferSET1)
                RefControl = .wcBidOfferSET1
                MyBase.AddContextMenu()
                .wcBidOfferSET1.TimeServer = MainConfig.DateTimeServer

                UseQueue(1, False)

                ' MarketStatusSET and FlagDesc receive whatever the global dictionaries hold at
                ' this moment. If they are still Nothing, the control gets Nothing, because
                ' UpdateMarketStatusSET later replaces only the mdlMain fields.
                wcBidOfferSET1.SupportOrderBookState = GetFlagSupportOrderBookState()

                wcBidOfferSET1.MarketStatusSET = dictMarketStatusSET
                wcBidOfferSET1.FlagDesc = dictFlagSET
                wcBidOfferSET1.DisplayOrderBookState = GetFlagDisplayColumnOrderBookState()

                AddSetColorControls()
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Makes the grid's combo box the only entry of ControlComboBoxs, replacing any earlier list.
    ''' When Authorize is False the list is left untouched.
    ''' </summary>
    Private Sub AddSetColorControls()  '' Set Actual ControlComboBoxs
        Try
            If Authorize = False Then
                Return
            End If

            ControlComboBoxs = New List(Of ComboBox)

            ControlComboBoxs.Add(wcBidOfferSET1.ComboBox)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the symbol combo box and the flag lists. Items are cleared and refilled, the
    ''' auto-complete source is chosen from the permitted markets, and the flag-code lists are built
    ''' on first use or otherwise sent to the grid again.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcBidOfferSET1 Is Nothing Then
                Return
            End If
            wcBidOfferSET1.ComboBox.Items.Clear()
            ' When both markets are permitted, the combined source is used. When neither is
            ' permitted, the auto-complete source keeps its old value, although Items has already
            ' been emptied.
            If dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) AndAlso dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then
                wcBidOfferSET1.ComboBox.AutoCompleteCustomSource = mdlMain.AutoCPCustomSourceSetAndTFEX
            ElseIf dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) Then
                wcBidOfferSET1.ComboBox.AutoCompleteCustomSource = mdlMain.AutoCPCustomSourceSet
            ElseIf dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then
                wcBidOfferSET1.ComboBox.AutoCompleteCustomSource = mdlMain.AutoCPCustomSourceTFEX
            End If
            If dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) Then '' SET & mai
                ' Only an ExcludeDW value of exactly 'N' keeps the full SET/MAI list. Any other
                ' value, including an empty one, uses the list that excludes DW symbols.
                If mdlMain.MainGeneral.ExcludeDW = "N" Then
                    wcBidOfferSET1.ComboBox.Items.AddRange(mdlMain.arrSymbolListSet.ToArray)
                Else
                    wcBidOfferSET1.ComboBox.Items.AddRange(mdlMain.arrSymbolListSetMaiExcludeDW.ToArray)
                End If
            End If

            ' TFEX futures and then TFEX options are appended after any SET symbols, in that
            ' order.
            If dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then '' Tfex
                wcBidOfferSET1.ComboBox.Items.AddRange(arrListTfexFutureSymbol.ToArray)

                wcBidOfferSET1.ComboBox.Items.AddRange(arrListTfexOptionSymbol.ToArray)
            End If

            ' GetRightBenefit both fills the list and assigns it to the grid. Later calls skip the
            ' fill and only assign the filled list again.
            If arrRightBenefit.Count = 0 Then
                GetRightBenefit()
            Else
                wcBidOfferSET1.arrRightBenefit = arrRightBenefit
            End If

            If arrSign.Count = 0 Then
                GetHistories()
            Else
                wcBidOfferSET1.arrSign = arrSign
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Kept out of XML serialization. The setter stores the controller in the base class and, only
    ''' when Authorize is True, immediately loads the template, so the control must already exist by
    ''' then.
    ''' </summary>
    <XmlIgnore> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If Authorize = True Then
                LoadTemplate()
            End If
        End Set
    End Property
#Region "Load and Save"
    ''' <summary>
    ''' Reapplies the controller's saved display settings to the grid. Colors go through
    ''' ColorTranslator.FromHtml, so the stored strings must be HTML color text such as '#FF0000' or
    ''' a named color. A bad value throws, is logged, and skips every later step, including the link
    ''' menu images.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If wcBidOfferSET1 Is Nothing Then
                Return
            End If
            ' The global volume and flash options are applied before the per-window colors and
            ' fonts.
            UpdateDisplayVolume()
            UpdateFlash()

            wcBidOfferSET1.FlashColor = System.Drawing.ColorTranslator.FromHtml(Controller.FlashColor)

            wcBidOfferSET1.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcBidOfferSET1.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)

            wcBidOfferSET1.FontSize = Controller.FontSize
            wcBidOfferSET1.FontName = Controller.FontName

            ' The bid/offer volume colors come from base-class fields, not from the controller.
            wcBidOfferSET1.BidOffVolUpColor = BidOffVolUpColor
            wcBidOfferSET1.BidOffVolDownColor = BidOffVolDownColor

            ' These four link flags drive both the menu images below and the choice of link number
            ' when a symbol is double-clicked.
            Me.FormLink = Controller.Link1
            Me.FormLink2 = Controller.Link2
            Me.FormLink3 = Controller.Link3
            Me.FormLink4 = Controller.Link4

            ' Each link menu item is matched by its resource text. An enabled link shows image 3
            ' of ImageList1 and a disabled one shows no image. Items with any other text are left
            ' unchanged.
            For Each tts As ToolStripItem In Me.LinkToolStripMenuItem.DropDownItems
                Select Case tts.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink = True Then
                            tts.Image = Me.ImageList1.Images(3)
                        Else
                            tts.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 = True Then
                            tts.Image = Me.ImageList1.Images(3)
                        Else
                            tts.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 = True Then
                            tts.Image = Me.ImageList1.Images(3)
                        Else
                            tts.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 = True Then
                            tts.Image = Me.ImageList1.Images(3)
                        Else
                            tts.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Restores what the window shows. A saved symbol is kept only if it belongs to a market the
    ''' user is permitted to see. Otherwise the controller's InitialValue is tried, and if both are
    ''' empty, the saved market type sets up an empty grid. ETF, PO highlight, PO volume and IPO
    ''' data are set before LoadControl runs last.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim strSymbol As String
            strSymbol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)

            ' The ETF dictionary is filled before the symbol checks, so it is ready when
            ' LoadControl runs.
            InitialETFFunds()

            'check stock name in SET, MAI
            If arrSymbolListSet.Contains(strSymbol) Then
                ' A SET/MAI symbol is blanked without ThreeBestBidOffer permission, and a TFEX
                ' futures or option symbol is blanked without ThreeBestBidOfferTFEX permission.
                If Not dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) Then
                    strSymbol = ""
                End If
            ElseIf arrListTfexFutureSymbol.Contains(strSymbol) OrElse arrListTfexOptionSymbol.Contains(strSymbol) Then
                If Not dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then
                    strSymbol = ""
                End If
            Else
                ' A symbol found in none of the lists is always dropped, including Nothing or a
                ' saved 'XYZ' that is no longer listed. The code then falls through to
                ' InitialValue.
                strSymbol = ""
            End If

            ' InitialValue is used as it is, without the list and permission checks applied to the
            ' saved symbol.
            If strSymbol = "" AndAlso Controller.InitialValue <> "" Then
                strSymbol = Controller.InitialValue
            End If

            If strSymbol <> "" Then

                ' On the symbol path, the saved type and parameters are not written here. The
                ' ItemChange handler is what stores symbol and type.
                wcBidOfferSET1.SymbolList = strSymbol
            Else
                Dim strType As String
                ' With no symbol, the saved type string goes through CInt; for example, '1'
                ' becomes type value 1. A non-numeric string throws and is logged, so the
                ' remaining steps, including LoadControl, do not run.
                strType = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFER_TYPE, Nothing)

                If strType <> "" Then
                    wcBidOfferSET1.BidOfferType = CInt(strType)
                Else
                    wcBidOfferSET1.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer.enumBidOfferType.SET
                End If
                ' The type and an empty symbol are written back so the next load reads a
                ' consistent pair. AssignParameter('') then takes the row count and buy/sell
                ' display from the permission for that type.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFER_TYPE, CInt(wcBidOfferSET1.BidOfferType))
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, "")
                Me.AssignParameter("")
            End If

            SetTimeHilightPoBg()

            InitialDisplayPOVolume()

            '===== Load Ipo Symbol 
            wcBidOfferSET1.dictIPO = mdlMain.dictIPO

            ' Runs after symbol, type, PO settings and the IPO dictionary are all in place on the
            ' control.
            wcBidOfferSET1.LoadControl()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Filters streamed messages before the base class handles them. CheckMsg rejects unwanted
    ''' types first. Six quote types must then name the shown symbol exactly. After that, depending
    ''' on the grid's market type, LE, PO, 3S and 3H messages must relate to the loaded o3BBO, and
    ''' every other type passes through.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If CheckMsg(MsgType) = False Then
                Return
            End If
            ' The symbol comparison is case-sensitive and exact. For example, a TP message for
            ' 'AAA' is dropped while the grid shows 'BBB'.
            If MsgType = "TPB" OrElse MsgType = "TPS" OrElse MsgType = "3P" OrElse MsgType = "SS" OrElse MsgType = "5P" OrElse MsgType = "TP" Then
                If Symbol <> wcBidOfferSET1.SymbolList Then
                    Return
                End If
            End If

            With wcBidOfferSET1
                Select Case .BidOfferType
                    Case TorneRel.Windows.Forms.ThreeBestBidOffer.enumBidOfferType.SET
                        Select Case MsgType
                            Case "LE"
                                ' In VB, AndAlso binds tighter than OrElse, so this condition has
                                ' three alternatives: the symbol itself, the underlying symbol of
                                ' a warrant, or the symbol with '-F' appended. With o3BBO.Symbol
                                ' 'AAA', an LE for 'AAA-F' passes. If o3BBO is Nothing, all three
                                ' fail and the message is dropped.
                                If Not .o3BBO Is Nothing AndAlso .o3BBO.Symbol = Symbol OrElse _
                                     (Not .o3BBO Is Nothing AndAlso .o3BBO.IsWarrant AndAlso .o3BBO.UnderLyingSymbol = Symbol) OrElse _
                                     (Not .o3BBO Is Nothing AndAlso .o3BBO.Symbol & "-F" = Symbol) Then

                                Else
                                    Return
                                End If
                            Case "PO"
                                ' A SET PO message passes only for the exact loaded symbol.
                                If Not .o3BBO Is Nothing AndAlso .o3BBO.Symbol = Symbol Then
                                Else
                                    Return
                                End If
                        End Select
                    Case TorneRel.Windows.Forms.ThreeBestBidOffer.enumBidOfferType.TFEX
                        Select Case MsgType
                            ' For TFEX, 3S and 3H messages must match the series symbol, while LE
                            ' is matched against the displayed underlying id instead.
                            Case "3S"
                                If Not .o3BBO Is Nothing AndAlso .o3BBO.Symbol = Symbol Then

                                Else
                                    Return
                                End If
                            Case "LE"
                                If Not .o3BBO Is Nothing AndAlso .o3BBO.DisplayUnderLyingID = Symbol Then

                                Else
                                    Return
                                End If
                            Case "3H"
                                If Not .o3BBO Is Nothing AndAlso .o3BBO.Symbol = Symbol Then

                                Else
                                    Return
                                End If
                        End Select
                End Select
            End With
            ' Only messages that pass every filter reach the base implementation.
            MyBase.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Picks a permission record and applies its parameters to the grid. A non-empty symbol chooses
    ''' the record by SET or TFEX list membership, and an empty one chooses it by the grid's market
    ''' type. Parameter names are upper-cased and compared with the upper-cased ParameterString
    ''' names, so their case in the permission data does not matter.
    ''' </summary>
    Private Sub AssignParameter(Optional ByVal Symbol As String = "")
        Try
            Dim objFeaturePermission As clsPermission
            Dim i As Integer
            Dim ParamName As String
            Dim SetNoPara As Boolean
            objFeaturePermission = Nothing
            ' A non-empty symbol in neither list, or a market without permission, leaves
            ' objFeaturePermission Nothing, and only the row-count default below is applied.
            If Symbol <> "" Then
                If arrSymbolListSet.Contains(Symbol) Then
                    If dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) Then objFeaturePermission = dictPermission(FeatureType.ThreeBestBidOffer)
                ElseIf arrSymbolListTfex.Contains(Symbol) Then
                    If dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then objFeaturePermission = dictPermission(FeatureType.ThreeBestBidOfferTFEX)
                End If
            Else
                If wcBidOfferSET1.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer.enumBidOfferType.SET Then
                    If dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) Then objFeaturePermission = dictPermission(FeatureType.ThreeBestBidOffer)
                ElseIf wcBidOfferSET1.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer.enumBidOfferType.TFEX Then
                    If dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then objFeaturePermission = dictPermission(FeatureType.ThreeBestBidOfferTFEX)
                End If
            End If
            If objFeaturePermission Is Nothing = False Then
                ' DisplayBuySell is reset to False before the loop. Only an exact 'Y' turns it on;
                ' 'N' or any other value leaves it False.
                wcBidOfferSET1.DisplayBuySell = False

                For i = 0 To objFeaturePermission.ParamList.Count - 1
                    ParamName = objFeaturePermission.ParamList(i).Name.ToUpper

                    Select Case ParamName
                        Case ParameterString.BBO_NUM.ToString.ToUpper
                            ' BBO_NUM is applied only when IsNumeric accepts it, and CInt then
                            ' converts it. A non-numeric value counts as not given.
                            If IsNumeric(objFeaturePermission.ParamList(i).Value) Then
                                wcBidOfferSET1.Parameter = CInt(objFeaturePermission.ParamList(i).Value)
                                SetNoPara = True
                            End If
                        Case ParameterString.DISPLAY_BUYSELL.ToString.ToUpper
                            If objFeaturePermission.ParamList(i).Value = "Y" Then
                                wcBidOfferSET1.DisplayBuySell = True
                            ElseIf objFeaturePermission.ParamList(i).Value = "N" Then
                                wcBidOfferSET1.DisplayBuySell = False
                            End If

                    End Select
                Next
            End If

            ' When no numeric BBO_NUM was applied, including when there is no permission record,
            ' the row count falls back to 5.
            If SetNoPara = False Then
                wcBidOfferSET1.Parameter = 5
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub
    ''' <summary>
    ''' Both the price flash and the bid/offer volume flash follow the single MainGeneral.Flash
    ''' option.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If wcBidOfferSET1 Is Nothing Then
            Exit Sub
        End If
        wcBidOfferSET1.Flash = ConvertFlagOption(MainGeneral.Flash)
        wcBidOfferSET1.FlashBidOffVol = ConvertFlagOption(MainGeneral.Flash)
    End Sub
    ''' <summary>
    ''' Called by the base class when the global volume option changes, and also from
    ''' RefreshProperties.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If wcBidOfferSET1 Is Nothing Then
            Exit Sub
        End If
        wcBidOfferSET1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
    End Sub
    ''' <summary>
    ''' Applies the global auto-complete option to the grid's symbol entry.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
        If wcBidOfferSET1 Is Nothing Then
            Exit Sub
        End If
        wcBidOfferSET1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
    End Sub
    ''' <summary>
    ''' Copies every palette entry from MainColor onto the grid. The early Return when the grid is
    ''' missing also skips MyBase.UpdateColor. An exception in a setter is logged, and the base call
    ''' after the Try still runs.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcBidOfferSET1 Is Nothing Then
                Return
            End If
            With wcBidOfferSET1
                .BgColor = MainColor.Bg
                .BuyColor = MainColor.Buy
                .CeilingColor = MainColor.Ceiling
                .DateTimeColor = MainColor.DateTime
                .DownColor = MainColor.Down
                .FlashColor = MainColor.Flash
                .FloorColor = MainColor.Floor
                .GridColor = MainColor.Grid
                .NoChgColor = MainColor.NoChg
                .NormalColor = MainColor.Normal
                .PoColor = MainColor.POpen
                .PremiumColor = MainColor.Premium
                .PrevColor = MainColor.Prev
                .SellColor = MainColor.Sell
                .UpColor = MainColor.Up
                .ValueColor = MainColor.Value
                .VolumeColor = MainColor.Volume
                .HeaderBgColor = MainColor.HeaderBg
                .SubHeaderColor = MainColor.SubHeaderBg
                .FontHeaderColor = MainColor.FontHeader
                .POBgColor = MainColor.HilightPO
                .BidOffVolUpColor = BidOffVolUpColor
                .BidOffVolDownColor = BidOffVolDownColor
            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        MyBase.UpdateColor()
    End Sub
    ''' <summary>
    ''' Opens stock-focus pages for the flags of a double-clicked symbol. '&lt;', '&gt;' and ',' are
    ''' turned into ';' before splitting; for example, '&lt;NP&gt;,XD' becomes ';NP;;XD', giving '',
    ''' 'NP', '', 'XD', and the empty fields are skipped. The first flag found in arrSign opens the
    ''' history page, and the first found in arrRightBenefit opens the right-benefit page. One click
    ''' can therefore open both pages, but never two of the same kind.
    ''' </summary>
    Private Sub OpenStockFocus(ByVal Symbol As String, ByVal Flag As String, ByVal CommID As String)
        Try
            Dim arrFlag() As String
            Dim x As Integer

            Flag = Trim(Flag.Replace("<", ";"))
            Flag = Trim(Flag.Replace(">", ";"))
            Flag = Trim(Flag.Replace(",", ";"))

            arrFlag = Split(Flag, ";")

            For x = 0 To arrFlag.Length - 1
                If arrFlag(x) <> "" Then
                    If arrSign.Contains(arrFlag(x)) Then
                        Dim Url As String = ""
                        ' The page address is built by plain string concatenation of MainWeb,
                        ' UserID and CommID.
                        Url = MainConfig.MainWeb & "stockfocus/history.aspx?userid=" & MainConfig.UserID & "&com_id=" & CommID
                        DetectOpenLinkUrl(Url)
                        Exit For
                    End If
                End If
            Next

            For x = 0 To arrFlag.Length - 1
                If arrFlag(x) <> "" Then
                    If arrRightBenefit.Contains(arrFlag(x)) Then
                        Dim Url As String = ""
                        Url = MainConfig.MainWeb & "stockfocus/right_benefit.aspx?userid=" & MainConfig.UserID & "&com_id=" & CommID
                        DetectOpenLinkUrl(Url)
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcBidOfferSET1_Activated() Handles wcBidOfferSET1.Activated
        Me.Active()
    End Sub
    ''' <summary>
    ''' Routes double-clicks by grid cell. Row 2 column 2 opens a graph, row 2 column 3 sends the
    ''' symbol to a linked window, row 4 column 3 opens stock-focus pages, and row 10 column 8 opens
    ''' a summary form. An empty symbol or any other cell does nothing.
    ''' </summary>
    Private Sub wcBidOfferSET1_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Flag As String, ByVal CommID As String) Handles wcBidOfferSET1.DoubleClickColumn
        If Symbol <> "" AndAlso Col = 2 AndAlso Row = 2 Then
            mdiPortal.OpenGraph(Symbol)
        ElseIf Symbol <> "" AndAlso Col = 3 AndAlso Row = 2 Then '' Open 3BBO
            ' The first enabled link wins, in the order 1 to 4. If none is enabled,
            ' LinkModuleNumber is -1, which means no link.
            If Me.FormLink Then
                LinkModuleNumber = 1
            ElseIf Me.FormLink2 Then
                LinkModuleNumber = 2
            ElseIf Me.FormLink3 Then
                LinkModuleNumber = 3
            ElseIf Me.FormLink4 Then
                LinkModuleNumber = 4
            Else
                LinkModuleNumber = -1
            End If
            ' The worker gets 'SET;AAA' or 'TFEX;AAA', with the symbol trimmed. For any other
            ' market type the prefix stays empty, giving ';AAA'.
            If LinkModuleNumber <> -1 Then
                Dim strSymbolType As String = ""
                If wcBidOfferSET1.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer.enumBidOfferType.SET Then
                    strSymbolType = "SET"
                ElseIf wcBidOfferSET1.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer.enumBidOfferType.TFEX Then
                    strSymbolType = "TFEX"
                End If
                ' A click that arrives while the worker is busy is dropped, not queued.
                If mdiPortal.bgWorkerSendSymbolLink.IsBusy <> True Then
                    mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync(strSymbolType & ";" & Symbol.Trim)
                End If
            End If
        ElseIf Symbol <> "" AndAlso Row = 4 AndAlso Col = 3 Then
            OpenStockFocus(Symbol, Flag, CommID)
        ElseIf Symbol <> "" AndAlso Row = 10 AndAlso Col = 8 Then
            ' For SET, PutThroughSummary opens when permitted; otherwise TradeReportSummary opens
            ' with 'B' as its initial value. For TFEX, BlockTradeSummary opens without any
            ' permission check here.
            If wcBidOfferSET1.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer.enumBidOfferType.SET Then
                If dictPermission.ContainsKey(FeatureType.PutThroughSummary) Then
                    CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.PutThroughSummary, 0, 0, 60, 90, False, "", False)
                Else
                    CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.TradeReportSummary, 0, 0, 40, 90, False, "B", False)
                End If
            ElseIf wcBidOfferSET1.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer.enumBidOfferType.TFEX Then
                CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.BlockTradeSummary, 0, 0, 60, 90, False, "", False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resets the PO volume display first, so a removed SupportPOVolume permission turns it off on
    ''' the next load.
    ''' </summary>
    Private Sub InitialDisplayPOVolume()
        Try
            wcBidOfferSET1.DisplayPOVol = False
            If dictPermission.ContainsKey(FeatureType.SupportPOVolume) Then
                wcBidOfferSET1.DisplayPOVol = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Passes the decoded highlight time from the base GetTimeHilightPOBg to the grid. An empty
    ''' value leaves the grid's setting unchanged.
    ''' </summary>
    Private Sub SetTimeHilightPoBg()
        Try
            If wcBidOfferSET1 Is Nothing Then
                Exit Sub
            End If
            Dim strTime As String = GetTimeHilightPOBg()
            If strTime <> "" Then
                wcBidOfferSET1.SetTimeDisplayPOBgSET(Decode(strTime))
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Forwards a drag from the grid to the main application window, together with the symbol's
    ''' color.
    ''' </summary>
    Private Sub wcBidOfferSET1_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcBidOfferSET1.Drag
        frmMainAppRef.Drag(Symbol, Color)
    End Sub
    ''' <summary>
    ''' The grid raises this to refresh the server time and the SET market status. It is ignored
    ''' when Authorize is False.
    ''' </summary>
    Private Sub wcBidOfferSET1_GetDateTimeServer() Handles wcBidOfferSET1.GetDateTimeServer
        If Authorize = True Then
            wcBidOfferSET1.TimeServer = MainConfig.DateTimeServer
            wcBidOfferSET1.CurMarketStatus = mdlMain.m_SET.CurMarketStatus
        End If
    End Sub
    ''' <summary>
    ''' Lets the grid ask for the row count and buy/sell parameters again for a new symbol.
    ''' </summary>
    Private Sub wcBidOfferSET1_GetParameter(ByVal Symbol As String) Handles wcBidOfferSET1.GetParameter
        AssignParameter(Symbol)
    End Sub
    ''' <summary>
    ''' Looks the TFEX symbol up in dicTFEXALL and sets the underlying and instrument type. An
    ''' unknown symbol, an empty symbol or a missing dictionary leaves the grid's previous values.
    ''' </summary>
    Private Sub wcBidOfferSET1_GetUnderLying(ByVal Symbol As String) Handles wcBidOfferSET1.GetUnderLying
        If Symbol <> "" Then
            If dicTFEXALL Is Nothing = False AndAlso dicTFEXALL.ContainsKey(Symbol) Then
                wcBidOfferSET1.UnderlyingId = dicTFEXALL(Symbol).UnderLying
                wcBidOfferSET1.InstrumentTypeId = dicTFEXALL(Symbol).InStrumentTypeID
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves the symbol and type so LoadTemplate can restore them. The type is read from the grid,
    ''' not from the BidOfferType argument.
    ''' </summary>
    Private Sub wcBidOfferSET1_ItemChange(ByVal Symbol As String, ByVal BidOfferType As TorneRel.Windows.Forms.ThreeBestBidOffer.enumBidOfferType) Handles wcBidOfferSET1.ItemChange
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFER_TYPE, CInt(wcBidOfferSET1.BidOfferType))
    End Sub
    ''' <summary>
    ''' The base LoadComplete gets the symbol as raised. Only the feature decision uses the trimmed,
    ''' upper-cased form. A SET load also copies the grid's market status back to the global m_SET,
    ''' and any TypeSymbol other than 'SET' marks the window as the TFEX feature. An empty symbol
    ''' changes neither.
    ''' </summary>
    Private Sub wcBidOfferSET1_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBidOfferSET1.LoadComplete
        LoadComplete(Symbol, TypeSymbol)
        Symbol = Symbol.Trim.ToUpper
        If Symbol <> "" Then
            If TypeSymbol.Trim = "SET" Then
                mdlMain.m_SET.CurMarketStatus = wcBidOfferSET1.CurMarketStatus
                Controller.FeatureTypeId = FeatureType.ThreeBestBidOffer
            Else
                Controller.FeatureTypeId = FeatureType.ThreeBestBidOfferTFEX
            End If
        End If
    End Sub
    ''' <summary>
    ''' Passes the tooltip state to the portal when the mouse leaves a grid column.
    ''' </summary>
    Private Sub wcBidOfferSET1_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcBidOfferSET1.MouseLeaveColumn
        Try
            If wcBidOfferSET1 Is Nothing = False Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Passes the grid's picture box and the column name to the portal's tooltip handling.
    ''' </summary>
    Private Sub wcBidOfferSET1_MouseOverColumn(ByVal strColumn As String) Handles wcBidOfferSET1.MouseOverColumn
        Try
            If wcBidOfferSET1 Is Nothing = False Then
                mdiPortal.MouseOverColumn(wcBidOfferSET1.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Opens or reuses a bid/offer volume window. The template's UniqID_BidVol names a window to
    ''' reuse; when it is empty, or no window in the template has that FormID, a new one is created.
    ''' A symbol in dicSET uses the SET feature when it is permitted. Otherwise the TFEX feature is
    ''' tried, so a SET symbol without SET permission can still open the TFEX window.
    ''' </summary>
    Private Sub wcBidOfferSET1_OpenBidOffPVol(ByVal Symbol As String) Handles wcBidOfferSET1.OpenBidOffPVol
        Try
            If Symbol <> "" Then
                Dim biovol As String = TemplateList.GetTemplateByName(Controller.ParentTemplate).UniqID_BidVol
                If dicSET.ContainsKey(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then
                    If biovol = "" Then
                        CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                    Else
                        ' A matching window gets the symbol and is activated, and Exit Sub skips
                        ' creation. A failed cast or lookup is swallowed, and the code goes on to
                        ' create a new window.
                        Try
                            For Each cont As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If cont.FormID = biovol Then
                                    CType(cont.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType(cont.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                        ' Reached when no window in the template has the stored FormID.
                        CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If
                ElseIf dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                    If biovol = "" Then
                        CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                    Else
                        Try
                            For Each cont As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If cont.FormID = biovol Then
                                    CType(cont.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType(cont.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                        CreateClientForm(mdlMain.TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol & ":", False)
                    End If

                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Enables the net profit, dividend and fundamental menu items only for symbols in dicSET,
    ''' compared trimmed and upper-cased, before the base handler runs.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcBidOfferSET1.OpenWith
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
    ''' Forwards a clicked price and its type to the trade entry through mdiPortal. An empty symbol
    ''' sends nothing.
    ''' </summary>
    Private Sub wcBidOfferSET1_SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal Type As String) Handles wcBidOfferSET1.SendBidOff
        Try
            If Symbol <> "" Then
                mdiPortal.SetValueToKETrade(Symbol, Value, Type)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub wcBidOfferSET1_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcBidOfferSET1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub
    Private Sub wcBidOfferSET1_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBidOfferSET1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub
    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub
    ''' <summary>
    ''' Both loaders call their completion handlers directly with no argument, and each handler then
    ''' uses its own fixed code list.
    ''' </summary>
    Private Sub GetHistories()
        SignHistoryReturnComplete()
    End Sub

    Private Sub GetRightBenefit()
        RightBenefitReturnComplete()
    End Sub

    ''' <summary>
    ''' Builds arrSign from a fixed semicolon list of flag codes. Each entry is trimmed and stripped
    ''' of '&lt;' and '&gt;' before being appended, matching how OpenStockFocus splits flags on
    ''' those characters. It appends without clearing, which is why BackGroundProcess calls it only
    ''' while arrSign is empty.
    ''' </summary>
    Private Sub SignHistoryReturnComplete(Optional ByVal strRet As String = "")
        strRet = "NP;SP;DS;H;CM;NC;ST;P;C;CB;CS;CF;CC;NM1;NM2;NM;Z;T;N;FH"
        Try
            If InStr(strRet.Trim.ToLower, "exception", CompareMethod.Text) > 0 Then
            Else
                Dim arrRet() As String = Nothing
                Dim strSmall As String = ""
                Dim x As Integer
                arrRet = Split(strRet, ";")

                strSmall = ""
                For x = 0 To arrRet.Length - 1
                    strSmall = Trim(arrRet(x))
                    strSmall = Trim(strSmall.Replace("<", ""))
                    strSmall = Trim(strSmall.Replace(">", ""))

                    arrSign.Add(strSmall)
                    ' The grid is given the list reference after each append, so it holds the full
                    ' list once the loop ends.
                    wcBidOfferSET1.arrSign = arrSign
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds arrRightBenefit the same way from its own fixed code list. It also appends without
    ''' clearing and relies on BackGroundProcess calling it only while the list is empty.
    ''' </summary>
    Private Sub RightBenefitReturnComplete(Optional ByVal strRet As String = "")
        strRet = "XD;XR;XW;XS;XT;XI;XP;XA;XE;XM;XN;XB"
        Dim arrRet() As String = Nothing
        Try
            If InStr(strRet.Trim.ToLower, "exception", CompareMethod.Text) > 0 Then
            Else
                Dim strSmall As String = ""
                Dim x As Integer
                arrRet = Split(strRet, ";")

                strSmall = ""
                For x = 0 To arrRet.Length - 1
                    strSmall = Trim(arrRet(x))
                    strSmall = Trim(strSmall.Replace("<", ""))
                    strSmall = Trim(strSmall.Replace(">", ""))

                    arrRightBenefit.Add(strSmall)
                    wcBidOfferSET1.arrRightBenefit = arrRightBenefit
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Names whose upper-cased text AssignParameter compares against permission parameter names.
    ''' </summary>
    Public Enum ParameterString
        BBO_NUM
        DISPLAY_BUYSELL
    End Enum
    ''' <summary>
    ''' When the window first appears with no symbol, sets the caption to the empty-window title for
    ''' its market and reports a load with an empty symbol. Any type other than SET is treated as
    ''' TFEX.
    ''' </summary>
    Private Sub BidOfferSET_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Me.wcBidOfferSET1 Is Nothing = False Then
            If Me.wcBidOfferSET1.SymbolList = "" Then
                Dim strType As String = ""
                If Me.wcBidOfferSET1.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer.enumBidOfferType.SET Then
                    strType = "SET"
                    Me.Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_NORMAL
                Else
                    strType = "TFEX"
                    Me.Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_TFEX
                End If
                Me.LoadComplete("", strType)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Activates the window. Unless Locked, it brings the window forward and focuses the grid. It
    ''' then recolors the frame if needed, makes this controller current in the active template, and
    ''' rebuilds the title and hot keys. Exceptions from the bring-forward and template steps are
    ''' swallowed, so activation continues past them.
    ''' </summary>
    Public Overrides Sub Active()
        Try
            MyBase.Active()
            Dim strStatusMsg As String = ""
            Try
                If Locked = False Then
                    Me.BringToFront()
                    If RefControl IsNot Nothing Then
                        Me.ActiveControl = CType(RefControl, System.Windows.Forms.UserControl)
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                If TemplateList.ActiveTemplate.booCreateTemplateSuccess Then
                    MainActiveStatus = True
                End If
            Catch ex As Exception

            End Try
            ' Recolors when the color differs, and also when the active and inactive colors are
            ' equal, because in that case the first test alone would never fire after Deactive.
            If Me.FormColor <> MainColor.ActiveFormColor OrElse MainColor.ActiveFormColor = MainColor.DeActiveFormColor Then
                Me.FormColor = MainColor.ActiveFormColor
                Me.FontColor = MainColor.TitleFontColor
                If RefControl IsNot Nothing Then
                    RefControl.focus()
                End If
                Me.Invalidate()
            End If
            If TemplateList.ActiveTemplate Is Nothing = False Then
                ' If this controller is already current, the method exits here, so repeated
                ' activation skips the border, title and hot-key steps.
                If TemplateList.ActiveTemplate.CurrentForm Is Controller = False Then
                    mdlMain.TemplateList.ActiveTemplate.SetCurrentForm(Controller)
                Else
                    Exit Sub
                End If
            End If
            Me.BorderColor = MainColor.BorderFormColor
            ' Case-sensitive substring test. A title still showing 'Loading' or 'Wait' is left
            ' alone.
            If InStr(Me.Text, "Loading") > 0 OrElse InStr(Me.Text, "Wait") > 0 Then
                Exit Sub
            End If
            ' The feature type sets the title format. Market-data features get caption, name,
            ' status and the space-bar hint. Browser-type features take the web title. Any other
            ' feature, when authorized, gets caption, name and strStatusTfex.
            Select Case Me.FeatureTypeID
                Case FeatureType.ThreeBestBidOffer, FeatureType.BidOffer10Spread, _
                    FeatureType.ThreeBestBidOfferTFEX, FeatureType.PriceNormal, FeatureType.PriceTFEX, _
                    FeatureType.Warrant, FeatureType.StockInfoAnalysis, _
                     FeatureType.Fundamental, FeatureType.Graph,
                    FeatureType.PortfolioSET, FeatureType.PortfolioTFEX, FeatureType.BidOfferVolume, _
                    FeatureType.BidOfferVol10Spread, FeatureType.BidOfferVolumeTFEX, FeatureType.VolumeAnalysis, _
                    FeatureType.VolumeAnalysisTFEX, FeatureType.TradeLog, FeatureType.TradLogTFEX, FeatureType.Form246_2, FeatureType.ImpactStock, _
                    FeatureType.PriceANDFundamental, FeatureType.PriceHighLow, FeatureType.PriceMAI, _
                    FeatureType.PriceSector, FeatureType.PriceSET50, FeatureType.PriceSET100, FeatureType.PriceSETTHSI, FeatureType.PriceSETHD, FeatureType.PriceSETWB, FeatureType.PriceSETCLMV, _
                    FeatureType.Forecast, _
                    FeatureType.OptionQuoteTFEX, FeatureType.SectorIndex, FeatureType.NetProfileAnalysis, FeatureType.DividendAnalysis, FeatureType.ShortFinancialAnalysis, _
                    FeatureType.PriceSETAdvance
                    If dictPermission.ContainsKey(Me.FeatureTypeID) Then
                        strStatusMsg = Trim(wcBidOfferSET1.GetMarketSETStatusDesc & " " & strStatusTfex)
                        If strStatusMsg <> "" Then
                            strStatusMsg = " " & strStatusMsg
                        End If
                        Me.SetTextForm(" " & Trim(Controller.Caption) & " " & Trim(Controller.FullName) & strStatusMsg & " - (Press Space Bar For Enter Symbol)")
                    Else
                        Me.SetTextForm(" " & Trim(Controller.Caption))
                    End If
                    ' Hot keys are registered on the MDI parent for child windows and removed for
                    ' top-level ones.
                    If TopLevel = False Then
                        RegisterHotKey(mdiPortal.Handle)
                    Else
                        UnregisterHotKey(mdiPortal.Handle)
                    End If
                Case FeatureType.SmartBrowser, FeatureType.eFinTrade _
                , FeatureType.Bond, FeatureType.InterBankRates, FeatureType.LoanRates, FeatureType.DepositRates, FeatureType.RPRates
                    Try
                        mdiPortal.SelectTabControlBrowser(Controller)
                        ' An empty web title is shown as '_blank'.
                        If Controller.WebTitle = "" Then
                            Me.SetTextForm("_blank")
                        Else
                            Me.SetTextForm(Controller.WebTitle)
                        End If
                        Dim objReg As TorneRel.Windows.Forms.WebBrowserExtend.clsExtendedWebBrowser
                        objReg = CType(Me.RefControl, TorneRel.Windows.Forms.WebBrowserExtend.wcWebBrowserExtended).WebBrowser1
                        If objReg Is Nothing = False Then
                            If objReg.Document Is Nothing = False Then
                                objReg.Document.ActiveElement.Focus()
                            End If

                        End If
                    Catch ex As Exception

                    End Try
                Case Else
                    If Authorize = True Then
                        Me.SetTextForm(" " & Trim(Controller.Caption) & Trim(Controller.FullName) & " " & strStatusTfex)
                        If TopLevel = False Then
                            RegisterHotKey(mdiPortal.Handle)
                        Else
                            UnregisterHotKey(mdiPortal.Handle)
                        End If
                    End If
            End Select
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Does nothing once the frame already has the inactive color, so repeated calls are cheap. The
    ''' title is rebuilt without the space-bar hint, which is what lets the hint check in
    ''' OrderBookStateChanged recognise an inactive window.
    ''' </summary>
    Public Overrides Sub Deactive()
        If Me.FormColor <> MainColor.DeActiveFormColor Then

            Me.FormColor = MainColor.DeActiveFormColor
            Me.FontColor = MainColor.TitleFontColor
            Me.Invalidate()
            Dim strStatusMsg As String = ""
            Try
                If InStr(Me.Text, "Loading") > 0 OrElse InStr(Me.Text, "Wait") > 0 Then
                    Exit Sub
                End If

                ' This list has no BidOffer10Spread, BidOfferVol10Spread or PriceSETAdvance,
                ' unlike the list in Active, so those features keep the title Active gave them and
                ' PressHotKey is not called.
                Select Case Me.FeatureTypeID
                    Case FeatureType.ThreeBestBidOffer, FeatureType.ThreeBestBidOfferTFEX, FeatureType.PriceNormal, FeatureType.PriceTFEX,
                        FeatureType.Warrant, FeatureType.StockInfoAnalysis, FeatureType.Fundamental,
                        FeatureType.Graph, FeatureType.PortfolioSET, FeatureType.PortfolioTFEX, FeatureType.BidOfferVolume, _
                        FeatureType.BidOfferVolumeTFEX, FeatureType.VolumeAnalysis, FeatureType.VolumeAnalysisTFEX, _
                        FeatureType.TradeLog, FeatureType.TradLogTFEX, FeatureType.Form246_2, FeatureType.ImpactStock, _
                         FeatureType.PriceANDFundamental, FeatureType.PriceHighLow, FeatureType.PriceMAI, _
                        FeatureType.PriceSector, FeatureType.PriceSET50, FeatureType.PriceSET100, FeatureType.PriceSETTHSI, FeatureType.PriceSETHD, FeatureType.PriceSETWB, FeatureType.PriceSETCLMV, _
                        FeatureType.Forecast,
                        FeatureType.OptionQuoteTFEX, FeatureType.SectorIndex, FeatureType.NetProfileAnalysis, FeatureType.DividendAnalysis, FeatureType.ShortFinancialAnalysis
                        '=== Feature No permission, Template No Permission
                        If dictPermission.ContainsKey(Me.FeatureTypeID) Then
                            strStatusMsg = Trim(wcBidOfferSET1.GetMarketSETStatusDesc & " " & strStatusTfex)
                            If strStatusMsg <> "" Then
                                strStatusMsg = " " & strStatusMsg
                            End If
                            Me.SetTextForm(" " & Trim(Controller.Caption) & " " & Trim(Controller.FullName) & strStatusMsg)
                        Else
                            Me.SetTextForm(" " & Trim(Controller.Caption))
                        End If
                        ' Passes 300 to the base PressHotKey; only the listed features reach this
                        ' call.
                        Me.PressHotKey(300)
                End Select
            Catch ex As Exception
                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Stores the dictionaries the grid reports in the globals only while those are still Nothing.
    ''' The first report therefore wins, later reports never replace it, and a Nothing argument is
    ''' ignored.
    ''' </summary>
    Private Sub wcBidOfferSET1_UpdateMarketStatusSET(dictTempMarketStatus As Dictionary(Of String, String), dictTempFlagDesc As Dictionary(Of String, String)) Handles wcBidOfferSET1.UpdateMarketStatusSET
        Try
            If mdlMain.dictMarketStatusSET Is Nothing AndAlso dictTempMarketStatus IsNot Nothing Then
                mdlMain.dictMarketStatusSET = dictTempMarketStatus
            End If

            If mdlMain.dictFlagSET Is Nothing AndAlso dictTempFlagDesc IsNot Nothing Then
                mdlMain.dictFlagSET = dictTempFlagDesc
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


End Class
