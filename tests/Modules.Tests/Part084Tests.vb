' Runs the forecast control on PTT. NewControl sets the combo and the excepted category 7600,
' hosts the control and waits for the first rows. Cell finds a column by its position in
' wcForecast.ColumnNames split on ";". A double-click is simulated by invoking DataGridView's
' protected OnCellDoubleClick by reflection, which raises the grid's CellDoubleClick event.
Imports System.Reflection
Imports prjForecast
Imports Xunit

<Collection("SmartWS")>
Public Class Part084Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 Forecast does, on PTT with the report category 7600 excepted.</summary>
    Private Function NewControl() As wcForecast
        Dim oControl As New wcForecast With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        oControl.ComboBox.Items.AddRange({"PTT", "KBANK", "BE8"})
        ' Excepting 7600 drops GAMMA's report, which leaves two rows.
        oControl.ExceptCatgory.Add("7600")
        Host(oControl)
        oControl.SymbolList = "PTT"
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() Grid(oControl).Rows.Count > 0))
        Return oControl
    End Function

    Private Function Grid(ByVal oControl As wcForecast) As DataGridView
        Return CType(FieldOf(oControl, "gridForecast"), DataGridView)
    End Function

    Private Function Cell(ByVal oControl As wcForecast, ByVal intRow As Integer, ByVal strColumn As String) As String
        ' Like the item lookup in the fundamental tests, an unknown column name gives -1 and
        ' throws.
        Return CStr(Grid(oControl).Rows(intRow).Cells(Array.IndexOf(wcForecast.ColumnNames.Split(";"c), strColumn)).Value)
    End Function

    <Fact>
    Public Sub ListsTheReportsNewestFirstWithTheUpsideOnThePrice()
        Dim oControl As wcForecast = NewControl()
        Dim dblPrice As Double = SmartWS.Market.Quotes().First(Function(x) x.Symbol = "PTT").Price
        ' data/forecasts.txt: GAMMA's report is of the excepted category 7600
        Assert.Equal(2, Grid(oControl).Rows.Count)
        Assert.Equal("ALPHA SECURITIES", Cell(oControl, 0, "Broker"))
        Assert.Equal(Date.Today.AddDays(-3).ToString("yyyy-MM-dd"), Cell(oControl, 0, "Date"))
        Assert.Equal("40.00", Cell(oControl, 0, "Target"))
        ' Upside is (target − price) × 100 / price. For example, a target of 40 on a price of 32
        ' gives 25.00, as the next test checks.
        Assert.Equal(((40 - dblPrice) * 100 / dblPrice).ToString("0.00"), Cell(oControl, 0, "Upside %"))
        Assert.Equal("HOLD", Cell(oControl, 1, "Recommendation"))
        Assert.Contains("Average target 37.50", CType(FieldOf(oControl, "LabelConsensus"), Label).Text)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ALiveTradeMovesTheUpsideAndADoubleClickGivesTheReportsNewsId()
        Dim oControl As wcForecast = NewControl()
        ' A PTT trade at 32 makes row 0's upside (40 − 32) × 100 / 32 = 25.00.
        oControl.DataIn(LeLine("PTT", 32, 10, 34.25))
        Assert.Equal("25.00", Cell(oControl, 0, "Upside %"))
        Dim strNewsID As String = ""
        AddHandler oControl.DoubleClickColumn, Sub(s) strNewsID = s
        ' DataGridViewCellEventArgs(1, 1) is column 1, row 1. The event gives that report's news
        ' id, R2002, rather than the cell text.
        GetType(DataGridView).GetMethod("OnCellDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Grid(oControl), {New DataGridViewCellEventArgs(1, 1)})
        Assert.Equal("R2002", strNewsID)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ASymbolWithNoReportsShowsNoForecast()
        Dim oControl As wcForecast = NewControl()
        oControl.SymbolList = "BE8"
        ' The grid empties only after pumping, and the label then reads that BE8 has no forecast.
        Assert.True(PumpUntil(Function() Grid(oControl).Rows.Count = 0))
        Assert.Equal("BE8: no forecast", CType(FieldOf(oControl, "LabelConsensus"), Label).Text)
        oControl.FindForm().Close()
    End Sub

End Class
