Imports Xunit

''' <summary>
''' Analysis and fundamental windows whose figures were right but could not be read (issue 42):
''' each control set up as its 069 window sets it, on the window's black, and read as drawn.
''' </summary>
<Collection("SmartWS")>
Public Class Issue42Tests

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
        Dim oControl As New prjVolumeAtPrice.wcVolumeAtPrice With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .CurDate = Date.Today.ToString("yyyy/MM/dd", Globalization.CultureInfo.InvariantCulture)}
        oControl.SymbolListSet = New List(Of String) From {"PTT"}
        Host(oControl)
        oControl.BgColor = Color.Black
        oControl.SymbolList = "PTT"
        oControl.TypeMode = "0"
        oControl.StartDate = oControl.CurDate
        oControl.EndDate = oControl.CurDate
        oControl.LoadControl()
        Dim oGrid As DataGridView = CType(FieldOf(oControl, "gridVolume"), DataGridView)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count = 3))
        oGrid.ClearSelection()
        Assert.Equal("", BlankCells(oGrid))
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

End Class
