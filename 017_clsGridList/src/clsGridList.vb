' Implements a grid that draws onto a Graphics supplied by the caller. Every cell is one entry in
' the flat Cells array, found by a linear search on Row and Col, and every column is one entry in
' Columns. AddItem appends a row with one cell per column, AddColumn appends a header and
' backfills existing rows, and RemoveItem rebuilds the array and renumbers the rows. Per-cell
' settings go through GetMatrixProperty and SetMatrixProperty, keyed by CellProperty. DrawColumns,
' UpdateWidth and UpdateHeight derive geometry from the measured font height and the paging
' fields, so a Graphics must be assigned before any of them measure. OnMouseOver and OnMouseDown
' map a point back to a row and column from the stored edges.
Partial Public Class clsGridList


    ''' <summary>
    ''' Selects which cell field GetMatrixProperty and SetMatrixProperty read or write. Index makes
    ''' the getter return the cell's array position instead of a field. A member with no case in a
    ''' Select block makes the getter return Nothing and the setter do nothing.
    ''' </summary>
    Private Enum CellProperty
        Text
        MergeLeft
        MergeTop
        MergeRight
        MergeBottom
        ColumnMergeDistance
        RowMergeDistance
        Index
        FontBold
        BackColorUserDefined
        ForeColorUserDefined
        FontUnderline
        FormatString
        Border
        BorderColor

    End Enum

#Region "Events"
    ''' <summary>
    ''' Raised by OnMouseOver on every call; Row and Col are 0 when no cell or column contains the
    ''' point.
    ''' </summary>
    Public Event MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single)
    ''' <summary>
    ''' Raised by OnMouseOver with the previously reported row and column when the pointer reaches a
    ''' different cell; the first change reports 0, 0.
    ''' </summary>
    Public Event MouseLeave(ByVal Row As Long, ByVal Col As Long)
    Public Event OnPaintCell(ByVal gDC As Graphics, ByVal CellRect As Rectangle, ByVal Row As Long, ByVal Col As Long)

#End Region

    Public Enum SymbolTypes

        None
        ArrowUp
        ArrowDown

    End Enum

#Region "Properties"

#Region " Font"

    ''' <summary>
    ''' Default property, so indexing the grid object directly as grid(row, col) reads or writes a
    ''' cell's border flag. An unknown cell reads as False, and a write to it is ignored.
    ''' </summary>
    Default Public Property BorderTextMatrix(ByVal Row As Long, ByVal Col As Long) As Boolean
        Get
            Return GetMatrixProperty(Row, Col, CellProperty.Border)
        End Get
        Set(ByVal Value As Boolean)
            SetMatrixProperty(Row, Col, CellProperty.Border, Value)
        End Set
    End Property


    Public Property BorderColorTextMatrix(ByVal Row As Long, ByVal Col As Long) As Color
        Get
            Return GetMatrixProperty(Row, Col, CellProperty.BorderColor)
        End Get
        Set(ByVal Value As Color)
            SetMatrixProperty(Row, Col, CellProperty.BorderColor, Value)
        End Set
    End Property


    ''' <summary>
    ''' Style passed to ControlPaint.DrawBorder for each header rectangle DrawColumns draws.
    ''' </summary>
    Private m_ColumnBorderStyle As ButtonBorderStyle = ButtonBorderStyle.Outset


    Public Property ColumnHeaderBorderStyle() As ButtonBorderStyle
        Get
            Return m_ColumnBorderStyle
        End Get
        Set(ByVal value As ButtonBorderStyle)
            m_ColumnBorderStyle = value
        End Set
    End Property


    Private m_SelectedBackColor As Color = Color.Yellow


    Public Property SelectBackColor() As Color
        Get
            Return m_SelectedBackColor
        End Get
        Set(ByVal value As Color)
            m_SelectedBackColor = value
        End Set
    End Property


    Private m_Selectable As Boolean = False
    Public Property CellSelectable() As Boolean
        Get
            Return m_Selectable
        End Get
        Set(ByVal value As Boolean)
            m_Selectable = value
        End Set
    End Property


    ''' <summary>
    ''' Row count; AddItem increments it, RemoveItem recomputes it, and AddItemColumn uses it to
    ''' know how many cells a new column needs.
    ''' </summary>
    Private m_Rows As Long

    ''' <summary>
    ''' Rows shown per page, with 0 meaning no paging. A value above the row count is clamped to it,
    ''' so 10 with 7 rows stores 7. Any assignment returns to page 1 and start row 1, so the paging
    ''' window stays consistent.
    ''' </summary>
    Public Property RowPerPage() As Long
        Get
            Return m_RowPerPage
        End Get
        Set(ByVal value As Long)

            If value > m_Rows Then
                m_RowPerPage = m_Rows
            ElseIf m_RowPerPage < 0 Then
                m_RowPerPage = 0
            Else
                m_RowPerPage = value
            End If

            m_CurrentPage = 1
            m_StartDrawRow = 1

        End Set
    End Property


    ''' <summary>
    ''' With paging on, the page count is the row count divided by rows per page, rounded up. With
    ''' 25 rows at 10 per page, 25 \ 10 = 2, plus 1 for the remainder, gives 3 pages; a request for
    ''' page 5 stores 3 and page 0 stores 1. With paging off the page stays unchanged, but the start
    ''' row is reset either way.
    ''' </summary>
    Public Property CurrentPage() As Long
        Get
            Return m_CurrentPage
        End Get
        Set(ByVal value As Long)


            Dim PageCount As Long
            If m_RowPerPage <> 0 Then

                If m_Rows Mod m_RowPerPage = 0 Then
                    PageCount = CLng(Math.Round(m_Rows \ m_RowPerPage))
                Else
                    PageCount = CLng(Math.Round(m_Rows \ m_RowPerPage) + 1)
                End If

                If value > PageCount Then
                    m_CurrentPage = PageCount
                ElseIf value < 1 Then
                    m_CurrentPage = 1
                Else
                    m_CurrentPage = value
                End If

            End If
            m_StartDrawRow = 1


        End Set
    End Property


    ''' <summary>
    ''' First row to draw, kept at 1 or more. The upper limit is the rows per page when paging and
    ''' the row count otherwise; with 10 per page, 15 becomes 10 and 0 becomes 1.
    ''' </summary>
    Public Property StartRow() As Long
        Get
            Return m_StartDrawRow
        End Get
        Set(ByVal value As Long)

            If value < 1 Then
                m_StartDrawRow = 1
            ElseIf Not m_RowPerPage = 0 Then

                If value > m_RowPerPage Then
                    m_StartDrawRow = m_RowPerPage
                Else
                    m_StartDrawRow = value
                End If
            Else

                If value > m_Rows Then
                    m_StartDrawRow = m_Rows
                Else
                    m_StartDrawRow = value
                End If

            End If


        End Set
    End Property


    Private m_ColumnVisible As Boolean = True
    Public Property ColumnHeaderVisible() As Boolean
        Get
            Return m_ColumnVisible
        End Get
        Set(ByVal value As Boolean)
            m_ColumnVisible = value
        End Set
    End Property

    ''' <summary>
    ''' Indexes Columns directly, so Column runs from 1 to Cols. Hidden columns are skipped when
    ''' laying out headers and widths, and when choosing rows for the height.
    ''' </summary>
    Public Overloads Property ColumnVisible(ByVal Column As Integer) As Boolean
        Get
            Return Columns(Column).Visible
        End Get
        Set(ByVal value As Boolean)
            Columns(Column).Visible = value
        End Set
    End Property


    ''' <summary>
    ''' When False, DrawColumns fills and labels headers but draws no border around them.
    ''' </summary>
    Private m_ColumnBorder As Boolean = True
    Public Property ColumnBorder() As Boolean
        Get
            Return m_ColumnBorder
        End Get
        Set(ByVal value As Boolean)
            m_ColumnBorder = value
        End Set
    End Property

    Private m_ColumnBorderColor As Color = Color.DimGray
    Public Property ColumnBorderColor() As Color
        Get
            Return m_ColumnBorderColor
        End Get
        Set(ByVal value As Color)
            m_ColumnBorderColor = value
        End Set
    End Property


    ''' <summary>
    ''' When True, SetTextMatrix redraws the changed cell through DrawCell as soon as its text is
    ''' stored.
    ''' </summary>
    Private m_AutoDrawCell As Boolean = False

    Public Property AutoDrawCell() As Boolean
        Get
            Return m_AutoDrawCell
        End Get
        Set(ByVal value As Boolean)
            m_AutoDrawCell = value
        End Set
    End Property


    Private m_Border As Boolean = False

    Public Property Border() As Boolean
        Get
            Return m_Border
        End Get
        Set(ByVal value As Boolean)
            m_Border = value
        End Set
    End Property

    Private m_BorderColor As Color = Color.Gold

    Public Property BorderColor() As Color
        Get
            Return m_BorderColor
        End Get
        Set(ByVal value As Color)
            m_BorderColor = value
        End Set
    End Property


    ''' <summary>
    ''' Origin of the grid; DrawColumns, UpdateWidth and UpdateHeight all measure from LeftPos and
    ''' TopPos.
    ''' </summary>
    Private m_Left As Long = 0

    Public Property LeftPos() As Long
        Get
            Return m_Left
        End Get
        Set(ByVal value As Long)
            m_Left = value
        End Set
    End Property

    Private m_Top As Long

    Public Property TopPos() As Long
        Get
            Return m_Top
        End Get
        Set(ByVal value As Long)
            m_Top = value
        End Set
    End Property


    Private m_Height As Long
    ''' <summary>
    ''' Reading recomputes m_Width from the visible column widths through UpdateWidth, which needs a
    ''' Graphics in gDC. A value set here is therefore overwritten on the next read.
    ''' </summary>
    Public Property Width() As Long
        Get
            UpdateWidth()
            Return m_Width
        End Get
        Set(ByVal value As Long)
            m_Width = value
        End Set
    End Property

    Private m_Width As Long

    ''' <summary>
    ''' Reading recomputes m_Height through UpdateHeight as the bottom edge of the last row laid out
    ''' on the current page, so a value set here lasts only until the next read.
    ''' </summary>
    Public Property Height() As Long
        Get
            UpdateHeight()
            Return m_Height
        End Get
        Set(ByVal value As Long)
            m_Height = value
        End Set
    End Property


    ''' <summary>
    ''' Together with FontName, used by GetFont for every font the grid creates, so a change affects
    ''' the measured row height as well as the drawn text.
    ''' </summary>
    Private m_FontSize As Integer = 10
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal value As Integer)
            m_FontSize = value
        End Set
    End Property


    Private m_FontName As String = "Ms Sans Serif"
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal value As String)
            m_FontName = value
        End Set
    End Property


    Private m_ForeColor As Color = Color.GreenYellow
    Public Property ForeColor() As Color
        Get
            Return m_ForeColor
        End Get
        Set(ByVal value As Color)
            m_ForeColor = value
        End Set
    End Property


    Private m_BackColor As Color = Color.Black
    Public Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal value As Color)
            m_BackColor = value
        End Set
    End Property


    ''' <summary>
    ''' Header colors used by the AddColumn overloads that take no color of their own.
    ''' </summary>
    Private m_ColumnForeColor As Color = Color.Ivory
    Private m_ColumnBackColor As Color = Color.Black


    ''' <summary>
    ''' Reading an unknown cell gives an empty string. Writing goes through SetTextMatrix, which
    ''' applies the cell's format string.
    ''' </summary>
    Public Property TextMatrix(ByVal Row As Long, ByVal Col As Long) As String
        Get
            Return GetTextMatrix(Row, Col)
        End Get
        Set(ByVal Value As String)
            SetTextMatrix(Row, Col, Value)
        End Set
    End Property


    Public Property ForeColorMatrix(ByVal Row As Long, ByVal Col As Long) As Color
        Get
            Return GetForeColorMatrix(Row, Col)
        End Get
        Set(ByVal Value As Color)
            SetForeColorMatrix(Row, Col, Value)
        End Set
    End Property


    Public Property FontBoldMatrix(ByVal Row As Long, ByVal Col As Long) As Boolean
        Get
            Return GetMatrixProperty(Row, Col, CellProperty.FontBold)
        End Get
        Set(ByVal Value As Boolean)
            SetMatrixProperty(Row, Col, CellProperty.FontBold, Value)
        End Set
    End Property


    ''' <summary>
    ''' Header style only; DrawColumns passes this flag and FontUnderlineColumn to GetFont when it
    ''' draws the header text.
    ''' </summary>
    Public Property FontBoldColumn(ByVal Col As Long) As Boolean
        Get
            Return Columns(Col).FontBold
        End Get
        Set(ByVal Value As Boolean)
            Columns(Col).FontBold = Value
        End Set
    End Property

    Public Property FontUnderlineColumn(ByVal Col As Long) As Boolean
        Get
            Return Columns(Col).FontUnderline
        End Get
        Set(ByVal Value As Boolean)
            Columns(Col).FontUnderline = Value
        End Set
    End Property

    ''' <summary>
    ''' A non-empty format string makes later TextMatrix writes of numeric text be reformatted; text
    ''' already stored is left as it is.
    ''' </summary>
    Public Property FormatStringMatrix(ByVal Row As Long, ByVal Col As Long) As String
        Get
            Return GetMatrixProperty(Row, Col, CellProperty.FormatString)
        End Get
        Set(ByVal Value As String)
            SetMatrixProperty(Row, Col, CellProperty.FormatString, Value)
        End Set
    End Property

    Public Property FontUnderlineMatrix(ByVal Row As Long, ByVal Col As Long) As Boolean
        Get
            Return GetMatrixProperty(Row, Col, CellProperty.FontUnderline)
        End Get
        Set(ByVal Value As Boolean)
            SetMatrixProperty(Row, Col, CellProperty.FontUnderline, Value)
        End Set
    End Property

#End Region

#Region " Back Color"

    ''' <summary>
    ''' An unknown cell reads as the grid BackColor. A write also marks the cell's back color as
    ''' user defined.
    ''' </summary>
    Public Property BackColorMatrix(ByVal Row As Long, ByVal Col As Long) As Color
        Get
            Return GetBackColorMatrix(Row, Col)
        End Get
        Set(ByVal Value As Color)
            SetBackColorMatrix(Row, Col, Value)
        End Set
    End Property

    ''' <summary>
    ''' The color setters set these flags; AddItem and AddItemColumn give cells the grid colors
    ''' without setting them.
    ''' </summary>
    Public Property BackColorUserDefinedMatrix(ByVal Row As Long, ByVal Col As Long) As Boolean
        Get
            Return GetMatrixProperty(Row, Col, CellProperty.BackColorUserDefined)
        End Get
        Set(ByVal Value As Boolean)
            SetMatrixProperty(Row, Col, CellProperty.BackColorUserDefined, Value)
        End Set
    End Property

    Public Property ForeColorUserDefinedMatrix(ByVal Row As Long, ByVal Col As Long) As Boolean
        Get
            Return GetMatrixProperty(Row, Col, CellProperty.ForeColorUserDefined)
        End Get
        Set(ByVal Value As Boolean)
            SetMatrixProperty(Row, Col, CellProperty.ForeColorUserDefined, Value)
        End Set
    End Property

#End Region
    Public Property TextAlignMatrix(ByVal Row As Long, ByVal Col As Long) As TextAlign
        Get
            Return GetTextAlignMatrix(Row, Col)
        End Get
        Set(ByVal Value As TextAlign)
            SetTextAlignMatrix(Row, Col, Value)
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the same flag as FontUnderlineMatrix.
    ''' </summary>
    Public Property TextUnderlineMatrix(ByVal Row As Long, ByVal Col As Long) As Boolean
        Get
            Return GetMatrixProperty(Row, Col, CellProperty.FontUnderline)
        End Get
        Set(ByVal value As Boolean)
            SetMatrixProperty(Row, Col, CellProperty.FontUnderline, value)
        End Set
    End Property


    ''' <summary>
    ''' When True, OnMouseDown also turns on CellSelectable.
    ''' </summary>
    Private m_FullRowSelect As Boolean = False
    Public Property FullRowSelect() As Boolean
        Get
            Return m_FullRowSelect
        End Get
        Set(ByVal value As Boolean)
            m_FullRowSelect = value
        End Set
    End Property


#Region "Cell Merge"

    ''' <summary>
    ''' Number of following header columns DrawColumns folds into this one; the merge applies only
    ''' when every column in the span exists.
    ''' </summary>
    Public Property MergeColumnHeaderMatrix(ByVal Col As Long) As Integer
        Get
            Return Columns(Col).ColumnMergeDistance
        End Get
        Set(ByVal value As Integer)
            Columns(Col).ColumnMergeDistance = value
        End Set
    End Property

    ''' <summary>
    ''' Writing a positive distance marks the following cells MergeLeft; 0 or less leaves the cell
    ''' unchanged.
    ''' </summary>
    Public Property MergeColumnMatrix(ByVal Row As Long, ByVal Col As Long) As Integer
        Get
            Return GetMatrixProperty(Row, Col, CellProperty.ColumnMergeDistance)
        End Get
        Set(ByVal value As Integer)
            SetMatrixProperty(Row, Col, CellProperty.ColumnMergeDistance, value)
        End Set
    End Property

    ''' <summary>
    ''' Set the column merge first. The rectangular fill in SetMatrixProperty only runs for a row
    ''' merge on a cell already marked MergeRight.
    ''' </summary>
    Public Property MergeRowMatrix(ByVal Row As Long, ByVal Col As Long) As Integer
        Get
            Return GetMatrixProperty(Row, Col, CellProperty.RowMergeDistance)
        End Get
        Set(ByVal value As Integer)
            SetMatrixProperty(Row, Col, CellProperty.RowMergeDistance, value)
        End Set
    End Property

#End Region

#End Region

#Region "Method"

    ''' <summary>
    ''' Without a Graphics, RowHeight, Width, UpdateWidth, UpdateHeight and drawing without an
    ''' argument need gDC assigned before they can measure text.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal gDC As Graphics)
        m_GDC = gDC
    End Sub

    ''' <summary>
    ''' Returns the stored left edge of the first cell matching Row and Col, or 0 when none matches.
    ''' </summary>
    Public Function GetCellLeft(ByVal Row As Long, ByVal Col As Long) As Single
        For I = 1 To UBound(Cells)
            If Cells(I).Row = Row And Cells(I).Col = Col Then
                Return Cells(I).left
            End If
        Next


    End Function

    ''' <summary>
    ''' Like GetCellLeft, but returns the stored top edge.
    ''' </summary>
    Public Function GetCellTop(ByVal Row As Long, ByVal Col As Long) As Single
        For I = 1 To UBound(Cells)
            If Cells(I).Row = Row And Cells(I).Col = Col Then
                Return Cells(I).Top
            End If
        Next


    End Function


    ''' <summary>
    ''' Linear search; an unknown cell returns an empty Color rather than the grid ForeColor.
    ''' </summary>
    Public Function GetForeColorMatrix(ByVal Row As Long, ByVal Col As Long) As Color

        Dim I As Long
        Dim rColor As Color

        For I = 1 To UBound(Cells)

            If Cells(I).Row = Row And Cells(I).Col = Col Then
                rColor = Cells(I).ForeColor
                Exit For
            End If

        Next

        Return rColor


    End Function


    ''' <summary>
    ''' Also flags the color as user defined. Returns True even when no cell matches, so the result
    ''' only tells whether an exception occurred.
    ''' </summary>
    Public Function SetForeColorMatrix(ByVal Row As Long, ByVal Col As Long, ByVal Value As Color) As Boolean

        Try
            Dim I As Long

            For I = 1 To UBound(Cells)

                If Cells(I).Row = Row And Cells(I).Col = Col Then
                    Cells(I).ForeColor = Value
                    Cells(I).ForeColorUserDefined = True
                    Exit For
                End If

            Next

            Return True
        Catch ex As Exception
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Graphics shared by all measuring and by drawing calls made without an argument; none of
    ''' these methods dispose it.
    ''' </summary>
    Private m_GDC As Graphics = Nothing
    Public Property gDC As Graphics
        Get
            Return m_GDC
        End Get
        Set(ByVal value As Graphics)
            m_GDC = value
        End Set
    End Property


#Region "Column Methods"

    ''' <summary>
    ''' Columns store width as Single, so reading converts it to Long and rounds away any fraction.
    ''' </summary>
    Public Property ColumnWidth(ByVal Col As Long) As Long
        Get
            Return Columns(Col).Width
        End Get
        Set(ByVal Value As Long)
            Columns(Col).Width = Value
        End Set
    End Property

    Public Property ColumnCellWidth(ByVal Col As Long) As Long
        Get
            Return Columns(Col).CellWidth
        End Get
        Set(ByVal Value As Long)
            Columns(Col).CellWidth = Value
        End Set
    End Property

    Public Property BackColorColumn(ByVal Col As Long) As Color

        Get
            Return Columns(Col).BackColor

        End Get

        Set(ByVal Value As Color)

            Columns(Col).BackColor = Value
        End Set

    End Property

