' Tests for the hosted wcPortfolioTFEX control, run against the server fixture. Every test builds
' the control through NewControl, then waits with PumpUntil until the main grid shows a last price
' in column 6, because prices arrive after LoadControl returns. It then checks grid cells, raised
' events, or the effect of private handlers called by reflection. Expected figures are recomputed
' from the same SmartWS.DataStore rows and quotes the server reads, so the tests follow the data
' files rather than fixed numbers. Every test closes the hosting form when it finishes.
Imports TorneRel.Windows.Forms.PortfolioTFEX
Imports Xunit

''' <summary>
''' Classes in the same xUnit collection never run in parallel, so these tests share the fixture's
''' server one at a time.
''' </summary>
<Collection("SmartWS")>
Public Class Part046Tests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        ' Kept only for ServiceUrl, which NewControl points the control at.
        oFixture = fixture
    End Sub

    ''' <summary>The control set up as 069 PortfolioTFEX does: one page of five rows, positions loaded, then LoadControl.</summary>
    Private Function NewControl(ByVal strSymbols As String, ByVal strLs As String, ByVal strPrices As String, ByVal strContracts As String,
                                Optional ByVal strOffSetPrices As String = ";", Optional ByVal strOffSetDates As String = ";") As wcPortfolioTFEX
        ' strConfigPath is a newly created directory with a random name under the temp folder, so
        ' settings one test writes are never read by another.
        Dim oControl As New wcPortfolioTFEX With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .User = "USER",
            .strConfigPath = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName}
        Host(oControl)
        oControl.InnitialPages(1, 5)
        ' The lists are semicolon-separated and parallel, one entry per position; the date list
        ' always has two entries, even when only one symbol is loaded.
        oControl.LoadPortTFEX(strSymbols, strLs, "2026-12-01;2026-12-01", strPrices, strContracts, strOffSetPrices, strOffSetDates, 0)
        oControl.LoadControl()
        Return oControl
    End Function

    <Fact>
    Public Sub PositionsAreValuedAtTheServersPricesWithTheDefaultMargins()
        ' A long of 2 S50Z26 at 850 lands on grid row 2 and a short of 5 PTTZ26 at 35 on row 3,
        ' because data rows start at 2.
        Dim oControl As wcPortfolioTFEX = NewControl("S50Z26;PTTZ26", "L;S", "850;35", "2;5")
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridMain"), clsGridList.clsGridList)
        ' Both rows are awaited because each can be priced at a different moment; if PumpUntil
        ' returns False, the test fails here.
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 6) <> "" AndAlso oGrid.TextMatrix(3, 6) <> ""))

        ' Each row: the last price is the series' last trade (its settlement before one); P/L is the move times
        ' contracts and multiplier, less commission of the 1-10 tier with VAT.
        Dim arrVat As String() = SmartWS.DataStore.Rows("tfex_commission.txt").Find(Function(a) a(0) = "V")
        ' The per-contract commission is column 3 of the tier-1 T row raised by the VAT percent in
        ' column 1 of the V row; for example, 50 with 7 % VAT gives 53.5 per contract.
        Dim dblCommission As Double = CDbl(SmartWS.DataStore.Rows("tfex_commission.txt").Find(Function(a) a(0) = "T" AndAlso a(1) = "1")(3)) * (1 + CDbl(arrVat(1)) / 100)
        ' Each case holds the grid row, the series, the sign (+1 long, -1 short), the entry price
        ' and the number of contracts.
        For Each arrCase As Object() In {New Object() {2, "S50Z26", 1, 850.0, 2}, New Object() {3, "PTTZ26", -1, 35.0, 5}}
            Dim arrSeries As String() = SmartWS.DataStore.Rows("tfex_series.txt").Find(Function(a) a(0) = CStr(arrCase(1)))
            Dim dblTraded As Double = SmartWS.Quotes.TfexDay()(CStr(arrCase(1))).Last
            ' If the series has not traded (last 0), column 5 of its series row is used; it is
            ' parsed as invariant text so a decimal point reads the same under any culture.
            Dim dblLast As Double = If(dblTraded = 0, Double.Parse(arrSeries(5), Globalization.CultureInfo.InvariantCulture), dblTraded)
            ' For example, a long of 2 from 850 with a last of 863.8 and a multiplier of 200 gives
            ' 13.8 × 1 × 2 × 200 = 5520, less 2 commissions; for the short, the -1 sign makes a
            ' rise a loss.
            Dim dblPL As Double = (dblLast - CDbl(arrCase(3))) * CInt(arrCase(2)) * CInt(arrCase(4)) * CDbl(arrSeries(4)) - CInt(arrCase(4)) * dblCommission
            Assert.Equal(dblLast, CDbl(oGrid.TextMatrix(CInt(arrCase(0)), 6)))
            ' Column 8 holds P/L to two decimals, so the expected value is rounded the same way
            ' before comparing.
            Assert.Equal(Math.Round(dblPL, 2), CDbl(oGrid.TextMatrix(CInt(arrCase(0)), 8)))
        Next
        ' The initial margin of the defaults, for all seven contracts.
        Assert.Equal(CDbl(arrVat(2)) * 7, CDbl(CType(FieldOf(oControl, "oGridHead"), clsGridList.clsGridList).TextMatrix(2, 6)))
        ' Closing the host form disposes of the control, so no timers or handlers carry over into
        ' the next test.
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ATradeTickRevaluesThePosition()
        Dim oControl As wcPortfolioTFEX = NewControl("S50Z26", "L", "850", "2")
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridMain"), clsGridList.clsGridList)
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 6) <> ""))
        ' The leading 2 is the position's two contracts, each charged the tier-1 commission with
        ' VAT.
        Dim dblCommission As Double = 2 * CDbl(SmartWS.DataStore.Rows("tfex_commission.txt").Find(Function(a) a(0) = "T" AndAlso a(1) = "1")(3)) * (1 + CDbl(SmartWS.DataStore.Rows("tfex_commission.txt").Find(Function(a) a(0) = "V")(1)) / 100)

        ' A 3S line as the real-time port sends it: last 870.0, change 7.7, then ceiling and floor.
        oControl.DataIn("3S,S50Z26;10:15:00;862.0;871.0;861.5;870.0;10;1740000;18600;3236400000;7.7;B;9800;8800;0;0;866.2;1120.99;603.61")
        ' The wait compares exact text, so the cell must show the feed's 870.0 in that form, not
        ' just an equal number.
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 6) = "870.0"))
        ' With a multiplier of 200, this is 20 × 2 × 200 = 8000 less the two commissions.
        Assert.Equal(Math.Round((870.0 - 850) * 2 * CDbl(SmartWS.DataStore.Rows("tfex_series.txt").Find(Function(a) a(0) = "S50Z26")(4)) - dblCommission, 2), CDbl(oGrid.TextMatrix(2, 8)))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub TheSettingsFormSendsANewCashBalanceBackToThePortfolio()
        Dim oControl As wcPortfolioTFEX = NewControl("S50Z26", "L", "850", "2")
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridMain"), clsGridList.clsGridList)
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 6) <> ""))
        Dim strCash As String = Nothing
        ' The lambda stores the value the control raises; a value other than Nothing shows the
        ' event fired.
        AddHandler oControl.UpdateCashBalance, Sub(v) strCash = v

        oControl.ShowFormSetting()
        ' The settings form lives only in the private field ofrmSetting, so it is read by
        ' reflection after ShowFormSetting.
        Dim oForm As frmSetting = CType(FieldOf(oControl, "ofrmSetting"), frmSetting)
        Assert.True(PumpUntil(Function() oForm.Visible))
        CType(FieldOf(oForm, "txtCashBalance"), TextBox).Text = "750000"
        ' OnClick is protected on Control, so reflection raises the OK button's Click as a real
        ' click would, without mouse input.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(FieldOf(oForm, "btnOk"), {EventArgs.Empty})
        Assert.True(PumpUntil(Function() strCash IsNot Nothing))
        Assert.Equal(750000.0, CDbl(strCash))
        ' Row 2, column 1 of the head grid shows the cash balance, so the edit must reach both the
        ' event and the display.
        Assert.Equal(750000.0, CDbl(CType(FieldOf(oControl, "oGridHead"), clsGridList.clsGridList).TextMatrix(2, 1)))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub OkOnTiersShortOfTheLimitStillSendsTheEditedCashBalance()
        Dim oControl As wcPortfolioTFEX = NewControl("S50Z26", "L", "850", "2")
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridMain"), clsGridList.clsGridList)
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 6) <> ""))
        Dim strCash As String = Nothing
        AddHandler oControl.UpdateCashBalance, Sub(v) strCash = v

        oControl.ShowFormSetting()
        Dim oForm As frmSetting = CType(FieldOf(oControl, "ofrmSetting"), frmSetting)
        Assert.True(PumpUntil(Function() oForm.Visible))
        ' The open-ended last tier is dropped, so OK appends one from 51 to the limit.
        oForm.NewSetting.Setting.RemoveAt(oForm.NewSetting.Setting.Count - 1)
        CType(FieldOf(oForm, "txtCashBalance"), TextBox).Text = "750000"
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(FieldOf(oForm, "btnOk"), {EventArgs.Empty})
        Assert.True(PumpUntil(Function() strCash IsNot Nothing))
        Assert.Equal(750000.0, CDbl(strCash))
        ' The tier OK appends must start at 51, one past the last remaining tier.
        Assert.Equal(51, oForm.NewSetting.Setting(oForm.NewSetting.Setting.Count - 1).MinContract)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AnUnknownSeriesIsLeftUnpricedAndTheOthersArePriced()
        ' The unknown series comes first, so the test can check that a failed lookup on row 2 does
        ' not stop row 3 from loading.
        Dim oControl As wcPortfolioTFEX = NewControl("NOSUCH;S50Z26", "L;L", "850;850", "1;1")
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridMain"), clsGridList.clsGridList)
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(3, 6) <> ""))
        Assert.Equal("NOSUCH", oGrid.TextMatrix(2, 1))
        ' The unknown row keeps no price; the row after it is still priced.
        Assert.Equal("0.00", oGrid.TextMatrix(2, 6))
        ' 863.8 is S50Z26's last trade in the fixture data.
        Assert.Equal(863.8, CDbl(oGrid.TextMatrix(3, 6)))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub AnUntradedSeriesTakesNeitherTheCeilingNorTheFloorColour()
        Dim oControl As wcPortfolioTFEX = NewControl("NOSUCH;S50Z26", "L;L", "850;850", "1;1")
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridMain"), clsGridList.clsGridList)
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(3, 6) <> ""))
        ' No last price and no limits: every colouring pass gives the row the no-change colour.
        Assert.Equal(oControl.NoChgColor, oGrid.ForeColorMatrix(2, 6))
        oControl.CeilingColor = Color.Magenta
        oControl.FloorColor = Color.Cyan
        ' Changing the ceiling and floor colours recolours rows, but an untraded row still matches
        ' neither limit.
        Assert.Equal(oControl.NoChgColor, oGrid.ForeColorMatrix(2, 6))
        oControl.NoChgColor = Color.Orange
        ' A new no-change colour shows at once, without pumping messages.
        Assert.Equal(Color.Orange, oGrid.ForeColorMatrix(2, 6))
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ANewOpeningDateKeepsTheStoredOffsetDate()
        ' The position carries a stored offset price of 900 and an offset date of 2026-12-10.
        Dim oControl As wcPortfolioTFEX = NewControl("S50Z26", "L", "850", "2", "900", "2026-12-10")
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridMain"), clsGridList.clsGridList)
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 6) <> ""))
        Dim strStored As String = Nothing
        ' Only changes to DateOffSetList are recorded, so any other item the control reports is
        ' ignored.
        AddHandler oControl.ItemChanged, Sub(p, r, n, v) If n = "DateOffSetList" Then strStored = v

        ' A press on the opening date opens its picker; 5 December is chosen with Enter.
        Dim oFlags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
        ' The press goes 4 pixels inside cell (2,3), the opening date; the handler is private, so
        ' it is called directly, with a Nothing sender.
        GetType(wcPortfolioTFEX).GetMethod("PictureBox2_MouseDown", oFlags).Invoke(oControl, {Nothing, New MouseEventArgs(MouseButtons.Left, 1, CInt(oGrid.GetCellLeft(2, 3)) + 4, CInt(oGrid.GetCellTop(2, 3)) + 4, 0)})
        Dim dtpMain As DateTimePicker = CType(FieldOf(oControl, "dtpMain"), DateTimePicker)
        Assert.True(dtpMain.Visible)
        dtpMain.Value = New Date(2026, 12, 5)
        ' Enter commits the picker's value; the stored offset date must still be 2026-12-10, not
        ' the 5 December just picked.
        GetType(wcPortfolioTFEX).GetMethod("dtpMain_KeyDown", oFlags).Invoke(oControl, {dtpMain, New KeyEventArgs(Keys.Enter)})
        Assert.Equal("2026-12-10", strStored)
        oControl.FindForm().Close()
    End Sub

    <Fact>
    Public Sub ADoubleClickOnAPositionOpensWithItsSymbol()
        Dim oControl As wcPortfolioTFEX = NewControl("S50Z26", "L", "850", "2")
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(oControl, "oGridMain"), clsGridList.clsGridList)
        Assert.True(PumpUntil(Function() oGrid.TextMatrix(2, 6) <> ""))
        Dim strOpen As String = Nothing
        AddHandler oControl.OpenWith, Sub(s) strOpen = s

        ' A double-click on the position's last price.
        GetType(wcPortfolioTFEX).GetMethod("PictureBox2_MouseDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oControl, {Nothing, New MouseEventArgs(MouseButtons.Left, 2, CInt(oGrid.GetCellLeft(2, 6)) + 4, CInt(oGrid.GetCellTop(2, 6)) + 4, 0)})
        ' OpenWith passes the symbol of the row under the click.
        Assert.Equal("S50Z26", strOpen)
        oControl.FindForm().Close()
    End Sub

End Class
