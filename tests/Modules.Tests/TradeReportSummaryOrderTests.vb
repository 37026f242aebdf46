Imports TorneRel.Windows.Forms.TradeReportSummary
Imports Xunit

''' <summary>
''' After a load Trade Report Summary orders its rows by Value(M฿), largest
''' first, and a PD line keeps that order.
''' </summary>
<Collection("SmartWS")>
Public Class TradeReportSummaryOrderTests

    Private ReadOnly oFixture As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        oFixture = fixture
    End Sub

    <Fact>
    Public Sub ALoadAndItsPdLinesOrderRowsLargestValueFirst()
        Using oForm As New Form With {.Width = 800, .Height = 400}
            ' Today, all boards: PTT 86.5, AOT 49.4, CPALL 23.5, DELTA 19.3, TNP 0.143 (M฿).
            Dim oGrid = New Part064Tests(oFixture).LoadedReport(oForm, "ALL", Nothing)
            ' The rows as drawn (ItemsSort).
            Dim fnShown = Function() oGrid.ItemsSort.Select(Function(i) oGrid.TextMatrix(i + oGrid.StepFirstRow, idx.Symbol)).Where(Function(t) t <> "").ToList()
            Assert.Equal({"PTT", "AOT", "CPALL", "DELTA", "TNP"}, fnShown())
            ' DELTA 500,000 @ 96.50 adds 48.25 M฿ (67.55 in all), above AOT.
            CType(oForm.Controls(0), wcTradeReportSummary).DataIn("PD,900399;1103;500000;96.50;F;15:00:00;96.00;100;DELTA")
            Assert.Equal({"PTT", "DELTA", "AOT", "CPALL", "TNP"}, fnShown())
        End Using
    End Sub

End Class
