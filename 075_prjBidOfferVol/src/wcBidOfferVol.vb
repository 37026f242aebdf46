''' <summary>
''' The bid/offer volume window's control (069 BidOfferVol.vb): the 10-spread control of 024 showing
''' as many levels as its Parameter (BBO_NUM, else 5), with its type under this part's enum.
''' </summary>
Public Class wcBidOfferVol
    Inherits prjBidOfferVol10Spread.wcBidOfferVol

    Public Shadows Event ItemChange(ByVal Symbol As String, ByVal BidOfferVolType As enumBidOfferVolType)

    Public Sub New()
        MyBase.New()
        AddHandler MyBase.ItemChange, Sub(Symbol, BidOfferVolType) RaiseEvent ItemChange(Symbol, CType(BidOfferVolType, enumBidOfferVolType))
    End Sub

    Public Shadows Property BidOfferVolType() As enumBidOfferVolType
        Get
            Return CType(MyBase.BidOfferVolType, enumBidOfferVolType)
        End Get
        Set(value As enumBidOfferVolType)
            MyBase.BidOfferVolType = CType(value, prjBidOfferVol10Spread.enumBidOfferVolType)
        End Set
    End Property

End Class

Public Enum enumBidOfferVolType
    en_BidOfferVol_SET = prjBidOfferVol10Spread.enumBidOfferVolType.BOVolSET
    en_BidOfferVol_TFEX = prjBidOfferVol10Spread.enumBidOfferVolType.BOVolTFEX
End Enum
