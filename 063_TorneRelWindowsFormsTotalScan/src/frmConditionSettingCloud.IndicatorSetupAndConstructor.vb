' Fills the indicator-selection combo boxes for technical, price-pattern, comparison, fundamental
' and valuation choices, plus two period lists, and the form's constructor sets up shared lookup
' lists and the grid. InitialIndicatorProcess turns each growth and decrease configuration list
' into named display groups, registers every configuration in dictAllDisplayIndicators, and adds
' the sorted groups to the matching combo. When a category has decrease groups, a dashed separator
' entry precedes them. The bInitialIndicator flag makes the grouping run at most once, because the
' source lists are set to Nothing afterwards; later calls rebuild only the period lists and
' reapply the selections. After the combos are filled, each one gets its first item selected and
' then its matching InitialDisplay routine is called.
Imports TorneRel.Libraries.StockGridView

Partial Public Class frmConditionSettingCloud
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Created empty with the form, so it is never Nothing when first read.
    ''' </summary>
    Private oTemp As New List(Of clsTemp)
    ''' <summary>
    ''' Starts as True for every new form instance.
    ''' </summary>
    Private doFlag As Boolean = True

    ''' <summary>
    ''' Builds the combo contents. One working list and two grouping dictionaries are reused for
    ''' every category. Each category is handled the same way: group its growth list, sort the
    ''' groups and add them, then group its decrease list and add those groups after a separator.
    ''' The grouping dictionaries are cleared between categories so groups from one category do not
    ''' leak into the next. Any exception stops the remaining steps and is logged by the outer
    ''' handler.
    ''' </summary>
    Private Sub InitialIndicatorProcess()
        Dim listOfOtherPricePatternDisplay As New List(Of clsPricePatternDisplay)
        Try
            ' Only the first call clears these combos. Later calls keep the items already built,
            ' because the configuration lists they came from are released at the end of the first
            ' pass.
            If Not bInitialIndicator Then
                cmbIndicatorFund.Items.Clear()
                cmbIndicatorTech.Items.Clear()
                cmbIndicatorVal.Items.Clear()
                cmbComparison.Items.Clear()
                cmbIndicatorPricePattern.Items.Clear()
            End If
            ' The two period combos are rebuilt on every call, unlike the indicator combos.
            cmbPeriod.Items.Clear()
            cmbPeriod2.Items.Clear()
            ' Both period combos receive the same display strings, in the order the dictionary's
            ' Values are enumerated. A plain "Day" entry is used when no period dictionary is
            ' available.
            If RefTotalScan.dictPeriodTechnical IsNot Nothing Then
                ' If enumerating the values throws, "Day" is appended after whatever entries were
                ' already added before the failure.
                Try
                    For Each strDisplayPeriod As String In RefTotalScan.dictPeriodTechnical.Values
                        cmbPeriod.Items.Add(strDisplayPeriod)
                        cmbPeriod2.Items.Add(strDisplayPeriod)
                    Next
                Catch ex As Exception
                    cmbPeriod.Items.Add("Day")
                    cmbPeriod2.Items.Add("Day")
                End Try
            Else
                cmbPeriod.Items.Add("Day")
                cmbPeriod2.Items.Add("Day")
            End If
            ' Both period combos start on their first entry.
            cmbPeriod.SelectedIndex = 0
            cmbPeriod2.SelectedIndex = 0
            ' The grouping below reads the eight oListOf... lists. It must run only while they are
            ' still set, which holds only before bInitialIndicator becomes True.
            If Not bInitialIndicator Then

                ' A throwaway combo that collects the technical groups before they are copied into
                ' cmbIndicatorTech; it is never shown.
                Dim cmbIndicator As New ComboBox
                ' Maps a group name to its display entry, for growth lists. Reused for each
                ' category and cleared between categories.
                Dim dictOtherListOtherPricePatternDisplay As New Dictionary(Of String, clsPricePatternDisplay)
                ' Same as the growth map but for decrease lists. A group name can therefore appear
                ' twice in one combo, once above the separator and once below it.
                Dim dictOtherListOtherPricePatternDisplayDown As New Dictionary(Of String, clsPricePatternDisplay)

                ' Holds the group key for configurations that have no display group of their own.
                Dim strGroupName As String
                ' Comparison combo, growth part. Example: configurations A and B with
                ' strDisplayGroup "MA", and C with none and Display "RSI". The result is a group
                ' "MA" holding A and B, and a group "RSI" holding C.
                If oListOfGrowthAnalysis.Items.Count > 0 Then
                    For Each eParamOthers As clsConfiguration In oListOfGrowthAnalysis.Items
                        ' A non-empty strDisplayGroup puts the configuration into that shared
                        ' group. An empty one makes the configuration its own group, keyed by its
                        ' Display text.
                        If eParamOthers.strDisplayGroup <> "" Then
                            ' The first member of a group creates the entry and sets its
                            ' DisplayName. Later members only add themselves to the pattern list
                            ' and the dictionary.
                            If Not dictOtherListOtherPricePatternDisplay.ContainsKey(eParamOthers.strDisplayGroup) Then
                                dictOtherListOtherPricePatternDisplay.Add(eParamOthers.strDisplayGroup, New clsPricePatternDisplay)
                                ' The pattern is stored twice in its group: in dictListOfPatterns,
                                ' keyed by Name, for duplicate checks, and in ListOfPatterns, in
                                ' arrival order.
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                ' Each configuration keeps a back-reference to the group entry
                                ' that holds it.
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup)
                                ' The global lookup key is the Display text trimmed, lower-cased
                                ' and wrapped in single quotes; for example, " Moving Avg "
                                ' becomes "'moving avg'". The indexer assignment overwrites an
                                ' existing key, so a later configuration with the same display
                                ' text replaces the earlier one, even across categories.
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).DisplayName = eParamOthers.strDisplayGroup
                            Else
                                ' A second configuration with the same Name in the same group is
                                ' skipped entirely. It is not registered and gets no parent.
                                If Not dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.ContainsKey(eParamOthers.Name) Then
                                    dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                    eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup)
                                    dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                    dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                End If
                            End If
                        Else
                            ' The ungrouped case uses the Display text as the group key, and the
                            ' group's DisplayName equals it.
                            strGroupName = eParamOthers.Display
                            ' If another ungrouped configuration, or a named group, already uses
                            ' this key, the configuration is skipped. It is not added, registered
                            ' or given a parent.
                            If Not dictOtherListOtherPricePatternDisplay.ContainsKey(strGroupName) Then
                                dictOtherListOtherPricePatternDisplay.Add(strGroupName, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplay(strGroupName).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(strGroupName)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplay(strGroupName).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplay(strGroupName).DisplayName = strGroupName
                            End If
                        End If
                    Next
                End If
                ' Dictionary order is not relied on. The groups are copied out and sorted with
                ' SortDisplayNameAsc before they are added, so the combo lists them in name order.
                If dictOtherListOtherPricePatternDisplay.Count > 0 Then
                    ' The shared working list is emptied before each use, so only the current
                    ' dictionary's groups are sorted and added.
                    listOfOtherPricePatternDisplay.Clear()
                    For Each eTmp As clsPricePatternDisplay In dictOtherListOtherPricePatternDisplay.Values
                        listOfOtherPricePatternDisplay.Add(eTmp)
                    Next
                    listOfOtherPricePatternDisplay.Sort(AddressOf mdlFunctions.SortDisplayNameAsc)
                    cmbComparison.Items.AddRange(listOfOtherPricePatternDisplay.ToArray)
                End If

                ' Comparison combo, decrease part: the same grouping rules, written into the
                ' separate decrease dictionary.
                If oListOfDecreaseAnalysis.Items.Count > 0 Then
                    For Each eParamOthers As clsConfiguration In oListOfDecreaseAnalysis.Items
                        If eParamOthers.strDisplayGroup <> "" Then
                            If Not dictOtherListOtherPricePatternDisplayDown.ContainsKey(eParamOthers.strDisplayGroup) Then
                                dictOtherListOtherPricePatternDisplayDown.Add(eParamOthers.strDisplayGroup, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).DisplayName = eParamOthers.strDisplayGroup
                            Else
                                If Not dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.ContainsKey(eParamOthers.Name) Then
                                    dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                    eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup)
                                    dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                    dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                End If
                            End If
                        Else
                            strGroupName = eParamOthers.Display
                            If Not dictOtherListOtherPricePatternDisplayDown.ContainsKey(strGroupName) Then
                                dictOtherListOtherPricePatternDisplayDown.Add(strGroupName, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(strGroupName)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).DisplayName = strGroupName
                            End If
                        End If
                    Next
                End If
                ' The separator is added only when decrease groups exist. It is a plain String
                ' item, unlike the clsPricePatternDisplay entries around it.
                If dictOtherListOtherPricePatternDisplayDown.Count > 0 Then
                    listOfOtherPricePatternDisplay.Clear()
                    ' Everything added after this line is a decrease group, sorted on its own and
                    ' not mixed with the growth groups.
                    cmbComparison.Items.Add("-----------------------------------------------------------------------")
                    For Each eTmp As clsPricePatternDisplay In dictOtherListOtherPricePatternDisplayDown.Values
                        listOfOtherPricePatternDisplay.Add(eTmp)
                    Next
                    listOfOtherPricePatternDisplay.Sort(AddressOf mdlFunctions.SortDisplayNameAsc)
                    cmbComparison.Items.AddRange(listOfOtherPricePatternDisplay.ToArray)
                End If

                ' Technical groups come from dictIndicatorGroups already built, in its Values
                ' order, without sorting and without a separator.
                If dictIndicatorGroups.Count > 0 Then
                    cmbIndicator.Items.Clear()
                    For Each obj As clsDisplayIndicator In dictIndicatorGroups.Values
                        cmbIndicator.Items.Add(obj)
                    Next
                    ' Copies item by item from the temporary combo, so cmbIndicatorTech gets the
                    ' same clsDisplayIndicator objects in the same order.
                    For Each oItem As clsDisplayIndicator In cmbIndicator.Items
                        cmbIndicatorTech.Items.Add(oItem)
                    Next
                End If

                ' Both dictionaries must be emptied here. Otherwise the price-pattern groups would
                ' include the comparison groups, and ContainsKey would skip any price-pattern
                ' configuration whose group name had already been used.
                dictOtherListOtherPricePatternDisplay.Clear()
                dictOtherListOtherPricePatternDisplayDown.Clear()

                ' Price-pattern combo, growth part, using the same grouping and registration rules
                ' as the comparison list.
                If oListOfGrowthPricePattern.Items.Count > 0 Then
                    For Each eParamOthers As clsConfiguration In oListOfGrowthPricePattern.Items
                        If eParamOthers.strDisplayGroup <> "" Then
                            If Not dictOtherListOtherPricePatternDisplay.ContainsKey(eParamOthers.strDisplayGroup) Then
                                dictOtherListOtherPricePatternDisplay.Add(eParamOthers.strDisplayGroup, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).DisplayName = eParamOthers.strDisplayGroup
                            Else
                                If Not dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.ContainsKey(eParamOthers.Name) Then
                                    dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                    eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup)
                                    dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                    dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                End If
                            End If
                        Else
                            strGroupName = eParamOthers.Display
                            If Not dictOtherListOtherPricePatternDisplay.ContainsKey(strGroupName) Then
                                dictOtherListOtherPricePatternDisplay.Add(strGroupName, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplay(strGroupName).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(strGroupName)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplay(strGroupName).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplay(strGroupName).DisplayName = strGroupName
                            End If
                        End If
                    Next
                End If
                If dictOtherListOtherPricePatternDisplay.Count > 0 Then
                    listOfOtherPricePatternDisplay.Clear()
                    For Each eTmp As clsPricePatternDisplay In dictOtherListOtherPricePatternDisplay.Values
                        listOfOtherPricePatternDisplay.Add(eTmp)
                    Next
                    listOfOtherPricePatternDisplay.Sort(AddressOf mdlFunctions.SortDisplayNameAsc)
                    ' Sorted growth price-pattern groups go into cmbIndicatorPricePattern, ahead
                    ' of any separator.
                    cmbIndicatorPricePattern.Items.AddRange(listOfOtherPricePatternDisplay.ToArray)
                End If

                ' Price-pattern decrease part. Group keys that match growth keys still form
                ' separate entries here because this is the other dictionary.
                If oListOfDecreasePricePattern.Items.Count > 0 Then
                    For Each eParamOthers As clsConfiguration In oListOfDecreasePricePattern.Items
                        If eParamOthers.strDisplayGroup <> "" Then
                            If Not dictOtherListOtherPricePatternDisplayDown.ContainsKey(eParamOthers.strDisplayGroup) Then
                                dictOtherListOtherPricePatternDisplayDown.Add(eParamOthers.strDisplayGroup, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).DisplayName = eParamOthers.strDisplayGroup
                            Else
                                If Not dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.ContainsKey(eParamOthers.Name) Then
                                    dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                    eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup)
                                    dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                    dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                End If
                            End If
                        Else
                            strGroupName = eParamOthers.Display
                            If Not dictOtherListOtherPricePatternDisplayDown.ContainsKey(strGroupName) Then
                                dictOtherListOtherPricePatternDisplayDown.Add(strGroupName, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(strGroupName)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).DisplayName = strGroupName
                            End If
                        End If
                    Next
                End If
                If dictOtherListOtherPricePatternDisplayDown.Count > 0 Then
                    listOfOtherPricePatternDisplay.Clear()
                    ' Separator between growth and decrease price-pattern groups, added only when
                    ' decrease groups exist.
                    cmbIndicatorPricePattern.Items.Add("-----------------------------------------------------------------------")

                    For Each eTmp As clsPricePatternDisplay In dictOtherListOtherPricePatternDisplayDown.Values
                        listOfOtherPricePatternDisplay.Add(eTmp)
                    Next
                    listOfOtherPricePatternDisplay.Sort(AddressOf mdlFunctions.SortDisplayNameAsc)
                    cmbIndicatorPricePattern.Items.AddRange(listOfOtherPricePatternDisplay.ToArray)
                End If

                ' Cleared again so the fundamental pass starts from empty dictionaries.
                dictOtherListOtherPricePatternDisplay.Clear()
                dictOtherListOtherPricePatternDisplayDown.Clear()

                ' Fundamental combo, growth part. The grouping and registration rules are the
                ' same; only the source list and target combo differ.
                If oListOfGrowthFundamental.Items.Count > 0 Then
                    For Each eParamOthers As clsConfiguration In oListOfGrowthFundamental.Items
                        If eParamOthers.strDisplayGroup <> "" Then
                            If Not dictOtherListOtherPricePatternDisplay.ContainsKey(eParamOthers.strDisplayGroup) Then
                                dictOtherListOtherPricePatternDisplay.Add(eParamOthers.strDisplayGroup, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).DisplayName = eParamOthers.strDisplayGroup
                            Else
                                If Not dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.ContainsKey(eParamOthers.Name) Then
                                    dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                    eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup)
                                    dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                    dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                End If
                            End If
                        Else
                            strGroupName = eParamOthers.Display
                            If Not dictOtherListOtherPricePatternDisplay.ContainsKey(strGroupName) Then
                                dictOtherListOtherPricePatternDisplay.Add(strGroupName, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplay(strGroupName).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(strGroupName)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplay(strGroupName).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplay(strGroupName).DisplayName = strGroupName
                            End If
                        End If
                    Next
                End If
                If dictOtherListOtherPricePatternDisplay.Count > 0 Then

                    listOfOtherPricePatternDisplay.Clear()
                    For Each eTmp As clsPricePatternDisplay In dictOtherListOtherPricePatternDisplay.Values
                        listOfOtherPricePatternDisplay.Add(eTmp)
                    Next
                    listOfOtherPricePatternDisplay.Sort(AddressOf mdlFunctions.SortDisplayNameAsc)
                    ' Sorted growth fundamental groups fill cmbIndicatorFund first.
                    cmbIndicatorFund.Items.AddRange(listOfOtherPricePatternDisplay.ToArray)
                End If

                ' Fundamental decrease part, written into the decrease dictionary that was emptied
                ' above.
                If oListOfDecreaseFundamental.Items.Count > 0 Then
                    For Each eParamOthers As clsConfiguration In oListOfDecreaseFundamental.Items
                        If eParamOthers.strDisplayGroup <> "" Then
                            If Not dictOtherListOtherPricePatternDisplayDown.ContainsKey(eParamOthers.strDisplayGroup) Then
                                dictOtherListOtherPricePatternDisplayDown.Add(eParamOthers.strDisplayGroup, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).DisplayName = eParamOthers.strDisplayGroup
                            Else
                                If Not dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.ContainsKey(eParamOthers.Name) Then
                                    dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                    eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup)
                                    dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                    dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                End If
                            End If
                        Else
                            strGroupName = eParamOthers.Display
                            If Not dictOtherListOtherPricePatternDisplayDown.ContainsKey(strGroupName) Then
                                dictOtherListOtherPricePatternDisplayDown.Add(strGroupName, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(strGroupName)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).DisplayName = strGroupName
                            End If
                        End If
                    Next
                End If
                If dictOtherListOtherPricePatternDisplayDown.Count > 0 Then
                    listOfOtherPricePatternDisplay.Clear()
                    ' The fundamental separator appears only when at least one decrease group was
                    ' built.
                    cmbIndicatorFund.Items.Add("-----------------------------------------------------------------------")
                    For Each eTmp As clsPricePatternDisplay In dictOtherListOtherPricePatternDisplayDown.Values
                        listOfOtherPricePatternDisplay.Add(eTmp)
                    Next
                    listOfOtherPricePatternDisplay.Sort(AddressOf mdlFunctions.SortDisplayNameAsc)
                    cmbIndicatorFund.Items.AddRange(listOfOtherPricePatternDisplay.ToArray)
                End If

                ' Last reset, ahead of the valuation lists.
                dictOtherListOtherPricePatternDisplay.Clear()
                dictOtherListOtherPricePatternDisplayDown.Clear()

                ' Valuation combo, growth part. Like the other categories, it writes into
                ' dictAllDisplayIndicators, so its display texts can overwrite earlier entries
                ' with the same key.
                If oListOfGrowthValuation.Items.Count > 0 Then
                    For Each eParamOthers As clsConfiguration In oListOfGrowthValuation.Items
                        If eParamOthers.strDisplayGroup <> "" Then
                            If Not dictOtherListOtherPricePatternDisplay.ContainsKey(eParamOthers.strDisplayGroup) Then
                                dictOtherListOtherPricePatternDisplay.Add(eParamOthers.strDisplayGroup, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).DisplayName = eParamOthers.strDisplayGroup
                            Else
                                If Not dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.ContainsKey(eParamOthers.Name) Then
                                    dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                    eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup)
                                    dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                    dictOtherListOtherPricePatternDisplay(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                End If
                            End If
                        Else
                            strGroupName = eParamOthers.Display
                            If Not dictOtherListOtherPricePatternDisplay.ContainsKey(strGroupName) Then
                                dictOtherListOtherPricePatternDisplay.Add(strGroupName, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplay(strGroupName).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplay(strGroupName)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplay(strGroupName).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplay(strGroupName).DisplayName = strGroupName
                            End If
                        End If
                    Next
                End If
                If dictOtherListOtherPricePatternDisplay.Count > 0 Then

                    listOfOtherPricePatternDisplay.Clear()
                    For Each eTmp As clsPricePatternDisplay In dictOtherListOtherPricePatternDisplay.Values
                        listOfOtherPricePatternDisplay.Add(eTmp)
                    Next
                    listOfOtherPricePatternDisplay.Sort(AddressOf mdlFunctions.SortDisplayNameAsc)
                    ' Sorted growth valuation groups go into cmbIndicatorVal.
                    cmbIndicatorVal.Items.AddRange(listOfOtherPricePatternDisplay.ToArray)
                End If

                ' Valuation decrease part, the last grouping pass.
                If oListOfDecreaseValuation.Items.Count > 0 Then
                    For Each eParamOthers As clsConfiguration In oListOfDecreaseValuation.Items
                        If eParamOthers.strDisplayGroup <> "" Then
                            If Not dictOtherListOtherPricePatternDisplayDown.ContainsKey(eParamOthers.strDisplayGroup) Then
                                dictOtherListOtherPricePatternDisplayDown.Add(eParamOthers.strDisplayGroup, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).DisplayName = eParamOthers.strDisplayGroup
                            Else
                                If Not dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.ContainsKey(eParamOthers.Name) Then
                                    dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                    eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup)
                                    dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                    dictOtherListOtherPricePatternDisplayDown(eParamOthers.strDisplayGroup).ListOfPatterns.Add(eParamOthers)
                                End If
                            End If
                        Else
                            strGroupName = eParamOthers.Display
                            If Not dictOtherListOtherPricePatternDisplayDown.ContainsKey(strGroupName) Then
                                dictOtherListOtherPricePatternDisplayDown.Add(strGroupName, New clsPricePatternDisplay)
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).dictListOfPatterns.Add(eParamOthers.Name, eParamOthers)
                                eParamOthers.MyParentOthers = dictOtherListOtherPricePatternDisplayDown(strGroupName)
                                dictAllDisplayIndicators("'" & eParamOthers.Display.Trim.ToLower & "'") = eParamOthers
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).ListOfPatterns.Add(eParamOthers)
                                dictOtherListOtherPricePatternDisplayDown(strGroupName).DisplayName = strGroupName
                            End If
                        End If
                    Next
                End If
                If dictOtherListOtherPricePatternDisplayDown.Count > 0 Then
                    listOfOtherPricePatternDisplay.Clear()
                    ' Separator for the valuation combo, followed by its sorted decrease groups.
                    cmbIndicatorVal.Items.Add("-----------------------------------------------------------------------")
                    For Each eTmp As clsPricePatternDisplay In dictOtherListOtherPricePatternDisplayDown.Values
                        listOfOtherPricePatternDisplay.Add(eTmp)
                    Next
                    listOfOtherPricePatternDisplay.Sort(AddressOf mdlFunctions.SortDisplayNameAsc)
                    cmbIndicatorVal.Items.AddRange(listOfOtherPricePatternDisplay.ToArray)
                End If

                ' Drops the temporary combo; only the items copied into cmbIndicatorTech remain in
                ' use.
                cmbIndicator = Nothing

                ' The eight source lists are released here. From now on the grouping above must
                ' not run again, and the bInitialIndicator flag set below is what prevents it.
                oListOfGrowthAnalysis = Nothing
                oListOfDecreaseAnalysis = Nothing

                oListOfGrowthPricePattern = Nothing
                oListOfDecreasePricePattern = Nothing

                oListOfGrowthFundamental = Nothing
                oListOfDecreaseFundamental = Nothing

                oListOfGrowthValuation = Nothing
                oListOfDecreaseValuation = Nothing

            End If
            ' Set only when no exception occurred before this point, so a failed first pass leaves
            ' the flag False.
            bInitialIndicator = True
            ' Each combo gets its first item selected before the matching InitialDisplay call.
            ' Setting SelectedIndex raises that combo's SelectedIndexChanged event, so any handler
            ' runs first. Combos with no items keep their current selection.
            If cmbIndicatorTech.Items.Count > 0 Then cmbIndicatorTech.SelectedIndex = 0

            InitialDisplayIndicatorPeriods()

            ' Index 0 is the first growth group. If there are no growth groups but there are
            ' decrease groups, index 0 is the separator string instead.
            If cmbIndicatorPricePattern.Items.Count > 0 Then cmbIndicatorPricePattern.SelectedIndex = 0

            InitialDisplayPricePatternValue()

            ' The same index rule applies to the comparison combo: with no growth groups, the
            ' separator string is selected.
            If cmbComparison.Items.Count > 0 Then cmbComparison.SelectedIndex = 0

            InitialDisplayAnalysisValue()

            ' The same index rule applies to the fundamental combo.
            If cmbIndicatorFund.Items.Count > 0 Then cmbIndicatorFund.SelectedIndex = 0

            InitialDisplayFundamentalValue()

            ' The same index rule applies to the valuation combo. Its display routine is the last
            ' step of the method.
            If cmbIndicatorVal.Items.Count > 0 Then cmbIndicatorVal.SelectedIndex = 0

            InitialDisplayValuationValue()

        Catch ex As Exception
            ' The log entry is tagged with the declaring type's name. Steps after the failing line
            ' are not run, and the combos keep whatever was added before the failure.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try

    End Sub

    ''' <summary>
    ''' InitializeComponent must run first so the designer-created controls exist. The two sorted
    ''' lists are then created only when they are Nothing, so existing contents are kept. The grid
    ''' is built last, after the controls and lists are ready.
    ''' </summary>
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Created only when missing; an existing list is reused as is.
        If dictIndicatorCompareValueFullName Is Nothing Then dictIndicatorCompareValueFullName = New SortedList(Of String, clsDisplayIndicator)
        If dictIndicatorCompareValueFullNameVal Is Nothing Then dictIndicatorCompareValueFullNameVal = New SortedList(Of String, clsDisplayIndicator)
        'Add any initialization after the InitializeComponent() call
        GentDataGridView()
    End Sub

    ''' <summary>
    ''' Setting DialogResult on a form shown with ShowDialog closes it and returns Cancel to the
    ''' caller.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' When the selection is cleared, the event fires with no selected item, and SetSymbolType is
    ''' not called in that case.
    ''' </summary>
    Private Sub cmbSymbolType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSymbolType.SelectedIndexChanged
        If Me.cmbSymbolType.SelectedItem IsNot Nothing Then SetSymbolType()
    End Sub

End Class
