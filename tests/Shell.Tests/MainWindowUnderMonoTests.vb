Imports System.Reflection
Imports SmartPortal
Imports Xunit

''' <summary>
''' The main window's own jobs that failed under Mono: alert rules, file
''' deletes, favourites, Windows > Lock, the symbol tree's Open Graph, the kept theme at the start,
''' a chart picked in the graph toolbar's box and an imported template in the lists.
''' </summary>
<Collection("SmartWS")>
Public Class MainWindowUnderMonoTests

    Private ReadOnly oServer As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oServer = fixture
        ' The program's settings and lists pointed at the stand-in, as for ModuleWindowTests' windows.
        Dim oSetUp As New ModuleWindowTests(fixture)
        ' The program's log window of this thread (one another test made on its thread is not pumped).
        frmLoggingWindow = New frmLogging
    End Sub

    Private Shared Function FieldOf(Of T)(ByVal o As Object, ByVal strName As String) As T
        Return CType(o.GetType().GetField(strName, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(o), T)
    End Function

    Private Shared Function NewFolder() As String
        Dim strFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "MainWindowUnderMonoTests-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(strFolder)
        Return strFolder
    End Function

    ''' <summary>Alert Setting: an operator picked from its drop-down list lets the value be typed.</summary>
    <Fact>
    Public Sub PickingAnOperatorEnablesTheValue()
        Using oAlert As New TorneRel.Windows.Forms.AlertSettings.AlertSettingsControl
            Dim cmbOperator As ComboBox = FieldOf(Of ComboBox)(oAlert, "_cmbOperator")
            If cmbOperator.Items.Count = 0 Then cmbOperator.Items.AddRange({">=", "<="})
            cmbOperator.Enabled = True
            cmbOperator.SelectedIndex = 0
            Assert.True(FieldOf(Of TextBox)(oAlert, "_txtValue").Enabled)
        End Using
    End Sub

    ''' <summary>A favourite deleted (Manage My Favorite's Delete) is gone from its folder.</summary>
    <Fact>
    Public Sub ADeletedFavouriteIsGoneFromItsFolder()
        MainConfig.LocalFavoriteFolderPath = NewFolder()
        ' No main window of another test (disposed, or on a thread no longer pumped) takes the server's delete.
        frmMainAppRef = Nothing
        AddNewFavorite("Watch1")
        Dim strFile As String = IO.Path.Combine(MainConfig.LocalFavoriteFolderPath, "Watch1.xml")
        Assert.True(IO.File.Exists(strFile))
        RemoveFavorite("Watch1")
        Assert.False(IO.File.Exists(strFile))
    End Sub

    ''' <summary>Manage My Favorite lists the favourites saved in the favourites folder.</summary>
    <Fact>
    Public Sub TheSavedFavouritesAreListed()
        MainConfig.LocalFavoriteFolderPath = NewFolder()
        AddNewFavorite("Watch1")
        AddNewFavorite("Watch2")
        Assert.Equal({"Watch1", "Watch2"}, GetAllFavorite().Select(Function(f) f.Name).OrderBy(Function(s) s).ToArray())
    End Sub

    ''' <summary>Windows > Lock locks every window of the template (none of them has a Region).</summary>
    <Fact>
    Public Sub LockLocksEveryWindow()
        Dim oTemplate As New Template
        For i As Integer = 1 To 2
            oTemplate.Windows.Add(New ModuleController With {.Form = New frmMainModule})
        Next
        oTemplate.Locked(True)
        Assert.True(oTemplate.Windows.All(Function(w) w.Form.Locked))
    End Sub

    ''' <summary>View > Symbol's Open Graph takes a symbol of the program: the Graph's list holds the start's symbols.</summary>
    <Fact>
    Public Sub TheGraphListHoldsTheSymbols()
        arrSymbolListSet = New List(Of String) From {"PTT", "AOT"}
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        GetType(mdiPortal).GetMethod("CreateAutoCompleteCollection", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frmMain, Nothing)
        Assert.True(AutoCPCustomSourceGraph.Contains("PTT") AndAlso AutoCPCustomSourceGraph.Contains("AOT"))
    End Sub

    ''' <summary>A theme kept (its MDI background gold) is drawn at the next start.</summary>
    <Fact>
    Public Sub TheKeptThemeIsDrawnAtTheStart()
        Dim oStart As New MainWindowJobTests(oServer)
        Dim strUser As String = "kept-theme-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim oMain As mdiPortal = oStart.Start(strUser)
        Dim oColor As clsColorSetting = New clsColorSetting With {.NameOfTheme = "Pink", .MdiBackgroundColor = Color.Gold}
        oColor.Save(MainConfig.LocalConfigColorFile)
        oStart.Close(oMain)
        oMain = oStart.Start(strUser)
        Try
            Assert.True(PumpUntil(Function() oMain.PanelMdi.BackColor.ToArgb = Color.Gold.ToArgb, 10000), oMain.PanelMdi.BackColor.ToString())
        Finally
            oStart.Close(oMain)
        End Try
    End Sub

    ''' <summary>A Graph that loads a kept chart (as a chart picked in the toolbar's box) draws it.</summary>
    <Fact>
    Public Sub AGraphLoadingAKeptChartDrawsIt()
        ' The Graph bought as the stand-in's #109 gives it (data/features.txt): its chart shows the volume.
        Dim oBought As New clsPermission With {.FeaturesType = FeatureType.Graph}
        For Each strParam As String In SmartWS.DataStore.Rows("features.txt").First(Function(r) r(0) = "Graph").Skip(1)
            oBought.ParamList.Add(New clsParameters With {.Name = strParam.Split("="c)(0), .Value = strParam.Split("="c)(1)})
        Next
        Dim oGraph As StockChart = CType(ModuleWindowTests.Open(FeatureType.Graph, "SET", oBought).Form, StockChart)
        Dim oChart As TorneRel.Windows.Forms.StockChart.StockChart = oGraph.wcStockChart1
        Assert.True(PumpUntil(Function() oChart.ActiveChart.ChartState = TorneRel.Windows.Forms.StockChart.Chart.ChartStateType.Idle AndAlso oChart.AxStockChart.RecordCount > 0 AndAlso oChart.ActiveChart.Indicators.Count > 0, 30000), ModuleWindowTests.Logs())
        ' The start's template worker, which the window's save asks about.
        If SmartPortal.My.MyProject.Forms.mdiPortal.bgWorkerLoadTemplate Is Nothing Then SmartPortal.My.MyProject.Forms.mdiPortal.bgWorkerLoadTemplate = New ComponentModel.BackgroundWorker
        oGraph.UpdateController()
        Assert.Equal(1, oGraph.Controller.Chart.Indicators27.Count)
        oGraph.LoadTemplate()
        Assert.True(PumpUntil(Function() oChart.ActiveChart.ChartState = TorneRel.Windows.Forms.StockChart.Chart.ChartStateType.Idle AndAlso Not oChart.LoadingTemplate, 30000), ModuleWindowTests.Logs())
        ' The volume goes back to its own panel: the price panel's scale is the bars' (not down to the volume's 0).
        Assert.True(oChart.AxStockChart.GetMinY(0) > 0)
    End Sub

    ''' <summary>An imported template is offered on the template panel (which File > Template... lists).</summary>
    <Fact>
    Public Sub AnImportedTemplateIsOnTheTemplatePanel()
        Dim frmMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        frmMainAppRef = frmMain
        Dim hWnd As IntPtr = frmMain.Handle
        MainConfig.LocalTemplatePath = NewFolder()
        dictTemplateInfoDetail = New SortedDictionary(Of String, TemplateInfoDetailItem)
        SaveTemplateToServerNewLists(New List(Of SaveTemplateDataItem) From {New SaveTemplateDataItem With {.template = New Template With {.Name = "ImpLayout"}}}, False)
        Assert.Contains("ImpLayout", frmMain.PanelCustomize.Controls.OfType(Of Button)().Select(Function(b) b.Text))
    End Sub

End Class
