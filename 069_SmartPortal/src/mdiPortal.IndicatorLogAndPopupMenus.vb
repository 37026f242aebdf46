' Part of the main portal form: it updates captions on assorted controls, rebuilds template tab
' captions with hotkey prefixes, and routes trade-line toolbar clicks. Most menu handlers here
' simply open a client window on TemplateList.ActiveTemplate through CreateClientForm, varying
' only the feature type, numeric arguments and argument string. Graph-indicator usage records
' build up in oQueueUsageGraphIndicator, and KeepLogUsageGraphIndicatorToWebService drains them in
' batches to the web service, capped per tick when the timer calls it and emptying the queue when
' called with True. Most handlers catch exceptions and pass the declaring type, method signature,
' message and line number to AddErrorToLog instead of letting them reach the UI.
Imports System.Windows.Forms
Imports System.Threading
Imports System.Text
Imports Microsoft.win32
Imports System.Web
Imports efinTools.Utillities

Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.WebServiceAPI.APICalling
Imports TorneRel.Libraries.WebServiceAPI.APIData
Imports TorneRel.Libraries.WebServiceAPI.APIRequest
Imports TorneRel.Libraries.WebServiceAPI.APIReply
Imports TorneRel.Libraries.WebServiceTemplate
Imports TorneRel.Libraries.WebServiceTemplate.wsRefTemplate
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Windows.Forms


Imports TorneRel.Windows.Forms.StockChart

Imports TorneRel.Windows.Forms.PriceFundAdvance
Imports TorneRel.Windows.Forms.WebBrowserExtend

Imports efinTrade.BarTrade.NASDAQ

Imports TorneRel.Windows.Forms.PriceSetMultiPage
Imports TorneRel.Windows.Forms.PriceSETAdvance

Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Libraries.WebServiceAPI.APIReply.ImportanceMarketAlert

Partial Public Class mdiPortal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the proxy from the most recent indicator-log send; each flush replaces it with a new
    ''' instance configured from MainConfig.
    ''' </summary>
    Private WithEvents wsKeepMongoDBGrahp As wsRef.Service

