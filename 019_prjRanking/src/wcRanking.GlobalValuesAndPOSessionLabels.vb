' Sets cached figures and header labels for the ranking control. UpdateGlobalValue reads the last
' entry of each list in oList that belongs to the current RankingGroup and copies its PercentChg
' (Impact for the impact group) into the g-prefixed fields. SetDisplayPOPC, for ActivePO only,
' picks the header text for columns 2 and 7 by comparing the server time with each oListATOATC
' entry's StartTime. Both methods log exceptions and do not rethrow them.
Imports TorneRel.Libraries.BroadcastMsg.clsMessage
Imports TorneRel.Libraries.BroadcastMsg.modBroadcastMsg
Partial Public Class wcRanking

    Inherits System.Windows.Forms.UserControl

    Private Sub UpdateGlobalValue()
        Try
            Select Case RankingGroup
                Case enumRankingGroup.Stock, enumRankingGroup.NVDR
                    ' The Count > 0 guard keeps an empty list from being indexed at -1, so the
                    ' field keeps its previous value.
                    If oList.ListDerivative.Count > 0 Then
                        oDerivative = oList.ListDerivative(oList.ListDerivative.Count - 1)
                        gLastValue_Derivative = oDerivative.PercentChg
                    End If
                    If oList.ListDR.Count > 0 Then
                        oDR = oList.ListDR(oList.ListDR.Count - 1)
                        gLastValue_DR = oDR.PercentChg
                    End If
                    If oList.ListETF.Count > 0 Then
                        oETF = oList.ListETF(oList.ListETF.Count - 1)
                        gLastValue_ETF = oETF.PercentChg
                    End If
                    If oList.ListForeign.Count > 0 Then
                        oForeign = oList.ListForeign(oList.ListForeign.Count - 1)
                        gLastValue_Foreign = oForeign.PercentChg
                    End If
                    If oList.ListMainboard.Count > 0 Then
                        oMainboard = oList.ListMainboard(oList.ListMainboard.Count - 1)
                        ' The mainboard value goes into the shared gLastValue, which the Impact,
                        ' Tfex and ActivePO branches also write to.
                        gLastValue = oMainboard.PercentChg
                    End If
                    If oList.ListMAI.Count > 0 Then
                        oMAI = oList.ListMAI(oList.ListMAI.Count - 1)
                        gLastValue_MAI = oMAI.PercentChg
                    End If

                Case enumRankingGroup.Impact
                    If oList.ListImpact.Count > 0 Then
                        oImpact = oList.ListImpact(oList.ListImpact.Count - 1)
                        gLastValue = CStr(oImpact.Impact)
                    End If
                Case enumRankingGroup.Tfex
                    If oList.ListTfex.Count > 0 Then
                        ' Each block declares its own local oTfex, so no class field is changed by
                        ' this branch.
                        Dim oTfex As clsTfex = oList.ListTfex(oList.ListTfex.Count - 1)
                        gLastValue = oTfex.PercentChg
                    End If
                    If oList.ListTfexOption.Count > 0 Then
                        Dim oTfex As clsTfex = oList.ListTfexOption(oList.ListTfexOption.Count - 1)
                        gLastValue_Option = oTfex.PercentChg
                    End If
                    If oList.ListTfexSingleStk.Count > 0 Then
                        Dim oTfex As clsTfex = oList.ListTfexSingleStk(oList.ListTfexSingleStk.Count - 1)
                        gLastValue_SingleStk = oTfex.PercentChg
                    End If

                Case enumRankingGroup.ActivePO
                    If oList.ListPO.Count > 0 Then
                        oPO = oList.ListPO(oList.ListPO.Count - 1)
                        gLastValue = oPO.PercentChg
                    End If
            End Select
        Catch ex As Exception
            ' Fields set before the failure keep their new values, because nothing is rolled back.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

    Private Sub SetDisplayPOPC()
        Try
            ' AndAlso stops before Count is read when oListATOATC is Nothing.
            If RankingGroup = enumRankingGroup.ActivePO AndAlso (Not oListATOATC Is Nothing) AndAlso oListATOATC.ListATOATC.Count > 0 Then
                For Each o As clsATOATC In oListATOATC.ListATOATC
                    If o.POPC <> "" Then
                        ' Both times are turned into zero-padded 24-hour text, so the string order
                        ' matches the time order. For example, "09:45:10" >= "09:30:00" passes.
                        If CDate(strTimeOfServer).ToString("HH:mm:ss") >= (CDate(o.StartTime).ToString("HH:mm:ss")) Then
                            RefreshTextMatrix(1, 2, o.POPC)
                            RefreshTextMatrix(1, 7, o.POPC & "Vol")
                            ' Leaving the loop skips the reset below, so the matched POPC label
                            ' stays in place.
                            Exit For
                        End If
                    End If
                    ' Resets the price and volume headers before each later entry is checked. If
                    ' nothing matches, they stay "PO" and "POVol".
                    RefreshTextMatrix(1, 2, "PO")
                    RefreshTextMatrix(1, 7, "PO" & "Vol")
                Next
                ' PictureBox1 is repainted once, after the loop, rather than after each header
                ' change.
                PictureBox1.Refresh()
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub

End Class
