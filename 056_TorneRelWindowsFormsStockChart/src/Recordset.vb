' Keeps a list of named Field columns and gives access to them by name. FieldData is 1-based, with
' FieldCount as the number of fields. Most accessors turn a name into a slot through GetIndex and
' then call the Field in that slot. Any error inside a method with an L0 handler, including
' GetIndex's InvalidFieldNameError, comes back out as ArrayOutOfBounds. addNewRecord needs at
' least eight fields added beforehand.
Option Strict On
Option Explicit On 

Public Class Recordset
    ''' <summary>
    ''' Slot 0 is never used, and the array always has one more slot than FieldCount.
    ''' </summary>
    Private FieldData() As Field
    Private FieldCount As Integer
    Private m_Database As Database
    Private StartRecord As Integer

    Public Function GetStartRecord() As Integer
        GetStartRecord = StartRecord
    End Function
    Public Sub SetStartrecord(ByVal index As Integer)
        StartRecord = index
    End Sub

    Public Sub setDatabase(ByVal NewDatabase As Database)
        m_Database = NewDatabase
    End Sub

    Public Function getDatabase() As Database
        getDatabase = m_Database
    End Function

    ''' <summary>
    ''' Values go to fields 1 to 8 by position, not by name, so the date field must be first and the
    ''' seven numeric fields must follow in this order. DB replaces the stored database, which then
    ''' gets field 1's record count.
    ''' </summary>
    Public Sub addNewRecord(ByVal DB As Database, ByVal m_Date As String, ByVal m_High As Double, ByVal m_Low As Double, ByVal m_Open As Double, ByVal m_Close As Double, ByVal m_Volume As Double, ByVal m_Value As Double, ByVal m_Temp1 As Double)
        FieldData(1).addStrValue(m_Date)
        FieldData(2).addValue(m_High)
        FieldData(3).addValue(m_Low)
        FieldData(4).addValue(m_Open)
        FieldData(5).addValue(m_Close)
        FieldData(6).addValue(m_Volume)
        FieldData(7).addValue(m_Value)
        FieldData(8).addValue(m_Temp1)
        m_Database = DB
        m_Database.setRecordCount(FieldData(1).getRecordCount())
    End Sub

    Public Sub addField(ByVal NewField As Field)
        FieldCount = FieldCount + 1
        ' Preserve keeps the existing slots. For example, the third add gives FieldCount 3 and
        ' bounds 0 to 4, and the new field goes in slot 3.
        ReDim Preserve FieldData(FieldCount + 1)
        FieldData(FieldCount) = NewField
    End Sub

    Public Sub renameField(ByVal OldFieldName As String, ByVal NewFieldName As String)
        On Error GoTo L0
        Dim FieldIndex As Integer

        FieldIndex = Me.GetIndex(OldFieldName)

        FieldData(FieldIndex).setName(NewFieldName)

        Exit Sub
L0:
        Err.Raise(ErrorType.ArrayOutOfBounds, "Recordset.renameField.ArrayOutOfBounds", "An unexpected out of bounds error has occured")
    End Sub

    Public Sub removeField(ByVal FieldName As String)
        On Error GoTo L0
        Dim FieldIndex As Integer
        Dim tempFields() As Field

        ' An unknown name raises an error here and jumps to L0 before any field is removed.
        FieldIndex = GetIndex(FieldName)
        ' When only one field is left, the array is cleared instead of rebuilt.
        If FieldCount > 1 Then
            Dim i As Integer, tempIndex As Integer
            ReDim tempFields(FieldCount)
            ' Copies every field except the removed one into tempFields, packed from slot 1. For
            ' example, removing field 2 of three gives temp(1) = field 1 and temp(2) = field 3.
            For i = 1 To FieldCount
                If FieldIndex <> i Then
                    tempIndex = tempIndex + 1
                    tempFields(tempIndex) = FieldData(i)
                End If
            Next

            FieldCount = FieldCount - 1
            ' ReDim without Preserve drops the old array, so the loop below refills it from
            ' tempFields.
            ReDim FieldData(FieldCount + 1)
            For i = 1 To FieldCount
                FieldData(i) = tempFields(i)
            Next
        Else
            FieldData = Nothing
            FieldCount = 0
        End If

        Exit Sub
L0:
        Err.Raise(ErrorType.ArrayOutOfBounds, "Recordset.removeFields.ArrayOutOfBounds", "An unexpected out of bounds error has occured")
    End Sub

    Public Function getValue(ByVal FieldName As String, ByVal RowIndex As Integer) As Double
        On Error GoTo L0
        Dim FieldIndex As Integer
        FieldIndex = GetIndex(FieldName)
        getValue = FieldData(FieldIndex).getValue(RowIndex)
        Exit Function
L0:
        Err.Raise(ErrorType.ArrayOutOfBounds, "Recordset.getValue.ArrayOutOfBounds", "An unexpected out of bounds error has occured")
    End Function

    Public Sub setValue(ByVal FieldName As String, ByVal RowIndex As Integer, ByVal Value As Double)
        On Error GoTo L0
        Dim FieldIndex As Integer
        FieldIndex = GetIndex(FieldName)
        FieldData(FieldIndex).setValue(RowIndex, Value)
        Exit Sub
L0:
        Err.Raise(ErrorType.ArrayOutOfBounds, "Recordset.setValue.ArrayOutOfBounds", "An unexpected out of bounds error has occured")
    End Sub

    Public Function getField(ByVal FieldName As String) As Field
        On Error GoTo L0
        Dim FieldIndex As Integer
        FieldIndex = GetIndex(FieldName)
        getField = FieldData(FieldIndex)
        Exit Function
L0:
        Err.Raise(ErrorType.ArrayOutOfBounds, "Recordset.getField.ArrayOutOfBounds", "An unexpected out of bounds error has occured")
    End Function

    Public Function GetIndex(ByVal FieldName As String) As Integer
        Dim i As Integer
        Dim FieldFound As Boolean

        For i = 1 To FieldCount
            ' The match ignores case, and with duplicate names the first one wins.
            If LCase(FieldData(i).getName()) = LCase(FieldName) Then
                FieldFound = True
                Exit For
            End If
        Next
        ' The flag is needed because after a loop with no match, i equals FieldCount + 1.
        If Not (FieldFound) Then Err.Raise(ErrorType.InvalidFieldNameError, "Recordset.getIndex.InvalidFieldName", "Invalid FieldName") Else GetIndex = i
    End Function

    Public Function getName(ByVal FieldIndex As Integer) As String
        On Error GoTo L0
        ' Uses the index directly with no name lookup, so slot 0 or an index past the end reaches
        ' L0.
        getName = FieldData(FieldIndex).getName()
        Exit Function
L0:
        Err.Raise(ErrorType.ArrayOutOfBounds, "Recordset.getName.ArrayOutOfBounds", "An unexpected out of bounds error has occured")
    End Function

    Public Function getFieldCount() As Integer
        getFieldCount = FieldCount
    End Function

    Public Function isValidField(ByVal FieldName As String) As Boolean
        Dim i As Integer

        For i = 1 To FieldCount
            ' This comparison is case-sensitive, unlike GetIndex. The result stays False when no
            ' field matches.
            If FieldData(i).getName = FieldName Then
                isValidField = True
                Exit For
            End If
        Next
    End Function
End Class
