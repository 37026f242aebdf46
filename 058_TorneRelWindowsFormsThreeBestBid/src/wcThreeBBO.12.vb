Partial Public Class wcThreeBBO

    ''' <summary>
    ''' Whether the underlying/exchange rows (15 and 16) show: set by CheckDisplayRowUnderlyingExchange
    ''' for ETFs and DRs.
    ''' </summary>
    Private bDisplayRowUnderlyingExchange As Boolean

    ''' <summary>
    ''' The IPO price of a symbol from dictIPO, which the host sets; 0 when it is not listed there.
    ''' </summary>
    Private Function GetIPOPrice(ByVal strSymbol As String) As Single
        Dim sngIPO As Single = 0
        If dictIPO IsNot Nothing AndAlso strSymbol IsNot Nothing Then dictIPO.TryGetValue(strSymbol, sngIPO)
        Return sngIPO
    End Function

End Class
