''' <summary>
''' Stores a named scan criterion: all of its conditions as one string, a symbol type filter that
''' defaults to all types, sector and industry text, and a flag marking it as the default. ToString
''' returns the name, so a Windows Forms list or combo box holding these objects shows each one by
''' CriteriaName.
''' </summary>
Public Class clsCriteria
    Private strCriteriaName As String = ""
    ''' <summary>
    ''' All conditions live in this one string, apart from the clsCondition objects; this class
    ''' neither parses nor checks its content.
    ''' </summary>
    Private strConditions As String = ""
    Private eSymbolType As enumSymbolType = enumSymbolType.TypeAll
    Private strSector As String = ""
    Private strIndustry As String = ""
    Private bDefault As Boolean = False
    Public Property IsDefault() As Boolean
        Get
            Return bDefault
        End Get
        Set(ByVal value As Boolean)
            bDefault = value
        End Set
    End Property
    Public Property Sector() As String
        Get
            Return strSector
        End Get
        Set(ByVal value As String)
            strSector = value
        End Set
    End Property
    Public Property Industry() As String
        Get
            Return strIndustry
        End Get
        Set(ByVal value As String)
            strIndustry = value
        End Set
    End Property
    Public Property SymbolType() As enumSymbolType
        Get
            Return eSymbolType
        End Get
        Set(ByVal value As enumSymbolType)
            eSymbolType = value
        End Set
    End Property
    Public Property Conditions() As String
        Get
            Return strConditions
        End Get
        Set(ByVal value As String)
            strConditions = value
        End Set
    End Property
    Public Property CriteriaName() As String
        Get
            Return strCriteriaName
        End Get
        Set(ByVal value As String)
            strCriteriaName = value
        End Set
    End Property
    ''' <summary>
    ''' With the default empty name, the item shows as blank text in a list control.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return CriteriaName
    End Function
End Class
