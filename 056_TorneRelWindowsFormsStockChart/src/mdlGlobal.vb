' Holds application-wide settings and helpers shared by the chart control: date formats, symbol
' lists, feature flags, the main chart reference, and converters for template and data payloads.
' Template text goes through CompressString with one fixed passphrase.
' CheckTemplateDataTypeByContent sniffs JSON against compressed XML, and
' ConvertTemplateDataTypeToObject decompresses and parses XML before handing it to
' SerializeProvider.Load. ConvertTemplateDataTypeToString goes the other way, serializing an
' object with XmlSerializer and then compressing it. Date helpers turn a date string into a
' sortable yyyyMMddHHmmss number or into seconds since midnight. AddErrorToLog needs frmMainApp to
' be set before any error is reported.
Imports TorneRel.Windows.Forms.StockChart.TechnicalChart
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Timers
Imports System.Xml
Imports System.Globalization
Imports System.Xml.Serialization
Imports TorneRel.Libraries.WebServiceAPI

Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.Compression


Public Module mdlGlobal
    Public Const FMT_DATE As String = "dd/MM/yy"
    Public Const FMT_DATETIME As String = "dd/MM/yy HH:mm:ss"
    Public Const CURRENT_CACHE_VERSION As String = "2.0"

    Public arrListOfSymbolFund As New List(Of String)()
    Friend enableUserCaching As Boolean = False
    Public _dictTradeScripts As SortedDictionary(Of String, TradeScriptItem)
    Public arrListOfSymbolDRx As New List(Of String)()
    Public arrListOfSymbolTfexFutures As New List(Of String)()
    Public modeTablets As Boolean = False


    Public bIsFundSymbol As Boolean = False
    ''' <summary>
    ''' Must be assigned before AddErrorToLog runs, because that method passes every error through
    ''' this reference.
    ''' </summary>
    Public frmMainApp As StockChart = Nothing
    Public oGlobalCulture As CultureInfo = New System.Globalization.CultureInfo("en-GB")
    ''' <summary>
    ''' Evaluated once, when the module is first used, to that day's date in yyyy-MM-dd form.
    ''' </summary>
    Public strMaxTimestampDRx As String = Now().ToString("yyyy-MM-dd", oGlobalCulture)
    Public bIsSupportSETTHSIChangeName As Boolean = False
    Public bIsSupportSET50FF As Boolean = False
    Public bIsSupportSET100FF As Boolean = False

    Public strSETTHSIUseName As String = "SETESG"
    Public strSET50FFUseName As String = "SET50FF"
    Public strSET100FFUseName As String = "SET100FF"

    ''' <summary>
    ''' Read by CheckLimitAddIndicator, where an empty, non-numeric or negative value means no limit
    ''' is enforced.
    ''' </summary>
    Public strLimitAddIndicatorNumber As String = ""

    ''' <summary>
    ''' The en-US culture with useUserOverride False makes GetDateValue parse the same way whatever
    ''' the user's regional settings are.
    ''' </summary>
    Private fmtProvider As IFormatProvider = New CultureInfo("en-US", False)

    Public Enum ControlStates
        Initializing = 0
        Idle = 1
        UserRequestSymbol = 2
        UserPressDelete = 3
        UserChangePriceStyle = 4
        CreatingIndicator = 5
        Disposing = 6
    End Enum

    ''' <summary>
    ''' Only the first four characters are read as the year, so the string must start with it:
    ''' "2024-02-01" gives True. A string shorter than four characters throws.
    ''' </summary>
    Public Function IsLeapYear(ByVal strDate As String) As Boolean
        IsLeapYear = False
        If System.DateTime.IsLeapYear(CType(strDate.Substring(0, 4), Integer)) Then
            IsLeapYear = True
        End If
    End Function

    ''' <summary>
    ''' The stamp has one-second resolution, so two calls within the same second with the same
    ''' prefix return the same key.
    ''' </summary>
    Public Function GenerateKeyByPrefix(ByVal Prefix As String) As String
        Return String.Format("{0}-{1}", Prefix, DateTime.Now.ToString("yyyyMMddHHmmss"))
    End Function

    ''' <summary>
    ''' Empty, Nothing or non-numeric input becomes the string "0" through implicit conversion;
    ''' numeric text is returned unchanged.
    ''' </summary>
    Public Function ChkVal(ByVal Value As String) As String 'ตรวจสอบค่า
        If Value = "" OrElse Not IsNumeric(Value) Then
            Value = 0
        Else
            Value = Value
        End If
        Return Value
    End Function

    Public Sub AddErrorToLog(ByVal method_name As String, Optional ByVal ex As Exception = Nothing)
        frmMainApp.SendErrorMsgToMainApp(method_name, ex)
    End Sub

    ''' <summary>
    ''' Returns the exception's stack trace, with file and line details when debug symbols exist.
    ''' Returns an empty string for Nothing or if building the trace fails.
    ''' </summary>
    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        GetErrorLineNumber = ""
        Try
            Dim st As StackTrace = Nothing
            If (oEx IsNot Nothing) Then
                st = New StackTrace(oEx, True)
            End If
            If Not (st Is Nothing) Then
                GetErrorLineNumber = st.ToString.Trim
            End If
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Returns True unless adding one more indicator would exceed strLimitAddIndicatorNumber. With
    ''' a command name, only commands whose Mapping contains "IND_" (case-insensitive) are checked.
    ''' With no command, the check always applies. For example, a limit of "5" with 5 indicators
    ''' gives 5+1&gt;5, which shows a warning and returns False; with 4 indicators it returns True.
    ''' A missing chart or indicator list returns True.
    ''' </summary>
    Public Function CheckLimitAddIndicator(ByVal chart As StockChart, Optional ByVal strCommand As String = "") As Boolean
        'Check special case limit add indicator.
        Dim oCommand As TorneRel.Libraries.TechnicalAnalysis.Command = Nothing
        Dim bCheckLimitNumber As Boolean = False
        Dim bIsCheckResult As Boolean = True
        Dim iCurrentIndNumber As String = ""
        Dim iMaxIndNumber As String = strLimitAddIndicatorNumber
        If chart IsNot Nothing Then
            If chart.ActiveChart IsNot Nothing Then
                If chart.ActiveChart.Indicators IsNot Nothing Then
                    If strCommand <> "" Then
                        oCommand = chart.CommandList.GetCommandObject(strCommand)
                        If oCommand IsNot Nothing Then
                            If InStr(oCommand.Mapping, "IND_", CompareMethod.Text) > 0 Then
                                bCheckLimitNumber = True
                            End If
                        End If
                    Else
                        bCheckLimitNumber = True
                    End If

                    ' The count is held as a string and converted back with CInt for the
                    ' comparison below.
                    iCurrentIndNumber = chart.ActiveChart.Indicators.Count
                    If bCheckLimitNumber Then
                        If iMaxIndNumber <> "" AndAlso IsNumeric(iMaxIndNumber) Then
                            If CInt(iMaxIndNumber) >= 0 Then
                                If CInt(iCurrentIndNumber) + 1 > CInt(iMaxIndNumber) Then
                                    MsgBox("Your indicator number usage is limit (" & CInt(iCurrentIndNumber).ToString("#,##0") & " / " & CInt(iMaxIndNumber).ToString("#,##0") & ") !", MsgBoxStyle.Exclamation, "Warning !")
                                    bIsCheckResult = False
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Return bIsCheckResult
    End Function

    ''' <summary>
    ''' Uses the template passphrase, which UnCompressDataTemplateServer must match. Any failure
    ''' returns an empty string instead of throwing.
    ''' </summary>
    Public Function CompressDataTemplateServer(ByVal Text As String) As String
        Try
            Dim strRet As String = ""
            Dim Compress As CompressString

            Compress = New CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            Compress.Passphrase = "<TEMPLATE_PASSPHRASE>"
            Compress.UnCompressed = Text
            strRet = Compress.Compressed

            Return strRet
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Reverses CompressDataTemplateServer with the same passphrase. Wrong or corrupt input returns
    ''' an empty string instead of throwing.
    ''' </summary>
    Public Function UnCompressDataTemplateServer(ByVal Text As String) As String
        Try
            Dim strRet As String = ""
            Dim Compress As CompressString

            Compress = New CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            Compress.Passphrase = "<TEMPLATE_PASSPHRASE>"
            Compress.Compressed = Text
            strRet = Compress.UnCompressed

            Return strRet
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Trims the input and decompresses it to plain text without parsing it as XML. Nothing or
    ''' blank input returns an empty string.
    ''' </summary>
    Public Function ConvertXMLTypeToString(ByVal strRet As String) As String
        Dim strReturn As String = ""
        Dim xRet As XmlDocument = Nothing
        Try
            If strRet Is Nothing Then : strRet = "" : End If
            strRet = strRet.Trim
            If strRet <> "" Then
                strRet = UnCompressDataTemplateServer(strRet)
                strReturn = strRet
            End If
        Catch ex As Exception
        Finally
            If Not (xRet Is Nothing) Then : xRet = Nothing : End If
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Only xml_compress compresses the text; every other type returns it unchanged. Nothing
    ''' returns an empty string.
    ''' </summary>
    Public Function ConvertStringDataTypeToXML(ByVal oTempateDataType As enumTemplateDataType, ByVal oitem As String) As String
        Dim strReturn As String = ""
        Try
            If Not (oitem Is Nothing) Then
                Select Case oTempateDataType
                    Case enumTemplateDataType.xml_compress
                        strReturn = CompressDataTemplateServer(oitem.ToString)
                    Case Else
                        strReturn = oitem.ToString
                End Select
            End If
        Catch ex As Exception

        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Heuristic: content counts as JSON only if it contains "{", "}", ":" and a double or single
    ''' quote. Any other non-blank text is treated as compressed XML. For example, {"a":1} gives
    ''' json_string and "abc" gives xml_compress. Blank input stays json_string.
    ''' </summary>
    Public Function CheckTemplateDataTypeByContent(ByVal strRet As String) As enumTemplateDataType
        Dim oReturn As enumTemplateDataType = enumTemplateDataType.json_string
        If strRet Is Nothing Then : strRet = "" : End If
        strRet = strRet.Trim
        If strRet <> "" Then
            'Check is Json
            If InStr(strRet, "}", CompareMethod.Text) > 0 AndAlso InStr(strRet, ":", CompareMethod.Text) > 0 AndAlso InStr(strRet, "{", CompareMethod.Text) > 0 Then
                If InStr(strRet, Chr(34), CompareMethod.Text) > 0 OrElse InStr(strRet, "'", CompareMethod.Text) > 0 Then
                    Return enumTemplateDataType.json_string
                End If
            End If
            'Not sure so default it to be xml_compress
            oReturn = enumTemplateDataType.xml_compress
        End If
        Return oReturn
    End Function

    ''' <summary>
    ''' Only xml_compress content is decompressed and parsed here. Any exception, including
    ''' malformed XML or a failed decompress, makes the function return Nothing.
    ''' </summary>
    Public Function ConvertTemplateDataTypeToObject(ByVal strRet As String, ByVal oType As Type) As Object
        Dim oReturn As Object = Nothing
        Dim xRet As XmlDocument = Nothing
        Dim oTempateDataType As enumTemplateDataType = enumTemplateDataType.unknown
        Try
            If strRet Is Nothing Then : strRet = "" : End If
            strRet = strRet.Trim
            If strRet <> "" Then
                oTempateDataType = CheckTemplateDataTypeByContent(strRet)
                If oTempateDataType = enumTemplateDataType.xml_compress Then
                    strRet = UnCompressDataTemplateServer(strRet)
                    xRet = New XmlDocument
                    xRet.LoadXml(strRet)
                End If

                oReturn = TorneRel.Libraries.Serialization.SerializeProvider.Load(xRet, oType)
            End If
        Catch ex As Exception
        Finally
            If Not (xRet Is Nothing) Then : xRet = Nothing : End If
        End Try

        Return oReturn
    End Function

    ''' <summary>
    ''' Only xml_compress produces output; other types return an empty string. XmlSerializer is
    ''' built for the object's runtime type, so that type needs a public parameterless constructor,
    ''' and the XML is trimmed before compression.
    ''' </summary>
    Public Function ConvertTemplateDataTypeToString(ByVal oTempateDataType As enumTemplateDataType, ByVal oitem As Object) As String
        Dim strReturn As String = ""
        Dim xRet As XmlDocument = Nothing
        Dim oSerialize As XmlSerializer = Nothing
        Try
            If Not (oitem Is Nothing) Then
                Select Case oTempateDataType
                    Case enumTemplateDataType.xml_compress
                        oSerialize = New System.Xml.Serialization.XmlSerializer(oitem.GetType)
                        Using writer As New StringWriter()
                            oSerialize.Serialize(writer, oitem)
                            strReturn = CompressDataTemplateServer(writer.ToString.Trim)
                        End Using
                End Select
            End If
        Catch ex As Exception
        Finally
            If Not (xRet Is Nothing) Then : xRet = Nothing : End If
            If Not (oSerialize Is Nothing) Then : oSerialize = Nothing : End If
        End Try

        Return strReturn
    End Function

    ''' <summary>
    ''' Encodes a date as a Long in YYYYMMDDhhmmss form: "2004-02-29 13:05:09" gives 20040229130509.
    ''' The string is first normalized through CDate in the current culture. If that fails, the raw
    ''' string is parsed, so it must begin with a four-digit year. Any parse failure returns 0.
    ''' </summary>
    Public Function GetDateValue(ByVal szDate As String) As Long
        Dim iRetDate As Long
        Dim tToday As DateTime

        Try
            Dim szDateFinal As String = ""
            Try
                szDateFinal = Format(CDate(szDate), "yyyy-MM-dd HH:mm:ss")
            Catch ex As Exception
                szDateFinal = szDate
            End Try
            If System.DateTime.IsLeapYear(CType(szDateFinal.Substring(0, 4), Integer)) Then
                tToday = DateTime.Parse(szDateFinal, fmtProvider, DateTimeStyles.NoCurrentDateDefault) '"02/29/2004"
            Else
                tToday = DateTime.Parse(szDateFinal, fmtProvider, DateTimeStyles.NoCurrentDateDefault)
            End If


            Dim m_szHour As Short = CType(tToday.Hour, Short)
            If (m_szHour = 0) Then m_szHour = 12

            ' The literal 10000000000 is a Long, so the whole sum is computed in Long arithmetic
            ' and a four-digit year fits without overflow.
            iRetDate = iRetDate + (tToday.Year * 10000000000)
            iRetDate = iRetDate + (tToday.Month * 100000000)
            iRetDate = iRetDate + (tToday.Day * 1000000)
            iRetDate = iRetDate + (tToday.Hour * 10000)
            iRetDate = iRetDate + (tToday.Minute * 100)
            iRetDate = iRetDate + tToday.Second

            GetDateValue = iRetDate
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Uses a different passphrase from the template helpers, so data and template payloads cannot
    ''' be decoded by each other's routines. Failures are rethrown with a "[CompressData]" prefix
    ''' instead of being swallowed.
    ''' </summary>
    Public Function CompressData(ByVal Text As String) As String


        Dim Compress As CompressString
        Dim strRet As String = ""
        Try
            Compress = New CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            Compress.Passphrase = "<DATA_PASSPHRASE>"
            Compress.UnCompressed = Text
            strRet = Compress.Compressed

            Return strRet
        Catch ex As Exception
            Throw New Exception("[CompressData]" + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Must use the same passphrase as CompressData. Errors are rethrown with the same
    ''' "[CompressData]" prefix.
    ''' </summary>
    Public Function UnCompressData(ByVal Text As String) As String


        Dim Compress As CompressString
        Dim strRet As String = ""
        Try


            Compress = New CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            Compress.Passphrase = "<DATA_PASSPHRASE>"
            Compress.Compressed = Text
            strRet = Compress.UnCompressed

            Return strRet
        Catch ex As Exception
            Throw New Exception("[CompressData]" + ex.Message)
        End Try




    End Function

    ''' <summary>
    ''' Returns seconds since midnight and ignores the date part: 13:05:09 gives 13*3600 + 5*60 + 9
    ''' = 47109. Input is normalized the same way as in GetDateValue.
    ''' </summary>
    Public Function GetDateValueSecondUnit(ByVal szDate As String) As Long
        Dim iRetDate As Long
        Dim tToday As DateTime
        Dim fmtProvider As IFormatProvider

        Try
            fmtProvider = New CultureInfo("en-US", False)
            Dim szDateFinal As String = ""
            Try
                szDateFinal = Format(CDate(szDate), "yyyy-MM-dd HH:mm:ss")
            Catch ex As Exception
                szDateFinal = szDate
            End Try
            If System.DateTime.IsLeapYear(CType(szDateFinal.Substring(0, 4), Integer)) Then
                tToday = DateTime.Parse(szDateFinal, fmtProvider, DateTimeStyles.NoCurrentDateDefault) '"02/29/2004"
            Else
                tToday = DateTime.Parse(szDateFinal, fmtProvider, DateTimeStyles.NoCurrentDateDefault)
            End If


            Dim m_szHour As Short = CType(tToday.Hour, Short)
            If (m_szHour = 0) Then m_szHour = 12

            iRetDate = iRetDate + (tToday.Hour * 3600)
            iRetDate = iRetDate + (tToday.Minute * 60)
            iRetDate = iRetDate + tToday.Second

            GetDateValueSecondUnit = iRetDate
        Catch ex As Exception

        End Try
    End Function

End Module
