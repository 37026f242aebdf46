Imports TorneRel.Windows.Forms.FundRanking
Imports TorneRel.Windows.Forms.TradeLog
Imports Xunit

''' <summary>
''' Fund and analysis windows that failed when used: each control set up as
''' its 069 window sets it, driven as a user drives it, on the stand-in's data.
''' </summary>
<Collection("SmartWS")>
Public Class FundAndAnalysisWindowTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    ''' <summary>Fund Ranking: "Return (%) 1Y &gt; 8" typed in the condition dialog, OK screens the funds again.</summary>
    <Fact>
    Public Sub FundRankingConditionTypedInTheDialogScreensTheFunds()
        Dim oRanking As New ucFundRanking With {.KeyAuth = "USER", .Url = "http://127.0.0.1:" & oFixture.Port & "/FundAPI", .FontName = "Tahoma", .FontSize = 9,
                                                .DefaultPeriod = "1M,1 Month,Return (%) 1M;1Y,1 Year,Return (%) 1Y"}
        Host(oRanking)
        oRanking.InitialConditions("0;Return (%) 1M;0;;;0;Y;1;1;Y;;;Return (%) 1M;Y|1;Return (%) 1Y;0;;;0;Y;1;1;Y;;;Return (%) 1Y;Y|", False)
        oRanking.LoadControl()
        Dim tslbshowrow As ToolStripLabel = CType(FieldOf(oRanking, "tslbshowrow"), ToolStripLabel)
        Assert.True(PumpUntil(Function() tslbshowrow.Text = "Matched 4 Record(s)"), tslbshowrow.Text)
        Using oDialog As New frmConditionScan(oRanking)
            oDialog.LoadConditionSetting()
            oDialog.Show()
            Dim oRow As ConditionControl = CType(FieldOf(oDialog, "pnlConditions"), Control).Controls.OfType(Of ConditionControl)().Single(Function(c) CType(c.Tag, clsCondition).strDisplay = "Return (%) 1Y")
            Dim txtValue As ToolStripTextBox = CType(FieldOf(oRow, "tstxtConditionValue1"), ToolStripTextBox)
            PumpUntil(Function() False, 300)
            ' The box as the strip lays it out: wide enough to type in.
            Assert.True(txtValue.TextBox.Width >= 75, txtValue.TextBox.Width.ToString())
            CType(FieldOf(oRow, "tscmbConditionList"), ToolStripComboBox).SelectedItem = ">"
            txtValue.Text = "8"
            CType(FieldOf(oDialog, "btnOK"), Button).PerformClick()
        End Using
        ' data/funds.txt, 1Y: KFSDIV 9.12, SCBSET 6.15, KT-FIXED 2.21, TMBGOLD 19.75.
        Assert.True(PumpUntil(Function() tslbshowrow.Text = "Matched 2 Record(s)"), tslbshowrow.Text)
        Assert.Equal("KFSDIV", oRanking.oGridlist.TextMatrix(2, 1))
        oRanking.FindForm().Close()
    End Sub

    ''' <summary>Fund Price List Advance: the Fund Type column shows each fund's type.</summary>
    <Fact>
    Public Sub FundPriceListAdvanceShowsTheFundType()
        Dim oBoard As New TorneRel.Windows.Forms.PriceFundAdvance.ucPriceFundAdvance With {.KeyAuth = "USER", .URL = "http://127.0.0.1:" & oFixture.Port & "/FundAPI", .FontName = "Tahoma", .FontSize = 9,
                                                                                          .SymbolFund = New List(Of String) From {"KFSDIV", "KT-FIXED"}}
        oBoard.SaveColumn = "Symbol;80#Fund Type;60#NAV;60"
        Host(oBoard)
        oBoard.InnitialPages(1, 4)
        oBoard.LoadControl()
        oBoard.LoadSymbolList("KFSDIV;KT-FIXED", 0)
        Assert.True(PumpUntil(Function() oBoard.oGridList.TextMatrix(2, oBoard.ColumIDColumn("col_nav")) <> ""))
        ' data/funds.txt: the AIMC category ids EC and MG.
        Assert.Equal({"EC", "MG"}, {1, 2}.Select(Function(r) oBoard.oGridList.TextMatrix(r, oBoard.ColumIDColumn("col_fundtype"))))
        oBoard.FindForm().Close()
    End Sub

    ''' <summary>TFEX Trade Log: a period past midnight set with Done counts only the trades in it.</summary>
    <Fact>
    Public Sub TfexTradeLogPeriodPastMidnightCountsOnlyItsTrades()
        Using oForm As New Form With {.Width = 900, .Height = 700}
            Dim wc As New wcTradeLog With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .SetMyTimeOut = 10000, .Dock = DockStyle.Fill,
                                           .SymbolListSET = New List(Of String) From {"PTT"}, .SymbolListTFEX = New List(Of String) From {"S50Z26"}, .DisplayBuySell = True}
            Dim bDone As Boolean
            AddHandler wc.LoadComplete, Sub(s, t) bDone = True
            oForm.Controls.Add(wc)
            oForm.Show()
            wc.TradeLogType = enumTradeLogType.TFEX
            wc.SymbolList = "S50Z26"
            wc.LoadControl()
            Assert.True(PumpUntil(Function() bDone))
            ' data/tfex_trades.txt, S50Z26: 09:45:02 863.5 B, 09:50:40 864.2 B, 10:02:45 863.8 S.
            CType(FieldOf(wc, "dtpStart"), DateTimePicker).Value = Date.Today.AddHours(10)
            CType(FieldOf(wc, "dtpEnd"), DateTimePicker).Value = Date.Today.AddHours(1)
            CType(FieldOf(wc, "btnDone"), Button).PerformClick()
            Assert.Equal({"1", "0", "1", " 863.80", " 863.80"}, {wc.oGridHead.TextMatrix(2, Grid_Col.txtNoTrade), wc.oGridHead.TextMatrix(2, Grid_Col.txtBuy), wc.oGridHead.TextMatrix(2, Grid_Col.txtSell),
                                                                wc.oGridHead.TextMatrix(4, 2), wc.oGridHead.TextMatrix(4, 3)})
        End Using
    End Sub

    ''' <summary>Probability Analysis: each value fits its column, and the period labels show their dates.</summary>
    <Fact>
    Public Sub ProbabilityAnalysisFitsItsValuesAndPeriod()
        Dim oControl As New TorneRel.Windows.Forms.ProbabilityAnalysis.ProbabilityAnalysis With {.KeyAuth = "USER", .Url = oFixture.ServiceUrl, .MaxDayAvg = 5, .DayAvg = "5", .FontName = "Tahoma", .FontSize = 9}
        oControl.AuthenOptions.Add("MARKET", "MARKET")
        oControl.AllOptions.Add("MARKET", "1;#000080;True;True")
        Host(oControl)
        oControl.LoadControl()
        Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = CType(FieldOf(oControl, "oGridList"), TorneRel.Libraries.StockGridView.StockGridList)
        Assert.True(PumpUntil(Function() oGrid.Rows >= 4 AndAlso oGrid.TextMatrix(4, 1) <> ""))
        ' The cells draw their text in the column's width less the padding.
        Using g As Graphics = oGrid.PictureBox.CreateGraphics(), oFont As New Font("Tahoma", 9)
            For Each intCol As Integer In {7, 8, 9}
                For Each intRow As Integer In {3, 4}
                    Dim strText As String = oGrid.TextMatrix(intRow, intCol)
                    Assert.True(g.MeasureString(strText, oFont).Width + oGrid.PaddingColumn <= oGrid.ColumnWidth(intCol), strText & " in " & oGrid.ColumnWidth(intCol))
                Next
            Next
        End Using
        Dim lblStart As ToolStripLabel = CType(FieldOf(oControl, "tslblStartDate"), ToolStripLabel)
        Assert.Matches("^\d{4}-\d\d-\d\d$", lblStart.Text)
        Dim intText As Integer = TextRenderer.MeasureText(lblStart.Text, lblStart.Font).Width
        Assert.True(lblStart.Width >= intText, lblStart.Width & " " & intText)
        oControl.FindForm().Close()
    End Sub

    ''' <summary>Short Financial: the Year option is drawn in the window's text colour on its black.</summary>
    <Fact>
    Public Sub ShortFinancialYearOptionIsNotBlackOnBlack()
        Dim oControl As New prjShortFinancial.wcShortFinancial With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl, .NormalColor = Color.Yellow}
        Host(oControl)
        oControl.BackColor = Color.Black
        oControl.BgColor = Color.Black
        Dim optYear As RadioButton = CType(FieldOf(oControl, "optYear"), RadioButton)
        Assert.NotEqual(optYear.BackColor.ToArgb(), optYear.ForeColor.ToArgb())
        oControl.FindForm().Close()
    End Sub

    ''' <summary>Dividend Analysis at the size it opens (817x252): the payments grid keeps at least the yearly grid's height.</summary>
    <Fact>
    Public Sub DividendAnalysisPaymentsGridIsNotOneRowHigh()
        Dim oControl As New prjDividendAnalysis.wcDividendAnalysis With {.KeyAuth = "USER", .URL = oFixture.ServiceUrl}
        Dim oForm As Form = Host(oControl)
        oForm.ClientSize = New Size(811, 226)
        PumpUntil(Function() False, 200)
        Dim gridDividend As DataGridView = CType(FieldOf(oControl, "gridDividend"), DataGridView), gridYear As DataGridView = CType(FieldOf(oControl, "gridYear"), DataGridView)
        Assert.True(gridDividend.Height >= gridYear.Height, gridDividend.Height & " " & gridYear.Height)
        oForm.Close()
    End Sub

End Class
