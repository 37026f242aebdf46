' Runs a local TCP server (the IPWorks Ipdaemons component) that feeds spreadsheet clients with
' live market data. A client sends a ";"-separated list of symbols and "%"-prefixed graph names.
' OnDataIn queues the symbols, and a one-second timer sends the queue as one asynchronous
' web-service call. The reply supplies the field-name tables and an initial snapshot, which goes
' to every connection, and it registers the symbols in ListCurrentSymbol. From then on RecieveTEXT
' turns each broadcast message for a registered symbol into a "SYMBOL#name=value;..." line, using
' the enums as positions in those tables, and writes it to every open connection. doGetWS keeps at
' most one web-service request in flight at a time.
Imports System.Data.SqlClient
Imports System.Reflection
Imports TorneRel.Libraries
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService
''' <summary>
''' One instance serves all connected spreadsheet clients: every pushed line goes to each ID in
''' ListOfConnection, and the symbol and graph lists are shared by all clients rather than kept per
''' connection.
''' </summary>
Public Class clsIpdamons
    ''' <summary>
    ''' TCP server component; its events OnConnected, OnDataIn and OnDisconnected drive the
    ''' connection list and the request queue, and DataToSend and SendLine write to one connection
    ''' ID at a time.
    ''' </summary>
    Public WithEvents Ipdaemons1 As New nsoftware.IPWorksSSL.Ipdaemons
    ''' <summary>
    ''' IDs of currently open connections: added in OnConnected, removed in OnDisconnected, and
    ''' looped over for every outgoing line. It is created in the constructor before listening
    ''' starts, so no connection event can find it Nothing.
    ''' </summary>
    Dim ListOfConnection As List(Of Integer)
    ''' <summary>
    ''' Symbols the web service has confirmed in a reply; RecieveTEXT pushes a message only when its
    ''' symbol (or "SET", "MAI", "SET50", "SET100") is in this list. It is cleared whenever any
    ''' client disconnects.
    ''' </summary>
    Dim ListCurrentSymbol As New List(Of String)
    Dim ListCurrentSymbolByConID As New Dictionary(Of Integer, List(Of String))
    ''' <summary>
    ''' Last market status text taken from dictMarketStatus by a "3I" message; "38" messages append
    ''' it only once it is non-empty.
    ''' </summary>
    Dim strStatusTFEX As String
#Region "Declared Realtime Array"
    ''' <summary>
    ''' Each enum value is a position in the matching ";"-separated list of field names that the web
    ''' service returns. RecieveTEXT uses that name as the key in "name=value" pairs, so a value
    ''' must match the server's order, not the meaning of the member name.
    ''' </summary>
    Public Enum RTDMAIIndex
        [Index] = 0
        Chg = 1
        PCHG = 2
        AccVal = 3
        TotalTrade = 4
        AccVol = 5
        AdvancesStockVol = 6
        DeclinesStockVol = 7
        NoChgStockVol = 8
        AdvancesStock = 9
        DeclinesStock = 10
        NoChgStock = 11
        S50Index = 12
        MarketID = 13
        Filter = 14
        Timestamp = 15
    End Enum
    ''' <summary>
    ''' Positions in strSET100IndexRealtime, filled from segment 3 of the web-service configuration.
    ''' </summary>
    Public Enum RTDSET100Index
        Timestamp = 0
        [Index] = 1
        AccVol = 2
        Chg = 3
        PCHG = 4
        AccVal = 5
    End Enum
    ''' <summary>
    ''' Positions in strSET50IndexRealtime, filled from segment 2 of the web-service configuration;
    ''' same layout as RTDSET100Index.
    ''' </summary>
    Public Enum RTDSET50Index
        Timestamp = 0
        [Index] = 1
        AccVol = 2
        Chg = 3
        PCHG = 4
        AccVal = 5
    End Enum
    ''' <summary>
    ''' Positions in strSETIndexRealtime, filled from segment 1 of the configuration; same layout as
    ''' RTDMAIIndex, which indexes segment 4.
    ''' </summary>
    Public Enum RTDSETIndex
        [Index] = 0
        Chg = 1
        PCHG = 2
        AccVal = 3
        TotalTrade = 4
        AccVol = 5
        AdvancesStockVol = 6
        DeclinesStockVol = 7
        NoChgStockVol = 8
        AdvancesStock = 9
        DeclinesStock = 10
        NoChgStock = 11
        S50Index = 12
        MarketID = 13
        Filter = 14
        Timestamp = 15
    End Enum
    ''' <summary>
    ''' Positions in arrIndustryRealtime (segment 8); "IV" and "IVV" messages use Index, Chg,
    ''' AccVol, AccVal and Time.
    ''' </summary>
    Public Enum RTDIndustryIndex
        Symbol = 0
        Prev = 1
        [Index] = 2
        Time = 3
        AccVol = 4
        AccVal = 5
        Chg = 6
        PChg = 7
    End Enum
    ''' <summary>
    ''' Positions in arrSectorRealtime (segment 7); "SI" writes Index and Chg, "SIV" writes AccVol
    ''' and AccVal.
    ''' </summary>
    Public Enum RTDSectorIndex
        Sector = 0
        [Index] = 1
        Chg = 2
        PChg = 3
        Prev = 4
        BroadcastIndex = 5
        PE = 6
        PBV = 7
        PE_PBVTime = 8
        AccVol = 9
        AccVal = 10
    End Enum
    ''' <summary>
    ''' Positions in strSymbolSETRealtime (segment 0), the field names for single stock quotes used
    ''' by the "LE", "TPB", "TPS", "AP" and "PO" messages. The values run without a gap from 0 to
    ''' 53, so inserting a member shifts every later name.
    ''' </summary>
    Public Enum RTDBidOffer
        Symbol = 0
        Last = 1
        AccVol = 2
        High = 3
        Low = 4
        TimeStamp = 5
        AccVal = 6
        Open = 7
        Close = 8
        Chg = 9
        PChg = 10
        PMkt = 11
        Secnum = 12
        BuyVol = 13
        SellVol = 14
        Avg = 15
        Bid1 = 16
        BidVol1 = 17
        Bid2 = 18
        BidVol2 = 19
        Bid3 = 20
        BidVol3 = 21
        Off1 = 22
        OffVol1 = 23
        Off2 = 24
        OffVol2 = 25
        Off3 = 26
        OffVol3 = 27
        Biglot = 28
        Ceiling = 29
        Floor = 30
        Premium = 31
        Sign = 32
        Secnum2 = 33
        Boardlot = 34
        POCPrice = 35
        ComID = 36
        LastForeign = 37
        High52wk = 38
        Low52wk = 39
        Bid4 = 40
        BidVol4 = 41
        Off4 = 42
        OffVol4 = 43

        Bid5 = 44
        BidVol5 = 45
        Off5 = 46
        OffVol5 = 47
'Smart Portal Brocast programing
        LastStockPrice = 48
        ConversionRatio = 49
        ExcercisePrice = 50
        MaxPOTimestamp = 51
        POCTimestamp = 52
        POCVol = 53
    End Enum
    ''' <summary>
    ''' Positions in strTFEXRealtime (segment 5), used by the "3S", "3P", "3H" and "3N" messages.
    ''' Bid and ask volumes come before their prices here, unlike RTDBidOffer.
    ''' </summary>
    Public Enum RTDTFEX
        symbol = 0
        Last = 1
        Chg = 2
        PChg = 3
        BidVol1 = 4
        Bid1 = 5
        BidVol2 = 6
        Bid2 = 7
        BidVol3 = 8
        Bid3 = 9
        AskVol1 = 10
        Ask1 = 11
        AskVol2 = 12
        Ask2 = 13
        AskVol3 = 14
        Ask3 = 15
        AccVol = 16
        AccVal = 17
        OpenInterest = 18
        PriorSettle = 19
        Settle = 20
        Timestamp = 21
        Open = 22
        High = 23
        Low = 24
        Close = 25
        Avg = 26
        LastTrade = 27
        Deals = 28
        BuyVol = 29
        SellVol = 30
        Ceiling = 31
        Floor = 32
        POCPrice = 33
        LastUnderLying = 34
        PChgUnderLying = 35
        PrevUnderLying = 36
        CeilingUnderLying = 37
        FloorUnderLying = 38
        BidVol4 = 39
        Bid4 = 40
        BidVol5 = 41
        Bid5 = 42
        AskVol4 = 43
        Ask4 = 44
        AskVol5 = 45
        Ask5 = 46
        Multiplier = 47
        MaxPOCTimeStamp = 48
        POCTimeStamp = 49
        BlockTrade = 50
    End Enum
    ''' <summary>
    ''' Positions in strTFEXConRealtime (segment 6), used by the "38" and "3I" status messages.
    ''' </summary>
    Public Enum RTDTFEXCon
        TOTALDEAL = 0
        TOTALVOLUME = 1
        OPENINTEREST = 2
        TIMESTAMP = 3
        STATUSMARKET = 4
    End Enum
    ''' <summary>
    ''' Positions in arrForeignRealtime (segment 9), shared by the "FRIDX", "FOREX" and "COMMOD"
    ''' messages.
    ''' </summary>
    Public Enum RTDForeign
        Symbol = 0
        Prev = 1
        Open = 2
        High = 3
        Low = 4
        Close = 5
        Chg = 6
        PChg = 7
        EndOfDay = 8
        EngName = 9
        Reference = 10
    End Enum
