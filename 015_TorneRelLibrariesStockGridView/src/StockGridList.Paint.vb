Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class StockGridList

    ''' <summary>
    ''' Paints the grid on the PictureBox and keeps each drawn rectangle in RectTemp, which
    ''' hit-testing, GetCellLeft/GetCellTop and DrawCell read. The header row comes first at TopPos,
    ''' then the rows in ItemsSort order: the SortStartRow pinned rows, then the rest from StartRow.
    ''' Columns follow ListColumnName from LeftPos. Rows and columns that are hidden or not drawn get
    ''' an empty RectTemp; cells covered by a merge keep their own place but are not drawn.
    ''' </summary>
    Private Sub _PictureBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _PictureBox.Paint
        If bDoPaintProcess Then Exit Sub
        bDoPaintProcess = True
        Try
            Dim G As Graphics = e.Graphics
            Dim Column As clsColumn
            Dim intRow As Integer
            Dim intLeft As Integer
            Dim intBottom As Integer = PictureBox.Height

            G.Clear(BackColor)
            If FontString IsNot Nothing Then FontString.Dispose()
            FontString = New Font(FontName, FontSize)
            FontHeight = G.MeasureString("H", FontString)
            ' Two pixels above and below the text.
            FontHeightPlusPadding = CInt(FontHeight.Height) + 4
            RowItemHeight = FontHeightPlusPadding
            Pen = New Pen(BorderColor)

            TempLeftPos = _LeftPost
            TempTopPos = TopPos
            ColumnResize.Clear()

            ' Header row
            For Each Column In ListColumnName
                If Not Column.Visible Then
                    Column.RectTemp = Rectangle.Empty
                    Continue For
                End If
                ColumnResize.Add(Column)
                If Not ColumnHeaderVisible Then
                    Column.RectTemp = Rectangle.Empty
                ElseIf Column.doMeargeCol Then
                    Column.RectTemp = New Rectangle(TempLeftPos, TempTopPos, Column.Width, FontHeightPlusPadding)
                Else
                    Rect = New Rectangle(TempLeftPos, TempTopPos, Column.Width + GetWidthColumnMeargeCol(Column), FontHeightPlusPadding * Column.RowSpan)
                    Column.RectTemp = Rect
                    LastRectTangle = Rect
                    DrawPolygon = False
                    If CurrentColumnSort Is Column Then
                        brBG = New SolidBrush(SortColor)
                        DrawPolygon = True
                    Else
                        brBG = New SolidBrush(If(Column.BackColorMatrix.IsEmpty, BackColor, Column.BackColorMatrix))
                        DrawPolygon = CurrentColumnSort Is Nothing AndAlso Column.DrawPolygon
                    End If
                    G.FillRectangle(brBG, Rect)
                    If Column.CustomDraw Then
                        RaiseEvent CustomDraw(-1, Columns.IndexOf(Column), Rect, G)
                    Else
                        DrawText(G, Column.Name, Column.FontStyle, Column.ForeColorMatrix, Column.FontAlign, Rect)
                    End If
                    If ColumnBorder Then
                        G.DrawRectangle(New Pen(ColumnBorderColor), Rect.X, Rect.Y, Rect.Width - 1, Rect.Height - 1)
                        ControlPaint.DrawBorder3D(G, Rect, ColumnBorder3D)
                    End If
                    If DrawPolygon Then
                        DrawPolygonProcess(If(CurrentColumnSort Is Column, TypeSorting, Column.TypeDrawPolygon), G, Column, Rect.Right, (Rect.Height - 15) \ 2)
                    End If
                End If
                TempLeftPos += Column.Width
            Next
            LeftPosition = TempLeftPos
            If ColumnHeaderVisible AndAlso ColumnResize.Count > 0 Then TempTopPos += FontHeightPlusPadding

            ' Rows, in display order
            If AutoScrollBar AndAlso HScorllBar IsNot Nothing AndAlso HScorllBar.Visible Then intBottom -= HScorllBar.Height
            For j As Integer = 0 To ItemsSort.Count - 1
                intRow = ItemsSort(j)
                Dim bDraw As Boolean = (j < SortStartRow OrElse j >= StartRow) AndAlso TempTopPos < intBottom
                If bDraw Then
                    For Each Column In ColumnResize
                        If Not Column.Items(intRow).Visible Then bDraw = False
                    Next
                End If
                If Not bDraw Then
                    For Each Column In ListColumnName
                        Column.Items(intRow).RectTemp = Rectangle.Empty
                    Next
                    Continue For
                End If

                intLeft = _LeftPost
                For Each Column In ListColumnName
                    refItem = Column.Items(intRow)
                    If Not Column.Visible Then
                        refItem.RectTemp = Rectangle.Empty
                        Continue For
                    End If
                    If refItem.doMeargeCol OrElse refItem.doMeargeRow Then
                        refItem.RectTemp = New Rectangle(intLeft, TempTopPos, Column.Width, FontHeightPlusPadding)
                    Else
                        Rect = New Rectangle(intLeft, TempTopPos, Column.Width + GetWidthItemMeargeCol(Column, refItem), FontHeightPlusPadding * refItem.RowSpan)
                        refItem.RectTemp = Rect
                        LastRectTangle = Rect
                        If Not doCustomRowsPaint OrElse (j >= StartCustomRowsPaint AndAlso j <= EndCustomRowsPaint) Then
                            DrawItem(G, Column, refItem, intRow, j)
                        End If
                    End If
                    intLeft += Column.Width
                Next
                TempTopPos += FontHeightPlusPadding
            Next
            Height = TempTopPos - TopPos

            If AutoScrollBar AndAlso VScorllBar IsNot Nothing Then
                VScrollBarProcess(G, FontHeightPlusPadding)
                HScrollbarProcess()
            End If
        Catch ex As Exception
            RaiseEvent SendLog("StockGridList Paint: " & ex.Message)
        Finally
            bDoPaintProcess = False
        End Try
    End Sub

    ''' <summary>
    ''' One cell: the selection colour on the selected row, else its own back colour or the grid's;
    ''' then the host's CustomDraw or the formatted text, the border and any flash arrow keyed by the
    ''' cell's text (Up points up, Down down, Before at the left edge, Behind at the right).
    ''' </summary>
    Private Sub DrawItem(ByVal G As Graphics, ByVal Column As clsColumn, ByVal Item As clsItem, ByVal intRow As Integer, ByVal intDisplayRow As Integer)
        If CanSelectionRow AndAlso intDisplayRow = SelectionIndex Then
            brBG = New SolidBrush(SelectionColor)
        Else
            brBG = New SolidBrush(If(Item.BackColorMatrix.IsEmpty, BackColor, Item.BackColorMatrix))
        End If
        G.FillRectangle(brBG, Rect)

        If Item.CustomDraw Then
            RaiseEvent CustomDraw(intRow, Columns.IndexOf(Column), Rect, G)
        ElseIf Item.Text = "&arrowup;" OrElse Item.Text = "&arrowdown;" Then
            ' The markers "&arrowup;" and "&arrowdown;" (031 Trade Log) show that arrow, no text.
            DrawPolygonRow(If(Item.Text = "&arrowup;", TypeSort.ASC, TypeSort.DESC), G, Item, Rect.X + Rect.Width \ 2 + 10, (Rect.Height - 15) \ 2, If(Item.ForeColorMatrix.IsEmpty, FontColor, Item.ForeColorMatrix))
        Else
            DrawText(G, Item.SetFormat(Column.TypeColumn), Item.FontStyle, Item.ForeColorMatrix, Item.FontAlign, Rect)
        End If
        If Border Then G.DrawRectangle(Pen, Rect.X, Rect.Y, Rect.Width - 1, Rect.Height - 1)

        If Item.Text <> "" AndAlso dictFlashArrow.ContainsKey(Item.Text) Then
            Dim oArrow As ArrowItem = dictFlashArrow(Item.Text)
            DrawPolygonRow(If(oArrow.oFlashArrow = FlashArrow.Up, TypeSort.ASC, TypeSort.DESC), G, Item, _
                If(oArrow.oArrowPosition = ArrowPosition.Before, Rect.X + 17, Rect.Right), (Rect.Height - 15) \ 2, _
                If(Item.ForeColorMatrix.IsEmpty, FontColor, Item.ForeColorMatrix))
        End If
    End Sub

    ''' <summary>
    ''' Text clipped to the cell, centred in height, PaddingColumn / 2 in from the aligned edge. An
    ''' empty colour takes the grid's FontColor.
    ''' </summary>
    Private Sub DrawText(ByVal G As Graphics, ByVal strText As String, ByVal Style As FontStyle, ByVal oColor As Color, ByVal Align As TextAlign, ByVal CellRect As Rectangle)
        Select Case Align
            Case TextAlign.Center
                Format.Alignment = StringAlignment.Center
            Case TextAlign.Right
                Format.Alignment = StringAlignment.Far
            Case Else
                Format.Alignment = StringAlignment.Near
        End Select
        Format.LineAlignment = StringAlignment.Center
        Format.FormatFlags = StringFormatFlags.NoWrap
        brFont = New SolidBrush(If(oColor.IsEmpty, FontColor, oColor))
        Using oFont As New Font(FontString, Style)
            G.DrawString(strText, oFont, brFont, _
                New RectangleF(CellRect.X + PaddingColumn / 2, CellRect.Y, CellRect.Width - PaddingColumn, CellRect.Height), Format)
        End Using
    End Sub

End Class
