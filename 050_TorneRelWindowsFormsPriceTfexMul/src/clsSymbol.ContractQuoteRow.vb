' Holds one contract's quote fields (prices, volumes, change, prior and settle, open interest, PO,
' time) and paints them into one grid row owned by a wcPriceTfexMultiPages container.
' AddDataToGrid writes the cells directly through oGridList, while RefreshTextData writes the same
' cells through the container's RefreshFontColor and RefreshTextMatrix calls. Both methods follow
' the same order: set the Bid and Ask underlines, replace Bid and Ask with the container's
' CompareMP result, then color and fill columns 1 to 12. The container's ChgPChgStyle,
' SettlePriorStyle and OIntPOStyle switches choose what the shared columns 3, 11 and 10 show.
' Callers fill Row and the data properties before calling either method, and only that row is
' touched.
Option Explicit On

Imports TorneRel.Windows.Forms.PriceTfexMultiPages.mdlMain

Public Class clsSymbol
    Private strSymbol As String = ""    'Symbol
    Private dblLast As Double    'Last
    Private strChg As String    'Chg
    Private strPChg As String    'PChg
    Private dblBidVol As Double    'Bid Vol
    ''' <summary>
    ''' Bid and Ask are held as text so that whatever CompareMP returns, numeric or not, can be
    ''' stored and shown; the "0.00" default passes ChkVal unchanged into CompareMP.
    ''' </summary>
    Private strBid As String = "0.00"   'Bid
    Private strAsk As String = "0.00"   'Ask
    Private dblAskVol As Double     'Ask Vol
    Private dblAccVol As Double     'Acc Vol
    Private dblAccval As Double     'Acc Val
    Private strPo As String = "0.00"    'PO
    ''' <summary>
    ''' While Prior is non-numeric, as with this "N/A" default, column 3 shows "N/A" and in Prior
    ''' style column 11 does too.
    ''' </summary>
    Private strPrior As String = "N/A"  'Prior
    ''' <summary>
    ''' Captured once when the object is created, in 24-hour hours:minutes:seconds form; only the
    ''' Time setter changes it, and column 12 shows it verbatim.
    ''' </summary>
    Private strTime As String = Now.ToString("HH:mm:ss")   'Time
    Private dblCeiling As Double    'Ceiling
    Private dblFloor As Double  'Floor
    ''' <summary>
    ''' Grid row index used by every cell write in this class; left unset it is 0.
    ''' </summary>
    Private intRow As Integer
    Private intOInt As Integer  'Open Interest
    ''' <summary>
    ''' ChkVal turns this "N/A" default into "0", so in Settle style column 11 shows "N/A" in
    ''' NoChgColor until a real settle arrives.
    ''' </summary>
    Private strSettle As String = "N/A" 'Settle
    Private strPOTime As String   'PO Time
    ''' <summary>
    ''' Format pattern for prices, Chg, PChg, Prior, Settle and PO; with "#,##0.00" a Last of 1234.5
    ''' shows as "1,234.50". Volumes and open interest use "#,##0" instead, and AccVal always uses
    ''' two decimals.
    ''' </summary>
    Private strDecimal As String = "#,##0.00"    'Decimal
    Private strMarketCodeId As String = ""
    Private strInstrumentClassId As String = ""
    Private strCurMarketStatus As String = ""

    Public Property CurMarketStatus() As String
        Get
            Return strCurMarketStatus
        End Get
        Set(ByVal Value As String)
            strCurMarketStatus = Value
        End Set
    End Property

    Public Property MarketCodeId() As String
        Get
            Return strMarketCodeId
        End Get
        Set(ByVal Value As String)
            strMarketCodeId = Value
        End Set
    End Property

    Public Property InstrumentClassId() As String
        Get
            Return strInstrumentClassId
        End Get
        Set(ByVal Value As String)
            strInstrumentClassId = Value
        End Set
    End Property

    ''' <summary>
    ''' Brackets are needed because Decimal is a Visual Basic keyword.
    ''' </summary>
    Public Property [Decimal]() As String
        Get
            Return strDecimal
        End Get
        Set(ByVal Value As String)
            strDecimal = Value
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

    Public Property Settle() As String
        Get
            Return strSettle
        End Get
        Set(ByVal Value As String)
            strSettle = Value
        End Set
    End Property

    Public Property OInt() As Integer
        Get
            Return intOInt
        End Get
        Set(ByVal Value As Integer)
            intOInt = Value
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Return intRow
        End Get
        Set(ByVal Value As Integer)
            intRow = Value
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

    Public Property BidVol() As Double
        Get
            Return dblBidVol
        End Get
        Set(ByVal Value As Double)
            dblBidVol = Value
        End Set
    End Property

    Public Property Bid() As String
        Get
            Return strBid
        End Get
        Set(ByVal Value As String)
            strBid = Value
        End Set
    End Property

    Public Property Ask() As String
        Get
            Return strAsk
        End Get
        Set(ByVal Value As String)
            strAsk = Value
        End Set
    End Property

    Public Property AskVol() As Double
        Get
            Return dblAskVol
        End Get
        Set(ByVal Value As Double)
            dblAskVol = Value
        End Set
    End Property

    Public Property AccVol() As Double
        Get
            Return dblAccVol
        End Get
        Set(ByVal Value As Double)
            dblAccVol = Value
        End Set
    End Property

    Public Property AccVal() As Double
        Get
            Return dblAccval
        End Get
        Set(ByVal Value As Double)
            dblAccval = Value
        End Set
    End Property

    Public Property Po() As String
        Get
            Return strPo
        End Get
        Set(ByVal Value As String)
            strPo = Value
        End Set
    End Property

    Public Property Prior() As String
        Get
            Return strPrior
        End Get
        Set(ByVal Value As String)
            strPrior = Value
        End Set
    End Property

    Public Property Time() As String
        Get
            Return strTime
        End Get
        Set(ByVal Value As String)
            strTime = Value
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

    ''' <summary>
    ''' Underlines the Bid (5) and Ask (6) cells of this row while the container's TradingTfex flag
    ''' is set, and clears them otherwise; any error is rethrown with the method name prefixed to
    ''' its message.
    ''' </summary>
    Private Sub SetUnderlineTextMatrix(ByVal wcTfex As wcPriceTfexMultiPages)
        Try
            With wcTfex
                If .TradingTfex Then
                    .oGridList.TextUnderlineMatrix(Row, 5) = True
                    .oGridList.TextUnderlineMatrix(Row, 6) = True
                Else
                    .oGridList.TextUnderlineMatrix(Row, 5) = False
                    .oGridList.TextUnderlineMatrix(Row, 6) = False
                End If
            End With
        Catch ex As Exception
            Throw New Exception("Sub SetUnderlineTextMatrix " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Column layout written here: 1 Symbol, 2 Last, 3 Chg or PChg, 4 BidVol, 5 Bid, 6 Ask, 7
    ''' AskVol, 8 AccVol, 9 AccVal, 10 OInt or PO, 11 Prior or Settle, 12 Time. All colors are set
    ''' before any text.
    ''' </summary>
    Public Sub AddDataToGrid(ByVal wcTfex As wcPriceTfexMultiPages)
        Try
            With wcTfex
                Dim clrToSet As System.Drawing.Color

                ' Underline state for columns 5 and 6 is set first and does not depend on the
                ' values below.
                SetUnderlineTextMatrix(wcTfex)

                ' Bid and Ask are overwritten with CompareMP's result, so the object keeps the
                ' adjusted text. ChkVal sends "0" for empty or non-numeric text, which means a
                ' non-numeric result stored by one call reaches CompareMP as "0" on the next call.
                Bid = .CompareMP(ChkVal(Bid), Me.BidVol, Me.InstrumentClassId, Me.MarketCodeId)
                Ask = .CompareMP(ChkVal(Ask), Me.AskVol, Me.InstrumentClassId, Me.MarketCodeId)

                ' Column 3 holds Chg or PChg depending on ChgPChgStyle, but only when Chg is
                ' numeric; otherwise the PChg text is shown as it is, in NormalColor and without
                ' underline.
                If IsNumeric(Chg) Then
                    If .ChgPChgStyle = ChgPChg.Chg Then

                        ' The color comes from comparing 0 with the change value.
                        clrToSet = .GetCompareColor(0, Chg, [Decimal])
                        .oGridList.ForeColorMatrix(Row, 3) = clrToSet

                        ' The text is "N/A" when Prior is non-numeric or zero, such as Prior "0"
                        ' or the default "N/A", even though the color above was still set from
                        ' Chg.
                        If IsNumeric(Prior) Then
                            If CDbl(Prior) <> 0.0# Then
                                .oGridList.TextMatrix(Row, 3) = Format(CDbl(Chg), [Decimal])
                            Else
                                .oGridList.TextMatrix(Row, 3) = "N/A"
                            End If
                        Else
                            .oGridList.TextMatrix(Row, 3) = "N/A"
                        End If
                        ' Only Chg style underlines column 3; PChg style below clears it.
                        .oGridList.TextUnderlineMatrix(Row, 3) = True

                    ElseIf .ChgPChgStyle = ChgPChg.PChg Then

                        clrToSet = .GetCompareColor(0, PChg, [Decimal])
                        .oGridList.ForeColorMatrix(Row, 3) = clrToSet

                        If IsNumeric(Prior) Then
                            If CDbl(Prior) <> 0.0# Then
                                .oGridList.TextMatrix(Row, 3) = Format(CDbl(PChg), [Decimal])
                            Else
                                .oGridList.TextMatrix(Row, 3) = "N/A"
                            End If
                        Else
                            .oGridList.TextMatrix(Row, 3) = "N/A"
                        End If
                        .oGridList.TextUnderlineMatrix(Row, 3) = False
                    End If
                Else
                    .oGridList.ForeColorMatrix(Row, 3) = .NormalColor
                    .oGridList.TextMatrix(Row, 3) = PChg
                    .oGridList.TextUnderlineMatrix(Row, 3) = False
                End If

                ' Column 11 shows Prior in the fixed PrevColor, or Settle in a color chosen from
                ' its price, depending on SettlePriorStyle.
                If .SettlePriorStyle = SettlePrior.Prior Then
                    .oGridList.ForeColorMatrix(Row, 11) = .PrevColor
                    If IsNumeric(Prior) Then
                        .oGridList.TextMatrix(Row, 11) = Format(CDbl(Prior), [Decimal])
                    Else
                        .oGridList.TextMatrix(Row, 11) = "N/A"
                    End If

                ElseIf .SettlePriorStyle = SettlePrior.Settle Then

                    ' Order matters: zero is checked before Ceiling and Floor, so a zero Settle
                    ' gets NoChgColor even when a limit is also 0, which is their default. With
                    ' Ceiling 105.5 and Settle "105.50", CDbl gives 105.5 and CeilingColor is
                    ' used. Other values are compared with Prior.
                    If CDbl(ChkVal(Settle)) = 0 Then
                        clrToSet = .NoChgColor
                    ElseIf CDbl(Settle) = Ceiling Then
                        clrToSet = .CeilingColor
                    ElseIf CDbl(Settle) = Floor Then
                        clrToSet = .FloorColor
                    Else
                        clrToSet = .GetCompareColor(Prior, Settle, [Decimal])
                    End If
                    .oGridList.ForeColorMatrix(Row, 11) = clrToSet

                    If IsNumeric(Settle) Then
                        .oGridList.TextMatrix(Row, 11) = Format(CDbl(Settle), [Decimal])
                    Else
                        .oGridList.TextMatrix(Row, 11) = "N/A"
                    End If
                End If

                ' Column 10 shows open interest as a whole number (12345 becomes "12,345") in
                ' VolumeColor, or PO in PoColor. PO text that is not numeric is written unchanged.
                If .OIntPOStyle = OIntPO.OInt Then
                    .oGridList.ForeColorMatrix(Row, 10) = .VolumeColor
                    .oGridList.TextMatrix(Row, 10) = Format(CDbl(OInt), "#,##0")
                ElseIf .OIntPOStyle = OIntPO.PO Then
                    .oGridList.ForeColorMatrix(Row, 10) = .PoColor
                    If IsNumeric(Po) Then
                        .oGridList.TextMatrix(Row, 10) = Format(CDbl(Po), [Decimal])
                    Else
                        .oGridList.TextMatrix(Row, 10) = Po
                    End If
                End If

                ' Last follows the same precedence as Settle (zero, Ceiling, Floor, then
                ' comparison with Prior). The color it gets is applied to both Symbol (1) and Last
                ' (2).
                If Last = 0.0# Then
                    clrToSet = .NoChgColor
                ElseIf Last = Ceiling Then
                    clrToSet = .CeilingColor
                ElseIf Last = Floor Then
                    clrToSet = .FloorColor
                Else
                    clrToSet = .GetCompareColor(Prior, Last, [Decimal])
                End If

                .oGridList.ForeColorMatrix(Row, 1) = clrToSet
                .oGridList.ForeColorMatrix(Row, 2) = clrToSet
                ' Volume columns 4, 7 and 8 always use VolumeColor.
                .oGridList.ForeColorMatrix(Row, 4) = .VolumeColor
                .oGridList.ForeColorMatrix(Row, 7) = .VolumeColor
                .oGridList.ForeColorMatrix(Row, 8) = .VolumeColor

                ' Bid and Ask are colored by the same zero, Ceiling, Floor, Prior rule, using the
                ' values already replaced by CompareMP.
                If CDbl(ChkVal(Bid)) = 0.0# Then
                    clrToSet = .NoChgColor
                ElseIf CDbl(Bid) = Ceiling Then
                    clrToSet = .CeilingColor
                ElseIf CDbl(Bid) = Floor Then
                    clrToSet = .FloorColor
                Else
                    clrToSet = .GetCompareColor(Prior, Bid, [Decimal])
                End If
                .oGridList.ForeColorMatrix(Row, 5) = clrToSet

                If CDbl(ChkVal(Ask)) = 0.0# Then
                    clrToSet = .NoChgColor
                ElseIf CDbl(Ask) = Ceiling Then
                    clrToSet = .CeilingColor
                ElseIf CDbl(Ask) = Floor Then
                    clrToSet = .FloorColor
                Else
                    clrToSet = .GetCompareColor(Prior, Ask, [Decimal])
                End If
                .oGridList.ForeColorMatrix(Row, 6) = clrToSet

                ' AccVal (9) and Time (12) have fixed colors.
                .oGridList.ForeColorMatrix(Row, 9) = .ValueColor
                .oGridList.ForeColorMatrix(Row, 12) = .DateTimeColor

                .oGridList.TextMatrix(Row, 1) = Symbol 'Set Columm Symbol
                ' Column 2 is always underlined, whatever the style settings.
                .oGridList.TextUnderlineMatrix(Row, 2) = True 'Set Columm Last
                .oGridList.TextMatrix(Row, 2) = Format(Last, [Decimal]) 'Set Columm Last
                .oGridList.TextMatrix(Row, 4) = Format(BidVol, "#,##0") 'Set Columm BidVol
                .oGridList.TextMatrix(Row, 7) = Format(AskVol, "#,##0") 'Set Columm AskVol
                .oGridList.TextMatrix(Row, 8) = Format(AccVol, "#,##0") 'Set Columm AccVol

                ' Numeric Bid and Ask are reformatted with the Decimal pattern; any other text is
                ' shown as it is.
                If IsNumeric(Bid) Then
                    .oGridList.TextMatrix(Row, 5) = Format(CDbl(Bid), [Decimal]) 'Set Columm Bid
                Else
                    .oGridList.TextMatrix(Row, 5) = Bid
                End If

                If IsNumeric(Ask) Then
                    .oGridList.TextMatrix(Row, 6) = Format(CDbl(Ask), [Decimal]) 'Set Columm Ask
                Else
                    .oGridList.TextMatrix(Row, 6) = Ask
                End If

                ' AccVal ignores the Decimal pattern and always shows two decimals.
                .oGridList.TextMatrix(Row, 9) = Format(AccVal, "#,##0.00") 'Set Columm AccVal
                .oGridList.TextMatrix(Row, 12) = Time 'Set Columm Time

            End With
        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed, so a failure inside
            ' SetUnderlineTextMatrix surfaces as "Sub AddDataToGrid Sub SetUnderlineTextMatrix
            ' ...".
            Throw New Exception("Sub AddDataToGrid " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the same cells with the same rules as AddDataToGrid, but sends colors and text
    ''' through the container's RefreshFontColor and RefreshTextMatrix. Underlines are still set
    ''' directly on oGridList. The two methods mirror each other step by step, so a layout or color
    ''' change in one normally needs the same change in the other.
    ''' </summary>
    Public Sub RefreshTextData(ByVal wcTfex As wcPriceTfexMultiPages)
        Try
            With wcTfex
                Dim clrToSet As System.Drawing.Color

                SetUnderlineTextMatrix(wcTfex)

                ' This is the same CompareMP replacement as in AddDataToGrid, so calling both
                ' methods on one object runs Bid and Ask through CompareMP twice.
                Bid = .CompareMP(ChkVal(Bid), Me.BidVol, Me.InstrumentClassId, Me.MarketCodeId)
                Ask = .CompareMP(ChkVal(Ask), Me.AskVol, Me.InstrumentClassId, Me.MarketCodeId)

                ' Column 3 uses the same Chg-numeric gate, Prior zero check and underline rules as
                ' in AddDataToGrid.
                If IsNumeric(Chg) Then
                    If .ChgPChgStyle = ChgPChg.Chg Then
                        clrToSet = .GetCompareColor(0, Chg, [Decimal])
                        .RefreshFontColor(Row, 3, clrToSet)
                        If IsNumeric(Prior) Then
                            If CDbl(Prior) <> 0.0# Then
                                .RefreshTextMatrix(Row, 3, Format(CDbl(Chg), [Decimal]))
                            Else
                                .RefreshTextMatrix(Row, 3, "N/A")
                            End If
                        Else
                            .RefreshTextMatrix(Row, 3, "N/A")
                        End If
                        .oGridList.TextUnderlineMatrix(Row, 3) = True
                    ElseIf .ChgPChgStyle = ChgPChg.PChg Then
                        clrToSet = .GetCompareColor(0, PChg, [Decimal])
                        .RefreshFontColor(Row, 3, clrToSet)
                        If IsNumeric(Prior) Then
                            If CDbl(Prior) <> 0.0# Then
                                .RefreshTextMatrix(Row, 3, Format(CDbl(PChg), [Decimal]))
                            Else
                                .RefreshTextMatrix(Row, 3, "N/A")
                            End If
                        Else
                            .RefreshTextMatrix(Row, 3, "N/A")
                        End If
                        .oGridList.TextUnderlineMatrix(Row, 3) = False
                    End If
                Else
                    .RefreshFontColor(Row, 3, .NormalColor)
                    .RefreshTextMatrix(Row, 3, PChg)
                    .oGridList.TextUnderlineMatrix(Row, 3) = False
                End If

                If .SettlePriorStyle = SettlePrior.Prior Then
                    .RefreshFontColor(Row, 11, .PrevColor)
                    If IsNumeric(Prior) Then
                        .RefreshTextMatrix(Row, 11, Format(CDbl(Prior), [Decimal]))
                    Else
                        .RefreshTextMatrix(Row, 11, "N/A")
                    End If
                ElseIf .SettlePriorStyle = SettlePrior.Settle Then
                    ' Uses the same zero-first precedence as AddDataToGrid, so the default "N/A"
                    ' Settle gets NoChgColor.
                    If CDbl(ChkVal(Settle)) = 0 Then
                        clrToSet = .NoChgColor
                    ElseIf CDbl(Settle) = Ceiling Then
                        clrToSet = .CeilingColor
                    ElseIf CDbl(Settle) = Floor Then
                        clrToSet = .FloorColor
                    Else
                        clrToSet = .GetCompareColor(Prior, Settle, [Decimal])
                    End If
                    .RefreshFontColor(Row, 11, clrToSet)
                    If IsNumeric(Settle) Then
                        .RefreshTextMatrix(Row, 11, Format(CDbl(Settle), [Decimal]))
                    Else
                        .RefreshTextMatrix(Row, 11, "N/A")
                    End If
                End If

                If .OIntPOStyle = OIntPO.OInt Then
                    .RefreshFontColor(Row, 10, .VolumeColor)
                    .RefreshTextMatrix(Row, 10, Format(CDbl(OInt), "#,##0"))
                ElseIf .OIntPOStyle = OIntPO.PO Then
                    .RefreshFontColor(Row, 10, .PoColor)
                    If IsNumeric(Po) Then
                        .RefreshTextMatrix(Row, 10, Format(CDbl(Po), [Decimal]))
                    Else
                        .RefreshTextMatrix(Row, 10, Po)
                    End If
                End If

                ' Precedence: zero, then Ceiling, then Floor, then comparison with Prior.
                If Last = 0 Then
                    clrToSet = .NoChgColor
                ElseIf Last = Ceiling Then
                    clrToSet = .CeilingColor
                ElseIf Last = Floor Then
                    clrToSet = .FloorColor
                Else
                    clrToSet = .GetCompareColor(Prior, Last, [Decimal])
                End If

                .RefreshFontColor(Row, 1, clrToSet)
                .RefreshFontColor(Row, 2, clrToSet)
                .RefreshFontColor(Row, 4, .VolumeColor)
                .RefreshFontColor(Row, 7, .VolumeColor)
                .RefreshFontColor(Row, 8, .VolumeColor)

                If CDbl(ChkVal(Bid)) = 0 Then
                    clrToSet = .NoChgColor
                ElseIf CDbl(Bid) = Ceiling Then
                    clrToSet = .CeilingColor
                ElseIf CDbl(Bid) = Floor Then
                    clrToSet = .FloorColor
                Else
                    clrToSet = .GetCompareColor(Prior, Bid, [Decimal])
                End If
                .RefreshFontColor(Row, 5, clrToSet)

                If CDbl(ChkVal(Ask)) = 0 Then
                    clrToSet = .NoChgColor
                ElseIf CDbl(Ask) = Ceiling Then
                    clrToSet = .CeilingColor
                ElseIf CDbl(Ask) = Floor Then
                    clrToSet = .FloorColor
                Else
                    clrToSet = .GetCompareColor(Prior, Ask, [Decimal])
                End If
                .RefreshFontColor(Row, 6, clrToSet)

                .RefreshFontColor(Row, 9, .ValueColor)
                .RefreshFontColor(Row, 12, .DateTimeColor)

                .RefreshTextMatrix(Row, 1, Symbol)
                ' The column 2 underline goes straight to the grid, not through a refresh call.
                .oGridList.TextUnderlineMatrix(Row, 2) = True
                .RefreshTextMatrix(Row, 2, Format(Last, [Decimal]))
                .RefreshTextMatrix(Row, 4, Format(BidVol, "#,##0"))
                .RefreshTextMatrix(Row, 7, Format(AskVol, "#,##0"))
                .RefreshTextMatrix(Row, 8, Format(AccVol, "#,##0"))

                If IsNumeric(Bid) Then
                    .RefreshTextMatrix(Row, 5, Format(CDbl(Bid), [Decimal]))
                Else
                    .RefreshTextMatrix(Row, 5, Bid)
                End If

                If IsNumeric(Ask) Then
                    .RefreshTextMatrix(Row, 6, Format(CDbl(Ask), [Decimal]))
                Else
                    .RefreshTextMatrix(Row, 6, Ask)
                End If

                .RefreshTextMatrix(Row, 9, Format(AccVal, "#,##0.00"))
                .RefreshTextMatrix(Row, 12, Time)
            End With
        Catch ex As Exception
            ' Rethrown with this method's name prefixed, as in AddDataToGrid.
            Throw New Exception("Sub RefreshTextData " & ex.Message)
        End Try
    End Sub

End Class
