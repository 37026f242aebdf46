' Tests of wcMarketInfo's index board, loaded from the test server through Loaded, which hosts the
' control, waits for LoadComplete and returns it ready. The board is a StockGridList read through
' TextMatrix by row and column. Each index takes a block of thirteen rows starting at rows 1, 14,
' 27 and 40, with its quote on the block's third row and its details below that in column 2. Later
' tests feed "IU" and "IS" lines to DataIn, or invoke the private double-click handler by
' reflection.
Imports prjMarketInfo
Imports TorneRel.Libraries.StockGridView
Imports Xunit

<Collection("SmartWS")>
Public Class Part074Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up and loaded as 069 MarketInfo does.</summary>
    Private Function Loaded() As wcMarketInfo
        Dim wc As New wcMarketInfo With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        ControlDriver.Host(wc)
        Dim bLoaded As Boolean
        AddHandler wc.LoadComplete, Sub(s, t) bLoaded = True
        wc.CurTabIndex = 0
        wc.LoadControl()
        ' The LoadComplete handler sets the flag, and PumpUntil keeps pumping window messages
        ' until the flag is True.
        Assert.True(ControlDriver.PumpUntil(Function() bLoaded))
        Return wc
    End Function

    ''' <summary>
    ''' Reads intCount cells down column intCol from row intFrom, so Column(oGrid, 4, 2, 9) returns
    ''' rows 4 to 12 of column 2.
    ''' </summary>
    Private Shared Function Column(ByVal oGrid As StockGridList, ByVal intFrom As Integer, ByVal intCol As Integer, ByVal intCount As Integer) As String()
        Return Enumerable.Range(intFrom, intCount).Select(Function(r) oGrid.TextMatrix(r, intCol)).ToArray()
    End Function

    <Fact>
    Public Sub ShowsABlockOfThirteenRowsPerIndex()
        Using wc As wcMarketInfo = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' SET on 1385.42 (data/indices.txt), moved by the SET symbols' trades in trades.txt.
            Assert.Equal({"SET", "1,388.71", "+3.29", "+0.24", "10:07:20"}, Enumerable.Range(1, 5).Select(Function(c) oGrid.TextMatrix(3, c)).ToArray())
            Assert.Equal({"1,389.12", "1,385.83", "1,385.42", "539,500", "25,674,750", "13", "4", "1", "2"}, Column(oGrid, 4, 2, 9))
            Assert.Equal({"SET", "SET50", "SET100", "MAI"}, {oGrid.TextMatrix(1, 1), oGrid.TextMatrix(14, 1), oGrid.TextMatrix(27, 1), oGrid.TextMatrix(40, 1)})
        End Using
    End Sub

    <Fact>
    Public Sub FollowsTheIndexUpdates()
        Using wc As wcMarketInfo = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' The assertions use only some of this line's fields: last 1380.42, change -5.00,
            ' percent -0.36, time 13:00:00, low 1379.00, 600000 and the SET50 level 880.15.
            wc.DataIn("IU,1380.42;-5.00;-0.36;26000000;20;600000;0;0;0;3;4;0;880.15;SET;;13:00:00;0;1391.75;1379.00")
            Assert.Equal({"SET", "1,380.42", "-5.00", "-0.36", "13:00:00"}, Enumerable.Range(1, 5).Select(Function(c) oGrid.TextMatrix(3, c)).ToArray())
            Assert.Equal({"1,379.00", "1,385.42", "600,000"}, Column(oGrid, 5, 2, 3))
            ' The SET50 level it carries, against SET50's previous close of 872.15.
            Assert.Equal({"880.15", "+8.00"}, {oGrid.TextMatrix(16, 2), oGrid.TextMatrix(16, 3)})
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickGivesTheIndexAndItsRow()
        Using wc As wcMarketInfo = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Dim oClicked As Tuple(Of String, Integer) = Nothing
            AddHandler wc.DoubleClickColumn, Sub(s, r, c) oClicked = Tuple.Create(s, r)
            ' Row 16 is the quote row of the second block, so the event reports SET50 together
            ' with the selected row.
            oGrid.RowSel = 16
            ' The handler is private, so the test calls it through reflection with the picture box
            ' as sender.
            wc.GetType().GetMethod("PictureBox1_DoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc, {wc.PictureBox, EventArgs.Empty})
            Assert.Equal(Tuple.Create("SET50", 16), oClicked)
        End Using
    End Sub

    <Fact>
    Public Sub AnIndexNotOnTheBoardIsIgnored()
        Using wc As wcMarketInfo = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Dim strError As String = Nothing
            AddHandler wc.SendErrorMsg, Sub(s, m) strError = m
            Dim intRows As Integer = oGrid.Rows
            ' An IS line naming an index that is not on the board must add no rows, leave SET's
            ' last at 1,388.71 and raise no SendErrorMsg.
            wc.DataIn("IS,SET;13:00:00;;NOSUCH;;500.00;1.00;0.20;1;100;1000;0;0;0;1;0;0;501.00;499.00")
            Assert.Equal(intRows, oGrid.Rows)
            Assert.Equal("1,388.71", oGrid.TextMatrix(3, 2))
            Assert.Null(strError)
        End Using
    End Sub

End Class
