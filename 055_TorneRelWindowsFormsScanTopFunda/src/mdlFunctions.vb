' Converts between the scanner's enum values and the text used for display and storage: symbol
' groups, comparison operators, sort direction, Y/N flags and number formats. Most conversions
' come in pairs that map in opposite directions and read mdlMain globals such as the configured
' group labels, the SETTHSI rename flag and dictCriteria. Most functions catch their own
' exceptions, pass them to DetectErrorMsg for the main app, and return their starting default.
' Sort orders conditions by Seq and then Tag, and IsValidCriteriaName checks a new name against
' forbidden characters and the names already stored.
Imports TorneRel.Libraries.StockGridView

Module mdlFunctions
    ''' <summary>
    ''' Turns an enumSymbolType value into its market group name. Text matching no case keeps the
    ''' "ALL" default. GetSymbolType reverses this mapping, so keep both lists in step.
    ''' </summary>
    Function GetSymbolTypeIndex(ByVal strSymbolType As String) As String
        Dim strRet As String = "ALL"

        Try

            Select Case strSymbolType

                Case enumSymbolType.TypeAll
                    strRet = "ALL"
                Case enumSymbolType.TypeIndustry
                    strRet = "INDUSTRY"
                Case enumSymbolType.TypeMai
                    strRet = "MAI"
                Case enumSymbolType.TypeSector
                    strRet = "SECTOR"
                Case enumSymbolType.TypeSet
                    strRet = "SET"
                Case enumSymbolType.TypeSet100
                    strRet = "SET100"
                Case enumSymbolType.TypeSet50
                    strRet = "SET50"
                Case enumSymbolType.TypeSETHD
                    strRet = "SETHD"
                Case enumSymbolType.TypeDR
                    strRet = "DR"
                Case enumSymbolType.TypeDRx
                    strRet = "DRx"
                Case enumSymbolType.TypeETF
                    strRet = "ETF"
                Case enumSymbolType.Type_L_I_ETF
                    strRet = "L&I ETF"
                Case enumSymbolType.TypesSET
                    strRet = "sSET"
                Case enumSymbolType.TypeSetExcludeDW
                    ' Groups with configurable labels return the mdlMain globals, so changing
                    ' those globals changes the stored text and what GetSymbolType must match.
                    strRet = strSETExcludeDW
                Case enumSymbolType.TypeDerivativeWarrant
                    strRet = strDW
                Case enumSymbolType.TypeSETCLMV
                    strRet = "SETCLMV"
                Case enumSymbolType.TypeSETTHSI
                    ' Only SETTHSI is gated by a flag; the SET50FF and SET100FF cases always
                    ' return their configured names.
                    If Not bIsSupportSETTHSIChangeName Then
                        strRet = "SETTHSI"
                    Else
                        strRet = strSETTHSIUseName
                    End If
                Case enumSymbolType.TypeSETWB
                    strRet = "SETWB"

                Case enumSymbolType.TypeSET50FF
                    strRet = strSET50FFUseName

                Case enumSymbolType.TypeSET100FF
                    strRet = strSET100FFUseName
            End Select
        Catch ex As Exception
            ' The label is "declaring type, method signature"; strRet keeps whatever it held when
            ' the exception hit, initially "ALL".
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

        Return strRet
    End Function
    Sub DetectErrorMsg(ByVal strMethodName As String, ByVal ex As Exception)


        ' With no RefMainApp set the exception is dropped without any trace, so errors raised
        ' before the main app reference is assigned are lost.
        If RefMainApp IsNot Nothing Then
            ' Passing True asks for file and line details where debug symbols exist; the main app
            ' receives "message, trace".
            Dim st As New StackTrace(ex, True)
            Dim strDetail As String = st.ToString().Trim()
            RefMainApp.SendErrorMsgToMainApp(strMethodName, ex.Message & ", " & strDetail)
        End If
    End Sub
    Function GetSymbolType(ByVal strType As String) As enumSymbolType
        Dim eSymbolType As enumSymbolType = enumSymbolType.TypeAll

        Try
            ' The input is upper-cased before matching, so every Case value must be upper case to
            ' be reachable; this is why strSETExcludeDW is upper-cased here. Example: "DRx"
            ' becomes "DRX" and gives TypeDRx. A Nothing input throws on ToUpper, is reported, and
            ' returns TypeAll.
            Select Case strType.ToUpper
                Case "ALL"
                    eSymbolType = enumSymbolType.TypeAll
                Case "SECTOR"
                    eSymbolType = enumSymbolType.TypeSector
                Case "INDUSTRY"
                    eSymbolType = enumSymbolType.TypeIndustry
                Case "SET"
                    eSymbolType = enumSymbolType.TypeSet
                Case "SET50"
                    eSymbolType = enumSymbolType.TypeSet50
                Case "SET100"
                    eSymbolType = enumSymbolType.TypeSet100
                Case "MAI"
                    eSymbolType = enumSymbolType.TypeMai

                Case "DR"
                    eSymbolType = enumSymbolType.TypeDR

                Case "DRX"
                    eSymbolType = enumSymbolType.TypeDRx
                Case "ETF"
                    eSymbolType = enumSymbolType.TypeETF

                Case "L&I ETF"
                    eSymbolType = enumSymbolType.Type_L_I_ETF
                Case "SETHD"
                    eSymbolType = enumSymbolType.TypeSETHD
                Case "SSET"
                    eSymbolType = enumSymbolType.TypesSET
                Case strSETExcludeDW.ToUpper
                    eSymbolType = enumSymbolType.TypeSetExcludeDW
                Case strDW
                    eSymbolType = enumSymbolType.TypeDerivativeWarrant
                Case "SETCLMV"
                    eSymbolType = enumSymbolType.TypeSETCLMV
                ' Both the built-in label and the renamed label map to TypeSETTHSI whatever the
                ' flag is, so text saved under either setting reads back to the same group.
                Case "SETTHSI", strSETTHSIUseName
                    eSymbolType = enumSymbolType.TypeSETTHSI
                Case strSET50FFUseName
                    eSymbolType = enumSymbolType.TypeSET50FF
                Case strSET100FFUseName
                    eSymbolType = enumSymbolType.TypeSET100FF
                Case "SETWB"
                    eSymbolType = enumSymbolType.TypeSETWB
            End Select

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

        Return eSymbolType
    End Function


    ''' <summary>
    ''' Has the shape of a Comparison(Of clsCondition): a negative result puts x first.
    ''' </summary>
    Function Sort(ByVal x As clsCondition, ByVal y As clsCondition) As Integer
        Dim iRet As Integer
        Dim dblX As Double = 0, dblY As Double = 0

        Try

            dblY = y.Seq
            dblX = x.Seq

            ' These zero branches give the same order as a plain numeric compare (negatives, zero,
            ' positives), except that two zero Seq values count as equal with no Tag tie-break.
            If dblX = 0 Then
                If dblY = 0 Then
                    iRet = 0
                Else
                    If dblY > 0 Then
                        iRet = -1
                    Else
                        iRet = 1
                    End If
                End If
            ElseIf dblY = 0 AndAlso dblX > 0 Then
                iRet = 1
            ElseIf dblY = 0 AndAlso dblX < 0 Then
                iRet = -1
            Else
                Dim iComp As Integer = dblX.CompareTo(dblY)
                If iComp = 0 Then
                    ' Equal non-zero Seq values are ordered by Tag, e.g. two conditions with Seq 2
                    ' fall back to comparing their Tags.
                    iRet = x.Tag.CompareTo(y.Tag)
                Else
                    iRet = iComp
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try


        ' After an exception iRet is still 0, so the pair is treated as equal.
        Return iRet
    End Function

    Function GetColName(ByVal strTag As String) As String
        Dim strRet As String = ""
        Try
            ' Matching is case-sensitive and expects lower-case tags; any other text, such as "*
            ' P/E", is returned unchanged as the header.
            Select Case strTag
                Case "* p/bv"
                    strRet = "* P/BV"
                Case "* p/e"
                    strRet = "* P/E"
                Case "* dividend"
                    strRet = "* Dividend"
                Case "avgval5"
                    strRet = "AvgVal5(M฿)"
                Case Else
                    strRet = strTag
            End Select
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

        Return strRet


    End Function
    Function FormatNumber(ByVal strText As String) As String

        Dim strRet As String = ""

        Try
            ' IsNumeric guards CDbl, so empty or non-numeric text gives "" instead of throwing.
            If IsNumeric(strText) Then
                ' Two fixed decimals with grouping, e.g. "1234.5" gives "1,234.50" (separators
                ' follow the current culture).
                strRet = Format(CDbl(strText), "#,##0.00")
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

        Return strRet

    End Function

    Function ChgNumberToString(ByVal strText As String) As String

        Dim strRet As String = ""

        Try
            If IsNumeric(strText) Then
                ' No decimals, so the value is rounded, e.g. "1234.6" gives "1,235".
                strRet = Format(CDbl(strText), "#,##0")
            End If
        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

        Return strRet

    End Function
    Function GetSortTypeString(ByVal eSortType As enumSortType) As String

        ' Returns the member name; ConvertSortType matches the lower-cased names "ascending" and
        ' "descending", so the two functions round-trip only while the members keep those names.
        Return eSortType.ToString

    End Function
    Function GetComparisionString(ByVal eComparision As enumComparisons) As String
        Dim strRet As String = ""

        Try
            ' Inverse of ConvertToComparision; a value not listed returns "".
            Select Case eComparision
                Case enumComparisons.Between
                    strRet = "Between"
                Case enumComparisons.Equal
                    strRet = "="
                Case enumComparisons.Greater
                    strRet = ">"
                Case enumComparisons.GreaterEqual
                    strRet = ">="
                Case enumComparisons.Less
                    strRet = "<"
                Case enumComparisons.LessEqual
                    strRet = "<="
                Case enumComparisons.None
                    strRet = "None"
                Case enumComparisons.Inequal
                    strRet = "<>"
                Case enumComparisons.NotBetween
                    strRet = "Not Between"
            End Select

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

        Return strRet

    End Function

    Function ConvertSortType(ByVal strSortType As String) As enumSortType
        Dim eSortType As enumSortType = enumSortType.Ascending
        Try
            ' In VB, Nothing compares equal to "", so Nothing, empty and unrecognised text all
            ' give the Ascending default; matching is case-insensitive.
            If strSortType <> "" Then
                strSortType = strSortType.ToLower
                If strSortType = "ascending" Then
                    eSortType = enumSortType.Ascending
                ElseIf strSortType = "descending" Then
                    eSortType = enumSortType.Descending
                End If
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

        Return eSortType

    End Function

    Function ConvertToComparision(ByVal strComparision As String) As enumComparisons
        Dim eComp As enumComparisons = enumComparisons.None

        Try

            ' Exact, case-sensitive match: "between" or any other unlisted text gives None.
            Select Case strComparision
                Case "None"
                    eComp = enumComparisons.None
                Case "<="
                    eComp = enumComparisons.LessEqual
                Case "<"
                    eComp = enumComparisons.Less
                Case "="
                    eComp = enumComparisons.Equal
                Case ">"
                    eComp = enumComparisons.Greater
                Case ">="
                    eComp = enumComparisons.GreaterEqual
                Case "Between"
                    eComp = enumComparisons.Between
                Case "<>"
                    eComp = enumComparisons.Inequal
                Case "Not Between"
                    eComp = enumComparisons.NotBetween

            End Select

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

        Return eComp


    End Function

    Function GetBooleanByString(ByVal strDisplay As String) As Boolean

        ' Only "Y" or "y" is True; a Nothing argument throws here, and with no Try the exception
        ' reaches the caller.
        If strDisplay.ToLower = "y" Then
            Return True
        End If
        Return False

    End Function

    Function GetFlagByBoolean(ByVal strBoolean As Boolean) As String

        ' Writes the "Y"/"N" flag that GetBooleanByString reads back.
        If strBoolean = True Then
            Return "Y"
        End If
        Return "N"

    End Function

    Public Sub NormalizeString(ByRef strRet As String)

        ' Nothing counts as "" here, so Nothing and empty strings stay unchanged; otherwise the
        ' last character is dropped, e.g. "A,B," becomes "A,B".
        If strRet <> "" Then
            strRet = strRet.Substring(0, strRet.Length - 1)
        End If
    End Sub

    Function IsValidCriteriaName(ByVal strName As String) As Boolean
        Dim bFlag As Boolean = False

        Try

            ' Chr(34) is the double quote; the character check runs first, so a name with both a
            ' bad character and a clash shows only the character message.
            If strName.IndexOfAny(New Char() {"@"c, "\"c, "/"c, ":"c, "*"c, "?"c, Chr(34), "<"c, ">"c, "|"c}) >= 0 Then
                MessageBox.Show("Invalid criteria name, not allow to use any of @ \ / : * ? "" < > | in criteria name.", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            ElseIf dictCriteria.ContainsKey(strName) Then
                ' A clash with a default criteria gets its own message; any other clash is
                ' reported as a duplicate.
                If dictCriteria(strName).IsDefault Then
                    MessageBox.Show("Invalid criteria name, a criteria name cannot contain 'DEFAULT' characters.", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Else
                    MessageBox.Show("Criteria name '" & strName & "' was already exist!", "Confirm", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
            Else
                bFlag = True
            End If

        Catch ex As Exception
            DetectErrorMsg(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString() + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString, ex)
        End Try

        ' True only when both checks pass; a Nothing name throws in IndexOfAny, is reported, and
        ' gives False.
        Return bFlag
    End Function

End Module
