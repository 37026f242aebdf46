' Hosts a bid/offer user control inside a portal window and connects it to the application's
' shared settings, symbol lists and permissions. NewControl creates and configures the control.
' Setting Controller then runs LoadTemplate, which chooses the starting symbol or market type and
' calls LoadControl. BackGroundProcess fills the symbol combo box and the two flag-code lists.
' Feed messages go through DataInText, which drops those that are not about the shown symbol
' before the base class takes them. Control events are passed on to portal-wide handlers that open
' other windows, send symbols to linked windows and rebuild the title text from the market status.
Imports TorneRel.Libraries.WebServiceTemplate.clsWebservice
Imports AccumulateNvdrRanking
Imports System.Xml
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports System.Timers
Imports System.Reflection
Imports TorneRel.Windows.Forms.WebBrowserExtend
Imports TorneRel.Windows.Forms.ThreeBestBidOffer10

Public Class frmBidOfferSet10

    ''' <summary>
    ''' Flag codes that open the history page in OpenStockFocus. The list is filled only while it is
    ''' empty, by SignHistoryReturnComplete, so later calls never add duplicates. The control is
    ''' given this same list object.
    ''' </summary>
    Private arrSign As New List(Of String)
    ''' <summary>
    ''' Flag codes that open the right-benefit page in OpenStockFocus. Like arrSign, it is filled
    ''' once by RightBenefitReturnComplete and shared with the control.
    ''' </summary>
    Private arrRightBenefit As New List(Of String)
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below bind to it. It stays Nothing until
    ''' NewControl runs, which is why several methods test it before use.
    ''' </summary>
    Friend WithEvents wcBidOfferSET10 As wcThreeBBO

    '''Function   :  wcBidOfferSET10_ClickOpenLinkUrl
    '''Summary    :  เปิดหน้าเวปตาม link url ที่ส่งมา
    '''Arguments  :  strUrl
    '''Returns    :  -
    '''Create date:  25/11/2013
    Private Sub wcBidOfferSET10_ClickOpenLinkUrl(ByVal strUrl As Object) Handles wcBidOfferSET10.ClickOpenLinkUrl
        Try
            ' Opens the URL in a new browser-type client window of the active template. A failure
            ' is logged and not rethrown.
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartBrowser, 5, 3, 85, 92, False, strUrl, False)
        Catch ex As Exception
            ' Most handlers here log the declaring type, method signature, message and line number
            ' this way instead of letting the exception escape.
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Status text for the futures side, set by the TextFormChange event. OrderBookStateChanged,
    ''' Active and Deactive append it after the SET status in the window title.
    ''' </summary>
    Public strStatusTfex As String = ""

    ''' <summary>
    ''' แสดง status การ TextFormChange ของ Tfex
    ''' </summary>
    Private Sub wcBidOfferSET10_TextFormChange(ByVal Symbol As String, ByVal TypeSymbol As String, ByVal Status As String) Handles wcBidOfferSET10.TextFormChange
        ' TextFormChange builds the text from the symbol, its type and the status the control
        ' reports.
        strStatusTfex = TextFormChange(Symbol, TypeSymbol, Status)
    End Sub

    ''' <summary>
    ''' Gathers every ETF-style symbol known to the application into the control's dictETFFunds,
    ''' keyed and valued by the symbol itself.
    ''' </summary>
    Private Sub InitialETFFunds()
        Try
            Dim arrText() As String
            Dim strTemp As String = ""
            ' The five sources are joined with ';'. An empty source therefore leaves an empty
            ' field, as in 'AAA;;BBB', and the loop below skips it.
            strTemp = m_SET.ETF.GetAllSymbol() & ";" & m_MAI.ETF.GetAllSymbol() & ";" & String.Join(";", arrListOfSymbol1R_InverseETFs) & ";" & String.Join(";", arrListOfSymbol2L_LeveragedETFs) & ";" & String.Join(";", arrListOfSymbol2R_LeveragedInverseETFs)
            If strTemp <> "" Then
                arrText = Split(strTemp, ";")
                For i As Integer = 0 To arrText.Length - 1
                    If arrText(i) <> "" Then
                        ' Skipping keys that already exist means the same symbol can appear in
                        ' several sources, and repeated calls from LoadTemplate add nothing twice.
                        If wcBidOfferSET10.dictETFFunds.ContainsKey(arrText(i)) = False Then
                            wcBidOfferSET10.dictETFFunds.Add(arrText(i), arrText(i))
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Function   :  SetGetTradingHours
    ''' Summary    :   Set And Get Trading Hours
    ''' Arguments  :  
    ''' Returns    :  -
    ''' Writer     :  System
    ''' Create date:  27/04/2019
    ''' </summary>
    Private Sub SetGetTradingHours()
        ' Pushes permission-driven display settings into the control. Each value is read, used
        ' only when it is not empty, decoded and then handed over, so a missing setting leaves the
        ' control's own default.
        Try
            Dim Text As String = ""
            ' Both the ATO/ATC wording and the PO/PC wording depend on the ATO_ATC_TIME permission
            ' being present.
            If dictPermission.ContainsKey(FeatureType.ATO_ATC_TIME) Then
                Text = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_ATO_ATC")
                If Text <> "" Then
                    Text = Decode(Text)
                    wcBidOfferSET10.InitialDisplayATOATC(Text)
                End If
                ' Get text_display_po_pc
                Text = ""
                Text = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_PO_PC")
                If Text <> "" Then
                    Text = Decode(Text)
                    wcBidOfferSET10.InitialWordingPOPC(Text)
                End If
            End If
            ' Copies the current market status from m_SET so the control starts in step with the
            ' rest of the application.
            wcBidOfferSET10.CurMarketStatus = m_SET.CurMarketStatus
            'Default MP
            Text = "P1;MP;1|P2;MP;1|PN;MP;1|PT;MP;1"
            Text = GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_MP")
            If Text <> "" Then
                wcBidOfferSET10.InitialDisplayMP(Decode(Text))
            End If
            Text = "TXIF:TXI:P1,O1,I,P2,O2,PT;PO|IN,PN,ON,K,Z;PC"
            ' The inner Try keeps a failure while reading the futures PO/PC wording from skipping
            ' the open-status setup that follows.
            Try
                Text = GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_PO_PC")
                If Text <> "" Then
                    wcBidOfferSET10.InitialWordingPOPCTfex(Decode(Text))
                End If
            Catch ex As Exception

            End Try


            ' Sets the default open-status codes PNE and P2. They stay in place unless the
            ' permission supplies a non-empty replacement list.
            wcBidOfferSET10.dictCheckIsOpenStatus.Clear()
            wcBidOfferSET10.dictCheckIsOpenStatus.Add("PNE", "PNE")
            wcBidOfferSET10.dictCheckIsOpenStatus.Add("P2", "P2")
            If dictPermission.ContainsKey(FeatureType.ATO_ATC_TIME) Then
                Text = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_CHECK_IS_OPEN_STATUS")
                If Text <> "" Then
                    ' The defaults are cleared only after a non-empty list is known. Each
                    ' ';'-separated entry is trimmed, and empty or repeated entries are skipped.
                    ' For example, 'A; B ;A;' yields the keys A and B.
                    wcBidOfferSET10.dictCheckIsOpenStatus.Clear()
                    Text = Decode(Text)
                    Dim arrStr() As String = Nothing
                    arrStr = Text.Split(";")
                    For i As Integer = 0 To UBound(arrStr)
                        If arrStr(i).Trim <> "" Then
                            If wcBidOfferSET10.dictCheckIsOpenStatus.ContainsKey(arrStr(i).Trim) = False Then
                                wcBidOfferSET10.dictCheckIsOpenStatus.Add(arrStr(i).Trim, arrStr(i).Trim)
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try


    End Sub


    ''' <summary>
    ''' Builds the control, applies connection and shared-list settings to it, and adds it to the
    ''' window. This must run before Controller is set, because LoadTemplate works on the control
    ''' created here.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            With Me
                wcBidOfferSET10 = New TorneRel.Windows.Forms.ThreeBestBidOffer10.wcThreeBBO
                .wcBidOfferSET10.Name = "wcBidOffer10"

                'Assigning Property and Parameter for the UserControl
                .wcBidOfferSET10.KeyAuth = MainConfig.UserID

                ' Must come after the control is created on the line above, because it writes
                ' straight into wcBidOfferSET10.
                SetGetTradingHours()
                .wcBidOfferSET10.SetIProxy = MainConfig.Myproxy
                .wcBidOfferSET10.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcBidOfferSET10.SetMyKeepAlive = MainConfig.KeepAlive
                .wcBidOfferSET10.SetMySoapVersion = MainConfig.SoapVersion
                .wcBidOfferSET10.SetMyTimeOut = MainConfig.TimeoutWS
                .wcBidOfferSET10.URL = MainConfig.WebService
                .wcBidOfferSET10.SymbolListSet = arrSymbolListSet
                .wcBidOfferSET10.SymbolListTfex = arrSymbolListTfex
                .wcBidOfferSET10.oListOfSymbolDRx = arrListOfSymbolDRx
                .wcBidOfferSET10.oListOfSymbolDR = arrListOfSymbolDR
                .wcBidOfferSET10.ContextMenuStrip = ContextMenuStrip1
                .wcBidOfferSET10.Dock = System.Windows.Forms.DockStyle.Fill
                ' Once added, the control fills the window (Dock is set to Fill). RefControl is
                ' what Active later makes the active control and focuses.
                .AddControl(.wcBidOfferSET10)
                RefControl = .wcBidOfferSET10
                MyBase.AddContextMenu()
                ' TimeServer is later refreshed from the GetDateTimeServer event.
                .wcBidOfferSET10.TimeServer = MainConfig.DateTimeServer
                UseQueue(1, False)
                wcBidOfferSET10.SupportOrderBookState = GetFlagSupportOrderBookState()
                wcBidOfferSET10.MarketStatusSET = dictMarketStatusSET
                wcBidOfferSET10.FlagDesc = dictFlagSET
                wcBidOfferSET10.DisplayOrderBookState = GetFlagDisplayColumnOrderBookState()

                ' Registered last, once the control and its combo box exist.
                AddSetColorControls()


            End With
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' When authorized, replaces ControlComboBoxs with a new list that holds only the control's
    ''' symbol combo box.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcBidOfferSET10.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Refills the symbol combo box and attaches the flag-code lists. It does nothing when the
    ''' control has not been created yet.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcBidOfferSET10 Is Nothing Then Exit Sub
            ' Clearing first keeps repeated runs from stacking duplicate items.
            wcBidOfferSET10.ComboBox.Items.Clear()

            If dictPermission.ContainsKey(FeatureType.BidOffer10Spread) Then
                wcBidOfferSET10.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
            End If
            ' Without the BidOffer10Spread permission the combo box stays empty. With it,
            ' ExcludeDW set to "N" loads the full SET list, and any other value loads the list
            ' that excludes DW symbols.
            If dictPermission.ContainsKey(FeatureType.BidOffer10Spread) Then
                If MainGeneral.ExcludeDW = "N" Then
                    wcBidOfferSET10.ComboBox.Items.AddRange(arrSymbolListSet.ToArray)
                Else
                    wcBidOfferSET10.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray)
                End If
            End If

            ' Each flag list is built only on the first run. Later runs just attach the existing
            ' list to the control again.
            If arrRightBenefit.Count = 0 Then
                GetRightBenefit()
            Else
                wcBidOfferSET10.arrRightBenefit = arrRightBenefit
            End If
            If arrSign.Count = 0 Then
                GetHistories()
            Else
                wcBidOfferSET10.arrSign = arrSign
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the controller out of the XML when the window is serialized.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As SmartPortal.ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As SmartPortal.ModuleController)
            ' The base value is assigned first because LoadTemplate reads its parameters from
            ' Controller.
            MyBase.Controller = value
            'Very important
            If Authorize Then
                LoadTemplate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applies the per-window settings kept on Controller to the control and marks which link menu
    ''' items are on.
    ''' </summary>
    Public Overrides Sub RefreshProperties()

        Try
            If wcBidOfferSET10 Is Nothing Then Exit Sub

            UpdateDisplayVolume()
            UpdateFlash()
            ' Colors are stored as HTML-style strings. ColorTranslator.FromHtml turns '#FF0000'
            ' into red, and an unparsable string throws, which skips the remaining settings and is
            ' logged.
            wcBidOfferSET10.FlashColor = System.Drawing.ColorTranslator.FromHtml(Controller.FlashColor)
            wcBidOfferSET10.BgColor = System.Drawing.ColorTranslator.FromHtml(Controller.BgColor)
            wcBidOfferSET10.GridColor = System.Drawing.ColorTranslator.FromHtml(Controller.GridColor)
            wcBidOfferSET10.FontSize = Controller.FontSize
            wcBidOfferSET10.FontName = Controller.FontName
            wcBidOfferSET10.BidOffVolUpColor = BidOffVolUpColor
            wcBidOfferSET10.BidOffVolDownColor = BidOffVolDownColor
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            ' Menu items are matched by their resource caption. An enabled link shows image index
            ' 3 of ImageList1, and a disabled one shows no image.
            For Each oItem As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                Select Case oItem.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            oItem.Image = ImageList1.Images.Item(3)
                        Else
                            oItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            oItem.Image = ImageList1.Images.Item(3)
                        Else
                            oItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            oItem.Image = ImageList1.Images.Item(3)
                        Else
                            oItem.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            oItem.Image = ImageList1.Images.Item(3)
                        Else
                            oItem.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Chooses what the control shows at start and then loads it.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            Dim sLink As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            Dim sBidOfferType As String
            'Initial ETF Funds
            InitialETFFunds()
            ' The saved symbol is kept only if it is a known SET symbol with ThreeBestBidOffer
            ' permission, or a known futures or options symbol with ThreeBestBidOfferTFEX
            ' permission. Any other value is blanked. For example, a SET symbol without that
            ' permission becomes "".
            If arrSymbolListSet.Contains(sLink) Then
                If dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) = False Then
                    sLink = ""
                End If
            ElseIf arrListTfexFutureSymbol.Contains(sLink) OrElse arrListTfexOptionSymbol.Contains(sLink) Then
                If dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) = False Then
                    sLink = ""
                End If
            Else
                sLink = ""
            End If
            'Retrieve Symbol from Keywords
            If sLink = "" Then
                If Controller.InitialValue <> "" Then
                    sLink = Controller.InitialValue
                End If
            End If
            If sLink <> "" Then
                wcBidOfferSET10.SymbolList = sLink
            Else
                ' With no symbol, the market type comes from the saved parameter and defaults to
                ' SET. It is written back with an empty symbol parameter, so the next load starts
                ' the same way.
                sBidOfferType = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFER_TYPE, Nothing)
                If sBidOfferType <> "" Then
                    ' CType from a String to an Enum goes through the numeric value, so the stored
                    ' text must be the enum's number. Any other text throws, and the exception is
                    ' logged before LoadControl is reached.
                    wcBidOfferSET10.BidOfferType = CType(sBidOfferType, TorneRel.Windows.Forms.ThreeBestBidOffer10.enumBidOfferType)
                Else
                    wcBidOfferSET10.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer10.enumBidOfferType.SET
                End If
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFER_TYPE, wcBidOfferSET10.BidOfferType)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, "")
                AssignParameter()
            End If
            ' These settings are applied before LoadControl so the first draw already uses them.
            SetTimeHilightPoBg()
            InitialDisplayPOVolume()
            wcBidOfferSET10.dictIPO = dictIPO
            wcBidOfferSET10.LoadControl()


        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub



    ''' <summary>
    ''' Rebuilds the window title when the control reports an order-book state change.
    ''' </summary>
    Private Sub wcBidOfferSET10_OrderBookStateChanged(ByVal strCode As String) Handles wcBidOfferSET10.OrderBookStateChanged
        Try
            Dim strStatus As String = ""
            If dictPermission.ContainsKey(FeatureTypeID) Then
                ' When both status parts are empty, Trim turns " " into "", so no stray leading
                ' space is added below.
                strStatus = Trim(wcBidOfferSET10.GetMarketSETStatusDesc() & " " & strStatusTfex)
                If strStatus <> "" Then
                    strStatus = " " & strStatus
                End If
                ' The "Press Space" hint is kept only if the current title already contains it,
                ' compared without regard to case. Active adds the hint and Deactive removes it.
                If InStr(Text, "Press Space", CompareMethod.Text) > 0 Then
                    SetTextForm(" " & Trim(Controller.Caption) & " " & Trim(Controller.FullName) & strStatus & " - (Press Space Bar For Enter Symbol)")
                Else
                    SetTextForm(" " & Trim(Controller.Caption) & " " & Trim(Controller.FullName) & strStatus)
                End If
            Else
                ' Without permission for this feature, the title is just the caption.
                SetTextForm(" " & Trim(Controller.Caption))
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Filters feed messages so that only those about the shown symbol reach the base class.
    ''' Message types not named below pass through unchanged.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            ' Message types that CheckMsg rejects are dropped before any symbol test.
            If CheckMsg(MsgType) = False Then
                Exit Sub
            End If
            ' These types are accepted only for the exact symbol in SymbolList.
            If MsgType = "TPB" OrElse MsgType = "TPS" OrElse MsgType = "3P" OrElse MsgType = "SS" OrElse MsgType = "5P" OrElse MsgType = "TP" Then
                If Symbol <> wcBidOfferSET10.SymbolList Then
                    Exit Sub
                End If
            End If
            With wcBidOfferSET10
                ' In SET mode, an LE message is kept if it is for the shown symbol, for the
                ' underlying of a shown warrant, or for the symbol with "-F" appended. For
                ' example, with ABC shown, both ABC and ABC-F pass. A PO message must match the
                ' symbol exactly.
                If .BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer10.enumBidOfferType.SET Then
                    If MsgType = "LE" Then
                        ' Each branch tests that o3BBO is not Nothing first, so messages that
                        ' arrive before a symbol is loaded are dropped.
                        If Not .o3BBO Is Nothing AndAlso .o3BBO.Symbol = Symbol Then
                            'Go To Adding Message
                        ElseIf Not .o3BBO Is Nothing AndAlso .o3BBO.IsWarrant AndAlso .o3BBO.UnderLyingSymbol = Symbol Then
                            'Go To Adding Message
                        ElseIf Not .o3BBO Is Nothing AndAlso .o3BBO.Symbol & "-F" = Symbol Then
                            'Go To Adding Message
                        Else
                            Exit Sub
                        End If
                    ElseIf MsgType = "PO" Then
                        If Not .o3BBO Is Nothing AndAlso .o3BBO.Symbol = Symbol Then

                        Else
                            Exit Sub
                        End If
                    End If
                ' In futures mode, 3S and 3H must match the shown symbol, while LE is matched
                ' against the displayed underlying ID.
                ElseIf .BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer10.enumBidOfferType.FUT Then
                    'Adding flag for creating queue for TFEX message
                    If MsgType = "3S" Then
                        If Not .o3BBO Is Nothing AndAlso .o3BBO.Symbol = Symbol Then
                            'Go To Adding Message
                        Else
                            Exit Sub
                        End If
                    ElseIf MsgType = "LE" Then
                        If Not .o3BBO Is Nothing AndAlso .o3BBO.DisplayUnderLyingID = Symbol Then
                            'Go To Adding Message
                        Else
                            Exit Sub
                        End If
                    ElseIf MsgType = "3H" Then
                        If Not .o3BBO Is Nothing AndAlso .o3BBO.Symbol = Symbol Then
                            'Go To Adding Message
                        Else
                            Exit Sub
                        End If
                    End If
                End If
            End With
            ' Only messages that passed every filter above get here.
            MyBase.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Sets the same fixed values whatever the symbol. It is called from LoadTemplate and from the
    ''' control's GetParameter event.
    ''' </summary>
    Private Sub AssignParameter(Optional ByVal Symbol As String = "")

        Try
            wcBidOfferSET10.Parameter = 10

            wcBidOfferSET10.DisplayBuySell = True

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub


    ''' <summary>
    ''' Both flash options follow the single global Flash setting.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        If Not wcBidOfferSET10 Is Nothing Then
            wcBidOfferSET10.Flash = ConvertFlagOption(MainGeneral.Flash)
            wcBidOfferSET10.FlashBidOffVol = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub

    ''' <summary>
    ''' The global option is converted with ConvertFlagOption before it is applied. Nothing happens
    ''' before the control exists.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        If Not wcBidOfferSET10 Is Nothing Then
            wcBidOfferSET10.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
        End If
    End Sub


    ''' <summary>
    ''' Same pattern for auto-complete. Nothing happens before the control exists.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
        If Not wcBidOfferSET10 Is Nothing Then
            wcBidOfferSET10.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
        End If
    End Sub

    ''' <summary>
    ''' Copies the shared color palette onto the control.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcBidOfferSET10 Is Nothing Then Exit Sub
            With wcBidOfferSET10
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
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
        ' Runs outside the Try, so the base class updates its colors even when the control is
        ' missing or copying failed.
        MyBase.UpdateColor()
    End Sub

    ''' <summary>
    ''' Opens stock-focus web pages for the flags in a double-clicked cell. There is at most one
    ''' history page and at most one right-benefit page.
    ''' </summary>
    Private Sub OpenStockFocus(ByVal Symbol As String, ByVal Flag As String, ByVal CommID As String)
        Try
            Dim arrFlag() As String
            Dim strTemp As String

            ' '<', '>' and ',' all become ';' before splitting. For example, '<SP>,XD' becomes
            ' ';SP;;XD', which splits into "", "SP", "", "XD".
            Flag = Trim(Flag.Replace("<", ";"))
            Flag = Trim(Flag.Replace(">", ";"))
            Flag = Trim(Flag.Replace(",", ";"))
            arrFlag = Split(Flag, ";")
            'For History Sign
            For i As Integer = 0 To arrFlag.Length - 1
                If arrFlag(i) <> "" Then
                    If arrSign.Contains(arrFlag(i)) Then
                        strTemp = MainConfig.MainWeb & "stockfocus/history.aspx?userid=" & MainConfig.UserID & "&com_id=" & CommID
                        DetectOpenLinkUrl(strTemp)
                        Exit For
                    End If
                End If
            Next
            ' This loop runs on its own, so a cell that carries both kinds of flag opens both
            ' pages.
            For i As Integer = 0 To arrFlag.Length - 1
                If arrFlag(i) <> "" Then
                    If arrRightBenefit.Contains(arrFlag(i)) Then
                        strTemp = MainConfig.MainWeb & "stockfocus/right_benefit.aspx?userid=" & MainConfig.UserID & "&com_id=" & CommID
                        DetectOpenLinkUrl(strTemp)
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Activation from inside the control is routed to Active, so clicks in the control update the
    ''' title, colors and hot keys as well.
    ''' </summary>
    Private Sub wcBidOfferSET10_Activated() Handles wcBidOfferSET10.Activated
        Active()
    End Sub

    Private Sub wcBidOfferSET10_DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer, ByVal Flag As String, ByVal CommID As String) Handles wcBidOfferSET10.DoubleClickColumn
        ' Each double-clicked cell has its own action: row 2 column 2 opens a graph, row 2 column
        ' 3 sends the symbol to linked windows, row 4 column 3 opens stock-focus pages, and row 14
        ' column 4 (the big lot or block trade) opens a summary window.
        If Symbol <> "" AndAlso Col = 2 AndAlso Row = 2 Then
            mdiPortal.OpenGraph(Symbol)
        ElseIf Symbol <> "" AndAlso Col = 3 AndAlso Row = 2 Then
            ' The first enabled link wins, in order 1 to 4. If none is enabled, LinkModuleNumber
            ' is -1 and nothing is sent.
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
            If LinkModuleNumber <> -1 Then
                Dim strBidOfferType As String = ""
                If wcBidOfferSET10.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer10.enumBidOfferType.SET Then
                    strBidOfferType = "SET"
                ElseIf wcBidOfferSET10.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer10.enumBidOfferType.FUT Then
                    strBidOfferType = "TFEX"
                End If
                ' While the worker is still busy sending an earlier symbol, the click is dropped,
                ' not queued. The payload is the market type and the symbol, for example
                ' 'SET;ABC'.
                If mdiPortal.bgWorkerSendSymbolLink.IsBusy <> True Then
                    mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync(strBidOfferType & ";" & Symbol.Trim)
                End If
            End If

        ElseIf Symbol <> "" AndAlso Row = 4 AndAlso Col = 3 Then
            OpenStockFocus(Symbol, Flag, CommID)
        ElseIf Symbol <> "" AndAlso Row = 14 AndAlso Col = 4 Then
            ' In SET mode, users with PutThroughSummary permission get that window. Everyone else
            ' gets TradeReportSummary with the initial value "B". Futures mode opens
            ' BlockTradeSummary.
            If wcBidOfferSET10.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer10.enumBidOfferType.SET Then
                If dictPermission.ContainsKey(FeatureType.PutThroughSummary) Then
                    CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PutThroughSummary, 0, 0, 60, 90, False, "", False)
                Else
                    CreateClientForm(TemplateList.ActiveTemplate, FeatureType.TradeReportSummary, 0, 0, 40, 90, False, "B", False)
                End If
            ElseIf wcBidOfferSET10.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer10.enumBidOfferType.FUT Then
                CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BlockTradeSummary, 0, 0, 60, 90, False, "", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the flag to False before checking the permission, so a reload without SupportPOVolume
    ''' turns PO volume off again.
    ''' </summary>
    Private Sub InitialDisplayPOVolume()
        Try
            wcBidOfferSET10.DisplayPOVol = False
            If dictPermission.ContainsKey(FeatureType.SupportPOVolume) Then
                wcBidOfferSET10.DisplayPOVol = True
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub SetTimeHilightPoBg()
        Try
            If wcBidOfferSET10 Is Nothing Then Exit Sub
            ' An empty value leaves the control's PO highlight times as they are. Otherwise the
            ' decoded text is passed on.
            Dim sText As String = GetTimeHilightPOBg()
            If sText <> "" Then
                wcBidOfferSET10.SetTimeDisplayPOBgSET(Decode(sText))
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcBidOfferSET10_Drag(ByVal Symbol As String, ByVal Color As System.Drawing.Color) Handles wcBidOfferSET10.Drag
        ' Drag events are passed to the main application with the symbol and its color.
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    ''' <summary>
    ''' Answers the control's request for the server time and the market status, but only when
    ''' authorized.
    ''' </summary>
    Private Sub wcBidOfferSET10_GetDateTimeServer() Handles wcBidOfferSET10.GetDateTimeServer
        If Authorize Then
            wcBidOfferSET10.TimeServer = MainConfig.DateTimeServer
            wcBidOfferSET10.CurMarketStatus = m_SET.CurMarketStatus

        End If
    End Sub

    Private Sub wcBidOfferSET10_GetParameter(ByVal Symbol As String) Handles wcBidOfferSET10.GetParameter
        AssignParameter(Symbol)
    End Sub

    Private Sub wcBidOfferSET10_GetUnderLying(ByVal Symbol As String) Handles wcBidOfferSET10.GetUnderLying
        ' Copies the underlying and instrument type from the futures dictionary. For an unknown
        ' symbol the control keeps its previous values.
        If Symbol <> "" AndAlso Not dicTFEXALL Is Nothing Then
            If dicTFEXALL.ContainsKey(Symbol) Then
                wcBidOfferSET10.UnderlyingId = dicTFEXALL(Symbol).UnderLying
                wcBidOfferSET10.InstrumentTypeId = dicTFEXALL(Symbol).InStrumentTypeID

            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the shown symbol and the control's current market type into the controller so that
    ''' LoadTemplate can restore them.
    ''' </summary>
    Private Sub wcBidOfferSET10_ItemChange(ByVal Symbol As String, ByVal BidOfferType As TorneRel.Windows.Forms.ThreeBestBidOffer10.enumBidOfferType) Handles wcBidOfferSET10.ItemChange
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFER_TYPE, wcBidOfferSET10.BidOfferType)
    End Sub


    Private Sub wcBidOfferSET10_LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBidOfferSET10.LoadComplete
        ' The base LoadComplete receives the symbol as the control sent it, before it is trimmed
        ' and upper-cased.
        LoadComplete(Symbol, TypeSymbol)

        Symbol = Symbol.Trim.ToUpper
        ' For a non-empty SET symbol, the window's feature type becomes BidOffer10Spread, and the
        ' control's market status is copied back into m_SET, the reverse of GetDateTimeServer.
        If Symbol <> "" AndAlso TypeSymbol.Trim = "SET" Then
            Controller.FeatureTypeId = FeatureType.BidOffer10Spread
            m_SET.CurMarketStatus = wcBidOfferSET10.CurMarketStatus

        End If
    End Sub

    ''' <summary>
    ''' Passes tooltip teardown on to the portal.
    ''' </summary>
    Private Sub wcBidOfferSET10_MouseLeaveColumn(ByVal bTooltimActive As Boolean) Handles wcBidOfferSET10.MouseLeaveColumn
        Try
            If Not wcBidOfferSET10 Is Nothing Then
                mdiPortal.MouseLeaveColumn(bTooltimActive)
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcBidOfferSET10_MouseOverColumn(ByVal strColumn As String) Handles wcBidOfferSET10.MouseOverColumn
        Try
            If Not wcBidOfferSET10 Is Nothing Then
                ' The portal shows the tooltip for the named column against the control's picture
                ' box.
                mdiPortal.MouseOverColumn(wcBidOfferSET10.PictureBox, strColumn)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Shows bid/offer volume for a SET symbol, either in the existing volume window of this
    ''' template or in a new one.
    ''' </summary>
    Private Sub wcBidOfferSET10_OpenBidOffPVol(ByVal Symbol As String) Handles wcBidOfferSET10.OpenBidOffPVol
        Try
            If Symbol <> "" Then
                Dim UniqID_BidVol As String = TemplateList.GetTemplateByName(Controller.ParentTemplate).UniqID_BidVol
                ' Nothing happens for symbols outside dicSET or without BidOfferVol10Spread
                ' permission.
                If dicSET.ContainsKey(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVol10Spread) Then
                    If UniqID_BidVol = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVol10Spread, 5, 5, 50, 50, False, Symbol + ":", False)
                    Else
                        Try
                            ' Looks for the window whose FormID equals the template's
                            ' UniqID_BidVol. If found, it gets the symbol and is activated, and
                            ' the method returns.
                            For Each tempFC As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate).Windows
                                If tempFC.FormID = UniqID_BidVol Then
                                    DirectCast(tempFC.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    DirectCast(tempFC.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception

                        End Try
                        ' Reached when no window matched or the search threw, so a new window is
                        ' always opened in those cases.
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVol10Spread, 5, 5, 50, 50, False, Symbol + ":", False)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The fundamental-analysis menu items are enabled only for symbols in dicSET. The lookup uses
    ''' the trimmed, upper-cased symbol.
    ''' </summary>
    Protected Overrides Sub SetValue_OpenWith(ByVal Symbol As String) Handles wcBidOfferSET10.OpenWith
        If dicSET.ContainsKey(Symbol.Trim.ToUpper) = False Then
            NetProfitToolStripMenuItem.Enabled = False
            DividendAnalysisToolStripMenuItem.Enabled = False
            FundamentalToolStripMenuItem.Enabled = False
        Else
            NetProfitToolStripMenuItem.Enabled = True
            DividendAnalysisToolStripMenuItem.Enabled = True
            FundamentalToolStripMenuItem.Enabled = True
        End If
        MyBase.SetValue_OpenWith(Symbol)
    End Sub

    Private Sub wcBidOfferSET10_SendBidOff(ByVal Symbol As String, ByVal Value As String, ByVal Type As String) Handles wcBidOfferSET10.SendBidOff
        Try
            If Symbol <> "" Then
                ' Passes the clicked price or volume and its side on to the portal's order entry,
                ' unless the symbol is empty.
                mdiPortal.SetValueToKETrade(Symbol, Value, Type)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcBidOfferSET10_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcBidOfferSET10.SendErrorMsg
        ' Errors raised inside the control are passed on to the shared error handler.
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcBidOfferSET10_StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String) Handles wcBidOfferSET10.StartGetWs
        ' The control's web-service start is passed on with the symbol and its type.
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    Private Sub GetHistories()
        ' Builds the history flag list right away. No web request is made here.
        SignHistoryReturnComplete()
    End Sub

    Private Sub GetRightBenefit()
        ' Builds the right-benefit flag list right away.
        RightBenefitReturnComplete()
    End Sub
    Private Sub SignHistoryReturnComplete(Optional ByVal strRet As String = "")
        ' The codes come from the fixed list assigned here, whatever argument is passed.
        strRet = "SP;NP;NR;CB;CC;CS;CF;H;Y;NM;PA;P;Y+;C"
        Try
            Dim arrStr() As String
            Dim Str As String
            If InStr(strRet.Trim.ToLower, "exception", CompareMethod.Text) > 0 Then
                Exit Sub
            Else
                arrStr = Nothing
                arrStr = Split(strRet, ";")
                Str = ""
                ' Each code is trimmed and stripped of '<' and '>' before it is added. Errors are
                ' swallowed silently.
                For i As Integer = 0 To arrStr.Length - 1
                    Str = Trim(arrStr(i))
                    Str = Trim(Str.Replace("<", ""))
                    Str = Trim(Str.Replace(">", ""))

                    arrSign.Add(Str)
                    ' The control is given the same list object, so later additions are visible to
                    ' it as well.
                    wcBidOfferSET10.arrSign = arrSign
                Next
            End If


        Catch ex As Exception
        End Try
    End Sub


    Private Sub RightBenefitReturnComplete(Optional ByVal strRet As String = "")
        ' The right-benefit codes come from the fixed list assigned here.
        strRet = "XD;XM;XR;XA;XC;XE;XI"
        Try
            Dim arrStr() As String = Nothing
            Dim Str As String
            If InStr(strRet.Trim.ToLower, "exception", CompareMethod.Text) > 0 Then
                Exit Sub
            Else
                arrStr = Split(strRet, ";")
                Str = ""
                ' Codes are cleaned as in SignHistoryReturnComplete and appended to the shared
                ' list.
                For i As Integer = 0 To arrStr.Length - 1
                    Str = Trim(arrStr(i))
                    Str = Trim(Str.Replace("<", ""))
                    Str = Trim(Str.Replace(">", ""))

                    arrRightBenefit.Add(Str)
                    wcBidOfferSET10.arrRightBenefit = arrRightBenefit
                Next
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub BidOfferSET_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' When the window opens with no symbol, the caption is set from the market type and
        ' LoadComplete is reported with an empty symbol, so the title still appears.
        If Not wcBidOfferSET10 Is Nothing AndAlso wcBidOfferSET10.SymbolList = "" Then
            Dim sType As String = ""
            If wcBidOfferSET10.BidOfferType = TorneRel.Windows.Forms.ThreeBestBidOffer10.enumBidOfferType.SET Then
                sType = "SET"
                Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_NORMAL
            Else
                sType = "TFEX"
                Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_TFEX
            End If
            LoadComplete("", sType)
        End If
    End Sub

    ''' <summary>
    ''' Makes this window the active one: front position, focus, active colors, the current form of
    ''' the template, the title and the hot keys.
    ''' </summary>
    Public Overrides Sub Active()

        Try
            Dim strStatus As String = ""
            MyBase.Active()
            Try
                ' A locked window is not brought to front and does not take the active control.
                If Not Locked Then
                    Me.BringToFront()
                    If Not RefControl Is Nothing Then
                        Me.ActiveControl = CType(RefControl, UserControl)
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
            ' Also repaints when the active and inactive colors are the same, because the first
            ' test alone could not notice the change then.
            If FormColor <> MainColor.ActiveFormColor OrElse MainColor.ActiveFormColor = MainColor.DeActiveFormColor Then
                FormColor = MainColor.ActiveFormColor
                FontColor = MainColor.TitleFontColor
                If Not RefControl Is Nothing Then
                    RefControl.focus()
                End If
                Me.Invalidate()
            End If
            ' If this controller is already the template's current form, the method returns here,
            ' so repeated activation skips the title and hot-key work.
            If Not TemplateList.ActiveTemplate Is Nothing Then
                If Not Object.ReferenceEquals(TemplateList.ActiveTemplate.CurrentForm, Controller) Then
                    TemplateList.ActiveTemplate.SetCurrentForm(Controller)
                Else
                    Exit Sub
                End If
            End If

            BorderColor = MainColor.BorderFormColor
            ' While the title shows loading or waiting text, it is left alone so that text is not
            ' overwritten.
            If InStr(Text, "Loading") > 0 OrElse InStr(Text, "Wait") > 0 Then
                Exit Sub
            End If
            Select Case FeatureTypeID
                Case FeatureType.ThreeBestBidOffer, FeatureType.ThreeBestBidOfferTFEX, FeatureType.PriceNormal, FeatureType.PriceTFEX, FeatureType.StockInfoAnalysis, FeatureType.Warrant, FeatureType.Fundamental, FeatureType.Graph,
                FeatureType.PortfolioTFEX, FeatureType.PortfolioSET, FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX, FeatureType.VolumeAnalysis, FeatureType.VolumeAnalysisTFEX,
                FeatureType.TradeLog, FeatureType.TradLogTFEX,
                FeatureType.DividendAnalysis, FeatureType.ShortFinancialAnalysis, FeatureType.ImpactStock, FeatureType.NetProfileAnalysis,
                            FeatureType.PriceHighLow, FeatureType.PriceMAI, FeatureType.PriceSector, FeatureType.PriceSET50, FeatureType.PriceSET100, FeatureType.PriceSETTHSI, FeatureType.PriceSETHD, FeatureType.PriceSETWB, FeatureType.PriceSETCLMV,
                  FeatureType.Form246_2, FeatureType.Forecast, FeatureType.OptionQuoteTFEX, FeatureType.SectorIndex, FeatureType.PriceANDFundamental, FeatureType.PriceSETAdvance, FeatureType.BidOffer10Spread, FeatureType.BidOfferVol10Spread
                    ' Unlike OrderBookStateChanged, the space-bar hint is always appended here.
                    If dictPermission.ContainsKey(FeatureTypeID) Then
                        strStatus = Trim(wcBidOfferSET10.GetMarketSETStatusDesc() & " " & strStatusTfex)
                        If strStatus <> "" Then
                            strStatus = " " & strStatus
                        End If
                        SetTextForm(" " & Trim(Controller.Caption) & " " & Trim(Controller.FullName) & strStatus & " - (Press Space Bar For Enter Symbol)")
                    Else
                        SetTextForm(" " & Trim(Controller.Caption))
                    End If
                    ' Hot keys go to the portal only while the window is a child window. A
                    ' top-level window unregisters them.
                    If Not TopLevel Then
                        RegisterHotKey(mdiPortal.Handle)
                    Else
                        UnregisterHotKey(mdiPortal.Handle)
                    End If


                ' Web-style feature types take their title from the page and focus the page's
                ' active element. Any error in this branch is ignored.
                Case FeatureType.SmartBrowser, FeatureType.Bond, FeatureType.RPRates, FeatureType.LoanRates, FeatureType.DepositRates, FeatureType.InterBankRates, FeatureType.eFinTrade
                    Try
                        mdiPortal.SelectTabControlBrowser(Controller)

                        If Controller.WebTitle = "" Then
                            SetTextForm("_blank")
                        Else
                            SetTextForm(Controller.WebTitle)
                        End If

                        Dim oEWB As clsExtendedWebBrowser
                        oEWB = CType(RefControl, wcWebBrowserExtended).WebBrowser1

                        If Not oEWB Is Nothing Then

                            If Not oEWB.Document Is Nothing Then
                                oEWB.Document.ActiveElement.Focus()
                            End If
                        End If
                    Catch
                    End Try
                Case Else

                    ' Other feature types update the title and hot keys only when authorized.
                    If Authorize Then
                        SetTextForm(" " & Trim(Controller.Caption) & Trim(Controller.FullName) & " " & strStatusTfex)
                        If Not TopLevel Then
                            RegisterHotKey(mdiPortal.Handle)
                        Else
                            UnregisterHotKey(mdiPortal.Handle)
                        End If
                    End If

            End Select
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try

    End Sub


    ''' <summary>
    ''' Returns the window to its inactive look and a title without the space-bar hint. Runs only
    ''' when the color is not already inactive, so repeated calls do nothing.
    ''' </summary>
    Public Overrides Sub Deactive()
        If FormColor <> MainColor.DeActiveFormColor Then
            FormColor = MainColor.DeActiveFormColor
            FontColor = MainColor.TitleFontColor
            Me.Invalidate()
            Dim strStatus As String = ""
            Try

                ' The Exit Sub inside the Try still skips the title update while loading or
                ' waiting text is shown. The inactive color has already been applied by then.
                If InStr(Text, "Loading") > 0 OrElse InStr(Text, "Wait") > 0 Then
                    Exit Sub
                End If
                Select Case FeatureTypeID
                    Case FeatureType.ThreeBestBidOffer, FeatureType.ThreeBestBidOfferTFEX, FeatureType.PriceNormal, FeatureType.PriceTFEX, FeatureType.StockInfoAnalysis, FeatureType.Warrant, FeatureType.Fundamental, FeatureType.Graph,
                    FeatureType.PortfolioTFEX, FeatureType.PortfolioSET, FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX, FeatureType.VolumeAnalysis, FeatureType.VolumeAnalysisTFEX,
                    FeatureType.TradeLog, FeatureType.TradLogTFEX,
                    FeatureType.DividendAnalysis, FeatureType.ShortFinancialAnalysis, FeatureType.ImpactStock, FeatureType.NetProfileAnalysis,
                                FeatureType.PriceHighLow, FeatureType.PriceMAI, FeatureType.PriceSector, FeatureType.PriceSET50, FeatureType.PriceSET100, FeatureType.PriceSETTHSI, FeatureType.PriceSETHD, FeatureType.PriceSETWB, FeatureType.PriceSETCLMV,
                        FeatureType.Form246_2, FeatureType.Forecast, FeatureType.OptionQuoteTFEX, FeatureType.SectorIndex, FeatureType.PriceANDFundamental, FeatureType.BidOffer10Spread, FeatureType.BidOfferVol10Spread
                        If dictPermission.ContainsKey(FeatureTypeID) Then
                            strStatus = Trim(wcBidOfferSET10.GetMarketSETStatusDesc() & " " & strStatusTfex)
                            If strStatus <> "" Then
                                strStatus = " " & strStatus
                            End If
                            SetTextForm(" " & Trim(Controller.Caption) & " " & Trim(Controller.FullName) & strStatus)
                        Else
                            SetTextForm(" " & Trim(Controller.Caption))
                        End If
                        PressHotKey(300)


                End Select
            Catch ex As Exception
                AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
            End Try
        End If
    End Sub
    Private Sub wcBidOfferSET10_UpdateMarketStatusSET(ByVal dictTempMarketStatus As Dictionary(Of String, String), ByVal dictTempFlagDesc As Dictionary(Of String, String)) Handles wcBidOfferSET10.UpdateMarketStatusSET
        Try

            ' Each shared dictionary is filled only while it is Nothing. The first non-null value
            ' the control reports wins, and later reports are ignored.
            If dictMarketStatusSET Is Nothing AndAlso Not dictTempMarketStatus Is Nothing Then
                dictMarketStatusSET = dictTempMarketStatus
            End If
            If dictFlagSET Is Nothing AndAlso Not dictTempFlagDesc Is Nothing Then
                dictFlagSET = dictTempFlagDesc
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' DISPLAY_BUYSELL takes the value 1 from the implicit numbering after BBO_NUM = 0.
    ''' </summary>
    Public Enum ParameterString As Integer
        BBO_NUM = 0

        DISPLAY_BUYSELL
    End Enum

End Class
