' Parses a stored condition string into the control's condition list and per-condition periods,
' derives which indicator fields must be fetched and shown, and builds and lays out the result
' grid's header. LoadConditions fills oConditions and oSavePeriod. SetSelectedFields then reads
' the active conditions to fill oDisplays and the per-category field lists. GetFieldsIndex and
' GetHeadTable both walk oDisplays and resolve each entry through dictAllSqlIndicators.
' DrawDynamicHeadTable takes GetHeadTable's column names into arrHeadTableColName, sizes them with
' CalculateHeadTableWidth and writes them into row 1 of oGridlist, while ClearTable and
' InitialProblemsConditionResult reset the grid or fill it with one red no-match row.
Imports TorneRel.Libraries
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Text
Imports TorneRel.Libraries.StockGridView

Partial Public Class wcTotalScan
    Inherits System.Windows.Forms.UserControl

#Region "Public Property"
#End Region

#Region "Private Contants"
#End Region

#Region "Private Variables"
#End Region

    ''' <summary>
    ''' Rebuilds oConditions and oSavePeriod from one condition string, then refreshes the condition
    ''' editor grid. Errors in a single segment are logged and only that segment is skipped. An
    ''' error anywhere else is logged and ends the whole load.
    ''' </summary>
    Public Sub LoadConditions(Optional strCriteria As String = "")
        Try
            Dim strCondition As String = ""
            Dim blnConditionType As Boolean = False

            Dim oCriteria As clsCriteria = Nothing
            Dim strFundCondition As String = ""
            Dim arrFundCondition As String() = Nothing
            Dim strTechCondition As String = ""
            Dim arrTechCondition As String() = Nothing

            Dim intTech As Integer = 0
            ' A non-empty Conditions value wins over strCriteria and sets blnConditionType, which
            ' later skips refreshing the condition editor grids.
            If Conditions <> "" Then
                blnConditionType = True
                strCondition = Conditions
            Else
                ' An unknown or empty criteria key leaves strCondition empty, so the parse below
                ' yields no conditions.
                If dictCriteria.ContainsKey(strCriteria) Then
                    oCriteria = dictCriteria(strCriteria)
                    strCondition = oCriteria.Conditions
                End If
            End If
            ' oSavePeriod is rebuilt on every load; when the string has no ':' it stays empty.
            oSavePeriod.Clear()



            ' The string has the form "cond|cond|...:period:period...". Everything before the
            ' first ':' is the condition list and each later ':' piece is the period for the
            ' condition at the same position.
            If InStr(strCondition, ":", CompareMethod.Text) > 0 Then
                Dim arrConditionCriteria As String() = strCondition.Split(":")
                intTech = InStr(strCondition, ":", CompareMethod.Text)
                strFundCondition = arrConditionCriteria(0)
                arrFundCondition = Split(strFundCondition, "|")
                ' InStr is 1-based, so intTech is also the 0-based index just past the colon. For
                ' "A|B:Week:Day", intTech is 4 and the substring is "Week:Day".
                strTechCondition = strCondition.Substring(intTech, strCondition.Length - intTech)
                arrTechCondition = Split(strTechCondition, ":")

                Dim intMax As Integer = 0
                intMax = arrFundCondition.Length

                Dim strPeriod As String = "Day"

                Dim i As Integer = 0
                ' Exactly one period is added per '|' segment, so oSavePeriod ends with
                ' arrFundCondition.Length entries even when fewer periods were given.
                For i = 0 To intMax - 1
                    ' A period that is a key of dictPeriodTechnical sets PeriodTechnical from the
                    ' first period piece, not the current one. Only position 0 also becomes the
                    ' fallback strPeriod.
                    If i <= arrTechCondition.Length - 1 AndAlso dictPeriodTechnical.ContainsKey(arrTechCondition(i)) Then
                        PeriodTechnical = arrConditionCriteria(1)

                        Me.oSavePeriod.Add(arrTechCondition(i))

                        If i = 0 Then
                            strPeriod = arrTechCondition(i)
                        End If
                    ElseIf i <= arrTechCondition.Length - 1 AndAlso arrTechCondition(i) <> "" Then
                        PeriodTechnical = arrTechCondition(i)
                        Me.oSavePeriod.Add(arrTechCondition(i))
                    Else
                        PeriodTechnical = strPeriod
                        Me.oSavePeriod.Add(strPeriod)
                    End If

                Next

                ' From here on only the part before the first ':' is parsed.
                strCondition = arrConditionCriteria(0)

            End If

            Dim oCondition As clsCondition = Nothing
            Dim i1 As Single = 0
            Dim arr As String() = Nothing
            Dim arrCondition As String() = Nothing

            strCondition = ReplaceIndicatorToNew(strCondition)
            ' Each '|' segment is one condition, and its position i1 is also its index into
            ' oSavePeriod.
            arrCondition = strCondition.Split("|")
            Dim strConditionDescription As String = ""
            oConditions.Conditions.Clear()
            Dim strFirstConditionText As String = ""
            For i1 = 0 To arrCondition.Length - 1
                Try
                    strFirstConditionText = arrCondition(i1).Trim()
                    strFirstConditionText = strFirstConditionText.Replace(";", "")

                    ' Segments made only of blanks and semicolons are skipped, so they add no
                    ' condition.
                    If arrCondition(i1).Trim() <> "" AndAlso strFirstConditionText <> "" Then
                        ' Fields by position: 0 Active, 1 description, 3 ConditionType, 4
                        ' IndicatorType, 5 and 6 FieldType1 and FieldType2, 7 and 8 Sql1 and Sql2;
                        ' position 2 is not read here. Missing fields 0 to 4 throw to the outer
                        ' Catch, which logs the error and drops this segment.
                        arr = Split(arrCondition(i1), ";", -1, CompareMethod.Text)
                        oCondition = New clsCondition

                        With oCondition
                            strConditionDescription = arr(1)
                            .Active = CBool(arr(0))
                            .Condition = strConditionDescription
                            .ConditionType = CInt(arr(3))
                            .IndicatorType = CInt(arr(4))
                            ' Missing fields 5 to 8, or a missing period slot, are swallowed here.
                            ' The condition is still added, with the remaining properties not set
                            ' by this method.
                            Try
                                .FieldType1 = CInt(arr(5))
                                .FieldType2 = CInt(arr(6))
                                .Sql1 = arr(7)
                                .Sql2 = arr(8)
                                ' Only technical conditions, or valuation conditions whose second
                                ' field is technical, take the saved period. Otherwise the slot is
                                ' blanked.
                                If (.IndicatorType = enumConditionType.TECHNICAL OrElse (.IndicatorType = enumConditionType.VALUATION AndAlso .FieldType2 = enumConditionType.TECHNICAL)) Then
                                    ' When the string had no ':' oSavePeriod is empty, so this
                                    ' index throws and the inner Catch leaves Period unassigned.
                                    .Period = oSavePeriod(i1)
                                Else
                                    oSavePeriod(i1) = ""
                                End If
                            Catch ex As Exception

                            End Try
                        End With

                        SetReplaceString(oCondition)

                        oConditions.Conditions.Add(oCondition)
                        oCondition = Nothing
                    End If
                Catch ex As Exception
                    AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
                End Try
            Next

            Dim blnRemoveProblemsText As Boolean = True

            ' The problem text is kept only when a named criteria is loaded after bLoaded is set.
            ' Otherwise InitializeProblemsCondition is told to remove it.
            If strCriteria <> "" AndAlso bLoaded = True Then
                blnRemoveProblemsText = False
            End If
            InitializeProblemsCondition(blnRemoveProblemsText)
            ' The editor grid, local or cloud form, is cleared before the loop so repeated loads
            ' don't duplicate rows. Nothing happens when the form is not open.
            If blnConditionType = False Then
                If IsCloud = False Then
                    If frmCondition IsNot Nothing Then
                        frmCondition.dgvConditions.Rows.Clear()
                        For Each oCondition In oConditions.Conditions
                            frmCondition.RefreshConditons(oCondition)
                        Next
                    End If
                Else
                    If frmConditionCloud IsNot Nothing Then
                        frmConditionCloud.dgvConditions.Rows.Clear()
                        For Each oCondition In oConditions.Conditions
                            frmConditionCloud.RefreshConditons(oCondition)
                        Next
                    End If
                End If
            End If
            arr = Nothing
            arrCondition = Nothing
            arrFundCondition = Nothing
            arrTechCondition = Nothing
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds oDisplays and, through the ByRef strings, returns comma lists of technical,
    ''' fundamental, valuation and mixed fields. With bAction the lists are extended by every field
    ''' named in the active conditions. Without it the configured lists are returned unchanged and
    ''' not normalized.
    ''' </summary>
    Public Sub SetSelectedFields(Optional bAction As Boolean = False, Optional ByRef strTech As String = "", Optional ByRef strFund As String = "", Optional ByRef strVal As String = "", Optional ByRef strMixed As String = "", Optional arrCondition As String() = Nothing)
        Try
            Dim i As Integer = 0
            Dim strPeriod As String = ""
            Dim strFields As String = ""

            ' oDisplays starts from the technical, fundamental and valuation lists only;
            ' MixedDisplay is not part of the seed.
            strFields = TechDisplay & "," & FundDisplay & "," & ValueDisplay

            oDisplays.Clear()
            If strFields <> "" Then
                Dim arr As String() = Split(strFields, ",", -1, CompareMethod.Text)
                For i = 0 To arr.Length - 1
                    If arr(i) <> "" Then
                        oDisplays.Add(Trim(arr(i)))
                    End If
                Next
                arr = Nothing
            End If

            ' The outputs start as the configured lists. If an exception hits before the end, they
            ' keep these values.
            strFund = FundDisplay
            strTech = TechDisplay
            strVal = ValueDisplay
            strMixed = MixedDisplay

            Dim strTemp As StringBuilder = New StringBuilder()
            strTemp.Append(strTech)
            Dim strFundTemp As StringBuilder = New StringBuilder()
            strFundTemp.Append(strFund)
            Dim strValTemp As StringBuilder = New StringBuilder()
            strValTemp.Append(strVal)
            Dim strMixedTemp As StringBuilder = New StringBuilder()
            strMixedTemp.Append(strMixed)


            ' Each dictionary is seeded with the already listed names, so a field from a condition
            ' is appended only once per category.
            If bAction = True Then
                Dim arr As String() = Nothing

                Dim dictTech As Dictionary(Of String, String) = New Dictionary(Of String, String)
                Dim dictVal As Dictionary(Of String, String) = New Dictionary(Of String, String)
                Dim dictFund As Dictionary(Of String, String) = New Dictionary(Of String, String)
                Dim dictMixed As Dictionary(Of String, String) = New Dictionary(Of String, String)
                arr = Split(strFund, ",", -1, CompareMethod.Text)
                For i = 0 To arr.Length - 1
                    If arr(i).Trim() <> "" Then
                        If dictFund.ContainsKey(arr(i).Trim()) = False Then
                            dictFund.Add(arr(i).Trim(), arr(i).Trim())
                        End If
                    End If
                Next i

                arr = Split(strTech, ",", -1, CompareMethod.Text)
                For i = 0 To arr.Length - 1
                    If arr(i).Trim() <> "" Then
                        If dictTech.ContainsKey(arr(i).Trim()) = False Then
                            dictTech.Add(arr(i).Trim(), arr(i).Trim())
                        End If
                    End If
                Next i

                arr = Split(strMixed, ",", -1, CompareMethod.Text)
                For i = 0 To arr.Length - 1
                    If arr(i).Trim() <> "" Then
                        If dictMixed.ContainsKey(arr(i).Trim()) = False Then
                            dictMixed.Add(arr(i).Trim(), arr(i).Trim())
                        End If
                    End If
                Next i

                arr = Split(strVal, ",", -1, CompareMethod.Text)
                For i = 0 To arr.Length - 1
                    If arr(i).Trim() <> "" Then
                        If dictVal.ContainsKey(arr(i).Trim()) = False Then
                            dictVal.Add(arr(i).Trim(), arr(i).Trim())
                        End If
                    End If
                Next i

                Dim strFinalTech As String = ""
                Dim strConditionPeriod As String = ""

                For Each oCondition As clsCondition In oConditions.Conditions
                    If oCondition IsNot Nothing AndAlso oCondition.Active = True Then
                        ' ReplaceToSQL turns the condition's ReplaceString into a '#'-separated
                        ' list. Numeric tokens and blanks are skipped as non-field parts.
                        strFinalTech = ReplaceToSQL(oCondition.ReplaceString.ToString(), oConfigurations, 1, "", oCondition.ConditionType)

                        If strFinalTech IsNot Nothing AndAlso strFinalTech <> "" Then
                            ReplaceString(strFinalTech)
                            arr = Split(strFinalTech, "#", -1, CompareMethod.Text)

                            For i = 0 To arr.Length - 1
                                If IsNumeric(arr(i).Trim()) = False AndAlso arr(i).Trim() <> "" Then

                                    ' Token position i matters for mixed conditions: i = 0 is the
                                    ' first field (FieldType1) and any later position is treated
                                    ' as the second.
                                    Select Case oCondition.ConditionType
                                        Case enumConditionType.TECHNICAL
                                            ' A non-daily period is appended as "name:period" and
                                            ' keyed "name#period". For token "rsi" with Period
                                            ' "Week", strTech gets "rsi:Week," and the key is
                                            ' "rsi#Week"; a daily or empty period adds just
                                            ' "rsi,".
                                            If oCondition.Period <> "Day" AndAlso oCondition.Period <> "" Then
                                                If dictTech.ContainsKey(arr(i).Trim() & "#" & oCondition.Period.Trim()) = False Then

                                                    strTemp.Append(Trim(arr(i))).Append(":").Append(oCondition.Period.Trim()).Append(",")

                                                    dictTech.Add(Trim(arr(i)) & "#" & oCondition.Period.Trim(), Trim(oCondition.Period.Trim()))
                                                End If
                                            Else
                                                If dictTech.ContainsKey(arr(i).Trim()) = False Then

                                                    strTemp.Append(Trim(arr(i))).Append(",")

                                                    dictTech.Add(Trim(arr(i)), Trim(oCondition.Period.Trim()))
                                                End If
                                            End If
                                        Case enumConditionType.FUNDAMENTAL
                                            If dictFund.ContainsKey(arr(i).Trim()) = False Then
                                                strFundTemp.Append(Trim(arr(i))).Append(",")

                                                dictFund.Add(Trim(arr(i)), Trim(arr(i)))
                                            End If
                                        ' Valuation, comparison and price pattern fields share the
                                        ' valuation list.
                                        Case enumConditionType.VALUATION, enumConditionType.COMPARISON, enumConditionType.PRICEPATTERN
                                            If dictVal.ContainsKey(arr(i).Trim()) = False Then
                                                strValTemp.Append(Trim(arr(i))).Append(",")

                                                dictVal.Add(Trim(arr(i)), Trim(arr(i)))
                                            End If
                                        ' Mixed fields get a period suffix only on the side whose
                                        ' field type is technical and only when the period isn't
                                        ' "Day". Example: first field "ma" technical with Period
                                        ' "Week" gives "ma:Week" in strMixed.
                                        Case enumConditionType.MIXED
                                            strPeriod = ""
                                            strConditionPeriod = ""
                                            If oCondition.Period <> "" Then
                                                If (i <> 0 AndAlso oCondition.FieldType2 = enumConditionType.TECHNICAL) OrElse (i = 0 AndAlso oCondition.FieldType1 = enumConditionType.TECHNICAL) Then
                                                    If oCondition.Period <> "Day" Then
                                                        strPeriod = ":" & oCondition.Period
                                                        strConditionPeriod = "#" & oCondition.Period
                                                    End If
                                                End If
                                            End If

                                            If dictMixed.ContainsKey(arr(i).Trim() & strConditionPeriod) = False Then

                                                strMixedTemp.Append(Trim(arr(i).Trim() & strPeriod)).Append(",")

                                                dictMixed.Add(Trim(arr(i)) & strConditionPeriod, Trim(arr(i)) & strConditionPeriod)
                                            End If
                                            ' With both Sql parts present, a technical second
                                            ' field (i = 1) is also added to the technical list,
                                            ' keyed by period as in the technical case.
                                            If oCondition.Sql1 IsNot Nothing AndAlso oCondition.Sql2 IsNot Nothing Then
                                                If i = 1 Then
                                                    If oCondition.FieldType2 = enumConditionType.TECHNICAL Then
                                                        If oCondition.Period <> "Day" AndAlso oCondition.Period <> "" Then
                                                            If dictTech.ContainsKey(arr(i).Trim() & "#" & oCondition.Period.Trim()) = False Then

                                                                strTemp.Append(Trim(arr(i))).Append(":").Append(oCondition.Period.Trim()).Append(",")

                                                                dictTech.Add(Trim(arr(i)) & "#" & oCondition.Period.Trim(), Trim(oCondition.Period.Trim()))
                                                            End If
                                                        Else
                                                            If dictTech.ContainsKey(arr(i).Trim()) = False Then

                                                                strTemp.Append(Trim(arr(i))).Append(",")

                                                                dictTech.Add(Trim(arr(i)), Trim(oCondition.Period.Trim()))
                                                            End If
                                                        End If

                                                    End If
                                                End If
                                            End If


                                    End Select


                                    ' oDisplays entries use "name#period" for periodic technical
                                    ' fields. GetFieldsIndex and GetHeadTable split on that '#' to
                                    ' rebuild the column name and period.
                                    If oCondition.Period = "" OrElse oCondition.Period = "Day" Then
                                        If oDisplays.Contains(arr(i).Trim()) = False Then
                                            oDisplays.Add(Trim(arr(i)))
                                        End If
                                    Else

                                        If oCondition.ConditionType = enumConditionType.TECHNICAL Then
                                            If oDisplays.Contains(arr(i).Trim & "#" & oCondition.Period) = False Then
                                                oDisplays.Add(Trim(arr(i)) & "#" & oCondition.Period)
                                            End If
                                        Else

                                            If oCondition.ConditionType = enumConditionType.MIXED Then

                                                If (i = 0 AndAlso oCondition.FieldType1 = enumConditionType.TECHNICAL) OrElse (i = 1 AndAlso oCondition.FieldType2 = enumConditionType.TECHNICAL) Then
                                                    If oDisplays.Contains(arr(i).Trim & "#" & oCondition.Period) = False Then
                                                        oDisplays.Add(Trim(arr(i)) & "#" & oCondition.Period)
                                                    End If
                                                Else
                                                    If oDisplays.Contains(arr(i).Trim()) = False Then
                                                        oDisplays.Add(Trim(arr(i)))
                                                    End If
                                                End If
                                            Else
                                                If oDisplays.Contains(arr(i).Trim()) = False Then
                                                    oDisplays.Add(Trim(arr(i)))
                                                End If
                                            End If
                                        End If
                                    End If

                                End If
                            Next
                        End If

                    End If
                Next


                arr = Nothing
                dictTech = Nothing
                dictVal = Nothing
                dictFund = Nothing
                dictMixed = Nothing


            End If
            strTech = strTemp.ToString()
            strFund = strFundTemp.ToString()
            strVal = strValTemp.ToString()
            strMixed = strMixedTemp.ToString()

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        Finally
            ' Runs even after an exception, so with bAction all four outputs always go through
            ' NormalizeString.
            If bAction = True Then
                NormalizeString(strTech)

                NormalizeString(strVal)

                NormalizeString(strFund)

                NormalizeString(strMixed)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds the field index string for the visible columns: "symbol;" first, then one "name;type"
    ''' or "name:period;type" entry per oDisplays item, in oDisplays order. Entries unknown to
    ''' dictAllSqlIndicators or not Visible are skipped, so this stays in step with GetHeadTable's
    ''' columns.
    ''' </summary>
    Public Function GetFieldsIndex() As String
        Dim strFields As String = ""

        Dim strHeadTable As StringBuilder = New StringBuilder()

        strHeadTable.Append("symbol;,")
        Dim strIndicator As String = ""
        Dim strPeriod As String = ""
        Dim oConfiguration As clsConfiguration = Nothing
        Try

            For Each strTechnicalIndicator As String In oDisplays

                ' Splitting on '#' undoes the "name#period" form built in SetSelectedFields.
                If InStr(strTechnicalIndicator, "#", CompareMethod.Text) > 0 Then
                    strIndicator = Split(strTechnicalIndicator, "#", -1, CompareMethod.Text)(0)

                    strPeriod = Split(strTechnicalIndicator, "#", -1, CompareMethod.Text)(1)
                Else
                    strIndicator = strTechnicalIndicator
                    strPeriod = ""
                End If

                oConfiguration = Nothing
                ' Lookups use the trimmed, lower-cased name, so case in oDisplays doesn't matter.
                If dictAllSqlIndicators.ContainsKey(strIndicator.Trim().ToLower()) Then
                    oConfiguration = dictAllSqlIndicators(strIndicator.Trim.ToLower())

                    If oConfiguration.Visible Then

                        If strPeriod <> "" Then
                            strHeadTable.Append(strIndicator).Append(":").Append(strPeriod).Append(";").Append(CInt(oConfiguration.Type)).Append(",")
                            'nc_closemk:Day;0
                        Else
                            strHeadTable.Append(strIndicator).Append(";").Append(CInt(oConfiguration.Type)).Append(",")
                        End If

                    End If
                End If

            Next

            strFields = strHeadTable.ToString()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
        NormalizeString(strFields)

        Return strFields
    End Function

    ''' <summary>
    ''' Builds the '#'-separated header captions, starting with "Symbol" and then one caption per
    ''' visible indicator. It uses the same filtering and order as GetFieldsIndex, so caption n
    ''' matches field n.
    ''' </summary>
    Private Function GetHeadTable() As String
        Dim strFields As String = ""

        Dim strHeadTable As StringBuilder = New StringBuilder()

        strHeadTable.Append("Symbol#")
        Dim strIndicator As String = ""
        Dim strPeriod As String = ""
        Dim oConfiguration As clsConfiguration = Nothing
        Try
            ' The GetDateTimeServer event is raised before the captions are built.
            RaiseEvent GetDateTimeServer()


            For Each strTechnicalIndicator As String In oDisplays

                If InStr(strTechnicalIndicator, "#", CompareMethod.Text) > 0 Then
                    strIndicator = Split(strTechnicalIndicator, "#", -1, CompareMethod.Text)(0)

                    strPeriod = Split(strTechnicalIndicator, "#", -1, CompareMethod.Text)(1)
                Else
                    strIndicator = strTechnicalIndicator
                    strPeriod = ""
                End If


                If dictAllSqlIndicators.ContainsKey(strIndicator.Trim().ToLower()) Then
                    oConfiguration = dictAllSqlIndicators(strIndicator.Trim.ToLower())

                    If oConfiguration.Visible Then
                        ' Captions use the configured Display text, with " : period" added for
                        ' periodic fields; a display "Close" with period Week becomes "Close :
                        ' Week".
                        strFields = oConfiguration.Display

                        If strPeriod <> "" Then
                            strFields = strFields & " : " & strPeriod
                        End If
                        strHeadTable.Append(strFields).Append("#")

                    End If
                End If


            Next


            strFields = strHeadTable.ToString()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
        NormalizeString(strFields)
        Return strFields
    End Function

    ''' <summary>
    ''' Sets arrColWidth from the measured caption widths, with an even share of 100 as the lower
    ''' bound. It needs arrHeadTableColName filled first and does nothing while that array is
    ''' Nothing.
    ''' </summary>
    Private Sub CalculateHeadTableWidth()
        Try
            Dim intColNo As Integer = 0
            Dim sngWidth As Double = 0D
            Dim oFontSize As SizeF = Nothing
            Dim oGraphics As Graphics = Nothing
            Dim oFont As Font = Nothing
            If arrHeadTableColName IsNot Nothing Then
                If arrHeadTableColName.Length = 0 Then
                    dblColWidth = 100
                Else
                    ' Example: with 4 columns the minimum width is 25.
                    dblColWidth = 100 / arrHeadTableColName.Length
                End If
                arrColWidth = Nothing
                ' ReDim takes an upper bound, so arrColWidth has one slot past the last column.
                ReDim arrColWidth(arrHeadTableColName.Length)
                sngWidth = 0
                oFontSize = Nothing
                oGraphics = Graphics.FromHwnd(PictureBox1.Handle)
                oFont = New Font(strFontName, intFontSize)

                For intColNo = 0 To arrHeadTableColName.Length - 1
                    oFontSize = oGraphics.MeasureString(arrHeadTableColName(intColNo), oFont)
                    ' TFEX symbols get 45 units of padding, except the "prev accval(k฿)" column,
                    ' which gets 28 like every other symbol type.
                    If SymbolType <> enumSymbolType.TFEX OrElse arrHeadTableColName(intColNo).ToLower.Trim = "prev accval(k฿)" Then
                        sngWidth = oFontSize.Width + 28                     'Hard Cord
                    Else
                        sngWidth = oFontSize.Width + 45
                    End If

                    ' A caption measuring 40 gets 68 units with 28 padding; with 4 columns that
                    ' beats the minimum of 25, so 68 is kept.
                    If sngWidth < dblColWidth Then
                        arrColWidth(intColNo) = dblColWidth
                    Else
                        arrColWidth(intColNo) = sngWidth
                    End If
                Next
                oFontSize = Nothing
                oGraphics.Dispose()
                oGraphics = Nothing
                oFont.Dispose()
                oFont = Nothing

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the grid header with the current GetHeadTable captions: it configures oGridlist,
    ''' adds one column per caption and writes the captions into header row 1.
    ''' </summary>
    Private Sub DrawDynamicHeadTable()
        Dim strHeadTable As String = GetHeadTable()
        arrHeadTableColName = strHeadTable.Split("#")

        Try
            With oGridlist
                .CanSelectionRow = False
                ' The local layout leaves one row above the grid, and the cloud layout starts at
                ' row 0.
                If IsCloud = False Then
                    .TopPos = 1
                Else
                    .TopPos = 0
                End If

                .LeftPos = 0
                .PictureBox = PictureBox1
                .AutoScrollBar = True

                .StepFirstRow = 2
                .StepFirstCol = 1
                .PolygonColor = oFontHeaderColor
                .ColumnBorder3D = Border3DStyle.RaisedOuter
                .CanSortByColumn = False
                .CanSwapColumn = False

                Dim i As Integer = 0
                ' The widths are measured only after arrHeadTableColName is set above. Calling
                ' this earlier would size the previous header.
                CalculateHeadTableWidth()
                For i = 0 To arrHeadTableColName.Length - 1
                    .AddColumn(i, arrColWidth(i))

                    ' Column 0, the symbol column, is 13 units wider and uses NORMAL sort; all
                    ' others use STRING.
                    If i <> 0 Then
                        .InitialEditColumn(i, arrColWidth(i), StockGridList.TypeColumnSort.STRING)
                    Else
                        .InitialEditColumn(i, arrColWidth(i) + 13, StockGridList.TypeColumnSort.NORMAL)
                    End If
                Next

                .Border = True

                ' Matrix cells are 1-based, so grid column i shows caption i - 1.
                For i = 1 To arrHeadTableColName.Length
                    .FontBoldMatrix(1, i) = True
                    .TextMatrix(1, i) = arrHeadTableColName(i - 1)
                    .BackColorMatrix(1, i) = oHeaderBgColor
                    .ForeColorMatrix(1, i) = oFontHeaderColor
                    .TextAlignMatrix(1, i) = StockGridList.TextAlign.MERGE_CENTER
                Next

            End With
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

    ''' <summary>
    ''' Empties the grid of rows, columns and column names and drops any current sort column, so the
    ''' next header build starts from nothing.
    ''' </summary>
    Private Sub ClearTable()

        Try
            With oGridlist
                .RemoveAllItem()
                .Columns.Clear()
                .ListColumnName.Clear()
            End With
            If oGridlist.CurrentColumnSort IsNot Nothing Then
                oGridlist.CurrentColumnSort = Nothing
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try


    End Sub

    ''' <summary>
    ''' Replaces all rows with one empty row whose row 2 is merged across every column and shows the
    ''' no-match text in red. GetProblemsIndicator supplies the text after "No Matched. ".
    ''' </summary>
    Private Sub InitialProblemsConditionResult()
        Try
            oGridlist.RemoveAllItem()
            oGridlist.AddItem("")

            ' Row 2 is the first data row below header row 1. Merging across oGridlist.Cols lets
            ' the message span the full width.
            oGridlist.MergeColumnMatrix(2, 1) = oGridlist.Cols

            oGridlist.TextMatrix(2, 1) = "No Matched. " & GetProblemsIndicator()
            oGridlist.TextAlignMatrix(2, 1) = StockGridList.TextAlign.MERGE_LEFT
            oGridlist.ForeColorMatrix(2, 1) = Color.Red
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

End Class
