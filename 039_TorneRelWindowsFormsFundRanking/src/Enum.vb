''' <summary>
''' Named integer constants for control kinds, sort directions, comparison operators, list actions,
''' a hide flag and a list of data fields; no member has an explicit value, so each enum numbers its
''' members from 0 in declaration order.
''' </summary>
Public Enum enumControlType
    Fixed
    Ordering
    Showed
    DropDown
End Enum
Public Enum enumSortType
    None
    Descending
    Ascending
End Enum
Public Enum enumComparisons
    None
    Equal
    Inequal
    Less
    Greater
    GreaterEqual
    LessEqual
    Between
    NotBetween
End Enum
Public Enum enumAction
    NONE
    ADD
    REPLACE
    REMOVE
End Enum
Public Enum enumHideCol
    No
    Yes
End Enum

''' <summary>
''' Each member's number is its position, so Blank is 0, ReturnPerMax 16, Date 17, UpCapture 24 and
''' TotalFeeActual 53; inserting or moving one member shifts every later value.
''' </summary>
Public Enum idx
    Blank
    Symbol
    Nav
    Chg
    PChg
    Dividend
    RiskLevel
    ReturnPer1W
    ReturnPer1M
    ReturnPer3M
    ReturnPer6M
    ReturnPerYTD
    ReturnPer1Y
    ReturnPer3Y
    ReturnPer5Y
    ReturnPer10Y
    ReturnPerMax

    ''' <summary>
    ''' Bracketed because Date is a Visual Basic keyword.
    ''' </summary>
    [Date]
    FrontendFeeFactSheet
    BackendFeeFactSheet
    SwitchingInFactSheet
    SwitchingOutFactSheet
    ManagementFeeFactSheet
    TotalFeeFactSheet

    ''' <summary>
    ''' These members have the same names and order as enumIndicator's, but different numbers:
    ''' UpCapture is 24 here and 1 in enumIndicator.
    ''' </summary>
    UpCapture
    ExcessReturn
    Skewness
    StandardDeviation
    DownsideDeviation
    RSquare
    Beta
    DownCapture
    PainRatio
    MaximumDrawdown
    Kurtosis
    ValueAtRisk
    SharpRatio
    SortinoRatio
    Alpha
    InformationRatio
    PainIndex
    Omega

    Fullname
    FundAsset
    IsDividend
    PrevNav
    ProjId
    UniqueId
    FrontendFeeActual
    BackendFeeActual
    SwitchingInActual
    SwitchingOutActual
    ManagementFeeActual
    TotalFeeActual
End Enum
