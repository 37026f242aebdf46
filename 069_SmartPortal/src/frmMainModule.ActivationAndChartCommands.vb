' Manages a portal module window's life: activation, hot keys, closing, first load and incoming
' data. Active recolours the window, makes its controller the active template's current form, sets
' the caption by feature type and registers hot keys, and its Finally block always calls
' CheckVisibleStandardTemplate. FormClosing either hides a built-in window or removes its
' controller, rebuilds the parent template's receive-message lists, disposes the window and
' activates another one. DataInText and DataInTicker either put text on queue Q and start timer
' tmDataIn, or pass it straight to DataInProcess. The chart and context-menu members are empty
' overridable hooks for derived forms.
Imports System.ComponentModel
Imports System.Threading

Imports TorneRel.Libraries.WebService.Socket
Imports TorneRel.Libraries.WebService
Imports TorneRel.Windows.Forms.StockChart.Chart
Imports TorneRel.Windows.Forms.WebBrowserExtend
Partial Public Class frmMainModule
    Inherits MasterForm
    Implements IFormModule

#Region "PreparePortalLoaded"
    ''' <summary>
    ''' Builds a caption prefix only when the flag is set: ConvertLink(True, "L1") returns "(L1) -
    ''' ", and ConvertLink(False, "L1") returns an empty string.
    ''' </summary>
    Private Function ConvertLink(ByVal value As Boolean, ByVal text As String) As String
        If value Then
            Return "(" & text & ") - "
        End If
        Return ""
    End Function
#End Region

