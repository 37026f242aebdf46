' Draws a clsGridList into a bitmap's Graphics and checks where cells land. DrawColumns draws the
' header and DrawRows the rows, and each test draws before it checks a click or a cell position.
' OnMouseDown turns a point into RowSel and ColSel. GetCellTop gives a cell's drawn top, or -1 for
' a cell that is not drawn. Paging, page clamping and merged cells are checked against that
' layout.
Imports Xunit

Public Class Part017Tests

    ''' <summary>
    ''' Two 50 px columns and five rows, text "r1" to "r5" in column 1, drawn on a bitmap.
    ''' </summary>
    Private Function NewGrid(g As Graphics) As clsGridList.clsGridList
        ' The grid is given the Graphics it will draw on; DrawColumns and DrawRows are passed the
        ' same one.
        Dim oGrid As New clsGridList.clsGridList(g)
        oGrid.AddColumn("Symbol", 50)
        oGrid.AddColumn("Last", 50)
        For i As Integer = 1 To 5
            ' The AddItem text goes into column 1, and the rows are numbered 1 to 5.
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
            ' With two rows per page, page 2 holds rows 3 and 4.
            oGrid.RowPerPage = 2
            oGrid.CurrentPage = 2
            oGrid.DrawColumns(g)
            oGrid.DrawRows(g)
            Dim h As Long = oGrid.RowHeight
            ' The first row under the header on page 2 is row 3, and row 1 is not drawn, so its
            ' top is -1.
            oGrid.OnMouseDown(25, h + h \ 2)
            Assert.Equal(3L, oGrid.RowSel)
            Assert.Equal(-1.0F, oGrid.GetCellTop(1, 1))
            ' Header plus the two rows of page 2.
            Assert.Equal(h * 3, oGrid.Height)

            ' Five rows at two per page make three pages, so page 9 is expected to clamp to 3.
            oGrid.CurrentPage = 9
            Assert.Equal(3L, oGrid.CurrentPage)
        End Using
    End Sub

    <Fact>
    Public Sub ARowMergeOnAColumnMergedCellHidesOnlyTheCellsOfItsBlock()
        Using oBitmap As New Bitmap(200, 300), g As Graphics = Graphics.FromImage(oBitmap)
            Dim oGrid As New clsGridList.clsGridList(g)
            For Each strCol As String In {"Symbol", "Last", "Chg"}
                oGrid.AddColumn(strCol, 50)
            Next
            For i As Integer = 1 To 5
                oGrid.AddItem("r" & i)
            Next
            ' Cell (3, 2) spans one column and one row: it covers (3, 3), (4, 2) and (4, 3).
            oGrid.MergeColumnMatrix(3, 2) = 1
            oGrid.MergeRowMatrix(3, 2) = 1
            oGrid.DrawColumns(g)
            oGrid.DrawRows(g)
            ' Row 1 starts right under the header, one row height down.
            Assert.Equal(oGrid.RowHeight, CLng(oGrid.GetCellTop(1, 1)))
            ' Cell (2, 2) lies outside the merged block, so it is still drawn.
            Assert.NotEqual(-1.0F, oGrid.GetCellTop(2, 2))
            Assert.Equal(-1.0F, oGrid.GetCellTop(4, 3))
        End Using
    End Sub

End Class
