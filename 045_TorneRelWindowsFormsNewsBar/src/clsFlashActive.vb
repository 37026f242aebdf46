' Flashes one list row: a Timers.Timer handler switches the row between the news bar's FlashColor
' and BgColor and stops the timer once BgColor is back.
Imports System.Timers
Imports System.Windows.Forms

Public Class clsFlashActive

    Private ListViewNews As ListViewItem = Nothing
    Private wcNewsBar As wcNewsBar

    Public Sub New(ByRef NewsBar As wcNewsBar, ByVal GVItem As ListViewItem)
        Try
            ListViewNews = GVItem
            wcNewsBar = NewsBar
        Catch ex As Exception
            Throw New Exception("clsFlash Sub New " & ex.Message)
        End Try
    End Sub

    Public Sub ActiveFlash(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs)
        Try
            If ListViewNews.BackColor <> wcNewsBar.FlashColor Then
                ListViewNews.BackColor = wcNewsBar.FlashColor
            Else
                ListViewNews.BackColor = wcNewsBar.BgColor
                ' A row that starts in another colour turns FlashColor on the first tick and
                ' BgColor on the second, then the timer stops.
                sender.Stop()
            End If
        Catch ex As Exception
            sender.Stop()
            Throw New Exception("clsFlash Sub ActiveFlash " & ex.Message)
        End Try
    End Sub
End Class