#End Region

    Private m_RowHeight As Double
    ''' <summary>
    ''' Height of one row: the measured height of "H" in the base font times 1.2, rounded, so 13.4
    ''' gives 16.08 and returns 16. Creates and disposes its own font on each call and also updates
    ''' m_RowHeight.
    ''' </summary>
    Public ReadOnly Property RowHeight() As Long
        Get

            Dim Font As Font

            Dim gDC As Graphics = Nothing
            gDC = m_GDC
            Font = GetFont()
            Dim dHeight As SizeF
            dHeight = gDC.MeasureString("H", Font)
            Font.Dispose()
            m_RowHeight = Math.Round(dHeight.Height * 1.2)
            Return CLng(Math.Round(m_RowHeight))
        End Get
    End Property


    Public ReadOnly Property Rows() As Integer
        Get
            Return m_Rows
        End Get
    End Property

    ''' <summary>
    ''' Index 0 of Columns is an unused slot, so the upper bound equals the column count.
    ''' </summary>
    Public ReadOnly Property Cols() As Integer
        Get
            Return UBound(Columns)
        End Get
    End Property


    ''' <summary>
    ''' Selection set by OnMouseDown; 0 means the click hit nothing.
    ''' </summary>
    Private m_ColSel As Long = 0
    Public ReadOnly Property ColSel() As Long
        Get
            Return m_ColSel
        End Get
    End Property

    Private m_RowSel As Long = 0
    Public ReadOnly Property RowSel() As Long
        Get
            Return m_RowSel
        End Get
    End Property

    ''' <summary>
    ''' Cell last reported by OnMouseOver, kept so MouseLeave is raised only when the pointer
    ''' changes cell.
    ''' </summary>
    Private m_PrevColSel As Long = 0
    Private m_PrevRowSel As Long = 0

    ''' <summary>
    ''' Appends one cell per existing row for a newly added column, as a block at the end of Cells
    ''' rather than inside each row's cells. With 2 rows and 3 columns (Cells up to 6), adding
    ''' column 4 grows Cells to 8: index 7 is row 1 and index 8 is row 2. Errors are shown in a
    ''' message box instead of being returned.
    ''' </summary>
    Private Sub AddItemColumn(ByVal Col As Integer)

        Try
            Dim ColCount As Long

            ' First index of the new block of cells.
            ColCount = UBound(Cells) + 1


            If m_Rows > 0 Then

                ReDim Preserve Cells(UBound(Cells) + m_Rows)

                For I = ColCount To UBound(Cells)

                    With Cells(I)
                        .Text = ""
                        .Row = I - ColCount + 1
                        .Col = Col

                        .ForeColor = m_ForeColor
                        .BackColor = m_BackColor
                        ' AddColumn has already appended the new column, so the last entry of
                        ' Columns is the column these cells belong to.
                        .TextAlign = Columns(UBound(Columns)).TextAlign


                    End With

                Next
            End If

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Appends a row as one cell per column right after the existing cells, with Text in column 1
    ''' and the other cells empty. With 3 columns and 2 rows, the new cells are indices 7 to 9 for
    ''' row 3, columns 1 to 3. With no columns the array does not grow, but the row count still
    ''' rises.
    ''' </summary>
    Public Function AddItem(ByVal Text As String) As Boolean

        Try
            Dim I As Long
            Dim ColCount As Long


            ColCount = UBound(Cells) + 1
            ReDim Preserve Cells(UBound(Cells) + UBound(Columns))
            ' Incremented before the loop so the new cells receive the new row number.
            m_Rows += 1

            For I = ColCount To UBound(Cells)

                With Cells(I)

                    If I = ColCount Then
                        .Text = Text
                    Else
                        .Text = ""
                    End If
                    .Row = m_Rows
                    .Col = I - ColCount + 1
                    .ForeColor = m_ForeColor
                    .BackColor = m_BackColor
                    .TextAlign = Columns(I - ColCount + 1).TextAlign
                    .SymbolType = SymbolTypes.None
                    .SymbolColor = .ForeColor

                End With

            Next

            Return True

        Catch ex As Exception
            Return False

        End Try


    End Function

    ''' <summary>
    ''' Remove a Row 
    ''' </summary>
    Public Function RemoveItem(ByVal Row As Long) As Boolean

        ' Rebuilds Cells without the given row. Cells before it keep their row number and cells
        ' after it move up one, so removing row 2 of 3 turns row 3 into row 2. Only Text, the two
        ' colors, alignment, Row and Col carry over, so bold, underline, format strings, borders,
        ' symbols and merge settings of the remaining cells return to defaults. A row number above
        ' the count returns False without changes.
        Try
            Dim Cells2() As CellStruct
            Dim I As Long
            Dim NewRowCount As Long
            Dim Counter As Integer


            If Row <= m_Rows Then
                ' The new size assumes the row held exactly one cell per column. A row number that
                ' matches no cell, such as 0, overruns Cells2, and the exception returns False
                ' before Cells is replaced.
                ReDim Cells2(UBound(Cells) - UBound(Columns))

                Counter = 1


                For I = 1 To UBound(Cells)
                    If Cells(I).Row <> Row Then

                        Cells2(Counter).Text = Cells(I).Text
                        Cells2(Counter).BackColor = Cells(I).BackColor
                        Cells2(Counter).ForeColor = Cells(I).ForeColor
                        Cells2(Counter).TextAlign = Cells(I).TextAlign
                        Cells2(Counter).Col = Cells(I).Col

                        If Cells(I).Row < Row Then
                            Cells2(Counter).Row = Cells(I).Row
                        Else
                            Cells2(Counter).Row = Cells(I).Row - 1
                        End If

                        Counter += 1

                    End If
                Next


                ReDim Cells(UBound(Cells2))

                For I = 1 To UBound(Cells2)
                    Cells(I).Text = Cells2(I).Text
                    Cells(I).BackColor = Cells2(I).BackColor
                    Cells(I).ForeColor = Cells2(I).ForeColor
                    Cells(I).TextAlign = Cells2(I).TextAlign
                    Cells(I).Row = Cells2(I).Row
                    Cells(I).Col = Cells2(I).Col
                    ' The last copied cell carries the highest row number, which becomes the new
                    ' row count; removing the only row leaves it at 0.
                    NewRowCount = Cells2(I).Row


                Next

                m_Rows = NewRowCount
                ReDim Cells2(0)

                Return True

            End If

        Catch ex As Exception
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Appends a header with width 50, centered text and the default header colors. It then gives
    ''' every existing row a cell for the new column through AddItemColumn.
    ''' </summary>
    Public Function AddColumn(ByVal Text As String) As Boolean

        Try

            ReDim Preserve Columns(UBound(Columns) + 1)
            With Columns(UBound(Columns))
                .Text = Text
                .Width = 50
                .ForeColor = m_ColumnForeColor
                .BackColor = m_ColumnBackColor
                .TextAlign = TextAlign.Center
                .Visible = True
            End With


            If m_Rows > 0 Then
                AddItemColumn(UBound(Columns))
            End If

            Return True

        Catch ex As Exception
            Return False

        End Try


    End Function

    ''' <summary>
    ''' Same as AddColumn(Text), but with the given width.
    ''' </summary>
    Public Function AddColumn(ByVal Text As String, ByVal width As Single) As Boolean

        Try
            ReDim Preserve Columns(UBound(Columns) + 1)
            With Columns(UBound(Columns))
                .Text = Text
                .Width = width
                .ForeColor = m_ColumnForeColor
                .BackColor = m_ColumnBackColor
                .TextAlign = TextAlign.Center
                .Visible = True

            End With


            If m_Rows > 0 Then
                AddItemColumn(UBound(Columns))
            End If


            Return True

        Catch ex As Exception
            Return False

        End Try


    End Function


    ''' <summary>
    ''' Also sets the header height and the header text alignment.
    ''' </summary>
    Public Function AddColumn(ByVal Text As String, ByVal width As Single, ByVal Height As Single, ByVal TextAlignment As TextAlign) As Boolean

        Try
            ReDim Preserve Columns(UBound(Columns) + 1)

            With Columns(UBound(Columns))
                .Text = Text
                .Width = width
                .Height = Height
                .ForeColor = m_ColumnForeColor
                .BackColor = m_ColumnBackColor
                .TextAlign = TextAlignment
                .Visible = True

            End With


            If m_Rows > 0 Then
                AddItemColumn(UBound(Columns))
            End If

            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Uses the given text color, the default header back color and centered text.
    ''' </summary>
    Public Function AddColumn(ByVal Text As String, ByVal width As Single, ByVal ForeColor As Color) As Boolean

        Try
            ReDim Preserve Columns(UBound(Columns) + 1)

            With Columns(UBound(Columns))
                .Text = Text
                .Width = width
                .ForeColor = ForeColor
                .BackColor = m_ColumnBackColor
                .TextAlign = TextAlign.Center
                .Visible = True


            End With


            If m_Rows > 0 Then
                AddItemColumn(UBound(Columns))
            End If

            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Uses both given colors and centered text.
    ''' </summary>
    Public Function AddColumn(ByVal Text As String, ByVal width As Single, ByVal ForeColor As Color, ByVal BackColor As Color) As Boolean

        Try
            ReDim Preserve Columns(UBound(Columns) + 1)
            With Columns(UBound(Columns))
                .Text = Text
                .Width = width
                .ForeColor = ForeColor
                .BackColor = BackColor
                .TextAlign = TextAlign.Center
                .Visible = True

            End With

            If m_Rows > 0 Then
                AddItemColumn(UBound(Columns))
            End If

            Return True

        Catch ex As Exception
            Return False

        End Try


    End Function

    ''' <summary>
    ''' Takes width, both colors and alignment from the arguments.
    ''' </summary>
    Public Function AddColumn(ByVal Text As String, ByVal width As Single, ByVal ForeColor As Color, ByVal BackColor As Color, ByVal TextAlignment As TextAlign) As Boolean

        Try
            ReDim Preserve Columns(UBound(Columns) + 1)

            With Columns(UBound(Columns))
                .Text = Text
                .Width = width
                .ForeColor = ForeColor
                .BackColor = BackColor
                .TextAlign = TextAlignment
                .Visible = True

            End With


            If m_Rows > 0 Then
                AddItemColumn(UBound(Columns))
            End If

            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Draws the header row left to right from LeftPos and TopPos, onto gDC or onto the shared
    ''' Graphics when none is passed. It records each visible column's left and right edges, plus
    ''' top and bottom while headers are shown, for hit-testing. Sets m_Width to the sum of the
    ''' visible column widths and returns False if anything throws.
    ''' </summary>
    Public Function DrawColumns(Optional ByVal gDC As Graphics = Nothing) As Boolean

        Try
            Dim gBrush As SolidBrush
            gBrush = New SolidBrush(m_BackColor)
            Dim Col As Integer
            Dim gFont As Font
            Dim dHeight As SizeF
            Dim gDraw As Graphics
            Dim gPen As Pen
            Dim Rect As Rectangle


            Dim RowHeight As Double

            Dim stringFormat As New StringFormat()

            Dim X As Single
            Dim Y As Single
            Dim Width As Single = 0
            Dim TotalWidth As Integer
            Dim TempY As Single

            gPen = New Pen(m_ColumnBorderColor)


            If gDC Is Nothing Then
                gDraw = m_GDC
            Else
                gDraw = gDC
            End If

            gFont = GetFont()
            dHeight = gDraw.MeasureString("H", gFont)
            ' Header height is the measured height of "H" times 1.2, the same rule as RowHeight.
            RowHeight = Math.Round(dHeight.Height * 1.2)

            X = m_Left
            Y = m_Top

            ' Merged flags from the previous call are cleared first, because the loop below only
            ' ever sets them.
            For Col = 1 To UBound(Columns)
                Columns(Col).Merged = False
            Next


            For Col = 1 To UBound(Columns)

                If Columns(Col).Visible = True Then

                    Width = Columns(Col).Width

                    ' A header merges only if every column in its span exists. With widths 50, 60
                    ' and 70 and a distance of 2 on column 1, the rectangle is 180 wide and
                    ' columns 2 and 3 are marked Merged.
                    If Columns(Col).ColumnMergeDistance > 0 _
                       And Col + Columns(Col).ColumnMergeDistance <= UBound(Columns) Then

                        For I = 1 To Columns(Col).ColumnMergeDistance
                            If Col + I <= UBound(Columns) Then
                                Width += Columns(Col + I).Width
                                Columns(Col + I).Merged = True
                            End If
                        Next

                    End If
                    Rect = New Rectangle(X, Y, Width, RowHeight - 1)
                    TempY = Y + 1
                    gBrush.Dispose()
                    gBrush = New SolidBrush(Columns(Col).BackColor)

                    ' Merged columns are not filled, bordered or labelled, so the first column's
                    ' wider rectangle covers them; they still get edges stored and advance X.
                    If Not Columns(Col).Merged And ColumnHeaderVisible = True Then
                        gDraw.FillRectangle(gBrush, Rect)
                    End If


                    If Not Columns(Col).Merged And m_ColumnBorder And ColumnHeaderVisible = True Then
                        ControlPaint.Dark(ColumnBorderColor, 50)
                        ControlPaint.DrawBorder(gDraw, New Rectangle(X, Y, Width, RowHeight), ColumnBorderColor, ColumnHeaderBorderStyle)
                    End If

                    TempY = Y + 1
                    Columns(Col).Left = Rect.Left
                    Columns(Col).Right = Rect.Right

                    If m_ColumnVisible Then
                        Columns(Col).Top = Rect.Top
                        Columns(Col).Bottom = Rect.Bottom
                    End If


                    If m_ColumnVisible And Not Columns(Col).Merged Then

                        ' Clipping to the header rectangle keeps a long title from spilling into
                        ' the next column.
                        gDraw.SetClip(Rect)

                        gBrush.Dispose()
                        gBrush = New SolidBrush(Columns(Col).ForeColor)
                        gFont.Dispose()
                        gFont = GetFont(Columns(Col).FontBold, Columns(Col).FontUnderline)

                        ' Centered text is anchored at the middle of the rectangle, right-aligned
                        ' text 2 pixels inside its right edge, and left text 2 pixels inside its
                        ' left edge.
                        If Columns(Col).TextAlign = TextAlign.Center Then
                            stringFormat.Alignment = StringAlignment.Center
                            gDraw.DrawString(Columns(Col).Text, gFont, gBrush, X + (Width - 1) / 2, TempY, stringFormat)
                        ElseIf Columns(Col).TextAlign = TextAlign.Left Then
                            gDraw.DrawString(Columns(Col).Text, gFont, gBrush, X + 2, TempY)
                        Else
                            stringFormat.Alignment = StringAlignment.Far
                            gDraw.DrawString(Columns(Col).Text, gFont, gBrush, X + Width - 2, TempY, stringFormat)
                        End If

                        gDraw.ResetClip()

                    End If

                    ' X advances by the column's own width, not the merged width, so columns
                    ' inside a merge keep their own positions.
                    X += Columns(Col).Width

                    TotalWidth += Columns(Col).Width

                End If

            Next


            ' Rect holds the last visible column's rectangle at this point.
            m_RowHeight = Rect.Height - 1
            m_Width = TotalWidth


            gFont.Dispose()
            gBrush.Dispose()
            stringFormat.Dispose()
            gPen.Dispose()

            Return True

        Catch ex As Exception
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Paging state: the first row to draw, the rows per page with 0 meaning no paging, and the
    ''' 1-based current page. RowPerPage, CurrentPage and StartRow keep them in range, and
    ''' UpdateHeight uses them to choose and place rows.
    ''' </summary>
    Private m_StartDrawRow As Long = 1
    Private m_DrawOverArea As Boolean = False
    Private m_RowPerPage As Long = 0
    Private m_CurrentPage As Long = 1


    ''' <summary>
    ''' Calls DrawCell once for every entry in Cells, in array order, and passes the Graphics
    ''' argument through unchanged, including Nothing. The brush, pen, font and format created here
    ''' are disposed afterwards.
    ''' </summary>
    Public Function DrawRows(Optional ByVal gDC As Graphics = Nothing) As Boolean

        Try
            Dim gBrush As SolidBrush = Nothing
            gBrush = New SolidBrush(m_BackColor)
            Dim Row As Long
            Dim Col As Long
            Dim gFont As Font
            Dim dWidth As SizeF
            Dim gDraw As Graphics = Nothing
            Dim gPen As Pen
            Dim X As Single
            Dim Y As Single
            Dim RowHeight As Double = Nothing
            Dim Width As Single = 0
            Dim Height As Single = 0
            Dim RowOld As Long = 0
            Dim ColOld As Long = 0
            Dim stringFormat As New StringFormat()


            gPen = New Pen(m_BorderColor)


            If gDC Is Nothing Then
                gDraw = m_GDC
            Else
                gDraw = gDC
            End If

            gFont = GetFont()
            dWidth = gDraw.MeasureString("H", gFont)

            X = m_Left

            If m_ColumnVisible Then
                Y = m_Top + RowHeight
            Else
                Y = m_Top
            End If

            Row = 1
            Col = 1


            Dim LineCount As Integer = 0

            For I = 1 To UBound(Cells)

                DrawCell(Cells(I).Row, Cells(I).Col, gDC)

            Next


            gFont.Dispose()
            gBrush.Dispose()
            gPen.Dispose()
            stringFormat.Dispose()


            Return True

        Catch ex As Exception
            Return False

        End Try
    End Function


    ''' <summary>
    ''' Repeats the column layout of DrawColumns without drawing and without header merges. Visible
    ''' columns are placed side by side from LeftPos, their edges are stored, and their widths are
    ''' summed into m_Width. Needs m_GDC, since it measures the font.
    ''' </summary>
    Public Sub UpdateWidth()
        Dim Col As Long
        Dim gFont As Font
        gFont = GetFont()

        Dim dHeight As SizeF
        dHeight = m_GDC.MeasureString("H", gFont)
        Dim RowHeight As Double = Math.Round(dHeight.Height * 1.2)
        Dim Rect As Rectangle
        Dim Width As Integer
        Dim X, Y As Single



        X = m_Left
        Y = m_Top
        Col = 1

        For Col = 1 To UBound(Columns)
            If Columns(Col).Visible Then

                Rect = New Rectangle(X, Y, Columns(Col).Width, RowHeight - 1)
                Columns(Col).Left = Rect.Left
                Columns(Col).Right = Rect.Right

                If m_ColumnVisible Then
                    Columns(Col).Top = Rect.Top
                    Columns(Col).Bottom = Rect.Bottom
                End If
                X += Columns(Col).Width
                Width += Columns(Col).Width
            End If
        Next

        m_Width = Width

        gFont.Dispose()


    End Sub

    ''' <summary>
    ''' Finds the bottom edge of the visible rows and stores it in m_Height. Each row is examined
    ''' once, through the first cell met for it, and only rows inside the current paging window
    ''' count. Each qualifying row overwrites m_Height, so the last one laid out decides the result.
    ''' Any exception is swallowed, keeping whatever m_Height had reached.
    ''' </summary>
    Public Sub UpdateHeight()

        Try

            Dim RowHeight As Double
            Dim I As Integer
            Dim RowOld As Long = 0
            Dim ColOld As Long = 0

            Dim Height As Single = 0
            Dim Y As Single = 0

            For I = 1 To UBound(Cells)
                ' Only the first cell of each new row number is used, so the row's visibility and
                ' merge checks come from that cell's column.
                If RowOld <> Cells(I).Row Then
                    RowOld = Cells(I).Row
                    ColOld = Cells(I).Col
                    ' The Index lookup returns the array position of the first cell at this row
                    ' and column.
                    Dim vCell As Integer = GetMatrixProperty(RowOld, ColOld, CellProperty.Index)
                    ' And binds tighter than Or. With paging off, rows from the start row on
                    ' qualify; with paging on, only rows of the current page do, so 10 per page,
                    ' page 2 and start row 1 select rows 11 to 20.
                    If Cells(I).Row >= m_StartDrawRow And m_RowPerPage = 0 _
                         Or (Cells(I).Row >= m_StartDrawRow And Cells(I).Row > (m_CurrentPage - 1) * m_RowPerPage + m_StartDrawRow - 1 And Cells(I).Row <= m_RowPerPage * m_CurrentPage) Then

                        'Suche nach Cell - dann speichern
                        Dim gFont As Font
                        Dim dHeight As SizeF
                        gFont = GetFont()
                        dHeight = m_GDC.MeasureString("H", gFont)

                        gFont.Dispose()
                        gFont = GetFont(Cells(vCell).FontBold, False)
                        RowHeight = Math.Round(dHeight.Height * 1.2)
                        m_RowHeight = RowHeight

                        If Columns(ColOld).Visible And Not Cells(vCell).MergeLeft And Not Cells(vCell).MergeTop Then

                            If m_ColumnVisible Then
                                ' Rows are offset from the first row of the page. With the header
                                ' shown, row 11 on page 2 of 10 with start row 1 gives 11 - 1 - 10
                                ' + 1 = 1, one row height below TopPos, which leaves room for the
                                ' header.
                                Y = m_Top + RowHeight * (Cells(vCell).Row - m_StartDrawRow - (m_CurrentPage - 1) * m_RowPerPage + 1)
                            Else

                                ' Without a header the same row gives 0, so it starts at TopPos.
                                Y = m_Top + RowHeight * (Cells(vCell).Row - 1 - m_StartDrawRow - (m_CurrentPage - 1) * m_RowPerPage + 1)

                            End If

                            ' A cell merged downward spans its row merge distance plus itself,
                            ' capped at the last row. Distance 2 on row 9 of 10 gives 2 row
                            ' heights instead of 3.
                            If Cells(vCell).MergeBottom Then
                                If Cells(vCell).Row + Cells(vCell).RowMergeDistance <= m_Rows Then
                                    Height = RowHeight * (Cells(vCell).RowMergeDistance + 1)
                                Else
                                    Height = RowHeight * (m_Rows - Cells(vCell).Row + 1)
                                End If

                            Else
                                Height = RowHeight
                            End If

                            m_Height = CLng(Math.Round(Y + Height))
                        End If


                        gFont.Dispose()

                    End If

                End If

            Next

        Catch ex As Exception

        End Try


    End Sub


    ''' <summary>
    ''' Hit-tests a point against the stored cell edges and column edges, then raises MouseOver
    ''' every time. It raises MouseLeave for the previous cell when the row or column differs from
    ''' the last call. Errors are swallowed.
    ''' </summary>
    Public Sub OnMouseOver(ByVal x As Single, ByVal y As Single)

        Try

            Dim I As Integer
            Dim Row As Long = 0
            Dim Col As Long = 0

            For I = 1 To UBound(Cells)

                ' Only the vertical extent is compared, so this picks the row; the first cell
                ' whose top and bottom enclose y wins, and its column is only a fallback.
                If y >= Cells(I).Top And y <= Cells(I).Bottom Then
                    Row = Cells(I).Row
                    Col = Cells(I).Col
                    Exit For
                End If
            Next


            ' A column whose left and right enclose x overrides the column from the cell search;
            ' on overlap the lowest column index wins.
            For I = 1 To UBound(Columns)

                If x >= Columns(I).Left And x <= Columns(I).Right Then
                    Col = I
                    Exit For
                End If
            Next

            RaiseEvent MouseOver(Row, Col, x, y)


            If Row <> m_PrevRowSel Or Col <> m_PrevColSel Then
                RaiseEvent MouseLeave(m_PrevRowSel, m_PrevColSel)
                m_PrevRowSel = Row
                m_PrevColSel = Col
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears the selection, then sets RowSel and ColSel with the same two-step hit test as
    ''' OnMouseOver, ignoring rows above the start row. Both stay 0 when nothing is hit, and the
    ''' result is True unless an exception occurs.
    ''' </summary>
    Public Function OnMouseDown(ByVal x As Single, ByVal y As Single) As Boolean

        Try


            Dim I As Integer

            m_RowSel = 0
            m_ColSel = 0

            For I = 1 To UBound(Cells)

                If y >= Cells(I).Top And y <= Cells(I).Bottom And Cells(I).Row >= m_StartDrawRow Then
                    m_RowSel = Cells(I).Row
                    m_ColSel = Cells(I).Col
                    Exit For

                End If

            Next

            For I = 1 To UBound(Columns)

                If x >= Columns(I).Left And x <= Columns(I).Right Then


                    m_ColSel = I

                    Exit For

                End If
            Next


            ' Full-row selection switches on cell selection as well.
            If m_FullRowSelect Then
                m_Selectable = True
            End If


            Return True

        Catch ex As Exception
            Return False

        End Try


    End Function

    ''' <summary>
    ''' Returns the row of the first column-1 cell whose text equals Text, or 0 when none does.
    ''' </summary>
    Public Function FindRowItem(ByVal Text As String) As Long

        Dim I As Integer
        For I = 1 To UBound(Cells)
            If Cells(I).Col = 1 AndAlso Text = Cells(I).Text Then
                Return Cells(I).Row
            End If

        Next

    End Function

    ''' <summary>
    ''' Searches row 1 in the same way and returns the matching column, or 0.
    ''' </summary>
    Public Function FindColItem(ByVal Text As String) As Long

        Dim I As Integer
        For I = 1 To UBound(Cells)
            If Cells(I).Row = 1 AndAlso Text = Cells(I).Text Then
                Return Cells(I).Col
            End If

        Next


    End Function


