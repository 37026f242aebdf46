Imports Xunit

Public Class Part017Tests

    ''' <summary>
    ''' Two 50 px columns and five rows, text "r1" to "r5" in column 1, drawn on a bitmap.
    ''' </summary>
    Private Function NewGrid(g As Graphics) As clsGridList.clsGridList
        Dim oGrid As New clsGridList.clsGridList(g)
        oGrid.AddColumn("Symbol", 50)
        oGrid.AddColumn("Last", 50)
        For i As Integer = 1 To 5
            oGrid.AddItem("r" & i)
        Next
        Return oGrid
    End Function

    <Fact>
    Public Sub ClickOnADrawnCellGivesItsRowAndColumn()
        Using oBitmap As New Bitmap(200, 300), g As Graphics = Graphics.FromImage(oBitmap)
            Dim oGrid As clsGridList.clsGridList = NewGrid(g)
            oGrid.DrawColumns(g)
            oGrid.DrawRows(g)
            Dim h As Long = oGrid.RowHeight
            ' The header takes the first row height, so row 3 starts at 3 * h.
            oGrid.OnMouseDown(75, h * 3 + h \ 2)
            Assert.Equal(3L, oGrid.RowSel)
            Assert.Equal(2L, oGrid.ColSel)
        End Using
    End Sub

    <Fact>
    Public Sub PagingMovesTheRowsOfThePageUnderTheHeader()
        Using oBitmap As New Bitmap(200, 300), g As Graphics = Graphics.FromImage(oBitmap)
            Dim oGrid As clsGridList.clsGridList = NewGrid(g)
            oGrid.RowPerPage = 2
            oGrid.CurrentPage = 2
            oGrid.DrawColumns(g)
            oGrid.DrawRows(g)
            Dim h As Long = oGrid.RowHeight
            oGrid.OnMouseDown(25, h + h \ 2)
            Assert.Equal(3L, oGrid.RowSel)
            Assert.Equal(-1.0F, oGrid.GetCellTop(1, 1))
            ' Header plus the two rows of page 2.
            Assert.Equal(h * 3, oGrid.Height)

            oGrid.CurrentPage = 9
            Assert.Equal(3L, oGrid.CurrentPage)
        End Using
    End Sub

End Class
