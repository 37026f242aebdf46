''' <summary>
''' Holds the fields of one trade-log row as plain strings, with each property only reading or
''' writing its own backing field. Because every value is kept as text, nothing here parses,
''' validates or converts numbers or times, so any formatting, arithmetic or comparison on volume,
''' price or change must be done by the code that fills or reads these objects.
''' </summary>
Public Class clsItemTrade
    Private _Time As String
    Public Property Time() As String
        Get
            Return _Time
        End Get
        Set(ByVal value As String)
            _Time = value
        End Set
    End Property

    Private _Volume As String
    Public Property Volume() As String
        Get
            Return _Volume
        End Get
        Set(ByVal value As String)
            _Volume = value
        End Set
    End Property

    Private _Price As String
    Public Property Price() As String
        Get
            Return _Price
        End Get
        Set(ByVal value As String)
            _Price = value
        End Set
    End Property

    Private _Side As String
    Public Property Side() As String
        Get
            Return _Side
        End Get
        Set(ByVal value As String)
            _Side = value
        End Set
    End Property

    Private _Chg As String
    Public Property Chg() As String
        Get
            Return _Chg
        End Get
        Set(ByVal value As String)
            _Chg = value
        End Set
    End Property

    Private _Arrow As String
    Public Property Arrow() As String
        Get
            Return _Arrow
        End Get
        Set(ByVal value As String)
            _Arrow = value
        End Set
    End Property

End Class
