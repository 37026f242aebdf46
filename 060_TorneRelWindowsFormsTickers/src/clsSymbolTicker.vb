''' <summary>
''' Three plain data holders for a ticker display. clsCoItem carries one column's name, text and
''' visible flag. clsColumns keeps an ordered list of those items and can write the first nine
''' visible flags as one semicolon-separated string. clsSymbolTicker holds one symbol's quote
''' fields, mostly as strings; Vol and Val are formatted with thousands separators when set, and
''' Symbol and IPO are reshaped when read. Most setters assign only when the new value differs, so
''' setting an equal value leaves the field as it was.
''' </summary>
Public Class clsCoItem

    Private m_ColName As String
    Private m_ColVisible As Boolean = True

    Private m_Text As String = ""

    Public Property Text() As String
        Get
            Return m_Text
        End Get
        Set(ByVal value As String)
            If Not m_Text = value Then
                m_Text = value
            End If
        End Set
    End Property

    Public Property ColName() As String
        Get
            Return m_ColName
        End Get
        Set(ByVal value As String)
            If Not m_ColName = value Then
                m_ColName = value
            End If
        End Set
    End Property

    Public Property ColVisible() As Boolean
        Get
            Return m_ColVisible
        End Get
        Set(ByVal value As Boolean)
            If Not m_ColVisible = value Then
                m_ColVisible = value
            End If
        End Set
    End Property
End Class

Public Class clsColumns
    ''' <summary>
    ''' Created empty with each instance; the Column setter replaces the whole list, so callers
    ''' share whatever list they assign.
    ''' </summary>
    Private m_ColItem As New List(Of clsCoItem)

    Public Property Column() As List(Of clsCoItem)
        Get
            Return m_ColItem
        End Get
        Set(ByVal value As List(Of clsCoItem))
            m_ColItem = value

        End Set
    End Property
    ''' <summary>
    ''' Reads positions 0 to 8 in order, so the result has nine entries such as
    ''' "True;True;False;True;True;True;True;True;False", with the leading separator stripped.
    ''' </summary>
    Public Function GetColVisible() As String
        Dim sList As String = ""
        Dim oItem As clsCoItem = Nothing
        Dim i As Byte
        Try
            ' With fewer than nine items, Column(i) throws. The catch reports the declaring type
            ' and method, and the partial string is returned with its leading ";" still in place.
            For i = 0 To 8
                oItem = Me.Column(i)
                sList &= ";" & oItem.ColVisible
            Next
            sList = Trim(sList)
            ' Each entry is added as ";" plus the flag, so the string always starts with a
            ' separator; dropping its first character removes it.
            sList = sList.Substring(1, sList.Length - 1)
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try
        Return sList
    End Function
End Class

