Partial Class BidOfferTFEX

    Friend WithEvents wcBidOfferTFEX1 As TorneRel.Windows.Forms.ThreeBestBidOffer.wcThreeBBO

End Class
