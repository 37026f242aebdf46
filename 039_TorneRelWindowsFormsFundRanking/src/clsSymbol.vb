''' <summary>
''' Holds one fund's entry: its symbol and identifiers, price and change figures, period returns,
''' descriptive text, and two sets of fee values. Text fields default to "-" or empty and numeric
''' fields to zero, so an unset field never reads back as Nothing. Double setters assign only when
''' the value differs, while Decimal, String and Boolean setters assign unconditionally. Either way
''' the stored result is the same. No setter raises events or validates, and no value here is
''' computed from another.
''' </summary>
Public Class clsSymbol


    ''' <summary>
    ''' The row index is an Integer that stays 0 until assigned.
    ''' </summary>
    Private sngRow As Integer
    Public Property Row As Integer
        Get
            Return sngRow
        End Get
        Set(value As Integer)
            sngRow = value
        End Set
    End Property

    Private strSymbol As String = ""
    Public Property Symbol As String
        Get
            Return strSymbol
        End Get
        Set(value As String)
            strSymbol = value
        End Set
    End Property

    ''' <summary>
    ''' FundType starts as "-", while Symbol, FullName and the id fields start empty. Code testing
    ''' for an unset value must therefore check for the right placeholder per field.
    ''' </summary>
    Private strFundType As String = "-"

    Public Property FundType As String
        Get
            Return strFundType
        End Get
        Set(value As String)
            strFundType = value
        End Set
    End Property

    ''' <summary>
    ''' Nav, chg, PChg, return_1m, return_1y and PreNav are Doubles starting at 0. A zero read back
    ''' cannot be told apart from a value that was never set.
    ''' </summary>
    Private dbNav As Double = 0
    Public Property Nav As Double
        Get
            Return dbNav
        End Get
        Set(value As Double)
            ' The inequality test only skips a redundant write; afterwards the field equals value
            ' either way. For NaN the test is always true, so NaN is still stored.
            If dbNav <> value Then dbNav = value
        End Set
    End Property

    Private dbchg As Double = 0
    Public Property chg As Double
        Get
            Return dbchg
        End Get
        Set(value As Double)
            If dbchg <> value Then dbchg = value
        End Set
    End Property

    Private dbPChg As Double = 0
    Public Property PChg As Double
        Get
            Return dbPChg
        End Get
        Set(value As Double)
            If dbPChg <> value Then dbPChg = value
        End Set
    End Property

    Private dbreturn_1m As Double = 0
    Public Property return_1m As Double
        Get
            Return dbreturn_1m
        End Get
        Set(value As Double)
            If dbreturn_1m <> value Then dbreturn_1m = value
        End Set
    End Property

    Private dbreturn_1y As Double = 0
    Public Property return_1y As Double
        Get
            Return dbreturn_1y
        End Get
        Set(value As Double)
            If dbreturn_1y <> value Then dbreturn_1y = value
        End Set
    End Property

    ''' <summary>
    ''' risk_level is text with a "-" default and is kept exactly as given, without being parsed
    ''' into a number.
    ''' </summary>
    Private strrisk_level As String = "-"
    Public Property risk_level As String
        Get
            Return strrisk_level
        End Get
        Set(value As String)
            strrisk_level = value
        End Set
    End Property

    Private strDividend As String = "-"
    Public Property Dividend As String
        Get
            Return strDividend
        End Get
        Set(value As String)
            strDividend = value
        End Set
    End Property

    Private strDate As String = "-"
    ''' <summary>
    ''' The brackets let the keyword Date serve as a property name. It holds text, not a DateTime,
    ''' so no date parsing or validation happens on set.
    ''' </summary>
    Public Property [Date] As String
        Get
            Return strDate
        End Get
        Set(value As String)
            strDate = value
        End Set
    End Property

    Private strAssetManagement As String = "-"
    Public Property AssetManagement As String
        Get
            Return strAssetManagement
        End Get
        Set(value As String)
            strAssetManagement = value
        End Set
    End Property

    ''' <summary>
    ''' The ReturnPer fields from 1W through Cent are Decimal, unlike the Double returns above.
    ''' Combining the two kinds in arithmetic widens to Double and loses Decimal's exact base-ten
    ''' storage.
    ''' </summary>
    Private dcReturnPer1W As Decimal = 0
    Public Property ReturnPer1W As Decimal
        Get
            Return dcReturnPer1W
        End Get
        Set(value As Decimal)
            ' Unlike the Double setters, the Decimal setters assign without comparing first; the
            ' result is identical.
            dcReturnPer1W = value
        End Set
    End Property

    Private dcReturnPer3M As Decimal = 0
    Public Property ReturnPer3M As Decimal
        Get
            Return dcReturnPer3M
        End Get
        Set(value As Decimal)
            dcReturnPer3M = value
        End Set
    End Property

    Private dcReturnPer6M As Decimal = 0
    Public Property ReturnPer6M As Decimal
        Get
            Return dcReturnPer6M
        End Get
        Set(value As Decimal)
            dcReturnPer6M = value
        End Set
    End Property

    Private dcReturnPerYTD As Decimal = 0
    Public Property ReturnPerYTD As Decimal
        Get
            Return dcReturnPerYTD
        End Get
        Set(value As Decimal)
            dcReturnPerYTD = value
        End Set
    End Property

    Private dcReturnPer3Y As Decimal = 0
    Public Property ReturnPer3Y As Decimal
        Get
            Return dcReturnPer3Y
        End Get
        Set(value As Decimal)
            dcReturnPer3Y = value
        End Set
    End Property

    Private dcReturnPer5Y As Decimal = 0
    Public Property ReturnPer5Y As Decimal
        Get
            Return dcReturnPer5Y
        End Get
        Set(value As Decimal)
            dcReturnPer5Y = value
        End Set
    End Property

    Private dcReturnPer10Y As Decimal = 0
    Public Property ReturnPer10Y As Decimal
        Get
            Return dcReturnPer10Y
        End Get
        Set(value As Decimal)
            dcReturnPer10Y = value
        End Set
    End Property

    Private dcReturnPerMax As Decimal = 0
    Public Property ReturnPerMax As Decimal
        Get
            Return dcReturnPerMax
        End Get
        Set(value As Decimal)
            dcReturnPerMax = value
        End Set
    End Property

    Private dcReturnPerCent As Decimal = 0
    Public Property ReturnPerCent As Decimal
        Get
            Return dcReturnPerCent
        End Get
        Set(value As Decimal)
            dcReturnPerCent = value
        End Set
    End Property

    Private strFullName As String = ""
    Public Property FullName As String
        Get
            Return strFullName
        End Get
        Set(value As String)
            strFullName = value
        End Set
    End Property
    ''' <summary>
    ''' PreNav is stored independently of Nav. chg and PChg are not computed from Nav and PreNav
    ''' here, so callers must set all of them consistently.
    ''' </summary>
    Private dbPreviusNav As Double = 0
    Public Property PreNav As Double
        Get
            Return dbPreviusNav
        End Get
        Set(value As Double)
            If dbPreviusNav <> value Then dbPreviusNav = value
        End Set
    End Property


    ''' <summary>
    ''' Projectid and Uniqueid are free text starting empty, with no format or uniqueness check.
    ''' </summary>
    Private strProjectid As String = ""
    Public Property Projectid As String
        Get
            Return strProjectid
        End Get
        Set(value As String)
            strProjectid = value
        End Set
    End Property

    Private strUniqueid As String = ""
    Public Property Uniqueid As String
        Get
            Return strUniqueid
        End Get
        Set(value As String)
            strUniqueid = value
        End Set
    End Property

    ''' <summary>
    ''' IsDividend is separate from the Dividend text. Setting one does not update the other, so the
    ''' two can disagree.
    ''' </summary>
    Private blIsDividend As Boolean = False
    Public Property IsDividend As Boolean
        Get
            Return blIsDividend
        End Get
        Set(value As Boolean)
            blIsDividend = value
        End Set
    End Property

    ''' <summary>
    ''' FundTypeName and FundTypeAsset start empty, while FundType and FundAsset start at "-".
    ''' </summary>
    Private strFundtypename As String = ""
    Public Property FundTypeName As String
        Get
            Return strFundtypename
        End Get
        Set(value As String)
            strFundtypename = value
        End Set
    End Property

    Private strFundAsset As String = "-"
    Public Property FundAsset As String
        Get
            Return strFundAsset
        End Get
        Set(value As String)
            strFundAsset = value
        End Set
    End Property

    Private strFundtypeasset As String = ""
    Public Property FundTypeAsset As String
        Get
            Return strFundtypeasset
        End Get
        Set(value As String)
            strFundtypeasset = value
        End Set
    End Property

    ''' <summary>
    ''' Fees come in two groups, FactSheet and Actual, with six text fields each, all defaulting to
    ''' "-". A missing fee therefore displays as a dash, and numeric use requires parsing that
    ''' allows for "-".
    ''' </summary>
    Private strFrontendFeeFactSheet As String = "-"
    Public Property FrontendFeeFactSheet As String
        Get
            Return strFrontendFeeFactSheet
        End Get
        Set(value As String)
            strFrontendFeeFactSheet = value
        End Set
    End Property
    Private strBackendFeeFactSheet As String = "-"
    Public Property BackendFeeFactSheet As String
        Get
            Return strBackendFeeFactSheet
        End Get
        Set(value As String)
            strBackendFeeFactSheet = value
        End Set
    End Property

    Private strSwitchingInFactSheet As String = "-"
    Public Property SwitchingInFactSheet As String
        Get
            Return strSwitchingInFactSheet
        End Get
        Set(value As String)
            strSwitchingInFactSheet = value
        End Set
    End Property

    Private strSwitchingOutFactSheet As String = "-"
    Public Property SwitchingOutFactSheet As String
        Get
            Return strSwitchingOutFactSheet
        End Get
        Set(value As String)
            strSwitchingOutFactSheet = value
        End Set
    End Property

    Private strManagementFeeFactSheet As String = "-"
    Public Property ManagementFeeFactSheet As String
        Get
            Return strManagementFeeFactSheet
        End Get
        Set(value As String)
            strManagementFeeFactSheet = value
        End Set
    End Property

    ''' <summary>
    ''' TotalFeeFactSheet is set on its own rather than summed from the other FactSheet fees, so a
    ''' total and its parts can disagree.
    ''' </summary>
    Private strTotalFeeFactSheet As String = "-"
    Public Property TotalFeeFactSheet As String
        Get
            Return strTotalFeeFactSheet
        End Get
        Set(value As String)
            strTotalFeeFactSheet = value
        End Set
    End Property

    ''' <summary>
    ''' The Actual fees mirror the six FactSheet fields one for one and are set independently of
    ''' them.
    ''' </summary>
    Private strFrontendFeeActual As String = "-"
    Public Property FrontendFeeActual As String
        Get
            Return strFrontendFeeActual
        End Get
        Set(value As String)
            strFrontendFeeActual = value
        End Set
    End Property
    Private strBackendFeeActual As String = "-"
    Public Property BackendFeeActual As String
        Get
            Return strBackendFeeActual
        End Get
        Set(value As String)
            strBackendFeeActual = value
        End Set
    End Property

    Private strSwitchingInActual As String = "-"
    Public Property SwitchingInActual As String
        Get
            Return strSwitchingInActual
        End Get
        Set(value As String)
            strSwitchingInActual = value
        End Set
    End Property

    Private strSwitchingOutActual As String = "-"
    Public Property SwitchingOutActual As String
        Get
            Return strSwitchingOutActual
        End Get
        Set(value As String)
            strSwitchingOutActual = value
        End Set
    End Property

    Private strManagementFeeActual As String = "-"
    Public Property ManagementFeeActual As String
        Get
            Return strManagementFeeActual
        End Get
        Set(value As String)
            strManagementFeeActual = value
        End Set
    End Property

    ''' <summary>
    ''' TotalFeeActual is likewise never derived from the other Actual fees.
    ''' </summary>
    Private strTotalFeeActual As String = "-"
    Public Property TotalFeeActual As String
        Get
            Return strTotalFeeActual
        End Get
        Set(value As String)
            strTotalFeeActual = value
        End Set
    End Property
End Class
