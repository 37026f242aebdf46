' Carries one symbol's figures as a plain data record: prices, limits, volumes, percentages and a
' counter. Each sits behind a property with no validation or calculation. The only transformation
' is on Symbol, which reads back trimmed and upper-cased. Every other getter returns what was last
' stored. Numeric fields start at zero, except BoardLot, which starts at 1.
Option Explicit On

Imports clsGridList

Public Class clsSymbol
#Region "Declare Variables"

#End Region

#Region "Properties"
    ''' <summary>
    ''' Starts as an empty string so the Symbol getter can trim it before any assignment.
    ''' </summary>
    Private strSymbol As String = ""
    Private dblAvgVol5 As Double
    Private dblTradeVol As Double
    Private dblPCMPR As Double
    Private dblAccVol As Double
    Private dblLast As Double
    Private dblChg As Double
    Private intNo As Integer
    ''' <summary>
    ''' Defaults to 1, unlike the other numeric fields, which default to 0.
    ''' </summary>
    Private intBoardLot As Integer = 1
    Private dblCeiling As Double
    Private dblFloor As Double
    Private dblPChg As Double
    Private dblBuyVol As Double
    Private dblSellVol As Double
    ''' <summary>
    ''' PBuyVol and PSellVol are stored apart from BuyVol and SellVol, and nothing in this class
    ''' derives one pair from the other.
    ''' </summary>
    Private dblPBuyVol As Double
    Private dblPSellVol As Double
    Private dblPrev As Double
    ''' <summary>
    ''' Independent of dblAvgVol5 despite the similar name; the two are set and read separately.
    ''' </summary>
    Private dblAvgVal5 As Double
    Private dblIPO As Double
#End Region

#Region "Class Method"
    Public Property Prev() As Double
        Get
            Return dblPrev
        End Get
        Set(ByVal value As Double)
            ' Most setters here compare before assigning, which leaves the same state as a direct
            ' assignment. Ceiling, Floor and BoardLot simply assign.
            If dblPrev <> value Then
                dblPrev = value
            End If
        End Set
    End Property

    Public Property IPO() As Double
        Get
            Return dblIPO
        End Get
        Set(ByVal value As Double)
            If dblIPO <> value Then
                dblIPO = value

            End If
        End Set
    End Property

    Public Property AvgVal5() As Double
        Get
            Return dblAvgVal5
        End Get
        Set(ByVal value As Double)
            If dblAvgVal5 <> value Then
                dblAvgVal5 = value
            End If
        End Set
    End Property

    Public Property SellVol() As Double
        Get
            Return dblSellVol
        End Get
        Set(ByVal value As Double)
            If dblSellVol <> value Then
                dblSellVol = value
            End If
        End Set
    End Property

    Public Property BuyVol() As Double
        Get
            Return dblBuyVol
        End Get
        Set(ByVal value As Double)
            If dblBuyVol <> value Then
                dblBuyVol = value
            End If
        End Set
    End Property

    Public Property PSellVol() As Double
        Get
            Return dblPSellVol
        End Get
        Set(ByVal value As Double)
            If dblPSellVol <> value Then
                dblPSellVol = value
            End If
        End Set
    End Property

    Public Property PBuyVol() As Double
        Get
            Return dblPBuyVol
        End Get
        Set(ByVal value As Double)
            If dblPBuyVol <> value Then
                dblPBuyVol = value
            End If
        End Set
    End Property

    Public Property PChg() As Double
        Get
            Return dblPChg
        End Get
        Set(ByVal value As Double)
            If dblPChg <> value Then
                dblPChg = value
            End If
        End Set
    End Property

    Public Property Ceiling() As Double
        Get
            Return dblCeiling
        End Get
        Set(ByVal value As Double)
            ' No check relates Ceiling to Floor, or either of them to Last, so callers must keep
            ' these values consistent.
            dblCeiling = value
        End Set
    End Property

    Public Property Floor() As Double
        Get
            Return dblFloor
        End Get
        Set(ByVal value As Double)
            dblFloor = value
        End Set
    End Property

    Public Property BoardLot() As Integer
        Get
            Return intBoardLot
        End Get
        Set(ByVal value As Integer)
            intBoardLot = value
        End Set
    End Property

    Public Property No() As Integer
        Get
            Return intNo
        End Get
        Set(ByVal value As Integer)
            If intNo <> value Then
                intNo = value
            End If
        End Set
    End Property

    Public Property Symbol() As String
        Get
            ' Normalizes on read, not on write. Setting " abc " stores the spaces and lower case,
            ' but the getter returns "ABC". Lookups keyed by Symbol, such as
            ' clsListOfSymbols.Remove, therefore treat differently spaced or cased inputs as one
            ' symbol.
            Return strSymbol.Trim.ToUpper()
        End Get
        Set(ByVal value As String)
            ' The comparison uses the raw stored text, so assigning "ABC" over "abc" still
            ' replaces the field even though Symbol reads the same before and after.
            If strSymbol <> value Then
                strSymbol = value
            End If
        End Set
    End Property

    Public Property AvgVol5() As Double
        Get
            Return dblAvgVol5
        End Get
        Set(ByVal value As Double)
            If dblAvgVol5 <> value Then
                dblAvgVol5 = value
            End If
        End Set
    End Property

    Public Property TradeVol() As Double
        Get
            Return dblTradeVol
        End Get
        Set(ByVal value As Double)
            If dblTradeVol <> value Then
                dblTradeVol = value
            End If
        End Set
    End Property

    Public Property PCMPR() As Double
        Get
            Return dblPCMPR
        End Get
        Set(ByVal value As Double)
            If dblPCMPR <> value Then
                dblPCMPR = value
            End If
        End Set
    End Property

    Public Property AccVol() As Double
        Get
            Return dblAccVol
        End Get
        Set(ByVal value As Double)
            If dblAccVol <> value Then
                dblAccVol = value
            End If
        End Set
    End Property

    Public Property Last() As Double
        Get
            Return dblLast
        End Get
        Set(ByVal value As Double)
            If dblLast <> value Then
                dblLast = value
            End If
        End Set
    End Property

    Public Property Chg() As Double
        Get
            Return dblChg
        End Get
        Set(ByVal value As Double)
            If dblChg <> value Then
                dblChg = value
            End If
        End Set
    End Property
#End Region
End Class
