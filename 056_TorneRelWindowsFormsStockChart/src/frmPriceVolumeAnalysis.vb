Public Class frmPriceVolumeAnalysis

    Public Property Symbol As String

    Public Property Periods As Integer

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        Symbol = Me.txtSymbol.Text
        Periods = CType(txtPeriod.Text, Integer)
        ' Hidden rather than closed, so the caller can still read Symbol and Periods.
        Hide()
    End Sub

End Class
