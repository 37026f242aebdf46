' Rewrites only the volume column of the ranking grid's top rows in place, taking each value from
' the list in oList that matches the current RankingGroup and m_RankingType. Each visible row is
' filled from one list item through RefreshTextMatrix, so the rest of the grid must already be
' laid out before this runs. The DisplayVolume flag chooses between the raw volume and volume
' times board lot.
Imports clsGridList

Partial Public Class wcRanking
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Walks the chosen list in order and stops after the last row the grid shows, so lists longer
    ''' than the grid are cut off and shorter ones leave the remaining rows untouched.
    ''' </summary>
    Private Sub RefreshVolume()
        Try
            Dim I As Byte, J As Byte

            ' Mainboard and Swing share the per-instrument branches below, while Impact and PO
            ' each use a single list and Tfex writes nothing.
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupSwing
                    ' Each instrument kind has four ranking types (volume, value, gainer, loser)
                    ' that all read the same list, so only the volume cell changes between them
                    ' here.
                    Select Case m_RankingType
                        Case enumRankingType.ForeignVolume, enumRankingType.ForeignValue, enumRankingType.ForeignGainer, enumRankingType.ForeignLoser
                            ' An empty list ends the whole method at once, leaving the grid as it
                            ' was.
                            If oList.ListForeign.Count <= 0 Then Exit Sub
                            For I = 0 To oList.ListForeign.Count - 1
                                oForeign = oList.ListForeign.Item(I)

                                ' Grid rows 0 and 1 are skipped, so list item 0 lands on row 2 and
                                ' item 9 on row 11.
                                J = I + 2

                                With oForeign
                                    ' True shows the stored volume as is; false multiplies by
                                    ' BoardLot, so a volume of 1,250 with a board lot of 100 is
                                    ' shown as "125,000".
                                    If DisplayVolume Then
                                        RefreshTextMatrix(J, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        ' The "#,##0" format adds thousands separators and rounds
                                        ' to a whole number with no decimals.
                                        RefreshTextMatrix(J, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                End With

                                ' Exit Sub leaves the method, not just the loop, once the tenth
                                ' row (I = 9) has been written.
                                If I = 9 Then Exit Sub
                            Next

                        Case enumRankingType.DerivativeVolume, enumRankingType.DerivativeValue, enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser
                            If oList.ListDerivative.Count <= 0 Then Exit Sub
                            For I = 0 To oList.ListDerivative.Count - 1
                                oDerivative = oList.ListDerivative.Item(I)

                                J = I + 2

                                With oDerivative
                                    If DisplayVolume Then
                                        RefreshTextMatrix(J, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        RefreshTextMatrix(J, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                End With

                                If I = 9 Then Exit Sub
                            Next

                        Case enumRankingType.DRVolume, enumRankingType.DRValue, enumRankingType.DRGainer, enumRankingType.DRLoser
                            If oList.ListDR.Count <= 0 Then Exit Sub
                            For I = 0 To oList.ListDR.Count - 1
                                oDR = oList.ListDR.Item(I)

                                J = I + 2

                                With oDR
                                    If DisplayVolume Then
                                        RefreshTextMatrix(J, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        RefreshTextMatrix(J, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                End With

                                If I = 9 Then Exit Sub
                            Next

                        Case enumRankingType.ETFVolume, enumRankingType.ETFValue, enumRankingType.ETFGainer, enumRankingType.ETFLoser
                            If oList.ListETF.Count <= 0 Then Exit Sub
                            For I = 0 To oList.ListETF.Count - 1
                                oETF = oList.ListETF.Item(I)

                                J = I + 2

                                With oETF
                                    If DisplayVolume Then
                                        RefreshTextMatrix(J, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        RefreshTextMatrix(J, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                End With

                                If I = 9 Then Exit Sub
                            Next

                        Case enumRankingType.MAIVolume, enumRankingType.MAIValue, enumRankingType.MAIGainer, enumRankingType.MAILoser
                            If oList.ListMAI.Count <= 0 Then Exit Sub
                            For I = 0 To oList.ListMAI.Count - 1
                                oMAI = oList.ListMAI.Item(I)

                                J = I + 2

                                With oMAI
                                    If DisplayVolume Then
                                        RefreshTextMatrix(J, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        RefreshTextMatrix(J, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                End With

                                If I = 9 Then Exit Sub
                            Next

                        ' Every ranking type not matched above, in either the Mainboard or Swing
                        ' group, reads from the mainboard list.
                        Case Else
                            If oList.ListMainboard.Count <= 0 Then Exit Sub
                            For I = 0 To oList.ListMainboard.Count - 1
                                oMainboard = oList.ListMainboard.Item(I)

                                J = I + 2

                                With oMainboard
                                    If DisplayVolume Then
                                        RefreshTextMatrix(J, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        RefreshTextMatrix(J, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                End With

                                If I = 9 Then Exit Sub
                            Next
                    End Select
                ' Same ten-row pattern as the mainboard branches, but the Impact list feeds it.
                Case enumRankingGroup.GroupImpact
                    If oList.ListImpact.Count <= 0 Then Exit Sub
                    For I = 0 To oList.ListImpact.Count - 1
                        oImpact = oList.ListImpact.Item(I)

                        J = I + 2

                        With oImpact
                            If DisplayVolume Then
                                RefreshTextMatrix(J, 10, CDbl(.Volume).ToString("#,##0"))
                            Else
                                ' Here the volume is converted to Double before the
                                ' multiplication, whereas the branches above multiply first and
                                ' convert the product.
                                RefreshTextMatrix(J, 10, (CDbl(.Volume) * .BoardLot).ToString("#,##0"))
                            End If
                        End With

                        If I = 9 Then Exit Sub
                    Next
                ' Tfex rankings have no volume column to refresh here, so nothing is written.
                Case enumRankingGroup.GroupTfex
                    Exit Sub
                ' PO rankings write to column 7 instead of 10 and fill up to twenty rows.
                Case enumRankingGroup.GroupPO
                    If oList.ListPO.Count <= 0 Then Exit Sub
                    For I = 0 To oList.ListPO.Count - 1
                        oPO = oList.ListPO.Item(I)

                        J = I + 2

                        With oPO
                            If DisplayVolume Then
                                ' POVol supplies the volume for PO items, formatted the same way
                                ' as the other groups.
                                RefreshTextMatrix(J, 7, CDbl(.POVol).ToString("#,##0"))
                            Else
                                RefreshTextMatrix(J, 7, (CDbl(.POVol) * .BoardLot).ToString("#,##0"))
                            End If
                        End With

                        ' With twenty rows, the last item written is index 19 on grid row 21.
                        If I = 19 Then Exit Sub
                    Next
            End Select

        Catch ex As Exception
            ' Any failure during the refresh is logged under the declaring class name, with the
            ' exception, and is not rethrown, so rows already written stay as they are.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString, ex)
        End Try
    End Sub
End Class
