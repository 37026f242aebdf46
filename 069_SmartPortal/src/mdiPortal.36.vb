' Handlers of the main window's toolbars that its parts call by name and that no part declared.

Partial Public Class mdiPortal

    ''' <summary>A chart template chosen in the graph toolbar's list loads on the active graph.</summary>
    Public Sub ComboBoxChart_SelectedValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxChart.SelectedValueChanged
        LoadChartCombobox()
    End Sub

    ''' <summary>The buy trade line: drawn on the active chart once the terms are accepted.</summary>
    Private Sub BuyHorLineMenuItem2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BuyHorLineMenuItem2.Click
        Try
            If Not CheckUserAcceptTradeLineOrdersTermsAndConditions() OrElse TemplateList.ActiveTemplate Is Nothing Then Exit Sub
            ToolStripSplitButton2.Image = BuyHorLineMenuItem2.Image
            ToolStripSplitButton2.ToolTipText = BuyHorLineMenuItem2.Text
            ToolStripSplitButton2.Tag = BuyHorLineMenuItem2.Tag
            TemplateList.ActiveTemplate.CreateTradeLineStudy(sender, TorneRel.Windows.Forms.StockChart.LineStudy.TradeLine)
            SetControlPosition(bClickButtonTradeLineOrderAction)
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>The trade-line drawing hint shows under the trade-line button while a line is being drawn from it.</summary>
    Private Sub SetControlPosition(ByVal bShow As Boolean)
        If bShow AndAlso ToolStripSplitButton2.Owner IsNot Nothing Then
            Dim oPoint As Point = PointToClient(ToolStripSplitButton2.Owner.PointToScreen(New Point(ToolStripSplitButton2.Bounds.Left, ToolStripSplitButton2.Bounds.Bottom)))
            pnlDrawInformationTradeLineOrder.Location = oPoint
            pnlDrawInformationTradeLineOrder.BringToFront()
        End If
        SetControlVisible(pnlDrawInformationTradeLineOrder, bShow)
    End Sub

    ''' <summary>The pin keeps the quick-bar panel open.</summary>
    Private Sub PinQuickBar_Click(ByVal sender As Object, ByVal e As EventArgs)
        doPinQuickbar = Not doPinQuickbar
        If TypeOf sender Is ToolStripButton Then CType(sender, ToolStripButton).Checked = doPinQuickbar
    End Sub

End Class
