''' <summary>
''' The floating graph tool window (mdiPortal.frmToolsGraph): the chart list, the date range and
''' the tool buttons that mirror the graph toolbar of the main window.
''' </summary>
Public Class frmTools
    Inherits Form

    Public ComboBoxChart As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Public dtStartDate As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 100}
    Public dtEndDate As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Width = 100}
    Public MagentBT As New ToolStripButton("Magnet") With {.CheckOnClick = True}
    Public CrossHairBT As New ToolStripButton("Crosshair") With {.CheckOnClick = True}
    Public defaultView As New ToolStripButton("View")
    Private tsTools As New ToolStrip

    Public Sub New()
        Text = "Graph Tools"
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        Size = New Size(420, 90)
        tsTools.Items.AddRange(New ToolStripItem() {MagentBT, CrossHairBT, defaultView, New ToolStripControlHost(ComboBoxChart), New ToolStripControlHost(dtStartDate), New ToolStripControlHost(dtEndDate)})
        Controls.Add(tsTools)
    End Sub

    ''' <summary>Unchecks the tool buttons but the one given (a drawing tool was chosen on the main toolbar).</summary>
    Public Sub ResetToolButton(ByVal ExceptButton As ToolStripButton)
        For Each oItem As ToolStripItem In tsTools.Items
            If TypeOf oItem Is ToolStripButton AndAlso oItem IsNot ExceptButton AndAlso oItem IsNot MagentBT AndAlso oItem IsNot CrossHairBT Then CType(oItem, ToolStripButton).Checked = False
        Next
    End Sub
End Class
