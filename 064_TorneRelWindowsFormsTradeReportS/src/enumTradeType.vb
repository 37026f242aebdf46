''' <summary>
''' Lists trade categories, with AllType taking the default value zero and each later member one
''' higher.
''' </summary>
Public Enum enumTradeType
    AllType
    BigLotType
    ForeignType
    BuyInType
    OffHourType
End Enum
