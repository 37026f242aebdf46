' Gives eight consecutive integer names, numbered from zero in declaration order.
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.EncryptCharacter

Public Enum Idx
    ''' <summary>
    ''' Blank is 0, so inserting a member shifts every later value.
    ''' </summary>
    Blank
    ConNo
    Security
    Price
    Vol
    Val
    RefNo
    Time
End Enum
