Partial Class ShortFinancial
    Inherits frmMainModule

    Friend WithEvents wcShortFinancial1 As prjShortFinancial.wcShortFinancial
End Class
