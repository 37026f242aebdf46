' Checks that the stock grid's painting and its hit testing agree after sorting, pinning, removing
' and merging rows. NewGrid binds a three-row, two-column grid to a PictureBox. PaintGrid renders
' the box into a bitmap through DrawToBitmap. SymbolAtScreenRow calls the grid's OnMouseDown at
' the middle of a screen row and reads back the Symbol of the selected row. Every test paints
' before it hit-tests, and it repaints after a header click moves the rows.
Imports TorneRel.Libraries.StockGridView
Imports Xunit

Public Class Part015Tests

    ''' <summary>
    ''' Exposes the protected mouse handlers so a test can make the PictureBox see a left click at a
    ''' point without showing a window; the header-sort test relies on the grid reacting to these
    ''' box events.
    ''' </summary>
    Private Class ClickablePictureBox
        Inherits PictureBox
        Public Sub ClickAt(x As Integer, y As Integer)
            ' A full click is a down followed by an up at the same point, with one click and no
            ' wheel delta.
            OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
            OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
        End Sub
    End Class

    ''' <summary>
    ''' Two 100 px columns, Symbol and Last, with rows AAA 5, BBB 30 and CCC 12, as the hosts build
    ''' it: AddColumn, InitialEditColumn, AddItem, TextMatrix.
    ''' </summary>
    Private Function NewGrid(oBox As PictureBox) As StockGridList
        Dim oGrid As New StockGridList With {.PictureBox = oBox}
        ' At 300 x 300 px the box holds the header and all three rows, and the two 100 px columns
        ' end at x = 200.
        oBox.Size = New Size(300, 300)
        oGrid.AddColumn("Symbol", 100)
        ' Symbol sorts as text and Last, two lines down, sorts as numbers, so a header sort on
        ' Last orders 5, 12, 30 by value rather than as the strings "12", "30", "5".
        oGrid.InitialEditColumn("Symbol", "100", StockGridList.TypeColumnSort.IsString)
        oGrid.AddColumn("Last", 100)
        oGrid.InitialEditColumn("Last", "100", StockGridList.TypeColumnSort.IsNumber)
        Dim arrRows() As String = {"AAA", "5", "BBB", "30", "CCC", "12"}
        For i As Integer = 0 To 2
            oGrid.AddItem("")
            ' arrRows holds symbol-price pairs, so i * 2 is the symbol and i * 2 + 1 its price;
            ' data rows start at 1 and columns at 1.
            oGrid.TextMatrix(i + 1, 1) = arrRows(i * 2)
            oGrid.TextMatrix(i + 1, 2) = arrRows(i * 2 + 1)
        Next
        Return oGrid
    End Function

    Private Function PaintGrid(oBox As PictureBox) As Bitmap
        Dim oBitmap As New Bitmap(oBox.Width, oBox.Height)
        ' The caller owns the returned bitmap and must dispose it.
        oBox.DrawToBitmap(oBitmap, New Rectangle(0, 0, oBox.Width, oBox.Height))
        Return oBitmap
    End Function

    ''' <summary>
    ''' Row k on screen (0 = first row under the header) is hit at its middle.
    ''' </summary>
    Private Function SymbolAtScreenRow(oGrid As StockGridList, k As Integer) As String
        Dim h As Integer = oGrid.RowItemHeight
        ' The header takes the first row height, so screen row k starts at h * (k + 1); with h =
        ' 20 and k = 1 the click lands at y = 50, and x = 50 falls in the Symbol column (0 to
        ' 100). The assert requires OnMouseDown to report a hit.
        Assert.True(oGrid.OnMouseDown(50, h * (k + 1) + h \ 2))
        Assert.Equal(1, oGrid.ColSel)
        Return oGrid.TextMatrix(oGrid.RowSel, 1)
    End Function

    <Fact>
    Public Sub HeaderClickSortsAndPaintPlacesRowsInThatOrder()
        Using oBox As New ClickablePictureBox
            Dim oGrid As StockGridList = NewGrid(oBox)
            PaintGrid(oBox).Dispose()
            Assert.Equal("AAA", SymbolAtScreenRow(oGrid, 0))

            ' x = 150 lies in the Last column (100 to 200) and y = 5 lies inside the header, so
            ' this is a header click on Last.
            oBox.ClickAt(150, 5)
            Using oBitmap As Bitmap = PaintGrid(oBox)
                ' After the sort, the header cell of Last at (110, half a row down) must be
                ' painted in SortColor.
                Assert.Equal(oGrid.SortColor.ToArgb(), oBitmap.GetPixel(110, oGrid.RowItemHeight \ 2).ToArgb())
            End Using
            ' The first click orders by Last descending: BBB 30, CCC 12, AAA 5.
            Assert.Equal("BBB", SymbolAtScreenRow(oGrid, 0))
            Assert.Equal("CCC", SymbolAtScreenRow(oGrid, 1))
            Assert.Equal("AAA", SymbolAtScreenRow(oGrid, 2))

            ' A second click on the same header reverses the order to ascending, so AAA 5 comes
            ' first and BBB 30 last.
            oBox.ClickAt(150, 5)
            PaintGrid(oBox).Dispose()
            Assert.Equal("AAA", SymbolAtScreenRow(oGrid, 0))
            Assert.Equal("BBB", SymbolAtScreenRow(oGrid, 2))
        End Using
    End Sub

    <Fact>
    Public Sub PinnedRowsStayWhileTheRestScroll()
        Using oBox As New PictureBox
            Dim oGrid As StockGridList = NewGrid(oBox)
            ' Row 1 (AAA) is expected to stay on top, while the scrolled rows start at row 2. The
            ' expected rows on screen are AAA and then CCC.
            oGrid.SortStartRow = 1
            oGrid.StartRow = 2
            PaintGrid(oBox).Dispose()
            Assert.Equal("AAA", SymbolAtScreenRow(oGrid, 0))
            Assert.Equal("CCC", SymbolAtScreenRow(oGrid, 1))
            ' Row 2 (BBB) is expected to be scrolled out of view, which shows as an empty RectTemp
            ' after the paint.
            Assert.Equal(Rectangle.Empty, oGrid.GetItemMatrix(2, 1).RectTemp)
        End Using
    End Sub

    <Fact>
    Public Sub RemovingARowKeepsTheOtherRowsPaintedAndHit()
        Using oBox As New PictureBox
            Dim oGrid As StockGridList = NewGrid(oBox)
            ' Removing row 1 drops AAA, so BBB and CCC are expected to move up to screen rows 0
            ' and 1.
            oGrid.RemoveItem(1)
            PaintGrid(oBox).Dispose()
            Assert.Equal("BBB", SymbolAtScreenRow(oGrid, 0))
            Assert.Equal("CCC", SymbolAtScreenRow(oGrid, 1))
        End Using
    End Sub

    <Fact>
    Public Sub MergedCustomCellIsDrawnByTheHostAndHitAsOneCell()
        Using oBox As New PictureBox
            Dim oGrid As StockGridList = NewGrid(oBox)
            ' A MergeColumnMatrix value of 2 on row 2, column 1 makes that cell span both 100 px
            ' columns, as the reported width of 200 shows.
            oGrid.MergeColumnMatrix(2, 1) = 2
            oGrid.CustomDrawMatrix(2, 1) = True
            Dim arrDrawn As New List(Of String)
            ' The handler logs every CustomDraw call as row, column and rectangle width. G is
            ' ByRef to match the event's signature.
            AddHandler oGrid.CustomDraw, Sub(Row As Integer, Col As Integer, Rect As Rectangle, ByRef G As Graphics) arrDrawn.Add(Row & "," & Col & "," & Rect.Width)
            PaintGrid(oBox).Dispose()
            ' There must be exactly one call. It reports the cell zero-based (row 1, column 0 for
            ' row 2, column 1) and gives the merged width of 200.
            Assert.Equal({"1,0,200"}, arrDrawn)

            Dim h As Integer = oGrid.RowItemHeight
            ' x = 150 lies under the Last column but inside the merged span of screen row 1 (row
            ' 2), so the selection must land on the merged cell's own column 1.
            Assert.True(oGrid.OnMouseDown(150, h * 2 + h \ 2))
            Assert.Equal(2, oGrid.RowSel)
            Assert.Equal(1, oGrid.ColSel)
        End Using
    End Sub

End Class
