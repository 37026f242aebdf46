''' <summary>
''' Holds one row of average-cost figures for a symbol: the long and short contract counts with
''' their average costs, plus the unrealized cost and unrealized profit or loss. Every value is kept
''' as a string, exactly as assigned, with no parsing, formatting or validation, so any caller that
''' needs arithmetic must convert the text itself and cope with empty or non-numeric values. The
''' properties are plain get/set pairs over private fields and have no side effects on each other.
''' </summary>
Public Class clsAvgCost
    Private _Symbol As String
    Private _LongContract As String
    Private _LongAvgCost As String
    Private _ShortContract As String
    Private _ShortAvgCost As String
    Private _UnrealCost As String
    Private _UnrealPL As String
    Event OffsetChanged()
    Public Property UnrealPL() As String
        Get
            Return _UnrealPL
        End Get
        Set(ByVal value As String)
            _UnrealPL = value
        End Set
    End Property
    Public Property UnrealCost() As String
        Get
            Return _UnrealCost
        End Get
        Set(ByVal value As String)
            _UnrealCost = value
        End Set
    End Property
    Public Property ShortAvgCost() As String
        Get
            Return _ShortAvgCost
        End Get
        Set(ByVal value As String)
            _ShortAvgCost = value
        End Set
    End Property
    Public Property ShortContract() As String
        Get
            Return _ShortContract
        End Get
        Set(ByVal value As String)
            _ShortContract = value
        End Set
    End Property
    Public Property LongAvgCost() As String
        Get
            Return _LongAvgCost
        End Get
        Set(ByVal value As String)
            _LongAvgCost = value
        End Set
    End Property
    Public Property LongContract() As String
        Get
            Return _LongContract
        End Get
        Set(ByVal value As String)
            _LongContract = value
        End Set
    End Property
    Public Property Symbol() As String
        Get
            Return _Symbol
        End Get
        Set(ByVal value As String)
            _Symbol = value
        End Set
    End Property

End Class
