Imports System
Imports System.Collections
Imports System.Windows.Forms

''' <summary>
''' Compares two ListView items by the text of one sub-item, for use as a ListView item sorter. The
''' comparison is culture-sensitive text, not numeric, so "10" sorts before "9".
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer
    ' Specifies the column to be sorted
    Private _sortColumn As Integer
    ' Specifies the order in which to sort (i.e. 'Ascending').
    Private _order As SortOrder

    ' Class constructor.  Initializes various elements
    Public Sub New()
        ' Initialize the column to '0'.
        _sortColumn = 0

        ' Initialize the sort order to 'none'.
        _order = SortOrder.None
    End Sub

    ''' <summary>
    ''' Must be a valid sub-item index for every item being sorted.
    ''' </summary>
    Public Property SortColumn() As Integer
        Get
            Return _sortColumn
        End Get
        Set(ByVal value As Integer)
            _sortColumn = value
        End Set
    End Property

    Public Property Order() As SortOrder
        Get
            Return _order
        End Get
        Set(ByVal value As SortOrder)
            _order = value
        End Set
    End Property
    ' This method is inherited from the IComparer interface.  It compares the text of the sorted column of the two items.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim compareResult As Integer
        Dim listviewX As ListViewItem = Nothing
        Dim listviewY As ListViewItem = Nothing
        compareResult = 0

        Try

            listviewX = CType(x, ListViewItem)
            listviewY = CType(y, ListViewItem)

            ' Compare the two items.
            compareResult = [String].Compare(listviewX.SubItems(_sortColumn).Text, listviewY.SubItems(_sortColumn).Text)

            ' Calculate correct return value based on object comparison.
            If _order = SortOrder.Ascending Then
                ' Ascending sort is selected, return normal result of compare operation.
                Return compareResult
            ElseIf _order = SortOrder.Descending Then
                ' Descending sort is selected, return negative result of compare operation.
                Return (-compareResult)
            Else
                ' Return '0' to indicate they are equal, sortorder = none.
                Return 0
            End If

        Catch ex As Exception
            ' A bad column index or a non-ListViewItem argument is reported here, and the pair is
            ' treated as equal.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return compareResult
    End Function

End Class
