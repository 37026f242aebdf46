''' <summary>
''' The snapshot of one combination series: its two legs with their statuses and five levels of
''' bid and ask, as ws_ReturnValueCompleted and DataIn fill it, and how it is written to the grid
''' of wcCombinationSeries (row 1 the symbol, row 2 the legs, rows 4 to 8 the levels with volumes
''' in columns 1 and 4 and prices in 2 and 3).
''' </summary>
Public Class clsSymbol
    Public Property Symbol As String = ""
    Public Property Series1 As String = ""
    Public Property Series2 As String = ""
    Public Property StatusSeries01 As String = ""
    Public Property StatusSeries02 As String = ""
    Public Property DecimalFormat As String = "#,##0.00"
    Public Property Bid1 As String
    Public Property Bid2 As String
    Public Property Bid3 As String
    Public Property Bid4 As String
    Public Property Bid5 As String
    Public Property BidVol1 As String
    Public Property BidVol2 As String
    Public Property BidVol3 As String
    Public Property BidVol4 As String
    Public Property BidVol5 As String
    Public Property Ask1 As String
    Public Property Ask2 As String
    Public Property Ask3 As String
    Public Property Ask4 As String
    Public Property Ask5 As String
    Public Property AskVol1 As String
    Public Property AskVol2 As String
    Public Property AskVol3 As String
    Public Property AskVol4 As String
    Public Property AskVol5 As String

    ''' <summary>Writes the whole snapshot, the symbol included.</summary>
    Public Sub AddDataToGrid(ByVal wc As wcCombinationSeries)
        wc.RefreshTextMatrix(1, 2, Symbol)
        RefeshTextMatrix(wc)
    End Sub

    ''' <summary>
    ''' Writes the legs, each followed by its status in brackets when it has one, and the levels
    ''' that wc.DisplayNumber shows. A zero price with a volume shows the MP wording (CompareMP).
    ''' </summary>
    Public Sub RefeshTextMatrix(ByVal wc As wcCombinationSeries)
        wc.RefreshTextMatrix(2, 2, SeriesText(Series1, StatusSeries01))
        wc.RefreshTextMatrix(2, 4, SeriesText(Series2, StatusSeries02))
        Dim arrBid() As String = {Bid1, Bid2, Bid3, Bid4, Bid5}
        Dim arrBidVol() As String = {BidVol1, BidVol2, BidVol3, BidVol4, BidVol5}
        Dim arrAsk() As String = {Ask1, Ask2, Ask3, Ask4, Ask5}
        Dim arrAskVol() As String = {AskVol1, AskVol2, AskVol3, AskVol4, AskVol5}
        For i As Integer = 0 To Math.Min(wc.DisplayNumber, 5) - 1
            wc.RefreshTextMatrix(i + 4, 1, VolumeText(arrBidVol(i)))
            wc.RefreshTextMatrix(i + 4, 2, PriceText(wc, arrBid(i), arrBidVol(i)))
            wc.RefreshTextMatrix(i + 4, 3, PriceText(wc, arrAsk(i), arrAskVol(i)))
            wc.RefreshTextMatrix(i + 4, 4, VolumeText(arrAskVol(i)))
        Next
    End Sub

    Private Function SeriesText(ByVal strSeries As String, ByVal strStatus As String) As String
        If strStatus = "" Then Return strSeries
        Return strSeries & " (" & strStatus & ")"
    End Function

    ''' <summary>An empty level (no price and no volume) stays blank.</summary>
    Private Function PriceText(ByVal wc As wcCombinationSeries, ByVal strPrice As String, ByVal strVol As String) As String
        If Val(strPrice) = 0 AndAlso Val(strVol) = 0 Then Return ""
        Return wc.CompareMP(strPrice, Val(strVol))
    End Function

    Private Function VolumeText(ByVal strVol As String) As String
        If Val(strVol) = 0 Then Return ""
        Return Format(CDbl(strVol), "#,##0")
    End Function
End Class
