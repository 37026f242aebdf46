' Hosts each analysis and fundamental control with the shared service, sets its colours, symbols
' and dates, loads it, and pumps events until its grids fill. It then checks that text stays
' readable by comparing the fore and back colours of cells, check boxes, buttons and list items.
' It also checks that tool-strip boxes are wide enough for their text and that Esc and Space reach
' each control. Each test closes its host form at the end.
Imports Xunit

''' <summary>
''' Analysis and fundamental windows whose figures were right but could not be read:
''' each control set up as its 069 window sets it, on the window's black, and read as drawn.
''' </summary>
<Collection("SmartWS")>
Public Class AnalysisWindowReadabilityTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The cells of the rows not selected whose text is drawn in the colour of their background.</summary>
    Private Shared Function BlankCells(ByVal oGrid As DataGridView) As String
        Return String.Join(", ", From r In oGrid.Rows.Cast(Of DataGridViewRow)() Where Not r.Selected From c In r.Cells.Cast(Of DataGridViewCell)()
                                 Where c.Visible AndAlso c.InheritedStyle.ForeColor.ToArgb() = c.InheritedStyle.BackColor.ToArgb() Select r.Index & ":" & c.OwningColumn.HeaderText)
    End Function

    <Fact>
    Public Sub VolumeAnalysisDrawsEachColumnOfItsLevels()
        ' CurDate is written with the invariant culture, so its separator stays a slash under any
        ' locale. It also serves as both ends of the date range.
        Dim oControl As New prjVolumeAtPrice.wcVolumeAtPrice With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .CurDate = Date.Today.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)}
        oControl.SymbolListSet = New List(Of String) From {"PTT"}
        ' Host shows the control on a form and installs a WindowsFormsSynchronizationContext, so
        ' service replies are handled on this thread while PumpUntil runs.
        Host(oControl)
        oControl.BgColor = Color.Black
        oControl.SymbolList = "PTT"
        oControl.TypeMode = "0"
        oControl.StartDate = oControl.CurDate
        oControl.EndDate = oControl.CurDate
        oControl.LoadControl()
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridVolume"), DataGridView)
        ' The test waits for exactly three rows rather than any, so the check runs on the full
        ' reply and not on a partly filled grid.
        Assert.True(PumpUntil(Function() oGrid.Rows.Count = 3))
        ' Selection is cleared first so that BlankCells checks every row; a selected first row
        ' would otherwise be skipped.
        oGrid.ClearSelection()
        Assert.Equal("", BlankCells(oGrid))
        ' FindForm gives the form from Host, and closing that shown form disposes the control with
        ' it.
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub NvdrCostAverageDrawsEveryCellAndItsDateBoxes()
        Dim oControl As New NVDRCostAvgAnalysis.ucNVDRCostAvgAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .VolumeColor = Color.White, .ValueColor = Color.White}
        oControl.ComboBoxAutoComplete.Items.AddRange({"PTT", "KBANK"})
        Host(oControl)
        oControl.BgColor = Color.Black
        oControl.StartDate = "2026/12/07"
        oControl.EndDate = "2026/12/11"
        oControl.SymbolData = "PTT,KBANK"
        oControl.LoadControl()
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridCost"), DataGridView)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count = 2))
        oGrid.ClearSelection()
        Assert.Equal("", BlankCells(oGrid))
        ' Wide enough for the dates they hold, as the strip lays them out.
        Assert.True(oControl.TextBoxDateStart.TextBox.Width >= 90, oControl.TextBoxDateStart.TextBox.Width.ToString())
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub FundamentalDrawsItsLabelsQuartersHeadlinesAndButtonsAtTheWindowsSize()
        Dim oControl As New prjFundamental.wcFundamental With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .NorMalColor = Color.Yellow}
        oControl.ComboBox.Items.AddRange({"PTT", "KBANK"})
        Dim oForm As Form = Host(oControl)
        ' This is the client size the window opens at; the layout checks below depend on it.
        oForm.ClientSize = New Size(908, 315)
        oForm.BackColor = Color.Black
        oControl.BgColor = Color.Black
        Dim oInfo = CType(FieldOf(oControl, "gridInfo"), DataGridView), oQuarters = CType(FieldOf(oControl, "gridQuarter"), DataGridView)
        Dim oNews = CType(FieldOf(oControl, "ListViewNews"), ListView)
        Dim oPainted As Color
        ' Records the fore colour actually used when row 1, column 0 is painted inside the clip.
        AddHandler oInfo.CellPainting, Sub(s, e) If e.RowIndex = 1 AndAlso e.ColumnIndex = 0 AndAlso e.ClipBounds.IntersectsWith(e.CellBounds) Then oPainted = e.CellStyle.ForeColor
        ' This first wait, before the load, only lets the grid draw once at its size; its result
        ' is ignored.
        PumpUntil(Function() oPainted <> Color.Empty)
        oControl.SymbolList = "PTT"
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() oQuarters.Rows.Count > 0 AndAlso oNews.Items.Count > 0))
        ' The label Price as painted, not only as styled.
        Assert.True(PumpUntil(Function() oPainted = Color.Yellow, 2000), oPainted.ToString())
        ' DisplayedRowCount(False) counts only fully shown rows, so this fails when the quarters
        ' grid is squeezed below one row.
        Assert.True(oQuarters.DisplayedRowCount(False) > 0)
        ' The headline list must start at or below the bottom of the info grid, not overlap it.
        Assert.True(oNews.Top >= oInfo.Bottom, oNews.Top & " " & oInfo.Bottom)
        Assert.NotEqual(oNews.BackColor.ToArgb(), oNews.Items(0).SubItems(1).ForeColor.ToArgb())
        Dim oButton = CType(FieldOf(oControl, "ButtonForecast"), Button)
        Assert.NotEqual(oButton.BackColor.ToArgb(), oButton.ForeColor.ToArgb())
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub NetProfitAnalysisDrawsItsYearsAndChoices()
        Dim oControl As New prjNetProfitAnalysis.wcNetProfitAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl,
            .BgToolStripColor = SystemColors.Control, .FontToolStripColor = SystemColors.ControlText}
        oControl.oListOfSymbolSetMai.Add("PTT")
        Host(oControl).BackColor = Color.Black
        oControl.BgColor = Color.Black
        oControl.SymbolList = "PTT"
        oControl.LoadControl()
        ' The grid is found as the first DataGridView among the direct children, not by field
        ' name.
        Dim oGrid As DataGridView = oControl.Controls.OfType(Of DataGridView)().First()
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        oGrid.ClearSelection()
        Assert.Equal("", BlankCells(oGrid))
        Dim oShowAsOf As CheckBox = oControl.Controls.OfType(Of FlowLayoutPanel)().First().Controls.OfType(Of CheckBox)().First()
        Assert.NotEqual(oShowAsOf.BackColor.ToArgb(), oShowAsOf.ForeColor.ToArgb())
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub PePbvAvgAnalysisDrawsItsBandsAndTakesTheLivePrice()
        Dim oControl As New TorneRel.Windows.Forms.PePbvAvgAnalysis.ucPePbvAvgAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .FontHeaderColor = Color.White}
        oControl.ComboBoxAutoComplete.Items.Add("PTT")
        Host(oControl).BackColor = Color.Black
        oControl.BgColor = Color.Black
        oControl.PermissionDay = "90,120,180"
        oControl.SymbolList = "PTT"
        oControl.LoadControl()
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridAvg"), DataGridView)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count = 3))
        oGrid.ClearSelection()
        Assert.Equal("", BlankCells(oGrid))
        Dim oGraph = CType(FieldOf(oControl, "chkGraph"), CheckBox)
        Assert.NotEqual(oGraph.BackColor.ToArgb(), oGraph.ForeColor.ToArgb())
        ' The host hands each live line to DataIn, late-bound: a trade above every price at an average.
        Dim oHosted As Object = oControl
        oHosted.DataIn(LeLines.LeLine("PTT", 100, 10, 34.25))
        ' After the line arrives, row 0, column 6 must take the control's DownColor, read from the
        ' cell's own Style.
        Assert.Equal(oControl.DownColor, oGrid.Rows(0).Cells(6).Style.ForeColor)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ScoreAndZoneAnalysesDrawTheirNamesAndShares()
        Dim oScore As New F_Score_G_Score_Analysis.ucFScoreGScoreAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        Host(oScore)
        oScore.BgColor = Color.Black
        oScore.oListSymbols.Add("PTT")
        oScore.SymbolList = "PTT"
        oScore.LoadControls()
        ' Both controls are hosted and loaded before either grid is awaited, so their replies can
        ' arrive together while one loop pumps.
        Dim oZone As New TorneRel.Windows.Forms.PE_PBVZoneAnalysis.ucPePbvZone_Analysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        oZone.ComboBoxAutoComplete.Items.Add("PTT")
        Host(oZone)
        oZone.BgColor = Color.Black
        oZone.SymbolList = "PTT"
        oZone.LoadControl()
        For Each oGrid As DataGridView In {CType(FieldOf(oScore, "gridScore"), DataGridView), CType(FieldOf(oZone, "gridZone"), DataGridView)}
            Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
            oGrid.ClearSelection()
            Assert.Equal("", BlankCells(oGrid))
        Next
        oScore.FindForm().Close()
        oZone.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ScanConditionShowsItsValueBox()
        Dim oCondition As New TorneRel.Windows.Forms.ScanTopFundamental.ConditionControl()
        Host(oCondition)
        oCondition.ValueCondition1 = "40.00"
        ' A condition that never holds pumps for 200 ms, letting the strip lay out its text box
        ' before its width is read.
        PumpUntil(Function() False, 200)
        Dim oValue = CType(FieldOf(oCondition, "tstxtConditionValue1"), ToolStripTextBox)
        ' Wide enough for the value it holds, as the strip lays it out.
        Assert.True(oValue.TextBox.Width >= 75, oValue.TextBox.Width.ToString())
        oCondition.FindForm().Close()
    End Sub

    ''' <summary>
    ''' The host calls OnEsc (also on each deactivation) and OnspaceBar late-bound on the symbol
    ''' windows; Esc drops the text typed in the symbol box.
    ''' </summary>
    <Fact>
    Public Sub SymbolWindowsAnswerTheHostsEscAndSpace()
        Dim oFundamental As New prjFundamental.wcFundamental With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        oFundamental.ComboBox.Items.AddRange({"PTT", "KBANK"})
        Host(oFundamental)
        oFundamental.SymbolList = "PTT"
        oFundamental.LoadControl()
        ' A partial entry replaces the loaded symbol's text, so Esc has something to drop.
        oFundamental.ComboBox.Text = "KBA"
        ' With an Object loop variable, OnspaceBar and OnEsc are late-bound calls, as the host
        ' makes them. The last three controls are new and never hosted or loaded, so the calls
        ' must not fail on them.
        For Each oControl As Object In {oFundamental, New prjForm246.wcForm246(), New prjForecast.wcForecast(), New prjVolumeAtPrice.wcVolumeAtPrice()}
            oControl.OnspaceBar()
            oControl.OnEsc()
        Next
        Assert.Equal("PTT", oFundamental.ComboBox.Text)
        oFundamental.FindForm().Close()
    End Sub

End Class
