Imports SmartPortal
Imports Xunit

''' <summary>
''' Windows that get their data but draw it wrongly: each opened
''' as the program opens it (ModuleWindowTests.Open) and read as its screen shows it.
''' </summary>
<Collection("SmartWS")>
Public Class WindowDrawnValueTests

    Public Sub New(ByVal fixture As ServerFixture)
        ' The program's settings and lists pointed at the stand-in, as for ModuleWindowTests' windows.
        Dim oSetUp As New ModuleWindowTests(fixture)
    End Sub

    Private Shared Function FieldOf(ByVal obj As Object, ByVal strName As String) As Object
        Const Flags As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.IgnoreCase
        Dim oField As Reflection.FieldInfo = obj.GetType().GetField(strName, Flags)
        If oField Is Nothing Then oField = obj.GetType().GetField("_" & strName, Flags)
        Return oField.GetValue(obj)
    End Function

    ''' <summary>The cells of the rows not selected whose text is drawn in the colour of their background.</summary>
    Private Shared Function BlankCells(ByVal oGrid As DataGridView) As String
        Return String.Join(", ", From r In oGrid.Rows.Cast(Of DataGridViewRow)() Where Not r.Selected From c In r.Cells.Cast(Of DataGridViewCell)()
                                 Where c.InheritedStyle.ForeColor.ToArgb() = c.InheritedStyle.BackColor.ToArgb() Select r.Index & ":" & c.OwningColumn.HeaderText)
    End Function

    <Fact>
    Public Sub ReturnAnalysisDrawsEachRowsSymbolLastAndBase()
        arrListSet50Symbol = New List(Of String) From {"PTT", "KBANK", "ADVANC"}
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.ReturnAnalysis, "SET50")
        Dim oGrid = CType(FieldOf(oWindow.Form.RefControl, "gridData"), DataGridView)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count = 3), ModuleWindowTests.Logs())
        Assert.Equal("", BlankCells(oGrid))
    End Sub

    <Fact>
    Public Sub ShortFinancialDrawsItsItemNames()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.ShortFinancialAnalysis, "PTT")
        Dim oGrid = CType(FieldOf(oWindow.Form.RefControl, "gridData"), DataGridView)
        Assert.True(PumpUntil(Function() oGrid.Rows.Count > 1), ModuleWindowTests.Logs())
        Assert.Equal("Net Profit", CStr(oGrid.Rows(1).Cells(0).Value))
        Assert.Equal("", BlankCells(oGrid))
    End Sub

    <Fact>
    Public Sub SpreadPriceAnalysisDrawsTheTimeAndSymbolOfAMove()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.SpreadPriceAnalysis, "")
        Dim oGrid = CType(CType(FieldOf(oWindow.Form.RefControl, "arrGrids"), DataGridView())(0), DataGridView)
        ' PTT from 34.00 to 34.25 and 34.50: one price spread each, then two within the minutes.
        For Each strPrice As String In {"34.00", "34.25", "34.50"}
            oWindow.Form.DataInText("LE,PTT;" & strPrice & ";" & String.Join(";", Enumerable.Repeat("0", 43)), "LE", "PTT")
            PumpUntil(Function() False, 100)
        Next
        Assert.True(PumpUntil(Function() oGrid.Rows.Count = 1), ModuleWindowTests.Logs())
        oGrid.ClearSelection()
        Assert.Equal("PTT", CStr(oGrid.Rows(0).Cells(1).Value))
        Assert.Equal("", BlankCells(oGrid))
        ' Its settings show in the tool strip's boxes, as wide as they were made.
        Dim txtTime = CType(FieldOf(oWindow.Form.RefControl, "txtTime"), ToolStripTextBox)
        Assert.True(txtTime.TextBox.Width >= 40, txtTime.TextBox.Width.ToString())
    End Sub

    <Fact>
    Public Sub PortfolioTotalsStripShowsItsValueBoxes()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.PortfolioSET, "")
        Dim oTotal = CType(FieldOf(oWindow.Form.RefControl, "tstxtTotalCost"), ToolStripTextBox)
        Assert.True(PumpUntil(Function() oTotal.Text <> ""), ModuleWindowTests.Logs())
        ' Wide enough for the total it holds, as the strip lays it out.
        Assert.True(oTotal.TextBox.Width >= 80, oTotal.TextBox.Width.ToString())
    End Sub

    <Fact>
    Public Sub SmartRankingRepaintsEveryColumnWhenItsRowsAreSortedAgain()
        Dim arrSymbols As String() = {"PTT", "KBANK", "ADVANC"}
        arrSymbolListSet = arrSymbols.ToList()
        MainConfig.LocalTemplateUserSmartRankingPath = IO.Path.GetTempPath()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.SmartRankingSET, String.Join(";", arrSymbols.Select(Function(x) CStr(oEncryptDecrypt.Encode(x)))))
        Dim oGrid As TorneRel.Libraries.StockGridView.StockGridList = oWindow.Form.RefControl.oGridList
        Assert.Equal("%Chg", oGrid.CurrentColumnSort.Name)
        PumpUntil(Function() False, 1000)
        Dim lstPainted As New List(Of Rectangle)
        AddHandler oGrid.PictureBox.Paint, Sub(sender, e) lstPainted.Add(e.ClipRectangle)
        ' A trade changes a row's % change; the window sorts its rows again (048's LE path) and
        ' every column is drawn in the new order, not only the cell it flashes.
        For i As Integer = 0 To 2
            oGrid.CurrentColumnSort.Items(i).Text = {"1.00", "0.50", "3.90"}(i)
        Next
        oGrid.SortCurrentColumn()
        Assert.True(PumpUntil(Function() oGrid.ItemsSort(1) = 0), String.Join(",", oGrid.ItemsSort) & " " & oGrid.CurrentColumnSort.TypeColumn.ToString() & " " & oGrid.TypeSorting.ToString() & " " & String.Join(",", oGrid.CurrentColumnSort.Items.Select(Function(x) x.Text)))
        PumpUntil(Function() False, 500)
        Assert.True(lstPainted.Any(Function(r) r.Height >= oGrid.PictureBox.Height), String.Join(" ", lstPainted))
    End Sub

    ''' <summary>An LE line as the stand-in sends a trade: volumes in board lots (the day's at 2, the trade's at 5), the side at 18, the board lot at count-5.</summary>
    Private Shared Function TradeLine(ByVal strSymbol As String, ByVal strPrice As String, ByVal intDayLots As Integer, ByVal intLots As Integer, ByVal strSide As String, ByVal strTime As String) As String
        Dim f As String() = Enumerable.Repeat("", 45).ToArray()
        f(0) = strSymbol : f(1) = strPrice : f(2) = intDayLots.ToString() : f(5) = intLots.ToString() : f(6) = strTime
        f(9) = "34.25" : f(10) = (CDbl(strPrice) - 34.25).ToString("0.00") : f(18) = strSide
        f(38) = "0" : f(39) = "1" : f(40) = "100" : f(41) = "A" : f(42) = "44.50" : f(43) = "24.00" : f(44) = "ENERG"
        Return "LE," & String.Join(";", f)
    End Function

    ''' <summary>
    ''' The SET ticker, bought with the parameters the stand-in's #109 gives it (its line of
    ''' data/features.txt shows the side): each trade's row shows the trade's volume, its side, and
    ''' an arrow drawn for a price up on the symbol's last trade.
    ''' </summary>
    <Fact>
    Public Sub TickerShowsEachTradesVolumeSideAndArrow()
        Dim oBought As New clsPermission With {.FeaturesType = FeatureType.TickerNormal}
        For Each strParam As String In SmartWS.DataStore.Rows("features.txt").First(Function(r) r(0) = "TickerNormal").Skip(1)
            oBought.ParamList.Add(New clsParameters With {.Name = strParam.Split("="c)(0), .Value = strParam.Split("="c)(1)})
        Next
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.TickerNormal, "", oBought)
        ' At a module window's size, as a user leaves it.
        oWindow.Form.Size = New Size(900, 500)
        Dim oGrid As clsGridList.clsGridList = CType(FieldOf(CType(oWindow.Form, Ticker).wcTickerSET1, "oGridlist"), clsGridList.clsGridList)
        oWindow.Form.DataInText(TradeLine("PTT", "34.75", 4000, 50, "S", "10:01:01"), "LE", "PTT")
        oWindow.Form.DataInText(TradeLine("PTT", "35.00", 4120, 120, "B", "10:01:02"), "LE", "PTT")
        Dim intRow As Integer = 0
        Assert.True(PumpUntil(Function()
                                  intRow = Enumerable.Range(2, Math.Max(0, oGrid.Rows - 1)).FirstOrDefault(Function(r) oGrid.TextMatrix(r, 9) = "10:01:02")
                                  Return intRow > 0
                              End Function), ModuleWindowTests.Logs())
        ' 120 board lots of 100 shares.
        Assert.Equal("12,000", oGrid.TextMatrix(intRow, 4))
        Assert.Equal("B", oGrid.TextMatrix(intRow, 3))
        ' The arrow cell shows an arrow and not its marker text: no pixel of its colour right of the arrow.
        Dim oCell As Rectangle = Rectangle.Empty
        AddHandler oGrid.OnPaintCell, Sub(g, r, intR, intC)
                                          If intR = intRow AndAlso intC = 1 Then oCell = r
                                      End Sub
        Using oBitmap As New Bitmap(1000, 1000), g As Graphics = Graphics.FromImage(oBitmap)
            oGrid.DrawCell(intRow, 1, g)
            Dim intArgb As Integer = oGrid.ForeColorMatrix(intRow, 1).ToArgb()
            ' 017 draws the arrow from 2 pixels in, a third of the row high and wide.
            Dim intArrowRight As Integer = oCell.Left + 4 + oCell.Height \ 3
            Assert.True(Enumerable.Range(oCell.Left, oCell.Width).Any(Function(x) oBitmap.GetPixel(x, oCell.Top + oCell.Height \ 2).ToArgb() = intArgb), "no arrow")
            Assert.False(Enumerable.Range(intArrowRight, oCell.Right - intArrowRight).Any(Function(x) Enumerable.Range(oCell.Top, oCell.Height).Any(Function(y) oBitmap.GetPixel(x, y).ToArgb() = intArgb)), "text beside the arrow")
        End Using
    End Sub

    ''' <summary>P/E &amp; P/BV Zone takes the symbol's trades: the live price is the one its zones are read against.</summary>
    <Fact>
    Public Sub PePbvZoneTakesTheSymbolsTrades()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.PePbvZoneAnalysis, CStr(oEncryptDecrypt.Encode("PTT")))
        Dim lblInfo = CType(FieldOf(oWindow.Form.RefControl, "lblInfo"), Label)
        Assert.True(PumpUntil(Function() lblInfo.Text.Contains(" Close ")), ModuleWindowTests.Logs())
        oWindow.Form.DataInText(TradeLine("PTT", "40.25", 4000, 50, "B", "10:01:01"), "LE", "PTT")
        Assert.True(PumpUntil(Function() lblInfo.Text.Contains(" Close 40.25 ")), lblInfo.Text & vbLf & ModuleWindowTests.Logs())
    End Sub

    ''' <summary>A closed window leaves its template: the trades that follow reach no window that is gone.</summary>
    <Fact>
    Public Sub AClosedWindowTakesNoMoreTrades()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.SpreadPriceAnalysis, "")
        oWindow.Form.Close()
        Assert.DoesNotContain(oWindow, TemplateList.ActiveTemplate.Windows)
        SmartPortal.My.MyProject.Forms.mdiPortal.DataInWindows(TradeLine("PTT", "34.75", 4000, 50, "B", "10:01:01"), "LE", "PTT")
        PumpUntil(Function() False, 500)
        Assert.DoesNotContain("DataInProcess", ModuleWindowTests.Logs())
    End Sub

    ''' <summary>A window opened for a feature is titled with the feature's name, not the module form's placeholder.</summary>
    <Fact>
    Public Sub AWindowIsTitledWithItsFeaturesName()
        Dim oWindow As ModuleController = ModuleWindowTests.Open(FeatureType.MarketInfo, "")
        Assert.Contains(GetWindowCaption(FeatureType.MarketInfo), oWindow.Form.Text)
    End Sub

End Class
