' Screens "LE" and "3S" broadcast trade messages through filters driven by the settings control,
' then writes the trades that pass into a grid drawn on a PictureBox. AddData parses each message
' and builds a clsSymbolTicker. It sets the arrow by comparing against the last tick kept per
' symbol and may merge the trade into the previous one. It then either scrolls the trade into row
' 2 or writes it at a moving cursor. The Set... methods rebuild the private symbol lists and must
' run before filtering relies on them. SetFontColor and SetBuySellColor recolour rows already
' shown, and every cursor write goes through the three Refresh... methods.
Imports TorneRel.Libraries.BroadcastMsg
Imports clsGridList.clsGridList
Imports System.Collections.Generic

''' <summary>
''' One instance holds both the filter state and the display cursor for one grid. The public lists
''' and strings must be filled, and the matching Set... method called, before AddData can filter on
''' them.
''' </summary>
Public Class clsTickers
    ''' <summary>
    ''' Settings control that supplies every filter flag, colour and display mode. Its TimerStart is
    ''' called after cells change; when it is Nothing, the Refresh... methods draw cells directly
    ''' instead.
    ''' </summary>
    Private oProperty As TorneRel.Windows.Forms.Tickers.wcTickers = Nothing
    ''' <summary>
    ''' Drawing surface whose window handle GetDC turns into a Graphics object.
    ''' </summary>
    Private Picturebox As PictureBox = Nothing
    ''' <summary>
    ''' Grid of cell text, fore colour and back colour. Data rows run from 2 to Rows. Each 9-column
    ''' block holds arrow, symbol, side, volume, value, last, change, percent change and time, in
    ''' that order.
    ''' </summary>
    Private oGridList As clsGridList.clsGridList = Nothing
    ''' <summary>
    ''' Shared by every AddData call, which reads its fields straight after DataInMsg fills it.
    ''' </summary>
    Private oMsg As New TorneRel.Libraries.BroadcastMsg.Message
    ''' <summary>
    ''' Latest accepted tick for each symbol, keyed by symbol text. AddData compares a new Last with
    ''' the stored one to choose the arrow, then replaces the entry.
    ''' </summary>
    Public dictListOfSymbol As New Dictionary(Of String, clsSymbolTicker)
    ''' <summary>
    ''' Recreated by each GetDC call, with the previous instance disposed, and handed to the grid as
    ''' well.
    ''' </summary>
    Public gDC As Graphics
    ''' <summary>
    ''' Cursor row for the non-scrolling layout. It starts at 2, the first data row, and goes back
    ''' to 2 whenever it moves to another column block.
    ''' </summary>
    Public RowExpand As Integer = 2
    ''' <summary>
    ''' Cursor column block index, starting at 0. The first column of the block is 1 + ColExpand *
    ''' 9.
    ''' </summary>
    Public ColExpand As Integer = 0
    ''' <summary>
    ''' Row of the previously written trade. AddData clears its highlight, and a merge rewrites its
    ''' volume and value there.
    ''' </summary>
    Public ORowExpand As Integer = 0
    ''' <summary>
    ''' Column offset of the previously written trade, already multiplied by 9, unlike ColExpand.
    ''' </summary>
    Public OColExpand As Integer = 0
    ''' <summary>
    ''' Floor colour in force when rows were last coloured. SetFontColor matches symbol cells
    ''' against it to find floor-priced rows before switching them to the current floor colour.
    ''' </summary>
    Public OFloorColor As Color = New Color
    ''' <summary>
    ''' Ceiling counterpart of OFloorColor, kept and updated the same way.
    ''' </summary>
    Public OCeilingColor As Color = New Color

    ''' <summary>
    ''' Symbols whose "3S" trades are formatted with the control's strTfexInterestFormat.
    ''' </summary>
    Public oListOfTFEXInterest As New List(Of String)

    ''' <summary>
    ''' Public lists assigned by the owner; each may stay Nothing. CheckFilterSymbolGroup treats
    ''' Nothing as a list that contains no symbol.
    ''' </summary>
    Public oListWarrants As List(Of String) = Nothing
    Public oListDerivativeWarrants As List(Of String) = Nothing
    Public oListMaiSymbol As List(Of String) = Nothing
    Public oListSet50Symbol As List(Of String) = Nothing
    Public oListSet100Symbol As List(Of String) = Nothing
    Public oListSetHDSymbol As List(Of String) = Nothing
    Public oListsSET As List(Of String) = Nothing
    Public oListSETCLMV As List(Of String) = Nothing
    Public oListSETTHSI As List(Of String) = Nothing
    Public oListSETWB As List(Of String) = Nothing
    Public oListSET50FF As List(Of String) = Nothing
    Public oListSET100FF As List(Of String) = Nothing
    Public oListDR As List(Of String) = Nothing
    Public oListDRx As List(Of String) = Nothing
    Public oListETF As List(Of String) = Nothing
    Public oListLIETF As List(Of String) = Nothing
    ''' <summary>
    ''' IsSymbolTfex reads these two lists to decide which buy/sell colour setting applies to a row.
    ''' </summary>
    Public oListTfexFutureSymbol As List(Of String) = Nothing
    Public oListTfexOptionSymbol As List(Of String) = Nothing

    ''' <summary>
    ''' Holds sector names rather than trading symbols; the industry filter matches a trade's
    ''' SectorName against it.
    ''' </summary>
    Private oListIndustrySymbol As New List(Of String)
    ''' <summary>
    ''' Rebuilt from strAllBoardSymbolList by SetAllBoardSymbolList and used by the Board filter
    ''' type.
    ''' </summary>
    Private oListSymbolAllBoard As New List(Of String)
    ''' <summary>
    ''' Rebuilt from the control's FilterSymbol by SetAddFilterSymbol and used by the Symbol filter
    ''' type and CheckFilterSymbol.
    ''' </summary>
    Private oListFilterSymbol As New List(Of String)
    ''' <summary>
    ''' Rebuilt from strPortfolioSymbol by SetPortfolioSymbolList and used by the Portfolio filter
    ''' type.
    ''' </summary>
    Private oListPortfolioSymbol As New List(Of String)

    ''' <summary>
    ''' Semicolon-separated symbols. A change takes effect only after SetAllBoardSymbolList rebuilds
    ''' the list from it.
    ''' </summary>
    Public strAllBoardSymbolList As String = ""
    ''' <summary>
    ''' Semicolon-separated symbols. A change takes effect only after SetPortfolioSymbolList
    ''' rebuilds the list from it.
    ''' </summary>
    Public strPortfolioSymbol As String = ""

    ''' <summary>
    ''' When all four flags are False, CheckFilterCondition accepts every trade. Once any flag is
    ''' True, a trade passes only if an enabled condition for its side holds.
    ''' </summary>
    Public bFilterSellVol As Boolean = False
    Public bFilterBuyVol As Boolean = False
    Public bFilterSellVal As Boolean = False
    Public bFilterBuyVal As Boolean = False

    ''' <summary>
    ''' Operators applied by CompareTwoNumber. Only "&gt;", "&lt;", "&gt;=" and "&lt;=" are
    ''' recognised; any other text makes the condition fail.
    ''' </summary>
    Public strFilterSellVolCondition As String = ">"
    Public strFilterBuyVolCondition As String = ">"
    Public strFilterSellValCondition As String = ">"
    Public strFilterBuyValCondition As String = ">"

    ''' <summary>
    ''' Thresholds kept as text. An empty or non-numeric value is skipped rather than raising an
    ''' error, so with its flag set that condition can never pass.
    ''' </summary>
    Public strFilterSellVolNumber As String = ""
    Public strFilterBuyVolNumber As String = ""
    Public strFilterSellValNumber As String = ""
    Public strFilterBuyValNumber As String = ""

    ''' <summary>
    ''' Suffixes tested by CheckIsSymbolForeign. "-Q1" is listed separately because a symbol ending
    ''' in "-Q1" does not end in "-Q".
    ''' </summary>
    Private arrForeign() As String = {"-F", "-Q", "-Q1"}

    ''' <summary>
    ''' Previous "LE" trade, kept only while tick merging is on. AddData merges a new trade into it
    ''' when time, symbol and side all match.
    ''' </summary>
    Private LastItem As clsSymbolTicker = Nothing

    ''' <summary>
    ''' Keeps references to the settings control, grid and PictureBox. It also takes the current
    ''' floor and ceiling colours as the baseline that SetFontColor later compares against. A
    ''' failure, such as a Nothing control, is reported through DetectErrorMsg and leaves the object
    ''' partly set up.
    ''' </summary>
    Public Sub New(ByRef wcTicker As wcTickers, ByRef GridList As clsGridList.clsGridList, ByRef Picturebox1 As PictureBox)
        Try
            oProperty = wcTicker
            Picturebox = Picturebox1
            oGridList = GridList
            OFloorColor = oProperty.FloorColor
            OCeilingColor = oProperty.CeilingColor
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the Symbol-filter list from the control's semicolon-separated FilterSymbol. The
    ''' list is cleared first, so an empty setting leaves it empty, and the Symbol filter type then
    ''' rejects every trade. Entries are kept exactly as split, so "AAA; BBB" stores " BBB" with its
    ''' leading space.
    ''' </summary>
    Public Sub SetAddFilterSymbol()
        Dim arrSymbol() As String
        Try
            oListFilterSymbol.Clear()
            If oProperty.FilterSymbol <> "" Then
                arrSymbol = Nothing
                ' Split keeps empty pieces, so a trailing semicolon adds an empty entry that no
                ' real symbol matches.
                arrSymbol = oProperty.FilterSymbol.Split(";")
                oListFilterSymbol.AddRange(arrSymbol)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the industry list from the text GetSectorName returns for the control's
    ''' IndustrySymbol, split on semicolons. An empty result leaves the list empty, so the industry
    ''' branch of the group filter never matches.
    ''' </summary>
    Public Sub SetArrayListValue()
        Dim arrSymbol() As String = Nothing
        Dim strSymbol As String = ""
        Try
            oListIndustrySymbol.Clear()
            strSymbol = GetSectorName(oProperty.IndustrySymbol)
            If strSymbol <> "" Then
                arrSymbol = Nothing
                arrSymbol = strSymbol.Split(";")
                oListIndustrySymbol.AddRange(arrSymbol)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Trims only the argument. A stored entry that still carries spaces can therefore never match
    ''' here.
    ''' </summary>
    Public Function CheckFilterSymbol(ByVal Symbol As String) As Boolean
        Try
            Return oListFilterSymbol.Contains(Trim(Symbol))
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds the Portfolio list from strPortfolioSymbol, passed through CheckNullValue before
    ''' splitting. Call it after changing that string, or Filter keeps using the old list.
    ''' </summary>
    Public Sub SetPortfolioSymbolList()
        Dim arrSymbol() As String
        Try
            oListPortfolioSymbol.Clear()
            If strPortfolioSymbol <> "" Then
                arrSymbol = Nothing
                arrSymbol = CheckNullValue(strPortfolioSymbol).Split(";")
                oListPortfolioSymbol.AddRange(arrSymbol)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the Board list from strAllBoardSymbolList in the same way. An empty string leaves
    ''' the list empty, and the Board filter type then rejects every trade.
    ''' </summary>
    Public Sub SetAllBoardSymbolList()
        Dim arrSymbol() As String
        Try
            oListSymbolAllBoard.Clear()
            If strAllBoardSymbolList <> "" Then
                arrSymbol = Nothing
                arrSymbol = CheckNullValue(strAllBoardSymbolList).Split(";")
                oListSymbolAllBoard.AddRange(arrSymbol)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Has the same effect as SetArrayListValue: it clears the industry list and refills it with
    ''' the semicolon-separated sector names GetSectorName returns.
    ''' </summary>
    Public Sub SetIndustrySector()
        Dim arrSymbol() As String = Nothing
        Dim strSymbol As String = ""
        Try
            oListIndustrySymbol.Clear()
            arrSymbol = Nothing
            strSymbol = ""
            strSymbol = GetSectorName(oProperty.IndustrySymbol)
            If strSymbol <> "" Then
                arrSymbol = strSymbol.Split(";")
                oListIndustrySymbol.AddRange(arrSymbol)
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the previous Graphics before creating a new one, so repeated calls do not pile up
    ''' device contexts. It then shares the new object with the grid so DrawCell paints on the
    ''' PictureBox. AddData calls this before each round of grid writes.
    ''' </summary>
    Private Sub GetDC()
        If gDC IsNot Nothing Then
            gDC.Dispose()
        End If
        gDC = Graphics.FromHwnd(Picturebox.Handle)
        oGridList.gDC = gDC
    End Sub

    ''' <summary>
    ''' Maps a raw side code to display text according to BuySellStyle. Symbol style gives "+" for
    ''' "B" and "-" for "S". Character style gives "B" for "B" or "L" and "S" for "S". Any other
    ''' code, including "L" in Symbol style, gives an empty string.
    ''' </summary>
    Private Function GetBuySell(ByVal Side As String) As String
        Dim S As String = ""
        Try
            If oProperty.BuySellStyle = BSStyle.Symbol Then
                If Side = "B" Then
                    S = "+"
                ElseIf Side = "S" Then
                    S = "-"
                End If
            ElseIf oProperty.BuySellStyle = BSStyle.Character Then
                If Side = "B" OrElse Side = "L" Then
                    S = "B"
                ElseIf Side = "S" Then
                    S = "S"
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
        Return S
    End Function

    ''' <summary>
    ''' True when the symbol is in either TFEX list. If the future list is Nothing, the Contains
    ''' call throws; the error is reported and False is returned without the option list being
    ''' checked.
    ''' </summary>
    Private Function IsSymbolTfex(strSymbol As String) As Boolean
        Dim bStatus As Boolean = False
        Try
            If oListTfexFutureSymbol.Contains(strSymbol) Then
                bStatus = True
            ElseIf oListTfexOptionSymbol.Contains(strSymbol) Then
                bStatus = True
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
        Return bStatus
    End Function

    ''' <summary>
    ''' Recolours the side, volume and value cells of every shown row with BuyColor or SellColor
    ''' after those settings change. A TFEX row qualifies only when DisplayBuySellStyle and TFEX
    ''' support are both on. A non-TFEX row qualifies when SET support is on. Rows that do not
    ''' qualify, or whose side is neither buy nor sell, keep their colours.
    ''' </summary>
    Public Sub SetBuySellColor()
        ' Nothing to recolour when neither market has buy/sell colouring enabled.
        If (oProperty.SupportBuySellColorTfex = YesNo.No) AndAlso (oProperty.SupportBuySellColorSet = YesNo.No) Then
            Exit Sub
        End If

        Dim strSide As String
        Dim strSymbol As String

        Try
            ' The Ticker type uses the single 9-column block; the other layout walks each of the
            ' ColumnExpand blocks.
            If oProperty.TickerType = TickerStyle.Ticker Then
                ' Data starts at row 2. The side is in column 3 and the symbol in column 2,
                ' trimmed before the TFEX lookup.
                For rw As Single = 2 To oGridList.Rows
                    strSide = oGridList.TextMatrix(rw, 3)
                    strSymbol = Trim(oGridList.TextMatrix(rw, 2))
                    ' The empty branches mean the row qualifies and falls through to colouring;
                    ' only the Else skips it.
                    If (oProperty.DisplayBuySellStyle = YesNo.Yes) AndAlso (oProperty.SupportBuySellColorTfex = YesNo.Yes) AndAlso IsSymbolTfex(strSymbol) Then
                    ElseIf (oProperty.SupportBuySellColorSet = YesNo.Yes) AndAlso (IsSymbolTfex(strSymbol) = False) Then
                    Else
                        Continue For
                    End If
                    If strSide <> "" Then
                        ' "L", "B" and "+" all count as buy, covering the codes both BuySellStyle
                        ' settings can display.
                        If strSide.Trim.ToUpper = "L" OrElse strSide.Trim.ToUpper = "B" OrElse strSide.Trim.ToUpper = "+" Then
                            oGridList.ForeColorMatrix(rw, 3) = oProperty.BuyColor
                            oGridList.ForeColorMatrix(rw, 4) = oProperty.BuyColor
                            oGridList.ForeColorMatrix(rw, 5) = oProperty.BuyColor
                            Continue For
                        End If
                    End If
                    If strSide <> "" Then
                        If strSide.Trim.ToUpper = "S" OrElse strSide.Trim.ToUpper = "-" Then
                            oGridList.ForeColorMatrix(rw, 3) = oProperty.SellColor
                            oGridList.ForeColorMatrix(rw, 4) = oProperty.SellColor
                            oGridList.ForeColorMatrix(rw, 5) = oProperty.SellColor
                        End If
                    End If
                Next
            Else
                ' c steps 0, 9, 18 and so on. With ColumnExpand = 3, the blocks start at columns
                ' 1, 10 and 19.
                For c As Single = 0 To oProperty.ColumnExpand * 9 - 1 Step 9
                    For rw As Single = 2 To oGridList.Rows
                        strSide = oGridList.TextMatrix(rw, 3 + c)
                        strSymbol = Trim(oGridList.TextMatrix(rw, 2 + c))
                        If (oProperty.DisplayBuySellStyle = YesNo.Yes) AndAlso (oProperty.SupportBuySellColorTfex = YesNo.Yes) AndAlso IsSymbolTfex(strSymbol) Then
                        ElseIf (oProperty.SupportBuySellColorSet = YesNo.Yes) AndAlso (IsSymbolTfex(strSymbol) = False) Then
                        Else
                            Continue For
                        End If
                        If strSide <> "" Then
                            If strSide.Trim.ToUpper = "L" OrElse strSide.Trim.ToUpper = "B" OrElse strSide.Trim.ToUpper = "+" Then
                                oGridList.ForeColorMatrix(rw, 3 + c) = oProperty.BuyColor
                                oGridList.ForeColorMatrix(rw, 4 + c) = oProperty.BuyColor
                                oGridList.ForeColorMatrix(rw, 5 + c) = oProperty.BuyColor
                                Continue For
                            End If
                        End If
                        If strSide <> "" Then
                            If strSide.Trim.ToUpper = "S" OrElse strSide.Trim.ToUpper = "-" Then
                                oGridList.ForeColorMatrix(rw, 3 + c) = oProperty.SellColor
                                oGridList.ForeColorMatrix(rw, 4 + c) = oProperty.SellColor
                                oGridList.ForeColorMatrix(rw, 5 + c) = oProperty.SellColor
                            End If
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Recolours every shown row that has a symbol after colour settings change. Floor and ceiling
    ''' status is kept by matching the symbol cell's colour against the previously used floor and
    ''' ceiling colours; other rows are coloured by the sign of the change in column 7. When
    ''' DisplayBuySellStyle is on and the row's market support flag is set, side, volume and value
    ''' take the buy or sell colour; otherwise they follow the symbol colour.
    ''' </summary>
    Public Sub SetFontColor()
        Dim objFontColor As Color = New Color
        Dim objPercentFontColor As Color = New Color
        Dim objVolumeFontColor As Color = New Color
        Dim strSide As String
        Dim strSymbol As String

        Try
            If oProperty.TickerType = TickerStyle.Ticker Then
                For Row As Single = 2 To oGridList.Rows
                    If oGridList.TextMatrix(Row, 1) <> "" Then
                        ' Arrow cells hold a text marker, and only that marker decides their
                        ' colour; a blank arrow keeps its colour.
                        If oGridList.TextMatrix(Row, 1) = "&arrowup;" Then
                            oGridList.ForeColorMatrix(Row, 1) = oProperty.UpColor
                        ElseIf oGridList.TextMatrix(Row, 1) = "&arrowdown;" Then
                            oGridList.ForeColorMatrix(Row, 1) = oProperty.DownColor
                        End If
                    End If

                    If oGridList.TextMatrix(Row, 2) <> "" Then
                        ' Floor is tested before ceiling, so if the old floor and ceiling colours
                        ' are equal, a matching row takes the floor colour.
                        If OFloorColor = oGridList.ForeColorMatrix(Row, 2) Then
                            objFontColor = oProperty.FloorColor
                        ElseIf OCeilingColor = oGridList.ForeColorMatrix(Row, 2) Then
                            objFontColor = oProperty.CeilingColor
                        Else
                            ' Example: a change of "-0.25" gives DownColor and "0" gives
                            ' NoChgColor. "N/A", which AddData writes when there is no reference
                            ' price, is not numeric and also gives NoChgColor.
                            If IsNumeric(oGridList.TextMatrix(Row, 7)) Then
                                objFontColor = GetCompareColor(0, oGridList.TextMatrix(Row, 7))
                            Else
                                objFontColor = oProperty.NoChgColor
                            End If
                        End If


                        If IsNumeric(oGridList.TextMatrix(Row, 7)) Then
                            objPercentFontColor = GetCompareColor(0, oGridList.TextMatrix(Row, 7))
                        Else
                            objPercentFontColor = oProperty.NoChgColor
                        End If


                        ' Column 8 is coloured by its own sign, independently of column 7.
                        If IsNumeric(oGridList.TextMatrix(Row, 8)) Then
                            objVolumeFontColor = GetCompareColor(0, oGridList.TextMatrix(Row, 8))
                        Else
                            objVolumeFontColor = oProperty.NoChgColor
                        End If

                        oGridList.ForeColorMatrix(Row, 2) = objFontColor

                        strSide = oGridList.TextMatrix(Row, 3)
                        strSymbol = oGridList.TextMatrix(Row, 2)
                        ' Each of the two blocks below may set a side colour. SkipThis moves on to
                        ' the sell test, SkipThis2 falls back to the symbol colour, and Skip jumps
                        ' past that fallback once a buy or sell colour has been set.
                        If oProperty.DisplayBuySellStyle = YesNo.Yes Then
                            If (oProperty.SupportBuySellColorTfex = YesNo.Yes) AndAlso IsSymbolTfex(strSymbol) Then
                            ElseIf (oProperty.SupportBuySellColorSet = YesNo.Yes) AndAlso (IsSymbolTfex(strSymbol) = False) Then
                            Else
                                GoTo SkipThis
                            End If
                            If strSide <> "" Then
                                If strSide.Trim.ToUpper = "L" OrElse strSide.Trim.ToUpper = "B" OrElse strSide.Trim.ToUpper = "+" Then
                                    oGridList.ForeColorMatrix(Row, 3) = oProperty.BuyColor
                                    oGridList.ForeColorMatrix(Row, 4) = oProperty.BuyColor
                                    oGridList.ForeColorMatrix(Row, 5) = oProperty.BuyColor
                                    GoTo Skip
                                End If
                            End If
                        End If
