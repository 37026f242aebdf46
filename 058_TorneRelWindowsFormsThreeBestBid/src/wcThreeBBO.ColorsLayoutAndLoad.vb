' Colours, aligns, sizes and loads the best bid/offer grid held in oGridList, keyed by row and
' column from 1. Colours are chosen by comparing prices from o3BBO with a reference price: the
' previous close or IPO price on the SET layout, and the prior settlement on the TFEX layout.
' Ceiling, floor and zero prices get fixed colours before any comparison. LoadControl runs the
' one-time setup in a set order: device context, table, alignment, colours, font, then column
' minimums measured from template text. InitialWordingPOPC and InitialDisplayATOATC parse
' pipe-delimited configuration strings into lookup dictionaries.
#Region "Option & Import"

Option Explicit On

Imports Newtonsoft.Json

Imports System.Math

Imports TorneRel.Libraries.StockGridView.StockGridList
Imports TorneRel.Libraries.StockGridView.StockBBOList
Imports TorneRel.Libraries.StockGridView.Enums
Imports TorneRel.Windows.Forms.ThreeBestBidOffer.mdlFunction
Imports TorneRel.Windows.Forms.ThreeBestBidOffer.Include
Imports TorneRel.Windows.Forms.ThreeBestBidOffer.EnvironmentTRS
Imports TorneRel.Libraries.WebService.HelperWebService
Imports TorneRel.Libraries.BroadcastMsg.UpdateStockData
Imports TorneRel.Libraries.EncryptCharacter.decryp
Imports System.Web


#End Region


Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl



