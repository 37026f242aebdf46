' Loads the PE/PBV zone analysis on PTT from the shared server and compares its five-row zone grid
' with values recomputed from the server's daily closes. NewControl fills the symbol list and sets
' the type and group spread combos. It then sets PE, period 7, trailing EPS 28, growth 2 and group
' spread 0 before LoadControl. Each test waits for five rows and closes the hosting form.
Imports TorneRel.Windows.Forms.PE_PBVZoneAnalysis
Imports Xunit

<Collection("SmartWS")>
Public Class Part029Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 PePbvZoneAnalysis does (NewControl, BackGroundProcess, LoadTemplate's defaults) on PTT.</summary>
    Private Function NewControl() As ucPePbvZone_Analysis
        Dim oControl As New ucPePbvZone_Analysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        ' Only symbols in these items are accepted, which the second test relies on.
        oControl.ComboBoxAutoComplete.Items.AddRange({"PTT", "KBANK", "SCC"})
        Host(oControl)
        oControl.SymbolList = "PTT"
        oControl.ComboBoxType.SelectedIndex = 0
        oControl.ComboBoxGroupSpread.SelectedIndex = 0
        oControl.PType = "PE"
        oControl.PeriodList = "7"
        oControl.Trailing_EPS = "28"
        oControl.ContinueGrowth = "2"
        oControl.GroupSpread = "0"
        oControl.LoadControl()
        Return oControl
    End Function

    Private Shared Function Grid(ByVal oControl As ucPePbvZone_Analysis) As DataGridView
        Return CType(FieldOf(oControl, "gridZone"), DataGridView)
    End Function

    <Fact>
    Public Sub TheZonesAreTheAverageAndStandardDeviationsOfTheSymbolsPEWithTheirForecastPrices()
        Dim oControl As ucPePbvZone_Analysis = NewControl()
        Assert.True(PumpUntil(Function() Grid(oControl).Rows.Count = 5))
        ' Each close divided by 2.79 and rounded to two decimals gives one PE value; the expected
        ' zones come from these values.
        Dim arrPE As Double() = SmartWS.DailyHistory.Closes("PTT").Select(Function(c) Math.Round(c / 2.79, 2)).ToArray()
        Dim dblAvg As Double = Math.Round(arrPE.Average(), 2)
        Dim oRow As DataGridViewRow = Grid(oControl).Rows(2)
        Assert.Equal("Avg", oRow.Cells(0).Value)
        Assert.Equal(dblAvg.ToString("0.00"), oRow.Cells(1).Value)
        ' Cell 2 is the percentage of days whose PE is at or above the average.
        Assert.Equal((arrPE.Count(Function(r) r >= dblAvg) * 100.0 / arrPE.Length).ToString("0.00"), oRow.Cells(2).Value)
        ' Cell 3 is the average times 2.79, then 1.28 twice, shown with two decimals.
        Assert.Equal((dblAvg * 2.79 * 1.28 * 1.28).ToString("0.00"), oRow.Cells(3).Value)
        ' Min-Max spreads the zones from the highest ratio down to the lowest, on the same reply.
        oControl.ComboBoxGroupSpread.SelectedIndex = 1
        ' In Min-Max mode row 0 holds the highest PE and row 4 the lowest.
        Assert.Equal(arrPE.Max().ToString("0.00"), Grid(oControl).Rows(0).Cells(1).Value)
        Assert.Equal(arrPE.Min().ToString("0.00"), Grid(oControl).Rows(4).Cells(1).Value)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ASymbolOutsideTheListIsNotAskedForAndTheZonesStay()
        Dim oControl As ucPePbvZone_Analysis = NewControl()
        Assert.True(PumpUntil(Function() Grid(oControl).Rows.Count = 5))
        Dim bAsked As Boolean = False
        AddHandler oControl.StartGetWs, Sub(s, t) bAsked = True
        ' NOSUCH is not among the combo items, so no StartGetWs request is raised and the PTT
        ' zones stay.
        oControl.SymbolList = "NOSUCH"
        Assert.False(bAsked)
        Assert.Equal("PTT", oControl.SymbolList)
        Assert.Equal(5, Grid(oControl).Rows.Count)
        oControl.FindForm().Close()
    End Sub

End Class
