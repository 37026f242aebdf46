' Builds and sends the web service request for the control's current ranking type, then resets
' related display state. GetWebServiceProcess runs only while FlagGetWS is set. It may pick a
' historical-day key from ListOfHistoricalDay, then maps m_RankingType to a service code and a
' pipe-delimited parameter string. That code and string go to ws.ReturnValueAsync together with
' m_KeyAuth, after which StartGetWs and EnableLoading are raised. Its Finally block calls
' SetChgPChgImpactToDefault while FlagGetWS is still True and then clears the flag, so a further
' request needs FlagGetWS set True again. Errors in both methods go to AddErrorToLog under the
' declaring type's name.
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.BroadcastMsg

Partial Public Class wcRanking
    Inherits System.Windows.Forms.UserControl

#Region " Members Variable "
#End Region

#Region " MyEvents "
#End Region

#Region " Reset ChgPChgImpact Flag "
    ''' <summary>
    ''' Puts the Impact group's change display back to plain Chg style after a fetch.
    ''' GetWebServiceProcess calls this from its Finally block before clearing FlagGetWS, because
    ''' the test below needs the flag to still be True.
    ''' </summary>
    Private Sub SetChgPChgImpactToDefault()
        Try
            ' All three must hold: the group is GroupImpact, the control has loaded, and a fetch
            ' is in progress. Otherwise nothing changes.
            If RankingGroup = enumRankingGroup.GroupImpact AndAlso bLoaded AndAlso FlagGetWS Then
                Me.ChgPChgImpactStyle = enumChgPChgStyle.Chg
                ' Sets the text at matrix position (1, 4) to "Chg" so the shown caption matches
                ' the ChgPChgImpactStyle just assigned.
                Me.RefreshTextMatrix(1, 4, "Chg")
            End If

        Catch ex As Exception
            ' Failures are logged rather than rethrown, so a display error here cannot stop
            ' GetWebServiceProcess from clearing FlagGetWS afterwards.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub
#End Region

#Region " Get WebServices Process "
    ''' <summary>
    ''' Sends at most one ranking request per set FlagGetWS. The request code and parameters depend
    ''' on m_RankingType, FilterAvgValue5, the historical-day index and the exclusion flags. It then
    ''' announces the start of loading.
    ''' </summary>
    Private Sub GetWebServiceProcess()
        Try
            ' Exit Sub inside Try still runs the Finally block. SetChgPChgImpactToDefault is
            ' therefore called but does nothing, since the flag is False, and FlagGetWS is set
            ' False again.
            If Me.FlagGetWS = False Then Exit Sub
            ' Historical-day key. It stays empty unless a list entry is picked below, and it is
            ' used only as the fourth field of the "012" requests.
            Dim hService As String = ""
            Try
                ' This lookup has its own Try with an empty Catch, so a bad index or list problem
                ' cannot stop the request. On any failure hService keeps its empty value.
                If bAllowGetHistorical AndAlso _
                    Me.ListOfHistoricalDay IsNot Nothing AndAlso Me.ListOfHistoricalDay.Count > 0 Then
                    ' This test holds only when index 0 holds Nothing, because Nothing compares
                    ' equal to "" in VB. Exit Try then skips the assignment and hService stays
                    ' empty.
                    If Me.IndexListOfHistoricalDay = 0 AndAlso _
                        Me.ListOfHistoricalDay(Me.IndexListOfHistoricalDay) = "" AndAlso _
                        Me.ListOfHistoricalDay(Me.IndexListOfHistoricalDay) Is Nothing Then

                        Exit Try
                    End If
                    ' Any other entry becomes hService. An index outside the list throws here and
                    ' is ignored by the Catch below, leaving hService empty.
                    hService = Me.ListOfHistoricalDay(Me.IndexListOfHistoricalDay)
                End If
            Catch ex As Exception
            End Try

            ' Each ranking type maps to a service code plus a pipe-delimited parameter string. A
            ' type with no matching Case sends no request, yet StartGetWs and EnableLoading still
            ' fire and the flag is still cleared.
            Select Case Me.m_RankingType
                Case enumRankingType.DerivativeLoser
                    ' The filtered variant is chosen only when FilterAvgValue5 is set and index 0
                    ' is selected. For any other index the plain request is sent even with the
                    ' filter on. Derivative rankings use code 0111 with selectors 1 to 4 and
                    ' append "|true" when filtered, e.g. a filtered DerivativeLoser sends "4|true"
                    ' and an unfiltered one sends "4".
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0111", "4|true")
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0111", "4")
                    End If
                Case enumRankingType.DerivativeGainer
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0111", "3|true")
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0111", "3")
                    End If
                Case enumRankingType.DerivativeValue
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0111", "2|true")
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0111", "2")
                    End If
                Case enumRankingType.DerivativeVolume
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0111", "1|true")
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0111", "1")
                    End If
                ' DR rankings follow the derivative pattern with code 0154 and the same selectors
                ' 1 to 4: Volume 1, Value 2, Gainer 3, Loser 4.
                Case enumRankingType.DRVolume
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0154", "1|true")
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0154", "1")
                    End If
                Case enumRankingType.DRValue
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0154", "2|true")
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0154", "2")
                    End If
                Case enumRankingType.DRGainer
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0154", "3|true")
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0154", "3")
                    End If
                Case enumRankingType.DRLoser
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0154", "4|true")
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0154", "4")
                    End If
                ' ETF requests always carry the filter as an explicit lowercase true or false,
                ' then four exclusion flags in the order Exclude2L_ETF, Exclude1R_ETF,
                ' Exclude2R_ETF, ExcludeETF. Boolean ToString yields capitalised True or False, so
                ' an unfiltered volume request with only ExcludeETF set is
                ' "1|false|False|False|False|True".
                Case enumRankingType.ETFVolume
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0155", "1|true|" & _
                                            Me.Exclude2L_ETF.ToString & "|" & _
                                            Me.Exclude1R_ETF.ToString & "|" & _
                                            Me.Exclude2R_ETF.ToString & "|" & _
                                            Me.ExcludeETF.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0155", "1|false|" & _
                                            Me.Exclude2L_ETF.ToString & "|" & _
                                            Me.Exclude1R_ETF.ToString & "|" & _
                                            Me.Exclude2R_ETF.ToString & "|" & _
                                            Me.ExcludeETF.ToString)
                    End If
                Case enumRankingType.ETFValue
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0155", "2|true|" & _
                                            Me.Exclude2L_ETF.ToString & "|" & _
                                            Me.Exclude1R_ETF.ToString & "|" & _
                                            Me.Exclude2R_ETF.ToString & "|" & _
                                            Me.ExcludeETF.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0155", "2|false|" & _
                                            Me.Exclude2L_ETF.ToString & "|" & _
                                            Me.Exclude1R_ETF.ToString & "|" & _
                                            Me.Exclude2R_ETF.ToString & "|" & _
                                            Me.ExcludeETF.ToString)
                    End If
                Case enumRankingType.ETFGainer
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0155", "3|true|" & _
                                            Me.Exclude2L_ETF.ToString & "|" & _
                                            Me.Exclude1R_ETF.ToString & "|" & _
                                            Me.Exclude2R_ETF.ToString & "|" & _
                                            Me.ExcludeETF.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0155", "3|false|" & _
                                            Me.Exclude2L_ETF.ToString & "|" & _
                                            Me.Exclude1R_ETF.ToString & "|" & _
                                            Me.Exclude2R_ETF.ToString & "|" & _
                                            Me.ExcludeETF.ToString)
                    End If
                Case enumRankingType.ETFLoser
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0155", "4|true|" & _
                                            Me.Exclude2L_ETF.ToString & "|" & _
                                            Me.Exclude1R_ETF.ToString & "|" & _
                                            Me.Exclude2R_ETF.ToString & "|" & _
                                            Me.ExcludeETF.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "0155", "4|false|" & _
                                            Me.Exclude2L_ETF.ToString & "|" & _
                                            Me.Exclude1R_ETF.ToString & "|" & _
                                            Me.Exclude2R_ETF.ToString & "|" & _
                                            Me.ExcludeETF.ToString)
                    End If

                ' The 012 requests have the form
                ' market|selector|0|hService|ExcludeDW|True|ExcludeW, with market letter M here.
                ' Gainer switches from selector 1 to 9 when filtered. A filtered Mainboard gainer
                ' with ExcludeDW True, ExcludeW False and an empty hService sends
                ' "M|9|0||True|True|False".
                Case enumRankingType.MainboardGainer
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "M|9|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "M|1|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    End If
                ' Loser switches from selector 3 to 10 when filtered, in the same layout.
                Case enumRankingType.MainboardLoser
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "M|10|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "M|3|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    End If
                ' Volume (5) and Value (7) have no filtered variant, so FilterAvgValue5 has no
                ' effect on them.
                Case enumRankingType.MainboardVolume
                    ws.ReturnValueAsync(Me.m_KeyAuth, "012", "M|5|0|" & hService & "|" & _
                                        Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                Case enumRankingType.MainboardValue
                    ws.ReturnValueAsync(Me.m_KeyAuth, "012", "M|7|0|" & hService & "|" & _
                                        Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                ' MAI reuses the Mainboard selectors (1/9, 3/10, 5, 7) under market letter S.
                Case enumRankingType.MAIGainer
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "S|9|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "S|1|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    End If

                Case enumRankingType.MAILoser
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "S|10|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "S|3|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    End If
                Case enumRankingType.MAIVolume
                    ws.ReturnValueAsync(Me.m_KeyAuth, "012", "S|5|0|" & hService & "|" & _
                                        Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                Case enumRankingType.MAIValue
                    ws.ReturnValueAsync(Me.m_KeyAuth, "012", "S|7|0|" & hService & "|" & _
                                        Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                ' Foreign rankings use market letter F with selectors 2 and 4 for unfiltered
                ' gainer and loser, and 6 and 8 for volume and value. The filtered forms still use
                ' 9 and 10.
                Case enumRankingType.ForeignGainer
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "F|9|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "F|2|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    End If
                Case enumRankingType.ForeignLoser
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "F|10|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "F|4|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                    End If
                Case enumRankingType.ForeignVolume
                    'Volume
                    ws.ReturnValueAsync(Me.m_KeyAuth, "012", "F|6|0|" & hService & "|" & _
                                        Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                Case enumRankingType.ForeignValue
                    'Value
                    ws.ReturnValueAsync(Me.m_KeyAuth, "012", "F|8|0|" & hService & "|" & _
                                        Me.ExcludeDW.ToString & "|True|" & Me.ExcludeW.ToString)
                ' Impact rankings use code 015 with a selector only, so exclusions, the filter and
                ' the historical day do not apply.
                Case enumRankingType.ImpactGainer
                    ws.ReturnValueAsync(Me.m_KeyAuth, "015", "1")
                Case enumRankingType.ImpactLoser
                    ws.ReturnValueAsync(Me.m_KeyAuth, "015", "2")
                ' TFEX rankings use code 036 with selectors 1 to 5 for the base set and 6 to 10
                ' for options. None of them uses the filter, exclusions or historical day.
                Case enumRankingType.TfexGainer
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "1")
                Case enumRankingType.TfexLoser
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "2")
                Case enumRankingType.TfexVolume
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "3")
                Case enumRankingType.TfexValue
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "4")
                Case enumRankingType.TfexOpenInt
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "5")
                Case enumRankingType.TfexGainer_Option
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "6")
                Case enumRankingType.TfexLoser_Option
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "7")
                Case enumRankingType.TfexVolume_Option
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "8")
                Case enumRankingType.TfexValue_Option
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "9")
                Case enumRankingType.TfexOpenInt_Option
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "10")
                ' Projected-open rankings send code 052 with selector 1 or 2 followed only by the
                ' ExcludeDW flag.
                Case enumRankingType.ProjectOpenGainer
                    ws.ReturnValueAsync(Me.m_KeyAuth, "052", "1|" & Me.ExcludeDW.ToString)
                Case enumRankingType.ProjectOpenLoser
                    ws.ReturnValueAsync(Me.m_KeyAuth, "052", "2|" & Me.ExcludeDW.ToString)
                ' Swing requests use the 012 layout cut off after ExcludeDW, without the True and
                ' ExcludeW fields. Selector 12 is used when filtered on index 0, 11 otherwise.
                Case enumRankingType.SwingMainboard
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "M|12|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "M|11|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString)
                    End If
                Case enumRankingType.SwingForeign
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "F|12|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "F|11|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString)
                    End If
                Case enumRankingType.SwingMAI
                    If Me.FilterAvgValue5 AndAlso Me.IndexListOfHistoricalDay = 0 Then
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "S|12|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString)
                    Else
                        ws.ReturnValueAsync(Me.m_KeyAuth, "012", "S|11|0|" & hService & "|" & _
                                            Me.ExcludeDW.ToString)
                    End If
                ' Single-stock TFEX rankings take selectors 11 to 15. Here Value is 13 and Volume
                ' 14, the reverse of the base set where Volume is 3 and Value 4.
                Case enumRankingType.TfexGainer_SingleStk
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "11")
                Case enumRankingType.TfexLoser_SingleStk
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "12")
                Case enumRankingType.TfexValue_SingleStk
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "13")
                Case enumRankingType.TfexVolume_SingleStk
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "14")
                Case enumRankingType.TfexOpenInt_SingleStk
                    ws.ReturnValueAsync(Me.m_KeyAuth, "036", "15")
            End Select

            ' StartGetWs receives "TFEX" for the TFEX group and "SET" for every other group,
            ' including Impact and derivative rankings.
            If Me.RankingGroup = enumRankingGroup.GroupTfex Then
                RaiseEvent StartGetWs("", "TFEX")
            Else
                RaiseEvent StartGetWs("", "SET")
            End If
            ' Raised after the request call whether or not any Case matched.
            RaiseEvent EnableLoading()
        Catch ex As Exception
            ' Logged, not rethrown; Finally still resets the display and clears the flag.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        Finally
            ' This must run before FlagGetWS is cleared, because SetChgPChgImpactToDefault acts
            ' only while the flag is True. Being in Finally, it also runs after a logged failure.
            SetChgPChgImpactToDefault()
            ' Cleared on every exit path, so each setting of FlagGetWS to True yields at most one
            ' request.
            Me.FlagGetWS = False
        End Try
    End Sub
#End Region

End Class
