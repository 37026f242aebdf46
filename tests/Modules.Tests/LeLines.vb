Public Module LeLines

    ''' <summary>
    ''' An LE line as the real-time port sends it: the 38 SET_LE fields (price at 1, volume in board
    ''' lots at 5, previous close at 9, change at 10, % change at 11), then IPO, industry, board lot, instrument
    ''' type, ceiling, floor and sector; the other fields are 0.
    ''' </summary>
    Public Function LeLine(ByVal strSymbol As String, ByVal dblPrice As Double, ByVal intLots As Integer, ByVal dblPrev As Double) As String
        Dim f(44) As String
        For i As Integer = 0 To 44
            f(i) = "0"
        Next
        f(0) = strSymbol : f(1) = dblPrice.ToString("0.00") : f(5) = intLots.ToString()
        f(9) = dblPrev.ToString("0.00") : f(10) = (dblPrice - dblPrev).ToString("0.00")
        f(11) = ((dblPrice - dblPrev) * 100 / dblPrev).ToString("0.00")
        f(38) = "0" : f(40) = "100" : f(41) = "A" : f(42) = (dblPrev * 1.3).ToString("0.00") : f(43) = (dblPrev * 0.7).ToString("0.00")
        Return "LE," & String.Join(";", f)
    End Function

End Module
