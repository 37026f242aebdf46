''' <summary>
''' Holds one stock's quote fields and writes them into one row of the wcImpactStock grid. The
''' properties only store values. Most setters assign only when the new value differs; Volume always
''' assigns. AddDataToGrid colours each price cell by comparing it with Ceiling, Floor and a
''' reference price (Prev, or IPO when Prev is zero), then writes formatted text. With RefreshType
''' False it writes the grid's matrices directly; otherwise it goes through wcImpactStock's
''' RefreshFontColor and RefreshTextMatrix. SetDisplayVolume rescales the stored Volume by BoardLot
''' and rewrites column 10. Row must be set before either method runs, because it picks the grid
''' row.
''' </summary>
Public Class clsSymbol
    Private m_Symbol As String
    ''' <summary>
    ''' Starts at 1 so the BoardLot scaling in SetDisplayVolume leaves Volume unchanged until a real
    ''' lot size is assigned.
    ''' </summary>
    Private m_BoardLot As Integer = 1
    Private m_Ceiling As Double
    ''' <summary>
    ''' The Integer 0 is implicitly converted to text, so Chg starts as the numeric string "0" and
    ''' passes the IsNumeric checks in AddDataToGrid.
    ''' </summary>
    Private m_Chg As String = 0
    Private m_Floor As Double
    Private m_High As Double
    Private m_Impact As Double
    Private m_Last As Double
    Private m_Low As Double
    Private m_Open As Double
    Private m_PerMkt As Double
    Private m_Prev As Double
    ''' <summary>
    ''' Grid row index used for every cell that AddDataToGrid and SetDisplayVolume write.
    ''' </summary>
    Private m_Row As Integer
    Private m_Value As Double
    Private m_Volume As Double
    Private m_IPO As Double

    ''' <summary>
    ''' Fallback reference price: wherever Prev is zero, IPO takes its place for colour comparison
    ''' and for the text shown in column 5.
    ''' </summary>
    Public Property IPO() As Double
        Get
            IPO = m_IPO

        End Get
        Set(ByVal value As Double)
            If m_IPO <> value Then
                m_IPO = value

            End If

        End Set
    End Property

    Public Property Symbol() As String
        Get
            Symbol = m_Symbol
        End Get
        Set(ByVal Value As String)
            If m_Symbol <> Value Then
                m_Symbol = Value
            End If
        End Set
    End Property
    Public Property Impact() As Double
        Get
            Impact = m_Impact

        End Get
        Set(ByVal value As Double)
            If m_Impact <> value Then
                m_Impact = value

            End If

        End Set
    End Property
    Public Property Last() As Double
        Get
            Last = m_Last

        End Get
        Set(ByVal value As Double)
            If m_Last <> value Then
                m_Last = value

            End If

        End Set
    End Property
    ''' <summary>
    ''' Kept as String so that a non-numeric change text can be shown as it stands; every numeric
    ''' use is guarded by IsNumeric before CDbl.
    ''' </summary>
    Public Property Chg() As String
        Get
            Chg = m_Chg

        End Get
        Set(ByVal value As String)
            If m_Chg <> value Then
                m_Chg = value

            End If

        End Set
    End Property

    ''' <summary>
    ''' Main reference price. When both Prev and IPO are zero, every price cell gets NoChgColor and
    ''' column 4 shows "N/A".
    ''' </summary>
    Public Property Prev() As Double
        Get
            Prev = m_Prev

        End Get
        Set(ByVal value As Double)
            If m_Prev <> value Then
                m_Prev = value

            End If

        End Set
    End Property
    Public Property Open() As Double
        Get
            Open = m_Open

        End Get
        Set(ByVal value As Double)
            If m_Open <> value Then
                m_Open = value

            End If

        End Set
    End Property
    Public Property High() As Double
        Get
            High = m_High

        End Get
        Set(ByVal value As Double)
            If m_High <> value Then
                m_High = value

            End If

        End Set
    End Property
    Public Property Low() As Double
        Get
            Low = m_Low

        End Get
        Set(ByVal value As Double)
            If m_Low <> value Then
                m_Low = value

            End If

        End Set
    End Property
    Public Property PerMkt() As Double
        Get
            PerMkt = m_PerMkt

        End Get
        Set(ByVal value As Double)
            If m_PerMkt <> value Then
                m_PerMkt = value

            End If

        End Set
    End Property
    Public Property Volume() As Double
        Get
            Volume = m_Volume

        End Get
        Set(ByVal value As Double)

            m_Volume = value

        End Set
    End Property
    Public Property Value() As Double
        Get
            Value = m_Value

        End Get
        Set(ByVal value As Double)
            If m_Value <> value Then
                m_Value = value

            End If

        End Set
    End Property
    Public Property Row() As Integer
        Get
            Row = m_Row

        End Get
        Set(ByVal value As Integer)
            If m_Row <> value Then
                m_Row = value

            End If

        End Set
    End Property
    Public Property Ceiling() As Double
        Get
            Ceiling = m_Ceiling

        End Get
        Set(ByVal value As Double)
            If m_Ceiling <> value Then
                m_Ceiling = value

            End If

        End Set

    End Property
    Public Property Floor() As Double
        Get
            Floor = m_Floor

        End Get
        Set(ByVal value As Double)
            If m_Floor <> value Then
                m_Floor = value

            End If

        End Set

    End Property
    Public Property BoardLot() As Integer
        Get
            BoardLot = m_BoardLot

        End Get
        Set(ByVal value As Integer)
            If m_BoardLot <> value Then
                m_BoardLot = value

            End If

        End Set

    End Property

    ''' <summary>
    ''' Paints one grid row. Colours are decided first, then text is written. Columns used: 1
    ''' Symbol, 2 Impact, 3 Last, 4 Chg, 5 reference price, 6 Open, 7 High, 8 Low, 9 PerMkt, 10
    ''' Volume, 11 Value.
    ''' </summary>
    Public Sub AddDataToGrid(ByVal wcImpactStock As wcImpactStock, ByVal RefreshType As Boolean)
        Try
            With wcImpactStock

                Dim strValue As String
                ' False is the direct path that sets ForeColorMatrix and TextMatrix on oGridList.
                ' True sends the same decisions through wcImpactStock's Refresh helpers.
                If RefreshType = False Then

                    ' Columns 2, 9, 11, 10 and 5 get fixed colours from the form, whatever the
                    ' data.
                    .oGridList.ForeColorMatrix(Row, 11) = .ValueColor
                    .oGridList.ForeColorMatrix(Row, 2) = .ValueColor
                    .oGridList.ForeColorMatrix(Row, 9) = .ValueColor
                    .oGridList.ForeColorMatrix(Row, 10) = .VolumeColor

                    .oGridList.ForeColorMatrix(Row, 5) = .PrevColor
                    ' Order of tests: a zero price, or no reference price at all, gives NoChgColor
                    ' before any limit check, so a zero Open never matches a zero Ceiling or
                    ' Floor. Next, an exact limit hit wins. Otherwise the price is compared with
                    ' Prev, falling back to IPO. Example: Prev 10, Open 10.5, Ceiling 13, Floor 7
                    ' gives GetCompareColor(10, 10.5).
                    If Open = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .oGridList.ForeColorMatrix(Row, 6) = .NoChgColor
                    ElseIf (Open = Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, 6) = .CeilingColor
                    ElseIf (Open = Floor) Then
                        .oGridList.ForeColorMatrix(Row, 6) = .FloorColor
                    Else
                        If Prev <> 0 Then
                            .oGridList.ForeColorMatrix(Row, 6) = .GetCompareColor(Prev, Open)
                        ElseIf IPO <> 0 Then
                            .oGridList.ForeColorMatrix(Row, 6) = .GetCompareColor(IPO, Open)
                        Else
                            .oGridList.ForeColorMatrix(Row, 6) = .NoChgColor
                        End If


                    End If
                    ' Same rule as for Open, applied to High in column 7.
                    If High = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .oGridList.ForeColorMatrix(Row, 7) = .NoChgColor
                    ElseIf (High = Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, 7) = .CeilingColor
                    ElseIf (High = Floor) Then
                        .oGridList.ForeColorMatrix(Row, 7) = .FloorColor
                    Else
                        If Prev <> 0 Then
                            .oGridList.ForeColorMatrix(Row, 7) = .GetCompareColor(Prev, High)
                        ElseIf IPO <> 0 Then
                            .oGridList.ForeColorMatrix(Row, 7) = .GetCompareColor(IPO, High)
                        Else
                            .oGridList.ForeColorMatrix(Row, 7) = .NoChgColor
                        End If

                    End If

                    ' Same rule again, applied to Low in column 8.
                    If Low = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .oGridList.ForeColorMatrix(Row, 8) = .NoChgColor
                    ElseIf (Low = Ceiling) Then
                        .oGridList.ForeColorMatrix(Row, 8) = .CeilingColor
                    ElseIf (Low = Floor) Then
                        .oGridList.ForeColorMatrix(Row, 8) = .FloorColor
                    Else
                        If Prev <> 0 Then
                            .RefreshFontColor(Row, 8, .GetCompareColor(Prev, Low))
                        ElseIf IPO <> 0 Then
                            .RefreshFontColor(Row, 8, .GetCompareColor(IPO, Low))
                        Else
                            .RefreshFontColor(Row, 8, .NoChgColor)
                        End If

                    End If
                    ' Last decides the colour of both the Symbol cell (column 1) and the Last cell
                    ' (column 3), so the symbol takes the colour of the latest price.
                    If Last = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .oGridList.ForeColorMatrix(Row, 1) = .NoChgColor
                        .oGridList.ForeColorMatrix(Row, 3) = .NoChgColor
                    Else
                        If Last = Floor Then
                            .oGridList.ForeColorMatrix(Row, 1) = .FloorColor
                            .oGridList.ForeColorMatrix(Row, 3) = .FloorColor
                        ElseIf (Last = Ceiling) Then
                            .oGridList.ForeColorMatrix(Row, 1) = .CeilingColor
                            .oGridList.ForeColorMatrix(Row, 3) = .CeilingColor
                        Else
                            If Prev <> 0 Then
                                .oGridList.ForeColorMatrix(Row, 1) = .GetCompareColor(Prev, Last)
                                .oGridList.ForeColorMatrix(Row, 3) = .GetCompareColor(Prev, Last)
                            ElseIf IPO <> 0 Then
                                .oGridList.ForeColorMatrix(Row, 1) = .GetCompareColor(IPO, Last)
                                .oGridList.ForeColorMatrix(Row, 3) = .GetCompareColor(IPO, Last)
                            Else
                                .oGridList.ForeColorMatrix(Row, 1) = .NoChgColor
                                .oGridList.ForeColorMatrix(Row, 3) = .NoChgColor
                            End If

                        End If
                    End If

                    ' Chg is coloured against zero, so a positive change and a negative change get
                    ' the two compare colours. Non-numeric text never reaches CDbl, which would
                    ' throw on it.
                    If IsNumeric(Chg) Then
                        .oGridList.ForeColorMatrix(Row, 4) = .GetCompareColor(0, CDbl(Chg))
                    Else
                        .oGridList.ForeColorMatrix(Row, 4) = .NoChgColor
                    End If


                    ' Value passes through a string here and is turned back with CDbl at column
                    ' 11. For example, 1234567.8 becomes "1234567.8" and is shown as "1,234,568".
                    strValue = 0

                    If Value <> 0 Then
                        strValue = Value
                    Else
                        strValue = "0"
                    End If

                    .oGridList.TextMatrix(Row, 1) = Symbol
                    ' Impact and PerMkt get four decimals. Prices get two, so Last 1234.5 shows as
                    ' "1,234.50". Volume and Value are rounded to whole numbers with group
                    ' separators.
                    .oGridList.TextMatrix(Row, 2) = Format(Impact, "#,##0.0000")
                    .oGridList.TextMatrix(Row, 3) = Format(Last, "#,##0.00")

                    .oGridList.TextUnderlineMatrix(Row, 4) = True
                    If IsNumeric(Chg) Then
                        ' Without Prev or IPO there is no base for a change, so "N/A" replaces
                        ' even a numeric Chg.
                        If Prev = 0 AndAlso IPO = 0 Then
                            .oGridList.TextMatrix(Row, 4) = "N/A"
                        Else
                            .oGridList.TextMatrix(Row, 4) = Format(CDbl(Chg), "#,##0.00")
                        End If

                    Else
                        If Prev = 0 AndAlso IPO = 0 Then
                            .oGridList.TextMatrix(Row, 4) = "N/A"
                        Else
                            .oGridList.TextMatrix(Row, 4) = Chg
                        End If


                    End If


                    ' Column 5 shows the same reference price that the colour rules use: Prev, or
                    ' IPO when Prev is zero.
                    If Prev <> 0 Then
                        .oGridList.TextMatrix(Row, 5) = Format(Prev, "#,##0.00")
                    Else
                        .oGridList.TextMatrix(Row, 5) = Format(IPO, "#,##0.00")
                    End If

                    .oGridList.TextMatrix(Row, 6) = Format(Open, "#,##0.00")
                    .oGridList.TextMatrix(Row, 7) = Format(High, "#,##0.00")
                    .oGridList.TextMatrix(Row, 8) = Format(Low, "#,##0.00")
                    .oGridList.TextMatrix(Row, 9) = Format(PerMkt, "#,##0.0000")
                    .oGridList.TextMatrix(Row, 10) = Format(Volume, "#,##0")


                    .oGridList.TextMatrix(Row, 11) = Format(CDbl(strValue), "#,##0")

                Else
                    ' The refresh path repeats the direct path's colour and text rules cell by
                    ' cell, calling RefreshFontColor and RefreshTextMatrix instead of touching
                    ' oGridList.
                    .RefreshFontColor(Row, 11, .ValueColor)
                    .RefreshFontColor(Row, 2, .ValueColor)
                    .RefreshFontColor(Row, 9, .ValueColor)
                    .RefreshFontColor(Row, 10, .VolumeColor)

                    .RefreshFontColor(Row, 5, .PrevColor)

                    ' Open rule for column 6: zero or no reference gives NoChgColor, then Ceiling,
                    ' then Floor, then comparison with Prev or IPO.
                    If Open = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .RefreshFontColor(Row, 6, .NoChgColor)
                    ElseIf (Open = Ceiling) Then
                        .RefreshFontColor(Row, 6, .CeilingColor)
                    ElseIf (Open = Floor) Then
                        .RefreshFontColor(Row, 6, .FloorColor)
                    Else
                        If Prev <> 0 Then
                            .RefreshFontColor(Row, 6, .GetCompareColor(Prev, Open))
                        ElseIf IPO <> 0 Then
                            .RefreshFontColor(Row, 6, .GetCompareColor(IPO, Open))
                        Else
                            .RefreshFontColor(Row, 6, .NoChgColor)
                        End If

                    End If

                    ' High rule for column 7, in the same order as Open.
                    If High = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .RefreshFontColor(Row, 7, .NoChgColor)
                    ElseIf (High = Ceiling) Then
                        .RefreshFontColor(Row, 7, .CeilingColor)
                    ElseIf (High = Floor) Then
                        .RefreshFontColor(Row, 7, .FloorColor)
                    Else
                        If Prev <> 0 Then
                            .RefreshFontColor(Row, 7, .GetCompareColor(Prev, High))
                        ElseIf IPO <> 0 Then
                            .RefreshFontColor(Row, 7, .GetCompareColor(IPO, High))
                        Else
                            .RefreshFontColor(Row, 7, .NoChgColor)
                        End If
                    End If

                    ' Low rule for column 8, in the same order as Open.
                    If Low = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .RefreshFontColor(Row, 8, .NoChgColor)
                    ElseIf (Low = Ceiling) Then
                        .RefreshFontColor(Row, 8, .CeilingColor)
                    ElseIf (Low = Floor) Then
                        .RefreshFontColor(Row, 8, .FloorColor)
                    Else
                        If Prev <> 0 Then
                            .RefreshFontColor(Row, 8, .GetCompareColor(Prev, Low))
                        ElseIf IPO <> 0 Then
                            .RefreshFontColor(Row, 8, .GetCompareColor(IPO, Low))
                        Else
                            .RefreshFontColor(Row, 8, .NoChgColor)
                        End If

                    End If

                    ' Last again sets both column 1 and column 3. Here Ceiling is tested before
                    ' Floor.
                    If Last = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .RefreshFontColor(Row, 1, .NoChgColor)
                        .RefreshFontColor(Row, 3, .NoChgColor)
                    Else
                        If (Last = Ceiling) Then
                            .RefreshFontColor(Row, 1, .CeilingColor)
                            .RefreshFontColor(Row, 3, .CeilingColor)
                        ElseIf (Last = Floor) Then
                            .RefreshFontColor(Row, 1, .FloorColor)
                            .RefreshFontColor(Row, 3, .FloorColor)
                        Else
                            If Prev <> 0 Then
                                .RefreshFontColor(Row, 1, .GetCompareColor(Prev, Last))
                                .RefreshFontColor(Row, 3, .GetCompareColor(Prev, Last))
                            ElseIf IPO <> 0 Then
                                .RefreshFontColor(Row, 1, .GetCompareColor(IPO, Last))
                                .RefreshFontColor(Row, 3, .GetCompareColor(IPO, Last))
                            Else
                                .RefreshFontColor(Row, 1, .NoChgColor)
                                .RefreshFontColor(Row, 3, .NoChgColor)
                            End If

                        End If
                    End If

                    ' On refresh, the underline of column 4 follows whether Chg is numeric.
                    ' Non-numeric text is shown without underline in NormalColor.
                    If IsNumeric(Chg) Then
                        .oGridList.TextUnderlineMatrix(Row, 4) = True
                        .RefreshFontColor(Row, 4, .GetCompareColor(0, CDbl(Chg)))

                    Else

                        .oGridList.TextUnderlineMatrix(Row, 4) = False
                        .RefreshFontColor(Row, 4, .NormalColor)

                    End If


                    ' Same string round trip as the direct path: a zero Value becomes "0" and is
                    ' shown as "0".
                    strValue = 0

                    If Value <> 0 Then
                        strValue = Value
                    Else
                        strValue = "0"
                    End If

                    .RefreshTextMatrix(Row, 1, Symbol)
                    .RefreshTextMatrix(Row, 2, Format(Impact, "#,##0.0000"))
                    .RefreshTextMatrix(Row, 3, Format(Last, "#,##0.00"))

                    ' Same "N/A" rule as the direct path: no reference price hides Chg whether or
                    ' not it is numeric.
                    If IsNumeric(Chg) Then
                        If Prev = 0 AndAlso IPO = 0 Then
                            .RefreshTextMatrix(Row, 4, "N/A")
                        Else
                            .RefreshTextMatrix(Row, 4, Format(CDbl(Chg), "#,##0.00"))
                        End If
                    Else
                        If Prev = 0 AndAlso IPO = 0 Then
                            .RefreshTextMatrix(Row, 4, "N/A")
                        Else
                            .RefreshTextMatrix(Row, 4, Chg)
                        End If


                    End If


                    ' Reference price text for column 5 on refresh: Prev, or IPO when Prev is
                    ' zero.
                    If Prev <> 0 Then
                        .RefreshTextMatrix(Row, 5, Format(Prev, "#,##0.00"))

                    Else
                        .RefreshTextMatrix(Row, 5, Format(IPO, "#,##0.00"))

                    End If


                    ' Remaining columns use the same formats as the direct path, so a refresh
                    ' leaves the text layout unchanged.
                    .RefreshTextMatrix(Row, 6, Format(Open, "#,##0.00"))
                    .RefreshTextMatrix(Row, 7, Format(High, "#,##0.00"))
                    .RefreshTextMatrix(Row, 8, Format(Low, "#,##0.00"))
                    .RefreshTextMatrix(Row, 9, Format(PerMkt, "#,##0.0000"))
                    .RefreshTextMatrix(Row, 10, Format(Volume, "#,##0"))
                    .RefreshTextMatrix(Row, 11, Format(CDbl(strValue), "#,##0"))
                End If

            End With
        Catch ex As Exception
            ' Only the message text is carried into the new exception, prefixed with the method
            ' name. The original exception is not attached as InnerException.
            Throw New Exception("Sub AddDataToGrid Class ImpactStock " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Does nothing unless the form's FlagGetWs is True. RefreshType picks the Refresh helper or a
    ''' direct write, as in AddDataToGrid.
    ''' </summary>
    Public Sub SetDisplayVolume(ByVal wcImpactStock As wcImpactStock, ByVal RefreshType As Boolean, ByVal ActivePage As Boolean)
        Try
            With wcImpactStock
                If .FlagGetWs = True Then
                    Dim mvol As Double
                    mvol = 1

                    ' Choice of factor: if DisplayVolume and FlagBoardlot are both set, divide by
                    ' BoardLot; if only DisplayVolume is set, use 1; if DisplayVolume is off,
                    ' multiply by BoardLot. Example: BoardLot 100 and Volume 5000 give 50, 5000 or
                    ' 500000 in that order.
                    If .DisplayVolume Then

                        If .FlagBoardlot = True Then

                            mvol = (1 / BoardLot)

                        Else

                            mvol = 1

                        End If
                    Else

                        mvol = BoardLot
                    End If
                    ' The factor is applied to the stored Volume itself, so each call scales it
                    ' again. Volume must be reloaded before another call if the raw figure is
                    ' wanted.
                    Volume = Volume * mvol

                    ' Volume is rescaled even when the page is not active; only the write to
                    ' column 10 is skipped.
                    If ActivePage = True Then

                        If RefreshType = True Then

                            .RefreshTextMatrix(Row, 10, Format(Volume, "#,##0"))
                        Else
                            .oGridList.TextMatrix(Row, 10) = Format(Volume, "#,##0")
                        End If
                    End If


                End If
            End With
        Catch ex As Exception
            ' Wraps the message with a fixed prefix, dropping the original exception object.
            Throw New Exception("Sub SetShowVolume " & ex.Message)
        End Try
    End Sub

End Class