Public Class clsSymbolTicker
    'arrow, sym, side, vol, val, last, chg, pchg, flr, cl, tm, ps, av, vr

    Private strArrow As String
    Private oColorArrow As Color

    Private strSymbol As String = ""
    Private strSide As String
    Private strVol As String
    Private strVal As String
    Private strLast As String
    Private strChg As String
    Private strPChg As String
    Private strFloor As String
    Private strCeiling As String
    Private strTime As String
    Private strSectorName As String
    Private strBoardLot As String
    Private dblPrev As Double

    Private m_MarketID As String
    '-- Add IPO
    Private strIPO As String = "0"
    '-- Add 2 Decimal
    Private strDecimal As String = "#,##0.00"
    ''' <summary>
    ''' Holds a number format pattern, "#,##0.00" by default. It is stored and returned exactly as
    ''' given, without validation.
    ''' </summary>
    Public Property [Decimal]() As String
        Get
            Return strDecimal
        End Get
        Set(ByVal value As String)
            strDecimal = value
        End Set
    End Property
    Public Property IPO() As String
        Get
            ' A numeric value is shown with two decimals, so "1500" reads back as "1,500.00" and
            ' the default "0" as "0.00". Text that is not numeric is returned unchanged. This
            ' getter uses its own fixed pattern, not the Decimal property.
            If IsNumeric(strIPO) Then
                Return Format(CDbl(strIPO), "#,##0.00")
            Else
                Return strIPO
            End If
        End Get
        Set(ByVal value As String)
            strIPO = value
        End Set
    End Property
    Public Property MarketID() As String
        Get
            Return m_MarketID
        End Get
        Set(ByVal value As String)
            m_MarketID = value
        End Set
    End Property

    Public Property Prev() As Double
        Get
            Return dblPrev
        End Get
        Set(ByVal value As Double)
            dblPrev = value
        End Set
    End Property

    Public Property BoardLot() As String
        Get
            Return strBoardLot
        End Get
        Set(ByVal value As String)
            strBoardLot = value
        End Set
    End Property

    Public Property SectorName() As String
        Get
            Return strSectorName
        End Get
        Set(ByVal value As String)
            If Not strSectorName = value Then
                strSectorName = value
            End If
        End Set
    End Property

    Public Property Arrow() As String
        Get

            Return strArrow
        End Get
        Set(ByVal value As String)
            If Not strArrow = value Then
                strArrow = value
            End If
        End Set
    End Property

    Public Property ColorArrow() As Color
        Get
            Return oColorArrow
        End Get
        Set(ByVal value As Color)
            If oColorArrow <> value Then
                oColorArrow = value

            End If
        End Set
    End Property

    Public Property Symbol() As String
        Get
            ' The stored text is kept raw but always read trimmed and upper-cased, so " abc " is
            ' returned as "ABC". The setter compares against the raw stored text.
            Return strSymbol.Trim.ToUpper
        End Get
        Set(ByVal value As String)
            If Not strSymbol = value Then
                strSymbol = value
            End If
        End Set
    End Property

    Public Property Side() As String
        Get
            Return strSide
        End Get
        Set(ByVal value As String)
            If Not strSide = value Then
                strSide = value

            End If
        End Set
    End Property

    Public Property Val() As String
        Get
            Return strVal
        End Get
        Set(ByVal value As String)
            If Not strVal = value Then
                ' The raw input is compared with the already formatted stored text. Setting "1500"
                ' stores "1,500"; setting "1500" again still reformats, while "1,500" matches and
                ' is skipped. Text that is not numeric makes CDbl throw.
                strVal = Format(CDbl(value), "#,##0")
            End If
        End Set
    End Property

    Public Property Vol() As String
        Get
            Return strVol
        End Get
        Set(ByVal value As String)
            If Not strVol = value Then
                ' Same handling as Val: "1234.6" is rounded and stored as "1,235", with separators
                ' taken from the current culture.
                strVol = Format(CDbl(value), "#,##0")
            End If
        End Set
    End Property

    Public Property Last() As String
        Get
            Return strLast
        End Get
        Set(ByVal value As String)
            If Not strLast = value Then
                strLast = value

            End If
        End Set
    End Property

    Public Property Chg() As String
        Get
            Return strChg
        End Get
        Set(ByVal value As String)
            If Not strChg = value Then
                strChg = value

            End If
        End Set
    End Property

    Public Property PChg() As String
        Get
            Return strPChg
        End Get
        Set(ByVal value As String)
            If Not strPChg = value Then
                strPChg = value

            End If
        End Set
    End Property

    Public Property Floor() As String
        Get
            Return strFloor
        End Get
        Set(ByVal value As String)
            If Not strFloor = value Then
                strFloor = value

            End If
        End Set
    End Property

    Public Property Ceiling() As String
        Get
            Return strCeiling
        End Get
        Set(ByVal value As String)
            If Not strCeiling = value Then
                strCeiling = value

            End If
        End Set
    End Property

    Public Property Time() As String
        Get
            Return strTime
        End Get
        Set(ByVal value As String)
            If Not strTime = value Then
                strTime = value

            End If
        End Set
    End Property

End Class