SkipThis:
                        If oProperty.DisplayBuySellStyle = YesNo.Yes Then
                            If (oProperty.SupportBuySellColorTfex = YesNo.Yes) AndAlso IsSymbolTfex(strSymbol) Then
                            ElseIf (oProperty.SupportBuySellColorSet = YesNo.Yes) AndAlso (IsSymbolTfex(strSymbol) = False) Then
                            Else
                                GoTo SkipThis2
                            End If
                            If strSide <> "" Then
                                If strSide.Trim.ToUpper = "S" OrElse strSide.Trim.ToUpper = "-" Then
                                    oGridList.ForeColorMatrix(Row, 3) = oProperty.SellColor
                                    oGridList.ForeColorMatrix(Row, 4) = oProperty.SellColor
                                    oGridList.ForeColorMatrix(Row, 5) = oProperty.SellColor
                                    GoTo Skip
                                End If
                            End If
                        End If
SkipThis2:
                        ' Fallback used when no buy or sell colour applies to the row.
                        oGridList.ForeColorMatrix(Row, 3) = objFontColor
                        oGridList.ForeColorMatrix(Row, 4) = objFontColor
                        oGridList.ForeColorMatrix(Row, 5) = objFontColor
Skip:
                        ' Columns 6 and 9 follow the symbol colour, column 7 the change sign and
                        ' column 8 its own sign.
                        oGridList.ForeColorMatrix(Row, 6) = objFontColor
                        oGridList.ForeColorMatrix(Row, 7) = objPercentFontColor
                        oGridList.ForeColorMatrix(Row, 8) = objVolumeFontColor
                        oGridList.ForeColorMatrix(Row, 9) = objFontColor

                    End If
                Next
            Else
                ' Same per-row logic as above, offset by c for each column block.
                For c As Single = 0 To oProperty.ColumnExpand * 9 - 1 Step 9
                    For Row As Single = 2 To oGridList.Rows
                        If oGridList.TextMatrix(Row, 1 + c) <> "" Then
                            If oGridList.TextMatrix(Row, 1 + c) = "&arrowup;" Then
                                oGridList.ForeColorMatrix(Row, 1 + c) = oProperty.UpColor
                            ElseIf oGridList.TextMatrix(Row, 1 + c) = "&arrowdown;" Then
                                oGridList.ForeColorMatrix(Row, 1 + c) = oProperty.DownColor
                            End If
                        End If

                        If oGridList.TextMatrix(Row, 2 + c) <> "" Then
                            ' Floor is tested before ceiling here as well, against the colours
                            ' saved before this recolouring.
                            If OFloorColor = oGridList.ForeColorMatrix(Row, 2 + c) Then
                                objFontColor = oProperty.FloorColor
                            ElseIf OCeilingColor = oGridList.ForeColorMatrix(Row, 2 + c) Then
                                objFontColor = oProperty.CeilingColor
                            Else
                                If IsNumeric(oGridList.TextMatrix(Row, 7 + c)) Then
                                    objFontColor = GetCompareColor(0, oGridList.TextMatrix(Row, 7 + c))
                                Else
                                    objFontColor = oProperty.NoChgColor
                                End If
                            End If


                            If IsNumeric(oGridList.TextMatrix(Row, 7 + c)) Then
                                objPercentFontColor = GetCompareColor(0, oGridList.TextMatrix(Row, 7 + c))
                            Else
                                objPercentFontColor = oProperty.NoChgColor
                            End If


                            If IsNumeric(oGridList.TextMatrix(Row, 8 + c)) Then
                                objVolumeFontColor = GetCompareColor(0, oGridList.TextMatrix(Row, 8 + c))
                            Else
                                objVolumeFontColor = oProperty.NoChgColor
                            End If

                            oGridList.ForeColorMatrix(Row, 2 + c) = objFontColor

                            strSide = oGridList.TextMatrix(Row, 3 + c)
                            strSymbol = oGridList.TextMatrix(Row, 2 + c)
                            If oProperty.DisplayBuySellStyle = YesNo.Yes Then
                                If (oProperty.SupportBuySellColorTfex = YesNo.Yes) AndAlso IsSymbolTfex(strSymbol) Then
                                ElseIf (oProperty.SupportBuySellColorSet = YesNo.Yes) AndAlso (IsSymbolTfex(strSymbol) = False) Then
                                Else
                                    GoTo SkipThis3
                                End If
                                If strSide <> "" Then
                                    If strSide.Trim.ToUpper = "L" OrElse strSide.Trim.ToUpper = "B" OrElse strSide.Trim.ToUpper = "+" Then
                                        oGridList.ForeColorMatrix(Row, 3 + c) = oProperty.BuyColor
                                        oGridList.ForeColorMatrix(Row, 4 + c) = oProperty.BuyColor
                                        oGridList.ForeColorMatrix(Row, 5 + c) = oProperty.BuyColor
                                        GoTo Skip3
                                    End If
                                End If
                            End If
