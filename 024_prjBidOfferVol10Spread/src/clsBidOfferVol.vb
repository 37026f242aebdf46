''' <summary>
''' Holds one instrument's quote and paints it onto a wcBidOfferVol control. The quote is up to ten
''' bid and offer prices with their volumes, plus last, previous, ceiling, floor and IPO prices, a
''' board lot and a number format. LoadTextMatrix writes straight into the control's grid matrices
''' and sets a format string for every price cell it fills. RefreshTextMatrix makes the same
''' decisions through the control's RefreshFontColor and RefreshTextMatrix methods and sets no
''' format strings. Both methods put level n in grid row n+6, with columns 1 to 4 holding bid
''' volume, bid, offer and offer volume, and show only as many levels as the control's Parameter
''' allows. Both finish with SetUnderLineTextMatrix, which underlines prices equal to Last, and both
''' overwrite the level-1 prices with the result of CompareATOATC_MP.
''' </summary>
Public Class clsBidOfferVol
    ''' <summary>
    ''' Written into grid cell (1,1) by both painting methods, with the same colour as the last
    ''' price.
    ''' </summary>
    Private strSymbol As String = ""
    ''' <summary>
    ''' The level-1 bid is a string, defaulting to "0", because the painting methods replace it with
    ''' whatever CompareATOATC_MP returns, and that need not be numeric. Every use converts it with
    ''' CDbl only after IsNumeric passes; otherwise the text is shown as it is.
    ''' </summary>
    Private strBid1 As String = "0"
    ''' <summary>
    ''' Levels 2 to 5 are plain numbers, formatted with the Decimal pattern and coloured by the
    ''' control's GetCheckColorComplete.
    ''' </summary>
    Private dblBid2 As Double
    Private dblBid3 As Double
    Private dblBid4 As Double
    Private dblBid5 As Double
    ''' <summary>
    ''' Volumes are multiplied by the painting methods' board-lot factor before they are printed
    ''' with "#,##0", so the stored value and the displayed value can differ.
    ''' </summary>
    Private intBidVol1 As Integer
    Private intBidVol2 As Integer
    Private intBidVol3 As Integer
    Private intBidVol4 As Integer
    Private intBidVol5 As Integer

    ''' <summary>
    ''' The level-1 offer is a string for the same reason as strBid1: it is overwritten with the
    ''' CompareATOATC_MP result on each paint.
    ''' </summary>
    Private strOff1 As String = "0"
    Private dblOff2 As Double
    Private dblOff3 As Double
    Private dblOff4 As Double
    Private dblOff5 As Double
    Private intOffVol1 As Integer
    Private intOffVol2 As Integer
    Private intOffVol3 As Integer
    Private intOffVol4 As Integer
    Private intOffVol5 As Integer

    Private intTotalVol As Integer
    ''' <summary>
    ''' Prev is the first reference price for colouring Last, Bid1 and Off1. When it is 0, IPO is
    ''' used instead. When both are 0, Bid1 and Off1 stay in NoChgColor.
    ''' </summary>
    Private dblPrev As Double
    ''' <summary>
    ''' Ceiling and Floor are matched by exact equality against Last, Bid1 and Off1, so a price must
    ''' equal them exactly to get the limit colour.
    ''' </summary>
    Private dblCeiling As Double
    Private dblFloor As Double
    ''' <summary>
    ''' Defaults to 1 so that volumes are unchanged if it is never set. It only takes effect for
    ''' BOVolSET controls that are not in DisplayVolume mode.
    ''' </summary>
    Private intBoardLot As Integer = 1
    ''' <summary>
    ''' A Last of 0 is treated as no trade. It gets NoChgColor, and SetUnderLineTextMatrix
    ''' underlines nothing.
    ''' </summary>
    Private dblLast As Double

    Private dblPBidVol As Double = 50
    Private dblPOffVol As Double = 50

    Private strFullNameSet As String = ""
    ''' <summary>
    ''' IPO is the fallback reference price, consulted only when Prev is 0.
    ''' </summary>
    Private dblIPO As Double

    ''' <summary>
    ''' The default pattern gives two decimals with thousands separators; for example 1234.5 is
    ''' shown as "1,234.50".
    ''' </summary>
    Private strDecimal As String = "#,##0.00"
    ''' <summary>
    ''' MarketCodeId and InstrumentClassId are handed unchanged to CompareATOATC_MP when the level-1
    ''' prices are resolved.
    ''' </summary>
    Private strMarketCodeId As String = ""
    Private strInstrumentClassId As String = ""

    ''' <summary>
    ''' Levels 6 to 10 fill grid rows 12 to 16, and only when Parameter is at least 6 to 10
    ''' respectively.
    ''' </summary>
    Private dblBid6 As Double
    Private dblBid7 As Double
    Private dblBid8 As Double
    Private dblBid9 As Double
    Private dblBid10 As Double

    Private intBidVol6 As Integer
    Private intBidVol7 As Integer
    Private intBidVol8 As Integer
    Private intBidVol9 As Integer
    Private intBidVol10 As Integer

    Private dblOff6 As Double
    Private dblOff7 As Double
    Private dblOff8 As Double
    Private dblOff9 As Double
    Private dblOff10 As Double
    Private intOffVol6 As Integer
    Private intOffVol7 As Integer
    Private intOffVol8 As Integer
    Private intOffVol9 As Integer
    Private intOffVol10 As Integer

    ''' <summary>
    ''' This state code is used in place of the control's CurMarketStatus only when
    ''' bSupportOrderBookState is set and the code is non-empty.
    ''' </summary>
    Friend OrderBookStateCode As String = ""
    ''' <summary>
    ''' Exposed through ReceivedOrderBookStateFromSC. The painting methods here choose the
    ''' order-book state from OrderBookStateCode alone.
    ''' </summary>
    Private bReceivedOrderBookStateFromSC As Boolean = False
#Region "Property"
    Public Property ReceivedOrderBookStateFromSC() As Boolean
        Get
            Return bReceivedOrderBookStateFromSC
        End Get
        Set(ByVal value As Boolean)
            bReceivedOrderBookStateFromSC = value
        End Set
    End Property


    Public Property MarketCodeId() As String
        Get
            Return strMarketCodeId
        End Get
        Set(ByVal value As String)
            strMarketCodeId = value
        End Set

    End Property

    Public Property InstrumentClassId() As String
        Get
            Return strInstrumentClassId
        End Get
        Set(ByVal value As String)
            strInstrumentClassId = value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because Decimal is a Visual Basic keyword. The value is the Format pattern for
    ''' every price cell and label, and LoadTextMatrix also stores it as each price cell's
    ''' FormatStringMatrix.
    ''' </summary>
    Public Property [Decimal]() As String
        Get
            Return strDecimal
        End Get
        Set(ByVal value As String)
            strDecimal = value
        End Set
    End Property

    Public Property IPO() As Double
        Get
            Return dblIPO
        End Get
        Set(ByVal value As Double)
            dblIPO = value
        End Set
    End Property

    Public Property FullNameSet() As String
        Get
            Return strFullNameSet
        End Get
        Set(ByVal value As String)
            strFullNameSet = value
        End Set
    End Property

    Public Property PBidVol() As Double
        Get
            Return dblPBidVol
        End Get
        Set(ByVal value As Double)
            dblPBidVol = value
        End Set
    End Property

    Public Property POffVol() As Double
        Get
            Return dblPOffVol
        End Get
        Set(ByVal value As Double)
            dblPOffVol = value
        End Set
    End Property

    ''' <summary>
    ''' SetUnderLineTextMatrix compares Last with each level's price, and the last-price colour also
    ''' drives the symbol cell and lblFullName.
    ''' </summary>
    Public Property Last() As Double
        Get
            Return dblLast
        End Get
        Set(value As Double)
            dblLast = value
        End Set
    End Property

    Public Property Bid4() As Double
        Get
            Return dblBid4
        End Get
        Set(value As Double)
            dblBid4 = value
        End Set
    End Property

    Public Property BidVol4() As Integer
        Get
            Return intBidVol4
        End Get
        Set(value As Integer)
            intBidVol4 = value
        End Set
    End Property

    Public Property Bid5() As Double
        Get
            Return dblBid5
        End Get
        Set(value As Double)
            dblBid5 = value
        End Set
    End Property

    Public Property BidVol5() As Integer
        Get
            Return intBidVol5
        End Get
        Set(value As Integer)
            intBidVol5 = value
        End Set
    End Property

    Public Property Off4() As Double
        Get
            Return dblOff4
        End Get
        Set(value As Double)
            dblOff4 = value
        End Set
    End Property

    Public Property OffVol4() As Integer
        Get
            Return intOffVol4
        End Get
        Set(value As Integer)
            intOffVol4 = value
        End Set
    End Property

    Public Property OffVol5() As Integer
        Get
            Return intOffVol5
        End Get
        Set(value As Integer)
            intOffVol5 = value
        End Set
    End Property

    Public Property Off5() As Double
        Get
            Return dblOff5
        End Get
        Set(value As Double)
            dblOff5 = value
        End Set
    End Property


    Public Property Symbol() As String
        Get
            Return strSymbol
        End Get
        Set(ByVal value As String)
            strSymbol = value
        End Set
    End Property

    ''' <summary>
    ''' The setter accepts any text. After LoadTextMatrix or RefreshTextMatrix runs, this holds the
    ''' CompareATOATC_MP result instead of the value that was set.
    ''' </summary>
    Public Property Bid1() As String
        Get
            Return strBid1
        End Get
        Set(ByVal value As String)
            strBid1 = value
        End Set
    End Property

    Public Property Bid2() As Double
        Get
            Return dblBid2
        End Get
        Set(value As Double)
            dblBid2 = value
        End Set
    End Property

    Public Property Bid3() As Double
        Get
            Return dblBid3
        End Get
        Set(value As Double)
            dblBid3 = value
        End Set
    End Property

    Public Property BidVol1() As Integer
        Get
            Return intBidVol1
        End Get
        Set(value As Integer)
            intBidVol1 = value
        End Set
    End Property

    Public Property BidVol2() As Integer
        Get
            Return intBidVol2
        End Get
        Set(value As Integer)
            intBidVol2 = value
        End Set
    End Property

    Public Property BidVol3() As Integer
        Get
            Return intBidVol3
        End Get
        Set(value As Integer)
            intBidVol3 = value
        End Set
    End Property

    ''' <summary>
    ''' As with Bid1, this is overwritten by each painting call, so reading it afterwards returns
    ''' the displayed value.
    ''' </summary>
    Public Property Off1() As String
        Get
            Return strOff1
        End Get

        Set(value As String)
            strOff1 = value
        End Set
    End Property

    Public Property Off2() As Double
        Get
            Return dblOff2
        End Get
        Set(value As Double)
            dblOff2 = value
        End Set
    End Property

    Public Property Off3() As Double
        Get
            Return dblOff3
        End Get
        Set(value As Double)
            dblOff3 = value
        End Set
    End Property


    Public Property OffVol1() As Integer
        Get
            Return intOffVol1
        End Get
        Set(value As Integer)
            intOffVol1 = value
        End Set
    End Property

    Public Property OffVol2() As Integer
        Get
            Return intOffVol2
        End Get
        Set(value As Integer)
            intOffVol2 = value
        End Set
    End Property

    Public Property OffVol3() As Integer
        Get
            Return intOffVol3
        End Get
        Set(value As Integer)
            intOffVol3 = value
        End Set
    End Property

    Public Property TotalVol() As Integer
        Get
            Return intTotalVol
        End Get
        Set(value As Integer)
            intTotalVol = value
        End Set
    End Property

    Public Property Prev() As Double
        Get
            Return dblPrev
        End Get
        Set(value As Double)
            dblPrev = value
        End Set
    End Property

    Public Property Ceiling() As Double
        Get
            Return dblCeiling
        End Get
        Set(ByVal value As Double)
            dblCeiling = value
        End Set
    End Property

    Public Property Floor() As Double
        Get
            Return dblFloor
        End Get
        Set(value As Double)
            dblFloor = value
        End Set
    End Property

    ''' <summary>
    ''' Used as the volume multiplier only in BOVolSET mode with DisplayVolume off. For example, a
    ''' BoardLot of 100 turns a volume of 150 into "15,000".
    ''' </summary>
    Public Property BoardLot() As Integer
        Get
            Return intBoardLot
        End Get
        Set(value As Integer)
            intBoardLot = value
        End Set
    End Property

    Public Property Bid6() As Double
        Get
            Return dblBid6
        End Get
        Set(value As Double)
            dblBid6 = value
        End Set
    End Property

    Public Property BidVol6() As Integer
        Get
            Return intBidVol6
        End Get
        Set(value As Integer)
            intBidVol6 = value
        End Set
    End Property

    Public Property Bid7() As Double
        Get
            Return dblBid7
        End Get
        Set(value As Double)
            dblBid7 = value
        End Set
    End Property

    Public Property BidVol7() As Integer
        Get
            Return intBidVol7
        End Get
        Set(value As Integer)
            intBidVol7 = value
        End Set
    End Property

    Public Property Bid8() As Double
        Get
            Return dblBid8
        End Get
        Set(value As Double)
            dblBid8 = value
        End Set
    End Property
    Public Property BidVol8() As Integer
        Get
            Return intBidVol8
        End Get
        Set(value As Integer)
            intBidVol8 = value
        End Set
    End Property

    Public Property Bid9() As Double
        Get
            Return dblBid9
        End Get
        Set(value As Double)
            dblBid9 = value
        End Set
    End Property

    Public Property BidVol9() As Integer
        Get
            Return intBidVol9
        End Get
        Set(value As Integer)
            intBidVol9 = value
        End Set
    End Property

    Public Property Bid10() As Double
        Get
            Return dblBid10
        End Get
        Set(value As Double)
            dblBid10 = value
        End Set
    End Property

    Public Property BidVol10() As Integer
        Get
            Return intBidVol10
        End Get
        Set(value As Integer)
            intBidVol10 = value
        End Set
    End Property

    Public Property OffVol6() As Integer
        Get
            Return intOffVol6
        End Get
        Set(value As Integer)
            intOffVol6 = value
        End Set
    End Property

    Public Property Off6() As Double
        Get
            Return dblOff6
        End Get
        Set(value As Double)
            dblOff6 = value
        End Set
    End Property

    Public Property OffVol7() As Integer
        Get
            Return intOffVol7
        End Get
        Set(value As Integer)
            intOffVol7 = value
        End Set
    End Property

    Public Property Off7() As Double
        Get
            Return dblOff7
        End Get
        Set(value As Double)
            dblOff7 = value
        End Set
    End Property

    Public Property OffVol8() As Integer
        Get
            Return intOffVol8
        End Get
        Set(value As Integer)
            intOffVol8 = value
        End Set
    End Property

    Public Property Off8() As Double
        Get
            Return dblOff8
        End Get
        Set(value As Double)
            dblOff8 = value
        End Set
    End Property

    Public Property OffVol9() As Integer
        Get
            Return intOffVol9
        End Get
        Set(value As Integer)
            intOffVol9 = value
        End Set
    End Property

    Public Property Off9() As Double
        Get
            Return dblOff9
        End Get
        Set(value As Double)
            dblOff9 = value
        End Set
    End Property

    Public Property OffVol10() As Integer
        Get
            Return intOffVol10
        End Get
        Set(value As Integer)
            intOffVol10 = value
        End Set
    End Property

    Public Property Off10() As Double
        Get
            Return dblOff10
        End Get
        Set(value As Double)
            dblOff10 = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Underlines each price equal to Last in grid columns 2 (bid) and 3 (offer) of rows 7 to 16,
    ''' and clears the underline everywhere else. Level 1 also gets a matching font on lblBid1 and
    ''' lblOff1. Both painting methods call this last, after Bid1 and Off1 have been replaced by
    ''' their CompareATOATC_MP results.
    ''' </summary>
    Private Sub SetUnderLineTextMatrix(ByVal wcPBidVol As wcBidOfferVol)
        Try
            With wcPBidVol
                ' With an empty SymbolList, every one of the twenty price cells is cleared and the
                ' two level-1 labels are left alone.
                If .SymbolList <> "" Then
                    ' Row equals level plus 6, so row 7 is level 1 and row 16 is level 10. All ten
                    ' rows are visited whatever Parameter is, so underlines can change on rows
                    ' this paint did not refill.
                    For intIndex As Integer = 7 To 16 '<---de bat dau dem 
                        ' These reset on every row. A price that fails IsNumeric stays 0, and the
                        ' checks below treat 0 as no price.
                        Dim dblBid As Double = 0
                        Dim dblOff As Double = 0

                        Select Case intIndex
                            Case 7
                                ' Bid1 and Off1 are the only string levels here. If
                                ' CompareATOATC_MP left non-numeric text in them, the level-1
                                ' cells and labels are never underlined.
                                If IsNumeric(Me.Bid1) Then dblBid = CDbl(Me.Bid1)
                                If IsNumeric(Me.Off1) Then dblOff = CDbl(Me.Off1)
                            Case 8
                                If IsNumeric(Me.Bid2) Then
                                    dblBid = CDbl(Me.Bid2)
                                End If
                                If IsNumeric(Me.Off2) Then dblOff = CDbl(Me.Off2)

                            Case 9
                                If IsNumeric(Me.Bid3) Then dblBid = CDbl(Me.Bid3)
                                If IsNumeric(Me.Off3) Then dblOff = CDbl(Me.Off3)

                            Case 10
                                If IsNumeric(Me.Bid4) Then
                                    dblBid = CDbl(Me.Bid4)
                                End If
                                If IsNumeric(Me.Off4) Then dblOff = CDbl(Me.Off4)

                            Case 11
                                If IsNumeric(Me.Bid5) Then dblBid = CDbl(Me.Bid5)
                                If IsNumeric(Me.Off5) Then dblOff = CDbl(Me.Off5)

                            Case 12
                                If IsNumeric(Me.Bid6) Then
                                    dblBid = CDbl(Me.Bid6)
                                End If
                                If IsNumeric(Me.Off6) Then dblOff = CDbl(Me.Off6)


                            Case 13
                                If IsNumeric(Me.Bid7) Then
                                    dblBid = CDbl(Me.Bid7)
                                End If
                                If IsNumeric(Me.Off7) Then dblOff = CDbl(Me.Off7)

                            Case 14
                                If IsNumeric(Me.Bid8) Then
                                    dblBid = CDbl(Me.Bid8)
                                End If
                                If IsNumeric(Me.Off8) Then dblOff = CDbl(Me.Off8)

                            Case 15
                                If IsNumeric(Me.Bid9) Then
                                    dblBid = CDbl(Me.Bid9)
                                End If
                                If IsNumeric(Me.Off9) Then dblOff = CDbl(Me.Off9)
                            Case 16
                                If IsNumeric(Me.Bid10) Then
                                    dblBid = CDbl(Me.Bid10)
                                End If
                                If IsNumeric(Me.Off10) Then dblOff = CDbl(Me.Off10)

                        End Select

                        ' Both values must be non-zero, so an empty level is not matched against a
                        ' Last of 0. For example, with Last 25.5, Bid3 25.5 underlines row 9
                        ' column 2, while Off3 25.75 leaves column 3 plain.
                        If dblBid <> 0 AndAlso Me.Last <> 0 Then
                            If Me.Last = dblBid Then
                                .RefreshTextUnderLineMatrix(intIndex, 2, True)

                            Else
                                .RefreshTextUnderLineMatrix(intIndex, 2, False)

                            End If
                        Else
                            ' The explicit False removes an underline left by an earlier call
                            ' after Last has moved away from this price.
                            .RefreshTextUnderLineMatrix(intIndex, 2, False)
                        End If
                        If dblOff <> 0 AndAlso Me.Last <> 0 Then

                            If Me.Last = dblOff Then
                                .RefreshTextUnderLineMatrix(intIndex, 3, True)
                            Else
                                .RefreshTextUnderLineMatrix(intIndex, 3, False)
                            End If

                        Else
                            .RefreshTextUnderLineMatrix(intIndex, 3, False)
                        End If

                        ' Only level 1 has separate labels. Because a Font cannot be changed in
                        ' place, a new one is built from the label's current name and size.
                        If intIndex = 7 Then
                            Dim oNewFontBid As Font
                            Dim oNewFontOff As Font

                            If dblBid <> 0 AndAlso Me.Last <> 0 Then
                                If Me.Last = dblBid Then
                                    ' The new font carries only the Underline style, and the
                                    ' two-argument constructor below gives Regular. Any bold or
                                    ' italic the label had is therefore dropped.
                                    oNewFontBid = New Font(.lblBid1.Font.Name, .lblBid1.Font.Size, FontStyle.Underline)
                                Else
                                    oNewFontBid = New Font(.lblBid1.Font.Name, .lblBid1.Font.Size)
                                End If
                            Else
                                oNewFontBid = New Font(.lblBid1.Font.Name, .lblBid1.Font.Size)
                            End If

                            ' Passing the control lets SetLabelFont check which fonts are still in
                            ' use before it disposes the one it replaces.
                            SetLabelFont(wcPBidVol, .lblBid1, oNewFontBid)

                            If dblOff <> 0 AndAlso Me.Last <> 0 Then
                                If Me.Last = dblOff Then
                                    oNewFontOff = New Font(.lblOff1.Font.Name, .lblOff1.Font.Size, FontStyle.Underline)
                                Else
                                    oNewFontOff = New Font(.lblOff1.Font.Name, .lblOff1.Font.Size)
                                End If
                            Else
                                oNewFontOff = New Font(.lblOff1.Font.Name, .lblOff1.Font.Size)
                            End If

                            SetLabelFont(wcPBidVol, .lblOff1, oNewFontOff)
                        End If

                    Next
                Else
                    ' Clearing branch: with no symbols listed, both price columns on all ten rows
                    ' lose their underline.
                    For intIndex1 As Integer = 7 To 16
                        .RefreshTextUnderLineMatrix(intIndex1, 2, False)
                        .RefreshTextUnderLineMatrix(intIndex1, 3, False)
                    Next
                End If
            End With

        Catch ex As Exception
            ' The caller gets a new Exception whose message begins with the class and method name.
            ' The original exception is not attached as InnerException.
            Throw (New Exception("clsBidOfferVol Sub SetUnderLineTextMatrix " & ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Gives the label a new font and disposes the one it replaces, unless that one is shared with
    ''' the parent, is the default font, or is still on another price label (the control's bold
    ''' font sits on lblOffer too, and ClearData puts one font on both lblBid1 and lblOff1).
    ''' </summary>
    Private Sub SetLabelFont(ByVal wcPBidVol As wcBidOfferVol, ByVal oLabel As System.Windows.Forms.Control, ByVal oNewFont As Font)
        Dim oOldFont As Font = oLabel.Font
        ' The font is assigned before the identity checks. The label's own slot therefore already
        ' holds the new font, and the other labels and the parent decide whether the old font may
        ' be disposed.
        oLabel.Font = oNewFont
        If oOldFont IsNot wcPBidVol.lblOffer.Font AndAlso oOldFont IsNot wcPBidVol.lblBid1.Font AndAlso oOldFont IsNot wcPBidVol.lblOff1.Font AndAlso oOldFont IsNot System.Windows.Forms.Control.DefaultFont AndAlso (oLabel.Parent Is Nothing OrElse oOldFont IsNot oLabel.Parent.Font) Then oOldFont.Dispose()
    End Sub

    ''' <summary>
    ''' Full repaint by direct matrix writes. Unlike RefreshTextMatrix, it also sets
    ''' FormatStringMatrix on every price cell it fills. It replaces Bid1 and Off1 with their
    ''' CompareATOATC_MP results as a side effect.
    ''' </summary>
    Public Sub LoadTextMatrix(ByRef wcPBidVol As wcBidOfferVol)
        Try
            With wcPBidVol
                ' The volume columns 1 and 4 get VolumeColor on every row from 7 up to Rows,
                ' including rows beyond Parameter. If Rows is below 7 the loop does nothing.
                For intRow As Byte = 7 To .oGridList.Rows
                    .oGridList.ForeColorMatrix(intRow, 1) = .VolumeColor
                    .oGridList.ForeColorMatrix(intRow, 4) = .VolumeColor
                Next

                ' A Double despite its prefix. It stays 1 to show raw volumes. For example,
                ' BidVol1 150 with BoardLot 100 shows "15,000" for BOVolSET without DisplayVolume,
                ' and "150" otherwise.
                Dim intBoardLot1 As Double = 1

                If .BidOfferVolType = enumBidOfferVolType.BOVolSET AndAlso Not .DisplayVolume Then
                    intBoardLot1 = Me.BoardLot
                End If
                Dim oColor As Drawing.Color
                '<----Last
                If Me.Last = 0 Then
                    oColor = .NoChgColor
                ElseIf Me.Last = Me.Ceiling Then
                    oColor = .CeilingColor
                ElseIf Me.Last = Me.Floor Then
                    oColor = .FloorColor
                Else

                    If Me.Prev <> 0 Then
                        oColor = .GetCompareColor(Me.Prev, Me.Last)
                    ElseIf Me.IPO <> 0 Then
                        oColor = .GetCompareColor(Me.IPO, Me.Last)
                    Else
                        oColor = .NoChgColor
                    End If
                End If
                ' The full-name label takes the last-price colour, so name and symbol move
                ' together.
                .oGridList.ForeColorMatrix(1, 1) = oColor
                .lblFullName.ForeColor = oColor
                .oGridList.TextMatrix(1, 1) = Me.Symbol
                .lblFullName.Text = .FullName

                ' The state chosen here is passed to every CompareATOATC_MP call for both level-1
                ' prices.
                Dim strOrderBookStateCode As String = ""

                If bSupportOrderBookState AndAlso Me.OrderBookStateCode <> "" Then
                    strOrderBookStateCode = Me.OrderBookStateCode
                Else
                    strOrderBookStateCode = .CurMarketStatus
                End If

                ' Bid1 is coloured only when it is numeric, non-zero, resolves to a numeric
                ' CompareATOATC_MP result, and has a reference price. AndAlso stops before CDbl
                ' when IsNumeric fails. The CompareATOATC_MP result here only feeds the test and
                ' is computed again below.
                If IsNumeric(Me.Bid1) AndAlso CDbl(Me.Bid1) <> 0 AndAlso IsNumeric(.CompareATOATC_MP(ChkVal(Me.Bid1), Me.BidVol1, Me.InstrumentClassId, Me.MarketCodeId, strOrderBookStateCode)) AndAlso (Me.Prev <> 0 OrElse Me.IPO <> 0) Then
                    '<----Bid1                    
                    If Me.Bid1 = Me.Ceiling Then
                        oColor = .CeilingColor
                    ElseIf Me.Bid1 = Me.Floor Then
                        oColor = .FloorColor
                    Else
                        If Me.Prev <> 0 Then
                            oColor = .GetCompareColor(Me.Prev, Me.Bid1)
                        ElseIf Me.IPO <> 0 Then
                            oColor = .GetCompareColor(Me.IPO, Me.Bid1)
                        Else
                            oColor = .NoChgColor
                        End If
                    End If
                Else
                    oColor = .NoChgColor
                End If
                ' The label is coloured regardless of Parameter; the grid cell only when at least
                ' one level is shown.
                .lblBid1.ForeColor = oColor
                If .Parameter >= 1 Then .oGridList.ForeColorMatrix(7, 2) = oColor
                ' The colour was decided from the incoming value, and this line replaces it. The
                ' next call therefore starts from the resolved text, not the original price.
                Me.Bid1 = .CompareATOATC_MP(ChkVal(Me.Bid1), Me.BidVol1, Me.InstrumentClassId, Me.MarketCodeId, strOrderBookStateCode)


                ' A numeric result is formatted with the Decimal pattern. Non-numeric text is
                ' shown raw, and the volume cell is still filled in either case.
                If IsNumeric(Me.Bid1) Then
                    .lblBid1.Text = Format(CDbl(Me.Bid1), Me.Decimal)
                    If .Parameter >= 1 Then
                        .oGridList.FormatStringMatrix(7, 2) = Me.Decimal
                        .oGridList.TextMatrix(7, 2) = Format(CDbl(Me.Bid1), Me.Decimal)
                        .oGridList.TextMatrix(7, 1) = Format(Me.BidVol1 * intBoardLot1, "#,##0")
                    End If
                Else
                    .lblBid1.Text = Me.Bid1
                    If .Parameter >= 1 Then
                        .oGridList.TextMatrix(7, 2) = Me.Bid1
                        .oGridList.TextMatrix(7, 1) = Format(Me.BidVol1 * intBoardLot1, "#,##0")
                    End If
                End If
                '<----Off1                
                If IsNumeric(Me.Off1) AndAlso CDbl(Me.Off1) <> 0 AndAlso IsNumeric(.CompareATOATC_MP(ChkVal(Me.Off1), Me.OffVol1, Me.InstrumentClassId, Me.MarketCodeId, strOrderBookStateCode)) AndAlso (Me.Prev <> 0 OrElse Me.IPO <> 0) Then
                    If Me.Off1 = Me.Ceiling Then
                        oColor = .CeilingColor
                    ElseIf Me.Off1 = Me.Floor Then
                        oColor = .FloorColor
                    Else
                        If Me.Prev <> 0 Then
                            oColor = .GetCompareColor(Me.Prev, Me.Off1)
                        ElseIf Me.IPO <> 0 Then
                            oColor = .GetCompareColor(Me.IPO, Me.Off1)
                        Else
                            oColor = .NoChgColor
                        End If
                    End If
                Else
                    oColor = .NoChgColor
                End If
                .lblOff1.ForeColor = oColor
                If .Parameter >= 1 Then .oGridList.ForeColorMatrix(7, 3) = oColor
                Me.Off1 = .CompareATOATC_MP(ChkVal(Me.Off1), Me.OffVol1, Me.InstrumentClassId, Me.MarketCodeId, strOrderBookStateCode)
                If IsNumeric(Me.Off1) Then
                    .lblOff1.Text = Format(CDbl(Me.Off1), Me.Decimal)
                    If .Parameter >= 1 Then
                        .oGridList.FormatStringMatrix(7, 3) = Me.Decimal
                        .oGridList.TextMatrix(7, 3) = Format(CDbl(Me.Off1), Me.Decimal)
                        .oGridList.TextMatrix(7, 4) = Format(Me.OffVol1 * intBoardLot1, "#,##0")
                    End If
                Else
                    .lblOff1.Text = Me.Off1
                    If .Parameter >= 1 Then
                        .oGridList.TextMatrix(7, 3) = Me.Off1
                        .oGridList.TextMatrix(7, 4) = Format(Me.OffVol1 * intBoardLot1, "#,##0")
                    End If
                End If
                ' Levels 2 and up skip the Prev and IPO logic and take their colour from
                ' GetCheckColorComplete with the price alone. Rows for levels above Parameter are
                ' not written and keep their earlier contents.
                If .Parameter >= 2 Then
                    '<----Bid2
                    oColor = .GetCheckColorComplete(Me.Bid2)
                    .oGridList.ForeColorMatrix(8, 2) = oColor
                    ' The format string is stored on the cell before its text is set, so the cell
                    ' carries the same pattern used to build that text.
                    .oGridList.FormatStringMatrix(8, 2) = Me.Decimal
                    .oGridList.TextMatrix(8, 2) = Format(Me.Bid2, Me.Decimal)
                    .oGridList.TextMatrix(8, 1) = Format(Me.BidVol2 * intBoardLot1, "#,##0")

                    '<----Off2          
                    oColor = .GetCheckColorComplete(Me.Off2)
                    .oGridList.ForeColorMatrix(8, 3) = oColor
                    .oGridList.FormatStringMatrix(8, 3) = Me.Decimal
                    .oGridList.TextMatrix(8, 3) = Format(Me.Off2, Me.Decimal)
                    .oGridList.TextMatrix(8, 4) = Format(Me.OffVol2 * intBoardLot1, "#,##0")
                End If

                If .Parameter >= 3 Then
                    '<----Bid3
                    oColor = .GetCheckColorComplete(Me.Bid3)
                    .oGridList.ForeColorMatrix(9, 2) = oColor
                    .oGridList.FormatStringMatrix(9, 2) = Me.Decimal
                    .oGridList.TextMatrix(9, 2) = Format(Me.Bid3, Me.Decimal)
                    .oGridList.TextMatrix(9, 1) = Format(Me.BidVol3 * intBoardLot1, "#,##0")

                    '<----Off3                                       
                    oColor = .GetCheckColorComplete(Me.Off3)
                    .oGridList.ForeColorMatrix(9, 3) = oColor
                    .oGridList.FormatStringMatrix(9, 3) = Me.Decimal
                    .oGridList.TextMatrix(9, 3) = Format(Me.Off3, Me.Decimal)
                    .oGridList.TextMatrix(9, 4) = Format(Me.OffVol3 * intBoardLot1, "#,##0")
                End If

                If .Parameter >= 4 Then
                    '<----Bid4
                    oColor = .GetCheckColorComplete(Me.Bid4)
                    .oGridList.ForeColorMatrix(10, 2) = oColor
                    .oGridList.FormatStringMatrix(10, 2) = Me.Decimal
                    .oGridList.TextMatrix(10, 2) = Format(Me.Bid4, Me.Decimal)
                    .oGridList.TextMatrix(10, 1) = Format(Me.BidVol4 * intBoardLot1, "#,##0")

                    '<----Off4                                       
                    oColor = .GetCheckColorComplete(Me.Off4)
                    .oGridList.ForeColorMatrix(10, 3) = oColor
                    .oGridList.FormatStringMatrix(10, 3) = Me.Decimal
                    .oGridList.TextMatrix(10, 3) = Format(Me.Off4, Me.Decimal)
                    .oGridList.TextMatrix(10, 4) = Format(Me.OffVol4 * intBoardLot1, "#,##0")
                End If

                ' SetBid1Off1Position runs once for each shown level from 5 upward. Parameter 10
                ' calls it six times, and Parameter below 5 never calls it.
                If .Parameter >= 5 Then
                    '<----Bid5
                    oColor = .GetCheckColorComplete(Me.Bid5)
                    .oGridList.ForeColorMatrix(11, 2) = oColor
                    .oGridList.FormatStringMatrix(11, 2) = Me.Decimal
                    .oGridList.TextMatrix(11, 2) = Format(Me.Bid5, Me.Decimal)
                    .oGridList.TextMatrix(11, 1) = Format(Me.BidVol5 * intBoardLot1, "#,##0")

                    '<----Off5                                       
                    oColor = .GetCheckColorComplete(Me.Off5)
                    .oGridList.ForeColorMatrix(11, 3) = oColor
                    .oGridList.FormatStringMatrix(11, 3) = Me.Decimal
                    .oGridList.TextMatrix(11, 3) = Format(Me.Off5, Me.Decimal)
                    .oGridList.TextMatrix(11, 4) = Format(Me.OffVol5 * intBoardLot1, "#,##0")
                    .SetBid1Off1Position()
                End If

                If .Parameter >= 6 Then
                    '<----Bid6
                    oColor = .GetCheckColorComplete(Me.Bid6)
                    .oGridList.ForeColorMatrix(12, 2) = oColor
                    .oGridList.FormatStringMatrix(12, 2) = Me.Decimal
                    .oGridList.TextMatrix(12, 2) = Format(Me.Bid6, Me.Decimal)
                    .oGridList.TextMatrix(12, 1) = Format(Me.BidVol6 * intBoardLot1, "#,##0")

                    '<----Off6              
                    oColor = .GetCheckColorComplete(Me.Off6)
                    .oGridList.ForeColorMatrix(12, 3) = oColor
                    .oGridList.FormatStringMatrix(12, 3) = Me.Decimal
                    .oGridList.TextMatrix(12, 3) = Format(Me.Off6, Me.Decimal)
                    .oGridList.TextMatrix(12, 4) = Format(Me.OffVol6 * intBoardLot1, "#,##0")

                    .SetBid1Off1Position()

                End If

                If .Parameter >= 7 Then
                    '<----Bid7
                    oColor = .GetCheckColorComplete(Me.Bid7)
                    .oGridList.ForeColorMatrix(13, 2) = oColor
                    .oGridList.FormatStringMatrix(13, 2) = Me.Decimal
                    .oGridList.TextMatrix(13, 2) = Format(Me.Bid7, Me.Decimal)
                    .oGridList.TextMatrix(13, 1) = Format(Me.BidVol7 * intBoardLot1, "#,##0")
                    '<----Off7              
                    oColor = .GetCheckColorComplete(Me.Off7)
                    .oGridList.ForeColorMatrix(13, 3) = oColor
                    .oGridList.FormatStringMatrix(13, 3) = Me.Decimal
                    .oGridList.TextMatrix(13, 3) = Format(Me.Off7, Me.Decimal)
                    .oGridList.TextMatrix(13, 4) = Format(Me.OffVol7 * intBoardLot1, "#,##0")
                    .SetBid1Off1Position()
                End If

                If .Parameter >= 8 Then
                    '<----Bid8
                    oColor = .GetCheckColorComplete(Me.Bid8)
                    .oGridList.ForeColorMatrix(14, 2) = oColor
                    .oGridList.FormatStringMatrix(14, 2) = Me.Decimal
                    .oGridList.TextMatrix(14, 2) = Format(Me.Bid8, Me.Decimal)
                    .oGridList.TextMatrix(14, 1) = Format(Me.BidVol8 * intBoardLot1, "#,##0")
                    '<----Off8              
                    oColor = .GetCheckColorComplete(Me.Off8)
                    .oGridList.ForeColorMatrix(14, 3) = oColor
                    .oGridList.FormatStringMatrix(14, 3) = Me.Decimal
                    .oGridList.TextMatrix(14, 3) = Format(Me.Off8, Me.Decimal)
                    .oGridList.TextMatrix(14, 4) = Format(Me.OffVol8 * intBoardLot1, "#,##0")
                    .SetBid1Off1Position()
                End If

                If .Parameter >= 9 Then
                    '<----Bid9
                    oColor = .GetCheckColorComplete(Me.Bid9)
                    .oGridList.ForeColorMatrix(15, 2) = oColor
                    .oGridList.FormatStringMatrix(15, 2) = Me.Decimal
                    .oGridList.TextMatrix(15, 2) = Format(Me.Bid9, Me.Decimal)
                    .oGridList.TextMatrix(15, 1) = Format(Me.BidVol9 * intBoardLot1, "#,##0")
                    '<----Off9              
                    oColor = .GetCheckColorComplete(Me.Off9)
                    .oGridList.ForeColorMatrix(15, 3) = oColor
                    .oGridList.FormatStringMatrix(15, 3) = Me.Decimal
                    .oGridList.TextMatrix(15, 3) = Format(Me.Off9, Me.Decimal)
                    .oGridList.TextMatrix(15, 4) = Format(Me.OffVol9 * intBoardLot1, "#,##0")
                    .SetBid1Off1Position()
                End If

                If .Parameter >= 10 Then
                    '<----Bid10
                    oColor = .GetCheckColorComplete(Me.Bid10)
                    .oGridList.ForeColorMatrix(16, 2) = oColor
                    .oGridList.FormatStringMatrix(16, 2) = Me.Decimal
                    .oGridList.TextMatrix(16, 2) = Format(Me.Bid10, Me.Decimal)
                    .oGridList.TextMatrix(16, 1) = Format(Me.BidVol10 * intBoardLot1, "#,##0")
                    '<----Off10              
                    oColor = .GetCheckColorComplete(Me.Off10)
                    .oGridList.ForeColorMatrix(16, 3) = oColor
                    .oGridList.FormatStringMatrix(16, 3) = Me.Decimal
                    .oGridList.TextMatrix(16, 3) = Format(Me.Off10, Me.Decimal)
                    .oGridList.TextMatrix(16, 4) = Format(Me.OffVol10 * intBoardLot1, "#,##0")
                    .SetBid1Off1Position()
                End If

                ' This runs after both level-1 prices have been replaced, so underlining compares
                ' Last with the displayed values.
                SetUnderLineTextMatrix(wcPBidVol)
            End With
        Catch ex As Exception
            ' The wrapping matches SetUnderLineTextMatrix: the prefix is added to the message and
            ' the original exception is not kept.
            Throw (New Exception("clsBidOfferVol Sub LoadTextMatrix " & ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Repaints using the same colour and text rules as LoadTextMatrix, but through the control's
    ''' RefreshFontColor and RefreshTextMatrix methods. It never sets FormatStringMatrix, and passes
    ''' strings that are already formatted. Like LoadTextMatrix, it overwrites Bid1 and Off1.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByRef wcPBidVol As wcBidOfferVol)
        Try
            With wcPBidVol
                ' The volume columns get VolumeColor for rows 7 to Rows, including levels not
                ' currently displayed.
                For intRow As Byte = 7 To .oGridList.Rows
                    .RefreshFontColor(intRow, 1, .VolumeColor)
                    .RefreshFontColor(intRow, 4, .VolumeColor)
                Next
                ' The same board-lot factor as in LoadTextMatrix: BoardLot only for BOVolSET
                ' without DisplayVolume, otherwise 1.
                Dim intBoardLot1 As Double = 1

                If .BidOfferVolType = enumBidOfferVolType.BOVolSET AndAlso Not .DisplayVolume Then
                    intBoardLot1 = Me.BoardLot
                End If

                ' As in LoadTextMatrix, a Last equal to Ceiling or Floor keeps the limit colour
                ' even without a reference price.
                Dim oColor As Drawing.Color

                '<----Last
                If Me.Last = 0 Then
                    oColor = .NoChgColor
                ElseIf Me.Last = Me.Ceiling Then
                    oColor = .CeilingColor
                ElseIf Me.Last = Me.Floor Then
                    oColor = .FloorColor
                Else

                    If Me.Prev <> 0 Then
                        oColor = .GetCompareColor(Me.Prev, Me.Last)
                    ElseIf Me.IPO <> 0 Then
                        oColor = .GetCompareColor(Me.IPO, Me.Last)
                    Else
                        oColor = .NoChgColor
                    End If
                End If
                ' The symbol cell and full-name label share the last-price colour chosen above.
                .RefreshFontColor(1, 1, oColor)
                .lblFullName.ForeColor = oColor
                .RefreshTextMatrix(1, 1, Me.Symbol)
                .lblFullName.Text = .FullName

                Dim strOrderBookStateCode As String = ""

                ' The order-book state code wins only when bSupportOrderBookState is set and the
                ' code is non-empty; otherwise CurMarketStatus is used.
                If bSupportOrderBookState AndAlso Me.OrderBookStateCode <> "" Then
                    strOrderBookStateCode = Me.OrderBookStateCode
                Else
                    strOrderBookStateCode = .CurMarketStatus
                End If

                ' These are the same four conditions as in LoadTextMatrix. A zero, non-numeric or
                ' unresolvable bid, or a missing reference price, gives NoChgColor.
                If IsNumeric(Me.Bid1) AndAlso CDbl(Me.Bid1) <> 0 AndAlso IsNumeric(.CompareATOATC_MP(ChkVal(Me.Bid1), Me.BidVol1, Me.InstrumentClassId, Me.MarketCodeId, strOrderBookStateCode)) AndAlso (Me.Prev <> 0 OrElse Me.IPO <> 0) Then
                    '<----Bid1
                    If Me.Bid1 = Me.Ceiling Then
                        oColor = .CeilingColor
                    ElseIf Me.Bid1 = Me.Floor Then
                        oColor = .FloorColor
                    Else
                        If Me.Prev <> 0 Then
                            oColor = .GetCompareColor(Me.Prev, Me.Bid1)
                        ElseIf Me.IPO <> 0 Then
                            oColor = .GetCompareColor(Me.IPO, Me.Bid1)
                        Else
                            oColor = .NoChgColor
                        End If
                    End If
                Else
                    oColor = .NoChgColor
                End If
                .lblBid1.ForeColor = oColor
                If .Parameter >= 1 Then .RefreshFontColor(7, 2, oColor)
                ' This overwrites Bid1 with the resolved value after its colour is fixed, and
                ' SetUnderLineTextMatrix later reads it.
                Me.Bid1 = .CompareATOATC_MP(ChkVal(Me.Bid1), Me.BidVol1, Me.InstrumentClassId, Me.MarketCodeId, strOrderBookStateCode)

                If IsNumeric(Me.Bid1) Then
                    .lblBid1.Text = Format(CDbl(Me.Bid1), Me.Decimal)
                    If .Parameter >= 1 Then
                        .RefreshTextMatrix(7, 2, Format(CDbl(Me.Bid1), Me.Decimal))
                        .RefreshTextMatrix(7, 1, Format(Me.BidVol1 * intBoardLot1, "#,##0"))
                    End If
                Else
                    .lblBid1.Text = Me.Bid1
                    If .Parameter >= 1 Then
                        .RefreshTextMatrix(7, 2, Me.Bid1)
                        .RefreshTextMatrix(7, 1, Format(Me.BidVol1 * intBoardLot1, "#,##0"))
                    End If
                End If
                '<----Off1
                If IsNumeric(Me.Off1) AndAlso CDbl(Me.Off1) <> 0 AndAlso IsNumeric(.CompareATOATC_MP(ChkVal(Me.Off1), Me.OffVol1, Me.InstrumentClassId, Me.MarketCodeId, strOrderBookStateCode)) AndAlso (Me.Prev <> 0 OrElse Me.IPO <> 0) Then
                    If Me.Off1 = Me.Ceiling Then
                        oColor = .CeilingColor
                    ElseIf Me.Off1 = Me.Floor Then
                        oColor = .FloorColor
                    Else
                        If Me.Prev <> 0 Then
                            oColor = .GetCompareColor(Me.Prev, Me.Off1)
                        ElseIf Me.IPO <> 0 Then
                            oColor = .GetCompareColor(Me.IPO, Me.Off1)
                        Else
                            oColor = .NoChgColor
                        End If
                    End If
                Else
                    oColor = .NoChgColor
                End If
                .lblOff1.ForeColor = oColor
                ' The grid colour for level 1 is set only when Parameter is at least 1, while
                ' lblOff1 always takes it.
                If .Parameter >= 1 Then .RefreshFontColor(7, 3, oColor)
                Me.Off1 = .CompareATOATC_MP(ChkVal(Me.Off1), Me.OffVol1, Me.InstrumentClassId, Me.MarketCodeId, strOrderBookStateCode)

                If IsNumeric(Me.Off1) Then
                    .lblOff1.Text = Format(CDbl(Me.Off1), Me.Decimal)
                    If .Parameter >= 1 Then
                        .RefreshTextMatrix(7, 3, Format(CDbl(Me.Off1), Me.Decimal))
                        .RefreshTextMatrix(7, 4, Format(Me.OffVol1 * intBoardLot1, "#,##0"))
                    End If
                Else
                    .lblOff1.Text = Me.Off1
                    If .Parameter >= 1 Then
                        .RefreshTextMatrix(7, 3, Me.Off1)
                        .RefreshTextMatrix(7, 4, Format(Me.OffVol1 * intBoardLot1, "#,##0"))
                    End If

                End If

                ' Only levels up to Parameter are refreshed, at row level plus 6, with the cell's
                ' existing format string left as it was.
                If .Parameter >= 2 Then
                    '<----Bid2
                    oColor = .GetCheckColorComplete(Me.Bid2)
                    .RefreshFontColor(8, 2, oColor)
                    .RefreshTextMatrix(8, 2, Format(Me.Bid2, Me.Decimal))
                    .RefreshTextMatrix(8, 1, Format(Me.BidVol2 * intBoardLot1, "#,##0"))

                    '<----Off2
                    oColor = .GetCheckColorComplete(Me.Off2)
                    .RefreshFontColor(8, 3, oColor)
                    .RefreshTextMatrix(8, 3, Format(Me.Off2, Me.Decimal))
                    .RefreshTextMatrix(8, 4, Format(Me.OffVol2 * intBoardLot1, "#,##0"))
                End If

                If .Parameter >= 3 Then
                    '<----Bid3
                    oColor = .GetCheckColorComplete(Me.Bid3)
                    .RefreshFontColor(9, 2, oColor)
                    .RefreshTextMatrix(9, 2, Format(Me.Bid3, Me.Decimal))
                    .RefreshTextMatrix(9, 1, Format(Me.BidVol3 * intBoardLot1, "#,##0"))
                    '<----Off3
                    oColor = .GetCheckColorComplete(Me.Off3)
                    .RefreshFontColor(9, 3, oColor)
                    .RefreshTextMatrix(9, 3, Format(Me.Off3, Me.Decimal))
                    .RefreshTextMatrix(9, 4, Format(Me.OffVol3 * intBoardLot1, "#,##0"))
                End If

                If .Parameter >= 4 Then
                    '<----Bid4
                    oColor = .GetCheckColorComplete(Me.Bid4)
                    .RefreshFontColor(10, 2, oColor)
                    .RefreshTextMatrix(10, 2, Format(Me.Bid4, Me.Decimal))
                    .RefreshTextMatrix(10, 1, Format(Me.BidVol4 * intBoardLot1, "#,##0"))
                    '<----Off4
                    oColor = .GetCheckColorComplete(Me.Off4)
                    .RefreshFontColor(10, 3, oColor)
                    .RefreshTextMatrix(10, 3, Format(Me.Off4, Me.Decimal))
                    .RefreshTextMatrix(10, 4, Format(Me.OffVol4 * intBoardLot1, "#,##0"))
                End If

                If .Parameter >= 5 Then
                    '<----Bid5
                    oColor = .GetCheckColorComplete(Me.Bid5)
                    .RefreshFontColor(11, 2, oColor)
                    .RefreshTextMatrix(11, 2, Format(Me.Bid5, Me.Decimal))
                    .RefreshTextMatrix(11, 1, Format(Me.BidVol5 * intBoardLot1, "#,##0"))
                    '<----Off5
                    oColor = .GetCheckColorComplete(Me.Off5)
                    .RefreshFontColor(11, 3, oColor)
                    .RefreshTextMatrix(11, 3, Format(Me.Off5, Me.Decimal))
                    .RefreshTextMatrix(11, 4, Format(Me.OffVol5 * intBoardLot1, "#,##0"))
                    ' As in LoadTextMatrix, this repositioning call is repeated once for each
                    ' displayed level from 5 to 10.
                    .SetBid1Off1Position()
                End If

                If .Parameter >= 6 Then
                    '<----Bid6
                    oColor = .GetCheckColorComplete(Me.Bid6)
                    .RefreshFontColor(12, 2, oColor)
                    .RefreshTextMatrix(12, 2, Format(Me.Bid6, Me.Decimal))
                    .RefreshTextMatrix(12, 1, Format(Me.BidVol6 * intBoardLot1, "#,##0"))
                    '<----Off6
                    oColor = .GetCheckColorComplete(Me.Off6)
                    .RefreshFontColor(12, 3, oColor)
                    .RefreshTextMatrix(12, 3, Format(Me.Off6, Me.Decimal))
                    .RefreshTextMatrix(12, 4, Format(Me.OffVol6 * intBoardLot1, "#,##0"))
                    .SetBid1Off1Position()

                End If

                If .Parameter >= 7 Then
                    '<----Bid7
                    oColor = .GetCheckColorComplete(Me.Bid7)
                    .RefreshFontColor(13, 2, oColor)
                    .RefreshTextMatrix(13, 2, Format(Me.Bid7, Me.Decimal))
                    .RefreshTextMatrix(13, 1, Format(Me.BidVol7 * intBoardLot1, "#,##0"))
                    '<----Off7
                    oColor = .GetCheckColorComplete(Me.Off7)
                    .RefreshFontColor(13, 3, oColor)
                    .RefreshTextMatrix(13, 3, Format(Me.Off7, Me.Decimal))
                    .RefreshTextMatrix(13, 4, Format(Me.OffVol7 * intBoardLot1, "#,##0"))
                    .SetBid1Off1Position()

                End If

                If .Parameter >= 8 Then
                    '<----Bid8
                    oColor = .GetCheckColorComplete(Me.Bid8)
                    .RefreshFontColor(14, 2, oColor)
                    .RefreshTextMatrix(14, 2, Format(Me.Bid8, Me.Decimal))
                    .RefreshTextMatrix(14, 1, Format(Me.BidVol8 * intBoardLot1, "#,##0"))
                    '<----Off8
                    oColor = .GetCheckColorComplete(Me.Off8)
                    .RefreshFontColor(14, 3, oColor)
                    .RefreshTextMatrix(14, 3, Format(Me.Off8, Me.Decimal))
                    .RefreshTextMatrix(14, 4, Format(Me.OffVol8 * intBoardLot1, "#,##0"))
                    .SetBid1Off1Position()

                End If
                If .Parameter >= 9 Then
                    '<----Bid9
                    oColor = .GetCheckColorComplete(Me.Bid9)
                    .RefreshFontColor(15, 2, oColor)
                    .RefreshTextMatrix(15, 2, Format(Me.Bid9, Me.Decimal))
                    .RefreshTextMatrix(15, 1, Format(Me.BidVol9 * intBoardLot1, "#,##0"))
                    '<----Off9
                    oColor = .GetCheckColorComplete(Me.Off9)
                    .RefreshFontColor(15, 3, oColor)
                    .RefreshTextMatrix(15, 3, Format(Me.Off9, Me.Decimal))
                    .RefreshTextMatrix(15, 4, Format(Me.OffVol9 * intBoardLot1, "#,##0"))
                    .SetBid1Off1Position()
                End If
                If .Parameter >= 10 Then
                    '<----Bid10
                    oColor = .GetCheckColorComplete(Me.Bid10)
                    .RefreshFontColor(16, 2, oColor)
                    .RefreshTextMatrix(16, 2, Format(Me.Bid10, Me.Decimal))
                    .RefreshTextMatrix(16, 1, Format(Me.BidVol10 * intBoardLot1, "#,##0"))
                    '<----Off10
                    oColor = .GetCheckColorComplete(Me.Off10)
                    .RefreshFontColor(16, 3, oColor)
                    .RefreshTextMatrix(16, 3, Format(Me.Off10, Me.Decimal))
                    .RefreshTextMatrix(16, 4, Format(Me.OffVol10 * intBoardLot1, "#,##0"))
                    .SetBid1Off1Position()
                End If
                ' Underlining runs after all text is written, so it sees the resolved Bid1 and
                ' Off1.
                SetUnderLineTextMatrix(wcPBidVol)
            End With
        Catch ex As Exception
            ' The message is prefixed with the class and method name, and the original exception
            ' object is not carried along.
            Throw (New Exception("clsBidOfferVol Sub RefreshTextMatrix " & ex.Message))
        End Try
    End Sub

End Class
