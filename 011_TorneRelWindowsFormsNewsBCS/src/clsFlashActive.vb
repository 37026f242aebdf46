''' <summary>
''' Flashes a ListView row once when ActiveFlash is wired to a System.Timers.Timer Elapsed event.
''' The first tick paints the flash colour. The next tick finds that colour, restores the stored
''' background and stops the timer passed as sender. On error it also stops the timer, then rethrows
''' the error wrapped with the class name.
''' </summary>
Public Class clsFlashActive
    Private _BgColor As New System.Drawing.Color
    Private _GVItem As ListViewItem = Nothing
    Private _FlashColor As System.Drawing.Color
    Public Sub New(ByVal GVItem_ As ListViewItem, ByVal BgColor_ As System.Drawing.Color, ByVal FlashColor_ As System.Drawing.Color)
        _GVItem = GVItem_
        _BgColor = BgColor_
        _FlashColor = FlashColor_
    End Sub
    Public Sub ActiveFlash(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            If _GVItem.BackColor <> _FlashColor Then
                _GVItem.BackColor = _FlashColor
            Else
                _GVItem.BackColor = _BgColor
                sender.Stop()
            End If
        Catch ex As Exception
            sender.Stop()
            Throw New Exception("clsFlash Sub ActiveFlash " & ex.Message)
        End Try
    End Sub
End Class
