''' <summary>
''' Holds one saved scan criterion. It stores a name, a number, a conditions string, standard and
''' default flags, a symbol type, sector, industry, period and a current favorite. Every property
''' except Criteria stores its value as given. Criteria trims its value when set and again when
''' read, and ToString returns it.
''' </summary>
Public Class clsCriteria

    ''' <summary>
    ''' Starts as "" rather than Nothing, so the getter's Trim works before any value is set.
    ''' </summary>
    Private strCriteria As String = ""
    Private intNo As Integer
    Private strConditions As String
    Private bIsStandard As Boolean
    Private eSymbolType As enumSymbolType
    Private strSector As String
    Private strIndustry As String
    Private bIsDefault As Boolean
    Private strPeriod As String
    Private strMyCurFavorite As String

    Public Property MyCurFavorite() As String
        Get
            Return strMyCurFavorite
        End Get
        Set(ByVal value As String)
            strMyCurFavorite = value

        End Set
    End Property


    Public Property Period() As String
        Get
            Return strPeriod
        End Get
        Set(ByVal value As String)
            strPeriod = value

        End Set
    End Property

    Public Property [IsDefault]() As Boolean
        Get
            Return bIsDefault
        End Get
        Set(ByVal value As Boolean)
            bIsDefault = value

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

    Public Property IsStandard() As Boolean
        Get
            Return bIsStandard
        End Get
        Set(ByVal value As Boolean)
            bIsStandard = value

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

    Public Property No() As Integer
        Get
            Return intNo
        End Get
        Set(ByVal value As Integer)
            intNo = value

        End Set
    End Property

    ''' <summary>
    ''' The value is trimmed on the way in and on the way out, so " A " is stored and returned as
    ''' "A". Setting Nothing throws NullReferenceException from value.Trim.
    ''' </summary>
    Public Property Criteria() As String
        Get
            Return Me.strCriteria.Trim
        End Get
        Set(ByVal value As String)


            Me.strCriteria = value.Trim

        End Set
    End Property

    ''' <summary>
    ''' Returns the trimmed name, so two criteria whose names differ only in outer spaces convert to
    ''' the same string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Criteria

    End Function

End Class
