' Parameter categories whose members take the values zero through four, in order.
Option Strict On
Public Enum enumParamTypes
    special
    valuation
    fundamental
    performance
    charge_fees
End Enum
