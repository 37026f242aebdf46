' Hosts a best-bid/offer display control for either SET or TFEX symbols inside a portal window. It
' configures the control from shared config and permissions, then forwards feed messages to it,
' and keeps the window title, links and colours in step. NewControl builds the control, and
' setting Controller while authorized runs LoadTemplate, which picks the symbol or board type and
' ends with LoadControl. Events raised by the control come back here to open linked windows,
' persist the chosen symbol and type, and fetch underlying data. The flag lists arrSign and
' arrRightBenefit are filled here, handed to the control, and read by OpenStockFocus to choose
' which page to open.
Imports TorneRel.Windows.Forms.ThreeBestBidOffer
Imports TorneRel.Windows.Forms

Public Class BidOfferTFEX
    Inherits frmMainModule

    ''' <summary>
    ''' Flag codes that open the history page in OpenStockFocus; filled by SignHistoryReturnComplete
    ''' and refilled by BackGroundProcess while empty.
    ''' </summary>
    Private arrSign As New List(Of String)
    ''' <summary>
    ''' Flag codes that open the right-benefit page in OpenStockFocus; filled by
    ''' RightBenefitReturnComplete and refilled by BackGroundProcess while empty.
    ''' </summary>
    Private arrRightBenefit As New List(Of String)
    ''' <summary>
    ''' Status text returned by TextFormChange; Active, Deactive and OrderBookStateChanged append it
    ''' to the window title after the market status description.
    ''' </summary>
    Public strStatusTfex As String = "" 'Status fot tfex

    ''' <summary>
    ''' Names of permission parameters read by AssignParameter; each name is matched
    ''' case-insensitively through ToString.ToUpper against the permission's parameter names.
    ''' </summary>
    Public Enum ParameterString
        BBO_NUM
        DISPLAY_BUYSELL
    End Enum

    Private Sub wcBidOfferTFEX1_ClickOpenLinkUrl(strUrl As Object) Handles wcBidOfferTFEX1.ClickOpenLinkUrl
        Try
            ' Opens the URL raised by the control in a new browser window of the active template;
            ' a failure is only logged.
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.SmartBrowser, 5, 3, 85, 92, False, strUrl, False)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcBidOfferTFEX1_TextFormChange(Symbol As String, TypeSymbol As String, Status As String) Handles wcBidOfferTFEX1.TextFormChange
        ' Stores the status text so the next title rebuild (Active, Deactive, order-book change)
        ' shows it.
        strStatusTfex = TextFormChange(Symbol, TypeSymbol, Status)
    End Sub

    Private Sub InitialETFFunds()
        Dim strETFSetList As String

        Try
            ' Joins the SET and MAI ETF symbols and the three derived ETF lists into one semicolon
            ' string; an empty list leaves an empty piece, e.g. "A;B" & ";" & "" gives "A;B;",
            ' which the loop below skips.
            strETFSetList = m_SET.ETF.GetAllSymbol & ";" &
                        m_MAI.ETF.GetAllSymbol & ";" &
                        String.Join(";", arrListOfSymbol1R_InverseETFs) & ";" &
                        String.Join(";", arrListOfSymbol2L_LeveragedETFs) & ";" &
                        String.Join(";", arrListOfSymbol2R_LeveragedInverseETFs)

            Dim arrTemp() As String

            If strETFSetList <> "" Then
                arrTemp = Split(strETFSetList, ";")

                For i As Integer = 0 To arrTemp.Length - 1
                    If arrTemp(i) <> "" Then
                        ' The dictionary key and value are both the symbol, so it acts as a set;
                        ' duplicates across the source lists are added once, because Add would
                        ' throw on a repeated key.
                        If Not wcBidOfferTFEX1.dictETFFunds.ContainsKey(arrTemp(i)) Then
                            Call wcBidOfferTFEX1.dictETFFunds.Add(arrTemp(i), arrTemp(i))
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetGetTradingHours()
        ' Pushes decoded display wording and open-status codes from permissions into the control;
        ' NewControl calls it before the web service URL is set.
        Dim strTradingHours, strHoursSplit() As String
        Try
            strTradingHours = ""
            ' Both ATO/ATC and PO/PC wordings come from the same ATO_ATC_TIME permission, and each
            ' is only applied when its value is non-empty after lookup.
            If dictPermission.ContainsKey(FeatureType.ATO_ATC_TIME) Then
                strTradingHours = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_ATO_ATC")
                If strTradingHours <> "" Then
                    strTradingHours = Decode(strTradingHours)
                    wcBidOfferTFEX1.InitialDisplayATOATC(strTradingHours)
                End If

                strTradingHours = ""
                strTradingHours = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_PO_PC")
                If strTradingHours <> "" Then
                    strTradingHours = Decode(strTradingHours)
                    wcBidOfferTFEX1.InitialWordingPOPC(strTradingHours)
                End If
            End If

            ' Copies the current SET market status so the control can show it before any feed
            ' message arrives.
            wcBidOfferTFEX1.CurMarketStatus = m_SET.CurMarketStatus

            strTradingHours = "P1;MP;1|P2;MP;1|PN;MP;1|PT;MP;1"
            ' The value used is whatever the MP_TIME permission returns; an empty result leaves
            ' the control's MP display untouched.
            strTradingHours = GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_MP")
            If strTradingHours <> "" Then
                wcBidOfferTFEX1.InitialDisplayMP(Decode(strTradingHours))
            End If

            strTradingHours = "TXIF:TXI:P1,O1,I,P2,O2,PT;PO|IN,PN,ON,K,Z;PC"

            ' Errors from the TFEX PO/PC wording are swallowed here so the open-status set-up
            ' below still runs.
            Try
                strTradingHours = GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_PO_PC")
                If strTradingHours <> "" Then
                    wcBidOfferTFEX1.InitialWordingPOPCTfex(Decode(strTradingHours))
                End If


            Catch ex As Exception

            End Try


            ' Default open-status codes; they stay in place unless the permission below supplies a
            ' non-empty list.
            wcBidOfferTFEX1.dictCheckIsOpenStatus.Clear()
            wcBidOfferTFEX1.dictCheckIsOpenStatus.Add("PNE", "PNE")
            wcBidOfferTFEX1.dictCheckIsOpenStatus.Add("P2", "P2")

            If dictPermission.ContainsKey(FeatureType.ATO_ATC_TIME) Then
                strTradingHours = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_CHECK_IS_OPEN_STATUS")
                If strTradingHours <> "" Then
                    ' A supplied list replaces the defaults entirely rather than adding to them.
                    wcBidOfferTFEX1.dictCheckIsOpenStatus.Clear()

                    strTradingHours = Decode(strTradingHours)

                    strHoursSplit = Nothing
                    ' Entries are trimmed, empty ones skipped and repeats dropped, e.g. a decoded
                    ' "A; B;;A" leaves keys A and B.
                    strHoursSplit = strTradingHours.Split(";"c)
                    For i As Integer = 0 To UBound(strHoursSplit)
                        If strHoursSplit(i).Trim <> "" Then
                            If Not wcBidOfferTFEX1.dictCheckIsOpenStatus.ContainsKey(strHoursSplit(i).Trim) Then
                                wcBidOfferTFEX1.dictCheckIsOpenStatus.Add(strHoursSplit(i).Trim, strHoursSplit(i).Trim)
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Filters incoming feed messages so only those for the shown symbol reach the base handler;
    ''' anything not passed on is dropped silently.
    ''' </summary>
    Public Overrides Sub DataInText(Text As String, MsgType As String, Symbol As String)
        Try
            If CheckMsg(MsgType) Then
                ' These message types carry a symbol that must equal the control's SymbolList
                ' exactly, otherwise the message is ignored.
                If MsgType = "TPB" OrElse MsgType = "TPS" OrElse MsgType = "3P" OrElse MsgType = "SS" OrElse MsgType = "5P" OrElse MsgType = "TP" Then
                    If Symbol <> wcBidOfferTFEX1.SymbolList Then
                        Exit Sub
                    End If
                End If

                With wcBidOfferTFEX1
                    ' Some message types are further matched per board type; types not named in a
                    ' branch fall through to the base handler unchanged.
                    Select Case .BidOfferType
                        Case enumBidOfferType.SET

                            ' In SET mode an LE message passes when its symbol is the shown
                            ' symbol, the underlying of a shown warrant, or the shown symbol plus
                            ' "-F" (e.g. "ABC" accepts "ABC-F").
                            If MsgType = "LE" Then
                                If .o3BBO IsNot Nothing AndAlso .o3BBO.Symbol = Symbol Then
                                ElseIf .o3BBO IsNot Nothing AndAlso .o3BBO.IsWarrant AndAlso .o3BBO.UnderLyingSymbol = Symbol Then
                                ElseIf .o3BBO IsNot Nothing AndAlso .o3BBO.Symbol & "-F" = Symbol Then
                                Else
                                    Exit Sub
                                End If
                            ElseIf MsgType = "PO" Then
                                ' The empty If branch means "accept"; only a PO message for
                                ' another symbol, or with no loaded o3BBO, is dropped.
                                If .o3BBO IsNot Nothing AndAlso .o3BBO.Symbol = Symbol Then

                                Else
                                    Exit Sub
                                End If
                            End If
                        Case enumBidOfferType.TFEX
                            If MsgType = "3S" Then
                                If .o3BBO IsNot Nothing AndAlso .o3BBO.Symbol = Symbol Then
                                Else
                                    Exit Sub
                                End If
                            ElseIf MsgType = "LE" Then
                                ' In TFEX mode LE messages are matched on the displayed underlying
                                ' ID instead of the contract symbol.
                                If .o3BBO IsNot Nothing AndAlso .o3BBO.DisplayUnderLyingID = Symbol Then
                                Else
                                    Exit Sub
                                End If
                            ElseIf MsgType = "3H" Then
                                If .o3BBO IsNot Nothing AndAlso .o3BBO.Symbol = Symbol Then
                                Else
                                    Exit Sub
                                End If
                            End If
                    End Select
                End With

                ' Reached only for messages that passed every filter above and CheckMsg.
                MyBase.DataInText(Text, MsgType, Symbol)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the window title when the control reports an order-book state change.
    ''' </summary>
    Private Sub wcBidOfferTFEX1_OrderBookStateChanged(strCode As String) Handles wcBidOfferTFEX1.OrderBookStateChanged
        Dim StatusMarket As String
        Try

            StatusMarket = ""
            If dictPermission.ContainsKey(FeatureTypeID) Then
                ' Status text is the SET status description and the TFEX status joined by a space
                ' and trimmed, so two empty parts give "" and no leading space is added; "X" and
                ' "" give " X".
                StatusMarket = Trim(wcBidOfferTFEX1.GetMarketSETStatusDesc() + " " + strStatusTfex)
                If StatusMarket <> "" Then StatusMarket = " " + StatusMarket

                ' Keeps the "Press Space" hint only if the current title already carries it, so an
                ' active window keeps its hint and an inactive one does not gain it.
                If InStr(Me.Text, "Press Space", CompareMethod.Text) > 0 Then
                    Call SetTextForm(" " + Trim(Controller.Caption) + " " + Trim(Controller.FullName) + StatusMarket + " - (Press Space Bar For Enter Symbol)")
                Else
                    Call SetTextForm(" " + Trim(Controller.Caption) + " " + Trim(Controller.FullName) + StatusMarket)
                End If
            Else
                ' Without permission for this feature only the caption is shown, with no name or
                ' status.
                Call SetTextForm(" " + Trim(Controller.Caption))
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Creates and configures the display control; the order matters because trading-hour wording
    ''' is set before the URL, and the flag lists are built before the market data handed over
    ''' below.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            Me.wcBidOfferTFEX1 = New TorneRel.Windows.Forms.ThreeBestBidOffer.wcThreeBBO()
            Me.wcBidOfferTFEX1.Name = "wcBidOffer1"
            ' Web service connection settings are copied from the shared config before the URL is
            ' assigned.
            Me.wcBidOfferTFEX1.KeyAuth = MainConfig.UserID
            Me.wcBidOfferTFEX1.SetIProxy = MainConfig.Myproxy
            Me.wcBidOfferTFEX1.SetMyHttpVersion = MainConfig.ProtocalVersion
            Me.wcBidOfferTFEX1.SetMyKeepAlive = MainConfig.KeepAlive
            Me.wcBidOfferTFEX1.SetMySoapVersion = MainConfig.SoapVersion
            Me.wcBidOfferTFEX1.SetMyTimeOut = MainConfig.TimeoutWS
            Call SetGetTradingHours()
            Me.wcBidOfferTFEX1.URL = MainConfig.WebService

            Me.wcBidOfferTFEX1.SymbolListSet = arrSymbolListSet
            Me.wcBidOfferTFEX1.SymbolListTfex = arrSymbolListTfex

            Me.wcBidOfferTFEX1.ContextMenuStrip = Me.ContextMenuStrip1
            Me.wcBidOfferTFEX1.Dock = DockStyle.Fill
            Me.AddControl(Me.wcBidOfferTFEX1)
            ' RefControl is what Active focuses and uses as the active control.
            Me.RefControl = wcBidOfferTFEX1
            Call MyBase.AddContextMenu()

            'Request Histories
            Call GetRightBenefit() 'Fix ticket 82947
            Call GetHistories()
            Me.wcBidOfferTFEX1.TimeServer = MainConfig.DateTimeServer
            ' Arguments are passed as given to the base class queue set-up.
            Me.UseQueue(1, False)

            Me.wcBidOfferTFEX1.SupportOrderBookState = GetFlagSupportOrderBookState()
            ' These shared dictionaries may still be Nothing here;
            ' wcBidOfferTFEX1_UpdateMarketStatusSET fills them from the control's own data the
            ' first time.
            Me.wcBidOfferTFEX1.MarketStatusSET = dictMarketStatusSET
            Me.wcBidOfferTFEX1.FlagDesc = dictFlagSET
            Me.wcBidOfferTFEX1.oListOfSymbolDR = arrListOfSymbolDR
            Me.wcBidOfferTFEX1.oListOfSymbolDRx = arrListOfSymbolDRx
            Me.wcBidOfferTFEX1.DisplayOrderBookState = GetFlagDisplayColumnOrderBookState()

            ' The combo box is registered for colour handling only when the user is authorized.
            AddSetColorControls()

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Replaces ControlComboBoxs with a new list holding only this control's combo box.
    ''' </summary>
    Private Sub AddSetColorControls()
        Try
            If Authorize Then
                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcBidOfferTFEX1.ComboBox)
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the symbol combo box and its autocomplete source from current permissions, then
    ''' makes sure the flag lists are loaded.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()
        Try
            If wcBidOfferTFEX1 Is Nothing Then Exit Sub

            wcBidOfferTFEX1.ComboBox.Items.Clear()

            ' The autocomplete source follows the permission mix: both permissions use the
            ' combined list, one alone uses its own list, and neither leaves the source as it was.
            If dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) AndAlso dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then
                wcBidOfferTFEX1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSetAndTFEX
            ElseIf dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) Then
                wcBidOfferTFEX1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceSet
            ElseIf dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then
                wcBidOfferTFEX1.ComboBox.AutoCompleteCustomSource = AutoCPCustomSourceTFEX
            End If

            If dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) Then
                ' ExcludeDW other than "N" switches to the SET/MAI list that leaves out DW
                ' symbols.
                If MainGeneral.ExcludeDW = "N" Then
                    wcBidOfferTFEX1.ComboBox.Items.AddRange(arrSymbolListSet.ToArray())
                Else
                    wcBidOfferTFEX1.ComboBox.Items.AddRange(arrSymbolListSetMaiExcludeDW.ToArray())
                End If
            End If

            If dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then
                wcBidOfferTFEX1.ComboBox.Items.AddRange(arrListTfexFutureSymbol.ToArray())
                wcBidOfferTFEX1.ComboBox.Items.AddRange(arrListTfexOptionSymbol.ToArray())
            End If

            ' An empty list means it was never filled, so it is built now; otherwise the existing
            ' list is handed to the control again.
            If arrRightBenefit.Count = 0 Then
                GetRightBenefit()
            Else
                wcBidOfferTFEX1.arrRightBenefit = arrRightBenefit
            End If
            If arrSign.Count = 0 Then
                GetHistories()
            Else
                wcBidOfferTFEX1.arrSign = arrSign
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Setting the controller while authorized immediately runs LoadTemplate, which uses
    ''' wcBidOfferTFEX1 without a null check, so NewControl has to have created the control first or
    ''' the error is only logged.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            If (Authorize) Then LoadTemplate()
        End Set
    End Property

    Public Overrides Sub LoadTemplate()
        Dim Symbol As String
        Try
            ' The saved symbol is kept only if it belongs to a known SET or TFEX list and the
            ' matching permission exists; otherwise it is blanked.
            Symbol = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Nothing)
            'Initialize ETF Unit Funds
            InitialETFFunds()
            If arrSymbolListSet.Contains(Symbol) Then
                If Not dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) Then Symbol = ""
            ElseIf arrListTfexFutureSymbol.Contains(Symbol) OrElse arrListTfexOptionSymbol.Contains(Symbol) Then
                If Not dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then Symbol = ""
            Else
                Symbol = ""
            End If

            ' Controller.InitialValue is used as given when the saved symbol was blanked or
            ' missing; it is not checked against the lists or permissions.
            If Symbol = "" AndAlso Controller.InitialValue <> "" Then Symbol = Controller.InitialValue
            If Symbol <> "" Then
                wcBidOfferTFEX1.SymbolList = Symbol
            Else
                Dim BidOfferTypeValue As String = Controller.GetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFER_TYPE, Nothing)
                If BidOfferTypeValue <> "" Then
                    ' The saved type must be numeric; CInt throws otherwise, the error is logged
                    ' and the rest of this method, including LoadControl, is skipped.
                    wcBidOfferTFEX1.BidOfferType = CInt(BidOfferTypeValue)
                Else
                    ' With no symbol and no saved type the window opens in TFEX mode.
                    wcBidOfferTFEX1.BidOfferType = enumBidOfferType.TFEX
                End If
                ' The chosen type is written back and the symbol parameter cleared, so the next
                ' load opens the same board with no symbol.
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFER_TYPE, wcBidOfferTFEX1.BidOfferType)
                Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, "")
                Call AssignParameter()
            End If

            Call SetTimeHilightPoBg()
            Call InitialDisplayPOVolume()
            wcBidOfferTFEX1.dictIPO = dictIPO
            ' LoadControl runs last so the symbol, type, PO settings and IPO data set above are
            ' all in place.
            wcBidOfferTFEX1.LoadControl()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetTimeHilightPoBg()
        Try
            If wcBidOfferTFEX1 Is Nothing Then Exit Sub
            Dim strTime As String = GetTimeHilightPOBg()
            If strTime <> "" Then
                ' The highlight time from GetTimeHilightPOBg is decoded before use; an empty value
                ' leaves the control's setting unchanged.
                wcBidOfferTFEX1.SetTimeDisplayPOBgSET(Decode(strTime))
            End If
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub InitialDisplayPOVolume()
        Try
            ' Reset to False first so losing the permission switches the PO volume display off on
            ' reload.
            wcBidOfferTFEX1.DisplayPOVol = False
            If dictPermission.ContainsKey(FeatureType.SupportPOVolume) Then wcBidOfferTFEX1.DisplayPOVol = True
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Picks the permission record by symbol when one is given (from the GetParameter event), else
    ''' by the current board type, and applies its BBO_NUM and DISPLAY_BUYSELL values.
    ''' </summary>
    Private Sub AssignParameter(Optional Symbol As String = "")

        Dim objPer As clsPermission = Nothing
        Dim ExistParameter As Boolean = False
        Try
            If Symbol <> "" Then
                ' A symbol in neither list, or without the matching permission, leaves objPer
                ' Nothing, so only the default depth below is applied.
                If arrSymbolListSet.Contains(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) Then
                    objPer = dictPermission(FeatureType.ThreeBestBidOffer)
                ElseIf arrSymbolListTfex.Contains(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then
                    objPer = dictPermission(FeatureType.ThreeBestBidOfferTFEX)
                End If
            Else
                If wcBidOfferTFEX1.BidOfferType = enumBidOfferType.SET AndAlso dictPermission.ContainsKey(FeatureType.ThreeBestBidOffer) Then
                    objPer = dictPermission(FeatureType.ThreeBestBidOffer)
                ElseIf wcBidOfferTFEX1.BidOfferType = enumBidOfferType.TFEX AndAlso dictPermission.ContainsKey(FeatureType.ThreeBestBidOfferTFEX) Then
                    objPer = dictPermission(FeatureType.ThreeBestBidOfferTFEX)
                End If
            End If

            If objPer IsNot Nothing Then
                Dim strParameter As String
                ' Buy/sell display is switched off before the loop, so it stays off unless a
                ' parameter value is exactly "Y".
                wcBidOfferTFEX1.DisplayBuySell = False
                For i As Integer = 0 To objPer.ParamList.Count - 1
                    strParameter = objPer.ParamList(i).Name.ToUpper

                    If strParameter = ParameterString.BBO_NUM.ToString.ToUpper Then
                        If IsNumeric(objPer.ParamList(i).Value) Then
                            ' A non-numeric BBO_NUM is ignored; if several entries are present the
                            ' last numeric one wins.
                            wcBidOfferTFEX1.Parameter = objPer.ParamList(i).Value
                            ExistParameter = True
                        End If

                    ElseIf strParameter = ParameterString.DISPLAY_BUYSELL.ToString.ToUpper Then
                        If objPer.ParamList(i).Value = "Y" Then
                            wcBidOfferTFEX1.DisplayBuySell = True
                        ElseIf objPer.ParamList(i).Value = "N" Then
                            wcBidOfferTFEX1.DisplayBuySell = False
                        End If

                    End If

                Next
            End If

            If Not ExistParameter Then
                ' Default depth of 5 when no numeric BBO_NUM was found or no permission record
                ' matched.
                wcBidOfferTFEX1.Parameter = 5
            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Overrides Sub UpdateDisplayVolume()
        ' Each Update method maps a global option through ConvertFlagOption and does nothing
        ' before the control exists.
        If wcBidOfferTFEX1 IsNot Nothing Then wcBidOfferTFEX1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
    End Sub

    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        MyBase.ContextMenuStrip1_ItemClicked(sender, e)
    End Sub

    Overrides Sub UpdateFlash()
        If wcBidOfferTFEX1 IsNot Nothing Then
            wcBidOfferTFEX1.Flash = ConvertFlagOption(MainGeneral.Flash)
            ' Both price flash and bid/offer volume flash follow the single global flash option.
            wcBidOfferTFEX1.FlashBidOffVol = ConvertFlagOption(MainGeneral.Flash)
        End If
    End Sub

    Overrides Sub UpdateAutoComplete()
        If wcBidOfferTFEX1 IsNot Nothing Then wcBidOfferTFEX1.AutoComplete = ConvertFlagOption(MainGeneral.AutoComplete)
    End Sub

    ''' <summary>
    ''' Re-applies the controller's saved appearance and link settings to the control and context
    ''' menu.
    ''' </summary>
    Overrides Sub RefreshProperties()
        Dim TS As ToolStripItem
        Try
            If wcBidOfferTFEX1 Is Nothing Then Exit Sub

            UpdateDisplayVolume()
            UpdateFlash()

            ' Colours are stored as HTML colour strings; an unparsable one makes FromHtml throw
            ' and the remaining settings in this method are skipped.
            wcBidOfferTFEX1.FlashColor = ColorTranslator.FromHtml(Controller.FlashColor)
            wcBidOfferTFEX1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcBidOfferTFEX1.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            wcBidOfferTFEX1.FontSize = CInt(Controller.FontSize)
            wcBidOfferTFEX1.FontName = Controller.FontName
            wcBidOfferTFEX1.BidOffVolUpColor = BidOffVolUpColor
            wcBidOfferTFEX1.BidOffVolDownColor = BidOffVolDownColor
            Me.FormLink = Controller.Link1
            Me.FormLink2 = Controller.Link2
            Me.FormLink3 = Controller.Link3
            Me.FormLink4 = Controller.Link4


            ' Menu items are matched by their text; an enabled link shows image 3 of ImageList1
            ' and a disabled one shows no image.
            For Each TS In Me.LinkToolStripMenuItem.DropDownItems
                Select Case TS.Text
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_1
                        If Me.FormLink Then
                            TS.Image = Me.ImageList1.Images.Item(3)
                        Else
                            TS.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_2
                        If Me.FormLink2 Then
                            TS.Image = Me.ImageList1.Images.Item(3)
                        Else
                            TS.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_3
                        If Me.FormLink3 Then
                            TS.Image = Me.ImageList1.Images.Item(3)
                        Else
                            TS.Image = Nothing
                        End If
                    Case My.Resources.resContextMenu.TEXT_MENU_LINK_4
                        If Me.FormLink4 Then
                            TS.Image = Me.ImageList1.Images.Item(3)
                        Else
                            TS.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies every colour from the shared MainColor set onto the control.
    ''' </summary>
    Overrides Sub UpdateColor()
        Try
            If wcBidOfferTFEX1 Is Nothing Then Exit Sub

            With wcBidOfferTFEX1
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
                .FontHeaderColor = MainColor.FontHeader
                .SubHeaderColor = MainColor.SubHeaderBg
                .POBgColor = MainColor.HilightPO
                .BidOffVolUpColor = BidOffVolUpColor
                .BidOffVolDownColor = BidOffVolDownColor
            End With

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        ' Called outside the Try so the base colours are still updated when copying to the control
        ' fails.
        MyBase.UpdateColor()
    End Sub

    Private Sub wcBidOfferTFEX1_Activated() Handles wcBidOfferTFEX1.Activated
        Call Me.Active()
    End Sub

    ''' <summary>
    ''' Maps a double-clicked cell (Row, Col) to an action; clicks with an empty symbol or any other
    ''' cell do nothing.
    ''' </summary>
    Private Sub wcBidOfferTFEX1_DoubleClickColumn(Symbol As String, Row As Integer, Col As Integer, Flag As String, CommID As String) Handles wcBidOfferTFEX1.DoubleClickColumn
        If Symbol <> "" AndAlso Col = 2 AndAlso Row = 2 Then
            'Open Graph
            mdiPortal.OpenGraph(Symbol)
        ElseIf Symbol <> "" AndAlso Col = 3 AndAlso Row = 2 Then  'Fix ticket 11256
            ' The first enabled link in order 1 to 4 is used. With none enabled, LinkModuleNumber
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
                ' RunWorkerAsync throws if the worker is still running, so a click made while it
                ' is busy is dropped; the argument is board and symbol, e.g. "TFEX;ABC".
                If Not mdiPortal.bgWorkerSendSymbolLink.IsBusy Then
                    Dim strTemp As String = ""
                    If wcBidOfferTFEX1.BidOfferType = enumBidOfferType.SET Then
                        strTemp = "SET"
                    ElseIf wcBidOfferTFEX1.BidOfferType = enumBidOfferType.TFEX Then
                        strTemp = "TFEX"
                    End If
                    mdiPortal.bgWorkerSendSymbolLink.RunWorkerAsync(strTemp + ";" + Symbol.Trim)
                End If
            End If
        ElseIf Symbol <> "" AndAlso Row = 4 AndAlso Col = 3 Then
            Call OpenStockFocus(Symbol, Flag, CommID)
        ElseIf Symbol <> "" AndAlso Row = 10 AndAlso Col = 8 Then
            ' The summary window opened depends on the board type: put-through summary for SET,
            ' block-trade summary for TFEX.
            If wcBidOfferTFEX1.BidOfferType = enumBidOfferType.SET Then
                Call CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PutThroughSummary, 0, 0, 60, 90, False, "", False)
            ElseIf wcBidOfferTFEX1.BidOfferType = enumBidOfferType.TFEX Then
                Call CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BlockTradeSummary, 0, 0, 60, 90, False, "", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the history page when any flag code is in arrSign and the right-benefit page when any
    ''' is in arrRightBenefit; both can open for one click.
    ''' </summary>
    Private Sub OpenStockFocus(Symbol As String, Flag As String, CommID As String)

        Dim arrFlag() As String
        Dim strDialogName As String
        Dim i, k As Integer
        Try
            ' Angle brackets and commas become separators, e.g. "<A>,<B>" turns into ";A;;;B;" and
            ' splits to A and B plus empty entries, which are skipped.
            Flag = Trim(Flag.Replace("<", ";"))
            Flag = Trim(Flag.Replace(">", ";"))
            Flag = Trim(Flag.Replace(",", ";"))
            arrFlag = Split(Flag, ";")
            For i = 0 To arrFlag.Length - 1
                If arrFlag(i) <> "" Then
                    If arrSign.Contains(arrFlag(i)) Then
                        ' Each loop stops at its first match, so a page opens at most once however
                        ' many flags match.
                        strDialogName = MainConfig.MainWeb + "stockfocus/history.aspx?userid=" + MainConfig.UserID + "&com_id=" + CommID
                        DetectOpenLinkUrl(strDialogName)
                        Exit For
                    End If
                End If
            Next

            For k = 0 To arrFlag.Length - 1
                If arrFlag(k) <> "" Then
                    If arrRightBenefit.Contains(arrFlag(k)) Then
                        strDialogName = MainConfig.MainWeb + "stockfocus/right_benefit.aspx?userid=" + MainConfig.UserID + "&com_id=" + CommID
                        DetectOpenLinkUrl(strDialogName)
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub wcBidOfferTFEX1_Drag(Symbol As String, Color As System.Drawing.Color) Handles wcBidOfferTFEX1.Drag
        ' Drag events go straight to the main application.
        frmMainAppRef.Drag(Symbol, Color)
    End Sub

    Private Sub wcBidOfferTFEX1_GetDateTimeServer() Handles wcBidOfferTFEX1.GetDateTimeServer
        If Authorize Then
            ' The server time is refreshed only for an authorized window.
            wcBidOfferTFEX1.TimeServer = MainConfig.DateTimeServer
        End If
    End Sub

    Private Sub wcBidOfferTFEX1_GetParameter(Symbol As String) Handles wcBidOfferTFEX1.GetParameter
        ' The control asks for parameters when its symbol changes, so the depth and buy/sell
        ' settings follow the new symbol's board.
        Call AssignParameter(Symbol)
    End Sub

    Private Sub wcBidOfferTFEX1_GetUnderLying(Symbol As String) Handles wcBidOfferTFEX1.GetUnderLying
        ' Symbols missing from dicTFEXALL, or an unloaded dictionary, leave the underlying and
        ' instrument type unchanged.
        If Symbol <> "" AndAlso dicTFEXALL IsNot Nothing Then
            If dicTFEXALL.ContainsKey(Symbol) Then
                wcBidOfferTFEX1.UnderlyingId = dicTFEXALL(Symbol).UnderLying
                wcBidOfferTFEX1.InstrumentTypeId = dicTFEXALL(Symbol).InStrumentTypeID
            End If
        End If
    End Sub

    Private Sub wcBidOfferTFEX1_ItemChange(Symbol As String, BidOfferType As enumBidOfferType) Handles wcBidOfferTFEX1.ItemChange
        ' Persists the chosen symbol and type so LoadTemplate restores them next time.
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_SYMBOL_LIST, Symbol)
        Controller.SetParameter(My.Resources.resModuleProperty.TEXT_BIDOFFER_TYPE, wcBidOfferTFEX1.BidOfferType)
    End Sub

    Private Sub wcPriceTfex1_LoadComplete(Symbol As String, TypeSymbol As String) Handles wcBidOfferTFEX1.LoadComplete
        ' The base LoadComplete gets the symbol as passed; the trimmed, upper-case copy only
        ' decides whether to switch the feature type.
        LoadComplete(Symbol, TypeSymbol)
        Symbol = Symbol.Trim.ToUpper
        If Symbol <> "" Then
            ' A TypeSymbol of "SET" selects the SET feature; any other value selects the TFEX
            ' feature, which changes the permission used for the title.
            If TypeSymbol.Trim = "SET" Then
                Controller.FeatureTypeId = FeatureType.ThreeBestBidOffer
            Else
                Controller.FeatureTypeId = FeatureType.ThreeBestBidOfferTFEX
            End If
        End If
    End Sub

    Private Sub wcBidOfferTFEX1_MouseLeaveColumn(bTooltimActive As Boolean) Handles wcBidOfferTFEX1.MouseLeaveColumn
        Try
            If wcBidOfferTFEX1 Is Nothing Then Exit Sub
            mdiPortal.MouseLeaveColumn(bTooltimActive)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub

    Private Sub wcBidOfferTFEX1_MouseOverColumn(strColumn As String) Handles wcBidOfferTFEX1.MouseOverColumn
        Try
            If wcBidOfferTFEX1 Is Nothing Then Exit Sub
            mdiPortal.MouseOverColumn(wcBidOfferTFEX1.PictureBox, strColumn)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Shows the bid/offer volume for the symbol, re-targeting the template's existing volume
    ''' window when its ID matches, else opening a new one.
    ''' </summary>
    Private Sub wcBidOfferTFEX1_OpenBidOffPVol(Symbol As String) Handles wcBidOfferTFEX1.OpenBidOffPVol
        Dim strUniqId As String
        If Symbol = "" Then Exit Sub

        Try
            If Symbol <> "" Then
                strUniqId = TemplateList.GetTemplateByName(Controller.ParentTemplate()).UniqID_BidVol

                ' SET symbols need the SET volume permission; any other symbol falls to the TFEX
                ' branch, and with neither permission nothing opens.
                If dicSET.ContainsKey(Symbol) AndAlso dictPermission.ContainsKey(FeatureType.BidOfferVolume) Then
                    If strUniqId = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol + ":", False)
                    Else
                        Try
                            For Each objController As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate()).Windows
                                If objController.FormID = strUniqId Then
                                    ' The matching window is retargeted and activated and the
                                    ' method leaves, so no second window is created.
                                    CType(objController.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType(objController.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolume, 5, 5, 50, 50, False, Symbol + ":", False)
                    End If
                ElseIf dictPermission.ContainsKey(FeatureType.BidOfferVolumeTFEX) Then
                    If strUniqId = "" Then
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol + ":", False)
                    Else
                        Try
                            For Each objController As ModuleController In TemplateList.GetTemplateByName(Controller.ParentTemplate()).Windows
                                If objController.FormID = strUniqId Then
                                    CType(objController.Form, BidOfferVol).wcBidOfferVol1.SymbolList = Symbol
                                    CType(objController.Form, BidOfferVol).Active()
                                    Exit Sub
                                End If
                            Next
                        Catch ex As Exception
                        End Try
                        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVolumeTFEX, 5, 5, 50, 50, False, Symbol + ":", False)
                    End If
                End If

            End If

        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcBidOfferTFEX1_OpenWith(Symbol As String) Handles wcBidOfferTFEX1.OpenWith
        ' Net profit, dividend and fundamental menu items are enabled only for symbols found in
        ' dicSET after trimming and upper-casing.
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

    Private Sub wcBidOfferTFEX1_SendBidOff(Symbol As String, Value As String, Type As String) Handles wcBidOfferTFEX1.SendBidOff
        Try
            ' Passes the clicked price side to the trading entry window; an empty symbol sends
            ' nothing.
            If Symbol <> "" Then mdiPortal.SetValueToKETrade(Symbol, Value, Type)
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub wcPriceTfex1_SendErrorMsg(SubName As String, ErrorMsg As String) Handles wcBidOfferTFEX1.SendErrorMsg
        SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub wcPriceTfex1_StartGetWs(Symbol As String, TypeSymbol As String) Handles wcBidOfferTFEX1.StartGetWs
        StartGetWs(Symbol, TypeSymbol)
    End Sub

    Protected Overrides Sub AddContextMenu()
        MyBase.AddContextMenu()
    End Sub

    ''' <summary>
    ''' Splits the semicolon list held in strRet into codes, strips angle brackets and spaces, and
    ''' appends each to arrSign; a value containing "exception" adds nothing.
    ''' </summary>
    Private Sub SignHistoryReturnComplete(Optional strRet As String = "")

        strRet = "NP;SP;DS;H;CM;NC;ST;P;C;CB;CS;CF;CC;NM1;NM2;NM;Z;T;N;FH"

        If InStr(strRet, "exception") <= 0 Then
            Dim arrSplit() As String = Nothing
            arrSplit = Split(strRet, ";")
            Dim strVal As String = ""

            For i As Integer = 0 To arrSplit.Length - 1
                strVal = Trim(arrSplit(i))
                strVal = Trim(strVal.Replace("<", ""))
                strVal = Trim(strVal.Replace(">", ""))
                ' Entries are appended, not replaced, so this relies on BackGroundProcess calling
                ' it only while arrSign is empty.
                arrSign.Add(strVal)
                wcBidOfferTFEX1.arrSign = arrSign
            Next

        End If
    End Sub

    ''' <summary>
    ''' Same parsing as SignHistoryReturnComplete, filling arrRightBenefit from its semicolon list.
    ''' </summary>
    Private Sub RightBenefitReturnComplete(Optional strRet As String = "")

        strRet = "XD;XR;XW;XS;XT;XI;XP;XA;XE;XM;XN;XB"

        Dim arrSplit() As String = Nothing
        If InStr(strRet, "exception") <= 0 Then
            arrSplit = Split(strRet, ";")
            Dim strVal As String = ""

            For i As Integer = 0 To arrSplit.Length - 1
                strVal = Trim(arrSplit(i))
                strVal = Trim(strVal.Replace("<", ""))
                strVal = Trim(strVal.Replace(">", ""))
                arrRightBenefit.Add(strVal)
                wcBidOfferTFEX1.arrRightBenefit = arrRightBenefit
            Next
        End If

    End Sub

    ''' <summary>
    ''' Wraps the list build so any error is logged instead of reaching the caller.
    ''' </summary>
    Private Sub GetRightBenefit()
        Try
            Call RightBenefitReturnComplete()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub GetHistories()
        Try
            Call SignHistoryReturnComplete()
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' When shown with no symbol, sets the caption for the board type and reports an empty load so
    ''' the title matches the board.
    ''' </summary>
    Private Sub BidOfferTFEX_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If wcBidOfferTFEX1 IsNot Nothing AndAlso wcBidOfferTFEX1.SymbolList = "" Then
            Dim strTemp As String = ""
            If wcBidOfferTFEX1.BidOfferType = enumBidOfferType.SET Then
                strTemp = "SET"
                Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_NORMAL
            Else
                strTemp = "TFEX"
                Controller.Caption = My.Resources.resWindow.TEXT_WND_BIDOFFER_TFEX
            End If

            LoadComplete("", strTemp)
        End If
    End Sub

    ''' <summary>
    ''' Brings the window forward, marks it current in the active template and rebuilds its title
    ''' with the "Press Space" hint.
    ''' </summary>
    Overrides Sub Active()
        Dim StatusMarket As String
        Try
            MyBase.Active()
            StatusMarket = ""

            Try
                ' A locked window is not brought to front or given focus; errors here are
                ' swallowed so activation continues.
                If Not Locked Then
                    Me.BringToFront()
                    If RefControl IsNot Nothing Then Me.ActiveControl = CType(RefControl, UserControl) 'Fix ticket 105415
                End If
            Catch ex As Exception

            End Try

            Try
                If TemplateList.ActiveTemplate.booCreateTemplateSuccess Then
                    MainActiveStatus = True
                End If
            Catch ex As Exception

            End Try

            ' Colours are repainted only when the window was not already in active colours, or
            ' when active and inactive colours are the same.
            If FormColor <> MainColor.ActiveFormColor OrElse MainColor.ActiveFormColor = MainColor.DeActiveFormColor Then
                FormColor = MainColor.ActiveFormColor
                FontColor = MainColor.TitleFontColor
                If RefControl IsNot Nothing Then RefControl.focus()
                Me.Invalidate()
            End If
            If TemplateList.ActiveTemplate IsNot Nothing Then
                If TemplateList.ActiveTemplate.CurrentForm IsNot Controller Then
                    TemplateList.ActiveTemplate.SetCurrentForm(Controller)
                Else
                    ' If this form is already current the method stops here, so the title and
                    ' hotkey below are not redone.
                    Exit Sub
                End If
            End If
            BorderColor = MainColor.BorderFormColor

            ' While the title shows "Loading" or "Wait" it is left alone.
            If InStr(Me.Text, "Loading") > 0 OrElse InStr(Me.Text, "Wait") > 0 Then Exit Sub
            Select Case FeatureTypeID
                Case FeatureType.PriceNormal, FeatureType.PriceTFEX, FeatureType.Warrant, FeatureType.StockInfoAnalysis, FeatureType.Fundamental, FeatureType.Graph, FeatureType.PortfolioSET, FeatureType.PortfolioTFEX, FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX, FeatureType.VolumeAnalysis, FeatureType.VolumeAnalysisTFEX, FeatureType.TradeLog, FeatureType.TradLogTFEX, FeatureType.Form246_2, FeatureType.ImpactStock, FeatureType.NetProfileAnalysis, FeatureType.DividendAnalysis, FeatureType.ShortFinancialAnalysis, FeatureType.PriceANDFundamental, FeatureType.PriceHighLow, FeatureType.PriceMAI, FeatureType.PriceSector, FeatureType.PriceSET100, FeatureType.PriceSET50, FeatureType.PriceSETHD, FeatureType.PriceSETTHSI, FeatureType.PriceSETCLMV, FeatureType.PriceSETWB, FeatureType.Forecast, FeatureType.OptionQuoteTFEX, FeatureType.SectorIndex, FeatureType.ThreeBestBidOffer, FeatureType.ThreeBestBidOfferTFEX, FeatureType.PriceSETAdvance
                    If dictPermission.ContainsKey(FeatureTypeID) Then
                        StatusMarket = Trim(wcBidOfferTFEX1.GetMarketSETStatusDesc() + " " + strStatusTfex)
                        If StatusMarket <> "" Then StatusMarket = " " + StatusMarket

                        Call SetTextForm(" " + Trim(Controller.Caption) + " " + Trim(Controller.FullName) + StatusMarket + " - (Press Space Bar For Enter Symbol)")
                    Else
                        Call SetTextForm(" " + Trim(Controller.Caption))
                    End If

                    ' The hotkey is registered on the portal only while the window is docked (not
                    ' top-level), and removed when it is floating.
                    If Not Me.TopLevel Then
                        RegisterHotKey(mdiPortal.Handle)
                    Else
                        UnregisterHotKey(mdiPortal.Handle)
                    End If
                    Exit Sub
                ' Browser-type windows take the page title, or "_blank" when empty, and focus the
                ' page's active element; errors fall through silently.
                Case FeatureType.SmartBrowser, FeatureType.tordaNoTrade, FeatureType.Bond, FeatureType.RPRates, FeatureType.LoanRates, FeatureType.DepositRates, FeatureType.InterBankRates
                    Try
                        mdiPortal.SelectTabControlBrowser(Controller)

                        If Controller.WebTitle = "" Then
                            SetTextForm("_blank")
                        Else
                            SetTextForm(Controller.WebTitle)
                        End If

                        Dim WB As TorneRel.Windows.Forms.WebBrowserExtend.clsExtendedWebBrowser = CType(RefControl, TorneRel.Windows.Forms.WebBrowserExtend.wcWebBrowserExtended).WebBrowser1
                        If WB IsNot Nothing AndAlso WB.Document IsNot Nothing Then
                            WB.Document.ActiveElement.Focus()
                        End If
                        Exit Sub
                    Catch ex As Exception

                    End Try
                Case Else
                    If Authorize Then

                        Call SetTextForm(" " + Trim(Controller.Caption) + Trim(Controller.FullName) + " " + strStatusTfex)

                        If Not Me.TopLevel Then
                            RegisterHotKey(mdiPortal.Handle)
                        Else
                            UnregisterHotKey(mdiPortal.Handle)
                        End If
                    End If
            End Select
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Switches to inactive colours and rebuilds the title without the "Press Space" hint; nothing
    ''' happens if already inactive.
    ''' </summary>
    Overrides Sub Deactive()
        'Fix ticket 113888
        Dim StatusMarket As String
        If Me.FormColor <> MainColor.DeActiveFormColor Then
            Me.FormColor = MainColor.DeActiveFormColor
            Me.FontColor = MainColor.TitleFontColor
            Me.Invalidate()

            StatusMarket = ""
            Try
                If InStr(Me.Text, "Loading") > 0 OrElse InStr(Me.Text, "Wait") > 0 Then Exit Sub
                Select Case FeatureTypeID
                    Case FeatureType.PriceNormal, FeatureType.PriceTFEX, FeatureType.Warrant, FeatureType.StockInfoAnalysis, FeatureType.Fundamental, FeatureType.Graph, FeatureType.PortfolioSET, FeatureType.PortfolioTFEX, FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX, FeatureType.VolumeAnalysis, FeatureType.VolumeAnalysisTFEX, FeatureType.TradeLog, FeatureType.TradLogTFEX, FeatureType.Form246_2, FeatureType.ImpactStock, FeatureType.NetProfileAnalysis, FeatureType.DividendAnalysis, FeatureType.ShortFinancialAnalysis, FeatureType.PriceANDFundamental, FeatureType.PriceHighLow, FeatureType.PriceMAI, FeatureType.PriceSector, FeatureType.PriceSET100, FeatureType.PriceSET50, FeatureType.PriceSETHD, FeatureType.PriceSETTHSI, FeatureType.PriceSETWB, FeatureType.PriceSETCLMV, FeatureType.Forecast, FeatureType.OptionQuoteTFEX, FeatureType.SectorIndex, FeatureType.ThreeBestBidOffer, FeatureType.ThreeBestBidOfferTFEX
                        If dictPermission.ContainsKey(FeatureTypeID) Then
                            StatusMarket = Trim(wcBidOfferTFEX1.GetMarketSETStatusDesc() + " " + strStatusTfex)
                            If StatusMarket <> "" Then StatusMarket = " " + StatusMarket

                            Call SetTextForm(" " + Trim(Controller.Caption) + " " + Trim(Controller.FullName) + StatusMarket)
                        Else
                            Call SetTextForm(" " + Trim(Controller.Caption))
                        End If

                        ' Argument passed as given to the base PressHotKey for listed feature
                        ' types only; others just keep the colour change.
                        PressHotKey(300)
                        Exit Sub
                End Select

            Catch ex As Exception
                AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
            End Try
        End If
    End Sub

    Private Sub wcBidOfferTFEX1_UpdateMarketStatusSET(dictTempMarketStatus As Dictionary(Of String, String), dictTempFlagDesc As Dictionary(Of String, String)) Handles wcBidOfferTFEX1.UpdateMarketStatusSET
        Try
            ' Fills the shared market status and flag dictionaries only when they are still
            ' Nothing, so the first control to report them sets them for all windows.
            If dictMarketStatusSET Is Nothing AndAlso dictTempMarketStatus IsNot Nothing Then dictMarketStatusSET = dictTempMarketStatus
            If dictFlagSET Is Nothing AndAlso dictTempFlagDesc IsNot Nothing Then dictFlagSET = dictTempFlagDesc
        Catch ex As Exception
            AddErrorToLog(Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + Reflection.MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