#Region "Public Sub"

    ''' <summary>
    ''' Colours the projected-open cells. TFEX uses the fixed PO colour on cells (7,1) and (8,1).
    ''' SET writes (3,4) and (4,4) with a colour graded against BasePrice. No-change is used when PO
    ''' is non-numeric or zero, when BasePrice is zero, or when no symbol is loaded.
    ''' </summary>
    Private Sub SetPoColor()
        If m_BidOfferType = enumBidOfferType.BBOTfex Then
            RefreshFontColor(7, 1, m_PoColor)
            RefreshFontColor(8, 1, m_PoColor)

        ElseIf m_BidOfferType = enumBidOfferType.BBOSet Then
            Dim BaseColor As Color
            BaseColor = NoChgColor
            RefreshFontColor(3, 4, m_PoColor)

            If Not o3BBO Is Nothing AndAlso o3BBO.Symbol <> "" Then
                With o3BBO
                    If Not IsNumeric(.PO) OrElse .BasePrice = 0 OrElse CDbl(.PO) = 0 Then
                        BaseColor = NoChgColor
                    Else
                        ' Ceiling and floor are checked before the general comparison, so a PO at
                        ' either limit shows the limit colour rather than plain up or down.
                        If CDbl(.PO) = .Ceiling Then
                            BaseColor = CeilingColor
                        ElseIf CDbl(.PO) = .Floor Then
                            BaseColor = FloorColor
                        Else
                            BaseColor = GetCompareColor(CStr(.BasePrice), .PO)
                        End If
                    End If
                End With
                RefreshFontColor(3, 4, BaseColor)
                RefreshFontColor(4, 4, BaseColor)
            Else
                RefreshFontColor(3, 4, NoChgColor)
                RefreshFontColor(4, 4, NoChgColor)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Header backgrounds cover all eight columns of row 1. The TFEX layout also has header cells
    ''' at (5,1) and (5,2).
    ''' </summary>
    Private Sub SetHeaderBgColor()
        For i As Byte = 1 To 8
            oGridList.BackColorMatrix(1, i) = m_HeaderBgColor
        Next
        If m_BidOfferType = enumBidOfferType.BBOSet Then
        ElseIf m_BidOfferType = enumBidOfferType.BBOTfex Then
            oGridList.BackColorMatrix(5, 1) = m_HeaderBgColor
            oGridList.BackColorMatrix(5, 2) = m_HeaderBgColor
        Else
        End If
    End Sub
    ''' <summary>
    ''' Header fonts are applied to row 1, to (5,1) and (5,2), and to the row 11 label cells in
    ''' columns 1, 4 and 7, whatever the bid/offer type.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Dim i As Byte
        For i = 1 To 8
            RefreshFontColor(1, i, m_FontHeaderColor)
        Next
        RefreshFontColor(5, 1, m_FontHeaderColor)
        RefreshFontColor(5, 2, m_FontHeaderColor)
        RefreshFontColor(11, 1, m_FontHeaderColor)
        RefreshFontColor(11, 4, m_FontHeaderColor)
        RefreshFontColor(11, 7, m_FontHeaderColor)
    End Sub

    ''' <summary>
    ''' Rebuilds dictDisplayPOPC from entries shaped like "codes;wording", joined by "|", where
    ''' codes are comma-separated. For example, "A,B;open|C;close" maps A and B to "OPEN" and C to
    ''' "CLOSE".
    ''' </summary>
    Sub InitialWordingPOPC(ByVal strRet As String)
        Dim arrStr() As String
        Dim arrSubStr() As String
        Dim i As Integer
        Dim j As Integer
        Dim strWording As String, strPOPC As String
        Try
            ' Cleared first so a reload replaces the old mapping instead of merging into it.
            dictDisplayPOPC.Clear()
            If strRet <> "" Then
                arrStr = Split(strRet, "|")
                For i = 0 To UBound(arrStr)
                    If arrStr(i).Trim() <> "" Then
                        ' A non-blank entry with no ";" has no index 1, so it throws. The error
                        ' event is raised, and the dictionary keeps only the codes added before
                        ' that entry.
                        arrSubStr = Split(arrStr(i), ";")
                        strWording = arrSubStr(1).Trim.ToUpper
                        arrSubStr = Split(arrSubStr(0), ",")
                        For j = 0 To UBound(arrSubStr)
                            If arrSubStr(j).Trim <> "" Then
                                strPOPC = arrSubStr(j).Trim.ToUpper
                                ' When a code appears twice, the first wording wins; later
                                ' duplicates are ignored rather than throwing.
                                If Not dictDisplayPOPC.ContainsKey(strPOPC) Then
                                    dictDisplayPOPC.Add(strPOPC, strWording)
                                End If
                            End If
                        Next


                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialWordingPOPC ", ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds dictDisplayATOATC from entries shaped like "status;wording;bgFlag;clearFlag",
    ''' joined by "|". Each entry is keyed by its upper-cased market status.
    ''' </summary>
    Sub InitialDisplayATOATC(ByVal strRet As String)

        Dim arrStr() As String
        Dim arrSubStr() As String
        ' i is a Byte, so more than 255 entries overflow it. The Catch then reports the error and
        ' keeps the entries added so far.
        Dim i As Byte

        Dim clsItem As clsItemATOATCMP
        Try
            dictDisplayATOATC.Clear()
            If strRet <> "" Then
                arrStr = Split(strRet, "|")
                For i = 0 To arrStr.Length - 1
                    If arrStr(i).Trim() <> "" Then
                        arrSubStr = Split(arrStr(i), ";")
                        clsItem = New clsItemATOATCMP
                        clsItem.MarketStatus = arrSubStr(0).Trim.ToUpper
                        clsItem.Wording = arrSubStr(1).Trim.ToUpper
                        clsItem.ClearPOPC = False
                        ' The flag fields are optional, and each is true only when it trims to
                        ' "1". For example, "ATO;pre-open;1" gives DisplayBgColor True and
                        ' ClearPOPC False.
                        If arrSubStr.Length >= 4 Then
                            If arrSubStr(3) <> "" AndAlso arrSubStr(3).Trim.ToUpper() = "1" Then
                                clsItem.ClearPOPC = True
                            End If
                        End If
                        clsItem.DisplayBgColor = False
                        If arrSubStr.Length >= 3 Then
                            If arrSubStr(2) <> "" AndAlso arrSubStr(2).Trim.ToUpper() = "1" Then
                                clsItem.DisplayBgColor = True
                            End If
                        End If


                        ' Only the first entry for a market status is kept.
                        If Not dictDisplayATOATC.ContainsKey(clsItem.MarketStatus) Then
                            dictDisplayATOATC.Add(clsItem.MarketStatus, clsItem)
                        End If

                    End If
                Next
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub InitialDisplayATOATC ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sub-header backgrounds go on row 3 columns 1 to 4 and on rows 7 and 9 across all columns.
    ''' Row 5 columns 1 and 2 are included except on the TFEX layout, where SetHeaderBgColor gives
    ''' them the header colour. Row 11 gets the three label cells.
    ''' </summary>
    Private Sub SetSubHeaderBgColor()
        Dim j As Byte, i As Byte
        For j = 2 To 10
            For i = 1 To 8
                Select Case j
                    Case 3
                        If i <= 4 Then oGridList.BackColorMatrix(j, i) = m_SubHeaderBgColor
                    Case 5
                        If i = 1 OrElse i = 2 Then
                            If m_BidOfferType <> enumBidOfferType.BBOTfex Then
                                oGridList.BackColorMatrix(j, i) = m_SubHeaderBgColor
                                oGridList.BackColorMatrix(j, i) = m_SubHeaderBgColor
                            End If
                        End If
                    Case 7, 9
                        oGridList.BackColorMatrix(j, i) = m_SubHeaderBgColor
                End Select
            Next
        Next

        oGridList.BackColorMatrix(11, 1) = m_SubHeaderBgColor
        oGridList.BackColorMatrix(11, 4) = m_SubHeaderBgColor
        oGridList.BackColorMatrix(11, 7) = m_SubHeaderBgColor
    End Sub

    ''' <summary>
    ''' Recolours every price cell from the current o3BBO snapshot. It returns at once when no
    ''' snapshot exists. An exception in any step skips the remaining cells and raises SendErrorMsg.
    ''' </summary>
    Private Sub SetFontColor()
        Dim BaseColor As Color
        Try
            If o3BBO Is Nothing Then Exit Sub
            With o3BBO
                'last
                If .Last = 0 OrElse (.Prev = 0 AndAlso .IPO = 0) Then
                    BaseColor = m_NoChgColor
                ElseIf .Last = .Ceiling Then
                    BaseColor = m_CeilingColor
                ElseIf .Last = .Floor Then
                    BaseColor = m_FloorColor

                    'For IPO (prev , IPO)
                ElseIf m_BidOfferType = enumBidOfferType.BBOSet Then
                    If .Prev <> 0 Then
                        BaseColor = GetCompareColor(CStr(.Prev), CStr(CDbl(.Last)))
                    ElseIf .IPO <> 0 Then
                        BaseColor = GetCompareColor(CStr(.IPO), CStr(CDbl(.Last)))
                    Else
                        BaseColor = m_NoChgColor
                    End If
                Else
                    ' Any layout other than SET compares Last with the prior settlement.
                    BaseColor = GetCompareColor(CStr(CDbl(.PriorSettle)), CStr(CDbl(.Last)))
                End If

                RefreshFontColor(2, 1, BaseColor) ''last
                RefreshFontColor(2, 2, BaseColor) ''Trade


                'Chg
                If IsNumeric(.Chg) AndAlso .Prev = 0 AndAlso .IPO = 0 Then
                    RefreshFontColor(2, 3, m_NoChgColor)
                Else
                    RefreshFontColor(2, 3, GetCompareColor("0", .Chg))
                End If

                'PChg
                If IsNumeric(.PChg) AndAlso .Prev = 0 AndAlso .IPO = 0 Then
                    RefreshFontColor(2, 4, m_NoChgColor)
                Else
                    RefreshFontColor(2, 4, GetCompareColor("0", .PChg))
                End If


                'BBO------------------
                If Parameter >= 1 Then
                    RefreshFontColor(2, 6, GetCheckColorComplete(.Bid1)) ''Bid 
                    RefreshFontColor(2, 7, GetCheckColorComplete(.Off1)) ''Off 
                End If
                If Parameter >= 2 Then
                    RefreshFontColor(3, 7, GetCheckColorComplete(.Off2)) ''Off 
                    RefreshFontColor(3, 6, GetCheckColorComplete(.Bid2)) ''Bid 
                End If
                If Parameter >= 3 Then
                    RefreshFontColor(4, 7, GetCheckColorComplete(.Off3)) ''Off 
                    RefreshFontColor(4, 6, GetCheckColorComplete(.Bid3)) ''Bid 
                End If
                If Parameter >= 4 Then
                    RefreshFontColor(5, 6, GetCheckColorComplete(.Bid4)) ''Bid 
                    RefreshFontColor(5, 7, GetCheckColorComplete(.Off4)) ''Off 
                End If
                If Parameter >= 5 Then
                    RefreshFontColor(6, 7, GetCheckColorComplete(.Off5)) ''Off 
                    RefreshFontColor(6, 6, GetCheckColorComplete(.Bid5)) ''Bid 
                End If
                'BBO------------------

                'Stat------------------
                If BidOfferType = enumBidOfferType.BBOTfex Then
                    RefreshFontColor(9, 5, GetCheckColorComplete(.Open)) ''Open
                    RefreshFontColor(10, 5, GetCheckColorComplete(.Open)) ''Open
                Else
                    .SetDisplayOpenPrice(Me)
                End If

                RefreshFontColor(9, 6, GetCheckColorComplete(.High)) ''High
                RefreshFontColor(10, 6, GetCheckColorComplete(.High)) ''High 
                RefreshFontColor(9, 7, GetCheckColorComplete(.Low)) ''Low 
                RefreshFontColor(10, 7, GetCheckColorComplete(.Low)) ''Low 
                'Stat------------------

                If m_BidOfferType = enumBidOfferType.BBOTfex Then
                    'Settle
                    If .Settle = 0 Then
                        BaseColor = m_NoChgColor
                    ElseIf .Settle = .Ceiling Then
                        BaseColor = m_CeilingColor
                    ElseIf .Settle = .Floor Then
                        BaseColor = m_FloorColor
                    Else
                        BaseColor = GetCompareColor(CStr(CDbl(ChkVal(.PriorSettle))), CStr(CDbl(.Settle)))
                    End If

                    RefreshFontColor(3, 4, BaseColor)
                    RefreshFontColor(4, 4, BaseColor)

                    'UnderLyingLast
                    If .UnderLyingLast = 0 Then
                        BaseColor = m_NoChgColor
                    ElseIf .UnderLyingLast = .UnderLyingCeiling Then
                        BaseColor = m_CeilingColor
                    ElseIf .UnderLyingLast = .UnderLyingFloor Then
                        BaseColor = m_FloorColor
                    Else
                        BaseColor = GetCompareColor(CStr(CDbl(ChkVal(CStr(.UnderLyingPrev)))), CStr(.UnderLyingLast))
                    End If
                    RefreshFontColor(6, 1, BaseColor)

                    'UnderLyingchg
                    If IsNumeric(.UnderLyingPChg) Then
                        RefreshFontColor(6, 2, GetCompareColor("0", .UnderLyingPChg))
                    Else
                        RefreshFontColor(6, 2, m_NoChgColor)
                    End If

                    'Vol // OpenInt
                    RefreshFontColor(8, 1, m_VolumeColor)
                    RefreshFontColor(8, 2, m_VolumeColor)


                ElseIf m_BidOfferType = enumBidOfferType.BBOSet Then
                    '52wk High 
                    If .High52wk = 0 OrElse (.Prev = 0 AndAlso .IPO = 0) Then
                        BaseColor = m_NoChgColor
                    ElseIf .High52wk = .Ceiling Then
                        BaseColor = m_CeilingColor
                    ElseIf .High52wk = .Floor Then
                        BaseColor = m_FloorColor
                    Else
                        If .Prev <> 0 Then
                            BaseColor = GetCompareColor(CStr(.Prev), CStr(.High52wk))
                        ElseIf .IPO <> 0 Then
                            BaseColor = GetCompareColor(CStr(.IPO), CStr(.High52wk))
                        Else
                            BaseColor = GetCompareColor(CStr(.Prev), CStr(.High52wk))
                        End If
                    End If
                    RefreshFontColor(6, 1, BaseColor)
                    '52wk low 
                    If .Low52wk = 0 OrElse (.Prev = 0 AndAlso .IPO = 0) Then
                        BaseColor = m_NoChgColor
                    ElseIf .Low52wk = .Ceiling Then
                        BaseColor = m_CeilingColor
                    ElseIf .Low52wk = .Floor Then
                        BaseColor = m_FloorColor
                    Else
                        If .Prev <> 0 Then
                            BaseColor = GetCompareColor(CStr(.Prev), CStr(.Low52wk))
                        ElseIf .IPO <> 0 Then
                            BaseColor = GetCompareColor(CStr(.IPO), CStr(.Low52wk))
                        Else
                            BaseColor = GetCompareColor(CStr(.Prev), CStr(.Low52wk))
                        End If
                    End If
                    RefreshFontColor(6, 2, BaseColor)
                Else

                End If

                ' ETF symbols get the value colour on (3,2) and (4,2).
                If SymbolList <> "" AndAlso dictETFFunds.ContainsKey(SymbolList) Then
                    RefreshFontColor(3, 2, m_ValueColor)
                    RefreshFontColor(4, 2, m_ValueColor)
                End If
                ' These cells hold the ceiling and floor figures themselves, so they always carry
                ' the ceiling and floor colours.
                RefreshFontColor(9, 2, m_CeilingColor)
                RefreshFontColor(10, 2, m_CeilingColor)
                RefreshFontColor(9, 3, m_FloorColor)
                RefreshFontColor(10, 3, m_FloorColor)

                ' Runs last, so its colours win on shared cells. On SET it overwrites (3,4) and
                ' (4,4); on TFEX it sets (8,1) to the PO colour after the volume colour was
                ' applied.
                SetPoColor()


            End With
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetFontColor ", ex.Message)
        End Try

    End Sub

    ''=== Special for Bid,Offer
    Function GetCheckColorComplete(ByVal nValue As String) As Color
        ' The number of decimals is taken from Last. More than three digits after the point
        ' selects four decimals; anything else selects two. For example, Last "1.23456" gives
        ' "#,##0.0000" and Last "12.50" gives "#,##0.00".
        Dim nType As String = ""
        Try
            If nType = "" Then
                Dim ArrVals As String() = Nothing
                If Not o3BBO Is Nothing Then
                    ArrVals = o3BBO.Last.Split("."c)
                End If
                If ArrVals.Length > 1 AndAlso ArrVals(1).Length > 3 Then
                    nType = "#,##0.0000"
                Else
                    nType = "#,##0.00"
                End If
            End If
        Catch ex As Exception
            nType = "#,##0.00"
        End Try

        ' The value, ceiling and floor are compared at the same precision. At two decimals, a bid
        ' of 10.004 formats to 10.00 and matches a ceiling of 10.
        nValue = Format(CDbl(ChkVal(nValue)), nType)

        If CDbl(nValue) = 0 OrElse (m_BidOfferType = enumBidOfferType.BBOSet AndAlso Format(o3BBO.Prev, nType) = 0 AndAlso Format(o3BBO.IPO, nType) = 0) Then
            GetCheckColorComplete = m_NoChgColor
        ElseIf CDbl(nValue) = Format(o3BBO.Ceiling, nType) Then
            GetCheckColorComplete = m_CeilingColor
        ElseIf CDbl(nValue) = Format(o3BBO.Floor, nType) Then
            GetCheckColorComplete = m_FloorColor
        Else
            ' SET grades against Prev, then IPO. Other layouts grade against PriorSettle without
            ' rounding it.
            If m_BidOfferType = enumBidOfferType.BBOSet Then
                If Format(o3BBO.Prev, nType) <> 0 Then
                    GetCheckColorComplete = GetCompareColor(CStr(o3BBO.Prev), CStr(CDbl(nValue)))
                ElseIf Format(o3BBO.IPO, nType) <> 0 Then
                    GetCheckColorComplete = GetCompareColor(CStr(o3BBO.IPO), CStr(CDbl(nValue)))
                Else
                    GetCheckColorComplete = m_NoChgColor
                End If
            Else
                GetCheckColorComplete = GetCompareColor(o3BBO.PriorSettle, nValue)
            End If
        End If
    End Function

    ''' <summary>
    ''' Sets MiddleLeft on row 2 columns 2 to 8, row 3 columns 5 to 8, row 5 columns 3 to 8, and
    ''' rows 4, 6, 8 and 10 across all columns. Other rows keep their existing alignment.
    ''' </summary>
    Private Sub SetTextAlignMatrix()
        Try
            Dim i As Byte, j As Byte

            For i = 1 To 12
                Select Case i
                    Case 2 ''fix center
                        For j = 2 To 8
                            Me.oGridList.TextAlignMatrix(i, j) = enumTextAlign.MiddleLeft
                        Next
                    Case 3 ''fix right
                        For j = 5 To 8
                            Me.oGridList.TextAlignMatrix(i, j) = enumTextAlign.MiddleLeft
                        Next
                    Case 5 ''fix right
                        For j = 3 To 8
                            Me.oGridList.TextAlignMatrix(i, j) = enumTextAlign.MiddleLeft
                        Next

                    Case 4, 6, 8, 10 ''fix center
                        For j = 1 To 8
                            Me.oGridList.TextAlignMatrix(i, j) = enumTextAlign.MiddleLeft
                        Next
                End Select
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetTextAlignMatrix ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills sample strings, one per column, that act as width templates for SetMinColumnWidth.
    ''' Index 0 is not measured.
    ''' </summary>
    Private Sub SetArrTextColumn()
        Try
            arrTextColumn(0) = ""
            arrTextColumn(1) = "S50Z08"
            arrTextColumn(2) = "00,000"
            arrTextColumn(3) = "00,000"
            arrTextColumn(4) = "00,000"
            arrTextColumn(5) = "000.00"
            arrTextColumn(6) = "00,000"
            arrTextColumn(7) = "00.00"
            arrTextColumn(8) = "00,000.00"
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetArrTextColumn ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Measures each template plus "XX" of padding in the current font, so it needs gDC from GetDC
    ''' and must run after SetArrTextColumn. For example, a template 48.4 px wide is stored as 48.
    ''' </summary>
    Private Sub SetMinColumnWidth()
        Dim objFont As New System.Drawing.Font(m_FontName, m_FontSize)
        Dim Sz As SizeF
        Dim i As Byte
        Try
            For i = 1 To 8
                Sz = gDC.MeasureString(arrTextColumn(i) & "XX", objFont)
                arrMinWidthColumn(i) = Round(Sz.Width)
            Next
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetMinColumnWidth ", ex.Message)
        Finally
            ' The measuring font is created here, so it is disposed even when measuring fails.
            objFont.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Escape only hides the autocomplete box.
    ''' </summary>
    Public Sub OnEsc()
        Call VisibleComboBox()
    End Sub

    ''' <summary>
    ''' Despite its name, this only hides the autocomplete combo box when it is showing.
    ''' </summary>
    Private Sub VisibleComboBox()
        Try
            If ComboBox_AutoComplete.Visible Then
                ComboBox_AutoComplete.Visible = False
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub VisibleComboBox ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Showing, bringing to front and focusing happen only when the box is hidden, so a repeated
    ''' call does not steal focus again.
    ''' </summary>
    Private Sub ShowComboBox()
        Try
            If Not ComboBox_AutoComplete.Visible Then
                ComboBox_AutoComplete.Visible = True
                ComboBox_AutoComplete.BringToFront()
                ComboBox_AutoComplete.Focus()
            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ShowComboBox ", ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Recomputes the eight column widths after a size change. The autocomplete box is hidden
    ''' first, and the device context is refreshed before measuring.
    ''' </summary>
    Private Sub ResizePictureBox()
        Try

            VisibleComboBox()

            GetDC()
            Dim dblWidth As Double

            Dim j As Byte

            For j = 1 To 8
                ' dblColWidth is a percentage of the box width beside its vertical scroll bar. For
                ' example, 12.5 on 818 px (800 beside the bar) gives 100, which is raised to the
                ' column minimum if smaller.
                dblWidth = Round((dblColWidth * (PictureBox1.Width - oGridList.VScorllBar.Width) / 100))
                If dblWidth < arrMinWidthColumn(j) Then
                    dblWidth = arrMinWidthColumn(j)
                End If
                oGridList.ColumnWidth(j) = CInt(dblWidth)
                ' The open-price grid shares only the first two column widths, so it stays aligned
                ' with the main grid.
                If j <= 2 Then oGridListOpenPrice.ColumnWidth(j) = CInt(dblWidth)
            Next

            ' Re-initialised after resizing, so the open-price dialog timer follows the new
            ' layout.
            InitialTimerOpenPriceDialog()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub ResizePictureBox ", ex.Message)
        End Try

    End Sub
