' Sets up a scan control's criteria picker, problem-condition list and scan request, and loads the
' control once. LoadControl prepares the UI and, on the cloud path, loads the default conditions
' and goes through GetWebServiceSpecialSymbolGroup, which either calls Scan at once or waits for
' the asynchronous symbol-group reply whose handler calls Scan. InitialCriteria fills the profile
' combo on a BackgroundWorker that marshals InitialCriteriaProcess back to the UI thread with
' Invoke, and that process ends by refreshing the criteria caption through SetShowCriteria. Scan
' turns the active conditions into '#'-separated Condition and SelectedFields strings and a
' Conditions record, then hands off to GetWebService.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports TorneRel.Libraries

Partial Public Class wcTotalScan
    Inherits System.Windows.Forms.UserControl

#Region " Control part "

#End Region

#Region " Criteria Methods "
    ''' <summary>
    ''' Builds the caption for the current criteria. An empty or placeholder name is stored back as
    ''' "Select Criteria" and shown as "Criteria : [ Unsaved Criteria ]". Any other name, such as
    ''' "Breakout", is shown as "Criteria : [ Breakout ]".
    ''' </summary>
    Private Sub SetShowCriteria()
        Dim strMsg As String

        Try
            strMsg = ""
            If SaveCriteria = "Select Criteria" OrElse SaveCriteria = "" Then
                SaveCriteria = "Select Criteria"
                strMsg = "Criteria : [ " + "Unsaved Criteria" + " ]"
            Else
                strMsg = "Criteria : [ " + SaveCriteria + " ]"
            End If
            ' The caption event is raised only after LoadControl has set bLoaded, so calls made
            ' while loading still normalize SaveCriteria but show nothing.
            If bLoaded Then
                RaiseEvent SetDisplayCriteria(strMsg)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the profile combo from the Criteria dictionary: the placeholder, then the standard
    ''' criteria, then, when any custom criteria exist, a dashed separator followed by the custom
    ''' ones sorted by name. It then picks the item to select and refreshes the caption.
    ''' </summary>
    Private Sub InitialCriteriaProcess()
        Dim dictSaveCriteriaStandard As Dictionary(Of String, clsCriteria)
        Dim dictSaveCriteriaNameStandard As Dictionary(Of String, clsCriteria)
        Dim dictSaveCriteriaCustom As Dictionary(Of String, clsCriteria)
        Dim listSortCustomCriteria As New List(Of clsCriteria)
        Dim oCriteria As clsCriteria = Nothing
        Dim bHaveCriteria As Boolean
        Dim strKeyCriteria As String
        Dim listCustomCriteria As List(Of clsCriteria)

        Try
            ' Clearing drops whatever the combo held, including the "Initializing criteria..."
            ' line that LoadControl adds.
            tscmbProfile.Items.Clear()
            dictSaveCriteriaStandard = New Dictionary(Of String, clsCriteria)
            dictSaveCriteriaNameStandard = New Dictionary(Of String, clsCriteria)
            dictSaveCriteriaCustom = New Dictionary(Of String, clsCriteria)
            listCustomCriteria = New List(Of clsCriteria)
            oCriteria = Nothing

            ' Index 0 is always the placeholder, which the selection logic below relies on when it
            ' sets SelectedIndex to 0.
            tscmbProfile.Items.Add("Select Criteria")

            ' With no Criteria dictionary the combo keeps only the placeholder and no selection is
            ' made, but ItemChange and the caption update below still run.
            If Not Criteria Is Nothing Then
                For Each strKeyCriteria In Criteria.Keys
                    oCriteria = Criteria(strKeyCriteria)
                    If oCriteria.IsStandard Then
                        ' Standard criteria are deduplicated by No. Criteria is keyed by name, so
                        ' the name dictionary never gets a name twice.
                        If Not dictSaveCriteriaStandard.ContainsKey(oCriteria.No) Then
                            dictSaveCriteriaStandard.Add(oCriteria.No, oCriteria)
                            dictSaveCriteriaNameStandard.Add(oCriteria.Criteria, oCriteria)
                        End If
                    Else
                        ' Custom criteria are deduplicated by name. A repeat is reported through
                        ' SendErrorMsg and left out of both the dictionary and the list.
                        If Not dictSaveCriteriaCustom.ContainsKey(oCriteria.Criteria) Then
                            dictSaveCriteriaCustom.Add(oCriteria.Criteria, oCriteria)
                            listCustomCriteria.Add(oCriteria)
                        Else
                            RaiseEvent SendErrorMsg("Sub InitialCriteriaProcess", "Custom Duplicate : '" + oCriteria.Criteria + "'")
                        End If
                    End If
                Next

                ' Standard items are added as clsCriteria objects, so the combo shows each one's
                ' ToString text, in the order the dictionary enumerates them.
                For Each oCriteria In dictSaveCriteriaStandard.Values
                    tscmbProfile.Items.Add(oCriteria)
                Next

                bHaveCriteria = False
                ' A saved name that is neither a custom entry nor the placeholder, including one
                ' that names a standard criteria, is rebuilt from the control's current
                ' Conditions, Industry, Sector and SymbolType so it can be selected by text below.
                If strSaveCriteria <> "" Then
                    If Not dictSaveCriteriaCustom.ContainsKey(strSaveCriteria) AndAlso strSaveCriteria <> "Select Criteria" Then
                        oCriteria = New clsCriteria()

                        oCriteria.Conditions = Conditions
                        oCriteria.Criteria = strSaveCriteria
                        oCriteria.Industry = Industry
                        oCriteria.Sector = Sector
                        oCriteria.SymbolType = SymbolType
                        bHaveCriteria = True
                        ' An entry of that name already in Criteria is left as it is; only a
                        ' missing name is registered.
                        If Not Criteria.ContainsKey(strSaveCriteria) Then
                            Criteria.Add(strSaveCriteria, oCriteria)
                        End If
                        ' A name that belongs to a standard criteria is kept out of the custom
                        ' dictionary.
                        If Not dictSaveCriteriaCustom.ContainsKey(strSaveCriteria) AndAlso Not dictSaveCriteriaNameStandard.ContainsKey(strSaveCriteria) Then
                            dictSaveCriteriaCustom.Add(strSaveCriteria, oCriteria)
                        End If
                    End If
                End If

                If dictSaveCriteriaCustom.Count > 0 Then
                    listSortCustomCriteria.Clear()

                    ' The separator is a plain string item placed between the standard and custom
                    ' groups.
                    tscmbProfile.Items.Add("-----------------------------------------")

                    ' SortCriteriaNameAsc orders the custom criteria by name before they are
                    ' copied and added in one AddRange call.
                    listCustomCriteria.Sort(AddressOf SortCriteriaNameAsc)
                    For Each oCriteria In listCustomCriteria
                        listSortCustomCriteria.Add(oCriteria)
                    Next

                    listSortCustomCriteria.Sort(AddressOf SortCriteriaNameAsc)
                    tscmbProfile.Items.AddRange(listSortCustomCriteria.ToArray)
                End If

                ' AndAlso binds tighter than OrElse, so this reads as: the name is the
                ' placeholder, or it is empty while SymbolType is not ALL_MARKET and IsFirst is
                ' set. In either case the placeholder at index 0 is selected.
                If strSaveCriteria = "Select Criteria" OrElse strSaveCriteria = "" AndAlso SymbolType <> enumSymbolType.ALL_MARKET AndAlso IsFirst Then
                    SaveCriteria = "Select Criteria"
                    tscmbProfile.SelectedIndex = 0
                ElseIf Not IsFirst AndAlso strSaveCriteria = "" Then
                    SaveCriteria = "Select Criteria"
                    tscmbProfile.SelectedIndex = 0
                Else
                    ' AndAlso binds first here too: a non-empty name found in dictCriteria, or one
                    ' just rebuilt above, is selected by text. For example, an empty name with
                    ' SymbolType ALL_MARKET and IsFirst set skips both branches above and lands
                    ' here, so strDefaultCriteria is shown and saved.
                    If strSaveCriteria <> "" AndAlso dictCriteria.ContainsKey(strSaveCriteria) OrElse bHaveCriteria Then
                        tscmbProfile.Text = strSaveCriteria
                    Else
                        tscmbProfile.Text = strDefaultCriteria
                        SaveCriteria = strDefaultCriteria
                    End If
                End If
            End If

            ' ItemChange is raised whether or not any criteria were loaded.
            RaiseEvent ItemChange()

            dictSaveCriteriaStandard = Nothing
            dictSaveCriteriaNameStandard = Nothing
            oCriteria = Nothing
            dictSaveCriteriaCustom = Nothing
            listCustomCriteria = Nothing

            ' Runs last so the caption reflects any change to SaveCriteria made above.
            SetShowCriteria()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the worker once InitialCriteriaProcess has returned, since each call to
    ''' InitialCriteria creates a new one.
    ''' </summary>
    Private Sub InitialCriteriaBgWorker_Complate(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        DirectCast(sender, BackgroundWorker).Dispose()
    End Sub

    ''' <summary>
    ''' Disposes the replay worker when its DoWork has finished.
    ''' </summary>
    Private Sub RePlayToDoActionBgWorker_Complate(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        DirectCast(sender, BackgroundWorker).Dispose()
    End Sub

    ''' <summary>
    ''' DoWork runs off the UI thread, and InitialCriteriaProcess edits tscmbProfile, so Invoke runs
    ''' it on the control's thread and blocks this worker until it returns. A failing Invoke, for
    ''' instance before the control has a window handle, is logged here.
    ''' </summary>
    Private Sub InitialCriteriaBgWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Try
            Me.Invoke(New InitialCriteriaHandler(AddressOf InitialCriteriaProcess))
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Replays the actions queued in Temp of the condition form that matches IsCloud, raising
    ''' AddCriteria for ADD and REPLACE and RemoveCriteria for REMOVE. It then empties the queue so
    ''' the same actions are not replayed on the next run.
    ''' </summary>
    Private Sub RePlayToDoActionBgWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Dim oTemp As clsTemp
        Dim listTemp As List(Of clsTemp)

        Dim oTempCloud As clsTemp
        Dim listTempCloud As List(Of clsTemp)

        Try
            ' Only one of the two forms is read per run. A missing form means nothing is replayed
            ' and nothing is cleared.
            If Not IsCloud Then
                If Not frmCondition Is Nothing Then
                    listTemp = Nothing
                    listTemp = frmCondition.Temp
                    If listTemp.Count > 0 Then
                        ' Loop through the array.
                        For Each oTemp In listTemp
                            ' REPLACE is handled like ADD. Any other action raises nothing but is
                            ' still cleared with the rest.
                            Select Case oTemp.Action
                                Case enumAction.ADD, enumAction.REPLACE
                                    RaiseEvent AddCriteria(oTemp.Criteria)
                                Case enumAction.REMOVE
                                    RaiseEvent RemoveCriteria(oTemp.Criteria)
                            End Select
                        Next
                    End If
                    ' Clearing follows the loop, so an exception thrown from an event handler
                    ' leaves the whole queue, including actions already raised, in place.
                    frmCondition.Temp.Clear()
                    listTemp = Nothing
                End If
            Else
                If Not frmConditionCloud Is Nothing Then
                    listTempCloud = Nothing
                    listTempCloud = frmConditionCloud.Temp
                    If listTempCloud.Count > 0 Then
                        ' Loop through the array.
                        For Each oTempCloud In listTempCloud
                            Select Case oTempCloud.Action
                                Case enumAction.ADD, enumAction.REPLACE
                                    RaiseEvent AddCriteria(oTempCloud.Criteria)
                                Case enumAction.REMOVE
                                    RaiseEvent RemoveCriteria(oTempCloud.Criteria)
                            End Select
                        Next
                    End If
                    frmConditionCloud.Temp.Clear()
                    listTempCloud = Nothing
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the criteria reload and returns at once. The combo is filled later, when the worker's
    ''' DoWork invokes InitialCriteriaProcess on the UI thread, and the worker is disposed on
    ''' completion.
    ''' </summary>
    Public Sub InitialCriteria()
        Dim oBgWorkerIniSubcriteria As BackgroundWorker

        Try
            oBgWorkerIniSubcriteria = New Global.System.ComponentModel.BackgroundWorker()
            AddHandler oBgWorkerIniSubcriteria.DoWork, AddressOf InitialCriteriaBgWorker_DoWork
            AddHandler oBgWorkerIniSubcriteria.RunWorkerCompleted, AddressOf InitialCriteriaBgWorker_Complate
            oBgWorkerIniSubcriteria.RunWorkerAsync()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

#End Region

#Region " Problems Condition Methods "
    ''' <summary>
    ''' Records a condition whose translated SQL contains a single quote, keyed by that SQL text,
    ''' and sets its Problems to False. An empty string, or one without a quote, is ignored.
    ''' </summary>
    Private Sub AddProblemsCondition(ByVal strRet As String, ByRef oCondition As clsCondition)
        Try
            If strRet <> "" Then
                If InStr(strRet, "'", CompareMethod.Text) > 0 Then
                    oCondition.Problems = False
                    ' Dictionary.Add throws on a key already present and the catch below logs it,
                    ' so a second condition producing the same SQL is not recorded.
                    dictProblemsCondition.Add(strRet, oCondition)
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds dictProblemsCondition by translating each condition with ReplaceToSQL and passing
    ''' each result to AddProblemsCondition. With bAction set, only active conditions are
    ''' considered.
    ''' </summary>
    Public Sub InitializeProblemsCondition(Optional ByVal bAction As Boolean = False)
        Dim strCriteria As String = ""
        Dim strValuation As String = ""
        Dim oCondition As clsCondition

        ' The dictionary is created on first use and emptied on every later call, so entries never
        ' carry over between calls.
        If dictProblemsCondition Is Nothing Then
            dictProblemsCondition = New Dictionary(Of String, clsCondition)
        End If

        dictProblemsCondition.Clear()

        ' The Try covers the whole loop, so one failing translation stops the remaining conditions
        ' from being checked.
        Try
            For Each oCondition In oConditions.Conditions
                Select Case oCondition.ConditionType
                    ' Technical, valuation and fundamental conditions are all translated as
                    ' TECHNICAL, while mixed, comparison and price-pattern ones pass their own
                    ' type. strValuation is always empty here.
                    Case enumConditionType.TECHNICAL
                        strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, "", enumConditionType.TECHNICAL)
                    Case enumConditionType.VALUATION
                        strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, strValuation, enumConditionType.TECHNICAL)
                    Case enumConditionType.FUNDAMENTAL
                        strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, "", enumConditionType.TECHNICAL)
                    Case enumConditionType.MIXED
                        strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, "", oCondition.ConditionType)
                    Case enumConditionType.COMPARISON
                        strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, "", oCondition.ConditionType)
                    Case enumConditionType.PRICEPATTERN
                        strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, "", oCondition.ConditionType)
                End Select
                ' Without bAction every condition is checked; with it, inactive ones are skipped.
                If Not bAction Then
                    AddProblemsCondition(strCriteria, oCondition)
                Else
                    If bAction AndAlso oCondition.Active Then
                        AddProblemsCondition(strCriteria, oCondition)
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

#End Region

#Region " Get Scan Methods "
    ''' <summary>
    ''' Builds the scan request from the active conditions, stores the chosen sector and industry,
    ''' and calls GetWebService. Every condition, active or not, is also serialized into Conditions.
    ''' </summary>
    Public Sub Scan(ByVal strSelectedSector As String, ByVal strSelectedIndustry As String)
        Dim strTechnical As String = ""
        Dim strValuation As String = ""
        Dim strFundamental As String = ""
        Dim strMixed As String = ""
        Dim strComparison As String = ""
        Dim strPricePattern As String = ""
        Dim strSortType As String = ""
        Dim strCriteria As String = ""
        Dim strPeriod As String = ""
        Dim strInd As String = ""
        Dim arrCondition() As String
        Dim intChk As Integer
        Dim strWith As String
        Dim oCondition As clsCondition
        Dim strValuationFields As String = ""
        Dim strValuationIndex As String = ""
        Dim strValuationMinMax As String = ""
        Dim strSelectFields As String = ""

        Try
            ' SetPeriod runs before the loop, which reads each condition's Period.
            SetPeriod()

            ' Both strings are reset so that a previous scan's text is not appended to.
            Conditions = ""
            Condition = ""
            For Each oCondition In oConditions.Conditions
                If oCondition.Active Then
                    Select Case oCondition.ConditionType
                        Case enumConditionType.TECHNICAL
                            ' Technical pieces are joined as "criteria:period and ". For example,
                            ' "RSI>70" with period "14" becomes "RSI>70:14 and ", and an empty
                            ' period adds no colon.
                            strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, "", enumConditionType.TECHNICAL)
                            If strCriteria <> "" Then
                                strPeriod = ""
                                If oCondition.Period <> "" Then
                                    strPeriod = ":" + oCondition.Period
                                End If
                                strTechnical = strTechnical + strCriteria + strPeriod + " and "
                            End If
                        Case enumConditionType.VALUATION
                            ' Valuation and fundamental pieces are joined with " and " and get no
                            ' period suffix.
                            strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, strValuationMinMax, enumConditionType.TECHNICAL)
                            If strCriteria <> "" Then
                                strValuation = strValuation + strCriteria + " and "
                            End If
                        Case enumConditionType.FUNDAMENTAL
                            strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, "", enumConditionType.TECHNICAL)
                            If strCriteria <> "" Then
                                strFundamental = strFundamental + strCriteria + " and "
                            End If
                        Case enumConditionType.MIXED
                            strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, "", oCondition.ConditionType)
                            If strCriteria <> "" Then
                                strPeriod = ""
                                If oCondition.Period <> "" Then
                                    ' The period is attached only when one side of the mixed
                                    ' comparison is a technical field.
                                    If oCondition.FieldType2 = enumConditionType.TECHNICAL OrElse oCondition.FieldType1 = enumConditionType.TECHNICAL Then
                                        strPeriod = ":" + oCondition.Period
                                    End If
                                End If
                                Dim strSign As String = ""
                                Try
                                    ' Two-character operators are tested before "=" and "<", so "A
                                    ' >= B" is split on ">=" rather than on its "=", and "A <> B"
                                    ' is not split on "<".
                                    If InStr(strCriteria, ">=", CompareMethod.Text) > 0 Then
                                        strSign = ">="
                                    ElseIf InStr(strCriteria, "<=", CompareMethod.Text) > 0 Then
                                        strSign = "<="
                                    ElseIf InStr(strCriteria, "=", CompareMethod.Text) > 0 Then
                                        strSign = "="
                                    ElseIf InStr(strCriteria, "<>", CompareMethod.Text) > 0 Then
                                        strSign = "<>"
                                    ElseIf InStr(strCriteria, "<", CompareMethod.Text) > 0 Then
                                        strSign = "<"
                                    ElseIf InStr(strCriteria, ">", CompareMethod.Text) > 0 Then
                                        strSign = ">"
                                    End If
                                    If strSign <> "" Then
                                        ' Splitting on the operator gives the left field in
                                        ' arrTemp(0) and the right one in arrTemp(1). For example,
                                        ' "EMA >= Price" with a technical left side and period
                                        ' "20" gives "EMA:20 >=  Price 'and' ", because only the
                                        ' left part is trimmed. Mixed terms are joined with "
                                        ' 'and' " rather than " and ".
                                        Dim arrTemp() As String = Split(strCriteria, strSign)
                                        Dim strMixedFieldsType1 As String = arrTemp(0)
                                        Dim strMixedFieldsType2 As String = arrTemp(1)
                                        If oCondition.FieldType1 = enumConditionType.TECHNICAL Then
                                            strMixed = strMixed + strMixedFieldsType1.Trim + strPeriod + " " + strSign + " " + strMixedFieldsType2 + " 'and' "
                                        Else
                                            ' When only the right side is technical, the period
                                            ' goes after the right field instead.
                                            If oCondition.FieldType2 = enumConditionType.TECHNICAL Then
                                                strMixed = strMixed + strMixedFieldsType1.Trim + " " + strSign + " " + strMixedFieldsType2 + strPeriod + " 'and' "
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' If the split yields no right part, arrTemp(1) throws, and
                                    ' the whole criteria string is appended unsplit with the
                                    ' period.
                                    strMixed = strMixed + strCriteria + strPeriod + " 'and' "
                                End Try
                            End If
                        Case enumConditionType.COMPARISON
                            strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, "", oCondition.ConditionType)
                            If strCriteria <> "" Then
                                ' Comparison and price-pattern pieces are joined with ":" and get
                                ' no period.
                                strComparison = strComparison + strCriteria + ":"
                            End If
                        Case enumConditionType.PRICEPATTERN
                            strCriteria = ReplaceToSQL(oCondition.ReplaceString.ToString, oConfigurations, enumSortType.ASC, "", oCondition.ConditionType)
                            If strCriteria <> "" Then
                                strPricePattern = strPricePattern + strCriteria + ":"
                            End If
                    End Select
                End If
                strCriteria = ""
                ' Every condition adds
                ' "Active;Condition;;ConditionType;IndicatorType;FieldType1;FieldType2;Sql1;Sql2|",
                ' with an empty field after Condition, whether or not it is active.
                Conditions = Conditions & oCondition.Active & ";" & oCondition.Condition & ";;" & oCondition.ConditionType & ";" & oCondition.IndicatorType & ";" & oCondition.FieldType1 & ";" & oCondition.FieldType2 & ";" & oCondition.Sql1 & ";" & oCondition.Sql2 & "|"
            Next

            NormalizeString(strValuationMinMax)
            NormalizeString(Conditions)
            ' The scan's period is appended after a colon, once for the whole record.
            Conditions = Conditions + ":" + SavePeriod

            'ใส่เครือ่งหมาย '' คั่นระหว่าง case
            ReplaceBetweenCase(strValuationMinMax)

            If strComparison <> "" Then
                NormalizeString(strComparison)
            End If
            If strPricePattern <> "" Then
                NormalizeString(strPricePattern)
            End If

            ' intChk is 6, the length of "'and'" plus one, and is used to trim the mixed list.
            strWith = "'and'"
            intChk = strWith.Length + 1

            ' A length over 5 means at least one piece was added, and the last five characters are
            ' its trailing " and ".
            If strTechnical.Length > 5 Then
                strTechnical = strTechnical.Substring(0, strTechnical.Length - 5)
            End If

            If strValuation.Length > 5 Then
                strValuation = strValuation.Substring(0, strValuation.Length - 5)
            End If

            If strFundamental.Length > 5 Then
                strFundamental = strFundamental.Substring(0, strFundamental.Length - 5)
            End If

            ' Six characters are removed here, "'and' ", which leaves the space before it, so "X
            ' 'and' " becomes "X ".
            If strMixed.Length > 5 Then
                strMixed = strMixed.Substring(0, strMixed.Length - intChk)
            End If

            ' Condition holds five '#'-separated parts in the order technical, fundamental,
            ' valuation, mixed, valuation min/max. This is the order arrCondition hands to
            ' SetSelectedFields.
            Condition = strTechnical + "#" + strFundamental + "#" + strValuation + "#" + strMixed + "#" + strValuationMinMax

            arrCondition = Split(Condition, "#")
            SetSelectedFields(True, strSelectFields, strInd, strValuationFields, strValuationIndex, arrCondition)
            ' SelectedFields holds six '#'-separated parts, and the separator before the valuation
            ' index has spaces around it.
            SelectedFields = strSelectFields & "#" & strInd & "#" & strValuationFields & " # " & strValuationIndex & "#" & strComparison & "#" & strPricePattern
            ' Sector and Industry are set after the strings are built, and GetFieldsIndex and
            ' GetWebService run last.
            Sector = strSelectedSector
            Industry = strSelectedIndustry

            FieldsIndex = GetFieldsIndex()
            GetWebService()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

#End Region

#Region " Load Method "
    ''' <summary>
    ''' Prepares the control once, guarded by bLoaded. It disables the top menu, puts an
    ''' "Initializing criteria..." placeholder in the profile combo, and sets layout, colors and the
    ''' TFEX symbol type. It then starts either the cloud load or the indicator-name request.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then
                If IsCloud Then
                    pnlTopMenu.Visible = False
                End If

                ' The Smart Ranking button's enabled state follows SupportSmartRanking directly.
                If SupportSmartRanking Then
                    tsbSmartRanking.Enabled = True
                Else
                    tsbSmartRanking.Enabled = False
                End If
                tsTopMenu.Enabled = False

                lblResult.Text = ""
                tscmbProfile.Items.Add("Initializing criteria...")
                tscmbProfile.SelectedIndex = 0

                SetMinColumnWidth()
                InitialIndustry()
                InitialSector()
                SetFont()
                SetBgColor()
                SetGridColor()
                SetValueColor()
                CheckPermissionTfex()

                ' On the cloud path, the default criteria's conditions are loaded before the
                ' symbol-group step. That step ends in Scan, either at once or when the reply
                ' arrives.
                If bIsCloud Then
                    LoadConditions(strDefaultCriteria)

                    GetWebServiceSpecialSymbolGroup()
                End If

                'ใส่ให้เลือก IndicatorChangedName
                '305, แปล Condition ของ Load Template
                If Not bIsCloud Then
                    GetWebServiceIndicatorChangedName()
                End If

                ' bLoaded is set only after every step succeeded. An exception leaves it False, so
                ' a later call repeats the whole setup and SetShowCriteria keeps its caption event
                ' silent.
                bLoaded = True
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

#End Region

#Region " GetWebService Methods "
    ''' <summary>
    ''' Makes sure the special symbol groups are loaded before scanning. When this is allowed, not
    ''' yet fetched, and the dictionary is missing or empty, it starts the asynchronous request and
    ''' returns, leaving Scan to the completion handler; otherwise it scans at once.
    ''' </summary>
    Private Sub GetWebServiceSpecialSymbolGroup()
        Try
            If AllowUseElement4 AndAlso Not bGetWebServiceSpecialSymbolGroup Then
                If dictElementSymbolGroup Is Nothing OrElse dictElementSymbolGroup.Count <= 0 Then
                    lblResult.Text = "Initializing favorite..."
                    ' Exit Sub prevents a Scan here, because wsSpecial_ReturnValueCompleted runs
                    ' Scan when the reply arrives.
                    wsSpecialSymbolGroup.ReturnValueAsync(KeyAuth, "0112", "")
                    RaiseEvent EnableLoading()
                    RaiseEvent StartGetWs("", "SET")
                    Exit Sub
                End If
            End If

            Scan(Sector, Industry)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the symbol-group reply into dictElementSymbolGroup, ends the loading state, and runs
    ''' the Scan that GetWebServiceSpecialSymbolGroup deferred.
    ''' </summary>
    Private Sub wsSpecial_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles wsSpecialSymbolGroup.ReturnValueCompleted
        Dim strResult As String = ""
        Dim chCode As String = ""
        Dim chKey As String = "@"
        Dim bFailed As Boolean = False
        Try
            strResult = ""
            Try
                ' Result throws when the call failed or was cancelled. That is logged and treated
                ' as an empty reply, and the groups may be requested again later.
                strResult = e.Result
            Catch ex As Exception
                bFailed = True
                AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
            End Try
            strResult = strResult.Trim
            ' The dictionary is emptied before parsing, so a failed or empty reply leaves it
            ' empty.
            dictElementSymbolGroup.Clear()
            If strResult <> "" Then
                Dim arrSymbolGroup() As String = Nothing
                ' The reply is a '|'-separated list of "group;code" records, and each is stored as
                ' "@" plus the code mapped to the group, with a repeated code keeping its first
                ' group. For example, "Banks;B1|Energy;E1|Other;B1" maps "@B1" to "Banks" and
                ' "@E1" to "Energy".
                Dim arrSpecialGroup() As String = Split(strResult, "|", , CompareMethod.Text)
                Dim chStartX As Integer
                For chStartX = 0 To UBound(arrSpecialGroup)
                    arrSymbolGroup = Split(arrSpecialGroup(chStartX).Trim, ";", , CompareMethod.Text)
                    ' A record without a ';' has no index 1 and throws. The outer Catch logs it,
                    ' and LoadComplete, Disableloading and Scan are not reached for this reply.
                    chCode = chKey & arrSymbolGroup(1).Trim 'Code
                    If Not dictElementSymbolGroup.ContainsKey(chCode) Then
                        dictElementSymbolGroup.Add(chCode, arrSymbolGroup(0).Trim) 'Group
                    End If
                Next
            End If
            ' Set after any reply that arrived, even an empty one, so the groups are not requested again.
            If Not bFailed Then
                bGetWebServiceSpecialSymbolGroup = True
            End If

            RaiseEvent LoadComplete("", "SET")
            RaiseEvent Disableloading()

            Scan(Sector, Industry)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region

#Region " SupportTFEX "
    ''' <summary>
    ''' Falls back to ALL_MARKET when the symbol type's enum name, compared in upper case, is "TFEX"
    ''' and TFEX is not supported.
    ''' </summary>
    Private Sub CheckPermissionTfex()
        Try
            If SymbolType.ToString.ToUpper = "TFEX" AndAlso Not SupportTfex Then
                SymbolType = enumSymbolType.ALL_MARKET
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod.DeclaringType.ToString(), ex)
        End Try
    End Sub
#End Region

End Class
