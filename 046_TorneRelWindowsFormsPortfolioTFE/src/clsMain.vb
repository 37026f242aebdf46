''' <summary>
''' One portfolio row, with mostly string-typed prices. Calculate adds to running P/L and commission
''' totals, which only the StartNo setter resets, so callers set StartNo before a series of
''' Calculate calls. Each call computes (Last − Price) for "L", or (Price − Last) otherwise, times
''' Contract × Mul, minus Contract × Comm. For example, L with Last 101, Price 100, Contract 2, Mul
''' 200 and Comm 50 gives 1×2×200 − 100 = 300. CalNet sets Net to the Contract field × Init plus PL,
''' treating an empty PL as 0. Conversion errors from text are shown in a message box, not thrown.
''' </summary>
Public Class clsMain
    Private sumCalPort As Double
    Private sumnetcom As Double
    Private _Symbol As String
    Private _LS As String
    Private _DateTime As String
    Private _Price As String
    Private _Contract As Integer
    Private _Last As String
    Private _NET As String
    Private _PL As String
    Private _Row As Integer
    Private _Chg As String
    Private _Multiplier As Double
    Private _StartNo As Integer
    Private _EndNo As Integer
    Private _StatusOffSet As Boolean
    Event OffsetChanged()
    Private _TotalCommission As Double
    Private _Ceiling As String
    Private _Floor As String
    Private strFormatStringLast As String = "#,##0.00"
    Public Property FormatStringLast() As String
        Get
            Return strFormatStringLast
        End Get
        Set(ByVal value As String)
            strFormatStringLast = value
        End Set
    End Property
    Public Property Floor() As String
        Get
            Return _Floor
        End Get
        Set(ByVal value As String)
            _Floor = value
        End Set
    End Property
    Public Property Ceiling() As String
        Get
            Return _Ceiling
        End Get
        Set(ByVal value As String)
            _Ceiling = value
        End Set
    End Property
    Public Property TotalCommission() As Double
        Get
            Return _TotalCommission
        End Get
        Set(ByVal value As Double)
            _TotalCommission = value
        End Set
    End Property
    Public Property StatusOffSet() As Boolean
        Get
            Return _StatusOffSet
        End Get
        Set(ByVal value As Boolean)
            _StatusOffSet = value
        End Set
    End Property
    Public Property Multiplier() As Double
        Get
            Return _Multiplier
        End Get
        Set(ByVal value As Double)
            _Multiplier = value
        End Set
    End Property
    Public Property EndNo() As Integer
        Get
            Return _EndNo
        End Get
        Set(ByVal value As Integer)
            _EndNo = value
        End Set
    End Property
    Public Property StartNo() As Integer
        Get
            Return _StartNo
        End Get
        Set(ByVal value As Integer)
            _StartNo = value
            sumCalPort = 0.0
            sumnetcom = 0.0
        End Set
    End Property
    Public Property Chg() As String
        Get
            Return _Chg
        End Get
        Set(ByVal value As String)
            _Chg = value
        End Set
    End Property
    Public Property Row() As Integer
        Get
            Return _Row
        End Get
        Set(ByVal value As Integer)
            _Row = value
        End Set
    End Property
    Public Property PL() As String
        Get
            Return _PL
        End Get
        Set(ByVal value As String)
            _PL = value
        End Set
    End Property
    Public Property Net() As String
        Get
            Return _NET
        End Get
        Set(ByVal value As String)
            _NET = value
        End Set
    End Property
    Public Property Last() As String
        Get
            Return _Last
        End Get
        Set(ByVal value As String)
            _Last = value
        End Set
    End Property
    Public Property Contract() As Integer
        Get
            Return _Contract
        End Get
        Set(ByVal value As Integer)
            _Contract = value
        End Set
    End Property
    Public Property Price() As String
        Get
            Return _Price
        End Get
        Set(ByVal value As String)
            _Price = value
        End Set
    End Property
    Public Property DateTime() As String
        Get
            Return _DateTime
        End Get
        Set(ByVal value As String)
            _DateTime = value
        End Set
    End Property
    Public Property LS() As String
        Get
            Return _LS
        End Get
        Set(ByVal value As String)
            _LS = value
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
    Public Sub Calculate(ByVal Contract As Integer, ByVal Comm As Double, ByVal Mul As Double)
        Dim dbl_Last As Double = 0.0
        Dim dbl_Price As Double = 0.0
        Dim strPL As String = ""
        Dim dblCom As Double = 0.0
        Try
            If (Trim(_LS) = "L") Then
                dbl_Last = _Last
                dbl_Price = _Price

            Else
                dbl_Last = _Price
                dbl_Price = _Last

            End If
            dblCom = Contract * Comm
            strPL = (dbl_Last - dbl_Price) * Contract * Mul - dblCom
            If (strPL = "") Then
                strPL = 0
            End If
            sumCalPort = sumCalPort + strPL
            _PL = sumCalPort.ToString("#,##0.00")
            sumnetcom = sumnetcom + dblCom
            _TotalCommission = sumnetcom.ToString("#,##0.00")
        Catch ex As Exception
            MsgBox("Class clsPortfolioTFEX | Sub AddNet | " & ex.Message)

        End Try
    End Sub
    Public Sub CalNet(ByVal Init As Double)
        Try
            If _PL = "" Then
                _PL = 0
            End If
            _NET = ((_Contract * Init) + _PL).ToString("#,##0.00")
        Catch ex As Exception
            MsgBox("Class clsPortfolioTFEX | Sub RefreshTextMatrix | " & ex.Message)
        End Try
    End Sub
End Class
