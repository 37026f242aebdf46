''' <summary>
''' One ranked stock and its grid row (columns: No., Symbol, Last, Chg, %Chg, AccVal, Cost Avg).
''' </summary>
Public Class clsSymbol
    Public Property Row As Integer
    Public Property No As Integer
    Public Property Symbol As String = ""
    Public Property CostAvg As Double
    Public Property ClosePriceBefore As Double
    Public Property NvdrAccVal As Double
    Public Property Last As Double
    Public Property Prev As Double
    Public Property Ceiling As Double
    Public Property Floor As Double
    Public Property Chg As Double
    Public Property PChg As Double

    Public Sub AddDataToGridlist(ByVal uc As ucAccumulateNvdrRanking)
        With uc.oGridlist
            .TextMatrix(Row, 1) = No
            .TextMatrix(Row, 2) = Symbol
            .TextMatrix(Row, 3) = Last
            .TextMatrix(Row, 4) = Chg
            .TextMatrix(Row, 5) = PChg
            .TextMatrix(Row, 6) = NvdrAccVal
            .TextMatrix(Row, 7) = CostAvg
        End With
    End Sub

    ''' <summary>
    ''' Writes the live values back to the row; unchanged cells cause no repaint.
    ''' </summary>
    Public Sub RefreshTextData(ByVal uc As ucAccumulateNvdrRanking)
        uc.RefreshTextMatrix(Row, 3, Last)
        uc.RefreshTextMatrix(Row, 4, Chg)
        uc.RefreshTextMatrix(Row, 5, PChg)
    End Sub
End Class
