' Members of the main window that its own parts, the module windows and the dialogs call and that
' no part of mdiPortal declared: hot keys, template loading, opening windows from the index-board
' menus and the symbol tree, the IR panel, news readers, the proxy dialog.

Partial Public Class mdiPortal

    Friend WithEvents SeldaraThaiTVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region "Hot keys"

    ''' <summary>Registers the program's hot keys (templates, Space, Esc) on the main window.</summary>
    Public Sub RegisterHotKeyApp(ByVal hWnd As IntPtr)
        If Me.InvokeRequired Then
            Me.Invoke(New RegisterHotKeyAppHandler(AddressOf RegisterHotKeyApp), hWnd)
        Else
            RegisterHotKeyCodes(Me.Handle)
        End If
    End Sub

    ''' <summary>
    ''' WM_HOTKEY: Space and Esc go to the active window; a template's hot key opens its
    ''' template; a report hot key opens its window.
    ''' </summary>
    Public Sub PressHotKey(ByVal wParam As IntPtr)
        Try
            Dim id As Integer = wParam.ToInt32
            If id = HOTKEY_SPACEBAR OrElse id = HOTKEY_ESC Then
                Dim oCurrent As ModuleController = If(TemplateList.ActiveTemplate Is Nothing, Nothing, TemplateList.ActiveTemplate.CurrentForm)
                If oCurrent IsNot Nothing AndAlso oCurrent.Form IsNot Nothing Then oCurrent.Form.PressHotKey(id)
                Exit Sub
            End If
            Dim strTemplate As String = TemplateList.GetNameTemplateByHotkey(id)
            If strTemplate <> "" Then
                LoadTemplateByClick(strTemplate)
            ElseIf TemplateList.HotKeysReport IsNot Nothing AndAlso TemplateList.GetHotkeyByFeatureReport(id) <> FeatureType.None Then
                CreateClientForm(TemplateList.ActiveTemplate, TemplateList.GetHotkeyByFeatureReport(id), 5, 5, 80, 70, False, "", False)
            End If
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>The hot-key list (frmHotkeyList) runs a hot key as if it were pressed.</summary>
    Public Sub SendHotkeyReport(ByVal wParam As IntPtr)
        PressHotKey(wParam)
    End Sub

#End Region

#Region "Templates"

    ''' <summary>
    ''' Opens a template by name (template buttons, tabs, hot keys, the standard-template store) and
    ''' shows the windows of the template then active, as the end of the load worker does
    ''' (bgWorkerLoadTemplate_RunWorkerCompleted): the load hid those of the template before.
    ''' </summary>
    Public Sub LoadTemplateByClick(ByVal TemplateName As String)
        If Me.InvokeRequired Then
            Me.Invoke(New LoadTemplateHandler(AddressOf LoadTemplateByClick), TemplateName)
        Else
            LoadTemplate(TemplateName)
            If TemplateList.ActiveTemplate IsNot Nothing Then TemplateList.ActiveTemplate.Show()
        End If
    End Sub

    Private Sub OnButtonTemplateClick(ByVal sender As Object, ByVal e As EventArgs)
        LoadTemplateByClick(GetSplitTemplateName(CType(sender, System.Windows.Forms.Button).Text))
    End Sub

#End Region

