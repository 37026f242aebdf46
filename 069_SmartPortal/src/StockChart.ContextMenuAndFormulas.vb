' Fills the chart's symbol combo box, builds and handles the chart window's context menu, and
' switches trade-line order linking on or off. BackGroundProcess builds the combo list from shared
' lists in mdlMain, adding some groups only when Graph permission values are "Y". Setting
' Controller loads the template when Authorize is set. AddContextMenu creates the menu items.
' ContextMenuStrip1_Opening decides whether the menu may open and which fundamental items are
' enabled. ContextMenuStrip1_ItemClicked picks an action by matching the clicked item's text
' against the same resource strings used to create the items.
Imports System.Runtime.InteropServices
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Windows.Forms.StockChart
Imports System.ComponentModel
Imports TorneRel.Libraries.WebService
Imports System.Reflection
Imports System.Xml.Serialization

Imports TorneRel.Windows.Forms.PriceFundMultiPage
Imports efinTrade.BarTrade.NASDAQ
Imports TorneRel.Windows.Forms.ThreeBestBidOffer
Imports TorneRel.Windows.Forms.BetaView
Imports TorneRel.Windows.Forms.BetaViewBySector
Imports TorneRel.Windows.Forms.eInvestorChanel

Partial Public Class StockChart
    Inherits frmMainModule


    ''' <summary>
    ''' Rebuilds the combo list from scratch on each call, in this order: markets, equity symbols,
    ''' SETVI, TFEX, sector, industry, foreign, MAI industry, fund, then formula names.
    ''' </summary>
    Public Overrides Sub BackGroundProcess()

        Try

            ' The chart control may not exist yet, so the method does nothing until it does.
            If wcStockChart1 Is Nothing Then
                Return
            End If
            With wcStockChart1
                ' Clearing first keeps repeated calls from stacking the same symbols twice.
                .ComboBox.Items.Clear()
                If mdlMain.strListMarket_Symbol.Count > 0 Then
                    For Each strMarket_Symbol As String In mdlMain.strListMarket_Symbol
                        .ComboBox.Items.Add(strMarket_Symbol)
                    Next
                Else
                    ' Nine default market entries are used only when no market symbols were
                    ' loaded.
                    .ComboBox.Items.Add("SET")
                    .ComboBox.Items.Add("MAI")
                    .ComboBox.Items.Add("SET50")
                    .ComboBox.Items.Add("SET100")
                    .ComboBox.Items.Add("SSET")
                    .ComboBox.Items.Add("SETWB")
                    .ComboBox.Items.Add("SETCLMV")
                    .ComboBox.Items.Add("SETHD")
                    .ComboBox.Items.Add("SETTHSI")
                End If

                ' Only the exact value "N" gives the full symbol list; any other value, including
                ' empty, gives the list that excludes DW symbols.
                If mdlMain.MainGeneral.ExcludeDW = "N" Then
                    .ComboBox.Items.AddRange(mdlMain.arrSymbolListSet.ToArray)
                Else
                    .ComboBox.Items.AddRange(mdlMain.arrSymbolListSetMaiExcludeDW.ToArray)
                End If
                ' The autocomplete source is assigned once and then refreshed in the control,
                ' separately from the Items list built here.
                wcStockChart1.ComboBox.AutoCompleteCustomSource = mdlMain.AutoCPCustomSourceGraph
                wcStockChart1.RefreshCommandAutoCompleteCustomSource()

                ' bLoaded is set at this point, before the SETVI, TFEX, sector, industry, foreign
                ' and fund symbols are appended.
                bLoaded = True

                .ComboBox.Items.AddRange(mdlMain.arrListSETVISymbol.ToArray)
                ' The four TFEX lists are added only when a Graph permission entry exists and its
                ' TEXT_SUPPORT_TFEX value is "Y".
                If mdlMain.dictPermission.ContainsKey(FeatureType.Graph) Then
                    If mdlFunctions.GetValuePermission(FeatureType.Graph, "TEXT_SUPPORT_TFEX") = "Y" Then
                        .ComboBox.Items.AddRange(mdlMain.arrListTfexFutureSymbol.ToArray)
                        .ComboBox.Items.AddRange(mdlMain.arrListTfexOptionSymbol.ToArray)
                        .ComboBox.Items.AddRange(mdlMain.arrListTfexTradingSymbol.ToArray)
                        .ComboBox.Items.AddRange(mdlMain.arrListTfexContinuousSymbol.ToArray)
                    End If
                End If

                .ComboBox.Items.AddRange(mdlMain.arrSymbolListSector.ToArray)
                .ComboBox.Items.AddRange(mdlMain.arrSymbolListIndustry.ToArray)
                .ComboBox.Items.AddRange(mdlMain.arrSymbolListForeign.ToArray)
                .ComboBox.Items.AddRange(mdlMain.arrSymbolListIndustryMAI.ToArray)
                If mdlMain.dictPermission.ContainsKey(FeatureType.Graph) Then
                    If mdlFunctions.GetValuePermission(FeatureType.Graph, "SUPPORT_FUND_DATA") = "Y" Then
                        .ComboBox.Items.AddRange(mdlMain.arrSymbolListFund.ToArray)
                    End If
                End If

                Dim strparams() As String = Nothing

                ' Each formula entry is colon-separated, and only the text before the first colon
                ' is used as the name, so "ABC:xyz" adds "ABC". An entry with no colon is used
                ' whole. Only formula names are checked for duplicates before being added.
                For i As Integer = 0 To mdlMain.TemplateList.Formulars.Count - 1
                    strparams = mdlMain.TemplateList.Formulars(i).Split(":")
                    If Not .ComboBox.Items.Contains(strparams(0)) Then
                        .ComboBox.Items.Add(strparams(0))
                    End If
                Next
                ' The server date is passed to the chart as a "yyyy-MM-dd" string.
                .ServerDate = FormatDateForDateTimeServer(MainConfig.DateTimeServer, "yyyy-MM-dd")
            End With


        Catch ex As Exception
            ' Errors are logged with the type, method, message and line, and are not rethrown, so
            ' a failure leaves the combo partly filled.
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Only when Authorize is set is ControlComboBoxs replaced by a new list holding just the
    ''' chart's combo box; otherwise the existing list is left as it was.
    ''' </summary>
    Private Sub AddComboBoxForSetColor()
        Try
            If Authorize Then

                ControlComboBoxs = New List(Of ComboBox)
                ControlComboBoxs.Add(wcStockChart1.ComboBox)

            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' XmlIgnore keeps the controller out of the XML-serialized form state. The setter stores the
    ''' value in the base class before calling LoadTemplate, so the template is loaded only once a
    ''' controller is assigned and the form is authorized.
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
    ''' Both Range subitems share ArrangeToolStriptMenuItem_Click, which must tell them apart by the
    ''' clicked item. Each link item gets two Click handlers: the one passed to Add is attached
    ''' first and therefore runs first, then ContextMenuStrip1_Clicked applies the link flags to the
    ''' chart.
    ''' </summary>
    Protected Overrides Sub AddContextMenu()
        Try
            With ContextMenuStrip1
                AppearanceToolStripMenuItem.Visible = False
                ToolStripSeparatorMain3.Visible = False
                RangeToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_BRING_TO_FRONT, ImageList1.Images(0), AddressOf ArrangeToolStriptMenuItem_Click)
                RangeToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_SEND_TO_BACK, ImageList1.Images(1), AddressOf ArrangeToolStriptMenuItem_Click)

                ' The SendLink item is given a Name so it can be looked up by name rather than by
                ' its text.
                .Items.Add("SendLink", ImageList1.Images(5)).Name = "SendLink"
                .Items.Add("-")
                itemLink1 = LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_1, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                AddHandler itemLink1.Click, AddressOf ContextMenuStrip1_Clicked

                itemLink2 = LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_2, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                AddHandler itemLink2.Click, AddressOf ContextMenuStrip1_Clicked

                itemLink3 = LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_3, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                AddHandler itemLink3.Click, AddressOf ContextMenuStrip1_Clicked

                itemLink4 = LinkToolStripMenuItem.DropDownItems.Add(My.Resources.resContextMenu.TEXT_MENU_LINK_4, Nothing, AddressOf Me.LinkToolStripMenuItem_Click)
                AddHandler itemLink4.Click, AddressOf ContextMenuStrip1_Clicked


                .Items.Add(My.Resources.resContextMenu.TEXT_MENU_CLONE)

                CreateMenuHelpOnline()

                ' The RTD item is always added; without the RTDExcel permission it is shown
                ' disabled, so the menu has the same layout in both cases.
                If mdlMain.dictPermission.ContainsKey(FeatureType.RTDExcel) Then
                    .Items.Add("-")
                    .Items.Add(My.Resources.resContextMenu.TEXT_MENU_RTD, My.Resources.logo_excel)
                Else
                    .Items.Add("-")
                    .Items.Add(My.Resources.resContextMenu.TEXT_MENU_RTD, My.Resources.logo_excel).Enabled = False
                End If

                .Items.Add("-")
                ' This item's text is compared with strTempChartProperties in
                ' ContextMenuStrip1_ItemClicked to open the chart properties dialog.
                .Items.Add(strTempChartProperties, ImageList1.Images(2))


            End With
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' Passes the number of the first link flag that is set, checked in the order 1 to 4, to the
    ''' chart; if no flag is set, the chart's link window is left unchanged.
    ''' </summary>
    Public Sub ContextMenuStrip1_Clicked(sender As Object, e As EventArgs)
        Try
            If FormLink Then
                wcStockChart1.SetLinkWindow(1)
            ElseIf FormLink2 Then
                wcStockChart1.SetLinkWindow(2)
            ElseIf FormLink3 Then
                wcStockChart1.SetLinkWindow(3)
            ElseIf FormLink4 Then
                wcStockChart1.SetLinkWindow(4)
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The base handler runs first, and the link number is then sent to the chart on every click.
    ''' After that, the item's text chooses at most one action; unmatched items get nothing more.
    ''' </summary>
    Protected Overrides Sub ContextMenuStrip1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        Try
            MyBase.ContextMenuStrip1_ItemClicked(sender, e)


            Dim itemTemp As ToolStripItem = e.ClickedItem

            If FormLink Then
                wcStockChart1.SetLinkWindow(1)
            ElseIf FormLink2 Then
                wcStockChart1.SetLinkWindow(2)
            ElseIf FormLink3 Then
                wcStockChart1.SetLinkWindow(3)
            ElseIf FormLink4 Then
                wcStockChart1.SetLinkWindow(4)
            End If

            If itemTemp.Text = strTempChartProperties Then

                wcStockChart1.ShowChartPropertiesDialog()

            ElseIf itemTemp.Text = My.Resources.resContextMenu.TEXT_MENU_RTD Then
                ' Shown modally, so the menu action returns only after the RTD dialog closes.
                Dim frmrtdexcel As New frmGraphRTD(Me)
                frmrtdexcel.ShowDialog()

            ElseIf itemTemp.Text = My.Resources.resContextMenu.TEXT_MENU_GRAPH_TRADE_LINE Then
                CheckTradeLineOrderLink()

            End If

            Return

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Toggles linking of trade-line orders to this chart. When not logged in, it shows the login
    ''' form with bThisStockChartIsSender set to True for that call only, and stops if the login
    ''' still did not succeed.
    ''' </summary>
    Private Sub CheckTradeLineOrderLink()
        Try

            If Not bBarTradeIsLogin Then 'Nasdaq not Login
                bThisStockChartIsSender = True
                frmMainAppRef.DisplayefinBarTradeLogin("", True)
                bThisStockChartIsSender = False
                If Not bBarTradeIsLogin Then
                    Return
                End If
            End If

            ' When linking is already on, this turns it off: it stores "N", clears the menu image
            ' and removes the buy/sell lines. Otherwise it sets the chart flag, stores "Y", shows
            ' the check image and loads the orders.
            If CheckThisChartEnableTradeLineOrder() Then
                Controller.SetParameter("TRADE_LINE_ORDER_LINK", "N")
                GraphTradeLineToolStripMenuItem.Image = Nothing
                wcStockChart1.ClearALlBuySellLine()
                wcStockChart1.SetGraphTradeLineOrderToolStripMenuItemImage(False)
            Else


                wcStockChart1.bTradeLineOrderLink = True

                Controller.SetParameter("TRADE_LINE_ORDER_LINK", "Y")
                GraphTradeLineToolStripMenuItem.Image = ImageList1.Images(3)
                wcStockChart1.SetGraphTradeLineOrderToolStripMenuItemImage(True)
                LoadTradeLineOrderToThisChart("", False)
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' The menu opens only when doShowContextMenu was set beforehand. The flag is reset to False
    ''' after each opening attempt, so every opening needs it to be set again.
    ''' </summary>
    Protected Overrides Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Try

            If Not doShowContextMenu Then
                e.Cancel = True
            End If
            If CheckThisChartEnableTradeLineOrder() Then
                GraphTradeLineToolStripMenuItem.Image = ImageList1.Images(3)
            Else
                GraphTradeLineToolStripMenuItem.Image = Nothing
            End If

            Dim strSymbol As String = wcStockChart1.SymbolList
            OpenWithSymbol = strSymbol
            ' The symbol is trimmed and upper-cased for the lookup, so " ptt " is looked up as
            ' "PTT". OpenWithSymbol, however, keeps the untrimmed value.
            If Not dicSET.ContainsKey(strSymbol.Trim.ToUpper) Then
                NetProfitToolStripMenuItem.Enabled = False
                DividendAnalysisToolStripMenuItem.Enabled = False
                FundamentalToolStripMenuItem.Enabled = False
            Else
                NetProfitToolStripMenuItem.Enabled = True
                DividendAnalysisToolStripMenuItem.Enabled = True
                FundamentalToolStripMenuItem.Enabled = True
            End If

            doShowContextMenu = False

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
        ' The base handler is called outside the Try, so it runs even if the code above throws.
        MyBase.ContextMenuStrip1_Opening(sender, e)


    End Sub

    ''' <summary>
    ''' Registers each template formula name (the text before the first colon) in the active chart's
    ''' Formulas with a new empty Formula and in the autocomplete source. Names already present in
    ''' either one are skipped there.
    ''' </summary>
    Private Sub ImportFormular()
        Try

            Dim strparams() As String = Nothing


            For i As Integer = 0 To mdlMain.TemplateList.Formulars.Count - 1
                strparams = mdlMain.TemplateList.Formulars(i).Split(":")
                Dim formula As New Formula
                If Not wcStockChart1.ActiveChart.Formulas.ContainsKey(strparams(0)) Then
                    wcStockChart1.ActiveChart.Formulas.Add(strparams(0), formula)
                End If
                If Not AutoCPCustomSourceGraph.Contains(strparams(0)) Then
                    AutoCPCustomSourceGraph.Add(strparams(0))
                End If
            Next

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Formulas are switched on only when a Graph permission entry exists and ENABLED_FORMULAR is
    ''' "Y"; this method never switches them off.
    ''' </summary>
    Private Sub CheckPermissionFormular()
        Try
            If dictPermission.ContainsKey(FeatureType.Graph) Then
                If GetValuePermission(FeatureType.Graph, "ENABLED_FORMULAR") = "Y" Then
                    wcStockChart1.ChartPermission.EnabledFormula = True
                    RefreshFormular()
                End If
            End If

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + MethodBase.GetCurrentMethod().ToString() + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
