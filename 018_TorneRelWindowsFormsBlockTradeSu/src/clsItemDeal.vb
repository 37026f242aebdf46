''' <summary>
''' Holds one deal's data as plain properties, each reading and writing its own private field with
''' no validation, conversion or side effect. Symbol, price, volume, value, time and ActiveDeal are
''' kept as text, while the numbering, row, confirmation, board lot, digit count and Muliplier
''' fields are numeric. No property depends on another or on the order in which they are set.
''' </summary>
Public Class clsItemDeal
    ''' <summary>
    ''' Unset Integer, Decimal, Double and Byte fields read back as zero, and unset String fields
    ''' read back as Nothing rather than an empty string.
    ''' </summary>
    Private _NoDeal As Integer
    Private _SymbolDeal As String
    ''' <summary>
    ''' Price, volume and value stay as text, so any sum or comparison on them must parse them
    ''' first.
    ''' </summary>
    Private _PriceDeal As String
    Private _VolumeDeal As String
    Private _ValueDeal As String
    Private _TimeDeal As String
    Private _ActiveDeal As String
    Private _RowDeal As Integer
    Private _ConfirmNo As Integer
    ''' <summary>
    ''' Decimal keeps board lot sizes exact, whereas the Double Muliplier below can carry binary
    ''' rounding error once multiplied.
    ''' </summary>
    Private _BoardlotDeal As Decimal
    ''' <summary>
    ''' Byte limits DigitNumber to 0 through 255, so a wider value assigned through an implicit
    ''' conversion throws OverflowException.
    ''' </summary>
    Private _DigitNumber As Byte
    Private _Muliplier As Double
    Public Property Muliplier As Double
        Get
            Return _Muliplier
        End Get
        Set(value As Double)
            _Muliplier = value
        End Set
    End Property
    Public Property BoardlotDeal As Decimal
        Get
            Return _BoardlotDeal
        End Get
        Set(value As Decimal)
            _BoardlotDeal = value
        End Set
    End Property
    Public Property ConfirmNo As Integer
        Get
            Return _ConfirmNo
        End Get
        Set(value As Integer)
            _ConfirmNo = value
        End Set
    End Property
    Public Property RowDeal As Integer
        Get
            Return _RowDeal
        End Get
        Set(value As Integer)
            _RowDeal = value
        End Set
    End Property
    Public Property ActiveDeal As String
        Get
            Return _ActiveDeal
        End Get
        Set(value As String)
            _ActiveDeal = value
        End Set
    End Property
    Public Property TimeDeal As String
        Get
            Return _TimeDeal
        End Get
        Set(value As String)
            _TimeDeal = value
        End Set
    End Property
    Public Property ValueDeal As String
        Get
            Return _ValueDeal
        End Get
        Set(value As String)
            _ValueDeal = value
        End Set
    End Property
    Public Property VolumeDeal As String
        Get
            Return _VolumeDeal
        End Get
        Set(value As String)
            _VolumeDeal = value
        End Set
    End Property
    Public Property PriceDeal As String
        Get
            Return _PriceDeal
        End Get
        Set(value As String)
            _PriceDeal = value
        End Set
    End Property
    Public Property SymbolDeal As String
        Get
            Return _SymbolDeal
        End Get
        Set(value As String)
            _SymbolDeal = value
        End Set
    End Property
    Public Property NoDeal As Integer
        Get
            Return _NoDeal
        End Get
        Set(value As Integer)
            _NoDeal = value
        End Set
    End Property
    Public Property DigitNumber As Byte
        Get
            Return _DigitNumber
        End Get
        Set(value As Byte)
            _DigitNumber = value
        End Set
    End Property
End Class
