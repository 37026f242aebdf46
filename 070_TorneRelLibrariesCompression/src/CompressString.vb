Imports System.IO
Imports System.IO.Compression
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Compresses text with GZip and locks it with a passphrase, as the web service replies, the saved
''' templates and the cache files carry it. Set UnCompressed and read Compressed to pack; set
''' Compressed and read UnCompressed to unpack. Compressed is base64 text: salt, IV, the AES cipher
''' of the GZip bytes and an HMAC-SHA256 over them, with both keys derived from the passphrase.
''' Unpacking with another passphrase throws a CryptographicException.
''' </summary>
Public Class CompressString

    Private Const SaltLength As Integer = 16
    Private Const IvLength As Integer = 16
    Private Const MacLength As Integer = 32
    Private Const Iterations As Integer = 1000

    Private oEncoding As Encoding
    Private strPassphrase As String = ""
    Private strUnCompressed As String = Nothing
    Private strCompressed As String = Nothing

    Public Sub New(ByVal oTextEncoding As Encoding)
        oEncoding = oTextEncoding
    End Sub

    Public Property Passphrase As String
        Get
            Return strPassphrase
        End Get
        Set(value As String)
            strPassphrase = If(value, "")
        End Set
    End Property

    ''' <summary>
    ''' The packed text. Read after setting UnCompressed, it packs that text with the passphrase.
    ''' </summary>
    Public Property Compressed As String
        Get
            If strCompressed Is Nothing Then strCompressed = Pack(If(strUnCompressed, ""))
            Return strCompressed
        End Get
        Set(value As String)
            strCompressed = value
            strUnCompressed = Nothing
        End Set
    End Property

    ''' <summary>
    ''' The plain text. Read after setting Compressed, it unpacks that text with the passphrase;
    ''' an empty Compressed gives "".
    ''' </summary>
    Public Property UnCompressed As String
        Get
            If strUnCompressed Is Nothing Then strUnCompressed = Unpack(If(strCompressed, ""))
            Return strUnCompressed
        End Get
        Set(value As String)
            strUnCompressed = value
            strCompressed = Nothing
        End Set
    End Property

    Private Function Pack(ByVal strText As String) As String
        Dim arrZipped() As Byte
        Using oStream As New MemoryStream()
            Using oZip As New GZipStream(oStream, CompressionMode.Compress)
                Dim arrPlain() As Byte = oEncoding.GetBytes(strText)
                oZip.Write(arrPlain, 0, arrPlain.Length)
            End Using
            arrZipped = oStream.ToArray()
        End Using

        Dim arrSalt(SaltLength - 1) As Byte
        Using oRandom As New RNGCryptoServiceProvider()
            oRandom.GetBytes(arrSalt)
        End Using

        Dim arrCipherKey() As Byte = Nothing, arrMacKey() As Byte = Nothing
        DeriveKeys(arrSalt, arrCipherKey, arrMacKey)

        Using oAes As Aes = Aes.Create()
            oAes.Key = arrCipherKey
            oAes.GenerateIV()
            Using oStream As New MemoryStream()
                oStream.Write(arrSalt, 0, SaltLength)
                oStream.Write(oAes.IV, 0, IvLength)
                Using oEncryptor As ICryptoTransform = oAes.CreateEncryptor()
                    Dim arrCipher() As Byte = oEncryptor.TransformFinalBlock(arrZipped, 0, arrZipped.Length)
                    oStream.Write(arrCipher, 0, arrCipher.Length)
                End Using
                Using oMac As New HMACSHA256(arrMacKey)
                    Dim arrMac() As Byte = oMac.ComputeHash(oStream.ToArray())
                    oStream.Write(arrMac, 0, MacLength)
                End Using
                Return Convert.ToBase64String(oStream.ToArray())
            End Using
        End Using
    End Function

    Private Function Unpack(ByVal strText As String) As String
        If strText.Trim() = "" Then Return ""

        Dim arrData() As Byte = Convert.FromBase64String(strText)
        If arrData.Length < SaltLength + IvLength + MacLength Then Throw New CryptographicException("The compressed text is too short.")

        Dim arrSalt(SaltLength - 1) As Byte, arrIv(IvLength - 1) As Byte
        Array.Copy(arrData, 0, arrSalt, 0, SaltLength)
        Array.Copy(arrData, SaltLength, arrIv, 0, IvLength)

        Dim arrCipherKey() As Byte = Nothing, arrMacKey() As Byte = Nothing
        DeriveKeys(arrSalt, arrCipherKey, arrMacKey)

        Dim intSigned As Integer = arrData.Length - MacLength
        Using oMac As New HMACSHA256(arrMacKey)
            Dim arrMac() As Byte = oMac.ComputeHash(arrData, 0, intSigned)
            Dim intDiff As Integer = 0
            For i As Integer = 0 To MacLength - 1
                intDiff = intDiff Or (arrMac(i) Xor arrData(intSigned + i))
            Next
            If intDiff <> 0 Then Throw New CryptographicException("The passphrase does not match the compressed text.")
        End Using

        Dim arrZipped() As Byte
        Using oAes As Aes = Aes.Create()
            oAes.Key = arrCipherKey
            oAes.IV = arrIv
            Using oDecryptor As ICryptoTransform = oAes.CreateDecryptor()
                arrZipped = oDecryptor.TransformFinalBlock(arrData, SaltLength + IvLength, intSigned - SaltLength - IvLength)
            End Using
        End Using

        Using oZip As New GZipStream(New MemoryStream(arrZipped), CompressionMode.Decompress)
            Using oReader As New StreamReader(oZip, oEncoding)
                Return oReader.ReadToEnd()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' PBKDF2 over the passphrase and the salt gives 64 bytes: the AES-256 key, then the HMAC key.
    ''' </summary>
    Private Sub DeriveKeys(ByVal arrSalt() As Byte, ByRef arrCipherKey() As Byte, ByRef arrMacKey() As Byte)
        Using oDerive As New Rfc2898DeriveBytes(Encoding.UTF8.GetBytes(strPassphrase), arrSalt, Iterations)
            arrCipherKey = oDerive.GetBytes(32)
            arrMacKey = oDerive.GetBytes(32)
        End Using
    End Sub

End Class
