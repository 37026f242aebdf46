' Recolours the text of each filled row in the ranking grid from the price data behind its symbol.
' SetFontColor reads the symbol in column 1 of each row, looks the instrument up in oList using
' the list chosen by RankingGroup and m_RankingType, and passes one colour per cell to
' RefreshFontColor. Last, Open, High and Low prices that are zero get m_ColorNoChg, those at
' ceiling or floor get m_CeilingColor or m_FloorColor, and the rest are coloured by
' GetCompareColor against the previous price. Change columns are compared with zero instead. The
' grid must already hold its symbols when this runs, because every colour is derived from the grid
' and oList and nothing is passed in.
Imports System.Reflection
Imports clsGridList.clsGridList
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.WebService

Partial Public Class wcRanking
    Inherits UserControl

#Region "Set Font Color"

    ''' <summary>
    ''' Each group colours its own columns: Mainboard and Swing use 1–4 and 6–8, Impact uses 1, 3, 4
    ''' and 6–8, Tfex uses 1–7, and PO uses 1–6. Other columns keep whatever colour they already
    ''' had. Only the Impact loop has a per-row handler, so an exception in any other group ends the
    ''' whole pass at the outer Catch and later rows stay uncoloured.
    ''' </summary>
    Private Sub SetFontColor()
        Try
            ' The row counter is a Byte, so it can only hold row indexes 0 to 255.
            Dim i As Byte
            Dim Last, Chg, PChg, Open, High, Low, Prev, Floor, Ceiling, Symbol As String
            ' Prices are kept as strings from ChkVal. A comparison with a numeric literal such as
            ' 0 converts the string to a number at run time, and CDbl does the same for
            ' string-to-string tests. Where two strings are compared directly, the comparison is
            ' of their text.
            Symbol = ""
            Last = ""
            Chg = ""
            PChg = ""
            Open = ""
            High = ""
            Low = ""
            Prev = ""
            Floor = ""
            Ceiling = ""
            ' When m_RankingType matches none of the cases below, this keeps its Byte default of
            ' 0.
            Dim oList_Type As Byte
            Dim oMB As clsMainboard
            Dim oIm As clsImpact
            ' A value of 1, 2 or 3 picks GetTfex, GetTfexOption or GetTfexSingleStk. If no Tfex
            ' case matches, it stays 0, no lookup runs, and each row is treated as having all-zero
            ' prices.
            Dim Selected_List As Byte

            Dim oTfex As clsTfex

            ' Swing rankings share the Mainboard path, and their three types all map to the
            ' Mainboard list in the case below.
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupSwing 'Mainboard
                    Select Case m_RankingType
                        Case enumRankingType.MainboardGainer, enumRankingType.MainboardLoser, enumRankingType.MainboardValue, enumRankingType.MainboardVolume, enumRankingType.SwingForeign, enumRankingType.SwingMAI, enumRankingType.SwingMainboard
                            oList_Type = clsList.enumList.Mainboard
                        Case enumRankingType.ForeignGainer, enumRankingType.ForeignLoser, enumRankingType.ForeignValue, enumRankingType.ForeignVolume
                            oList_Type = clsList.enumList.Foreign
                        Case enumRankingType.MAIGainer, enumRankingType.MAILoser, enumRankingType.MAIValue, enumRankingType.MAIVolume
                            oList_Type = clsList.enumList.MAI
                        Case enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser, enumRankingType.DerivativeValue, enumRankingType.DerivativeVolume
                            oList_Type = clsList.enumList.Derivative
                        Case enumRankingType.DRGainer, enumRankingType.DRLoser, enumRankingType.DRValue, enumRankingType.DRVolume
                            oList_Type = clsList.enumList.DR
                        Case enumRankingType.ETFGainer, enumRankingType.ETFLoser, enumRankingType.ETFValue, enumRankingType.ETFVolume
                            oList_Type = clsList.enumList.ETF
                    End Select
                    ' Rows start at index 2, so rows 0 and 1 are never recoloured, and the loop
                    ' includes oGridList.Rows itself. A row whose column 1 is empty is skipped and
                    ' keeps its colours.
                    For i = 2 To oGridList.Rows
                        Symbol = oGridList.TextMatrix(i, 1)
                        If Symbol <> "" Then
                            ' MAI is never tested by name. MAI, and any other list type that
                            ' misses the earlier tests, reaches the final Else and uses GetMAI.
                            If oList_Type = clsList.enumList.Mainboard Then
                                oMB = oList.GetMainboard(Symbol)
                            ElseIf oList_Type = clsList.enumList.Foreign Then
                                oMB = oList.GetForeign(Symbol)
                            ElseIf oList_Type = clsList.enumList.Derivative Then
                                oMB = oList.GetDerivative(Symbol)
                            ElseIf oList_Type = clsList.enumList.DR Then
                                oMB = oList.GetDR(Symbol)
                            ElseIf oList_Type = clsList.enumList.ETF Then
                                oMB = oList.GetETF(Symbol)
                            Else
                                oMB = oList.GetMAI(Symbol)
                            End If
                            ' oMB is reassigned by the lookup on every row, so Nothing here means
                            ' the symbol was not found in that list. In that case only Prev is set
                            ' to "0". The other variables still hold the previous row's text, but
                            ' the Prev > 0 test sends the row to the all-ColorNoChg branch, so
                            ' those values are never used.
                            If Not oMB Is Nothing Then
                                Last = ChkVal(oMB.Last.ToString)
                                Chg = ChkVal(oMB.Chg.ToString)
                                Open = ChkVal(oMB.Open.ToString)
                                High = ChkVal(oMB.High.ToString)
                                Low = ChkVal(oMB.Low.ToString)
                                Prev = ChkVal(oMB.Prev.ToString)
                                Floor = ChkVal(oMB.Floor.ToString)
                                Ceiling = ChkVal(oMB.Ceiling.ToString)
                            Else
                                Prev = "0"
                            End If
                            ' The previous price must be above zero before any price colouring
                            ' happens; otherwise all seven coloured columns get m_ColorNoChg.
                            If Prev > 0 Then
                                ' The order of tests decides the colour: zero first, then ceiling,
                                ' then floor, then comparison with Prev. With Prev 10, Ceiling 13
                                ' and Floor 7, a Last of 13 gives m_CeilingColor, 7 gives
                                ' m_FloorColor, and 11 calls GetCompareColor("10", "11"). If
                                ' Ceiling and Floor were both 13, the ceiling colour would win.
                                ' CDbl on a non-numeric Ceiling or Floor throws and ends the pass.
                                If Last = 0 Then
                                    RefreshFontColor(i, 1, m_ColorNoChg)
                                    RefreshFontColor(i, 2, m_ColorNoChg)
                                ElseIf CDbl(Last) = CDbl(Ceiling) Then
                                    RefreshFontColor(i, 1, m_CeilingColor)
                                    RefreshFontColor(i, 2, m_CeilingColor)
                                ElseIf CDbl(Last) = CDbl(Floor) Then
                                    RefreshFontColor(i, 1, m_FloorColor)
                                    RefreshFontColor(i, 2, m_FloorColor)
                                Else
                                    'Last
                                    RefreshFontColor(i, 1, GetCompareColor(Prev, Last))
                                    RefreshFontColor(i, 2, GetCompareColor(Prev, Last))
                                End If

                                ' Columns 3 and 4 follow Chg compared with zero. Text that
                                ' IsNumeric rejects falls back to m_NormalColor, not m_ColorNoChg.
                                If IsNumeric(Chg) Then
                                    RefreshFontColor(i, 3, GetCompareColor(0, Chg))
                                    RefreshFontColor(i, 4, GetCompareColor(0, Chg))
                                Else
                                    RefreshFontColor(i, 3, m_NormalColor)
                                    RefreshFontColor(i, 4, m_NormalColor)
                                End If

                                'Open
                                If Open = 0 Then
                                    ' Column 5 is left alone here. Open, High and Low fill columns
                                    ' 6, 7 and 8, using the same zero, ceiling, floor and Prev
                                    ' order as Last.
                                    RefreshFontColor(i, 6, m_ColorNoChg)
                                ElseIf CDbl(Open) = CDbl(Ceiling) Then
                                    RefreshFontColor(i, 6, m_CeilingColor)
                                ElseIf CDbl(Open) = CDbl(Floor) Then
                                    RefreshFontColor(i, 6, m_FloorColor)
                                Else
                                    RefreshFontColor(i, 6, GetCompareColor(Prev, Open))
                                End If

                                'High
                                If High = 0 Then
                                    RefreshFontColor(i, 7, m_ColorNoChg)
                                ElseIf CDbl(High) = CDbl(Ceiling) Then
                                    RefreshFontColor(i, 7, m_CeilingColor)
                                ElseIf CDbl(High) = CDbl(Floor) Then
                                    RefreshFontColor(i, 7, m_FloorColor)
                                Else
                                    RefreshFontColor(i, 7, GetCompareColor(Prev, High))
                                End If

                                'Low
                                If Low = 0 Then
                                    ' In the Low tests that follow, Low is compared with Ceiling
                                    ' and Floor as plain strings without CDbl. They match only
                                    ' when ChkVal produced identical text, so "13" and "13.00"
                                    ' would not count as equal.
                                    RefreshFontColor(i, 8, m_ColorNoChg)
                                ElseIf Low = Ceiling Then
                                    RefreshFontColor(i, 8, m_CeilingColor)
                                ElseIf Low = Floor Then
                                    RefreshFontColor(i, 8, m_FloorColor)
                                Else
                                    RefreshFontColor(i, 8, GetCompareColor(Prev, Low))
                                End If

                            Else

                                ' This runs for a missing symbol or a previous price not above
                                ' zero. Every coloured column, including both change columns, gets
                                ' m_ColorNoChg.
                                RefreshFontColor(i, 1, m_ColorNoChg)
                                RefreshFontColor(i, 2, m_ColorNoChg)
                                RefreshFontColor(i, 3, m_ColorNoChg)
                                RefreshFontColor(i, 4, m_ColorNoChg)
                                RefreshFontColor(i, 6, m_ColorNoChg)
                                RefreshFontColor(i, 7, m_ColorNoChg)
                                RefreshFontColor(i, 8, m_ColorNoChg)

                            End If
                        End If

                    Next

                ' Impact rows are looked up with GetImpact only, and each row has its own Try, so
                ' a failing row is logged and the loop moves on to the next one. Last colours
                ' columns 1 and 3 here, and column 2 is not touched.
                Case enumRankingGroup.GroupImpact 'Impact
                    For i = 2 To oGridList.Rows
                        Symbol = oGridList.TextMatrix(i, 1)

                        If Symbol <> "" Then

                            Try
                                oIm = oList.GetImpact(Symbol)

                                If Not oIm Is Nothing Then

                                    Last = ChkVal(oIm.Last.ToString)
                                    Chg = ChkVal(oIm.Chg.ToString)

                                    Open = ChkVal(oIm.Open.ToString)
                                    High = ChkVal(oIm.High.ToString)
                                    Low = ChkVal(oIm.Low.ToString)
                                    Prev = ChkVal(oIm.Prev.ToString)
                                    Floor = ChkVal(oIm.Floor.ToString)
                                    Ceiling = ChkVal(oIm.Ceiling.ToString)
                                    ' A missing PChg is replaced by "0" through the object's own
                                    ' PChg member, so the ToString call that follows never runs on
                                    ' Nothing.
                                    If oIm.PChg Is Nothing Then
                                        oIm.PChg = "0"
                                    End If
                                    PChg = ChkVal(oIm.PChg.ToString)

                                Else
                                    Prev = "0"
                                End If

                                If Prev > 0 Then
                                    'Last
                                    If Last = 0 Then
                                        RefreshFontColor(i, 1, m_ColorNoChg)
                                        RefreshFontColor(i, 3, m_ColorNoChg)
                                    ElseIf CDbl(Last) = CDbl(Ceiling) Then
                                        RefreshFontColor(i, 1, m_CeilingColor)
                                        RefreshFontColor(i, 3, m_CeilingColor)
                                    ElseIf CDbl(Last) = CDbl(Floor) Then
                                        RefreshFontColor(i, 1, m_FloorColor)
                                        RefreshFontColor(i, 3, m_FloorColor)
                                    Else
                                        RefreshFontColor(i, 1, GetCompareColor(Prev, Last))
                                        RefreshFontColor(i, 3, GetCompareColor(Prev, Last))
                                    End If

                                    ' Column 4 alone carries the change colour in the Impact
                                    ' layout. ChgPChgImpactStyle decides the source: Chg is
                                    ' compared with zero for enumChgPChgStyle.Chg, and PChg is
                                    ' compared with zero otherwise. Each falls back to
                                    ' m_NormalColor when not numeric.
                                    If ChgPChgImpactStyle = enumChgPChgStyle.Chg Then
                                        If IsNumeric(Chg) Then
                                            RefreshFontColor(i, 4, GetCompareColor(0, Chg))
                                        Else
                                            RefreshFontColor(i, 4, m_NormalColor)
                                        End If
                                    Else
                                        If IsNumeric(PChg) Then
                                            RefreshFontColor(i, 4, GetCompareColor(0, PChg))
                                        Else
                                            RefreshFontColor(i, 4, m_NormalColor)
                                        End If
                                    End If

                                    'Open
                                    If Open = 0 Then
                                        RefreshFontColor(i, 6, m_ColorNoChg)
                                    ElseIf CDbl(Open) = CDbl(Ceiling) Then
                                        RefreshFontColor(i, 6, m_CeilingColor)
                                    ElseIf CDbl(Open) = CDbl(Floor) Then
                                        RefreshFontColor(i, 6, m_FloorColor)
                                    Else
                                        RefreshFontColor(i, 6, GetCompareColor(Prev, Open))
                                    End If

                                    'High
                                    If High = 0 Then
                                        RefreshFontColor(i, 7, m_ColorNoChg)
                                    ElseIf CDbl(High) = CDbl(Ceiling) Then
                                        RefreshFontColor(i, 7, m_CeilingColor)
                                    ElseIf CDbl(High) = CDbl(Floor) Then
                                        RefreshFontColor(i, 7, m_FloorColor)
                                    Else
                                        RefreshFontColor(i, 7, GetCompareColor(Prev, High))
                                    End If

                                    'Low
                                    If Low = 0 Then
                                        RefreshFontColor(i, 8, m_ColorNoChg)
                                    ElseIf Low = Ceiling Then
                                        RefreshFontColor(i, 8, m_CeilingColor)
                                    ElseIf Low = Floor Then
                                        RefreshFontColor(i, 8, m_FloorColor)
                                    Else
                                        RefreshFontColor(i, 8, GetCompareColor(Prev, Low))
                                    End If

                                Else

                                    ' This Impact fallback skips column 2, matching the columns
                                    ' coloured in the branch above.
                                    RefreshFontColor(i, 1, m_ColorNoChg)
                                    RefreshFontColor(i, 3, m_ColorNoChg)
                                    RefreshFontColor(i, 4, m_ColorNoChg)
                                    RefreshFontColor(i, 6, m_ColorNoChg)
                                    RefreshFontColor(i, 7, m_ColorNoChg)
                                    RefreshFontColor(i, 8, m_ColorNoChg)

                                End If

                            Catch exRowIm As Exception
                                ' The error is logged under the declaring type's name taken by
                                ' reflection, the same tag the outer handler uses, and the loop
                                ' continues.
                                AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString, exRowIm)
                            End Try

                        End If

                    Next
                Case enumRankingGroup.GroupTfex 'Tfex


                    ' Tfex has no Prev > 0 gate, so every filled row is coloured by the price
                    ' rules. A symbol that is not found gets all values set to "0". Last, Open,
                    ' High and Low then take m_ColorNoChg, and the change columns take
                    ' GetCompareColor(0, "0").
                    Select Case m_RankingType
                        Case enumRankingType.TfexGainer, enumRankingType.TfexLoser, enumRankingType.TfexValue, enumRankingType.TfexVolume, enumRankingType.TfexOpenInt
                            Selected_List = 1
                        Case enumRankingType.TfexGainer_Option, enumRankingType.TfexLoser_Option, enumRankingType.TfexValue_Option, enumRankingType.TfexVolume_Option, enumRankingType.TfexOpenInt_Option
                            Selected_List = 2
                        Case enumRankingType.TfexGainer_SingleStk, enumRankingType.TfexLoser_SingleStk, enumRankingType.TfexValue_SingleStk, enumRankingType.TfexVolume_SingleStk, enumRankingType.TfexOpenInt_SingleStk
                            Selected_List = 3
                    End Select

                    For i = 2 To oGridList.Rows

                        Symbol = oGridList.TextMatrix(i, 1)

                        If Symbol <> "" Then

                            ' oTfex is cleared on every row because, when Selected_List is 0, no
                            ' lookup reassigns it. Without this, the previous row's contract would
                            ' be reused.
                            oTfex = Nothing

                            Select Case Selected_List
                                Case 1
                                    oTfex = oList.GetTfex(Symbol)
                                Case 2
                                    oTfex = oList.GetTfexOption(Symbol)
                                Case 3
                                    oTfex = oList.GetTfexSingleStk(Symbol)
                            End Select

                            If Not oTfex Is Nothing Then

                                Last = ChkVal(oTfex.Last.ToString)
                                Chg = ChkVal(oTfex.Chg.ToString)

                                Open = ChkVal(oTfex.Open.ToString)
                                High = ChkVal(oTfex.High.ToString)
                                Low = ChkVal(oTfex.Low.ToString)
                                Prev = ChkVal(oTfex.Prev.ToString)
                                Floor = ChkVal(oTfex.Floor.ToString)
                                Ceiling = ChkVal(oTfex.Ceiling.ToString)

                            Else
                                Last = "0"
                                Chg = "0"
                                Open = "0"
                                High = "0"
                                Low = "0"
                                Prev = "0"
                                Floor = "0"
                                Ceiling = "0"
                            End If

                            'Last
                            If Last = 0 Then
                                RefreshFontColor(i, 1, m_ColorNoChg)
                                RefreshFontColor(i, 2, m_ColorNoChg)
                            ElseIf CDbl(Last) = CDbl(Ceiling) Then
                                RefreshFontColor(i, 1, m_CeilingColor)
                                RefreshFontColor(i, 2, m_CeilingColor)
                            ElseIf CDbl(Last) = CDbl(Floor) Then
                                RefreshFontColor(i, 1, m_FloorColor)
                                RefreshFontColor(i, 2, m_FloorColor)
                            Else
                                RefreshFontColor(i, 1, GetCompareColor(Prev, Last))
                                RefreshFontColor(i, 2, GetCompareColor(Prev, Last))
                            End If

                            ' Tfex colours its change columns 3 and 4 with the same zero
                            ' comparison and m_NormalColor fallback as Mainboard.
                            If IsNumeric(Chg) Then
                                RefreshFontColor(i, 3, GetCompareColor(0, Chg))
                                RefreshFontColor(i, 4, GetCompareColor(0, Chg))
                            Else
                                RefreshFontColor(i, 3, m_NormalColor)
                                RefreshFontColor(i, 4, m_NormalColor)
                            End If

                            'Open
                            If Open = 0 Then
                                ' In the Tfex layout, Open, High and Low sit one column further
                                ' left than in Mainboard, using columns 5, 6 and 7.
                                RefreshFontColor(i, 5, m_ColorNoChg)
                            ElseIf CDbl(Open) = CDbl(Ceiling) Then
                                RefreshFontColor(i, 5, m_CeilingColor)
                            ElseIf CDbl(Open) = CDbl(Floor) Then
                                RefreshFontColor(i, 5, m_FloorColor)
                            Else
                                RefreshFontColor(i, 5, GetCompareColor(Prev, Open))
                            End If

                            'High
                            If High = 0 Then
                                RefreshFontColor(i, 6, m_ColorNoChg)
                            ElseIf CDbl(High) = CDbl(Ceiling) Then
                                RefreshFontColor(i, 6, m_CeilingColor)
                            ElseIf CDbl(High) = CDbl(Floor) Then
                                RefreshFontColor(i, 6, m_FloorColor)
                            Else
                                RefreshFontColor(i, 6, GetCompareColor(Prev, High))
                            End If

                            'Low
                            If Low = 0 Then
                                RefreshFontColor(i, 7, m_ColorNoChg)
                            ElseIf Low = Ceiling Then
                                RefreshFontColor(i, 7, m_CeilingColor)
                            ElseIf Low = Floor Then
                                RefreshFontColor(i, 7, m_FloorColor)
                            Else
                                RefreshFontColor(i, 7, GetCompareColor(Prev, Low))
                            End If

                        End If

                    Next


                ' PO rows are coloured partly from the grid's own text and partly from the
                ' previous price returned by GetPO_BySymbol. No zero, ceiling or floor rules apply
                ' here.
                Case enumRankingGroup.GroupPO 'PO

                    ' Column 3 is read as the change value for PO rows.
                    Const F_PO_JayPrice As Byte = 3

                    For i = 2 To oGridList.Rows
                        Symbol = oGridList.TextMatrix(i, 1)

                        If Symbol <> "" Then

                            ' Chg is taken from the grid without ChkVal. Its comparison with zero
                            ' colours columns 1 to 4 together, and they fall back to m_NormalColor
                            ' when it is not numeric.
                            Chg = oGridList.TextMatrix(i, F_PO_JayPrice)

                            ' Columns 5 and 6 are both later compared with Prev, so PChg here
                            ' holds column 6's text and is coloured like a price rather than
                            ' against zero.
                            Last = ChkVal(oGridList.TextMatrix(i, 5))
                            PChg = ChkVal(oGridList.TextMatrix(i, 6))

                            If IsNumeric(Chg) Then
                                RefreshFontColor(i, 1, GetCompareColor(0, Chg))
                                RefreshFontColor(i, 2, GetCompareColor(0, Chg))
                                RefreshFontColor(i, 3, GetCompareColor(0, Chg))
                                RefreshFontColor(i, 4, GetCompareColor(0, Chg))
                            Else
                                RefreshFontColor(i, 1, m_NormalColor)
                                RefreshFontColor(i, 2, m_NormalColor)
                                RefreshFontColor(i, 3, m_NormalColor)
                                RefreshFontColor(i, 4, m_NormalColor)
                            End If

                            ' oPO is not a local of this method, so the lookup result is kept in a
                            ' variable that lives outside it.
                            oPO = oList.GetPO_BySymbol(Symbol)
                            If Not oPO Is Nothing Then
                                ' Prev is formatted with two decimals and thousands separators
                                ' before ChkVal; for example, 1234.5 becomes "1,234.50". A symbol
                                ' that is not found sets Prev to "", which skips columns 5 and 6
                                ' so they keep their earlier colours.
                                Prev = ChkVal(oPO.Prev.ToString("#,##0.00"))
                            Else
                                Prev = ""
                            End If

                            ' An empty Last or PChg leaves only its own column unchanged, so
                            ' either column can be coloured without the other.
                            If Prev <> "" Then
                                If Last <> "" Then
                                    RefreshFontColor(i, 5, GetCompareColor(Prev, Last))
                                End If
                                If PChg <> "" Then
                                    RefreshFontColor(i, 6, GetCompareColor(Prev, PChg))
                                End If
                            End If
                        End If
                    Next

            End Select
        Catch ex As Exception
            ' This outer handler catches failures from every group except those already caught per
            ' row in the Impact loop. It logs under the same reflected type name.
            AddErrorToLog(MethodInfo.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try

    End Sub

#End Region

End Class
