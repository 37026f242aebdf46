' Holds shared state for the whole application: the encode/decode object, a string-to-string
' symbol dictionary, and a flag that starts False.
Imports TorneRel.Libraries.EncryptCharacter

Module mdlMain

    '----------------------- Encode and Decode Character --------------------------------------
    Public oEncodeDecode As EncryptCharacter
    '------------------------------------------------------------------------------------------

    Public _dictSymbolSecnum As New Dictionary(Of String, String)

    Public bSupportOrderBookState As Boolean = False

End Module
