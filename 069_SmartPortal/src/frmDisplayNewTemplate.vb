''' <summary>
''' Lists the standard templates that the portal site added since the last start
''' (mdiPortal.CheckNewTemplate); double-clicking one opens it.
''' </summary>
Public Class frmDisplayNewTemplate
    Inherits MasterForm

    Private lstTemplate As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}

    Public Sub New()
        pnlClient = New System.Windows.Forms.Panel
        Controls.Add(pnlClient)
        pnlClient.Controls.Add(lstTemplate)
        Text = "New Templates"
        Size = New Size(300, 240)
        ResizepnlClient()
        AddHandler lstTemplate.DoubleClick, AddressOf lstTemplate_DoubleClick
    End Sub

    Public Sub AddTemplate(ByVal strTemplate As String)
        lstTemplate.Items.Add(strTemplate)
    End Sub

    Private Sub lstTemplate_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        If lstTemplate.SelectedItem IsNot Nothing Then frmMainAppRef.LoadTemplateByClick(CStr(lstTemplate.SelectedItem))
    End Sub
End Class
