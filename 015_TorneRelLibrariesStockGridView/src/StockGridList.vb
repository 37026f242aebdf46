' Owner-drawn grid that paints onto a PictureBox. Cells are stored column by column: each
' clsColumn in Columns holds an Items list, and row i is the i-th item of every column. The Matrix
' properties turn grid row and column numbers into list indexes by subtracting StepFirstRow and
' StepFirstCol, and any row below StepFirstRow addresses the column header. Sorting never moves
' items; it rewrites ItemsSort, the display order of item indexes. ListColumnName is the display
' order of columns, and the mouse handlers hit-test it through each column's and item's RectTemp
' to drag-swap columns, resize column edges, select rows and sort on a header click. Scroll bars
' and background workers change StartRow, _LeftPost and ItemsSort and then repaint the PictureBox
' through Invoke.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Threading
Imports System.Text


Partial Public Class StockGridList

    ''' <summary>
    ''' MouseLeave is raised with the OverRow and OverCol of the cell the pointer has left, just
    ''' before MouseOver reports the new one. MouseOver reports the header as row 0.
    ''' </summary>
    Public Event MouseLeave(ByVal Row As Long, ByVal Col As Long)
    Public Event MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single)
    Public Event CustomDraw(ByVal Row As Integer, ByVal Col As Integer, ByVal Rect As System.Drawing.Rectangle, ByRef G As System.Drawing.Graphics)
    Public Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' SortProcess raises this after it rebuilds ItemsSort and before it refreshes the PictureBox,
    ''' so handlers see the new order but not yet the repainted grid.
    ''' </summary>
    Public Event CurrentSortColumnSuccess()

