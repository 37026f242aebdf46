''' <summary>
''' Holds one symbol's quote and trading totals, which clsListSymbols reads to paint and filter the
''' grid. Every numeric field starts at zero except BoardLot, which starts at 1. Most setters store
''' only when the value differs and raise no notification, so they behave like plain fields.
''' </summary>
Public Class clsSymbol
    Private strSymbol As String = ""
    ''' <summary>
    ''' A zero Last or Prev gives the grid its no-change colour, and a zero Prev also turns both
    ''' change columns into N/A.
    ''' </summary>
    Private dblLast As Double = 0
    Private dblChg As Double = 0
    Private dblPerChg As Double = 0
    ''' <summary>
    ''' PerBuy and PerSell are only displayed, with two decimals. The direction filter compares the
    ''' raw buy and sell volumes instead.
    ''' </summary>
    Private dblPerBuy As Double = 0
    Private dblPerSell As Double = 0
    ''' <summary>
    ''' AccVol and AccVal fill the volume and value columns, and they must strictly exceed the
    ''' volume and value limits whenever any threshold is set.
    ''' </summary>
    Private dblAccVol As Double = 0
    Private dblAccVal As Double = 0
    ''' <summary>
    ''' Must strictly exceed the converted AvgVal5 limit whenever any threshold is set.
    ''' </summary>
    Private dblAvgVal5 As Double = 0
    Private dblPrev As Double = 0
    ''' <summary>
    ''' Ceiling and Floor are compared with Last by exact equality to pick the limit colours, and
    ''' this is checked before any comparison with Prev.
    ''' </summary>
    Private dblCeiling As Double = 0
    Private dblFloor As Double = 0
    ''' <summary>
    ''' Starts at 1, so volume times BoardLot in the grid equals AccVol until a lot size is set.
    ''' </summary>
    Private intBoardLot As Integer = 1
    ''' <summary>
    ''' ChkCondition needs "A" for most groups and "S" for TypeMai. Other values can match only the
    ''' all, warrant, foreign, industry or sector filters.
    ''' </summary>
    Private strMarketID As String = ""
    ''' <summary>
    ''' Compared, trimmed and upper-cased, with the window's industry and sector filters.
    ''' </summary>
    Private strIndustryName As String = ""
    Private strSectorName As String = ""
    ''' <summary>
    ''' The buy and sell totals are compared strictly for the PercentBuy and PercentSell direction
    ''' test, so equal totals pass neither.
    ''' </summary>
    Private dblAccSellVol As Double = 0
    Private dblAccBuyVol As Double = 0

    Public Property AccSellVol() As Double
        Get
            Return dblAccSellVol
        End Get
        Set(ByVal Value As Double)
            dblAccSellVol = Value
        End Set
    End Property

    Public Property AccBuyVol() As Double
        Get
            Return dblAccBuyVol
        End Get
        Set(ByVal Value As Double)
            dblAccBuyVol = Value
        End Set
    End Property

    Public Property SectorName() As String
        Get
            Return strSectorName
        End Get
        Set(ByVal Value As String)
            strSectorName = Value
        End Set
    End Property

    Public Property IndustryName() As String
        Get
            Return strIndustryName
        End Get
        Set(ByVal Value As String)
            strIndustryName = Value
        End Set
    End Property

    Public Property MarketID() As String
        Get
            Return strMarketID
        End Get
        Set(ByVal Value As String)
            strMarketID = Value
        End Set
    End Property

    Public Property BoardLot() As Integer
        Get
            Return intBoardLot
        End Get
        Set(ByVal Value As Integer)
            If Me.intBoardLot <> Value Then
                intBoardLot = Value
            End If
        End Set
    End Property

    Public Property Prev() As Double
        Get
            Return dblPrev
        End Get
        Set(ByVal Value As Double)
            If Me.dblPrev <> Value Then
                dblPrev = Value
            End If
        End Set
    End Property

    Public Property AccVol() As Double
        Get
            Return dblAccVol
        End Get
        Set(ByVal Value As Double)
            If Me.dblAccVol <> Value Then
                dblAccVol = Value
            End If
        End Set
    End Property

    Public Property AvgVal5() As Double
        Get
            Return dblAvgVal5
        End Get
        Set(ByVal Value As Double)
            If Me.dblAvgVal5 <> Value Then
                dblAvgVal5 = Value
            End If
        End Set
    End Property

    Public Property AccVal() As Double
        Get
            Return dblAccVal
        End Get
        Set(ByVal Value As Double)
            If Me.dblAccVal <> Value Then
                dblAccVal = Value
            End If
        End Set
    End Property

    Public Property Ceiling() As Double
        Get
            Return dblCeiling
        End Get
        Set(ByVal Value As Double)
            If Me.dblCeiling <> Value Then
                dblCeiling = Value
            End If
        End Set
    End Property

    Public Property Floor() As Double
        Get
            Return dblFloor
        End Get
        Set(ByVal Value As Double)
            If Me.dblFloor <> Value Then
                dblFloor = Value
            End If
        End Set
    End Property

    Public Property PerSell() As Double
        Get
            Return dblPerSell
        End Get
        Set(ByVal Value As Double)
            If Me.dblPerSell <> Value Then
                dblPerSell = Value
            End If
        End Set
    End Property

    Public Property PerBuy() As Double
        Get
            Return dblPerBuy
        End Get
        Set(ByVal Value As Double)
            If Me.dblPerBuy <> Value Then
                dblPerBuy = Value
            End If
        End Set
    End Property

    Public Property PerChg() As Double
        Get
            Return dblPerChg
        End Get
        Set(ByVal Value As Double)
            If Me.dblPerChg <> Value Then
                dblPerChg = Value
            End If
        End Set
    End Property

    Public Property Symbol() As String
        Get
            Return strSymbol
        End Get
        Set(ByVal Value As String)
            If Me.strSymbol <> Value Then
                strSymbol = Value
            End If
        End Set
    End Property

    Public Property Last() As Double
        Get
            Return dblLast
        End Get
        Set(ByVal Value As Double)
            If Me.dblLast <> Value Then
                dblLast = Value
            End If
        End Set
    End Property

    Public Property Chg() As Double
        Get
            Return dblChg
        End Get
        Set(ByVal Value As Double)
            If Me.dblChg <> Value Then
                dblChg = Value
            End If
        End Set
    End Property
End Class
