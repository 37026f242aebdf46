' Gathers helpers that translate between the strings shown in grids and settings and the
' FundRanking enums, format numbers for display, and check new criteria names. Most converters
' come in pairs, such as GetComparisionString with ConvertToComparision and GetDispayIndicatorName
' with ConvertToEnumIndicator. An unmatched input falls back to an empty string or the enum's None
' member rather than throwing. IsValidCriteriaName reads the shared dictCriteria and
' DetectErrorMsg forwards to RefMainApp, both held in mdlMain, so they depend on that module being
' filled in first.
Imports Newtonsoft.Json
Module mdlFunctions

#Region " Member(s) "

    ''' <summary>
    ''' Display labels for the indicators. GetDispayIndicatorName and ConvertToEnumIndicator both
    ''' read these same constants, so editing a label changes both directions of the mapping
    ''' together.
    ''' </summary>
    Const strUpCapture As String = "Up Capture"
    Const strExcessReturn As String = "Excess Return"
    Const strSkewness As String = "Skewness"
    Const strStandardDeviation As String = "Standard Deviation"
    Const strDownsideDeviation As String = "Downside Deviation"
    Const strRSquare As String = "R-Square"
    Const strBeta As String = "Beta"
    Const strDownCapture As String = "Down Capture"
    Const strPainRatio As String = "Pain Ratio"
    Const strMaximumDrawdown As String = "Maximum Drawdown"
    Const strKurtosis As String = "Kurtosis"
    Const strValueAtRisk As String = "Value at Risk"
    Const strSharpRatio As String = "Sharp Ratio"
    Const strSortinoRatio As String = "Sortino Ratio"
    Const strAlpha As String = "Alpha"
    Const strInformationRatio As String = "Information Ratio"
    Const strPainIndex As String = "Pain Index"
    Const strOmega As String = "Omega"

#End Region

#Region " Function(s) "

    ''' <summary>
    ''' Formats a numeric string as a whole number with group separators, e.g. "1234.6" becomes
    ''' "1,235". Text that IsNumeric rejects yields an empty string instead of an error.
    ''' </summary>
    Public Function ChgNumberToString(ByVal strText As String) As String
        Dim strValue As String = ""

        If IsNumeric(strText) Then
            strValue = Format(CDbl(strText), "#,##0")
        End If

        Return strValue
    End Function

    ''' <summary>
    ''' Works like ChgNumberToString but keeps two decimals, e.g. "1234.567" becomes "1,234.57" and
    ''' "5" becomes "5.00".
    ''' </summary>
    Public Function FormatNumber(ByVal strText As String) As String
        Dim strValue As String = ""

        If IsNumeric(strText) Then
            strValue = Format(CDbl(strText), "#,##0.00")
        End If

        Return strValue
    End Function

    ''' <summary>
    ''' Turns a comparison enum into the symbol or word shown to the user. ConvertToComparision
    ''' reverses it, so the two Select lists must stay in step. A value not listed here returns an
    ''' empty string.
    ''' </summary>
    Public Function GetComparisionString(ByVal eComparision As enumComparisons) As String
        Dim strRet As String = ""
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

        Return strRet
    End Function

    ''' <summary>
    ''' Returns the exception's whole stack trace as text, with file and line details when symbols
    ''' are available. If building the trace fails, the empty string is returned.
    ''' </summary>
    Public Function GetErrorLineNumber(ByVal oEx As Exception) As String
        Dim strRet As String = ""
        Try
            Dim trace As New StackTrace(oEx, True)
            strRet = trace.ToString.Trim
        Catch ex As Exception
            Return strRet
        End Try
        Return strRet
    End Function

    ''' <summary>
    ''' Reports an error to the host control as the exception message, a comma and the stack trace.
    ''' When RefMainApp has not been set, the error is dropped without any output.
    ''' </summary>
    Public Sub DetectErrorMsg(ByVal strMethodName As String, ByVal ex As Exception)
        If RefMainApp IsNot Nothing Then
            Dim trace As New StackTrace(ex, True)
            Dim strRet = trace.ToString.Trim
            RefMainApp.SendErrorMsgToMainApp(strMethodName, ex.Message + ", " + strRet)
        End If
    End Sub

    ''' <summary>
    ''' Maps a few lower-case column tags to their display headers, e.g. "* p/e" to "* P/E". Any
    ''' other tag is returned unchanged, so a new column shows its raw tag until a case is added.
    ''' </summary>
    Public Function GetColName(ByVal strTag As String) As String
        Dim strRet As String = ""
        Select Case strTag
            Case "* p/bv"
                strRet = "* P/BV"
            Case "* p/e"
                strRet = "* P/E"
            Case "* dividend"
                strRet = "* Dividend"
            Case "avgval5"
                strRet = "AvgVal5(Mß)"
            Case Else
                strRet = strTag
        End Select
        Return strRet
    End Function

    ''' <summary>
    ''' "y" or "Y" gives True and every other string gives False; GetFlagByBoolean produces the
    ''' matching "Y"/"N" flag. A Nothing argument throws from ToLower.
    ''' </summary>
    Public Function GetBooleanByString(ByVal strDisplay As String) As Boolean
        If strDisplay.ToLower = "y" Then
            Return True
        End If
        Return False
    End Function

    Public Function GetFlagByBoolean(ByVal strBoolean As Boolean) As String
        If strBoolean = True Then
            Return "Y"
        End If
        Return "N"
    End Function

    ''' <summary>
    ''' Removes the last character in place, e.g. "A,B," becomes "A,B" after a list is built with
    ''' trailing separators. VB treats Nothing as equal to "", so both Nothing and empty strings are
    ''' left as they are.
    ''' </summary>
    Public Sub NormalizeString(ByRef strRet As String)
        If strRet <> "" Then
            strRet = strRet.Substring(0, strRet.Length - 1)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the name passes every check. Each failure shows its own warning and
    ''' exits with blnRet still False, so callers just refocus the input.
    ''' </summary>
    Public Function IsValidCriteriaName(ByVal strName As String) As Boolean
        Dim blnRet As Boolean = False
        Try
            ' These are the same characters that frmInput blocks on KeyPress; Chr(34) is the
            ' double quote.
            If strName.IndexOfAny(New Char() {"@"c, "\"c, "/"c, ":"c, "*"c, "?"c, Chr(34), "<"c, ">"c, "|"c}) >= 0 Then
                MessageBox.Show("Invalid criteria name, not allow to use any of @ \ / : * ? "" < > | in criteria name.", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Function
            End If

            ' Names are matched against existing criteria keys with the dictionary's default
            ' comparer, which is case-sensitive. An existing default criterion gets a separate
            ' message from an ordinary duplicate.
            If (dictCriteria.ContainsKey(strName)) Then
                If dictCriteria(strName).IsDefault = True Then
                    MessageBox.Show("Invalid criteria name, a criteria name cannot contain 'DEFAULT' characters.", "Alert Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Function
                End If
                MessageBox.Show("Criteria name '" + strName + "' was already exist!", "Confirm", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Exit Function
            End If
            blnRet = True
        Catch ex As Exception

        End Try

        ' The result is True only after both checks pass. A swallowed exception leaves it False
        ' with no message.
        Return blnRet
    End Function

    ''' <summary>
    ''' Uses the enum member name, e.g. Ascending, which matches the entries in arrSortType and is
    ''' read back by ConvertSortType.
    ''' </summary>
    Public Function GetSortTypeString(ByVal eSortType As TorneRel.Windows.Forms.FundRanking.enumSortType) As String
        Return eSortType.ToString
    End Function

    ''' <summary>
    ''' Reverses GetComparisionString. Every entry of arrCondition in mdlMain matches a case here,
    ''' and unknown text gives None.
    ''' </summary>
    Public Function ConvertToComparision(ByVal strComparision As String) As TorneRel.Windows.Forms.FundRanking.enumComparisons
        Dim eComparision As TorneRel.Windows.Forms.FundRanking.enumComparisons = TorneRel.Windows.Forms.FundRanking.enumComparisons.None
        Select Case strComparision
            Case "None"
                eComparision = TorneRel.Windows.Forms.FundRanking.enumComparisons.None
            Case "<="
                eComparision = TorneRel.Windows.Forms.FundRanking.enumComparisons.LessEqual
            Case "<"
                eComparision = TorneRel.Windows.Forms.FundRanking.enumComparisons.Less
            Case "="
                eComparision = TorneRel.Windows.Forms.FundRanking.enumComparisons.Equal
            Case ">"
                eComparision = TorneRel.Windows.Forms.FundRanking.enumComparisons.Greater
            Case ">="
                eComparision = TorneRel.Windows.Forms.FundRanking.enumComparisons.GreaterEqual
            Case "Between"
                eComparision = TorneRel.Windows.Forms.FundRanking.enumComparisons.Between
            Case "<>"
                eComparision = TorneRel.Windows.Forms.FundRanking.enumComparisons.Inequal
            Case "Not Between"
                eComparision = TorneRel.Windows.Forms.FundRanking.enumComparisons.NotBetween
        End Select

        Return eComparision
    End Function

    ''' <summary>
    ''' Lower-cases the text first, so "ASCENDING" and "ascending" both map to Ascending. Empty or
    ''' unrecognised text returns None.
    ''' </summary>
    Public Function ConvertSortType(ByVal strSortType As String) As TorneRel.Windows.Forms.FundRanking.enumSortType
        Dim eSortType As TorneRel.Windows.Forms.FundRanking.enumSortType = TorneRel.Windows.Forms.FundRanking.enumSortType.None
        If strSortType <> "" Then
            strSortType = strSortType.ToLower
            If strSortType = "ascending" Then
                eSortType = TorneRel.Windows.Forms.FundRanking.enumSortType.Ascending
            ElseIf strSortType = "descending" Then
                eSortType = TorneRel.Windows.Forms.FundRanking.enumSortType.Descending
            End If
        End If

        Return eSortType
    End Function

    ''' <summary>
    ''' Expects the indicator's enum member name in upper case, e.g. "UPCAPTURE" returns "Up
    ''' Capture". Anything unmatched falls through to the empty string.
    ''' </summary>
    Public Function GetDispayIndicatorName(ByVal eIndicator As String) As String
        Dim strIndicator As String = ""
        Select Case eIndicator
            Case enumIndicator.UpCapture.ToString.ToUpper
                Return strUpCapture
            Case enumIndicator.ExcessReturn.ToString.ToUpper
                Return strExcessReturn
            Case enumIndicator.Skewness.ToString.ToUpper
                Return strSkewness
            Case enumIndicator.StandardDeviation.ToString.ToUpper
                Return strStandardDeviation
            Case enumIndicator.DownsideDeviation.ToString.ToUpper
                Return strDownsideDeviation
            Case enumIndicator.RSquare.ToString.ToUpper
                Return strRSquare
            Case enumIndicator.Beta.ToString.ToUpper
                Return strBeta
            Case enumIndicator.DownCapture.ToString.ToUpper
                Return strDownCapture
            Case enumIndicator.PainRatio.ToString.ToUpper
                Return strPainRatio
            Case enumIndicator.MaximumDrawdown.ToString.ToUpper
                Return strMaximumDrawdown
            Case enumIndicator.Kurtosis.ToString.ToUpper
                Return strKurtosis
            Case enumIndicator.ValueAtRisk.ToString.ToUpper
                Return strValueAtRisk
            Case enumIndicator.SharpRatio.ToString.ToUpper
                Return strSharpRatio
            Case enumIndicator.SortinoRatio.ToString.ToUpper
                Return strSortinoRatio
            Case enumIndicator.Alpha.ToString.ToUpper
                Return strAlpha
            Case enumIndicator.InformationRatio.ToString.ToUpper
                Return strInformationRatio
            Case enumIndicator.PainIndex.ToString.ToUpper
                Return strPainIndex
            Case enumIndicator.Omega.ToString.ToUpper
                Return strOmega
        End Select
        Return strIndicator
    End Function

    ''' <summary>
    ''' Reverses GetDispayIndicatorName: the parameter receives a display label such as "Value at
    ''' Risk" and returns enumIndicator.ValueAtRisk. Unmatched labels give None.
    ''' </summary>
    Public Function ConvertToEnumIndicator(ByVal strComparision As String) As TorneRel.Windows.Forms.FundRanking.enumIndicator
        Dim eIndicator As TorneRel.Windows.Forms.FundRanking.enumIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.None
        Select Case strComparision
            Case strUpCapture
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.UpCapture
            Case strExcessReturn
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.ExcessReturn
            Case strSkewness
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.Skewness
            Case strStandardDeviation
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.StandardDeviation
            Case strDownsideDeviation
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.DownsideDeviation
            Case strRSquare
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.RSquare
            Case strBeta
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.Beta
            Case strDownCapture
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.DownCapture
            Case strPainRatio
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.PainRatio
            Case strMaximumDrawdown
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.MaximumDrawdown
            Case strKurtosis
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.Kurtosis
            Case strValueAtRisk
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.ValueAtRisk
            Case strSharpRatio
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.SharpRatio
            Case strSortinoRatio
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.SortinoRatio
            Case strAlpha
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.Alpha
            Case strInformationRatio
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.InformationRatio
            Case strPainIndex
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.PainIndex
            Case strOmega
                eIndicator = TorneRel.Windows.Forms.FundRanking.enumIndicator.Omega
        End Select

        Return eIndicator
    End Function

#End Region

End Module
