''' <summary>
''' Holds state and helpers that the rest of the program shares as module-level members, usable
''' without qualification anywhere in the project. Permission flags, symbol lists, index-naming
''' switches and the profile dictionary are public variables that any code can read or reassign, so
''' their values depend on what ran before. The c_ constants give each grid column a short name by
''' aliasing a member of idx. EncodeBlockSpecialChar trims text and hands it to CompressData with a
''' caller key, and UnCompressData reverses that with the same key; both use
''' Libraries.Compression.CompressString with UTF-8. Sort is a comparison for ordering clsTimeItem
''' lists.
''' </summary>
Module mdlFunctions
    ''' <summary>
    ''' These two flags have no initializer, so they start False. The two lists below start as
    ''' Nothing, so they must be assigned before any member such as Contains or Count is called on
    ''' them.
    ''' </summary>
    Public bIsPermissionSET As Boolean '//Full flag
    Public bIsPermissionTFEX As Boolean '//Full flag
    Public arrIsSETSymbols As List(Of String) '//Full flag
    Public arrIsTFEXSymbols As List(Of String) '//Full flag
    ''' <summary>
    ''' The three switches start False until something sets them at runtime, and each one pairs with
    ''' one of the display-name strings declared under it.
    ''' </summary>
    Public bIsSupportSETTHSIChangeName As Boolean = False '//จะรองรับการเปลี่ยนชื่อ SET และ SETHHSI ให้เป็น SETESG ใช่หรือไม่
    Public bIsSupportSET50FF As Boolean = False '//รองรับหุ้น SET50 Free Float หรือไม่
    Public bIsSupportSET100FF As Boolean = False '//รองรับหุ้น SET100 Free Float หรือไม่ 
    Public strSETTHSIUseName As String = "SETESG" '//ชื่อที่ใช้เรียก SET กับ SETHSI หลากรณีเปลี่ยนเป็น SETESG
    Public strSET50FFUseName As String = "SET50FF" '//ชื่อที่ใช้เรียก SET50 Free Float
    Public strSET100FFUseName As String = "SET100FF" '//ชื่อที่ใช้เรียก SET100 Free Float
    ''' <summary>
    ''' Created empty when the module loads, so it is not Nothing unless reassigned. Dictionary.Add
    ''' throws on a duplicate key, while assigning through the indexer replaces the existing
    ''' profile.
    ''' </summary>
    Public dictProfiles As Dictionary(Of String, clsProfile) = New Dictionary(Of String, clsProfile) 'Class contains items of User's profile information
    ''' <summary>
    ''' Unlike arrIsTFEXSymbols, this list is created empty at load, so it can be read or appended
    ''' to at once.
    ''' </summary>
    Public oListOfTFEXInterest As List(Of String) = New List(Of String)
    Public bSupportDisplay10BidOfferSET As Boolean = False 'ระบบรองรับการแสดงผล 10 Bid-Offer ของหลักทรัพย์ SET ปกติหรือไม่

    ' Grid column numbers of the row writer (clsSymbol): idx, column 0 being blank.
    Public Const c_52High As Integer = idx.High52wk
    Public Const c_52Low As Integer = idx.Low52wk
    Public Const c_AllInPremium_W As Integer = idx.AllInPremium_W
    Public Const c_Asset As Integer = idx.Asset
    Public Const c_Ato_Volume As Integer = idx.AtoCVol
    Public Const c_Avg As Integer = idx.Avg
    Public Const c_Bid As Integer = idx.Bid1
    Public Const c_Bid10 As Integer = idx.Bid10
    Public Const c_bid10_Volume As Integer = idx.BidVol10
    Public Const c_Bid1_Volume As Integer = idx.BidVol1
    Public Const c_bid2 As Integer = idx.Bid2
    Public Const c_Bid2_Volume As Integer = idx.BidVol2
    Public Const c_bid3 As Integer = idx.Bid3
    Public Const c_Bid3_Volume As Integer = idx.BidVol3
    Public Const c_Bid4 As Integer = idx.Bid4
    Public Const c_bid4_Volume As Integer = idx.BidVol4
    Public Const c_Bid5 As Integer = idx.Bid5
    Public Const c_bid5_Volume As Integer = idx.BidVol5
    Public Const c_Bid6 As Integer = idx.Bid6
    Public Const c_bid6_Volume As Integer = idx.BidVol6
    Public Const c_Bid7 As Integer = idx.Bid7
    Public Const c_bid7_Volume As Integer = idx.BidVol7
    Public Const c_Bid8 As Integer = idx.Bid8
    Public Const c_bid8_Volume As Integer = idx.BidVol8
    Public Const c_Bid9 As Integer = idx.Bid9
    Public Const c_bid9_Volume As Integer = idx.BidVol9
    Public Const c_BigLot As Integer = idx.BigLot
    Public Const c_BlackScholes_W As Integer = idx.BlackScholes_W
    Public Const c_BlockTrade As Integer = idx.BlockTrade
    Public Const c_BoardLot As Integer = idx.BoardLot
    Public Const c_Buy_Volume As Integer = idx.BuyVol
    Public Const c_Ceiling As Integer = idx.Ceiling
    Public Const c_ConverRatio_W As Integer = idx.ConverRatio_W
    ''' <summary>
    ''' The name differs from the idx member: the count column is idx.Secnum.
    ''' </summary>
    Public Const c_Count As Integer = idx.Secnum
    Public Const c_DE As Integer = idx.DE
    Public Const c_Deals As Integer = idx.Deals
    Public Const c_Delta_W As Integer = idx.Delta_W
    Public Const c_DeltaElaticity_W As Integer = idx.DeltaElaticity_W
    Public Const c_DiscountPremium As Integer = idx.DiscountPremium
    ''' <summary>
    ''' c_Div points at idx.DividendYield, while c_DividentYield_W further down points at the
    ''' separate idx.DividentYield_W, so the two spellings are different columns.
    ''' </summary>
    Public Const c_Div As Integer = idx.DividendYield
    Public Const c_DividentYield_W As Integer = idx.DividentYield_W
    Public Const c_EPS As Integer = idx.EPS
    Public Const c_ExcercisePrice_W As Integer = idx.ExcercisePrice_W
    Public Const c_ExcForeign As Integer = idx.ExcForeign
    Public Const c_ExpirDate_W As Integer = idx.ExpirDate_W
    Public Const c_FixedAssetTurnover As Integer = idx.FixedAssetTurnover
    Public Const c_Flag As Integer = idx.Flag
    Public Const c_Floor As Integer = idx.Floor
    Public Const c_Fluct As Integer = idx.PerFluct
    Public Const c_GearingRatio_W As Integer = idx.GearingRatio_W
    Public Const c_High As Integer = idx.High
    Public Const c_ImpactCost As Integer = idx.Impact
    Public Const c_Industry As Integer = idx.Industry
    Public Const c_InOutMoney_W As Integer = idx.InOutMoney_W
    Public Const c_InvertoryTurnover As Integer = idx.InventoryTurnover
    Public Const c_InvestmentCashFlow As Integer = idx.InvestmentCashFlow
    Public Const c_LastStkPrice_W As Integer = idx.LastStkPrice_W
    Public Const c_ListedShare As Integer = idx.ListedShare
    Public Const c_Low As Integer = idx.Low
    Public Const c_MarketCap As Integer = idx.MarketCap
    Public Const c_Multiplier As Integer = idx.Multiplier
    Public Const c_NoWarrant_W As Integer = idx.NoWarrant_W
    Public Const c_Off As Integer = idx.Off1
    Public Const c_off10 As Integer = idx.Off10
    Public Const c_off10_Volume As Integer = idx.OffVol10
    Public Const c_Off1_Volume As Integer = idx.OffVol1
    Public Const c_off2 As Integer = idx.Off2
    Public Const c_Off2_Volume As Integer = idx.OffVol2
    Public Const c_off3 As Integer = idx.Off3
    Public Const c_Off3_Volume As Integer = idx.OffVol3
    Public Const c_off4 As Integer = idx.Off4
    Public Const c_off4_Volume As Integer = idx.OffVol4
    Public Const c_off5 As Integer = idx.Off5
    Public Const c_off5_Volume As Integer = idx.OffVol5
    Public Const c_off6 As Integer = idx.Off6
    Public Const c_off6_Volume As Integer = idx.OffVol6
    Public Const c_off7 As Integer = idx.Off7
    Public Const c_off7_Volume As Integer = idx.OffVol7
    Public Const c_off8 As Integer = idx.Off8
    Public Const c_off8_Volume As Integer = idx.OffVol8
    Public Const c_off9 As Integer = idx.Off9
    Public Const c_off9_Volume As Integer = idx.OffVol9
    Public Const c_Open As Integer = idx.Open
    Public Const c_OpenInt As Integer = idx.OpenInt
    Public Const c_OperatingCashFlow As Integer = idx.OperatingCashFlow
    Public Const c_PBV As Integer = idx.PBV
    ''' <summary>
    ''' The change and price columns use names that differ from idx: c_pchg is idx.Chg, and c_Price
    ''' further down is idx.Last.
    ''' </summary>
    Public Const c_pchg As Integer = idx.Chg
    Public Const c_PE As Integer = idx.PE
    Public Const c_perAto_Volume As Integer = idx.PerAtoCVol
    Public Const c_perBuy_Volume As Integer = idx.PerBuyVol
    Public Const c_Perchg As Integer = idx.PerChg
    Public Const c_PerCompare As Integer = idx.PerCompare
    Public Const c_PerDiscountPremium As Integer = idx.PerDiscountPremium
    Public Const c_Period_W As Integer = idx.Period_W
    Public Const c_PerMarketValue As Integer = idx.PerMarket
    Public Const c_perSell_Volume As Integer = idx.PerSellVol
    Public Const c_PerSwing As Integer = idx.PerSwing
    Public Const c_PerYield As Integer = idx.PerYield
    Public Const c_po As Integer = idx.PO
    ''' <summary>
    ''' c_po_Volume and c_povolume both alias idx.POVolume, so either name addresses the same
    ''' column.
    ''' </summary>
    Public Const c_po_Volume As Integer = idx.POVolume
    Public Const c_povolume As Integer = idx.POVolume
    Public Const c_PremiumOnBS_W As Integer = idx.PremiumOnBS_W
    Public Const c_Prev As Integer = idx.Prev
    Public Const c_Price As Integer = idx.Last
    Public Const c_PriorClose_N As Integer = idx.PriorClose
    Public Const c_PriorSettle_N As Integer = idx.PriorSettle
    Public Const c_Sector As Integer = idx.Sector
    Public Const c_Sell_Volume As Integer = idx.SellVol
    Public Const c_Settle As Integer = idx.Settle
    Public Const c_Swing As Integer = idx.Swing
    Public Const c_Symbol As Integer = idx.Symbol
    Public Const c_Time As Integer = idx.Time
    Public Const c_TotalAssetTurnover As Integer = idx.TotalAssetTurnover
    Public Const c_Turnover_W As Integer = idx.Turnover_W
    ''' <summary>
    ''' c_Value and c_Volume map to the accumulated members idx.AccVal and idx.AccVol, not to a
    ''' per-trade value.
    ''' </summary>
    Public Const c_Value As Integer = idx.AccVal
    Public Const c_Volatility_W As Integer = idx.Volatility_W
    Public Const c_Volume As Integer = idx.AccVol
    ''' <summary>
    ''' Placeholder text kept as a constant so every caller shows the same not-available marker.
    ''' </summary>
    Public Const strMsgNA As String = "N/A"

    ''' <summary>
    ''' Non-numeric text, including Nothing and empty text, becomes "0". Numeric text is returned
    ''' unchanged.
    ''' </summary>
    Public Function ChkVal(ByVal Value As String) As String
        ' IsNumeric follows the current culture, so text such as " 1,234 " can pass and is
        ' returned with its spaces and separator intact. A caller that converts the result must
        ' allow for that, while "abc" simply becomes "0".
        If Not IsNumeric(Value) Then
            ChkVal = "0"
        Else
            ChkVal = Value
        End If
    End Function

    ''' <summary>
    ''' Nothing and whitespace-only input both return an empty string without calling the
    ''' compressor. Other text is trimmed before it is compressed.
    ''' </summary>
    Public Function EncodeBlockSpecialChar(ByVal strRet As String, ByVal strTempKey As String) As String
        If strRet Is Nothing Then
            strRet = ""
        End If
        ' Trimming before the empty test means whitespace-only text never reaches the compressor.
        ' It also means leading and trailing spaces are lost, so decompressing gives back the
        ' trimmed text, not the original.
        strRet = strRet.Trim
        If Not strRet = "" Then
            ' strTempKey becomes the passphrase, so the same key must later be given to
            ' UnCompressData to recover the text.
            strRet = CompressData(strRet, strTempKey)
        End If
        Return strRet
    End Function

    ''' <summary>
    ''' Private, so in this module it is reached only through EncodeBlockSpecialChar, which has
    ''' already trimmed the text and ruled out Nothing and empty input.
    ''' </summary>
    Private Function CompressData(ByVal Text As String, ByVal KeyCompress As String) As String
        Dim CompressString As Libraries.Compression.CompressString = Nothing
        Try
            ' Text is encoded as UTF-8 with the given passphrase. UnCompressData uses the same
            ' encoding, so the same passphrase must be passed to read the text back.
            CompressString = New Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            With CompressString
                .Passphrase = KeyCompress
                .UnCompressed = Text
                ' The encoded result is read from the Compressed property right after the
                ' passphrase and plain text are assigned, and a new CompressString is built on
                ' each call.
                Return .Compressed
            End With
        Catch ex As Exception
            ' Only the message is kept, behind a tag prefix; the original exception is not
            ' attached as the inner exception, unlike in Sort.
            Throw New Exception("[CompressData]" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The default passphrase is empty, which matches only text compressed with an empty key.
    ''' </summary>
    Public Function UnCompressData(ByVal Text As String, Optional ByVal strTempKeyAuth As String = "") As String
        Dim CompressString As Libraries.Compression.CompressString = Nothing
        Try
            CompressString = New Libraries.Compression.CompressString(System.Text.Encoding.GetEncoding("utf-8"))
            If strTempKeyAuth = "" Then
                CompressString.Passphrase = strTempKeyAuth
            Else
                CompressString.Passphrase = strTempKeyAuth
            End If
            ' This mirrors CompressData: the encoded text goes into Compressed and the plain text
            ' is read from UnCompressed. A wrong passphrase or malformed input surfaces as the
            ' wrapped exception below.
            CompressString.Compressed = Text
            Return CompressString.UnCompressed
        Catch ex As Exception
            Throw New Exception("[CompressData]" & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Orders time ranges by end time, then start time, in the form List.Sort takes as a
    ''' comparison. End times go through CDate, so they are compared as dates, not as text.
    ''' </summary>
    Function Sort(ByVal x As clsTimeItem, ByVal y As clsTimeItem) As Integer
        Try
            'end time compare
            Dim endDate1 As Date = CDate(x.EndTime)
            Dim endDate2 As Date = CDate(y.EndTime)

            ' Example: x ends at 10:00 and y at 09:30, so val is positive and x sorts after y.
            ' With both ending at 10:00, val is 0 and the start times decide.
            Dim val As Integer = endDate1.CompareTo(endDate2)

            If Not val = 0 Then
                Return val
            End If

            'start time compare
            Return x.StartTime.CompareTo(y.StartTime)
        Catch ex As Exception
            Throw New Exception("[Sort]" & ex.Message, ex)
        End Try
    End Function


End Module
