''' <summary>
''' Holds one project-wide EncryptCharacter field, shared by any code through the module.
''' </summary>
Module mdlMain
    Public oEncodeDecode As Libraries.EncryptCharacter.EncryptCharacter
End Module
