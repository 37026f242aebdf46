''' <summary>
''' The Graph window's RTD item: names the chart for the Excel RTD link (clsIpdamons). An Excel
''' request "%name" then gets the chart's last record, and each update of it is pushed.
''' </summary>
Public Class frmGraphRTD
    Inherits Form

    Private ReadOnly oChart As StockChart
    Private txtGraphName As New TextBox With {.Dock = DockStyle.Top}

    Public Sub New(ByVal chart As StockChart)
        oChart = chart
        Text = "RTD Graph Name"
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        Size = New Size(280, 110)
        txtGraphName.Text = chart.Controller.GraphName
        Dim btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        AddHandler btnOK.Click, AddressOf btnOK_Click
        Controls.Add(txtGraphName)
        Controls.Add(New Label With {.Text = "Name (Excel: %name)", .Dock = DockStyle.Top})
        Controls.Add(btnOK)
        AcceptButton = btnOK
    End Sub

    ''' <summary>The name is kept in the window's controller and shown in its caption.</summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        oChart.Controller.GraphName = txtGraphName.Text.Trim
        oChart.SetTextForm(Chr(32) & oChart.Controller.Caption & oChart.Controller.FullName)
    End Sub
End Class
