' Parses the indicator and criteria configuration string and loads the shared lookup tables and
' selection lists that the scan control uses. Records are separated by "|", and each record's
' first field is decoded to pick a branch. The branches set control flags, store group display
' names, collect technical periods, register indicator configurations, or build stored scan
' criteria. Technical indicators are grouped by the part of their display text before "(", and
' each group's full name is resolved only after every record has been read. GetIndicatorFullName
' supplies that name, preferring a server-sent group name over its own fixed table.
Imports System.Web
Imports TorneRel.Libraries.EncryptClientDataLib.CompressionLib
Imports System.Web.HttpUtility
Imports TorneRel.Libraries.BroadcastMsgLib
Imports TorneRel.Libraries.WebService
Partial Public Class wcTotalScan
    Inherits UserControl

    ''' <summary>
    ''' Rebuilds the indicator group tables on every call, but adds to the period, configuration,
    ''' display, SQL-index and combo-box collections without clearing them. First-added entries win
    ''' in those collections, so a repeated call keeps the earlier configuration objects for names
    ''' it has already seen. Criteria are buffered and then replace the contents of dictCriteria at
    ''' the end.
    ''' </summary>
    Public Sub SetParameter(ByVal strRet As String)
        Dim ArrRet1() As String
        Dim ArrRet2() As String
        Dim oConfig As clsConfiguration

        Dim i As Integer

        ' Criteria are collected here keyed by their No, so they are later copied into
        ' dictCriteria in ascending No order whatever order the records arrive in.
        Dim oSortListOfCriteria As New SortedList(Of Integer, clsCriteria)


        ' The group dictionaries are created if missing and then emptied, so groups and display
        ' names reflect only the current string.
        If Not mdlMain.dictIndicatorGroups Is Nothing Then
        Else
            mdlMain.dictIndicatorGroups = New Dictionary(Of String, clsDisplayIndicator)
        End If

        mdlMain.dictIndicatorGroups.Clear()

        ' Holds server-sent full names for indicator groups, which GetIndicatorFullName consults
        ' before its fixed table.
        If Not mdlMain.dictIndicatorDisplayGroupsName Is Nothing Then
        Else
            mdlMain.dictIndicatorDisplayGroupsName = New Dictionary(Of String, String)
        End If

        mdlMain.dictIndicatorDisplayGroupsName.Clear()

        Try
            Dim Str As String
            Dim strMain As String
            Dim strChild As String


            Dim ArrMain() As String
            Dim ArrChild() As String
            Dim ArrRet3() As String
            Dim ArrNewRet() As String

            Dim oCriteria As clsCriteria

            Dim ArrPeriod() As String
            Dim ArrValueTest() As String
            Dim oDisplayIndicator As clsDisplayIndicator
            Dim ConfigName As String
            Dim CountUnexpected As Integer
            ' On an empty string no record is parsed and dictCriteria is left untouched, but the
            ' groups have already been cleared and the combo-box flag is still set at the end.
            If Not strRet = "" Then

                ArrRet1 = Nothing
                ArrRet2 = Nothing
                ArrRet3 = Nothing

                strMain = ""
                ConfigName = ""

                ArrNewRet = Nothing
                oCriteria = Nothing
                ArrValueTest = Nothing

                ' Each "|"-separated piece is one record, and each record is ";"-separated. Only
                ' the first field is decoded to get the record key, and the branches below decode
                ' either the whole raw record or a single field again.
                ArrRet1 = Split(strRet, "|", -1, CompareMethod.Text)
                For j = 0 To ArrRet1.Length - 1

                    ArrRet2 = Split(ArrRet1(j), ";", -1, CompareMethod.Text)
                    ' The first branch test trims and upper-cases the key, and so does the
                    ' group-name branch through a text-compare InStr. TEXT_SUPPORT_TFEX and
                    ' PERIOD_TECHNICAL must match exactly.
                    strMain = Decode(ArrRet2(0))
                    If "NET_BUY_VOL_PERCENT".Trim.ToUpper() = strMain.Trim.ToUpper() Then
                        CountUnexpected = 9
                    End If
                    ' The whole record is decoded and split, and field 1 is the flag. Y, 1 or TRUE
                    ' (any case) switches it on, but no value ever switches it back off. This
                    ' branch has no local Try, so a record with one field aborts the whole parse
                    ' into the outer log handler.
                    If strMain.Trim().ToUpper() = "TEXT_ALLOW_USE_ELEMENTS4" Then
                        ArrRet2 = Split(Decode(ArrRet1(j)), ";", -1, CompareMethod.Text)
                        If ArrRet2(1).Trim().ToUpper() = "Y" OrElse ArrRet2(1).Trim().ToUpper() = "1" OrElse ArrRet2(1).Trim().ToUpper() = "TRUE" Then
                            Me.AllowUseElement4 = True
                        End If

                    ElseIf InStr(strMain, "INDICATOR_GROUP_NAME_", CompareMethod.Text) > 0 Then
                        ' Any key containing INDICATOR_GROUP_NAME_ lands here. Field 1 of the raw
                        ' record decodes to "group;full name", for example "RSI;My RSI" maps group
                        ' RSI to "My RSI".
                        Try
                            ArrRet2 = ArrRet1(j).Split(CChar(";"))
                            Str = Decode(ArrRet2(1))
                            ArrRet2 = Str.Split(CChar(";"))
                            strMain = ArrRet2(0)

                            ' If a group name repeats, the first full name is kept. The lookup is
                            ' by the untrimmed group text, and the stored name is trimmed.
                            If mdlMain.dictIndicatorDisplayGroupsName.ContainsKey(strMain) = False Then
                                strChild = ArrRet2(1)
                                strChild = strChild.Trim()
                                mdlMain.dictIndicatorDisplayGroupsName.Add(strMain, strChild)
                            End If

                        Catch ex As Exception

                        End Try

                    ElseIf strMain = "TEXT_SUPPORT_TFEX" Then
                        ' The whole record is decoded and split, and only an exact "Y" in field 1
                        ' enables TFEX support; any other value disables it. A later record of
                        ' this kind overrides an earlier one.
                        ArrRet2 = Split(Decode(ArrRet1(j)), ";", -1, CompareMethod.Text)
                        If Not ArrRet2 Is Nothing Then  '' for case old mobile
                            If ArrRet2(1) = "Y" Then
                                Me.SupportTfex = True
                            Else
                                Me.SupportTfex = False
                            End If
                        End If


                    ElseIf strMain = "PERIOD_TECHNICAL" Then
                        Try
                            ' Every field after the key is a period. "-1" is stored as "Day", and
                            ' "0" and empty fields are skipped, so "PERIOD_TECHNICAL;-1;0;5" adds
                            ' Day and 5. dictPeriodTechnical is never cleared here, so periods add
                            ' up across calls.
                            ArrRet2 = Split(Decode(ArrRet1(j)), ";", -1, CompareMethod.Text)
                            For i = 1 To ArrRet2.Length - 1
                                '   modify 20121003
                                If ArrRet2(i) = "-1" Then
                                    If dictPeriodTechnical.ContainsKey("Day") = False Then
                                        dictPeriodTechnical.Add("Day", "Day")
                                    End If
                                ElseIf ArrRet2(i) <> "0" AndAlso ArrRet2(i) <> "" Then
                                    If dictPeriodTechnical.ContainsKey(ArrRet2(i)) = False Then
                                        dictPeriodTechnical.Add(ArrRet2(i), ArrRet2(i))
                                    End If
                                End If
                                '   end modify
                            Next
                        Catch ex As Exception


                        End Try


                    Else
                        ' A key without "@" is an indicator configuration record; a key with "@"
                        ' is a stored criteria record handled in the ElseIf below.
                        If InStr(strMain, "@", CompareMethod.Text) <= 0 Then
                            Try
                                ArrRet2 = Split(Decode(ArrRet1(j)), ";", -1, CompareMethod.Text)
                                'ind.marketCap ; 1 ; 4 ; mktCptlSort ; """"Mkt Cap.(M.)"""" ; 5 ; 0 | ind.dailyVolume ; 1 ; 4 ; dlyTrdVolume ; """"Daily Volume(K)"""" ; 5 ; 0 | 


                                oConfig = New clsConfiguration
                                ' Fields 0 to 5 are required: name, type, show flag, SQL column,
                                ' display text and mode, as in the sample above. Fewer fields
                                ' throw and the record is silently skipped. Steps already done for
                                ' a record stay in place even if a later step throws.
                                With oConfig
                                    .Name = ArrRet2(0)
                                    .Type = ArrRet2(1)
                                    .Show = ArrRet2(2)
                                    .Sql = ArrRet2(3)
                                    .Display = ArrRet2(4)
                                    .Mode = ArrRet2(5)

                                    Try
                                        ' Optional field 9 is parsed only when it reads true,
                                        ' false, 0 or 1. CBool turns "1" into True and "0" into
                                        ' False, and any other text leaves SpecialGroup unchanged.
                                        ' SpecialGroup later chooses the growth or decrease list
                                        ' for the record.
                                        If ArrRet2.Length > 9 Then
                                            If Not ArrRet2(9).Trim() = "" Then
                                                If ArrRet2(9).ToLower().Trim() = "true" OrElse ArrRet2(9).ToLower().Trim() = "false" OrElse ArrRet2(9).Trim() = "0" OrElse ArrRet2(9).Trim() = "1" Then
                                                    .SpecialGroup = CBool(ArrRet2(9).ToLower())
                                                End If
                                            End If
                                        End If

                                    Catch ex As Exception

                                    End Try

                                    ' Field 6 is a comma list added to the configuration's own
                                    ' Configurations, with duplicates dropped. Field 6 is read
                                    ' without a length check, so a record with only six fields
                                    ' fails here, before it is registered.
                                    If Not ArrRet2(6) = "" Then
                                        'ind.company ; 2 ; 4 ; cmpnyName ; Company ; 5 ; 0 | ind.sector ; 3 ; 4 ; sectName ; Sector ; 5 ; 0 | ind.industry ; 4 ; 4 ; indName ; Industry ; 5 ; 0 | ind.company ; 2 ; 4 ; cmpnyType ; Company Type ; 5 ; 0 | ind.stock_exchange_unq_cd ; 5 ; 4 ; stock_exchange_unq_cd ; Stock Exchange ; 5 ; 0 | 
                                        ArrRet3 = Split(ArrRet2(6), ",")

                                        For i = 0 To ArrRet3.Length - 1
                                            If Not (.Configurations.ContainsKey(ArrRet3(i))) Then
                                                .Configurations.Add(ArrRet3(i), ArrRet3(i))
                                            End If
                                        Next
                                        ArrRet3 = Nothing
                                    End If

                                    ' Optional field 7 is assigned only when it is one of the four
                                    ' boolean spellings, so other text leaves Visible as it was.
                                    If ArrRet2.Length > 7 AndAlso Not ArrRet2(7).Trim() = "" Then
                                        Try
                                            If ArrRet2(7).Trim().ToLower() = "true" OrElse ArrRet2(7).Trim().ToLower() = "false" OrElse ArrRet2(7).Trim().ToLower() = "0" OrElse ArrRet2(7).Trim().ToLower() = "1" Then
                                                .Visible = ArrRet2(7)
                                            End If

                                        Catch ex As Exception

                                        End Try


                                    End If

                                    ' Field 10 is the eleventh field, so a length of at least 11
                                    ' is needed to read it; a blank value is ignored.
                                    If ArrRet2.Length >= 11 Then

                                        If Not ArrRet2(10).Trim() = "" Then
                                            .strDisplayGroup = ArrRet2(10).Trim()
                                        End If
                                    End If

                                    ' Optional field 8 is a comma list of periods allowed for this
                                    ' indicator, stored as key and value with duplicates dropped.
                                    If ArrRet2.Length > 8 AndAlso Not ArrRet2(8) = "" Then
                                        Try
                                            ArrValueTest = Split(ArrRet2(8), ",")
                                            If Not ArrValueTest Is Nothing Then
                                                For i = 0 To ArrValueTest.Length - 1
                                                    If Not (.SpecialPeriods.ContainsKey(ArrValueTest(i))) Then
                                                        .SpecialPeriods.Add(ArrValueTest(i), ArrValueTest(i))
                                                    End If
                                                Next
                                            End If
                                        Catch ex As Exception

                                        End Try

                                    End If
                                    ArrValueTest = Nothing
                                    '   modify for price patterh 20120105
                                    If oConfig.Type = enumConditionType.TECHNICAL Then
                                        ' Technical indicators are grouped so the same indicator
                                        ' with several periods appears once with a period choice.
                                        With oConfig
                                            If InStr(.Display, "(", CompareMethod.Text) > 0 AndAlso InStr(.Display, ")", CompareMethod.Text) > 0 Then
                                                ' The text before the first "(" names the group. The
                                                ' text up to the first ")" in the next piece is the
                                                ' period key. Display "RSI(14)" gives group "RSI"
                                                ' and key "14". "MACD(Signal)" is not numeric, so
                                                ' the "(" is restored and the key becomes
                                                ' "(Signal)".
                                                ArrPeriod = Split(.Display, "(", -1, CompareMethod.Text)
                                                strMain = ArrPeriod(0)
                                                strChild = ArrPeriod(1)
                                                Dim str1 As String
                                                str1 = strChild.Substring(0, strChild.IndexOf(")"))
                                                If IsNumeric(str1) = False Then
                                                    strChild = "(" & strChild
                                                Else
                                                    strChild = str1

                                                End If

                                                ' The first configuration becomes a new group's
                                                ' first period. Later configurations add their
                                                ' period only if that key is new, so for a duplicate
                                                ' period the first configuration stays in the group.
                                                ' Every configuration still gets a parent link to
                                                ' its group.
                                                If dictIndicatorGroups.ContainsKey(strMain) = False Then
                                                    oDisplayIndicator = New clsDisplayIndicator
                                                    oDisplayIndicator.DisplayName = strMain
                                                    oDisplayIndicator.Periods.Add(strChild, oConfig)
                                                    oDisplayIndicator.Name = strMain
                                                    dictIndicatorGroups.Add(strMain, oDisplayIndicator)
                                                Else
                                                    If dictIndicatorGroups(strMain).Periods.ContainsKey(strChild) = False Then
                                                        dictIndicatorGroups(strMain).Periods.Add(strChild, oConfig)
                                                    End If
                                                End If
                                                oConfig.MyParentIndicator = dictIndicatorGroups(strMain)
                                            Else
                                                ' Without parentheses the whole display text is the
                                                ' group key, and the group takes the configuration's
                                                ' Name. That group gets no period entry.
                                                If dictIndicatorGroups.ContainsKey(.Display) = False Then
                                                    dictIndicatorGroups.Add(.Display, New clsDisplayIndicator)
                                                    dictIndicatorGroups(.Display).DisplayName = .Display
                                                    dictIndicatorGroups(.Display).Name = .Name
                                                End If
                                                oConfig.MyParentIndicator = dictIndicatorGroups(.Display)
                                            End If
                                        End With
                                    End If
                                    '   end modify


                                    If Not oConfigurations.Configurations.ContainsKey(oConfig.Name) Then
                                        ' A configuration name already registered is not replaced,
                                        ' and its show flag and display strings are not processed
                                        ' again. This keeps one SQL column from being appended
                                        ' twice to the display strings.
                                        oConfigurations.Configurations.Add(oConfig.Name, oConfig)

                                        If .Show = enumShow.YES Then
                                            If Not oDisplays.Contains(oConfig.Sql) Then
                                                oDisplays.Add(oConfig.Sql)
                                            End If
                                            ' Each shown column is appended with a trailing comma
                                            ' to the list for its type, for example "mktCptlSort,"
                                            ' for a fundamental column. These strings are not
                                            ' reset here.
                                            Select Case .Type
                                                Case enumConditionType.FUNDAMENTAL
                                                    FundDisplay += oConfig.Sql & ","
                                                Case enumConditionType.VALUATION, _
                                                enumConditionType.COMPARISON, _
                                                enumConditionType.PRICEPATTERN
                                                    ValueDisplay += oConfig.Sql & ","
                                                Case enumConditionType.TECHNICAL
                                                    TechDisplay += oConfig.Sql & ","
                                            End Select

                                        End If
                                    End If
                                End With

                                ' The SQL column is indexed trimmed and lower-cased. This step
                                ' runs even when the name was already registered, but the first
                                ' configuration for a column keeps the entry.
                                If Not mdlMain.dictAllSqlIndicators.ContainsKey(oConfig.Sql.Trim().ToLower()) Then
                                    mdlMain.dictAllSqlIndicators.Add(oConfig.Sql.Trim().ToLower(), oConfig)

                                End If

                                ' Display text is indexed lower-cased and wrapped in single
                                ' quotes, so "Mkt Cap.(M.)" is stored under "'mkt cap.(m.)'".
                                If Not mdlMain.dictAllDisplayIndicators.ContainsKey("'" & oConfig.Display.Trim().ToLower() & "'") Then
                                    mdlMain.dictAllDisplayIndicators.Add("'" & oConfig.Display.Trim().ToLower() & "'", oConfig)

                                End If


                                ' The flag is set after the whole parse, so the eight shared lists
                                ' are filled only on the first successful call, and later calls
                                ' cannot add duplicate items. The lists are created lazily and
                                ' sorted.
                                If mdlMain.bInitialCombobox = False Then
                                    If mdlMain.oListOfGrowthAnalysis Is Nothing Then
                                        mdlMain.oListOfGrowthAnalysis = New ComboBox
                                        mdlMain.oListOfGrowthAnalysis.Sorted = True
                                    End If
                                    If mdlMain.oListOfDecreaseAnalysis Is Nothing Then
                                        mdlMain.oListOfDecreaseAnalysis = New ComboBox
                                        mdlMain.oListOfDecreaseAnalysis.Sorted = True
                                    End If

                                    If mdlMain.oListOfGrowthPricePattern Is Nothing Then
                                        mdlMain.oListOfGrowthPricePattern = New ComboBox
                                        mdlMain.oListOfGrowthPricePattern.Sorted = True
                                    End If
                                    If mdlMain.oListOfDecreasePricePattern Is Nothing Then
                                        mdlMain.oListOfDecreasePricePattern = New ComboBox
                                        mdlMain.oListOfDecreasePricePattern.Sorted = True
                                    End If

                                    If mdlMain.oListOfGrowthFundamental Is Nothing Then
                                        mdlMain.oListOfGrowthFundamental = New ComboBox
                                        mdlMain.oListOfGrowthFundamental.Sorted = True
                                    End If
                                    If mdlMain.oListOfDecreaseFundamental Is Nothing Then
                                        mdlMain.oListOfDecreaseFundamental = New ComboBox
                                        mdlMain.oListOfDecreaseFundamental.Sorted = True
                                    End If
                                    If mdlMain.oListOfGrowthValuation Is Nothing Then
                                        mdlMain.oListOfGrowthValuation = New ComboBox
                                        mdlMain.oListOfGrowthValuation.Sorted = True
                                    End If
                                    If mdlMain.oListOfDecreaseValuation Is Nothing Then
                                        mdlMain.oListOfDecreaseValuation = New ComboBox
                                        mdlMain.oListOfDecreaseValuation.Sorted = True
                                    End If

                                    ' Each type has a growth list for SpecialGroup False and a
                                    ' decrease list for True. Technical configurations go into
                                    ' none of these lists.
                                    Select Case oConfig.Type
                                        Case enumConditionType.FUNDAMENTAL
                                            If oConfig.SpecialGroup = False Then
                                                mdlMain.oListOfGrowthFundamental.Items.Add(oConfig)
                                            Else
                                                mdlMain.oListOfDecreaseFundamental.Items.Add(oConfig)
                                            End If
                                        Case enumConditionType.VALUATION
                                            If oConfig.SpecialGroup = False Then

                                                mdlMain.oListOfGrowthValuation.Items.Add(oConfig)
                                            Else
                                                mdlMain.oListOfDecreaseValuation.Items.Add(oConfig)

                                            End If


                                        Case enumConditionType.COMPARISON

                                            If oConfig.SpecialGroup = False Then
                                                mdlMain.oListOfGrowthAnalysis.Items.Add(oConfig)
                                            Else
                                                mdlMain.oListOfDecreaseAnalysis.Items.Add(oConfig)
                                            End If
                                        Case enumConditionType.PRICEPATTERN

                                            If oConfig.SpecialGroup = False Then
                                                mdlMain.oListOfGrowthPricePattern.Items.Add(oConfig)
                                            Else
                                                mdlMain.oListOfDecreasePricePattern.Items.Add(oConfig)
                                            End If
                                    End Select
                                End If
                            Catch ex As Exception

                            End Try

                        ElseIf InStr(strMain, "@", CompareMethod.Text) > 0 Then
                            Try

                                ' A criteria record keeps its key in field 0 and its payload in
                                ' field 1, which is decoded, passed through ReplaceSignCompression
                                ' and then split on "#".
                                oCriteria = New clsCriteria
                                ArrNewRet = Split(ArrRet1(j), ";", -1, CompareMethod.Text)
                                strMain = Decode(ArrNewRet(1))
                                strMain = ReplaceSignCompression(strMain)
                                ArrMain = Split(strMain, "#", -1, CompareMethod.Text)

                                ' Payload parts are No#name#default#conditions, with an optional
                                ' fifth part. A non-numeric No or fewer than four parts throws,
                                ' and the record is skipped.
                                oCriteria.No = CInt(ArrMain(0).Trim())
                                oCriteria.Criteria = ArrMain(1).Trim()

                                ' Only a numeric value equal to 1 marks the default. Anything
                                ' else, including text, leaves IsDefault False.
                                If IsNumeric(ArrMain(2)) Then
                                    If CDbl(ArrMain(2)) = 1 Then
                                        oCriteria.IsDefault = True
                                    End If
                                End If
                                oCriteria.Conditions = ArrMain(3).Trim()
                                oCriteria.IsStandard = True

                                ' If several records are marked default, the last one parsed sets
                                ' strDefaultCriteria.
                                If oCriteria.IsDefault Then
                                    strDefaultCriteria = ArrMain(1).Trim()
                                End If

                                Try
                                    If ArrMain.Length > 4 Then
                                        ArrChild = Nothing
                                        ' The optional fifth part is itself ";"-separated: symbol
                                        ' type, industry, sector and favourite, for example
                                        ' "3;;BANK".
                                        ConfigName = Trim(ArrMain(4))

                                        If Not ConfigName = "" Then

                                            ArrChild = Split(ConfigName, ";", -1, CompareMethod.Text)

                                            ' The extra values are read only for SECTOR, INDUSTRY
                                            ' and ELEMENTS4. Each type reads only its own
                                            ' position, and only if that position exists and is
                                            ' not blank, and values are stored upper-cased.
                                            If Not ArrChild(0).Trim() = "" AndAlso IsNumeric(ArrChild(0).Trim()) Then
                                                oCriteria.SymbolType = CInt(ArrChild(0).Trim())

                                                If oCriteria.SymbolType = enumSymbolType.SECTOR OrElse oCriteria.SymbolType = enumSymbolType.INDUSTRY _
                                                OrElse oCriteria.SymbolType = enumSymbolType.ELEMENTS4 Then
                                                    If oCriteria.SymbolType = enumSymbolType.INDUSTRY AndAlso ArrChild.Length >= 2 Then
                                                        If Not ArrChild(1).Trim() = "" Then
                                                            oCriteria.Industry = ArrChild(1).Trim.ToUpper()
                                                        End If

                                                    End If
                                                    If oCriteria.SymbolType = enumSymbolType.SECTOR AndAlso ArrChild.Length >= 3 Then
                                                        If Not ArrChild(2).Trim() = "" Then
                                                            oCriteria.Sector = ArrChild(2).Trim.ToUpper()
                                                        End If
                                                    End If
                                                    Try
                                                        If oCriteria.SymbolType = enumSymbolType.ELEMENTS4 AndAlso ArrChild.Length >= 4 Then
                                                            If Not ArrChild(3).Trim() = "" Then
                                                                oCriteria.MyCurFavorite = ArrChild(3).Trim.ToUpper()
                                                            End If
                                                        End If
                                                    Catch ex As Exception

                                                    End Try

                                                End If
                                            End If

                                        End If

                                    End If
                                Catch ex As Exception

                                End Try
                                ' A later record with the same No replaces the earlier one.
                                If Not oSortListOfCriteria.ContainsKey(oCriteria.No) Then
                                    oSortListOfCriteria.Add(oCriteria.No, oCriteria)
                                Else
                                    oSortListOfCriteria(oCriteria.No) = oCriteria
                                End If

                            Catch ex As Exception

                            End Try

                        End If
                    End If

                Next
                ArrRet1 = Nothing
                ArrMain = Nothing
                ArrValueTest = Nothing


                ' Full names are resolved only after the loop, so group-name records can appear
                ' anywhere in the string relative to the indicators. Only values are modified
                ' while the keys are enumerated.
                For Each Str In mdlMain.dictIndicatorGroups.Keys
                    mdlMain.dictIndicatorGroups(Str).DisplayFullName = GetIndicatorFullName(Str)
                Next

                ' dictCriteria is replaced in full on each non-empty parse.
                mdlMain.dictCriteria.Clear()

                ' Of two criteria with different No but the same name, the one with the lower No
                ' keeps the name and the other is skipped.
                For Each oCriteria In oSortListOfCriteria.Values
                    If Not mdlMain.dictCriteria.ContainsKey(oCriteria.Criteria) Then
                        mdlMain.dictCriteria.Add(oCriteria.Criteria, oCriteria)
                    End If

                Next
                ' strDefaultCriteria is never cleared here, so a value left from an earlier call
                ' blocks this fallback. Otherwise the first key the dictionary enumerates becomes
                ' the default.
                If strDefaultCriteria = "" AndAlso mdlMain.dictCriteria.Count > 0 Then
                    For Each strMain In mdlMain.dictCriteria.Keys
                        strDefaultCriteria = strMain
                        Exit For
                    Next
                End If

            End If

            oSortListOfCriteria = Nothing
            ArrPeriod = Nothing
            ' This is reached even for an empty string, but not if the outer Try throws first. In
            ' that case the combo lists can still be filled by the next call.
            mdlMain.bInitialCombobox = True

        Catch ex As Exception
            ' Only failures outside the per-record handlers reach here, and they end the parse for
            ' all remaining records.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)

        End Try
    End Sub

    ''' <summary>
    ''' Declared without a return type, so callers receive an Object holding the string. An unknown
    ''' group yields an empty string.
    ''' </summary>
    Public Function GetIndicatorFullName(ByVal strIndicator As String)
        Dim strFullName As String
        strFullName = ""
        Try


            ' The server name lookup uses the default ordinal comparer and the exact group text,
            ' so "RSI " and "RSI" are different keys here.
            If mdlMain.dictIndicatorDisplayGroupsName.ContainsKey(strIndicator) _
            Then

                strFullName = mdlMain.dictIndicatorDisplayGroupsName(strIndicator)
            End If
            ' The fixed table is used only when no server name exists or it is empty, and it
            ' matches the trimmed, lower-cased key. For example, "RSI " resolves to "RSI :
            ' Relative Strength Index".
            If strFullName = "" Then
                Select Case strIndicator.Trim().ToLower()
                    Case "adx"
                        strFullName = "ADX : Average Direction Movement Index"
                    Case "bbavg"
                        strFullName = "BBAVG : Bollinger Band Average"
                    Case "bbbtm"
                        strFullName = "BBBTM : Bollinger Band  Bottom"
                    Case "bbtop"
                        strFullName = "BBTOP : Bollinger Band  Top"


                    Case "bbavg20"
                        strFullName = "BBAVG20 : Bollinger Band Average 20"
                    Case "bbbtm20"
                        strFullName = "BBBTM20 : Bollinger Band  Bottom 20"
                    Case "bbtop20"
                        strFullName = "BBTOP20 : Bollinger Band  Top 20"

                    Case "emav"
                        strFullName = "EMAV : Exponential Moving Average"
                    Case "smav"
                        strFullName = "SMAV : Simple Moving Average"
                    Case "wmav"
                        strFullName = "WMAV : Weight Moving Average"
                    Case "macd"
                        strFullName = "MACD : Moving Average Convergence/Divergence"
                    Case "macd signal"
                        strFullName = "MACD Signal : Signal Of Moving Average Convergence/Divergence"
                    Case "di-"
                        strFullName = "DI- : Directional Movement Index -"
                    Case "di+"
                        strFullName = "DI+ : Directional Movement Index +"
                    Case "mstok"
                        strFullName = "MSTOK : Modified Stochastic Oscillator K%"
                    Case "mstod"
                        strFullName = "MSTOD : Modified Stochastic Oscillator D%"
                    Case "sstok"
                        strFullName = "SSTOK : Slow Stochastic Oscillator K%"
                    Case "sstod"
                        strFullName = "SSTOD : Slow Stochastic Oscillator D%"
                    Case "fstok"
                        strFullName = "FSTOK : Fast Stochastic Oscillator K%"
                    Case "fstod"
                        strFullName = "FSTOD : Fast Stochastic Oscillator D%"
                    Case "mom"
                        strFullName = "MOM : Momentum"
                    Case "vroc"
                        strFullName = "VROC : Volume Rate Of Change"
                    Case "rop"
                        strFullName = "ROP : Return Of Probability"
                    Case "rsi"
                        strFullName = "RSI : Relative Strength Index"
                    Case "parabolic"
                        strFullName = "PARABOLIC : Parabolic (Stop and Reverse)"
                    Case "william_r"
                        strFullName = "WILLIAM_R : Williams’%R"
                End Select

            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)

        End Try
        ' If an exception is logged, whatever name was found so far is returned, possibly empty.
        Return strFullName

    End Function

End Class
