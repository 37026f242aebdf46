''' <summary>
''' Holds one fund's symbol, full name, two identifiers, and its category id and description, all
''' text starting empty. Every property reads and writes its own backing field with no checks.
''' CatDesc is stored alongside CatId rather than looked up from it, so the two can disagree if only
''' one is set.
''' </summary>
Public Class clsSymbolFundItem
    ''' <summary>
    ''' Fund
    ''' </summary>
    Private strSymbol As String = ""
    ''' <summary>
    ''' Fund
    ''' </summary>
    Public Property Symbol As String
        Get
            Return strSymbol
        End Get
        Set(value As String)
            strSymbol = value
        End Set
    End Property
    Private strFullName As String = ""
    ''' <summary>
    ''' Fund
    ''' </summary>
    Public Property FullName As String
        Get
            Return strFullName
        End Get
        Set(value As String)
            strFullName = value
        End Set
    End Property
    Private strUniqueId As String = ""
    ''' <summary>
    ''' uniqueid
    ''' </summary>
    Public Property UniqueId As String
        Get
            Return strUniqueId
        End Get
        Set(value As String)
            strUniqueId = value
        End Set
    End Property
    ''' <summary>
    ''' ProjId and UniqueId are separate values, and neither is derived from Symbol.
    ''' </summary>
    Private strProjId As String = ""
    ''' <summary>
    ''' ProjId
    ''' </summary>
    Public Property ProjId As String
        Get
            Return strProjId
        End Get
        Set(value As String)
            strProjId = value
        End Set
    End Property
    ''' <summary>
    ''' CatId is plain text, and nothing here ties it to an existing category.
    ''' </summary>
    Private strCatId As String = ""
    ''' <summary>
    ''' Fund category id
    ''' </summary>
    Public Property CatId As String
        Get
            Return strCatId
        End Get
        Set(value As String)
            strCatId = value
        End Set
    End Property
    Private strCatDesc As String = ""
    ''' <summary>
    ''' Fund category Desc
    ''' </summary>
    Public Property CatDesc As String
        Get
            Return strCatDesc
        End Get
        Set(value As String)
            strCatDesc = value
        End Set
    End Property
End Class