SkipThis3:
                            If oProperty.DisplayBuySellStyle = YesNo.Yes Then
                                If (oProperty.SupportBuySellColorTfex = YesNo.Yes) AndAlso IsSymbolTfex(strSymbol) Then
                                ElseIf (oProperty.SupportBuySellColorSet = YesNo.Yes) AndAlso (IsSymbolTfex(strSymbol) = False) Then
                                Else
                                    GoTo SkipThis4
                                End If
                                If strSide <> "" Then
                                    If strSide.Trim.ToUpper = "S" OrElse strSide.Trim.ToUpper = "-" Then
                                        oGridList.ForeColorMatrix(Row, 3 + c) = oProperty.SellColor
                                        oGridList.ForeColorMatrix(Row, 4 + c) = oProperty.SellColor
                                        oGridList.ForeColorMatrix(Row, 5 + c) = oProperty.SellColor
                                        GoTo Skip3
                                    End If
                                End If
                            End If
SkipThis4:
                            oGridList.ForeColorMatrix(Row, 3 + c) = objFontColor
                            oGridList.ForeColorMatrix(Row, 4 + c) = objFontColor
                            oGridList.ForeColorMatrix(Row, 5 + c) = objFontColor
Skip3:
                            oGridList.ForeColorMatrix(Row, 6 + c) = objFontColor
                            oGridList.ForeColorMatrix(Row, 7 + c) = objPercentFontColor
                            oGridList.ForeColorMatrix(Row, 8 + c) = objVolumeFontColor
                            oGridList.ForeColorMatrix(Row, 9 + c) = objFontColor
                        End If
                    Next
                Next
            End If
            ' Updated only after the loops, because the loops need the previous colours to
            ' recognise floor and ceiling rows. Updating them earlier would make those rows fall
            ' through to the change-sign colouring.
            OFloorColor = oProperty.FloorColor
            OCeilingColor = oProperty.CeilingColor
            ' One refresh request after all cells are recoloured, instead of one per cell.
            oProperty.RefreshPictureBox()
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' True when the symbol ends with "-F", "-Q" or "-Q1". Example: "ABC-Q1" matches through "-Q1",
    ''' while "ABC-F1" contains "-F" but does not end with it and returns False. The end test is
    ''' case-sensitive, so a lower-case "-f" does not match. An empty symbol returns False, and
    ''' errors inside the loop are ignored.
    ''' </summary>
    Private Function CheckIsSymbolForeign(strSymbol As String) As Boolean
        Dim bStatus As Boolean = False
        Try
            If strSymbol <> "" Then
                Try
                    If arrForeign IsNot Nothing Then
                        For i As Integer = 0 To arrForeign.Length - 1
                            If InStr(strSymbol, arrForeign(i), CompareMethod.Text) > 0 AndAlso strSymbol.EndsWith(arrForeign(i)) Then
                                bStatus = True
                                Exit For
                            End If
                        Next
                    End If
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
        Return bStatus
    End Function

    ''' <summary>
    ''' Returns True at the first enabled group that accepts the symbol and False when none does.
    ''' The order is: market "A" with exclusions, foreign suffixes, DR, DRx, warrants, derivative
    ''' warrants, Mai symbols of market "S" with exclusions, and then the index, ETF and industry
    ''' lists. A caught exception is reported and the function returns False, VB's default for
    ''' Boolean.
    ''' </summary>
    Private Function CheckFilterSymbolGroup(Symbol As String, SectorName As String, strMarketID As String) As Boolean
        Try

            ' The four blocks below differ only in which of DR and DRx is excluded; each list is
            ' excluded only when its support flag is True. Example: with DR supported and DRx not,
            ' a market "A" symbol that is in the DRx list but in no other list still returns True.
            If (oProperty.bIsSupportDRGroup = True) AndAlso (oProperty.bIsSupportDRxGroup = True) AndAlso (oProperty.FilterSet = YesNo.Yes) AndAlso (strMarketID = "A") Then
                If (oListWarrants Is Nothing) OrElse ((oListWarrants IsNot Nothing) AndAlso (oListWarrants.Contains(Symbol) = False)) Then
                    If (oListDerivativeWarrants Is Nothing) OrElse ((oListDerivativeWarrants IsNot Nothing) AndAlso (oListDerivativeWarrants.Contains(Symbol) = False)) Then
                        If (oListDR Is Nothing) OrElse ((oListDR IsNot Nothing) AndAlso (oListDR.Contains(Symbol) = False)) Then
                            If (oListDRx Is Nothing) OrElse ((oListDRx IsNot Nothing) AndAlso (oListDRx.Contains(Symbol) = False)) Then
                                Return True
                            End If
                        End If
                    End If
                End If
            End If

            If (oProperty.bIsSupportDRGroup = True) AndAlso (oProperty.bIsSupportDRxGroup = False) AndAlso (oProperty.FilterSet = YesNo.Yes) AndAlso (strMarketID = "A") Then
                If (oListWarrants Is Nothing) OrElse ((oListWarrants IsNot Nothing) AndAlso (oListWarrants.Contains(Symbol) = False)) Then
                    If (oListDerivativeWarrants Is Nothing) OrElse ((oListDerivativeWarrants IsNot Nothing) AndAlso (oListDerivativeWarrants.Contains(Symbol) = False)) Then
                        If (oListDR Is Nothing) OrElse ((oListDR IsNot Nothing) AndAlso (oListDR.Contains(Symbol) = False)) Then
                            Return True
                        End If
                    End If
                End If
            End If

            If (oProperty.bIsSupportDRGroup = False) AndAlso (oProperty.bIsSupportDRxGroup = True) AndAlso (oProperty.FilterSet = YesNo.Yes) AndAlso (strMarketID = "A") Then
                If (oListWarrants Is Nothing) OrElse ((oListWarrants IsNot Nothing) AndAlso (oListWarrants.Contains(Symbol) = False)) Then
                    If (oListDerivativeWarrants Is Nothing) OrElse ((oListDerivativeWarrants IsNot Nothing) AndAlso (oListDerivativeWarrants.Contains(Symbol) = False)) Then
                        If (oListDRx Is Nothing) OrElse ((oListDRx IsNot Nothing) AndAlso (oListDRx.Contains(Symbol) = False)) Then
                            Return True
                        End If
                    End If
                End If
            End If

            If (oProperty.bIsSupportDRGroup = False) AndAlso (oProperty.bIsSupportDRxGroup = False) AndAlso (oProperty.FilterSet = YesNo.Yes) AndAlso (strMarketID = "A") Then
                If (oListWarrants Is Nothing) OrElse ((oListWarrants IsNot Nothing) AndAlso (oListWarrants.Contains(Symbol) = False)) Then
                    If (oListDerivativeWarrants Is Nothing) OrElse ((oListDerivativeWarrants IsNot Nothing) AndAlso (oListDerivativeWarrants.Contains(Symbol) = False)) Then
                        Return True
                    End If
                End If
            End If

            ' The InStr pre-check ignores case; CheckIsSymbolForeign then requires the symbol to
            ' end with one of its suffixes.
            If oProperty.FilterForeign = YesNo.Yes Then
                If InStr(Symbol, "-F", CompareMethod.Text) > 0 OrElse InStr(Symbol, "-Q", CompareMethod.Text) > 0 Then
                    If CheckIsSymbolForeign(Symbol) Then
                        Return True
                    End If
                End If
            End If

            ' From here the checks form one ElseIf chain, so only the first condition that holds
            ' is tried. The Mai branch at the end of the chain is reached only when the DR, DRx,
            ' warrant and derivative warrant tests all fail.
            If (oProperty.bIsSupportDRGroup = True) AndAlso (oProperty.FilterDR = YesNo.Yes) AndAlso (oListDR IsNot Nothing) AndAlso oListDR.Contains(Symbol) Then
                Return True
            ElseIf ((oProperty.bIsSupportDRxGroup = True) AndAlso (oProperty.FilterDRx = YesNo.Yes)) AndAlso (oListDRx IsNot Nothing) AndAlso oListDRx.Contains(Symbol) Then
                Return True
            ElseIf oProperty.FilterWarrant = YesNo.Yes AndAlso ((oListWarrants IsNot Nothing) AndAlso (oListWarrants.Contains(Symbol))) AndAlso ((oListDerivativeWarrants IsNot Nothing) AndAlso (oListDerivativeWarrants.Contains(Symbol) = False)) Then
                Return True
            ElseIf (oProperty.FilterDerivativeWarrant = YesNo.Yes) AndAlso ((oListDerivativeWarrants IsNot Nothing) AndAlso (oListDerivativeWarrants.Contains(Symbol))) Then
                Return True
            ElseIf (oProperty.bIsSupportDRGroup = True) AndAlso (oProperty.bIsSupportDRxGroup = True) AndAlso (oProperty.FilterMai = YesNo.Yes) AndAlso (strMarketID = "S") AndAlso ((oListMaiSymbol IsNot Nothing) AndAlso (oListMaiSymbol.Contains(Symbol))) Then
                If (oListWarrants Is Nothing) OrElse ((oListWarrants IsNot Nothing) AndAlso (oListWarrants.Contains(Symbol) = False)) Then
                    If (oListDerivativeWarrants Is Nothing) OrElse ((oListDerivativeWarrants IsNot Nothing) AndAlso (oListDerivativeWarrants.Contains(Symbol) = False)) Then
                        If (oListDR Is Nothing) OrElse ((oListDR IsNot Nothing) AndAlso (oListDR.Contains(Symbol) = False)) Then
                            If (oListDRx Is Nothing) OrElse ((oListDRx IsNot Nothing) AndAlso (oListDRx.Contains(Symbol) = False)) Then
                                Return True
                            End If
                        End If
                    End If
                End If
            End If

            If (oProperty.bIsSupportDRGroup = True) AndAlso (oProperty.bIsSupportDRxGroup = False) AndAlso (oProperty.FilterMai = YesNo.Yes) AndAlso (strMarketID = "S") AndAlso ((oListMaiSymbol IsNot Nothing) AndAlso (oListMaiSymbol.Contains(Symbol))) Then
                If (oListWarrants Is Nothing) OrElse ((oListWarrants IsNot Nothing) AndAlso (oListWarrants.Contains(Symbol) = False)) Then
                    If (oListDerivativeWarrants Is Nothing) OrElse ((oListDerivativeWarrants IsNot Nothing) AndAlso (oListDerivativeWarrants.Contains(Symbol) = False)) Then
                        If (oListDR Is Nothing) OrElse ((oListDR IsNot Nothing) AndAlso (oListDR.Contains(Symbol) = False)) Then
                            Return True
                        End If
                    End If
                End If
            End If

            If (oProperty.bIsSupportDRGroup = False) AndAlso (oProperty.bIsSupportDRxGroup = True) AndAlso (oProperty.FilterMai = YesNo.Yes) AndAlso (strMarketID = "S") AndAlso ((oListMaiSymbol IsNot Nothing) AndAlso (oListMaiSymbol.Contains(Symbol))) Then
                If (oListWarrants Is Nothing) OrElse ((oListWarrants IsNot Nothing) AndAlso (oListWarrants.Contains(Symbol) = False)) Then
                    If (oListDerivativeWarrants Is Nothing) OrElse ((oListDerivativeWarrants IsNot Nothing) AndAlso (oListDerivativeWarrants.Contains(Symbol) = False)) Then
                        If (oListDRx Is Nothing) OrElse ((oListDRx IsNot Nothing) AndAlso (oListDRx.Contains(Symbol) = False)) Then
                            Return True
                        End If
                    End If
                End If
            End If

            If (oProperty.bIsSupportDRGroup = False) AndAlso (oProperty.bIsSupportDRxGroup = False) AndAlso (oProperty.FilterMai = YesNo.Yes) AndAlso (strMarketID = "S") AndAlso ((oListMaiSymbol IsNot Nothing) AndAlso (oListMaiSymbol.Contains(Symbol))) Then
                If (oListWarrants Is Nothing) OrElse ((oListWarrants IsNot Nothing) AndAlso (oListWarrants.Contains(Symbol) = False)) Then
                    If (oListDerivativeWarrants Is Nothing) OrElse ((oListDerivativeWarrants IsNot Nothing) AndAlso (oListDerivativeWarrants.Contains(Symbol) = False)) Then
                        Return True
                    End If
                End If
            End If

            ' The remaining group lists form one chain. All compare the trading symbol except the
            ' industry branch, which compares SectorName with the sector names in
            ' oListIndustrySymbol.
            If (oProperty.FilterSet50 = YesNo.Yes) AndAlso ((oListSet50Symbol IsNot Nothing) AndAlso (oListSet50Symbol.Contains(Symbol))) Then
                Return True
            ElseIf (oProperty.FilterSet100 = YesNo.Yes) AndAlso ((oListSet100Symbol IsNot Nothing) AndAlso (oListSet100Symbol.Contains(Symbol))) Then
                Return True
            ElseIf (oProperty.FilterTfexFuture = YesNo.Yes) AndAlso ((oListTfexFutureSymbol IsNot Nothing) AndAlso (oListTfexFutureSymbol.Contains(Symbol))) Then
                Return True
            ElseIf (oProperty.FilterTfexOption = YesNo.Yes) AndAlso ((oListTfexOptionSymbol IsNot Nothing) AndAlso (oListTfexOptionSymbol.Contains(Symbol))) Then
                Return True
            ElseIf (oProperty.FilterIndustry = YesNo.Yes) AndAlso ((oListIndustrySymbol IsNot Nothing) AndAlso (oListIndustrySymbol.Contains(SectorName))) Then
                Return True
            ElseIf (oProperty.FilterSETHD = YesNo.Yes) AndAlso (oListSetHDSymbol IsNot Nothing) AndAlso (oListSetHDSymbol.Contains(Symbol)) Then
                Return True
            ElseIf (oProperty.FiltersSET = YesNo.Yes) AndAlso (oListsSET IsNot Nothing) AndAlso (oListsSET.Contains(Symbol)) Then
                Return True
            ElseIf (oProperty.FilterSETCLMV = YesNo.Yes) AndAlso (oListSETCLMV IsNot Nothing) AndAlso (oListSETCLMV.Contains(Symbol)) Then
                Return True
            ElseIf (oProperty.FilterSETTHSI = YesNo.Yes) AndAlso (oListSETTHSI IsNot Nothing) AndAlso (oListSETTHSI.Contains(Symbol)) Then
                Return True
            ElseIf (oProperty.FilterSETWB = YesNo.Yes) AndAlso (oListSETWB IsNot Nothing) AndAlso (oListSETWB.Contains(Symbol)) Then
                Return True
            ElseIf (oProperty.FilterSET50FF = YesNo.Yes) AndAlso (oListSET50FF IsNot Nothing) AndAlso (oListSET50FF.Contains(Symbol)) Then
                Return True
            ElseIf (oProperty.FilterSET100FF = YesNo.Yes) AndAlso (oListSET100FF IsNot Nothing) AndAlso (oListSET100FF.Contains(Symbol)) Then
                Return True
            ElseIf (oProperty.FilterETF = YesNo.Yes) AndAlso (oListETF IsNot Nothing) AndAlso (oListETF.Contains(Symbol)) Then
                Return True
            ElseIf (oProperty.FilterLIETF = YesNo.Yes) AndAlso (oListLIETF IsNot Nothing) AndAlso (oListLIETF.Contains(Symbol)) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Accepts a change by its sign, using FilterUp, FilterDown and FilterNoChg. Example: a change
    ''' of 0.5 passes only if FilterUp is Yes, and 0 only if FilterNoChg is Yes. The Double from
    ''' Filter arrives as text and is converted back with CDbl.
    ''' </summary>
    Private Function CheckValueChg(ByVal Chg As String) As Boolean
        If CDbl(Chg) > 0 AndAlso oProperty.FilterUp = YesNo.Yes Then
            Return True
        End If
        If CDbl(Chg) < 0 AndAlso oProperty.FilterDown = YesNo.Yes Then
            Return True
        End If
        If CDbl(Chg) = 0 AndAlso oProperty.FilterNoChg = YesNo.Yes Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Decides whether a trade is shown. Derivative warrants are dropped first when ExcludeDW is
    ''' set, whatever the filter type. All accepts everything. Filter needs both a group match and
    ''' an accepted change sign. Symbol, Board and Portfolio need membership in the matching list,
    ''' and any other type accepts. An exception is reported and the function returns False, so
    ''' AddData drops the trade.
    ''' </summary>
    Private Function Filter(ByVal Symbol As String, ByVal Chg As Double, ByVal SectorName As String, ByVal strMarketID As String) As Boolean
        Try

            If (oProperty.ExcludeDW = True) AndAlso (oProperty.DerivativeWarrantSymbols.Contains(Symbol) = True) Then
                Return False
            End If

            If oProperty.FilterType = FilType.All Then
                Return True
            End If
            If oProperty.FilterType = FilType.Filter Then
                If CheckFilterSymbolGroup(Symbol, SectorName, strMarketID) = False Then
                    Return False
                End If
                If CheckValueChg(Chg) = False Then
                    Return False
                End If
            ElseIf oProperty.FilterType = FilType.Symbol Then
                ' Compares the symbol as received, without trimming, unlike CheckFilterSymbol.
                If oListFilterSymbol.Contains(Symbol) = False Then
                    Return False
                Else
                    Return True
                End If
            ElseIf oProperty.FilterType = FilType.Board Then
                If oListSymbolAllBoard.Contains(Symbol) = False Then
                    Return False
                End If
            ElseIf oProperty.FilterType = FilType.Portfolio Then
                If Not oListPortfolioSymbol.Contains(Symbol) Then
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Function

    ''' <summary>
    ''' Applies the volume and value thresholds to one trade. Side "B" is checked only against buy
    ''' conditions and "S" only against sell conditions, and one passing condition accepts the
    ''' trade. Once any flag is on, a side other than "B" or "S" is rejected. Example: with only
    ''' bFilterBuyVol set to "&gt;" "1000", a buy of 1500 passes, while a buy of 800 or any sell
    ''' fails.
    ''' </summary>
    Private Function CheckFilterCondition(ByVal strSide As String, ByVal decBuyVol As Decimal, ByVal decSellVol As Decimal, ByVal decBuyVal As Decimal, ByVal decSellVal As Decimal) As Boolean
        Dim bStatus As Boolean = False

        ' No threshold enabled means every trade passes and the checks below are skipped.
        If (bFilterBuyVol OrElse bFilterBuyVal OrElse bFilterSellVol OrElse bFilterSellVal) = False Then
            bStatus = True
        End If

        ' Each check runs only while nothing has passed yet, so the conditions combine as OR.
        If bStatus = False AndAlso (strSide = "B") AndAlso bFilterBuyVol AndAlso (strFilterBuyVolNumber <> "") AndAlso IsNumeric(strFilterBuyVolNumber) Then
            bStatus = CompareTwoNumber(decBuyVol, strFilterBuyVolCondition, CDec(strFilterBuyVolNumber))
        End If

        If bStatus = False AndAlso (strSide = "B") AndAlso bFilterBuyVal AndAlso (strFilterBuyValNumber <> "") AndAlso IsNumeric(strFilterBuyValNumber) Then
            bStatus = CompareTwoNumber(decBuyVal, strFilterBuyValCondition, CDec(strFilterBuyValNumber))
        End If

        If bStatus = False AndAlso (strSide = "S") AndAlso bFilterSellVol AndAlso (strFilterSellVolNumber <> "") AndAlso IsNumeric(strFilterSellVolNumber) Then
            bStatus = CompareTwoNumber(decSellVol, strFilterSellVolCondition, CDec(strFilterSellVolNumber))
        End If

        If bStatus = False AndAlso (strSide = "S") AndAlso bFilterSellVal AndAlso (strFilterSellValNumber <> "") AndAlso IsNumeric(strFilterSellValNumber) Then
            bStatus = CompareTwoNumber(decSellVal, strFilterSellValCondition, CDec(strFilterSellValNumber))
        End If

        Return bStatus
    End Function

    ''' <summary>
    ''' Compares the first number with the second using the operator text after trimming and
    ''' upper-casing. Example: 500, "&gt;=", 500 gives True, and 500, "&gt;", 500 gives False. An
    ''' unrecognised operator such as "=" gives False.
    ''' </summary>
    Private Function CompareTwoNumber(ByVal decNumber01 As Decimal, ByVal strCompare As String, ByVal decNumber02 As Decimal) As Boolean
        Dim bStatus As Boolean = False
        Dim strText As String = strCompare.ToUpper.Trim.ToUpper
        If strText = ">" Then
            bStatus = (decNumber01 > decNumber02)
        ElseIf strText = "<" Then
            bStatus = (decNumber01 < decNumber02)
        ElseIf strText = ">=" Then
            bStatus = (decNumber01 >= decNumber02)
        ElseIf strText = "<=" Then
            bStatus = (decNumber01 <= decNumber02)
        End If
        Return bStatus
    End Function

    ''' <summary>
    ''' Example: (0, 1.5) gives UpColor, (0, -1.5) gives DownColor and (0, 0) gives NoChgColor.
    ''' Every caller passes 0 as the reference, so the colour follows the sign of the input.
    ''' </summary>
    Private Function GetCompareColor(ByVal CompareValue As Double, ByVal InputValue As Double) As Color
        If InputValue > CompareValue Then
            Return oProperty.UpColor
        ElseIf InputValue < CompareValue Then
            Return oProperty.DownColor
        End If
        Return oProperty.NoChgColor
    End Function

    ''' <summary>
    ''' Main entry for each broadcast message text. It parses the message, gates on FlagDo, message
    ''' type and market permission, and builds the tick from "LE" or "3S" fields. It then runs
    ''' Filter and CheckFilterCondition, sets the arrow against the stored tick and stores the new
    ''' one. Finally it may merge with the previous trade, chooses colours and draws. An exception
    ''' is reported, and processing stops at the step it reached.
    ''' </summary>
    Public Sub AddData(ByVal Text As String)
        Dim bSupportFormat50 As Boolean
        Dim bIsSET As Boolean
        Try
            ' Parsing happens before the FlagDo check, so oMsg holds this message even when
            ' nothing is displayed.
            oMsg.DataInMsg(Text)
            Dim VolBuy As Decimal = Nothing
            Dim VolSell As Decimal = Nothing
            Dim ValBuy As Decimal = Nothing
            Dim ValSell As Decimal = Nothing
            Dim strBuySell As String = ""
            Dim strSymbolVolume As String = ""

            If oProperty.FlagDo = False Then
                Return
            End If
            ' Only "LE" messages, with SET permission, and "3S" messages, with TFEX permission, go
            ' further.
            If (Trim(oMsg.MsgType) <> "LE") AndAlso (Trim(oMsg.MsgType) <> "3S") Then Exit Sub
            If (oProperty.PermissionSET = False) AndAlso (Trim(oMsg.MsgType) = "LE") Then Exit Sub
            If (oProperty.PermissionTFEX = False) AndAlso (Trim(oMsg.MsgType) = "3S") Then Exit Sub

            Dim objSymbolTicker As New clsSymbolTicker
            Dim objSymbol_Last As clsSymbolTicker

            With objSymbolTicker
                If Trim(oMsg.MsgType) = "LE" Then
                    ' Marks an "LE" trade; later this decides which support flag governs buy/sell
                    ' colouring of the new row.
                    bIsSET = True
                    .Arrow = ""
                    .Symbol = oMsg.GetValue(Message.SET_LE.SYMBOL)
                    strBuySell = oMsg.GetValue(Message.SET_LE.Buy_Sell)
                    ' The side is displayed only when the SET display setting is on. The raw code
                    ' stays in strBuySell for the volume and value conditions.
                    If oProperty.DisplayBuySellSet Then
                        .Side = GetBuySell(oMsg.GetValue(Message.SET_LE.Buy_Sell))
                    Else
                        .Side = ""
                    End If

                    .Last = ChkVal(oMsg.GetValue(Message.SET_LE.LAST))
                    .Prev = ChkVal(oMsg.GetValue(Message.SET_LE.Closed_Price))
                    .Chg = ChkVal(oMsg.GetValue(Message.SET_LE.Chg))
                    .PChg = Format(ChkVal(oMsg.GetValue(Message.SET_LE.PChg)), .Decimal)
                    .Time = oMsg.GetValue(Message.SET_LE.Trade_Time)
                    ' Read by position counted back from the last field: sector last, then floor,
                    ' ceiling, market ID and board lot, with IPO seventh from the end.
                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                    .SectorName = oMsg.GetValue(oMsg.GetFieldCount - 1)
                    .BoardLot = CheckBoardLot(oMsg.GetValue(oMsg.GetFieldCount - 5))
                    .IPO = oMsg.GetValue(oMsg.GetFieldCount - 7)
                    .MarketID = oMsg.GetValue(oMsg.GetFieldCount - 4)
                    ' With DisplayVolume False, the shown volume is multiplied by the board lot.
                    If oProperty.DisplayVolume = False Then
                        .Vol = Format(ChkVal(oMsg.GetValue(Message.SET_LE.Acc_Vol)), "#,##0") * .BoardLot
                    Else
                        .Vol = Format(ChkVal(oMsg.GetValue(Message.SET_LE.Acc_Vol)), "#,##0")
                    End If

                    strBuySell = strBuySell.Trim.ToUpper
                    If strBuySell.Trim.ToUpper = "B" Then
                        ' Value is volume × last × board lot. Example: volume 20, last 5.50 and
                        ' board lot 100 give 11,000.
                        VolBuy = CDec(ChkVal(oMsg.GetValue(Message.SET_LE.Acc_Vol)))
                        ValBuy = VolBuy * CDec(.Last) * CDec(.BoardLot)
                    ElseIf strBuySell.Trim.ToUpper = "S" Then
                        VolSell = CDec(ChkVal(oMsg.GetValue(Message.SET_LE.Acc_Vol)))
                        ValSell = VolSell * CDec(.Last) * CDec(.BoardLot)
                    End If
                    ' The displayed value uses the same formula whatever the side.
                    .Val = ChkVal(oMsg.GetValue(Message.SET_LE.Acc_Vol)) * CDbl(.Last) * CDbl(.BoardLot)
                    ' Without a previous close, an IPO price becomes the reference: last 12 and
                    ' IPO 10 give a change of 2 and a percent change of 20. With neither, change
                    ' and percent change are zero, and the cells later show "N/A".
                    If (.Prev = 0) AndAlso (CDbl(.IPO) = 0) Then
                        .Chg = 0
                        .PChg = 0
                    ElseIf (.Prev = 0) AndAlso (CDbl(.IPO) <> 0) Then
                        .Chg = CDbl(.Last) - CDbl(.IPO)
                        .PChg = CDbl(.Chg) * 100 / CDbl(.IPO)
                    End If
                ElseIf Trim(oMsg.MsgType) = "3S" Then
                    .Arrow = ""
                    .Symbol = oMsg.GetValue(Message.TFEX_3S.SYMBOL)
                    strBuySell = oMsg.GetValue(Message.TFEX_3S.Buy_Sell)

                    If oProperty.DisplayBuySellTfex Then
                        .Side = GetBuySell(oMsg.GetValue(Message.TFEX_3S.Buy_Sell))
                    Else
                        .Side = ""
                    End If

                    ' TFEX volume is the trade volume field, shown without board-lot scaling.
                    .Vol = ChkVal(oMsg.GetValue(Message.TFEX_3S.Trade_Vol))
                    .Last = ChkVal(oMsg.GetValue(Message.TFEX_3S.Last_Price))
                    strSymbolVolume = ChkVal(oMsg.GetValue(Message.TFEX_3S.Last_Price))
                    ' Interest-list symbols take the control's interest format. Symbols in
                    ' dictGoldFuture take "#,##0" and set bSupportFormat50, so their percent
                    ' change is shown with two decimals.
                    If oListOfTFEXInterest IsNot Nothing AndAlso oListOfTFEXInterest.Contains(.Symbol) Then
                        .Decimal = oProperty.strTfexInterestFormat
                    ElseIf oProperty.dictGoldFuture IsNot Nothing AndAlso oProperty.dictGoldFuture.ContainsKey(.Symbol) Then
                        .Decimal = "#,##0"
                        bSupportFormat50 = True
                    End If

                    ' TFEX value is taken directly from the message's accumulated value, not
                    ' computed from price.
                    Dim decVal As Decimal = CDec(ChkVal(oMsg.GetValue(Message.TFEX_3S.Accu_Value)))
                    .Val = decVal
                    strBuySell = strBuySell.Trim.ToUpper
                    ' "L" counts as a buy for the volume and value conditions.
                    If strBuySell = "L" Then
                        strBuySell = "B"
                    End If
                    If strBuySell = "B" Then
                        ValBuy = decVal
                        VolBuy = CDec(.Vol)
                    ElseIf strBuySell = "S" Then
                        ValSell = decVal
                        VolSell = CDec(.Vol)
                    End If

                    .Chg = ChkVal(oMsg.GetValue(Message.TFEX_3S.Change))
                    ' TFEX fields counted from the end: floor last, ceiling before it, previous
                    ' price third from the end.
                    .Ceiling = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 2))
                    .Floor = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 1))
                    .Prev = ChkVal(oMsg.GetValue(oMsg.GetFieldCount - 3))
                    ' Percent change is change × 100 / previous price. Example: a change of 5 on a
                    ' previous price of 1,000 gives 0.5. It is formatted with the tick's format,
                    ' or with "#,##0.00" when bSupportFormat50 is set.
                    If (.Prev = 0) AndAlso (CDbl(.IPO) = 0) Then
                        .Chg = 0
                        .PChg = 0
                    ElseIf bSupportFormat50 = False Then
                        .PChg = Format(CDbl(.Chg) * 100 / .Prev, .Decimal)
                    Else
                        .PChg = Format(CDbl(.Chg) * 100 / .Prev, "#,##0.00")
                    End If

                    .Time = oMsg.GetValue(Message.TFEX_3S.Trade_Time)
                    .SectorName = ""
                End If
            End With

            ' Filters run before the tick is stored, so a rejected trade neither updates
            ' dictListOfSymbol nor affects the next arrow.
            If Filter(objSymbolTicker.Symbol, objSymbolTicker.Chg, objSymbolTicker.SectorName, objSymbolTicker.MarketID) = False Then
                Exit Sub
            End If

            ' Check Filter Condition
            If CheckFilterCondition(strBuySell, VolBuy, VolSell, ValBuy, ValSell) = False Then
                Exit Sub
            End If

            ' Example: a stored last of 10.2 and a new last of 10.3 give "&arrowup;" in UpColor;
            ' equal prices clear the arrow.
            If dictListOfSymbol.ContainsKey(objSymbolTicker.Symbol) Then
                objSymbol_Last = dictListOfSymbol(objSymbolTicker.Symbol)
                If CDbl(objSymbolTicker.Last) > CDbl(objSymbol_Last.Last) Then
                    objSymbolTicker.Arrow = "&arrowup;"
                    objSymbolTicker.ColorArrow = oProperty.UpColor
                ElseIf CDbl(objSymbolTicker.Last) < CDbl(objSymbol_Last.Last) Then
                    objSymbolTicker.Arrow = "&arrowdown;"
                    objSymbolTicker.ColorArrow = oProperty.DownColor
                Else
                    objSymbolTicker.Arrow = ""
                    objSymbolTicker.ColorArrow = oProperty.NoChgColor
                End If
                dictListOfSymbol(objSymbolTicker.Symbol) = objSymbolTicker
            Else
                objSymbolTicker.Arrow = ""
                ' A symbol's first tick gets no arrow, and its ColorArrow is left at whatever
                ' clsSymbolTicker starts with.
                dictListOfSymbol.Add(objSymbolTicker.Symbol, objSymbolTicker)
            End If

            Dim bMerge As Boolean = False

            ' Merge Data
            If (oProperty.CanTickData = True) AndAlso (oProperty.ModeGroupData = True) Then
                ' Example: two "LE" trades of 100 and 200 with the same time, symbol and side show
                ' as one row with volume 300 and the summed value.
                If (LastItem IsNot Nothing) AndAlso (LastItem.Time = objSymbolTicker.Time) AndAlso (LastItem.Symbol = objSymbolTicker.Symbol) AndAlso (LastItem.Side = objSymbolTicker.Side) Then
                    bMerge = True
                    ' Volume is summed as Integer and value as Double.
                    Dim intVol As Integer = CInt(LastItem.Vol) + CInt(objSymbolTicker.Vol)
                    objSymbolTicker.Vol = intVol
                    objSymbolTicker.Val = CDbl(LastItem.Val) + CDbl(objSymbolTicker.Val)
                End If

                ' Only "LE" trades are remembered, so a "3S" message in between stops any merge
                ' across it. LastItem becomes the merged tick, so a third matching trade adds to
                ' the running total.
                If Trim(oMsg.MsgType) = "LE" Then
                    LastItem = objSymbolTicker
                Else
                    LastItem = Nothing
                End If

            End If

            Dim bgColor As Color = New Color
            Dim PercentFontColor As Color = New Color
            Dim VolumeFontColor As Color = New Color
            Dim ArrowFontColor As Color = New Color

            ' Colour for the symbol, last price and time. NoChgColor applies when there is no
            ' price or no reference; otherwise the ceiling colour, then the floor colour, then the
            ' sign of the change. Ceiling is tested first, so a price equal to both limits takes
            ' the ceiling colour.
            If (CDbl(objSymbolTicker.Last) = 0) OrElse ((objSymbolTicker.Prev = 0) AndAlso (CDbl(objSymbolTicker.IPO) = 0)) Then
                PercentFontColor = oProperty.NoChgColor
            ElseIf CDbl(objSymbolTicker.Last) = CDbl(objSymbolTicker.Ceiling) Then
                PercentFontColor = oProperty.CeilingColor
            ElseIf CDbl(objSymbolTicker.Last) = CDbl(objSymbolTicker.Floor) Then
                PercentFontColor = oProperty.FloorColor
            Else
                PercentFontColor = GetCompareColor(0, CDbl(objSymbolTicker.Chg))
            End If

            ' VolumeFontColor colours the change cell (column 7) and ArrowFontColor the percent
            ' cell (column 8). Both are neutral when there is no reference price.
            If (objSymbolTicker.Prev = 0) AndAlso (CDbl(objSymbolTicker.IPO) = 0) Then
                VolumeFontColor = oProperty.NoChgColor
                ArrowFontColor = oProperty.NoChgColor
            Else
                VolumeFontColor = GetCompareColor(0, CDbl(objSymbolTicker.Chg))
                ArrowFontColor = GetCompareColor(0, CDbl(objSymbolTicker.PChg))
            End If

            ' A merged trade only rewrites the volume and value of the row already shown; a new
            ' trade gets a whole row.
            If bMerge = False Then
                'Refresh Ticker
                GetDC()
                ' Scrolling layout needs both TickerType and ModeDisplay set to Ticker; any other
                ' combination uses the cursor layout.
                If (oProperty.TickerType = TickerStyle.Ticker) AndAlso (oProperty.ModeDisplay = TickerStyle.Ticker) Then
                    ' Rows move down from the bottom up, so no row is overwritten before it is
                    ' copied. Example with Rows = 5: row 5 takes row 4, row 4 takes row 3 and row
                    ' 3 takes row 2, then row 2 gets the new trade. The old bottom row is lost,
                    ' and a source row without a symbol is not copied.
                    For Row As Single = oGridList.Rows To 3 Step -1
                        If oGridList.TextMatrix(Row - 1, 2) <> "" Then
                            oGridList.TextMatrix(Row, 1) = oGridList.TextMatrix(Row - 1, 1)
                            oGridList.ForeColorMatrix(Row, 1) = oGridList.ForeColorMatrix(Row - 1, 1)
                            oGridList.TextMatrix(Row, 2) = oGridList.TextMatrix(Row - 1, 2)
                            oGridList.ForeColorMatrix(Row, 2) = oGridList.ForeColorMatrix(Row - 1, 2)
                            oGridList.TextMatrix(Row, 3) = oGridList.TextMatrix(Row - 1, 3)
                            oGridList.ForeColorMatrix(Row, 3) = oGridList.ForeColorMatrix(Row - 1, 3)
                            oGridList.TextMatrix(Row, 4) = oGridList.TextMatrix(Row - 1, 4)
                            oGridList.ForeColorMatrix(Row, 4) = oGridList.ForeColorMatrix(Row - 1, 4)
                            oGridList.TextMatrix(Row, 5) = oGridList.TextMatrix(Row - 1, 5)
                            oGridList.ForeColorMatrix(Row, 5) = oGridList.ForeColorMatrix(Row - 1, 5)
                            oGridList.TextMatrix(Row, 6) = oGridList.TextMatrix(Row - 1, 6)
                            oGridList.ForeColorMatrix(Row, 6) = oGridList.ForeColorMatrix(Row - 1, 6)
                            oGridList.TextMatrix(Row, 7) = oGridList.TextMatrix(Row - 1, 7)
                            oGridList.ForeColorMatrix(Row, 7) = oGridList.ForeColorMatrix(Row - 1, 7)
                            oGridList.TextMatrix(Row, 8) = oGridList.TextMatrix(Row - 1, 8)
                            oGridList.ForeColorMatrix(Row, 8) = oGridList.ForeColorMatrix(Row - 1, 8)
                            oGridList.TextMatrix(Row, 9) = oGridList.TextMatrix(Row - 1, 9)
                            oGridList.ForeColorMatrix(Row, 9) = oGridList.ForeColorMatrix(Row - 1, 9)
                        End If
                    Next
                    oGridList.TextMatrix(2, 1) = objSymbolTicker.Arrow
                    oGridList.TextMatrix(2, 2) = objSymbolTicker.Symbol
                    oGridList.TextMatrix(2, 3) = objSymbolTicker.Side
                    oGridList.TextMatrix(2, 4) = objSymbolTicker.Vol
                    oGridList.TextMatrix(2, 5) = objSymbolTicker.Val
                    oGridList.TextMatrix(2, 6) = Format(CDbl(objSymbolTicker.Last), objSymbolTicker.Decimal)
                    ' "N/A" marks a missing reference price; SetFontColor later treats it as
                    ' non-numeric and gives it NoChgColor.
                    If (objSymbolTicker.Prev = 0) AndAlso (CDbl(objSymbolTicker.IPO) = 0) Then
                        oGridList.TextMatrix(2, 7) = "N/A"
                        oGridList.TextMatrix(2, 8) = "N/A"
                    Else
                        oGridList.TextMatrix(2, 7) = Format(CDbl(objSymbolTicker.Chg), objSymbolTicker.Decimal)
                        If bSupportFormat50 Then
                            oGridList.TextMatrix(2, 8) = Format(CDbl(objSymbolTicker.PChg), "#,##0.00")
                        Else
                            oGridList.TextMatrix(2, 8) = Format(CDbl(objSymbolTicker.PChg), objSymbolTicker.Decimal)
                        End If
                    End If
                    oGridList.TextMatrix(2, 9) = objSymbolTicker.Time
                    oGridList.ForeColorMatrix(2, 1) = objSymbolTicker.ColorArrow
                    oGridList.ForeColorMatrix(2, 2) = PercentFontColor
                    ' Uses the same side-colouring rules as SetFontColor, except that the market
                    ' comes from the message type (bIsSET) instead of the TFEX lists.
                    If oProperty.DisplayBuySellStyle = YesNo.Yes Then
                        If (oProperty.SupportBuySellColorSet = YesNo.Yes) AndAlso (bIsSET) Then
                        ElseIf (oProperty.SupportBuySellColorTfex = YesNo.Yes) AndAlso (bIsSET = False) Then
                        Else
                            GoTo SkipThis
                        End If
                        If objSymbolTicker.Side <> "" Then
                            If objSymbolTicker.Side.Trim.ToUpper = "L" OrElse objSymbolTicker.Side.Trim.ToUpper = "B" OrElse objSymbolTicker.Side.Trim.ToUpper = "+" Then
                                oGridList.ForeColorMatrix(2, 3) = oProperty.BuyColor
                                oGridList.ForeColorMatrix(2, 4) = oProperty.BuyColor
                                oGridList.ForeColorMatrix(2, 5) = oProperty.BuyColor
                                GoTo Skip
                            End If
                        End If
                    End If
