' Runs the sectoral indices control against the shared server fixture and checks what it shows.
' Loaded hosts the control, points it at the fixture's service and waits for LoadComplete. Each
' test then reads the private grid by reflection and checks its text cell by cell. Feed lines go
' straight into DataIn. A double-click is simulated by setting the grid's selection and then
' invoking the private picture box handler. The "SmartWS" collection keeps these tests from
' running in parallel with the others that share the fixture.
Imports prjSectoralIndices
Imports TorneRel.Libraries.StockGridView
Imports Xunit

<Collection("SmartWS")>
Public Class Part080Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up and loaded as 069 SectoralIndices does.</summary>
    Friend Function Loaded() As wcSectoralIndices
        Dim wc As New wcSectoralIndices With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl}
        ControlDriver.Host(wc)
        Dim bLoaded As Boolean
        ' The LoadComplete handler sets the flag, and PumpUntil keeps the message loop running
        ' until the flag is True. The Assert fails the test if that never happens within
        ' PumpUntil's default wait.
        AddHandler wc.LoadComplete, Sub(s, t) bLoaded = True
        wc.LoadControl()
        Assert.True(ControlDriver.PumpUntil(Function() bLoaded))
        Return wc
    End Function

    ''' <summary>
    ''' Reads intCount cells of one row, starting at column intFrom. For example, Cells(oGrid, 2, 1,
    ''' 12) gives columns 1 to 12 of row 2.
    ''' </summary>
    Private Shared Function Cells(ByVal oGrid As StockGridList, ByVal intRow As Integer, ByVal intFrom As Integer, ByVal intCount As Integer) As String()
        Return Enumerable.Range(intFrom, intCount).Select(Function(c) oGrid.TextMatrix(intRow, c)).ToArray()
    End Function

    ''' <summary>
    ''' Returns the arguments of the DoubleClickColumn event raised by the click, or Nothing when
    ''' the click raises no event. The handler is removed afterwards, so handlers do not pile up
    ''' over repeated calls in one test.
    ''' </summary>
    Private Shared Function DoubleClick(ByVal wc As wcSectoralIndices, ByVal intRow As Integer, ByVal intCol As Integer) As Tuple(Of String, Integer, Integer, String)
        Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
        Dim oClicked As Tuple(Of String, Integer, Integer, String) = Nothing
        Dim handler As wcSectoralIndices.DoubleClickColumnEventHandler = Sub(s, r, c, t) oClicked = Tuple.Create(s, r, c, t)
        AddHandler wc.DoubleClickColumn, handler
        oGrid.RowSel = intRow
        oGrid.ColSel = intCol
        ' The private handler is invoked by reflection with the picture box as sender. Its result
        ' depends on RowSel and ColSel, so those must be set before the call.
        wc.GetType().GetMethod("PictureBox1_DoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc, {wc.PictureBox, EventArgs.Empty})
        RemoveHandler wc.DoubleClickColumn, handler
        Return oClicked
    End Function

    <Fact>
    Public Sub ShowsIndicesThenIndustriesWithTheirSectors()
        Using wc As wcSectoralIndices = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' The indices, industries and sectors of indexes.txt, each moved by its members' trades.
            Assert.Equal({"Index", "Last"}, Cells(oGrid, 1, 7, 2))
            Assert.Equal({"SET", "1,388.71", "+3.29", "+0.24", "539,500", "25,674,750", "mai", "346.23", "+4.95", "+1.45", "66,000", "343,100"}, Cells(oGrid, 2, 1, 12))
            Assert.Equal({"SET50", "876.24", "SET100"}, {oGrid.TextMatrix(3, 1), oGrid.TextMatrix(3, 2), oGrid.TextMatrix(3, 7)})
            ' Row 7 heads the second section, where each industry is followed by its sectors:
            ' RESOURC is on row 8 and its sector ENERG is on row 9.
            Assert.Equal("Industry / Sector", oGrid.TextMatrix(7, 1))
            Assert.Equal({"RESOURC", "213.42", "+3.07", "+1.46", "380,000", "13,145,000"}, Cells(oGrid, 8, 1, 6))
            Assert.Equal({"ENERG", "20,811.75", "+299.45", "+1.46", "380,000", "13,145,000"}, Cells(oGrid, 9, 1, 6))
            Assert.Equal({"SERVICE", "TRANS", "COMM"}, Cells(oGrid, 10, 1, 1).Concat(Cells(oGrid, 11, 1, 1)).Concat(Cells(oGrid, 12, 1, 1)).ToArray())
            Assert.Equal(23, oGrid.Rows)
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub FollowsTheIndexUpdates()
        Using wc As wcSectoralIndices = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            ' Tracing the IU line: 1380.42, -5.00 and -0.36 fill columns 2 to 4, the sixth field
            ' 600000 fills column 5, and the fourth field 26000000 fills column 6. The row is
            ' found by the name SET later in the line.
            wc.DataIn("IU,1380.42;-5.00;-0.36;26000000;20;600000;0;0;0;3;4;0;880.15;SET;;13:00:00;0;1391.75;1379.00")
            Assert.Equal({"SET", "1,380.42", "-5.00", "-0.36", "600,000", "26,000,000"}, Cells(oGrid, 2, 1, 6))
            ' The same line sets row 3 column 2 to its thirteenth field, 880.15, with a change of
            ' +8.00. So the change is taken against 872.15, not against the 876.24 shown before.
            Assert.Equal({"880.15", "+8.00"}, Cells(oGrid, 3, 2, 2))
            ' mai's TECH is both an industry and its only sector; the SET's TECH industry stays.
            wc.DataIn("IS,mai;13:00:00;;TECH;;220.00;4.70;2.18;10;20000;250000;0;0;0;1;0;0;221.00;218.00")
            Assert.Equal({"TECH", "220.00", "+4.70", "+2.18"}, Cells(oGrid, 20, 1, 4))
            Assert.Equal({"TECH", "220.00", "+4.70", "+2.18", "20,000", "250,000"}, Cells(oGrid, 21, 1, 6))
            ' The SET board's own TECH row, at row 15, keeps its 179.74 after the mai update.
            Assert.Equal("179.74", oGrid.TextMatrix(15, 2))
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickGivesTheIndexTheCellAndTheRowsType()
        Using wc As wcSectoralIndices = Loaded()
            ' Column 7 of row 2 is in the right-hand index block, so the event names mai, not SET.
            ' The last item is "i" for an index row, "n" for an industry row and "s" for a sector
            ' row.
            Assert.Equal(Tuple.Create("mai", 2, 7, "i"), DoubleClick(wc, 2, 7))
            Assert.Equal(Tuple.Create("RESOURC", 8, 3, "n"), DoubleClick(wc, 8, 3))
            Assert.Equal(Tuple.Create("ENERG", 9, 2, "s"), DoubleClick(wc, 9, 2))
            ' Row 7 is the section heading, so clicking it raises no event and DoubleClick returns
            ' Nothing.
            Assert.Null(DoubleClick(wc, 7, 1))
            wc.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub AnIndexNotOnTheBoardIsIgnored()
        Using wc As wcSectoralIndices = Loaded()
            Dim oGrid As StockGridList = ControlDriver.FieldOf(wc, "oGridList")
            Dim strError As String = Nothing
            AddHandler wc.SendErrorMsg, Sub(s, m) strError = m
            ' NOSUCH has no row on the board. The row count stays 23, SET's last value is
            ' unchanged and SendErrorMsg is not raised.
            wc.DataIn("IS,SET;13:00:00;;NOSUCH;;500.00;1.00;0.20;1;100;1000;0;0;0;1;0;0;501.00;499.00")
            Assert.Equal(23, oGrid.Rows)
            Assert.Equal("1,388.71", oGrid.TextMatrix(2, 2))
            Assert.Null(strError)
            wc.FindForm().Close()
        End Using
    End Sub

End Class
