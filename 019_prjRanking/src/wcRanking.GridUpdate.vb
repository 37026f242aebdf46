' Fills a ranking grid with one row per ranked item. The source list is picked by the current
' ranking group and, in the Equity, Project and TFEX groups, also by the ranking type. Each branch
' copies an item's fields into fixed grid columns through RefreshTextMatrix, formatting numbers as
' text and underlining some change cells. The TFEX lists also record a number format for each cell
' in the grid. Rows start at grid row 2 and stop after ten items, or twenty in the Portfolio
' group, and a jump to one shared label acts as the early exit. The lists in oList and the group,
' type and display settings must be set before the call, and the item fields such as oForeign and
' oDerivative are left holding the last item written.
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Forms
Imports System.Web
Imports System.Web.Services
Imports System.XML
Imports System.Math
Imports System.Reflection
Imports System.Security.Cryptography
Imports TorneRel.Libraries.BroadcastMsg.Constants
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.WebService
Imports clsGridList
Imports prjRanking.clsGlobal

Partial Public Class wcRanking
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Writes the chosen list's items into oGridList row by row. This method clears no rows, so
    ''' when the list is shorter than before, the cells past its end keep whatever text they held.
    ''' Any exception is logged and leaves the grid partly updated.
    ''' </summary>
    Private Sub UpdateGrid()
        Try
            ' Both counters are Byte. The grid row is index + 2, so item 0 lands on row 2 and item
            ' 9 on row 11. This stays well inside the Byte range because every loop leaves at
            ' index 9 or 19.
            Dim intRow, intIndex As Byte
            ' oTfex is the only item variable declared locally. All three TFEX lists yield clsTfex
            ' items, so this one variable serves every TFEX branch.
            Dim oTfex As clsTfex

            ' RankingGroup decides both the list and the column layout. A group outside the four
            ' cases below writes nothing.
            Select Case RankingGroup
                Case enumRankingGroup.Equity, enumRankingGroup.Project
                    ' In the Equity and Project groups the ranking type picks one of six lists,
                    ' and all six share the same eleven-column layout. Any type not named in the
                    ' first five cases falls through to the mainboard list.
                    Select Case m_RankingType
                        Case enumRankingType.ForeignVolume, enumRankingType.ForeignValue, enumRankingType.ForeignGainer, enumRankingType.ForeignLoser
                            ' An empty list jumps straight to NitNoy, which ends the update. This
                            ' also keeps the loop from running with a limit of Count - 1 = -1, a
                            ' value a Byte counter cannot hold.
                            If oList.ListForeign.Count <= 0 Then GoTo NitNoy
                            For intIndex = 0 To oList.ListForeign.Count - 1
                                ' oForeign is a class field rather than a local. After the loop it
                                ' refers to the last row written, which is the tenth item when the
                                ' list is longer than ten.
                                oForeign = oList.ListForeign.Item(intIndex)
                                ' Rows 0 and 1 are never written by this method; item n always
                                ' goes to row n + 2.
                                intRow = intIndex + 2
                                With oForeign
                                    RefreshTextMatrix(intRow, 1, .Symbol)
                                    ' Last, Open, High, Low, Prev, PercentMkt, Volume and Value
                                    ' are converted with CDbl unguarded. A non-numeric value
                                    ' throws, and the Catch below then abandons the remaining
                                    ' rows; only Chg and PercentChg are checked with IsNumeric
                                    ' first.
                                    RefreshTextMatrix(intRow, 2, CDbl(.Last).ToString("#,##0.00"))
                                    ' Chg is shown only when it parses as a number and the
                                    ' previous price is above zero. With Prev = 0 or a non-numeric
                                    ' Chg the cell reads "N/A" and its underline is switched off,
                                    ' so an underline left by an earlier refresh is cleared.
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        RefreshTextMatrix(intRow, 3, CDbl(.Chg).ToString("#,##0.00"))
                                        oGridList.TextUnderlineMatrix(intRow, 3) = True
                                    Else
                                        RefreshTextMatrix(intRow, 3, "N/A")
                                        oGridList.TextUnderlineMatrix(intRow, 3) = False
                                    End If
                                    ' Percent change follows the same Prev > 0 rule but never
                                    ' touches the underline, so column 3 is the only underlined
                                    ' column in this layout.
                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        RefreshTextMatrix(intRow, 4, CDbl(.PercentChg).ToString("#,##0.00"))
                                    Else
                                        RefreshTextMatrix(intRow, 4, "N/A")
                                    End If
                                    ' Market share keeps four decimals while prices keep two, so
                                    ' 1234.56789 becomes "1,234.5679".
                                    RefreshTextMatrix(intRow, 5, CDbl(.PercentMkt).ToString("#,##0.0000"))
                                    RefreshTextMatrix(intRow, 6, CDbl(.Open).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 7, CDbl(.High).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 8, CDbl(.Low).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 9, CDbl(.Prev).ToString("#,##0.00"))
                                    ' With DisplayVolume set, the raw Volume is shown. Otherwise
                                    ' it is multiplied by BoardLot first, so a Volume of 1,500
                                    ' with a BoardLot of 100 shows as "150,000".
                                    If DisplayVolume Then
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                    ' Traded value is rounded to a whole number with thousands
                                    ' separators.
                                    RefreshTextMatrix(intRow, 11, CDbl(.Value).ToString("#,##0"))
                                End With
                                ' Leaving at index 9 caps the grid at ten data rows, rows 2 to 11,
                                ' however long the list is.
                                If intIndex = 9 Then GoTo NitNoy
                            Next
                        ' The Derivative, DR, ETF and MAI rankings repeat the foreign layout
                        ' column for column. Each reads its own list in oList and overwrites its
                        ' own item field.
                        Case enumRankingType.DerivativeVolume, enumRankingType.DerivativeValue, enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser
                            If oList.ListDerivative.Count <= 0 Then GoTo NitNoy
                            For intIndex = 0 To oList.ListDerivative.Count - 1
                                ' Like oForeign, oDerivative is shared class state that is
                                ' overwritten on every pass.
                                oDerivative = oList.ListDerivative.Item(intIndex)
                                intRow = intIndex + 2
                                With oDerivative
                                    RefreshTextMatrix(intRow, 1, .Symbol)
                                    RefreshTextMatrix(intRow, 2, CDbl(.Last).ToString("#,##0.00"))
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        RefreshTextMatrix(intRow, 3, CDbl(.Chg).ToString("#,##0.00"))
                                        oGridList.TextUnderlineMatrix(intRow, 3) = True
                                    Else
                                        RefreshTextMatrix(intRow, 3, "N/A")
                                        oGridList.TextUnderlineMatrix(intRow, 3) = False
                                    End If
                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        RefreshTextMatrix(intRow, 4, CDbl(.PercentChg).ToString("#,##0.00"))
                                    Else
                                        RefreshTextMatrix(intRow, 4, "N/A")
                                    End If
                                    RefreshTextMatrix(intRow, 5, CDbl(.PercentMkt).ToString("#,##0.0000"))
                                    RefreshTextMatrix(intRow, 6, CDbl(.Open).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 7, CDbl(.High).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 8, CDbl(.Low).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 9, CDbl(.Prev).ToString("#,##0.00"))
                                    If DisplayVolume Then
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                    RefreshTextMatrix(intRow, 11, CDbl(.Value).ToString("#,##0"))
                                End With
                                If intIndex = 9 Then GoTo NitNoy
                            Next
                        ' The DR list follows the same ten-row cap and the same empty-list exit.
                        Case enumRankingType.DRVolume, enumRankingType.DRValue, enumRankingType.DRGainer, enumRankingType.DRLoser
                            If oList.ListDR.Count <= 0 Then GoTo NitNoy
                            For intIndex = 0 To oList.ListDR.Count - 1
                                oDR = oList.ListDR.Item(intIndex)
                                intRow = intIndex + 2
                                With oDR
                                    RefreshTextMatrix(intRow, 1, .Symbol)
                                    RefreshTextMatrix(intRow, 2, CDbl(.Last).ToString("#,##0.00"))
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        RefreshTextMatrix(intRow, 3, CDbl(.Chg).ToString("#,##0.00"))
                                        oGridList.TextUnderlineMatrix(intRow, 3) = True
                                    Else
                                        RefreshTextMatrix(intRow, 3, "N/A")
                                        oGridList.TextUnderlineMatrix(intRow, 3) = False
                                    End If
                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        RefreshTextMatrix(intRow, 4, CDbl(.PercentChg).ToString("#,##0.00"))
                                    Else
                                        RefreshTextMatrix(intRow, 4, "N/A")
                                    End If
                                    RefreshTextMatrix(intRow, 5, CDbl(.PercentMkt).ToString("#,##0.0000"))
                                    RefreshTextMatrix(intRow, 6, CDbl(.Open).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 7, CDbl(.High).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 8, CDbl(.Low).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 9, CDbl(.Prev).ToString("#,##0.00"))
                                    If DisplayVolume Then
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                    RefreshTextMatrix(intRow, 11, CDbl(.Value).ToString("#,##0"))
                                End With
                                If intIndex = 9 Then GoTo NitNoy
                            Next
                        ' The ETF list keeps two decimals for every price column, the same as the
                        ' foreign layout.
                        Case enumRankingType.ETFVolume, enumRankingType.ETFValue, enumRankingType.ETFGainer, enumRankingType.ETFLoser
                            If oList.ListETF.Count <= 0 Then GoTo NitNoy
                            For intIndex = 0 To oList.ListETF.Count - 1
                                oETF = oList.ListETF.Item(intIndex)
                                intRow = intIndex + 2
                                With oETF
                                    RefreshTextMatrix(intRow, 1, .Symbol)
                                    RefreshTextMatrix(intRow, 2, CDbl(.Last).ToString("#,##0.00"))
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        RefreshTextMatrix(intRow, 3, CDbl(.Chg).ToString("#,##0.00"))
                                        oGridList.TextUnderlineMatrix(intRow, 3) = True
                                    Else
                                        RefreshTextMatrix(intRow, 3, "N/A")
                                        oGridList.TextUnderlineMatrix(intRow, 3) = False
                                    End If
                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        RefreshTextMatrix(intRow, 4, CDbl(.PercentChg).ToString("#,##0.00"))
                                    Else
                                        RefreshTextMatrix(intRow, 4, "N/A")
                                    End If
                                    RefreshTextMatrix(intRow, 5, CDbl(.PercentMkt).ToString("#,##0.0000"))
                                    RefreshTextMatrix(intRow, 6, CDbl(.Open).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 7, CDbl(.High).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 8, CDbl(.Low).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 9, CDbl(.Prev).ToString("#,##0.00"))
                                    If DisplayVolume Then
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                    RefreshTextMatrix(intRow, 11, CDbl(.Value).ToString("#,##0"))
                                End With
                                If intIndex = 9 Then GoTo NitNoy
                            Next
                        ' The MAI list uses the identical N/A and underline rules for columns 3
                        ' and 4.
                        Case enumRankingType.MAIVolume, enumRankingType.MAIValue, enumRankingType.MAIGainer, enumRankingType.MAILoser
                            If oList.ListMAI.Count <= 0 Then GoTo NitNoy
                            For intIndex = 0 To oList.ListMAI.Count - 1
                                oMAI = oList.ListMAI.Item(intIndex)
                                intRow = intIndex + 2
                                With oMAI
                                    RefreshTextMatrix(intRow, 1, .Symbol)
                                    RefreshTextMatrix(intRow, 2, CDbl(.Last).ToString("#,##0.00"))
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        RefreshTextMatrix(intRow, 3, CDbl(.Chg).ToString("#,##0.00"))
                                        oGridList.TextUnderlineMatrix(intRow, 3) = True
                                    Else
                                        RefreshTextMatrix(intRow, 3, "N/A")
                                        oGridList.TextUnderlineMatrix(intRow, 3) = False
                                    End If
                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        RefreshTextMatrix(intRow, 4, CDbl(.PercentChg).ToString("#,##0.00"))
                                    Else
                                        RefreshTextMatrix(intRow, 4, "N/A")
                                    End If
                                    RefreshTextMatrix(intRow, 5, CDbl(.PercentMkt).ToString("#,##0.0000"))
                                    RefreshTextMatrix(intRow, 6, CDbl(.Open).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 7, CDbl(.High).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 8, CDbl(.Low).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 9, CDbl(.Prev).ToString("#,##0.00"))
                                    If DisplayVolume Then
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                    RefreshTextMatrix(intRow, 11, CDbl(.Value).ToString("#,##0"))
                                End With
                                If intIndex = 9 Then GoTo NitNoy
                            Next
                        ' Any Equity or Project ranking type not matched above reads
                        ' ListMainboard. A new type added to the enum lands here unless it is
                        ' given its own case.
                        Case Else
                            If oList.ListMainboard.Count <= 0 Then GoTo NitNoy
                            For intIndex = 0 To oList.ListMainboard.Count - 1
                                oMainboard = oList.ListMainboard.Item(intIndex)
                                intRow = intIndex + 2
                                With oMainboard
                                    RefreshTextMatrix(intRow, 1, .Symbol)
                                    RefreshTextMatrix(intRow, 2, CDbl(.Last).ToString("#,##0.00"))
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        RefreshTextMatrix(intRow, 3, CDbl(.Chg).ToString("#,##0.00"))
                                        oGridList.TextUnderlineMatrix(intRow, 3) = True
                                    Else
                                        RefreshTextMatrix(intRow, 3, "N/A")
                                        oGridList.TextUnderlineMatrix(intRow, 3) = False
                                    End If
                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        ' This is the only place the two groups differ. A Project
                                        ' ranking shows percent change to three decimals, so
                                        ' 1.23456 reads "1.235" instead of "1.23".
                                        If RankingGroup = enumRankingGroup.Project Then
                                            RefreshTextMatrix(intRow, 4, CDbl(.PercentChg).ToString("#,##0.000"))
                                        Else
                                            RefreshTextMatrix(intRow, 4, CDbl(.PercentChg).ToString("#,##0.00"))
                                        End If
                                    Else
                                        RefreshTextMatrix(intRow, 4, "N/A")
                                    End If
                                    RefreshTextMatrix(intRow, 5, CDbl(.PercentMkt).ToString("#,##0.0000"))
                                    RefreshTextMatrix(intRow, 6, CDbl(.Open).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 7, CDbl(.High).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 8, CDbl(.Low).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 9, CDbl(.Prev).ToString("#,##0.00"))
                                    If DisplayVolume Then
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume).ToString("#,##0"))
                                    Else
                                        RefreshTextMatrix(intRow, 10, CDbl(.Volume * .BoardLot).ToString("#,##0"))
                                    End If
                                    RefreshTextMatrix(intRow, 11, CDbl(.Value).ToString("#,##0"))
                                End With
                                If intIndex = 9 Then GoTo NitNoy
                            Next
                    End Select
' NitNoy sits at the end of the Equity/Project branch. Every GoTo NitNoy, from this branch or any
' other, lands here, and control then leaves the whole Select Case, so the label serves as the
' single early exit.
NitNoy:

                ' The Impact group puts the impact figure in column 2 and shifts the other
                ' columns. Last moves to 3, the change to 4, Prev to 5, Open, High and Low to 6
                ' through 8, and market share to 9.
                Case enumRankingGroup.Impact
                    If oList.ListImpact.Count <= 0 Then GoTo NitNoy
                    For intIndex = 0 To oList.ListImpact.Count - 1
                        ' oImpact, like the other item fields, is left holding the last row
                        ' written.
                        oImpact = oList.ListImpact.Item(intIndex)
                        intRow = intIndex + 2
                        With oImpact
                            RefreshTextMatrix(intRow, 1, .Symbol)
                            ' The impact figure keeps four decimals, the same as market share.
                            RefreshTextMatrix(intRow, 2, CDbl(.Impact).ToString("#,##0.0000"))
                            RefreshTextMatrix(intRow, 3, CDbl(.Last).ToString("#,##0.00"))
                            ' Here Prev is converted with CDbl before the comparison. Column 4
                            ' shows either the change or the percent change, depending on
                            ' ChgPChgImpactStyle, and only the Chg style underlines it.
                            If IsNumeric(.Chg) AndAlso CDbl(.Prev) > 0 Then
                                If ChgPChgImpactStyle = enumChgPChgStyle.Chg Then
                                    oGridList.TextUnderlineMatrix(intRow, 4) = True
                                    RefreshTextMatrix(intRow, 4, CDbl(.Chg).ToString("#,##0.00"))
                                Else
                                    oGridList.TextUnderlineMatrix(intRow, 4) = False
                                    RefreshTextMatrix(intRow, 4, CDbl(.PChg).ToString("#,##0.00"))
                                End If
                            Else
                                RefreshTextMatrix(intRow, 4, "N/A")
                                ' Even when the cell reads "N/A", the underline is set from the
                                ' style alone, so in Chg style an "N/A" cell is underlined.
                                If ChgPChgImpactStyle = enumChgPChgStyle.Chg Then
                                    oGridList.TextUnderlineMatrix(intRow, 4) = True
                                Else
                                    oGridList.TextUnderlineMatrix(intRow, 4) = False
                                End If
                            End If
                            RefreshTextMatrix(intRow, 5, CDbl(.Prev).ToString("#,##0.00"))
                            RefreshTextMatrix(intRow, 6, CDbl(.Open).ToString("#,##0.00"))
                            RefreshTextMatrix(intRow, 7, CDbl(.High).ToString("#,##0.00"))
                            RefreshTextMatrix(intRow, 8, CDbl(.Low).ToString("#,##0.00"))
                            RefreshTextMatrix(intRow, 9, CDbl(.PercentMkt).ToString("#,##0.0000"))
                            If DisplayVolume Then
                                RefreshTextMatrix(intRow, 10, CDbl(.Volume).ToString("#,##0"))
                            Else
                                ' Here the volume is converted to Double before it is multiplied
                                ' by BoardLot, whereas the market-list branches multiply first and
                                ' then convert.
                                RefreshTextMatrix(intRow, 10, (CDbl(.Volume) * .BoardLot).ToString("#,##0"))
                            End If
                            RefreshTextMatrix(intRow, 11, CDbl(.Value).ToString("#,##0"))
                        End With
                        ' The Impact list is capped at ten rows, the same as the equity lists.
                        If intIndex = 9 Then GoTo NitNoy
                    Next
                ' TFEX rankings are split by ranking type into futures, options and single-stock
                ' lists. A TFEX type outside the three cases writes nothing.
                Case enumRankingGroup.TFEX
                    Select Case m_RankingType
                        Case enumRankingType.TfexGainer, enumRankingType.TfexLoser, enumRankingType.TfexVolume, enumRankingType.TfexValue, enumRankingType.TfexOpenInt
                            If oList.ListTfex.Count <= 0 Then GoTo NitNoy
                            For intIndex = 0 To oList.ListTfex.Count - 1
                                ' Futures contracts are read from ListTfex.
                                oTfex = oList.ListTfex.Item(intIndex)
                                intRow = intIndex + 2
                                With oTfex
                                    RefreshTextMatrix(intRow, 1, .Symbol)
                                    ' Each contract carries its own StringFormat. It is stored in
                                    ' the grid's format matrix for the cell and is also used to
                                    ' render the text, so two contracts in the same column can
                                    ' show different numbers of decimals.
                                    oGridList.FormatStringMatrix(intRow, 2) = .StringFormat
                                    RefreshTextMatrix(intRow, 2, CDbl(.Last).ToString(.StringFormat))
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(intRow, 3) = .StringFormat
                                        RefreshTextMatrix(intRow, 3, CDbl(.Chg).ToString(.StringFormat))
                                        oGridList.TextUnderlineMatrix(intRow, 3) = True
                                    Else
                                        RefreshTextMatrix(intRow, 3, "N/A")
                                        oGridList.TextUnderlineMatrix(intRow, 3) = False
                                    End If
                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(intRow, 4) = .StringFormat
                                        RefreshTextMatrix(intRow, 4, CDbl(.PercentChg).ToString(.StringFormat))
                                    Else
                                        RefreshTextMatrix(intRow, 4, "N/A")
                                    End If
                                    ' Open, High, Low and Prev take the same per-contract format.
                                    ' In this layout Prev sits in column 8 and there is no
                                    ' market-share column.
                                    oGridList.FormatStringMatrix(intRow, 5) = .StringFormat
                                    oGridList.FormatStringMatrix(intRow, 6) = .StringFormat
                                    oGridList.FormatStringMatrix(intRow, 7) = .StringFormat
                                    oGridList.FormatStringMatrix(intRow, 8) = .StringFormat
                                    RefreshTextMatrix(intRow, 5, CDbl(.Open).ToString(.StringFormat))
                                    RefreshTextMatrix(intRow, 6, CDbl(.High).ToString(.StringFormat))
                                    RefreshTextMatrix(intRow, 7, CDbl(.Low).ToString(.StringFormat))
                                    RefreshTextMatrix(intRow, 8, CDbl(.Prev).ToString(.StringFormat))
                                    ' Column 9 formats Volume by calling its ToString directly,
                                    ' with no CDbl conversion, and it has no BoardLot or
                                    ' DisplayVolume handling.
                                    RefreshTextMatrix(intRow, 9, .Volume.ToString("#,##0"))
                                    ' Value gets two decimals only when its string form contains a
                                    ' dot, so 1234.5 shows as "1,234.50" and 1234 as "1,234". CStr
                                    ' renders the number under the current culture, so the test
                                    ' depends on that culture's decimal separator.
                                    If InStr(CStr(.Value), ".") > 0 Then
                                        RefreshTextMatrix(intRow, 10, Convert.ToDouble(.Value).ToString("#,##0.00"))
                                    Else
                                        RefreshTextMatrix(intRow, 10, Convert.ToDouble(.Value).ToString("#,##0"))
                                    End If
                                    ' Column 11 holds open interest, the last of the eleven
                                    ' columns.
                                    RefreshTextMatrix(intRow, 11, .OpenInt.ToString("#,##0"))
                                End With
                                If intIndex = 9 Then GoTo NitNoy
                            Next
                        ' The option list stores StringFormat in the format matrix just as the
                        ' futures list does. The cell text itself, however, is always written with
                        ' a fixed two-decimal pattern.
                        Case enumRankingType.TfexGainer_Option, enumRankingType.TfexLoser_Option, enumRankingType.TfexVolume_Option, enumRankingType.TfexValue_Option, enumRankingType.TfexOpenInt_Option
                            If oList.ListTfexOption.Count <= 0 Then GoTo NitNoy
                            For intIndex = 0 To oList.ListTfexOption.Count - 1
                                ' Option items come from ListTfexOption into the same local oTfex.
                                oTfex = oList.ListTfexOption.Item(intIndex)
                                intRow = intIndex + 2
                                With oTfex
                                    RefreshTextMatrix(intRow, 1, .Symbol)
                                    oGridList.FormatStringMatrix(intRow, 2) = .StringFormat
                                    RefreshTextMatrix(intRow, 2, CDbl(.Last).ToString("#,##0.00"))
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(intRow, 3) = .StringFormat
                                        RefreshTextMatrix(intRow, 3, CDbl(.Chg).ToString("#,##0.00"))
                                        oGridList.TextUnderlineMatrix(intRow, 3) = True
                                    Else
                                        RefreshTextMatrix(intRow, 3, "N/A")
                                        oGridList.TextUnderlineMatrix(intRow, 3) = False
                                    End If
                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(intRow, 4) = .StringFormat
                                        RefreshTextMatrix(intRow, 4, CDbl(.PercentChg).ToString("#,##0.00"))
                                    Else
                                        RefreshTextMatrix(intRow, 4, "N/A")
                                    End If
                                    oGridList.FormatStringMatrix(intRow, 5) = .StringFormat
                                    oGridList.FormatStringMatrix(intRow, 6) = .StringFormat
                                    oGridList.FormatStringMatrix(intRow, 7) = .StringFormat
                                    oGridList.FormatStringMatrix(intRow, 8) = .StringFormat
                                    RefreshTextMatrix(intRow, 5, CDbl(.Open).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 6, CDbl(.High).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 7, CDbl(.Low).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 8, CDbl(.Prev).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 9, .Volume.ToString("#,##0"))
                                    If InStr(CStr(.Value), ".") > 0 Then
                                        RefreshTextMatrix(intRow, 10, Convert.ToDouble(.Value).ToString("#,##0.00"))
                                    Else
                                        RefreshTextMatrix(intRow, 10, Convert.ToDouble(.Value).ToString("#,##0"))
                                    End If
                                    RefreshTextMatrix(intRow, 11, .OpenInt.ToString("#,##0"))
                                End With
                                If intIndex = 9 Then GoTo NitNoy
                            Next
                        ' Single-stock contracts follow the option handling: the per-contract
                        ' format is stored, and the text is written with two decimals.
                        Case enumRankingType.TfexGainer_SingleStk, enumRankingType.TfexLoser_SingleStk, enumRankingType.TfexVolume_SingleStk, enumRankingType.TfexValue_SingleStk, enumRankingType.TfexOpenInt_SingleStk
                            If oList.ListTfexSingleStk.Count <= 0 Then GoTo NitNoy
                            For intIndex = 0 To oList.ListTfexSingleStk.Count - 1
                                ' Single-stock items come from ListTfexSingleStk.
                                oTfex = oList.ListTfexSingleStk.Item(intIndex)
                                intRow = intIndex + 2
                                With oTfex
                                    RefreshTextMatrix(intRow, 1, .Symbol)
                                    oGridList.FormatStringMatrix(intRow, 2) = .StringFormat
                                    RefreshTextMatrix(intRow, 2, CDbl(.Last).ToString("#,##0.00"))
                                    If IsNumeric(.Chg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(intRow, 3) = .StringFormat
                                        RefreshTextMatrix(intRow, 3, CDbl(.Chg).ToString("#,##0.00"))
                                        oGridList.TextUnderlineMatrix(intRow, 3) = True
                                    Else
                                        RefreshTextMatrix(intRow, 3, "N/A")
                                        oGridList.TextUnderlineMatrix(intRow, 3) = False
                                    End If
                                    If IsNumeric(.PercentChg) AndAlso .Prev > 0 Then
                                        oGridList.FormatStringMatrix(intRow, 4) = .StringFormat
                                        RefreshTextMatrix(intRow, 4, CDbl(.PercentChg).ToString("#,##0.00"))
                                    Else
                                        RefreshTextMatrix(intRow, 4, "N/A")
                                    End If
                                    oGridList.FormatStringMatrix(intRow, 5) = .StringFormat
                                    oGridList.FormatStringMatrix(intRow, 6) = .StringFormat
                                    oGridList.FormatStringMatrix(intRow, 7) = .StringFormat
                                    oGridList.FormatStringMatrix(intRow, 8) = .StringFormat
                                    RefreshTextMatrix(intRow, 5, CDbl(.Open).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 6, CDbl(.High).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 7, CDbl(.Low).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 8, CDbl(.Prev).ToString("#,##0.00"))
                                    RefreshTextMatrix(intRow, 9, .Volume.ToString("#,##0"))
                                    If InStr(CStr(.Value), ".") > 0 Then
                                        RefreshTextMatrix(intRow, 10, Convert.ToDouble(.Value).ToString("#,##0.00"))
                                    Else
                                        RefreshTextMatrix(intRow, 10, Convert.ToDouble(.Value).ToString("#,##0"))
                                    End If
                                    RefreshTextMatrix(intRow, 11, .OpenInt.ToString("#,##0"))
                                End With
                                If intIndex = 9 Then GoTo NitNoy
                            Next
                    End Select
                ' Portfolio rows use an eight-column layout: portfolio price, change, percent
                ' change, High, Low, portfolio volume and time.
                Case enumRankingGroup.Portfolio
                    If oList.ListPO.Count <= 0 Then GoTo NitNoy
                    For intIndex = 0 To oList.ListPO.Count - 1
                        ' oPO keeps the last portfolio row written, the same as the other item
                        ' fields.
                        oPO = oList.ListPO.Item(intIndex)
                        intRow = intIndex + 2
                        With oPO
                            RefreshTextMatrix(intRow, 1, .Symbol)
                            ' PoPrice takes column 2, in place of Last.
                            RefreshTextMatrix(intRow, 2, CDbl(.PoPrice).ToString("#,##0.00"))
                            ' Unlike the market lists, there is no Prev check here, and a
                            ' non-numeric Chg is written as it stands rather than as "N/A". Column
                            ' 3 is underlined in both cases.
                            If IsNumeric(.Chg) Then
                                RefreshTextMatrix(intRow, 3, CDbl(.Chg).ToString("#,##0.00"))
                                oGridList.TextUnderlineMatrix(intRow, 3) = True
                            Else
                                RefreshTextMatrix(intRow, 3, .Chg)
                                oGridList.TextUnderlineMatrix(intRow, 3) = True
                            End If
                            ' Percent change likewise passes non-numeric text through unchanged.
                            If IsNumeric(.PercentChg) Then
                                RefreshTextMatrix(intRow, 4, CDbl(.PercentChg).ToString("#,##0.00"))
                            Else
                                RefreshTextMatrix(intRow, 4, .PercentChg)
                            End If
                            RefreshTextMatrix(intRow, 5, CDbl(.High).ToString("#,##0.00"))
                            RefreshTextMatrix(intRow, 6, CDbl(.Low).ToString("#,##0.00"))
                            ' The DisplayVolume rule applies here too, to POVol: a POVol of 20
                            ' with a BoardLot of 100 shows as "2,000" when it is off.
                            If DisplayVolume Then
                                RefreshTextMatrix(intRow, 7, CDbl(.POVol).ToString("#,##0"))
                            Else
                                RefreshTextMatrix(intRow, 7, (CDbl(.POVol) * .BoardLot).ToString("#,##0"))
                            End If
                            ' Time is written as received, with no formatting.
                            RefreshTextMatrix(intRow, 8, .Time)
                        End With
                        ' Portfolio allows twenty rows, indexes 0 to 19 on grid rows 2 to 21.
                        If intIndex = 19 Then GoTo NitNoy
                    Next
            End Select
        Catch ex As Exception
            ' Any failure, whether a bad CDbl conversion or a grid call, ends the update here.
            ' Rows already written stay, later rows are skipped, and the log entry carries this
            ' class's type name, obtained through reflection.
            Call AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

End Class
