Imports System.Timers
Public Class FlashActiveBidOffVol
    Implements IDisposable
    Private oItem As clsItem
    Private oGrid As StockGridList
    Dim oColor As Color
    Private OldColor As Color
    Private flashShown As Boolean
    ''' <summary>
    ''' The flash color is painted at once on the calling thread. The single tick after TimeInterval
    ''' ms restores the grid's BackColor and stops the timer. TimeInterval must be above zero, or
    ''' setting Interval throws ArgumentException.
    ''' </summary>
    Public Sub New(grid As StockGridList, Item As clsItem, TimeInterval As Integer, FlashColor As Color)
        oColor = FlashColor
        oGrid = grid
        oItem = Item
        OldColor = oGrid.BackColor
        oItem.BackColorMatrix = oColor
        oGrid.DrawCell(oItem)
        flashShown = True

        Dim ActiveTimer1 As New Timers.Timer()
        ActiveTimer1.Enabled = True
        ActiveTimer1.Interval = TimeInterval
        oColor = FlashColor
        AddHandler ActiveTimer1.Elapsed, AddressOf FlashActive
        ActiveTimer1.Start()
    End Sub
    Public Sub FlashActive(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        oItem.BackColorMatrix = OldColor
        oGrid.DrawCell(oItem)
        ' sender is the timer. These late-bound calls stop it after the first tick so the restore
        ' runs only once.
        sender.stop()
        sender.dispose()
        Dispose()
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
