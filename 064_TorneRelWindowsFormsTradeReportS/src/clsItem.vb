''' <summary>
''' Holds one trade record as plain fields with no logic of its own. Every field is text that starts
''' empty, except AvgPrice, which is a Decimal that starts at 0. clsListOfItem collects these
''' records in ListOfTrade. It averages their AvgPrice in CalculateAvgPrice. PainItemData copies
''' Symbol, Transaction, Volume, Value, AvgPrice and TimeStamp into detail grid rows. There
''' Transaction goes through CInt, so it must hold numeric text, and Volume and Value are written as
''' they stand. The other text fields are only stored here. Setting any property replaces the stored
''' value without any check.
''' </summary>
Public Class clsItem
#Region "Variable"
    Private _Symbol As String = ""
    Private _Volume As String = ""
    Private _Value As String = ""
    Private _Status As String = ""
    Private _ConfirmNo As String = ""
    Private _Board As String = ""
    Private _Transaction As String = ""
    Private _TimeStamp As String = ""
    Private _AvgPrice As Decimal = 0
#End Region

#Region "Property"

    Public Property AvgPrice() As Decimal
        Get
            Return _AvgPrice
        End Get
        Set(ByVal Value As Decimal)
            _AvgPrice = Value
        End Set
    End Property
    Public Property TimeStamp() As String
        Get
            Return _TimeStamp
        End Get
        Set(ByVal Value As String)
            _TimeStamp = Value
        End Set
    End Property
    Public Property Transaction() As String
        Get
            Return _Transaction
        End Get
        Set(ByVal Value As String)
            _Transaction = Value
        End Set
    End Property
    Public Property Board() As String
        Get
            Return _Board
        End Get
        Set(ByVal Value As String)
            _Board = Value
        End Set
    End Property
    Public Property ConfirmNo() As String
        Get
            Return _ConfirmNo
        End Get
        Set(ByVal Value As String)
            _ConfirmNo = Value
        End Set
    End Property
    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal Value As String)
            _Status = Value
        End Set
    End Property
    Public Property Value() As String
        Get
            Return _Value
        End Get
        Set(ByVal Value As String)
            _Value = Value
        End Set
    End Property
    Public Property Volume() As String
        Get
            Return _Volume
        End Get
        Set(ByVal Value As String)
            _Volume = Value
        End Set
    End Property
    Public Property Symbol() As String
        Get
            Return _Symbol
        End Get
        Set(ByVal Value As String)
            _Symbol = Value
        End Set
    End Property
#End Region
End Class
