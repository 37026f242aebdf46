' Runs the impact-by-sector control. Loaded sets auto refresh, the refresh time and the permission
' before LoadControl. It logs the time of every LoadComplete into a list passed in by the caller,
' so a test can count reloads. Timing tests pump the message loop for fixed spans with a
' never-true condition and compare the load count before and after. Each test closes its form in a
' Finally block.
Imports prjImpactBySector
Imports TorneRel.Libraries.StockGridView
Imports Xunit

<Collection("SmartWS")>
Public Class Part082Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up and loaded as 069 ImpactSector's LoadTemplate does; counts its loads.</summary>
    Private Function Loaded(ByVal strPermission As String, ByVal bAutoRefresh As Boolean, ByVal intRefreshTime As Integer, ByVal lstLoads As List(Of Date)) As wcImpactBySector
        Dim wc As New wcImpactBySector With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        ControlDriver.Host(wc)
        ' Every LoadComplete adds an entry, including reloads started by auto refresh, so the list
        ' length is the number of loads so far.
        AddHandler wc.LoadComplete, Sub(s, t) lstLoads.Add(Date.Now)
        wc.AutoRefresh = bAutoRefresh
        wc.RefreshTime = intRefreshTime
        wc.Permission = strPermission
        wc.LoadControl()
        ' Waits only for the first load. Later loads are left to the tests that count them.
        Assert.True(ControlDriver.PumpUntil(Function() lstLoads.Count > 0))
        Return wc
    End Function

    <Fact>
    Public Sub ShowsTheSectorsByTheirImpactLargestFirst()
        Dim wc As wcImpactBySector = Loaded("1", False, 60, New List(Of Date))
        Try
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' symbols.txt, set_book.txt and trades.txt: ENERG (PTT) moves the SET index most.
            Assert.Equal({"ENERG", "RESOURC", "+4.06", "13,145,000", "51.20", "1", "0", "0"}, Enumerable.Range(1, 8).Select(Function(c) oGrid.TextMatrix(1, c)).ToArray())
            Assert.Equal({"ETRON", "ICT", "BANK"}, {oGrid.TextMatrix(2, 1), oGrid.TextMatrix(3, 1), oGrid.TextMatrix(4, 1)})
            Assert.Equal({"CONMAT", "-0.34"}, {oGrid.TextMatrix(7, 1), oGrid.TextMatrix(7, 3)})
            Dim strClicked As String = Nothing
            AddHandler wc.DoubleClickColumn, Sub(s, r, c) strClicked = s & "@" & c
            oGrid.RowSel = 2 : oGrid.ColSel = 1
            wc.GetType().GetMethod("PictureBox1_DoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc, {wc.PictureBox, EventArgs.Empty})
            ' The event gives the symbol of the selected row and the column, here ETRON from row
            ' 2.
            Assert.Equal("ETRON@1", strClicked)
        Finally
            wc.FindForm().Close()
        End Try
    End Sub

    <Fact>
    Public Sub AutoRefreshLoadsAgainUntilTheUserTurnsItOff()
        Dim lstLoads As New List(Of Date)
        ' With auto refresh on and a refresh time of 1, a second load must arrive within 5000 ms.
        Dim wc As wcImpactBySector = Loaded("1", True, 1, lstLoads)
        Try
            Assert.True(ControlDriver.PumpUntil(Function() lstLoads.Count >= 2, 5000))
            Dim strChange As String = Nothing
            AddHandler wc.ItemChange, Sub(b, t) strChange = b & ";" & t
            ' Unchecking the box raises ItemChange at once with the new state and the refresh
            ' time, read here as "False;1".
            CType(ControlDriver.FieldOf(wc, "cbAutoRefresh"), CheckBox).Checked = False
            Assert.Equal("False;1", strChange)
            ' A short pump lets any load already under way finish before the count is taken. After
            ' that, no load may arrive in the next 2000 ms, which is twice the 1-second refresh
            ' time.
            ControlDriver.PumpUntil(Function() False, 300)
            Dim intLoads As Integer = lstLoads.Count
            ControlDriver.PumpUntil(Function() False, 2000)
            Assert.Equal(intLoads, lstLoads.Count)
        Finally
            wc.FindForm().Close()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutThePermissionAutoRefreshStaysHiddenAndOff()
        Dim lstLoads As New List(Of Date)
        Dim wc As wcImpactBySector = Loaded("0", True, 1, lstLoads)
        Try
            ' With permission "0" the checkbox is hidden even though AutoRefresh was passed True.
            ' Across 2500 ms only the first load happens.
            Assert.False(CType(ControlDriver.FieldOf(wc, "cbAutoRefresh"), CheckBox).Visible)
            ControlDriver.PumpUntil(Function() False, 2500)
            Assert.Equal(1, lstLoads.Count)
        Finally
            wc.FindForm().Close()
        End Try
    End Sub

End Class
