' Fills the ranking grid oGridList with up to ten rows of market data (twenty for the PO group)
' from one of the lists held by oList. The list is chosen first by RankingGroup and, inside the
' mainboard/swing and Tfex groups, by m_RankingType. Each item is copied into a fixed set of
' columns, starting at grid row 2, as formatted text. Several branches store the current item in
' class-level fields such as oDerivative, oMainboard or oPO, so after a call those fields hold the
' last item written. Because nothing here clears old rows, the grid's rows and header must already
' be set up before this runs.
Partial Class wcRanking
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Writes text, underline flags and, for Tfex, per-cell format strings into oGridList for the
    ''' current ranking. An empty source list makes the method return without touching the grid, so
    ''' rows from an earlier fill stay visible. Any exception is caught and logged at the end, which
    ''' means a failure part-way through leaves the rows already written in place and the rest
    ''' unchanged.
    ''' </summary>
    Private Sub InsertGrid()
        Try
            ' R is the zero-based position in the source list and C is the grid row it is written
            ' to; both are Byte, which is enough for the at most twenty rows this method writes.
            Dim R As Byte
            Dim C As Byte
            Dim oTfex As clsTfex
            ' The outer choice is by group; the mainboard and swing groups share one block and
            ' choose their list by ranking type, Impact and PO each have a single list, and Tfex
            ' chooses among three lists.
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupSwing
                    Select Case m_RankingType
                        ' The four Derivative ranking types all read the same list and produce the
                        ' same columns, so the kind of ranking only affects the order oList has
                        ' already put the items in.
                        Case enumRankingType.DerivativeVolume, enumRankingType.DerivativeValue, enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser
                            ' With no items the method ends here, before any grid cell is written.
                            If oList.ListDerivative.Count <= 0 Then Exit Sub
                            For R = 0 To oList.ListDerivative.Count - 1
                                ' The item goes into a class-level field rather than a local, so
                                ' its value outlives this call.
                                oDerivative = oList.ListDerivative(R)
                                ' Grid rows 0 and 1 are skipped, so list item R lands on row R +
                                ' 2; for example, item 0 goes to row 2 and item 9 to row 11.
                                C = R + 2


                                With oDerivative
                                    oGridList.TextMatrix(C, 1) = .Symbol
                                    oGridList.TextMatrix(C, 2) = .Last.ToString("#,##0.00")
                                    ' AndAlso means CDbl below only runs when Chg is numeric. When
                                    ' Prev is zero or negative, the cell shows N/A even if Chg
                                    ' holds a number.
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.TextMatrix(C, 3) = CDbl(.Chg).ToString("#,##0.00")
                                        ' The change cell is underlined only when it shows a
                                        ' number; the N/A branch turns the underline off, so a row
                                        ' reused from an earlier fill does not keep a stale
                                        ' underline.
                                        oGridList.TextUnderlineMatrix(C, 3) = True
                                    Else
                                        oGridList.TextMatrix(C, 3) = "N/A"
                                        oGridList.TextUnderlineMatrix(C, 3) = False
                                    End If

                                    ' Percent change uses the same guard as the change column, so
                                    ' the two columns are either both numbers or both N/A unless
                                    ' only one of Chg and PercentChg is numeric.
                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        oGridList.TextMatrix(C, 4) = CDbl(.PercentChg).ToString("#,##0.00")
                                    Else
                                        oGridList.TextMatrix(C, 4) = "N/A"
                                    End If

                                    ' PercentMkt keeps four decimals, while prices use two; for
                                    ' example 0.5 is shown as 0.5000 and 1234.5 as 1,234.50.
                                    oGridList.TextMatrix(C, 5) = .PercentMkt.ToString("#,##0.0000")
                                    oGridList.TextMatrix(C, 6) = .Open.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 7) = .High.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 8) = .Low.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 9) = .Prev.ToString("#,##0.00")
                                    ' When DisplayVolume is false, the volume column shows Volume
                                    ' multiplied by BoardLot; for example, a Volume of 1,500 with
                                    ' a BoardLot of 100 is shown as 150,000.
                                    If DisplayVolume Then
                                        oGridList.TextMatrix(C, 10) = .Volume.ToString("#,##0")
                                    Else
                                        oGridList.TextMatrix(C, 10) = (.Volume * .BoardLot).ToString("#,##0")
                                    End If
                                    ' Value is rounded to a whole number with thousands
                                    ' separators.
                                    oGridList.TextMatrix(C, 11) = .Value.ToString("#,##0")
                                End With

                                ' Stops after the tenth item (R = 9, row 11), however long the
                                ' list is.
                                If R = 9 Then
                                    Exit For
                                End If
                            Next

                        ' DR rankings use the same column layout and rules as the Derivative
                        ' block, read from ListDR.
                        Case enumRankingType.DRVolume, enumRankingType.DRValue, enumRankingType.DRGainer, enumRankingType.DRLoser
                            If oList.ListDR.Count <= 0 Then Exit Sub
                            For R = 0 To oList.ListDR.Count - 1
                                oDR = oList.ListDR(R)
                                C = R + 2


                                With oDR
                                    oGridList.TextMatrix(C, 1) = .Symbol
                                    oGridList.TextMatrix(C, 2) = .Last.ToString("#,##0.00")
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.TextMatrix(C, 3) = CDbl(.Chg).ToString("#,##0.00")
                                        oGridList.TextUnderlineMatrix(C, 3) = True
                                    Else
                                        oGridList.TextMatrix(C, 3) = "N/A"
                                        oGridList.TextUnderlineMatrix(C, 3) = False
                                    End If

                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        oGridList.TextMatrix(C, 4) = CDbl(.PercentChg).ToString("#,##0.00")
                                    Else
                                        oGridList.TextMatrix(C, 4) = "N/A"
                                    End If

                                    oGridList.TextMatrix(C, 5) = .PercentMkt.ToString("#,##0.0000")
                                    oGridList.TextMatrix(C, 6) = .Open.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 7) = .High.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 8) = .Low.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 9) = .Prev.ToString("#,##0.00")
                                    If DisplayVolume Then
                                        oGridList.TextMatrix(C, 10) = .Volume.ToString("#,##0")
                                    Else
                                        oGridList.TextMatrix(C, 10) = (.Volume * .BoardLot).ToString("#,##0")
                                    End If
                                    oGridList.TextMatrix(C, 11) = .Value.ToString("#,##0")
                                End With

                                If R = 9 Then
                                    Exit For
                                End If
                            Next

                        ' ETF rankings use the same column layout and rules, read from ListETF.
                        Case enumRankingType.ETFVolume, enumRankingType.ETFValue, enumRankingType.ETFGainer, enumRankingType.ETFLoser
                            If oList.ListETF.Count <= 0 Then Exit Sub
                            For R = 0 To oList.ListETF.Count - 1
                                oETF = oList.ListETF(R)
                                C = R + 2


                                With oETF
                                    oGridList.TextMatrix(C, 1) = .Symbol
                                    oGridList.TextMatrix(C, 2) = .Last.ToString("#,##0.00")
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.TextMatrix(C, 3) = CDbl(.Chg).ToString("#,##0.00")
                                        oGridList.TextUnderlineMatrix(C, 3) = True
                                    Else
                                        oGridList.TextMatrix(C, 3) = "N/A"
                                        oGridList.TextUnderlineMatrix(C, 3) = False
                                    End If

                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        oGridList.TextMatrix(C, 4) = CDbl(.PercentChg).ToString("#,##0.00")
                                    Else
                                        oGridList.TextMatrix(C, 4) = "N/A"
                                    End If

                                    oGridList.TextMatrix(C, 5) = .PercentMkt.ToString("#,##0.0000")
                                    oGridList.TextMatrix(C, 6) = .Open.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 7) = .High.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 8) = .Low.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 9) = .Prev.ToString("#,##0.00")
                                    If DisplayVolume Then
                                        oGridList.TextMatrix(C, 10) = .Volume.ToString("#,##0")
                                    Else
                                        oGridList.TextMatrix(C, 10) = (.Volume * .BoardLot).ToString("#,##0")
                                    End If
                                    oGridList.TextMatrix(C, 11) = .Value.ToString("#,##0")
                                End With

                                If R = 9 Then
                                    Exit For
                                End If
                            Next

                        ' Foreign rankings use the same column layout, read from ListForeign.
                        Case enumRankingType.ForeignVolume, enumRankingType.ForeignValue, enumRankingType.ForeignGainer, enumRankingType.ForeignLoser
                            If oList.ListForeign.Count <= 0 Then Exit Sub
                            For R = 0 To oList.ListForeign.Count - 1
                                oForeign = oList.ListForeign(R)
                                C = R + 2


                                With oForeign
                                    oGridList.TextMatrix(C, 1) = .Symbol
                                    oGridList.TextMatrix(C, 2) = .Last.ToString("#,##0.00")
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.TextMatrix(C, 3) = CDbl(.Chg).ToString("#,##0.00")
                                        oGridList.TextUnderlineMatrix(C, 3) = True
                                    Else
                                        oGridList.TextMatrix(C, 3) = "N/A"
                                        oGridList.TextUnderlineMatrix(C, 3) = False
                                    End If

                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        oGridList.TextMatrix(C, 4) = CDbl(.PercentChg).ToString("#,##0.00")
                                    Else
                                        oGridList.TextMatrix(C, 4) = "N/A"
                                    End If

                                    oGridList.TextMatrix(C, 5) = .PercentMkt.ToString("#,##0.0000")
                                    oGridList.TextMatrix(C, 6) = .Open.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 7) = .High.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 8) = .Low.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 9) = .Prev.ToString("#,##0.00")
                                    ' Column 10 is written here and then written again by the
                                    ' DisplayVolume choice just below, so the text that remains is
                                    ' the one that choice produces.
                                    oGridList.TextMatrix(C, 10) = .Volume.ToString("#,##0")
                                    If DisplayVolume Then
                                        oGridList.TextMatrix(C, 10) = .Volume.ToString("#,##0")
                                    Else
                                        oGridList.TextMatrix(C, 10) = (.Volume * .BoardLot).ToString("#,##0")
                                    End If
                                    oGridList.TextMatrix(C, 11) = .Value.ToString("#,##0")
                                End With

                                If R = 9 Then
                                    Exit For
                                End If
                            Next

                        ' MAI rankings use the same column layout and rules, read from ListMAI.
                        Case enumRankingType.MAIVolume, enumRankingType.MAIValue, enumRankingType.MAIGainer, enumRankingType.MAILoser
                            If oList.ListMAI.Count <= 0 Then Exit Sub
                            For R = 0 To oList.ListMAI.Count - 1
                                oMAI = oList.ListMAI(R)
                                C = R + 2


                                With oMAI
                                    oGridList.TextMatrix(C, 1) = .Symbol
                                    oGridList.TextMatrix(C, 2) = .Last.ToString("#,##0.00")
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.TextMatrix(C, 3) = CDbl(.Chg).ToString("#,##0.00")
                                        oGridList.TextUnderlineMatrix(C, 3) = True
                                    Else
                                        oGridList.TextMatrix(C, 3) = "N/A"
                                        oGridList.TextUnderlineMatrix(C, 3) = False
                                    End If

                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        oGridList.TextMatrix(C, 4) = CDbl(.PercentChg).ToString("#,##0.00")
                                    Else
                                        oGridList.TextMatrix(C, 4) = "N/A"
                                    End If

                                    oGridList.TextMatrix(C, 5) = .PercentMkt.ToString("#,##0.0000")
                                    oGridList.TextMatrix(C, 6) = .Open.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 7) = .High.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 8) = .Low.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 9) = .Prev.ToString("#,##0.00")
                                    If DisplayVolume Then
                                        oGridList.TextMatrix(C, 10) = .Volume.ToString("#,##0")
                                    Else
                                        oGridList.TextMatrix(C, 10) = (.Volume * .BoardLot).ToString("#,##0")
                                    End If
                                    oGridList.TextMatrix(C, 11) = .Value.ToString("#,##0")
                                End With

                                If R = 9 Then
                                    Exit For
                                End If
                            Next

                        ' Every ranking type not listed above, in either the mainboard or swing
                        ' group, reads ListMainboard.
                        Case Else
                            If oList.ListMainboard.Count <= 0 Then Exit Sub
                            For R = 0 To oList.ListMainboard.Count - 1
                                oMainboard = oList.ListMainboard(R)
                                C = R + 2

                                With oMainboard
                                    oGridList.TextMatrix(C, 1) = .Symbol
                                    oGridList.TextMatrix(C, 2) = .Last.ToString("#,##0.00")
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.TextMatrix(C, 3) = CDbl(.Chg).ToString("#,##0.00")
                                        oGridList.TextUnderlineMatrix(C, 3) = True
                                    Else
                                        oGridList.TextMatrix(C, 3) = "N/A"
                                        oGridList.TextUnderlineMatrix(C, 3) = False
                                    End If

                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        ' Only in this branch does the group change the display:
                                        ' swing rows show percent change to three decimals,
                                        ' mainboard rows to two; for example 1.2345 shows as 1.235
                                        ' or 1.23 (subject to .NET rounding).
                                        If RankingGroup = enumRankingGroup.GroupSwing Then
                                            oGridList.TextMatrix(C, 4) = CDbl(.PercentChg).ToString("#,##0.000")
                                        Else
                                            oGridList.TextMatrix(C, 4) = CDbl(.PercentChg).ToString("#,##0.00")
                                        End If
                                    Else
                                        oGridList.TextMatrix(C, 4) = "N/A"
                                    End If

                                    oGridList.TextMatrix(C, 5) = .PercentMkt.ToString("#,##0.0000")
                                    oGridList.TextMatrix(C, 6) = .Open.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 7) = .High.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 8) = .Low.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 9) = .Prev.ToString("#,##0.00")
                                    If DisplayVolume Then
                                        oGridList.TextMatrix(C, 10) = .Volume.ToString("#,##0")
                                    Else
                                        oGridList.TextMatrix(C, 10) = (.Volume * .BoardLot).ToString("#,##0")
                                    End If
                                    oGridList.TextMatrix(C, 11) = .Value.ToString("#,##0")
                                End With

                                If R = 9 Then
                                    Exit For
                                End If
                            Next

                    End Select
                ' Impact rows use their own layout: the impact value is in column 2, the last
                ' price moves to column 3, and one column (4) shows either change or percent
                ' change.
                Case enumRankingGroup.GroupImpact
                    If oList.ListImpact.Count <= 0 Then Exit Sub
                    For R = 0 To oList.ListImpact.Count - 1

                        oImpact = oList.ListImpact(R)
                        C = R + 2
                        With oImpact

                            oGridList.TextMatrix(C, 1) = .Symbol
                            ' Impact is formatted with four decimals, like the market-share
                            ' columns elsewhere.
                            oGridList.TextMatrix(C, 2) = .Impact.ToString("#,##0.0000")
                            ' The fields in this block are passed through CDbl before formatting,
                            ' so a value that cannot convert raises an exception; the Catch then
                            ' logs it and the fill stops at that row.
                            oGridList.TextMatrix(C, 3) = CDbl(.Last).ToString("#,##0.00")

                            ' Same guard as the other groups: a numeric Chg and a Prev above zero
                            ' are both needed before column 4 shows a number.
                            If IsNumeric(.Chg) AndAlso CDbl(.Prev) > 0 Then
                                ' ChgPChgImpactStyle chooses what column 4 holds. With the Chg
                                ' style it shows the change, underlined; otherwise it shows PChg
                                ' with no underline.
                                If ChgPChgImpactStyle = enumChgPChgStyle.Chg Then
                                    oGridList.TextMatrix(C, 4) = CDbl(.Chg).ToString("#,##0.00")
                                    oGridList.TextUnderlineMatrix(C, 4) = True
                                Else
                                    oGridList.TextMatrix(C, 4) = CDbl(.PChg).ToString("#,##0.00")
                                    oGridList.TextUnderlineMatrix(C, 4) = False
                                End If

                            Else
                                ' In the N/A case the underline still follows the chosen style, so
                                ' with the Chg style even N/A is underlined.
                                If ChgPChgImpactStyle = enumChgPChgStyle.Chg Then
                                    oGridList.TextMatrix(C, 4) = "N/A"
                                    oGridList.TextUnderlineMatrix(C, 4) = True
                                Else
                                    oGridList.TextMatrix(C, 4) = "N/A"
                                    oGridList.TextUnderlineMatrix(C, 4) = False
                                End If
                            End If


                            ' In this layout Prev comes before Open/High/Low in column 5, and
                            ' market share moves to column 9.
                            oGridList.TextMatrix(C, 5) = CDbl(.Prev).ToString("#,##0.00")
                            oGridList.TextMatrix(C, 6) = CDbl(.Open).ToString("#,##0.00")
                            oGridList.TextMatrix(C, 7) = CDbl(.High).ToString("#,##0.00")
                            oGridList.TextMatrix(C, 8) = CDbl(.Low).ToString("#,##0.00")
                            oGridList.TextMatrix(C, 9) = CDbl(.PercentMkt).ToString("#,##0.0000")

                            If DisplayVolume Then
                                oGridList.TextMatrix(C, 10) = CDbl(.Volume).ToString("#,##0")
                            Else
                                ' The board-lot product is taken after converting Volume with
                                ' CDbl; for example Volume "200" with BoardLot 100 gives 20,000.
                                oGridList.TextMatrix(C, 10) = (CDbl(.Volume) * oImpact.BoardLot).ToString("#,##0")
                            End If
                            oGridList.TextMatrix(C, 11) = CDbl(.Value).ToString("#,##0")
                        End With
                        ' Impact also stops after ten rows, the last one on grid row 11.
                        If R = 9 Then
                            Exit For
                        End If
                    Next
                ' Tfex rows have no DisplayVolume choice and add an open-interest column. Each
                ' contract's own StringFormat can drive the number of decimals.
                Case enumRankingGroup.GroupTfex
                    Select Case m_RankingType
                        ' The plain Tfex ranking types read ListTfex and format every price column
                        ' with the item's StringFormat.
                        Case enumRankingType.TfexGainer, enumRankingType.TfexLoser, enumRankingType.TfexVolume, enumRankingType.TfexValue, enumRankingType.TfexOpenInt
                            If oList.ListTfex.Count <= 0 Then Exit Sub
                            For R = 0 To oList.ListTfex.Count - 1
                                oTfex = oList.ListTfex(R)
                                C = R + 2


                                With oTfex
                                    oGridList.TextMatrix(C, 1) = .Symbol
                                    ' The cell's format string is set as well as its text, so the
                                    ' grid keeps the contract's format along with the text already
                                    ' formatted with it.
                                    oGridList.FormatStringMatrix(C, 2) = .StringFormat
                                    ' Format with the item's own pattern; for a pattern like
                                    ' "#,##0.0" a Last of 925.25 would display with one decimal
                                    ' place.
                                    oGridList.TextMatrix(C, 2) = Format(CDbl(.Last), .StringFormat)
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(C, 3) = .StringFormat
                                        oGridList.TextMatrix(C, 3) = CDbl(.Chg).ToString(.StringFormat)
                                        oGridList.TextUnderlineMatrix(C, 3) = True
                                    Else
                                        ' When the change is N/A, no format string is set for
                                        ' column 3, so whatever format the cell held before stays
                                        ' on it.
                                        oGridList.TextMatrix(C, 3) = "N/A"
                                        oGridList.TextUnderlineMatrix(C, 3) = False
                                    End If

                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(C, 4) = .StringFormat
                                        oGridList.TextMatrix(C, 4) = CDbl(.PercentChg).ToString(.StringFormat)
                                    Else
                                        oGridList.TextMatrix(C, 4) = "N/A"
                                    End If

                                    ' All four price cells are given the format string before
                                    ' their text is written.
                                    oGridList.FormatStringMatrix(C, 5) = .StringFormat
                                    oGridList.FormatStringMatrix(C, 6) = .StringFormat
                                    oGridList.FormatStringMatrix(C, 7) = .StringFormat
                                    oGridList.FormatStringMatrix(C, 8) = .StringFormat
                                    oGridList.TextMatrix(C, 5) = .Open.ToString(.StringFormat)
                                    oGridList.TextMatrix(C, 6) = .High.ToString(.StringFormat)
                                    oGridList.TextMatrix(C, 7) = .Low.ToString(.StringFormat)
                                    oGridList.TextMatrix(C, 8) = .Prev.ToString(.StringFormat)
                                    ' Tfex volume is written as-is in column 9, without a
                                    ' board-lot multiplier.
                                    oGridList.TextMatrix(C, 9) = .Volume.ToString("#,##0")
                                    ' InStr looks for a decimal point in the text form of Value:
                                    ' "1234.5" is shown as 1,234.50, while "1234" is shown as
                                    ' 1,234.
                                    If InStr(.Value, ".") > 0 Then
                                        oGridList.TextMatrix(C, 10) = CDbl(.Value).ToString("#,##0.00")
                                    Else
                                        oGridList.TextMatrix(C, 10) = CDbl(.Value).ToString("#,##0")
                                    End If
                                    ' Open interest fills the last column and is shown as a whole
                                    ' number.
                                    oGridList.TextMatrix(C, 11) = .OpenInt.ToString("#,##0")
                                End With

                                If R = 9 Then
                                    Exit For
                                End If
                            Next

                        ' Option rankings read ListTfexOption; the cells are given the item's
                        ' StringFormat, but the text itself is always written with two decimals.
                        Case enumRankingType.TfexGainer_Option, enumRankingType.TfexLoser_Option, enumRankingType.TfexVolume_Option, enumRankingType.TfexValue_Option, enumRankingType.TfexOpenInt_Option
                            If oList.ListTfexOption.Count <= 0 Then Exit Sub
                            For R = 0 To oList.ListTfexOption.Count - 1
                                oTfex = oList.ListTfexOption(R)
                                C = R + 2


                                With oTfex
                                    oGridList.TextMatrix(C, 1) = .Symbol
                                    oGridList.FormatStringMatrix(C, 2) = .StringFormat
                                    ' The displayed price uses the fixed "#,##0.00" pattern, so
                                    ' 12.5 shows as 12.50 whatever StringFormat says.
                                    oGridList.TextMatrix(C, 2) = .Last.ToString("#,##0.00")
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(C, 3) = .StringFormat
                                        oGridList.TextMatrix(C, 3) = CDbl(.Chg).ToString("#,##0.00")
                                        oGridList.TextUnderlineMatrix(C, 3) = True
                                    Else
                                        oGridList.TextMatrix(C, 3) = "N/A"
                                        oGridList.TextUnderlineMatrix(C, 3) = False
                                    End If

                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(C, 4) = .StringFormat
                                        oGridList.TextMatrix(C, 4) = CDbl(.PercentChg).ToString("#,##0.00")
                                    Else
                                        oGridList.TextMatrix(C, 4) = "N/A"
                                    End If

                                    oGridList.FormatStringMatrix(C, 5) = .StringFormat
                                    oGridList.FormatStringMatrix(C, 6) = .StringFormat
                                    oGridList.FormatStringMatrix(C, 7) = .StringFormat
                                    oGridList.FormatStringMatrix(C, 8) = .StringFormat
                                    oGridList.TextMatrix(C, 5) = .Open.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 6) = .High.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 7) = .Low.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 8) = .Prev.ToString("#,##0.00")
                                    ' Volume, Value and open interest follow the same rules as the
                                    ' plain Tfex block above.
                                    oGridList.TextMatrix(C, 9) = .Volume.ToString("#,##0")
                                    If InStr(.Value, ".") > 0 Then
                                        oGridList.TextMatrix(C, 10) = CDbl(.Value).ToString("#,##0.00")
                                    Else
                                        oGridList.TextMatrix(C, 10) = CDbl(.Value).ToString("#,##0")
                                    End If
                                    oGridList.TextMatrix(C, 11) = .OpenInt.ToString("#,##0")
                                End With

                                If R = 9 Then
                                    Exit For
                                End If
                            Next
                        ' Single-stock rankings read ListTfexSingleStk and use the same fixed
                        ' two-decimal text as the option block.
                        Case enumRankingType.TfexGainer_SingleStk, enumRankingType.TfexLoser_SingleStk, enumRankingType.TfexVolume_SingleStk, enumRankingType.TfexValue_SingleStk, enumRankingType.TfexOpenInt_SingleStk
                            If oList.ListTfexSingleStk.Count <= 0 Then Exit Sub
                            For R = 0 To oList.ListTfexSingleStk.Count - 1
                                oTfex = oList.ListTfexSingleStk(R)
                                C = R + 2


                                With oTfex
                                    oGridList.TextMatrix(C, 1) = .Symbol
                                    oGridList.FormatStringMatrix(C, 2) = .StringFormat
                                    ' As in the option block, StringFormat goes into the cell's
                                    ' format string while the text uses "#,##0.00".
                                    oGridList.TextMatrix(C, 2) = .Last.ToString("#,##0.00")
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(C, 3) = .StringFormat
                                        oGridList.TextMatrix(C, 3) = CDbl(.Chg).ToString("#,##0.00")
                                        oGridList.TextUnderlineMatrix(C, 3) = True
                                    Else
                                        oGridList.TextMatrix(C, 3) = "N/A"
                                        oGridList.TextUnderlineMatrix(C, 3) = False
                                    End If

                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(C, 4) = .StringFormat
                                        oGridList.TextMatrix(C, 4) = CDbl(.PercentChg).ToString("#,##0.00")
                                    Else
                                        oGridList.TextMatrix(C, 4) = "N/A"
                                    End If

                                    oGridList.FormatStringMatrix(C, 5) = .StringFormat
                                    oGridList.FormatStringMatrix(C, 6) = .StringFormat
                                    oGridList.FormatStringMatrix(C, 7) = .StringFormat
                                    oGridList.FormatStringMatrix(C, 8) = .StringFormat
                                    oGridList.TextMatrix(C, 5) = .Open.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 6) = .High.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 7) = .Low.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 8) = .Prev.ToString("#,##0.00")
                                    oGridList.TextMatrix(C, 9) = .Volume.ToString("#,##0")
                                    ' Same decimal-point test on the text form of Value as in the
                                    ' other Tfex blocks.
                                    If InStr(.Value, ".") > 0 Then
                                        oGridList.TextMatrix(C, 10) = CDbl(.Value).ToString("#,##0.00")
                                    Else
                                        oGridList.TextMatrix(C, 10) = CDbl(.Value).ToString("#,##0")
                                    End If
                                    oGridList.TextMatrix(C, 11) = .OpenInt.ToString("#,##0")
                                End With

                                If R = 9 Then
                                    Exit For
                                End If
                            Next
                    End Select

                ' PO rows have their own eight-column layout and allow up to twenty items.
                Case enumRankingGroup.GroupPO
                    If oList.ListPO.Count <= 0 Then Exit Sub
                    For R = 0 To oList.ListPO.Count - 1
                        oPO = oList.ListPO(R)
                        C = R + 2

                        With oPO
                            oGridList.TextMatrix(C, 1) = .Symbol
                            ' Column 2 shows PoPrice, converted with CDbl, where the other groups
                            ' show Last.
                            oGridList.TextMatrix(C, 2) = CDbl(.PoPrice).ToString("#,##0.00")
                            ' There is no Prev check here; a numeric Chg is shown with two
                            ' decimals and underlined.
                            If IsNumeric(.Chg) Then
                                oGridList.TextMatrix(C, 3) = CDbl(.Chg).ToString("#,##0.00")
                                oGridList.TextUnderlineMatrix(C, 3) = True
                            Else
                                ' A non-numeric Chg is written unchanged instead of being replaced
                                ' with N/A, and its underline is cleared.
                                oGridList.TextMatrix(C, 3) = .Chg
                                oGridList.TextUnderlineMatrix(C, 3) = False
                            End If

                            If IsNumeric(.PercentChg) Then
                                oGridList.TextMatrix(C, 4) = CDbl(.PercentChg).ToString("#,##0.00")
                            Else
                                ' A non-numeric PercentChg is likewise written unchanged.
                                oGridList.TextMatrix(C, 4) = .PercentChg
                            End If

                            oGridList.TextMatrix(C, 5) = CDbl(.High).ToString("#,##0.00")
                            oGridList.TextMatrix(C, 6) = CDbl(.Low).ToString("#,##0.00")
                            ' The volume column here is column 7, and the DisplayVolume choice
                            ' applies to POVol.
                            If DisplayVolume Then
                                oGridList.TextMatrix(C, 7) = CDbl(.POVol).ToString("#,##0")
                            Else
                                ' POVol * BoardLot is worked out first and then converted; for
                                ' example, a POVol of 30 with a BoardLot of 100 shows as 3,000.
                                oGridList.TextMatrix(C, 7) = CDbl(.POVol * .BoardLot).ToString("#,##0")
                            End If
                            ' Time is copied without formatting.
                            oGridList.TextMatrix(C, 8) = .Time
                        End With

                        ' PO stops after the twentieth item (R = 19), so it fills grid rows 2
                        ' through 21.
                        If R = 19 Then
                            Exit For
                        End If
                    Next
            End Select
        Catch ex As Exception
            ' Logs the exception with the declaring type's full name found through reflection; the
            ' error is not rethrown, so the caller does not learn the grid may be only partly
            ' filled.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try

    End Sub

End Class
