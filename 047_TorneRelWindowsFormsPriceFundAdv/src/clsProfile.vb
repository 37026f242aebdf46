''' <summary>
''' Stores a named profile's sort column, sort type and saved column settings as strings. Each
''' starts empty except the sort type, which starts as "1". ToString returns the trimmed name, so
''' the profile shows by name wherever it is converted to text.
''' </summary>
Public Class clsProfile

    Private strName As String = ""
    Public Property Name() As String
        Get
            Return strName
        End Get
        Set(ByVal value As String)
            strName = value
        End Set
    End Property

    
    Private strCurrentSortColumn As String = ""
    Public Property CurrentSortColumn() As String
        Get
            Return strCurrentSortColumn
        End Get
        Set(ByVal value As String)
            strCurrentSortColumn = value
        End Set
    End Property

    ''' <summary>
    ''' The sort type is kept as text. "1" is only its starting value, and the class does not check
    ''' what is assigned later.
    ''' </summary>
    Private strCurrentSortType As String = "1"
    Public Property CurrentSortType() As String
        Get
            Return strCurrentSortType
        End Get
        Set(ByVal value As String)
            strCurrentSortType = value
        End Set
    End Property
   
    Private strSaveColumns As String = ""
    Public Property SaveColumns() As String
        Get
            Return strSaveColumns
        End Get
        Set(ByVal value As String)
            strSaveColumns = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return strName.Trim
    End Function
End Class