#Region "Windows opened from the index-board menus and the symbol tree"

    Private Sub OpenFeature(ByVal oFeature As FeatureType, Optional ByVal strInitialValue As String = "")
        CreateClientForm(TemplateList.ActiveTemplate, oFeature, 5, 5, 80, 70, False, strInitialValue, False)
    End Sub

    Private Sub OpenGraphWith(ByVal sender As Object, ByVal e As EventArgs)
        OpenGraph("SET")
    End Sub

    Private Sub OpenNewsWith(ByVal sender As Object, ByVal e As EventArgs) Handles NewsMenu.Click
        OpenFeature(FeatureType.News)
    End Sub

    Private Sub MarketMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SETToolStripMenuItem.Click
        OpenFeature(FeatureType.MarketInfo)
    End Sub

    Private Sub IndustryMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles IndustryIndexToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.IndustryIndex, 0, 0, 30, 80, False, "", False)
    End Sub

    Private Sub SectorMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SectorIndexToolStripMenuItem.Click
        OpenFeature(FeatureType.SectorIndex)
    End Sub

    Private Sub PriceMai_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PriceMai.Click
        OpenFeature(FeatureType.PriceMAI, "MAI#" & m_MAI.GetAllSymbol)
    End Sub

    Private Sub PriceSET50_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PriceSET50.Click
        OpenFeature(FeatureType.PriceSET50, "SET50#" & m_SET.SET50.GetAllSymbol)
    End Sub

    Private Sub PriceSET100_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PriceSET100.Click
        OpenFeature(FeatureType.PriceSET100, "SET100#" & m_SET.SET100.GetAllSymbol)
    End Sub

    Private Sub sSETToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SSETToolStripMenuItem.Click
        OpenFeature(FeatureType.PricesSET, "SSET#" & EncodeSymbols(strListsSET))
    End Sub

    Private Sub SETHDToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SETHDToolStripMenuItem.Click
        OpenFeature(FeatureType.PriceSETHD, "SETHD#" & EncodeSymbols(strListSETHD))
    End Sub

    Private Sub SETWBToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SETWBToolStripMenuItem.Click
        OpenFeature(FeatureType.PriceSETWB, "SETWB#" & EncodeSymbols(strListSETWB))
    End Sub

    ''' <summary>A sector of the "Price by Sector" menu: the price board of its symbols.</summary>
    Private Sub ClickMenuItemSector(ByVal sender As Object, ByVal e As EventArgs)
        OpenPrice(m_SET.GetIndexIndustryFormNameOfSector(CType(sender, ToolStripItem).Text))
    End Sub

    ''' <summary>The price board of a sector ("NAME#symbols").</summary>
    Public Sub OpenPrice(ByVal oSector As clsSector)
        If oSector Is Nothing Then Exit Sub
        OpenFeature(FeatureType.PriceSector, oSector.Name & "#" & oSector.GetAllSymbol)
    End Sub

    ''' <summary>The sector indices of an industry (its sector names joined with ";").</summary>
    Public Sub OpenSectorIndex(ByVal strSectors As String)
        OpenFeature(FeatureType.SectorIndex, strSectors)
    End Sub

    ''' <summary>A sector item of the Beta View by Sector menu (the menu item above them opens their list only).</summary>
    Private Sub OpenBetaViewBySector(ByVal sender As Object, ByVal e As EventArgs)
        OpenFeature(FeatureType.BetaViewBySector, CType(sender, ToolStripItem).Text)
    End Sub

    Private Sub ImpactSectorMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SectorToolStripMenuItem.Click
        OpenFeature(FeatureType.ImpactSector)
    End Sub

    Private Sub ImpactGainerMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GainerToolStripMenuItem3.Click
        OpenFeature(FeatureType.ImpactGainer)
    End Sub

    Private Sub ImpactLoserMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoserToolStripMenuItem3.Click
        OpenFeature(FeatureType.ImpactLoser)
    End Sub

    Private Sub OpenTop30With(ByVal sender As Object, ByVal e As EventArgs)
        OpenFeature(FeatureType.TopActive)
    End Sub

    Private Sub ProjectOpenGainer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GainerToolStripMenuItem8.Click
        OpenFeature(FeatureType.ProjectOpenGainer)
    End Sub

    Private Sub ProjectOpenLoser_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoserToolStripMenuItem8.Click
        OpenFeature(FeatureType.ProjectOpenLoser)
    End Sub

    Private Sub CompareAVGHorizontal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HorizontalToolStripMenuItem.Click
        CreateClientForm(TemplateList.ActiveTemplate, FeatureType.CompareAvgVol5Horizontal, 5, 5, 90, 90, False, "", False)
    End Sub

    Private Sub ProbabilityAnalysisToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ProbabilityAnalysisToolStripMenuItem.Click
        OpenFeature(FeatureType.ProbabilityAnalysis)
    End Sub

    Private Sub OpenReturnAnalysisWith(ByVal sender As Object, ByVal e As EventArgs)
        OpenFeature(FeatureType.ReturnAnalysis)
    End Sub

    Private Sub OpenScanBuySellWith(ByVal sender As Object, ByVal e As EventArgs) Handles ScanBuySellTrendToolStripMenuItem.Click
        OpenFeature(FeatureType.ScanBuySellTrend)
    End Sub

    Private Sub OpenScanTopFundamentalWith(ByVal sender As Object, ByVal e As EventArgs)
        OpenFeature(FeatureType.ScanTopFundamental)
    End Sub

    Private Sub OpenAdvanceTechnicalWith(ByVal sender As Object, ByVal e As EventArgs)
        OpenFeature(FeatureType.TechnicalAnalysis)
    End Sub

    Private Sub OpenTotalScanWith(ByVal sender As Object, ByVal e As EventArgs) Handles TotalScanToolStripMenuItem.Click
        OpenFeature(FeatureType.TotalScan)
    End Sub

