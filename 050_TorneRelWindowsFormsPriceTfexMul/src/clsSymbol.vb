' Flashes one grid cell by changing its entry in the clsGridList BackColorMatrix and redrawing
' only that cell through the given Graphics. clsFlashActive has no timer of its own, so
' ActiveFlash must be wired to an outside System.Timers timer. clsFlashBidOffVol owns a Windows
' Forms timer and starts flashing as soon as it is built.
Imports System.Timers

Public Class clsFlashActive

    Private m_Row As Single
    Private m_Col As Single
    Private m_BgColor As Color
    Private gDC As Graphics
    Private oGridList As clsGridList.clsGridList
    Private m_FlashColor As Color
    Public Sub New(ByVal Row_ As Single, ByVal Col_ As Single, ByRef gDC_ As Graphics, _
                   ByRef oGridList_ As clsGridList.clsGridList, ByVal BgColor_ As Color, ByVal FlashColor As Color)
        m_Row = Row_
        m_Col = Col_
        gDC = gDC_
        oGridList = oGridList_
        m_BgColor = BgColor_
        m_FlashColor = FlashColor
    End Sub

    ''' <summary>
    ''' Toggles the cell on each Elapsed event. If the cell is not yet the flash color, it is
    ''' painted with it; otherwise the background comes back and the sending timer is stopped
    ''' through a late-bound call, so one on-off cycle takes two ticks.
    ''' </summary>
    Public Sub ActiveFlash(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        If oGridList.BackColorMatrix(Me.m_Row, Me.m_Col) <> m_FlashColor Then
            oGridList.BackColorMatrix(Me.m_Row, Me.m_Col) = m_FlashColor
            oGridList.DrawCell(Me.m_Row, Me.m_Col, gDC)
        Else
            oGridList.BackColorMatrix(Me.m_Row, Me.m_Col) = m_BgColor
            oGridList.DrawCell(Me.m_Row, Me.m_Col, gDC)
            sender.Stop()

        End If
    End Sub
End Class

Public Class clsFlashBidOffVol
    Private m_Row As Single
    Private m_Col As Single
    Private m_BgColor As Color
    Private gDC As Graphics
    Private oGridList As clsGridList.clsGridList
    Private m_FlashColor As Color
    Private oTimerFlash As New System.Windows.Forms.Timer
    Public Sub New(ByVal Row_ As Single, ByVal Col_ As Single, ByRef gDC_ As Graphics, _
                   ByRef oGridList_ As clsGridList.clsGridList, ByVal BgColor_ As Color, ByVal FlashColor As Color, ByVal Interval_ As Integer)
        m_Row = Row_
        m_Col = Col_
        gDC = gDC_
        oGridList = oGridList_
        m_BgColor = BgColor_
        m_FlashColor = FlashColor
        oTimerFlash.Interval = Interval_
        AddHandler oTimerFlash.Tick, New EventHandler(AddressOf CancleFlash)
        ' Construction paints the flash color at once, and the Tick handler restores the
        ' background after Interval_ milliseconds; for example, 300 gives a flash of about 300 ms.
        ActiceFlash()
    End Sub

    Private Sub ActiceFlash()

        oGridList.BackColorMatrix(Me.m_Row, Me.m_Col) = m_FlashColor
        oGridList.DrawCell(Me.m_Row, Me.m_Col, gDC)
        oTimerFlash.Enabled = True

    End Sub
    Private Sub CancleFlash(ByVal sender As Object, ByVal e As EventArgs)

        oGridList.BackColorMatrix(Me.m_Row, Me.m_Col) = m_BgColor
        oGridList.DrawCell(Me.m_Row, Me.m_Col, gDC)
        ' Disabling the timer limits each instance to a single flash.
        oTimerFlash.Enabled = False

    End Sub
End Class
