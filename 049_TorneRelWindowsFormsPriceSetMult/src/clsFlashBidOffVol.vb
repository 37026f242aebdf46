' Highlights one grid cell briefly, then paints it back to its normal background, each time
' writing BackColorMatrix and redrawing the cell on the given Graphics. clsFlashActive waits for
' an outside System.Timers timer to call ActiveFlash, while clsFlashBidOffVol owns its own timer
' and starts flashing as soon as it is built.
Imports System.Windows.Forms
Imports System.Drawing

Public Class clsFlashActive
	Dim m_Row As Single
	Dim m_Col As Single
	Dim m_BgColor As Color
	Dim gDC As Graphics
	Dim oGridList As clsGridList.clsGridList
	Dim m_FlashColor As Color


	Public Sub New(ByVal Row_ As Single, ByVal Col_ As Single, ByRef gDC_ As Graphics, ByRef oGridList_ As clsGridList.clsGridList, ByVal BgColor_ As Color, ByVal FlashColor As Color)
		m_Row = Row_
		m_Col = Col_
		gDC = gDC_
		oGridList = oGridList_
		m_BgColor = BgColor_
		m_FlashColor = FlashColor
	End Sub

	''' <summary>
	''' Toggles on each tick: the first tick paints the flash colour, and the next restores the
	''' background and stops the timer that raised the event, so one flash spans two ticks.
	''' </summary>
	Public Sub ActiveFlash(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs)
		If oGridList.BackColorMatrix(m_Row, m_Col) <> m_FlashColor Then
			oGridList.BackColorMatrix(m_Row, m_Col) = m_FlashColor
			oGridList.DrawCell(m_Row, m_Col, gDC)
		Else
			oGridList.BackColorMatrix(m_Row, m_Col) = m_BgColor
			oGridList.DrawCell(m_Row, m_Col, gDC)
			sender.Stop()
		End If
	End Sub
End Class


Public Class clsFlashBidOffVol
	Dim m_Row As Single
	Dim m_Col As Single
	Dim m_BgColor As Color
	Dim gDC As Graphics
	Dim oGridList As clsGridList.clsGridList
	Dim m_FlashColor As Color
	''' <summary>
	''' This is the Windows Forms timer, whose Tick fires Interval milliseconds after ActiceFlash
	''' enables it.
	''' </summary>
	Dim oTimerFlash As New Timer

	Public Sub New(ByVal Row_ As Single, ByVal Col_ As Single, ByRef gDC_ As Graphics, ByRef oGridList_ As clsGridList.clsGridList, ByVal BgColor_ As Color, ByVal FlashColor As Color, ByVal Interval_ As Integer)
		m_Row = Row_
		m_Col = Col_
		gDC = gDC_
		oGridList = oGridList_
		m_BgColor = BgColor_
		m_FlashColor = FlashColor
		oTimerFlash.Interval = Interval_

		AddHandler oTimerFlash.Tick, AddressOf CancleFlash

		ActiceFlash()
	End Sub

	Private Sub ActiceFlash()
		oGridList.BackColorMatrix(m_Row, m_Col) = m_FlashColor
		oGridList.DrawCell(m_Row, m_Col, gDC)
		oTimerFlash.Enabled = True
	End Sub

	''' <summary>
	''' Runs on the first tick and disables the timer, so each instance flashes once.
	''' </summary>
	Private Sub CancleFlash(ByVal sender As Object, ByVal e As System.EventArgs)
		oGridList.BackColorMatrix(m_Row, m_Col) = m_BgColor
		oGridList.DrawCell(m_Row, m_Col, gDC)
		oTimerFlash.Enabled = False
	End Sub
End Class
