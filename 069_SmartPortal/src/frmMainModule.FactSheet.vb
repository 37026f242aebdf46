Partial Public Class frmMainModule

    ''' <summary>
    ''' The menu opens: its Fact Sheet (Fund) item carries the fund entry of the window's symbol
    ''' (dictSymbolFund, with the fact-sheet address the start loaded), which
    ''' FactSheetFundToolStripMenuItem_Click downloads; a symbol that is no fund leaves it empty.
    ''' </summary>
    Private Sub ContextMenuStrip1_SetFactSheetFund(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim oFund As TorneRel.Windows.Forms.StockChart.SymbolFundItem = Nothing
        If OpenWithSymbol IsNot Nothing Then dictSymbolFund.TryGetValue(OpenWithSymbol.ToUpper, oFund)
        FactSheetFundToolStripMenuItem.Tag = oFund
    End Sub

End Class
