' Helpers for the wcPriceSETAdvance grid: they recolour groups of grid columns, stop a symbol from
' being added twice to the active page, and build quoted, comma-separated symbol and column lists.
' InitialColumnGetWs walks the grid's visible columns and maps each name through GetValueEnum. It
' asks ChkValueGetWsBySymbol whether the active page's DictColumnGetWS already holds that field
' for the symbol, and expands some columns into the supporting fields they depend on. All of this
' reads shared state in oPages.ActivePage and oGridList. Failures are raised as SendErrorMsg
' events instead of being thrown, so callers receive fallback values.
Imports System.Text
Imports TorneRel.Libraries.WebService
Imports TorneRel.Libraries.StockGridView

Partial Public Class wcPriceSETAdvance
    Inherits UserControl


#Region " ChangeColorChangedValue "
#End Region
#Region " Generic Function "
    ''' <summary>
    ''' Returns True when nSymbol is already a key of the active page's KeySymbol. In that case it
    ''' also raises an alert and moves ActiveSymbol back one row. It returns False when there is no
    ''' active page or the symbol is new.
    ''' </summary>
    Private Function CheckSymbolInPrice(ByVal nSymbol As String) As Boolean
        Try
            Dim bSymbolDuplicate As Boolean = False
            If oPages.ActivePage IsNot Nothing Then
                If oPages.ActivePage.KeySymbol.ContainsKey(nSymbol) = True Then
                    RaiseEvent SendAlertMsg("This symbol already exist in this page!")
                    Dim nActiveSymbol As Integer 'แก้ไข
                    ' Row numbers here are 1-based, matching the 1-to-Rows loops used elsewhere in
                    ' this class.
                    nActiveSymbol = CInt(oPages.ActiveSymbol.Row)
                    ' The selection wraps around. With 20 grid rows, an active row of 1 looks up
                    ' FindIndexOf(20), and an active row of 5 looks up FindIndexOf(4).
                    If nActiveSymbol = 1 Then
                        oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(oGridList.Rows) 'แก้ไข
                    Else
                        oPages.ActiveSymbol = oPages.ActivePage.FindIndexOf(nActiveSymbol - 1) 'แก้ไข
                    End If
                    bSymbolDuplicate = True
                End If
            End If
            Return bSymbolDuplicate
        Catch ex As Exception
            ' After the error event the function falls through without a Return, so VB gives the
            ' Boolean default False. The caller then treats the symbol as not duplicated.
            RaiseEvent SendErrorMsg("Function CheckSymbolInPrice ", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Every grid row gets m_DateTimeColor on its three time columns. Grid column indexes are the
    ''' ParamPriceSETAdvance value plus one, the same offset used by the other colour setters.
    ''' </summary>
    Private Sub SetDateTimeColor()
        For i As Integer = 1 To oGridList.Rows
            ' RefreshFontColor receives a row from 1 to oGridList.Rows and the enum value shifted
            ' by one. For example, an enum value of 7 paints grid column 8.
            RefreshFontColor(i, ParamPriceSETAdvance.Trandatetime + 1, m_DateTimeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.Lastuptime + 1, m_DateTimeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.LastTrantime + 1, m_DateTimeColor)
        Next
    End Sub
    ''' <summary>
    ''' Applies the volume colour to every volume-type column, including the bid/offer depth and
    ''' cumulative columns, in each row from 1 to oGridList.Rows.
    ''' </summary>
    Private Sub SetVolumeColor()
        For i = 1 To oGridList.Rows
            RefreshFontColor(i, ParamPriceSETAdvance.Volume_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.VolumeP_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SETVolume_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.AverageSETVolume_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SETBuyVol_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SETSellVol_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.OTCVol_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.ForeignVol_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.BuyVolume_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.BuyVolumeP_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SellVolume_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SellVolumeP_L + 1, m_VolumeColor)

            'Bid vol ,Offer vol 
            RefreshFontColor(i, ParamPriceSETAdvance.Bidvol3_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.Bidvol2_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.Bidvol1_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.Offervol1_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.Offervol2_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.Offervol3_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SumBid3Vol_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SumBid2Vol_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SumBid1Vol_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SumOffer1Vol_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SumOffer2Vol_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SumOffer3Vol_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SumBidVol_L + 1, m_VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SumOfferVol_L + 1, m_VolumeColor)

            RefreshFontColor(i, ParamPriceSETAdvance.POVolume_L + 1, m_VolumeColor)

            ' The three TFEX volume columns take their colour from VolumeColor, while the columns
            ' above use the m_VolumeColor field.
            RefreshFontColor(i, ParamPriceSETAdvance.TFEXVol_L + 1, VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.TFEXBuyVol_L + 1, VolumeColor)
            RefreshFontColor(i, ParamPriceSETAdvance.TFEXSellVol_L + 1, VolumeColor)
        Next
    End Sub
    ''' <summary>
    ''' Applies the value colour to turnover, dividend and value columns in every row. The first
    ''' nine columns use m_ValueColor; the guarded group below uses ValueColor.
    ''' </summary>
    Private Sub SetValueColor()
        For i As Integer = 1 To oGridList.Rows
            RefreshFontColor(i, ParamPriceSETAdvance.Value + 1, m_ValueColor)
            RefreshFontColor(i, ParamPriceSETAdvance.TFEXTurnover + 1, m_ValueColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SETTurnover + 1, m_ValueColor)
            RefreshFontColor(i, ParamPriceSETAdvance.PriceInBillion + 1, m_ValueColor)
            RefreshFontColor(i, ParamPriceSETAdvance.CurrentDividend + 1, m_ValueColor)
            RefreshFontColor(i, ParamPriceSETAdvance.SumCashDvd + 1, m_ValueColor)
            RefreshFontColor(i, ParamPriceSETAdvance.LastDvd + 1, m_ValueColor)
            RefreshFontColor(i, ParamPriceSETAdvance.DvdYield + 1, m_ValueColor)
            RefreshFontColor(i, ParamPriceSETAdvance.TotalValue + 1, m_ValueColor)

            ' Any exception in this group is swallowed. The remaining columns of the group are
            ' skipped for the current row only, and the loop carries on with the next row.
            Try
                RefreshFontColor(i, ParamPriceSETAdvance.Marketcap + 1, ValueColor)
                RefreshFontColor(i, ParamPriceSETAdvance.SumBid3Value_L + 1, ValueColor)
                RefreshFontColor(i, ParamPriceSETAdvance.SumBid2Value_L + 1, ValueColor)
                RefreshFontColor(i, ParamPriceSETAdvance.SumBid1Value_L + 1, ValueColor)
                RefreshFontColor(i, ParamPriceSETAdvance.SumOffer1Value_L + 1, ValueColor)
                RefreshFontColor(i, ParamPriceSETAdvance.SumOffer2Value_L + 1, ValueColor)
                RefreshFontColor(i, ParamPriceSETAdvance.SumOffer3Value_L + 1, ValueColor)
            Catch ex As Exception
                'do nothing
            End Try
        Next
    End Sub
#End Region

#Region "InitialString"
    ''' <summary>
    ''' Turns a ";"-separated symbol list into a quoted, comma-separated one. A symbol is kept only
    ''' if it is in arrIsSETSymbols with SET permission, or in arrIsTFEXSymbols with TFEX
    ''' permission. Any other symbol becomes an empty quoted entry, so the output always has one
    ''' entry per input item. For example, "AAA;BBB" where only AAA passes gives "'AAA',''".
    ''' </summary>
    Public Function InitialSymbolList(ByVal strListSymbol As String) As String
        Dim sb As New System.Text.StringBuilder
        Dim strUrlList As String = ""
        Dim strSplitList() As String = Nothing
        Dim strSymbol As String = ""
        Dim strLastList As String = ""
        Try
            ' An empty input still splits into one empty item, which yields "''". A Nothing input
            ' throws here, and the function then returns "" after the error event.
            strSplitList = strListSymbol.Split(";")
            For i = 0 To UBound(strSplitList)
                strLastList = ""
                ' The SET test is tried first. A symbol in both lists is kept if either one's
                ' permission flag is set.
                If arrIsSETSymbols.Contains(strSplitList(i)) = True AndAlso IsPermissionSET = True Then
                    strLastList = strSplitList(i)
                ElseIf arrIsTFEXSymbols.Contains(strSplitList(i)) = True AndAlso IsPermissionTFEX = True Then
                    strLastList = strSplitList(i)
                End If

                strSymbol = strLastList
                sb.Append(InitialString(strSymbol))
                sb.Append(",")
            Next
            ' Drops the trailing comma added after the last entry. The loop always runs at least
            ' once, so there is always a comma to remove.
            sb.Remove(sb.ToString.Length - 1, 1)
            strUrlList = sb.ToString
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function InitialSymbol ", ex.Message)
        End Try
        Return strUrlList
    End Function
    ''' <summary>
    ''' Wraps strInit in single quotes, for example "Bid" becomes "'Bid'". The value is not escaped,
    ''' so a quote inside strInit passes through unchanged. Appending Nothing adds no text, so
    ''' Nothing gives "''".
    ''' </summary>
    Public Function InitialString(ByVal strInit As String) As String
        Dim sb As New System.Text.StringBuilder
        Try
            sb.Append("'")
            sb.Append(strInit)
            sb.Append("'")
            sb.ToString()
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function InitialString ", ex.Message)
        End Try
        Return sb.ToString()
    End Function