#End Region

    ''' <summary>
    ''' The menu bar's IR item (tsIR) shows the symbol when it is a listed company with an IR page
    ''' (IRLink permission) and Settings' "IR Info" is on; the IR panel, with its last price and
    ''' change of the moment (dicSET, which the trades keep up to date), opens by a double click on that item.
    ''' </summary>
    Public Sub SetLinkIR(ByVal Symbol As String)
        If Symbol Is Nothing Then Exit Sub
        Symbol = Symbol.Trim.ToUpper
        Dim bIsIR As Boolean = ConvertFlagOption(MainGeneral.DisplayIRInfo) AndAlso dictPermission.ContainsKey(FeatureType.IRLink) AndAlso dicListedIR.ContainsKey(Symbol)
        ' A new symbol shows its values of the moment; the same one keeps those its trades gave.
        If bIsIR AndAlso Symbol <> MainConfig.LinkIR Then
            MainConfig.LinkIR = Symbol
            SetControlText(tsIR, Symbol)
            SetControlText(lbIRSymbol, Symbol)
            If dicSET IsNot Nothing AndAlso dicSET.ContainsKey(Symbol) Then
                SetControlText(lbIRLast, dicSET(Symbol).Last.ToString("#,##0.00"))
                SetControlText(lbIRChg, dicSET(Symbol).Chg.ToString("#,##0.00"))
                SetControlText(lbIRPerChg, dicSET(Symbol).PerChg.ToString("#,##0.00"))
            End If
        End If
        SetControlVisible(tsIR, bIsIR)
        If Not bIsIR Then SetControlVisible(PanelMainIR, False)
    End Sub

    ''' <summary>
    ''' "Double Click For Show IRPLUS": the IR panel opens (or closes) under the item. The second
    ''' press of a double click (Clicks 2) is taken, as Mono raises no DoubleClick for a tool-strip item.
    ''' </summary>
    Private Sub tsIR_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles tsIR.MouseDown
        If e.Clicks <> 2 Then Exit Sub
        Dim ptItem As Point = PointToClient(MenuBar.PointToScreen(New Point(tsIR.Bounds.Right, tsIR.Bounds.Bottom)))
        PanelMainIR.Location = New Point(Math.Max(0, ptItem.X - PanelMainIR.Width), ptItem.Y)
        PanelMainIR.Visible = Not PanelMainIR.Visible
        PanelMainIR.BringToFront()
    End Sub

#Region "News readers"

    ''' <summary>An insight article or file of a news list, in its own web window.</summary>
    Public Sub OpenNewsDetailInsight(ByVal Url As String)
        If frmDetailNewsInsight Is Nothing OrElse frmDetailNewsInsight.IsDisposed Then frmDetailNewsInsight = New frmDetailNewsInsight
        frmDetailNewsInsight.Url = Url
        frmDetailNewsInsight.Show()
        frmDetailNewsInsight.Activate()
    End Sub

    ''' <summary>A broker news item (011 wcNewsBCS) of the trade-line log: read like other broker news.</summary>
    Public Sub OpenNewsDetailBCS(ByVal strID As String, ByVal oitem As Object)
        OpenNewsDetail(strID, "", "BCS")
    End Sub

#End Region

    ''' <summary>
    ''' The web service could not be reached: the proxy dialog lists the saved proxy profiles; the
    ''' chosen one becomes the proxy of the connection (ProxyDetail.XML) and is tried again.
    ''' </summary>
    Private Sub CheckProxyAuthen()
        If frmSetDetailProxy Is Nothing OrElse frmSetDetailProxy.IsDisposed Then frmSetDetailProxy = New frmDialogSetProxy
        If IO.Directory.Exists(MainConfig.LocalRootPath & "\CacheProxy") Then
            For Each strFile As String In IO.Directory.GetFiles(MainConfig.LocalRootPath & "\CacheProxy", "*.xml")
                If IO.Path.GetFileName(strFile).ToUpper = FileProxyXMLName.ToUpper Then Continue For
                Dim oProfile As clsConnectionSetting = CType(TorneRel.Libraries.Serialization.SerializeProvider.Load(strFile, GetType(clsConnectionSetting)), clsConnectionSetting)
                If oProfile IsNot Nothing Then frmSetDetailProxy.ComboBox1.Items.Add(oProfile)
            Next
        End If
        If frmSetDetailProxy.ShowDialog() <> DialogResult.OK OrElse frmSetDetailProxy.ComboBox1.SelectedItem Is Nothing Then Exit Sub
        MainProxyConnection = CType(frmSetDetailProxy.ComboBox1.SelectedItem, clsConnectionSetting).Clone
        MainProxyConnection.Filename = MainConfig.LocalRootPath & "\CacheProxy\" & FileProxyXMLName
        MainProxyConnection.Encrypt(MainProxyConnection.Filename.ToUpper.Replace(".XML", ".txt"), MainProxyConnection.ProxyPassword)
        Dim strPassword As String = MainProxyConnection.ProxyPassword
        MainProxyConnection.ProxyPassword = ""
        MainProxyConnection.Save()
        MainProxyConnection.ProxyPassword = strPassword
        InitialXMLConfigProxy()
    End Sub

End Class