SkipThis:

                    If oProperty.DisplayBuySellStyle = YesNo.Yes Then
                        If (oProperty.SupportBuySellColorSet = YesNo.Yes) AndAlso (bIsSET) Then
                        ElseIf (oProperty.SupportBuySellColorTfex = YesNo.Yes) AndAlso (bIsSET = False) Then
                        Else
                            GoTo SkipThis2
                        End If
                        If objSymbolTicker.Side <> "" Then
                            If objSymbolTicker.Side.Trim.ToUpper = "S" OrElse objSymbolTicker.Side.Trim.ToUpper = "-" Then
                                oGridList.ForeColorMatrix(2, 3) = oProperty.SellColor
                                oGridList.ForeColorMatrix(2, 4) = oProperty.SellColor
                                oGridList.ForeColorMatrix(2, 5) = oProperty.SellColor
                                GoTo Skip
                            End If
                        End If
                    End If
SkipThis2:
                    oGridList.ForeColorMatrix(2, 3) = PercentFontColor
                    oGridList.ForeColorMatrix(2, 4) = PercentFontColor
                    oGridList.ForeColorMatrix(2, 5) = PercentFontColor
Skip:
                    oGridList.ForeColorMatrix(2, 6) = PercentFontColor
                    oGridList.ForeColorMatrix(2, 7) = VolumeFontColor
                    oGridList.ForeColorMatrix(2, 8) = ArrowFontColor
                    oGridList.ForeColorMatrix(2, 9) = PercentFontColor
                    ' The row was written directly to the grid, so the control's timer is started
                    ' once here.
                    oProperty.TimerStart()
                Else
                    ' A Ticker type shown in the other display mode is treated as a single column
                    ' block.
                    If oProperty.TickerType = TickerStyle.Ticker Then
                        oProperty.ColumnExpand = 1
                    End If
                    ' Cells are written at the cursor through the Refresh methods, so unchanged
                    ' cells are not touched. The column is block index × 9 plus the position:
                    ' ColExpand 2 puts the symbol in column 20.
                    RefreshTextMatrix(RowExpand, 1 + (ColExpand * 9), objSymbolTicker.Arrow)
                    RefreshTextMatrix(RowExpand, 2 + (ColExpand * 9), objSymbolTicker.Symbol)
                    RefreshTextMatrix(RowExpand, 3 + (ColExpand * 9), objSymbolTicker.Side)
                    RefreshTextMatrix(RowExpand, 4 + (ColExpand * 9), objSymbolTicker.Vol)
                    RefreshTextMatrix(RowExpand, 5 + (ColExpand * 9), objSymbolTicker.Val)
                    RefreshTextMatrix(RowExpand, 6 + (ColExpand * 9), Format(CDbl(objSymbolTicker.Last), objSymbolTicker.Decimal))
                    If (objSymbolTicker.Prev = 0) AndAlso (CDbl(objSymbolTicker.IPO) = 0) Then
                        RefreshTextMatrix(RowExpand, 7 + (ColExpand * 9), "N/A")
                        RefreshTextMatrix(RowExpand, 8 + (ColExpand * 9), "N/A")
                    Else
                        RefreshTextMatrix(RowExpand, 7 + (ColExpand * 9), Format(CDbl(objSymbolTicker.Chg), objSymbolTicker.Decimal))
                        If bSupportFormat50 Then
                            RefreshTextMatrix(RowExpand, 8 + (ColExpand * 9), Format(CDbl(objSymbolTicker.PChg), "#,##0.00"))
                        Else
                            RefreshTextMatrix(RowExpand, 8 + (ColExpand * 9), Format(CDbl(objSymbolTicker.PChg), objSymbolTicker.Decimal))
                        End If
                    End If
                    RefreshTextMatrix(RowExpand, 9 + (ColExpand * 9), objSymbolTicker.Time)
                    RefreshFontColor(RowExpand, 1 + (ColExpand * 9), objSymbolTicker.ColorArrow)
                    RefreshFontColor(RowExpand, 2 + (ColExpand * 9), PercentFontColor)
                    If oProperty.DisplayBuySellStyle = YesNo.Yes Then
                        If (oProperty.SupportBuySellColorSet = YesNo.Yes) AndAlso (bIsSET) Then
                        ElseIf (oProperty.SupportBuySellColorTfex = YesNo.Yes) AndAlso (bIsSET = False) Then
                        Else
                            GoTo SkipThis21
                        End If
                        If objSymbolTicker.Side <> "" Then
                            If objSymbolTicker.Side.Trim.ToUpper = "L" OrElse objSymbolTicker.Side.Trim.ToUpper = "B" OrElse objSymbolTicker.Side.Trim.ToUpper = "+" Then
                                RefreshFontColor(RowExpand, 3 + (ColExpand * 9), oProperty.BuyColor)
                                RefreshFontColor(RowExpand, 4 + (ColExpand * 9), oProperty.BuyColor)
                                RefreshFontColor(RowExpand, 5 + (ColExpand * 9), oProperty.BuyColor)
                                GoTo Skip2
                            End If
                        End If
                    End If
