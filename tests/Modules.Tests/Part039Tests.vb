Imports TorneRel.Windows.Forms.FundRanking
Imports Xunit

<Collection("SmartWS")>
Public Class Part039Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>
    ''' Created, given its periods and conditions, and loaded as 069 frmFundRanking does; loading
    ''' screens the funds at once. A condition row: seq;tag;comparison;value1;value2;sort;display;
    ''' permission;control type;sortable;list;values;name;hide.
    ''' </summary>
    Private Const Periods As String = "0;Return (%) 1M;0;;;0;Y;1;1;Y;;;Return (%) 1M;Y|1;Return (%) 3M;0;;;0;Y;1;1;Y;;;Return (%) 3M;Y|"

    Private Function Screen(ByVal strConditions As String) As ucFundRanking
        Dim oRanking As New ucFundRanking With {.KeyAuth = "USER", .Url = "http://127.0.0.1:" & oFixture.Port & "/FundAPI",
            .FontName = "Tahoma", .FontSize = 9, .DefaultPeriod = "1M,1 Month,Return (%) 1M;3M,3 Month,Return (%) 3M;YTD,Year To Date,Return (%) YTD;1Y,1 Year,Return (%) 1Y"}
        Host(oRanking)
        oRanking.InitialConditions(strConditions, False)
        oRanking.LoadControl()
        Dim tslbshowrow As ToolStripLabel = CType(FieldOf(oRanking, "tslbshowrow"), ToolStripLabel)
        Assert.True(PumpUntil(Function() tslbshowrow.Text.StartsWith("Matched")))
        Return oRanking
    End Function

    Private Shared Function Shown(ByVal oRanking As ucFundRanking) As List(Of String)
        Return Enumerable.Range(2, oRanking.oGridlist.Rows - 1).Select(Function(r) oRanking.oGridlist.TextMatrix(r, 1)).Where(Function(s) s <> "").ToList()
    End Function

    <Fact>
    Public Sub RanksTheFundsThatMeetTheConditionsByTheirReturn()
        ' Year-to-date return above 5 %, highest first (data/funds.txt: TMBGOLD 18.40, KFSDIV 8.55,
        ' SCBSET 5.60; KT-FIXED 2.05 is left out).
        Dim oRanking As ucFundRanking = Screen(Periods & "2;Return (%) YTD;4;5;;1;Y;1;1;Y;;;Return (%) YTD;Y|3;Return (%) 1Y;0;;;0;Y;1;1;Y;;;Return (%) 1Y;Y|")
        Assert.Equal({"TMBGOLD", "KFSDIV", "SCBSET"}, Shown(oRanking))
        Assert.Equal("Matched 3 Record(s)", CType(FieldOf(oRanking, "tslbshowrow"), ToolStripLabel).Text)
        Assert.Contains("18.40000", Enumerable.Range(1, oRanking.oGridlist.Columns.Count).Select(Function(c) oRanking.oGridlist.TextMatrix(2, c)))
    End Sub

    <Fact>
    Public Sub AConditionNoFundMeetsShowsNoMatch()
        Dim oRanking As ucFundRanking = Screen(Periods & "2;Return (%) YTD;4;50;;0;Y;1;1;Y;;;Return (%) YTD;Y|3;Return (%) 1Y;0;;;0;Y;1;1;Y;;;Return (%) 1Y;Y|")
        Assert.Equal("Matched 0 Record(s)", CType(FieldOf(oRanking, "tslbshowrow"), ToolStripLabel).Text)
        Assert.Empty(Shown(oRanking).Where(Function(s) s <> "No Matched."))
    End Sub

    <Fact>
    Public Sub ATradeOfAListedFundUpdatesItsNavAndChange()
        Dim oRanking As ucFundRanking = Screen(Periods & "2;Return (%) YTD;4;5;;1;Y;1;1;Y;;;Return (%) YTD;Y|3;Return (%) 1Y;0;;;0;Y;1;1;Y;;;Return (%) 1Y;Y|")
        ' KFSDIV (row 3): previous NAV 18.1105; KT-FIXED is not on the list.
        oRanking.DataIn(LeLine("KFSDIV", 18.5, 10, 18.11))
        oRanking.DataIn(LeLine("KT-FIXED", 12.5, 10, 12.01))
        Assert.Equal({"KFSDIV", "18.5", "0.3895"}, Enumerable.Range(1, 3).Select(Function(c) oRanking.oGridlist.TextMatrix(3, c)))
        Assert.Equal(oRanking.UpColor, oRanking.oGridlist.ForeColorMatrix(3, 3))
        Assert.Equal({"TMBGOLD", "KFSDIV", "SCBSET"}, Shown(oRanking))
        oRanking.FindForm().Close()
    End Sub

    <Fact>
    Public Sub OpeningTheConditionDialogKeepsTheIndicatorList()
        Dim oRanking As ucFundRanking = Screen(Periods & "2;Return (%) YTD;4;5;;1;Y;1;1;Y;;;Return (%) YTD;Y|3;Return (%) 1Y;0;;;0;Y;1;1;Y;;;Return (%) 1Y;Y|")
        Dim tscmbIndicator As ToolStripComboBox = CType(FieldOf(oRanking, "tscmbIndicator"), ToolStripComboBox)
        Dim intCount As Integer = tscmbIndicator.Items.Count
        Assert.True(intCount > 1)
        CloseNextMessageBox(Sub() CType(FieldOf(oRanking, "tsbtnSetCondition"), ToolStripButton).PerformClick())
        Assert.Equal(intCount, tscmbIndicator.Items.Count)
        oRanking.FindForm().Close()
    End Sub

End Class