#End Region

#Region "Los to Excel"
    ''' <summary>
    ''' The field-name tables stay Nothing until the first web-service reply; they are filled once,
    ''' in wsGetValueExcel_ReturnValueCompleted, by splitting each "|" segment on ";". RecieveTEXT
    ''' checks only this first table before using the rest.
    ''' </summary>
    Dim strSymbolSETRealtime() As String = Nothing
    Dim strSETIndexRealtime() As String = Nothing
    Dim strSET50IndexRealtime() As String = Nothing
    Dim strSET100IndexRealtime() As String = Nothing
    Dim strMAIRealtime() As String = Nothing
    Dim strTFEXRealtime() As String = Nothing
    Dim strTFEXConRealtime() As String = Nothing
    Dim arrSectorRealtime() As String
    Dim arrIndustryRealtime() As String
    Dim arrForeignRealtime() As String
    ''' <summary>
    ''' Converts one broadcast message into one output line, or for sector, industry and status
    ''' messages one line per subscribed symbol, and writes it to every connection. Single-line
    ''' cases only set strMessageOutput and leave sending to the shared block at the end. Loop cases
    ''' send inside their loop and reset strMessageOutput, so the end block sends nothing for them.
    ''' Any exception, including a non-numeric field reaching an arithmetic step, is logged and
    ''' nothing further is sent for that message.
    ''' </summary>
    Public Sub RecieveTEXT(oMsg As BroadcastMsg.Message, ByVal Symbol As String)
        Try
            ' Nothing is sent before the first web-service reply has loaded the field-name tables,
            ' because every case indexes into them.
            If Not strSymbolSETRealtime Is Nothing Then
                Dim strMessageOutput As String = ""
                Select Case oMsg.MsgType
                    ' Last-trade update for a stock. Prices get two decimals and volumes and
                    ' values none, with a leading zero kept (TriState.True), and grouping follows
                    ' the regional settings. For example, a LAST of 1234.5 is written as 1,234.50
                    ' on a comma-grouping system.
                    Case "LE"
                        If ListCurrentSymbol.Contains(Symbol) Then
                            ' The "%CHG" key is literal rather than taken from the table, so its
                            ' name does not depend on the server configuration.
                            strMessageOutput = Symbol & "#" & strSymbolSETRealtime(RTDBidOffer.Last) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_LE.LAST), 2, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.Chg) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_LE.CHANGE), 2, TriState.True) & ";%CHG=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_LE.PCT_CHANGE), 2, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.TimeStamp) & "=" & oMsg.GetValue(BroadcastMsg.Message.SET_LE.TIME) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.AccVal) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_LE.ACCVAL), 0, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.AccVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_LE.ACCVOL), 0, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.BuyVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_LE.BUY_VOL), 0, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.SellVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_LE.SELL_VOL), 0, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.High) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_LE.HIGH), 2, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.Low) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_LE.LOW), 2, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.Open) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_LE.OPEN), 2, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.PMkt) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_LE.PMKT), 2, TriState.True)
                        End If
                    ' Best-bid levels 1 to 5: all five prices first, then all five volumes, each
                    ' under the bid name from the table.
                    Case "TPB"
                        If ListCurrentSymbol.Contains(Symbol) Then
                            strMessageOutput = Symbol & "#" & strSymbolSETRealtime(RTDBidOffer.Bid1) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPB.P1), 2, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.Bid2) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPB.P2), 2, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.Bid3) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPB.P3), 2, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.Bid4) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPB.P4), 2, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.Bid5) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPB.P5), 2, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.BidVol1) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPB.V1), 0, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.BidVol2) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPB.V2), 0, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.BidVol3) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPB.V3), 0, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.BidVol4) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPB.V4), 0, TriState.True) & ";" &
                                        strSymbolSETRealtime(RTDBidOffer.BidVol5) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPB.V5), 0, TriState.True)
                        End If
                    ' Best-offer levels 1 to 5, in the same price-then-volume order as "TPB" but
                    ' under the offer names.
                    Case "TPS"
                        If ListCurrentSymbol.Contains(Symbol) Then
                            strMessageOutput = Symbol & "#" & strSymbolSETRealtime(RTDBidOffer.Off1) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPS.P1), 2, TriState.True) & ";" &
                                            strSymbolSETRealtime(RTDBidOffer.Off2) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPS.P2), 2, TriState.True) & ";" &
                                            strSymbolSETRealtime(RTDBidOffer.Off3) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPS.P3), 2, TriState.True) & ";" &
                                            strSymbolSETRealtime(RTDBidOffer.Off4) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPS.P4), 2, TriState.True) & ";" &
                                            strSymbolSETRealtime(RTDBidOffer.Off5) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPS.P5), 2, TriState.True) & ";" &
                                            strSymbolSETRealtime(RTDBidOffer.OffVol1) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPS.V1), 0, TriState.True) & ";" &
                                            strSymbolSETRealtime(RTDBidOffer.OffVol2) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPS.V2), 0, TriState.True) & ";" &
                                            strSymbolSETRealtime(RTDBidOffer.OffVol3) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPS.V3), 0, TriState.True) & ";" &
                                            strSymbolSETRealtime(RTDBidOffer.OffVol4) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPS.V4), 0, TriState.True) & ";" &
                                            strSymbolSETRealtime(RTDBidOffer.OffVol5) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_TPS.V5), 0, TriState.True)
                        End If
                    ' Sends only the average field, filled from the message's ACCVAL field with
                    ' two decimals.
                    Case "AP"
                        If ListCurrentSymbol.Contains(Symbol) Then
                            strMessageOutput = Symbol & "#" & strSymbolSETRealtime(RTDBidOffer.Avg) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_AP.ACCVAL), 2, TriState.True)
                        End If
                    Case "PO" 'POC
                        If ListCurrentSymbol.Contains(Symbol) Then
                            ' The POC timestamp joins today's local date (yyyy-MM-dd) with only
                            ' the HH:mm:ss part of POC_TIME, so a time that cannot be read as a
                            ' date throws and the whole message is dropped.
                            strMessageOutput = Symbol & "#" & strSymbolSETRealtime(RTDBidOffer.POCPrice) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_PO.POC_PRICE), 2, TriState.True) & ";" &
                                                strSymbolSETRealtime(RTDBidOffer.POCVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_PO.POC_VOL), 0, TriState.True) & ";" &
                                                strSymbolSETRealtime(RTDBidOffer.POCTimestamp) & "=" & Now.ToString("yyyy-MM-dd") & " " & CDate(oMsg.GetValue(BroadcastMsg.Message.SET_PO.POC_TIME)).ToString("HH:mm:ss")
                        End If
                    ' SET index update, sent under the fixed key "SET" rather than the Symbol
                    ' parameter. It is pushed only if a client asked for "SET".
                    Case "IU"  'SETIndex
                        If ListCurrentSymbol.Contains("SET") Then
                            ' AccVal is divided by 1000 before formatting: an ACCVAL of 45678901
                            ' becomes 45,678.90. HIGH, LOW and %CHG use literal keys.
                            strMessageOutput = "SET#" & strSETIndexRealtime(RTDSETIndex.Index) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.VALUE), 2, TriState.True) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.AdvancesStock) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.SECUP), 0, TriState.True) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.Chg) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.CHG), 2, TriState.True) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.DeclinesStock) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.SECDOWN), 0, TriState.True) & ";LOW=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.LOW), 2, TriState.True) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.NoChgStock) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.SECNOCHG), 0, TriState.True) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.NoChgStockVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.VOLNOCHG), 0, TriState.True) & ";%CHG=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.PCT_CHG), 2, TriState.True) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.S50Index) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.S50_INDEX_VALUE), 2, TriState.True) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.Timestamp) & "=" & oMsg.GetValue(BroadcastMsg.Message.SET_IU.TIME) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.AccVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.ACCVOL), 0, TriState.True) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.TotalTrade) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.NUMTRADE), 0, TriState.True) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.AccVal) & "=" & (CDbl(oMsg.GetValue(BroadcastMsg.Message.SET_IU.ACCVAL)) / 1000).ToString("#,##0.00") & ";HIGH=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.HIGH), 2, TriState.True) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.AdvancesStockVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.VOLUP), 0, TriState.True) & ";" &
                                         strSETIndexRealtime(RTDSETIndex.DeclinesStockVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IU.VOLDOWN), 0, TriState.True)
                        End If
                    ' MAI index update under the fixed key "MAI". Chg and %CHG use
                    ' ToString("#,##0.00") instead of FormatNumber, and AccVal is divided by 1000
                    ' as in "IU".
                    Case "MIU"  'MAIIndex
                        If ListCurrentSymbol.Contains("MAI") Then
                            strMessageOutput = "MAI#" & strMAIRealtime(RTDMAIIndex.Index) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.VALUE), 2, TriState.True) & ";" &
                                                        strMAIRealtime(RTDMAIIndex.AdvancesStock) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.SECUP), 0, TriState.True) & ";" &
                                                        strMAIRealtime(RTDMAIIndex.Chg) & "=" & CDbl(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.CHG)).ToString("#,##0.00") & ";" &
                                                        strMAIRealtime(RTDMAIIndex.DeclinesStock) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.SECDOWN), 0, TriState.True) & ";" &
                                                        strMAIRealtime(RTDMAIIndex.DeclinesStockVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.VOLDOWN), 0, TriState.True) & ";" &
                                                        strMAIRealtime(RTDMAIIndex.NoChgStock) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.SECNOCHG), 0, TriState.True) & ";" &
                                                        strMAIRealtime(RTDMAIIndex.NoChgStockVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.VOLNOCHG), 0, TriState.True) & ";%CHG=" & CDbl(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.PCT_CHG)).ToString("#,##0.00") & ";" &
                                                        strMAIRealtime(RTDMAIIndex.S50Index) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.S50_INDEX_VALUE), 2, TriState.True) & ";" &
                                                        strMAIRealtime(RTDMAIIndex.Timestamp) & "=" & oMsg.GetValue(BroadcastMsg.Message.SET_MIU.TIME) & ";" &
                                                        strMAIRealtime(RTDMAIIndex.AccVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.ACCVOL), 0, TriState.True) & ";" &
                                                        strMAIRealtime(RTDMAIIndex.TotalTrade) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.NUMTRADE), 0, TriState.True) & ";" &
                                                        strMAIRealtime(RTDMAIIndex.AccVal) & "=" & (CDbl(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.ACCVAL)) / 1000).ToString("#,##0.00") & ";HIGH=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.HIGH), 2, TriState.True) & ";LOW=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.LOW), 2, TriState.True) & ";" &
                                                        strMAIRealtime(RTDMAIIndex.AdvancesStockVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_MIU.VOLUP), 0, TriState.True)
                        End If
                    ' One message type carries several sub-indexes; the SECURITY_ID and MARKETID
                    ' pair decides which, and any other pair produces no output.
                    Case "IS" 'SET50 & SET100
                        ' A SECURITY_ID of "A" with MARKETID "95" is published under the key
                        ' "SET50".
                        If oMsg.GetValue(BroadcastMsg.Message.SET_IS.SECURITY_ID) = "A" AndAlso oMsg.GetValue(BroadcastMsg.Message.SET_IS.MARKETID) = "95" Then
                            If ListCurrentSymbol.Contains("SET50") Then
                                strMessageOutput = "SET50#" & strSET50IndexRealtime(RTDSET50Index.Index) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IS.INDEX_VAL), 2, TriState.True) & ";" &
                                            strSET50IndexRealtime(RTDSET50Index.Chg) & "=" & (CDbl(oMsg.GetValue(BroadcastMsg.Message.SET_IS.CHG_VAL))).ToString("#,##0.00") & ";%CHG=" & (CDbl(oMsg.GetValue(BroadcastMsg.Message.SET_IS.PCT_IDX_VAL))).ToString("#,##0.00") & ";" &
                                        strSET50IndexRealtime(RTDSET50Index.Timestamp) & "=" & oMsg.GetValue(BroadcastMsg.Message.SET_IS.TIME_STAMP) & ";" &
                                            strSET50IndexRealtime(RTDSET50Index.AccVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IS.VOL_TOTAL), 0, TriState.True) & ";" &
                                            strSET50IndexRealtime(RTDSET50Index.AccVal) & "=" & ((oMsg.GetValue(BroadcastMsg.Message.SET_IS.AS_TOT_VAL)) / 1000).ToString("#,##0.00") & ";HIGH=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IS.HIGH_VAL), 2, TriState.True) & ";LOW=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IS.LOW_VAL), 2, TriState.True)
                            End If
                        ElseIf oMsg.GetValue(BroadcastMsg.Message.SET_IS.SECURITY_ID) = "A" AndAlso oMsg.GetValue(BroadcastMsg.Message.SET_IS.MARKETID) = "90" Then
                            ' A SECURITY_ID of "A" with MARKETID "90" is published under the key
                            ' "SET100", with the same field layout as SET50.
                            If ListCurrentSymbol.Contains("SET100") Then
                                strMessageOutput = "SET100#" & strSET100IndexRealtime(RTDSET100Index.Index) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IS.INDEX_VAL), 2, TriState.True) & ";" &
                                                strSET100IndexRealtime(RTDSET100Index.Chg) & "=" & (CDbl(oMsg.GetValue(BroadcastMsg.Message.SET_IS.CHG_VAL))).ToString("#,##0.00") & ";%CHG=" & (CDbl(oMsg.GetValue(BroadcastMsg.Message.SET_IS.PCT_IDX_VAL))).ToString("#,##0.00") & ";" &
                                        strSET100IndexRealtime(RTDSET100Index.Timestamp) & "=" & oMsg.GetValue(BroadcastMsg.Message.SET_IS.TIME_STAMP) & ";" &
                                                strSET100IndexRealtime(RTDSET100Index.AccVol) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IS.VOL_TOTAL), 0, TriState.True) & ";" &
                                                strSET100IndexRealtime(RTDSET100Index.AccVal) & "=" & ((oMsg.GetValue(BroadcastMsg.Message.SET_IS.AS_TOT_VAL)) / 1000).ToString("#,##0.00") & ";HIGH=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IS.HIGH_VAL), 2, TriState.True) & ";LOW=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.SET_IS.LOW_VAL), 2, TriState.True)
                            End If
                        End If
                    ' TFEX trade summary. Some fields are read by their distance from the end of
                    ' the message (GetFieldCount - 3, - 4 and - 5), so their positions depend on
                    ' the field count of each message, not on fixed indexes.
                    Case "3S"
                        If ListCurrentSymbol.Contains(Symbol) Then
                            ' These values stay strings; the comparisons and divisions below rely
                            ' on VB's implicit string-to-number conversion, so a non-numeric field
                            ' throws into the outer handler.
                            Dim pst As String = "0",
                                strTotal As String = oMsg.GetValue(oMsg.GetFieldCount - 3),
                                strMatchQTY As String = oMsg.GetValue(oMsg.GetFieldCount - 5),
                                strOpenInterest As String = oMsg.GetValue(BroadcastMsg.Message.TFEX_3S.Open_Interest), ' Open Interest
                                strVolume As String = oMsg.GetValue(BroadcastMsg.Message.TFEX_3S.Volume),
                                strLastTrade As String = "",
                                Multipler As String = oMsg.GetValue(BroadcastMsg.Message.TFEX_3S.MULTIPLIER),
                                Digit As Integer = 2

                            ' The average is computed only when all three inputs are non-zero,
                            ' which avoids dividing by zero. For example, Volume 5000, MatchQTY 10
                            ' and OpenInterest 250 give (5000 / 10) / 250 = 2, written as "2.00",
                            ' and Volume becomes "5.00".
                            If Not strOpenInterest = 0 AndAlso Not strVolume = 0 AndAlso Not strMatchQTY = 0 Then
                                strLastTrade = FormatNumber((strVolume / strMatchQTY) / strOpenInterest, Digit)
                                strVolume = FormatNumber(strVolume / 1000, Digit)
                            Else
                                ' If any input is zero, the average is "0.0" and strVolume is sent
                                ' unscaled and unformatted.
                                strLastTrade = "0.0"
                            End If

                            ' Symbols in ListOfTFEXInterest get four decimals. By this point the
                            ' average and volume are already formatted, so only Chg and %CHG below
                            ' use the new Digit.
                            If ListOfTFEXInterest.Contains(Symbol) Then
                                Digit = 4
                            End If

                            ' The percentage is Multipler * 100 / strTotal: Multipler 5 and
                            ' strTotal 1000 give 0.5, written "0.50". A non-positive total or zero
                            ' multiplier gives "0".
                            If strTotal > 0 AndAlso Not Multipler = 0 Then
                                pst = Multipler * 100 / strTotal
                            Else
                                pst = "0"
                            End If

                            Multipler = FormatNumber(CDbl(Multipler), Digit)
                            pst = FormatNumber(CDbl(pst), Digit)

                            ' Mapping: Chg carries the multiplier, %CHG its percentage of the
                            ' total, Avg the computed average, AccVal the scaled volume, AccVol
                            ' the open interest, and PriorSettle the value at GetFieldCount - 3.
                            ' TFEX values here are passed through as received, without
                            ' FormatNumber.
                            strMessageOutput = Symbol & "#" & strTFEXRealtime(RTDTFEX.Last) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3S.Last) & ";" &
                                                strTFEXRealtime(RTDTFEX.Chg) & "=" & Multipler & ";%CHG=" & pst & ";" &
                                                strTFEXRealtime(RTDTFEX.Timestamp) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3S.TIME) & ";" &
                                                strTFEXRealtime(RTDTFEX.Avg) & "=" & strLastTrade & ";" &
                                                strTFEXRealtime(RTDTFEX.AccVal) & "=" & strVolume & ";" &
                                                strTFEXRealtime(RTDTFEX.AccVol) & "=" & strOpenInterest & ";" &
                                                strTFEXRealtime(RTDTFEX.BuyVol) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3S.BUY_VOL) & ";" &
                                                strTFEXRealtime(RTDTFEX.SellVol) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3S.SELL_VOL) & ";" &
                                                strTFEXRealtime(RTDTFEX.High) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3S.SESSION_HIGH) & ";" &
                                                strTFEXRealtime(RTDTFEX.Low) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3S.SESSION_LOW) & ";" &
                                                strTFEXRealtime(RTDTFEX.Open) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3S.SESSION_OPEN) & ";" &
                                                strTFEXRealtime(RTDTFEX.PriorSettle) & "=" & strTotal & ";" &
                                                strTFEXRealtime(RTDTFEX.OpenInterest) & "=" & oMsg.GetValue(oMsg.GetFieldCount - 4)
                        End If
                    ' TFEX order book: one message carries five levels for one side only.
                    Case "3P"
                        If ListCurrentSymbol.Contains(Symbol) Then
                            ' A BASE_ASK_INDEX of "B" fills the bid names; any other value is
                            ' treated as the ask side.
                            If oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.BASE_ASK_INDEX) = "B" Then
                                strMessageOutput = Symbol & "#" & strTFEXRealtime(RTDTFEX.Bid1) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.P1) & ";" &
                                                strTFEXRealtime(RTDTFEX.Bid2) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.P2) & ";" &
                                                strTFEXRealtime(RTDTFEX.Bid3) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.P3) & ";" &
                                                strTFEXRealtime(RTDTFEX.Bid4) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.P4) & ";" &
                                                strTFEXRealtime(RTDTFEX.Bid5) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.P5) & ";" &
                                                strTFEXRealtime(RTDTFEX.BidVol1) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.V1) & ";" &
                                                strTFEXRealtime(RTDTFEX.BidVol2) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.V2) & ";" &
                                                strTFEXRealtime(RTDTFEX.BidVol3) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.V3) & ";" &
                                                strTFEXRealtime(RTDTFEX.BidVol4) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.V4) & ";" &
                                                strTFEXRealtime(RTDTFEX.BidVol5) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.V5)
                            Else
                                strMessageOutput = Symbol & "#" & strTFEXRealtime(RTDTFEX.Ask1) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.P1) & ";" &
                                                strTFEXRealtime(RTDTFEX.Ask2) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.P2) & ";" &
                                                strTFEXRealtime(RTDTFEX.Ask3) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.P3) & ";" &
                                                strTFEXRealtime(RTDTFEX.Ask4) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.P4) & ";" &
                                                strTFEXRealtime(RTDTFEX.Ask5) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.P5) & ";" &
                                                strTFEXRealtime(RTDTFEX.AskVol1) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.V1) & ";" &
                                                strTFEXRealtime(RTDTFEX.AskVol2) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.V2) & ";" &
                                                strTFEXRealtime(RTDTFEX.AskVol3) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.V3) & ";" &
                                                strTFEXRealtime(RTDTFEX.AskVol4) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.V4) & ";" &
                                                strTFEXRealtime(RTDTFEX.AskVol5) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3P.V5)
                            End If
                        End If
                    ' The symbol comes from the message's own SYMBOL field, not from the Symbol
                    ' parameter, for both the subscription check and the output key.
                    Case "3H"
                        If ListCurrentSymbol.Contains(oMsg.GetValue(BroadcastMsg.Message.TFEX_3H.SYMBOL)) Then
                            strMessageOutput = oMsg.GetValue(BroadcastMsg.Message.TFEX_3H.SYMBOL) & "#" & strTFEXRealtime(RTDTFEX.POCPrice) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3H.VP)
                        End If
                    ' Derives a change from the ask and bid fields: Offer 105 and Bid 100 give Chg
                    ' 5 and %CHG 5 * 100 / 100 = 5. If Offer is 0 or Total is not positive, both
                    ' stay at 0.
                    Case "3N" 'Total Bid Offer
                        If ListCurrentSymbol.Contains(Symbol) Then
                            Dim Total As String = oMsg.GetValue(BroadcastMsg.Message.TFEX_3N.TOTAL),
                                Offer As String = oMsg.GetValue(BroadcastMsg.Message.TFEX_3N.ASK),
                                Bid As String = oMsg.GetValue(BroadcastMsg.Message.TFEX_3N.BID),
                                strPriceChg As String = 0,
                                strPercentChg As String = 0

                            ' Bid must be positive before it is used as a divisor.
                            If Offer <> 0 AndAlso Total > 0 Then
                                If Bid > 0 Then
                                    strPriceChg = Offer - Bid
                                    If strPriceChg <> 0 AndAlso Bid > 0 Then
                                        strPercentChg = strPriceChg * 100 / Bid
                                    Else
                                        strPriceChg = 0
                                        strPercentChg = 0
                                    End If
                                Else
                                    strPriceChg = 0
                                    strPercentChg = 0
                                End If
                            End If

                            ' Values are sent as raw strings, without FormatNumber.
                            strMessageOutput = Symbol & "#" & strTFEXRealtime(RTDTFEX.Settle) & "=" & Offer & ";" &
                                               strTFEXRealtime(RTDTFEX.OpenInterest) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_3N.VOLUME) & ";" &
                                               strTFEXRealtime(RTDTFEX.Chg) & "=" & strPriceChg & ";%CHG=" & strPercentChg & ";" &
                                               strTFEXRealtime(RTDTFEX.Settle) & "=" & Offer
                        End If
                    ' TFEX connection totals. An empty SYMBOL field is reported under "TFEX-ALL",
                    ' so a client must have subscribed that key to receive the market-wide totals.
                    Case "38" 'Status market
                        If oMsg.GetValue(BroadcastMsg.Message.TFEX_38.SYMBOL) = "" Then
                            Symbol = "TFEX-ALL"
                        Else
                            Symbol = oMsg.GetValue(BroadcastMsg.Message.TFEX_38.SYMBOL)
                        End If
                        If ListCurrentSymbol.Contains(Symbol) Then
                            Dim strStatusMarket As String = ""
                            ' In VB an uninitialised (Nothing) string compares equal to "", so the
                            ' status pair is added only after a "3I" message has stored a
                            ' non-empty status.
                            If strStatusTFEX <> "" Then strStatusMarket = ";" & strTFEXConRealtime(RTDTFEXCon.STATUSMARKET) & "=" & strStatusTFEX
                            strMessageOutput = Symbol & "#" & strTFEXConRealtime(RTDTFEXCon.TOTALDEAL) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_38.TOTALDEAL) & ";" &
                                    strTFEXConRealtime(RTDTFEXCon.TOTALVOLUME) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_38.CON_VOLUME) & ";" &
                                    strTFEXConRealtime(RTDTFEXCon.TIMESTAMP) & "=" & oMsg.GetValue(BroadcastMsg.Message.TFEX_38.CON_TIME) & strStatusMarket
                        End If
                    ' Market status change: stores the looked-up status and sends it to every
                    ' subscribed symbol, of any market. An unknown MARKETID leaves the previous
                    ' status unchanged, and that status is sent again.
                    Case "3I"
                        Dim strMkt As String = ""
                        strMkt = oMsg.GetValue(BroadcastMsg.Message.TFEX_3I.MARKETID)
                        If Not dictMarketStatus Is Nothing AndAlso dictMarketStatus.ContainsKey(strMkt) Then
                            strStatusTFEX = dictMarketStatus(strMkt)
                        End If
                        ' Each line is sent inside the loop; the Finally below resets
                        ' strMessageOutput, so the shared send at the end of the method finds it
                        ' empty.
                        strMessageOutput = ""
                        For Each strSymbolName As String In ListCurrentSymbol
                            Try
                                strMessageOutput = strSymbolName & "#" & strTFEXConRealtime(RTDTFEXCon.STATUSMARKET) & "=" & strStatusTFEX
                                If strMessageOutput <> "" Then
                                    For Each intConnect As Integer In ListOfConnection
                                        Ipdaemons1.DataToSend(intConnect) = strMessageOutput & vbCrLf
                                    Next
                                End If
                                Continue For
                            Catch ex As Exception
                                Continue For
                            Finally
                                ' Finally also runs on Continue For, so the buffer is cleared
                                ' after every symbol whether or not sending succeeded.
                                strMessageOutput = ""
                            End Try
                        Next
                    ' Sector index values: one SET_SI field per sector, chosen by the sector's Id.
                    ' Change and percentage are computed here against the stored previous close.
                    Case "SI"
                        'Sector increasing
                        For Each CurrentSymbol As String In ListCurrentSymbol
                            ' Only subscribed symbols that are known sectors are handled; the
                            ' other entries in ListCurrentSymbol are skipped.
                            If dicSector.ContainsKey(CurrentSymbol) Then
                                ' The field position is Id - 1 (Id 3 reads field 2); "" means the
                                ' sector could not be looked up, and the symbol is skipped.
                                Dim Index As String = GetSectorBroadcastIdx(CurrentSymbol)
                                If Index = "" Then Continue For
                                Dim dblPrev As Double = 0.0,
                                     dblPriceChg As Double = 0.0,
                                     dblPercentChg As Double = 0.0
                                Try
                                    Dim oSector As clsSector = dicSector.Item(CurrentSymbol)
                                    dblPrev = oSector.Prev
                                    ' The position string is converted to the SET_SI enum to
                                    ' select the field. A position past the message's fields
                                    ' throws, and the Catch moves on to the next symbol without
                                    ' sending anything.
                                    Dim dblValue As Double = oMsg.GetValue(CType(CInt(Index), BroadcastMsg.Message.SET_SI))
                                    dblPriceChg = dblValue - dblPrev
                                    ' Example: Prev 200 and a field value of 202 give Chg 2.00 and
                                    ' %CHG 1.00.
                                    dblPercentChg = FormatNumber(dblPriceChg * 100 / dblPrev, 2, TriState.True)
                                    Try
                                        'IDX|CHG|%PCHG
                                        strMessageOutput = CurrentSymbol & "#" & arrSectorRealtime(RTDSectorIndex.Index) & "=" & FormatNumber(oMsg.GetValue(CType(CInt(Index), BroadcastMsg.Message.SET_SI)), 2, TriState.True) & ";" &
                                                                              arrSectorRealtime(RTDSectorIndex.Chg) & "=" & FormatNumber(dblPriceChg, 2, TriState.True) & ";%CHG=" & FormatNumber(dblPercentChg, 2, TriState.True)
                                        Continue For
                                    Catch ex As Exception
                                        Continue For
                                    End Try
                                Catch ex As Exception
                                    Continue For
                                Finally
                                    ' The Finally sends each sector's line before the loop
                                    ' continues; every Continue For above still passes through
                                    ' here.
                                    If strMessageOutput <> "" Then
                                        For Each intConnect As Integer In ListOfConnection
                                            Ipdaemons1.DataToSend(intConnect) = strMessageOutput & vbCrLf
                                        Next
                                    End If
                                    strMessageOutput = ""
                                End Try
                            End If
                        Next

                    ' Sector volume and value for all sectors arrive packed in one field: entries
                    ' separated by ":", and inside each entry the parts are separated by "#".
                    Case "SIV"
                        'Sector Volumn
                        Dim strBroadText As String = oMsg.GetValue(BroadcastMsg.Message.SET_SIV.ALL_STOCK_VOL_VAL)
                        Dim arrSIV() As String = Nothing
                        ' An empty field leaves arrSIV Nothing, so no sector line is produced.
                        If strBroadText <> "" Then
                            arrSIV = Split(strBroadText, ":")
                        End If
                        For Each CurrentSymbol As String In ListCurrentSymbol
                            If dicSector.ContainsKey(CurrentSymbol) Then
                                Dim Index As String = GetSectorBroadcastIdx(CurrentSymbol)
                                If Index = "" Then Continue For
                                Dim arrTmp() As String = Nothing
                                Dim lngVol As Long = 0,
                                    lngVal As Long = 0
                                Try

                                    ' The entry is chosen by the same Id - 1 position as "SI". The
                                    ' string position is converted implicitly, and an out-of-range
                                    ' position throws into the Catch, which skips that sector.
                                    If Not arrSIV Is Nothing AndAlso Not arrSIV(Index) = "" Then
                                        ' Parts 1 and 2 after the "#" split are the volume and the
                                        ' value. An entry "x#1500#30000" is sent as AccVol 1,500
                                        ' and AccVal 30,000.
                                        arrTmp = Split(arrSIV(Index), "#")
                                        lngVol = arrTmp(1)
                                        lngVal = arrTmp(2)
                                        Try
                                            'VOL|VAL
                                            strMessageOutput = CurrentSymbol & "#" & arrSectorRealtime(RTDSectorIndex.AccVol) & "=" & FormatNumber(lngVol, 0, TriState.True) & ";" &
                                                                              arrSectorRealtime(RTDSectorIndex.AccVal) & "=" & FormatNumber(lngVal, 0, TriState.True)

                                        Catch ex As Exception
                                        End Try
                                    End If
                                    ' Finally still runs here, so this Continue For only ends the
                                    ' iteration after the line is sent.
                                    Continue For
                                Catch ex As Exception
                                    Continue For
                                Finally
                                    If strMessageOutput <> "" Then
                                        For Each intConnect As Integer In ListOfConnection
                                            Ipdaemons1.DataToSend(intConnect) = strMessageOutput & vbCrLf
                                        Next
                                    End If
                                    strMessageOutput = ""
                                End Try
                            End If
                        Next
                    ' Industry index values, computed like "SI". Every line also carries the
                    ' message's IDX_IDUS_CLOSE field under the Time name.
                    Case "IV"
                        'Industry increasing
                        Dim strValue As String = oMsg.GetValue(BroadcastMsg.Message.SET_IV.IDX_IDUS_CLOSE)
                        For Each CurrentSymbol As String In ListCurrentSymbol
                            If dicIndustry.ContainsKey(CurrentSymbol) Then
                                Dim Index As String = GetIndustryBroadcastIdx(CurrentSymbol)
                                If Index = "" Then Continue For
                                Dim dblPrev As Double = 0.0,
                                     dblPriceChg As Double = 0.0,
                                     dblPercentChg As Double = 0.0,
                                     dblCurrent As Double
                                Try
                                    Dim oIndustry As clsIndustry = dicIndustry.Item(CurrentSymbol)
                                    dblPrev = oIndustry.Prev
                                    ' For industries the field position is Id + 4, because VB
                                    ' converts the string to a number for the addition: Id 2 reads
                                    ' SET_IV field 6.
                                    Index = Index + 4
                                    dblCurrent = oMsg.GetValue(CType(CInt(Index), BroadcastMsg.Message.SET_IV))


                                    dblPriceChg = dblCurrent - dblPrev
                                    ' Example: Prev 500 and current 495 give Chg -5.00 and %CHG
                                    ' -1.00.
                                    dblPercentChg = FormatNumber(dblPriceChg * 100 / dblPrev, 2, TriState.True)
                                    Try
                                        strMessageOutput = CurrentSymbol & "#" & arrIndustryRealtime(RTDIndustryIndex.Index) & "=" & FormatNumber(dblCurrent, 2, TriState.True) & ";" &
                                                                              arrIndustryRealtime(RTDIndustryIndex.Chg) & "=" & FormatNumber(dblPriceChg, 2, TriState.True) & ";%CHG=" & FormatNumber(dblPercentChg, 2, TriState.True) & ";" &
                                                                              arrIndustryRealtime(RTDIndustryIndex.Time) & "=" & strValue
                                        Continue For
                                    Catch ex As Exception
                                        Continue For
                                    End Try
                                Catch ex As Exception
                                    Continue For
                                Finally
                                    If strMessageOutput <> "" Then
                                        For Each intConnect As Integer In ListOfConnection
                                            Ipdaemons1.DataToSend(intConnect) = strMessageOutput & vbCrLf
                                        Next
                                    End If
                                    strMessageOutput = ""
                                End Try
                            End If
                        Next
                    ' Industry volume and value, packed like "SIV" (":" between entries, "#"
                    ' inside), with the message's ACCVAL field sent under the Time name.
                    Case "IVV"
                        'Industry Volumn
                        Dim strAccVal As String = oMsg.GetValue(BroadcastMsg.Message.SET_IVV.ACCVAL),
                            strValue As String = oMsg.GetValue(BroadcastMsg.Message.SET_IVV.CUMM_VALUE)
                        Dim arrIVV() As String = Nothing
                        If strValue <> "" Then
                            arrIVV = Split(strValue, ":")
                        End If
                        For Each CurrentSymbol As String In ListCurrentSymbol
                            If dicIndustry.ContainsKey(CurrentSymbol) Then
                                Dim Index As String = GetIndustryBroadcastIdx(CurrentSymbol)
                                If Index = "" Then Continue For
                                Dim arrTmp() As String = Nothing
                                Dim lngVol As Long = 0,
                                    lngVal As Long = 0
                                Try
                                    ' Industries use entry Id - 1 here (Id 2 reads entry 1),
                                    ' unlike the Id + 4 field position used by "IV".
                                    If Not arrIVV Is Nothing AndAlso Not arrIVV(Index - 1) = "" Then
                                        arrTmp = Split(arrIVV(Index - 1), "#")
                                        lngVol = arrTmp(1)
                                        lngVal = arrTmp(2)
                                        Try
                                            strMessageOutput = CurrentSymbol & "#" & arrIndustryRealtime(RTDIndustryIndex.AccVol) & "=" & FormatNumber(lngVol, 0, TriState.True) & ";" &
                                                                            arrIndustryRealtime(RTDIndustryIndex.AccVal) & "=" & FormatNumber(lngVal, 0, TriState.True) & ";" &
                                                                              arrIndustryRealtime(RTDIndustryIndex.Time) & "=" & strAccVal
                                        Catch ex As Exception
                                        End Try
                                    End If
                                    Continue For
                                Catch ex As Exception
                                    Continue For
                                Finally
                                    If strMessageOutput <> "" Then
                                        For Each intConnect As Integer In ListOfConnection
                                            Ipdaemons1.DataToSend(intConnect) = strMessageOutput & vbCrLf
                                        Next
                                    End If
                                    strMessageOutput = ""
                                End Try
                            End If
                        Next
                    ' Foreign index quote. It is gated by arrSymbolListForeign rather than
                    ' ListCurrentSymbol, so it does not depend on a web-service subscription. A
                    ' formatting error leaves the output empty and nothing is sent.
                    Case "FRIDX"
                        Dim strSymbol As String = oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FRIDX.SECURITY_ID)
                        If arrSymbolListForeign.Contains(strSymbol) Then
                            Try
                                strMessageOutput = strSymbol & "#" & arrForeignRealtime(RTDForeign.Prev) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FRIDX.PREVIOUS), 2, TriState.True) & ";" &
                                                arrForeignRealtime(RTDForeign.Open) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FRIDX.OPEN), 2, TriState.True) & ";" &
                                                arrForeignRealtime(RTDForeign.High) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FRIDX.HIGH), 2, TriState.True) & ";" &
                                                arrForeignRealtime(RTDForeign.Low) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FRIDX.LOW), 2, TriState.True) & ";" &
                                                arrForeignRealtime(RTDForeign.Close) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FRIDX.CLOSE), 2, TriState.True) & ";" &
                                                arrForeignRealtime(RTDForeign.Chg) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FRIDX.CHANGE), 2, TriState.True) & ";%CHG=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FRIDX.CHANGE_PERCENT), 2, TriState.True) & ";" &
                                                arrForeignRealtime(RTDForeign.EndOfDay) & "=" & oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FRIDX.EVENING)
                            Catch ex As Exception
                            End Try
                        End If
                    ' Exchange-rate quote; same gate and layout as "FRIDX".
                    Case "FOREX"
                        Dim strSymbol As String = oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FOREX.SECURITY_ID)
                        If arrSymbolListForeign.Contains(strSymbol) Then
                            Try
                                strMessageOutput = strSymbol & "#" & arrForeignRealtime(RTDForeign.Prev) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FOREX.PREVIOUS), 2, TriState.True) & ";" &
                                               arrForeignRealtime(RTDForeign.Open) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FOREX.OPEN), 2, TriState.True) & ";" &
                                               arrForeignRealtime(RTDForeign.High) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FOREX.HIGH), 2, TriState.True) & ";" &
                                               arrForeignRealtime(RTDForeign.Low) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FOREX.LOW), 2, TriState.True) & ";" &
                                               arrForeignRealtime(RTDForeign.Close) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FOREX.CLOSE), 2, TriState.True) & ";" &
                                               arrForeignRealtime(RTDForeign.Chg) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FOREX.CHANGE), 2, TriState.True) & ";%CHG=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FOREX.CHANGE_PERCENT), 2, TriState.True) & ";" &
                                               arrForeignRealtime(RTDForeign.EndOfDay) & "=" & oMsg.GetValue(BroadcastMsg.Message.FOREIGN_FOREX.EVENING)
                            Catch ex As Exception
                            End Try
                        End If
                    ' Commodity quote; same gate and layout as "FRIDX".
                    Case "COMMOD"
                        Dim strSymbol As String = oMsg.GetValue(BroadcastMsg.Message.FOREIGN_COMMOD.SECURITY_ID)
                        If arrSymbolListForeign.Contains(strSymbol) Then
                            Try
                                strMessageOutput = strSymbol & "#" & arrForeignRealtime(RTDForeign.Prev) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_COMMOD.PREVIOUS), 2, TriState.True) & ";" &
                                                  arrForeignRealtime(RTDForeign.Open) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_COMMOD.OPEN), 2, TriState.True) & ";" &
                                                  arrForeignRealtime(RTDForeign.High) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_COMMOD.HIGH), 2, TriState.True) & ";" &
                                                  arrForeignRealtime(RTDForeign.Low) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_COMMOD.LOW), 2, TriState.True) & ";" &
                                                  arrForeignRealtime(RTDForeign.Close) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_COMMOD.CLOSE), 2, TriState.True) & ";" &
                                                  arrForeignRealtime(RTDForeign.Chg) & "=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_COMMOD.CHANGE), 2, TriState.True) & ";%CHG=" & FormatNumber(oMsg.GetValue(BroadcastMsg.Message.FOREIGN_COMMOD.CHANGE_PERCENT), 2, TriState.True) & ";" &
                                                  arrForeignRealtime(RTDForeign.EndOfDay) & "=" & oMsg.GetValue(BroadcastMsg.Message.FOREIGN_COMMOD.EVENING)
                            Catch ex As Exception
                            End Try
                        End If
                End Select
                ' Shared send for all single-line cases. vbCrLf ends each line, matching the CR LF
                ' terminator set on every connection in OnConnected.
                If strMessageOutput <> "" Then
                    For Each intConnect As Integer In ListOfConnection
                        Ipdaemons1.DataToSend(intConnect) = strMessageOutput & vbCrLf
                    Next
                End If
            End If
        Catch ex As Exception
            ' Logs the declaring type, the method and the exception's line number; the message is
            ' dropped and later messages are still processed.
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Returns the sector's position in the broadcast fields as a string (Id - 1). It returns ""
    ''' when the symbol is not in dicSector or the lookup throws, and callers skip the symbol on "".
    ''' </summary>
    Private Function GetSectorBroadcastIdx(ByVal strSymbol As String) As String
        Dim Index As String = ""
        Try
            If dicSector.ContainsKey(strSymbol) Then
                Dim oSector As clsSector = dicSector.Item(strSymbol)
                Index = oSector.Id - 1
            End If
        Catch ex As Exception
        End Try
        Return Index
    End Function
    ''' <summary>
    ''' Returns the industry's Id unchanged as a string; each caller applies its own offset (+4 for
    ''' "IV", -1 for "IVV"). It returns "" when the symbol is unknown or the lookup fails.
    ''' </summary>
    Private Function GetIndustryBroadcastIdx(ByVal strSymbol As String) As String
        Dim Index As String = ""
        Try
            If dicIndustry.ContainsKey(strSymbol) Then
                Dim oIndustry As clsIndustry = dicIndustry.Item(strSymbol)
                Index = oIndustry.Id
            End If
        Catch ex As Exception
        End Try
        Return Index
    End Function
#End Region
#Region "WebServiceExcel"
    ''' <summary>
    ''' Starts the one-second timer that drains the symbol queue and opens the listening socket. The
    ''' connection list is created before Listening is set, so no connection can arrive while it is
    ''' still Nothing.
    ''' </summary>
    Public Sub New()
        Try
            'Start get main realtime.
            TimerGetWS = New Timer()
            TimerGetWS.Enabled = True
            TimerGetWS.Interval = 1000
            TimerGetWS.Start()
            ListOfConnection = New List(Of Integer)
            ' The daemon listens on this machine for the Excel RTD link.
            Ipdaemons1.Listening = True
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Registers the new connection so it receives every later push, sets its line terminator, and
    ''' tells the host to show its status indicator.
    ''' </summary>
    Private Sub Ipdaemons1_OnConnected(sender As Object, e As nsoftware.IPWorksSSL.IpdaemonsConnectedEventArgs) Handles Ipdaemons1.OnConnected
        Try
            RaiseEvent SetTextToolstrip("Excel OnConnected")
            ListOfConnection.Add(e.ConnectionId)
            ' Sets CR LF as this connection's line terminator, the same one appended to every
            ' outgoing line.
            Ipdaemons1.EOL(e.ConnectionId) = vbCrLf ' EOL is a control specific property.
            RaiseEvent SetShowToolstrip(True)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Handles the asynchronous web-service reply: sends the initial snapshot to every client,
    ''' loads the field-name tables once, and registers the returned symbols so that RecieveTEXT
    ''' starts pushing updates for them.
    ''' </summary>
    Private Sub wsGetValueExcel_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs)
        Try
            RaiseEvent SetTextToolstrip("Load Data Completed ")
            Dim strResultConcat As String = ""
            ' An empty result from CheckCompressMode means an uncompressed reply; any other value
            ' means e.Result must be decompressed first.
            If CheckCompressMode() = "" Then
                strResultConcat = e.Result
            Else
                strResultConcat = UnCompressData(e.Result, "")
            End If
            ' Part 0 holds the ten "|"-separated field-name segments and part 1 the snapshot
            ' records. A reply without "##" makes arrResult(1) throw, and the error is logged.
            Dim arrResult() As String = Split(strResultConcat, "##", , CompareMethod.Text)
            'arrResult(0)=xxxxx|xxxxxxxxx|xxxxxxxx
            'arrResult(1)=AOT#xxxxx|AOT#xxxx
            For Each oConnect As Integer In ListOfConnection
                ' The snapshot goes to every connection, not only the client that asked for it.
                Ipdaemons1.SendLine(oConnect, arrResult(1))
            Next
            Try
                ' The tables are filled only on the first reply. If there are fewer than ten
                ' segments, the error is swallowed: tables assigned before the failing segment
                ' keep their values and the rest stay Nothing.
                If strSymbolSETRealtime Is Nothing Then
                    Dim strSplit() As String = arrResult(0).Split("|")
                    strSymbolSETRealtime = strSplit(0).Split(";")
                    strSETIndexRealtime = strSplit(1).Split(";")
                    strSET50IndexRealtime = strSplit(2).Split(";")
                    strSET100IndexRealtime = strSplit(3).Split(";")
                    strMAIRealtime = strSplit(4).Split(";")
                    strTFEXRealtime = strSplit(5).Split(";")
                    strTFEXConRealtime = strSplit(6).Split(";")
                    arrSectorRealtime = strSplit(7).Split(";")
                    arrIndustryRealtime = strSplit(8).Split(";")
                    arrForeignRealtime = strSplit(9).Split(";")
                End If
            Catch ex As Exception

            End Try
            ' Each snapshot record begins "SYMBOL#"; the part before the first "#" is the symbol
            ' to register, and empty records are skipped.
            Dim strSplitSymbol() As String = arrResult(1).Split("|")
            For i As Integer = 0 To strSplitSymbol.Length - 1
                If Not strSplitSymbol(i) = "" Then
                    Dim strTmp() As String = Split(strSplitSymbol(i), "#", , CompareMethod.Text)
                    ' Adds each symbol only once. It is also removed from ListOfSymbol, which only
                    ' matters if a queued entry equals that exact symbol.
                    If Not ListCurrentSymbol.Contains(strTmp(0)) Then
                        ListCurrentSymbol.Add(strTmp(0))
                        ListOfSymbol.Remove(strTmp(0))
                    End If
                End If
            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        Finally
            ' Runs on success and on failure alike, so an error never blocks later timer ticks
            ' from sending requests.
            doGetWS = False
        End Try
    End Sub
    ''' <summary>
    ''' True while a web-service request is in flight. It is set in TimerGetWS_Tick and cleared only
    ''' in the reply handler's Finally.
    ''' </summary>
    Dim doGetWS As Boolean
    ''' <summary>
    ''' Queue of ";"-joined symbol requests from OnDataIn, waiting for the next timer tick.
    ''' </summary>
    Dim ListOfSymbol As New List(Of String)
    ''' <summary>
    ''' Upper-cased graph names that clients have requested with a "%" prefix. RecieveGraphValue
    ''' forwards updates only for these.
    ''' </summary>
    Dim ListOfGraph As New List(Of String)
    Private WithEvents TimerGetWS As Timer
    ''' <summary>
    ''' Once per second, if entries are queued and no request is pending, joins the whole queue with
    ''' ";", clears it, and starts one asynchronous request. A new service client is built and
    ''' configured on each call.
    ''' </summary>
    Private Sub TimerGetWS_Tick(sender As Object, e As EventArgs) Handles TimerGetWS.Tick
        Try
            ' Requests that arrive while one is in flight stay queued and are sent together on the
            ' first tick after the reply.
            If ListOfSymbol.Count > 0 AndAlso Not doGetWS Then
                Dim strSymbol As String = String.Join(";", ListOfSymbol.ToArray())
                ListOfSymbol.Clear()
                Dim wsGetValueExcel As New TorneRel.Libraries.WebService.wsRef.Service
                AddHandler wsGetValueExcel.ReturnValueCompleted, AddressOf wsGetValueExcel_ReturnValueCompleted
                wsGetValueExcel.Url = MainConfig.WebService
                wsGetValueExcel.MyKeepAlive = MainConfig.KeepAlive
                wsGetValueExcel.SoapVersion = MainConfig.SoapVersion
                wsGetValueExcel.Timeout = MainConfig.TimeoutWS
                wsGetValueExcel.MyHttpVersion = MainConfig.ProtocalVersion
                wsGetValueExcel.Proxy = MainConfig.Myproxy
                Dim IsGetAllConfig As Boolean = False
                ' Asks the service to include the field-name configuration only while it has not
                ' been loaded, that is, until the first successful reply.
                If strSymbolSETRealtime Is Nothing Then IsGetAllConfig = True
                AddLogsTaggingGetWS("0029", wsGetValueExcel.Url)
                ' The second argument is the compression prefix followed by the current group; the
                ' third is the symbol list, a separator, and the configuration flag.
                wsGetValueExcel.ReturnValueAsync("<APP_ID>", CheckCompressMode() & AliasConstantMain.RTDWSExcelGroup.Current,
                strSymbol & AliasConstantMain.strCharcactor & IsGetAllConfig
                )
                AddErrorToLog("Get Excel " & AliasConstantMain.RTDWSExcelGroup.Current & AliasConstantMain.strCharcactor & strSymbol & AliasConstantMain.strCharcactor & IsGetAllConfig)
                RaiseEvent SetTextToolstrip("Load Data " & strSymbol & AliasConstantMain.strCharcactor & IsGetAllConfig)
                ' Set after the call is issued; if ReturnValueAsync throws, the flag stays False
                ' and the queue has already been cleared.
                doGetWS = True
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Status text for the host UI; raised on connect, disconnect, requests, replies and graph
    ''' sends.
    ''' </summary>
    Delegate Sub SetTextToolstripEventHandler(ByVal Text As String)
    Public Event SetTextToolstrip As SetTextToolstripEventHandler
    ''' <summary>
    ''' Forwards a graph's new value as "%NAME#text" to every connection. The name is upper-cased
    ''' for the lookup, so the match ignores case, but the line is sent with the name as given.
    ''' </summary>
    Public Sub RecieveGraphValue(GraphName As String, Text As String)
        Try
            ' A status event is raised once per connection, inside the loop.
            If ListOfGraph.Count > 0 AndAlso ListOfGraph.Contains(GraphName.ToUpper) Then
                For Each intConnect As Integer In ListOfConnection
                    RaiseEvent SetTextToolstrip("Excel GetLastRecordValue of %" & GraphName)
                    Ipdaemons1.SendLine(intConnect, "%" & GraphName & "#" & Text)
                Next
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Raised with True when a client connects and False when any client disconnects.
    ''' </summary>
    Delegate Sub SetShowToolstripEventHandler(ByVal doBoo As Boolean)
    Public Event SetShowToolstrip As SetShowToolstripEventHandler
    ''' <summary>
    ''' Sends a graph value as "%NAME#value" to every connection without checking ListOfGraph,
    ''' unlike RecieveGraphValue.
    ''' </summary>
    Public Sub GraphChangeName(Name As String, ValueLastRecord As String)
        Try
            For Each intConnect As Integer In ListOfConnection
                RaiseEvent SetTextToolstrip("Test Send GetLastRecordValue of %" & Name)
                Ipdaemons1.SendLine(intConnect, "%" & Name & "#" & ValueLastRecord)
            Next
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Parses one request line. "%"-prefixed items are graph requests and are answered at once; all
    ''' other items are joined back with ";" and queued as a single entry for the timer. For
    ''' example, "%GR1;ABC;DEF" sends GR1's last value and queues "ABC;DEF".
    ''' </summary>
    Private Sub Ipdaemons1_OnDataIn(sender As Object, e As nsoftware.IPWorksSSL.IpdaemonsDataInEventArgs) Handles Ipdaemons1.OnDataIn
        Try
            If Not e.Text = "" Then
                ' Surrounding whitespace, including a trailing line break, is trimmed before the
                ' split.
                Dim strSymbol As String = "", arrText() As String = e.Text.Trim.Split(";")
                For i As Integer = 0 To arrText.Length - 1
                    ' The name is everything after the "%". A repeated request adds the name to
                    ' ListOfGraph again; Contains still works with duplicates.
                    If Left(arrText(i), 1) = "%" Then
                        Dim strGraphName As String = arrText(i).Substring(1, arrText(i).Length - 1)
                        ' The name is stored upper-cased. RecieveGraphValue looks up the
                        ' upper-cased graph name, so later pushes match in any case.
                        ListOfGraph.Add(strGraphName.ToUpper)
                        Try
                            ' Searches every open template window for a graph module whose name
                            ' matches regardless of case. The last value of the first match is
                            ' sent to every connection, not only the requester.
                            For Each History As Template In TemplateList.Templates
                                For Each objModule As ModuleController In History.Windows
                                    If objModule.FeatureTypeId = FeatureType.Graph AndAlso Not objModule.GraphName = "" AndAlso objModule.GraphName.ToUpper = strGraphName.ToUpper Then
                                        For Each intConnect As Integer In ListOfConnection
                                            RaiseEvent SetTextToolstrip("Excel GetLastRecordValue of %" & strGraphName)
                                            Ipdaemons1.SendLine(intConnect, "%" & strGraphName & "#" & CType(objModule.Form, StockChart).GetLastRecordValue)
                                        Next
                                        ' Leaves both nested loops at once and jumps to the label
                                        ' at the end of the outer loop body. This skips the "Not
                                        ' Found" status and the symbol append, and processing
                                        ' continues with the next item.
                                        GoTo aek
                                    End If
                                Next
                            Next
                            ' Reached only when no window matched; the request stays in
                            ' ListOfGraph, so later values for that graph are still forwarded.
                            RaiseEvent SetTextToolstrip("Not Found Graph %" & strGraphName)
                        Catch ex As Exception
                        End Try
                        ' Graph items are never appended to the symbol string, even when the
                        ' search fails.
                        Continue For
                    End If
                    strSymbol &= arrText(i) & ";"
aek:
                Next
                ' Removes the trailing ";" added after each item.
                If Not strSymbol = "" Then strSymbol = strSymbol.Substring(0, strSymbol.Length - 1)
                ' The entry is queued even when every item was a graph request; an empty string
                ' still counts toward ListOfSymbol.Count.
                ListOfSymbol.Add(strSymbol)
            End If
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Stops sending to the closed connection and hides the status indicator.
    ''' </summary>
    Private Sub Ipdaemons1_OnDisconnected(sender As Object, e As nsoftware.IPWorksSSL.IpdaemonsDisconnectedEventArgs) Handles Ipdaemons1.OnDisconnected
        Try
            RaiseEvent SetTextToolstrip("Excel OnDisConnected")
            ListOfConnection.Remove(e.ConnectionId)
            ' Clears the shared subscription list even if other clients remain connected;
            ' RecieveTEXT sends nothing until a new web-service reply registers symbols again.
            ListCurrentSymbol.Clear()
            RaiseEvent SetShowToolstrip(False)
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region
End Class
