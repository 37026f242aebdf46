' Checks that Decode reverses Encode, that the encoded reply keeps the same number of pieces
' between the "|", ";", ",", "#" and ":" separators, and that a plain number decodes unchanged.
Imports TorneRel.Libraries.EncryptCharacter
Imports Xunit

Public Class EncryptCharacterTests

    <Fact>
    Public Sub EncodedSymbolsDecodeBackAndKeepTheSeparators()
        Dim oEncryptDecrypt As New EncryptCharacter
        Dim strReply As String = "PTT|34.50;1000,SCB-R#kbank:-1.25"
        Dim strEncoded As String = oEncryptDecrypt.Encode(strReply)
        Assert.NotEqual(strReply, strEncoded)
        Assert.Equal(strReply, oEncryptDecrypt.Decode(strEncoded))
        Assert.Equal(strReply.Split("|"c, ";"c, ","c, "#"c, ":"c).Length, strEncoded.Split("|"c, ";"c, ","c, "#"c, ":"c).Length)
        Assert.Equal("34.50", oEncryptDecrypt.Decode("34.50"))
    End Sub

End Class
