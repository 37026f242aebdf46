''' <summary>
''' Carries paging state for a listing: a page number, start and end data positions, and a row count
''' per page, all plain integers that start at zero. No property checks its value or keeps the
''' others consistent, so callers must set all four together.
''' </summary>
Public Class clsPage
    Private _Page As Integer
    Public Property Page() As Integer
        Get
            Return _Page
        End Get
        Set(ByVal value As Integer)
            _Page = value
        End Set
    End Property
    Private _StartData As Integer
    Public Property StartData() As Integer
        Get
            Return _StartData
        End Get
        Set(ByVal value As Integer)
            _StartData = value
        End Set
    End Property
    Private _EndData As Integer
    Public Property EndData() As Integer
        Get
            Return _EndData
        End Get
        Set(ByVal value As Integer)
            _EndData = value
        End Set
    End Property
    Private _CountRowPerPage As Integer

    Public Property CountRowPerPage() As Integer
        Get
            Return _CountRowPerPage
        End Get
        Set(value As Integer)
            _CountRowPerPage = value

        End Set
    End Property
End Class
