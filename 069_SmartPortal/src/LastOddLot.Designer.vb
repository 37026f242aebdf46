Partial Class LastOddLot
    Inherits SmartPortal.frmMainModule

    Friend WithEvents wcLastOddLot1 As prjLastOddLot.wcLastOddLot
End Class
