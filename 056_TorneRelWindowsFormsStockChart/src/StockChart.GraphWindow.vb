Partial Public Class StockChart
    ''' <summary>The settings of every price style the chart keeps (069 StockChart saves them to the template).</summary>
    Public ReadOnly Property ConfigPriceStyles() As List(Of PriceStyle)
        Get
            Return ActiveChart.PriceStyles
        End Get
    End Property
End Class
