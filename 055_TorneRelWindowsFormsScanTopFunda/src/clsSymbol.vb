''' <summary>
''' Holds one symbol's market figures as eleven Double fields, each starting at 0 and numbered 1 to
''' 11 in the comments above it, next to the symbol text. Every property setter writes only when the
''' new value differs from the stored one. clsSymbols keeps these objects in a list and finds them
''' by Symbol.
''' </summary>
Public Class clsSymbol
    Private strSymbol As String = ""
    '1
    Private dblLast As Double = 0
    '2
    Private dblChg As Double = 0
    '3
    Private dblAvgVal5 As Double = 0
    '4
    Private dblPBV As Double = 0
    '5
    Private dblPE As Double = 0
    '6
    Private dblDividend As Double = 0
    '7
    Private dblIPO As Double = 0
    '8
    Private dblPrev As Double = 0
    '9
    Private dblCeiling As Double = 0
    '10
    Private dblFloor As Double = 0
    '11
    Private dblBoardLot As Double = 0
    Public Property BoardLot() As Double
        Get
            Return dblBoardLot
        End Get
        Set(ByVal [Value] As Double)
            ' The guard changes the result only for zero: -0.0 equals 0.0, so writing -0.0 over a
            ' stored 0 keeps positive zero, while NaN never equals itself and so is always
            ' written. The same holds for each Double setter below.
            If (Me.dblBoardLot <> [Value]) Then
                Me.dblBoardLot = [Value]
            End If
        End Set
    End Property
    Public Property Floor() As Double
        Get
            Return dblFloor
        End Get
        Set(ByVal [Value] As Double)
            If (Me.dblFloor <> [Value]) Then
                Me.dblFloor = [Value]
            End If
        End Set
    End Property
    Public Property Ceiling() As Double
        Get
            Return dblCeiling
        End Get
        Set(ByVal [Value] As Double)
            If (Me.dblCeiling <> [Value]) Then
                Me.dblCeiling = [Value]
            End If
        End Set
    End Property
    Public Property Prev() As Double
        Get
            Return dblPrev
        End Get
        Set(ByVal [Value] As Double)
            If (Me.dblPrev <> [Value]) Then
                Me.dblPrev = [Value]
            End If
        End Set
    End Property
    Public Property IPO() As Double
        Get
            Return dblIPO
        End Get
        Set(ByVal [Value] As Double)
            If (Me.dblIPO <> [Value]) Then
                Me.dblIPO = [Value]
            End If
        End Set
    End Property
    Public Property Dividend() As Double
        Get
            Return dblDividend
        End Get
        Set(ByVal [Value] As Double)
            If (Me.dblDividend <> [Value]) Then
                Me.dblDividend = [Value]
            End If
        End Set
    End Property
    Public Property PE() As Double
        Get
            Return dblPE
        End Get
        Set(ByVal [Value] As Double)
            If (Me.dblPE <> [Value]) Then
                Me.dblPE = [Value]
            End If
        End Set
    End Property
    Public Property PBV() As Double
        Get
            Return dblPBV
        End Get
        Set(ByVal [Value] As Double)
            If (Me.dblPBV <> [Value]) Then
                Me.dblPBV = [Value]
            End If
        End Set
    End Property
    Public Property AvgVal5() As Double
        Get
            Return dblAvgVal5
        End Get
        Set(ByVal [Value] As Double)
            If (Me.dblAvgVal5 <> [Value]) Then
                Me.dblAvgVal5 = [Value]
            End If
        End Set
    End Property
    Public Property Chg() As Double
        Get
            Return dblChg
        End Get
        Set(ByVal [Value] As Double)
            If (Me.dblChg <> [Value]) Then
                Me.dblChg = [Value]
            End If
        End Set
    End Property
    Public Property Last() As Double
        Get
            Return dblLast
        End Get
        Set(ByVal [Value] As Double)
            If (Me.dblLast <> [Value]) Then
                Me.dblLast = [Value]
            End If
        End Set
    End Property
    Public Property Symbol() As String
        Get
            Return strSymbol
        End Get
        Set(ByVal [Value] As String)
            ' Visual Basic compares Nothing equal to "", so assigning Nothing over an empty symbol
            ' leaves "" stored, though over a non-empty one it stores Nothing. The comparison also
            ' follows the project's Option Compare setting, so under Text comparison a change in
            ' letter case alone is not stored.
            If (Me.strSymbol <> [Value]) Then
                Me.strSymbol = [Value]
            End If
        End Set
    End Property
End Class
