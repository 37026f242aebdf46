''' <summary>
''' Holds one symbol's indicator result with every value kept as text. Symbol, Nav, Chg, PreNav and
''' Indicators are strings, and dataModel is a list of DataIndicator key/value string pairs. Each
''' property only reads or writes its backing field, with no parsing, trimming or checks, so any
''' numeric conversion falls to the caller. No field has an initializer, so all of them start as
''' Nothing. That includes dataModel, which needs a list assigned before entries are added.
''' </summary>
Public Class FundIndicatorResult
    Private _Symbol As String
    Public Property Symbol() As String
        Get
            Symbol = _Symbol
        End Get
        Set(value As String)
            _Symbol = value
        End Set
    End Property

    Private _Nav As String
    Public Property Nav() As String
        Get
            Nav = _Nav
        End Get
        Set(value As String)
            _Nav = value
        End Set
    End Property

    Private _Chg As String
    Public Property Chg() As String
        Get
            Chg = _Chg
        End Get
        Set(value As String)
            _Chg = value
        End Set
    End Property

    Private _PreNav As String
    Public Property PreNav() As String
        Get
            PreNav = _PreNav
        End Get
        Set(value As String)
            _PreNav = value
        End Set
    End Property

    Private _Indicators As String
    Public Property Indicators() As String
        Get
            Indicators = _Indicators
        End Get
        Set(value As String)
            _Indicators = value
        End Set
    End Property

    Private _dataModel As List(Of DataIndicator)
    Public Property dataModel() As List(Of DataIndicator)
        Get
            dataModel = _dataModel
        End Get
        Set(value As List(Of DataIndicator))
            _dataModel = value
        End Set
    End Property
End Class

Public Class DataIndicator
    Private _key As String
    Public Property key() As String
        Get
            key = _key
        End Get
        Set(value As String)
            _key = value
        End Set
    End Property

    Private _value As String
    Public Property value() As String
        Get
            value = _value
        End Get
        Set(value As String)
            _value = value
        End Set
    End Property
End Class
