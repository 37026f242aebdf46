' Sizes, places and hides the pbOpenPriceDialog picture box over the grid, using two timers.
' InitialTimerOpenPriceDialog creates both timers on first use, starts the 500 ms Windows Forms
' timer and stops the 900 ms System.Timers timer. When the Forms timer ticks, it lays out the box
' once from the column width and row height. When the System.Timers timer elapses, it hides the
' box, switching to the UI thread first. CheckDisplayRowUnderlyingExchange separately shows or
' hides grid rows 15 and 16 depending on the current symbol.
Imports System.Timers
Imports TorneRel.Libraries

Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl


    Private Sub tmHideOpenPriceDialog_Elapsed(ByVal sender As Object, ByVal e As ElapsedEventArgs)
        Try
            ' Stopping the timer here makes it fire once per start.
            DirectCast(sender, System.Timers.Timer).Stop()
            HideOpenPriceDialog()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Delegate Sub HideOpenPriceDialogHandler()
    Private Sub HideOpenPriceDialog()
        Try
            ' Elapsed normally runs on a thread-pool thread, so this call repeats itself on the
            ' control's UI thread before touching the picture box.
            If Me.InvokeRequired Then
                Dim d As New HideOpenPriceDialogHandler(AddressOf HideOpenPriceDialog)
                Me.Invoke(d)
            Else
                pbOpenPriceDialog.Visible = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub tmInitialOpenPriceDialog_Tick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The Forms timer ticks on the UI thread, and stopping it runs the layout once per
            ' start.
            DirectCast(sender, System.Windows.Forms.Timer).Stop()
            InitialOpenPriceDialog()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub InitialTimerOpenPriceDialog()
        Try
            ' Each timer is created and given its handler only once, so repeated calls restart the
            ' timers without adding duplicate handlers.
            If tmInitialOpenPriceDialog Is Nothing Then
                tmInitialOpenPriceDialog = New System.Windows.Forms.Timer
                tmInitialOpenPriceDialog.Interval = 500
                AddHandler tmInitialOpenPriceDialog.Tick, AddressOf tmInitialOpenPriceDialog_Tick
            End If
            tmInitialOpenPriceDialog.Start()

            If tmHideOpenPriceDialog Is Nothing Then
                tmHideOpenPriceDialog = New System.Timers.Timer
                tmHideOpenPriceDialog.Interval = 900
                AddHandler tmHideOpenPriceDialog.Elapsed, AddressOf tmHideOpenPriceDialog_Elapsed
            End If
            ' This cancels any hide that is still pending from an earlier start.
            tmHideOpenPriceDialog.Stop()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    Private Delegate Sub StartTimeInituiialOpenPriceHandler()

    Private Sub InitialOpenPriceDialog()
        Try
            If Me.InvokeRequired Then
                Dim d As New StartTimeInituiialOpenPriceHandler(AddressOf InitialOpenPriceDialog)
                Me.Invoke(d)
            Else
                If Not oGridList Is Nothing Then
                    If oGridList.Columns.Count > 0 Then
                        Dim inWidth, InHeight As Double
                        ' dblColWidth is used as a percentage of PictureBox1's width. For example,
                        ' 20 and 500 px give a width of 100.
                        inWidth = Math.Round(dblColWidth * PictureBox1.Width / 100)
                        InHeight = oGridList.RowItemHeight

                        ' The box spans two columns and two rows plus 2 px. A row height of 20
                        ' gives a height of 42, and the width of 100 gives 202.
                        pbOpenPriceDialog.Width = CInt(inWidth * 2 + 2)
                        pbOpenPriceDialog.Height = CInt(InHeight * 2 + 2)

                        ' The box sits twelve rows down plus 6 px (246 for 20 px rows) and one
                        ' column across plus 5 px.
                        pbOpenPriceDialog.Top = CInt(InHeight * 12 + 6)
                        pbOpenPriceDialog.Left = CInt(inWidth * 1 + 5)
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
    Public Sub CheckDisplayRowUnderlyingExchange()
        Dim bDisplayRowUnderlyingExchange As Boolean = False

        Try
            If SymbolList <> "" Then
                ' An empty symbol skips the lookups, so both rows stay hidden.
                If dictETFFunds.ContainsKey(SymbolList) OrElse oListOfSymbolDRx.Contains(SymbolList) OrElse oListOfSymbolDR.Contains(SymbolList) Then
                    bDisplayRowUnderlyingExchange = True
                End If
            End If

            ' The cached flag and both grid rows are always set together from the same value.
            Me.bDisplayRowUnderlyingExchange = bDisplayRowUnderlyingExchange
            oGridList.RowVisible(15, bDisplayRowUnderlyingExchange)
            oGridList.RowVisible(16, bDisplayRowUnderlyingExchange)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

End Class
