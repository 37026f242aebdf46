' Round-trips text through a CompressString built with UTF-8. Each helper sets the passphrase,
' writes one property and reads the other. The tests check that output is shorter and hides the
' plain text, that a different passphrase raises a CryptographicException, and that empty text or
' an empty passphrase still round-trip.
Imports System.Security.Cryptography
Imports TorneRel.Libraries.Compression
Imports Xunit

Public Class CompressStringTests

    Private Shared Function Pack(ByVal strText As String, ByVal strPassphrase As String) As String
        Dim oCompress As New CompressString(System.Text.Encoding.GetEncoding("utf-8"))
        oCompress.Passphrase = strPassphrase
        oCompress.UnCompressed = strText
        Return oCompress.Compressed
    End Function

    Private Shared Function Unpack(ByVal strText As String, ByVal strPassphrase As String) As String
        Dim oCompress As New CompressString(System.Text.Encoding.GetEncoding("utf-8"))
        oCompress.Passphrase = strPassphrase
        oCompress.Compressed = strText
        Return oCompress.UnCompressed
    End Function

    <Fact>
    Public Sub GivesTheTextBackOnlyForTheSamePassphrase()
        Dim strText As String = String.Join("#", Enumerable.Repeat("PTT|34.50;1000;ปตท.", 50))
        Dim strPacked As String = Pack(strText, "KEY-1")
        ' Fifty repeats of the same record make the packed text shorter than the input.
        Assert.True(strPacked.Length < strText.Length)
        Assert.DoesNotContain("PTT", strPacked)
        Assert.Equal(strText, Unpack(strPacked, "KEY-1"))
        Assert.Throws(Of CryptographicException)(Function() Unpack(strPacked, "KEY-2"))
    End Sub

    <Fact>
    Public Sub EmptyPassphraseAndEmptyTextRoundTrip()
        Assert.Equal("", Unpack(Pack("", ""), ""))
        Assert.Equal("abc", Unpack(Pack("abc", ""), ""))
        Assert.Equal("", Unpack("", "KEY-1"))
    End Sub

End Class
