' The graph toolbar's Add button: a chart template saved on the template server.

Partial Public Class mdiPortal

    ''' <summary>
    ''' Saves a chart template under the name in ComboBoxChart: the file chosen in an OpenFileDialog
    ''' passed as sender (a chart's Import Template), else the active graph window (Add, a chart's
    ''' Save Profile). The list of chart templates is then read again from the server.
    ''' </summary>
    Public Sub ButtonAddXMLGraph_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonAddXMLGraph.Click
        Try
            Dim strName As String = ComboBoxChart.Text.Trim
            If strName = "" Then Exit Sub
            Dim oChart As ModuleController
            If TypeOf sender Is OpenFileDialog Then
                oChart = DirectCast(TorneRel.Libraries.Serialization.SerializeProvider.Load(DirectCast(sender, OpenFileDialog).FileName, GetType(ModuleController)), ModuleController)
                oChart.Filename = ""
            Else
                If TemplateList.ActiveTemplate Is Nothing OrElse TemplateList.ActiveTemplate.CurrentForm Is Nothing OrElse TemplateList.ActiveTemplate.CurrentForm.FeatureTypeId <> FeatureType.Graph Then Exit Sub
                oChart = TemplateList.ActiveTemplate.CurrentForm
                oChart.Form.UpdateController()
            End If
            SaveChartToServerNewLists(New List(Of SaveChartDataItem) From {New SaveChartDataItem With {.name = strName, .data = oChart}}, False)
        Catch ex As Exception
            AddErrorToLog(GetCurrentMethod.DeclaringType.ToString & ", " & GetCurrentMethod.ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

End Class
