' Keeps one fund's figures as plain properties and turns them into one row of the price board
' grid. Callers fill the properties and Row, then call RefreshTextData with the board control.
' RefreshTextData reads the colour settings and the ColumIDColumn name lookup from that control,
' then writes colour, text, alignment and underline into oGridList at that row. Row is the only
' link between an instance and its grid row, so it has to be set before RefreshTextData runs. An
' empty Symbol makes the refresh blank the row's text instead. GetSymbolType sorts the symbol into
' None or Fund by checking the arrIsFundSymbols list.
Imports TorneRel.Libraries.StockGridView
''' <summary>
''' Holds one fund's price, returns, fees and risk statistics, and paints that fund's row in the
''' price board grid through RefreshTextData.
''' </summary>
Public Class clsSymbol

#Region "Private"
    ''' <summary>
    ''' Grid row of this fund. The matrix calls take it as is, while the clearing loop in
    ''' RefreshTextData indexes Columns(i).Items with Row - 1, so Row must be at least 1 there.
    ''' </summary>
    Private sngRow As Integer
    ''' <summary>
    ''' An empty symbol makes RefreshTextData blank the row instead of filling it.
    ''' </summary>
    Private strSymbol As String = ""
    ''' <summary>
    ''' Starts empty, so a fresh instance shows "-" in colFactsheet with no underline until a real
    ''' value is set.
    ''' </summary>
    Private strFactSheet As String = ""
    ''' <summary>
    ''' Text fields start as "-", meaning no value. Several display rules test for that exact
    ''' string.
    ''' </summary>
    Private strFundType As String = "-"
    ''' <summary>
    ''' A NAV of 0, the default, keeps the NAV colour at NoChgColor in grid columns 1 and 4,
    ''' whatever PreNav holds.
    ''' </summary>
    Private dbNav As Double = 0
    ''' <summary>
    ''' Shown in col_chg. Its colour comes from the value rounded to four decimals, not from the raw
    ''' Double.
    ''' </summary>
    Private dbchg As Double = 0
    ''' <summary>
    ''' Shown in col_pchg. It is coloured by the same four-decimal rule as dbchg, but from its own
    ''' value.
    ''' </summary>
    Private dbPChg As Double = 0
    ''' <summary>
    ''' Shown in col_return_1m. Its colour comes from the sign alone and is read straight from this
    ''' field rather than through the property.
    ''' </summary>
    Private dbreturn_1m As Double = 0
    ''' <summary>
    ''' Same sign rule as dbreturn_1m, applied to col_return_1y.
    ''' </summary>
    Private dbreturn_1y As Double = 0
    Private strrisk_level As String = "-"
    ''' <summary>
    ''' "-" here gives NoChgColor in the dividend column. Any other text is coloured by IsDividend.
    ''' </summary>
    Private strDividend As String = "-"
    ''' <summary>
    ''' The default "-" is written to col_Date as it is. Only an empty string makes RefreshTextData
    ''' skip its second Date write.
    ''' </summary>
    Private strDate As String = "-"
    ''' <summary>
    ''' Written to col_fundasset in NormalColor. The alignment of that cell is chosen in a step that
    ''' tests strAssetManagement, not this field.
    ''' </summary>
    Private strFundAsset As String = "-"
    ''' <summary>
    ''' Shown in col_AssetManagement. RefreshTextData sets no colour and no alignment of its own for
    ''' that column.
    ''' </summary>
    Private strAssetManagement As String = "-"

    ''' <summary>
    ''' Period returns stay 0 until set, and 0 is shown in NoChgColor.
    ''' </summary>
    Private dcReturnPer1W As Decimal
    Private dcReturnPer3M As Decimal
    Private dcReturnPer6M As Decimal
    Private dcReturnPerYTD As Decimal
    Private dcReturnPer3Y As Decimal
    Private dcReturnPer5Y As Decimal
    Private dcReturnPer10Y As Decimal
    Private dcReturnPerMax As Decimal
    ''' <summary>
    ''' Held for callers through FullName. RefreshTextData writes it to no cell.
    ''' </summary>
    Private strFullName As String = ""

    ''' <summary>
    ''' Baseline for the NAV colour. It goes to GetCompareColor as the first value, with Nav as the
    ''' second.
    ''' </summary>
    Private dbPreviusNav As Double = 0
    ''' <summary>
    ''' Projectid and Uniqueid are stored and returned through their properties. Nothing else in
    ''' this class reads them.
    ''' </summary>
    Private strProjectid As String = ""
    Private strUniqueid As String = ""
    ''' <summary>
    ''' Defaults to False, so a dividend text set without this flag shows in DownColor.
    ''' </summary>
    Private blIsDividend As Boolean = False
    ''' <summary>
    ''' Starts as "", not "-", so for a new instance the "-" test on it in RefreshTextData takes its
    ''' Else branch. Its text goes to col_fundtypename.
    ''' </summary>
    Private strFundtypename As String = ""
    ''' <summary>
    ''' Stored and returned through FundTypeAsset only. RefreshTextData does not show it.
    ''' </summary>
    Private strFundtypeasset As String = ""


    ''' <summary>
    ''' Fee fields may hold a number or free text. Only text that IsNumeric accepts is right-aligned
    ''' in the grid.
    ''' </summary>
    Private strFrontendFeeFactSheet As String = "-"
    Private strBackendFeeFactSheet As String = "-"
    Private strSwitchingInFactSheet As String = "-"
    Private strSwitchingOutFactSheet As String = "-"
    Private strManagementFeeFactSheet As String = "-"
    Private strTotalFeeFactSheet As String = "-"
    ''' <summary>
    ''' Risk statistics default to 0 and then display as 0.00000.
    ''' </summary>
    Private dcUpCapture As Decimal
    Private dcExcessReturn As Decimal
    Private dcSkewness As Decimal
    Private dcStandardDeviation As Decimal
    Private dcDownsideDeviation As Decimal
    Private dcRSquare As Decimal
    Private dcBeta As Decimal
    Private dcDownCapture As Decimal
    Private dcPainRatio As Decimal
    Private dcMaximumDrawdown As Decimal
    Private dcKurtosis As Decimal
    Private dcValueAtRisk As Decimal
    Private dcSharpRatio As Decimal
    Private dcSortinoRatio As Decimal
    Private dcOmega As Decimal
    Private dcAlpha As Decimal
    Private dcInformationRatio As Decimal
    Private dcPainIndex As Decimal
    ''' <summary>
    ''' Actual fees start as "-" like the fact sheet fees, so their cells stay left-aligned until a
    ''' string that IsNumeric accepts is set.
    ''' </summary>
    Private strFrontendFeeActual As String = "-"
    Private strBackendFeeActual As String = "-"
    Private strSwitchingInActual As String = "-"
    Private strSwitchingOutActual As String = "-"
    Private strManagementFeeActual As String = "-"
    Private strTotalFeeActual As String = "-"
