' Checks the beta view against the server fixture. NewControl hosts and loads the control. PressGo
' sets the symbol and both date pickers, then raises the GO button's click through reflection.
' Tests pump until the beta cells are numeric, then build the same series with SeriesOfData, feed
' it to the Beta library, and compare its formatted strings with grid cells. A live trade tick
' replaces the series' last point, and a symbol missing from the autocomplete source must start no
' request.
Imports System.Globalization
Imports TorneRel.Libraries.DailyBeta
Imports TorneRel.Windows.Forms.BetaView
Imports Xunit

<Collection("SmartWS")>
Public Class Part009Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 BetaView does, with PTT and KBANK in its symbol list.</summary>
    Private Function NewControl() As wcBetaView
        ' With AutoComplete on, PTT and KBANK are the accepted symbols; the last test relies on
        ' NOSUCH being absent from this source.
        Dim oControl As New wcBetaView With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .AutoComplete = True}
        oControl.DefaultStartDate = Date.Today.AddMonths(-6).ToString("yyyy-MM-dd")
        oControl.ComboBox.AutoCompleteCustomSource.AddRange({"PTT", "KBANK"})
        Host(oControl)
        oControl.LoadControl()
        Return oControl
    End Function

    Private Sub PressGo(ByVal oControl As wcBetaView, ByVal strSymbol As String, ByVal dtmStart As Date, ByVal dtmEnd As Date)
        oControl.ComboBox.Text = strSymbol
        ' The pickers are private fields, reached through FieldOf.
        CType(FieldOf(oControl, "DateTimePicker1"), DateTimePicker).Value = dtmStart
        CType(FieldOf(oControl, "DateTimePicker2"), DateTimePicker).Value = dtmEnd
        ' The click as the button raises it (PerformClick needs the toolbar on screen).
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(FieldOf(oControl, "Button_GO"), {EventArgs.Empty})
    End Sub

    ''' <summary>PTT's closes and the SET index in the data, weekdays from dtmStart to today.</summary>
    Private Sub SeriesOfData(ByVal dtmStart As Date, ByVal lstSymbol As List(Of String), ByVal lstMarket As List(Of String))
        ' The dates, PTT closes and SET values are index-aligned: element i of each belongs to
        ' date i. The date filter therefore keeps each pair of values together.
        Dim lstDates As List(Of Date) = SmartWS.DailyHistory.TradingDates(120)
        Dim arrPtt As Double() = SmartWS.DailyHistory.Closes("PTT")
        Dim arrSet As Double() = SmartWS.DailyHistory.IndexValues(SmartWS.DailyHistory.IndexRow("M", "SET", ""))
        For i As Integer = 0 To lstDates.Count - 1
            If lstDates(i) >= dtmStart.Date Then
                ' Values are kept as current-culture strings, the form InitialBeta is given here.
                lstSymbol.Add(arrPtt(i).ToString(CultureInfo.CurrentCulture))
                lstMarket.Add(arrSet(i).ToString(CultureInfo.CurrentCulture))
            End If
        Next
        ' Today's point: the day so far (the whole day of trades.txt).
        lstSymbol.Add(SmartWS.DailyHistory.TodayValue("PTT").ToString(CultureInfo.CurrentCulture))
        lstMarket.Add(SmartWS.DailyHistory.TodayValue("", SmartWS.DailyHistory.IndexRow("M", "SET", "")).ToString(CultureInfo.CurrentCulture))
    End Sub

    <Fact>
    Public Sub GoShowsBetaOfTheSymbolAgainstItsMarketFromTheServersCloses()
        Dim oControl As wcBetaView = NewControl()
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridlist"), clsGridList.clsGridList)
        Dim dtmStart As Date = Date.Today.AddMonths(-3)
        PressGo(oControl, "PTT", dtmStart, Date.Today)
        ' Cells (3,2) and (8,2) both being numeric means both blocks of the grid have been filled.
        Assert.True(PumpUntil(Function() IsNumeric(oGrid.TextMatrix(3, 2)) AndAlso IsNumeric(oGrid.TextMatrix(8, 2))))

        Dim lstSymbol As New List(Of String), lstMarket As New List(Of String)
        SeriesOfData(dtmStart, lstSymbol, lstMarket)
        Dim oBeta As New Beta
        oBeta.InitialBeta(lstMarket, lstSymbol)
        Assert.Contains("PTT - SET", oGrid.TextMatrix(2, 1))
        ' The beta in row 3 is compared with Beta's value at index Count - 2; with 60 points that
        ' is index 58.
        Assert.Equal(oBeta.GetValueBeta(lstSymbol.Count - 2), oGrid.TextMatrix(3, 2))
        ' The correlation coefficient at index 6 is expected in row 4, column 4.
        Assert.Equal(oBeta.GetValueCorrCoeff(6), oGrid.TextMatrix(4, 4))
        ' The second block, from row 7, sets the symbol against "RESOURC" rather than SET.
        Assert.Contains("PTT - RESOURC", oGrid.TextMatrix(7, 1))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ATradeTickOfTheSymbolReplacesItsLastPointWhenTheRangeEndsToday()
        Dim oControl As wcBetaView = NewControl()
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridlist"), clsGridList.clsGridList)
        Dim dtmStart As Date = Date.Today.AddMonths(-3)
        PressGo(oControl, "PTT", dtmStart, Date.Today)
        Assert.True(PumpUntil(Function() IsNumeric(oGrid.TextMatrix(3, 2)) AndAlso IsNumeric(oGrid.TextMatrix(8, 2))))

        ' This is a trade tick for PTT at 36.50 with the other numeric fields zero.
        oControl.DataIn("LE,PTT;36.50;0;0;0;0;10:15:00")
        Dim lstSymbol As New List(Of String), lstMarket As New List(Of String)
        SeriesOfData(dtmStart, lstSymbol, lstMarket)
        ' The range ends today, so the tick is expected to replace the appended today point; the
        ' expected series mirrors that by overwriting its last entry.
        lstSymbol(lstSymbol.Count - 1) = "36.50"
        Dim oBeta As New Beta
        oBeta.InitialBeta(lstMarket, lstSymbol)
        ' The recalculation may lag behind DataIn, so the test waits up to 5000 ms for the cell to
        ' match.
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(3, 2) = oBeta.GetValueBeta(lstSymbol.Count - 2), 5000))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub GoWithASymbolOutsideTheListAsksNothing()
        Dim oControl As wcBetaView = NewControl()
        Dim bAsked As Boolean = False
        AddHandler oControl.StartGetWs, Sub(s, t) bAsked = True
        PressGo(oControl, "NOSUCH", Date.Today.AddMonths(-3), Date.Today)
        ' The predicate never holds, so this only pumps messages for 500 ms, giving a late request
        ' time to fire.
        PumpUntil(Function() False, 500)
        Assert.False(bAsked)
        ' The beta cell is expected to stay empty.
        Assert.Equal("", CType(FieldOf(oControl, "oGridlist"), clsGridList.clsGridList).TextMatrix(3, 2))
        oControl.FindForm().Close()
    End Sub

End Class