#Region "Method"
    ''' <summary>
    ''' Chooses the property to set from the runtime type of oitem; a type not listed here is
    ''' silently ignored. ToolStripStatusLabel derives from ToolStripLabel, so either branch would
    ''' set the same Text.
    ''' </summary>
    Private Sub SetControlTextProcess(ByVal oitem As Object, ByVal strRet As String)
        Try
            If TypeOf oitem Is Label Then
                CType(oitem, Label).Text = strRet
            ElseIf TypeOf oitem Is ToolStripStatusLabel Then
                CType(oitem, ToolStripStatusLabel).Text = strRet
            ElseIf TypeOf oitem Is Form Then
                CType(oitem, Form).Text = strRet
            ElseIf TypeOf oitem Is ToolStripLabel Then
                CType(oitem, ToolStripLabel).Text = strRet
            ElseIf TypeOf oitem Is TabPage Then
                CType(oitem, TabPage).Text = strRet
            ElseIf TypeOf oitem Is Button Then
                CType(oitem, Button).Text = strRet
            ElseIf TypeOf oitem Is TextBox Then
                CType(oitem, TextBox).Text = strRet
            ElseIf TypeOf oitem Is ComboBox Then
                ' This sets SelectedItem rather than Text, so the string selects one of the
                ' combo's items instead of being typed into it.
                CType(oitem, ComboBox).SelectedItem = strRet
            ElseIf TypeOf oitem Is DateTimePicker Then
                ' An empty or unparseable string leaves the picker unchanged rather than raising.
                If strRet <> "" AndAlso IsDate(strRet) Then
                    ' The date is formatted as yyyy-MM-dd under oGlobalCulture and parsed back,
                    ' which drops the time of day: an input carrying 14:30 sets the picker to
                    ' midnight of that same day.
                    CType(oitem, DateTimePicker).Value = CDate(CDate(strRet).ToString("yyyy-MM-dd", oGlobalCulture))
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Can be called from any thread. Invoke is synchronous, so a background caller waits until the
    ''' UI thread has finished renaming every tab.
    ''' </summary>
    Public Sub ReCheckTabTemplateName()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New ReCheckTabTemplateNameHandler(AddressOf ReCheckTabTemplateNameProcess))
            Else
                ReCheckTabTemplateNameProcess()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds each tab caption in frmMainAppRef.TabControlTemplate. The name returned by
    ''' GetSplitTemplateName is the key into dictTemplateInfoDetail, and the caption becomes
    ''' "[hotkey]-name" only when that entry's hotkey_code is positive. For example, a tab keyed
    ''' "Daily" with hotkey "F2" and a positive code becomes "[F2]-Daily", and a tab with no entry
    ''' keeps "Daily".
    ''' </summary>
    Private Sub ReCheckTabTemplateNameProcess()
        Dim strOriginName As String = ""
        Dim intHotkeyCode As Integer = 0
        Dim strHotKey As String = ""

        Try
            For Each oTabP As TabPage In frmMainAppRef.TabControlTemplate.Controls
                strOriginName = GetSplitTemplateName(oTabP.Text)
                ' Reset for each tab so one tab's code cannot carry over to the next. strHotKey is
                ' not reset, but it is only read when the code was just assigned from the same
                ' entry.
                intHotkeyCode = 0
                If dictTemplateInfoDetail IsNot Nothing AndAlso dictTemplateInfoDetail.ContainsKey(strOriginName) Then
                    ' CInt raises if hotkey_code is not numeric; the catch sits outside the loop,
                    ' so the remaining tabs keep their old captions.
                    intHotkeyCode = CInt(dictTemplateInfoDetail(strOriginName).hotkey_code)
                    strHotKey = dictTemplateInfoDetail(strOriginName).hotkey
                End If
                If intHotkeyCode <= 0 Then
                    frmMainAppRef.SetControlText(oTabP, strOriginName)
                Else
                    frmMainAppRef.SetControlText(oTabP, "[" & strHotKey & "]-" & strOriginName)
                End If
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    Private Sub SellHorLineMenuItem4_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Nothing is drawn unless the user has accepted the trade-line terms, and nothing is
            ' drawn when no template is active.
            If CheckUserAcceptTradeLineOrdersTermsAndConditions() Then
                If TemplateList.ActiveTemplate IsNot Nothing Then
                    TemplateList.ActiveTemplate.CreateLineStudy(sender, LineStudy.Support)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub ToolStripSplitButton2_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton2.ButtonClick
        Try
            ' The click flag is set only when the split button itself is the sender, not when this
            ' handler is called directly with another object.
            If TypeOf sender Is ToolStripSplitButton Then
                bClickButtonTradeLineOrderAction = True
            End If
            ' Clears any pending drawing countdown text and hides the information panel before a
            ' new mode is chosen.
            SetControlText(lblTimeOutReadyDrawingTradeLine, "")
            SetControlVisible(pnlDrawInformationTradeLineOrder, False)
            ' Is compares image references, so this matches only when the split button shows the
            ' very Image instance of BuyHorLineMenuItem2. When the images differ,
            ' BuyHorLineMenuItem2.Tag must be set, or ToString raises and the handler ends in the
            ' catch.
            If ToolStripSplitButton2.Image Is BuyHorLineMenuItem2.Image OrElse BuyHorLineMenuItem2.Tag.ToString.Trim.ToLower = "trade_line" Then
                bReadyDrawingTradeLineOrder = True
                BuyHorLineMenuItem2.Checked = True
                BuyHorLineMenuItem2_Click(sender, New EventArgs)
            ElseIf ToolStripSplitButton2.Tag IsNot Nothing AndAlso ToolStripSplitButton2.Tag.ToString.Trim.ToLower = "order_line" Then
                OrderLineToolStripMenuItem.Checked = True
                OrderLineToolStripMenuItem_Click(OrderLineToolStripMenuItem, New EventArgs)
                bReadyDrawingTradeLineOrder = False
                oCurLineType = LineStudy.line_Order
            Else
                ' Fallback to the buy line. Unlike the first branch, it leaves
                ' bReadyDrawingTradeLineOrder as it was and passes the menu item as the sender.
                BuyHorLineMenuItem2.Checked = True
                BuyHorLineMenuItem2_Click(BuyHorLineMenuItem2, New EventArgs)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim strServerName As String = TextBox2.Text.Trim
        If strServerName <> "" Then
            MainConfig.WebService = ("http://" & TextBox2.Text.Trim & "/SmartWS/Service.asmx")
            strServerName = ""
            ' The message shows the new WebService URL next to the unchanged WebServiceTemplate
            ' URL. Proxies built later from MainConfig.WebService, such as the indicator-log
            ' flush, use the new address.
            strServerName += ControlChars.NewLine + MainConfig.WebService + ControlChars.NewLine + "" & MainConfig.WebServiceTemplate & ""
            MsgBox("Change web service url is successfully !" & ControlChars.NewLine & strServerName, MsgBoxStyle.Information, "Information")
        End If
    End Sub


    ''' <summary>
    ''' Declared WithEvents so its Shown event can be handled; it holds the last matching control
    ''' added to this form.
    ''' </summary>
    Private WithEvents tempConBartrade As Form

    Private Sub mdiPortal_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        Try
            ' ProductName is read from the assembly that defines the added control, so only
            ' controls from that product are captured, and only once BarTradeMain exists.
            ' DirectCast raises, and the error is logged, if such a control is not a Form.
            If BarTradeMain IsNot Nothing AndAlso e.Control.ProductName = "eFinBarTrade" Then
                tempConBartrade = DirectCast(e.Control, Form)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub tempConBartrade_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles tempConBartrade.Shown
        Try
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SETCLMVToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SETCLMVToolStripMenuItem.Click
        ' The argument is "name#symbols" with the symbols encoded as the board decodes them and
        ' joined by ";".
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETCLMV, 5, 5, 80, 70, False, "SETCLMV#" & EncodeSymbols(strListSETCLMV), False)
    End Sub

    Public Sub SETTHSIToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SETTHSIToolStripMenuItem.Click
        ' When renaming is not supported, the fixed name SETTHSI is used; otherwise
        ' strSETTHSIUseName comes before the "#" separator.
        If bIsSupportSETTHSIChangeName = False Then
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETTHSI, 5, 5, 80, 70, False, "SETTHSI#" & EncodeSymbols(strListSETTHSI), False)
        Else
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSETTHSI, 5, 5, 80, 70, False, strSETTHSIUseName & "#" & EncodeSymbols(strListSETTHSI), False)
        End If
    End Sub

    Public Sub SET50FFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SET50FFToolStripMenuItem.Click
        ' Unlike SETTHSI, the SET50FF and SET100FF boards always use their configured names.
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSET50FF, 5, 5, 80, 70, False, strSET50FFUseName & "#" & EncodeSymbols(strListSET50FF), False)
    End Sub

    Public Sub SET100FFToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SET100FFToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceSET100FF, 5, 5, 80, 70, False, strSET100FFUseName & "#" & EncodeSymbols(strListSET100FF), False)
    End Sub

