Public Class clsFlashActive
    Dim Row As Single = 0
    Dim Col As Single = 0
    Dim BgColor As Color = Nothing
    Dim gDC As System.Drawing.Graphics = Nothing
    Dim oGridList As clsGridList.clsGridList = Nothing
    Dim FlashColor As Color = Nothing
    Dim tmTimer As New System.Windows.Forms.Timer
    Dim wcBidOffer As wcBidOfferVol = Nothing
    Dim doFlag As Boolean = True
    Dim intcout As Integer
    Public Sub StartTime()
        tmTimer.Start()
    End Sub

    Public Sub New(ByVal sngRow As Single, _
                   ByVal sngCol As Single, _
                   ByRef gDCObject As System.Drawing.Graphics, _
                   ByRef GridList As clsGridList.clsGridList, _
                   ByVal Interval As Integer, _
                   ByRef BidOffer As wcBidOfferVol)
        Row = sngRow : Col = sngCol
        gDC = gDCObject
        oGridList = GridList
        wcBidOffer = BidOffer
        tmTimer.Interval = Interval
        AddHandler tmTimer.Tick, AddressOf CancelFlash
    End Sub

    Public Sub Flash(ByVal BgColor_ As Color, ByVal FlashColor_ As Color)
        BgColor = BgColor_ : FlashColor = FlashColor_
        oGridList.BackColorMatrix(Row, Col) = FlashColor
        wcBidOffer.RefreshPictureBox()
        tmTimer.Enabled = True
    End Sub

    Public Sub CancelFlash(ByVal sender As Object, ByVal e As System.EventArgs)
        oGridList.BackColorMatrix(Row, Col) = BgColor
        wcBidOffer.RefreshPictureBox()
        tmTimer.Enabled = False
    End Sub
End Class
