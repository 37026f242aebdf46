''' <summary>
''' Horizontal placement of a cell's or a header's text. The drawing code knows Left, Center and
''' Right; the other names are the ones the hosting controls use for the same three places.
''' It stands at namespace level, since the hosts name it clsGridList.TextAlign with clsGridList
''' the root namespace.
''' </summary>
Public Enum TextAlign
    Left = 0
    Center = 1
    Right = 2
    ' Other names used by the hosting controls
    AlignLeft = Left
    Align_Middle_Left = Left
    flexAlignLeftCenter = Left
    taMiddleLeft = Left
    taLeftTop = Left
    LeftTop = Left
    LeftBottom = Left
    AlignCenter = Center
    Align_Middle_Center = Center
    flexAlignCenterCenter = Center
    taMiddleCenter = Center
    MiddleCenter = Center
    CenterMiddle = Center
    TextAlignCenter = Center
    AlignRight = Right
    Align_Middle_Right = Right
    flexAlignRightCenter = Right
    taMiddleRight = Right
    RightCenter = Right
    RightMiddle = Right
    TextAlignRight = Right
    ' 031 TradeLog
    LeftCell = Left
    CenterCell = Center
    RightCell = Right
End Enum

Partial Public Class clsGridList

    ''' <summary>
    ''' Paints one cell: its background (the selection colour on the selected row), border, symbol
    ''' and text, at the place that UpdateHeight gives its row inside the page window, and stores
    ''' that place in the cell for hit-testing. Cells outside the window, in hidden columns or
    ''' covered by a merge are not drawn. Raises OnPaintCell with the cell's rectangle.
    ''' </summary>
    Public Sub DrawCell(ByVal Row As Long, ByVal Col As Long, Optional ByVal gDC As Graphics = Nothing)

        Try
            Dim gDraw As Graphics = If(gDC Is Nothing, m_GDC, gDC)
            If gDraw Is Nothing Then Exit Sub

            Dim vCell As Integer = GetMatrixProperty(Row, Col, CellProperty.Index)
            If vCell < 1 OrElse vCell > UBound(Cells) Then Exit Sub

            Dim bInWindow As Boolean = Row >= m_StartDrawRow And m_RowPerPage = 0 _
                Or (Row >= m_StartDrawRow And Row > (m_CurrentPage - 1) * m_RowPerPage + m_StartDrawRow - 1 And Row <= m_RowPerPage * m_CurrentPage)

            If Not bInWindow Or Not Columns(Col).Visible Or Cells(vCell).MergeLeft Or Cells(vCell).MergeTop Then
                Cells(vCell).top = -1
                Cells(vCell).bottom = -1
                Exit Sub
            End If

            Dim gFont As Font = GetFont()
            Dim RowHeight As Single = CSng(Math.Round(gDraw.MeasureString("H", gFont).Height * 1.2))
            gFont.Dispose()

            Dim Y As Single
            If m_ColumnVisible Then
                Y = m_Top + RowHeight * (Row - m_StartDrawRow - (m_CurrentPage - 1) * m_RowPerPage + 1)
            Else
                Y = m_Top + RowHeight * (Row - 1 - m_StartDrawRow - (m_CurrentPage - 1) * m_RowPerPage + 1)
            End If

            Dim X As Single = Columns(Col).left
            Dim Width As Single = Columns(Col).Width
            If Cells(vCell).MergeRight Then
                For I As Integer = 1 To Cells(vCell).ColumnMergeDistance
                    If Col + I <= UBound(Columns) AndAlso Columns(Col + I).Visible Then Width += Columns(Col + I).Width
                Next
            End If
            Dim Height As Single = RowHeight
            If Cells(vCell).MergeBottom Then Height = RowHeight * (Cells(vCell).RowMergeDistance + 1)

            Dim Rect As New Rectangle(CInt(X), CInt(Y), CInt(Width), CInt(Height))
            Cells(vCell).left = Rect.Left
            Cells(vCell).right = Rect.Right
            Cells(vCell).top = Rect.Top
            Cells(vCell).bottom = Rect.Bottom

            Dim BackColor As Color = Cells(vCell).BackColor
            If m_Selectable And Row = m_RowSel And (m_FullRowSelect Or Col = m_ColSel) Then BackColor = m_SelectedBackColor
            Using gBrush As New SolidBrush(BackColor)
                gDraw.FillRectangle(gBrush, Rect)
            End Using

            If m_Border Then
                Using gPen As New Pen(m_BorderColor)
                    gDraw.DrawRectangle(gPen, Rect.Left, Rect.Top, Rect.Width - 1, Rect.Height - 1)
                End Using
            End If
            If Cells(vCell).Border Then
                Using gPen As New Pen(Cells(vCell).BorderColor)
                    gDraw.DrawRectangle(gPen, Rect.Left, Rect.Top, Rect.Width - 1, Rect.Height - 1)
                End Using
            End If

            Dim TextLeft As Single = X + 2
            ' A cell whose text is the marker "&arrowup;" or "&arrowdown;" (060 Tickers) shows that
            ' arrow in its fore colour and no text; SetSymbolMatrix arrows take their own colour.
            Dim strText As String = Cells(vCell).Text
            Dim oSymbol As SymbolTypes = If(strText = "&arrowup;", SymbolTypes.ArrowUp, If(strText = "&arrowdown;", SymbolTypes.ArrowDown, Cells(vCell).SymbolType))
            Dim oSymbolColor As Color = If(oSymbol = Cells(vCell).SymbolType, Cells(vCell).SymbolColor, Cells(vCell).ForeColor)
            If oSymbol <> Cells(vCell).SymbolType Then strText = ""
            If oSymbol <> SymbolTypes.None Then
                Dim Size As Single = RowHeight / 3
                Dim Mid As Single = Y + Height / 2
                Dim Points() As PointF
                If oSymbol = SymbolTypes.ArrowUp Then
                    Points = New PointF() {New PointF(X + 2, Mid + Size / 2), New PointF(X + 2 + Size, Mid + Size / 2), New PointF(X + 2 + Size / 2, Mid - Size / 2)}
                Else
                    Points = New PointF() {New PointF(X + 2, Mid - Size / 2), New PointF(X + 2 + Size, Mid - Size / 2), New PointF(X + 2 + Size / 2, Mid + Size / 2)}
                End If
                Using gBrush As New SolidBrush(oSymbolColor)
                    gDraw.FillPolygon(gBrush, Points)
                End Using
                TextLeft += Size + 2
            End If

            gDraw.SetClip(Rect)
            gFont = GetFont(Cells(vCell).FontBold, Cells(vCell).FontUnderline)
            Using gBrush As New SolidBrush(Cells(vCell).ForeColor), oFormat As New StringFormat()
                Dim TextTop As Single = Y + (Height - RowHeight) / 2 + 1
                If Cells(vCell).TextAlign = TextAlign.Center Then
                    oFormat.Alignment = StringAlignment.Center
                    gDraw.DrawString(strText, gFont, gBrush, X + (Width - 1) / 2, TextTop, oFormat)
                ElseIf Cells(vCell).TextAlign = TextAlign.Left Then
                    gDraw.DrawString(strText, gFont, gBrush, TextLeft, TextTop)
                Else
                    oFormat.Alignment = StringAlignment.Far
                    gDraw.DrawString(strText, gFont, gBrush, X + Width - 2, TextTop, oFormat)
                End If
            End Using
            gFont.Dispose()
            gDraw.ResetClip()

            RaiseEvent OnPaintCell(gDraw, Rect, Row, Col)

        Catch ex As Exception

        End Try

    End Sub

End Class