#Region "Text"

    Private Function GetTextMatrix(ByVal Row As Long, ByVal Col As Long) As String
        For I = 1 To UBound(Cells)
            If Cells(I).Row = Row And Cells(I).Col = Col Then
                Return Cells(I).Text
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Stores Value in the matching cell, first reformatting it when the cell has a format string
    ''' and Value parses as a number. With format "0.00" and a period as decimal separator, "3.5" is
    ''' stored as "3.50", while "abc" is stored unchanged. Returns True even when no cell matches.
    ''' </summary>
    Private Function SetTextMatrix(ByVal Row As Long, ByVal col As Long, ByVal Value As String) As Boolean

        Try
            Dim I As Long

            I = 0

            For I = 1 To UBound(Cells)

                If Cells(I).Row = Row And Cells(I).Col = col Then

                    If Not Cells(I).FormatString = "" Then

                        If IsNumeric(Value) Then
                            Cells(I).Text = Format(CDbl(Value), Cells(I).FormatString)
                        Else
                            Cells(I).Text = Value
                        End If

                    Else
                        Cells(I).Text = Value
                    End If

                    ' Redraws only after the text is stored, so the cell is painted with its new
                    ' value.
                    If m_AutoDrawCell Then
                        DrawCell(Row, col, Nothing)
                    End If

                    Exit For

                End If

            Next

            Return True

        Catch ex As Exception
            Return False

        End Try


    End Function

#End Region

#Region "Get Set Property"

    ''' <summary>
    ''' Returns the chosen field of the first cell matching Row and Col as an Object, which the
    ''' typed properties convert on return. No match, or a property with no case here, gives
    ''' Nothing, which converts to the default value of the target type.
    ''' </summary>
    Private Function GetMatrixProperty(ByVal Row As Long, ByVal Col As Long, ByVal PropertyType As CellProperty) As Object

        For I = 1 To UBound(Cells)

            If Cells(I).Row = Row And Cells(I).Col = Col Then

                Select Case PropertyType

                    Case CellProperty.Text

                        Return Cells(I).Text

                    Case CellProperty.ColumnMergeDistance

                        Return Cells(I).ColumnMergeDistance

                    Case CellProperty.RowMergeDistance

                        Return Cells(I).RowMergeDistance

                    ' The array position, used by UpdateHeight to reach a cell directly.
                    Case CellProperty.Index
                        Return I

                    Case CellProperty.FontBold

                        Return Cells(I).FontBold

                    Case CellProperty.BackColorUserDefined

                        Return Cells(I).BackColorUserDefined

                    Case CellProperty.ForeColorUserDefined

                        Return Cells(I).ForeColorUserDefined

                    Case CellProperty.FontUnderline

                        Return Cells(I).FontUnderline

                    Case CellProperty.FormatString

                        Return Cells(I).FormatString

                    Case CellProperty.Border

                        Return Cells(I).Border

                    Case CellProperty.BorderColor

                        Return Cells(I).BorderColor


                End Select

                Exit For

            End If


        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Writes one field of the first cell matching Row and Col; for merge distances it also flags
    ''' the neighbouring cells the merge covers. No match leaves everything unchanged. PropertyValue
    ''' is late-bound, so it must convert to the field's type.
    ''' </summary>
    Private Sub SetMatrixProperty(ByVal Row As Long, ByVal Col As Long, ByVal PropertyType As CellProperty, ByVal PropertyValue As Object)

        For I As Long = 1 To UBound(Cells)

            If Cells(I).Row = Row And Cells(I).Col = Col Then

                Select Case PropertyType

                    Case CellProperty.ColumnMergeDistance

                        ' A distance of 0 or less is ignored, leaving any earlier merge settings
                        ' in place.
                        If PropertyValue <= 0 Then Exit Select

                        Cells(I).ColumnMergeDistance = PropertyValue
                        Cells(I).MergeRight = True

                        ' Relies on a row's cells being consecutive in Cells, as AddItem lays them
                        ' out: an anchor at index 4 with distance 2 marks indices 5 and 6
                        ' MergeLeft. The column check keeps cells of lower columns from being
                        ' marked.
                        For j As Long = I + 1 To I + PropertyValue

                            If j <= UBound(Cells) AndAlso Cells(j).Col >= Cells(I).Col Then
                                Cells(j).MergeLeft = True
                            End If

                        Next


                    Case CellProperty.RowMergeDistance

                        If PropertyValue <= 0 Then Exit Select

                        Cells(I).RowMergeDistance = PropertyValue
                        Cells(I).MergeBottom = True

                        ' Steps by the column count to reach the same column in the following
                        ' rows, which holds for the row-by-row layout AddItem creates. With 3
                        ' columns, an anchor at index 2 with distance 2 marks indices 5 and 8
                        ' MergeTop.
                        For j As Long = I + UBound(Columns) To I + UBound(Columns) * PropertyValue Step UBound(Columns)
                            If j <= UBound(Cells) Then
                                Cells(j).MergeTop = True
                            End If

                        Next

                        ' When the cell is already merged to the right, every other cell in the
                        ' rectangle spanning both distances is flagged MergeLeft and MergeTop.
                        ' This only happens if the column merge was set before the row merge.
                        If Cells(I).MergeRight Then

                            For j As Long = 1 To UBound(Cells)

                                If Cells(j).Col <= Cells(I).Col + Cells(I).ColumnMergeDistance _
                                   And Cells(j).Col >= Cells(I).Col _
                                   And Cells(j).Row <= Cells(I).Row + Cells(I).RowMergeDistance _
                                   And Cells(j).Row >= Cells(I).Row _
                                   And j <> I _
                                   And j <= UBound(Cells) Then


                                    If Not Cells(j).MergeLeft Then
                                        Cells(j).MergeLeft = True

                                    End If

                                    If Not Cells(j).MergeTop Then
                                        Cells(j).MergeTop = True
                                    End If
                                End If
                            Next

                        End If


                    Case CellProperty.FontBold
                        Cells(I).FontBold = PropertyValue

                    Case CellProperty.BackColorUserDefined

                        Cells(I).BackColorUserDefined = PropertyValue

                    Case CellProperty.ForeColorUserDefined

                        Cells(I).ForeColorUserDefined = PropertyValue

                    Case CellProperty.FontUnderline

                        Cells(I).FontUnderline = PropertyValue

                    Case CellProperty.FormatString

                        Cells(I).FormatString = PropertyValue

                    Case CellProperty.Border

                        Cells(I).Border = PropertyValue

                    Case CellProperty.BorderColor

                        Cells(I).BorderColor = PropertyValue


                End Select

                Exit For

            End If


        Next

    End Sub


#End Region

#Region "BackColor"

    Private Function GetBackColorMatrix(ByVal Row As Long, ByVal Col As Long) As Color

        For I As Long = 1 To UBound(Cells)

            If Cells(I).Row = Row And Cells(I).Col = Col Then
                Return Cells(I).BackColor
            End If

        Next

        Return m_BackColor


    End Function

    ''' <summary>
    ''' Marks the color as user defined, and returns True whether or not a cell matched.
    ''' </summary>
    Private Function SetBackColorMatrix(ByVal Row As Long, ByVal Col As Long, ByVal Value As Color) As Boolean

        Try
            Dim I As Long

            I = 0

            For I = 1 To UBound(Cells)

                If Cells(I).Row = Row And Cells(I).Col = Col Then
                    Cells(I).BackColor = Value
                    Cells(I).BackColorUserDefined = True

                    Exit For
                End If

            Next

            Return True
        Catch ex As Exception
            Return False

        End Try
    End Function