#Region "Keep log indicator to MongoDB"


    ''' <summary>
    ''' Each tick sends at most one batch of the configured size; anything beyond it waits for later
    ''' ticks.
    ''' </summary>
    Private Sub TimerSendIndiToMonGODB_Tick(sender As Object, e As EventArgs) Handles TimerSendIndiToMonGODB.Tick
        Try
            KeepLogUsageGraphIndicatorToWebService(False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Does nothing unless the user holds the KeepLogUsageGraphIndicator permission; without it the
    ''' queue is never drained. With bKeepLogAll the batch size is the whole queue; otherwise it is
    ''' dblRecordNumberLogUsageGraphIndicator passed through CInt, which rounds half to even, and a
    ''' value of zero or less sends nothing.
    ''' </summary>
    Private Sub KeepLogUsageGraphIndicatorToWebService(Optional ByVal bKeepLogAll As Boolean = False)
        Dim intCount As Integer = 0
        Dim intRecordLimit As Integer
        Dim i As Integer
        Dim intSetRecord As Integer = 0
        Dim strTxtLog As String = ""
        Dim strTotalKeepLog As String = ""
        Dim oStrTemp As New StringBuilder
        intRecordLimit = 0
        Try


            If dictPermission.ContainsKey(FeatureType.KeepLogUsageGraphIndicator) Then
                If oQueueUsageGraphIndicator IsNot Nothing AndAlso oQueueUsageGraphIndicator.Count > 0 Then
                    intSetRecord = oQueueUsageGraphIndicator.Count
                    If bKeepLogAll Then
                        intRecordLimit = intSetRecord
                    Else
                        intRecordLimit = CInt(dblRecordNumberLogUsageGraphIndicator)
                    End If
                    For i = 1 To intRecordLimit
                        ' This guards against a limit larger than the queue. With a limit of 100
                        ' and 40 queued records, all 40 are taken, the loop exits early, and the
                        ' log reads "40 of 40".
                        If oQueueUsageGraphIndicator.Count > 0 Then
                            intCount += 1
                            ' Records leave the queue before the send is attempted, so if building
                            ' the proxy or the call raises, the batch is already out of the queue
                            ' when the catch runs.
                            strTxtLog = oQueueUsageGraphIndicator.Dequeue
                            oStrTemp.Append(strTxtLog).Append(",")
                        Else
                            Exit For
                        End If
                    Next
                    strTotalKeepLog = oStrTemp.ToString
                    If strTotalKeepLog <> "" Then
                        ' Drops the trailing comma. For example, with 5 records queued and a limit
                        ' of 3, "a,b,c" is sent, the log reads "3 of 5 record(s)", and 2 records
                        ' wait for the next tick.
                        strTotalKeepLog = strTotalKeepLog.Substring(0, strTotalKeepLog.Length - 1)
                        ' A fresh proxy is built for each send from the current MainConfig values,
                        ' so a URL, proxy or timeout change takes effect on the next flush.
                        wsKeepMongoDBGrahp = New wsRef.Service
                        wsKeepMongoDBGrahp.Url = MainConfig.WebService
                        wsKeepMongoDBGrahp.MyKeepAlive = MainConfig.KeepAlive
                        wsKeepMongoDBGrahp.SoapVersion = MainConfig.SoapVersion
                        wsKeepMongoDBGrahp.Timeout = MainConfig.TimeoutWS
                        wsKeepMongoDBGrahp.MyHttpVersion = MainConfig.ProtocalVersion
                        wsKeepMongoDBGrahp.Proxy = MainConfig.Myproxy
                        wsKeepMongoDBGrahp.ReturnValueAsync(MainConfig.UserID, "0136", strTotalKeepLog)
                        ' The same code string given to the service is also used as the tag for
                        ' AddLogsTaggingGetWS.
                        AddLogsTaggingGetWS("0136", wsKeepMongoDBGrahp.Url)
                        AddErrorToLog("Keep log usage graph indicator [ " & wsKeepMongoDBGrahp.Url.ToString & " ] : " & intCount.ToString("#,##0") & " of " & intSetRecord.ToString("#,##0") & " record(s)")
                    End If
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    Private Sub PEPBVZoneAnalysisToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PEPBVZoneAnalysisToolStripMenuItem.Click
        Try
            ' Unlike the bare fund menu handlers below, this handler and the fund graph handler
            ' catch and log errors from CreateClientForm.
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PePbvZoneAnalysis, 5, 5, 70, 65, False, "", False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub FundGraphToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FundGraphToolStripMenuItem.Click
        Try
            ' Opens the general Graph feature, passing strDefaultFundSymbol instead of an empty
            ' argument.
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.Graph, 5, 5, 80, 90, False, strDefaultFundSymbol, False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region " ---Popup Windows.Forms.---"

#Region "Price Popup"


#Region "Price Popup Fund"

    ''' <summary>
    ''' Buy Package
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub BuyPackageItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuyPackageItem.Click
        ' Does nothing until oRemindUserExpired has been loaded; after that it opens that object's
        ' top_menu_url.
        Try
            If oRemindUserExpired IsNot Nothing Then
                ClickedUrlRemindUserExpired(oRemindUserExpired.top_menu_url)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' These fund handlers have no Try block, so an exception from CreateClientForm propagates to
    ''' the menu click.
    ''' </summary>
    Private Sub NormalToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NormalToolStripMenuItem3.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceFundNormal, 5, 5, 80, 50, False, "", False)
    End Sub

    Private Sub AdvanceToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AdvanceToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.PriceFundAdvance, 5, 5, 80, 70, False, "", False)
    End Sub

    Private Sub FundScreenerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FundScreenerToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.FundScreener, 5, 5, 80, 80, False, "", False)
    End Sub

    Private Sub FundRankingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FundRankingToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.FundRanking, 5, 5, 90, 90, False, "", False)
    End Sub

