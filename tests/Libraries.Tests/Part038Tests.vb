' Checks that a Grid's GridMatrix drives the DataGridView the Grid hosts. Columns, rows and cell
' values set on the matrix appear in the view, and a text colour set through the Grid is read back
' from the matrix. Writes outside the table, and anything read after Clear, come back as empty
' strings.
Imports TorneRel.Windows.Forms.CustomGrid
Imports Xunit

Public Class Part038Tests

    ''' <summary>
    ''' Creating the control builds its child controls, so the inner view named DataGridView1 can be
    ''' looked up before the matrix is filled.
    ''' </summary>
    Private Shared Function ShownGrid(oGrid As Grid) As DataGridView
        oGrid.CreateControl()
        Return CType(oGrid.Controls("DataGridView1"), DataGridView)
    End Function

    <Fact>
    Public Sub GridShowsTheRowsColumnsAndValuesOfItsTable()
        Using oGrid As New Grid
            Dim oView As DataGridView = ShownGrid(oGrid)
            With oGrid.GridMatrix
                .Clear()
                .AddColumn("Win Trades")
                .AddColumn("Loss Trades")
                .AddRow()
                .SetValue(0, 1, "3")
            End With
            Assert.Equal(2, oView.Columns.Count)
            Assert.Equal("Loss Trades", oView.Columns(1).HeaderText)
            Assert.Equal(1, oView.Rows.Count)
            Assert.Equal("3", oView.Rows(0).Cells(1).Value)
        End Using
    End Sub

    <Fact>
    Public Sub TextColourAndCellsOutsideTheTable()
        Using oGrid As New Grid
            ShownGrid(oGrid)
            oGrid.GridMatrix.AddColumn("Price")
            oGrid.GridMatrix.AddRow()
            oGrid.GridSetTextColor(0, 0, Color.Red)
            Assert.Equal(Color.Red, oGrid.GridMatrix.Item(0, 0))
            oGrid.GridMatrix.SetValue(5, 5, "x")
            Assert.Equal("", oGrid.GridMatrix.GetValue(5, 5))
            oGrid.GridMatrix.Clear()
            Assert.Equal("", oGrid.GridMatrix.GetValue(0, 0))
        End Using
    End Sub

End Class
