Imports System.Timers
Public Class FlashActive
    Implements IDisposable
    Private oItem As clsItem
    Private oGrid As StockGridList
    Private OldColor As Color
    Private flashShown As Boolean
    ''' <summary>
    ''' Elapsed fires on a thread-pool thread, so DrawCell runs off the UI thread. The first tick,
    ''' after 500 ms, paints FlashColor. The second tick, at about 1000 ms, restores the color and
    ''' stops the timer.
    ''' </summary>
    Public Sub New(grid As StockGridList, Item As clsItem)
        Dim ActiveTimer1 As New Timers.Timer()
        ActiveTimer1.Enabled = True
        ActiveTimer1.Interval = 500
        oGrid = grid
        oItem = Item
        AddHandler ActiveTimer1.Elapsed, AddressOf FlashActive
        ActiveTimer1.Start()
    End Sub
    Public Sub FlashActive(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        ' The restore uses the grid's BackColor as read on the first tick, not the item's earlier
        ' BackColorMatrix.
        If flashShown = False Then
            OldColor = oGrid.BackColor
            oItem.BackColorMatrix = oGrid.FlashColor
            oGrid.DrawCell(oItem)
            flashShown = True
        Else
            oItem.BackColorMatrix = OldColor
            oGrid.DrawCell(oItem)
            sender.stop()
            sender.dispose()
            Dispose()
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
