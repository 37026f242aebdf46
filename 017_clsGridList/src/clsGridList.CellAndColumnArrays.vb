' Holds the per-cell and per-column state of the grid in two arrays. Each array starts with one
' element at index 0, and the grid's loops run from 1, so real cells and columns are numbered from
' 1 and UBound gives their count. Each cell records its Row and Col, text and styling, merge flags
' and distances, and the edges that mouse hit-testing reads back. Each column records its header
' text, width, colors, alignment, visibility, header merge distance and the edges that layout
' stores.
Partial Public Class clsGridList

    Private Cells() As CellStruct = New CellStruct(0) {}
    Private Columns() As ColumnStruct = New ColumnStruct(0) {}

    Private Structure CellStruct

        Dim Width As Long
        Dim Row As Long
        Dim Col As Long
        Dim Text As String
        Dim FontBold As Boolean
        Dim FontUnderline As Boolean
        Dim ForeColor As Color
        Dim BackColor As Color
        Dim Border As Boolean
        Dim BorderColor As Color
        Dim BackColorUserDefined As Boolean
        Dim ForeColorUserDefined As Boolean
        Dim FormatString As String
        Dim SymbolType As SymbolTypes
        Dim SymbolColor As Color
        Dim left As Single
        Dim right As Single
        Dim top As Single
        Dim bottom As Single
        Dim TextAlign As TextAlign
        Dim MergeLeft As Boolean
        Dim MergeTop As Boolean
        Dim MergeRight As Boolean
        Dim MergeBottom As Boolean
        Dim ColumnMergeDistance As Integer
        Dim RowMergeDistance As Integer

    End Structure

    Private Structure ColumnStruct

        Dim Text As String
        Dim Width As Single
        Dim Height As Single
        Dim ForeColor As Color
        Dim BackColor As Color
        Dim left As Single
        Dim right As Single
        Dim top As Single
        Dim bottom As Single
        Dim TextAlign As TextAlign
        Dim Visible As Boolean
        Dim ColumnMergeDistance As Integer
        Dim Merged As Boolean
        Dim CellWidth As Single
        Dim FontBold As Boolean
        Dim FontUnderline As Boolean


    End Structure

End Class
