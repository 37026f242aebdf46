' Flashes one grid cell's background for a symbol, driven by a System.Timers timer. The
' constructor stores the view, the symbol, the cell position and the Graphics surface to draw on.
' FlashActive handles the timer's Elapsed event: it swaps the cell between BgColor and FlashColor,
' redraws the cell, and stops the timer once the background is restored or the symbol has left the
' active page.
Imports System.Drawing

Public Class clsFlashActive

    Private Row As Integer
    Private Col As Integer
    Private wcPriceSet As wcPriceHL
    Private oPrice As clsSymbol
    Private gDC As Graphics

    Public Sub New(ByRef wcPrice As wcPriceHL, ByRef Item As clsSymbol, ByVal Row_ As Integer, ByVal COl_ As Integer, ByRef gDC_ As Graphics)
        wcPriceSet = wcPrice
        Row = Row_
        Col = COl_
        oPrice = Item
        gDC = gDC_
    End Sub

    Public Sub FlashActive(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)

        Try
            ' A symbol that is no longer on the active page gets its cell reset and the timer
            ' stopped at once, whatever colour the cell holds.
            If wcPriceSet.oPages.ActivePage.Symbols.Contains(oPrice) Then
                If wcPriceSet.oGridList.BackColorMatrix(Row, Col) = wcPriceSet.BgColor Then
                    wcPriceSet.oGridList.BackColorMatrix(Row, Col) = wcPriceSet.FlashColor
                    wcPriceSet.oGridList.DrawCell(Row, Col, gDC)

                Else
                    ' Any colour other than BgColor counts as "flashed", so the second tick
                    ' restores the cell and stops the timer. One flash is therefore one on/off
                    ' cycle.
                    wcPriceSet.oGridList.BackColorMatrix(Row, Col) = wcPriceSet.BgColor
                    wcPriceSet.oGridList.DrawCell(Row, Col, gDC)
                    sender.stop()
                End If

            Else
                wcPriceSet.oGridList.BackColorMatrix(Row, Col) = wcPriceSet.BgColor
                wcPriceSet.oGridList.DrawCell(Row, Col, gDC)
                sender.stop()

            End If
        Catch ex As Exception
            ' sender is called late-bound. The timer is stopped before rethrowing so that a
            ' failing tick does not keep firing.
            sender.stop()
            Throw
        End Try
       
    End Sub

End Class