#End Region

#Region " ChkColmn "
    ''' <summary>
    ''' Maps a grid column name to a ParamPriceSETAdvance value, returned as Object because no
    ''' return type is declared. strPOPC and "PC" both map to "PO", and strPOPC &amp; "Vol" maps to
    ''' "POVolume". The result is then parsed from GetNameEnumByColumn's name.
    ''' </summary>
    Private Function GetValueEnum(ByVal strNameColumn As String)
        Try
            ' These aliases must be rewritten before parsing, because the parse only accepts names
            ' that GetNameEnumByColumn turns into enum member names.
            If strNameColumn = strPOPC OrElse strNameColumn = "PC" Then
                strNameColumn = "PO"
            ElseIf strNameColumn = strPOPC & "Vol" Then
                strNameColumn = "POVolume"
            End If
            Return System.Enum.Parse(GetType(ParamPriceSETAdvance), GetNameEnumByColumn(strNameColumn))
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function GetValueEnum ", ex.Message)
        End Try
        ' Reached only after a failed lookup or parse, for example an unknown column name. The
        ' caller then receives an empty string instead of an enum value.
        Return ""
    End Function

    ''' <summary>
    ''' Returns True only when strNameCol equals one of the warrant (_W) columns listed here. It
    ''' returns False for any other value, or after an error.
    ''' </summary>
    Private Function ChkColWarrant(ByVal strNameCol) As Boolean
        Try
            Select Case (strNameCol)
                Case ParamPriceSETAdvance.LastStkPrice_W
                    Return True
                Case ParamPriceSETAdvance.ConverRatio_W
                    Return True
                Case ParamPriceSETAdvance.ExcercisePrice_W
                    Return True
                Case ParamPriceSETAdvance.ExpirDate_W
                    Return True
                Case ParamPriceSETAdvance.StrX_W
                    Return True
                Case ParamPriceSETAdvance.Turnover_W
                    Return True
                Case ParamPriceSETAdvance.NoWarrant_W
                    Return True
                Case ParamPriceSETAdvance.StrS_W
                    Return True
                Case ParamPriceSETAdvance.strW_W
                    Return True
                Case ParamPriceSETAdvance.PrevLastStkPrice_W
                    Return True
                Case ParamPriceSETAdvance.Period_W
                    Return True
                Case ParamPriceSETAdvance.Volatility_W
                    Return True
                Case ParamPriceSETAdvance.BlackScholes_W
                    Return True
                Case ParamPriceSETAdvance.AllInPremium_W
                    Return True
                Case ParamPriceSETAdvance.PremiumOnBS_W
                    Return True
                Case ParamPriceSETAdvance.GearingRatio_W
                    Return True
                Case ParamPriceSETAdvance.Delta_W
                    Return True
                Case ParamPriceSETAdvance.DeltaElaticity_W
                    Return True
                Case ParamPriceSETAdvance.InOutMoney_W
                    Return True
                Case ParamPriceSETAdvance.Nu_W
                    Return True
                Case ParamPriceSETAdvance.DividentYield_W
                    Return True
                Case ParamPriceSETAdvance.CeilingStk_W
                    Return True
                Case ParamPriceSETAdvance.FloorStk_W
                    Return True
            End Select
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function ChkColWarrant ", ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Decides whether strNameCol still has to be fetched for the active page. It returns True if
    ''' the page has no symbols. Otherwise it returns True if any non-empty symbol has no
    ''' DictColumnGetWS entry, lacks this column in its entry, or bCheckIsSelectOpenSymbol is set.
    ''' </summary>
    Private Function ChkValueGetWs(ByVal strNameCol As String) As Boolean
        Dim bGetColum As Boolean = False
        Try
            ' A missing ActivePage throws here. The function then returns False after raising the
            ' error event.
            If oPages.ActivePage.KeySymbol.Count > 0 Then
                For Each kv In oPages.ActivePage.KeySymbol.Keys
                    ' Rows whose symbol is empty are skipped, so a page made only of blank rows
                    ' returns False.
                    If oPages.ActivePage.Symbols(oPages.ActivePage.KeySymbol(kv)).Symbol <> "" Then
                        ' Setting bCheckIsSelectOpenSymbol forces a refetch for every non-empty
                        ' symbol, whatever DictColumnGetWS records.
                        If oPages.ActivePage.DictColumnGetWS.ContainsKey(kv) = False OrElse bCheckIsSelectOpenSymbol = True Then
                            bGetColum = True
                        Else
                            If oPages.ActivePage.DictColumnGetWS(kv).Contains(strNameCol) = False Then
                                bGetColum = True
                            End If
                        End If
                    End If
                Next
            Else
                Return True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function ChkValueGetWs ", ex.Message)
        End Try
        ' The loop never exits early. One symbol that needs the column is enough to make the
        ' result True. After an exception, the value gathered so far is returned.
        Return bGetColum
    End Function

    ''' <summary>
    ''' Single-symbol form of ChkValueGetWs. It returns True when the page has no symbols, when
    ''' strSymbol has no DictColumnGetWS entry, or when that entry lacks strNameCol. It returns
    ''' False when the column is already recorded, or after an error.
    ''' </summary>
    Private Function ChkValueGetWsBySymbol(ByVal strNameCol As String, ByVal strSymbol As String) As Boolean
        Dim bGetColum As Boolean = False
        Dim bGetCol As Boolean = True

        Try
            If oPages.ActivePage.KeySymbol.Count > 0 Then

                ' Checking ContainsKey first keeps the indexer in the Else branch from being used
                ' on a symbol with no entry.
                If bGetCol AndAlso oPages.ActivePage.DictColumnGetWS.ContainsKey(strSymbol) = False Then
                    bGetColum = True
                Else
                    If bGetCol AndAlso oPages.ActivePage.DictColumnGetWS(strSymbol).Contains(strNameCol) = False Then
                        bGetColum = True
                    End If
                End If
                bGetCol = True
                Return bGetColum
            Else
                Return True
            End If
        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function ChkValueGetWs ", ex.Message)
        End Try
        ' Reached only after an exception, for example when there is no active page. That case is
        ' reported as "nothing to fetch".
        Return False
    End Function

    ''' <summary>
    ''' Builds the quoted, comma-separated list of fields to request for strSymbol from the grid's
    ''' visible columns. Fields already recorded for the symbol are left out, and some columns are
    ''' replaced by the supporting fields they need. It returns "" when nothing remains, or after an
    ''' error.
    ''' </summary>
    Private Function InitialColumnGetWs(ByVal strSymbol As String) As String
        Dim sb As New StringBuilder()
        Dim strNameEnum As String = ""
        Dim strListColName As String = ""
        Try

            For Each col As clsColumn In oGridList.Columns
                ' GetValueEnum runs for every column, hidden ones included. A name it cannot map
                ' comes back as "".
                strNameEnum = GetValueEnum(col.Name)
                If col.Visible = True Then
                    ' The search includes the surrounding quotes so that one entry cannot match
                    ' inside a longer one, for example 'Bid' inside 'SumBid'. Each field therefore
                    ' appears at most once.
                    If sb.ToString.IndexOf("'" & strNameEnum & "'") = -1 Then
                        ' A symbol not yet on the active page needs every column. A symbol already
                        ' present gets only the columns ChkValueGetWsBySymbol reports as missing.
                        If (Not oPages.ActivePage.KeySymbol.ContainsKey(strSymbol) OrElse ChkValueGetWsBySymbol(strNameEnum, strSymbol)) Then

                            Select Case strNameEnum
                                ' These four columns are not appended themselves. Only
                                ' SETTurnover, LastTradeTime and Lastvalue are added, each one
                                ' only if absent and still needed for the symbol.
                                Case ParamPriceSETAdvance.Bid, ParamPriceSETAdvance.Ask, ParamPriceSETAdvance.BuyVolume, ParamPriceSETAdvance.SellVolume
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.SETTurnover & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.SETTurnover, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.SETTurnover))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.LastTradeTime & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.LastTradeTime, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.LastTradeTime))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.Lastvalue & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.Lastvalue, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.Lastvalue))
                                        sb.Append(",")
                                    End If
                                ' SumBid and SumOffer are both served by adding SumBidVolume and
                                ' SumOfferVolume, so a row showing both adds each field once.
                                Case ParamPriceSETAdvance.SumBid, ParamPriceSETAdvance.SumOffer
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.SumBidVolume & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.SumBidVolume, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.SumBidVolume))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.SumOfferVolume & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.SumOfferVolume, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.SumOfferVolume))
                                        sb.Append(",")
                                    End If
                                ' TotalValue adds OTCVol_L together with both sum volumes, not
                                ' TotalValue itself.
                                Case ParamPriceSETAdvance.TotalValue
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.OTCVol_L & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.OTCVol_L, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.OTCVol_L))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.SumBidVolume & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.SumBidVolume, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.SumBidVolume))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.SumOfferVolume & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.SumOfferVolume, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.SumOfferVolume))
                                        sb.Append(",")
                                    End If
                                ' CallDays is tested before the group below. Select Case takes the
                                ' first match, so CallDays adds TradeDays, strW, StrX, Period and
                                ' BlackScholes.
                                Case ParamPriceSETAdvance.CallDays
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.TradeDays & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.TradeDays, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.TradeDays))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.strW & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.strW, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.strW))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.StrX & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.StrX, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.StrX))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.Period & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.Period, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.Period))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.BlackScholes & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.BlackScholes, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.BlackScholes))
                                        sb.Append(",")
                                    End If
                                ' Every column in this group resolves to the same seven supporting
                                ' fields. A second column from the group therefore adds nothing
                                ' once the first has added them.
                                Case ParamPriceSETAdvance.Delta, ParamPriceSETAdvance.PremiumOnBS, ParamPriceSETAdvance.Period, ParamPriceSETAdvance.Nu, ParamPriceSETAdvance.DividentYield, ParamPriceSETAdvance.BlackScholes, ParamPriceSETAdvance.Volatility, ParamPriceSETAdvance.InOutMoney, ParamPriceSETAdvance.PutDays, ParamPriceSETAdvance.StrX, ParamPriceSETAdvance.CeilingStk, ParamPriceSETAdvance.AllInPremium, ParamPriceSETAdvance.DeltaElaticity, ParamPriceSETAdvance.GearingRatio, ParamPriceSETAdvance.FloorStk
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.StrX & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.StrX, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.StrX))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.Period & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.Period, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.Period))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.BlackScholes & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.BlackScholes, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.BlackScholes))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.Volatility & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.Volatility, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.Volatility))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.GearingRatio & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.GearingRatio, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.GearingRatio))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.CeilingStk & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.CeilingStk, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.CeilingStk))
                                        sb.Append(",")
                                    End If
                                    If sb.ToString.IndexOf("'" & ParamPriceSETAdvance.FloorStk & "'") = -1 AndAlso ChkValueGetWsBySymbol(ParamPriceSETAdvance.FloorStk, strSymbol) = True Then
                                        sb.Append(InitialString(ParamPriceSETAdvance.FloorStk))
                                        sb.Append(",")
                                    End If
                                ' Any other column is requested under its own value, after the
                                ' visibility, duplicate and already-fetched checks above.
                                Case Else
                                    sb.Append(InitialString(strNameEnum))
                                    sb.Append(",")
                            End Select


                        End If
                    End If
                End If
            Next
            ' No visible column needed fetching, so "" is returned before the trailing comma is
            ' stripped.
            If sb.ToString = "" Then
                Return ""
            End If
            ' Removes the trailing comma. For example, a plain column X followed by SumBid ends as
            ' entries for X, SumBidVolume and SumOfferVolume.
            sb.Remove(sb.ToString.Length - 1, 1)

            strListColName = sb.ToString

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Function InitialSymbol ", ex.Message)
        End Try
        ' strListColName is assigned only after the list has been built, so an exception partway
        ' through returns "".
        Return strListColName
    End Function

#End Region
End Class
