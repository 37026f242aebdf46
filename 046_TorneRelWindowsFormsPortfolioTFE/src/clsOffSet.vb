' Holds one offset trade record (symbol, long/short flag, entry and offset prices, contract count)
' and works out its profit or loss and net value. Calculate adds each call's result into two
' running sums, which become the formatted PL and TotalCommission. CalNet then combines that PL
' with the stored contract count. Setting Symbol, LS, Price, OffSetPrice, Contract, DateTime or
' StartNo zeroes both sums, so after such a change Calculate must run again before CalNet. Prices,
' PL and NET are kept as strings and turned into numbers implicitly under Option Strict Off.
#Region "Option"
Option Strict Off
Option Explicit On
#End Region

Imports clsGridList
Imports System.Windows.Forms

Public Class clsOffSet
    ''' <summary>
    ''' Running P/L and commission totals across Calculate calls; they keep growing until one of the
    ''' resetting setters zeroes them.
    ''' </summary>
    Dim sumCalOffSet As Double
    Dim sumnetcom As Double
#Region "EventOffsetChange"
    Public Event OffsetChanged()
#End Region

#Region "Private member"
    Private _Symbol As String
    Private _LS As String
    Private _Price As String
    Private _Contract As Integer
    Private _OffSetPrice As String
    Private _DateTime As String
    Private _NET As String
    Private _PL As String
    Private _Row As Integer
    Private _Chg As String
    Private _Multiplier As Decimal
    Private _StartNo As Integer
    Private _EndNo As Integer
    Private _TotalCommission As Double
    Private _LastMain As Double
    Private strFormatStringLast As String = "#,##0.00"
#End Region

#Region "Property"
    Public Property FormatStringLast() As String
        Get
            Return strFormatStringLast
        End Get
        Set(ByVal value As String)
            strFormatStringLast = value
        End Set
    End Property

    Public Property LastMain() As Double
        Get
            Return _LastMain
        End Get
        Set(ByVal Value As Double)
            _LastMain = Value
        End Set
    End Property

    ' Property set Total commission
    Public Property TotalCommission() As Double
        Get
            TotalCommission = _TotalCommission
        End Get
        Set(ByVal Value As Double)
            _TotalCommission = Value
        End Set
    End Property

    Public Property Multiplier() As Decimal
        Get
            Return _Multiplier
        End Get
        Set(ByVal Value As Decimal)
            _Multiplier = Value
        End Set
    End Property

    Public Property EndNo() As Integer
        Get
            EndNo = _EndNo
        End Get
        Set(ByVal Value As Integer)
            _EndNo = Value
        End Set
    End Property

    Public Property StartNo() As Integer
        Get
            StartNo = _StartNo
        End Get
        Set(ByVal Value As Integer)
            _StartNo = Value
            ' Changing the start number begins a fresh accumulation, as the value setters below
            ' also do.
            sumCalOffSet = 0
            sumnetcom = 0
        End Set
    End Property

    Public Property Chg() As String
        Get
            Chg = _Chg
        End Get
        Set(ByVal Value As String)
            _Chg = Value
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Row = _Row
        End Get
        Set(ByVal Value As Integer)
            _Row = Value
        End Set
    End Property

    Public Property PL() As String
        Get
            PL = _PL
        End Get
        Set(ByVal Value As String)
            _PL = Value
        End Set
    End Property

    Public Property Net() As String
        Get
            Net = _NET
        End Get
        Set(ByVal Value As String)
            _NET = Value
        End Set
    End Property


    Public Property OffSetPrice() As String
        Get
            OffSetPrice = _OffSetPrice
        End Get
        Set(ByVal Value As String)
            _OffSetPrice = Value
            sumCalOffSet = 0
            sumnetcom = 0
        End Set
    End Property

    Public Property Contract() As Integer
        Get
            Contract = _Contract
        End Get
        Set(ByVal Value As Integer)
            _Contract = Value
            sumCalOffSet = 0
            sumnetcom = 0
        End Set
    End Property

    Public Property Price() As String
        Get
            Price = _Price
        End Get
        Set(ByVal Value As String)
            _Price = Value
            sumCalOffSet = 0
            sumnetcom = 0
        End Set
    End Property

    Public Property DateTime() As String
        Get
            DateTime = _DateTime
        End Get
        Set(ByVal Value As String)
            _DateTime = Value
            sumCalOffSet = 0
            sumnetcom = 0
        End Set
    End Property

    Public Property LS() As String
        Get
            LS = _LS
        End Get
        Set(ByVal Value As String)
            _LS = Value
            sumCalOffSet = 0
            sumnetcom = 0
        End Set
    End Property

    Public Property Symbol() As String
        Get
            Symbol = _Symbol
        End Get
        Set(ByVal Value As String)
            _Symbol = Value
            sumCalOffSet = 0
            sumnetcom = 0
        End Set
    End Property
#End Region

#Region "Member's method"
    ''' <summary>
    ''' Adds one P/L amount to the running sums: price difference times Contract times Mul, less
    ''' Contract times Comm. It uses the Contract argument, not the stored _Contract. Example: LS
    ''' "L", OffSetPrice "105", Price "100", Contract 2, Mul 10, Comm 3 gives (105-100)*2*10 - 6 =
    ''' 94, so PL becomes "94.00" and TotalCommission 6.
    ''' </summary>
    Public Sub Calculate(ByVal Contract As Integer, ByVal Comm As Double, ByVal Mul As Double, ByVal CommMain As Double)
        Dim PriceL As Double
        Dim PriceR As Double
        Dim tmpCalOffSet As String = ""
        Dim tmpCommission As Double = 0

        Try
            ' For a long position ("L", spaces trimmed) profit is offset minus entry price; any
            ' other LS value, empty included, is handled as short and uses entry minus offset.
            If Trim(_LS) = "L" Then
                PriceL = _OffSetPrice
                PriceR = _Price
            Else
                PriceL = _Price
                PriceR = _OffSetPrice
            End If
            ' Commission is charged per contract.
            tmpCommission = Contract * Comm
            tmpCalOffSet = ((PriceL - PriceR) * Contract * Mul) - tmpCommission
            If tmpCalOffSet = "" Then
                tmpCalOffSet = 0
            End If
            ' Adds to whatever earlier calls left. A price string that cannot be converted throws
            ' before this point, so the sums stay unchanged and the error is only shown in a
            ' message box.
            sumCalOffSet = sumCalOffSet + tmpCalOffSet
            _PL = sumCalOffSet.ToString("#,##0.00")

            sumnetcom = sumnetcom + tmpCommission
            ' The formatted string is converted back to Double, so the stored commission passes
            ' through the two-decimal format.
            _TotalCommission = sumnetcom.ToString("#,##0.00")

        Catch ex As Exception
            MsgBox(ex.Message, , "Class clsPortfolioTFEX | Sub AddNet")
        End Try
    End Sub

    ''' <summary>
    ''' Net value is the stored contract count times Init plus the PL from Calculate; for example
    ''' _Contract 2, Init 50 and PL "94.00" give "194.00".
    ''' </summary>
    Public Sub CalNet(ByVal Init As Double)
        Try
            ' An unset or empty PL, as before any Calculate call, counts as zero.
            If _PL = "" Then
                _PL = 0
            End If
            _NET = ((_Contract * Init) + _PL).ToString("#,##0.00")
        Catch ex As Exception
            MsgBox(ex.Message, , "Class clsPortfolioTFEX | Sub RefreshTextMatrix")
        End Try
    End Sub
#End Region

End Class
