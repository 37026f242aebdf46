' Holds the data objects behind a multi-page fund price grid and the code that draws one fund into
' a row of a ucPriceFundMultiPage grid. clsSymbol carries a fund's NAV, previous NAV, change,
' returns, dividend and fact-sheet values together with its Row. AddDataToGrid writes these values
' straight into the control's oGridList matrices, while RefreshTextData pushes the same values
' through the control's Refresh calls. Colors come from the control's palette and are picked by
' sign or by comparing against the previous NAV. clsPagesCollection and clsListOfSymbols group
' symbols into pages with a current page and symbol, and clsATOATC picks the wording of the first
' clsTimeItem window that contains a given server time.
Imports System.Drawing.Drawing2D

#Region "Market Time"

''' <summary>
''' One named time window. GetStringATOATC reads StartTime, EndTime and Wording and compares the
''' times as HH:mm:ss text, so StartTime and EndTime must be strings that CDate can parse; the other
''' properties are only stored here.
''' </summary>
Public Class clsTimeItem

    Private strWording As String
    Private strStartTime As String
    Private strEndTime As String
    Private bResetPO As Boolean

    Private strPOPC As String
    Private bActive As Boolean
    Private strMarketStatus As String

    Private bClearPOPC As Boolean
    Private bDisplayBgColor As Boolean

    Public Property MarketStatus() As String
        Get
            Return strMarketStatus
        End Get
        Set(ByVal Value As String)
            strMarketStatus = Value
        End Set
    End Property

    Public Property DisplayBgColor() As Boolean
        Get
            Return bDisplayBgColor
        End Get
        Set(ByVal Value As Boolean)
            bDisplayBgColor = Value
        End Set
    End Property

    Public Property ClearPOPC() As Boolean
        Get
            Return bClearPOPC
        End Get
        Set(ByVal Value As Boolean)
            bClearPOPC = Value
        End Set
    End Property

    Public Property Active() As Boolean
        Get
            Return bActive
        End Get
        Set(ByVal Value As Boolean)
            bActive = Value
        End Set
    End Property

    Public Property POPC() As String
        Get
            Return strPOPC
        End Get
        Set(ByVal Value As String)
            strPOPC = Value
        End Set
    End Property

    Public Property ResetPO() As Boolean
        Get
            Return bResetPO
        End Get
        Set(ByVal Value As Boolean)
            bResetPO = Value
        End Set
    End Property

    Public Property EndTime() As String
        Get
            Return strEndTime
        End Get
        Set(ByVal Value As String)
            strEndTime = Value
        End Set
    End Property


    Public Property StartTime() As String
        Get
            Return strStartTime
        End Get
        Set(ByVal Value As String)
            strStartTime = Value
        End Set
    End Property

    Public Property Wording() As String
        Get
            Return strWording
        End Get
        Set(ByVal Value As String)
            strWording = Value
        End Set
    End Property

End Class

#End Region

#Region "PriceFund"


''' <summary>
''' Groups pages of symbols with a current page and symbol. The class only stores the three
''' references and does not check that ActivePage is in ListOfSymbols or that ActiveSymbol belongs
''' to ActivePage, so callers keep those in step.
''' </summary>
Public Class clsPagesCollection

    Private m_ListOfSymbols As New List(Of clsListOfSymbols)
    Private m_ActivePage As clsListOfSymbols
    Private m_ActiveSymbol As clsSymbol

    Public Property ActiveSymbol() As clsSymbol
        Get
            Return m_ActiveSymbol
        End Get
        Set(ByVal value As clsSymbol)
            m_ActiveSymbol = value
        End Set
    End Property

    Public Property ActivePage() As clsListOfSymbols
        Get
            Return m_ActivePage
        End Get
        Set(ByVal value As clsListOfSymbols)
            m_ActivePage = value
        End Set
    End Property


    Public Property ListOfSymbols() As List(Of clsListOfSymbols)
        Get
            Return m_ListOfSymbols
        End Get
        Set(ByVal value As List(Of clsListOfSymbols))
            m_ListOfSymbols = value
        End Set
    End Property

End Class


