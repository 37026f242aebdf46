Imports SmartPortal
Imports Xunit

''' <summary>
''' The main window's graph toolbars on a Graph window opened as the program opens it,
''' with the stand-in's history of its symbol.
''' </summary>
<Collection("SmartWS")>
Public Class GraphToolbarTests

    Public Sub New(ByVal fixture As ServerFixture)
        ' The settings of the started program, pointed at the stand-in (as the module windows' tests set them).
        Dim oSetup As New ModuleWindowTests(fixture)
    End Sub

    Private Shared Function OpenChart() As TorneRel.Windows.Forms.StockChart.StockChart
        MainConfig.LocalCachePath = IO.Path.Combine(IO.Path.GetTempPath(), "GraphToolbarTests")
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.Graph, "KBANK")
        Dim oChart = CType(oWindow.Form.RefControl, TorneRel.Windows.Forms.StockChart.StockChart)
        ' The history loaded and drawn (the chart's load ends with LoadSymbolCompleted).
        Dim blnDrawn As Boolean = False
        AddHandler oChart.LoadSymbolCompleted, Sub() blnDrawn = True
        Assert.True(PumpUntil(Function() blnDrawn), ModuleWindowTests.Logs())
        ' The window's title bar got its close button (its font follows the title font).
        Assert.DoesNotContain("CreateButtonClose", ModuleWindowTests.Logs())
        Return oChart
    End Function

    <Fact>
    Public Sub MoveAndResetZoomShiftAndRestoreTheVisibleRecords()
        Dim oChart = OpenChart()
        Dim oMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        Dim intCount As Integer = CInt(oChart.ActiveChart.Data(0).GetRecordCount)
        ' The history is drawn once: the control holds one record a history row.
        Assert.Equal(intCount, oChart.AxStockChart.RecordCount)
        oMain.ExpandChart.PerformClick()
        Dim intFirst As Integer = oChart.ActiveChart.FirstVisibleRecord
        Assert.True(intFirst > 1)

        oMain.MoveLeftChart.PerformClick()
        Assert.True(oChart.ActiveChart.FirstVisibleRecord < intFirst)
        Dim intLeft As Integer = oChart.ActiveChart.FirstVisibleRecord
        oMain.MoveRightChart.PerformClick()
        Assert.True(oChart.ActiveChart.FirstVisibleRecord > intLeft)

        oMain.ResetZoomButton.PerformClick()
        Assert.Equal(1, oChart.ActiveChart.FirstVisibleRecord)
        Assert.True(oChart.ActiveChart.LastVisibleRecord >= intCount)
    End Sub

    ''' <summary>The template folder opens the chart's file dialog; the chosen file's name becomes the template's name.</summary>
    <Fact>
    Public Sub TheTemplateFolderNamesTheTemplateAfterTheChosenFile()
        OpenChart()
        Dim oMain As mdiPortal = SmartPortal.My.MyProject.Forms.mdiPortal
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        Using oTimer As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler oTimer.Tick, Sub()
                                        Dim oDialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "Open File Template Graph")
                                        If oDialog Is Nothing Then Exit Sub
                                        oTimer.Stop()
                                        ' Mono's file dialog: a file name typed, then Open.
                                        Dim oFileDialog As Object = oDialog.GetType().GetField("owner", Flags).GetValue(oDialog)
                                        CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(oFileDialog), ComboBox).Text = IO.Path.Combine(IO.Path.GetTempPath(), "GraphToolbarChart.xml")
                                        CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(oFileDialog), Button).PerformClick()
                                    End Sub
            oTimer.Start()
            GetType(Control).GetMethod("OnClick", Flags).Invoke(oMain.btFolderTemplateGraph, New Object() {EventArgs.Empty})
        End Using
        Assert.EndsWith("GraphToolbarChart", oMain.ComboBoxChart.Text)
    End Sub

End Class