#Region "Presentation"
    ''' <summary>
    ''' Brings this window forward and makes it the active template's current form, then sets its
    ''' caption and hot keys according to FeatureTypeID.
    ''' </summary>
    Public Overridable Sub Active()
        Dim strSetTemplateLink As String
        Try
            strSetTemplateLink = ""
            ' Exceptions from focusing are swallowed so that recolouring and caption handling
            ' still run.
            Try
                ' A locked window is not brought forward and does not become the template's active
                ' window here.
                If Not Locked Then
                    Me.BringToFront()

                    If Not RefControl Is Nothing Then
                        Me.ActiveControl = CType(RefControl, UserControl)
                        TemplateList.ActiveTemplate.ActiveWindow = Controller
                        ' oActiveBarTrade1 is cleared whenever this controller becomes the
                        ' template's active window.
                        oActiveBarTrade1 = Nothing
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                ' MainActiveStatus is only ever set to True here, never back to False; a missing
                ' active template is swallowed.
                If TemplateList.ActiveTemplate.booCreateTemplateSuccess Then MainActiveStatus = True

            Catch ex As Exception
            End Try

            ' Repaints when the colour differs, and also when the active and inactive colours are
            ' equal, because the inequality test alone could not detect a change then.
            If FormColor <> MainColor.ActiveFormColor OrElse MainColor.ActiveFormColor = MainColor.DeActiveFormColor Then
                FormColor = MainColor.ActiveFormColor
                FontColor = MainColor.TitleFontColor

                If Not RefControl Is Nothing Then
                    ' AccumulateNVDRRanking sets focus through SetControlFocus instead of focusing
                    ' RefControl directly.
                    If FeatureTypeID = FeatureType.AccumulateNVDRRanking Then
                        Me.SetControlFocus()
                    Else
                        RefControl.Focus()
                    End If
                    TemplateList.ActiveTemplate.ActiveWindow = Controller
                    oActiveBarTrade1 = Nothing
                End If
                Invalidate()
            End If

            ' If this controller is already the current form, the method stops here, skipping the
            ' border colour, caption and hot key steps; the Finally block still runs.
            If Not TemplateList.ActiveTemplate Is Nothing Then
                If Not TemplateList.ActiveTemplate.CurrentForm Is Controller Then
                    TemplateList.ActiveTemplate.SetCurrentForm(Controller)
                Else
                    Exit Sub
                End If
            End If

            BorderColor = MainColor.BorderFormColor
            ' While the title contains "Loading" or "Wait", the caption is left alone and no hot
            ' keys are registered.
            If InStr(Me.Text, "Loading") > 0 OrElse InStr(Me.Text, "Wait") > 0 Then Exit Sub

            Select Case FeatureTypeID
                Case FeatureType.ThreeBestBidOffer, FeatureType.BidOffer10Spread, FeatureType.ThreeBestBidOfferTFEX, _
                    FeatureType.PriceNormal, FeatureType.PriceTFEX, FeatureType.Warrant, FeatureType.StockInfoAnalysis, _
                    FeatureType.Fundamental, FeatureType.Graph, FeatureType.PortfolioSET, FeatureType.PortfolioTFEX, _
                    FeatureType.BidOfferVolume, FeatureType.BidOfferVolumeTFEX, FeatureType.BidOfferVol10Spread, _
                    FeatureType.VolumeAnalysis, FeatureType.VolumeAnalysisTFEX, FeatureType.TradeLog, _
                    FeatureType.TradLogTFEX, FeatureType.Form246_2, FeatureType.ImpactStock, _
                    FeatureType.PriceANDFundamental, FeatureType.PriceHighLow, FeatureType.PriceMAI, _
                    FeatureType.PriceSector, FeatureType.PriceSET50, FeatureType.PriceSET100, FeatureType.PriceSETHD, FeatureType.PriceSETCLMV, _
                    FeatureType.PriceSETTHSI, FeatureType.PriceSET50FF, FeatureType.PriceSET100FF, FeatureType.PriceSETWB, _
                    FeatureType.Forecast, FeatureType.OptionQuoteTFEX, FeatureType.SectorIndex, FeatureType.NetProfileAnalysis, _
                    FeatureType.DividendAnalysis, FeatureType.ShortFinancialAnalysis, FeatureType.PriceSETAdvance, FeatureType.NVDRCostAverage

                    ' With a permission entry the caption carries caption, full name, market
                    ' status for the three bid/offer forms, and the space bar hint; without one it
                    ' shows only the caption.
                    If dictPermission.ContainsKey(FeatureTypeID) Then
                        If TypeOf Controller.Form Is BidOfferSET Then 'BidOfferSET
                            strSetTemplateLink = Trim(CType(Controller.Form, BidOfferSET).wcBidOfferSET1.GetMarketSETStatusDesc)
                        ElseIf TypeOf Controller.Form Is BidOfferTFEX Then 'BidOfferTFEX
                            strSetTemplateLink = Trim(CType(Controller.Form, BidOfferTFEX).wcBidOfferTFEX1.GetMarketSETStatusDesc)
                        ElseIf TypeOf Controller.Form Is frmBidOfferSet10 Then 'BidOfferSet10
                            strSetTemplateLink = Trim(CType(Controller.Form, frmBidOfferSet10).wcBidOfferSET10.GetMarketSETStatusDesc)
                        End If
                        ' The separating space is added only when a status exists, so an empty
                        ' status adds no extra space.
                        If strSetTemplateLink <> "" Then
                            strSetTemplateLink = " " & strSetTemplateLink
                        End If
                        Me.SetTextForm(" " & Trim(Controller.Caption) & " " & Trim(Controller.FullName) & _
                                       strSetTemplateLink & _
                                        " - (Press Space Bar For Enter Symbol)")
                    Else
                        Me.SetTextForm(" " & Trim(Controller.Caption))
                    End If
                    ' Hot keys for quote-style windows are registered against the main
                    ' application's handle.
                    RegisterHotKey(frmMainAppRef.Handle)
                ' Browser-style features select their browser tab and take their caption from the
                ' controller's web title.
                Case FeatureType.SmartBrowser, FeatureType.eFinTrade, FeatureType.Bond, _
                     FeatureType.RPRates, FeatureType.LoanRates, FeatureType.DepositRates, FeatureType.InterBankRates, _
                     FeatureType.OffensiveStrength, FeatureType.DefensiveStrength, FeatureType.ForeignInvestment, FeatureType.CPIVsInterestRate

                    Try
                        frmMainAppRef.SelectTabControlBrowser(Controller)

                        Select Case FeatureTypeID
                            ' These four features are cast to OffensiveStrength; until that form
                            ' has loaded, all four link flags are cleared on both controller and
                            ' form.
                            Case FeatureType.OffensiveStrength, FeatureType.DefensiveStrength, FeatureType.ForeignInvestment, FeatureType.CPIVsInterestRate
                                Dim objOffensiveStrength As OffensiveStrength
                                objOffensiveStrength = CType(Controller.Form, OffensiveStrength)
                                If objOffensiveStrength.bLoaded = False Then
                                    Controller.Link1 = False
                                    Controller.Link2 = False
                                    Controller.Link3 = False
                                    Controller.Link4 = False
                                    objOffensiveStrength.FormLink = False
                                    objOffensiveStrength.FormLink2 = False
                                    objOffensiveStrength.FormLink3 = False
                                    objOffensiveStrength.FormLink4 = False
                                End If

                                ' The web title is appended after " | " only once the form has
                                ' loaded and a title exists.
                                If Controller.WebTitle = "" OrElse objOffensiveStrength.bLoaded = False Then
                                    Me.SetTextForm(GetWindowCaption(FeatureTypeID))
                                Else
                                    Me.SetTextForm(GetWindowCaption(FeatureTypeID) & " | " & Controller.WebTitle)
                                End If
                            Case Else
                                ' An empty web title shows as "_blank".
                                If Controller.WebTitle = "" Then
                                    Me.SetTextForm("_blank")
                                Else
                                    Me.SetTextForm(Controller.WebTitle)
                                End If
                                Dim wb As clsExtendedWebBrowser
                                ' RefControl is expected to be a wcWebBrowserExtended; a failed
                                ' cast, like a missing ActiveElement, is swallowed by the
                                ' surrounding Try.
                                wb = CType(RefControl, TorneRel.Windows.Forms.WebBrowserExtend.wcWebBrowserExtended).WebBrowser1

                                If Not wb Is Nothing AndAlso Not wb.Document Is Nothing Then
                                    wb.Document.ActiveElement.Focus()
                                End If

                        End Select

                    Catch ex As Exception

                    End Try
                ' Other features set the caption and register hot keys only when authorised, then
                ' exit; the Finally block still runs.
                Case Else
                    If Authorize Then
                        If Not Controller Is Nothing Then
                            Me.SetTextForm(" " & Trim(Controller.Caption) & Controller.FullName)
                        End If
                        Try
                            RegisterHotKey(frmMainAppRef.Handle)
                        Catch ex As Exception
                            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                        End Try
                    End If

                    Exit Sub
            End Select

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Runs on every path, including the early exits above.
            CheckVisibleStandardTemplate("", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Forwards hot key codes to RefControl: 200 calls OnspaceBar and 300 calls OnEsc.
    ''' </summary>
    Public Overridable Sub PressHotKey(ByVal Param As Integer)

        Try
            ' The empty Then branch ignores the key. Example: PePbvZoneAnalysis with
            ' ControlComboBoxs Nothing but ControlToolStripComboBoxs set makes the Not part False,
            ' so the Else branch handles the key; News is always handled.
            If (ControlComboBoxs Is Nothing AndAlso FeatureTypeID <> FeatureType.News) AndAlso _
                Not ((FeatureTypeID = FeatureType.PePbvZoneAnalysis AndAlso Not ControlToolStripComboBoxs Is Nothing) OrElse _
                 (FeatureTypeID = FeatureType.FScoreGScoreAnalysis AndAlso Not ControlToolStripComboBoxs Is Nothing)) Then
            Else
                Select Case Param
                    Case 200
                        RefControl.OnspaceBar()
                    Case 300
                        ' Esc is not forwarded for chart, trade log and the listed analysis
                        ' features.
                        If FeatureTypeID <> FeatureType.Graph AndAlso FeatureTypeID <> FeatureType.NetProfileAnalysis AndAlso _
                            FeatureTypeID <> FeatureType.TradeLog AndAlso FeatureTypeID <> FeatureType.TradLogTFEX AndAlso _
                            FeatureTypeID <> FeatureType.DividendAnalysis AndAlso FeatureTypeID <> FeatureType.ShortFinancialAnalysis Then
                            RefControl.OnEsc()
                        End If
                End Select
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Unregisters hot keys when a top-level window loses activation; errors are ignored.
    ''' </summary>
    Private Sub frmMainModule_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If TopLevel Then UnregisterHotKey(mdiPortal.Handle)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Built-in windows are hidden and kept; other windows are removed from the template and
    ''' disposed. Afterwards another window of the active template is activated.
    ''' </summary>
    Protected Overridable Sub frmMainModule_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim controller2 As ModuleController

        Try
            ' During an application restart nothing is done, including activating another window.
            If bIsRestartApplication Then Exit Sub
            ' Cancelling the close keeps a built-in window alive for reuse; for Graph the chart's
            ' OCX is hidden first.
            If Not Controller Is Nothing AndAlso Controller.Builtin Then
                If FeatureTypeID = FeatureType.Graph AndAlso Not RefControl Is Nothing Then
                    CType(RefControl, TorneRel.Windows.Forms.StockChart.StockChart).SetOCXVisibled(False)
                End If

                Me.Visible = False
                e.Cancel = True
            Else
                If FeatureTypeID = FeatureType.SmartBrowser Then
                    mdiPortal.RemoveToolstripBrowser(Controller)
                End If

                Try
                    If Not Controller Is Nothing Then
                        ' After removing the controller, the receive-message set of its parent
                        ' template is rebuilt from the ReceiveMsg of each window still listed
                        ' there.
                        TemplateList.ActiveTemplate.RemoveModuleController(Controller)

                        Dim StdTemplate As Template
                        StdTemplate = TemplateList.GetTemplateByName(Controller.ParentTemplate)

                        StdTemplate.RecieveDataIn.Clear()
                        StdTemplate.dictReceiveDataIn.Clear()
                        For Each controller2 In StdTemplate.Windows
                            If controller2.Form.ReceiveMsg <> "" Then
                                ' ReceiveMsg is comma separated with quotes removed: "'A','B'"
                                ' becomes "A,B" and then A and B. Duplicates are skipped in both
                                ' the list and the dictionary.
                                Dim newValue As String = controller2.Form.ReceiveMsg.Replace("'", "")
                                Dim ReceiveMsgArr() As String = newValue.Split(New Char() {CChar(",")})
                                For i As Integer = 0 To ReceiveMsgArr.Length - 1
                                    If (Not StdTemplate.RecieveDataIn.Contains(ReceiveMsgArr(i))) Then StdTemplate.RecieveDataIn.Add(ReceiveMsgArr(i))
                                    If Not StdTemplate.dictReceiveDataIn.ContainsKey(ReceiveMsgArr(i)) Then StdTemplate.dictReceiveDataIn.Add(ReceiveMsgArr(i), ReceiveMsgArr(i))
                                Next i
                            End If
                        Next
                    End If

                    Try
                        ' The inner control is disposed by casting Me to the feature's form class;
                        ' a failed cast is logged and teardown continues.
                        If FeatureTypeID = FeatureType.News Then
                            CType(Me, News).wcNews1.Dispose()
                        ElseIf FeatureTypeID = FeatureType.PriceNormal Then
                            CType(Me, PriceSET).wcPriceSET1.Dispose()
                        ElseIf FeatureTypeID = FeatureType.ThreeBestBidOffer Then
                            CType(Me, BidOfferSET).wcBidOfferSET1.Dispose()
                        ElseIf FeatureTypeID = FeatureType.ThreeBestBidOfferTFEX Then
                            CType(Me, BidOfferTFEX).wcBidOfferTFEX1.Dispose()
                        ElseIf FeatureTypeID = FeatureType.Graph Then
                            CType(Me, StockChart).wcStockChart1.Dispose()
                        End If
                    Catch ex As Exception
                        AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                    End Try

                    ' RefControl is cleared and the queue disposed before the form itself is
                    ' disposed.
                    RefControl = Nothing
                    DisposeQueue()

                    Dispose()
                Catch ex As Exception
                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                End Try
            End If

            ' Focus goes to the template's BeforeForm if set, otherwise to its first window; a
            ' template with no windows activates nothing.
            If Not TemplateList.ActiveTemplate.BeforeForm Is Nothing Then
                TemplateList.ActiveTemplate.BeforeForm.Form.Active()
            ElseIf TemplateList.ActiveTemplate.Windows.Count > 0 Then
                TemplateList.ActiveTemplate.Windows(0).Form.Active()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Runs the first-load setup once, guarded by B_Loaded, and calls the base load only on that
    ''' path.
    ''' </summary>
    Protected Overrides Sub MasterForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            If Not B_Loaded Then
                If Authorize Then
                    If Not Controller Is Nothing Then
                        If Controller.UnderConstruction Then
                            LabelUC.Visible = True
                            ' Centres the label. Example: form width 400 and label width 100 give
                            ' Left = 200 - 50 = 150.
                            LabelUC.Left = (Me.Width / 2) - (LabelUC.Width / 2)
                            LabelUC.Top = (Me.Height / 2) - (LabelUC.Height / 2)
                        End If

                        ' Only non-built-in windows take Link1 from the template's SetFormLink;
                        ' Graph is always unlinked, and FormLink mirrors the result.
                        If Not Controller.Builtin Then
                            If Controller.FeatureTypeId <> FeatureType.Graph Then
                                Controller.Link1 = TemplateList.ActiveTemplate.SetFormLink(Controller.FeatureTypeId)
                            Else
                                Controller.Link1 = False
                            End If
                            Me.FormLink = Controller.Link1
                        End If

                        ' SmartBrowser is forced unlinked and its link menu images are left
                        ' untouched.
                        If Controller.FeatureTypeId = FeatureType.SmartBrowser Then
                            Controller.Link1 = False
                        Else
                            Try
                                Dim ts As ToolStripItem
                                ' All images are cleared first, so after the second pass only
                                ' links whose flag is set show ImageList1 image 3.
                                For Each ts In LinkToolStripMenuItem.DropDownItems
                                    ts.Image = Nothing
                                Next

                                For Each ts In LinkToolStripMenuItem.DropDownItems
                                    If ts.Text = My.Resources.resContextMenu.TEXT_MENU_LINK_1 Then
                                        If Controller.Link1 Then
                                            ts.Image = ImageList1.Images.Item(3)
                                        End If
                                    ElseIf ts.Text = My.Resources.resContextMenu.TEXT_MENU_LINK_2 Then
                                        If Controller.Link2 Then
                                            ts.Image = ImageList1.Images.Item(3)
                                        End If
                                    ElseIf ts.Text = My.Resources.resContextMenu.TEXT_MENU_LINK_3 Then
                                        If Controller.Link3 Then
                                            ts.Image = ImageList1.Images.Item(3)
                                        End If
                                    ElseIf ts.Text = My.Resources.resContextMenu.TEXT_MENU_LINK_4 Then
                                        If Controller.Link4 Then
                                            ts.Image = ImageList1.Images.Item(3)
                                        End If
                                    End If
                                Next
                            Catch ex As Exception
                                AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
                            End Try
                        End If

                        ' The caption is recomputed from the feature type on every first load.
                        Controller.Caption = GetWindowCaption(Controller.FeatureTypeId)
                    End If

                    pnlLoading.Left = (Me.Width / 2) - (pnlLoading.Width / 2)
                    pnlLoading.Top = (Me.Height / 2) - (pnlLoading.Height / 2)


                    ' BackGroundProcess is not started here for Graph.
                    If FeatureTypeID <> FeatureType.Graph Then
                        BackGroundProcess()
                    End If
                Else
                    ' Unauthorised windows show only pnlAuthorize filling the form, with its
                    ' message panel centred the same way as the label above.
                    pnlAuthorize.Visible = True
                    AddControl(pnlAuthorize)
                    pnlAuthorize.Dock = DockStyle.Fill

                    PanelShowNotAuth.Left = (pnlAuthorize.Width / 2) - (PanelShowNotAuth.Width / 2)
                    PanelShowNotAuth.Top = (pnlAuthorize.Height / 2) - (PanelShowNotAuth.Height / 2)

                End If

                ' Non-built-in windows always get a close button; built-in ones get it only
                ' outside a standard template.
                If Not BuildIn Then
                    doButtonClose = True
                Else

                    If IsStandardTemplate(TemplateList.ActiveTemplate.Name) Then
                        doButtonClose = False
                    Else
                        doButtonClose = True
                    End If
                End If

                ' The base load runs last, after doButtonClose and the panels are set.
                MyBase.MasterForm_Load(sender, e)
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "ContextMenu"

    ''' <summary>
    ''' The chart and context-menu members below do nothing in this class; a form that doesn't
    ''' override them ignores the call.
    ''' </summary>
    Public Overridable Sub RemoveToolGraph()
    End Sub
    Public Overridable Sub ShowIndicatorDialog()

    End Sub

    Public Overridable Sub CreateLineStudy(ByVal Type As TorneRel.Windows.Forms.StockChart.LineStudy)

    End Sub

    Public Overridable Sub ChangePriceStyle(ByVal Type As TorneRel.Windows.Forms.StockChart.Chart.ChartPriceStyleType)

    End Sub

    Public Overridable Sub ChangeChartType(ByVal Type As TorneRel.Windows.Forms.StockChart.Chart.ChartViewStyleType)

    End Sub

    Public Overridable Sub ZoomIn()

    End Sub

    Public Overridable Sub ZoomOut()

    End Sub

    Public Overridable Sub ZoomManual()

    End Sub

    Public Overridable Sub ResetZoom()

    End Sub

    Public Overridable Sub ShowChartPropertiesDialog()
    End Sub

    Public Overridable Sub ShowChartIndicatorContext(ByVal X As Integer, ByVal Y As Integer)
    End Sub

    ''' <summary>
    ''' Default returns an empty string when a form has no symbol control.
    ''' </summary>
    Public Overridable Function GetSymbolControl() As String
        Return ""
    End Function

    ''' <summary>
    ''' LineType defaults to -1 when the caller gives no line study type.
    ''' </summary>
    Public Overridable Sub CancelLineStudy(Optional ByVal LineType As TorneRel.Windows.Forms.StockChart.LineStudy = -1)

    End Sub
    ''' <summary>
    ''' All defaults to Nothing, which for a Boolean is False.
    ''' </summary>
    Public Overridable Sub RemoveTool(Optional ByVal All As Boolean = Nothing)

    End Sub

    Public Overridable Sub ShowChartRemoveIndicator(ByVal x As Integer, ByVal y As Integer)

    End Sub

    Public Overridable Sub ShowCompareDialog()

    End Sub

    Public Overridable Sub GraphBar()

    End Sub

    Public Overridable Sub GraphRefreshData()

    End Sub

    Public Overridable Sub ShowData()

    End Sub

    Public Overridable Sub ShowContextTime(ByVal X As Integer, ByVal y As Integer)

    End Sub
#End Region

#Region "Setting of window"
    ''' <summary>
    ''' Empty hook for forms that refresh their own properties.
    ''' </summary>
    Public Overridable Sub RefreshProperties()

    End Sub

    ''' <summary>
    ''' Stores the shared colours on the controller as HTML strings; for example
    ''' ColorTranslator.ToHtml turns an unnamed RGB(255, 0, 0) into "#FF0000", dropping alpha.
    ''' </summary>
    Public Sub SettingColorController()
        Try
            Controller.BgColor = ColorTranslator.ToHtml(MainColor.Bg)
            Controller.GridColor = ColorTranslator.ToHtml(MainColor.Grid)
            Controller.FlashColor = ColorTranslator.ToHtml(MainColor.Flash)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Copies the shared font size and name onto the controller.
    ''' </summary>
    Public Sub SettingFontController()
        Try
            Controller.FontSize = MainFont.FontSize
            Controller.FontName = MainFont.FontName
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "Recieve new Data"
    ''' <summary>
    ''' Only message types accepted by CheckMsg pass. When a timer exists and MainVar.UseQueue is
    ''' set, text is enqueued under a lock on Q and tmDataIn is started; otherwise DataInProcess
    ''' runs at once on the caller's thread.
    ''' </summary>
    Public Overridable Sub DataInText(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String) Implements IFormModule.DataInText
        Try
            If CheckMsg(MsgType) Then
                If Not tmDataIn Is Nothing AndAlso MainVar.UseQueue Then
                    SyncLock Q
                        Q.Enqueue(Text)
                    End SyncLock
                    tmDataIn.Start()
                Else
                    DataInProcess(Text)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same routing as DataInText but without the CheckMsg filter, so every ticker text is
    ''' processed.
    ''' </summary>
    Public Overridable Sub DataInTicker(ByVal Text As String, ByVal MsgType As String, ByVal Symbol As String)
        Try
            If Not tmDataIn Is Nothing AndAlso MainVar.UseQueue Then
                SyncLock Q
                    Q.Enqueue(Text)
                End SyncLock
                tmDataIn.Start()
            Else
                DataInProcess(Text)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Class
