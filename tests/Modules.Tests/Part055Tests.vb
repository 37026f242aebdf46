' Runs the top-fundamental scan with one ROE condition and checks the matched rows and the
' no-match message. Scan hosts the control, hands the same condition string to both
' InitialConditions and SetCriteriaDefault before LoadControl, then waits for LoadComplete and
' returns the grid. Only the threshold in the condition changes between the tests.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.ScanTopFundamental
Imports Xunit

<Collection("SmartWS")>
Public Class Part055Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Loaded as 069 ScanTopFundamental does, with one ROE condition "&gt; value", highest first.</summary>
    Private Function Scan(ByVal strRoe As String) As StockGridList
        Dim oControl As New wcScanTopFundamental With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .Rows = 15, .SymbolType = enumSymbolType.TypeAll}
        Dim bDone As Boolean
        AddHandler oControl.LoadComplete, Sub(s, t) bDone = True
        Host(oControl)
        ' Only the fourth semicolon field varies; strRoe becomes the ROE threshold.
        Dim strConditions As String = "0;roe;4;" & strRoe & ";;0;Y;1;1;Y;;;ROE"
        oControl.InitialConditions(strConditions)
        oControl.SetCriteriaDefault(strConditions)
        oControl.LoadControl()
        ' The grid is read only after LoadComplete, since loading is asynchronous.
        Assert.True(PumpUntil(Function() bDone))
        Return oControl.oGridlist
    End Function

    <Fact>
    Public Sub ScanShowsTheStocksMatchingTheConditionsSorted()
        ' ROE = EPS / book value per share (financials.txt): ADVANC 31.56, CPALL 22.19, TNP 21.74,
        ' BE8 19.27, DELTA 18.78 are above 14; the others are not.
        Dim oGrid As StockGridList = Scan("14.00")
        Assert.Equal(6, oGrid.Rows)
        Assert.Equal({"ADVANC", "CPALL", "TNP", "BE8", "DELTA"}, {2, 3, 4, 5, 6}.Select(Function(r) oGrid.TextMatrix(r, 1)).ToArray())
        ' Row 1 of column 4 is a header showing the condition itself, while rows 2 and 6 hold the
        ' first and last ROE values.
        Assert.Equal({"> 14.00", "31.56", "18.78"}, {oGrid.TextMatrix(1, 4), oGrid.TextMatrix(2, 4), oGrid.TextMatrix(6, 4)})
    End Sub

    <Fact>
    Public Sub ScanWithoutMatchesShowsNoMatched()
        Dim oGrid As StockGridList = Scan("1000.00")
        ' The message column is not fixed, so every column of row 2 is searched for "No Matched".
        Assert.Contains(Enumerable.Range(1, oGrid.Cols).Select(Function(c) oGrid.TextMatrix(2, c)), Function(s) s.Contains("No Matched"))
    End Sub

End Class
