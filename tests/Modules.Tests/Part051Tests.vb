' Tests for the ProbabilityAnalysis control, loaded by LoadMarket with only the MARKET grouping
' permitted, checked or not, over a 5-day window. The first test recomputes, from SmartWS symbols
' and daily closes, the share of SET stocks' day-on-day moves that rose, held and fell. It
' compares those shares with grid row 3 and the control's EndOfDay. The second test checks that
' "No Data." appears when the grouping is unchecked.
Imports System.Globalization
Imports TorneRel.Windows.Forms.ProbabilityAnalysis
Imports Xunit

<Collection("SmartWS")>
Public Class Part051Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 ProbabilityAnalysis does, with the MARKET option (checked as given) on a 5-day window.</summary>
    Private Function LoadMarket(ByVal bChecked As Boolean) As ProbabilityAnalysis
        Dim oControl As New ProbabilityAnalysis With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .MaxDayAvg = 5, .DayAvg = "5",
            .FontName = "Tahoma", .FontSize = 9, .Sectors = "ENERG;BANK", .Industries = "RESOURC;FINCIAL"}
        oControl.AuthenOptions.Add("MARKET", "MARKET")
        ' Concatenating bChecked gives "True" or "False" as the checked field of the option
        ' string.
        oControl.AllOptions.Add("MARKET", "1;#000080;" & bChecked & ";True")
        Host(oControl)
        oControl.LoadControl()
        Return oControl
    End Function

    <Fact>
    Public Sub GoShowsHowOftenEachMarketsStocksRoseAndFellOverTheWindow()
        Dim oControl As ProbabilityAnalysis = LoadMarket(True)
        Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = CType(FieldOf(oControl, "oGridList"), TorneRel.Libraries.StockGridView.StockGridList)
        ' The wait needs at least four rows and a filled row 4, so both the SET and mai rows have
        ' arrived.
        Assert.True(PumpUntil(Function() oGrid.Rows >= 4 AndAlso oGrid.TextMatrix(4, 1) <> ""))

        ' Row 3 is SET: the share of its stocks' last five daily closes that rose, held and fell.
        Dim intUp, intSame, intDown As Integer
        ' Only symbols.txt rows whose column 2 is SET are counted.
        For Each arr As String() In SmartWS.DataStore.Rows("symbols.txt").FindAll(Function(a) a(2) = "SET")
            Dim arrCloses As Double() = SmartWS.DailyHistory.Closes(arr(0))
            ' Each of the last five closes is compared with the one before it, so every symbol
            ' needs at least six closes; for example, 10, 11, 11, 10.5, 12, 12 gives 2 up, 2 same
            ' and 1 down.
            For i As Integer = arrCloses.Length - 5 To arrCloses.Length - 1
                If arrCloses(i) > arrCloses(i - 1) Then intUp += 1 Else If arrCloses(i) < arrCloses(i - 1) Then intDown += 1 Else intSame += 1
            Next
        Next
        Dim intAll As Integer = intUp + intSame + intDown
        ' The shares are taken over all moves of all SET symbols together and formatted as
        ' invariant "0.00"; for example, 2 of 5 moves is "40.00".
        Assert.Equal({"SET", (intUp / intAll * 100).ToString("0.00", CultureInfo.InvariantCulture), (intSame / intAll * 100).ToString("0.00", CultureInfo.InvariantCulture), (intDown / intAll * 100).ToString("0.00", CultureInfo.InvariantCulture)},
                     {oGrid.TextMatrix(3, 1), oGrid.TextMatrix(3, 4), oGrid.TextMatrix(3, 5), oGrid.TextMatrix(3, 6)})
        Assert.Equal("mai", oGrid.TextMatrix(4, 1))
        Dim lstDates As List(Of Date) = SmartWS.DailyHistory.TradingDates(120)
        ' EndOfDay must be the last of the 120 trading dates, written as yyyy-MM-dd.
        Assert.Equal(lstDates(lstDates.Count - 1).ToString("yyyy-MM-dd"), oControl.EndOfDay)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub GoWithNoGroupingCheckedShowsNoData()
        Dim oControl As ProbabilityAnalysis = LoadMarket(False)
        Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = CType(FieldOf(oControl, "oGridList"), TorneRel.Libraries.StockGridView.StockGridList)
        Assert.True(PumpUntil(Function() oGrid.Rows >= 3 AndAlso oGrid.TextMatrix(3, 1) <> ""))
        ' With MARKET unchecked, row 3 shows only the text "No Data.".
        Assert.Equal("No Data.", oGrid.TextMatrix(3, 1))
        oControl.FindForm().Close()
    End Sub

End Class
