''' <summary>
''' Holds a named profile with a sort column, a sort type and saved-columns text, all stored as
''' strings, and ToString gives the trimmed name.
''' </summary>
Public Class clsProfile
    Private strName As String = ""
    Private strCurrentSortColumn As String = ""
    ''' <summary>
    ''' Sort type starts as "1" while every other field starts empty, and the class stores it as
    ''' text without checking its value.
    ''' </summary>
    Private strCurrentSortType As String = "1"
    Private strSaveColumns As String = ""

    Public Property SaveColumns() As String
        Get
            Return strSaveColumns
        End Get
        Set(value As String)
            strSaveColumns = value
        End Set
    End Property

    Public Property CurrentSortType() As String
        Get
            Return strCurrentSortType
        End Get
        Set(value As String)
            strCurrentSortType = value
        End Set
    End Property


    Public Property CurrentSortColumn() As String
        Get
            Return strCurrentSortColumn
        End Get
        Set(value As String)
            strCurrentSortColumn = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(value As String)
            strName = value
        End Set
    End Property

    ''' <summary>
    ''' Only the returned text is trimmed, so the stored Name keeps any surrounding spaces.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return strName.Trim
    End Function
End Class