SkipThis21:
                    If oProperty.DisplayBuySellStyle = YesNo.Yes Then
                        If (oProperty.SupportBuySellColorSet = YesNo.Yes) AndAlso (bIsSET) Then
                        ElseIf (oProperty.SupportBuySellColorTfex = YesNo.Yes) AndAlso (bIsSET = False) Then
                        Else
                            GoTo SkipThis22
                        End If
                        If objSymbolTicker.Side <> "" Then
                            If objSymbolTicker.Side.Trim.ToUpper = "S" OrElse objSymbolTicker.Side.Trim.ToUpper = "-" Then
                                RefreshFontColor(RowExpand, 3 + (ColExpand * 9), oProperty.SellColor)
                                RefreshFontColor(RowExpand, 4 + (ColExpand * 9), oProperty.SellColor)
                                RefreshFontColor(RowExpand, 5 + (ColExpand * 9), oProperty.SellColor)
                                GoTo Skip2
                            End If
                        End If
                    End If
SkipThis22:
                    RefreshFontColor(RowExpand, 3 + (ColExpand * 9), PercentFontColor)
                    RefreshFontColor(RowExpand, 4 + (ColExpand * 9), PercentFontColor)
                    RefreshFontColor(RowExpand, 5 + (ColExpand * 9), PercentFontColor)
