''' <summary>
''' Two-valued enumeration; BBOSet is zero and the default, BBOTfex is one.
''' </summary>
Public Enum enumBidOfferType
    BBOSet
    BBOTfex
End Enum
