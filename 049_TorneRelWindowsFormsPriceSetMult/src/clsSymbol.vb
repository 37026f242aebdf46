' Holds one security's quote state (last price, bid and offer with their volumes, change, average
' or PO price, accumulated volume and value, price limits and reference prices) and paints it into
' one row of a wcPriceMultiPage grid. SetVolume rescales the volume fields by the board lot
' according to the page's display flags. AddDataToGrid writes straight into oGridList, while
' RefreshTextData applies the same rules through the page's Refresh methods. Both set the bid and
' offer underlines first, then replace Bid and Off with the page's CompareATO_ATC result, then
' colour and fill columns 1 to 11. Option Strict Off lets string fields be compared with and
' multiplied by numbers through implicit conversion.
Option Strict Off
Option Explicit On

Public Class clsSymbol
	Private strPOTime As String
	Private strSymbol As String
	Private dblLast As Double
	Private strChg As String
	Private strPChg As String
	Private strAvg As String
	Private lngBidVol As Long
	Private strBid As String
	Private strOff As String
	Private lngOffVol As Long
	Private lngAccVol As Long
	Private lngAccVal As Long
	''' <summary>
	''' Ceiling and Floor start at 99999.99 and 0.01 until they are set. The colour rules compare
	''' Last, Bid, Off, Avg and PO with them by equality, so a price exactly at either value takes
	''' the ceiling or floor colour.
	''' </summary>
	Private dblCeiling As Double = 99999.99
	Private dblFloor As Double = 0.01
	Private intSecnum As Integer
	Private strPO As String
	Private sngRow As Single
	Private dblPrev As Double
	''' <summary>
	''' Defaults to 1, so SetVolume leaves volumes unchanged until a board lot is assigned.
	''' </summary>
	Private intBoardLot As Integer = 1
	''' <summary>
	''' Captured once when the object is created, in 24-hour HH:mm:ss form. It is shown in column 11
	''' until the Time property is set.
	''' </summary>
	Private strTime As String = Now.ToString("HH:mm:ss")
    Private strOrderBookState As String = ""
    ''' <summary>
    ''' Only stored and returned by ReceivedOrderBookStateFromSC; no painting code in this class
    ''' reads it.
    ''' </summary>
    Private bReceivedOrderBookStateFromSC As Boolean = False

    ''' <summary>
    ''' Passed with each side's price and volume to CompareATO_ATC, so the Bid and Off text depends
    ''' on the state code set here before painting.
    ''' </summary>
    Public Property OrderBookStateCode() As String
        Get
            Return strOrderBookState
        End Get
        Set(ByVal Value As String)
            strOrderBookState = Value
        End Set
    End Property

    Public Property POVol() As Long
        Get
            Return lngPOVol
        End Get
        Set(ByVal Value As Long)
            lngPOVol = Value
        End Set
    End Property
	Public Property POTime() As String
		Get
			Return strPOTime
		End Get
		Set(ByVal Value As String)
			strPOTime = Value
		End Set
	End Property

	Private dblIPO As Double
    Private lngPOVol As Long
	''' <summary>
	''' When IPO is nonzero it takes precedence over Prev as the reference price in every colour
	''' comparison below.
	''' </summary>
	Public Property IPO() As Double
		Get
			Return dblIPO
		End Get
		Set(ByVal Value As Double)
			If dblIPO <> Value Then
				dblIPO = Value
			End If
		End Set
	End Property
	Public Property Symbol() As String
		Get
			Return strSymbol
		End Get
		Set(ByVal Value As String)
			strSymbol = Value
		End Set
	End Property
	Public Property Last() As Double
		Get
			Return dblLast
		End Get
		Set(ByVal Value As Double)
			dblLast = Value
		End Set
	End Property
	Public Property Chg() As String
		Get
			Return strChg
		End Get
		Set(ByVal Value As String)
			strChg = Value
		End Set
	End Property
	Public Property PChg() As String
		Get
			Return strPChg
		End Get
		Set(ByVal Value As String)
			strPChg = Value
		End Set
	End Property
	''' <summary>
	''' Kept as text. The painting methods test it with IsNumeric and ChkVal, and column 4 falls
	''' back to N/A when it is not numeric.
	''' </summary>
	Public Property Avg() As String
		Get
			Return strAvg
		End Get
		Set(ByVal value As String)
			strAvg = value
		End Set
	End Property
	Public Property BidVol() As Long
		Get
			Return lngBidVol
		End Get
		Set(ByVal Value As Long)
			lngBidVol = Value
		End Set
	End Property
	''' <summary>
	''' Reading returns a numeric value reformatted with thousands separators and two decimals, so
	''' 1234.5 becomes 1,234.50; non-numeric text comes back unchanged. The painting methods read
	''' Bid and write it back, so the stored text ends up in the formatted form.
	''' </summary>
	Public Property Bid() As String
		Get
			If IsNumeric(strBid) Then
				Return Format(CDbl(strBid), "#,##0.00")
			Else
				Return strBid
			End If
		End Get
		Set(ByVal Value As String)
			strBid = Value
		End Set
	End Property
	''' <summary>
	''' Follows the same formatting rule on read as Bid.
	''' </summary>
	Public Property Off() As String
		Get
			If IsNumeric(strOff) Then
				Return Format(CDbl(strOff), "#,##0.00")
			Else
				Return strOff
			End If
		End Get
		Set(ByVal value As String)
			strOff = value
		End Set
	End Property
	Public Property OffVol() As Long
		Get
			Return lngOffVol
		End Get
		Set(ByVal Value As Long)
			lngOffVol = Value
		End Set
	End Property
	Public Property AccVol() As Long
		Get
			Return lngAccVol
		End Get
		Set(ByVal Value As Long)
			lngAccVol = Value
		End Set
	End Property
	Public Property AccVal() As Long
		Get
			Return lngAccVal
		End Get
		Set(ByVal Value As Long)
			lngAccVal = Value
		End Set
	End Property
	Public Property Ceiling() As Double
		Get
			Return dblCeiling
		End Get
		Set(ByVal Value As Double)
			dblCeiling = Value
		End Set
	End Property
	Public Property Floor() As Double
		Get
			Return dblFloor
		End Get
		Set(ByVal Value As Double)
			dblFloor = Value
		End Set
	End Property
	Public Property Secnum() As Integer
		Get
			Return intSecnum
		End Get
		Set(ByVal Value As Integer)
			intSecnum = Value
		End Set
	End Property
	''' <summary>
	''' Grid row index used for every cell this instance writes.
	''' </summary>
	Public Property Row() As Single
		Get
			Return sngRow
		End Get
		Set(ByVal Value As Single)
			sngRow = Value
		End Set
	End Property
	''' <summary>
	''' Held as text. Code below compares it with numbers directly, and only after IsNumeric has
	''' been checked through the short-circuit operators.
	''' </summary>
	Public Property PO() As String
		Get
			Return strPO
		End Get
        Set(ByVal Value As String)
            strPO = Value
        End Set
    End Property
	Public Property Prev() As Double
		Get
			Return dblPrev
		End Get
		Set(ByVal Value As Double)
			dblPrev = Value
		End Set
	End Property
	Public Property BoardLot() As Integer
		Get
			Return intBoardLot
		End Get
		Set(ByVal Value As Integer)
			intBoardLot = Value
		End Set
	End Property
	Public Property Time() As String
		Get
			Return strTime
		End Get
		Set(ByVal value As String)
			strTime = value
		End Set
	End Property

    ''' <summary>
    ''' Reference price for the column 4 colour when the page shows PO instead of the average.
    ''' </summary>
    Private dblBasePrice As Double
    Public Property BasePrice() As Double
        Get
            Return dblBasePrice
        End Get
        Set(ByVal value As Double)
            dblBasePrice = value
        End Set
    End Property
    Public Property ReceivedOrderBookStateFromSC() As Boolean
        Get
            Return bReceivedOrderBookStateFromSC
        End Get
        Set(ByVal value As Boolean)
            bReceivedOrderBookStateFromSC = value
        End Set
    End Property

    ''' <summary>
    ''' Rescales BidVol, OffVol, AccVol and POVol in place by a factor chosen from the page flags.
    ''' The factor is 1/BoardLot when DisplayVolume and FlagBoardlot are both set, 1 when only
    ''' DisplayVolume is set, and BoardLot when DisplayVolume is off. With BoardLot 100, a BidVol of
    ''' 5000 becomes 50 in the first case and 500000 in the third. Because the fields are
    ''' overwritten, calling it twice on the same values applies the factor twice.
    ''' </summary>
    Public Sub SetVolume(ByVal wcPriceSet As wcPriceMultiPage)
        Try
            Dim value As Decimal = 1.0D
            If wcPriceSet.DisplayVolume Then
                If wcPriceSet.FlagBoardlot Then
                    ' A zero board lot keeps the factor at 1, which avoids a division by zero.
                    If BoardLot <> 0 Then value = 1 / BoardLot
                Else
                    value = 1.0D
                End If
            Else
                value = BoardLot
            End If
            ' The Decimal product is converted back to Long implicitly, which rounds with halves
            ' going to even. For example, 150 shares with a board lot of 100 gives 1.5, which is
            ' stored as 2.
            BidVol = BidVol * value
            OffVol = OffVol * value
            AccVol = AccVol * value
            POVol = POVol * value
        Catch ex As Exception
            ' A failure is reported through DetectErrorMsg with the declaring type and method
            ' name. Volumes assigned before the failure keep their new values.
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Underlines the bid cell (column 6) when Bid equals Last, and the offer cell (column 7) when
    ''' Off equals Last, in both cases only for nonzero prices; otherwise the underline is cleared.
    ''' When bRefreshText is set, the page's RefreshTextUnderLineMatrix is used (as RefreshTextData
    ''' does); otherwise oGridList is written directly (as AddDataToGrid does).
    ''' </summary>
    Private Sub SetUnderLineTextMatrix(ByVal wcPriceSet As wcPriceMultiPage, ByVal bRefreshText As Boolean)
        Try
            With wcPriceSet
                If Symbol <> "" Then
                    ' IsNumeric comes first, so AndAlso stops before the string Bid is converted
                    ' for the numeric comparison with Last. For example, Last 12.5 with Bid 12.50
                    ' underlines the cell, while a zero Bid never does.
                    If IsNumeric(Bid) AndAlso Last = Bid AndAlso Last <> 0 AndAlso Bid <> 0 Then
                        If bRefreshText Then
                            .RefreshTextUnderLineMatrix(Row, 6, True)
                        Else
                            .oGridList.TextUnderlineMatrix(Row, 6) = True
                        End If
                    Else
                        If bRefreshText Then
                            .RefreshTextUnderLineMatrix(Row, 6, False)
                        Else
                            .oGridList.TextUnderlineMatrix(Row, 6) = False
                        End If
                    End If
                    If IsNumeric(Off) AndAlso Off = Last AndAlso Last <> 0 AndAlso Off <> 0 Then
                        If bRefreshText Then
                            .RefreshTextUnderLineMatrix(Row, 7, True)
                        Else
                            .oGridList.TextUnderlineMatrix(Row, 7) = True
                        End If
                    Else
                        If bRefreshText Then
                            .RefreshTextUnderLineMatrix(Row, 7, False)
                        Else
                            .oGridList.TextUnderlineMatrix(Row, 7) = False
                        End If
                    End If
                Else
                    ' With no symbol both cells are cleared. The two callers in this class only
                    ' call this method when Symbol is set.
                    If bRefreshText Then
                        .RefreshTextUnderLineMatrix(Row, 6, False)
                        .RefreshTextUnderLineMatrix(Row, 7, False)
                    Else
                        .oGridList.TextUnderlineMatrix(Row, 6) = False
                        .oGridList.TextUnderlineMatrix(Row, 7) = False
                    End If
                End If
            End With
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the row through the page's RefreshFontColor and RefreshTextMatrix calls, using the
    ''' same rules as AddDataToGrid. Nothing is drawn when Symbol is empty. There is no Try block
    ''' here, so an exception from a conversion or a page call reaches the caller.
    ''' </summary>
    Public Sub RefreshTextData(ByVal wcPriceSet As wcPriceMultiPage)
        If Symbol <> "" Then
            Dim BgColor As Color
            With wcPriceSet
                ' Underlines are decided before CompareATO_ATC replaces Bid and Off, so they
                ' reflect the prices as received rather than the replaced text.
                SetUnderLineTextMatrix(wcPriceSet, True)
                ' Bid and Off are overwritten with the page's result for the price, its volume and
                ' the order book state. The rest of the method, including the colour tests and the
                ' text in columns 6 and 7, uses that result.
                Bid = .CompareATO_ATC(ChkVal(Bid), BidVol, OrderBookStateCode)
                Off = .CompareATO_ATC(ChkVal(Off), OffVol, OrderBookStateCode)

                ' Column 4 colour in AVG style: a zero average or no reference price gives
                ' NoChgColor, and a match with Ceiling or Floor gives that colour. Otherwise the
                ' average is compared with IPO if nonzero, else with Prev. For example, Prev 20,
                ' IPO 0 and Avg 20.5 call GetCompareColor(20, 20.5).
                If .PoAvgStyle = enumPoAvg.AVG Then
                    If ChkVal(Avg) = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .RefreshFontColor(Row, 4, .NoChgColor)
                    ElseIf Avg = Ceiling Then
                        .RefreshFontColor(Row, 4, .CeilingColor)
                    ElseIf Avg = Floor Then
                        .RefreshFontColor(Row, 4, .FloorColor)
                    Else
                        If IPO <> 0 Then
                            .RefreshFontColor(Row, 4, .GetCompareColor(IPO, Avg))
                        Else
                            .RefreshFontColor(Row, 4, .GetCompareColor(Prev, Avg))
                        End If
                    End If
                Else
                    ' In PO style the reference is BasePrice instead of IPO or Prev. Not IsNumeric
                    ' sits before PO = 0, so OrElse skips the numeric conversion of non-numeric
                    ' text.
                    If ChkVal(BasePrice) = 0 OrElse Not IsNumeric(PO) OrElse PO = 0 Then
                        .RefreshFontColor(Row, 4, .NoChgColor)
                    Else
                        If PO = Ceiling Then
                            .RefreshFontColor(Row, 4, .CeilingColor)
                        ElseIf PO = Floor Then
                            .RefreshFontColor(Row, 4, .FloorColor)
                        Else
                            .RefreshFontColor(Row, 4, .GetCompareColor(BasePrice, PO))
                        End If
                    End If
                End If

                ' The volume, value and time columns always take fixed colours from the page.
                .RefreshFontColor(Row, 5, .VolumeColor)
                .RefreshFontColor(Row, 8, .VolumeColor)
                .RefreshFontColor(Row, 9, .VolumeColor)
                .RefreshFontColor(Row, 10, .ValueColor)
                .RefreshFontColor(Row, 11, .DateTimeColor)

                ' Bid (column 6) and Off (column 7) follow the same order of tests as the average:
                ' no price or no reference, then ceiling, then floor, then comparison with IPO or
                ' Prev.
                If ChkVal(Bid) = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                    .RefreshFontColor(Row, 6, .NoChgColor)
                ElseIf Bid = Ceiling Then
                    .RefreshFontColor(Row, 6, .CeilingColor)
                ElseIf Bid = Floor Then
                    .RefreshFontColor(Row, 6, .FloorColor)
                Else
                    If IPO <> 0 Then
                        .RefreshFontColor(Row, 6, .GetCompareColor(IPO, Bid))
                    Else
                        .RefreshFontColor(Row, 6, .GetCompareColor(Prev, Bid))
                    End If
                End If
                If ChkVal(Off) = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                    .RefreshFontColor(Row, 7, .NoChgColor)
                ElseIf Off = Ceiling Then
                    .RefreshFontColor(Row, 7, .CeilingColor)
                ElseIf Off = Floor Then
                    .RefreshFontColor(Row, 7, .FloorColor)
                Else
                    If IPO <> 0 Then
                        .RefreshFontColor(Row, 7, .GetCompareColor(IPO, Off))
                    Else
                        .RefreshFontColor(Row, 7, .GetCompareColor(Prev, Off))
                    End If
                End If

                ' One colour computed from Last is applied to both the symbol and last-price
                ' columns, so the symbol text carries the price direction too.
                If Last = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                    BgColor = .NoChgColor
                ElseIf Last = Ceiling Then
                    BgColor = .CeilingColor
                ElseIf Last = Floor Then
                    BgColor = .FloorColor
                Else
                    If IPO <> 0 Then
                        BgColor = .GetCompareColor(IPO, Last)
                    Else
                        BgColor = .GetCompareColor(Prev, Last)
                    End If
                End If
                .RefreshFontColor(Row, 1, BgColor)
                .RefreshFontColor(Row, 2, BgColor)
                Dim BgChg As Color, BgPChg As Color

                ' The change colours compare Chg and PChg with zero. Without any reference price,
                ' or when Chg is not numeric, both fall back to NoChgColor.
                If Prev = 0 AndAlso IPO = 0 Then
                    BgChg = .NoChgColor
                    BgPChg = .NoChgColor
                Else
                    If IsNumeric(Chg) Then
                        BgChg = .GetCompareColor(0, Chg)
                        BgPChg = .GetCompareColor(0, PChg)
                    Else
                        BgChg = .NoChgColor
                        BgPChg = .NoChgColor
                    End If
                End If

                ' Column 3 shows either change or percent change, depending on ChgPChgStyle, and
                ' its colour, text and underline all follow that choice.
                If .ChgPChgStyle = enumChgPChg.Chg Then
                    .RefreshFontColor(Row, 3, BgChg)
                Else
                    .RefreshFontColor(Row, 3, BgPChg)
                End If

                .RefreshTextMatrix(Row, 1, Symbol)
                ' Column 2 is always underlined, whatever the underline state of the bid and offer
                ' cells.
                .oGridList.TextUnderlineMatrix(Row, 2) = True
                .RefreshTextMatrix(Row, 2, Last)
                If .ChgPChgStyle = enumChgPChg.Chg Then
                    .oGridList.TextUnderlineMatrix(Row, 3) = True
                    ' Without a reference price column 3 reads N/A. Otherwise it shows a formatted
                    ' number, so a Chg of 1.5 shows as 1.50.
                    If Prev = 0 AndAlso IPO = 0 Then
                        .RefreshTextMatrix(Row, 3, "N/A")
                    Else
                        .RefreshTextMatrix(Row, 3, Format(CDbl(Chg), "#,##0.00"))
                    End If
                Else
                    .oGridList.TextUnderlineMatrix(Row, 3) = False
                    If Prev = 0 AndAlso IPO = 0 Then
                        .RefreshTextMatrix(Row, 3, "N/A")
                    Else
                        .RefreshTextMatrix(Row, 3, Format(CDbl(PChg), "#,##0.00"))
                    End If
                End If

                If .PoAvgStyle = enumPoAvg.AVG Then
                    If IsNumeric(Avg) Then
                        .RefreshTextMatrix(Row, 4, Format(CDbl(Avg), "#,##0.00"))
                    Else
                        .RefreshTextMatrix(Row, 4, "N/A")
                    End If
                Else
                    ' PO text appears only when it is numeric and positive; zero or negative
                    ' values show N/A.
                    If IsNumeric(PO) AndAlso PO > 0 Then
                        .RefreshTextMatrix(Row, 4, Format(CDbl(PO), "#,##0.00"))
                    Else
                        .RefreshTextMatrix(Row, 4, "N/A")
                    End If
                End If

                .RefreshTextMatrix(Row, 5, BidVol)
                .RefreshTextMatrix(Row, 6, Bid)
                .RefreshTextMatrix(Row, 7, Off)
                .RefreshTextMatrix(Row, 8, OffVol)
                ' Column 9 holds POVol only when the page both displays it and has the POVol style
                ' selected. In every other case it holds AccVol.
                If .DisplayPOVol AndAlso .POVolAccVolStyle = enumAccVolPoVol.POVol Then
                    .RefreshTextMatrix(Row, 9, POVol)
                Else
                    .RefreshTextMatrix(Row, 9, AccVol)
                End If
                ' AccVal is copied into a Double and formatted with thousands separators and no
                ' decimals, so 1234567 shows as 1,234,567. A zero AccVal leaves the default 0.
                Dim dblAccVal As Double
                If AccVal <> 0 Then
                    dblAccVal = AccVal
                End If
                .RefreshTextMatrix(Row, 10, Format(dblAccVal, "#,##0"))
                .RefreshTextMatrix(Row, 11, Time)
            End With
        End If
    End Sub

	''' <summary>
	''' Fills the row by writing directly to oGridList's ForeColorMatrix, TextMatrix and
	''' TextUnderlineMatrix, following the same colour, text and underline rules as RefreshTextData.
	''' Errors are caught and reported through DetectErrorMsg, so cells written before a failure
	''' stay as written.
	''' </summary>
	Public Sub AddDataToGrid(ByVal wcPriceSet As wcPriceMultiPage)
        Try
            If Symbol <> "" Then
                Dim BgColor As Color
                ' Uses direct-write mode for the underlines, matching how the rest of this method
                ' writes cells.
                SetUnderLineTextMatrix(wcPriceSet, False)
                With wcPriceSet
                    Bid = .CompareATO_ATC(ChkVal(Bid), BidVol, OrderBookStateCode)
                    Off = .CompareATO_ATC(ChkVal(Off), OffVol, OrderBookStateCode)
                    If .PoAvgStyle = enumPoAvg.AVG Then
                        If ChkVal(Avg) = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                            .oGridList.ForeColorMatrix(Row, 4) = .NoChgColor
                        ElseIf Avg = Ceiling Then
                            .oGridList.ForeColorMatrix(Row, 4) = .CeilingColor
                        ElseIf Avg = Floor Then
                            .oGridList.ForeColorMatrix(Row, 4) = .FloorColor
                        Else
                            If IPO <> 0 Then
                                .oGridList.ForeColorMatrix(Row, 4) = .GetCompareColor(IPO, Avg)
                            Else
                                .oGridList.ForeColorMatrix(Row, 4) = .GetCompareColor(Prev, Avg)
                            End If
                        End If
                    Else
                        If ChkVal(BasePrice) = 0 OrElse Not IsNumeric(PO) OrElse PO = 0 Then
                            .oGridList.ForeColorMatrix(Row, 4) = .NoChgColor
                        Else
                            If PO = Ceiling Then
                                .oGridList.ForeColorMatrix(Row, 4) = .CeilingColor
                            ElseIf PO = Floor Then
                                .oGridList.ForeColorMatrix(Row, 4) = .FloorColor
                            Else
                                .oGridList.ForeColorMatrix(Row, 4) = .GetCompareColor(BasePrice, PO)
                            End If
                        End If
                    End If

                    .oGridList.ForeColorMatrix(Row, 5) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, 8) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, 9) = .VolumeColor
                    .oGridList.ForeColorMatrix(Row, 10) = .ValueColor
                    .oGridList.ForeColorMatrix(Row, 11) = .DateTimeColor

                    If ChkVal(Bid) = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .oGridList.ForeColorMatrix(Row, 6) = .NoChgColor
                    ElseIf Bid = Ceiling Then
                        .oGridList.ForeColorMatrix(Row, 6) = .CeilingColor
                    ElseIf Bid = Floor Then
                        .oGridList.ForeColorMatrix(Row, 6) = .FloorColor
                    Else
                        If IPO <> 0 Then
                            .oGridList.ForeColorMatrix(Row, 6) = .GetCompareColor(IPO, Bid)
                        Else
                            .oGridList.ForeColorMatrix(Row, 6) = .GetCompareColor(Prev, Bid)
                        End If
                    End If
                    If ChkVal(Off) = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        .oGridList.ForeColorMatrix(Row, 7) = .NoChgColor
                    ElseIf Off = Ceiling Then
                        .oGridList.ForeColorMatrix(Row, 7) = .CeilingColor
                    ElseIf Off = Floor Then
                        .oGridList.ForeColorMatrix(Row, 7) = .FloorColor
                    Else
                        If IPO <> 0 Then
                            .oGridList.ForeColorMatrix(Row, 7) = .GetCompareColor(IPO, Off)
                        Else
                            .oGridList.ForeColorMatrix(Row, 7) = .GetCompareColor(Prev, Off)
                        End If
                    End If

                    If Last = 0 OrElse (Prev = 0 AndAlso IPO = 0) Then
                        BgColor = .NoChgColor
                    ElseIf Last = Ceiling Then
                        BgColor = .CeilingColor
                    ElseIf Last = Floor Then
                        BgColor = .FloorColor
                    Else
                        If IPO <> 0 Then
                            BgColor = .GetCompareColor(IPO, Last)
                        Else
                            BgColor = .GetCompareColor(Prev, Last)
                        End If
                    End If
                    .oGridList.ForeColorMatrix(Row, 1) = BgColor
                    .oGridList.ForeColorMatrix(Row, 2) = BgColor
                    Dim BgChg As Color, BgPChg As Color

                    If Prev = 0 AndAlso IPO = 0 Then
                        BgChg = .NoChgColor
                        BgPChg = .NoChgColor
                    Else
                        If IsNumeric(Chg) Then
                            BgChg = .GetCompareColor(0, Chg)
                            BgPChg = .GetCompareColor(0, PChg)
                        Else
                            BgChg = .NoChgColor
                            BgPChg = .NoChgColor
                        End If
                    End If

                    If .ChgPChgStyle = enumChgPChg.Chg Then
                        .oGridList.ForeColorMatrix(Row, 3) = BgChg
                    Else
                        .oGridList.ForeColorMatrix(Row, 3) = BgPChg
                    End If

                    .oGridList.TextMatrix(Row, 1) = Symbol
                    .oGridList.TextUnderlineMatrix(Row, 2) = True
                    .oGridList.TextMatrix(Row, 2) = Last
                    If .ChgPChgStyle = enumChgPChg.Chg Then
                        .oGridList.TextUnderlineMatrix(Row, 3) = True
                        If Prev = 0 AndAlso IPO = 0 Then
                            .oGridList.TextMatrix(Row, 3) = "N/A"
                        Else
                            .oGridList.TextMatrix(Row, 3) = Format(CDbl(Chg), "#,##0.00")
                        End If
                    Else
                        .oGridList.TextUnderlineMatrix(Row, 3) = False
                        If Prev = 0 AndAlso IPO = 0 Then
                            .oGridList.TextMatrix(Row, 3) = "N/A"
                        Else
                            .oGridList.TextMatrix(Row, 3) = Format(CDbl(PChg), "#,##0.00")
                        End If
                    End If

                    If .PoAvgStyle = enumPoAvg.AVG Then
                        If IsNumeric(Avg) Then
                            .oGridList.TextMatrix(Row, 4) = Format(CDbl(Avg), "#,##0.00")
                        Else
                            .oGridList.TextMatrix(Row, 4) = "N/A"
                        End If
                    Else
                        If IsNumeric(PO) AndAlso PO > 0 Then
                            .oGridList.TextMatrix(Row, 4) = Format(CDbl(PO), "#,##0.00")
                        Else
                            .oGridList.TextMatrix(Row, 4) = "N/A"
                        End If
                    End If
                    .oGridList.TextMatrix(Row, 5) = BidVol
                    .oGridList.TextMatrix(Row, 6) = Bid
                    .oGridList.TextMatrix(Row, 7) = Off
                    .oGridList.TextMatrix(Row, 8) = OffVol
                    If .DisplayPOVol AndAlso .POVolAccVolStyle = enumAccVolPoVol.POVol Then
                        .oGridList.TextMatrix(Row, 9) = POVol
                    Else
                        .oGridList.TextMatrix(Row, 9) = AccVol
                    End If
                    Dim dblAccVal As Double
                    ' Gives the same result as RefreshTextData: a zero AccVal shows as 0.
                    If AccVal <> 0 Then
                        dblAccVal = AccVal
                    Else
                        dblAccVal = 0
                    End If
                    .oGridList.TextMatrix(Row, 10) = Format(dblAccVal, "#,##0")
                    ' Time is written as stored, so unless it has been set it shows the time this
                    ' object was created.
                    .oGridList.TextMatrix(Row, 11) = Time
                End With
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub
End Class
