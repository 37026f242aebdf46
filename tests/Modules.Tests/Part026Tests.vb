' Prices a portfolio page of two holdings and a blank row on the shared server's quotes, then
' checks cells, totals, cell editing, live trades, price alerts and a refused symbol. NewControl
' feeds the Holdings text as SymbolList and counts LoadComplete in intLoads, so a test can wait
' for the reload an edit triggers. Expected values are recomputed from Fee. Cost adds the fee to
' the buy amount, and profit takes the fee off the sale amount. Shown and Total read private
' controls by name, and Enter drives the private editor methods by reflection.
Imports System.Reflection
Imports prjPortfolioSet
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Windows.Forms.AlertSettings
Imports Xunit

<Collection("SmartWS")>
Public Class Part026Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>
    ''' Page 1 as 069 PortfolioSet hands it in: PTT 1,000 at 30; KBANK 200 at 150, 100 of them sold
    ''' at 155, alerts at 140 and 160; a blank row. VAT 7%, commission 0.25%.
    ''' </summary>
    Private Const Holdings As String = "PTT;KBANK;#2;PTT;30;1000;0;0;;|3;KBANK;150;200;155;100;140;160|4;;;;;;;#7;0.25"
    ''' <summary>
    ''' Fee is 0.25% commission plus 7% VAT on it: 0.0025 × 1.07 = 0.002675 of each amount traded.
    ''' </summary>
    Private Const Fee As Double = 0.25 / 100 * (1 + 7 / 100)

    ''' <summary>
    ''' xUnit makes a new instance for each test, so the count starts at 0 each time; the first load
    ''' makes it 1.
    ''' </summary>
    Private intLoads As Integer

    ''' <summary>The control set up as 069 PortfolioSet does (NewControl, BackGroundProcess, LoadTemplate), priced by Cmd 034.</summary>
    Friend Function NewControl(Optional ByVal oAlerts As AlertSettingsControl = Nothing) As wcPortfolioSet
        Dim oControl As New wcPortfolioSet With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        oControl.ComboBox.Items.AddRange({"PTT", "KBANK", "SCC"})
        AddHandler oControl.LoadComplete, Sub(s, t) intLoads += 1
        If oAlerts IsNot Nothing Then
            ' 069 PortfolioSet.wcPortfolioSet1_AlertSetting
            AddHandler oControl.AlertSetting, Sub(Index, Row, Symbol, Price, UserOperator, strVal, Memo) oAlerts.AddCondition(Symbol, Condition.ConditionModes.Normal, Condition.AlertTypes.Price, UserOperator, strVal, "", PortId:=Memo & Index)
        End If
        Host(oControl)
        oControl.SymbolList = Holdings
        oControl.LoadControl()
        Assert.True(PumpUntil(Function() intLoads = 1))
        Return oControl
    End Function

    Private Shared Function Shown(ByVal oControl As wcPortfolioSet, ByVal intRow As Integer, ByVal eColumn As PortfolioColumn) As String
        Return CType(FieldOf(oControl, "oGridlist"), StockGridList).TextMatrix(intRow, eColumn)
    End Function

    Private Shared Function Total(ByVal oControl As wcPortfolioSet, ByVal strName As String) As String
        Return CType(FieldOf(oControl, strName), ToolStripTextBox).Text
    End Function

    ''' <summary>Types into a cell's editor and presses Enter, as the user does.</summary>
    Private Shared Sub Enter(ByVal oControl As wcPortfolioSet, ByVal intRow As Integer, ByVal eColumn As PortfolioColumn, ByVal strText As String, ByVal oEditor As Control)
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        ' ShowEditor takes the column as an Integer, so the enum value is converted.
        GetType(wcPortfolioSet).GetMethod("ShowEditor", flags).Invoke(oControl, {intRow, CInt(eColumn)})
        Assert.True(oEditor.Visible)
        oEditor.Text = strText
        ' Enter in the editor commits the value, raising ItemChange or SendErrorMsg as the later
        ' tests show.
        GetType(wcPortfolioSet).GetMethod("Editor_KeyDown", flags).Invoke(oControl, {oEditor, New KeyEventArgs(Keys.Enter)})
    End Sub

    Private Shared Function Cost(ByVal dblPrice As Double, ByVal intQty As Integer) As Double
        ' Cost(30, 1000) = 30,000 × 1.002675 = 30,080.25.
        Return Math.Round(dblPrice * intQty * (1 + Fee), 2)
    End Function

    <Fact>
    Public Sub HoldingsShowTheirCostLastPriceAndProfitOnTheServersPrices()
        Dim oControl As wcPortfolioSet = NewControl()
        Dim q As SmartWS.Market.Quote = SmartWS.Market.Quotes().First(Function(x) x.Symbol = "PTT")
        Dim k As SmartWS.Market.Quote = SmartWS.Market.Quotes().First(Function(x) x.Symbol = "KBANK")
        ' Profit is the holding's value at Last after the fee, less its cost including the fee.
        Dim dblPL As Double = Math.Round(q.Last * 1000 * (1 - Fee) - Cost(30, 1000), 2)
        Dim dblPLK As Double = Math.Round(k.Last * 200 * (1 - Fee) - Cost(150, 200), 2)
        Assert.Equal(CStr(Cost(30, 1000)), Shown(oControl, 2, PortfolioColumn.Cost))
        Assert.Equal(CStr(q.Last), Shown(oControl, 2, PortfolioColumn.Last))
        Assert.Equal(CStr(Math.Round(q.Last - 30, 2)), Shown(oControl, 2, PortfolioColumn.PortChg))
        Assert.Equal(CStr(dblPL), Shown(oControl, 2, PortfolioColumn.PL))
        ' The percentage is taken against the cost with fee and shown with two decimals and
        ' separators.
        Assert.Equal(Format(Math.Round(dblPL * 100 / (30 * 1000 * (1 + Fee)), 2), "#,##0.00"), Shown(oControl, 2, PortfolioColumn.PerPL))
        ' Row 4 was handed in blank and stays blank.
        Assert.Equal("", Shown(oControl, 4, PortfolioColumn.Symbol))
        Assert.Equal(Format(Cost(30, 1000) + Cost(150, 200), "#,##0.00"), Total(oControl, "tstxtTotalCost"))
        Assert.Equal(Format(Math.Round(dblPL + dblPLK, 2), "#,##0.00"), Total(oControl, "tstxtTotalPL"))
        ' The Sell view: KBANK's 100 sold at 155.
        oControl.ColumnType = ColType.Sell
        ' Sell view for KBANK: 15,500 × 0.997325 = 15,458.54 less 15,000 × 1.002675 = 15,040.13
        ' gives 418.41. It is the page's only sale, so it is also the total.
        Dim dblSellPL As Double = Math.Round(155 * 100 * (1 - Fee) - 150 * 100 * (1 + Fee), 2)
        Assert.Equal(CStr(dblSellPL), Shown(oControl, 3, PortfolioColumn.PL))
        Assert.Equal("100", Shown(oControl, 3, PortfolioColumn.Qty))
        Assert.Equal(Format(dblSellPL, "#,##0.00"), Total(oControl, "tstxtTotalPL"))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AQuantityTypedInItsCellIsSavedAndTheHoldingRepriced()
        Dim oControl As wcPortfolioSet = NewControl()
        Dim lstSaved As New List(Of String)
        AddHandler oControl.ItemChange, Sub(Page, index, Symbol, Price, Qty, SellPrice, SellQty, Lower, Upper, Vat, CM) lstSaved.Add(index & " " & Symbol & " " & Price & " " & Qty)
        Enter(oControl, 2, PortfolioColumn.Qty, "2000", CType(FieldOf(oControl, "tbQty"), Control))
        ' ItemChange fires once, giving index 0 for the first holding (grid row 2) with the new
        ' quantity.
        Assert.Equal({"0 PTT 30 2000"}, lstSaved)
        ' The saved edit reloads the page, the second LoadComplete.
        Assert.True(PumpUntil(Function() intLoads = 2))
        ' The cost is redone for 2,000 shares, 60,160.50, while KBANK's row stays in place.
        Assert.Equal(CStr(Cost(30, 2000)), Shown(oControl, 2, PortfolioColumn.Cost))
        Assert.Equal("KBANK", Shown(oControl, 3, PortfolioColumn.Symbol))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ALiveTradeUpdatesTheProfitAndTheTotals()
        Dim oControl As wcPortfolioSet = NewControl()
        Dim k As SmartWS.Market.Quote = SmartWS.Market.Quotes().First(Function(x) x.Symbol = "KBANK")
        ' AOT is not held, so its trade changes nothing; only the PTT trade moves the page.
        oControl.DataIn(LeLine("AOT", 62, 10, 61.5))
        oControl.DataIn(LeLine("PTT", 36.5, 10, 34.25))
        ' PTT at 36.5: 36,500 × 0.997325 − 30,080.25 = 6,322.11, while KBANK keeps the server's
        ' last price.
        Dim dblPL As Double = Math.Round(36.5 * 1000 * (1 - Fee) - Cost(30, 1000), 2)
        Dim dblPLK As Double = Math.Round(k.Last * 200 * (1 - Fee) - Cost(150, 200), 2)
        Assert.Equal("36.5", Shown(oControl, 2, PortfolioColumn.Last))
        Assert.Equal(CStr(dblPL), Shown(oControl, 2, PortfolioColumn.PL))
        Assert.Equal(Format(Math.Round(dblPL + dblPLK, 2), "#,##0.00"), Total(oControl, "tstxtTotalPL"))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AHoldingsLimitsBecomeAlertsThatFireWhenThePriceCrosses()
        Using oForm As New Form With {.Width = 900, .Height = 600}
            Dim oAlerts As New AlertSettingsControl With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .Dock = DockStyle.Fill,
                                                          .FilePath = IO.Path.Combine(IO.Path.GetTempPath(), "Part026Tests.xml")}
            oForm.Controls.Add(oAlerts)
            oForm.Show()
            Dim oControl As wcPortfolioSet = NewControl(oAlerts)
            Dim lstFired As New List(Of String)
            AddHandler oAlerts.OnAlert, Sub(sym, exp, memo, price, pchg, chg, value, vol, time, bs, title, id, freq) lstFired.Add(sym & " " & price)
            ' KBANK's limits are 140 and 160 from Holdings. A trade at 150 crosses neither, and
            ' 139.5 falls below 140, so exactly one alert fires, priced 139.50.
            oAlerts.DataIn(LeLine("KBANK", 150, 10, 148))
            Assert.Empty(lstFired)
            oAlerts.DataIn(LeLine("KBANK", 139.5, 10, 148))
            Assert.Equal({"KBANK 139.50"}, lstFired)
            oControl.FindForm().Close()
        End Using
    End Sub

    <Fact>
    Public Sub ASymbolOutsideTheListIsRefusedAndTheHoldingKept()
        Dim oControl As wcPortfolioSet = NewControl()
        Dim bSaved As Boolean = False
        Dim strError As String = ""
        AddHandler oControl.ItemChange, Sub(Page, index, Symbol, Price, Qty, SellPrice, SellQty, Lower, Upper, Vat, CM) bSaved = True
        AddHandler oControl.SendErrorMsg, Sub(s, m) strError = m
        ' The typed symbol is taken in upper case, not found, reported through SendErrorMsg and
        ' not saved. The row keeps KBANK and its cost.
        Enter(oControl, 3, PortfolioColumn.Symbol, "nosuch", oControl.ComboBox)
        Assert.False(bSaved)
        Assert.Contains("NOSUCH", strError)
        Assert.Equal("KBANK", Shown(oControl, 3, PortfolioColumn.Symbol))
        Assert.Equal(CStr(Cost(150, 200)), Shown(oControl, 3, PortfolioColumn.Cost))
        oControl.FindForm().Close()
    End Sub

End Class
