''' <summary>
''' NONE = 0 is the default value of an unset field.
''' </summary>
Public Enum enumAction
    NONE = 0 'not action
    ADD = 1 'is add new criteria
    REPLACE = 2 'is replace other criteria
    REMOVE = 3
End Enum

Public Enum enumConditionType
    TECHNICAL = 0
    FUNDAMENTAL = 1
    VALUATION = 2
    MIXED = 3
    NUMBER = 4
    COMPARISON = 5
    PRICEPATTERN = 6
End Enum

Public Enum enumShow
    NO = 0
    YES = 1
End Enum

Public Enum enumOperator
    EQUAL = 0
    INEQUAL = 1
    LESS = 2
    GREATER = 3
    GREATEREQUAL = 4
    LESSEQUAL = 5
    BETWEEN = 6
    NOTBETWEEN = 7
End Enum

Public Enum enumCompareMode
    VALUEONLY = 0
    INDICATORONLY = 1
    BOTH = 2
End Enum

''' <summary>
''' Values are explicit. 24 to 26 are not assigned, so ETF is 27.
''' </summary>
Public Enum enumSymbolType
    ALL_MARKET = 0
    ''' <summary>
    ''' SET is bracketed because it is a Visual Basic keyword.
    ''' </summary>
    [SET] = 1
    SET50 = 2
    SET100 = 3
    SECTOR = 4
    INDUSTRY = 5
    MAI = 6
    WARRANT = 7
    FOREIGN = 8
    ALL_SECTOR = 9
    SETHD = 10
    TFEX = 11
    DERIVATIVEWARRANT = 12
    SETEXCLUDEDW = 13
    CUSTOMIZE = 14
    ELEMENTS4 = 15
    sSET = 16
    SETCLMV = 17
    SETTHSI = 18
    SETWB = 19
    SET50FF = 20
    SET100FF = 21

    DR = 22
    DRx = 23
    ETF = 27 'MutualFund
    L_I_ETF = 28 'MutualFund
    ' Other names that 069 TotalScan uses: the L&I ETF list and the TFEX futures (TFEX).
    LIETF = L_I_ETF
    TFEXFuture = TFEX
End Enum

''' <summary>
''' None = 0 keeps an unset value apart from False.
''' </summary>
Public Enum enumResult
    None = 0
    ''' <summary>
    ''' True and False are bracketed because they are Visual Basic keywords.
    ''' </summary>
    [True] = 1
    [False] = 2
End Enum
Public Enum enumSortType
    DESC = 0
    ASC = 1
End Enum

' The answer of the condition checks in frmConditionSetting, kept in a Boolean.
Public Enum enumOptions
    [False] = 0
    [True] = -1
End Enum
