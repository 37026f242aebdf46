Imports System.Reflection
Imports SmartPortal
Imports Xunit

''' <summary>
''' The main window's jobs as a user works them after a start of the program
''' (as TypedSymbolWindowTests starts it): the menu bar's compact index, the export's end, the trade-line
''' order log's broker login, the News window's symbol search, the Portfolio SET title band.
''' </summary>
<Collection("SmartWS")>
Public Class MainWindowUserJobTests

    Private ReadOnly oServer As ServerFixture
    Private ReadOnly oWindows As TypedSymbolWindowTests

    Public Sub New(ByVal oServer As ServerFixture)
        Me.oServer = oServer
        oWindows = New TypedSymbolWindowTests(oServer)
    End Sub

    ''' <summary>With the Index Bar off, the menu bar shows the SET index of the start's Cmd 0161 and TFEX-ALL's deals and volume (Cmd 0162's classes summed).</summary>
    <Fact>
    Public Sub TheMenuBarsCompactIndexShowsTheIndices()
        Dim frm As mdiPortal = Nothing
        oWindows.Start("compact-index", frm, "IndexBarSET", "IndexBarTFEX")
        Try
            Assert.True(PumpUntil(Function() frm.menulastset.Text <> "-" AndAlso frm.menuvoltfex.Text <> "-", 20000), "the compact index stays ""-""")
            Assert.Equal({"1388.71", "3.29", "0.24%"}, {frm.menulastset.Text, frm.menuchgset.Text, frm.menuPOSET.Text})
            Assert.Equal({"9", "807"}, {frm.menudealtfex.Text, frm.menuvoltfex.Text})
        Finally
            oWindows.oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>File > Export of a template of the user's kept on the server throws nothing out of its last step (opening the folder).</summary>
    <Fact>
    Public Sub AnExportThrowsNothingOnceItHasCompleted()
        Dim frm As mdiPortal = Nothing
        oWindows.Start("export-completed", frm)
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "MainWindowUserJobTests-" & Guid.NewGuid().ToString("N"))
        Dim oAnswer As New System.Windows.Forms.Timer With {.Interval = 100}
        Try
            ' ExportCompleted, saved and kept on the server as the program uploads it (Cmd 0034).
            Dim strFile As String = IO.Path.Combine(MainConfig.LocalTemplatePath, "ExportCompleted.xml")
            Call New Template With {.Name = "ExportCompleted", .Filename = strFile}.Save()
            oServer.NewService().ReturnValue(MainConfig.UserID, "0034", frm.GetStrUpdateByClass(New clsUploadDownloadTemplate With {.CustomerID = MainConfig.Customer_UserID,
                .TemplateTypeID = UploadDownloadTemplateType.User, .UserID = MainConfig.UserID, .TemplateName = "ExportCompleted", .TemplateValue = IO.File.ReadAllText(strFile)}))
            dictTemplateInfoDetail("ExportCompleted") = New TemplateInfoDetailItem With {.template_name = "ExportCompleted", .type = enumTemplateTypeId.customize_template}
            frmLoggingWindow = New frmLogging
            ' (The start's answering of any modal window would close the dialog.)
            CType(ModuleWindowTests.FieldOf(oWindows.oStart, "oAnswerMessages"), System.Windows.Forms.Timer).Stop()
            ' File > Export's dialog: Export once the templates are listed and checked; its messages answered.
            Using frmExport As New frmExportFileF(strFolder, strFolder)
                AddHandler oAnswer.Tick, Sub()
                                             For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                                 If oForm Is frmExport AndAlso frmExport.ButtonExport.Enabled AndAlso frmExport.ListView1.CheckedItems.Count > 0 Then frmExport.ButtonExport.PerformClick()
                                                 If oForm IsNot frmExport AndAlso oForm.Modal Then oForm.DialogResult = DialogResult.OK
                                             Next
                                         End Sub
                oAnswer.Start()
                frmExport.ShowDialog()
            End Using
            PumpUntil(Function() False, 1000)
            ' (Here no program opens the folder: that is logged with its own message, not as an exception out of the export's last step.)
            Assert.DoesNotContain("target of an invocation", ModuleWindowTests.Logs())
        Finally
            oAnswer.Stop()
            If IO.Directory.Exists(strFolder) Then IO.Directory.Delete(strFolder, True)
            oWindows.oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>Trade Line Order Log without a broker login asks for the login and opens no window.</summary>
    <Fact>
    Public Sub TradeLineOrderLogStopsAtTheBrokerLogin()
        Dim frm As mdiPortal = Nothing
        oWindows.Start("tradeline-log", frm, "TradeLineOrder", "TradeLineOrderLog")
        Try
            frmBarTradeLogin = Nothing
            frm.TradeLineOrderLogToolStripMenuItem.PerformClick()
            Assert.NotNull(frmBarTradeLogin)
            Assert.DoesNotContain(TemplateList.ActiveTemplate.Windows, Function(w) w.FeatureTypeId = FeatureType.TradeLineOrderLog)
        Finally
            oWindows.oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>
    ''' A symbol searched in News titles the News window, and the link it sends (on the
    ''' main window's worker, as StartGetWs hands it on) passes the News window to the linked
    ''' window opened after it.
    ''' </summary>
    <Fact>
    Public Sub ANewsSearchTitlesTheNewsAndReachesTheLinkedWindows()
        Dim frm As mdiPortal = Nothing
        oWindows.Start("news-search", frm, "News", "Fundamental")
        Try
            frm.NewsMenu.PerformClick()
            Dim oNews As News = CType(TemplateList.ActiveTemplate.Windows.Last().Form, News)
            frm.ToolStripMenuItem26.PerformClick()
            Dim oFundamental As Form = TemplateList.ActiveTemplate.Windows.Last().Form
            oNews.wcNews1.FilterSymbol = "PTT"
            oNews.wcNews1.Button_search_Click(Nothing, EventArgs.Empty)
            Assert.True(PumpUntil(Function() oNews.Text.EndsWith("News PTT"), 10000), oNews.Text)
            frm.bgWorkerSendSymbolLink.RunWorkerAsync("SET;PTT")
            Assert.True(PumpUntil(Function() oFundamental.Text.EndsWith("Fundamental PTT"), 20000), oFundamental.Text)
        Finally
            oWindows.oStart.Close(frm)
        End Try
    End Sub

    ''' <summary>Portfolio SET's tool strip lies below its title band.</summary>
    <Fact>
    Public Sub PortfolioSetKeepsItsTitleBand()
        Dim frm As mdiPortal = Nothing
        oWindows.Start("portfolio-set", frm, "PortfolioSET")
        Try
            frm.ToolStripMenuItem8.PerformClick()
            Dim oPortfolio As PortfolioSet = CType(TemplateList.ActiveTemplate.Windows.Last().Form, PortfolioSet)
            Assert.True(oPortfolio.PointToClient(oPortfolio.ToolStripPortSET.PointToScreen(Point.Empty)).Y >= oPortfolio.TitleHeight)
        Finally
            oWindows.oStart.Close(frm)
        End Try
    End Sub

End Class
