''' <summary>
''' Shows GridMatrix data in DataGridView1, which runs in virtual mode: the grid asks for each
''' cell's text through CellValueNeeded and for its colours through CellFormatting, and both read
''' GridMatrix by row and column. When GridMatrix raises Cleared, ColumnAdded, RowAdded or
''' ItemChanged, the matching handler uses Invoke to run a Grid* method on the control's thread,
''' which clears the grid, adds a column or row, or invalidates one cell so it is read again. Events
''' raised before the control's handle exists are dropped. Load styles the headers and rows, and
''' timer ticks recolour random cells.
''' </summary>
Public Class Grid
    Public Enum TextAlign
        [Left] = 0
        [Center] = 1
        [Right] = 2
    End Enum
    ''' <summary>
    ''' Set by NewRowNeeded and cleared by the next RowsAdded, so numberOfRows grows only for rows
    ''' the grid itself asked for.
    ''' </summary>
    Private newRowNeeded As Boolean
    Private Const initialValue As Integer = (-1)
    Private Const initialSize As Integer = 1000
    Private numberOfRows As Integer = initialSize
    ''' <summary>
    ''' Because the field is WithEvents, the Handles clauses below stay bound to whichever GridTable
    ''' the field currently holds.
    ''' </summary>
    Private WithEvents _GridMatrix As New GridTable

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Matrix Data Functions"

    ''' <summary>
    ''' These delegates let Invoke call the Grid* methods on the control's thread.
    ''' </summary>
    Public Delegate Sub GridClearedHandler()
    Public Delegate Sub GridRowAddedHandler(ByVal RowIndex As Integer)
    Public Delegate Sub GridColumnAddedHandler(ByVal e As GridColumn)
    Public Delegate Sub GridInvalidateCellHandler(ByVal ColumnIndex As Integer, ByVal RowIndex As Integer)
#End Region

    Public Property GridMatrix() As GridTable
        Get
            Return _GridMatrix
        End Get
        Set(ByVal value As GridTable)
            ' Assigning a WithEvents field detaches the handlers from the old table and attaches
            ' them to the new one. This assignment does not clear or refill DataGridView1.
            _GridMatrix = value
        End Set
    End Property
#Region "Upload to Excel"
    Private Sub CreateExcel()
    End Sub

    Public Function ExportToExcel(ByVal Filename As String) As Boolean
        Try
        Catch ex As Exception
        End Try
        Return True
    End Function
#End Region

