' Selects whether a change value shows as plain change or percent change.
Imports clsGridList
Imports EncryptCharacter.Security.Cryptography
Imports System.Delegate


Public Enum enumChgPChgStyle As Integer
    Chg = 0
    PChg = 1
End Enum
