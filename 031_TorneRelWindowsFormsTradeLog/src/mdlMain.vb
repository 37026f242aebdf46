''' <summary>
''' The trade log that was created last; the module functions and clsSymbol read its symbol lists,
''' DRx data dates and session times through it.
''' </summary>
Module mdlMain
    Public frmMainAppRef As wcTradeLog = Nothing
End Module
