''' <summary>
''' Holds one summary row's data as plain properties over private fields, with no validation,
''' arithmetic or link to clsItemDeal. Symbol, volume and value are text and the rest are numeric.
''' </summary>
Public Class clsItemSummary
    Private _SymbolSummary As String
    ''' <summary>
    ''' Volume and value are strings, so any arithmetic on them needs a parse first and a string
    ''' written back afterwards.
    ''' </summary>
    Private _VolumeSummary As String
    Private _ValueSummary As String
    Private _RowSummary As Integer
    Private _NoSummary As Integer
    ''' <summary>
    ''' Until set, BoardlotSummary and Muliplier read as zero and the string fields as Nothing, so a
    ''' product built from the two numbers yields zero rather than an error.
    ''' </summary>
    Private _BoardlotSummary As Decimal
    Private _Muliplier As Double
    Public Property Muliplier As Double
        Get
            Return _Muliplier
        End Get
        Set(value As Double)
            _Muliplier = value
        End Set
    End Property
    Public Property BoardlotSummary As Decimal
        Get
            Return _BoardlotSummary
        End Get
        Set(value As Decimal)
            _BoardlotSummary = value
        End Set
    End Property
    Public Property NoSummary As Integer
        Get
            Return _NoSummary
        End Get
        Set(value As Integer)
            _NoSummary = value
        End Set
    End Property
    Public Property RowSummary As Integer
        Get
            Return _RowSummary
        End Get
        Set(value As Integer)
            _RowSummary = value
        End Set
    End Property
    Public Property ValueSummary As String
        Get
            Return _ValueSummary
        End Get
        Set(value As String)
            _ValueSummary = value
        End Set
    End Property
    Public Property VolumeSummary As String
        Get
            Return _VolumeSummary
        End Get
        Set(value As String)
            _VolumeSummary = value
        End Set
    End Property
    Public Property SymbolSummary As String
        Get
            Return _SymbolSummary
        End Get
        Set(value As String)
            _SymbolSummary = value
        End Set
    End Property
End Class
