''' <summary>
''' The model behind Grid: columns and rows of GridCells. Grid shows it in virtual mode, reading
''' values and colours through GetValue, Item and TextMatrixBackColor, and follows its events.
''' Row and column indexes start at 0; a cell outside the table reads as "" with empty colours,
''' and a write to it is ignored.
''' </summary>
Public Class GridTable

    Public Event Cleared()
    Public Event ColumnAdded(ByVal e As GridColumn)
    Public Event ItemChanged(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal Value As String)
    Public Event RowAdded(ByVal RowIndex As Integer)

    Private ReadOnly Columns As New List(Of GridColumn)
    Private ReadOnly Rows As New List(Of GridRow)

    Public Sub Clear()
        Columns.Clear()
        Rows.Clear()
        RaiseEvent Cleared()
    End Sub

    ''' <summary>
    ''' Adds a column with one new cell in every existing row; its cells take its colours.
    ''' </summary>
    Public Function AddColumn(ByVal Text As String) As GridColumn
        Dim oColumn As New GridColumn With {.Text = Text}
        For Each oRow As GridRow In Rows
            Dim oCell As New GridCell With {.ForeColor = oColumn.ForeColor, .BackColor = oColumn.BackColor}
            oRow.Items.Add(oCell)
            oColumn.Items.Add(oCell)
        Next
        Columns.Add(oColumn)
        RaiseEvent ColumnAdded(oColumn)
        Return oColumn
    End Function

    ''' <summary>
    ''' Appends a row with one empty cell per column and returns its index.
    ''' </summary>
    Public Function AddRow() As Integer
        Dim oRow As New GridRow
        For Each oColumn As GridColumn In Columns
            Dim oCell As New GridCell With {.ForeColor = oColumn.ForeColor, .BackColor = oColumn.BackColor}
            oRow.Items.Add(oCell)
            oColumn.Items.Add(oCell)
        Next
        Rows.Add(oRow)
        RaiseEvent RowAdded(Rows.Count - 1)
        Return Rows.Count - 1
    End Function

    Private Function GetCell(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As GridCell
        If RowIndex < 0 OrElse RowIndex >= Rows.Count Then Return Nothing
        If ColumnIndex < 0 OrElse ColumnIndex >= Rows(RowIndex).Items.Count Then Return Nothing
        Return Rows(RowIndex).Items(ColumnIndex)
    End Function

    Public Sub SetValue(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal Value As String)
        Dim oCell As GridCell = GetCell(RowIndex, ColumnIndex)
        If oCell Is Nothing Then Exit Sub
        oCell.Value = Value
        RaiseEvent ItemChanged(RowIndex, ColumnIndex, Value)
    End Sub

    Public Function GetValue(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As String
        Dim oCell As GridCell = GetCell(RowIndex, ColumnIndex)
        Return If(oCell Is Nothing, "", oCell.Value)
    End Function

    ''' <summary>
    ''' The cell's text colour; setting it repaints the cell through ItemChanged.
    ''' </summary>
    Public Property Item(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Color
        Get
            Dim oCell As GridCell = GetCell(RowIndex, ColumnIndex)
            Return If(oCell Is Nothing, Color.Empty, oCell.ForeColor)
        End Get
        Set(ByVal value As Color)
            Dim oCell As GridCell = GetCell(RowIndex, ColumnIndex)
            If oCell Is Nothing Then Exit Property
            oCell.ForeColor = value
            RaiseEvent ItemChanged(RowIndex, ColumnIndex, oCell.Value)
        End Set
    End Property

    Public Property TextMatrixBackColor(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Color
        Get
            Dim oCell As GridCell = GetCell(RowIndex, ColumnIndex)
            Return If(oCell Is Nothing, Color.Empty, oCell.BackColor)
        End Get
        Set(ByVal value As Color)
            Dim oCell As GridCell = GetCell(RowIndex, ColumnIndex)
            If oCell Is Nothing Then Exit Property
            oCell.BackColor = value
            RaiseEvent ItemChanged(RowIndex, ColumnIndex, oCell.Value)
        End Set
    End Property

    ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses: the text colour of a cell, and the
    ' back colour of every cell of a row.
    Public Property TextMatrixForeColor(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Color
        Get
            Return Item(RowIndex, ColumnIndex)
        End Get
        Set(ByVal value As Color)
            Item(RowIndex, ColumnIndex) = value
        End Set
    End Property

    Public WriteOnly Property RowBackColor(ByVal RowIndex As Integer) As Color
        Set(ByVal value As Color)
            If RowIndex < 0 OrElse RowIndex >= Rows.Count Then Exit Property
            For c As Integer = 0 To Rows(RowIndex).Items.Count - 1
                TextMatrixBackColor(RowIndex, c) = value
            Next
        End Set
    End Property

End Class
