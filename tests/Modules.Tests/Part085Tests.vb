' Runs the Form 246 control. NewControl hosts it on PTT with a two-symbol combo and waits for the
' filings grid to fill. Tests then compare cells, or switch the symbol and wait for LoadComplete
' to name the new symbol.
Imports prjForm246
Imports Xunit

<Collection("SmartWS")>
Public Class Part085Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    Private Function NewControl() As wcForm246
        Dim oControl As New wcForm246 With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        oControl.ComboBox.Items.AddRange({"PTT", "SCC"})
        Host(oControl)
        oControl.SymbolList = "PTT"
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() Grid(oControl).Rows.Count > 0))
        Return oControl
    End Function

    Private Function Grid(ByVal oControl As wcForm246) As DataGridView
        Return CType(FieldOf(oControl, "gridForm246"), DataGridView)
    End Function

    <Fact>
    Public Sub ListsTheSymbolsFilingsNewestFirst()
        Dim oControl As wcForm246 = NewControl()
        ' data/form246.txt: three filings of PTT
        Dim oGrid As DataGridView = Grid(oControl)
        Assert.Equal(3, oGrid.Rows.Count)
        ' FormattedValue is compared here, so the number columns are checked as displayed, for
        ' example 145,000,000 with separators.
        Assert.Equal({Date.Today.AddDays(-6).ToString("yyyy-MM-dd"), "THAI ENERGY HOLDING", "Acquisition", "145,000,000", "4.98", "5.49", "Purchase on the exchange"},
                     oGrid.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.FormattedValue)))
        ' Row 1 is the next older filing, a disposal.
        Assert.Equal("Disposal", CStr(oGrid.Rows(1).Cells(2).Value))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ASymbolWithNoFilingsEmptiesTheList()
        Dim oControl As wcForm246 = NewControl()
        Dim strLoaded As String = ""
        ' LoadComplete's first argument is the symbol loaded. Waiting for "SCC" ensures the empty
        ' grid is SCC's result and not a state from before the load.
        AddHandler oControl.LoadComplete, Sub(s, t) strLoaded = s
        oControl.SymbolList = "SCC"
        Assert.True(PumpUntil(Function() strLoaded = "SCC"))
        Assert.Equal(0, Grid(oControl).Rows.Count)
        oControl.FindForm().Close()
    End Sub

End Class
