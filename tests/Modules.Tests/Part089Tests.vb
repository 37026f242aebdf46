' Tests the return-analysis control, built with the host's sector, industry and SET50 lists, then
' given group, graph, period and mode before LoadControlReturnAnalysis. Expected values come from
' the stub service's data: PChg uses a close counted from the end of the daily history as its base
' and the live price (or a given last price) as its end, and NVDR sums come from nvdr.txt. Live
' lines passed to DataIn must move Realtime values and leave Fixed ones alone. A sector index must
' be read from its numbered place in an SI line, and a Fixed range with start after end must raise
' no request.
Imports System.Globalization
Imports prjReturnAnalysis
Imports Xunit

<Collection("SmartWS")>
Public Class Part089Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>
    ''' The control set up as 069 ReturnAnalysis does (NewControl, LoadTemplate of a first open):
    ''' the host's lists, then the group, graph, period and mode, then LoadControlReturnAnalysis.
    ''' </summary>
    Private Function NewControl(ByVal oGroup As enumSymbolGroupType, ByVal strSymbol As String, ByVal oGraph As enumGraphType,
                                ByVal intPeriod As Integer, ByVal oMode As wcReturnAnalysis.enumMode) As wcReturnAnalysis
        Dim oControl As New wcReturnAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        oControl.SectorList = New List(Of String) From {"ALL SECTOR", "ENERG", "BANK"}
        oControl.IndustryList = New List(Of String) From {"RESOURC", "SERVICE"}
        oControl.SymbolSET50List = New List(Of String) From {"PTT", "AOT", "KBANK", "CPALL", "ADVANC"}
        ' Each SET sector index of type S becomes "name;column 3" and the pairs are joined with
        ' "|". Column 3 is the same value the SI test later uses as a 1-based field position.
        oControl.MainSectorList = String.Join("|", SmartWS.DataStore.Rows("indexes.txt").Where(Function(r) r(1) = "S" AndAlso r(2) = "SET").Select(Function(r) r(0) & ";" & r(3)))
        Host(oControl)
        oControl.SymbolGroup = oGroup
        oControl.Symbol = strSymbol
        oControl.GraphType = oGraph
        oControl.Period = intPeriod
        oControl.Mode = oMode
        oControl.LoadControlReturnAnalysis()
        Return oControl
    End Function

    Private Shared Function Grid(ByVal oControl As wcReturnAnalysis) As DataGridView
        Return CType(FieldOf(oControl, "gridData"), DataGridView)
    End Function

    Private Shared Function Shown(ByVal oGrid As DataGridView, ByVal strName As String) As String
        ' Reads column 1 of the first row whose column 0 equals the name, and throws if there is
        ' none.
        Return CStr(oGrid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = strName).Cells(1).Value)
    End Function

    ''' <summary>A symbol's return in percent from its close n trading days back to the day's last price.</summary>
    Private Shared Function PChg(ByVal strSymbol As String, ByVal intDaysBack As Integer, Optional ByVal dblLast As Double = 0) As Double
        Dim arrCloses As Double() = SmartWS.DailyHistory.Closes(strSymbol)
        ' intDaysBack 5 reads arrCloses(Length-5), the fifth close from the end. The tests pair
        ' Period 2 with that base.
        Dim dblBase As Double = arrCloses(arrCloses.Length - intDaysBack)
        ' A dblLast of 0 means "use the current quote", so a real last price of exactly 0 cannot
        ' be passed.
        If dblLast = 0 Then dblLast = SmartWS.Market.Quotes().First(Function(q) q.Symbol = strSymbol).Price
        ' For example, a base of 34 and a last price of 35.7 give 5.00.
        Return (dblLast - dblBase) * 100 / dblBase
    End Function

    <Fact>
    Public Sub AListGroupShowsEachSymbolsReturnOverThePeriodLargestFirstAndLive()
        Dim oControl As wcReturnAnalysis = NewControl(enumSymbolGroupType.SET50, "", enumGraphType.Tickers, 2, wcReturnAnalysis.enumMode.Realtime)
        Dim oGrid As DataGridView = Grid(oControl)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        Dim arrSymbols As String() = {"PTT", "AOT", "KBANK", "CPALL", "ADVANC"}
        ' The rows must be ordered by descending return.
        Assert.Equal(arrSymbols.OrderByDescending(Function(s) PChg(s, 5)).ToArray(), oGrid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)).ToArray())
        Assert.Equal(PChg("PTT", 5).ToString("#,##0.00"), Shown(oGrid, "PTT"))
        ' A live PTT line whose price the next assertion expects as PTT's new last price.
        oControl.DataIn(LeLine("PTT", 40.5, 10, 34.25))
        Assert.Equal(PChg("PTT", 5, 40.5).ToString("#,##0.00"), Shown(oGrid, "PTT"))
        ' After the update, PTT must head the grid, so the order follows live returns too.
        Assert.Equal("PTT", CStr(oGrid.Rows(0).Cells(0).Value))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AnIndustryByNameShowsItsMembersNvdrNetBuyingOfThePeriod()
        Dim oControl As wcReturnAnalysis = NewControl(enumSymbolGroupType.Industry, "SERVICE", enumGraphType.NVDR, 2, wcReturnAnalysis.enumMode.Refresh)
        Dim oGrid As DataGridView = Grid(oControl)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        ' Day strings are year-first, so ordinal ordering equals time order; the Skip keeps the
        ' last five distinct days.
        Dim lstDays As List(Of String) = SmartWS.DataStore.Rows("nvdr.txt").Select(Function(r) r(0)).Distinct().OrderBy(Function(d) d).ToList()
        lstDays = lstDays.Skip(lstDays.Count - 5).ToList()
        For Each strSymbol As String In {"AOT", "CPALL", "TNP"}
            ' Net buying is column 3 minus column 5 over those five days, and it is shown in
            ' millions; for example, 12,500,000 shows as "12.50".
            Dim dblNet As Double = SmartWS.DataStore.Rows("nvdr.txt").Where(Function(r) r(1) = strSymbol AndAlso lstDays.Contains(r(0))).Sum(Function(r) Double.Parse(r(3), CultureInfo.InvariantCulture) - Double.Parse(r(5), CultureInfo.InvariantCulture))
            Assert.Equal((dblNet / 1000000).ToString("#,##0.00"), Shown(oGrid, strSymbol))
        Next
        ' SERVICE must show only its three members.
        Assert.Equal(3, oGrid.Rows.Count)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub FixedModeShowsTheReturnsFromStartDateToEndDate()
        ' Positions 10 and 30 are used both here and in Closes, so the two lists are taken to
        ' share the same indexing.
        Dim lstDates As List(Of Date) = SmartWS.DailyHistory.TradingDates(120)
        Dim oControl As New wcReturnAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl,
            .StartDate = lstDates(10).ToString("yyyy-MM-dd"), .EndDate = lstDates(30).ToString("yyyy-MM-dd")}
        oControl.SymbolSET50List = New List(Of String) From {"PTT", "KBANK"}
        Host(oControl)
        oControl.SymbolGroup = enumSymbolGroupType.SET50
        oControl.Mode = wcReturnAnalysis.enumMode.Fixed
        oControl.LoadControlReturnAnalysis()
        Dim oGrid As DataGridView = Grid(oControl)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        Dim arrCloses As Double() = SmartWS.DailyHistory.Closes("KBANK")
        ' For example, closes of 140 at position 10 and 147 at position 30 give "5.00".
        Assert.Equal(((arrCloses(30) - arrCloses(10)) * 100 / arrCloses(10)).ToString("#,##0.00"), Shown(oGrid, "KBANK"))
        ' Fixed returns don't follow the broadcast.
        oControl.DataIn(LeLine("KBANK", 300, 10, 148))
        Assert.Equal(((arrCloses(30) - arrCloses(10)) * 100 / arrCloses(10)).ToString("#,##0.00"), Shown(oGrid, "KBANK"))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AllSectorShowsTheSectorIndexesKeptLiveFromTheirPlaceInSI()
        Dim oControl As wcReturnAnalysis = NewControl(enumSymbolGroupType.Sector, "ALL SECTOR", enumGraphType.Tickers, 1, wcReturnAnalysis.enumMode.Realtime)
        Dim oGrid As DataGridView = Grid(oControl)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 0))
        Dim arrBank As String() = SmartWS.DailyHistory.IndexRow("S", "SET", "BANK")
        Dim arrValues As Double() = SmartWS.DailyHistory.IndexValues(arrBank)
        ' With period 1 and no live line yet, BANK shows "0.00".
        Assert.Equal("0.00", Shown(oGrid, "BANK"))
        Dim arrFields(29) As String
        ' Every field starts as "0", so only BANK's field carries a value.
        For i As Integer = 0 To 29
            arrFields(i) = "0"
        Next
        ' Column 3 of the BANK row is its 1-based place in the SI fields. A value 2% above its
        ' last index value must read back as "2.00".
        arrFields(CInt(arrBank(3)) - 1) = (arrValues.Last() * 1.02).ToString("0.00")
        ' The SI line is "SI," followed by the 30 fields joined with ";".
        oControl.DataIn("SI," & String.Join(";", arrFields))
        Assert.Equal("2.00", Shown(oGrid, "BANK"))
        ' ENERG's field is "0", and the grid must keep "0.00" rather than treat it as a price.
        Assert.Equal("0.00", Shown(oGrid, "ENERG"))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AFixedStartAfterTheEndAsksNothing()
        Dim oControl As New wcReturnAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .StartDate = "2026-02-01", .EndDate = "2026-01-01", .Mode = wcReturnAnalysis.enumMode.Fixed}
        Host(oControl)
        Dim bAsked As Boolean = False
        ' The handler is attached before the load, so any request raised by it is seen.
        AddHandler oControl.StartGetWs, Sub(s, t) bAsked = True
        oControl.LoadControlReturnAnalysis()
        Assert.False(bAsked)
        Assert.Equal("Invalid date range", CType(FieldOf(oControl, "lblNote"), Label).Text)
        oControl.FindForm().Close()
    End Sub

End Class
