''' <summary>
''' The Price Style page of the chart settings (frmChartSettings): the price styles of the chart
''' (Chart.ChartPriceStyleType); choosing one sets it on MainChart.
''' </summary>
Public Class ucPriceStyle
    Inherits UserControl

    Public MainChart As TorneRel.Windows.Forms.StockChart.StockChart
    Private WithEvents lstStyle As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    Private bRefreshing As Boolean

    Public Sub New()
        lstStyle.Items.AddRange([Enum].GetNames(GetType(TorneRel.Windows.Forms.StockChart.Chart.ChartPriceStyleType)))
        Controls.Add(lstStyle)
    End Sub

    ''' <summary>Shows the chart's style as chosen (-1: none).</summary>
    Public Sub RefreshChartPriceStyle(ByVal intStyle As Integer)
        bRefreshing = True
        lstStyle.SelectedIndex = If(intStyle >= 0 AndAlso intStyle < lstStyle.Items.Count, intStyle, -1)
        bRefreshing = False
    End Sub

    Private Sub lstStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstStyle.SelectedIndexChanged
        If bRefreshing OrElse MainChart Is Nothing OrElse lstStyle.SelectedIndex < 0 Then Exit Sub
        MainChart.ChartPriceStyle = CType(lstStyle.SelectedIndex, TorneRel.Windows.Forms.StockChart.Chart.ChartPriceStyleType)
        MainChart.ChangePriceStyle(True)
    End Sub
End Class
