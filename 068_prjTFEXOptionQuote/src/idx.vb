''' <summary>
''' Numbers positions 0 to 16: Blank first, then two matching seven-member groups on either side of
''' SPrice at 8.
''' </summary>
Public Enum idx
    Blank
    C_BidVol
    C_Bid
    C_Ask
    C_AskVol
    C_Last
    C_Chg
    C_AccVol
    SPrice
    P_BidVol
    P_Bid
    P_Ask
    P_AskVol
    P_Last
    P_Chg
    P_AccVol
End Enum
