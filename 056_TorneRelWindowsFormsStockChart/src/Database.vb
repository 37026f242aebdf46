''' <summary>
''' Holds one price series as nine named Field columns (date, open, high, low, close, volume, value,
''' open interest and settle) inside a Recordset. It also keeps a one-based row cursor that
''' indicator code moves with setPosition and the Move methods. Data comes either from OpenDatabase,
''' which parses delimited text, or from RecordsetCache, which binds to an existing Recordset. One
''' of the two must run before the cursor or record count are used, and CloseDatabase sets both back
''' to -1.
''' </summary>
Public Class Database
    Private m_Date As Field ' Recordset[Date] - Date as string
    Private m_Open As Field ' Recordset[Open] - Open as double
    Private m_High As Field ' Recordset[High] - High as double
    Private m_Low As Field ' Recordset[Low] - Low as double
    Private m_Close As Field ' Recordset[Close] - Close as double
    Private m_Volume As Field ' Recordset[Volume] - Volume as double
    Private m_Value As Field ' Recordset[Value] - Value as double - Multiply by 1000
    Private m_OpenInt As Field ' Recordset[OpenInt] - Open Interest as double
    Private m_Settle As Field ' Recordset[Settle] - Settle for Futures as double
    Private m_Recordset As Recordset ' Container for all of the fields above
    ''' <summary>
    ''' Valid values are 1 to m_RecordCount + 1; the extra position means the cursor is past the
    ''' last row.
    ''' </summary>
    Private m_Index As Integer ' Tracks current position in Recordset
    Private m_RecordCount As Integer ' Number of rows in the Recordset

    ''' <summary>
    ''' Binds to an already built Recordset by column name, and takes the row count from the Open
    ''' column. The cursor is not moved.
    ''' </summary>
    Public WriteOnly Property RecordsetCache() As Recordset
        Set(ByVal Value As Recordset)
            m_Recordset = Value
            m_Date = m_Recordset.getField("Date")
            m_Open = m_Recordset.getField("Open")
            m_High = m_Recordset.getField("High")
            m_Low = m_Recordset.getField("Low")
            m_Close = m_Recordset.getField("Close")
            m_Volume = m_Recordset.getField("Volume")
            m_Value = m_Recordset.getField("Value")
            m_OpenInt = m_Recordset.getField("OpenInt")
            m_Settle = m_Recordset.getField("Settle")
            m_RecordCount = m_Open.getRecordCount()
        End Set
    End Property

    Public Function getRecordset() As Recordset
        getRecordset = m_Recordset
    End Function

    Public Function getRecordCount() As Integer
        getRecordCount = m_RecordCount
    End Function

    ''' <summary>
    ''' Raises 1001 with BOF below row 1 and with EOF past m_RecordCount + 1. One step past the last
    ''' row is allowed so that loops can call MoveNext after the final row; with 250 rows, positions
    ''' 1 to 251 are accepted.
    ''' </summary>
    Public Function setPosition(ByVal index As Integer) As Integer
        If index < 1 Then
            Err.Raise(1001, "setPosition", "BOF")
        ElseIf index > m_RecordCount + 1 Then
            Err.Raise(1001, "setPosition", "EOF")
        Else
            m_Index = index
        End If
    End Function

    Public Function getPosition() As Integer
        getPosition = m_Index
    End Function

    Public Function MoveNext() As Integer
        MoveNext = setPosition(getPosition() + 1)
    End Function

    Public Function MovePrevious() As Integer
        MovePrevious = setPosition(getPosition() - 1)
    End Function

    Public Function MoveFirst() As Integer
        MoveFirst = setPosition(1)
    End Function

    Public Function MoveLast() As Integer
        MoveLast = setPosition(getRecordCount())
    End Function

    ''' <summary>
    ''' Parses TextData as rows separated by "|", with fields inside a row separated by Delimiter in
    ''' the order date, open, high, low, close, volume, value, open interest, settle. Row n of the
    ''' text, counting from 0, becomes row n + 1 of each Field.
    ''' </summary>
    Public Sub OpenDatabase(ByVal TextData As String, ByVal Delimiter As String)
        Const FUTURES_MULTIPLIER As Long = 1000
        Const VOLUME_MULTIPLIER As Double = 100

        On Error GoTo Heaven
        Dim arrCache() As String, row As String
        Dim prev_delimiter As Integer, index As Integer

        m_Recordset = New Recordset
        m_Date = New Field : m_Open = New Field : m_High = New Field : m_Low = New Field
        m_Close = New Field : m_Volume = New Field : m_Value = New Field : m_OpenInt = New Field : m_Settle = New Field

        ' The record count is the number of pieces, so a trailing "|" adds an empty row that is
        ' skipped below but still counted.
        arrCache = Split(TextData, "|") : m_RecordCount = UBound(arrCache) + 1 ' Split the text into array
        '// Store text in array

        index = 0
        m_Date.initialize(m_RecordCount, "Date") ' Initialize Database fields
        m_Open.initialize(m_RecordCount, "Open")
        m_High.initialize(m_RecordCount, "High")
        m_Low.initialize(m_RecordCount, "Low")
        m_Close.initialize(m_RecordCount, "Close")
        m_Volume.initialize(m_RecordCount, "Volume")
        m_Value.initialize(m_RecordCount, "Value")
        m_OpenInt.initialize(m_RecordCount, "OpenInt")
        m_Settle.initialize(m_RecordCount, "Settle")

        For index = 0 To UBound(arrCache)
            row = arrCache(index) ' Row is comma delimited fields

            If row <> vbNullString Then
                ' Parse Fields in Row
                prev_delimiter = InStr(row, Delimiter)
                ' A field is stored only if a delimiter follows it, and the consumed text is cut
                ' off each time, so a short row leaves its later fields at their initial values.
                If prev_delimiter Then m_Date.setStrValue(index + 1, Mid(row, 1, prev_delimiter - 1)) : row = Mid(row, prev_delimiter + 1)

                prev_delimiter = InStr(row, Delimiter)
                ' The substring is passed to a Double parameter and converted implicitly.
                If prev_delimiter Then m_Open.setValue(index + 1, Mid(row, 1, prev_delimiter - 1)) : row = Mid(row, prev_delimiter + 1)

                prev_delimiter = InStr(row, Delimiter)
                If prev_delimiter Then m_High.setValue(index + 1, Mid(row, 1, prev_delimiter - 1)) : row = Mid(row, prev_delimiter + 1)

                prev_delimiter = InStr(row, Delimiter)
                If prev_delimiter Then m_Low.setValue(index + 1, Mid(row, 1, prev_delimiter - 1)) : row = Mid(row, prev_delimiter + 1)

                prev_delimiter = InStr(row, Delimiter)
                If prev_delimiter Then m_Close.setValue(index + 1, Mid(row, 1, prev_delimiter - 1)) : row = Mid(row, prev_delimiter + 1)

                prev_delimiter = InStr(row, Delimiter)
                If prev_delimiter Then
                    Dim dblVolume As Double
                    ' Volume is stored multiplied by 100, so 1234 in the text becomes 123400.
                    dblVolume = CDbl(Mid(row, 1, prev_delimiter - 1)) * VOLUME_MULTIPLIER
                    m_Volume.setValue(index + 1, dblVolume) : row = Mid(row, prev_delimiter + 1)
                End If

                prev_delimiter = InStr(row, Delimiter)
                If prev_delimiter Then
                    Dim strValue As String
                    Dim dblValue As Double

                    strValue = Mid(row, 1, prev_delimiter - 1)
                    ' Value is stored multiplied by 1000.
                    dblValue = CDbl(strValue) * FUTURES_MULTIPLIER
                    m_Value.setValue(index + 1, dblValue) : row = Mid(row, prev_delimiter + 1)
                End If

                prev_delimiter = InStr(row, Delimiter)
                If prev_delimiter Then
                    Dim strOpenInt As String

                    strOpenInt = Mid(row, 1, prev_delimiter - 1)
                    m_OpenInt.setValue(index + 1, CDbl(strOpenInt)) : row = Mid(row, prev_delimiter + 1)
                End If

                prev_delimiter = InStr(row, Delimiter)
                ' Settle is the last field and needs no trailing delimiter: if none is found, the
                ' rest of the row is taken.
                If prev_delimiter = 0 And Len(row) > 0 Then prev_delimiter = Len(row) + 1
                If prev_delimiter Then
                    Dim strSettle As String

                    strSettle = Mid(row, 1, prev_delimiter - 1)
                    m_Settle.setValue(index + 1, CDbl(strSettle)) : row = Mid(row, prev_delimiter + 1)
                End If
            End If
        Next index

        ' The cursor starts on row 1, and the columns are added in the same fixed order in which
        ' they were parsed.
        Call MoveFirst() ' Move to the first record and load set the new Recordset
        m_Recordset.addField(m_Date)
        m_Recordset.addField(m_Open)
        m_Recordset.addField(m_High)
        m_Recordset.addField(m_Low)
        m_Recordset.addField(m_Close)
        m_Recordset.addField(m_Volume)
        m_Recordset.addField(m_Value)
        m_Recordset.addField(m_OpenInt)
        m_Recordset.addField(m_Settle)

        Exit Sub
' Any parsing or conversion failure, such as non-numeric text in a number field, is raised again
' as 1012 with the original description.
Heaven: Err.Raise(1012, "OpenDatabase", Err.Description)
    End Sub

    ''' <summary>
    ''' Changes only the count used for the cursor bounds; the Field arrays are not resized.
    ''' </summary>
    Public Sub setRecordCount(ByVal newRecordcount As Integer)
        m_RecordCount = newRecordcount
    End Sub

    ''' <summary>
    ''' After this every setPosition call raises, because no index is both at least 1 and at most
    ''' m_RecordCount + 1, which is 0.
    ''' </summary>
    Public Sub CloseDatabase()
        m_RecordCount = -1
        m_Index = -1
        m_Recordset = Nothing
    End Sub
End Class
