Imports prjTFEXOptionQuote
Partial Class OptionQuoteTFEX
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcTFEXOptionQuote1 As wcTFEXOptionQuote
End Class
