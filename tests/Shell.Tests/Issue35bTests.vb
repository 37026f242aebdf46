Imports SmartPortal
Imports Xunit

''' <summary>
''' Windows that get their data but draw it wrongly (issue 35, from the blank cells on): each opened
''' as the program opens it (Issue28Tests.Open) and read as its screen shows it.
''' </summary>
<Collection("SmartWS")>
Public Class Issue35bTests

    Public Sub New(ByVal fixture As ServerFixture)
        ' The program's settings and lists pointed at the stand-in, as for the issue 28 windows.
        Dim oSetUp As New Issue28Tests(fixture)
    End Sub

    Private Shared Function FieldOf(ByVal obj As Object, ByVal strName As String) As Object
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase
        Dim oField As Reflection.FieldInfo = obj.GetType().GetField(strName, Flags)
        If oField Is Nothing Then oField = obj.GetType().GetField("_" & strName, Flags)
        Return oField.GetValue(obj)
    End Function

    ''' <summary>The cells of the rows not selected whose text is drawn in the colour of their background.</summary>
    Private Shared Function BlankCells(ByVal oGrid As DataGridView) As String
        Return String.Join(", ", From r In oGrid.Rows.Cast(Of DataGridViewRow)() Where Not r.Selected From c In r.Cells.Cast(Of DataGridViewCell)()
                                 Where c.InheritedStyle.ForeColor.ToArgb() = c.InheritedStyle.BackColor.ToArgb() Select r.Index & ":" & c.OwningColumn.HeaderText)
    End Function

    <Fact>
    Public Sub ReturnAnalysisDrawsEachRowsSymbolLastAndBase()
        arrListSet50Symbol = New List(Of String) From {"PTT", "KBANK", "ADVANC"}
        Dim oWindow As ModuleController = Issue28Tests.Open(FeatureType.ReturnAnalysis, "SET50")
        Dim oGrid = CType(FieldOf(oWindow.Form.RefControl, "gridData"), DataGridView)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count = 3), Issue28Tests.Logs())
        Assert.Equal("", BlankCells(oGrid))
    End Sub

    <Fact>
    Public Sub ShortFinancialDrawsItsItemNames()
        Dim oWindow As ModuleController = Issue28Tests.Open(FeatureType.ShortFinancialAnalysis, "PTT")
        Dim oGrid = CType(FieldOf(oWindow.Form.RefControl, "gridData"), DataGridView)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 1), Issue28Tests.Logs())
        Assert.Equal("Net Profit", CStr(oGrid.Rows(1).Cells(0).Value))
        Assert.Equal("", BlankCells(oGrid))
    End Sub

    <Fact>
    Public Sub SpreadPriceAnalysisDrawsTheTimeAndSymbolOfAMove()
        Dim oWindow As ModuleController = Issue28Tests.Open(FeatureType.SpreadPriceAnalysis, "")
        Dim oGrid = CType(CType(FieldOf(oWindow.Form.RefControl, "arrGrids"), DataGridView())(0), DataGridView)
        ' PTT from 34.00 to 34.25 and 34.50: one price spread each, then two within the minutes.
        For Each strPrice As String In {"34.00", "34.25", "34.50"}
            oWindow.Form.DataInText("LE,PTT;" & strPrice & ";" & String.Join(";", Enumerable.Repeat("0", 43)), "LE", "PTT")
            PumpUntil(Function() False, 100)
        Next
        Assert.True(PumpUntil(Function() oGrid.Rows.Count = 1), Issue28Tests.Logs())
        oGrid.ClearSelection()
        Assert.Equal("PTT", CStr(oGrid.Rows(0).Cells(1).Value))
        Assert.Equal("", BlankCells(oGrid))
    End Sub

    <Fact>
    Public Sub PortfolioTotalsStripShowsItsValueBoxes()
        Dim oWindow As ModuleController = Issue28Tests.Open(FeatureType.PortfolioSET, "")
        Dim oTotal = CType(FieldOf(oWindow.Form.RefControl, "tstxtTotalCost"), ToolStripTextBox)
        Assert.True(PumpUntil(Function() oTotal.Text <> ""), Issue28Tests.Logs())
        ' Wide enough for the total it holds, as the strip lays it out.
        Assert.True(oTotal.TextBox.Width >= 80, oTotal.TextBox.Width.ToString())
    End Sub

    <Fact>
    Public Sub SmartRankingRepaintsEveryColumnWhenItsRowsAreSortedAgain()
        Dim arrSymbols As String() = {"PTT", "KBANK", "ADVANC"}
        arrSymbolListSet = arrSymbols.ToList()
        MainConfig.LocalTemplateUserSmartRankingPath = IO.Path.GetTempPath()
        Dim oWindow As ModuleController = Issue28Tests.Open(FeatureType.SmartRankingSET, String.Join(";", arrSymbols.Select(Function(x) CStr(oEncryptDecrypt.Encode(x)))))
        Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = oWindow.Form.RefControl.oGridList
        Assert.Equal("%Chg", oGrid.CurrentColumnSort.Name)
        PumpUntil(Function() False, 1000)
        Dim lstPainted As New List(Of Rectangle)
        AddHandler oGrid.PictureBox.Paint, Sub(sender, e) lstPainted.Add(e.ClipRectangle)
        ' A trade changes a row's % change; the window sorts its rows again (048's LE path) and
        ' every column is drawn in the new order, not only the cell it flashes.
        For i As Integer = 0 To 2
            oGrid.CurrentColumnSort.Items(i).Text = {"1.00", "0.50", "3.90"}(i)
        Next
        oGrid.SortCurrentColumn()
        Assert.True(PumpUntil(Function() oGrid.ItemsSort(1) = 0), String.Join(",", oGrid.ItemsSort) & " " & oGrid.CurrentColumnSort.TypeColumn.ToString() & " " & oGrid.TypeSorting.ToString() & " " & String.Join(",", oGrid.CurrentColumnSort.Items.Select(Function(x) x.Text)))
        PumpUntil(Function() False, 500)
        Assert.True(lstPainted.Any(Function(r) r.Height >= oGrid.PictureBox.Height), String.Join(" ", lstPainted))
    End Sub

End Class
