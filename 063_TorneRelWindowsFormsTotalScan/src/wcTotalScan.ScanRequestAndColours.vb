' Builds a scan request for the control, sends it to the web service and colours the result grid.
' GetWebService turns Sector and Industry into codes through dictSector and dictIndustry, which
' InitialSector and InitialIndustry fill from "name;code|name;code" lists. It stores the request
' in strTempParameterForScan and raises events, so GetWebServiceProcess must come after it: that
' method appends the symbol list and sends request "#1009". ReplaceIndicatorToOld rewrites
' indicator names in a condition string through ReplaceParameter. The colour routines treat grid
' row 1 as column headers and rows 2 onward as data.
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.StockGridView

Partial Public Class wcTotalScan
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Builds the profile tooltip: the saved criteria name and a dashed rule, then one line per
    ''' active condition. For example, saved criteria "Breakouts" with two active conditions gives
    ''' four lines.
    ''' </summary>
    Private Sub SetToolTipCondition()
        Dim strProfiles As String = ""

        strProfiles = ""
        Try
            ' An empty name or the placeholder "select criteria" (any case, trimmed) adds no
            ' header, so the tooltip lists only conditions.
            If SaveCriteria <> "" AndAlso SaveCriteria.Trim.ToLower <> "select criteria" Then '--SAVE-CRITERIA
                strProfiles = strProfiles & SaveCriteria & vbCrLf
                strProfiles = strProfiles & "----------------------------------------------" & vbCrLf
            End If

            ' Inactive conditions are left out of the tooltip, though they stay in oConditions.
            For Each oCondition As clsCondition In oConditions.Conditions
                If oCondition.Active Then
                    strProfiles = strProfiles & oCondition.Condition & vbCrLf
                End If
            Next

            tscmbProfile.ToolTipText = strProfiles
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the stored scan parameter with the symbol list joined by "|". It reads
    ''' strTempParameterForScan, so a GetWebService call that started a scan must come first;
    ''' otherwise the stored value may be empty or stale.
    ''' </summary>
    Public Sub GetWebServiceProcess(ByVal strRet As String)
        Dim strTempParameter As String = strTempParameterForScan

        Try
            ' For ELEMENTS4 symbols whose current favourite has a stored group, the group's text
            ' replaces the strRet argument.
            If SymbolType = enumSymbolType.ELEMENTS4 AndAlso mdlMain.dictElementSymbolGroup.ContainsKey(strCurMyFavorite) Then
                strRet = mdlMain.dictElementSymbolGroup(strCurMyFavorite)
            End If

            ws.ReturnValueAsync(KeyAuth, "#1009", strTempParameter + "|" + strRet)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' For getting web service
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetWebService()
        ' The gate is cleared in the Finally block once a scan starts, so later calls return here
        ' until bIsGetWs is set true again.
        If Not bIsGetWs Then Exit Sub
        Dim bIsGetText As Boolean = False
        Dim strValue1 As String = ""
        Dim strIndustry As String = ""

        Dim strParameter As String = ""

        strIndustry = "" : strParameter = ""
        bIsGetText = False
        Try
            ' The table is cleared and its header redrawn before any request, so old rows never
            ' mix with a new scan.
            ClearTable()
            DrawDynamicHeadTable()

            ' A name missing from the dictionary leaves its field empty rather than failing.
            If Industry IsNot Nothing AndAlso dictIndustry.ContainsKey(Industry) Then
                strIndustry = dictIndustry(Industry)
            End If

            If Sector IsNot Nothing AndAlso dictSector.ContainsKey(Sector) Then
                strValue1 = dictSector(Sector)
            End If

            ' Nine "|" fields in a fixed order: SymbolType as an integer, sector code, industry
            ' code, Condition, SelectedFields, an empty slot, FieldsIndex, "TRUE", "TRUE". For
            ' example, sector code 5 and no industry give "n|5||cond|fields||idx|TRUE|TRUE".
            strParameter = CType(SymbolType, Integer) & "|" & strValue1 & "|" & strIndustry & "|" & Condition & "|" & SelectedFields & "||" & FieldsIndex & "|" & "TRUE" & "|" & "TRUE"

            ' A scan is started only when no problem conditions are recorded; otherwise the
            ' problem result is shown and the menu stays usable.
            If dictProblemsCondition Is Nothing OrElse dictProblemsCondition.Count <= 0 Then
                ' Kept for GetWebServiceProcess, which adds the symbols after the favourite is
                ' rechecked.
                strTempParameterForScan = strParameter

                RaiseEvent ReCheckMyFavoriteForGetWebService(strCurMyFavorite)

                lblResult.Text = "Scanning, please wait..."
                bIsGetText = True
            Else
                InitialProblemsConditionResult()
                tsTopMenu.Enabled = True
                lblResult.Text = ""
            End If

            ' A single "&" would be taken as a mnemonic prefix by the tool strip label, so each
            ' one is doubled to show literally.
            tslblCondition.Text = GetConditionText(SymbolType, Sector, Industry, strCurMyFavorite).Replace("&", "&&")
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            ' This runs even if a later step threw, as long as the scan was marked started: the
            ' gate closes, the menu locks and loading begins. The steps below always run, so the
            ' picture, tooltip and criteria display refresh on every call.
            If bIsGetText Then
                bIsGetWs = False
                tsTopMenu.Enabled = False
                RaiseEvent EnableLoading()
                RaiseEvent StartGetWs("", "SET")
            End If

            Me.PictureBox1.Refresh()
            RaiseEvent ItemChange()
            SetToolTipCondition()
            SetShowCriteria()
        End Try

    End Sub

    ''' <summary>
    ''' Gives the same text as the condition label without the "&amp;" doubling. Any error yields an
    ''' empty string.
    ''' </summary>
    Public Function GetDisplayConditionText() As String
        Dim strParameter As String = ""

        strParameter = ""
        Try
            strParameter = GetConditionText(SymbolType, Sector, Industry, strCurMyFavorite)
        Catch ex As Exception
        End Try
        Return strParameter
    End Function

    ''' <summary>
    ''' Replace new indicator to old for using with webservice. It will be return to old indicator.
    ''' </summary>
    ''' <param name="strCondition"></param>
    ''' <remarks></remarks>
    Public Function ReplaceIndicatorToOld(ByVal strCondition As String)

        ' Each "|" entry is split by ";", and field 1 holds "left operator right". The operator is
        ' found with "between"/"not between" first, then ">=", "<=" and "<>" before the single
        ' characters they contain, so "a >= 5" is not split at ">". For example, "S;RSI > 70"
        ' splits at ">", and "RSI" becomes arrIndicatorOld(k) if it equals arrIndicatorNew(k). The
        ' numeric "70" is kept.
        Dim arrCondition() As String

        Dim strSymbolAndCriteria As String
        Dim strCondition1 As String, strCondition2 As String, strValue1 As String
        Dim i As Integer

        Dim arrSymbolAndCriteria As String()
        Dim arrSplitX As String()
        Dim bIsBetween As Boolean
        Dim strOperator As String

        Try
            '-- split condition by "|"
            arrCondition = Split(strCondition, "|", , CompareMethod.Text)

            bIsBetween = False

            For i = 0 To UBound(arrCondition)
                strSymbolAndCriteria = "" : strOperator = "" : strCondition2 = "" : strCondition1 = "" : bIsBetween = False

                strValue1 = "" : arrSymbolAndCriteria = Nothing

                '-- split condition by ";"
                Try
                    ' An entry with no ";" throws at index 1 and is swallowed, leaving the
                    ' criteria empty.
                    arrSymbolAndCriteria = Split(arrCondition(i), ";", , CompareMethod.Binary)
                    strSymbolAndCriteria = arrSymbolAndCriteria(1)
                Catch ex As Exception
                End Try

                '-- find "between" and "not between"
                If InStr(strSymbolAndCriteria.ToLower, "between", CompareMethod.Text) > 0 Then 'is selected "Between"
                    ' "not between" contains "between", so the outer test catches both and the
                    ' inner test tells them apart.
                    bIsBetween = True
                    If InStr(strSymbolAndCriteria.ToLower, "not between", CompareMethod.Text) > 0 Then 'is selected "Not Between"
                        strOperator = "not between"
                    Else
                        strOperator = "between"
                    End If
                ElseIf InStr(strSymbolAndCriteria, ">=", CompareMethod.Text) <> 0 Then 'is selected ">="
                    strOperator = ">="
                ElseIf InStr(strSymbolAndCriteria, "<=", CompareMethod.Text) > 0 Then 'is selected "<="
                    strOperator = "<="
                ElseIf InStr(strSymbolAndCriteria, "<>", CompareMethod.Text) > 0 Then 'is selected "<>"
                    strOperator = "<>"
                ElseIf InStr(strSymbolAndCriteria, ">", CompareMethod.Text) > 0 Then 'is selected ">"
                    strOperator = ">"
                ElseIf InStr(strSymbolAndCriteria, "<", CompareMethod.Text) > 0 Then 'is selected "<"
                    strOperator = "<"
                ElseIf InStr(strSymbolAndCriteria, "=", CompareMethod.Text) > 0 Then 'is selected "="
                    strOperator = "="
                End If

                If Not bIsBetween Then 'not find "between" and "not between"
                    ' With no operator found, Split on an empty delimiter returns the whole text
                    ' as one element, so it all becomes the left side and the right stays empty.
                    arrSplitX = Split(strSymbolAndCriteria, strOperator, , CompareMethod.Text)
                    strCondition1 = arrSplitX(0).Trim
                    If strOperator <> "" Then
                        strCondition2 = arrSplitX(1).Trim
                    End If

                    strSymbolAndCriteria = ""

                    ' Numeric operands are values, not indicator names, so only non-numeric sides
                    ' go through the name mapping.
                    If strCondition1 <> "" AndAlso Not (IsNumeric(strCondition1)) Then
                        ReplaceParameter(strCondition1)
                    End If

                    If strCondition2 <> "" AndAlso Not (IsNumeric(strCondition2)) Then
                        ReplaceParameter(strCondition2)
                    End If

                    strSymbolAndCriteria = Trim((strCondition1 & " " & strOperator & " " & strCondition2))

                    '-- build condition symbol and criteria
                    If arrSymbolAndCriteria.Length <= 2 Then
                        ' An entry with at most two fields keeps only the symbol and the rebuilt
                        ' criteria. A longer one copies indexes 2 to 8, so anything past index 8
                        ' is dropped.
                        strValue1 = arrSymbolAndCriteria(0) & ";" & strSymbolAndCriteria
                    Else
                        strValue1 = arrSymbolAndCriteria(0) & ";" & strSymbolAndCriteria & ";" & arrSymbolAndCriteria(2) & ";" & arrSymbolAndCriteria(3) & ";" & arrSymbolAndCriteria(4) & ";" & arrSymbolAndCriteria(5) & ";" & arrSymbolAndCriteria(6) & ";" & arrSymbolAndCriteria(7) & ";" & arrSymbolAndCriteria(8)
                    End If

                    arrCondition(i) = strValue1
                Else 'is find "between" and "not between"
                    arrSplitX = Split(strSymbolAndCriteria, strOperator, , CompareMethod.Text)
                    ' Only the left operand is mapped; the right side holds the range text and is
                    ' kept as written.
                    strCondition1 = arrSplitX(0).Trim : strCondition2 = arrSplitX(1).Trim

                    ReplaceParameter(strCondition1)

                    ' The text-compare Split above matches any case of the keyword, and the output
                    ' always uses "Between" or "Not Between".
                    If strOperator = "between" Then
                        strOperator = "Between"
                    Else
                        strOperator = "Not Between"
                    End If

                    strSymbolAndCriteria = Trim((strCondition1 & " " & strOperator & " " & strCondition2))

                    '-- build condition symbol and criteria
                    If arrSymbolAndCriteria.Length <= 2 Then
                        strValue1 = arrSymbolAndCriteria(0) & ";" & strSymbolAndCriteria
                    Else
                        strValue1 = arrSymbolAndCriteria(0) & ";" & strSymbolAndCriteria & ";" & arrSymbolAndCriteria(2) & ";" & arrSymbolAndCriteria(3) & ";" & arrSymbolAndCriteria(4) & ";" & arrSymbolAndCriteria(5) & ";" & arrSymbolAndCriteria(6) & ";" & arrSymbolAndCriteria(7) & ";" & arrSymbolAndCriteria(8)
                    End If

                    arrCondition(i) = strValue1
                End If

                strSymbolAndCriteria = "" : strCondition2 = "" : strCondition1 = "" : arrSplitX = Nothing

            Next

            ' The rebuilt entries are joined back with "|"; an empty list stays empty.
            If strCondition <> "" Then strCondition = Join(arrCondition, "|")
            arrCondition = Nothing

        Catch ex As Exception

        End Try

        ' Entries are joined only at the end, so an error anywhere returns the input string
        ' unchanged.
        Return strCondition

    End Function

    ''' <summary>
    ''' The operand is replaced only when its whole trimmed text equals an entry of arrIndicatorNew,
    ''' ignoring case. The loop runs over arrIndicatorOld's length, so the two arrays are treated as
    ''' parallel by index. Errors are swallowed and leave the value as it was.
    ''' </summary>
    Private Sub ReplaceParameter(ByRef strCondition As String)
        Dim i As Integer

        Try
            For i = 0 To arrIndicatorOld.Length - 1
                If strCondition.Trim.ToLower = arrIndicatorNew(i).Trim.ToLower Then
                    strCondition = strCondition.Replace(arrIndicatorNew(i), arrIndicatorOld(i)).Trim
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Lets outside code raise ItemChange without going through a scan.
    ''' </summary>
    Sub SendItemChange()
        RaiseEvent ItemChange()
    End Sub

    ''' <summary>
    ''' Initialize Industry
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitialIndustry()
        ' Fills dictIndustry from ListOfIndustry in "name;code|name;code" form. For example,
        ' "Banks;12|Oil;7" maps Banks to 12 and Oil to 7. The first code for a repeated name wins.
        ' A non-integer code or an entry without ";" throws, which is logged, and the remaining
        ' entries are skipped.
        Dim strIndustry As String
        Dim arrIndustry As String()

        Dim i As Integer

        Dim arrIndustryDetail As String()

        Try
            strIndustry = ""

            If Not ListOfIndustry = "" Then
                strIndustry = ListOfIndustry
                arrIndustry = Split(strIndustry, "|", , CompareMethod.Text)
                arrIndustryDetail = Nothing

                For i = 0 To arrIndustry.Length - 1
                    arrIndustryDetail = Split(arrIndustry(i), ";", , CompareMethod.Text)
                    If Not dictIndustry.ContainsKey(arrIndustryDetail(0)) Then
                        dictIndustry.Add(arrIndustryDetail(0), CType(arrIndustryDetail(1), Integer))
                    End If
                Next
                arrIndustryDetail = Nothing : arrIndustry = Nothing
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' For setting all columns that are not Symbol, Prev, Break or Close columns to value color instead of normal color
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetValueColor()
        ' Data rows start at 2 because row 1 holds headers. Column 1 (the symbol) and the Prev,
        ' Break and Close columns are skipped, and every other cell gets oValueColor.
        Dim i As Integer
        Dim j As Integer
        Dim lngTotalRows As Integer = 0

        Dim TotalCols As Integer = 0

        Try
            If Not (oGridlist Is Nothing) Then
                ' If the counts cannot be read, both stay zero and nothing is coloured.
                Try
                    lngTotalRows = oGridlist.Rows
                    TotalCols = oGridlist.Columns.Count
                Catch ex As Exception
                End Try

                If lngTotalRows >= 1 AndAlso TotalCols >= 1 Then
                    For i = 2 To oGridlist.Rows
                        For j = 1 To oGridlist.Cols
                            If j <> 1 AndAlso oGridlist.TextMatrix(1, j) <> "Prev" AndAlso oGridlist.TextMatrix(1, j) <> "Break" AndAlso oGridlist.TextMatrix(1, j) <> "Close" Then '-- Not Prev, Break and Close columns
                                oGridlist.ForeColorMatrix(i, j) = oValueColor
                            End If
                        Next
                    Next
                End If

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Set normal color again after finishing set value color
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetNormalColor()
        ' Checks only the symbol column of each data row. A "No Matched" message that also says
        ' "not allowed" turns red, and a plain "No Matched" gets NormalColor; other symbols keep
        ' their colour.
        Dim strCurrentSymbol As String = ""
        Dim i As Integer

        Try
            For i = 2 To oGridlist.Rows
                strCurrentSymbol = oGridlist.TextMatrix(i, 1)

                If strCurrentSymbol Is Nothing Then strCurrentSymbol = ""

                strCurrentSymbol = strCurrentSymbol.Trim

                If InStr(strCurrentSymbol.Trim.ToLower, "No Matched".Trim.ToLower, CompareMethod.Text) > 0 AndAlso InStr(strCurrentSymbol.Trim.ToLower, "not allowed".Trim.ToLower, CompareMethod.Text) > 0 Then
                    oGridlist.ForeColorMatrix(i, 1) = Color.Red
                ElseIf InStr(strCurrentSymbol.Trim.ToLower, "No Matched".Trim.ToLower, CompareMethod.Text) > 0 Then
                    oGridlist.ForeColorMatrix(i, 1) = NormalColor
                End If

            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Set Prev Column Color--12
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetPrevColor()
        ' Covers exactly the columns SetValueColor skips, other than column 1, and gives them
        ' oPrevColor. Together the two routines colour every data cell outside the symbol column.
        Dim i As Integer
        Dim j As Integer
        Try

            For i = 2 To oGridlist.Rows
                For j = 1 To oGridlist.Cols
                    If j <> 1 AndAlso ( _
                        (oGridlist.TextMatrix(1, j) = "Prev") OrElse _
                        (oGridlist.TextMatrix(1, j) = "Break") OrElse _
                        (oGridlist.TextMatrix(1, j) = "Close") _
                        ) Then '-- Prev, Breaks and Close columns
                        oGridlist.ForeColorMatrix(i, j) = oPrevColor
                    End If
                Next
            Next

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Initialize Sector
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitialSector()
        ' Fills dictSector from ListOfSectors in the same "name;code|name;code" form and with the
        ' same first-wins and error behaviour as InitialIndustry.
        Dim strSector As String
        Dim arrSector As String()

        Dim i As Integer

        Dim arrSectorDetail As String()

        Try
            strSector = ""

            If ListOfSectors <> "" Then

                strSector = ListOfSectors
                arrSector = Split(strSector, "|", , CompareMethod.Binary)
                arrSectorDetail = Nothing

                For i = 0 To arrSector.Length - 1
                    arrSectorDetail = Split(arrSector(i), ";", , CompareMethod.Text)
                    If Not dictSector.ContainsKey(arrSectorDetail(0)) Then
                        dictSector.Add(arrSectorDetail(0), CType(arrSectorDetail(1), Integer))
                    End If
                Next
                arrSectorDetail = Nothing : arrSector = Nothing
            End If

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub


    ''' <summary>
    ''' For set color to grid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetGridColor()
        ' The outer border and the column borders share oGridColor, so one setting recolours both.
        Try
            oGridlist.Border = True
            oGridlist.BorderColor = oGridColor
            oGridlist.ColumnBorderColor = oGridColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
End Class
