' Members of the main window that fill its menus and panels from the symbol data and the
' templates, and that no part of mdiPortal declared.

Partial Public Class mdiPortal

    ''' <summary>The template panel's Standard or Customize tab: one button per template of that kind.</summary>
    Private Sub LoadTemplateSetToPanel(ByVal strType As String)
        Dim bStandard As Boolean = (strType = "standard")
        Dim lstTemplate As New List(Of String)
        If dictTemplateInfoDetail IsNot Nothing Then
            For Each oItem As TemplateInfoDetailItem In dictTemplateInfoDetail.Values
                If (oItem.type = enumTemplateTypeId.standard_template) = bStandard Then lstTemplate.Add(oItem.template_name)
            Next
        End If
        lstTemplate.Sort()
        InitializeTemplateButtons(lstTemplate, If(bStandard, PanelStandard, PanelCustomize), False)
        If bStandard Then tpStandardTemplate.Tag = strType Else tpCustomizeTemplate.Tag = strType
    End Sub

    ''' <summary>The Price by Sector and Beta View by Sector menus list the SET sectors.</summary>
    Private Sub CreateMenuPriceAndBetaViewBySector()
        If dicSector Is Nothing Then Exit Sub
        ToolStripSectorMenuItem.DropDownItems.Clear()
        BetaViewBySectorlToolStripMenuItem.DropDownItems.Clear()
        For Each strSector As String In dicSector.Keys
            ToolStripSectorMenuItem.DropDownItems.Add(strSector, Nothing, AddressOf ClickMenuItemSector)
            BetaViewBySectorlToolStripMenuItem.DropDownItems.Add(strSector, Nothing, AddressOf OpenBetaViewBySector)
        Next
    End Sub

    ''' <summary>The Smart Ranking by Industry and by Sector menus list the SET industries and sectors.</summary>
    Private Sub CreateMenuSmartRankingByIndustry()
        IndustrySmartRankingToolStripMenuItem.DropDownItems.Clear()
        SectorSmartRankingToolStripMenuItem.DropDownItems.Clear()
        If dicIndustry IsNot Nothing Then
            For Each strIndustry As String In dicIndustry.Keys
                IndustrySmartRankingToolStripMenuItem.DropDownItems.Add(strIndustry, Nothing, AddressOf DRToolStripMenuItem1_Click)
            Next
        End If
        If dicSector IsNot Nothing Then
            For Each strSector As String In dicSector.Keys
                SectorSmartRankingToolStripMenuItem.DropDownItems.Add(strSector, Nothing, AddressOf DRToolStripMenuItem1_Click)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The symbol boxes of the windows suggest and accept the symbols of the start's symbol data:
    ''' SET (all SET and mai symbols), sectors, industries, the TFEX series (futures alone for the
    ''' TFEX portfolio), SET and TFEX together, the Price and Fundamental and Beta View lists (the
    ''' symbols, sectors, industries and markets their windows list), warrants, the High-Low board's
    ''' symbols (SET, foreign and markets, as its list), the TFEX option
    ''' series, combinations, the futures analysis series, the underlyings, and the Graph's list (the
    ''' symbols its chart box lists: markets, SET symbols, SET VI, TFEX series and funds as the Graph
    ''' permission allows them, sectors, industries and foreign; its formulas join as a Graph loads them).
    ''' </summary>
    Private Sub CreateAutoCompleteCollection()
        AutoCPCustomSourceSet.Clear()
        AutoCPCustomSourceSector.Clear()
        AutoCPCustomSourceIndustry.Clear()
        If dicSET IsNot Nothing Then AutoCPCustomSourceSet.AddRange(dicSET.Keys.ToArray())
        If dicSector IsNot Nothing Then AutoCPCustomSourceSector.AddRange(dicSector.Keys.ToArray())
        If dicIndustry IsNot Nothing Then AutoCPCustomSourceIndustry.AddRange(dicIndustry.Keys.ToArray())
        FillAutoComplete(AutoCPCustomSourceTFEX, arrSymbolListTfex)
        FillAutoComplete(AutoCPCustomSourceTFEXFuture, arrListTfexFutureSymbol)
        FillAutoComplete(AutoCPCustomSourceSetAndTFEX, arrSymbolListSet, arrSymbolListTfex)
        FillAutoComplete(AutoCPCustomSourceStockInfo, arrSymbolListSet, arrSymbolListSector, arrSymbolListIndustry, arrSymbolListIndustryMAI, strListMarket_Symbol)
        FillAutoComplete(AutoCPCustomSourceWarrant, arrListWarrantSymbol)
        FillAutoComplete(AutoCPCustomSourcePriceHL, arrSymbolListSet, arrSymbolListForeign, strListMarket_Symbol)
        FillAutoComplete(AutoCPCustomSourceTFEXOptionQuote, arrListTfexOptionQuoteSymbol)
        FillAutoComplete(AutoCPCustomSourceCombinationSeries, arrListTFEXCombinationSeries)
        FillAutoComplete(AutoCPCustomSourceFutureAnalysis, arrListTfexSingle, arrListTfexOptionQuoteSymbol)
        FillAutoComplete(AutoCPCustomSourceSetUnderlying, arrSymbolListSetUnderlying)
        Dim bGraphTfex As Boolean = dictPermission.ContainsKey(FeatureType.Graph) AndAlso GetValuePermission(FeatureType.Graph, "TEXT_SUPPORT_TFEX") = "Y"
        Dim bGraphFund As Boolean = dictPermission.ContainsKey(FeatureType.Graph) AndAlso GetValuePermission(FeatureType.Graph, "SUPPORT_FUND_DATA") = "Y"
        FillAutoComplete(AutoCPCustomSourceGraph, strListMarket_Symbol, arrSymbolListSet, arrListSETVISymbol, If(bGraphTfex, arrListTfexFutureSymbol, Nothing), If(bGraphTfex, arrListTfexOptionSymbol, Nothing),
                         If(bGraphTfex, arrListTfexTradingSymbol, Nothing), If(bGraphTfex, arrListTfexContinuousSymbol, Nothing), arrSymbolListSector, arrSymbolListIndustry, arrSymbolListForeign, arrSymbolListIndustryMAI, If(bGraphFund, arrSymbolListFund, Nothing))
    End Sub

    Private Shared Sub FillAutoComplete(ByVal oSource As AutoCompleteStringCollection, ByVal ParamArray arrLists As List(Of String)())
        oSource.Clear()
        For Each lst As List(Of String) In arrLists
            If lst IsNot Nothing Then oSource.AddRange(lst.Where(Function(s) s <> "").ToArray())
        Next
    End Sub

    ''' <summary>
    ''' The TFEX groups of the price boards' Select Group lists (PriceTFEX, PriceSETAdvance): under
    ''' one item, a header for futures and one for options, each holding the instrument ids of its
    ''' series (the keys of dicGroupTFEX).
    ''' </summary>
    Private Sub CreateMenuIndexBoardTFEX()
        CMIndexBoardMainTFEX.Items.Clear()
        If m_TFEX Is Nothing OrElse dicGroupTFEX Is Nothing OrElse dicGroupTFEX.Count = 0 Then Exit Sub
        Dim oPrice As ToolStripMenuItem = CType(CMIndexBoardMainTFEX.Items.Add("Price TFEX"), ToolStripMenuItem)
        AddMenuGroupsTFEX(oPrice, "Futures", m_TFEX.SymbolFuture)
        AddMenuGroupsTFEX(oPrice, "Options", m_TFEX.SymbolOption)
    End Sub

    Private Shared Sub AddMenuGroupsTFEX(ByVal oParent As ToolStripMenuItem, ByVal strHeader As String, ByVal lstSeries As List(Of clsSymbolTFEX))
        Dim lstGroups As List(Of String) = lstSeries.Select(Function(o) o.InstrumentID).Distinct().ToList()
        If lstGroups.Count = 0 Then Exit Sub
        Dim oHeader As ToolStripMenuItem = CType(oParent.DropDownItems.Add(strHeader), ToolStripMenuItem)
        For Each strGroup As String In lstGroups
            oHeader.DropDownItems.Add(strGroup)
        Next
    End Sub

    ''' <summary>Price > Price List > SET > Warrant: the board of the SET and mai warrants, as the other Price List groups open.</summary>
    Private Sub PriceWarrant_Click(ByVal sender As Object, ByVal e As EventArgs) Handles WarrantToolStripMenuItem.Click
        OpenFeature(FeatureType.PriceWarrant, "WARRANT#" & m_SET.Warrant.GetAllSymbol)
    End Sub

    ''' <summary>
    ''' The program's web pages render in the engine's current mode (FEATURE_BROWSER_EMULATION for
    ''' this executable, 11001 = IE11 edge); where there is no registry the call is only logged.
    ''' </summary>
    Private Sub SetWebBrowserProperties()
        Try
            Using oKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(BrowserEmulationKey)
                oKey.SetValue(IO.Path.GetFileName(Application.ExecutablePath), 11001, Microsoft.Win32.RegistryValueKind.DWord)
            End Using
        Catch ex As Exception
            AddErrorToLog("SetWebBrowserProperties : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' A fund's fact sheet (a document of the fund web service): the download dialog saves it as the
    ''' fund's symbol; its Open opens the saved file (Open Folder opened the folder itself).
    ''' </summary>
    Public Sub DownloadFundFactSheet(ByVal strSymbol As String, ByVal strUrl As String)
        If strUrl = "" Then Exit Sub
        Try
            If frmDownloadFactSheet Is Nothing OrElse frmDownloadFactSheet.IsDisposed Then frmDownloadFactSheet = New frmDownloadFactSheetF
            frmDownloadFactSheet.strSymbol = strSymbol
            frmDownloadFactSheet.Url = strUrl
            frmDownloadFactSheet.SetDefaultValue()
            If frmDownloadFactSheet.ShowDialog(Me) = DialogResult.OK AndAlso frmDownloadFactSheet.OpenType = frmDownloadFactSheetF.enumOpenType.open_file Then
                Process.Start(frmDownloadFactSheet.strFilePath)
            End If
        Catch ex As Exception
            AddErrorToLog("DownloadFundFactSheet : " & ex.Message)
        End Try
    End Sub

    ''' <summary>An order of the trade-line log, double-clicked: the chart of its symbol, where its line is drawn.</summary>
    Public Sub InitialDisplayTradeLineOrderLog(ByVal oitem As Object)
        Dim oOrder As prjNews.NewsBarTradeLineItem = TryCast(oitem, prjNews.NewsBarTradeLineItem)
        If oOrder IsNot Nothing AndAlso oOrder.symbol <> "" Then OpenGraph(oOrder.symbol)
    End Sub

    ''' <summary>
    ''' The first load: the SET and TFEX index bars show their indices in the theme's colours when
    ''' the user holds them, from the server's summaries (SET and mai: Cmd 0161, TFEX classes: Cmd
    ''' 0162, as the Market Info windows load them) given to them as the real-time IU, MIU and 38
    ''' lines that follow.
    ''' </summary>
    Private Sub LoadDataToIndexBar()
        IndexBoardSET.Authorize = dictPermission.ContainsKey(FeatureType.IndexBarSET)
        IndexBoardTFEX.Authorize = dictPermission.ContainsKey(FeatureType.IndexBarTFEX)
        SetControlVisible(IndexBoardSET, IndexBoardSET.Authorize)
        SetControlVisible(IndexBoardTFEX, IndexBoardTFEX.Authorize)
        SetIndexBoardColor()
        If IndexBoardSET.Authorize Then RequestIndexBar("0161", "SET;MAI")
        If IndexBoardTFEX.Authorize Then RequestIndexBar("0162", "")
    End Sub

    Private Sub RequestIndexBar(ByVal strCmd As String, ByVal strParam As String)
        Dim ws As New TorneRel.Libraries.WebService.wsRef.Service With {.Url = MainConfig.WebService, .Proxy = MainConfig.Myproxy, .Timeout = MainConfig.TimeoutWS}
        AddHandler ws.ReturnValueCompleted, AddressOf IndexBar_ReturnValueCompleted
        ws.ReturnValueAsync(MainConfig.KeyAuth, strCmd, strParam, strCmd)
        AddLogsTaggingGetWS(strCmd, ws.Url)
    End Sub

    ''' <summary>
    ''' Rows "|"-separated: 0161 "name;index;chg;%chg;high;low;volume;value;trades;advances;
    ''' declines;unchanged;time", 0162 "market;class;status;deals;volume;open interest;time".
    ''' </summary>
    Private Sub IndexBar_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs)
        Try
            For Each strRow As String In e.Result.Split("|"c)
                Dim r() As String = strRow.Split(";"c)
                If CStr(e.UserState) = "0162" Then
                    If r.Length >= 7 Then DataInIndexBoardTFEX("38," & String.Join(";", r(1), r(6), r(3), r(4)))
                ElseIf r.Length >= 13 Then
                    ' SET_IU / SET_MIU: index, change, %change, value, trades, volume, up/down/unchanged volume, advances, declines, unchanged, SET50, market, filler, time.
                    DataInIndexBoardSET(If(r(0) = "SET", "IU,", "MIU,") & String.Join(";", r(1), r(2), r(3), r(7), r(8), r(6), "", "", "", r(9), r(10), r(11), "", "", "", r(12)))
                End If
            Next
            ' TFEX-ALL, the whole market's 38 line (no class): the classes' deals and volume summed, the first class's status.
            Dim arrClasses()() As String = e.Result.Split("|"c).Select(Function(s) s.Split(";"c)).Where(Function(r) r.Length >= 7).ToArray()
            If CStr(e.UserState) = "0162" AndAlso arrClasses.Length > 0 Then
                DataInIndexBoardTFEX("38,;" & arrClasses.Max(Function(r) r(6)) & ";" & arrClasses.Sum(Function(r) Val(r(3))) & ";" & arrClasses.Sum(Function(r) Val(r(4))))
                SetControlText(menuStatustfex, arrClasses(0)(2))
            End If
        Catch ex As Exception
            AddErrorToLog("IndexBar_ReturnValueCompleted : " & ex.Message)
        End Try
    End Sub

    ''' <summary>The analyst forecast of a symbol (from the Fundamental window).</summary>
    Public Sub OpenForecast(ByVal Symbol As String)
        OpenFeature(FeatureType.Forecast, Symbol)
    End Sub

    ''' <summary>The Form 246-2 filings of a symbol (from the Fundamental window).</summary>
    Public Sub OpenForm246(ByVal Symbol As String)
        OpenFeature(FeatureType.Form246_2, Symbol)
    End Sub

    ''' <summary>A new Trademan token (Cmd #0153): the Stock Analysis pages load again and post it.</summary>
    Private Sub RefreshTrademanToken()
        If Me.InvokeRequired Then
            Me.Invoke(New RefreshTrademanTokenHandler(AddressOf RefreshTrademanToken))
            Exit Sub
        End If
        For Each oTemplate As Template In TemplateList.Templates
            For Each oModule As ModuleController In oTemplate.Windows
                If oModule.FeatureTypeId = FeatureType.StockAnalysisWeb AndAlso oModule.Form IsNot Nothing Then oModule.Form.LoadTemplate()
            Next
        Next
    End Sub

End Class