''' <summary>
''' One page of symbols, held both as a string-keyed dictionary and as an ordered list. Neither
''' member updates the other, so code that adds or removes a symbol must touch both; Dictionary.Add
''' throws on a duplicate key, while the list accepts duplicates.
''' </summary>
Public Class clsListOfSymbols

    Public ListOfSymbol As New Dictionary(Of String, clsSymbol)
    Private m_Symbols As New List(Of clsSymbol)

    Public Property Symbols() As List(Of clsSymbol)
        Get
            Return m_Symbols
        End Get
        Set(ByVal value As List(Of clsSymbol))
            m_Symbols = value
        End Set
    End Property

End Class

''' <summary>
''' One fund's values plus the grid Row it is drawn in. AddDataToGrid and RefreshTextData both read
''' these properties and write that Row of a ucPriceFundMultiPage, passing the Single Row as the
''' grid row index.
''' </summary>
Public Class clsSymbol

    Private sngRow As Single

    Private strSymbol As String = ""
    Private strFundType As String = ""

    Private strFullName As String = ""

    Private dbNav As Double = 0
    Private dbchg As Double = 0
    Private dbPChg As Double = 0
    Private dbreturn_1m As Double = 0
    Private dbreturn_1y As Double = 0

    Private strrisk_level As String = ""
    Private strDividend As String = ""
    Private strDate As String = ""
    ''' <summary>
    ''' Previous NAV. Both grid methods treat zero as missing: the change column then shows "N/A",
    ''' and the NAV and symbol cells get NoChgColor.
    ''' </summary>
    Private dbPreviusNav As Double = 0

    Private strProjectid As String = ""
    Private strUniqueid As String = ""
    Private strFundtypename As String = ""
    Private strFundtypeasset As String = ""
    Private blIsDividend As Boolean
    Private strFactSheet As String = ""

    Public Property FactSheet() As String
        Get
            Return strFactSheet
        End Get
        Set(ByVal Value As String)
            strFactSheet = Value
        End Set
    End Property

    Public Property IsDividend() As Boolean
        Get
            Return blIsDividend
        End Get
        Set(ByVal Value As Boolean)
            blIsDividend = Value
        End Set
    End Property

    Public Property FundTypeAsset() As String
        Get
            Return strFundtypeasset
        End Get
        Set(ByVal Value As String)
            strFundtypeasset = Value
        End Set
    End Property

    Public Property FullName() As String
        Get
            Return strFullName
        End Get
        Set(ByVal value As String)
            strFullName = value
        End Set
    End Property


    Public Property FundTypeName() As String
        Get
            Return strFundtypename
        End Get
        Set(ByVal Value As String)
            strFundtypename = Value
        End Set
    End Property


    Public Property Projectid() As String
        Get
            Return strProjectid
        End Get
        Set(ByVal Value As String)
            strProjectid = Value
        End Set
    End Property


    Public Property Uniqueid() As String
        Get
            Return strUniqueid
        End Get
        Set(ByVal Value As String)
            strUniqueid = Value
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

    Public Property FundType() As String
        Get
            Return strFundType
        End Get
        Set(ByVal Value As String)
            strFundType = Value
        End Set
    End Property


    ''' <summary>
    ''' The equality guard here and in the other Double setters only skips rewriting the same value;
    ''' nothing else happens either way.
    ''' </summary>
    Public Property Nav() As Double
        Get
            Return dbNav
        End Get
        Set(ByVal value As Double)
            If dbNav = value Then Exit Property
            dbNav = value
        End Set
    End Property


    Public Property chg() As Double
        Get
            Return dbchg
        End Get
        Set(ByVal value As Double)
            If dbchg = value Then Exit Property
            dbchg = value
        End Set
    End Property

    Public Property PChg() As Double
        Get
            Return dbPChg
        End Get
        Set(ByVal value As Double)
            If dbPChg = value Then Exit Property
            dbPChg = value
        End Set
    End Property

    Public Property return_1m() As Double
        Get
            Return dbreturn_1m
        End Get
        Set(ByVal value As Double)
            If dbreturn_1m = value Then Exit Property
            dbreturn_1m = value
        End Set
    End Property


    Public Property return_1y() As Double
        Get
            Return dbreturn_1y
        End Get
        Set(ByVal value As Double)
            If dbreturn_1y = value Then Exit Property
            dbreturn_1y = value
        End Set
    End Property

    Public Property risk_level() As String
        Get
            Return strrisk_level
        End Get
        Set(ByVal value As String)
            strrisk_level = value
        End Set
    End Property

    Public Property Dividend() As String
        Get
            Return strDividend
        End Get
        Set(ByVal Value As String)
            strDividend = Value
        End Set
    End Property

    Public Property [Date]() As String
        Get
            Return strDate
        End Get
        Set(ByVal Value As String)
            strDate = Value
        End Set
    End Property

    Public Property PreNav() As Double
        Get
            Return dbPreviusNav
        End Get
        Set(ByVal value As Double)
            If dbPreviusNav = value Then Exit Property
            dbPreviusNav = value
        End Set
    End Property

    Public Property Row() As Single
        Get
            Return sngRow
        End Get
        Set(ByVal value As Single)
            sngRow = value
        End Set
    End Property

    Public Sub SetVolume(ByVal wcPriceFund As ucPriceFundMultiPage)
        Try
        Catch ex As Exception
            mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub


    Private Sub SetUnderLineTextMatrix(ByVal wcPriceFund As ucPriceFundMultiPage, ByVal bRefreshText As Boolean)
        Try
            With wcPriceFund
                If Symbol <> "" Then
                End If
            End With
        Catch ex As Exception
            mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Recolors and rewrites every column of Row through the control's RefreshFontColor,
    ''' RefreshTextMatrix and RefreshTextUnderLineMatrix calls, using the same rules as
    ''' AddDataToGrid. Any exception is reported through DetectErrorMsg and stops the remaining
    ''' steps, so columns already written keep their new values.
    ''' </summary>
    Public Sub RefreshTextData(ByVal wcPriceFund As ucPriceFundMultiPage)
        Try
            ' A symbol with empty Symbol text never touches the grid.
            If Symbol = "" Then Exit Sub

            Call SetUnderLineTextMatrix(wcPriceFund, True)

            With wcPriceFund
                ' nav
                Dim nav_color As Color
                ' Both NAVs are rounded to four decimals with "###0.0000" before comparing, so
                ' PreNav 12.34561 and Nav 12.34559 both reach GetCompareColor as 12.3456. The
                ' format has no group separator, which lets CDbl read the previous value back.
                If Nav = 0 OrElse PreNav = 0 Then
                    nav_color = .NoChgColor
                Else
                    nav_color = .GetCompareColor(CDbl(PreNav.ToString("###0.0000")), Nav.ToString("###0.0000"))
                End If
                .RefreshFontColor(Row, enumPriceFundCol.Nav, nav_color)
                ' The Symbol cell takes the NAV color, so the fund code shows the same direction
                ' as its price.
                .RefreshFontColor(Row, enumPriceFundCol.Symbol, nav_color)


                ' chg
                Dim chg_1m_color As Color = .NoChgColor
                Dim chg_1y_color As Color = .NoChgColor

                ' Returns are colored by sign alone: 2.5 gives UpColor, -0.3 gives DownColor, and
                ' exactly 0 keeps NoChgColor.
                If return_1m > 0 Then
                    chg_1m_color = .UpColor
                ElseIf return_1m < 0 Then
                    chg_1m_color = .DownColor
                End If

                If return_1y > 0 Then
                    chg_1y_color = .UpColor
                ElseIf return_1y < 0 Then
                    chg_1y_color = .DownColor
                End If


                'pchg
                Dim chg_dbChg As Color
                Dim chg_dbPChg As Color

                ' Without a previous NAV, neither change value is colored. Otherwise a change of
                ' exactly 0 gives NoChgColor, and any other value goes to GetCompareColor against
                ' 0 after four-decimal rounding, so a chg of 0.00004 is sent as "0.0000" even
                ' though it passed the zero test.
                If PreNav = 0 Then
                    chg_dbChg = .NoChgColor
                    chg_dbPChg = .NoChgColor
                Else
                    If IsNumeric(chg) Then
                        If chg = 0 Then
                            chg_dbChg = .NoChgColor
                        Else
                            chg_dbChg = .GetCompareColor(0, chg.ToString("###0.0000"))
                        End If
                    Else
                        chg_dbChg = .NoChgColor
                    End If

                    If IsNumeric(PChg) Then
                        If PChg = 0 Then
                            chg_dbPChg = .NoChgColor
                        Else
                            chg_dbPChg = .GetCompareColor(0, PChg.ToString("###0.0000"))
                        End If
                    Else
                        chg_dbPChg = .NoChgColor
                    End If

                End If

                ' There is only one change column. ChgPChgStyle picks whether it shows the
                ' absolute or the percent change, and the same choice drives its color, text and
                ' underline below.
                If .ChgPChgStyle = enumChgPChg.Chg Then
                    .RefreshFontColor(Row, enumPriceFundCol.Chg, chg_dbChg)
                Else
                    .RefreshFontColor(Row, enumPriceFundCol.Chg, chg_dbPChg)
                End If

                ' NPY 
                Dim npy_dividend_color As Color
                ' A Dividend of "-" gets NoChgColor. Any other text, including the empty default,
                ' is colored UpColor or DownColor by IsDividend.
                If Dividend <> "-" Then
                    If IsDividend Then
                        npy_dividend_color = .UpColor
                    Else
                        npy_dividend_color = .DownColor
                    End If
                Else
                    npy_dividend_color = .NoChgColor
                End If

                .RefreshFontColor(Row, enumPriceFundCol.Dividend, npy_dividend_color)

                .RefreshTextMatrix(Row, enumPriceFundCol.Symbol, Symbol)


                .oGridList.TextUnderlineMatrix(Row, enumPriceFundCol.Nav) = True
                ' NAV is written as the raw Double, while the change value below is formatted with
                ' group separators and four decimals, so 1234.5 becomes "1,234.5000".
                .RefreshTextMatrix(Row, enumPriceFundCol.Nav, Nav)
                If .ChgPChgStyle = enumChgPChg.Chg Then
                    .oGridList.TextUnderlineMatrix(Row, enumPriceFundCol.Chg) = False
                    ' "N/A" replaces the number when PreNav is 0, matching the NoChgColor chosen
                    ' above.
                    If PreNav = 0 Then
                        .RefreshTextMatrix(Row, enumPriceFundCol.Chg, "N/A")
                    Else
                        .RefreshTextMatrix(Row, enumPriceFundCol.Chg, Format(chg, "#,##0.0000"))
                    End If
                Else
                    .oGridList.TextUnderlineMatrix(Row, enumPriceFundCol.Chg) = True
                    If PreNav = 0 Then
                        .RefreshTextMatrix(Row, enumPriceFundCol.Chg, "N/A")
                    Else
                        .RefreshTextMatrix(Row, enumPriceFundCol.Chg, Format(PChg, "#,##0.0000"))
                    End If
                End If


                Dim otherCol As Color = .NormalColor
                Dim ncColor As Color = .NormalColor
                .RefreshFontColor(Row, enumPriceFundCol.Fund_Type, otherCol)
                .RefreshFontColor(Row, enumPriceFundCol.FullName, otherCol)
                .RefreshFontColor(Row, enumPriceFundCol.RiskLevel, otherCol)
                .RefreshFontColor(Row, enumPriceFundCol.TimeStamp, .DateTimeColor)

                .RefreshFontColor(Row, enumPriceFundCol.Return_1m, chg_1m_color)
                .RefreshFontColor(Row, enumPriceFundCol.Return_1y, chg_1y_color)
                .RefreshFontColor(Row, enumPriceFundCol.NC, ncColor)


                .RefreshTextMatrix(Row, enumPriceFundCol.Fund_Type, FundTypeAsset)
                ' The FullName column is filled from FundTypeName, and the Fund_Type column from
                ' FundTypeAsset.
                .RefreshTextMatrix(Row, enumPriceFundCol.FullName, FundTypeName)
                ' Both returns are passed unformatted, unlike the change column.
                .RefreshTextMatrix(Row, enumPriceFundCol.Return_1m, return_1m)
                .RefreshTextMatrix(Row, enumPriceFundCol.Return_1y, return_1y)
                .RefreshTextMatrix(Row, enumPriceFundCol.RiskLevel, risk_level)
                .RefreshTextMatrix(Row, enumPriceFundCol.Dividend, Dividend)
                .RefreshTextMatrix(Row, enumPriceFundCol.TimeStamp, [Date])

                Dim IsFactsheet As Boolean = False
                ' A fact sheet counts as present only when it is neither empty nor "-". Then the
                ' NC column shows "Download" underlined; otherwise it shows "-" without underline.
                If FactSheet <> "" AndAlso FactSheet <> "-" Then
                    IsFactsheet = True
                    .RefreshTextMatrix(Row, enumPriceFundCol.NC, "Download")

                Else
                    .RefreshTextMatrix(Row, enumPriceFundCol.NC, "-")

                End If

                ' The underline flag is set on oGridList directly and is also passed through
                ' RefreshTextUnderLineMatrix.
                .oGridList.TextUnderlineMatrix(Row, enumPriceFundCol.NC) = IsFactsheet
                .RefreshTextUnderLineMatrix(Row, enumPriceFundCol.NC, IsFactsheet)

            End With

        Catch ex As Exception
            mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Fills Row by writing oGridList's ForeColorMatrix, TextMatrix and TextUnderlineMatrix
    ''' directly instead of through the control's Refresh methods. Its rules match RefreshTextData:
    ''' NAV is compared with PreNav, returns are colored by sign, the single change column is chosen
    ''' by ChgPChgStyle, the dividend color follows IsDividend, and NC follows FactSheet. Errors go
    ''' to DetectErrorMsg and leave earlier cells written.
    ''' </summary>
    Public Sub AddDataToGrid(ByVal wcPriceFund As ucPriceFundMultiPage)
        Try
            If Symbol = "" Then Exit Sub

            ' Passes False where RefreshTextData passes True.
            Call SetUnderLineTextMatrix(wcPriceFund, False)

            With wcPriceFund

                ' The rounded comparison is evaluated separately for the NAV and Symbol cells,
                ' giving both the same color.
                If Nav = 0 OrElse PreNav = 0 Then
                    .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Nav) = .NoChgColor
                    .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Symbol) = .NoChgColor
                Else
                    .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Nav) = .GetCompareColor(CDbl(PreNav.ToString("###0.0000")), Nav.ToString("###0.0000"))
                    .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Symbol) = .GetCompareColor(CDbl(PreNav.ToString("###0.0000")), Nav.ToString("###0.0000"))
                End If

                Dim chg_1m_color As Color = .NoChgColor
                Dim chg_1y_color As Color = .NoChgColor

                If return_1m > 0 Then
                    chg_1m_color = .UpColor
                ElseIf return_1m < 0 Then
                    chg_1m_color = .DownColor
                End If

                If return_1y > 0 Then
                    chg_1y_color = .UpColor
                ElseIf return_1y < 0 Then
                    chg_1y_color = .DownColor
                End If

                .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Return_1m) = chg_1m_color
                .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Return_1y) = chg_1y_color

                ' chg
                Dim chg_dbChg As Color
                Dim chg_dbPChg As Color

                ' Same change-color rule as RefreshTextData: PreNav 0 disables coloring, zero
                ' gives NoChgColor, and other values are compared with 0 at four decimals.
                If PreNav = 0 Then
                    chg_dbChg = .NoChgColor
                    chg_dbPChg = .NoChgColor
                Else
                    If IsNumeric(chg) Then
                        If chg = 0 Then
                            chg_dbChg = .NoChgColor
                        Else
                            chg_dbChg = .GetCompareColor(0, chg.ToString("###0.0000"))
                        End If
                    Else
                        chg_dbChg = .NoChgColor
                    End If

                    If IsNumeric(PChg) Then
                        If PChg = 0 Then
                            chg_dbPChg = .NoChgColor
                        Else
                            chg_dbPChg = .GetCompareColor(0, PChg.ToString("###0.0000"))
                        End If
                    Else
                        chg_dbPChg = .NoChgColor
                    End If

                End If

                If .ChgPChgStyle = enumChgPChg.Chg Then
                    .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Chg) = chg_dbChg
                Else
                    .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Chg) = chg_dbPChg
                End If

                Dim npy_dividend_color As Color
                If Dividend <> "-" Then
                    If IsDividend Then
                        npy_dividend_color = .UpColor
                    Else
                        npy_dividend_color = .DownColor
                    End If
                Else
                    npy_dividend_color = .NoChgColor
                End If
                .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Dividend) = npy_dividend_color

                If .ChgPChgStyle = enumChgPChg.Chg Then
                    .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Chg) = chg_dbChg
                Else
                    .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Chg) = chg_dbPChg
                End If

                .oGridList.TextMatrix(Row, enumPriceFundCol.Symbol) = Symbol
                .oGridList.TextUnderlineMatrix(Row, enumPriceFundCol.Nav) = True
                .oGridList.TextMatrix(Row, enumPriceFundCol.Nav) = Nav

                If .ChgPChgStyle = enumChgPChg.Chg Then
                    .oGridList.TextUnderlineMatrix(Row, enumPriceFundCol.Chg) = False
                    ' PreNav 0 shows "N/A" in place of the formatted change.
                    If PreNav = 0 Then
                        .oGridList.TextMatrix(Row, enumPriceFundCol.Chg) = "N/A"
                    Else
                        .oGridList.TextMatrix(Row, enumPriceFundCol.Chg) = Format(chg, "#,##0.0000")
                    End If
                Else
                    .oGridList.TextUnderlineMatrix(Row, enumPriceFundCol.Chg) = True
                    If PreNav = 0 Then
                        .oGridList.TextMatrix(Row, enumPriceFundCol.Chg) = "N/A"
                    Else
                        .oGridList.TextMatrix(Row, enumPriceFundCol.Chg) = Format(PChg, "#,##0.0000")
                    End If
                End If


                .oGridList.ForeColorMatrix(Row, enumPriceFundCol.NC) = .NormalColor

                .oGridList.ForeColorMatrix(Row, enumPriceFundCol.Fund_Type) = .NormalColor
                .oGridList.ForeColorMatrix(Row, enumPriceFundCol.FullName) = .NormalColor
                .oGridList.ForeColorMatrix(Row, enumPriceFundCol.RiskLevel) = .NormalColor
                .oGridList.ForeColorMatrix(Row, enumPriceFundCol.TimeStamp) = .DateTimeColor

                .oGridList.TextMatrix(Row, enumPriceFundCol.Return_1m) = Return_1m
                .oGridList.TextMatrix(Row, enumPriceFundCol.Return_1y) = Return_1y

                .oGridList.TextMatrix(Row, enumPriceFundCol.Fund_Type) = FundTypeAsset
                .oGridList.TextMatrix(Row, enumPriceFundCol.FullName) = FundTypeName
                .oGridList.TextMatrix(Row, enumPriceFundCol.RiskLevel) = risk_level
                .oGridList.TextMatrix(Row, enumPriceFundCol.Dividend) = Dividend

                ' [Date] is written as stored text; no date parsing happens here.
                .oGridList.TextMatrix(Row, enumPriceFundCol.TimeStamp) = [Date]


                If FactSheet <> "" AndAlso FactSheet <> "-" Then
                    .oGridList.TextMatrix(Row, enumPriceFundCol.NC) = "Download"
                    .oGridList.TextUnderlineMatrix(Row, enumPriceFundCol.NC) = True
                Else
                    .oGridList.TextMatrix(Row, enumPriceFundCol.NC) = "-"
                    .oGridList.TextUnderlineMatrix(Row, enumPriceFundCol.NC) = False
                End If
            End With

        Catch ex As Exception
            mdlFunctions.DetectErrorMsg(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString, ex, "")
        End Try
    End Sub


End Class


''' <summary>
''' Looks up the label for the current market phase from a list of clsTimeItem windows, which starts
''' empty and is filled by the caller.
''' </summary>
Public Class clsATOATC

    Public Sub New()

    End Sub

    Private oListTimeItem As New List(Of clsTimeItem)

    Public Property ListTimeItem() As List(Of clsTimeItem)
        Get
            Return oListTimeItem
        End Get
        Set(ByVal value As List(Of clsTimeItem))
            oListTimeItem = value
        End Set
    End Property


    ''' <summary>
    ''' Sets strRet to the Wording of the first window in ListTimeItem whose StartTime and EndTime
    ''' contain the server time, inclusive at both ends. Only the time of day counts, because the
    ''' HH:mm:ss format drops the date. strRet keeps whatever the caller passed when the server time
    ''' is empty or not a date, or when no window matches.
    ''' </summary>
    Public Sub GetStringATOATC(ByRef strRet As String, ByVal strTimeOfServer As String)
        Try
            If strTimeOfServer = "" OrElse Not IsDate(strTimeOfServer) Then Exit Sub

            For Each oItem As clsTimeItem In ListTimeItem
                ' Times are compared as zero-padded 24-hour strings, which sort the same as clock
                ' times: "09:55:00" lies between "09:30:00" and "10:00:00". A window whose end is
                ' earlier than its start, such as 23:00:00 to 01:00:00, cannot match any time.
                If CDate(strTimeOfServer).ToString("HH:mm:ss") >= CDate(oItem.StartTime).ToString("HH:mm:ss") Then
                    If CDate(strTimeOfServer).ToString("HH:mm:ss") <= CDate(oItem.EndTime).ToString("HH:mm:ss") Then
                        strRet = oItem.Wording
                        ' List order decides between overlapping windows.
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            ' A StartTime or EndTime that is not a date makes CDate throw. The rethrown exception
            ' carries only the original message text, prefixed with the class and method name.
            Throw New Exception("clsATOATC Sub GetStringATOATC " & ex.Message)
        End Try
    End Sub

End Class

#End Region
