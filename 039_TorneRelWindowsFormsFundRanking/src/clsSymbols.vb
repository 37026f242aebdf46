''' <summary>
''' Carries one fund's record: identity and type text, NAV figures and 1M/1Y returns as Double,
''' other period returns and risk statistics as Decimal, fees as text, and a Symbols list of
''' clsSymbol. Most text fields start as "-", but Symbol, FullName, Projectid, Uniqueid,
''' FundTypeName and FundTypeAsset start empty, and FundAsset and FundTypeAsset keep separate
''' fields. GetSymbolIdx scans Symbols in order and returns the zero-based index of the first item
''' whose Symbol equals the argument, or Symbols.Count when none does. With A, B, C, "B" gives 1 and
''' "Z" gives 3, so check the result against Count before indexing.
''' </summary>
Public Class clsSymbols

    Private sngRow As Integer
    Private strSymbol As String = ""
    Private strFundType As String = "-"
    Private dbNav As Double = 0
    Private dbchg As Double = 0
    Private dbPChg As Double = 0
    Private dbreturn_1m As Double = 0
    Private dbreturn_1y As Double = 0
    Private strrisk_level As String = "-"
    Private strDividend As String = "-"
    Private strDate As String = "-"
    Private strAssetManagement As String = "-"
    Private dcReturnPer1W As Decimal = 0
    Private dcReturnPer3M As Decimal = 0
    Private dcReturnPer6M As Decimal = 0
    Private dcReturnPerYTD As Decimal = 0
    Private dcReturnPer3Y As Decimal = 0
    Private dcReturnPer5Y As Decimal = 0
    Private dcReturnPer10Y As Decimal = 0
    Private dcReturnPerMax As Decimal = 0
    Private strFullName As String = ""
    Private dbPreviusNav As Double = 0
    Private strProjectid As String = ""
    Private strUniqueid As String = ""

    Private blIsDividend As Boolean = False
    Private strFundtypename As String = ""
    Private strFundAsset As String = "-"
    Private strFundtypeasset As String = ""

    Private strFrontendFeeFactSheet As String = "-"
    Private strBackendFeeFactSheet As String = "-"
    Private strSwitchingInFactSheet As String = "-"
    Private strSwitchingOutFactSheet As String = "-"
    Private strManagementFeeFactSheet As String = "-"
    Private strTotalFeeFactSheet As String = "-"

    Private dcUpCapture As Decimal = 0
    Private dcExcessReturn As Decimal = 0
    Private dcSkewness As Decimal = 0
    Private dcStandardDeviation As Decimal = 0
    Private dcDownsideDeviation As Decimal = 0
    Private dcRSquare As Decimal = 0
    Private dcBeta As Decimal = 0
    Private dcDownCapture As Decimal = 0
    Private dcPainRatio As Decimal = 0
    Private dcMaximumDrawdown As Decimal = 0
    Private dcKurtosis As Decimal = 0
    Private dcValueAtRisk As Decimal = 0
    Private dcSharpRatio As Decimal = 0
    Private dcSortinoRatio As Decimal = 0
    Private dcOmega As Decimal = 0
    Private dcAlpha As Decimal = 0
    Private dcInformationRatio As Decimal = 0
    Private dcPainIndex As Decimal = 0

    Private strFrontendFeeActual As String = "-"
    Private strBackendFeeActual As String = "-"
    Private strSwitchingInActual As String = "-"
    Private strSwitchingOutActual As String = "-"
    Private strManagementFeeActual As String = "-"
    Private strTotalFeeActual As String = "-"

    Private oSymbols As New List(Of clsSymbol)
    Public Property Symbols() As List(Of clsSymbol)
        Get
            Return oSymbols
        End Get
        Set(ByVal value As List(Of clsSymbol))
            oSymbols = value
        End Set
    End Property

    Public Function GetSymbolIdx(strSymbol As String) As Integer
        Dim i As Integer = 0
        For Each oItem As clsSymbol In Symbols
            If strSymbol = oItem.Symbol Then
                Exit For
            End If
            i += 1
        Next
        Return i
    End Function

    Public Property FundAsset() As String
        Get
            Return strFundAsset
        End Get
        Set(ByVal value As String)
            strFundAsset = value
        End Set
    End Property

    Public Property AssetManagement() As String
        Get
            Return strAssetManagement
        End Get
        Set(ByVal value As String)
            strAssetManagement = value
        End Set
    End Property

    Public Property ReturnPer1W() As Decimal
        Get
            Return dcReturnPer1W
        End Get
        Set(ByVal value As Decimal)
            dcReturnPer1W = value
        End Set
    End Property

    Public Property ReturnPer3M() As Decimal
        Get
            Return dcReturnPer3M
        End Get
        Set(ByVal value As Decimal)
            dcReturnPer3M = value
        End Set
    End Property

    Public Property ReturnPer6M() As Decimal
        Get
            Return dcReturnPer6M
        End Get
        Set(ByVal value As Decimal)
            dcReturnPer6M = value
        End Set
    End Property

    Public Property ReturnPerYTD() As Decimal
        Get
            Return dcReturnPerYTD
        End Get
        Set(ByVal value As Decimal)
            dcReturnPerYTD = value
        End Set
    End Property

    Public Property ReturnPer3Y() As Decimal
        Get
            Return dcReturnPer3Y
        End Get
        Set(ByVal value As Decimal)
            dcReturnPer3Y = value
        End Set
    End Property

    Public Property ReturnPer5Y() As Decimal
        Get
            Return dcReturnPer5Y
        End Get
        Set(ByVal value As Decimal)
            dcReturnPer5Y = value
        End Set
    End Property

    Public Property ReturnPer10Y() As Decimal
        Get
            Return dcReturnPer10Y
        End Get
        Set(ByVal value As Decimal)
            dcReturnPer10Y = value
        End Set
    End Property

    Public Property ReturnPerMax() As Decimal
        Get
            Return dcReturnPerMax
        End Get
        Set(ByVal value As Decimal)
            dcReturnPerMax = value
        End Set
    End Property

    Public Property FrontendFeeActual() As String
        Get
            Return strFrontendFeeActual
        End Get
        Set(ByVal value As String)
            strFrontendFeeActual = value
        End Set
    End Property

    Public Property BackendFeeActual() As String
        Get
            Return strBackendFeeActual
        End Get
        Set(ByVal value As String)
            strBackendFeeActual = value
        End Set
    End Property

    Public Property SwitchingInActual() As String
        Get
            Return strSwitchingInActual
        End Get
        Set(ByVal value As String)
            strSwitchingInActual = value
        End Set
    End Property

    Public Property SwitchingOutActual() As String
        Get
            Return strSwitchingOutActual
        End Get
        Set(ByVal value As String)
            strSwitchingOutActual = value
        End Set
    End Property

    Public Property ManagementFeeActual() As String
        Get
            Return strManagementFeeActual
        End Get
        Set(ByVal value As String)
            strManagementFeeActual = value
        End Set
    End Property

    Public Property TotalFeeActual() As String
        Get
            Return strTotalFeeActual
        End Get
        Set(ByVal value As String)
            strTotalFeeActual = value
        End Set
    End Property

    Public Property UpCapture() As Decimal
        Get
            Return dcUpCapture
        End Get
        Set(ByVal value As Decimal)
            dcUpCapture = value
        End Set
    End Property

    Public Property ExcessReturn() As Decimal
        Get
            Return dcExcessReturn
        End Get
        Set(ByVal value As Decimal)
            dcExcessReturn = value
        End Set
    End Property

    Public Property Skewness() As Decimal
        Get
            Return dcSkewness
        End Get
        Set(ByVal value As Decimal)
            dcSkewness = value
        End Set
    End Property

    Public Property StandardDeviation() As Decimal
        Get
            Return dcStandardDeviation
        End Get
        Set(ByVal value As Decimal)
            dcStandardDeviation = value
        End Set
    End Property

    Public Property DownsideDeviation() As Decimal
        Get
            Return dcDownsideDeviation
        End Get
        Set(ByVal value As Decimal)
            dcDownsideDeviation = value
        End Set
    End Property

    Public Property RSquare() As Decimal
        Get
            Return dcRSquare
        End Get
        Set(ByVal value As Decimal)
            dcRSquare = value
        End Set
    End Property

    Public Property Beta() As Decimal
        Get
            Return dcBeta
        End Get
        Set(ByVal value As Decimal)
            dcBeta = value
        End Set
    End Property

    Public Property DownCapture() As Decimal
        Get
            Return dcDownCapture
        End Get
        Set(ByVal value As Decimal)
            dcDownCapture = value
        End Set
    End Property

    Public Property PainRatio() As Decimal
        Get
            Return dcPainRatio
        End Get
        Set(ByVal value As Decimal)
            dcPainRatio = value
        End Set
    End Property

    Public Property MaximumDrawdown() As Decimal
        Get
            Return dcMaximumDrawdown
        End Get
        Set(ByVal value As Decimal)
            dcMaximumDrawdown = value
        End Set
    End Property

    Public Property Kurtosis() As Decimal
        Get
            Return dcKurtosis
        End Get
        Set(ByVal value As Decimal)
            dcKurtosis = value
        End Set
    End Property

    Public Property SharpRatio() As Decimal
        Get
            Return dcSharpRatio
        End Get
        Set(ByVal value As Decimal)
            dcSharpRatio = value
        End Set
    End Property

    Public Property SortinoRatio() As Decimal
        Get
            Return dcSortinoRatio
        End Get
        Set(ByVal value As Decimal)
            dcSortinoRatio = value
        End Set
    End Property

    Public Property Alpha() As Decimal
        Get
            Return dcAlpha
        End Get
        Set(ByVal value As Decimal)
            dcAlpha = value
        End Set
    End Property

    Public Property InformationRatio() As Decimal
        Get
            Return dcInformationRatio
        End Get
        Set(ByVal value As Decimal)
            dcInformationRatio = value
        End Set
    End Property

    Public Property PainIndex() As Decimal
        Get
            Return dcPainIndex
        End Get
        Set(ByVal value As Decimal)
            dcPainIndex = value
        End Set
    End Property

    Public Property Omega() As Decimal
        Get
            Return dcOmega
        End Get
        Set(ByVal value As Decimal)
            dcOmega = value
        End Set
    End Property

    Public Property ValueAtRisk() As Decimal
        Get
            Return dcValueAtRisk
        End Get
        Set(ByVal value As Decimal)
            dcValueAtRisk = value
        End Set
    End Property

    Public Property FrontendFeeFactSheet() As String
        Get
            Return strFrontendFeeFactSheet
        End Get
        Set(ByVal value As String)
            strFrontendFeeFactSheet = value
        End Set
    End Property

    Public Property BackendFeeFactSheet() As String
        Get
            Return strBackendFeeFactSheet
        End Get
        Set(ByVal value As String)
            strBackendFeeFactSheet = value
        End Set
    End Property

    Public Property SwitchingInFactSheet() As String
        Get
            Return strSwitchingInFactSheet
        End Get
        Set(ByVal value As String)
            strSwitchingInFactSheet = value
        End Set
    End Property

    Public Property SwitchingOutFactSheet() As String
        Get
            Return strSwitchingOutFactSheet
        End Get
        Set(ByVal value As String)
            strSwitchingOutFactSheet = value
        End Set
    End Property

    Public Property ManagementFeeFactSheet() As String
        Get
            Return strManagementFeeFactSheet
        End Get
        Set(ByVal value As String)
            strManagementFeeFactSheet = value
        End Set
    End Property

    Public Property TotalFeeFactSheet() As String
        Get
            Return strTotalFeeFactSheet
        End Get
        Set(ByVal value As String)
            strTotalFeeFactSheet = value
        End Set
    End Property

    Public Property IsDividend() As Boolean
        Get
            Return blIsDividend
        End Get
        Set(ByVal value As Boolean)
            blIsDividend = value
        End Set
    End Property

    Public Property FundTypeAsset() As String
        Get
            Return strFundtypeasset
        End Get
        Set(ByVal value As String)
            strFundtypeasset = value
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
        Set(ByVal value As String)
            strFundtypename = value
        End Set
    End Property

    Public Property Projectid() As String
        Get
            Return strProjectid
        End Get
        Set(ByVal value As String)
            strProjectid = value
        End Set
    End Property

    Public Property Uniqueid() As String
        Get
            Return strUniqueid
        End Get
        Set(ByVal value As String)
            strUniqueid = value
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
        Set(ByVal value As String)
            strFundType = value
        End Set
    End Property

    Public Property Nav() As Double
        Get
            Nav = dbNav
        End Get
        Set(ByVal value As Double)
            If dbNav <> value Then
                dbNav = value
            End If
        End Set
    End Property

    Public Property chg() As Double
        Get
            chg = dbchg
        End Get
        Set(ByVal value As Double)
            If dbchg <> value Then
                dbchg = value
            End If
        End Set
    End Property

    Public Property PChg() As Double
        Get
            PChg = dbPChg
        End Get
        Set(ByVal value As Double)
            If dbPChg <> value Then
                dbPChg = value
            End If
        End Set
    End Property

    Public Property return_1m() As Double
        Get
            return_1m = dbreturn_1m
        End Get
        Set(ByVal value As Double)
            If dbreturn_1m <> value Then
                dbreturn_1m = value
            End If
        End Set
    End Property

    Public Property return_1y() As Double
        Get
            return_1y = dbreturn_1y
        End Get
        Set(ByVal value As Double)
            If dbreturn_1y <> value Then
                dbreturn_1y = value
            End If
        End Set
    End Property

    Public Property risk_level() As String
        Get
            risk_level = strrisk_level
        End Get
        Set(ByVal value As String)
            strrisk_level = value
        End Set
    End Property

    Public Property Dividend() As String
        Get
            Dividend = strDividend
        End Get
        Set(ByVal value As String)
            strDividend = value
        End Set
    End Property

    Public Property [Date]() As String
        Get
            [Date] = strDate
        End Get
        Set(ByVal value As String)
            strDate = value
        End Set
    End Property

    Public Property PreNav() As Double
        Get
            PreNav = dbPreviusNav
        End Get
        Set(ByVal value As Double)
            If dbPreviusNav <> value Then
                dbPreviusNav = value
            End If
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Row = sngRow
        End Get
        Set(ByVal value As Integer)
            sngRow = value
        End Set
    End Property

End Class
