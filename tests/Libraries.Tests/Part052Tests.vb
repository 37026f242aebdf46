Imports TorneRel.Windows.Forms.QuickBar
Imports Xunit

Public Class Part052Tests

    Private Class PressableQuickBar
        Inherits QuickBar
        Public Sub Press(x As Integer, y As Integer)
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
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

End Class
