''' <summary>
''' Gives symbol groups fixed integer codes, then repeats many codes under second names so both
''' spellings give the same value.
''' </summary>
Public Enum enumSymbolGroupType
    _ALL = 0
    _SET = 1
    _SET50 = 2
    _SET100 = 3
    _MAI = 4
    _WARRANT = 5
    _SECTOR = 6
    _SETHD = 10
    _DERIVATIVEWARRANT = 12 'derivative
    _SETEXCLUDEDW = 13
    _SSET = 16
    _SETCLMV = 17
    _SETTHSI = 18
    _SETWB = 19
    _SET50FF = 20
    _SET100FF = 21
    DR = 22
    DRx = 23
    ETF = 27
    L_I_ETF = 28
    ' Names that 069 TechnicalAnalysis.vb uses
    [SET] = _SET
    ''' <summary>
    ''' Each alias shares its value with an underscored name, so turning such a value back into text
    ''' may give either name.
    ''' </summary>
    SET50 = _SET50
    SET100 = _SET100
    mai = _MAI
    Sector = _SECTOR
    SETHD = _SETHD
    sSET = _SSET
    SETCLMV = _SETCLMV
    SETTHSI = _SETTHSI
    SETWB = _SETWB
    SET50FF = _SET50FF
    SET100FF = _SET100FF
    LnIETF = L_I_ETF
End Enum
