' The Graph window's show-time setup and its hand-over of activation.

Partial Public Class StockChart

    ''' <summary>
    ''' The main toolbar and the graph tools follow this chart's view, crosshair, point line,
    ''' auto-snap and draw mode once it is shown (and again when mdiPortal loads a chart template
    ''' into it).
    ''' </summary>
    Public Sub StockChart_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ChangeTEXTDisplayDefaultView()
        ChangeEventAutoSnap()
    End Sub

    ''' <summary>The window now in front of the others in the main window becomes the active one.</summary>
    Private Sub ActiveNextForm()
        For Each oControl As Control In mdiPortal.PanelMdi.Controls
            Dim oForm As frmMainModule = TryCast(oControl, frmMainModule)
            If oForm IsNot Nothing AndAlso oForm IsNot Me AndAlso oForm.Visible Then
                oForm.Active()
                Exit For
            End If
        Next
    End Sub

End Class
