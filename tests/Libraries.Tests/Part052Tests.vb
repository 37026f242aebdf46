' Drives a QuickBar through a subclass that exposes its protected mouse and paint handlers. A
' press at a point must raise Hit with the button's description, or with its caption when no
' description is given. This is checked before any paint, and again after a laid-out bar is
' scrolled to its end. The scroll bar is non-public, so it is reached by reflection.
Imports TorneRel.Windows.Forms.QuickBar
Imports Xunit

Public Class Part052Tests

    Private Class PressableQuickBar
        Inherits QuickBar
        Public Sub Press(x As Integer, y As Integer)
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
        Public Sub PaintOnce()
            Using oBitmap As New Bitmap(Width, Height), g As Graphics = Graphics.FromImage(oBitmap)
                OnPaint(New PaintEventArgs(g, ClientRectangle))
            End Using
        End Sub
        ''' <summary>Drags the scroll bar's thumb as far down as it goes.</summary>
        Public Sub ScrollToEnd()
            Dim oScroll As VScrollBar = CType(GetType(QuickBar).GetProperty("VScrollBar1", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(Me), VScrollBar)
            ' This is the furthest value a user can drag the thumb to: Maximum less LargeChange
            ' plus one.
            Dim intEnd As Integer = oScroll.Maximum - oScroll.LargeChange + 1
            ' OnScroll is invoked rather than Value being set, so Scroll subscribers see an
            ' end-of-drag event, not just a changed value.
            GetType(ScrollBar).GetMethod("OnScroll", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oScroll, {New ScrollEventArgs(ScrollEventType.EndScroll, intEnd)})
        End Sub
    End Class

    <Fact>
    Public Sub PressingAButtonRaisesHitWithItsDescription()
        Using oBar As New PressableQuickBar With {.Width = 30, .Height = 400}
            Dim strHit As String = Nothing
            AddHandler oBar.Hit, Sub(strCaption) strHit = strCaption
            oBar.AddNewButton("Quote", Nothing)
            oBar.AddNewButton("Chart", Nothing, "StockChart")
            ' Buttons stack 90 px high before their first paint: Quote 0-89, Chart 90-179.
            oBar.Press(10, 40)
            Assert.Equal("Quote", strHit)
            oBar.Press(10, 120)
            Assert.Equal("StockChart", strHit)
        End Using
    End Sub

    <Fact>
    Public Sub ScrolledToTheEndTheLastButtonCanBePressed()
        Using oBar As New PressableQuickBar With {.Width = 30, .Height = 240}
            Dim strHit As String = Nothing
            AddHandler oBar.Hit, Sub(strCaption) strHit = strCaption
            For Each strCaption As String In {"Quote", "Chart", "News", "Ranking", "Scan", "Portfolio", "Alert", "Ticker", "Sector", "Last"}
                oBar.AddNewButton(strCaption, Nothing)
            Next
            ' The first paint lays the buttons out, far taller together than the bar.
            oBar.PaintOnce()
            oBar.ScrollToEnd()
            ' y = 200 lies near the bottom of the 240-high bar, where the last button sits once
            ' the bar is scrolled fully down.
            oBar.Press(10, 200)
            Assert.Equal("Last", strHit)
        End Using
    End Sub

End Class
