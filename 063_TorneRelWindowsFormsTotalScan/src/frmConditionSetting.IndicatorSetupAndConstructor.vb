' Fills the condition-setting form's indicator and period combo boxes from configuration lists,
' and also holds the form constructor and two small event handlers. InitialIndicatorProcess groups
' the entries of eight growth/decrease configuration lists into clsPricePatternDisplay objects. It
' loads them, sorted, into four combos, with a dashed separator line between the growth and
' decrease halves. Each entry placed in a group is linked back to that group and registered in
' dictAllDisplayIndicators. That heavy build runs only while bInitialIndicator is False; later
' calls just refill the two period combos, select the first item of each indicator combo and call
' its matching InitialDisplay routine. The constructor creates two sorted lookup lists if they are
' absent and then builds the grid view, after the designer has created the controls.
Option Strict On
Option Explicit On

Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService

Partial Public Class frmConditionSetting
    Inherits System.Windows.Forms.Form

    Private bDefault As Boolean = False
    Private bAdded As Boolean = False
    Private bRemoved As Boolean = False
    Private oTemp As New List(Of clsTemp)
    ''' <summary>
    ''' Public, so code outside the form can set or read it; it starts as an empty string rather
    ''' than Nothing, so string comparisons on it work before it is assigned.
    ''' </summary>
    Public strOldScanCondition As String = ""
    Private bInitialIndustry As Boolean = False
    Private bInitialSector As Boolean = False
    Private bAddSuccess As Boolean = False

    Private doFlag As Boolean = True

    ''' <summary>
    ''' Populates every indicator-related combo and then selects a default in each. Grouping works
    ''' the same way for all eight source lists: entries with a non-empty strDisplayGroup share one
    ''' clsPricePatternDisplay per group name, while entries without one get a group keyed by their
    ''' own Display text. Any exception is logged and ends the method early, leaving
    ''' bInitialIndicator unchanged so a later call rebuilds from scratch.
    ''' </summary>
    Private Sub InitialIndicatorProcess()
        ' Scratch list reused for each combo: cleared, filled from one grouping dictionary,
        ' sorted, then copied into the combo with AddRange.
        Dim oListOfPattern As New List(Of clsPricePatternDisplay)

        Try
            ' Indicator combos are cleared only on the first build, because later calls skip the
            ' rebuild and must keep the items that are already loaded.
            If Me.bInitialIndicator = False Then
                Me.cmbIndicatorFund.Items.Clear()
                Me.cmbIndicatorTech.Items.Clear()
                Me.cmbIndicatorVal.Items.Clear()
                Me.cmbComparison.Items.Clear()
                Me.cmbIndicatorPricePattern.Items.Clear()

            End If

            ' The period combos are rebuilt on every call, unlike the indicator combos, so they
            ' always reflect the current dictPeriodTechnical values.
            Me.cmbPeriod.Items.Clear()
            Me.cmbPeriod2.Items.Clear()


            If Me.RefTotalScan.dictPeriodTechnical IsNot Nothing Then
                Try
                    ' Only the dictionary's values (the period texts) are shown; its keys are not
                    ' used here.
                    For Each drPeriod As String In Me.RefTotalScan.dictPeriodTechnical.Values
                        Me.cmbPeriod.Items.Add(drPeriod)
                        Me.cmbPeriod2.Items.Add(drPeriod)
                    Next
                Catch ex As Exception
                    ' If enumeration fails partway, the items already added stay and "Day" is
                    ' appended after them, so the list can hold a partial set plus "Day".
                    Me.cmbPeriod.Items.Add("Day")
                    Me.cmbPeriod2.Items.Add("Day")
                End Try

            Else
                ' With no period dictionary at all, "Day" becomes the only choice in both period
                ' combos.
                Me.cmbPeriod.Items.Add("Day")
                Me.cmbPeriod2.Items.Add("Day")

            End If

            ' Requires at least one item. An existing but empty dictPeriodTechnical leaves both
            ' combos empty, so this assignment throws and the outer Catch logs it, skipping
            ' everything below, including the bInitialIndicator flag.
            Me.cmbPeriod.SelectedIndex = 0
            Me.cmbPeriod2.SelectedIndex = 0


            ' The source lists read in this block are set to Nothing at its end, so this guard is
            ' what stops later calls from touching them again.
            If Me.bInitialIndicator = False Then
                ' A temporary ComboBox used only as a holding list when copying the indicator
                ' groups into cmbIndicatorTech; it is never shown.
                Dim comboIndicatorGroup As New ComboBox
                Dim dictListOfDecreaseSubGroupAnalysis As Dictionary(Of String, clsPricePatternDisplay)
                Dim dictListOfGrowthSubGroupAnalysis As Dictionary(Of String, clsPricePatternDisplay)
                Dim groupName As String

                ' The two grouping dictionaries are reused for all four categories and cleared
                ' between them, so groups from one category never reach another combo.
                dictListOfDecreaseSubGroupAnalysis = New Dictionary(Of String, clsPricePatternDisplay)
                dictListOfGrowthSubGroupAnalysis = New Dictionary(Of String, clsPricePatternDisplay)

                ' Growth analysis entries feed cmbComparison. Example: MA5 and MA10 both with
                ' group "Moving Average", plus Gap Up with no group, give two items: "Moving
                ' Average" holding two patterns and "Gap Up" holding one.
                If oListOfGrowthAnalysis.Items.Count > 0 Then
                    For Each drDecParent As clsConfiguration In oListOfGrowthAnalysis.Items
                        If drDecParent.strDisplayGroup <> "" Then
                            ' The first entry of a group creates the group object; later entries
                            ' of the same group only join it if their Name is not already in it,
                            ' so a repeated Name in one group is skipped.
                            If Not dictListOfGrowthSubGroupAnalysis.ContainsKey(drDecParent.strDisplayGroup) Then
                                dictListOfGrowthSubGroupAnalysis.Add(drDecParent.strDisplayGroup, New clsPricePatternDisplay())
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                ' Gives the entry a back-reference to the group object that holds
                                ' it, so code starting from one configuration can reach its
                                ' siblings.
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup)
                                ' Keyed by the trimmed, lower-cased display text wrapped in single
                                ' quotes, e.g. " RSI Cross " becomes "'rsi cross'". The indexer
                                ' replaces rather than adds, so a repeated display text across
                                ' lists keeps the last entry seen instead of throwing.
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                                ' DisplayName is set only when the group is created; entries that
                                ' join later leave the group's name unchanged.
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).DisplayName = drDecParent.strDisplayGroup
                            ElseIf Not dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.ContainsKey(drDecParent.Name) Then
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                            End If
                        Else
                            ' An ungrouped entry forms its own group named after its Display text.
                            groupName = drDecParent.Display

                            ' If a group with this Display text already exists, the entry is
                            ' skipped completely: it is not added to the group, not linked to a
                            ' parent and not registered in dictAllDisplayIndicators.
                            If Not dictListOfGrowthSubGroupAnalysis.ContainsKey(groupName) Then
                                dictListOfGrowthSubGroupAnalysis.Add(groupName, New clsPricePatternDisplay())
                                dictListOfGrowthSubGroupAnalysis(groupName).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(groupName)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(groupName).ListOfPatterns.Add(drDecParent)
                                dictListOfGrowthSubGroupAnalysis(groupName).DisplayName = groupName
                            End If


                        End If

                    Next

                End If

                If dictListOfGrowthSubGroupAnalysis.Count > 0 Then
                    oListOfPattern.Clear()
                    ' Dictionary values are copied into a List so they can be sorted with
                    ' SortDisplayNameAsc; the dictionary itself keeps no sort order.
                    For Each singlePattern As clsPricePatternDisplay In dictListOfGrowthSubGroupAnalysis.Values

                        oListOfPattern.Add(singlePattern)
                    Next

                    oListOfPattern.Sort(AddressOf SortDisplayNameAsc)
                    ' The combo holds the group objects themselves, so what each item shows
                    ' depends on how clsPricePatternDisplay renders itself as text.
                    Me.cmbComparison.Items.AddRange(oListOfPattern.ToArray)

                End If

                ' Decrease analysis entries are grouped the same way into their own dictionary, so
                ' a growth group and a decrease group with the same name stay separate items.
                If oListOfDecreaseAnalysis.Items.Count > 0 Then
                    For Each drDecParent As clsConfiguration In oListOfDecreaseAnalysis.Items
                        If drDecParent.strDisplayGroup <> "" Then
                            If Not dictListOfDecreaseSubGroupAnalysis.ContainsKey(drDecParent.strDisplayGroup) Then
                                dictListOfDecreaseSubGroupAnalysis.Add(drDecParent.strDisplayGroup, New clsPricePatternDisplay())
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).DisplayName = drDecParent.strDisplayGroup
                            ElseIf Not dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.ContainsKey(drDecParent.Name) Then
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                            End If
                        Else
                            groupName = drDecParent.Display

                            If Not dictListOfDecreaseSubGroupAnalysis.ContainsKey(groupName) Then
                                dictListOfDecreaseSubGroupAnalysis.Add(groupName, New clsPricePatternDisplay())
                                dictListOfDecreaseSubGroupAnalysis(groupName).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(groupName)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(groupName).ListOfPatterns.Add(drDecParent)
                                dictListOfDecreaseSubGroupAnalysis(groupName).DisplayName = groupName
                            End If


                        End If
                    Next
                End If

                If dictListOfDecreaseSubGroupAnalysis.Count > 0 Then
                    oListOfPattern.Clear()
                    ' The dashed line is a plain String item, so cmbComparison mixes
                    ' clsPricePatternDisplay objects and one String; code reading SelectedItem has
                    ' to allow for both. The line is added only when decrease groups exist.
                    Me.cmbComparison.Items.Add("-----------------------------------------------------------------------")
                    For Each dr As clsPricePatternDisplay In dictListOfDecreaseSubGroupAnalysis.Values
                        oListOfPattern.Add(dr)
                    Next
                    oListOfPattern.Sort(AddressOf SortDisplayNameAsc)
                    Me.cmbComparison.Items.AddRange(oListOfPattern.ToArray)
                End If

                ' Technical indicators are not grouped here; the prepared dictIndicatorGroups
                ' values go into cmbIndicatorTech unsorted, in the dictionary's enumeration order.
                If dictIndicatorGroups.Count > 0 Then
                    comboIndicatorGroup.Items.Clear()
                    For Each gr As clsDisplayIndicator In dictIndicatorGroups.Values
                        comboIndicatorGroup.Items.Add(gr)
                    Next

                    For Each drGroup As clsDisplayIndicator In comboIndicatorGroup.Items
                        Me.cmbIndicatorTech.Items.Add(drGroup)
                    Next

                End If


                ' Emptied before the price-pattern pass so the analysis groups built above do not
                ' leak into cmbIndicatorPricePattern.
                dictListOfGrowthSubGroupAnalysis.Clear()
                dictListOfDecreaseSubGroupAnalysis.Clear()




                ' Growth price patterns feed cmbIndicatorPricePattern, using the same grouping
                ' rules as the analysis lists.
                If oListOfGrowthPricePattern.Items.Count > 0 Then
                    For Each drDecParent As clsConfiguration In oListOfGrowthPricePattern.Items
                        If drDecParent.strDisplayGroup <> "" Then
                            If Not dictListOfGrowthSubGroupAnalysis.ContainsKey(drDecParent.strDisplayGroup) Then
                                dictListOfGrowthSubGroupAnalysis.Add(drDecParent.strDisplayGroup, New clsPricePatternDisplay())
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).DisplayName = drDecParent.strDisplayGroup

                            ElseIf Not dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.ContainsKey(drDecParent.Name) Then
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)

                            End If
                        Else
                            groupName = drDecParent.Display
                            If Not dictListOfGrowthSubGroupAnalysis.ContainsKey(groupName) Then
                                dictListOfGrowthSubGroupAnalysis.Add(groupName, New clsPricePatternDisplay())
                                dictListOfGrowthSubGroupAnalysis(groupName).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(groupName)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(groupName).ListOfPatterns.Add(drDecParent)
                                dictListOfGrowthSubGroupAnalysis(groupName).DisplayName = groupName

                            End If
                        End If

                    Next

                End If

                ' Growth groups are added first and sorted among themselves; decrease groups
                ' follow after the separator and are sorted separately, so there is never one
                ' combined sort.
                If dictListOfGrowthSubGroupAnalysis.Count > 0 Then
                    oListOfPattern.Clear()
                    For Each singlePattern As clsPricePatternDisplay In dictListOfGrowthSubGroupAnalysis.Values
                        oListOfPattern.Add(singlePattern)
                    Next
                    oListOfPattern.Sort(AddressOf SortDisplayNameAsc)
                    Me.cmbIndicatorPricePattern.Items.AddRange(oListOfPattern.ToArray)

                End If


                ' Decrease price patterns come after the growth ones in the same combo.
                If oListOfDecreasePricePattern.Items.Count > 0 Then
                    For Each drDecParent As clsConfiguration In oListOfDecreasePricePattern.Items
                        If drDecParent.strDisplayGroup <> "" Then
                            If Not dictListOfDecreaseSubGroupAnalysis.ContainsKey(drDecParent.strDisplayGroup) Then
                                dictListOfDecreaseSubGroupAnalysis.Add(drDecParent.strDisplayGroup, New clsPricePatternDisplay())
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).DisplayName = drDecParent.strDisplayGroup
                            ElseIf Not dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.ContainsKey(drDecParent.Name) Then
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                            End If
                        Else
                            groupName = drDecParent.Display

                            If Not dictListOfDecreaseSubGroupAnalysis.ContainsKey(groupName) Then
                                dictListOfDecreaseSubGroupAnalysis.Add(groupName, New clsPricePatternDisplay())
                                dictListOfDecreaseSubGroupAnalysis(groupName).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(groupName)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(groupName).ListOfPatterns.Add(drDecParent)
                                dictListOfDecreaseSubGroupAnalysis(groupName).DisplayName = groupName

                            End If


                        End If
                    Next
                End If

                If dictListOfDecreaseSubGroupAnalysis.Count > 0 Then
                    oListOfPattern.Clear()
                    ' If only decrease patterns exist, this separator becomes item 0, and the
                    ' default selection made later lands on it rather than on a pattern.
                    Me.cmbIndicatorPricePattern.Items.Add("-----------------------------------------------------------------------")
                    For Each singlePattern As clsPricePatternDisplay In dictListOfDecreaseSubGroupAnalysis.Values
                        oListOfPattern.Add(singlePattern)
                    Next
                    oListOfPattern.Sort(AddressOf SortDisplayNameAsc)
                    Me.cmbIndicatorPricePattern.Items.AddRange(oListOfPattern.ToArray)
                End If



                ' Cleared again so price-pattern groups stay out of the fundamental combo.
                dictListOfGrowthSubGroupAnalysis.Clear()
                dictListOfDecreaseSubGroupAnalysis.Clear()


                ' Growth fundamental entries feed cmbIndicatorFund.
                If oListOfGrowthFundamental.Items.Count > 0 Then
                    For Each drDecParent As clsConfiguration In oListOfGrowthFundamental.Items
                        If drDecParent.strDisplayGroup <> "" Then
                            If Not dictListOfGrowthSubGroupAnalysis.ContainsKey(drDecParent.strDisplayGroup) Then
                                dictListOfGrowthSubGroupAnalysis.Add(drDecParent.strDisplayGroup, New clsPricePatternDisplay())
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).DisplayName = drDecParent.strDisplayGroup

                            ElseIf Not dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.ContainsKey(drDecParent.Name) Then
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)

                            End If
                        Else
                            groupName = drDecParent.Display

                            If Not dictListOfGrowthSubGroupAnalysis.ContainsKey(groupName) Then
                                dictListOfGrowthSubGroupAnalysis.Add(groupName, New clsPricePatternDisplay())
                                dictListOfGrowthSubGroupAnalysis(groupName).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(groupName)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(groupName).ListOfPatterns.Add(drDecParent)
                                dictListOfGrowthSubGroupAnalysis(groupName).DisplayName = groupName

                            End If


                        End If
                    Next
                End If

                If dictListOfGrowthSubGroupAnalysis.Count > 0 Then
                    oListOfPattern.Clear()
                    For Each singlePattern As clsPricePatternDisplay In dictListOfGrowthSubGroupAnalysis.Values
                        oListOfPattern.Add(singlePattern)
                    Next
                    oListOfPattern.Sort(AddressOf SortDisplayNameAsc)
                    Me.cmbIndicatorFund.Items.AddRange(oListOfPattern.ToArray)

                End If


                ' Decrease fundamental entries fill the lower half of cmbIndicatorFund, below the
                ' separator.
                If oListOfDecreaseFundamental.Items.Count > 0 Then

                    For Each drDecParent As clsConfiguration In oListOfDecreaseFundamental.Items
                        If drDecParent.strDisplayGroup <> "" Then
                            If Not dictListOfDecreaseSubGroupAnalysis.ContainsKey(drDecParent.strDisplayGroup) Then
                                dictListOfDecreaseSubGroupAnalysis.Add(drDecParent.strDisplayGroup, New clsPricePatternDisplay())
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).DisplayName = drDecParent.strDisplayGroup
                            ElseIf Not dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.ContainsKey(drDecParent.Name) Then
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                            End If
                        Else
                            groupName = drDecParent.Display


                            If Not dictListOfDecreaseSubGroupAnalysis.ContainsKey(groupName) Then
                                dictListOfDecreaseSubGroupAnalysis.Add(groupName, New clsPricePatternDisplay())
                                dictListOfDecreaseSubGroupAnalysis(groupName).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(groupName)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(groupName).ListOfPatterns.Add(drDecParent)
                                dictListOfDecreaseSubGroupAnalysis(groupName).DisplayName = groupName

                            End If
                        End If
                    Next
                End If

                If dictListOfDecreaseSubGroupAnalysis.Count > 0 Then
                    oListOfPattern.Clear()
                    Me.cmbIndicatorFund.Items.Add("-----------------------------------------------------------------------")
                    For Each singlePattern As clsPricePatternDisplay In dictListOfDecreaseSubGroupAnalysis.Values
                        oListOfPattern.Add(singlePattern)
                    Next
                    oListOfPattern.Sort(AddressOf SortDisplayNameAsc)
                    Me.cmbIndicatorFund.Items.AddRange(oListOfPattern.ToArray)

                End If


                ' Cleared before the valuation pass, the last of the four categories.
                dictListOfGrowthSubGroupAnalysis.Clear()
                dictListOfDecreaseSubGroupAnalysis.Clear()

                ' Growth valuation entries feed cmbIndicatorVal.
                If oListOfGrowthValuation.Items.Count > 0 Then
                    For Each drDecParent As clsConfiguration In oListOfGrowthValuation.Items
                        If drDecParent.strDisplayGroup <> "" Then
                            If Not dictListOfGrowthSubGroupAnalysis.ContainsKey(drDecParent.strDisplayGroup) Then
                                dictListOfGrowthSubGroupAnalysis.Add(drDecParent.strDisplayGroup, New clsPricePatternDisplay())
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).DisplayName = drDecParent.strDisplayGroup
                            ElseIf Not dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.ContainsKey(drDecParent.Name) Then
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                            End If
                        Else
                            groupName = drDecParent.Display


                            If Not dictListOfGrowthSubGroupAnalysis.ContainsKey(groupName) Then
                                dictListOfGrowthSubGroupAnalysis.Add(groupName, New clsPricePatternDisplay())
                                dictListOfGrowthSubGroupAnalysis(groupName).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfGrowthSubGroupAnalysis(groupName)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfGrowthSubGroupAnalysis(groupName).ListOfPatterns.Add(drDecParent)
                                dictListOfGrowthSubGroupAnalysis(groupName).DisplayName = groupName
                            End If
                        End If
                    Next
                End If

                If dictListOfGrowthSubGroupAnalysis.Count > 0 Then
                    oListOfPattern.Clear()
                    For Each singlePattern As clsPricePatternDisplay In dictListOfGrowthSubGroupAnalysis.Values
                        oListOfPattern.Add(singlePattern)
                    Next
                    oListOfPattern.Sort(AddressOf SortDisplayNameAsc)
                    Me.cmbIndicatorVal.Items.AddRange(oListOfPattern.ToArray)

                End If

                ' Decrease valuation entries fill the part of cmbIndicatorVal below its separator.
                If oListOfDecreaseValuation.Items.Count > 0 Then

                    For Each drDecParent As clsConfiguration In oListOfDecreaseValuation.Items
                        If drDecParent.strDisplayGroup <> "" Then
                            If Not dictListOfDecreaseSubGroupAnalysis.ContainsKey(drDecParent.strDisplayGroup) Then
                                dictListOfDecreaseSubGroupAnalysis.Add(drDecParent.strDisplayGroup, New clsPricePatternDisplay())
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).DisplayName = drDecParent.strDisplayGroup
                            ElseIf Not dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.ContainsKey(drDecParent.Name) Then
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(drDecParent.strDisplayGroup).ListOfPatterns.Add(drDecParent)
                            End If
                        Else
                            groupName = drDecParent.Display

                            If Not dictListOfDecreaseSubGroupAnalysis.ContainsKey(groupName) Then
                                dictListOfDecreaseSubGroupAnalysis.Add(groupName, New clsPricePatternDisplay())
                                dictListOfDecreaseSubGroupAnalysis(groupName).dictListOfPatterns.Add(drDecParent.Name, drDecParent)
                                drDecParent.MyParentOthers = dictListOfDecreaseSubGroupAnalysis(groupName)
                                dictAllDisplayIndicators("'" & drDecParent.Display.Trim.ToLower & "'") = drDecParent
                                dictListOfDecreaseSubGroupAnalysis(groupName).ListOfPatterns.Add(drDecParent)
                                dictListOfDecreaseSubGroupAnalysis(groupName).DisplayName = groupName
                            End If


                        End If
                    Next
                End If

                If dictListOfDecreaseSubGroupAnalysis.Count > 0 Then
                    oListOfPattern.Clear()
                    Me.cmbIndicatorVal.Items.Add("-----------------------------------------------------------------------")
                    For Each singlePattern As clsPricePatternDisplay In dictListOfDecreaseSubGroupAnalysis.Values
                        oListOfPattern.Add(singlePattern)
                    Next
                    oListOfPattern.Sort(AddressOf SortDisplayNameAsc)
                    Me.cmbIndicatorVal.Items.AddRange(oListOfPattern.ToArray)
                End If
                ' Releases the temporary combo and the eight source lists once their contents live
                ' in the combos and the group objects.
                comboIndicatorGroup = Nothing
                oListOfGrowthAnalysis = Nothing
                oListOfDecreaseAnalysis = Nothing
                oListOfGrowthPricePattern = Nothing
                oListOfDecreasePricePattern = Nothing
                oListOfGrowthFundamental = Nothing
                oListOfDecreaseFundamental = Nothing
                oListOfGrowthValuation = Nothing
                oListOfDecreaseValuation = Nothing
            End If


            ' Set only after the whole build succeeds; an exception anywhere above skips this
            ' line, so the next call clears and rebuilds the indicator combos.
            bInitialIndicator = True

            ' Each combo gets its first item selected before its InitialDisplay routine runs, so
            ' the routine runs with a selection in place whenever the combo has items; empty
            ' combos are left without a selection.
            If Me.cmbIndicatorTech.Items.Count > 0 Then
                Me.cmbIndicatorTech.SelectedIndex = 0
            End If

            ' The order pairs each combo with its routine: technical, then price pattern,
            ' comparison, fundamental and valuation.
            InitialDisplayIndicatorPeriods()

            If Me.cmbIndicatorPricePattern.Items.Count > 0 Then
                Me.cmbIndicatorPricePattern.SelectedIndex = 0
            End If

            InitialDisplayPricePatternValue()

            If Me.cmbComparison.Items.Count > 0 Then
                Me.cmbComparison.SelectedIndex = 0
            End If

            InitialDisplayAnalysisValue()

            If Me.cmbIndicatorFund.Items.Count > 0 Then
                Me.cmbIndicatorFund.SelectedIndex = 0
            End If

            InitialDisplayFundamentalValue()

            If Me.cmbIndicatorVal.Items.Count > 0 Then
                Me.cmbIndicatorVal.SelectedIndex = 0
            End If

            InitialDisplayValuationValue()

        Catch ex As Exception
            ' Errors are logged under the declaring type's name and not rethrown, so callers
            ' cannot tell whether initialization finished.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the form's controls, makes sure the two sorted lookup lists exist and then prepares
    ''' the grid view.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If dictIndicatorCompareValueFullName Is Nothing Then
            ' Created only when absent, so a list that already exists, along with its contents, is
            ' kept. SortedList keeps its keys in sorted order as items are added.
            dictIndicatorCompareValueFullName = New SortedList(Of String, clsDisplayIndicator)
        End If

        If dictIndicatorCompareValueFullNameVal Is Nothing Then
            dictIndicatorCompareValueFullNameVal = New SortedList(Of String, clsDisplayIndicator)
        End If

        ' Runs after InitializeComponent, because the grid setup needs the designer-created
        ' controls to exist.
        GentDataGridView()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' On a form shown with ShowDialog, setting DialogResult closes it and makes ShowDialog
        ' return Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub cmbSymbolType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSymbolType.SelectedIndexChanged
        ' SelectedItem is Nothing when the index drops to -1, for example after the items are
        ' cleared, so SetSymbolType runs only for a real selection.
        If Me.cmbSymbolType.SelectedItem IsNot Nothing Then
            SetSymbolType()
        End If

    End Sub

End Class
