' Loads the fundamental ranking control from the shared server and checks the ranked grid it
' fills. LoadRanking hands in a permission text, the group list and saved combo positions, then
' pumps until wsIsLoadFinished. The permission text decides which ranking is requested, so a
' ranking number the server lacks leaves a No Data row. The last test only sets ParamGroup on an
' unhosted control and reads the group combo.
Imports FundamantalRanking
Imports TorneRel.Libraries.StockGridView
Imports Xunit

<Collection("SmartWS")>
Public Class Part025Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>
    ''' Created and loaded as 069 FundamentalRanking does: permission and group lists, the saved
    ''' combo positions, then LoadControl, which sends the first request.
    ''' </summary>
    Private Function LoadRanking(ByVal strPermission As String) As StockGridList
        Dim oControl As New ucFundamantalRanking With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .FontName = "Tahoma", .FontSize = 9}
        Host(oControl)
        oControl.ParaPermission = strPermission
        ' Types are split by "|", the type name from its entries by "#", entries by ";" and code
        ' from name by ",".
        oControl.ParamGroup = "Index#SET,SET;SET50,SET50|Sector#BANK,Banking"
        oControl.IndexCmd = 0
        ' Index 1 picks the second period, 6M of "3M,6M,12M", which is why the first test reads
        ' the header Prev(6M).
        oControl.IndexPriod = 1
        oControl.IndexSelectGroup = 1
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() oControl.wsIsLoadFinished))
        Return oControl.oGridList
    End Function

    <Fact>
    Public Sub RanksTheSetByNetProfitGrowthOverSixMonths()
        ' quarters.txt: KBANK's last two quarters made 30,192.70 M฿ against 24,446.10 a year
        ' before, +23.51%, the best of the SET; SCC's -22.33% is the worst.
        Dim oGrid As StockGridList = LoadRanking("1,Net Profit#3M,6M,12M|2,Revenue#3M,6M")
        ' Row 1 is the header; rows 2 to 8 run from the best, KBANK, down to the worst, SCC.
        Assert.Equal(8, oGrid.Rows)
        ' Symbol cells carry a leading space.
        Assert.Equal({" KBANK", "24,446.10", "30,192.70", "23.51", "14/11/2026"},
                     {oGrid.TextMatrix(2, 2), oGrid.TextMatrix(2, 3), oGrid.TextMatrix(2, 4), oGrid.TextMatrix(2, 5), oGrid.TextMatrix(2, 6)})
        Assert.Equal(" SCC", oGrid.TextMatrix(8, 2))
        Assert.Equal("Prev(6M)", oGrid.TextMatrix(1, 3))
    End Sub

    <Fact>
    Public Sub ARankingTheServerDoesNotKnowShowsNoData()
        Dim oGrid As StockGridList = LoadRanking("9,Dividend#3M,6M")
        Assert.Equal("No Data", oGrid.TextMatrix(2, 1))
    End Sub

    <Fact>
    Public Sub AGroupNameListedTwiceWithSpacesStillFillsTheRestOfTheGroupCombo()
        Using oControl As New ucFundamantalRanking
            oControl.ParamGroup = "Sector#BANK, Banking;FIN, Banking;ENERG, Energy"
            Dim cmbGroup As ToolStripComboBox = FieldOf(oControl, "cmdSelectGroupType")
            ' "Banking" appears twice once the space after the comma is trimmed, yet the combo
            ' lists it once and still adds Energy after it. Items are trimmed here before
            ' comparing.
            Assert.Equal({"-------- Sector --------", "Banking", "Energy"}, cmbGroup.Items.Cast(Of String).Select(Function(s) s.Trim).ToArray())
        End Using
    End Sub

End Class