#End Region


    ''' <summary>
    ''' Performs the first-time setup, guarded by bLoaded. The Finally block runs on every call.
    ''' </summary>
    Sub LoadControl()

        Dim tmpIsDisplayPoTime As Boolean
        Try
            If Not bLoaded Then
                RaiseEvent GetDateTimeServer()

                btnOldSS.Visible = False 'Old SS Sure Streamer
                btnSSNew.Visible = False 'New SS Sure Streamer
                If KeyAuth.Trim.ToLower <> "98-sampleone".Trim.ToLower Then
                    If KeyAuth.Trim.ToLower = "98-sampletwo".Trim.ToLower Then
                    Else
                    End If
                End If
                ' GetDC must come before DrawTable and SetMinColumnWidth, which draw and measure
                ' with gDC.
                GetDC()
                DrawTable()
                SetTextAlignMatrix()

                '### Set default data ###   (Not need to Clear when PONG)

                SetBgColor()
                SetGridColor()
                SetFont()

                SetArrTextColumn()
                SetMinColumnWidth()

                initialAutoComplete()
                tmpIsDisplayPoTime = IsDisplayPoTime()
                If tmpIsDisplayPoTime <> bDisplayPoTime Then
                    bDisplayPoTime = tmpIsDisplayPoTime
                End If
                ' When PO time is displayed and PO volume is enabled, the style is forced to POVol
                ' before the style setters below apply it.
                If tmpIsDisplayPoTime AndAlso DisplayPOVol AndAlso ePOVolAccVolStyle <> enumPOVolAccVol.POVol Then ePOVolAccVolStyle = enumPOVolAccVol.POVol
                SetPoBgStyle()
                SetPOVolAccVolStyle()
                SetPOVolAccVolBgStyle()
                SetPremiumOrderBookStateStyle()

                ' The bid/offer type is set only when a symbol list is present; otherwise the
                ' current type is kept.
                If m_SymbolList <> "" Then
                    SetBidOfferType()
                End If
                ' Asks the host to start its TFEX data request, then resets FlagGetWs.
                RaiseEvent StartGetWs("", "TFEX")
                FlagGetWs = False

                ' The reply to this asynchronous request arrives later, outside this method.
                wsDesc.ReturnValueAsync(KeyAuth, "0046", "")
                GetWebServiceMarketStatus()

                '##### Ticker #####
                Call Set3BBOFormat()

            End If

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub LoadControl ", ex.Message)
        Finally
            ' bLoaded is set even when setup threw, so a failed first load is not retried. The
            ' refresh, combo hiding, timer and PO/PC display steps below run on every call.
            bLoaded = True
            PictureBox1.Refresh()
            Call VisibleComboBox()
            InitialTimerOpenPriceDialog()
            Call SetDisplayPOPC()
        End Try
    End Sub
End Class