#End Region

#Region "TextAlign"
    ''' <summary>
    ''' An unknown cell returns the default TextAlign value.
    ''' </summary>
    Private Function GetTextAlignMatrix(ByVal Row As Long, ByVal Col As Long) As TextAlign
        Dim rAlign As TextAlign
        For I As Long = 1 To UBound(Cells)

            If Cells(I).Row = Row And Cells(I).Col = Col Then

                rAlign = Cells(I).TextAlign

                Exit For

            End If

        Next

        Return rAlign
    End Function

    Private Sub SetTextAlignMatrix(ByVal Row As Long, ByVal col As Long, ByVal Value As TextAlign)

        For I As Long = 1 To UBound(Cells)

            If Cells(I).Row = Row And Cells(I).Col = col Then

                Cells(I).TextAlign = Value

                Exit For

            End If

        Next

    End Sub

#End Region

    ''' <summary>
    ''' Sets the arrow symbol and its color on the first matching cell; an unknown cell is ignored.
    ''' </summary>
    Public Sub SetSymbolMatrix(ByVal Row As Long, ByVal col As Long, ByVal SymbolType As SymbolTypes, ByVal SymbolColor As Color)

        For I As Long = 1 To UBound(Cells)

            If Cells(I).Row = Row And Cells(I).Col = col Then

                Cells(I).SymbolType = SymbolType
                Cells(I).SymbolColor = SymbolColor

                Exit For

            End If

        Next

    End Sub

    ''' <summary>
    ''' Builds a new Font from FontName and FontSize with the requested bold and underline styles on
    ''' each call. The caller owns the font and must dispose it, as the callers in this class do
    ''' after use.
    ''' </summary>
    Private Function GetFont(Optional ByVal Bold As Boolean = False, Optional ByVal Underline As Boolean = False) As Font

        Dim NewFont As Font

        If Bold And Underline Then
            NewFont = New Font(m_FontName, CSng(m_FontSize), FontStyle.Bold Or FontStyle.Underline)
        ElseIf Bold Then
            NewFont = New Font(m_FontName, CSng(m_FontSize), FontStyle.Bold)
        ElseIf Underline Then
            NewFont = New Font(m_FontName, CSng(m_FontSize), FontStyle.Underline)
        Else
            NewFont = New Font(m_FontName, CSng(m_FontSize), FontStyle.Regular)
        End If

        Return NewFont

    End Function

#End Region


End Class
