''' <summary>
''' Reads a symbol and a period count from the dialog; OK stores both and hides the form, but leaves
''' it open if the period text isn't a valid Integer.
''' </summary>
Public Class frmPriceVolumeAnalysis

    Public Property Symbol As String

    Public Property Periods As Integer

    Private Sub btnOk_Click(sender As System.Object, e As System.EventArgs) Handles btnOk.Click
        Symbol = Me.txtSymbol.Text
        Try
            Periods = CType(txtPeriod.Text, Integer)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            MessageBox.Show("Periods must be a whole number.")
            txtPeriod.Focus()
            Return
        End Try
        Hide()
    End Sub

End Class
