''' <summary>
''' Lets the user pick one of the active chart's indicators from a list and edit its properties in a
''' property grid. MainChart must be set before any handler runs. The list index and the chart's
''' SelectedIndicatorIndex are kept equal, so both point at the same indicator.
''' </summary>
Public Class frmIndicatorPropertieDialog
    Public Property MainChart As StockChart

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' OK applies the grid's edits by refreshing the active indicator and then the volume
        ' series.
        MainChart.RefreshActiveIndicator()
        MainChart.AdjustVolumeSeries()

        ' Updates the selected row, which matches SelectedIndicatorIndex as ListBox1_Click keeps
        ' it in step; does nothing when no row or indicator is selected.
        If Me.ListBox1.SelectedIndex >= 0 AndAlso MainChart.ActiveChart.SelectedIndicatorIndex >= 0 Then
            Me.ListBox1.Items.Item(Me.ListBox1.SelectedIndex) = MainChart.ActiveChart.Indicators(MainChart.ActiveChart.SelectedIndicatorIndex).ObjProperty.namestring
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Hide rather than Close keeps the form instance, so it can be shown again.
        Me.Hide()
    End Sub

    Public Sub RefreshIndicatorList()

        Dim i As Integer

        ' The list is rebuilt from the indicators' Name values, while OK writes namestring into a
        ' row. Setting SelectedIndex below also raises SelectedIndexChanged, which ListBox1_Click
        ' handles.
        Me.ListBox1.Items.Clear()
        For i = 0 To MainChart.ActiveChart.Indicators.Count - 1
            Me.ListBox1.Items.Add(MainChart.ActiveChart.Indicators(i).Name)
        Next

        If MainChart.ActiveChart.SelectedIndicatorIndex >= 0 Then
            Me.ListBox1.SelectedIndex = MainChart.ActiveChart.SelectedIndicatorIndex
            Me.PropertyGrid1.SelectedObject = MainChart.ActiveChart.Indicators(MainChart.ActiveChart.SelectedIndicatorIndex).ObjProperty
        End If


    End Sub

    Private Sub frmIndicatorPropertieDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ListBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.Click, ListBox1.SelectedIndexChanged

        If Me.ListBox1.SelectedIndex <> -1 Then

            MainChart.ActiveChart.SelectedIndicatorIndex = Me.ListBox1.SelectedIndex
            Me.PropertyGrid1.SelectedObject = MainChart.ActiveChart.Indicators(MainChart.ActiveChart.SelectedIndicatorIndex).ObjProperty

        End If

    End Sub

End Class
