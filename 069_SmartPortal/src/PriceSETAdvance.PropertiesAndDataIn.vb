' Partial form class that builds a wcPriceSETAdvance price control, pushes user settings and
' permission-driven options into it, and filters incoming market messages before they reach the
' base form. NewControl creates and configures the control and sets its SET and TFEX permission
' flags. RefreshProperties, SetGetAtoAtcTime and the smaller Initial and Get helpers later copy
' colours, link flags and display texts onto that same control. DataInText relies on those
' permission flags and on the control's page symbol lists to decide whether a message is passed on
' to MyBase.DataInText. Every method catches its own exceptions and writes them to the log through
' mdlFunctions.AddErrorToLog instead of rethrowing.
Imports TorneRel.Windows.Forms
Imports System.Threading.Thread
Imports STOCKCHARTXLib
Imports TorneRel.Libraries.WebServiceTemplate
Imports SmartPortal.My.Resources

Partial Public Class PriceSETAdvance
    Inherits frmMainModule


    ''' <summary>
    ''' Reapplies the current Controller settings to the built control and does nothing until
    ''' NewControl has created wcPriceSETAdvance1. Colours are stored as HTML colour strings and
    ''' converted with ColorTranslator.FromHtml, so an unparsable string throws and is logged below;
    ''' the properties set before it stay applied and everything after it, including the menu icons,
    ''' is skipped.
    ''' </summary>
    Public Overrides Sub RefreshProperties()
        Try
            If (wcPriceSETAdvance1 Is Nothing) Then Return


            UpdateDisplayVolume()
            UpdateFlash()
            wcPriceSETAdvance1.FlashColor = ColorTranslator.FromHtml(Controller.FlashColor)
            wcPriceSETAdvance1.BgColor = ColorTranslator.FromHtml(Controller.BgColor)
            wcPriceSETAdvance1.GridColor = ColorTranslator.FromHtml(Controller.GridColor)
            wcPriceSETAdvance1.FontSize = Controller.FontSize
            wcPriceSETAdvance1.FontName = Controller.FontName
            wcPriceSETAdvance1.BidOffVolUpColor = BidOffVolUpColor
            wcPriceSETAdvance1.BidOffVolDownColor = BidOffVolDownColor

            ' The four link flags are cached on the form and then mirrored into the Link menu,
            ' where each entry shows image 3 of ImageList1 only while its link flag is True.
            FormLink = Controller.Link1
            FormLink2 = Controller.Link2
            FormLink3 = Controller.Link3
            FormLink4 = Controller.Link4

            For Each item As ToolStripItem In LinkToolStripMenuItem.DropDownItems
                ' Items are matched by their displayed text against the resource strings, so an
                ' item whose text equals none of the four resource values keeps its current image.
                Select Case item.Text
                    Case resContextMenu.TEXT_MENU_LINK_1
                        If FormLink Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_2
                        If FormLink2 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_3
                        If FormLink3 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                    Case resContextMenu.TEXT_MENU_LINK_4
                        If FormLink4 Then
                            item.Image = ImageList1.Images(3)
                        Else
                            item.Image = Nothing
                        End If
                End Select
            Next

        Catch ex As Exception
            ' The log entry is built from the declaring type, the method signature, the exception
            ' message and the line number taken from the exception.
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Resets DisplayPOVolume to False first, so the result depends only on whether the permission
    ''' dictionary has a SupportPOVolume entry: present gives True, absent gives False.
    ''' </summary>
    Private Sub InitialDisplayPOVolume()
        Try

            wcPriceSETAdvance1.DisplayPOVolume = False

            If (dictPermission.ContainsKey(FeatureType.SupportPOVolume)) Then
                wcPriceSETAdvance1.DisplayPOVolume = True
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Turns on SupportDisplay10BidOfferSET when the PriceSETAdvance permission carries
    ''' SUPPORT_BIDOFFER_SET_10_SPREAD equal to Y after trimming and upper-casing, so " y " also
    ''' counts. Any other value, an empty value or a missing permission leaves the property as it
    ''' was, because this method only ever assigns True.
    ''' </summary>
    Private Sub GetSupportDisplay10BidOfferSET()
        Dim SupportFeature As String = ""
        Try
            If (dictPermission.ContainsKey(FeatureType.PriceSETAdvance)) Then
                SupportFeature = GetValuePermission(FeatureType.PriceSETAdvance, "SUPPORT_BIDOFFER_SET_10_SPREAD")
                ' A Nothing result becomes an empty string so the Trim and ToUpper calls below
                ' cannot throw on it.
                If SupportFeature Is Nothing Then
                    SupportFeature = ""
                End If
                SupportFeature = SupportFeature.Trim.ToUpper
                If (SupportFeature <> "") Then
                    If SupportFeature = "Y" Then
                        wcPriceSETAdvance1.SupportDisplay10BidOfferSET = True
                    End If
                End If
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Filters a message in two stages before handing it to MyBase.DataInText: first by symbol
    ''' against the control's pages, then by message type against the IsPermissionSET and
    ''' IsPermissionTFEX flags set in NewControl.
    ''' </summary>
    Public Overrides Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Dim iCount As Integer
        Try
            ' Inside this inner Try, Exit Try means the symbol is accepted and Exit Sub means the
            ' message is dropped. An exception here is swallowed and the message falls through to
            ' the type filter as if it had been accepted.
            Try
                If CheckMsg(MsgType) = False Then Exit Sub
                ' A symbol is accepted when it is empty, is a key or underlying symbol of any
                ' page, or contains -F. Example: with two pages and Symbol "ABC" in neither
                ' dictionary of either page, the loop runs twice and the Exit Sub after it drops
                ' the message. With no pages the loop body never runs, so every message is
                ' dropped, even one with an empty symbol.
                For iCount = 0 To wcPriceSETAdvance1.oPages.ListOfSymbols.Count - 1
                    If (Symbol <> "") Then
                        If (wcPriceSETAdvance1.oPages.ListOfSymbols(iCount).KeySymbol.ContainsKey(Symbol)) Then
                            Exit Try
                        ElseIf (wcPriceSETAdvance1.oPages.ListOfSymbols(iCount).dictUnderSymbol.ContainsKey(Symbol)) Then
                            Exit Try
                        ElseIf (InStr(Symbol, "-F", CompareMethod.Text) > 0) Then
                            Exit Try
                        End If
                    Else
                        Exit Try
                    End If
                Next
                Exit Sub
            Catch ex As Exception
            End Try
            With wcPriceSETAdvance1
                ' With neither flag set, every type this Select names is dropped here; any type it
                ' does not name continues to MyBase.
                If (.IsPermissionSET = False AndAlso .IsPermissionTFEX = False) Then
                    Select Case MsgType
                        Case "LE"
                            Exit Sub
                        Case "TPB"
                            Exit Sub
                        Case "TPS"
                            Exit Sub
                        Case "AP"
                            Exit Sub
                        Case "SS"
                            Exit Sub
                        Case "PD"
                            Exit Sub
                        Case "DC"
                            Exit Sub
                        Case "PO"
                            Exit Sub
                        Case "36"
                            Exit Sub
                        Case "3G"
                            Exit Sub
                        Case "3S"
                            Exit Sub
                        Case "3N"
                            Exit Sub
                        Case "3P"
                            Exit Sub
                        Case "3H"
                            Exit Sub
                        Case "SC"
                            Exit Sub
                        Case "TP"
                            Exit Sub
                    End Select
                Else

                    ' SET flag False with TFEX True drops this group. Example: MsgType "PO" in
                    ' that state exits here, while "3G" continues to MyBase.
                    If (.IsPermissionSET = False) Then
                        Select Case MsgType
                            Case "LE"
                                Exit Sub
                            Case "TPB"
                                Exit Sub
                            Case "TPS"
                                Exit Sub
                            Case "AP"
                                Exit Sub
                            Case "SS"
                                Exit Sub
                            Case "PD"
                                Exit Sub
                            Case "DC"
                                Exit Sub
                            Case "PO"
                                Exit Sub
                            Case "SC"
                                Exit Sub
                            Case "TP"
                                Exit Sub
                        End Select
                    Else
                        ' SET flag True with TFEX False drops this group. Example: MsgType "3G"
                        ' exits here, while "LE" continues. When both flags are True, no message
                        ' is filtered by type.
                        If (.IsPermissionTFEX = False) Then
                            Select Case MsgType
                                Case "36"
                                    Exit Sub
                                Case "3G"
                                    Exit Sub
                                Case "3S"
                                    Exit Sub
                                Case "3N"
                                    Exit Sub
                                Case "3P"
                                    Exit Sub
                                Case "3H"
                                    Exit Sub
                                Case "5P"
                                    Exit Sub
                                Case "3I"
                                    Exit Sub
                            End Select
                        End If

                    End If

                End If
            End With

            ' Only messages that passed both the symbol filter and the type filter reach the base
            ' form's handling.
            MyBase.DataInText(Text, MsgType, Symbol)
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Pushes ATO/ATC and MP times, the market status and related display texts into the control.
    ''' The times come from mdlFunctions and the texts from permission values. Each non-empty string
    ''' goes through mdlFunctions.Decode before use, and empty ones are skipped, so the control
    ''' keeps whatever it had for them.
    ''' </summary>
    Private Sub SetGetAtoAtcTime()
        Try
            If (wcPriceSETAdvance1 Is Nothing) Then Exit Sub
            Dim strSave As String = ""
            strSave = mdlFunctions.GetATOATCTIME
            If strSave <> "" Then
                wcPriceSETAdvance1.SetAtoAtoTime(mdlFunctions.Decode(strSave))
            End If

            strSave = ""
            strSave = mdlFunctions.GetMPTIME
            If strSave <> "" Then
                wcPriceSETAdvance1.SetMPTime(mdlFunctions.Decode(strSave))
            End If

            strSave = ""
            ' The market status is copied from m_SET once, at the moment this method runs.
            wcPriceSETAdvance1.CurMarketStatus = m_SET.CurMarketStatus


            ' Both the ATO/ATC text and the PO/PC wording are read only when the ATO_ATC_TIME
            ' permission exists.
            If (dictPermission.ContainsKey(FeatureType.ATO_ATC_TIME)) Then
                strSave = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_ATO_ATC")
                If (strSave <> "") Then
                    strSave = mdlFunctions.Decode(strSave)
                    wcPriceSETAdvance1.InitialDisplayATOATC(strSave)
                End If

                strSave = ""
                strSave = GetValuePermission(FeatureType.ATO_ATC_TIME, "TEXT_DISPLAY_PO_PC")
                If (strSave <> "") Then
                    strSave = mdlFunctions.Decode(strSave)
                    wcPriceSETAdvance1.InitialWordingPOPC(strSave)
                End If
            End If

            strSave = "P1;MP;1|P2;MP;1|PN;MP;1|PT;MP;1"

            ' The MP display text comes from the MP_TIME permission value; it is decoded and
            ' applied only when it is non-empty.
            strSave = mdlFunctions.GetValuePermission(FeatureType.MP_TIME, "TEXT_DISPLAY_MP")
            If (strSave <> "") Then
                wcPriceSETAdvance1.InitialDisplayMP(mdlFunctions.Decode(strSave))
            End If
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Builds the price control, configures it from MainConfig and the module-level symbol,
    ''' share-type and permission data, and attaches it to the form. Most properties are set before
    ''' AddControl. RefControl, the base context menu, queue use and colour controls are set up
    ''' after the control has been added.
    ''' </summary>
    Public Overrides Sub NewControl()
        Try
            Me.InitializeComponent()

            With Me
                .wcPriceSETAdvance1 = New TorneRel.Windows.Forms.PriceSETAdvance.wcPriceSETAdvance()
                .wcPriceSETAdvance1.Name = "wcPriceSETAdvance1"
                ' All web-service connection settings for the control come from MainConfig: the
                ' user ID as KeyAuth, plus proxy, HTTP and SOAP versions, keep-alive, timeout and
                ' URL.
                .wcPriceSETAdvance1.KeyAuth = MainConfig.UserID
                .wcPriceSETAdvance1.SetIProxy = MainConfig.Myproxy
                .wcPriceSETAdvance1.SetMyHttpVersion = MainConfig.ProtocalVersion
                .wcPriceSETAdvance1.SetMyKeepAlive = MainConfig.KeepAlive
                .wcPriceSETAdvance1.SetMySoapVersion = MainConfig.SoapVersion
                .wcPriceSETAdvance1.SetMyTimeOut = MainConfig.TimeoutWS
                .wcPriceSETAdvance1.URL = MainConfig.WebService
                .wcPriceSETAdvance1.IsSupportSET100FF = bIsSupportSET100FF
                .wcPriceSETAdvance1.IsSupportSET50FF = bIsSupportSET50FF
                .wcPriceSETAdvance1.IsSupportSETTHSIChangeName = bIsSupportSETTHSIChangeName
                .wcPriceSETAdvance1.SETTHSIUseName = strSETTHSIUseName
                .wcPriceSETAdvance1.SET50FFUseName = strSET50FFUseName
                .wcPriceSETAdvance1.SET100FFUseName = strSET100FFUseName
                .wcPriceSETAdvance1.oListOfSymbolDRx = arrListOfSymbolDRx
                .wcPriceSETAdvance1.SupportOrderBookState = mdlFunctions.GetFlagSupportOrderBookState


                ' If the TFEX interest-rate lookup fails, the error is logged and the control is
                ' still built. In that case ListOfTFEXInterest is not handed to the control.
                Try
                    mdlFunctions.GetTFEXInterestRateSymbol()
                    wcPriceSETAdvance1.ListOfTFEXInterest = ListOfTFEXInterest
                Catch ex As Exception
                    mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                End Try



                ' The three branches cover both permissions, SET only, and TFEX only, and they set
                ' the two flags that DataInText filters on. With neither permission present, no
                ' branch runs and both flags keep the control's own values.
                If (dictPermission.ContainsKey(FeatureType.PriceTFEXAdvance) = True AndAlso dictPermission.ContainsKey(FeatureType.PriceSETAdvance) = True) Then
                    .wcPriceSETAdvance1.IsPermissionSET = True
                    .wcPriceSETAdvance1.IsPermissionTFEX = True
                ElseIf (dictPermission.ContainsKey(FeatureType.PriceSETAdvance) = True) Then
                    .wcPriceSETAdvance1.IsPermissionSET = True
                    .wcPriceSETAdvance1.IsPermissionTFEX = False
                ElseIf (dictPermission.ContainsKey(FeatureType.PriceTFEXAdvance) = True) Then
                    .wcPriceSETAdvance1.IsPermissionSET = False
                    .wcPriceSETAdvance1.IsPermissionTFEX = True
                End If

                .wcPriceSETAdvance1.SymbolTfex = arrSymbolListTfex
                .wcPriceSETAdvance1.SymbolSetAndMai = arrSymbolListSet

                .wcPriceSETAdvance1.ContextMenuStrip = ContextMenuStrip1

                ' TradingSet is True exactly when the tordaNoTrade permission key is present and
                ' False otherwise.
                If dictPermission.ContainsKey(FeatureType.tordaNoTrade) Then
                    wcPriceSETAdvance1.TradingSet = True
                Else
                    wcPriceSETAdvance1.TradingSet = False
                End If

                .wcPriceSETAdvance1.listIsWarrant = dictShareTypeIsWarrant
                .wcPriceSETAdvance1.dictShareTypeSymbol = dictShareTypeSymbol

                Me.AddControl(.wcPriceSETAdvance1)
                .wcPriceSETAdvance1.Top = Me.ToolStripPrice.Height + 1
                .wcPriceSETAdvance1.Dock = System.Windows.Forms.DockStyle.Fill

                .wcPriceSETAdvance1.TimeServer = MainConfig.DateTimeServer

                ' The grid's TopPos is taken from the ToolStripPrice height.
                .wcPriceSETAdvance1.oGridList.TopPos = Me.ToolStripPrice.Height

                ' RefControl is pointed at the new control before MyBase.AddContextMenu, UseQueue
                ' and AddSetColorControls run.
                RefControl = .wcPriceSETAdvance1

                MyBase.AddContextMenu()

                Me.UseQueue(QueueFlag.PriceSetAdvance, False)

                Me.AddSetColorControls()
            End With
        Catch ex As Exception
            mdlFunctions.AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