Skip2:
                    RefreshFontColor(RowExpand, 6 + (ColExpand * 9), PercentFontColor)
                    RefreshFontColor(RowExpand, 7 + (ColExpand * 9), VolumeFontColor)
                    RefreshFontColor(RowExpand, 8 + (ColExpand * 9), ArrowFontColor)
                    RefreshFontColor(RowExpand, 9 + (ColExpand * 9), PercentFontColor)

                    ' The previous trade's row goes back to the normal background before the new
                    ' row is highlighted.
                    bgColor = oProperty.BgColor
                    RefreshBgColor(ORowExpand, 1 + OColExpand, bgColor)
                    RefreshBgColor(ORowExpand, 2 + OColExpand, bgColor)
                    RefreshBgColor(ORowExpand, 3 + OColExpand, bgColor)
                    RefreshBgColor(ORowExpand, 4 + OColExpand, bgColor)
                    RefreshBgColor(ORowExpand, 5 + OColExpand, bgColor)
                    RefreshBgColor(ORowExpand, 6 + OColExpand, bgColor)
                    RefreshBgColor(ORowExpand, 7 + OColExpand, bgColor)
                    RefreshBgColor(ORowExpand, 8 + OColExpand, bgColor)
                    RefreshBgColor(ORowExpand, 9 + OColExpand, bgColor)


                    ' The newest trade is highlighted in DimGray.
                    bgColor = Color.DimGray
                    RefreshBgColor(RowExpand, 1 + (ColExpand * 9), bgColor)
                    RefreshBgColor(RowExpand, 2 + (ColExpand * 9), bgColor)
                    RefreshBgColor(RowExpand, 3 + (ColExpand * 9), bgColor)
                    RefreshBgColor(RowExpand, 4 + (ColExpand * 9), bgColor)
                    RefreshBgColor(RowExpand, 5 + (ColExpand * 9), bgColor)
                    RefreshBgColor(RowExpand, 6 + (ColExpand * 9), bgColor)
                    RefreshBgColor(RowExpand, 7 + (ColExpand * 9), bgColor)
                    RefreshBgColor(RowExpand, 8 + (ColExpand * 9), bgColor)
                    RefreshBgColor(RowExpand, 9 + (ColExpand * 9), bgColor)

                    ' Remembers this position so the next trade can clear its highlight, and a
                    ' merge can rewrite its volume and value.
                    ORowExpand = RowExpand
                    OColExpand = ColExpand * 9
                    ' Cursor advance. Example with Rows = 10 and ColumnExpand = 3: rows 2 to 10 of
                    ' block 0 fill first, then the cursor moves to row 2 of block 1. After the
                    ' last row of block 2 it wraps to row 2 of block 0.
                    If RowExpand < oGridList.Rows And ColExpand < oProperty.ColumnExpand Then
                        RowExpand = RowExpand + 1
                    ElseIf ColExpand = oProperty.ColumnExpand - 1 Then
                        ColExpand = 0
                        RowExpand = 2
                    Else
                        ColExpand = ColExpand + 1
                        RowExpand = 2
                    End If
                    ' The next position is blanked before it is used, so stale data from an
                    ' earlier pass does not show there.
                    RefreshTextMatrix(RowExpand, 1 + (ColExpand * 9), "")
                    RefreshTextMatrix(RowExpand, 2 + (ColExpand * 9), "")
                    RefreshTextMatrix(RowExpand, 3 + (ColExpand * 9), "")
                    RefreshTextMatrix(RowExpand, 4 + (ColExpand * 9), "")
                    RefreshTextMatrix(RowExpand, 5 + (ColExpand * 9), "")
                    RefreshTextMatrix(RowExpand, 6 + (ColExpand * 9), "")
                    RefreshTextMatrix(RowExpand, 7 + (ColExpand * 9), "")
                    RefreshTextMatrix(RowExpand, 8 + (ColExpand * 9), "")
                    RefreshTextMatrix(RowExpand, 9 + (ColExpand * 9), "")
                End If
            Else
                ' Merge Now
                GetDC()
                ' In the scrolling layout the merged trade is still in row 2, because no new row
                ' was pushed.
                If (oProperty.TickerType = TickerStyle.Ticker) AndAlso (oProperty.ModeDisplay = TickerStyle.Ticker) Then
                    RefreshTextMatrix(2, 4, objSymbolTicker.Vol)
                    RefreshTextMatrix(2, 5, objSymbolTicker.Val)
                Else
                    If oProperty.TickerType = TickerStyle.Ticker Then
                        oProperty.ColumnExpand = 1
                    End If
                    ' The cursor advanced after the previous trade was written, so the merged
                    ' volume and value are rewritten at that trade's saved position.
                    RefreshTextMatrix(ORowExpand, 4 + OColExpand, objSymbolTicker.Vol)
                    RefreshTextMatrix(ORowExpand, 5 + OColExpand, objSymbolTicker.Val)
                End If
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString & ", " & System.Reflection.MethodBase.GetCurrentMethod.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a cell's text only when it differs. With a settings control present, redrawing is
    ''' left to its timer; otherwise the cell is drawn at once with a fresh Graphics. Row and Col
    ''' are Byte, so indices must lie between 0 and 255, which limits how many column blocks can be
    ''' addressed.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal Row As Byte, ByVal Col As Byte, ByVal value As String)
        If oGridList.TextMatrix(Row, Col) <> value Then
            oGridList.TextMatrix(Row, Col) = value
            If oProperty IsNot Nothing Then
                oProperty.TimerStart()
            Else
                GetDC()
                oGridList.DrawCell(Row, Col, gDC)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as RefreshTextMatrix for the fore colour: only a changed colour is written and
    ''' leads to a timer start or an immediate redraw.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As Color)
        If oGridList.ForeColorMatrix(Row, Col) <> Color Then
            oGridList.ForeColorMatrix(Row, Col) = Color
            If oProperty IsNot Nothing Then
                oProperty.TimerStart()
            Else
                GetDC()
                oGridList.DrawCell(Row, Col, gDC)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for the back colour. AddData uses it for the highlight, so clearing the old row
    ''' and marking the new one touches only cells whose colour actually changes.
    ''' </summary>
    Public Sub RefreshBgColor(ByVal Row As Byte, ByVal Col As Byte, ByVal Color As Color)
        If oGridList.BackColorMatrix(Row, Col) <> Color Then
            oGridList.BackColorMatrix(Row, Col) = Color
            If oProperty IsNot Nothing Then
                oProperty.TimerStart()
            Else
                GetDC()
                oGridList.DrawCell(Row, Col, gDC)
            End If
        End If
    End Sub
End Class
