' Shared helpers that turn stored scan conditions into display and SQL text, tidy numeric strings,
' and map symbol-group labels to and from their enum values. Condition entries are "|"-separated
' records of ";"-separated fields whose field 1 holds an expression such as "x >= 5" or "x between
' 1 and 5". ReplaceIndicatorToNew renames indicators there through the parallel arrIndicatorOld
' and arrIndicatorNew arrays. ReplaceToSQL swaps names for SQL from dictAllDisplayIndicators and
' moves "dp." terms into a ByRef list, and ReplaceBetweenCase expands between terms in such a
' list. Most routines catch every exception and return what they hold so far or their input.
' Option Compare Text makes =, <>, Select Case, and InStr, Split and Replace calls without an
' explicit CompareMethod ignore case.
Option Compare Text

Module mdlFunctions
    ''' <summary>
    ''' Add error to log
    ''' </summary>
    ''' <param name="method_name"></param>
    ''' <param name="ex"></param>
    Public Sub AddErrorToLog(ByVal method_name As String, ByVal ex As System.Exception)
        ' The error is forwarded only when wcRefTotalScan is set; with no reference the exception
        ' is dropped and nothing is recorded.
        If wcRefTotalScan IsNot Nothing Then
            wcRefTotalScan.SendErrorMsgToMainApp(method_name, ex)
        End If
    End Sub
    ''' <summary>
    ''' Builds a StackTrace from the exception with file information requested, so the text holds
    ''' every frame, with file and line where debug symbols allow, not a single line number. Any
    ''' failure returns an empty string.
    ''' </summary>
    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strMsg As String = ""
        Try
            Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(oEx, True)
            strMsg = st.ToString.Trim
        Catch ex As Exception
        End Try

        Return strMsg
    End Function

    ''' <summary>
    ''' This function use for replace old indicator to new indicator
    ''' </summary>
    Public Function ReplaceIndicatorToNew(ByVal strCondition As String)
        ' Each "|" entry is split on ";", and field 1 is parsed into a left side, an operator and
        ' a right side. Non-numeric sides are renamed by ReplaceParameter, and the entry is
        ' rebuilt with single spaces around the operator. For example, with "rsi" in
        ' arrIndicatorOld, "A;rsi>=70" becomes "A;" plus the new name plus " >= 70". The caller's
        ' text is only replaced at the end, so an exception reaching the outer Catch returns the
        ' input unchanged.
        Try
            Dim strTempArr() As String = Split(strCondition, "|")
            Dim strTempNewValue As String

            For k As Integer = 0 To UBound(strTempArr)
                Dim strFirstPara As String = ""
                Dim strOperator As String = ""
                Dim strSecondPara As String = ""
                Dim strResult As String = ""
                Dim isBetween As Boolean = False
                strTempNewValue = ""
                Dim arrSplitCondition() As String = Nothing
                Dim arrTest2() As String

                Try

                    ' If field 1 is missing, the error is caught here and strFirstPara stays
                    ' empty. No operator is found, and the entry is rebuilt as field 0 followed by
                    ' ";".
                    arrSplitCondition = Split(strTempArr(k), ";")
                    strFirstPara = arrSplitCondition(1)

                Catch ex As Exception

                End Try


                ' Between forms are tested before the symbol operators, and "not between" before
                ' "between", because "between" is a substring of it. Two-character operators are
                ' tried before ">", "<" and "=", so ">=" is never split as ">".
                If InStr(strFirstPara.ToLower, "between") > 0 Then
                    isBetween = True

                    If InStr(strFirstPara.ToLower, "not between") > 0 Then
                        strOperator = "not between"
                    Else
                        strOperator = "between"
                    End If
                ElseIf InStr(strFirstPara, ">=") <> 0 Then
                    strOperator = ">="
                ElseIf InStr(strFirstPara, "<=") > 0 Then
                    strOperator = "<="
                ElseIf InStr(strFirstPara, "<>") > 0 Then
                    strOperator = "<>"
                ElseIf InStr(strFirstPara, ">") > 0 Then
                    strOperator = ">"
                ElseIf InStr(strFirstPara, "<") > 0 Then
                    strOperator = "<"
                ElseIf InStr(strFirstPara, "=") > 0 Then
                    strOperator = "="
                End If

                If isBetween = False Then
                    ' If no operator was found, strOperator is empty. Split then returns the whole
                    ' text as one element, and only the left side is kept.
                    arrTest2 = Split(strFirstPara, strOperator)
                    strResult = arrTest2(0).Trim
                    If strOperator <> "" Then
                        strSecondPara = arrTest2(1).Trim
                    End If
                    strFirstPara = ""

                    ' Numeric operands are left as they are, so constants are never looked up as
                    ' indicator names.
                    If strResult <> "" AndAlso IsNumeric(strResult) = False Then
                        ReplaceParameter(strResult)
                    End If

                    If strSecondPara <> "" AndAlso IsNumeric(strSecondPara) = False Then
                        ReplaceParameter(strSecondPara)
                    End If

                    strFirstPara = Trim(strResult & " " & strOperator & " " & strSecondPara)

                    ' Entries of one or two fields are rebuilt from field 0 and the new
                    ' expression. Longer entries copy fields 2 to 8 back, so they need at least
                    ' nine fields, or the index throws and the whole input comes back unchanged.
                    If arrSplitCondition.Length <= 2 Then
                        strTempNewValue = arrSplitCondition(0) & ";" & strFirstPara
                    Else
                        strTempNewValue = arrSplitCondition(0) & ";" & strFirstPara & ";" & arrSplitCondition(2) & ";" & arrSplitCondition(3) & ";" & arrSplitCondition(4) & ";" & arrSplitCondition(5) & ";" & arrSplitCondition(6) & ";" & arrSplitCondition(7) & ";" & arrSplitCondition(8)
                    End If

                    strTempArr(k) = strTempNewValue
                Else
                    ' For between, only the left operand is renamed. The bounds, such as "1 and
                    ' 5", are kept verbatim, and the keyword is rewritten in title case.
                    arrTest2 = Split(strFirstPara, strOperator)
                    strResult = arrTest2(0).Trim
                    strSecondPara = arrTest2(1).Trim
                    ReplaceParameter(strResult)

                    If strOperator = "between" Then
                        strOperator = "Between"
                    Else
                        strOperator = "Not Between"
                    End If

                    strFirstPara = Trim(strResult & " " & strOperator & " " & strSecondPara)
                    If arrSplitCondition.Length <= 2 Then
                        strTempNewValue = arrSplitCondition(0) & ";" & strFirstPara
                    Else
                        strTempNewValue = arrSplitCondition(0) & ";" & strFirstPara & ";" & arrSplitCondition(2) & ";" & arrSplitCondition(3) & ";" & arrSplitCondition(4) & ";" & arrSplitCondition(5) & ";" & arrSplitCondition(6) & ";" & arrSplitCondition(7) & ";" & arrSplitCondition(8)
                    End If

                    strTempArr(k) = strTempNewValue
                End If

                strFirstPara = ""
                strSecondPara = ""
                strResult = ""
                arrTest2 = Nothing
            Next

            strTempNewValue = ""

            ' Entries are rejoined with a "|" after each one, and NormalizeString drops the last
            ' one, restoring the original separator layout.
            Try
                Dim m As Integer
                For m = 0 To UBound(strTempArr)
                    strTempNewValue += strTempArr(m) & "|"
                Next
                NormalizeString(strTempNewValue)
            Catch ex As Exception
                strTempNewValue = strCondition
            End Try

            strCondition = strTempNewValue
        Catch ex As Exception
        End Try

        Return strCondition
    End Function

    ''' <summary>
    ''' Replace Value To Double
    ''' </summary>
    ''' <param name="decRet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetValueToDouble(ByVal decRet As String) As String
        ' FixedValue starts as "0", because the Integer converts to String. The same "0" is
        ' returned for zero, for text that cannot be compared numerically with 0, and after any
        ' exception.
        Dim FixedValue As String = 0

        Try
            Dim strTemp = decRet
            Dim strTempBefore As String
            Dim strTempAfter As String

            ' This comparison converts decRet to a number, so "0", "0.00" and similar skip all
            ' trimming. Non-numeric text throws here, and the Catch returns "0".
            If decRet <> 0 Then
                If InStr(strTemp, ".") > 0 AndAlso decRet <> 0 Then
                    Dim dValue() As String
                    ' Worked examples: "0012.5000" gives "12" before the point and "5" after it,
                    ' returning "12.5". "3.000" has an all-zero fraction, so it goes through CDbl
                    ' and returns "3". ".5" returns "0.5", and "-.5" returns "-0.5".
                    dValue = Split(strTemp, ".")
                    strTempBefore = dValue(0)
                    If strTempBefore = "" Then
                        strTempBefore = "0"
                    ElseIf strTempBefore = "-" Then
                        strTempBefore = "-0"
                    End If
                    ' Only a non-negative integer part is trimmed. A positive one loses its
                    ' leading zeros through InitialDecimalFromBefore, and a zero such as "00"
                    ' becomes "0" through CDbl.
                    If InStr(strTempBefore, "-") <= 0 Then
                        If strTempBefore > 0 Then
                            strTempBefore = InitialDecimalFromBefore(strTempBefore)
                        Else
                            strTempBefore = CDbl(strTempBefore)
                        End If
                    End If

                    strTempAfter = dValue(1)
                    ' A missing or non-numeric fraction is treated as "0", and any minus sign
                    ' inside the fraction is removed.
                    If strTempAfter = "" OrElse IsNumeric(strTempAfter) = False Then
                        strTempAfter = "0"
                    End If
                    If strTempAfter <> "" Then
                        strTempAfter = strTempAfter.Replace("-", "")
                    End If

                    ' A fraction that evaluates above zero only loses trailing zeros and keeps
                    ' leading ones, so "0500" becomes "05". An all-zero fraction gives a
                    ' whole-number result through CDbl.
                    If strTempAfter > 0 Then
                        strTempAfter = InitialDecimalFromAfter(strTempAfter)
                        FixedValue = strTempBefore + "." + strTempAfter
                    Else
                        strTempAfter = CDbl(strTempAfter)
                        FixedValue = strTempBefore + "." + strTempAfter
                        FixedValue = CDbl(FixedValue)
                    End If
                Else
                    ' Without a decimal point, only leading zeros are stripped, so "00120" becomes
                    ' "120" and its trailing zero stays.
                    FixedValue = InitialDecimalFromBefore(decRet)
                End If
            End If
        Catch ex As Exception

        End Try
        Return FixedValue
    End Function

    ''' <summary>
    ''' Check Initial Decimal From Before
    ''' </summary>
    ''' <param name="strRet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InitialDecimalFromBefore(ByVal strRet As String) As String
        ' Strips leading zeros from an integer string and puts any minus sign back in front, so
        ' "-0042" becomes "-42". A one-character string comes back unchanged. A string whose last
        ' character is not a digit only loses that last character. An all-zero string such as
        ' "000" comes back empty.
        Dim intBefore As Integer
        Dim strCutted = ""
        Dim charString As String
        Dim strNegative As String = ""
        Dim strCheckLast
        Try
            If strRet.Length > 1 Then
                strCheckLast = strRet.Substring(strRet.Length - 1, 1)
                If IsNumeric(strCheckLast) Then
                    If InStr(strRet, "-") > 0 Then
                        strNegative = "-"
                        strRet = strRet.Replace("-", "")
                    End If

                    ' intBefore counts the digits before the first nonzero digit, and that count
                    ' is the start index of the kept substring.
                    For i As Integer = 0 To strRet.Length - 1
                        charString = strRet(i)
                        If IsNumeric(charString) Then
                            If charString = 0 Then
                            Else
                                Exit For
                            End If
                        End If
                        If IsNumeric(charString) Then
                            intBefore += 1
                        End If
                    Next

                    strCutted = strNegative + strRet.Substring(intBefore, strRet.Length - intBefore)
                Else
                    strCutted = strRet.Substring(0, strRet.Length - 1)
                End If
            Else
                strCutted = strRet
            End If
        Catch ex As Exception

        End Try
        Return strCutted
    End Function


    ''' <summary>
    ''' Check Initial Decimal From After
    ''' </summary>
    ''' <param name="strRet"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function InitialDecimalFromAfter(ByVal strRet As String) As String
        ' Walks from the end, counting zero characters until the first nonzero one, then cuts them
        ' off: "5000" becomes "5" and "0500" becomes "05". Each character is compared numerically
        ' with 0, so a non-digit raises an exception and the function returns an empty string.
        Dim charString As String
        Dim AfterDecimal As Integer
        Dim strCutted = ""

        Try
            For i As Integer = strRet.Length - 1 To 0 Step -1
                charString = strRet(i)
                If charString <> 0 Then
                    Exit For
                Else
                    AfterDecimal += 1
                End If
            Next
            strCutted = strRet.Substring(0, strRet.Length - AfterDecimal)
        Catch ex As Exception

        End Try
        Return strCutted
    End Function

    ''' <summary>
    ''' Replace Parameter
    ''' </summary>
    ''' <param name="strCondition"></param>
    ''' <remarks></remarks>
    Private Sub ReplaceParameter(ByRef strCondition As String)
        ' The operand is ByRef and is replaced in place. It matches an arrIndicatorOld entry when
        ' both are equal after trimming and ignoring case. The swap itself uses String.Replace,
        ' which is case-sensitive, so it changes the text only when the casing agrees. The loop
        ' does not stop at a match, so a later entry equal to the new name renames it again.
        ' arrIndicatorNew must hold each replacement at the same index.
        Try
            Dim i As Integer
            For i = 0 To arrIndicatorOld.Length - 1
                If strCondition.Trim.ToLower = arrIndicatorOld(i).Trim.ToLower Then
                    strCondition = strCondition.Replace(arrIndicatorOld(i), arrIndicatorNew(i)).Trim
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only the lower-case entities &amp;gt; and &amp;lt; become &gt; and &lt;. String.Replace
    ''' matches case-sensitively and leaves other entities alone.
    ''' </summary>
    Public Function ReplaceSignCompression(ByVal strRet As String) As String
        Try
            strRet = strRet.Replace("&gt;", ">")
            strRet = strRet.Replace("&lt;", "<")
        Catch ex As Exception

        End Try
        Return strRet
    End Function
    ''' <summary>
    ''' Reverses the escape codes for the characters that delimit condition text ("|" between
    ''' entries, ";" between fields), and for comma, quote, apostrophe, colon and hash, then turns
    ''' &amp;nbsp; into a space. The codes have no terminator, so any matching substring is
    ''' converted wherever it occurs.
    ''' </summary>
    Public Function Decode(ByVal Value As String) As String
        Dim strTempData As String = ""
        ' Each Replace passes CompareMethod.Binary, which overrides Option Compare Text, so
        ' '&nbsp;' is matched only in lower case.
        strTempData = Replace(Value, "&166", "|", 1, -1, CompareMethod.Binary)
        strTempData = Replace(strTempData, "&59", ";", 1, -1, CompareMethod.Binary)
        strTempData = Replace(strTempData, "&44", ",", 1, -1, CompareMethod.Binary)
        strTempData = Replace(strTempData, "&34", Chr(34), 1, -1, CompareMethod.Binary)
        strTempData = Replace(strTempData, "&39", "'", 1, -1, CompareMethod.Binary)
        strTempData = Replace(strTempData, "&58", ":", 1, -1, CompareMethod.Binary)
        strTempData = Replace(strTempData, "&35", "#", 1, -1, CompareMethod.Binary)
        strTempData = Replace(strTempData, "&nbsp;", " ", 1, -1, CompareMethod.Binary)

        Return strTempData
    End Function
    ''' <summary>
    ''' Produces the bracketed label for a symbol group. Most members get fixed text, ELEMENTS4 and
    ''' CUSTOMIZE get the strTempFavorite text, and SETEXCLUDEDW, SET50FF, SET100FF and SETTHSI
    ''' (when bIsSupportSETTHSIChangeName is set) get module-level name variables. For example,
    ''' INDUSTRY with "X" gives "[ INDUSTRY : X ]".
    ''' </summary>
    Public Function GetConditionText(ByVal eSymbolType As enumSymbolType, ByVal strSector As String, ByVal strIndustry As String, ByVal strTempFavorite As String) As String
        Dim strTempConditionText As String = ""

        Try
            Select Case eSymbolType
                Case enumSymbolType.ALL_MARKET
                    strTempConditionText = "ALL MARKET"
                Case enumSymbolType.INDUSTRY
                    strTempConditionText = "INDUSTRY : " & strIndustry
                Case enumSymbolType.SECTOR
                    strTempConditionText = "SECTOR : " & strSector
                Case enumSymbolType.MAI
                    strTempConditionText = "MAI"
                Case enumSymbolType.SET
                    strTempConditionText = "SET"
                Case enumSymbolType.SETEXCLUDEDW
                    strTempConditionText = strSETNotDW
                Case enumSymbolType.DERIVATIVEWARRANT
                    strTempConditionText = "DERIVATIVE WARRANT"
                Case enumSymbolType.ETF
                    strTempConditionText = "ETF"
                Case enumSymbolType.L_I_ETF
                    strTempConditionText = "L&I ETF"
                Case enumSymbolType.SET50
                    strTempConditionText = "SET50"
                Case enumSymbolType.SET100
                    strTempConditionText = "SET100"
                Case enumSymbolType.FOREIGN
                    strTempConditionText = "Foreign"
                Case enumSymbolType.WARRANT
                    strTempConditionText = "Warrant"
                Case enumSymbolType.ALL_SECTOR
                    strTempConditionText = "ALL SECTOR"
                Case enumSymbolType.SETHD
                    strTempConditionText = "SETHD"
                Case enumSymbolType.DR
                    strTempConditionText = "DR"
                Case enumSymbolType.DRx
                    strTempConditionText = "DRx"
                Case enumSymbolType.TFEX
                    strTempConditionText = "TFEX"
                Case enumSymbolType.ELEMENTS4
                    If Not strTempFavorite = "" Then
                        strTempConditionText = strTempFavorite
                    End If
                Case enumSymbolType.CUSTOMIZE
                    If Not strTempFavorite = "" Then
                        strTempConditionText = strTempFavorite
                    End If
                Case enumSymbolType.sSET
                    strTempConditionText = "sSET"
                Case enumSymbolType.SETCLMV
                    strTempConditionText = "SETCLMV"
                Case enumSymbolType.SETTHSI
                    If bIsSupportSETTHSIChangeName = False Then
                        strTempConditionText = "SETTHSI"
                    Else
                        strTempConditionText = strSETTHSIUseName
                    End If
                Case enumSymbolType.SET50FF
                    strTempConditionText = strSET50FFUseName
                Case enumSymbolType.SET100FF
                    strTempConditionText = strSET100FFUseName
                Case enumSymbolType.SETWB
                    strTempConditionText = "SETWB"
            End Select
        Catch ex As Exception
        Finally
            ' Finally wraps the label in every case, so an unlisted member or an empty favorite
            ' name still returns "[  ]" rather than an empty string.
            strTempConditionText = "[ " & strTempConditionText & " ]"
        End Try

        Return strTempConditionText
    End Function

    ''' <summary>
    ''' Removes exactly one trailing character; the loops in this module that append a separator
    ''' after every item call it to drop the last one. An empty string is left alone, and since
    ''' Nothing equals "" in a VB comparison, Nothing is left alone too.
    ''' </summary>
    Public Sub NormalizeString(ByRef strRet As String)
        If Not strRet = "" Then
            strRet = strRet.Substring(0, strRet.Length - 1)
        End If
    End Sub
    ''' <summary>
    ''' Rewrites each ";"-separated term in place. "p between 1 and 5" becomes "p &gt;= 1;p &lt;=
    ''' 5", which adds a term, and "p not between 1 and 5" becomes "p &lt; 1 or p &gt; 5". Splitting
    ''' on the keywords and on "and" ignores case because of Option Compare Text. An exception in
    ''' the loop leaves the caller's string as it was.
    ''' </summary>
    Public Sub ReplaceBetweenCase(ByRef strSpecialFields As String)
        Try
            If Not strSpecialFields = "" Then
                Dim arrIndicator As String() = Split(strSpecialFields, ";")
                Dim arrIndicatorSplit As String()
                Dim arrIndicatorTemp As String()
                Dim strTempCondition As String
                Dim i As Integer
                Dim isReplace As Boolean
                For i = 0 To arrIndicator.Length - 1
                    If Not arrIndicator(i) = "" Then
                        If InStr(arrIndicator(i).ToLower, "not between") > 0 Then
                            strTempCondition = ""
                            arrIndicatorSplit = Split(arrIndicator(i), "not between")
                            ' The text after the keyword must contain "and", or indexing element 1
                            ' throws and the whole string is left unchanged.
                            arrIndicatorTemp = Split(arrIndicatorSplit(1), "and")
                            strTempCondition = strTempCondition & arrIndicatorSplit(0).Trim & " < " & arrIndicatorTemp(0).Trim & " or "
                            strTempCondition = strTempCondition & arrIndicatorSplit(0).Trim & " > " & arrIndicatorTemp(1).Trim
                            arrIndicator(i) = strTempCondition
                        ElseIf Not arrIndicator(i) = "" Then
                            If InStr(arrIndicator(i).ToLower, "between") > 0 Then
                                strTempCondition = ""
                                arrIndicatorSplit = Split(arrIndicator(i), "between")
                                arrIndicatorTemp = Split(arrIndicatorSplit(1), "and")
                                strTempCondition = strTempCondition & arrIndicatorSplit(0).Trim & " >= " & arrIndicatorTemp(0).Trim & ";"
                                strTempCondition = strTempCondition & arrIndicatorSplit(0).Trim & " <= " & arrIndicatorTemp(1).Trim
                                arrIndicator(i) = strTempCondition
                            End If
                        End If
                    End If
                Next

                ' Terms are rejoined with a ";" after each one only when there was more than one,
                ' then the last ";" is dropped. An input ending in ";" keeps its trailing
                ' separator, because its empty last term gets one of its own.
                strSpecialFields = ""
                For i = 0 To arrIndicator.Length - 1
                    strSpecialFields += arrIndicator(i)
                    If arrIndicator.Length > 1 Then
                        isReplace = True
                        strSpecialFields += ";"
                    End If
                Next

                If isReplace Then
                    NormalizeString(strSpecialFields)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Translates one condition into SQL text. The operator is found (between forms first, then
    ''' two-character symbols before one-character ones), and the text is split on it. Each
    ''' non-numeric side whose trimmed lower-case text is a key of dictAllDisplayIndicators is
    ''' replaced by that entry's Sql. For between, only the left side is translated. For example, "x
    ''' between 1 to 5" with x mapped to S returns "S Between 1 and 5".
    ''' </summary>
    Public Function ReplaceToSQL(ByVal Value As String, ByVal oConfigurations As clsConfigurations, Optional ByVal eSortType As enumSortType = enumSortType.ASC, Optional ByRef strSpecialFields As String = "", Optional ByVal eConType As enumConditionType = enumConditionType.TECHNICAL) As String
        Dim strRet As String = ""

        Try
            If Not Trim(Value) = "" Then
                Dim strTempCondition = Value

                Dim strOperator As String = ""
                Dim arrValue() As String = Nothing
                Dim strReformatCondition As String = ""
                Dim bIsBetween As Boolean

                If InStr(strTempCondition.ToLower, "not between") > 0 Then
                    strOperator = "Not Between"
                    bIsBetween = True
                ElseIf InStr(strTempCondition.ToLower, "between") > 0 Then
                    strOperator = "Between"
                    bIsBetween = True
                ElseIf InStr(strTempCondition.ToLower, "<>") > 0 Then
                    strOperator = "<>"
                ElseIf InStr(strTempCondition.ToLower, "<=") > 0 Then
                    strOperator = "<="
                ElseIf InStr(strTempCondition.ToLower, ">=") > 0 Then
                    strOperator = ">="
                ElseIf InStr(strTempCondition.ToLower, ">") > 0 Then
                    strOperator = ">"
                ElseIf InStr(strTempCondition.ToLower, "<") > 0 Then
                    strOperator = "<"
                ElseIf InStr(strTempCondition.ToLower, "=") > 0 Then
                    strOperator = "="
                End If

                Dim strParameterValue As String = ""
                Dim strStaticValue As String = ""
                Dim oConfig As clsConfiguration

                ' With no operator, strOperator is empty, Split returns the whole text as one
                ' element, and the result is only the translated left side.
                arrValue = Split(strTempCondition, strOperator)

                If Not arrValue Is Nothing Then
                    strParameterValue = arrValue(0)
                    If Not strParameterValue = "" Then
                        If Not IsNumeric(strParameterValue) Then
                            oConfig = Nothing
                            If dictAllDisplayIndicators.ContainsKey(strParameterValue.Trim.ToLower) Then
                                oConfig = dictAllDisplayIndicators.Item(strParameterValue.Trim.ToLower)
                                strParameterValue = oConfig.Sql
                            End If
                        End If
                    End If

                    If arrValue.Length >= 2 Then
                        strStaticValue = arrValue(1)
                    End If

                    If bIsBetween = False Then
                        If Not strStaticValue = "" Then
                            If Not IsNumeric(strStaticValue) Then
                                oConfig = Nothing
                                If dictAllDisplayIndicators.ContainsKey(strStaticValue.Trim.ToLower) Then
                                    oConfig = dictAllDisplayIndicators.Item(strStaticValue.Trim.ToLower)
                                    strStaticValue = oConfig.Sql
                                End If
                            End If
                        End If
                        strReformatCondition = strParameterValue.Trim & " " & strOperator.Trim & " " & strStaticValue.Trim
                    Else
                        strReformatCondition = strParameterValue.Trim & " " & strOperator.Trim & " " & strStaticValue.Trim
                    End If

                    strRet = strReformatCondition.Trim

                    ' A result containing "dp." in any case is appended, with a ";", to the
                    ' caller's strSpecialFields. It is returned as well only for MIXED conditions;
                    ' otherwise an empty string is returned and the term lives only in that list.
                    If InStr(strRet, "dp.") > 0 Then
                        strSpecialFields += strRet + ";"
                        If eConType <> enumConditionType.MIXED Then
                            strRet = ""
                        End If
                    End If
                End If
            End If

            ' Between bounds written with " to " are rewritten with " and ", both in the returned
            ' text and across the whole accumulated strSpecialFields, which is the form
            ' ReplaceBetweenCase splits on.
            If Not strRet = "" Then
                If InStr(strRet, "between") > 0 Then
                    strRet = Replace(strRet, " to ", " and ")
                End If
            End If

            If Not strSpecialFields = "" Then
                If InStr(strSpecialFields, "between") > 0 Then
                    strSpecialFields = Replace(strSpecialFields, " to ", " and ")
                End If
            End If

        Catch ex As Exception

        End Try
        Return strRet
    End Function
    ''' <summary>
    ''' Reduces a condition to "#"-separated operands: "a between 1 to 5" becomes "a#1#5", and "a
    ''' &gt;= 5" becomes "a # 5". Two-character operators are replaced before "&lt;", "&gt;" and
    ''' "=", or "&gt;=" would turn into "##". The between keywords, " to " and " and " are replaced
    ''' only with their surrounding spaces, so they must be written as separate words.
    ''' </summary>
    Public Sub ReplaceString(ByRef strCondition As String)
        strCondition = Replace(strCondition, "<>", "#")
        strCondition = Replace(strCondition, ">=", "#")
        strCondition = Replace(strCondition, "<=", "#")
        strCondition = Replace(strCondition, "<", "#")
        strCondition = Replace(strCondition, ">", "#")
        strCondition = Replace(strCondition, "=", "#")
        If InStr(strCondition.Trim.ToLower, "not between") > 0 Then
            strCondition = Replace(strCondition, " not between ", "#")
            strCondition = Replace(strCondition, " Not Between ", "#")
            strCondition = Replace(strCondition, " to ", "#")
            strCondition = Replace(strCondition, " To ", "#")
            strCondition = Replace(strCondition, " and ", "#")
            strCondition = Replace(strCondition, " And ", "#")
        ElseIf InStr(strCondition.Trim.ToLower, "between") > 0 Then
            strCondition = Replace(strCondition, " between ", "#")
            strCondition = Replace(strCondition, " Between ", "#")
            strCondition = Replace(strCondition, " to ", "#")
            strCondition = Replace(strCondition, " To ", "#")
            strCondition = Replace(strCondition, " and ", "#")
            strCondition = Replace(strCondition, " And ", "#")
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when strConfig is a key of oConfigurations.Configurations and that entry's
    ''' Type is TECHNICAL. A missing key, or any exception such as a Nothing collection, gives
    ''' False.
    ''' </summary>
    Public Function IsTypeOf(ByVal strConfig As String, ByVal oConfigurations As clsConfigurations) As Boolean
        IsTypeOf = False
        Try
            If oConfigurations.Configurations.ContainsKey(strConfig) Then
                Dim oConfig As clsConfiguration = oConfigurations.Configurations.Item(strConfig)
                If oConfig.Type = enumConditionType.TECHNICAL Then
                    IsTypeOf = True
                End If
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Builds the display text stored in a condition's ReplaceString. The part before " (Period : "
    ''' is split into operands by ReplaceString, and each non-numeric operand is wrapped in single
    ''' quotes. "RSI &gt; 70 (Period : 14)" gives "'RSI' &gt; 70", and "RSI between 30 to 70" gives
    ''' "'RSI' Between 30 To 70".
    ''' </summary>
    Private Function MixedString(ByRef oCondition As clsCondition) As String
        Dim strTempCondition = ""
        Dim isBetween As Boolean = False
        Dim arrValue As String()
        Dim strOperator As String = ""

        Try
            ' Everything from " (Period : " onward is dropped before parsing, and this split
            ' ignores case.
            Dim strTemp As String = Split(oCondition.Condition, " (Period : ")(0)
            Dim StrTempSplit As String = strTemp
            arrValue = Split(strTemp, " ")
            ReplaceString(strTemp)

            If InStr(StrTempSplit.Trim.ToLower, "not between") > 0 Then
                strOperator = "Not Between"
            ElseIf InStr(StrTempSplit.Trim.ToLower, "between") > 0 Then
                strOperator = "Between"
            Else
                ' A symbol operator is recognised only as a separate space-delimited word.
                ' "RSI>70" yields none, so the fallback below returns the whole condition quoted,
                ' for example "'RSI>70 (Period : 14)'".
                For i As Integer = 0 To UBound(arrValue)
                    If arrValue(i).Trim <> "" AndAlso IsNumeric(arrValue(i).Trim) = False Then
                        Select Case arrValue(i).Trim.ToLower
                            Case ">", "<", ">=", "<=", "=", "<>"
                                strOperator = arrValue(i).Trim
                                Exit For
                        End Select
                    End If
                Next
            End If

            arrValue = Nothing

            arrValue = Split(strTemp, "#")

            If (Not strOperator = "") AndAlso (Not arrValue Is Nothing) AndAlso arrValue.Length >= 2 Then
                If InStr(strOperator.ToLower, "between") > 0 Then
                    isBetween = True
                End If

                For i As Integer = 0 To UBound(arrValue)
                    If i = 0 Then
                        If IsNumeric(arrValue(i).Trim) = False Then
                            strTempCondition += "'" & arrValue(i).Trim & "' " & strOperator & " "
                        Else
                            strTempCondition += "" & arrValue(i).Trim & " " & strOperator & " "
                        End If
                    ElseIf i >= 1 Then
                        If IsNumeric(arrValue(i).Trim) = False Then
                            strTempCondition += "'" & arrValue(i).Trim & "'"
                        Else
                            strTempCondition += "" & arrValue(i).Trim & ""
                        End If
                        ' For between, " To " goes after the lower bound at index 1, between the
                        ' two quoted or numeric bounds.
                        If isBetween AndAlso i = 1 Then
                            strTempCondition += " To "
                        End If
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

        ' An empty result, whether from a missing operator, fewer than two operands or an
        ' exception, falls back to the full original condition text in single quotes.
        If strTempCondition.Trim = "" Then
            strTempCondition = "'" & oCondition.Condition.Trim & "'"
        End If

        Return strTempCondition.Trim
    End Function
    ''' <summary>
    ''' Stores MixedString's result on the condition. If that call throws, the exception is
    ''' swallowed and ReplaceString keeps its previous value.
    ''' </summary>
    Public Sub SetReplaceString(ByRef oCondition As clsCondition)
        Try
            With oCondition
                .ReplaceString = MixedString(oCondition)
            End With
        Catch ex As Exception

        End Try
    End Sub

    Public Function IsValidCriteriaName(ByVal strName As String) As Boolean
        ' The function result starts as False, so an exception, such as one from a Nothing name,
        ' also returns False without showing any message.
        Try
            ' A name containing '@' or another character the tooltip names, or one already in
            ' dictCriteria, shows a warning and returns False. True only when both checks pass.
            If strName.IndexOfAny(New Char() {"@"c, "\"c, "/"c, ":"c, "*"c, "?"c, Chr(34), "<"c, ">"c, "|"c}) >= 0 Then
                MessageBox.Show("Not allow to use any of @ \ / : * ? "" < > | in criteria name.", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            ElseIf dictCriteria.ContainsKey(strName) Then
                MessageBox.Show("Criteria name '" & strName & "' was already exist!", "Confirm", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Else
                IsValidCriteriaName = True
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Maps a stored group label back to a symbol type, roughly the reverse of GetConditionText,
    ''' though the labels differ: "ALL" here versus "ALL MARKET" there. strTempFavorite is cleared
    ''' first, so the caller never keeps an old name, and it is set only in the two favorite cases
    ''' below.
    ''' </summary>
    Public Function GetSymbolType(ByVal strType As String, ByRef strTempFavorite As String) As enumSymbolType

        strTempFavorite = ""

        Dim sType As enumSymbolType

        ' Select Case compares without regard to case under Option Compare Text. Several cases
        ' compare against module-level name variables, so their matches depend on those values at
        ' call time. An unmatched label leaves sType at the enum's default value.
        Select Case strType.ToUpper
            Case "ALL"
                sType = enumSymbolType.ALL_MARKET
            Case "SECTOR"
                sType = enumSymbolType.SECTOR
            Case "INDUSTRY"
                sType = enumSymbolType.INDUSTRY
            Case "WARRANT"
                sType = enumSymbolType.WARRANT
            Case "SET"
                sType = enumSymbolType.SET
            Case strSETNotDW.ToUpper
                sType = enumSymbolType.SETEXCLUDEDW
            Case "DERIVATIVE WARRANT".ToUpper
                sType = enumSymbolType.DERIVATIVEWARRANT
            Case "SET50"
                sType = enumSymbolType.SET50
            Case "SET100"
                sType = enumSymbolType.SET100
            Case "FOREIGN", "FOREION"
                sType = enumSymbolType.FOREIGN
            Case "MAI"
                sType = enumSymbolType.MAI
            Case "ALL SECTOR" : sType = enumSymbolType.ALL_SECTOR
            Case "SETHD" : sType = enumSymbolType.SETHD
            Case "DR" : sType = enumSymbolType.DR
            Case "DRX" : sType = enumSymbolType.DRx
            Case "ETF" : sType = enumSymbolType.ETF
            Case "L&I ETF" : sType = enumSymbolType.L_I_ETF
            Case "TFEX" : sType = enumSymbolType.TFEX
            Case "SSET" : sType = enumSymbolType.sSET
            Case "SETCLMV" : sType = enumSymbolType.SETCLMV
            Case "SETTHSI", strSETTHSIUseName : sType = enumSymbolType.SETTHSI
            Case strSET50FFUseName : sType = enumSymbolType.SET50FF
            Case strSET100FFUseName : sType = enumSymbolType.SET100FF
            Case "SETWB" : sType = enumSymbolType.SETWB
        End Select

        ' Group names override the Select result. A label containing "@" that is a key of
        ' dictElementSymbolGroup becomes ELEMENTS4. Otherwise, a label mapped to ALL_MARKET that
        ' is a key of dictMyFavorite becomes CUSTOMIZE. In both cases the label itself is returned
        ' in strTempFavorite.
        If InStr(strType, "@") > 0 AndAlso dictElementSymbolGroup.ContainsKey(strType) Then
            sType = enumSymbolType.ELEMENTS4
            strTempFavorite = strType
        ElseIf sType = enumSymbolType.ALL_MARKET AndAlso dictMyFavorite.ContainsKey(strType) Then
            sType = enumSymbolType.CUSTOMIZE
            strTempFavorite = strType
        End If

        Return sType
    End Function

    ''' <summary>
    ''' Comparison for sorting clsCriteria by Criteria in ascending order, with empty names placed
    ''' after all others; Nothing counts as empty because it equals "" in VB. The first parameter is
    ''' y. Non-empty names use String.CompareTo, which is culture-sensitive and not affected by
    ''' Option Compare Text. For example, "B", "", "A" sorts to "A", "B", "".
    ''' </summary>
    Public Function SortCriteriaNameAsc(ByVal y As clsCriteria, ByVal x As clsCriteria) As Integer

        Dim strXCriteria As String = ""
        Dim strYCriteria As String = ""

        strXCriteria = x.Criteria
        strYCriteria = y.Criteria

        If strYCriteria = String.Empty Then
            If strXCriteria = String.Empty Then Return 0
            Return 1
        End If

        If strXCriteria = String.Empty AndAlso strYCriteria <> "" Then Return -1
        If strXCriteria = String.Empty AndAlso strYCriteria <> "" Then Return -1

        Dim compareCriteria As Integer = strYCriteria.CompareTo(strXCriteria)
        If compareCriteria <> 0 Then Return compareCriteria

        Return x.Criteria.CompareTo(y.Criteria)

    End Function

    ''' <summary>
    ''' Sets up a Libraries.Compression.CompressString with UTF-8 and the given passphrase (empty by
    ''' default), assigns the input to Compressed and returns the UnCompressed property. Any failure
    ''' is rethrown as a plain Exception whose message starts with "[CompressData]", so the original
    ''' exception type and stack trace are not kept.
    ''' </summary>
    Public Function UnCompressData(ByVal Text As String, Optional strTempKeyAuth As String = "") As String
        Try
            Dim Compress As Libraries.Compression.CompressString

            Compress = New Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))

            If strTempKeyAuth = "" Then
                Compress.Passphrase = strTempKeyAuth
            Else
                Compress.Passphrase = strTempKeyAuth
            End If

            Compress.Compressed = Text
            Return Compress.UnCompressed
        Catch ex As Exception
            Throw New Exception("[CompressData]" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same ordering as SortCriteriaNameAsc, applied to clsPricePatternDisplay.DisplayName:
    ''' ascending culture-sensitive order, empty or Nothing names last, and the first parameter is
    ''' y.
    ''' </summary>
    Public Function SortDisplayNameAsc(ByVal y As clsPricePatternDisplay, ByVal x As clsPricePatternDisplay) As Integer

        Dim strXDisplayName As String = ""
        Dim strYDisplayName As String = ""

        strXDisplayName = x.DisplayName
        strYDisplayName = y.DisplayName

        If strYDisplayName = String.Empty Then
            If strXDisplayName = String.Empty Then Return 0
            Return 1
        End If

        If strXDisplayName = String.Empty AndAlso strYDisplayName <> "" Then Return -1
        If strXDisplayName = String.Empty AndAlso strYDisplayName <> "" Then Return -1

        Dim compareDisplayName As Integer = strYDisplayName.CompareTo(strXDisplayName)
        If compareDisplayName <> 0 Then Return compareDisplayName

        Return x.DisplayName.CompareTo(y.DisplayName)

    End Function
End Module