#End Region


    Private Sub TextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown
        Try
            ' Enter acts as the apply button; Button2_Click ignores its event argument, so passing
            ' Nothing is harmless.
            If e.KeyCode = Keys.Enter Then
                Button2_Click(Button2, Nothing)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Ticker Big Lot Buy/Sell SET
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>


    Private Sub TickerBiglotBSSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TickerBiglotBSSet.Click
        ' The SET and TFEX big-lot tickers differ only in feature type.
        Try
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.TickerBigLotBSSet, 5, 5, 40, 90, False, "", False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Ticker Big Lot Buy/Sell TFEX
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>


    Private Sub TickerBigLotBSTfex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TickerBigLotBSTfex.Click
        Try
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.TickerBigLotBSTfex, 5, 5, 40, 90, False, "", False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

    Private Sub Best10BidOfferToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Best10BidOfferToolStripMenuItem.Click
        Try
            ' The two spread windows share a feature family but use separate feature types and
            ' different final size arguments.
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOffer10Spread, 5, 5, 50, 70, False, "", False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub Vol10SpreadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Vol10SpreadToolStripMenuItem.Click
        Try
            CreateClientForm(TemplateList.ActiveTemplate, FeatureType.BidOfferVol10Spread, 5, 5, 50, 50, False, "", False)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#Region "trade popup"
    Private Sub TestFormBuySellToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If CheckUserAcceptTradeLineOrdersTermsAndConditions() Then
                ' The dialog form is created once and kept. ShowDialog hides the form on close
                ' rather than disposing it, so later clicks reshow the same instance with its
                ' state.
                If frmTradeLineOrderTransection Is Nothing Then
                    frmTradeLineOrderTransection = New TorneRel.Windows.Forms.TradeLineOrder.frmTradeLineOrderTransectionF
                End If
                frmTradeLineOrderTransection.ShowDialog()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    Private Sub TestFormBuySellToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Visits every window in every template, not just the active one, and reloads
            ' trade-line orders on each Graph or GraphF7 window.
            For Each oTemplate As Template In TemplateList.Templates
                For Each win As ModuleController In oTemplate.Windows
                    If win.FeatureTypeId = FeatureType.Graph OrElse win.FeatureTypeId = FeatureType.GraphF7 Then
                        ' DirectCast raises if such a window's form is not a StockChart, and
                        ' because the catch sits outside both loops, the remaining windows are
                        ' then skipped.
                        DirectCast(win.Form, StockChart).LoadTradeLineOrderToThisChart("", False)
                    End If
                Next
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#End Region

End Class
