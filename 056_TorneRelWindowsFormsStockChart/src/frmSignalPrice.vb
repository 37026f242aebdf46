' For each indicator on the main chart's active chart whose Technical object supports and displays
' a signal price, lists its symbol, its next buy/sell flag and its last signal price.
Imports TorneRel.Libraries.TechnicalAnalysis

Public Class frmSignalPrice
    Inherits MasterForm

    Public Property MainChart As StockChart

    Private Sub frmSignalPrice_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        pnlClient = Panel1 ' to be used by parent class
        userResizable = False
    End Sub

    Public Sub RefreshList()

        ListView1.Items.Clear()

        ' MainChart must be assigned before this is called. Each indicator's ObjProperty is cast
        ' to Technical, so any other type there throws.
        For Each obj As Indicator In MainChart.ActiveChart.Indicators
            Dim technicalItem As Technical = CType(obj.ObjProperty, Technical)

            If technicalItem.SupportSignalPrice = True Then
                If technicalItem.DisplaySignalPrice = True Then

                    Dim lvItem As ListViewItem

                    lvItem = ListView1.Items.Add(technicalItem.Symbol)
                    lvItem.SubItems.Add(technicalItem.NextBuySellFlag)
                    lvItem.SubItems.Add(technicalItem.LastSignalPrice.ToString("#,##0.00"))
                End If
            Else

                Continue For
            End If
        Next
    End Sub

End Class
