Imports SmartPortal
Imports LineStudy = TorneRel.Windows.Forms.StockChart.LineStudy
Imports Xunit

''' <summary>
''' The handlers of the main window and the module windows that had no Handles clause or
''' AddHandler, reached as the user reaches them, on the program's main window.
''' </summary>
<Collection("SmartWS")>
Public Class MainWindowHandlerTests

    ''' <summary>The module windows' controls reach the stand-in server, as the program's reach its web service.</summary>
    Public Sub New(ByVal oServer As ServerFixture)
        MainConfig.WebService = oServer.ServiceUrl
    End Sub

    ''' <summary>The main window as the program creates it (its default instance), with a new empty template active.</summary>
    Private Shared Function MainWindow() As mdiPortal
        If MainColor Is Nothing Then MainColor = New clsColorSetting
        If MainFont Is Nothing Then MainFont = New clsFontSetting
        If MainGeneral Is Nothing Then MainGeneral = New clsGeneralSetting
        ' A main window of its own: the one an earlier test used keeps that test's state.
        SmartPortal.My.MyProject.Forms.mdiPortal = Nothing
        Dim oMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        oMain.CreateControl()
        oMain.CreateBlankTemplate()
        Return oMain
    End Function

    Private Shared Sub Raise(ByVal oControl As Control, ByVal strMethod As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(strMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oControl, New Object() {e})
    End Sub

    <Fact>
    Public Sub ABoardButtonSwitchesTheMostActiveWindowsToItsBoard()
        dictPermission(FeatureType.MostActiveMainBoardValue) = New clsPermission With {.FeaturesType = FeatureType.MostActiveMainBoardValue}
        dictPermission(FeatureType.MostActiveMAIValue) = New clsPermission With {.FeaturesType = FeatureType.MostActiveMAIValue}
        Dim oMain As mdiPortal = MainWindow()
        oMain.ValueToolStripMenuItem3.PerformClick()
        Dim oWindow As ModuleController = TemplateList.ActiveTemplate.Windows.Cast(Of ModuleController).Last
        ' As the most-active template loads: its windows built in, its buttons named by board.
        oWindow.Builtin = True
        oMain.MostActiveButton1.Text = "Main Board"
        oMain.MostActiveButton3.Text = "MAI Board"

        oMain.MostActiveButton3.PerformClick()
        Assert.Equal(FeatureType.MostActiveMAIValue, oWindow.FeatureTypeId)
        Assert.True(oMain.MostActiveButton3.Checked)
        Assert.False(oMain.MostActiveButton1.Checked)

        oMain.MostActiveButton1.PerformClick()
        Assert.Equal(FeatureType.MostActiveMainBoardValue, oWindow.FeatureTypeId)
    End Sub

    <Fact>
    Public Sub TheChartToolbarActsOnTheActiveChart()
        dictPermission(FeatureType.Graph) = New clsPermission With {.FeaturesType = FeatureType.Graph}
        Dim oMain As mdiPortal = MainWindow()
        MainConfig.LocalCachePath = IO.Path.GetTempPath()
        Dim oWindow As New ModuleController With {.FeatureTypeId = FeatureType.Graph, .Width = 60, .Height = 60}
        oWindow.CreateNewForm()
        TemplateList.ActiveTemplate.Windows.Add(oWindow)
        TemplateList.ActiveTemplate.CurrentForm = oWindow
        oWindow.Form.Show()
        ' A symbol's twelve days on the chart, and two tools drawn on it.
        Dim oChart As TorneRel.Windows.Forms.StockChart.StockChart = CType(oWindow.Form, SmartPortal.StockChart).wcStockChart1
        oChart.AddSymbol("AAA")
        Dim oData As New TorneRel.Libraries.TechnicalAnalysis.Database
        oData.OpenDatabase(String.Join("|", Enumerable.Range(0, 12).Select(Function(i) New Date(2024, 1, 1).AddDays(i).ToString("yyyy-MM-dd") & ",10,11,9,10,100,1000")), ",")
        oChart.ActiveChart.Data.Add(oData)
        For Each strName As String In {"Trend1", "Trend2"}
            oChart.CreateLineStudy(0, strName, LineStudy.TrendLine, 1, 10, 5, 11, Color.Blue, 0, 1, 0, False, False, 0, "", False, Nothing, False)
        Next
        Dim oTools = oChart.ActiveChart.Panels(0).Tools

        oChart.ActiveChart.ActiveTool = oTools(0)
        oMain.RemoveToolSelectedToolStripMenuItem1.PerformClick()
        Assert.Equal(1, oTools.Count)
        oMain.RemoveToolAllToolStripMenuItem1.PerformClick()
        Assert.Empty(oTools)

        ' Go shows the pickers' period (and keeps its start in the window's settings).
        oMain.dtStartDate.Value = New Date(2024, 1, 3)
        Raise(oMain.btGo, "OnClick", EventArgs.Empty)
        Assert.Equal("2024/01/03", oWindow.GetParameter(SmartPortal.My.Resources.resModuleProperty.TEXT_START_DATE))

        oWindow.Form.Dispose()
    End Sub

    <Fact>
    Public Sub AClickOnATemplateTabOpensItsTemplate()
        Dim oMain As mdiPortal = MainWindow()
        Dim oFirst As Template = TemplateList.ActiveTemplate
        oMain.CreateBlankTemplate()
        Dim oTabs As TabControl = oMain.TabControlTemplate

        ' A click on the first template's tab (the tab control selects it as the button goes down).
        oTabs.SelectedIndex = oTabs.TabPages.IndexOfKey(oFirst.Name)
        Raise(oTabs, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Assert.Same(oFirst, TemplateList.ActiveTemplate)
    End Sub

    <Fact>
    Public Sub TheModuleMenuOpensTheAlertRulesOnTheWindowsSymbol()
        dictPermission(FeatureType.SectorIndex) = New clsPermission With {.FeaturesType = FeatureType.SectorIndex}
        dictPermission(FeatureType.OpenWithAlert) = New clsPermission With {.FeaturesType = FeatureType.OpenWithAlert}
        MainConfig.LocalConfigAlertFile = IO.Path.Combine(IO.Path.GetTempPath(), "MainWindowHandlerAlert.xml")
        AutoCPCustomSourceAlert.Add("PTT")
        Dim oMain As mdiPortal = MainWindow()
        oMain.SectorIndexToolStripMenuItem.PerformClick()
        Dim oForm As frmMainModule = TemplateList.ActiveTemplate.Windows.Cast(Of ModuleController).Last.Form
        oForm.OpenWithSymbol = "PTT"
        frmAlert = New frmAlertSetting  ' opened for the first time

        ' The alert rules are a dialog: closed once they are up.
        Dim strShown As String = Nothing
        Using oTimer As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler oTimer.Tick, Sub()
                                        If frmAlert Is Nothing OrElse Not frmAlert.Visible Then Exit Sub
                                        oTimer.Stop()
                                        strShown = frmAlert.wcAlertSetting.ComboBox.Text
                                        frmAlert.DialogResult = DialogResult.Cancel
                                    End Sub
            oTimer.Start()
            oForm.AlertToolStripMenuItem.PerformClick()
        End Using
        Assert.Equal("PTT", strShown)

        ' A ranking group's items follow the group; a click on the not-authorized panel activates the window.
        oForm.ImpactToolStripMenuItem.Enabled = False
        Assert.False(oForm.ImpactGainerToolStripMenuItem.Enabled)
        TemplateList.ActiveTemplate.ActiveWindow = Nothing
        Raise(oForm.pnlAuthorize, "OnClick", EventArgs.Empty)
        Assert.Same(oForm.Controller, TemplateList.ActiveTemplate.ActiveWindow)
    End Sub

End Class