#End Region

#Region "Property"

    ''' <summary>
    ''' Like every property here, setting this changes only the stored field. The grid shows the new
    ''' value only after the next RefreshTextData call.
    ''' </summary>
    Public Property FundAsset As String
        Get
            Return strFundAsset

        End Get
        Set(ByVal value As String)
            strFundAsset = value
        End Set
    End Property
    Public Property AssetManagement As String
        Get
            Return strAssetManagement

        End Get
        Set(ByVal value As String)
            strAssetManagement = value
        End Set
    End Property
    ''' <summary>
    ''' The sign picks the colour of col_Return_1W. For example, 0.25 gives UpColor, -0.25 gives
    ''' DownColor and 0 gives NoChgColor.
    ''' </summary>
    Public Property ReturnPer1W As Decimal
        Get
            Return dcReturnPer1W

        End Get
        Set(ByVal value As Decimal)
            dcReturnPer1W = value
        End Set
    End Property
    Public Property ReturnPer3M As Decimal
        Get
            Return dcReturnPer3M

        End Get
        Set(ByVal value As Decimal)
            dcReturnPer3M = value
        End Set
    End Property
    Public Property ReturnPer6M As Decimal
        Get
            Return dcReturnPer6M

        End Get
        Set(ByVal value As Decimal)
            dcReturnPer6M = value
        End Set
    End Property
    ''' <summary>
    ''' Shown in col_return_ytd. It is compared as a Decimal, so no rounding step sits between the
    ''' value and its colour.
    ''' </summary>
    Public Property ReturnPerYTD As Decimal
        Get
            Return dcReturnPerYTD

        End Get
        Set(ByVal value As Decimal)
            dcReturnPerYTD = value
        End Set
    End Property
    Public Property ReturnPer3Y As Decimal
        Get
            Return dcReturnPer3Y

        End Get
        Set(ByVal value As Decimal)
            dcReturnPer3Y = value
        End Set
    End Property
    Public Property ReturnPer5Y As Decimal
        Get
            Return dcReturnPer5Y

        End Get
        Set(ByVal value As Decimal)
            dcReturnPer5Y = value
        End Set
    End Property

    Public Property ReturnPer10Y As Decimal
        Get
            Return dcReturnPer10Y

        End Get
        Set(ByVal value As Decimal)
            dcReturnPer10Y = value
        End Set
    End Property
    ''' <summary>
    ''' Shown in col_return_max and coloured by sign, like the other period returns.
    ''' </summary>
    Public Property ReturnPerMax As Decimal
        Get
            Return dcReturnPerMax

        End Get
        Set(ByVal value As Decimal)
            dcReturnPerMax = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a string, so values that IsNumeric rejects, such as "-", can still be shown. Such
    ''' text stays left-aligned in colFrontendFeeActual.
    ''' </summary>
    Public Property FrontendFeeActual As String
        Get
            Return strFrontendFeeActual

        End Get
        Set(ByVal value As String)
            strFrontendFeeActual = value
        End Set
    End Property
    Public Property BackendFeeActual As String
        Get
            Return strBackendFeeActual

        End Get
        Set(ByVal value As String)
            strBackendFeeActual = value
        End Set
    End Property
    Public Property SwitchingInActual As String
        Get
            Return strSwitchingInActual

        End Get
        Set(ByVal value As String)
            strSwitchingInActual = value
        End Set
    End Property
    Public Property SwitchingOutActual As String
        Get
            Return strSwitchingOutActual

        End Get
        Set(ByVal value As String)
            strSwitchingOutActual = value
        End Set
    End Property
    Public Property ManagementFeeActual As String
        Get
            Return strManagementFeeActual

        End Get
        Set(ByVal value As String)
            strManagementFeeActual = value
        End Set
    End Property
    Public Property TotalFeeActual As String
        Get
            Return strTotalFeeActual

        End Get
        Set(ByVal value As String)
            strTotalFeeActual = value
        End Set
    End Property

    ''' <summary>
    ''' Shown in colUpCapture through the format "#,##0.00000", so 0.123456 displays as "0.12346".
    ''' </summary>
    Public Property UpCapture As Decimal
        Get
            Return dcUpCapture

        End Get
        Set(ByVal value As Decimal)
            dcUpCapture = value
        End Set
    End Property
    Public Property ExcessReturn As Decimal
        Get
            Return dcExcessReturn

        End Get
        Set(ByVal value As Decimal)
            dcExcessReturn = value
        End Set
    End Property

    Public Property Skewness As Decimal
        Get
            Return dcSkewness

        End Get
        Set(ByVal value As Decimal)
            dcSkewness = value
        End Set
    End Property
    Public Property StandardDeviation As Decimal
        Get
            Return dcStandardDeviation

        End Get
        Set(ByVal value As Decimal)
            dcStandardDeviation = value
        End Set
    End Property
    Public Property DownsideDeviation As Decimal
        Get
            Return dcDownsideDeviation

        End Get
        Set(ByVal value As Decimal)
            dcDownsideDeviation = value
        End Set
    End Property
    Public Property RSquare As Decimal
        Get
            Return dcRSquare

        End Get
        Set(ByVal value As Decimal)
            dcRSquare = value
        End Set
    End Property
    Public Property Beta As Decimal
        Get
            Return dcBeta

        End Get
        Set(ByVal value As Decimal)
            dcBeta = value
        End Set
    End Property
    Public Property DownCapture As Decimal
        Get
            Return dcDownCapture

        End Get
        Set(ByVal value As Decimal)
            dcDownCapture = value
        End Set
    End Property
    Public Property PainRatio As Decimal
        Get
            Return dcPainRatio

        End Get
        Set(ByVal value As Decimal)
            dcPainRatio = value
        End Set
    End Property
    Public Property MaximumDrawdown As Decimal
        Get
            Return dcMaximumDrawdown

        End Get
        Set(ByVal value As Decimal)
            dcMaximumDrawdown = value
        End Set
    End Property
    Public Property Kurtosis As Decimal
        Get
            Return dcKurtosis

        End Get
        Set(ByVal value As Decimal)
            dcKurtosis = value
        End Set
    End Property

    ''' <summary>
    ''' Written to colSharpRatio. The property, field and column lookup share this spelling, so a
    ''' rename has to change all three together.
    ''' </summary>
    Public Property SharpRatio As Decimal
        Get
            Return dcSharpRatio

        End Get
        Set(ByVal value As Decimal)
            dcSharpRatio = value
        End Set
    End Property
    Public Property SortinoRatio As Decimal
        Get
            Return dcSortinoRatio

        End Get
        Set(ByVal value As Decimal)
            dcSortinoRatio = value
        End Set
    End Property

    Public Property Alpha As Decimal
        Get
            Return dcAlpha

        End Get
        Set(ByVal value As Decimal)
            dcAlpha = value
        End Set
    End Property
    Public Property InformationRatio As Decimal
        Get
            Return dcInformationRatio

        End Get
        Set(ByVal value As Decimal)
            dcInformationRatio = value
        End Set
    End Property
    Public Property PainIndex As Decimal
        Get
            Return dcPainIndex

        End Get
        Set(ByVal value As Decimal)
            dcPainIndex = value
        End Set
    End Property
    Public Property Omega As Decimal
        Get
            Return dcOmega

        End Get
        Set(ByVal value As Decimal)
            dcOmega = value
        End Set
    End Property


    ''' <summary>
    ''' Shown in colValueAtRisk with the same five-decimal format as the other risk statistics.
    ''' </summary>
    Public Property ValueAtRisk As Decimal
        Get
            Return dcValueAtRisk

        End Get
        Set(ByVal value As Decimal)
            dcValueAtRisk = value
        End Set
    End Property

    Public Property FrontendFeeFactSheet As String
        Get
            Return strFrontendFeeFactSheet

        End Get
        Set(ByVal value As String)
            strFrontendFeeFactSheet = value
        End Set
    End Property
    Public Property BackendFeeFactSheet As String
        Get
            Return strBackendFeeFactSheet

        End Get
        Set(ByVal value As String)
            strBackendFeeFactSheet = value
        End Set
    End Property
    Public Property SwitchingInFactSheet As String
        Get
            Return strSwitchingInFactSheet

        End Get
        Set(ByVal value As String)
            strSwitchingInFactSheet = value
        End Set
    End Property
    Public Property SwitchingOutFactSheet As String
        Get
            Return strSwitchingOutFactSheet

        End Get
        Set(ByVal value As String)
            strSwitchingOutFactSheet = value
        End Set
    End Property
    ''' <summary>
    ''' This value goes to col_feefact, while the total goes to col_totfact. The column names do not
    ''' follow the property names.
    ''' </summary>
    Public Property ManagementFeeFactSheet As String
        Get
            Return strManagementFeeFactSheet

        End Get
        Set(ByVal value As String)
            strManagementFeeFactSheet = value
        End Set
    End Property
    Public Property TotalFeeFactSheet As String
        Get
            Return strTotalFeeFactSheet

        End Get
        Set(ByVal value As String)
            strTotalFeeFactSheet = value
        End Set
    End Property


    Public Property IsDividend As Boolean
        Get
            Return blIsDividend

        End Get
        Set(ByVal value As Boolean)
            blIsDividend = value
        End Set
    End Property
    Public Property FundTypeAsset As String
        Get
            Return strFundtypeasset

        End Get
        Set(ByVal value As String)
            strFundtypeasset = value
        End Set
    End Property

    Public Property FullName As String
        Get
            Return strFullName

        End Get
        Set(ByVal value As String)
            strFullName = value
        End Set
    End Property

    ''' <summary>
    ''' Shown in col_fundtypename with NormalColor and left alignment.
    ''' </summary>
    Public Property FundTypeName As String
        Get
            Return strFundtypename

        End Get
        Set(ByVal value As String)
            strFundtypename = value
        End Set
    End Property
    Public Property Projectid As String
        Get
            Return strProjectid

        End Get
        Set(ByVal value As String)
            strProjectid = value
        End Set
    End Property
    Public Property Uniqueid As String
        Get
            Return strUniqueid

        End Get
        Set(ByVal value As String)
            strUniqueid = value
        End Set
    End Property
    ''' <summary>
    ''' Read by GetSymbolType to choose None or Fund. It is written to col_Symbol twice on each full
    ''' refresh.
    ''' </summary>
    Public Property Symbol As String
        Get
            Return strSymbol

        End Get
        Set(ByVal value As String)
            strSymbol = value
        End Set
    End Property

    Public Property FactSheet As String
        Get
            Return strFactSheet

        End Get
        Set(ByVal value As String)
            strFactSheet = value
        End Set
    End Property

    ''' <summary>
    ''' Shown in col_fundtype. RefreshTextData sets no colour for that column.
    ''' </summary>
    Public Property FundType As String
        Get
            Return strFundType

        End Get
        Set(ByVal value As String)
            strFundType = value
        End Set
    End Property

    ''' <summary>
    ''' Painted into grid columns 1 and 4 by fixed index, and into col_nav by name.
    ''' </summary>
    Public Property Nav As Double
        Get
            Return dbNav
        End Get
        Set(ByVal Value As Double)
            ' No event or side effect follows the assignment, so the inequality test only skips
            ' rewriting an equal value. NaN never equals itself, so it is always stored.
            If dbNav <> Value Then
                dbNav = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' After rounding to four decimals, the sign picks col_chg's colour. For example, 0.00012
    ''' rounds to "0.0001" and shows UpColor.
    ''' </summary>
    Public Property chg As Double
        Get
            Return dbchg
        End Get
        Set(ByVal Value As Double)
            If dbchg <> Value Then
                dbchg = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Coloured like chg but from its own value, and shown in col_pchg. For example, -0.00004
    ''' rounds to zero and shows NoChgColor.
    ''' </summary>
    Public Property PChg As Double
        Get
            Return dbPChg
        End Get
        Set(ByVal Value As Double)
            If dbPChg <> Value Then
                dbPChg = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The sign alone picks col_return_1m's colour, with no rounding, so -0.00001 already shows
    ''' DownColor.
    ''' </summary>
    Public Property return_1m As Double
        Get
            Return dbreturn_1m
        End Get
        Set(ByVal Value As Double)
            If dbreturn_1m <> Value Then
                dbreturn_1m = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Feeds col_return_1y through the same unrounded sign rule.
    ''' </summary>
    Public Property return_1y As Double
        Get
            Return dbreturn_1y
        End Get
        Set(ByVal Value As Double)
            If dbreturn_1y <> Value Then
                dbreturn_1y = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Written to the grid unchanged, with no formatting or colour rule.
    ''' </summary>
    Public Property risk_level As String
        Get
            Return strrisk_level
        End Get
        Set(ByVal Value As String)
            strrisk_level = Value
        End Set
    End Property

    ''' <summary>
    ''' Any text other than "-", including "", counts as dividend information for the colour test
    ''' and so takes UpColor or DownColor.
    ''' </summary>
    Public Property Dividend As String
        Get
            Return strDividend

        End Get
        Set(ByVal value As String)
            strDividend = value
        End Set
    End Property

    ''' <summary>
    ''' Bracketed because Date is a Visual Basic keyword. The value is kept and shown as plain text.
    ''' </summary>
    Public Property [Date] As String
        Get
            Return strDate

        End Get
        Set(ByVal value As String)
            strDate = value
        End Set
    End Property
    Public Property PreNav As Double
        Get
            Return dbPreviusNav
        End Get
        Set(ByVal Value As Double)
            ' A PreNav of 0 stops Nav from being coloured against it in RefreshTextData.
            If dbPreviusNav <> Value Then
                dbPreviusNav = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Plain setter with no range check. Two instances given the same Row write into the same grid
    ''' row, and whichever refreshes last decides the cells they both write.
    ''' </summary>
    Public Property Row As Integer
        Get
            Return sngRow
        End Get
        Set(ByVal Value As Integer)
            sngRow = Value
        End Set
    End Property

#End Region

#Region "Methard"

    ''' <summary>
    ''' Returns None for an empty symbol and Fund when arrIsFundSymbols contains it. The result is
    ''' typed Object, so callers get a boxed enum value.
    ''' </summary>
    Private Function GetSymbolType() As Object
        Dim symbolType As enumSymbolType
        Try

            ' Visual Basic string equality treats Nothing as "", so a Nothing symbol also returns
            ' None.
            If Symbol = "" Then
                ' Returning here keeps an empty symbol from reaching the arrIsFundSymbols lookup.
                Return enumSymbolType.None
            End If
            ' Contains is called with the exact Symbol value, and a match returns Fund before the
            ' default return. If arrIsFundSymbols is Nothing, this line throws and the catch below
            ' handles it.
            If arrIsFundSymbols.Contains(Symbol) Then
                Return enumSymbolType.Fund
            End If
        Catch ex As Exception
            ' Errors are logged with the declaring type and method signature, then execution falls
            ' through to the default return below.
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")

        End Try
        ' Reached for a symbol not in arrIsFundSymbols or after an exception. It yields the zero
        ' value of enumSymbolType, because symbolType is never assigned.
        Return symbolType
    End Function
    ''' <summary>
    ''' Writes colours, text, alignment and underlines for this fund's row in wcPriceSet.oGridList.
    ''' With no symbol it only blanks the row's text.
    ''' </summary>
    Public Sub RefreshTextData(ByVal wcPriceSet As ucPriceFundAdvance)
        ' Both the painting branch and the blanking branch run inside this one Try.
        Try

            ' Nothing also counts as empty here, because Visual Basic string comparison treats it
            ' as "".
            If Symbol <> "" Then

                ' Inside this block, members that start with a dot, such as NoChgColor,
                ' ColumIDColumn and oGridList, all belong to wcPriceSet. A Nothing wcPriceSet
                ' therefore fails at the first such member, and the error is logged.
                With wcPriceSet
                    ' Declared without a value. Both branches of the next If assign it before it
                    ' is used.
                    Dim DForeColorNav As Color
                    ' With no previous or current NAV there is no baseline, so the colour stays
                    ' neutral instead of showing a rise or fall from zero.
                    If Nav = 0 OrElse PreNav = 0 Then
                        DForeColorNav = .NoChgColor

                    Else
                        ' Both values go to GetCompareColor as four-decimal strings, so changes
                        ' that round away look unchanged. For example, PreNav 10.12344 and Nav
                        ' 10.12341 both become "10.1234".
                        DForeColorNav = .GetCompareColor(PreNav.ToString("###0.0000"), Nav.ToString("###0.0000"))


                    End If
                    ' These two cells are addressed by fixed column index, not by name through
                    ' ColumIDColumn. Reordering the grid columns needs these indexes changed too.
                    .oGridList.ForeColorMatrix(Row, 1) = DForeColorNav
                    ' Column 4 gets the same NAV colour as column 1.
                    .oGridList.ForeColorMatrix(Row, 4) = DForeColorNav

                    ' Each of these ten colours is reassigned by an If block that ends in an Else,
                    ' so the NoChgColor starting value is always overwritten.
                    Dim DForeColorreturn_1m As Color = .NoChgColor
                    Dim DForeColorreturn_1y As Color = .NoChgColor
                    Dim DForeColorreturn_1W As Color = .NoChgColor
                    Dim DForeColorreturn_3M As Color = .NoChgColor
                    Dim DForeColorreturn_6M As Color = .NoChgColor
                    Dim DForeColorreturn_3Y As Color = .NoChgColor
                    Dim DForeColorreturn_5Y As Color = .NoChgColor
                    Dim DForeColorreturn_10Y As Color = .NoChgColor
                    Dim DForeColorreturn_Max As Color = .NoChgColor
                    Dim DForeColorreturn_Ytd As Color = .NoChgColor


                    ' Returns are compared unrounded, so 0.00001 already shows UpColor. The chg
                    ' and PChg columns below round to four decimals first.
                    If dbreturn_1m > 0 Then
                        ' The field is read directly rather than through return_1m. Both give the
                        ' same stored value.
                        DForeColorreturn_1m = .UpColor

                    ElseIf dbreturn_1m < 0 Then
                        DForeColorreturn_1m = .DownColor
                    Else
                        DForeColorreturn_1m = .NoChgColor
                    End If

                    If dbreturn_1y > 0 Then
                        DForeColorreturn_1y = .UpColor

                    ElseIf dbreturn_1y < 0 Then
                        DForeColorreturn_1y = .DownColor
                    Else
                        DForeColorreturn_1y = .NoChgColor
                    End If
                    ' Decimal fields are compared exactly, so 0.0001 shows UpColor and only an
                    ' exact 0 gives NoChgColor.
                    If dcReturnPer1W > 0 Then
                        DForeColorreturn_1W = .UpColor

                    ElseIf dcReturnPer1W < 0 Then
                        DForeColorreturn_1W = .DownColor
                    Else
                        DForeColorreturn_1W = .NoChgColor
                    End If


                    If dcReturnPer3M > 0 Then
                        DForeColorreturn_3M = .UpColor

                    ElseIf dcReturnPer3M < 0 Then
                        DForeColorreturn_3M = .DownColor
                    Else
                        DForeColorreturn_3M = .NoChgColor
                    End If


                    If dcReturnPer6M > 0 Then
                        DForeColorreturn_6M = .UpColor

                    ElseIf dcReturnPer6M < 0 Then
                        DForeColorreturn_6M = .DownColor
                    Else
                        DForeColorreturn_6M = .NoChgColor
                    End If
                    ' The 3-year, 5-year, 10-year, max and year-to-date blocks repeat the same
                    ' three-way sign test. Each uses its own field and its own colour variable, so
                    ' their order does not change the result.
                    If dcReturnPer3Y > 0 Then
                        DForeColorreturn_3Y = .UpColor

                    ElseIf dcReturnPer3Y < 0 Then
                        DForeColorreturn_3Y = .DownColor
                    Else
                        DForeColorreturn_3Y = .NoChgColor
                    End If
                    If dcReturnPer5Y > 0 Then
                        DForeColorreturn_5Y = .UpColor

                    ElseIf dcReturnPer5Y < 0 Then
                        DForeColorreturn_5Y = .DownColor
                    Else
                        DForeColorreturn_5Y = .NoChgColor
                    End If
                    If dcReturnPer10Y > 0 Then
                        DForeColorreturn_10Y = .UpColor

                    ElseIf dcReturnPer10Y < 0 Then
                        DForeColorreturn_10Y = .DownColor
                    Else
                        DForeColorreturn_10Y = .NoChgColor
                    End If
                    If dcReturnPerMax > 0 Then
                        DForeColorreturn_Max = .UpColor

                    ElseIf dcReturnPerMax < 0 Then
                        DForeColorreturn_Max = .DownColor
                    Else
                        DForeColorreturn_Max = .NoChgColor
                    End If
                    If dcReturnPerYTD > 0 Then
                        DForeColorreturn_Ytd = .UpColor

                    ElseIf dcReturnPerYTD < 0 Then
                        DForeColorreturn_Ytd = .DownColor
                    Else
                        DForeColorreturn_Ytd = .NoChgColor
                    End If
                    ' Colours are set here and the text further down. Both refer to columns by
                    ' name, so a renamed column must change in both places.
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_return_1m")) = DForeColorreturn_1m
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_return_1y")) = DForeColorreturn_1y
                    ' The 1-week column is spelled col_Return_1W, with a capital R, here and in
                    ' its text write below. Both lookups have to keep the same spelling.
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_Return_1W")) = DForeColorreturn_1W
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_return_3m")) = DForeColorreturn_3M
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_return_6m")) = DForeColorreturn_6M
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_return_3y")) = DForeColorreturn_3Y
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_return_5y")) = DForeColorreturn_5Y
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_return_10y")) = DForeColorreturn_10Y
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_return_max")) = DForeColorreturn_Max
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_return_ytd")) = DForeColorreturn_Ytd

                    ' Built from chg and written to col_chg, despite the variable name.
                    Dim DForeColorPChg As Color
                    ' chg is a Double, which IsNumeric accepts, so the rounding path that follows
                    ' decides the colour.
                    If IsNumeric(chg) Then
                        Dim dOut1 As Double
                        ' Rounds through a four-decimal string so tiny moves count as no change.
                        ' For example, chg 0.00003 gives "0.0000", which is 0 and NoChgColor,
                        ' while -0.00006 gives "-0.0001" and DownColor. ToString and CDbl both use
                        ' the current culture, so the round trip parses back.
                        dOut1 = CDbl(chg.ToString("###0.0000"))
                        ' A small negative value can round to a negative zero. CDbl then gives -0,
                        ' which compares equal to 0, so the cell still shows NoChgColor.
                        If dOut1 = 0 Then
                            DForeColorPChg = .NoChgColor

                        ElseIf dOut1 > 0 Then
                            DForeColorPChg = .UpColor

                        Else
                            DForeColorPChg = .DownColor

                        End If
                    Else
                        DForeColorPChg = .NoChgColor

                    End If
                    ' Built from PChg and written to col_pchg, despite the variable name. It uses
                    ' the same four-decimal rounding as above.
                    Dim DForeColorchg As Color
                    ' PChg is also a Double, so the same rounding path decides col_pchg's colour.
                    ' For example, 1.23456 becomes "1.2346" and shows UpColor.
                    If IsNumeric(PChg) Then
                        Dim dOut1 As Double
                        dOut1 = CDbl(PChg.ToString("###0.0000"))
                        If dOut1 = 0 Then
                            DForeColorchg = .NoChgColor

                        ElseIf dOut1 > 0 Then
                            DForeColorchg = .UpColor

                        Else
                            DForeColorchg = .DownColor

                        End If
                    Else
                        DForeColorchg = .NoChgColor

                    End If
                    ' col_chg gets the colour built from chg, and col_pchg gets the colour built
                    ' from PChg. This matches the text written to those columns later.
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_chg")) = DForeColorPChg
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_pchg")) = DForeColorchg
                    ' Identity and date columns keep fixed colours whatever the price did.
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_Symbol")) = .NormalColor
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_fundtypename")) = .NormalColor
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_fundasset")) = .NormalColor


                    ' The date cell uses DateTimeColor, the only place in the row where that
                    ' colour is applied.
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_Date")) = .DateTimeColor
                    ' colFactsheet stays NormalColor whether it shows Download or "-". Only its
                    ' underline changes.
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colFactsheet")) = .NormalColor

                    Dim DForeColorDividend As Color
                    ' The placeholder "-" means no dividend information. Any other text shows
                    ' UpColor or DownColor from the IsDividend flag, not from the text itself.
                    If Dividend <> "-" Then
                        If IsDividend = True Then
                            DForeColorDividend = .UpColor
                        Else
                            DForeColorDividend = .DownColor
                        End If
                    Else
                        DForeColorDividend = .NoChgColor
                    End If

                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_dividend")) = DForeColorDividend
                    ' All risk statistics share ValueColor whatever their sign, unlike the returns
                    ' above.
                    Dim DForeColorAdvance As Color = .ValueColor
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colUpCapture")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colExcessReturn")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colSkewness")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colStandardDeviation")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colDownsideDeviation")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colRSquare")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colBeta")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colDownCapture")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colPainRatio")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colMaximumDrawdown")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colKurtosis")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colValueAtRisk")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colSharpRatio")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colSortinoRatio")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colOmega")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colAlpha")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colInformationRatio")) = DForeColorAdvance
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colPainIndex")) = DForeColorAdvance

                    ' Fee columns always use NormalColor. Only their alignment depends on content.
                    Dim DForeColorFee As Color = .NormalColor
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_fefact")) = DForeColorFee
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_bafact")) = DForeColorFee
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_swifact")) = DForeColorFee
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_swofact")) = DForeColorFee
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_feefact")) = DForeColorFee
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("col_totfact")) = DForeColorFee

                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colFrontendFeeActual")) = DForeColorFee
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colBackendFeeActual")) = DForeColorFee
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colSwitchingInActual")) = DForeColorFee
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colSwitchingOutActual")) = DForeColorFee
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colManagementFeeActual")) = DForeColorFee
                    .oGridList.ForeColorMatrix(Row, .ColumIDColumn("colTotalFeeActual")) = DForeColorFee


                    ' col_Symbol is written here and again after the alignment steps, with the
                    ' same value both times.
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_Symbol")) = Symbol
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_fundasset")) = FundAsset
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_fundtype")) = FundType
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_AssetManagement")) = AssetManagement

                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_fundtypename")) = FundTypeName
                    ' NAV, returns and changes are passed as raw numbers with no fixed number of
                    ' decimals. Only the risk statistics below go through a fixed format.
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_nav")) = Nav
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_return_1m")) = return_1m
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_return_1y")) = return_1y
                    ' Dividend goes in as stored, so the "-" placeholder appears literally.
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_dividend")) = Dividend
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_risk_level")) = risk_level
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_Date")) = [Date]
                    ' The text follows the same mapping as the colours: PChg goes to col_pchg and
                    ' chg goes to col_chg.
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_pchg")) = PChg
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_chg")) = chg
                    ' The period return texts use the same column names as their colour writes
                    ' above.
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_Return_1W")) = ReturnPer1W
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_return_3m")) = ReturnPer3M
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_return_3y")) = ReturnPer3Y
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_return_5y")) = ReturnPer5Y
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_return_10y")) = ReturnPer10Y
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_return_max")) = ReturnPerMax
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_return_ytd")) = ReturnPerYTD
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_return_6m")) = ReturnPer6M

                    ' Fact sheet fees are written as the stored strings, so the "-" default
                    ' appears as it is.
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_fefact")) = FrontendFeeFactSheet
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_bafact")) = BackendFeeFactSheet
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_swifact")) = SwitchingInFactSheet
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_swofact")) = SwitchingOutFactSheet
                    ' The management fee fact sheet value goes to col_feefact.
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_feefact")) = ManagementFeeFactSheet
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_totfact")) = TotalFeeFactSheet

                    ' Actual fees go to columns named after their properties with a col prefix.
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colFrontendFeeActual")) = FrontendFeeActual
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colBackendFeeActual")) = BackendFeeActual
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colSwitchingInActual")) = SwitchingInActual
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colSwitchingOutActual")) = SwitchingOutActual
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colManagementFeeActual")) = ManagementFeeActual
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colTotalFeeActual")) = TotalFeeActual

                    ' Five decimals with group separators, following the current culture. For
                    ' example, 1234.5 shows as "1,234.50000" and the default 0 as "0.00000".
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colUpCapture")) = Format(UpCapture, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colExcessReturn")) = Format(ExcessReturn, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colSkewness")) = Format(Skewness, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colStandardDeviation")) = Format(StandardDeviation, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colDownsideDeviation")) = Format(DownsideDeviation, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colRSquare")) = Format(RSquare, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colBeta")) = Format(Beta, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colDownCapture")) = Format(DownCapture, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colPainRatio")) = Format(PainRatio, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colMaximumDrawdown")) = Format(MaximumDrawdown, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colKurtosis")) = Format(Kurtosis, "#,##0.00000")
                    ' ValueAtRisk uses the same format, so a negative value shows a leading minus,
                    ' for example "-0.05000".
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colValueAtRisk")) = Format(ValueAtRisk, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colSharpRatio")) = Format(SharpRatio, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colSortinoRatio")) = Format(SortinoRatio, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colOmega")) = Format(Omega, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colAlpha")) = Format(Alpha, "#,##0.00000")
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colInformationRatio")) = Format(InformationRatio, "#,##0.00000")
                    ' PainIndex is the last risk statistic written. From here on, the text of
                    ' every risk column uses five decimals.
                    .oGridList.TextMatrix(Row, .ColumIDColumn("colPainIndex")) = Format(PainIndex, "#,##0.00000")


                    ' Both branches left-align, so col_fundtypename is LeftCenter whatever
                    ' strFundType or strFundtypename hold.
                    If strFundType = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_fundtypename")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_fundtypename")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If


                    ' This test writes the same cell as the one above, so the cell keeps this
                    ' later alignment.
                    If strFundtypename = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_fundtypename")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_fundtypename")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    ' Both branches left-align col_fundasset, whatever strAssetManagement holds.
                    If strAssetManagement = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_fundasset")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_fundasset")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    ' A fee that IsNumeric accepts is right-aligned. "-", an empty string and any
                    ' other text are left-aligned. The same rule repeats for every fact sheet fee
                    ' column.
                    If IsNumeric(strFrontendFeeFactSheet) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_fefact")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strFrontendFeeFactSheet = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_fefact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_fefact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    ' The col_bafact column holds BackendFeeFactSheet and follows the same rule.
                    If IsNumeric(strBackendFeeFactSheet) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_bafact")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strBackendFeeFactSheet = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_bafact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_bafact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    ' The col_swifact column holds SwitchingInFactSheet and follows the same rule.
                    If IsNumeric(strSwitchingInFactSheet) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_swifact")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strSwitchingInFactSheet = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_swifact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_swifact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If


                    ' The col_swofact column holds SwitchingOutFactSheet and follows the same
                    ' rule.
                    If IsNumeric(strSwitchingOutFactSheet) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_swofact")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strSwitchingOutFactSheet = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_swofact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_swofact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    ' The col_feefact column holds ManagementFeeFactSheet and follows the same
                    ' rule.
                    If IsNumeric(strManagementFeeFactSheet) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_feefact")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strManagementFeeFactSheet = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_feefact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_feefact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    ' The col_totfact column holds TotalFeeFactSheet and follows the same rule.
                    If IsNumeric(strTotalFeeFactSheet) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_totfact")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strTotalFeeFactSheet = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_totfact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("col_totfact")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    ' Actual fees follow the same alignment rule as the fact sheet fees above.
                    If IsNumeric(strFrontendFeeActual) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colFrontendFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strFrontendFeeActual = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colFrontendFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colFrontendFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    ' BackendFeeActual goes right-aligned only when IsNumeric accepts it, the same
                    ' as its fact sheet counterpart.
                    If IsNumeric(strBackendFeeActual) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colBackendFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strBackendFeeActual = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colBackendFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colBackendFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    If IsNumeric(strSwitchingInActual) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colSwitchingInActual")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strSwitchingInActual = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colSwitchingInActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colSwitchingInActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If


                    If IsNumeric(strSwitchingOutActual) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colSwitchingOutActual")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strSwitchingOutActual = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colSwitchingOutActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colSwitchingOutActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    If IsNumeric(strManagementFeeActual) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colManagementFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strManagementFeeActual = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colManagementFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colManagementFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    If IsNumeric(strTotalFeeActual) Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colTotalFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.RightCenter
                    ElseIf strTotalFeeActual = "-" Then
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colTotalFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    Else
                        .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colTotalFeeActual")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter

                    End If

                    ' Second write of Symbol to col_Symbol. The cell ends with the same text as
                    ' after the first write.
                    .oGridList.TextMatrix(Row, .ColumIDColumn("col_Symbol")) = Symbol
                    ' The chg and nav cells are underlined on every refresh, whatever their
                    ' values.
                    .oGridList.TextUnderlineMatrix(Row, .ColumIDColumn("col_chg")) = True
                    .oGridList.TextUnderlineMatrix(Row, .ColumIDColumn("col_nav")) = True
                    ' Date was already written above. This repeats the write only when Date is not
                    ' empty, so an empty Date still reaches the cell from that earlier write.
                    If [Date] <> "" Then
                        .oGridList.TextMatrix(Row, .ColumIDColumn("col_Date")) = [Date]
                    End If


                    ' The alignment is set before the branch, so both outcomes share LeftCenter.
                    .oGridList.TextAlignMatrix(Row, .ColumIDColumn("colFactsheet")) = Libraries.StockGridView.StockGridList.TextAlign.LeftCenter
                    ' Blank, whitespace-only and "-" values all count as no factsheet. A Nothing
                    ' FactSheet throws on Trim and ends in the catch below, with the row only
                    ' partly updated.
                    If FactSheet.Trim <> "" AndAlso FactSheet.Trim <> "-" Then
                        ' The cell shows the word "Download" rather than the stored FactSheet
                        ' value.
                        .oGridList.TextUnderlineMatrix(Row, .ColumIDColumn("colFactsheet")) = True
                        .oGridList.TextMatrix(Row, .ColumIDColumn("colFactsheet")) = "Download"

                    Else
                        ' The underline is set in both branches, so a row never keeps a link
                        ' underline from an earlier refresh.
                        .oGridList.TextUnderlineMatrix(Row, .ColumIDColumn("colFactsheet")) = False
                        ' The "-" written here is the same placeholder that counts as no
                        ' factsheet, so blank and "-" values look the same in the grid.
                        .oGridList.TextMatrix(Row, .ColumIDColumn("colFactsheet")) = "-"
                    End If


                End With
            Else
                ' Only the text is blanked. Colours, alignment and underlines from an earlier
                ' refresh stay on the row.
                For i As Integer = 0 To wcPriceSet.oGridList.Columns.Count - 1
                    ' The loop clears cells through Columns rather than TextMatrix. Every column
                    ' the grid has is blanked, not only the columns named in the painting branch.
                    wcPriceSet.oGridList.Columns(i).Items(Row - 1).Text = ""
                Next

            End If
        Catch ex As Exception
            ' Any failure is logged and swallowed. Cells written before the failing step keep
            ' their new values, and later cells keep whatever they held before.
            Call DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodBase.GetCurrentMethod().ToString(), ex, "")
        End Try
    End Sub


#End Region

End Class
