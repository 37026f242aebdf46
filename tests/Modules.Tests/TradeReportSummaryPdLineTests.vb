Imports TorneRel.Windows.Forms.TradeReportSummary
Imports Xunit

''' <summary>
''' Trade Report Summary keys the rows of its reply (symbols encoded) and those of
''' PD lines (plain symbols) alike, so a PD line for a listed symbol adds to its row.
''' </summary>
<Collection("SmartWS")>
Public Class TradeReportSummaryPdLineTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub APdLineForAListedSymbolAddsToItsRow()
        Using oForm As New Form With {.Width = 800, .Height = 400}
            ' Today, all boards: PTT, AOT, DELTA, TNP and CPALL; PTT's two big lots (2,500,000 shares).
            Dim oGrid = New Part064Tests(oFixture).LoadedReport(oForm, "ALL", Nothing)
            Assert.Equal(5, oGrid.Rows)
            ' A PD line as the feed sends it: confirm no, secnum, volume, price, board, time, prev close, board lot, symbol.
            CType(oForm.Controls(0), wcTradeReportSummary).DataIn("PD,900399;1101;500000;35.00;B;15:00:00;34.25;100;PTT")
            Assert.Equal(5, oGrid.Rows)
            Dim intRow = Part064Tests.RowOf(oGrid, "PTT")
            Assert.Equal(3, CInt(oGrid.TextMatrix(intRow, idx.Transaction)))
            Assert.Equal(3000000, CDbl(oGrid.TextMatrix(intRow, idx.Volume)))
        End Using
    End Sub

    ''' <summary>Opened before any trade of its type (no row, nothing sorted), the window orders the PD lines' rows by value as a load does, without an error.</summary>
    <Fact>
    Public Sub PdLinesAfterAnEmptyLoadAreOrderedByValue()
        Using oForm As New Form With {.Width = 800, .Height = 400}
            Dim oGrid = New Part064Tests(oFixture).LoadedReport(oForm, "X", Nothing)
            Dim wc = CType(oForm.Controls(0), wcTradeReportSummary)
            Dim lstErrors As New List(Of String)
            AddHandler wc.SendErrorMsg, Sub(s, m) lstErrors.Add(s & ": " & m)
            wc.DataIn("PD,900901;1102;100000;50.00;X;15:00:00;50.00;100;AOT")
            wc.DataIn("PD,900902;1101;100000;10.00;X;15:01:00;10.00;100;TNP")
            Assert.Empty(lstErrors)
            ' The rows as drawn (ItemsSort), by value in the order a load gives (SortColumeValue).
            Dim lstShown = oGrid.ItemsSort.Select(Function(i) oGrid.TextMatrix(i + oGrid.StepFirstRow, idx.Symbol)).Where(Function(t) t <> "").ToList()
            Assert.Equal({"AOT", "TNP"}, lstShown)
        End Using
    End Sub

End Class
