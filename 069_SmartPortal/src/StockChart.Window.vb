' The Graph window's hand-over of activation when it is sent to the back.

Partial Public Class StockChart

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
