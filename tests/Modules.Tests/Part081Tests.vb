' Runs the foreign board control with the index and commodity permissions granted. Loaded sets the
' permission flags, the board type and the index symbol prefix before LoadControl, then waits
' until LoadComplete reports "Index". Tests read the public grids, push feed lines through DataIn,
' switch TypeForeign to load another board and fire the private double-click handler by
' reflection. Each test closes the host form in a Finally block, so a failed assertion still
' releases it.
Imports prjForeign
Imports TorneRel.Libraries.StockGridView
Imports Xunit

<Collection("SmartWS")>
Public Class Part081Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 Foreign does, for a user holding the index and commodity permissions.</summary>
    Private Function Loaded() As wcForeign
        Dim wc As New wcForeign With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        ControlDriver.Host(wc)
        Dim strType As String = Nothing
        AddHandler wc.LoadComplete, Sub(s, t) strType = t
        ' Only the index and commodity flags are set here. ABoardWithoutItsPermissionIsNotAskedFor
        ' relies on the exchange board having no permission.
        wc.bForIdxAuth = True
        wc.bForCommAuth = True
        wc.TypeForeign = ForeignType.Index
        ' The prefix becomes part of the chart symbol shown in column 6, for example ".DJI".
        wc.SymbolPrefixForeignIndex = "."
        wc.LoadControl()
        ' LoadComplete passes the board type as text, so this waits for the index board itself
        ' rather than for any load.
        Assert.True(ControlDriver.PumpUntil(Function() strType = "Index"))
        Return wc
    End Function

    ''' <summary>
    ''' Reads columns 1 to 6 of one row: name, last, change, percent, time and chart symbol, as the
    ''' assertions below lay them out.
    ''' </summary>
    Private Shared Function RowOf(ByVal oGrid As StockGridList, ByVal intRow As Integer) As String()
        Return Enumerable.Range(1, 6).Select(Function(c) oGrid.TextMatrix(intRow, c)).ToArray()
    End Function

    <Fact>
    Public Sub ShowsTheForeignIndicesWithTheChartSymbolInColumnSix()
        Dim wc As wcForeign = Loaded()
        Try
            ' data/foreign.txt and indices.txt: DJI 42250.75 on 42110.50.
            Assert.Equal({"Dow Jones Industrial Average", "42,250.75", "+140.25", "+0.33", "04:00:00", ".DJI"}, RowOf(wc.oGridIndex, 2))
            Assert.Equal("SET", wc.oGridIndex.TextMatrix(1, 6))
            Dim strClicked As String = Nothing
            AddHandler wc.DoubleClickColumn, Sub(t, r, c) strClicked = t & "@" & c
            wc.oGridIndex.RowSel = 3 : wc.oGridIndex.ColSel = 6
            wc.GetType().GetMethod("Picture_DoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc, {wc.PictureBox, EventArgs.Empty})
            ' The click on row 3, column 6 gives the chart symbol .HSI together with the clicked
            ' column.
            Assert.Equal(".HSI@6", strClicked)
        Finally
            wc.FindForm().Close()
        End Try
    End Sub

    <Fact>
    Public Sub SwitchingToCommoditiesLoadsThemAndTheirUpdatesFollow()
        Dim wc As wcForeign = Loaded()
        Try
            Dim strType As String = Nothing
            AddHandler wc.LoadComplete, Sub(s, t) strType = t
            ' Setting TypeForeign is enough to start the commodity load, and the wait checks that
            ' LoadComplete reports "Commod".
            wc.TypeForeign = ForeignType.Commod
            Assert.True(ControlDriver.PumpUntil(Function() strType = "Commod"))
            ' After the switch, the commodity grid uses the control's own picture box.
            Assert.Same(wc.PictureBox, wc.oGridComm.PictureBox)
            Assert.Equal({"Gold Spot", "2,661.40", "+10.20", "+0.38", "12:29:50", "GOLD"}, RowOf(wc.oGridComm, 1))
            ' The row takes 2670.00, 18.80, 0.71 and 12:40:00 from the last four fields. The four
            ' numbers right after GOLD do not appear in columns 1 to 6.
            wc.DataIn("COMMOD,GOLD;2651.20;2652.00;2675.00;2648.30;2670.00;18.80;0.71;12:40:00")
            Assert.Equal({"Gold Spot", "2,670.00", "+18.80", "+0.71", "12:40:00", "GOLD"}, RowOf(wc.oGridComm, 1))
            ' IU moves the SET row of the index board.
            wc.DataIn("IU,1380.42;-5.00;-0.36;26000000;20;600000;0;0;0;3;4;0;880.15;SET;;13:00:00;0;1391.75;1379.00")
            ' The index grid still follows IU while the commodity board is the one selected. On
            ' this board, SET is row 1.
            Assert.Equal({"SET Index", "1,380.42", "-5.00", "-0.36", "13:00:00", "SET"}, RowOf(wc.oGridIndex, 1))
        Finally
            wc.FindForm().Close()
        End Try
    End Sub

    <Fact>
    Public Sub ABoardWithoutItsPermissionIsNotAskedFor()
        Dim wc As wcForeign = Loaded()
        Try
            Dim intStarted As Integer
            AddHandler wc.StartGetWs, Sub(s, t) intStarted += 1
            wc.TypeForeign = ForeignType.Exchange
            ' Pumps for 500 ms with a condition that never holds. This only gives any request a
            ' chance to start.
            ControlDriver.PumpUntil(Function() False, 500)
            Assert.Equal(0, intStarted)
            ' FlagGetWsComplete reads True even though no request was made, and the exchange grid
            ' stays empty.
            Assert.True(wc.FlagGetWsComplete)
            Assert.Equal(0, wc.oGridExChg.Columns(0).Items.Count)
            ' A FOREX update for a board that holds nothing is ignored.
            wc.DataIn("FOREX,USDTHB;33.085;33.070;33.140;33.010;33.200;0.115;0.35;12:40:00")
            Assert.Equal(0, wc.oGridExChg.Columns(0).Items.Count)
        Finally
            wc.FindForm().Close()
        End Try
    End Sub

End Class
