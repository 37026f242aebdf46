Public Enum enumComparisons
    None = 0
    Equal = 1
    Inequal = 2
    Less = 3
    Greater = 4
    GreaterEqual = 5
    LessEqual = 6
    Between = 7
    NotBetween = 8
End Enum

Public Enum enumAction As Integer
    NONE = 0
    ADD = 1
    REPLACE = 2
    REMOVE = 3
End Enum

Public Enum enumPermission As Integer
    Unseen = 0
    Useable = 1
    Disable = 2
End Enum

Public Enum enumControlType
    Fixed = 0
    Ordering = 1
    Showed = 2
    DropDown = 3
End Enum

''' <summary>
''' Descending is 0, so an unassigned enumSortType value defaults to Descending, not None.
''' </summary>
Public Enum enumSortType
    Descending = 0
    Ascending = 1
    None = 2
End Enum

''' <summary>
''' Numbering skips values, so each member keeps its explicit number; a new member must not
''' reuse or shift an existing one.
''' </summary>
Public Enum enumSymbolType
    TypeAll = 0
    TypeSet = 1
    TypeSet50 = 2
    TypeSet100 = 3
    TypeSector = 4
    TypeIndustry = 5
    TypeMai = 6
    TypeSETHD = 10
    TypeDerivativeWarrant = 12
    TypeSetExcludeDW = 13
    TypesSET = 16
    TypeSETCLMV = 17
    TypeSETTHSI = 18
    TypeSETWB = 19
    TypeSET50FF = 20
    TypeSET100FF = 21
    TypeDR = 22
    TypeDRx = 23
    TypeETF = 27
    Type_L_I_ETF = 28
    ' Other names that 069 ScanTopFundamental uses for the groups above (a sector and an industry
    ' by name, all symbols, SET, mai, SETTHSI, SET50FF, SET100FF, DR) ...
    AllSymbols = TypeAll
    [SET] = TypeSet
    MAI = TypeMai
    MainSetIndustry = TypeSector
    MainSetCompanies = TypeIndustry
    SETTHSI = TypeSETTHSI
    SET50FF = TypeSET50FF
    SET100FF = TypeSET100FF
    DR = TypeDR
    ' ... and for groups that this control keeps no list of.
    User = 30
    BACKUP_USER = 31
    MAI_USER = 32
    NVDR = 33
    SDR = 34
    IPO = 35
    IPO_User = 36
    BIG_LOT = 37
End Enum

Public Enum idx
    Blank = 0
    Symbol = 1
    Last = 2
    Chg = 3
End Enum
