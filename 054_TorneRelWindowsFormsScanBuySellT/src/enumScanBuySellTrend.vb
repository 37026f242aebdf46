''' <summary>
''' Symbol shares the value 0 with PercentBuy, so the two compare equal, and turning 0 back into a
''' name may give either one.
''' </summary>
Public Enum enumSortType
    PercentBuy = 0
    PercentSell = 1
    ' Other name used by 069 ScanBuySellTrend for the first sort (the default)
    Symbol = PercentBuy
End Enum

''' <summary>
''' The values leave gaps at 9, 11 to 15 and 24 to 26, so casting an integer from those gaps gives a
''' value with no name.
''' </summary>
Public Enum enumSymbolType
    TypeAll = 0
    TypeSet = 1
    TypeSet50 = 2
    TypeSet100 = 3
    TypeSector = 4
    TypeIndustry = 5
    TypeMai = 6
    TypeWarrant = 7
    TypeForeign = 8
    TypeSetHD = 10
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
    ' Other names used by 069 ScanBuySellTrend
    ALL = TypeAll
    [SET] = TypeSet
    Set50 = TypeSet50
    Set100 = TypeSet100
    Sector = TypeSector
    Industry = TypeIndustry
    MAI = TypeMai
    ST = TypeSetHD
    sSET = TypesSET
    SETCLMV = TypeSETCLMV
    SETTHSI = TypeSETTHSI
    SETWB = TypeSETWB
    Set50FF = TypeSET50FF
    Set100FF = TypeSET100FF
    DR = TypeDR
    DRx = TypeDRx
    ETF = TypeETF
    LIETF = Type_L_I_ETF
End Enum

''' <summary>
''' Blank holds 0, so the named entries run from 1 to 8.
''' </summary>
Public Enum idx
    Blank = 0
    Symbol = 1
    Last = 2
    Chg = 3
    PerChg = 4
    PerBuy = 5
    PerSell = 6
    AccVol = 7
    AccVal = 8
End Enum


Public Enum enumPermission
    Unseen = 0
    Useable = 1
    Disable = 2
    ' Other names used by 069 ScanBuySellTrend (parameter values 0, 1, 2)
    Unverify = Unseen
    Verify = Useable
    Adavnce = Disable
End Enum
