Imports System.Timers

''' <summary>
''' What 058's other files call and did not hold: the IPO price lookup, the open-price overlay shown
''' while the pointer is on the "Open" header (9,5), and the underlying/exchange rows (11 and 12)
''' shown for ETFs and DRs.
''' </summary>
Partial Public Class wcThreeBBO

    ''' <summary>The IPO price of a symbol from dictIPO, which the host sets; 0 when it is not listed.</summary>
    Private Function GetIPOPrice(ByVal strSymbol As String) As Single
        Dim sngIPO As Single = 0
        If dictIPO IsNot Nothing AndAlso strSymbol IsNot Nothing Then dictIPO.TryGetValue(strSymbol, sngIPO)
        Return sngIPO
    End Function

    ''' <summary>
    ''' Creates the two timers once: one places the overlay after the layout settles, the other
    ''' hides it shortly after the pointer leaves the "Open" header (MouseLeaveColumn starts it,
    ''' MouseOverColumn stops it).
    ''' </summary>
    Private Sub InitialTimerOpenPriceDialog()
        Try
            If tmInitialOpenPriceDialog Is Nothing Then
                tmInitialOpenPriceDialog = New System.Windows.Forms.Timer With {.Interval = 500}
                AddHandler tmInitialOpenPriceDialog.Tick, AddressOf tmInitialOpenPriceDialog_Tick
            End If
            tmInitialOpenPriceDialog.Start()
            If tmHideOpenPriceDialog Is Nothing Then
                tmHideOpenPriceDialog = New System.Timers.Timer With {.Interval = 900}
                AddHandler tmHideOpenPriceDialog.Elapsed, AddressOf tmHideOpenPriceDialog_Elapsed
            End If
            tmHideOpenPriceDialog.Stop()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub tmInitialOpenPriceDialog_Tick(ByVal sender As Object, ByVal e As EventArgs)
        DirectCast(sender, System.Windows.Forms.Timer).Stop()
        InitialOpenPriceDialog()
    End Sub

    ''' <summary>Elapsed runs on a pool thread; HideOpenPriceDialog moves to the UI thread.</summary>
    Private Sub tmHideOpenPriceDialog_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        DirectCast(sender, System.Timers.Timer).Stop()
        HideOpenPriceDialog()
    End Sub

    Private Sub HideOpenPriceDialog()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New HideOpenPriceDialogHandler(AddressOf HideOpenPriceDialog))
            Else
                pbOpenPriceDialog.Visible = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Places the overlay (two columns by two rows) just below the "Open" header at (9,5), sized
    ''' from the current column width and row height.
    ''' </summary>
    Private Sub InitialOpenPriceDialog()
        Try
            If Me.InvokeRequired Then
                Me.Invoke(New StartTimeInituiialOpenPriceHandler(AddressOf InitialOpenPriceDialog))
            ElseIf oGridList IsNot Nothing AndAlso oGridList.Columns.Count > 0 Then
                Dim dblWidth As Double = Math.Round(dblColWidth * PictureBox1.Width / 100)
                Dim dblHeight As Double = oGridList.RowItemHeight
                pbOpenPriceDialog.Width = CInt(dblWidth * 2 + 2)
                pbOpenPriceDialog.Height = CInt(dblHeight * 2 + 2)
                pbOpenPriceDialog.Top = CInt(dblHeight * 9 + 6)
                pbOpenPriceDialog.Left = CInt(dblWidth * 4 + 5)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rows 11 and 12 (underlying, exchange, conversion ratio) show only for an ETF (dictETFFunds)
    ''' or a DR (oListOfSymbolDR / oListOfSymbolDRx).
    ''' </summary>
    Public Sub CheckDisplayRowUnderlyingExchange()
        Try
            Dim bDisplayRowUnderlyingExchange As Boolean = SymbolList <> "" AndAlso (dictETFFunds.ContainsKey(SymbolList) OrElse
                (oListOfSymbolDRx IsNot Nothing AndAlso oListOfSymbolDRx.Contains(SymbolList)) OrElse
                (oListOfSymbolDR IsNot Nothing AndAlso oListOfSymbolDR.Contains(SymbolList)))
            oGridList.RowVisible(11, bDisplayRowUnderlyingExchange)
            oGridList.RowVisible(12, bDisplayRowUnderlyingExchange)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

End Class
