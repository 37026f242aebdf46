' Sets the ranking control's defaults and colours the text of its ranking grid by price movement.
' The constructor assigns display colours, font, flags, per-market last-value strings and empty
' symbol collections, then calls InitializeComponent. After that it creates the web service
' clients, the grid wrapper oGridList and the data store oList. InsertFontColor walks oGridList
' from row 2 and reads each row's symbol. It finds that symbol's record in oList by RankingGroup
' and m_RankingType, then sets ForeColorMatrix per cell by comparing prices with previous close,
' floor and ceiling. It therefore needs oGridList filled and oList holding matching records before
' it runs.
Partial Public Class wcRanking
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Every plain field gets its default before InitializeComponent, so code run inside
    ''' InitializeComponent reads these values. The service, grid, list and message objects are
    ''' created only after InitializeComponent returns, so they are still Nothing while it runs.
    ''' </summary>
    Public Sub New()
        ' oDR and oETF start as Nothing, so reading a member of either before it is assigned
        ' raises NullReferenceException.
        oDR = Nothing
        oETF = Nothing
        FlagGetWS = True
        FlagSorting = True
        ' New Long(10) {} makes 11 elements, indexes 0 to 10, all zero; arrTextColumn on the next
        ' line likewise holds 11 entries, all Nothing.
        arrMinWidthColumn = New Long(10) {}
        arrTextColumn = New String(10) {}
        ' Each market keeps its own last value as a separate formatted string, all starting at
        ' "0.00", so updating one market leaves the others unchanged.
        gLastValue = "0.00"
        gLastValue_Foreign = "0.00"
        gLastValue_MAI = "0.00"
        gLastValue_Option = "0.00"
        gLastValue_SingleStk = "0.00"
        gLastValue_Derivative = "0.00"
        gLastValue_DR = "0.00"
        gLastValue_ETF = "0.00"
        ' A fixed array of exactly three suffixes: "-F", "-Q" and "-Q1".
        strForeign = New String() {"-F", "-Q", "-Q1"}
        ' Starts empty; as with any Dictionary, adding a symbol that is already a key throws
        ' ArgumentException, while assigning through the indexer replaces the value.
        dictIPO = New Dictionary(Of String, Single)
        oListATOATC = New clsListATOATC
        ListOfTFEXInterest = New List(Of String)
        ' With this format 1234.5 shows as "1,234.5000": thousands separators and always four
        ' decimals.
        strTFEXInterestFormat = "#,##0.0000"
        ' WidthPO below is computed once from this value, so changing bytColPO later leaves
        ' WidthPO at its old share.
        bytColPO = 8
        ListOfHistoricalDay = New List(Of String)
        ' Index 0 into a list that is still empty; reading
        ' ListOfHistoricalDay(IndexListOfHistoricalDay) before items are added throws
        ' ArgumentOutOfRangeException.
        IndexListOfHistoricalDay = 0
        FlagGetWsHistoricalDay = True
        Width1 = 11
        Width2 = 8
        ' VB "/" is floating-point division, so with 8 columns this gives 100 / 8 = 12.5 before
        ' the result is stored in WidthPO's declared type.
        WidthPO = 100 / bytColPO
        ' In InsertFontColor, m_ColorNoChg marks zero prices, non-positive previous close and
        ' non-numeric change in the Mainboard and Impact groups. m_CeilingColor and m_FloorColor
        ' mark prices equal to the limits, and m_NormalColor marks non-numeric change in the Tfex
        ' and PO groups. m_ColorUp and m_ColorDown are not read there directly.
        m_ColorUp = Color.Lime
        m_ColorDown = Color.Red
        m_ColorNoChg = Color.Yellow
        m_NormalColor = Color.Violet
        m_FloorColor = Color.Fuchsia
        m_CeilingColor = Color.Cyan
        m_KeyAuth = "<AUTH_KEY>"
        m_HeaderBgColor = Color.Blue
        m_SortColumnColor = Color.Crimson
        m_FontHeaderColor = Color.White
        m_FontSize = 9
        m_FontName = "Arial"
        m_URL = ""
        m_BgColor = Color.Black
        m_GridColor = Color.DimGray
        m_VolumeColor = Color.White
        m_ValueColor = Color.White
        m_PrevColor = Color.Cyan
        m_DateTimeColor = Color.White
        m_Flash = True
        ' ProjectOpenGainer is in none of InsertFontColor's type lists, so with RankingGroup
        ' Mainboard or Swing it leaves intGroup at 0 and rows are looked up with GetMAI.
        m_RankingType = enumRankingType.ProjectOpenGainer
        ' Both symbol maps start empty and map a String key to a String value.
        SymbolTfexFuture = New Dictionary(Of String, String)
        SymbolTfexSingleStk = New Dictionary(Of String, String)
        m_DisplayVolume = True
        m_PermissionMode = enumPermissionMode.InVisible
        ' All eight average-value filters for the DR and ETF rankings start off.
        m_FilterAvgValue5_DRGainer = False
        m_FilterAvgValue5_DRLoser = False
        m_FilterAvgValue5_DRValue = False
        m_FilterAvgValue5_DRVolume = False
        m_FilterAvgValue5_ETFGainer = False
        m_FilterAvgValue5_ETFLoser = False
        m_FilterAvgValue5_ETFValue = False
        m_FilterAvgValue5_ETFVolume = False
        bToolTip = True
        bExcludeW = False
        arrListOfSymbolW = New List(Of String)
        arrDerivativeWarrantSymbols = New List(Of String)
        arrListOfSymbolDR = New List(Of String)
        bExcludeETF = False
        bExclude2L_ETF = False
        bExclude1R_ETF = False
        bExclude2R_ETF = False
        arrListOfSymbolETF = New List(Of String)
        arrListOfSymbol2L_ETF = New List(Of String)
        arrListOfSymbol1R_ETF = New List(Of String)
        arrListOfSymbol2R_ETF = New List(Of String)
        oEncryptDecrypt = New TorneRel.Libraries.EncryptCharacter.EncryptCharacter()

        InitializeComponent()

        ' Two separate Service instances are kept, wsGetHistoricalDay and ws, so historical-day
        ' requests and other requests do not go through the same client object.
        wsGetHistoricalDay = New TorneRel.Libraries.WebService.wsRef.Service()
        ' oGridList is the grid that InsertFontColor reads text from and writes ForeColorMatrix
        ' into.
        oGridList = New clsGridList.clsGridList()
        ' oList is the store InsertFontColor queries by symbol (GetMainboard, GetImpact, GetTfex,
        ' GetPO_BySymbol and others) for floor, ceiling and price data.
        oList = New clsList()
        ws = New TorneRel.Libraries.WebService.wsRef.Service()
        oMsg = New TorneRel.Libraries.BroadcastMsg.Message()
    End Sub

    ''' <summary>
    ''' Recolours the data rows of oGridList in place. Rows start at index 2, and a row whose column
    ''' 1 symbol is empty is skipped and keeps its colours. Column layout and the source of floor
    ''' and ceiling differ by RankingGroup, and a RankingGroup matching no Case leaves the grid
    ''' untouched.
    ''' </summary>
    Private Sub InsertFontColor()
        ' i is a Byte, so the row loops assume oGridList.Rows stays within Byte range.
        Dim i As Byte
        ' These locals are shared by every row and group; each branch reassigns every one it reads
        ' before reading it, so no value from one row is used for the next.
        Dim strSymbol As String = ""
        Dim strLast As String = ""
        Dim strChg As String = ""
        Dim strPrev As String = ""
        Dim strOpen As String = ""
        Dim strHigh As String = ""
        Dim strLow As String = ""
        Dim strFloor As String = ""
        Dim strCeiling As String = ""

        Try
            ' Mainboard and Swing share one column layout, Impact and Tfex each have their own,
            ' and PO colours only change, high and low.
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupSwing
                    ' intGroup picks the oList lookup: 1 Mainboard, 2 Foreign, 3 MAI, 4
                    ' Derivative, 5 DR, 6 ETF; a type in none of the lists keeps 0.
                    Dim intGroup As Byte = 0
                    Select Case m_RankingType
                        ' All three Swing types map to 1, so Swing rankings look up Mainboard
                        ' records even for SwingForeign and SwingMAI.
                        Case enumRankingType.MainboardVolume, enumRankingType.MainboardValue, _
                        enumRankingType.MainboardGainer, enumRankingType.MainboardLoser, enumRankingType.SwingMainboard, enumRankingType.SwingForeign, enumRankingType.SwingMAI
                            intGroup = 1
                        Case enumRankingType.ForeignVolume, enumRankingType.ForeignValue, _
                        enumRankingType.ForeignGainer, enumRankingType.ForeignLoser
                            intGroup = 2
                        Case enumRankingType.MAIVolume, enumRankingType.MAIValue, _
                        enumRankingType.MAIGainer, enumRankingType.MAILoser
                            intGroup = 3
                        Case enumRankingType.DerivativeVolume, enumRankingType.DerivativeValue, _
                        enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser
                            intGroup = 4
                        Case enumRankingType.DRVolume, enumRankingType.DRValue, _
                        enumRankingType.DRGainer, enumRankingType.DRLoser
                            intGroup = 5
                        Case enumRankingType.ETFVolume, enumRankingType.ETFValue, _
                        enumRankingType.ETFGainer, enumRankingType.ETFLoser
                            intGroup = 6
                    End Select

                    ' Layout here: symbol 1, last 2, change 3 (column 4 takes the same colour),
                    ' open 6, high 7, low 8, previous close 9; column 5 is never recoloured.
                    For i = 2 To oGridList.Rows
                        With oGridList
                            strSymbol = oGridList.TextMatrix(i, 1)
                            If strSymbol <> "" Then
                                strLast = ChkVal(oGridList.TextMatrix(i, 2))
                                ' Change is kept as raw text without ChkVal so that the IsNumeric
                                ' test below can tell a number from other text.
                                strChg = oGridList.TextMatrix(i, 3)
                                strOpen = ChkVal(oGridList.TextMatrix(i, 6))
                                strHigh = ChkVal(oGridList.TextMatrix(i, 7))
                                strLow = ChkVal(oGridList.TextMatrix(i, 8))
                                strPrev = ChkVal(oGridList.TextMatrix(i, 9))
                                Dim oMainboard As clsMainboard

                                ' intGroup 3 and the unmatched value 0 both reach the final Else
                                ' and use GetMAI.
                                If intGroup = 1 Then
                                    oMainboard = oList.GetMainboard(strSymbol)
                                ElseIf intGroup = 2 Then
                                    oMainboard = oList.GetForeign(strSymbol)
                                ElseIf intGroup = 4 Then
                                    oMainboard = oList.GetDerivative(strSymbol)
                                ElseIf intGroup = 5 Then
                                    oMainboard = oList.GetDR(strSymbol)
                                ElseIf intGroup = 6 Then
                                    oMainboard = oList.GetETF(strSymbol)
                                Else
                                    oMainboard = oList.GetMAI(strSymbol)
                                End If

                                ' With no record, floor and ceiling become "0". A zero price is
                                ' caught by the first test below, so a non-zero price never
                                ' matches them and falls through to GetCompareColor.
                                If Not oMainboard Is Nothing Then
                                    ' Limits are formatted to two decimals before comparison, so a
                                    ' floor of 12.3456 is compared as 12.35 against the grid's
                                    ' price text.
                                    strFloor = ChkVal(oMainboard.Floor.ToString("#,##0.00"))
                                    strCeiling = ChkVal(oMainboard.Ceiling.ToString("#,##0.00"))
                                Else
                                    strFloor = "0"
                                    strCeiling = "0"
                                End If

                                ' strPrev is a String compared with a number, so it is converted
                                ' to Double at run time. Non-numeric text throws
                                ' InvalidCastException, which ends the whole method in the Catch.
                                If strPrev > 0 Then
                                    ' Order matters: zero first, then ceiling, then floor, then up
                                    ' or down against previous close. With prev 10.00 and ceiling
                                    ' 13.00, a last of 13.00 gets the ceiling colour, not the up
                                    ' colour, while a last of 11.00 goes to
                                    ' GetCompareColor("10.00", "11.00").
                                    If strLast = 0 Then
                                        .ForeColorMatrix(i, 1) = m_ColorNoChg
                                        .ForeColorMatrix(i, 2) = m_ColorNoChg
                                    ElseIf CDbl(strLast) = CDbl(strCeiling) Then
                                        .ForeColorMatrix(i, 1) = m_CeilingColor
                                        .ForeColorMatrix(i, 2) = m_CeilingColor
                                    ElseIf CDbl(strLast) = CDbl(strFloor) Then
                                        .ForeColorMatrix(i, 1) = m_FloorColor
                                        .ForeColorMatrix(i, 2) = m_FloorColor
                                    Else
                                        .ForeColorMatrix(i, 1) = GetCompareColor(strPrev, strLast)
                                        .ForeColorMatrix(i, 2) = GetCompareColor(strPrev, strLast)
                                    End If

                                    ' Change is compared against 0 rather than against previous
                                    ' close; both change columns 3 and 4 get the same colour.
                                    If IsNumeric(strChg) Then
                                        .ForeColorMatrix(i, 3) = GetCompareColor(0, strChg)
                                        .ForeColorMatrix(i, 4) = GetCompareColor(0, strChg)
                                    Else
                                        .ForeColorMatrix(i, 3) = m_ColorNoChg
                                        .ForeColorMatrix(i, 4) = m_ColorNoChg
                                    End If

                                    ' Open, high and low follow the same zero, ceiling, floor,
                                    ' compare order as last, each against previous close in its
                                    ' own column.
                                    If strOpen = 0 Then
                                        .ForeColorMatrix(i, 6) = m_ColorNoChg
                                    ElseIf CDbl(strOpen) = CDbl(strCeiling) Then
                                        .ForeColorMatrix(i, 6) = m_CeilingColor
                                    ElseIf CDbl(strOpen) = CDbl(strFloor) Then
                                        .ForeColorMatrix(i, 6) = m_FloorColor
                                    Else
                                        .ForeColorMatrix(i, 6) = GetCompareColor(strPrev, strOpen)
                                    End If

                                    If strHigh = 0 Then
                                        .ForeColorMatrix(i, 7) = m_ColorNoChg
                                    ElseIf CDbl(strHigh) = CDbl(strCeiling) Then
                                        .ForeColorMatrix(i, 7) = m_CeilingColor
                                    ElseIf CDbl(strHigh) = CDbl(strFloor) Then
                                        .ForeColorMatrix(i, 7) = m_FloorColor
                                    Else
                                        .ForeColorMatrix(i, 7) = GetCompareColor(strPrev, strHigh)
                                    End If

                                    If strLow = 0 Then
                                        .ForeColorMatrix(i, 8) = m_ColorNoChg
                                    ElseIf CDbl(strLow) = CDbl(strCeiling) Then
                                        .ForeColorMatrix(i, 8) = m_CeilingColor
                                    ElseIf CDbl(strLow) = CDbl(strFloor) Then
                                        .ForeColorMatrix(i, 8) = m_FloorColor
                                    Else
                                        .ForeColorMatrix(i, 8) = GetCompareColor(strPrev, strLow)
                                    End If
                                Else
                                    ' Without a positive previous close nothing can be compared,
                                    ' so every coloured column, including both change columns,
                                    ' gets the no-change colour whatever the change text says.
                                    .ForeColorMatrix(i, 1) = m_ColorNoChg
                                    .ForeColorMatrix(i, 2) = m_ColorNoChg
                                    .ForeColorMatrix(i, 3) = m_ColorNoChg
                                    .ForeColorMatrix(i, 4) = m_ColorNoChg
                                    .ForeColorMatrix(i, 6) = m_ColorNoChg
                                    .ForeColorMatrix(i, 7) = m_ColorNoChg
                                    .ForeColorMatrix(i, 8) = m_ColorNoChg
                                End If
                            End If
                        End With
                    Next
                ' Impact layout: symbol 1, last 3, change 4, previous close 5, open 6, high 7, low
                ' 8; column 2 is never recoloured and the symbol shares the last price's colour.
                Case enumRankingGroup.GroupImpact
                    For i = 2 To oGridList.Rows
                        With oGridList
                            strSymbol = oGridList.TextMatrix(i, 1)
                            If strSymbol <> "" Then
                                strLast = ChkVal(oGridList.TextMatrix(i, 3))
                                strChg = oGridList.TextMatrix(i, 4)
                                strPrev = ChkVal(oGridList.TextMatrix(i, 5))
                                strOpen = ChkVal(oGridList.TextMatrix(i, 6))
                                strHigh = ChkVal(oGridList.TextMatrix(i, 7))
                                strLow = ChkVal(oGridList.TextMatrix(i, 8))

                                Dim oImpact As clsImpact

                                ' Every Impact ranking type uses the same lookup, so no intGroup
                                ' selection is needed here.
                                oImpact = oList.GetImpact(strSymbol)

                                If Not oImpact Is Nothing Then
                                    strFloor = ChkVal(oImpact.Floor.ToString("#,##0.00"))
                                    strCeiling = ChkVal(oImpact.Ceiling.ToString("#,##0.00"))
                                Else
                                    strFloor = "0"
                                    strCeiling = "0"
                                End If

                                If strPrev > 0 Then
                                    If strLast = 0 Then
                                        .ForeColorMatrix(i, 1) = m_ColorNoChg
                                        .ForeColorMatrix(i, 3) = m_ColorNoChg
                                    ElseIf CDbl(strLast) = CDbl(strCeiling) Then
                                        .ForeColorMatrix(i, 1) = m_CeilingColor
                                        .ForeColorMatrix(i, 3) = m_CeilingColor
                                    ElseIf CDbl(strLast) = CDbl(strFloor) Then
                                        .ForeColorMatrix(i, 1) = m_FloorColor
                                        .ForeColorMatrix(i, 3) = m_FloorColor
                                    Else
                                        .ForeColorMatrix(i, 1) = GetCompareColor(strPrev, strLast)
                                        .ForeColorMatrix(i, 3) = GetCompareColor(strPrev, strLast)
                                    End If

                                    ' Only column 4 carries the change colour in this layout.
                                    If IsNumeric(strChg) Then
                                        .ForeColorMatrix(i, 4) = GetCompareColor(0, strChg)
                                    Else
                                        .ForeColorMatrix(i, 4) = m_ColorNoChg
                                    End If

                                    If strOpen = 0 Then
                                        .ForeColorMatrix(i, 6) = m_ColorNoChg
                                    ElseIf CDbl(strOpen) = CDbl(strCeiling) Then
                                        .ForeColorMatrix(i, 6) = m_CeilingColor
                                    ElseIf CDbl(strOpen) = CDbl(strFloor) Then
                                        .ForeColorMatrix(i, 6) = m_FloorColor
                                    Else
                                        .ForeColorMatrix(i, 6) = GetCompareColor(strPrev, strOpen)
                                    End If

                                    If strHigh = 0 Then
                                        .ForeColorMatrix(i, 7) = m_ColorNoChg
                                    ElseIf CDbl(strHigh) = CDbl(strCeiling) Then
                                        .ForeColorMatrix(i, 7) = m_CeilingColor
                                    ElseIf CDbl(strHigh) = CDbl(strFloor) Then
                                        .ForeColorMatrix(i, 7) = m_FloorColor
                                    Else
                                        .ForeColorMatrix(i, 7) = GetCompareColor(strPrev, strHigh)
                                    End If

                                    If strLow = 0 Then
                                        .ForeColorMatrix(i, 8) = m_ColorNoChg
                                    ElseIf CDbl(strLow) = CDbl(strCeiling) Then
                                        .ForeColorMatrix(i, 8) = m_CeilingColor
                                    ElseIf CDbl(strLow) = CDbl(strFloor) Then
                                        .ForeColorMatrix(i, 8) = m_FloorColor
                                    Else
                                        .ForeColorMatrix(i, 8) = GetCompareColor(strPrev, strLow)
                                    End If
                                Else
                                    .ForeColorMatrix(i, 1) = m_ColorNoChg
                                    .ForeColorMatrix(i, 3) = m_ColorNoChg
                                    .ForeColorMatrix(i, 4) = m_ColorNoChg
                                    .ForeColorMatrix(i, 6) = m_ColorNoChg
                                    .ForeColorMatrix(i, 7) = m_ColorNoChg
                                    .ForeColorMatrix(i, 8) = m_ColorNoChg
                                End If
                            End If
                        End With
                    Next
                ' Tfex rows take all prices from the oList record; only the symbol comes from the
                ' grid. Layout here: last 2, change 3 and 4, open 5, high 6, low 7.
                Case enumRankingGroup.GroupTfex '.tfex
                    ' Declared without a value, so it starts at 0. A type in none of the lists
                    ' keeps 0, no lookup below matches, and oTfex stays Nothing. This Dim does not
                    ' clash with the one in the Mainboard Case because each Case block has its own
                    ' scope.
                    Dim intGroup As Byte
                    Select Case m_RankingType
                        Case enumRankingType.TfexGainer, enumRankingType.TfexLoser, enumRankingType.TfexVolume, enumRankingType.TfexValue, enumRankingType.TfexOpenInt
                            intGroup = 1
                        Case enumRankingType.TfexGainer_Option, enumRankingType.TfexLoser_Option, enumRankingType.TfexVolume_Option, enumRankingType.TfexValue_Option, enumRankingType.TfexOpenInt_Option
                            intGroup = 2
                        Case enumRankingType.TfexGainer_SingleStk, enumRankingType.TfexLoser_SingleStk, enumRankingType.TfexVolume_SingleStk, enumRankingType.TfexValue_SingleStk, enumRankingType.TfexOpenInt_SingleStk
                            intGroup = 3
                    End Select

                    For i = 2 To oGridList.Rows
                        strSymbol = oGridList.TextMatrix(i, 1)
                        If strSymbol <> "" Then
                            Dim oTfex As clsTfex = Nothing

                            Select Case intGroup
                                Case 1
                                    oTfex = oList.GetTfex(strSymbol)
                                Case 2
                                    oTfex = oList.GetTfexOption(strSymbol)
                                Case 3
                                    oTfex = oList.GetTfexSingleStk(strSymbol)
                            End Select

                            If Not oTfex Is Nothing Then
                                ' ToString without a format keeps the record's full precision,
                                ' unlike the two-decimal formatting used for floor and ceiling in
                                ' the other groups.
                                strLast = ChkVal(oTfex.Last.ToString)
                                strChg = ChkVal(oTfex.Chg.ToString)
                                strOpen = ChkVal(oTfex.Open.ToString)
                                strHigh = ChkVal(oTfex.High.ToString)
                                strLow = ChkVal(oTfex.Low.ToString)
                                strPrev = ChkVal(oTfex.Prev.ToString)
                                strFloor = ChkVal(oTfex.Floor.ToString)
                                strCeiling = ChkVal(oTfex.Ceiling.ToString)
                            Else
                                ' With no record every value becomes "0", so last, open, high and
                                ' low all get the no-change colour. "0" is numeric, so change
                                ' still goes to GetCompareColor(0, "0").
                                strLast = "0"
                                strChg = "0"
                                strOpen = "0"
                                strHigh = "0"
                                strLow = "0"
                                strPrev = "0"
                                strFloor = "0"
                                strCeiling = "0"
                            End If

                            With oGridList
                                ' Unlike the Mainboard and Impact groups there is no positive
                                ' previous-close guard, so a zero previous close still reaches
                                ' GetCompareColor.
                                If strLast = 0 Then
                                    .ForeColorMatrix(i, 1) = m_ColorNoChg
                                    .ForeColorMatrix(i, 2) = m_ColorNoChg
                                ElseIf CDbl(strLast) = CDbl(strCeiling) Then
                                    .ForeColorMatrix(i, 1) = m_CeilingColor
                                    .ForeColorMatrix(i, 2) = m_CeilingColor
                                ElseIf CDbl(strLast) = CDbl(strFloor) Then
                                    .ForeColorMatrix(i, 1) = m_FloorColor
                                    .ForeColorMatrix(i, 2) = m_FloorColor
                                Else
                                    .ForeColorMatrix(i, 1) = GetCompareColor(strPrev, strLast)
                                    .ForeColorMatrix(i, 2) = GetCompareColor(strPrev, strLast)
                                End If

                                ' A non-numeric change here gets m_NormalColor, not the no-change
                                ' colour used by the Mainboard and Impact groups.
                                If IsNumeric(strChg) Then
                                    .ForeColorMatrix(i, 3) = GetCompareColor(0, strChg)
                                    .ForeColorMatrix(i, 4) = GetCompareColor(0, strChg)
                                Else
                                    .ForeColorMatrix(i, 3) = m_NormalColor
                                    .ForeColorMatrix(i, 4) = m_NormalColor
                                End If

                                If strOpen = 0 Then
                                    .ForeColorMatrix(i, 5) = m_ColorNoChg
                                ElseIf CDbl(strOpen) = CDbl(strCeiling) Then
                                    .ForeColorMatrix(i, 5) = m_CeilingColor
                                ElseIf CDbl(strOpen) = CDbl(strFloor) Then
                                    .ForeColorMatrix(i, 5) = m_FloorColor
                                Else
                                    .ForeColorMatrix(i, 5) = GetCompareColor(strPrev, strOpen)
                                End If

                                If strHigh = 0 Then
                                    .ForeColorMatrix(i, 6) = m_ColorNoChg
                                ElseIf CDbl(strHigh) = CDbl(strCeiling) Then
                                    .ForeColorMatrix(i, 6) = m_CeilingColor
                                ElseIf CDbl(strHigh) = CDbl(strFloor) Then
                                    .ForeColorMatrix(i, 6) = m_FloorColor
                                Else
                                    .ForeColorMatrix(i, 6) = GetCompareColor(strPrev, strHigh)
                                End If

                                If strLow = 0 Then
                                    .ForeColorMatrix(i, 7) = m_ColorNoChg
                                ElseIf CDbl(strLow) = CDbl(strCeiling) Then
                                    .ForeColorMatrix(i, 7) = m_CeilingColor
                                ElseIf CDbl(strLow) = CDbl(strFloor) Then
                                    .ForeColorMatrix(i, 7) = m_FloorColor
                                Else
                                    .ForeColorMatrix(i, 7) = GetCompareColor(strPrev, strLow)
                                End If
                            End With
                        End If
                    Next
                ' PO layout: change in column 3 colours columns 1 to 4 together; high in column 5
                ' and low in column 6 are compared with the record's previous close.
                Case enumRankingGroup.GroupPO
                    For i = 2 To oGridList.Rows
                        strSymbol = oGridList.TextMatrix(i, 1)

                        If strSymbol <> "" Then
                            strChg = oGridList.TextMatrix(i, 3)
                            strHigh = ChkVal(oGridList.TextMatrix(i, 5))
                            strLow = ChkVal(oGridList.TextMatrix(i, 6))

                            If IsNumeric(strChg) Then
                                oGridList.ForeColorMatrix(i, 1) = GetCompareColor(0, strChg)
                                oGridList.ForeColorMatrix(i, 2) = GetCompareColor(0, strChg)
                                oGridList.ForeColorMatrix(i, 3) = GetCompareColor(0, strChg)
                                oGridList.ForeColorMatrix(i, 4) = GetCompareColor(0, strChg)
                            Else
                                oGridList.ForeColorMatrix(i, 1) = m_NormalColor
                                oGridList.ForeColorMatrix(i, 2) = m_NormalColor
                                oGridList.ForeColorMatrix(i, 3) = m_NormalColor
                                oGridList.ForeColorMatrix(i, 4) = m_NormalColor
                            End If

                            ' oPO is not a local, so this overwrites a shared variable on each
                            ' row; after the loop it holds the last processed row's record or
                            ' Nothing.
                            oPO = oList.GetPO_BySymbol(strSymbol)

                            If Not oPO Is Nothing Then
                                ' Previous close is formatted to two decimals before being
                                ' compared with the grid's high and low text.
                                strPrev = ChkVal(oPO.Prev.ToString("#,##0.00"))
                            Else
                                ' An empty string marks "no record"; columns 5 and 6 are then left
                                ' with whatever colour they already had.
                                strPrev = ""
                            End If

                            ' High and low are each recoloured only when both the previous close
                            ' and that value are non-empty.
                            If strPrev <> "" Then
                                If strHigh <> "" Then
                                    oGridList.ForeColorMatrix(i, 5) = GetCompareColor(strPrev, strHigh)
                                End If

                                If strLow <> "" Then
                                    oGridList.ForeColorMatrix(i, 6) = GetCompareColor(strPrev, strLow)
                                End If
                            End If
                        End If
                    Next
            End Select
        Catch ex As Exception
            ' Logs under the declaring type's name. Any exception stops the method there: rows
            ' already processed keep their new colours, and later rows keep their old ones.
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
End Class
