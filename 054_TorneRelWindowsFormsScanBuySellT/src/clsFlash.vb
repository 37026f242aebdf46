''' <summary>
''' Flashes one grid cell from a System.Timers.Timer: the first tick paints the flash colour, the
''' next puts the background back and stops the timer.
''' </summary>
Public Class clsFlash

    Private m_Row As Integer
    Private m_Col As Integer
    Private gDC As Graphics
    Private oGridList As clsGridList.clsGridList
    Private m_BgColor As Color
    Private m_FlashColor As Color

    Public Sub New(ByVal Row_ As Integer, ByVal Col_ As Integer, ByVal gDC_ As Graphics, _
                   ByVal oGridList_ As clsGridList.clsGridList, ByVal BgColor_ As Color, ByVal FlashColor_ As Color)
        m_Row = Row_
        m_Col = Col_
        gDC = gDC_
        oGridList = oGridList_
        m_BgColor = BgColor_
        m_FlashColor = FlashColor_
    End Sub

    Public Sub ActiveFlash(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        If oGridList.BackColorMatrix(m_Row, m_Col) <> m_FlashColor Then
            oGridList.BackColorMatrix(m_Row, m_Col) = m_FlashColor
            oGridList.DrawCell(m_Row, m_Col, gDC)
        Else
            oGridList.BackColorMatrix(m_Row, m_Col) = m_BgColor
            oGridList.DrawCell(m_Row, m_Col, gDC)
            CType(sender, System.Timers.Timer).Stop()
        End If
    End Sub

End Class