#Region "Standar Properties"
    ''' <summary>
    ''' Declared WithEvents so that assigning a box through the PictureBox property hooks the
    ''' MouseDown, MouseMove, MouseUp, MouseLeave and Resize handlers below to it.
    ''' </summary>
    Private WithEvents _PictureBox As PictureBox
    Public ColumnHeaderVisible As Boolean = True
    ''' <summary>
    ''' HScrollbarProcess treats LeftPosition minus _LeftPost as the full drawn width of the columns
    ''' when it decides whether the horizontal bar is needed.
    ''' </summary>
    Private LeftPosition As Integer = 0
    ''' <summary>
    ''' Horizontal scroll offset in pixels. HScorllBar_Scroll sets it to the negative of the bar's
    ''' value, so it is 0 or below while scrolling.
    ''' </summary>
    Private _LeftPost As Integer = 0
    Private _TopPost As Integer = 0
    ''' <summary>
    ''' VScrollBarProcess stores the height in pixels of all data rows here: the row height times
    ''' the item count of the first column.
    ''' </summary>
    Private Y_Item As Integer = 0
    ''' <summary>
    ''' VScrollBarProcess takes this rectangle's Height as the header height and as the pixels per
    ''' scroll step. A zero height would make its Maximum calculation divide by zero.
    ''' </summary>
    Private LastRectTangle As Rectangle
    ''' <summary>
    ''' First display position drawn under the header. The vertical scroll bar and the mouse wheel
    ''' set it to the bar's Value, and VScrollBarProcess clamps it to the bar's Maximum.
    ''' </summary>
    Public StartRow As Integer = 0

    Dim brBG As SolidBrush
    Dim brFont As SolidBrush
    Dim Rect As Rectangle
    Dim Pen As Pen
    Dim FontString As Font
    Dim Format As New StringFormat
    Dim refItem As clsItem
    Dim S As SizeF
    Dim FontHeight As SizeF
    Dim TopOfCell As Integer
    Dim FontHeightPlusPadding As Integer
    ''' <summary>
    ''' Display order of rows: each entry is an index into every column's Items list. AddItem,
    ''' RemoveItem, the sort routines and UnSorted keep one entry per item, and hit-testing walks it
    ''' to find rows.
    ''' </summary>
    Public ItemsSort As New List(Of Integer)
    Dim DrawPolygon As Boolean
    Public PaddingColumn As Single = 6

    ''' <summary>
    ''' Field initializers run in declaration order, so TopPos reads _TopPost after it has already
    ''' been set to 0. HScrollbarProcess resets TempLeftPos to 0 when it hides the bar.
    ''' </summary>
    Dim TempTopPos As Integer = TopPos
    Dim TempLeftPos As Integer = _LeftPost

#End Region

    Public Property ColumnBorder3D As System.Windows.Forms.Border3DStyle = Border3DStyle.RaisedInner

    ''' <summary>
    ''' Storage order of the columns. Column numbers in the Matrix properties index this list, while
    ''' ListColumnName holds the order the user sees after swapping.
    ''' </summary>
    Public Property Columns() As List(Of clsColumn) = New List(Of clsColumn)

    Public Property PictureBox() As PictureBox
        Get
            Return _PictureBox
        End Get
        Set(ByVal value As PictureBox)
            _PictureBox = value
        End Set
    End Property

    Public Property Width() As Integer

    Public Property Height() As Integer

    ''' <summary>
    ''' Unlike the Matrix properties, Col here is a raw zero-based index into Columns and
    ''' StepFirstCol is not subtracted, so grid column 1 is ColumnVisible(0).
    ''' </summary>
    Default Public Property ColumnVisible(Col As Integer) As Boolean
        Get
            Return Columns(Col).Visible
        End Get
        Set(ByVal value As Boolean)
            Columns(Col).Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Row is a grid row number, so StepFirstRow is subtracted from it. Only columns in
    ''' ListColumnName that are currently visible get the item's Visible flag; hidden columns keep
    ''' their old value.
    ''' </summary>
    Public Sub RowVisible(Row As Integer, Optional ByVal Visible As Boolean = True)
        Dim TempItemIndex As Integer
        Try
            TempItemIndex = Row - StepFirstRow
            For Each Col As clsColumn In ListColumnName
                If Col.Visible Then
                    Col.Items(TempItemIndex).Visible = Visible
                End If
            Next
        Catch ex As Exception
            ' The exception is rethrown as a plain Exception carrying only the message, so callers
            ' cannot catch it by its original type.
            Throw New Exception(ex.Message.ToString)
        End Try
    End Sub

    Public Property ColumnBorder() As Boolean = True

    Public Property ColumnBorderColor() As System.Drawing.Color = Color.Blue

    Public Property CanSwapColumn() As Boolean = True

    Public Property CanResizeColumn() As Boolean = True

    Public Property CanSortByColumn() As Boolean = True

    ''' <summary>
    ''' Setting True creates each bar once, hidden, and adds it to PictureBox.Controls, so
    ''' PictureBox must be assigned first. Setting False leaves any bars already created in place.
    ''' Both bars start at placeholder positions; VScrollBarProcess and HScrollbarProcess size and
    ''' place them.
    ''' </summary>
    Public Property AutoScrollBar() As Boolean
        Get
            Return _AutoScrollBar
        End Get
        Set(ByVal Value As Boolean)
            _AutoScrollBar = Value
            If _AutoScrollBar Then
                If VScorllBar Is Nothing Then
                    VScorllBar = New System.Windows.Forms.VScrollBar()
                    VScorllBar.Location = New System.Drawing.Point(333, 154)
                    VScorllBar.Name = "VScrollBar1"
                    VScorllBar.Size = New System.Drawing.Size(16, 246)
                    VScorllBar.TabIndex = 1
                    ' With LargeChange at 1 a WinForms scroll bar can reach Value equal to
                    ' Maximum, so VScrollBarProcess can use the number of hidden rows directly as
                    ' Maximum.
                    VScorllBar.LargeChange = 1
                    VScorllBar.Minimum = 0
                    VScorllBar.Width = 18
                    VScorllBar.Visible = False
                    PictureBox.Controls.Add(VScorllBar)
                End If
                If HScorllBar Is Nothing Then
                    HScorllBar = New System.Windows.Forms.HScrollBar()
                    HScorllBar.Location = New System.Drawing.Point(333, 154)
                    HScorllBar.Name = "HScrollBar1"
                    HScorllBar.Size = New System.Drawing.Size(246, 16)
                    HScorllBar.TabIndex = 1
                    HScorllBar.Height = 18
                    HScorllBar.SmallChange = 20
                    ' A scroll bar's highest reachable Value is Maximum minus LargeChange plus 1.
                    ' HScrollbarProcess therefore adds LargeChange to Maximum: 300 pixels of
                    ' overflow gives a Maximum of 320, which reaches 301.
                    HScorllBar.LargeChange = 20
                    HScorllBar.Minimum = 0
                    HScorllBar.Visible = False
                    PictureBox.Controls.Add(HScorllBar)
                End If
            End If
        End Set
    End Property
    Private _AutoScrollBar As Boolean = False

    ''' <summary>
    ''' Reads and writes the same _LeftPost field that horizontal scrolling sets, so a value written
    ''' here is replaced at the next scroll or reset.
    ''' </summary>
    Public Property LeftPos() As Integer
        Get
            Return _LeftPost
        End Get
        Set(ByVal Value As Integer)
            _LeftPost = Value
        End Set
    End Property

    Public Property TopPos() As Integer
        Get
            Return _TopPost
        End Get
        Set(ByVal Value As Integer)
            _TopPost = Value
        End Set
    End Property

    ''' <summary>
    ''' FontName and FontSize are also used by RowHeight and by the drag label built in
    ''' InitialSwapColumn.
    ''' </summary>
    Public Property FontSize() As Integer = 12

    Public Property FontName() As String = "Comic Sans MS"

    Public Property BackColor() As Color = Color.Black

    Public Property PolygonColor() As Color = Color.Red

    Public Property FlashColor() As System.Drawing.Color = Color.LightBlue

    Public Property BorderColor() As System.Drawing.Color = Color.Gray

    Public Property FontColor() As Color = Color.Yellow

    ''' <summary>
    ''' Every Matrix property maps indexes the same way. With StepFirstRow and StepFirstCol at 1,
    ''' Row 0 Col 3 addresses the header of Columns(2), and Row 4 Col 3 addresses
    ''' Columns(2).Items(3). Indexes outside the lists throw.
    ''' </summary>
    Public Property ForeColorMatrix(Row As Integer, Col As Integer) As Color
        Get
            If (Row - StepFirstRow) < 0 Then
                Return Columns(Col - StepFirstCol).ForeColorMatrix
            Else
                Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).ForeColorMatrix
            End If
        End Get
        Set(ByVal Value As Color)
            If (Row - StepFirstRow) < 0 Then
                Columns(Col - StepFirstCol).ForeColorMatrix = Value
            Else
                Columns(Col - StepFirstCol).Items(Row - StepFirstRow).ForeColorMatrix = Value
            End If
        End Set
    End Property
    Private _ForeColorMatrix As Color = Color.Gray

    ''' <summary>
    ''' Flag kept on the header or the item for CustomDraw handling; the row-below-StepFirstRow rule
    ''' selects the header.
    ''' </summary>
    Public Property CustomDrawMatrix(Row As Integer, Col As Integer) As Boolean
        Get
            If (Row - StepFirstRow) < 0 Then
                Return Columns(Col - StepFirstCol).CustomDraw
            Else
                Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).CustomDraw
            End If
        End Get
        Set(ByVal Value As Boolean)
            If (Row - StepFirstRow) < 0 Then
                Columns(Col - StepFirstCol).CustomDraw = Value
            Else
                Columns(Col - StepFirstCol).Items(Row - StepFirstRow).CustomDraw = Value
            End If
        End Set
    End Property


    Public Property FontBoldMatrix(Row As Integer, Col As Integer) As Boolean
        Get
            If (Row - StepFirstRow) < 0 Then
                Return Columns(Col - StepFirstCol).FontBoldMatrix
            Else
                Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).FontBoldMatrix
            End If
        End Get
        Set(ByVal Value As Boolean)
            If (Row - StepFirstRow) < 0 Then
                Columns(Col - StepFirstCol).FontBoldMatrix = Value
            Else
                Columns(Col - StepFirstCol).Items(Row - StepFirstRow).FontBoldMatrix = Value
            End If
        End Set
    End Property


    Public Property CanSelectionRow() As Boolean = True

    Public Property SelectionColor() As Color = Color.Orange

    Public Property Border() As Boolean = True

    Public Property RowSel() As Integer

    Public Property ColSel() As Integer

    ''' <summary>
    ''' The setter marks the Value minus 1 columns to the right of the anchor as covered, in the
    ''' same row or in the header. For the header it also turns off sorting for the anchor and each
    ''' covered column. With StepFirstCol 1, Row 0 Col 2 Value 3 sets Columns(1).ColSpan to 3 and
    ''' flags Columns(2) and Columns(3). The span must end inside Columns. A later smaller Value
    ''' does not clear flags that were already set.
    ''' </summary>
    Public Property MergeColumnMatrix(Row As Integer, Col As Integer) As Integer
        Get
            If (Row - StepFirstRow) < 0 Then
                Return Columns(Col - StepFirstCol).ColSpan
            Else
                Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).ColSpan
            End If
        End Get

        Set(ByVal Value As Integer)
            If (Row - StepFirstRow) < 0 Then
                Columns(Col - StepFirstCol).ColSpan = Value
                Columns(Col - StepFirstCol).CanSort = False
                ' For Value 0 or 1 this loop does not run, so only ColSpan is stored.
                For i = 1 To Value - 1
                    Columns(Col - StepFirstCol + i).doMeargeCol = True
                    Columns(Col - StepFirstCol + i).CanSort = False
                Next
            Else
                Columns(Col - StepFirstCol).Items(Row - StepFirstRow).ColSpan = Value
                For i = 1 To Value - 1
                    Columns(Col - StepFirstCol + i).Items(Row - StepFirstRow).doMeargeCol = True
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter marks the Value minus 1 cells below the anchor as covered, in the anchor column
    ''' and in each column directly to its right that MergeColumnMatrix has flagged as merged. For
    ''' the header, the covered cells are the first data items: Value 2 marks Items(0). For a data
    ''' row r, Value 3 marks items r+1 and r+2.
    ''' </summary>
    Public Property MergeRowMatrix(Row As Integer, Col As Integer) As Integer
        Get
            If (Row - StepFirstRow) < 0 Then
                Return Columns(Col - StepFirstCol).RowSpan
            Else
                Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).RowSpan
            End If
        End Get

        Set(ByVal Value As Integer)
            Dim colTemp As clsColumn
            Dim idx As Integer
            If (Row - StepFirstRow) < 0 Then
                Columns(Col - StepFirstCol).RowSpan = Value
                For i = 1 To Value - 1
                    colTemp = Columns(Col - StepFirstCol)
                    colTemp.Items(i - 1).doMeargeRow = True
                    idx = 1
                    ' Walks right from the anchor and stops at the last column or at the first
                    ' column that is not flagged doMeargeCol. A row merge only spreads across a
                    ' column merge that already exists, so set MergeColumnMatrix before
                    ' MergeRowMatrix on the same anchor.
                    Do
                        If Columns.IndexOf(colTemp) <> Columns.Count - 1 Then
                            colTemp = Columns(Col - StepFirstCol + idx)
                            If colTemp.doMeargeCol Then

                                colTemp.Items(i - 1).doMeargeRow = True
                            End If
                        End If
                        idx = idx + 1
                    Loop While Columns.IndexOf(colTemp) <> Columns.Count - 1 AndAlso colTemp.doMeargeCol
                Next
            Else
                Columns(Col - StepFirstCol).Items(Row - StepFirstRow).RowSpan = Value
                For i = 1 To Value - 1
                    colTemp = Columns(Col - StepFirstCol)
                    colTemp.Items(Row - StepFirstRow + i).doMeargeRow = True
                    idx = 1
                    Do
                        If Columns.IndexOf(colTemp) <> Columns.Count - 1 Then
                            colTemp = Columns(Col - StepFirstCol + idx)
                            ' In a data row, the column-merge flag is read on the anchor row's
                            ' item, not on the column header.
                            If colTemp.Items(Row - StepFirstRow).doMeargeCol Then

                                colTemp.Items(Row - StepFirstRow + i).doMeargeRow = True
                            End If
                        End If
                        idx = idx + 1
                    Loop While Columns.IndexOf(colTemp) <> Columns.Count - 1 AndAlso colTemp.Items(Row - StepFirstRow).doMeargeCol
                Next
            End If
        End Set
    End Property

    Public Property TextUnderlineMatrix(Row As Integer, Col As Integer) As Boolean
        Get
            If (Row - StepFirstRow) < 0 Then
                Return Columns(Col - StepFirstCol).TextUnderlineMatrix
            Else
                Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).TextUnderlineMatrix
            End If
        End Get

        Set(ByVal Value As Boolean)
            If (Row - StepFirstRow) < 0 Then
                Columns(Col - StepFirstCol).TextUnderlineMatrix = Value
            Else
                Columns(Col - StepFirstCol).Items(Row - StepFirstRow).TextUnderlineMatrix = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Grid number of the first data row. With the default 1, row 0 is the header and row 1 is
    ''' Items(0). StepFirstCol does the same for columns.
    ''' </summary>
    Public Property StepFirstRow() As Integer = 1

    Public Property StepFirstCol() As Integer = 1

    ''' <summary>
    ''' Col is a grid column number, so StepFirstCol is subtracted before indexing Columns.
    ''' </summary>
    Public Property ColumnWidth(Col As Integer) As Integer
        Get
            Return Columns(Col - StepFirstCol).Width
        End Get

        Set(ByVal Value As Integer)
            Columns(Col - StepFirstCol).Width = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter builds a font from FontName and FontSize, returns its line height and disposes
    ''' the font through Using.
    ''' </summary>
    Public Property RowHeight() As Integer
        Get
            Using oFont As New Font(FontName, FontSize)
                Return oFont.Height
            End Using
        End Get
        Set(ByVal Value As Integer)
            _RowHeight = Value
        End Set
    End Property
    Private _RowHeight As Integer

    Public Property FormatStringMatrix(Row As Integer, Col As Integer) As String
        Get
            If (Row - StepFirstRow) < 0 Then
                Return Columns(Col - StepFirstCol).FormatStringMatrix
            Else
                Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).FormatStringMatrix

            End If
        End Get

        Set(ByVal Value As String)
            If (Row - StepFirstRow) < 0 Then
                Columns(Col - StepFirstCol).FormatStringMatrix = Value
            Else
                Columns(Col - StepFirstCol).Items(Row - StepFirstRow).FormatStringMatrix = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Item count of the first column plus StepFirstRow minus 1, which is the number of the last
    ''' data row. With StepFirstRow 1 and 10 items it returns 10. It throws when Columns is empty.
    ''' </summary>
    Public ReadOnly Property Rows() As Integer
        Get
            Return Columns(0).Items.Count + (StepFirstRow - 1)
        End Get
    End Property

    ''' <summary>
    ''' The raw count of Columns, with no StepFirstCol offset.
    ''' </summary>
    Public ReadOnly Property Cols() As Integer
        Get
            Return Columns.Count
        End Get
    End Property

    Public Property TextAlignMatrix(Row As Integer, Col As Integer) As TextAlign
        Get
            If (Row - StepFirstRow) < 0 Then
                Return Columns(Col - StepFirstCol).FontAlign
            Else
                Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).FontAlign
            End If
        End Get
        Set(ByVal Value As TextAlign)
            If (Row - StepFirstRow) < 0 Then
                Columns(Col - StepFirstCol).FontAlign = Value
            Else
                Columns(Col - StepFirstCol).Items(Row - StepFirstRow).FontAlign = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' row uses StepFirstRow. ItemsSort loses the entry holding the removed index and higher
    ''' indexes shift down by one, so it keeps matching the items.
    ''' </summary>
    Public Sub RemoveItem(ByVal row As Integer)
        For Each _clsColumn As clsColumn In Columns
            _clsColumn.Items.RemoveAt(row - StepFirstRow)
        Next
        ' List.Remove deletes the first entry whose value equals the removed index, wherever it
        ' sits in the order. With ItemsSort {2,0,3,1} and item index 1 removed, it becomes {2,0,3}
        ' and then {1,0,2} after the shift.
        ItemsSort.Remove(row - StepFirstRow)
        For i As Integer = 0 To ItemsSort.Count - 1
            If ItemsSort(i) > row - StepFirstRow Then ItemsSort(i) -= 1
        Next
    End Sub

    ''' <summary>
    ''' Columns and their headers stay. Only the items and the display order are emptied, so
    ''' CurrentColumnSort still points at its column.
    ''' </summary>
    Public Sub RemoveAllItem()
        For Each _clsColumn As clsColumn In Columns
            _clsColumn.Items.Clear()
        Next
        ItemsSort.Clear()
    End Sub

    Public Property BackColorMatrix(Row As Integer, Col As Integer) As Color
        Get
            If (Row - StepFirstRow) < 0 Then
                Return Columns(Col - StepFirstCol).BackColorMatrix
            Else
                Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).BackColorMatrix
            End If
        End Get
        Set(ByVal Value As Color)
            If (Row - StepFirstRow) < 0 Then
                Columns(Col - StepFirstCol).BackColorMatrix = Value
            Else
                Columns(Col - StepFirstCol).Items(Row - StepFirstRow).BackColorMatrix = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' For the header row this reads and writes the column's Name. GetColumnByName, SwapColumn,
    ''' InsertColumnByIndex and SetVisibleColumnByName all match on Name, so renaming a header
    ''' changes which column those lookups find.
    ''' </summary>
    Public Property TextMatrix(Row As Integer, Col As Integer) As String
        Get
            If (Row - StepFirstRow) < 0 Then
                Return Columns(Col - StepFirstCol).Name
            Else
                Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).Text
            End If
        End Get
        Set(ByVal Value As String)
            If (Row - StepFirstRow) < 0 Then
                Columns(Col - StepFirstCol).Name = Value
            Else
                Columns(Col - StepFirstCol).Items(Row - StepFirstRow).Text = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing for a header row, so FlashActive and FlashActiveBidOffVol pass Nothing when
    ''' they are given one.
    ''' </summary>
    Public ReadOnly Property GetItemMatrix(Row As Integer, Col As Integer) As clsItem
        Get
            If (Row - StepFirstRow) < 0 Then
                Return Nothing
            Else
                Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Adds an entry only when the key is new and the type is not Non. An existing key is not
    ''' updated, so to change an arrow call RemoveFlashArrow first. Any exception while adding is
    ''' swallowed.
    ''' </summary>
    Public Sub AddFlashArrow(ByVal strKey As String, ByVal FlashArrowType As FlashArrow, ByVal FlashArrowPosition As ArrowPosition)
        If Not dictFlashArrow.ContainsKey(strKey) AndAlso FlashArrowType <> FlashArrow.Non Then
            Try
                dictFlashArrow.Add(strKey, New ArrowItem)
                dictFlashArrow(strKey).oFlashArrow = FlashArrowType
                dictFlashArrow(strKey).oArrowPosition = FlashArrowPosition
            Catch ex As Exception

            End Try
        End If
    End Sub

    Public Sub RemoveFlashArrow(ByVal strKey As String)
        If dictFlashArrow.ContainsKey(strKey) Then
            dictFlashArrow.Remove(strKey)
        End If
    End Sub

    ''' <summary>
    ''' The new FlashActive object gets this grid and the cell's item. The grid keeps no reference
    ''' to it.
    ''' </summary>
    Public Sub FlashActive(ByVal Row As Integer, ByVal Col As Integer)
        Dim oFlashActive As New FlashActive(Me, GetItemMatrix(Row, Col))
    End Sub

    ''' <summary>
    ''' Same as FlashActive, but passes the interval and the flash colour on to
    ''' FlashActiveBidOffVol.
    ''' </summary>
    Public Sub FlashActiveBidOffVol(ByVal Row As Integer, ByVal Col As Integer, ByVal TimeInterval As Integer, ByVal FlashColor As Color)
        Dim oFlashActiveBidOffVol As New FlashActiveBidOffVol(Me, GetItemMatrix(Row, Col), TimeInterval, FlashColor)
    End Sub

    ''' <summary>
    ''' Arrow settings keyed by a string that the caller chooses.
    ''' </summary>
    Public dictFlashArrow As New Dictionary(Of String, ArrowItem)

    Public Property SortColor() As Color = Color.Orange

    Private oExportFileDialog As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' Pads the text to intPadSize characters. Left alignment pads on the right, and every other
    ''' alignment, Center included, pads on the left. For example "12.5" becomes 19 spaces followed
    ''' by "12.5". Text longer than intPadSize is returned unchanged.
    ''' </summary>
    Private Function NormalizeExportField(ByVal strText As String, Optional Alignment As TextAlign = TextAlign.Right, Optional intPadSize As Integer = 23) As String
        Select Case Alignment
            Case TextAlign.Right
                Return strText.PadLeft(intPadSize, CChar(" "))
            Case TextAlign.Left
                Return strText.PadRight(intPadSize, CChar(" "))
            Case TextAlign.Center
                Return strText.PadLeft(intPadSize, CChar(" "))
            Case Else
                Return strText.PadLeft(intPadSize, CChar(" "))
        End Select
    End Function
    ''' <summary>
    ''' Writes plain tab-separated, space-padded text to the chosen file under an .xls name. The
    ''' header line has only the visible columns, in display order. Data cells are written for each
    ''' column in ListColumnName, row by row in storage index order, so the current sort order does
    ''' not apply.
    ''' </summary>
    Public Sub ExportExcelFile()
        Dim oExportSB As New System.Text.StringBuilder
        Dim strText As String
        Dim oStream As System.IO.StreamWriter
        Dim intRow As Integer
        Dim oColumn As clsColumn
        Dim oItem As clsItem

        If oExportFileDialog Is Nothing Then oExportFileDialog = New SaveFileDialog
        With oExportFileDialog
            .DefaultExt = "xls"
            .Filter = "Excel files(*.xls)|*.xls"
            .Title = "Export Excel File"
            ' Clearing FileName before ShowDialog means a cancelled dialog leaves it empty, and
            ' the empty-name test below skips the export.
            .FileName = ""
            .ShowDialog()

            If .FileName <> "" Then
                Try
                    For Each oColumn In ListColumnName
                        If oColumn.Visible Then
                            strText = oColumn.Name.Trim
                            ' Commas are removed, so thousand separators are dropped, and the baht
                            ' sign is replaced by the word Baht.
                            strText = strText.Replace(",", "")
                            strText = strText.Replace("฿", "Baht")
                            oExportSB.Append(NormalizeExportField(strText, TextAlign.Right, 23)).Append(vbTab)
                        End If
                    Next

                    oExportSB.AppendLine()
                    ' With StepFirstRow at 1, Rows equals the item count, so intRow covers indexes
                    ' 0 to count minus 1. The Items.Count test skips any column that has fewer
                    ' items.
                    For intRow = 0 To Me.Rows - 1
                        For Each oColumn In ListColumnName
                            If intRow < oColumn.Items.Count Then
                                oItem = oColumn.Items(intRow)
                                strText = oItem.Text
                                strText = strText.Replace(",", "")
                                strText = strText.Replace("฿", "Baht")
                                oExportSB.Append(NormalizeExportField(strText, oItem.FontAlign, 23)).Append(vbTab)
                            End If
                        Next
                        oExportSB.AppendLine()
                    Next

                    ' The False argument overwrites an existing file instead of appending to it.
                    ' Any failure from here on is shown in a warning box.
                    oStream = New System.IO.StreamWriter(.FileName, False)
                    oStream.Write(oExportSB.ToString)

                    oStream.Close()
                    MessageBox.Show("Export process has completed.", .Title, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Alert Warning!", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                End Try
            End If
        End With
    End Sub
    ''' <summary>
    ''' Hit-tests the last painted rectangles and stores the cell in RowSel and ColSel, returning
    ''' True on a hit. A header hit gives RowSel 0 and ColSel equal to the storage index plus 1,
    ''' without StepFirstCol. Cells covered by a merge are skipped so that the anchor cell receives
    ''' the click. Returns False when nothing is hit.
    ''' </summary>
    Function OnMouseDown(X As Integer, Y As Integer) As Boolean
        For Each col As clsColumn In ListColumnName
            If col.Visible Then
                If col.doMeargeCol = False Then
                    If col.RectTemp.Contains(X, Y) Then
                        RowSel = 0
                        ColSel = Columns.IndexOf(col) + 1
                        Return True
                    End If
                End If

                ' Walks display positions from last to first and converts each one to an item
                ' index through ItemsSort.
                For i As Integer = ItemsSort.Count - 1 To 0 Step -1
                    Dim cellItem = col.Items(ItemsSort(i))
                    If cellItem.doMeargeCol = False AndAlso cellItem.doMeargeRow = False Then
                        If cellItem.RectTemp.Contains(X, Y) Then
                            RowSel = col.Items.IndexOf(cellItem) + StepFirstRow
                            ColSel = Columns.IndexOf(col) + StepFirstCol
                            Return True
                        End If
                    End If
                Next

            End If
        Next
        Return False

    End Function

#Region "Grid Matrix"

    ''' <summary>
    ''' GetCellLeft and GetCellTop return the position saved in RectTemp, which is where the cell
    ''' was last drawn.
    ''' </summary>
    Function GetCellLeft(Row As Integer, Col As Integer) As Integer
        If (Row - StepFirstRow) < 0 Then
            Return Columns(Col - StepFirstCol).RectTemp.X
        Else
            Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).RectTemp.X
        End If
    End Function

    Function GetCellTop(Row As Integer, Col As Integer) As Integer
        If (Row - StepFirstRow) < 0 Then
            Return Columns(Col - StepFirstCol).RectTemp.Y
        Else
            Return Columns(Col - StepFirstCol).Items(Row - StepFirstRow).RectTemp.Y
        End If
    End Function

    ''' <summary>
    ''' Invalidates the cell's last drawn rectangle without Invoke, so it must run on the
    ''' PictureBox's thread. It returns the default False.
    ''' </summary>
    Function DrawCell(Row As Integer, Col As Integer) As Boolean
        If (Row - StepFirstRow) < 0 Then
            PictureBox.Invalidate(Columns(Col - StepFirstCol).RectTemp)
        Else
            PictureBox.Invalidate(Columns(Col - StepFirstCol).Items(Row - StepFirstRow).RectTemp)

        End If
    End Function

    ''' <summary>
    ''' Safe to call from other threads: Invoke blocks the caller until the UI thread has
    ''' invalidated the rectangle. Errors, for example a PictureBox without a handle, are swallowed.
    ''' </summary>
    Function DrawCell(Item As clsItem) As Boolean
        Try
            If PictureBox.InvokeRequired Then
                PictureBox.Invoke(New PictureBoxInvalidateItem(AddressOf DrawCellCallBack), Item)
            Else
                PictureBox.Invalidate(Item.RectTemp)
            End If
        Catch ex As Exception

        End Try

    End Function

    Delegate Sub PictureBoxInvalidateItem(ByVal Item As clsItem)
    Sub DrawCellCallBack(ByVal Item As clsItem)
        PictureBox.Invalidate(Item.RectTemp)
    End Sub

    ''' <summary>
    ''' Same as the Row and Col overload, but marshals to the UI thread. For the header it binds
    ''' PictureBox.Invalidate's Rectangle overload to an Action.
    ''' </summary>
    Function DrawCell(Row As Integer, Col As Integer, G As Graphics) As Boolean
        If (Row - StepFirstRow) < 0 Then
            If PictureBox.InvokeRequired Then
                PictureBox.Invoke(New Action(Of Rectangle)(AddressOf PictureBox.Invalidate), Columns(Col - StepFirstCol).RectTemp)
            Else
                PictureBox.Invalidate(Columns(Col - StepFirstCol).RectTemp)
            End If
        Else
            If PictureBox.InvokeRequired Then
                PictureBox.Invoke(New PictureBoxInvalidateItem(AddressOf DrawCellCallBack), Columns(Col - StepFirstCol).Items(Row - StepFirstRow))
            Else
                PictureBox.Invalidate(Columns(Col - StepFirstCol).Items(Row - StepFirstRow).RectTemp)
            End If
        End If
    End Function


    ''' <summary>
    ''' The new column receives one blank item for each entry in ItemsSort, so every column keeps
    ''' the same item count. It is not added to ListColumnName, so it is not hit-tested, exported or
    ''' swapped until InitialEditColumn adds it. The other overloads follow the same steps.
    ''' </summary>
    Function AddColumn(NameColumn As String)
        Dim _clsColumn As New clsColumn
        _clsColumn.Name = NameColumn
        Columns.Add(_clsColumn)
        Dim TempItem As clsItem
        For i As Integer = 0 To ItemsSort.Count - 1
            TempItem = New clsItem
            _clsColumn.Items.Add(TempItem)
        Next
        Return True
    End Function

    Function AddColumn(NameColumn As String, Width As Integer)
        Dim _clsColumn As New clsColumn
        _clsColumn.Name = NameColumn
        _clsColumn.Width = Width
        Columns.Add(_clsColumn)
        Dim TempItem As clsItem
        For i As Integer = 0 To ItemsSort.Count - 1
            TempItem = New clsItem
            _clsColumn.Items.Add(TempItem)
        Next
        Return True
    End Function

    Function AddColumn(NameColumn As String, Width As Integer, ForeColor As Color)
        Dim _clsColumn As New clsColumn
        _clsColumn.Name = NameColumn
        _clsColumn.Width = Width
        _clsColumn.ForeColorMatrix = ForeColor
        Columns.Add(_clsColumn)
        Dim TempItem As clsItem
        For i As Integer = 0 To ItemsSort.Count - 1
            TempItem = New clsItem
            _clsColumn.Items.Add(TempItem)
        Next
        Return True
    End Function


    Function AddColumn(NameColumn As String, Width As Integer, ForeColor As Color, BackColor As Color)
        Dim _clsColumn As New clsColumn
        _clsColumn.Name = NameColumn
        _clsColumn.Width = Width
        _clsColumn.ForeColorMatrix = ForeColor
        _clsColumn.BackColorMatrix = BackColor
        Columns.Add(_clsColumn)
        Dim TempItem As clsItem
        For i As Integer = 0 To ItemsSort.Count - 1
            TempItem = New clsItem
            _clsColumn.Items.Add(TempItem)
        Next
        Return True
    End Function

    Function AddColumn(NameColumn As String, Width As Integer, ForeColor As Color, BackColor As Color, AlignFont As TextAlign)
        Dim _clsColumn As New clsColumn
        _clsColumn.Name = NameColumn
        _clsColumn.Width = Width
        _clsColumn.ForeColorMatrix = ForeColor
        _clsColumn.BackColorMatrix = BackColor
        _clsColumn.FontAlign = AlignFont
        Columns.Add(_clsColumn)
        Dim TempItem As clsItem
        For i As Integer = 0 To ItemsSort.Count - 1
            TempItem = New clsItem
            _clsColumn.Items.Add(TempItem)
        Next
        Return True
    End Function

    Function AddColumn(NameColumn As String, Width As Integer, Height As Integer, AlignFont As TextAlign)
        Dim _clsColumn As New clsColumn
        _clsColumn.Name = NameColumn
        _clsColumn.FontAlign = AlignFont
        _clsColumn.Width = Width
        Columns.Add(_clsColumn)
        Dim TempItem As clsItem
        For i As Integer = 0 To ItemsSort.Count - 1
            TempItem = New clsItem
            _clsColumn.Items.Add(TempItem)
        Next
        Return True
    End Function
    Function AddColumn(NameColumn As String, Width As Integer, AlignFont As TextAlign) As Boolean
        Dim _clsColumn As New clsColumn
        _clsColumn.FontAlign = AlignFont
        _clsColumn.Name = NameColumn
        _clsColumn.Width = Width
        Columns.Add(_clsColumn)
        Dim TempItem As clsItem
        For i As Integer = 0 To ItemsSort.Count - 1
            TempItem = New clsItem
            _clsColumn.Items.Add(TempItem)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Appends a blank item to every column and adds the new index at the end of ItemsSort, so the
    ''' new row shows last even under an active sort until the next sort rebuilds the order.
    ''' </summary>
    Public Function AddItem(Text As String) As Boolean
        Dim TempItem As clsItem
        For Each _clsColumn As clsColumn In Columns
            TempItem = New clsItem
            _clsColumn.Items.Add(TempItem)
        Next
        ItemsSort.Add(ItemsSort.Count)
    End Function

#End Region

#Region "Drap And Drop Column"

    ''' <summary>
    ''' Floating label that follows the mouse while a column is dragged. InitialSwapColumn creates
    ''' it once and stores the press X in its Tag.
    ''' </summary>
    Private LabelSymbol As System.Windows.Forms.Label
    Private WithEvents TimerDragDrop As System.Windows.Forms.Timer
    Dim doDragDrop As Boolean

    ''' <summary>
    ''' Each tick moves the label to the cursor. Before dragging starts, a held left button switches
    ''' to 10 ms polling, shows the label and sets doDragDrop. Once dragging, a Hand or IBeam cursor
    ''' ends it. If the button is no longer down before the drag begins, the timer stops and the
    ''' label is hidden.
    ''' </summary>
    Private Sub TimerDragDrop_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDragDrop.Tick
        LabelSymbol.Location = PictureBox.PointToClient(Control.MousePosition)
        If doDragDrop Then

            If Cursor.Current = Cursors.Hand OrElse Cursor.Current = Cursors.IBeam Then
                LabelSymbol.Text = ""
                TimerDragDrop.Enabled = False
                LabelSymbol.Visible = False
                TimerDragDrop.Interval = 300
                TimerDragDrop.Stop()
                doDragDrop = False
            End If
        ElseIf Control.MouseButtons = Windows.Forms.MouseButtons.Left Then
            TimerDragDrop.Enabled = True
            TimerDragDrop.Interval = 10
            LabelSymbol.Visible = True
            doDragDrop = True
        Else
            TimerDragDrop.Enabled = False
            TimerDragDrop.Interval = 300
            TimerDragDrop.Stop()
            LabelSymbol.Visible = False
        End If

    End Sub


#End Region

    ''' <summary>
    ''' The pair of columns chosen at mouse down for a resize. Nothing on one side means the grabbed
    ''' edge belongs to the first or the last column.
    ''' </summary>
    Dim ColumnLeftResize As clsColumn
    Dim ColumnRightResize As clsColumn
    ''' <summary>
    ''' Position in ItemsSort, that is a display position rather than an item index, of the selected
    ''' row; -1 means nothing is selected.
    ''' </summary>
    Public SelectionIndex As Integer = -1
    ''' <summary>
    ''' Walks ColumnResize from its end. A header hit starts either a column drag or a resize,
    ''' depending on the cursor that MouseMove last set. Otherwise, when row selection is allowed,
    ''' each column is searched for the item under the point.
    ''' </summary>
    Private Sub _PictureBox_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _PictureBox.MouseDown
        doDragDrop = False
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If ColumnResize.Count > 0 Then
                Dim _clsColumn As clsColumn
                For i As Integer = ColumnResize.Count - 1 To 0 Step -1
                    _clsColumn = ColumnResize(i)
                    If _clsColumn.RectTemp.Contains(e.X, e.Y) Then

                        ' The cursor acts as state: MouseMove sets VSplit over a resize zone and
                        ' Default elsewhere on a header.
                        If PictureBox.Cursor = Cursors.Default AndAlso _clsColumn.CanSwapColumn Then
                            'Process drap and drop column
                            'Initial LabelSymbol position : click down
                            'Draw when mouse_move
                            'Draw End when mouse_up
                            If CanSwapColumn = False Then Exit For

                            ' Only arms the drag. TimerDragDrop decides whether the button stays
                            ' down long enough for it to become one.
                            InitialSwapColumn(_clsColumn, e.X)
                            Exit Sub
                        ElseIf PictureBox.Cursor = Cursors.VSplit Then
                            'Process ReSize
                            doResizeColumn = True
                            MouseDownResizeColumn = e.X
                            ' The first column has no left resize zone, so grabbing it always
                            ' widens or narrows that column alone.
                            If ColumnResize.IndexOf(_clsColumn) = 0 Then
                                ColumnLeftResize = Nothing
                                ColumnRightResize = _clsColumn
                                Exit Sub
                            End If

                            ' For the last column the nearer edge decides. Near its left edge the
                            ' previous column is resized; near its right edge the column itself
                            ' is. For example, with X 500 and width 100, a press at 505 is 5 from
                            ' the left edge and 95 from the right, so the previous column changes.
                            If (ColumnResize.IndexOf(_clsColumn) + 1) = ColumnResize.Count Then

                                If Math.Abs(_clsColumn.RectTemp.X - CInt(e.X)) < Math.Abs(_clsColumn.RectTemp.X + _clsColumn.RectTemp.Width - e.X) Then
                                    ColumnLeftResize = ColumnResize(ColumnResize.IndexOf(_clsColumn) - 1)
                                    ColumnRightResize = _clsColumn
                                Else
                                    ColumnLeftResize = _clsColumn
                                    ColumnRightResize = Nothing
                                End If
                                Exit Sub
                            End If

                            ' For a middle column, the distance to its own left edge is compared
                            ' with the distance to the next column's left edge, which is its right
                            ' border.
                            If Math.Abs(_clsColumn.RectTemp.X - CInt(e.X)) < Math.Abs(ColumnResize(ColumnResize.IndexOf(_clsColumn) + 1).RectTemp.X - CInt(e.X)) Then
                                ColumnLeftResize = ColumnResize(ColumnResize.IndexOf(_clsColumn) - 1)
                                ColumnRightResize = _clsColumn
                            Else
                                ColumnLeftResize = _clsColumn
                                ColumnRightResize = ColumnResize(ColumnResize.IndexOf(_clsColumn) + 1)
                            End If
                            Exit Sub

                        End If
                    Else
                        ' Runs for each column whose header does not contain the point. Exit For
                        ' leaves only the row loop, so the search continues with the remaining
                        ' columns.
                        If CanSelectionRow Then
                            Dim tempItem As clsItem
                            For j = ItemsSort.Count - 1 To 0 Step -1
                                tempItem = _clsColumn.Items.Item(ItemsSort(j))

                                If tempItem.RectTemp.Contains(e.X, e.Y) Then
                                    SelectionIndex = j
                                    PictureBox.Refresh()
                                    Exit For
                                End If
                            Next
                        End If

                    End If

                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Looks up the column by name in Columns, sets its width from the string with CInt, which
    ''' throws on text that is not a number, and appends it to the display order. A name that
    ''' matches nothing is ignored. A second call with the same name adds the column again.
    ''' </summary>
    Sub InitialEditColumn(ByVal NameColumn As String, ByVal Width As String, Optional ByVal TypeC As TypeColumnSort = -1)
        Dim Column As clsColumn = GetColumnByName(NameColumn)
        If Not Column Is Nothing Then
            Column.Width = CInt(Width)
            ' -1 keeps the column's current sort type; every enum alias with the value -1 has the
            ' same effect.
            If TypeC <> -1 Then Column.TypeColumn = TypeC
            ListColumnName.Add(Column)
        End If
    End Sub
    ''' <summary>
    ''' Fills the label with the column's name and colours and stores the press X in Tag, which
    ''' MouseUp compares to choose the swap direction. It then starts TimerDragDrop.
    ''' </summary>
    Private Sub InitialSwapColumn(ByVal Column As clsColumn, ByVal mouse_x As Integer)
        If LabelSymbol Is Nothing Then
            LabelSymbol = New System.Windows.Forms.Label()
            LabelSymbol.AutoSize = True
            LabelSymbol.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
            LabelSymbol.Location = New System.Drawing.Point(228, 172)
            LabelSymbol.Name = "LabelSymbol"
            LabelSymbol.Padding = New System.Windows.Forms.Padding(1)
            LabelSymbol.Size = New System.Drawing.Size(90, 22)
            LabelSymbol.TabIndex = 60
            LabelSymbol.Text = "TextSymbol"
            LabelSymbol.Visible = False
            LabelSymbol.BorderStyle = BorderStyle.FixedSingle
            PictureBox.Controls.Add(LabelSymbol)
        End If

        LabelSymbol.Text = Column.Name
        LabelSymbol.Tag = mouse_x
        LabelSymbol.ForeColor = Column.ForeColorMatrix
        LabelSymbol.BackColor = Column.BackColorMatrix
        LabelSymbol.Font = New Font(FontName, FontSize)
        TimerDragDrop.Enabled = True
        TimerDragDrop.Start()
    End Sub

    ''' <summary>
    ''' Moves a column within the display order, matching its name without regard to case. Index is
    ''' applied after the removal, and nothing happens when no name matches.
    ''' </summary>
    Sub InsertColumnByIndex(ByVal NameColumn As String, ByVal Index As Integer)
        Dim oColumn As clsColumn
        For i = 0 To ListColumnName.Count - 1
            oColumn = ListColumnName(i)
            If oColumn.Name.ToUpper = NameColumn.ToUpper Then
                ListColumnName.Remove(oColumn)
                ListColumnName.Insert(Index, oColumn)
                Exit Sub
            End If

        Next
    End Sub
    ''' <summary>
    ''' Leaving the box cancels both an active drag and an active resize.
    ''' </summary>
    Private Sub _PictureBox_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _PictureBox.MouseLeave
        doDragDrop = False
        doResizeColumn = False
    End Sub
    Public Event SendLog(str As String)

    ''' <summary>
    ''' Last cell reported to MouseOver, used to raise MouseLeave for it when the pointer moves
    ''' elsewhere.
    ''' </summary>
    Private OverRow As Integer = 0
    Private OverCol As Integer = 1
    Private ItemCurrentOver As clsItem

    ''' <summary>
    ''' Works in three stages: while dragging it highlights the target header; with no button down
    ''' it chooses the resize or default cursor; then it either applies a resize or reports hover
    ''' events.
    ''' </summary>
    Private Sub _PictureBox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _PictureBox.MouseMove
        Dim _clsColumn As clsColumn
        Dim _clsColumnResize As clsColumn

        If doDragDrop AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
            If CanSwapColumn Then
                Dim i As Integer
                For i = 0 To ListColumnName.Count - 1
                    _clsColumn = ListColumnName(i)
                    If _clsColumn.CanSwapColumn Then
                        If _clsColumn.RectTemp.Contains(CInt(e.X), CInt(e.Y)) Then

                            ' Only one header is lit at a time. The previous header gets its saved
                            ' colour back, and the new one's colour is saved before FlashColor
                            ' replaces it.
                            If CurrentColumnMouseOver Is Nothing OrElse (CurrentColumnMouseOver IsNot Nothing AndAlso (Not CurrentColumnMouseOver Is _clsColumn)) Then

                                If CurrentColumnMouseOver IsNot Nothing Then CurrentColumnMouseOver.BackColorMatrix = TempColorColumnMouseOver
                                CurrentColumnMouseOver = _clsColumn
                                TempColorColumnMouseOver = _clsColumn.BackColorMatrix

                                _clsColumn.BackColorMatrix = FlashColor

                                PictureBox.Refresh()

                                Exit For
                            End If
                        End If
                    End If

                    ' A header that cannot be swapped clears the highlight and shows the No cursor
                    ' while the pointer is over it.
                    If _clsColumn.CanSwapColumn = False Then
                        If _clsColumn.RectTemp.Contains(CInt(e.X), CInt(e.Y)) AndAlso CurrentColumnMouseOver IsNot Nothing Then
                            If CurrentColumnMouseOver IsNot Nothing Then
                                CurrentColumnMouseOver.BackColorMatrix = TempColorColumnMouseOver
                                CurrentColumnMouseOver = Nothing
                            End If
                            PictureBox.Cursor = Cursors.No
                            PictureBox.Refresh()
                            Exit For
                        End If
                    End If
                Next

            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.None Then
            'Process resize Column
            If CanResizeColumn Then
                ' The first column whose edge zone contains the point sets VSplit and ends the
                ' handler. A point inside a header but outside any zone sets Default.
                For i As Integer = 0 To ListColumnName.Count - 1
                    _clsColumnResize = ListColumnName(i)

                    If ContainResizeColumn(_clsColumnResize, e.X, e.Y, i) Then
                        PictureBox.Cursor = Cursors.VSplit
                        Exit Sub
                    End If

                    If _clsColumnResize.RectTemp.Contains(e.X, e.Y) Then
                        PictureBox.Cursor = Cursors.Default
                        Exit For
                    End If

                Next
            Else
                For i As Integer = 0 To ListColumnName.Count - 1
                    _clsColumnResize = ListColumnName(i)



                    If _clsColumnResize.RectTemp.Contains(e.X, e.Y) Then
                        PictureBox.Cursor = Cursors.Default
                        Exit For
                    End If

                Next
            End If
        End If

        ' Widths change by the movement since the last applied event, and MouseDownResizeColumn
        ' then moves to e.X. Growth is unbounded. Shrinking is applied only when both the old and
        ' the new width exceed 8. From width 20 at X 300, a move to 290 gives 10 and is applied; a
        ' further move to 285 would give 5, so it is refused and the anchor stays at 290.
        If doResizeColumn Then

            If e.X > MouseDownResizeColumn Then
                If ColumnLeftResize Is Nothing AndAlso ColumnRightResize IsNot Nothing Then

                    ColumnRightResize.Width = ColumnRightResize.Width + e.X - MouseDownResizeColumn
                    MouseDownResizeColumn = e.X
                ElseIf ColumnRightResize Is Nothing AndAlso ColumnLeftResize IsNot Nothing Then

                    ColumnLeftResize.Width = ColumnLeftResize.Width + e.X - MouseDownResizeColumn
                    MouseDownResizeColumn = e.X
                Else

                    ' When both columns are set, only the left one changes width; the right one
                    ' moves rather than resizing.
                    ColumnLeftResize.Width = ColumnLeftResize.Width + e.X - MouseDownResizeColumn
                    MouseDownResizeColumn = e.X
                End If
            ElseIf e.X < MouseDownResizeColumn Then

                If ColumnLeftResize Is Nothing AndAlso ColumnRightResize IsNot Nothing Then
                    Dim newWidth As Integer = ColumnRightResize.Width - (MouseDownResizeColumn - e.X)
                    If ColumnRightResize.Width > MinWidthResizeColumn AndAlso newWidth > MinWidthResizeColumn Then
                        ColumnRightResize.Width = newWidth
                        MouseDownResizeColumn = e.X
                    End If

                ElseIf ColumnRightResize Is Nothing AndAlso ColumnLeftResize IsNot Nothing Then
                    Dim newWidth As Integer = ColumnLeftResize.Width - (MouseDownResizeColumn - e.X)
                    If ColumnLeftResize.Width > MinWidthResizeColumn AndAlso newWidth > MinWidthResizeColumn Then
                        ColumnLeftResize.Width = newWidth
                        MouseDownResizeColumn = e.X
                    End If

                Else
                    Dim newWidth As Integer = ColumnLeftResize.Width - (MouseDownResizeColumn - e.X)
                    If ColumnLeftResize.Width > MinWidthResizeColumn AndAlso newWidth > MinWidthResizeColumn Then

                        ColumnLeftResize.Width = newWidth
                        MouseDownResizeColumn = e.X
                    End If

                End If
            End If
            PictureBox.Refresh()
        Else
            ' The header reports row 0 and the storage index plus 1, while cells use StepFirstRow
            ' and StepFirstCol. MouseLeave fires for the header when the column changes, and for
            ' cells when the item under the pointer changes.
            For Each Col As clsColumn In ListColumnName
                If Col.Visible Then
                    If Col.RectTemp.Contains(e.X, e.Y) Then
                        If OverCol <> Columns.IndexOf(Col) + 1 Then
                            RaiseEvent MouseLeave(OverRow, OverCol)
                        End If
                        OverRow = 0
                        OverCol = Columns.IndexOf(Col) + 1
                        RaiseEvent MouseOver(OverRow, OverCol, e.X, e.Y)
                        Exit Sub
                    End If

                    For i As Integer = ItemsSort.Count - 1 To 0 Step -1

                        Dim tt = Col.Items(ItemsSort(i))
                        If tt.RectTemp.Contains(e.X, e.Y) Then

                            If Not ItemCurrentOver Is Nothing AndAlso Not tt Is ItemCurrentOver Then
                                RaiseEvent MouseLeave(OverRow, OverCol)
                            End If
                            OverRow = Col.Items.IndexOf(tt) + StepFirstRow
                            OverCol = Columns.IndexOf(Col) + StepFirstCol
                            ItemCurrentOver = tt

                            RaiseEvent MouseOver(OverRow, OverCol, e.X, e.Y)
                            Exit Sub
                        End If
                    Next

                End If
            Next

            ' Reached only when no visible header or cell contains the point; no MouseLeave is
            ' raised here.
            PictureBox.Cursor = Cursors.Default

        End If
    End Sub


    ''' <summary>
    ''' Returns the view to the top-left corner. If AutoScrollBar was never enabled the bars are
    ''' Nothing, and the error is swallowed after StartRow and _LeftPost are already reset.
    ''' </summary>
    Public Sub SetDefaultScrollBar()
        Try
            StartRow = 0
            _LeftPost = 0
            VScorllBar.Value = 0
            HScorllBar.Value = 0
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Tests 8-pixel zones at the left edge (not for the first column) and at the right edge. The
    ''' right zone uses Column.Width rather than the rectangle's width. For X 100 and width 80 the
    ''' zones are 100 to 107 and 172 to 179.
    ''' </summary>
    Private Function ContainResizeColumn(Column As clsColumn, mouse_x As Integer, mouse_y As Integer, index As Integer) As Boolean

        If index <> 0 Then
            If (New Rectangle(Column.RectTemp.X, Column.RectTemp.Y, WidthResize, Column.RectTemp.Height)).Contains(mouse_x, mouse_y) Then Return True
        End If
        If (New Rectangle(Column.RectTemp.X + Column.Width - WidthResize, Column.RectTemp.Y, WidthResize, Column.RectTemp.Height)).Contains(mouse_x, mouse_y) Then Return True
        Return False

    End Function
    Dim CurrentColumnMouseOver As clsColumn
    Dim TempColorColumnMouseOver As Color
    Const WidthResize As Integer = 8

    ''' <summary>
    ''' Together with tmSortCurrentColumn this delays SortCurrentColumn's re-sort and moves it off
    ''' the caller's thread.
    ''' </summary>
    Private bgSortCurrentColumn As System.ComponentModel.BackgroundWorker
    Private tmSortCurrentColumn As Timers.Timer
    Private doResizeColumn As Boolean
    Private MouseDownResizeColumn As Integer
    Const MinWidthResizeColumn As Integer = 8

    ''' <summary>
    ''' Ends, in priority order, a resize, then a drag (swapping columns when released on another
    ''' swappable header), and otherwise treats a left click on a sortable header as a sort request.
    ''' </summary>
    Private Sub _PictureBox_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _PictureBox.MouseUp
        If doResizeColumn Then
            doResizeColumn = False
            Exit Sub
        End If

        If doDragDrop Then
            Dim _clsColumn As clsColumn
            doDragDrop = False
            If (Not CurrentColumnMouseOver Is Nothing) Then
                CurrentColumnMouseOver.BackColorMatrix = TempColorColumnMouseOver
                CurrentColumnMouseOver = Nothing

                PictureBox.Refresh()
            End If
            ' The label is visible only if the timer reached drag mode. If no header matches, the
            ' next tick sees doDragDrop False and no button down, and hides the label.
            If LabelSymbol.Visible Then
                If Columns.Count > 0 Then

                    For Each _clsColumn In ListColumnName
                        If _clsColumn.RectTemp.Contains(e.X, e.Y) AndAlso _clsColumn.CanSwapColumn Then
                            Dim typeSwap As ModeSwap
                            PictureBox.Cursor = Cursors.Default
                            LabelSymbol.Visible = False
                            If LabelSymbol.Text <> _clsColumn.Name Then
                                ' Release to the left of the press gives RightToLeft, which puts
                                ' the dragged column before the target; otherwise it goes after
                                ' the target.
                                If Int32.Parse(CStr(LabelSymbol.Tag)) > e.X Then
                                    typeSwap = ModeSwap.RightToLeft
                                Else
                                    typeSwap = ModeSwap.LeftToRight
                                End If
                                SwapColumn(LabelSymbol.Text, _clsColumn.Name, typeSwap)

                            End If
                            Exit Sub
                        End If
                    Next
                End If
            End If
        Else
            If CanSortByColumn AndAlso e.Button = Windows.Forms.MouseButtons.Left Then
                ' A VSplit cursor means the pointer is on a resize edge, so no sort is started.
                If PictureBox.Cursor = Cursors.Default Then
                    For Each _clsColumn As clsColumn In ListColumnName

                        If _clsColumn.CanSort AndAlso _clsColumn.RectTemp.Contains(e.X, e.Y) Then
                            SortProcess(_clsColumn)

                            Exit Sub


                        End If
                    Next

                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Re-sorts the current column in the current direction without toggling it and without raising
    ''' CurrentSortColumnSuccess. It runs on the UI thread through Invoke from the background
    ''' worker.
    ''' </summary>
    Private Sub SortCurrentColumnProcess()
        Dim col = CurrentColumnSort
        TempItemsForSort.Clear()
        Dim cTempSort As clsItem
        For i As Integer = 0 To col.Items.Count - 1
            ' Items below SortStartRow stay pinned at the top in storage order and are not sorted.
            If i >= SortStartRow Then
                TempItemsForSort.Add(col.Items(i))
            End If
        Next

        ' A TypeColumn value that matches none of the three types leaves TempItemsForSort in
        ' storage order.
        If TypeSorting = TypeSort.DESC Then
            If col.TypeColumn = TypeColumnSort.IsString Then
                TempItemsForSort.Sort(AddressOf SortListStringItemDESC)
            ElseIf col.TypeColumn = TypeColumnSort.IsNumber Then
                TempItemsForSort.Sort(AddressOf SortListItemDESC)
            ElseIf col.TypeColumn = TypeColumnSort.IsDate Then
                TempItemsForSort.Sort(AddressOf SortListDateItemDESC)

            End If
        ElseIf TypeSorting = TypeSort.ASC Then
            If col.TypeColumn = TypeColumnSort.IsString Then
                TempItemsForSort.Sort(AddressOf SortListStringItemASC)
            ElseIf col.TypeColumn = TypeColumnSort.IsNumber Then
                TempItemsForSort.Sort(AddressOf SortListItemASC)
            ElseIf col.TypeColumn = TypeColumnSort.IsDate Then
                TempItemsForSort.Sort(AddressOf SortListDateItemASC)

            End If
        End If


        ItemsSort.Clear()
        If SortStartRow <> 0 Then
            For i As Integer = 0 To SortStartRow - 1
                ItemsSort.Add(i)
            Next
        End If


        For Each cTempSort In TempItemsForSort
            ' Maps each sorted item back to its storage index by reference. With items A, B, C
            ' sorted to C, A, B and SortStartRow 0, ItemsSort becomes {2,0,1}.
            ItemsSort.Add(col.Items.IndexOf(cTempSort))
        Next
        ' Every row is drawn again in the new order (a cell repainted alone, as a flash does, would
        ' show another row's value).
        PictureBox.Invalidate()

    End Sub
    ''' <summary>
    ''' The worker thread does nothing but Invoke, so the sort runs on the UI thread while the
    ''' worker waits. Errors are swallowed.
    ''' </summary>
    Private Sub bgSortCurrentColumn_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)


        Try

            If Not PictureBox Is Nothing AndAlso Not CurrentColumnSort Is Nothing Then

                PictureBox.Invoke(New SortCurrentColumnHandler(AddressOf SortCurrentColumnProcess))

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' System.Timers.Timer raises this on a pool thread. Stopping first makes it fire once per
    ''' start. While a paint is in progress or the worker is busy, the request is dropped until the
    ''' next SortCurrentColumn call.
    ''' </summary>
    Private Sub tmCurrentSortColumn_Elapsed(sender As System.Object, e As System.Timers.ElapsedEventArgs)

        tmSortCurrentColumn.Stop()
        If Not CurrentColumnSort Is Nothing Then

            If bgSortCurrentColumn Is Nothing Then
                bgSortCurrentColumn = New System.ComponentModel.BackgroundWorker
                AddHandler bgSortCurrentColumn.DoWork, AddressOf bgSortCurrentColumn_DoWork
            End If


            If bDoPaintProcess = False AndAlso bgSortCurrentColumn.IsBusy = False Then
                bgSortCurrentColumn.RunWorkerAsync()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Does not sort in the call itself: the sort runs about 300 ms after the timer is started.
    ''' Does nothing when no column has been sorted yet.
    ''' </summary>
    Public Sub SortCurrentColumn()
        If Not CurrentColumnSort Is Nothing Then
            If tmSortCurrentColumn Is Nothing Then
                tmSortCurrentColumn = New Timers.Timer
                AddHandler tmSortCurrentColumn.Elapsed, AddressOf tmCurrentSortColumn_Elapsed
                tmSortCurrentColumn.Interval = 300
                ' Setting Enabled and then calling Stop leaves the new timer idle until Start
                ' below.
                tmSortCurrentColumn.Enabled = True
                tmSortCurrentColumn.Stop()
            End If
            tmSortCurrentColumn.Start()
        End If

    End Sub
    ''' <summary>
    ''' Clicking the column already sorted flips the direction; a different column keeps the current
    ''' TypeSorting. With the default DESC, the first click on Price sorts descending, a second
    ''' click ascending, and a click on Volume then stays ascending.
    ''' </summary>
    Public Sub SortProcess(Column As clsColumn)
        TempItemsForSort.Clear()
        Dim cTempSort As clsItem
        For i As Integer = 0 To Column.Items.Count - 1
            If i >= SortStartRow Then
                TempItemsForSort.Add(Column.Items(i))
            End If
        Next
        If Not CurrentColumnSort Is Nothing AndAlso CurrentColumnSort Is Column Then
            If TypeSorting = TypeSort.ASC Then
                TypeSorting = TypeSort.DESC
            Else
                TypeSorting = TypeSort.ASC
            End If
        End If

        CurrentColumnSort = Column

        If TypeSorting = TypeSort.DESC Then
            If Column.TypeColumn = TypeColumnSort.IsString Then
                TempItemsForSort.Sort(AddressOf SortListStringItemDESC)
            ElseIf Column.TypeColumn = TypeColumnSort.IsNumber Then
                TempItemsForSort.Sort(AddressOf SortListItemDESC)
            ElseIf Column.TypeColumn = TypeColumnSort.IsDate Then
                TempItemsForSort.Sort(AddressOf SortListDateItemDESC)

            End If
        ElseIf TypeSorting = TypeSort.ASC Then
            If Column.TypeColumn = TypeColumnSort.IsString Then
                TempItemsForSort.Sort(AddressOf SortListStringItemASC)
            ElseIf Column.TypeColumn = TypeColumnSort.IsNumber Then
                TempItemsForSort.Sort(AddressOf SortListItemASC)
            ElseIf Column.TypeColumn = TypeColumnSort.IsDate Then
                TempItemsForSort.Sort(AddressOf SortListDateItemASC)

            End If
        End If

        ItemsSort.Clear()

        If SortStartRow <> 0 Then
            For i As Integer = 0 To SortStartRow - 1
                ItemsSort.Add(i)
            Next
        End If

        For Each cTempSort In TempItemsForSort
            ItemsSort.Add(Column.Items.IndexOf(cTempSort))
        Next


        ' Raised before the repaint; see the event's declaration.
        RaiseEvent CurrentSortColumnSuccess()
        PictureBox.Refresh()

    End Sub

    Public Property TypeSorting As TypeSort = TypeSort.DESC
    ''' <summary>
    ''' Display order of columns, filled only by InitialEditColumn. Hit-testing, export, swapping
    ''' and InsertColumnByIndex work on this list, not on Columns.
    ''' </summary>
    Public ListColumnName As New List(Of clsColumn)

    ''' <summary>
    ''' Aliases share the values of IsString, IsNumber and IsDate, so each alias sorts exactly like
    ''' its base type.
    ''' </summary>
    Enum TypeColumnSort
        IsString
        IsNumber
        IsDate
        ' Names used by 039, 047, 048 (None and AscDsc give no type: the column keeps its own)
        None = -1
        AscDsc = -1
        [String] = IsString
        DateHHmmss = IsDate
        DateddMMyyyy = IsDate
        ' Other names of the callers: -1 keeps the column's type (InitialEditColumn)
        ' 013 prjLastOddLot
        NonSortColumn = -1
        StringColumnSort = IsString
        ValueColumnSort = IsNumber
        ' 018 BlockTradeSummary
        SortText = IsString
        SortInteger = IsNumber
        ' 064 TradeReportSummary (and DateTime below), 031 TradeLog
        TypeInvisible = -1
        TypeAlphabet = IsString
        Numberic = IsNumber
        TypeNumeric = IsNumber
        ' 007 AlertPopup
        OrderASC = IsString
        ' Names that 056 (TorneRel.Windows.Forms.StockChart) uses
        StockBasicIndicator = IsNumber
        DateAscending = IsDate
        TextAscending = IsString
        ' Names used by 001 AccumulateNvdrRanking (a plain column: it keeps its own type, so its number formats apply)
        TYPE_SORT_NORMAL = -1
        ' Other names used by 028, 030, 032
        [Char] = IsString
        [Text] = IsString
        TxtSort = IsString
        Number = IsNumber
        Numeric = IsNumber
        NumberSort = IsNumber
        [DateTime] = IsDate
        ' 055 ScanTopFundamental
        Normal = IsString
        NumberColumn = IsNumber
        ' Names used by 037 BetaViewBySector, 041 FuturesAnalysis and 051 ProbabilityAnalysis
        ' (None and TCSNone give no type: InitialEditColumn keeps the column's own)
        DOUBLE2 = IsNumber
        TCSNoCase = IsString
        TCSNone = -1
        ' Other names used by 059 (no sort type: 058 passes -1 in the same call)
    End Enum

    ''' <summary>
    ''' Text that does not parse becomes DateTime's default value. Dates then sort newest first,
    ''' text that is not a date goes last, and equal dates fall back to ordinal-culture text order
    ''' of x before y.
    ''' </summary>
    Private Function SortListDateItemDESC(ByVal x As clsItem, ByVal y As clsItem) As Integer
        Dim datetime1 As New DateTime
        Dim datetime2 As New DateTime
        If IsDate(x.Text) Then
            datetime1 = DateTime.Parse(x.Text)
        Else
            datetime1 = Nothing
        End If

        If IsDate(y.Text) Then
            datetime2 = DateTime.Parse(y.Text)
        Else
            datetime2 = Nothing
        End If

        If datetime1 = Nothing AndAlso datetime2 <> Nothing Then
            Return 1
        End If

        Dim comparison As Integer = datetime2.CompareTo(datetime1)
        If comparison <> 0 Then Return comparison

        Return x.Text.CompareTo(y.Text)


    End Function
    ''' <summary>
    ''' The parameters are declared as (y, x), so datetime2 comes from the first argument and
    ''' datetime2.CompareTo(datetime1) orders dates oldest first. Text that is not a date goes last,
    ''' and ties compare the second argument's text to the first's.
    ''' </summary>
    Private Function SortListDateItemASC(ByVal y As clsItem, ByVal x As clsItem) As Integer
        Dim datetime1 As New DateTime
        Dim datetime2 As New DateTime
        If IsDate(x.Text) Then
            datetime1 = DateTime.Parse(x.Text)
        Else
            datetime1 = Nothing
        End If

        If IsDate(y.Text) Then
            datetime2 = DateTime.Parse(y.Text)
        Else
            datetime2 = Nothing
        End If

        If datetime1 = Nothing AndAlso datetime2 <> Nothing Then
            Return -1
        ElseIf datetime1 <> Nothing AndAlso datetime2 = Nothing Then
            Return 1
        End If

        Dim comparison As Integer = datetime2.CompareTo(datetime1)
        If comparison <> 0 Then Return comparison

        Return x.Text.CompareTo(y.Text)


    End Function
    ''' <summary>
    ''' Blank text maps to -99999999999999 and other non-numeric text to -9999999999999, so sorting
    ''' descending puts numbers first, then non-numeric text, then blanks. For example "5", "",
    ''' "abc", "-2" sorts to 5, -2, abc, blank. Ties fall back to text order.
    ''' </summary>
    Private Function SortListItemDESC(ByVal x As clsItem, ByVal y As clsItem) As Integer
        Dim val1 As Double = 0
        Dim val2 As Double = 0
        If x.Text = "" Then
            val1 = -99999999999999
        ElseIf (Not IsNumeric(x.Text)) Then
            val1 = -9999999999999
        Else
            val1 = CDbl(x.Text)
        End If

        If y.Text = "" Then
            val2 = -99999999999999
        ElseIf (Not IsNumeric(y.Text)) Then
            val2 = -9999999999999
        Else
            val2 = CDbl(y.Text)
        End If

        If val1 = 0 AndAlso val2 > 0 Then
            Return 1
        End If
        If val1 = 0 AndAlso val2 < 0 Then
            Return -1
        End If

        Dim comparison As Integer = val2.CompareTo(val1)
        If comparison <> 0 Then Return comparison

        Return x.Text.CompareTo(y.Text)


    End Function
    ''' <summary>
    ''' Parameters are declared as (y, x), so val2 belongs to the first argument and
    ''' val2.CompareTo(val1) sorts ascending. Blanks map to 999999999999999, above non-numeric text
    ''' at 99999999999999, so both go after every number and blanks come last.
    ''' </summary>
    Private Function SortListItemASC(ByVal y As clsItem, ByVal x As clsItem) As Integer
        Dim val2 As Double = 0
        Dim val1 As Double = 0
        If y.Text = "" Then
            val2 = 999999999999999
        ElseIf (Not IsNumeric(y.Text)) Then
            val2 = 99999999999999
        Else
            val2 = CDbl(y.Text)
        End If


        If x.Text = "" Then
            val1 = 999999999999999
        ElseIf (Not IsNumeric(x.Text)) Then
            val1 = 99999999999999
        Else
            val1 = CDbl(x.Text)
        End If


        If val1 = 0 AndAlso val2 > 0 Then
            Return 1
        End If
        If val1 = 0 AndAlso val2 < 0 Then
            Return -1
        End If

        Dim comparison As Integer = val2.CompareTo(val1)
        If comparison <> 0 Then Return comparison

        Return x.Text.CompareTo(y.Text)


    End Function

    ''' <summary>
    ''' Re-sorts TempItemsForSort in place only. ItemsSort is not rebuilt and nothing is repainted,
    ''' so the display order changes only when SortProcess or SortCurrentColumnProcess runs.
    ''' </summary>
    Public Sub RefreshSort()
        If Not CurrentColumnSort Is Nothing Then
            If TypeSorting = TypeSort.DESC Then
                If CurrentColumnSort.TypeColumn = TypeColumnSort.IsString Then
                    TempItemsForSort.Sort(AddressOf SortListStringItemDESC)
                ElseIf CurrentColumnSort.TypeColumn = TypeColumnSort.IsNumber Then
                    TempItemsForSort.Sort(AddressOf SortListItemDESC)
                ElseIf CurrentColumnSort.TypeColumn = TypeColumnSort.IsDate Then
                    TempItemsForSort.Sort(AddressOf SortListDateItemDESC)

                End If
            Else
                If CurrentColumnSort.TypeColumn = TypeColumnSort.IsString Then
                    TempItemsForSort.Sort(AddressOf SortListStringItemASC)
                ElseIf CurrentColumnSort.TypeColumn = TypeColumnSort.IsNumber Then
                    TempItemsForSort.Sort(AddressOf SortListItemASC)
                ElseIf CurrentColumnSort.TypeColumn = TypeColumnSort.IsDate Then
                    TempItemsForSort.Sort(AddressOf SortListDateItemASC)

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' An empty first value returns 1 and an empty second value returns -1, so blanks sink to the
    ''' bottom. Non-empty values compare the second to the first with String.CompareTo, which is
    ''' culture-sensitive and gives descending order.
    ''' </summary>
    Private Function SortListStringItemDESC(x As clsItem, y As clsItem) As Integer
        Dim val1 As String = ""
        Dim val2 As String = ""
        val1 = x.Text
        val2 = y.Text
        If val2 = "" Then
            If val1 = "" Then
                Return 0
            Else
                If val1 <> "" Then
                    Return -1

                Else
                    Return 1
                End If
            End If
        ElseIf val1 = "" AndAlso val2 <> "" Then
            Return 1
        ElseIf val1 = "" AndAlso val2 <> "" Then
            Return -1
        End If

        Dim comparison As Integer = val2.CompareTo(val1)
        If comparison <> 0 Then Return comparison

        Return x.Text.CompareTo(y.Text)

    End Function

    ''' <summary>
    ''' Parameters are declared as (y, x), so val2 is the first argument. Empty values go after
    ''' non-empty ones, and the rest sort ascending by the first value compared to the second.
    ''' </summary>
    Private Function SortListStringItemASC(y As clsItem, x As clsItem) As Integer
        Dim val1 As String = ""
        Dim val2 As String = ""
        val1 = x.Text
        val2 = y.Text
        If val2 = String.Empty Then
            If val1 = String.Empty Then
                Return 0
            Else
                Return 1
            End If
        ElseIf val1 = String.Empty AndAlso val2 <> "" Then
            Return -1
        ElseIf val1 = String.Empty AndAlso val2 <> "" Then
            Return -1
        End If

        Dim comparison As Integer = val2.CompareTo(val1)
        If comparison <> 0 Then Return comparison

        Return x.Text.CompareTo(y.Text)

    End Function

    ''' <summary>
    ''' Rebuilds the identity order from 0 to Rows minus StepFirstRow. With StepFirstRow 1 and 10
    ''' items, Rows is 10 and the entries are 0 to 9.
    ''' </summary>
    Public Sub UnSorted()
        CurrentColumnSort = Nothing
        CurrentItemSort = Nothing
        ItemsSort.Clear()
        For i As Integer = 0 To Rows - StepFirstRow
            ItemsSort.Add(i)
        Next
    End Sub

    Public Enum ModeSwap
        LeftToRight
        RightToLeft
    End Enum
    Dim ColumnResize As New List(Of clsColumn)
    ''' <summary>
    ''' TimerSortCurrentColumn's handler reads this flag and skips a re-sort while it is True.
    ''' </summary>
    Private bDoPaintProcess As Boolean

    ''' <summary>
    ''' The target is matched by exact, case-sensitive Name in ListColumnName, while the moved
    ''' column is found through GetColumnByName, which ignores case. Example with A B C D: dragging
    ''' A onto C left to right inserts A at 3 and removes index 0, giving B C A D. Dragging D onto B
    ''' right to left inserts D at 1 and removes index 4, giving A D B C.
    ''' </summary>
    Public Sub SwapColumn(ByVal InsertColumnName1 As String, ByVal ColumnName2 As String, ByVal Mode As ModeSwap)
        Dim _clsColumn As clsColumn
        Dim index2 As Integer
        For i As Integer = 0 To ListColumnName.Count - 1
            If ListColumnName(i).Name = ColumnName2 Then
                _clsColumn = GetColumnByName(InsertColumnName1)
                index2 = ListColumnName.IndexOf(_clsColumn)
                If Mode = ModeSwap.LeftToRight Then


                    ListColumnName.Insert(i + 1, _clsColumn)
                    ListColumnName.RemoveAt(index2)

                Else
                    ListColumnName.Insert(i, _clsColumn)
                    ListColumnName.RemoveAt(index2 + 1)
                End If
                Exit For
            End If
        Next

        PictureBox.Refresh()


    End Sub

    ''' <summary>
    ''' Sums the widths of the columns covered beyond the anchor in storage order. ColSpan 3 over
    ''' covered widths 50 and 60 gives 110; ColSpan 0 or 1 gives 0. GetWidthItemMeargeCol does the
    ''' same using the item's ColSpan.
    ''' </summary>
    Private Function GetWidthColumnMeargeCol(Column As clsColumn) As Integer
        Dim result As Integer
        For i As Integer = 1 To Column.ColSpan - 1
            result += Columns(Columns.IndexOf(Column) + i).Width
        Next
        Return result
    End Function
    Private Function GetWidthItemMeargeCol(Column As clsColumn, Item As clsItem) As Integer
        Dim result As Integer
        For i As Integer = 1 To Item.ColSpan - 1
            result += Columns(Columns.IndexOf(Column) + i).Width
        Next
        Return result
    End Function

    ''' <summary>
    ''' Changes only the first column whose name matches without regard to case, and does not
    ''' repaint.
    ''' </summary>
    Public Sub SetVisibleColumnByName(ByVal NameColumn As String, ByVal Result As Boolean)
        For Each _clsColumn As clsColumn In Columns
            If _clsColumn.Name.ToUpper = NameColumn.ToUpper Then
                _clsColumn.Visible = Result
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' One "Name;Width;Visible" string per column in display order, for example "Price;80;True".
    ''' </summary>
    Public Function GetCurrentAllNameColumn() As List(Of String)
        Dim result As New List(Of String)
        For Each _clsColumn As clsColumn In ListColumnName
            result.Add(_clsColumn.Name & ";" & _clsColumn.Width & ";" & _clsColumn.Visible)
        Next
        Return result
    End Function

    Private StartCustomRowsPaint As Integer
    Private EndCustomRowsPaint As Integer
    Public doCustomRowsPaint As Boolean
    ''' <summary>
    ''' Stores the row range. Whether it is used is decided separately by the public
    ''' doCustomRowsPaint flag.
    ''' </summary>
    Public Sub SetCustomRowsPaint(StartRow As Integer, EndRow As Integer)
        Try
            StartCustomRowsPaint = StartRow
            EndCustomRowsPaint = EndRow
        Catch ex As Exception

        End Try

    End Sub

    Public Property RowItemHeight As Integer
        Get
            Return intRowItemHeight
        End Get
        Set(ByVal value As Integer)
            intRowItemHeight = value
        End Set
    End Property
    Private intRowItemHeight As Integer = -1

    ''' <summary>
    ''' Searches storage order and returns the first name match, ignoring case, or Nothing when
    ''' there is none.
    ''' </summary>
    Public Function GetColumnByName(Name As String) As clsColumn
        For Each _clsColumn As clsColumn In Columns
            If _clsColumn.Name.ToUpper = Name.ToUpper Then
                Return _clsColumn
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Set by SortProcess and cleared by UnSorted. SortStartRow is the count of leading item
    ''' indexes kept unsorted at the top.
    ''' </summary>
    Public CurrentColumnSort As clsColumn
    Private CurrentItemSort As clsItem
    Public SortStartRow As Integer = 0

    ''' <summary>
    ''' Holds the sorted column's items after a sort so RefreshSort can re-sort them without
    ''' gathering them again.
    ''' </summary>
    Private TempItemsForSort As New List(Of clsItem)

    ''' <summary>
    ''' Draws a 15-pixel triangle whose right point is sizeManualW minus 5. For DESC it points down:
    ''' at width 200 and top 10 the points are (195,10), (185,10) and (190,25). Otherwise it points
    ''' up from the same box.
    ''' </summary>
    Private Sub DrawPolygonProcess(ByVal Type As TypeSort, ByVal G As System.Drawing.Graphics, ByVal Column As clsColumn, ByVal sizeManualW As Integer, ByVal sizeManualH As Integer)
        Try
            Dim topPosition As Integer = Column.RectTemp.Y + sizeManualH

            If Type = TypeSort.DESC Then
                Dim points() As System.Drawing.Point = { _
                    New Point(sizeManualW - 5, topPosition), _
                    New Point(sizeManualW - 15, topPosition), _
                    New Point(sizeManualW - 10, topPosition + 15)}
                G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Using oPen As New Pen(BorderColor), oBrush As New SolidBrush(PolygonColor)
                    G.DrawPolygon(oPen, points)
                    G.FillPolygon(oBrush, points)
                End Using
            Else
                Dim points() As System.Drawing.Point = { _
                    New Point(sizeManualW - 10, topPosition), _
                    New Point(sizeManualW - 5, topPosition + 15), _
                    New Point(sizeManualW - 15, topPosition + 15)}
                G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Using oPen As New Pen(BorderColor), oBrush As New SolidBrush(PolygonColor)
                    G.DrawPolygon(oPen, points)
                    G.FillPolygon(oBrush, points)
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same triangle as DrawPolygonProcess, placed against a row's rectangle and filled with the
    ''' colour the caller gives.
    ''' </summary>
    Private Sub DrawPolygonRow(ByVal Type As TypeSort, ByVal G As System.Drawing.Graphics, ByVal Row As clsItem, ByVal sizeManualW As Integer, ByVal sizeManualH As Integer, ByVal ColorArrow As Color)
        Try
            Dim topPosition As Integer = Row.RectTemp.Y + sizeManualH

            If Type = TypeSort.DESC Then
                Dim points() As System.Drawing.Point = { _
                    New Point(sizeManualW - 5, topPosition), _
                    New Point(sizeManualW - 15, topPosition), _
                    New Point(sizeManualW - 10, topPosition + 15)}
                G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Using oPen As New Pen(BorderColor), oBrush As New SolidBrush(ColorArrow)
                    G.DrawPolygon(oPen, points)
                    G.FillPolygon(oBrush, points)
                End Using
            Else
                Dim points() As System.Drawing.Point = { _
                    New Point(sizeManualW - 10, topPosition), _
                    New Point(sizeManualW - 5, topPosition + 15), _
                    New Point(sizeManualW - 15, topPosition + 15)}
                G.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Using oPen As New Pen(BorderColor), oBrush As New SolidBrush(ColorArrow)
                    G.DrawPolygon(oPen, points)
                    G.FillPolygon(oBrush, points)
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub

#Region "Scroll Controll"

#Region "VScrollBar"
    Public WithEvents VScorllBar As System.Windows.Forms.VScrollBar
    ''' <summary>
    ''' Shows the bar only when the data rows overflow the space below the header, with pinned rows
    ''' left out. Maximum counts hidden rows: 50 rows of 20 pixels give 1000, a 400-pixel box leaves
    ''' 380, and with a 20-pixel header (1000-380)/20 gives 31. HScorllBar must exist, otherwise the
    ''' error is swallowed.
    ''' </summary>
    Private Sub VScrollBarProcess(ByVal Graphics As System.Drawing.Graphics, ByVal FontHeightPlusPadding As Integer)
        Dim TempColumn As clsColumn
        Dim DrawedHeight As Integer
        Dim tempSortStartRow As Integer
        Try
            If Columns.Count > 0 Then


                TempColumn = Columns(0)
                Y_Item = (FontHeightPlusPadding * TempColumn.Items.Count)

                DrawedHeight = PictureBox.Height - FontHeightPlusPadding - TopPos
                tempSortStartRow = 0
                If SortStartRow > 0 Then
                    tempSortStartRow = (FontHeightPlusPadding * SortStartRow)
                End If


                If HScorllBar.Visible Then
                    DrawedHeight = DrawedHeight - HScorllBar.Height
                End If

                ' Pinned rows stay on screen, so their height is removed from the scrollable range
                ' and the bar starts below them.
                If DrawedHeight < (Y_Item - tempSortStartRow) Then
                    VScorllBar.Maximum = CInt((Y_Item - DrawedHeight + tempSortStartRow) / LastRectTangle.Height)

                    VScorllBar.Left = PictureBox.Width - VScorllBar.Width

                    If ColumnHeaderVisible Then
                        VScorllBar.Top = LastRectTangle.Height + TopPos + 2 + tempSortStartRow
                        If HScorllBar.Visible Then
                            VScorllBar.Height = PictureBox.Height - LastRectTangle.Height - HScorllBar.Height - TopPos - 1 - tempSortStartRow
                            ' Fills the corner square where the two bars would meet.
                            Graphics.FillRectangle(Brushes.Beige, New System.Drawing.Rectangle(HScorllBar.Bounds.X + PictureBox.Width - VScorllBar.Width, HScorllBar.Bounds.Y, VScorllBar.Width, HScorllBar.Height))
                        Else
                            VScorllBar.Height = PictureBox.Height - LastRectTangle.Height - TopPos - 1 - tempSortStartRow
                        End If

                    Else
                        VScorllBar.Top = TopPos
                        If HScorllBar.Visible Then
                            VScorllBar.Height = PictureBox.Height - HScorllBar.Height - TopPos
                            Graphics.FillRectangle(Brushes.Beige, New System.Drawing.Rectangle(HScorllBar.Bounds.X + PictureBox.Width - VScorllBar.Width + 2, HScorllBar.Bounds.Y, VScorllBar.Width, HScorllBar.Height))
                        Else
                            VScorllBar.Height = PictureBox.Height - TopPos
                        End If


                    End If

                    ' Keeps StartRow within range when rows are removed or the box grows.
                    If StartRow >= VScorllBar.Maximum Then
                        StartRow = VScorllBar.Maximum
                    End If


                    If VScorllBar.Visible = False Then VScorllBar.Visible = True
                Else
                    ' With no overflow the view returns to the first row and the bar is hidden.
                    StartRow = 0
                    VScorllBar.Value = 0
                    If Not VScorllBar Is Nothing Then VScorllBar.Visible = False
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub VScorllBar_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScorllBar.MouseHover, HScorllBar.MouseHover
        PictureBox.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' StartRow follows the bar's new value. With one pinned row, value 1 is skipped: moving up
    ''' lands on 0 and moving down lands on 2.
    ''' </summary>
    Private Sub VScorllBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScorllBar.Scroll
        Try

            If e.NewValue = 1 AndAlso SortStartRow = 1 Then


                If e.OldValue >= e.NewValue Then
                    StartRow = 0
                    e.NewValue = 0
                Else
                    StartRow = 2
                    e.NewValue = 2
                End If

            Else
                StartRow = e.NewValue
            End If
            PictureBox.Refresh()
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "HScorllBar"
    Public WithEvents HScorllBar As System.Windows.Forms.HScrollBar
    ''' <summary>
    ''' Shows the bar once the drawn width exceeds the box width by more than 4 pixels. The extra
    ''' Maximum covers the reserved LargeChange and, when shown, the vertical bar's width. Otherwise
    ''' it resets the horizontal offset to 0 and hides the bar.
    ''' </summary>
    Private Sub HScrollbarProcess()
        Dim DrawedW As Integer = LeftPosition - _LeftPost
        Try

            If DrawedW > PictureBox.Width + 4 Then

                If VScorllBar.Visible Then
                    HScorllBar.Maximum = DrawedW - PictureBox.Width + HScorllBar.LargeChange + VScorllBar.Width
                    HScorllBar.Width = PictureBox.Width - VScorllBar.Width + 2
                Else
                    HScorllBar.Maximum = DrawedW - PictureBox.Width + HScorllBar.LargeChange
                    HScorllBar.Width = PictureBox.Width
                End If

                HScorllBar.Left = 0
                HScorllBar.Top = PictureBox.Height - HScorllBar.Height
                If HScorllBar.Visible = False Then HScorllBar.Visible = True


            Else
                _LeftPost = 0
                TempLeftPos = 0
                HScorllBar.Value = 0
                If Not HScorllBar Is Nothing Then HScorllBar.Visible = False

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub HScorllBar_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScorllBar.Scroll
        Try
            ' A negative offset shifts the drawn columns left by the scrolled amount.
            _LeftPost = 0 - e.NewValue
            PictureBox.Refresh()
        Catch ex As Exception

        End Try
    End Sub

#End Region

#End Region

    Private Sub _PictureBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles _PictureBox.Resize
        PictureBox.Refresh()
    End Sub

    ''' <summary>
    ''' The timer is created in the constructor; because the field is WithEvents, this assignment
    ''' also attaches TimerDragDrop_Tick.
    ''' </summary>
    Public Sub New()
        TimerDragDrop = New System.Windows.Forms.Timer
        TimerDragDrop.Enabled = False
        TimerDragDrop.Interval = 300
    End Sub

    ''' <summary>
    ''' Moves one row per wheel event whatever the Delta size, within the bar's range. The method
    ''' has no Handles clause, so the owner must call it.
    ''' </summary>
    Public Overridable Sub OnMouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try

            If VScorllBar.Visible Then
                If e.Delta < 0 Then
                    If VScorllBar.Value < VScorllBar.Maximum Then

                        VScorllBar.Value += 1
                        StartRow = VScorllBar.Value
                    End If
                Else
                    If VScorllBar.Value > VScorllBar.Minimum Then
                        VScorllBar.Value -= 1
                        StartRow = VScorllBar.Value
                    End If
                End If
                PictureBox.Refresh()

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' RefreshPicture starts the worker only when it is idle. The worker invokes Refresh on the UI
    ''' thread and then sleeps squencyRefresh milliseconds while still busy, so calls during that
    ''' time are dropped rather than queued.
    ''' </summary>
    Private WithEvents BgWorkerRefresh As System.ComponentModel.BackgroundWorker
    Public squencyRefresh As Integer = 1
    Private Sub BgWorkerRefresh_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BgWorkerRefresh.DoWork

        PictureBox.Invoke(New RefreshPictureboxCallback(AddressOf RefreshPictureboxProcess))
        Thread.Sleep(squencyRefresh)
    End Sub
    Public Sub RefreshPictureboxProcess()
        PictureBox.Refresh()
    End Sub
    Delegate Sub RefreshPictureboxCallback()
    Delegate Sub SortCurrentColumnHandler()

    Public Sub RefreshPicture()
        Try
            If BgWorkerRefresh Is Nothing Then BgWorkerRefresh = New System.ComponentModel.BackgroundWorker()
            If Not BgWorkerRefresh.IsBusy Then
                BgWorkerRefresh.RunWorkerAsync()
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' An arrow setting stored in dictFlashArrow; a new one has no arrow and the Before position.
    ''' </summary>
    Public Class ArrowItem
        Public oFlashArrow As FlashArrow
        Public oArrowPosition As ArrowPosition
        Public Sub New()
            oFlashArrow = FlashArrow.Non
            oArrowPosition = ArrowPosition.Before
        End Sub

    End Class
    Public Enum FlashArrow
        Up
        Down
        Non
    End Enum
    Public Enum ArrowPosition
        Before
        Behind
    End Enum
    ''' <summary>
    ''' Only Left, Center and Right are distinct values; every other name is an alias, and
    ''' NormalizeExportField pads Center like Right.
    ''' </summary>
    Public Enum TextAlign
        Left
        Center
        Right
        ' Other names used by 058
        [MiddleLeft] = Left
        ' Names used by 039 and 047 (047 also uses flexAlignLeftCenter and flexAlignRightCenter below)
        alignLeftCenter = Left
        alignCenterCenter = Center
        alignRightCenter = Right
        LeftCenter = Left
        RightCenter = Right
        ' Other names of the callers
        ' 013 prjLastOddLot
        LeftTextAlign = Left
        CenterTextAlign = Center
        RightTextAlign = Right
        ' 018 BlockTradeSummary
        LeftMiddle = Left
        CenterMiddle = Center
        RightMiddle = Right
        MiddleCenter = Center
        ' 064 TradeReportSummary
        CenterCenter = Center
        Centers = Center
        ' 007 AlertPopup
        Middle = Center
        ' 031 TradeLog
        UserDefine = Left
        ' Names used by 001 AccumulateNvdrRanking
        TEXT_ALIGN_LEFT = Left
        TEXT_ALIGN_CENTER = Center
        TEXT_ALIGN_RIGHT = Right
        ' Names used by 025 FundamantalRanking
        AlignLeft = Left
        AlignCenter = Center
        AlignRight = Right
        ' Other names used by 028, 032, 062
        CENTER_LEFT = Left
        TextLeft = Left
        flexAlignLeftCenter = Left
        TextCenter = Center
        CenterJustify = Center
        Right_CENTER = Right
        TextRight = Right
        flexAlignRightCenter = Right
        ' 055 ScanTopFundamental
        taLeft = Left
        taCenterBottom = Center
        taRightBottom = Right
        ' Names used by 037 BetaViewBySector, 041 FuturesAnalysis, 051 ProbabilityAnalysis and 053 RevenueAnalysis
        alLeft = Left
        alCenter = Center
        alRight = Right
        TextAlignCenter = Center
        TextAlignRight = Right
        ' 063 TotalScan
        MERGE_CENTER = Center
        MERGE_LEFT = Left
    End Enum
    ''' <summary>
    ''' Only ASC and DESC are distinct; every other name is an alias of one of them.
    ''' </summary>
    Public Enum TypeSort
        ASC
        DESC
        ' Name used by 048
        DSC = DESC
        ' Names used by 001 AccumulateNvdrRanking
        SORT_INCREASING = ASC
        SORT_DECREASING = DESC
        ' Other names used by 028, 030, 032 (and 018, 064)
        Ascending = ASC
        Descending = DESC
        ' 055 ScanTopFundamental
        Increase = ASC
        Decrease = DESC
        ' Name used by 037 BetaViewBySector
        ' 063 TotalScan
        [Default] = ASC
    End Enum


End Class
