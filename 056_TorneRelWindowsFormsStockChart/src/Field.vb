''' <summary>
''' Stores one named column of a Recordset as one-based rows: a Double array for numbers, a parallel
''' String array for text such as dates, and an attached Note. initialize sizes both arrays to
''' RecordCount + 2 and fills the numbers with Technical.NULL_VALUE, and the add methods grow them
''' one row at a time.
''' </summary>
Public Class Field
    Private dblData() As Double
    Private strData() As String
    Private m_Name As String
    Private m_RecordCount As Integer
    Private m_Note As Note

    Public Sub setNote(ByVal NewNote As Note)
        m_Note = NewNote
    End Sub

    Public Function getNote() As Note
        getNote = m_Note
    End Function

    Public Function getRecordCount() As Integer
        getRecordCount = m_RecordCount
    End Function

    Public Sub initialize(ByVal RecordCount As Integer, ByVal Name As String)
        ReDim dblData(RecordCount + 1)
        ReDim strData(RecordCount + 1)
        m_Name = Name
        m_RecordCount = RecordCount
        m_Note = New Note
        Dim i As Integer
        For i = 0 To dblData.GetUpperBound(0)
            dblData.SetValue(Technical.NULL_VALUE, i)
        Next
    End Sub

    Public Sub destroy()
        Erase dblData
        Erase strData
    End Sub

    Public Sub setName(ByVal NewFieldName As String)
        m_Name = NewFieldName
    End Sub

    Public Function getName() As String
        getName = m_Name
    End Function

    Public Sub setValue(ByVal RowIndex As Integer, ByVal Value As Double)
        On Error GoTo Heaven
        dblData(RowIndex) = Value
        Exit Sub
Heaven: Err.Raise(1105, "Field.setValue.ArrayOutOfBounds", "An unexpected out of bounds error has occured")
    End Sub

    Public Function getValue(ByVal RowIndex As Integer) As Double
        On Error GoTo Heaven
        ' Out-of-range rows, including row 0, read as Technical.NULL_VALUE instead of raising,
        ' while setValue raises 1105 for any index outside 0 to the upper bound.
        If RowIndex >= 1 And RowIndex <= dblData.GetUpperBound(0) Then getValue = dblData(RowIndex) Else getValue = Technical.NULL_VALUE
        Exit Function
Heaven: Err.Raise(1105, "Field.getValue.ArrayOutOfBounds", "An unexpected out of bounds error has occured")
    End Function

    Public Sub setStrValue(ByVal RowIndex As Integer, ByVal Value As String)
        On Error GoTo Heaven
        strData(RowIndex) = Value
        Exit Sub
Heaven: Err.Raise(1105, "Field.setStrValue.ArrayOutOfBounds", "An unexpected out of bounds error has occured")
    End Sub

    Public Function getStrValue(ByVal RowIndex As Integer) As String
        On Error GoTo Heaven
        getStrValue = strData(RowIndex)
        Exit Function
Heaven: Err.Raise(1105, "Field.getStrValue.ArrayOutOfBounds", "An unexpected out of bounds error has occured")
    End Function

    ''' <summary>
    ''' Appends after the last counted row. After initialize(3, ...) the upper bound is 4, so this
    ''' raises the count to 4, grows the array to 5, fills index 5 with NULL_VALUE and writes the
    ''' value at index 4.
    ''' </summary>
    Public Sub addValue(ByVal newValue As Double)
        Dim oldTop As Integer = If(dblData Is Nothing, -1, dblData.GetUpperBound(0))
        m_RecordCount += 1
        ReDim Preserve dblData(m_RecordCount + 1)
        Dim i As Integer
        For i = oldTop + 1 To dblData.GetUpperBound(0)
            dblData(i) = Technical.NULL_VALUE
        Next
        dblData(m_RecordCount) = newValue
    End Sub

    ''' <summary>
    ''' Shares m_RecordCount with addValue, so an add of either kind moves the row counter.
    ''' </summary>
    Public Sub addStrValue(ByVal newValue As String)
        m_RecordCount += 1
        ReDim Preserve strData(m_RecordCount + 1)
        strData(m_RecordCount) = newValue
    End Sub
End Class
