' The graph toolbars' buttons whose handlers the main window lacked: Move Left/Right, Show Data,
' Remove Indicator, Compare Symbol, Utility Function and the template folder (Add Template).

Partial Public Class mdiPortal

    ''' <summary>Move Left / Move Right: the active chart scrolls as its navigator's arrows scroll it.</summary>
    Private Sub MoveChart_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MoveLeftChart.Click, MoveRightChart.Click
        Try
            Dim oChart As TorneRel.Windows.Forms.StockChart.StockChart = CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1
            If sender Is MoveLeftChart Then oChart.ActiveNavigator_OnScrollLeft() Else oChart.ActiveNavigator_OnScrollRight()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Show Data, Remove Indicator, Compare Symbol and Utility Function act on the active chart.</summary>
    Private Sub GraphRightButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTShowData.Click, btRemoveIndicator.Click, tsCmp.Click, btFN.Click, btFN2.Click
        Try
            Dim oForm As frmMainModule = TemplateList.ActiveTemplate.CurrentForm.Form
            If sender Is BTShowData Then
                oForm.ShowData()
            ElseIf sender Is btRemoveIndicator Then
                oForm.ShowChartRemoveIndicator(MousePosition.X, MousePosition.Y)
            ElseIf sender Is tsCmp Then
                oForm.ShowCompareDialog()
            Else
                oForm.GraphBar()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>The template folder: the active chart's Import Template (a file chosen, then added as a chart template).</summary>
    Private Sub btFolderTemplateGraph_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btFolderTemplateGraph.Click
        Try
            CType(TemplateList.ActiveTemplate.CurrentForm.Form, StockChart).wcStockChart1_RequestImportTemplate()
        Catch ex As Exception
        End Try
    End Sub

End Class
