' Tests of wcWarrant's board, where each warrant has a column and each row holds a term or
' measure, read through gridlist.TextMatrix. Loaded hosts the control, sets both dates, sets up
' pages, loads PTT-W1 and KBANK13C2409A as saved lists and runs LoadControl through Load. Load
' waits for LoadComplete and then detaches its handler, so later steps each wait for their own
' reply. Edit drives the private BeginEdit and CommitEdit the way a user entry would. ItemChanged
' reports each entry to the host.
Imports prjWarrantMultiPage
Imports TorneRel.Libraries.StockGridView
Imports Xunit

<Collection("SmartWS")>
Public Class Part077Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 Warrant does, its first page loaded from saved lists.</summary>
    Friend Function Loaded() As wcWarrant
        Dim wc As New wcWarrant With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        ControlDriver.Host(wc)
        wc.DateNow = Date.Today.ToString("yyyy-MM-dd HH:mm:ss")
        wc.CurrentDate = wc.DateNow
        wc.InnitialPages(2, 2)
        ' The symbols and the values given with them are parallel ';'-separated lists, with one
        ' item per warrant in the same order.
        wc.LoadSymbolList("PTT-W1;KBANK13C2409A", "253;253", ";", "2.5;2.5", 0)
        Load(wc, AddressOf wc.LoadControl)
        Return wc
    End Function

    ''' <summary>Runs a step that asks the server and waits for its reply.</summary>
    Private Shared Sub Load(ByVal wc As wcWarrant, ByVal oStep As Action)
        Dim bLoaded As Boolean
        ' Keeping the delegate in a variable lets RemoveHandler detach exactly this handler.
        ' Without that, stale flags from earlier steps would stay attached to the control.
        Dim oHandler As wcWarrant.LoadCompleteEventHandler = Sub(s, t) bLoaded = True
        AddHandler wc.LoadComplete, oHandler
        oStep()
        Assert.True(ControlDriver.PumpUntil(Function() bLoaded))
        RemoveHandler wc.LoadComplete, oHandler
    End Sub

    ''' <summary>
    ''' Columns are warrants, so column 2 is the first warrant and column 3 the second.
    ''' </summary>
    Private Shared Function Cell(ByVal wc As wcWarrant, ByVal intRow As Integer, ByVal intCol As Integer) As String
        Return wc.gridlist.TextMatrix(intRow, intCol)
    End Function

    Private Shared Sub Edit(ByVal wc As wcWarrant, ByVal intRow As Integer, ByVal intCol As Integer, ByVal strValue As String)
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        GetType(wcWarrant).GetMethod("BeginEdit", Flags).Invoke(wc, {intRow, intCol})
        GetType(wcWarrant).GetMethod("CommitEdit", Flags).Invoke(wc, {strValue})
    End Sub

    <Fact>
    Public Sub ShowsEachWarrantWithItsTermsAndMeasures()
        Dim wc As wcWarrant = Loaded()
        Try
            ' data/warrants.txt: PTT-W1 5.35 on 5.10, exercise 30, 1 share, 210 days; PTT 34.75 (trades.txt).
            Assert.Equal({"PTT-W1", "5.35", "+4.90", "PTT", "34.75"}, Enumerable.Range(1, 5).Select(Function(r) Cell(wc, r, 2)).ToArray())
            Assert.Equal({"30.00", "1.0000", "210"}, {Cell(wc, 7, 2), Cell(wc, 8, 2), Cell(wc, 10, 2)})
            ' All-in premium (5.35 + 30) / 34.75 - 1, gearing 34.75 / 5.35, in the money 34.75 - 30.
            Assert.Equal({"1.73", "6.50", "4.7500"}, {Cell(wc, 18, 2), Cell(wc, 19, 2), Cell(wc, 22, 2)})
            ' The figures above work out as 35.35 / 34.75 − 1 ≈ 1.73% and 34.75 / 5.35 ≈ 6.50.
            ' Rows 16 and 20 come from a pricing model, so they are only bounded: row 16 lies
            ' between 4.75 and 34.75, and row 20 lies between 0.5 and 1.
            Dim dblBS As Double = CDbl(Cell(wc, 16, 2)), dblDelta As Double = CDbl(Cell(wc, 20, 2))
            Assert.InRange(dblBS, 4.75, 34.75)
            Assert.InRange(dblDelta, 0.5, 1)
            ' KBANK13C2409A: 0.05 share a warrant, KBANK 149 against 150.
            Assert.Equal({"KBANK", "16.93", "-0.0500"}, {Cell(wc, 4, 3), Cell(wc, 19, 3), Cell(wc, 22, 3)})
            Dim strClicked As String = Nothing
            AddHandler wc.DoubleClickColumn, Sub(s, r, c) strClicked = s & "@" & r & "," & c
            ' Row 4 of column 2 holds PTT, so the event reports that text with the row and column.
            wc.gridlist.RowSel = 4 : wc.gridlist.ColSel = 2
            GetType(wcWarrant).GetMethod("PictureBox1_DoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(wc, {wc.PictureBox, EventArgs.Empty})
            Assert.Equal("PTT@4,2", strClicked)
        Finally
            wc.FindForm().Close()
        End Try
    End Sub

    <Fact>
    Public Sub EntriesGoToTheHostAndChangeTheBoard()
        Dim wc As wcWarrant = Loaded()
        Try
            Dim lstChanged As New List(Of String)
            AddHandler wc.ItemChanged, Sub(p, c, n, v) lstChanged.Add(p & "," & c & "," & n & "=" & v)
            Dim strBS As String = Cell(wc, 16, 2)
            ' Row 14 of column 2 is an input. Editing it changes row 16 and is reported with
            ' column 0 as TEXT_RISK_FREE_RATE=6.
            Edit(wc, 14, 2, "6")
            Assert.NotEqual(strBS, Cell(wc, 16, 2))
            ' Replacing the second warrant asks the server, so it runs through Load. The entry is
            ' upper-cased, and its underlying AOT joins ListOfSymbols.
            Load(wc, Sub() Edit(wc, 1, 3, "aot-w2"))
            Assert.Equal({"AOT-W2", "AOT", "70.00"}, {Cell(wc, 1, 3), Cell(wc, 4, 3), Cell(wc, 7, 3)})
            Assert.Equal({"0,0,TEXT_RISK_FREE_RATE=6", "0,1,TEXT_SYMBOL_LIST=AOT-W2"}, lstChanged)
            Assert.Contains("AOT", wc.ListOfSymbols)
            ' Another page, then the first one emptied.
            wc.SetPageIndex(1)
            Assert.Equal("", Cell(wc, 1, 2))
            wc.SetPageIndex(0)
            lstChanged.Clear()
            wc.ClearListOfSymbol()
            Assert.Equal({"0,0,TEXT_SYMBOL_LIST=", "0,1,TEXT_SYMBOL_LIST="}, lstChanged)
            Assert.Equal({"", ""}, {Cell(wc, 1, 2), Cell(wc, 2, 2)})
        Finally
            wc.FindForm().Close()
        End Try
    End Sub

    <Fact>
    Public Sub PriceUpdatesMoveTheMeasuresAndOthersAreIgnored()
        Dim wc As wcWarrant = Loaded()
        Try
            ' A PTT trade at 35.50 updates row 5 and gives gearing 35.50 / 5.35 ≈ 6.64.
            wc.DataIn(LeLines.LeLine("PTT", 35.5, 100, 34.25))
            Assert.Equal({"35.50", "6.64"}, {Cell(wc, 5, 2), Cell(wc, 19, 2)})
            ' SCC is the underlying of no warrant on the board, so the cells checked keep their
            ' values.
            wc.DataIn(LeLines.LeLine("SCC", 250, 100, 245))
            Assert.Equal({"35.50", "5.35"}, {Cell(wc, 5, 2), Cell(wc, 2, 2)})
            ' A symbol the server does not know gets no figures.
            Load(wc, Sub() Edit(wc, 1, 3, "NOSUCH"))
            Assert.Equal({"NOSUCH", "", ""}, {Cell(wc, 1, 3), Cell(wc, 2, 3), Cell(wc, 4, 3)})
        Finally
            wc.FindForm().Close()
        End Try
    End Sub

End Class
