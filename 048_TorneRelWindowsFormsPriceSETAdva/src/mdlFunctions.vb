Module mdlFunctions
    Public bIsPermissionSET As Boolean '//Full flag
    Public bIsPermissionTFEX As Boolean '//Full flag
    Public arrIsSETSymbols As List(Of String) '//Full flag
    Public arrIsTFEXSymbols As List(Of String) '//Full flag
    Public bIsSupportSETTHSIChangeName As Boolean = False '//จะรองรับการเปลี่ยนชื่อ SET และ SETHHSI ให้เป็น SETESG ใช่หรือไม่
    Public bIsSupportSET50FF As Boolean = False '//รองรับหุ้น SET50 Free Float หรือไม่
    Public bIsSupportSET100FF As Boolean = False '//รองรับหุ้น SET100 Free Float หรือไม่ 
    Public strSETTHSIUseName As String = "SETESG" '//ชื่อที่ใช้เรียก SET กับ SETHSI หลากรณีเปลี่ยนเป็น SETESG
    Public strSET50FFUseName As String = "SET50FF" '//ชื่อที่ใช้เรียก SET50 Free Float
    Public strSET100FFUseName As String = "SET100FF" '//ชื่อที่ใช้เรียก SET100 Free Float
    Public dictProfiles As Dictionary(Of String, clsProfile) = New Dictionary(Of String, clsProfile) 'Class contains items of User's profile information
    Public oListOfTFEXInterest As List(Of String) = New List(Of String)
    Public bSupportDisplay10BidOfferSET As Boolean = False 'ระบบรองรับการแสดงผล 10 Bid-Offer ของหลักทรัพย์ SET ปกติหรือไม่

    ''' <summary>
    ''' Non-numeric text, including Nothing and empty text, becomes "0". Numeric text is returned
    ''' unchanged.
    ''' </summary>
    Public Function ChkVal(ByVal Value As String) As String
        If Not IsNumeric(Value) Then
            ChkVal = CType(0, String)
        Else
            ChkVal = Value
        End If
    End Function

    ''' <summary>
    ''' Nothing and whitespace-only input both return an empty string without calling the
    ''' compressor. Other text is trimmed before it is compressed.
    ''' </summary>
    Public Function EncodeBlockSpecialChar(ByVal strRet As String, ByVal strTempKey As String) As String
        If strRet Is Nothing Then
            strRet = ""
        End If
        strRet = strRet.Trim
        If Not strRet = "" Then
            strRet = CompressData(strRet, strTempKey)
        End If
        Return strRet
    End Function

    Private Function CompressData(ByVal Text As String, ByVal KeyCompress As String) As String
        Dim CompressString As Libraries.Compression.CompressString = Nothing
        Try
            ' Text is encoded as UTF-8 with the given passphrase. UnCompressData uses the same
            ' encoding, so the same passphrase must be passed to read the text back.
            CompressString = New Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            With CompressString
                .Passphrase = KeyCompress
                .UnCompressed = Text
                Return .Compressed
            End With
        Catch ex As Exception
            Throw New Exception("[CompressData]" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The default passphrase is empty, which matches only text compressed with an empty key.
    ''' </summary>
    Public Function UnCompressData(ByVal Text As String, Optional ByVal strTempKeyAuth As String = "") As String
        Dim CompressString As Libraries.Compression.CompressString = Nothing
        Try
            CompressString = New Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            If strTempKeyAuth = "" Then
                CompressString.Passphrase = strTempKeyAuth
            Else
                CompressString.Passphrase = strTempKeyAuth
            End If
            CompressString.Compressed = Text
            Return CompressString.UnCompressed
        Catch ex As Exception
            Throw New Exception("[CompressData]" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Orders time ranges by end time, then start time, in the form List.Sort takes as a
    ''' comparison. End times go through CDate, so they are compared as dates, not as text.
    ''' </summary>
    Function Sort(ByVal x As clsTimeItem, ByVal y As clsTimeItem) As Integer
        Try
            'end time compare
            Dim endDate1 As Date = CDate(x.EndTime)
            Dim endDate2 As Date = CDate(y.EndTime)

            Dim val As Integer = endDate1.CompareTo(endDate2)

            If Not val = 0 Then
                Return val
            End If

            'start time compare
            Return x.StartTime.CompareTo(y.StartTime)
        Catch ex As Exception

        End Try
    End Function


End Module
