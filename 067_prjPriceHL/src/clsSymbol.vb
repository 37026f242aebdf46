''' <summary>
''' Holds one symbol's price fields and the grid row they occupy, and paints them into that row of a
''' wcPriceHL grid. Both painting methods apply the same colour and text rules. AddDataToGridList
''' writes ForeColorMatrix and TextMatrix directly. RefreshTextMatrix instead goes through the
''' view's RefreshFontColor and RefreshTextMatrix methods. Row selects the grid row, and idx members
''' select the columns.
''' </summary>
Public Class clsSymbol
    Private m_Symbol As String = ""
    Private m_Prev As Double
    Private m_Open As Double
    Private m_High As Double
    Private m_Low As Double
    Private m_Last As Double
    Private m_Chg As Double
    Private m_PChg As Double
    ''' <summary>
    ''' This default gives the Time getter's CDate a parseable string even before any time has been
    ''' set.
    ''' </summary>
    Private m_Time As String = "00:00:00"
    ''' <summary>
    ''' Ceiling and Floor both default to 99999, so until they are set the Ceiling/Floor colour
    ''' branches match only a price of exactly 99999. When Ceiling equals Floor, Ceiling wins
    ''' because it is tested first.
    ''' </summary>
    Private m_Ceiling As Double = 99999
    Private m_Floor As Double = 99999
    Private m_Row As Integer
    Private m_Secnum As Integer

    Private m_IPO As Double
    Public Property IPO() As Double
        Get
            Return m_IPO
        End Get
        Set(ByVal value As Double)
            m_IPO = value
        End Set
    End Property

    Public Property Symbol() As String
        Get
            ' Upper-casing and trimming happen on each read; the stored text stays as given.
            ' Comparisons should therefore use the property, not the field: a stored " abc " reads
            ' as "ABC".
            Return m_Symbol.ToUpper.Trim
        End Get
        Set(ByVal value As String)
            m_Symbol = value
        End Set
    End Property

    Public Property Prev() As Double
        Get
            Return m_Prev
        End Get
        Set(ByVal value As Double)
            m_Prev = value
        End Set
    End Property

    Public Property Open() As Double
        Get
            Return m_Open
        End Get
        Set(ByVal value As Double)
            m_Open = value
        End Set
    End Property

    Public Property High() As Double
        Get
            Return m_High
        End Get
        Set(ByVal value As Double)
            m_High = value
        End Set
    End Property

    Public Property Low() As Double
        Get
            Return m_Low
        End Get
        Set(ByVal value As Double)
            m_Low = value
        End Set
    End Property

    Public Property Last() As Double
        Get
            Return m_Last
        End Get
        Set(ByVal value As Double)
            m_Last = value
        End Set
    End Property

    Public Property Chg() As Double
        Get
            Return m_Chg
        End Get
        Set(ByVal value As Double)
            m_Chg = value
        End Set
    End Property

    Public Property PChg() As Double
        Get
            Return m_PChg
        End Get
        Set(ByVal value As Double)
            m_PChg = value
        End Set
    End Property

    Public Property Time() As String
        Get
            ' The stored string is parsed with CDate on every read and re-rendered as 24-hour
            ' time, e.g. "9:05:03 PM" becomes "21:05:03". A string CDate cannot parse is accepted
            ' by the setter but throws here on read.
            Return Format(CDate(m_Time), "HH:mm:ss")
        End Get
        Set(ByVal value As String)
            m_Time = value
        End Set
    End Property

    Public Property Ceiling() As Double
        Get
            Return m_Ceiling
        End Get
        Set(ByVal value As Double)
            m_Ceiling = value
        End Set
    End Property

    Public Property Floor() As Double
        Get
            Return m_Floor
        End Get
        Set(ByVal value As Double)
            m_Floor = value
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Return m_Row
        End Get
        Set(ByVal value As Integer)
            m_Row = value
        End Set
    End Property

    Public Property Secnum() As Integer
        Get
            Return m_Secnum
        End Get
        Set(ByVal value As Integer)
            m_Secnum = value
        End Set
    End Property


    ''' <summary>
    ''' Sets colours first and text second for each column of this symbol's row, all through the
    ''' view's refresh methods.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal oProperty As wcPriceHL)

        With oProperty
            Dim ColorText As System.Drawing.Color

            ' Prev and Time columns always take fixed colours. Open, High, Low and Last go through
            ' a cascade: a zero price, or a missing baseline (Prev and IPO both 0), gives
            ' NoChgColor; otherwise a price equal to Ceiling or Floor gives that colour; otherwise
            ' GetCompareColor decides.
            .RefreshFontColor(Me.Row, idx.Prev, .PrevColor)
            .RefreshFontColor(Me.Row, idx.Time, .DateTimeColor)
            'Last
            If Me.Last = 0 OrElse (Me.Prev = 0 AndAlso Me.IPO = 0) Then
                ColorText = .NoChgColor
            ElseIf Me.Last = Me.Ceiling Then
                ColorText = .CeilingColor
            ElseIf Me.Last = Me.Floor Then
                ColorText = .FloorColor
            Else
                ' Last is not compared with Prev. Instead it is 0 against Chg, so its colour
                ' follows the stored change value.
                ColorText = .GetCompareColor(0, Me.Chg)
            End If

            ' The Symbol column shares whatever colour Last received.
            .RefreshFontColor(Me.Row, idx.Symbol, ColorText)
            .RefreshFontColor(Me.Row, idx.Last, ColorText)
            'Open
            If Me.Open = 0 OrElse (Me.Prev = 0 AndAlso Me.IPO = 0) Then
                ColorText = .NoChgColor
            ElseIf Me.Open = Me.Ceiling Then
                ColorText = .CeilingColor
            ElseIf Me.Open = Me.Floor Then
                ColorText = .FloorColor
            Else
                ' "If Me.IPO" converts the Double to Boolean, so any nonzero IPO, e.g. 12.5,
                ' becomes the comparison reference. Prev is used only when IPO is exactly 0.
                If Me.IPO Then
                    ColorText = .GetCompareColor(Me.IPO, Me.Open)
                Else
                    ColorText = .GetCompareColor(Me.Prev, Me.Open)
                End If

            End If

            .RefreshFontColor(Me.Row, idx.Open, ColorText)
            'High
            If Me.High = 0 OrElse (Me.Prev = 0 AndAlso Me.IPO = 0) Then
                ColorText = .NoChgColor
            ElseIf Me.High = Me.Ceiling Then
                ColorText = .CeilingColor
            ElseIf Me.High = Me.Floor Then
                ColorText = .FloorColor
            Else
                If Me.IPO Then
                    ColorText = .GetCompareColor(Me.IPO, Me.High)
                Else
                    ColorText = .GetCompareColor(Me.Prev, Me.High)
                End If

            End If

            .RefreshFontColor(Me.Row, idx.High, ColorText)
            'Low
            If Me.Low = 0 OrElse (Me.Prev = 0 AndAlso Me.IPO = 0) Then
                ColorText = .NoChgColor
            ElseIf Me.Low = Me.Ceiling Then
                ColorText = .CeilingColor
            ElseIf Me.Low = Me.Floor Then
                ColorText = .FloorColor
            Else
                If Me.IPO Then
                    ColorText = .GetCompareColor(Me.IPO, Me.Low)
                Else
                    ColorText = .GetCompareColor(Me.Prev, Me.Low)
                End If

            End If

            .RefreshFontColor(Me.Row, idx.Low, ColorText)

            'Chg
            ColorText = .GetCompareColor(0, Me.Chg)
            .RefreshFontColor(Me.Row, idx.Chg, ColorText)
            'PChg
            ColorText = .GetCompareColor(0, Me.PChg)
            .RefreshFontColor(Me.Row, idx.PChg, ColorText)



            ' Last is always underlined, while the Chg underline follows the view's Link flag
            ' here. AddDataToGridList underlines Chg unconditionally.
            .oGridList.TextUnderlineMatrix(Me.Row, idx.Last) = True
            If .Link Then
                .oGridList.TextUnderlineMatrix(Me.Row, idx.Chg) = True
            Else
                .oGridList.TextUnderlineMatrix(Me.Row, idx.Chg) = False
            End If
            .RefreshTextMatrix(Me.Row, idx.Symbol, Me.Symbol)
            ' With no Prev but a nonzero IPO, the Prev column shows IPO instead. For example, Prev
            ' 0 and IPO 25 display "25.00". The format "#,##0.00" renders 1234.5 as "1,234.50".
            If Me.Prev = 0 AndAlso Me.IPO Then
                .RefreshTextMatrix(Me.Row, idx.Prev, Format(CDbl(Me.IPO), "#,##0.00"))
            Else
                .RefreshTextMatrix(Me.Row, idx.Prev, Format(CDbl(Me.Prev), "#,##0.00"))
            End If


            .RefreshTextMatrix(Me.Row, idx.Open, Format(CDbl(Me.Open), "#,##0.00"))
            .RefreshTextMatrix(Me.Row, idx.High, Format(CDbl(Me.High), "#,##0.00"))
            .RefreshTextMatrix(Me.Row, idx.Low, Format(CDbl(Me.Low), "#,##0.00"))
            .RefreshTextMatrix(Me.Row, idx.Last, Format(CDbl(Me.Last), "#,##0.00"))
            ' With neither Prev nor IPO there is no baseline, so both change columns show "N/A"
            ' instead of the stored numbers.
            If Me.Prev = 0 AndAlso Me.IPO = 0 Then
                .RefreshTextMatrix(Me.Row, idx.Chg, "N/A")
                .RefreshTextMatrix(Me.Row, idx.PChg, "N/A")
            Else
                .RefreshTextMatrix(Me.Row, idx.Chg, Format(CDbl(Me.Chg), "#,##0.00"))
                .RefreshTextMatrix(Me.Row, idx.PChg, Format(CDbl(Me.PChg), "#,##0.00"))
            End If

            ' Reading Time runs the CDate parse, so a bad stored time throws here, after all other
            ' columns have already been written.
            .RefreshTextMatrix(Me.Row, idx.Time, Me.Time)
        End With

    End Sub

    ''' <summary>
    ''' Applies the same colour cascade and text rules as RefreshTextMatrix, but assigns oGridList's
    ''' ForeColorMatrix and TextMatrix cells directly rather than calling the view's Refresh
    ''' methods.
    ''' </summary>
    Public Sub AddDataToGridList(ByVal oProperty As wcPriceHL)

        With oProperty

            Dim ColorText As System.Drawing.Color

            .oGridList.ForeColorMatrix(Me.Row, idx.Prev) = .PrevColor
            .oGridList.ForeColorMatrix(Me.Row, idx.Time) = .DateTimeColor
            'Last
            If Me.Last = 0 OrElse (Me.Prev = 0 AndAlso Me.IPO = 0) Then
                ColorText = .NoChgColor
            ElseIf Me.Last = Me.Ceiling Then
                ColorText = .CeilingColor
            ElseIf Me.Last = Me.Floor Then
                ColorText = .FloorColor
            Else
                ColorText = .GetCompareColor(0, Me.Chg)
            End If

            .oGridList.ForeColorMatrix(Me.Row, idx.Symbol) = ColorText
            .oGridList.ForeColorMatrix(Me.Row, idx.Last) = ColorText
            'Open
            If Me.Open = 0 OrElse (Me.Prev = 0 AndAlso Me.IPO = 0) Then
                ColorText = .NoChgColor
            ElseIf Me.Open = Me.Ceiling Then
                ColorText = .CeilingColor
            ElseIf Me.Open = Me.Floor Then
                ColorText = .FloorColor
            Else
                If Me.IPO Then
                    ColorText = .GetCompareColor(Me.IPO, Me.Open)
                Else
                    ColorText = .GetCompareColor(Me.Prev, Me.Open)
                End If

            End If

            .oGridList.ForeColorMatrix(Me.Row, idx.Open) = ColorText
            'High
            If Me.High = 0 OrElse (Me.Prev = 0 AndAlso Me.IPO = 0) Then
                ColorText = .NoChgColor
            ElseIf Me.High = Me.Ceiling Then
                ColorText = .CeilingColor
            ElseIf Me.High = Me.Floor Then
                ColorText = .FloorColor
            Else
                If Me.IPO Then
                    ColorText = .GetCompareColor(Me.IPO, Me.High)
                Else
                    ColorText = .GetCompareColor(Me.Prev, Me.High)
                End If

            End If

            .oGridList.ForeColorMatrix(Me.Row, idx.High) = ColorText
            'Low
            If Me.Low = 0 OrElse (Me.Prev = 0 AndAlso Me.IPO = 0) Then
                ColorText = .NoChgColor
            ElseIf Me.Low = Me.Ceiling Then
                ColorText = .CeilingColor
            ElseIf Me.Low = Me.Floor Then
                ColorText = .FloorColor
            Else
                If Me.IPO Then
                    ColorText = .GetCompareColor(Me.IPO, Me.Low)
                Else
                    ColorText = .GetCompareColor(Me.Prev, Me.Low)
                End If

            End If

            .oGridList.ForeColorMatrix(Me.Row, idx.Low) = ColorText

            'Chg
            ColorText = .GetCompareColor(0, Me.Chg)
            .oGridList.ForeColorMatrix(Me.Row, idx.Chg) = ColorText
            'PChg
            ColorText = .GetCompareColor(0, Me.PChg)
            .oGridList.ForeColorMatrix(Me.Row, idx.PChg) = ColorText

            .oGridList.TextUnderlineMatrix(Me.Row, idx.Last) = True
            ' Unlike RefreshTextMatrix, Chg is underlined regardless of the Link setting.
            .oGridList.TextUnderlineMatrix(Me.Row, idx.Chg) = True

            .oGridList.TextMatrix(Me.Row, idx.Symbol) = "###0"
            .oGridList.TextMatrix(Me.Row, idx.Symbol) = Me.Symbol
            ' The same IPO substitution as in RefreshTextMatrix applies: a zero Prev with a
            ' nonzero IPO displays IPO in the Prev column.
            If Me.Prev = 0 AndAlso Me.IPO Then
                .oGridList.TextMatrix(Me.Row, idx.Prev) = Format(CDbl(Me.IPO), "#,##0.00")
            Else
                .oGridList.TextMatrix(Me.Row, idx.Prev) = Format(CDbl(Me.Prev), "#,##0.00")
            End If

            .oGridList.TextMatrix(Me.Row, idx.Open) = Format(CDbl(Me.Open), "#,##0.00")
            .oGridList.TextMatrix(Me.Row, idx.High) = Format(CDbl(Me.High), "#,##0.00")
            .oGridList.TextMatrix(Me.Row, idx.Low) = Format(CDbl(Me.Low), "#,##0.00")
            .oGridList.TextMatrix(Me.Row, idx.Last) = Format(CDbl(Me.Last), "#,##0.00")
            ' A missing baseline again shows "N/A" in both change columns.
            If Me.Prev = 0 AndAlso Me.IPO = 0 Then
                .oGridList.TextMatrix(Me.Row, idx.Chg) = "N/A"
                .oGridList.TextMatrix(Me.Row, idx.PChg) = "N/A"

            Else
                .oGridList.TextMatrix(Me.Row, idx.Chg) = Format(CDbl(Me.Chg), "#,##0.00")
                .oGridList.TextMatrix(Me.Row, idx.PChg) = Format(CDbl(Me.PChg), "#,##0.00")
            End If

            .oGridList.TextMatrix(Me.Row, idx.Time) = Me.Time
        End With
       
    End Sub

End Class
