''' <summary>
''' Holds a symbol and its company name as two plain string properties with no checks; both start as
''' Nothing until set.
''' </summary>
Public Class FavoriteSymbol
    Private strSymbol As String
    Private strCompanyName As String
    Public Property Symbol() As String
        Get
            Return strSymbol
        End Get
        Set(ByVal Value As String)
            strSymbol = Value
        End Set
    End Property
    Public Property CompanyName() As String
        Get
            Return strCompanyName
        End Get
        Set(ByVal Value As String)
            strCompanyName = Value
        End Set
    End Property
End Class