#Region "Events"
    ''' <summary>
    ''' Builds a second grid at run time, 300 by 200. ColumnCount = 4 creates four unnamed columns,
    ''' and the two Add calls append two more, giving six columns.
    ''' </summary>
    Private Sub InitializeDataGridView()

        DataGridView2 = New DataGridView()
        Me.Controls.Add(DataGridView2)
        DataGridView2.Size = New Size(300, 200)

        DataGridView2.ColumnCount = 4

        Dim newCellStyle As DataGridViewCellStyle
        newCellStyle = New DataGridViewCellStyle()
        newCellStyle.BackColor = Color.Aqua
        newCellStyle.Font = New Font("Verdana", 10, FontStyle.Bold)
        DataGridView2.ColumnHeadersDefaultCellStyle = newCellStyle
        DataGridView2.Columns.Add("Test1", "Test1")
        DataGridView2.Columns.Add("Test2", "Test2")
    End Sub

    Private Sub Grid_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitializeDataGridView()
        ' This is the grid's own style object, so the changes take effect directly. Setting the
        ' local to Nothing only drops the reference.
        Dim styleHeader As DataGridViewCellStyle = DataGridView1.ColumnHeadersDefaultCellStyle
        styleHeader.BackColor = Color.Blue
        styleHeader.ForeColor = Color.White
        styleHeader.Font = New Font(DataGridView1.Font, FontStyle.Bold)
        styleHeader.Alignment = DataGridViewContentAlignment.MiddleCenter
        styleHeader = Nothing

        Dim styleHeaderRow As DataGridViewCellStyle = DataGridView1.RowHeadersDefaultCellStyle
        styleHeaderRow.BackColor = Color.Blue
        styleHeaderRow = Nothing

        With DataGridView1
            'Put the cells only as fast as the user needs them. 
            'Increases loading performance and avoids cells to be copied to each row (very time consuming)
            .VirtualMode = True

            'Let's make it look a little nicer
            .AllowUserToDeleteRows = False

            'Optional- not really needed but looks better for the headers:
            .ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            .RowHeadersWidth = 10

            'Optional- not really needed but looks better for the cells body. We want to have the “Black Screen” with “Amber Font” look.

            .RowsDefaultCellStyle.BackColor = Color.Black
            .RowsDefaultCellStyle.ForeColor = Color.Yellow
            'since we are at it... “Classic” font is a must: 
            .RowsDefaultCellStyle.Font = New Font("Tahoma", 8, FontStyle.Regular)

            ' This fixes the 10-pixel row header width set above.
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

            ' Users cannot start editing a cell, so no user edits reach CellValuePushed.
            .EditMode = DataGridViewEditMode.EditProgrammatically  'for example


            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            .AllowUserToResizeRows = False
            ' Without the new-row entry, rows reach the grid only through GridRowAdded.
            .AllowUserToAddRows = False

        End With
    End Sub
    ''' <summary>
    ''' GridMatrix.Item holds a Color for each cell and is read as the text colour.
    ''' TextMatrixBackColor supplies the back colour. Both take the row first and then the column,
    ''' and a colour is assigned only when it differs.
    ''' </summary>
    Private Sub DataGridView1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        Dim doingEvent As Boolean = False
        If e.CellStyle.ForeColor <> GridMatrix.Item(e.RowIndex, e.ColumnIndex) Then
            e.CellStyle.ForeColor = GridMatrix.Item(e.RowIndex, e.ColumnIndex)
        End If
        If e.CellStyle.BackColor <> GridMatrix.TextMatrixBackColor(e.RowIndex, e.ColumnIndex) Then
            e.CellStyle.BackColor = GridMatrix.TextMatrixBackColor(e.RowIndex, e.ColumnIndex)
        End If
    End Sub

    ''' <summary>
    ''' Clears any error text on the row before the new-row check.
    ''' </summary>
    Private Sub DataGridView1_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        DataGridView1.Rows(e.RowIndex).ErrorText = ""
        If DataGridView1.Rows(e.RowIndex).IsNewRow Then Exit Sub
    End Sub


    ''' <summary>
    ''' In virtual mode the grid stores no values; each value it displays comes from
    ''' GridMatrix.GetValue when the grid needs it.
    ''' </summary>
    Private Sub DataGridView1_CellValueNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles DataGridView1.CellValueNeeded
        e.Value = GridMatrix.GetValue(e.RowIndex, e.ColumnIndex)
    End Sub

    Private Sub DataGridView1_CellValuePushed(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles DataGridView1.CellValuePushed
        ' The cells are virtual; therefore, we do not do anything here.
    End Sub

    Private Sub DataGridView1_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DataGridView1.EditingControlShowing

    End Sub

    Private Sub DataGridView1_NewRowNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView1.NewRowNeeded
        newRowNeeded = True
    End Sub

    Private Sub DataGridView1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles DataGridView1.Paint

    End Sub

    ''' <summary>
    ''' Only a RowsAdded that follows a NewRowNeeded counts toward numberOfRows.
    ''' </summary>
    Private Sub DataGridView1_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridView1.RowsAdded
        If newRowNeeded Then
            newRowNeeded = False
            numberOfRows = numberOfRows + 1
        End If

    End Sub
#End Region

#Region "Back Color and Fore Ocolor"
#End Region

    ''' <summary>
    ''' Invoke is synchronous, so the thread that raised Cleared waits until GridCleared has
    ''' finished on the control's thread.
    ''' </summary>
    Private Sub _GridMatrix_Cleared() Handles _GridMatrix.Cleared
        If Me.IsHandleCreated Then
            Me.Invoke(New GridClearedHandler(AddressOf GridCleared))
        End If
    End Sub
    Private Sub _Data_ColumnAdded(ByVal e As GridColumn) Handles _GridMatrix.ColumnAdded
        If Me.IsHandleCreated Then
            Me.Invoke(New GridColumnAddedHandler(AddressOf GridColumnAdded), e)
        End If
    End Sub
    ''' <summary>
    ''' The column's Text serves as both the column name and the header text; the other GridColumn
    ''' properties are not applied here.
    ''' </summary>
    Private Sub GridColumnAdded(ByVal e As GridColumn)
        If DataGridView1 IsNot Nothing Then
            DataGridView1.Columns.Add(e.Text, e.Text)
        End If
    End Sub
    Private Sub GridCleared()
        If DataGridView1 IsNot Nothing Then
            ' Rows are cleared before columns.
            DataGridView1.Rows.Clear()
            DataGridView1.Columns.Clear()
        End If
    End Sub
    ''' <summary>
    ''' The row index and column index are swapped here because InvalidateCell takes the column
    ''' first. After invalidation, CellFormatting and CellValueNeeded read the cell again.
    ''' </summary>
    Private Sub _Data_ItemChanged(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal Value As String) Handles _GridMatrix.ItemChanged
        If Me.IsHandleCreated Then
            Me.Invoke(New GridInvalidateCellHandler(AddressOf GridInvalidateCell), ColumnIndex, RowIndex)
        End If
    End Sub
    Private Sub GridInvalidateCell(ByVal ColumnIndex As Integer, ByVal RowIndex As Integer)
        If DataGridView1 IsNot Nothing Then
            DataGridView1.InvalidateCell(ColumnIndex, RowIndex)
        End If
    End Sub
    Private Sub _Data_RowAdded(ByVal RowIndex As Integer) Handles _GridMatrix.RowAdded
        If Me.IsHandleCreated Then
            Me.Invoke(New GridRowAddedHandler(AddressOf GridRowAdded), RowIndex)
        End If
    End Sub
    ''' <summary>
    ''' AddCopy adds a row that copies the format of the row at RowIndex, and the new row's values
    ''' still come from CellValueNeeded. The flag is turned off again so users still cannot add
    ''' rows.
    ''' </summary>
    Private Sub GridRowAdded(ByVal RowIndex As Integer)
        If DataGridView1 IsNot Nothing Then
            DataGridView1.AllowUserToAddRows = True
            DataGridView1.Rows.AddCopy(RowIndex)
            DataGridView1.AllowUserToAddRows = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Timer1.Start()
    End Sub
    Private cnt As Integer

    ''' <summary>
    ''' Next excludes its upper bound, so X is 1 to 99 and Y is 1 to 4, giving row 0 to 98 and
    ''' column 0 to 3. The colour cycles with cnt: 1 gives Yellow, 2 gives Red, and 3 gives Green.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim clr As Color
        Dim X As Integer
        Dim Y As Integer
        Dim RND As New System.Random
        X = RND.Next(1, 100)
        Y = RND.Next(1, 5)
        RND.Next(1, 3)
        cnt = cnt + 1
        Select Case (cnt Mod 3)
            Case 0
                clr = Color.Green
            Case 1
                clr = Color.Yellow
            Case Else
                clr = Color.Red
        End Select

        ' X is passed as the row and Y as the column.
        GridSetTextColor(X - 1, Y - 1, clr)
    End Sub
End Class

Partial Class Grid
    ''' <summary>
    ''' Sets the text colour of one cell of GridMatrix; the grid repaints it.
    ''' </summary>
    Public Sub GridSetTextColor(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer, ByVal TextColor As Color)
        ' This is the same per-cell Color that CellFormatting applies as ForeColor.
        GridMatrix.Item(RowIndex, ColumnIndex) = TextColor
    End Sub
End Class
